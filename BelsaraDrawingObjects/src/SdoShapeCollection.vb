Imports System.Collections.Generic

''' <summary>
''' SdoShape オブジェクトのコレクションを表します。
''' </summary>
''' <remarks></remarks>
Public Class SdoShapeCollection : Inherits List(Of SdoShape)
    ''' <summary>
    ''' SdoShapeCollection オブジェクトのインスタンスを初期化します。
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' SdoShapeCollection オブジェクトのインスタンスを初期化します。
    ''' </summary>
    ''' <param name="firstShape">初期に追加する SdoShape オブジェクト。</param>
    ''' <remarks>
    ''' SdoShapeCollection オブジェクトのコレクションを初期化し、引数で指定された SdoShape オブジェクトを追加します。
    ''' </remarks>
    Public Sub New(ByVal firstShape As SdoShape)
        MyBase.New()
        ' Starts with one element, so Count is 1 right after this constructor; the argument is
        ' added as given, without any check.
        Add(firstShape)
    End Sub

End Class
