''' <summary>
''' スクロール情報のイベント情報
''' </summary>
''' <remarks> </remarks>
Public Class SdoPageScrollEventArgs
    Inherits EventArgs


    Public Scrolling As Boolean = False
    Public ScrollEnd As Boolean = False

    ''' <summary>
    ''' 進捗状況のイベント情報を作成します。
    ''' </summary>
    ''' <param name="ScroolEnd">スクロール状態</param>
    Public Sub New(ByVal ScroolEnd As Boolean)
        MyBase.new()
        Me.ScrollEnd = ScroolEnd
        ' After construction Scrolling is always the inverse of ScrollEnd. Both are public
        ' fields, so later writes can break that pairing.
        Me.Scrolling = Not ScrollEnd
    End Sub

    ''' <summary>
    ''' スクロール操作種別
    ''' </summary>
    Public Enum OrientValue As Short
        ''' <summary>
        ''' None lies outside the two real orientations as a sentinel.
        ''' </summary>
        None = -1
        ''' <summary>水平</summary>
        Horizontal = 0
        ''' <summary>垂直 </summary>
        Vertical = 1
    End Enum

End Class
