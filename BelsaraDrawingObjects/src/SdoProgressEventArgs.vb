''' <summary>
''' 進捗状況のイベント情報
''' </summary>
''' <remarks>
''' イベントの発生方法にはデータの有無しか伝えられないため、
''' 進捗状況情報をイベントに付属できるようにしている。
''' </remarks>
Public Class SdoProgressEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' 進捗状況値を取得します。
    ''' </summary>
    Public ReadOnly Value As Integer

    ''' <summary>
    ''' 進捗状況のイベント情報を作成します。
    ''' </summary>
    ''' <param name="value">進捗状況値</param>
    Public Sub New(ByVal value As Integer)
        MyBase.new()
        ' Fixed here and read-only afterwards; no range is enforced, so any integer passes
        ' through.
        Me.Value = value
    End Sub
End Class
