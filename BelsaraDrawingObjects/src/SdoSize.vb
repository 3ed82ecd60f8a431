' Holds a width and a height as Double values, set directly or taken from a System.Drawing.Size.
Option Explicit On
Option Strict On

''' <summary>大きさを定義します。</summary>
Public Structure SdoSize
  ''' <summary>幅</summary>
  Public Width As Double

  ''' <summary>高さ</summary>
  Public Height As Double

  ''' <summary>新しい大きさインスタンスを生成します。</summary>
  ''' <param name="width">幅</param>
  ''' <param name="height">高さ</param>
  Public Sub New(ByVal width As Double, _
                 ByVal height As Double)
    Me.Width = width
    Me.Height = height
  End Sub

  ''' <summary>新しい大きさインスタンスを生成します。</summary>
  ''' <param name="size">複製する大きさ</param>
  Public Sub New(ByVal size As Drawing.Size)
    ' The integer width and height convert exactly to Double.
    Width = CDbl(size.Width)
    Height = CDbl(size.Height)
  End Sub
End Structure
