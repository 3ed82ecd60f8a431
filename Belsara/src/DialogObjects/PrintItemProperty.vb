' Dialog for editing a system diagram print item's name and block count. The constructor places
' the form at its saved location and pulls it back on screen if the title bar is outside the
' monitor area. It then loads window strings and copies the item's values into the controls. Edits
' reach an item only when the caller calls ReflectionInputData. Closing the form saves its bounds.
Imports System.Windows.Forms
Imports Belsara.DocumentObjects

Namespace DialogObjects
Class PrintItemProperty
    Inherits DialogBase


    Private _printItem As SystemDiaglamPrintItem = Nothing

    ' コンストラクタ
    Public Sub New(ByVal root As Root, ByVal pi As SystemDiaglamPrintItem)
        MyBase.New(root)
        InitializeComponent()
        Me.InitializeForm()


        ' 表示開始位置設定
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        ' タイトルバーがモニタ領域外にある場合に修正させる
        _root.AppConfig.SetFormPosInScreen(Me)

        ' 文字列定義ファイル読み込み
        root.TextManager.InitializeWindow(Me)


        '  システム図印刷アイテム
        _printItem = pi

        printItemNameTextBox.Text = _printItem.Text  ' 名称
        diagramSizeUpDown.Value = _printItem.BlockCount ' システム図のサイズ設定

    End Sub

    ''' <summary>
    ''' This copies the controls back into whichever item is passed, which need not be the one given
    ''' to the constructor; the caller decides when, typically after an OK result.
    ''' </summary>
    Public Sub ReflectionInputData(ByVal pi As SystemDiaglamPrintItem)

        pi.Text = printItemNameTextBox.Text
        ' Convert.ToInt32 rounds any fractional value rather than truncating it.
        pi.BlockCount = Convert.ToInt32(diagramSizeUpDown.Value)

    End Sub

    Private Sub PrintItemProperty_FormClosed(ByVal sender As Object, _
            ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        ' ウィンドウ終了位置・サイズ保存
        _root.AppConfig.SetFormBounds(Me)
    End Sub

End Class
End Namespace
