' Holds the graphics target and the pens and brushes used to draw connection points and location
' points, as the base for derived draw-argument types. Each instance creates its own five GDI+
' objects in the field initializers. The copy constructor swaps those for the source's objects.
' Dispose releases whichever objects the fields hold at that moment.
Option Explicit On
Option Strict On

Imports System.Drawing

''' <summary>描画機能のためのパラメータ定義です。</summary>
Public MustInherit Class SdoDrawArgs
  Implements IDisposable

  ''' <summary>
  ''' Set once Dispose(Boolean) has run, so later calls do nothing and the pens and brushes are not
  ''' disposed twice.
  ''' </summary>
  Protected _disposed As Boolean = False

  ''' <summary>描画されるグラフィックスオブジェクト</summary>
  Public Graphics As SdoGraphics = Nothing

  ''' <summary>接続クリア描画ブラシ</summary>
  Public ConnectPointClearBrash As Brush = New SolidBrush(Color.White)

  ''' <summary>座標点枠描画ペン</summary>
  Public ConnectPointDrawPen As Pen = New Pen(Color.Blue, 0)

  ''' <summary>座標点塗り描画ブラシ</summary>
  Public ConnectPointFillBrash As Brush = New SolidBrush(Color.Blue)

  ''' <summary>機能点座標描画ペン</summary>
  Public LocationPointDrawPen As Pen = New Pen(Color.Red, 0)

  ''' <summary>機能点座標塗りブラシ</summary>
  Public LocationPointFillBrash As Brush = New SolidBrush(Color.Red)

  ''' <summary>新しい描画パラメータを初期化します。</summary>
  ''' <param name="g">描画グラフィックスオブジェクト</param>
  Public Sub New(ByVal g As SdoGraphics)
    Graphics = g
  End Sub

  ''' <summary>新しい描画パラメータを初期化します。</summary>
  ''' <param name="d">コピー元となる描画パラメータ</param>
  Public Sub New(ByVal d As SdoDrawArgs)
    Graphics = d.Graphics
    ' Each default created by a field initializer is disposed before it is replaced. Afterwards
    ' this instance and d hold the very same Pen and Brush objects, so disposing either one
    ' disposes them for both.
    ConnectPointClearBrash.Dispose()
    ConnectPointClearBrash = d.ConnectPointClearBrash
    ConnectPointDrawPen.Dispose()
    ConnectPointDrawPen = d.ConnectPointDrawPen
    ConnectPointFillBrash.Dispose()
    ConnectPointFillBrash = d.ConnectPointFillBrash
    LocationPointDrawPen.Dispose()
    LocationPointDrawPen = d.LocationPointDrawPen
    LocationPointFillBrash.Dispose()
    LocationPointFillBrash = d.LocationPointFillBrash
  End Sub

  ''' <summary>
  ''' インスタンスリソースを解放します
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
  End Sub

  ''' <summary>
  ''' インスタンスリソースを解放します
  ''' </summary>
  Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If (_disposed = False) Then
      ' disposing is True only when called from Dispose(). With False the GDI+ objects are not
      ' disposed, and only the references below are cleared.
      If (disposing) Then
        'マネージ.
        If (ConnectPointClearBrash IsNot Nothing) Then
          ConnectPointClearBrash.Dispose()
        End If
        If (ConnectPointDrawPen IsNot Nothing) Then
          ConnectPointDrawPen.Dispose()
        End If
        If (ConnectPointFillBrash IsNot Nothing) Then
          ConnectPointFillBrash.Dispose()
        End If
        If (LocationPointDrawPen IsNot Nothing) Then
          LocationPointDrawPen.Dispose()
        End If
        If (LocationPointFillBrash IsNot Nothing) Then
          LocationPointFillBrash.Dispose()
        End If
      End If

      'アンマネージ.
      Graphics = Nothing
      ' These references are dropped whether or not disposing was True. Graphics is cleared as a
      ' reference but never disposed here, because this object did not create it.
      ConnectPointClearBrash = Nothing
      ConnectPointDrawPen = Nothing
      ConnectPointFillBrash = Nothing
      LocationPointDrawPen = Nothing
      LocationPointFillBrash = Nothing

      _disposed = True
    End If
  End Sub

End Class
