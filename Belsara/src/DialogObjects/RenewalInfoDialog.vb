' Read-only notice showing pipe outer diameters with their wall thicknesses, plus a checkbox that
' suppresses future display. Load fills the grid and merges the header row. It also sets the
' checkbox from the stored NotShowRenewalInfo setting. The OK button writes the checkbox back to
' that setting and closes.
Imports System.Windows.Forms

Namespace DialogObjects
Class RenewalInfoDialog
    Inherits DialogBase

    ''' <summary>機能：コンストラクタ </summary>
    ''' <remarks>[引数／戻り値：内容] 
    ''' Root:(In)メニュー制御オブジェクト
    ''' </remarks>
    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        ' 最大・最小ボタン表示
        Me.MaximizeBox = Not Me.MaximizeBox
        Me.MinimizeBox = Not Me.MinimizeBox

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    '=========================================================================
    '機能：初期表示状態制御（Loadイベント）
    '戻値：なし
    '=========================================================================
    Private Sub RenewalInfoDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' 外径(mm),6.35,9.52,12.70,15.88,19.05,19.05,22.22,25.40,28.58,31.75,38.10,41.28,44.45,50.80
        Dim m2mArray() As String = {"外径(mm)", "6.35", "9.52", "12.70", "15.88", "19.05", "19.05", "22.22", "25.40", "28.58", "31.75", "38.10", "41.28", "44.45", "50.80"}
        Dim thickArray() As String = {"肉厚(mm)", "0.80", "0.80", "0.80", "1.00", "1.00", "1.00", "1.00", "1.00", "1.00", "1.10", "1.15", "1.20", "1.25", "1.40"}
        Dim index As Integer

        ' 表示データ設定
        For index = 0 To MaterialGrid.Cols.Count - 1
            MaterialGrid.Item(1, index) = m2mArray(index)
            MaterialGrid.Item(2, index) = thickArray(index)
        Next
        MaterialGrid.Enabled = False

        ' 名称結合
        Dim range As C1.Win.C1FlexGrid.CellRange
        ' Row 0, columns 1–5 cover diameters 6.35 to 19.05; columns 6–14 cover the second 19.05
        ' through 50.80.
        range = MaterialGrid.GetCellRange(0, 1, 0, 5)
        range.Data = "O材"
        MaterialGrid.MergedRanges.Add(range)

        range = MaterialGrid.GetCellRange(0, 6, 0, 14)
        range.Data = "1/2H、H材"
        MaterialGrid.MergedRanges.Add(range)

        NoShowCheckBox.Checked = _root.AppConfig.NotShowRenewalInfo

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

        ' The notice appears only when the box changes from unchecked to checked, not when it was
        ' already set.
        If NoShowCheckBox.Checked = True AndAlso _root.AppConfig.NotShowRenewalInfo = False Then
            Dim message As String = "『既設配管を利用するための基本事項』は、表示メニューからいつでも確認できます。"
            MessageBox.Show(message, Application.ProductName, _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' This is saved only through OK, so unchecking turns the notice back on, and closing any
        ' other way keeps the old setting.
        _root.AppConfig.NotShowRenewalInfo = NoShowCheckBox.Checked

        Me.Close()

    End Sub

End Class
End Namespace
