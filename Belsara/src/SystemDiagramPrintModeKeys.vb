''' <summary>
''' Print modes plus diagram sections, where the First and Last aliases bound sections 1 to 6.
''' </summary>
Public Enum SystemDiagramPrintModeKeys
    系統図 = 1
    コメント
End Enum

Public Enum SystemDiagramSectionKeys
    冷媒配管_配管サイズ = 1
    冷媒配管_配管長チェック
    冷媒配管_継ぎ手一覧
    冷媒配管_機器一覧
    操作配線_線種
    操作配線_コントローラ一覧
    First = 冷媒配管_配管サイズ
    Last = 操作配線_コントローラ一覧
End Enum
