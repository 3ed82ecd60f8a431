' Shows and edits the application's option settings: company name, default frequency and gas type,
' data and export folders, drawing colors, the system-diagram print mode and which diagram
' sections print. The constructor copies the current values from AppConfig and the static
' SpgDrawingConfig into the controls and into the private color list `_colors`. The user edits
' that working copy, and the list view is redrawn from it after each change. Only the OK handler
' writes the controls and `_colors` back through RefrectionOptons. Cancel just closes, so any
' color or field edits made since opening are dropped.
Imports Talvato.SpgGlobalModule
Imports Belsara.FixedDataObjects

Namespace DialogObjects
Friend Class Option_Dialog
    Inherits Belsara.DialogObjects.DialogBase
    ''' <summary>
    ''' 処理対象色キー列挙子
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum colorKeys
        ''' <summary>背景色</summary>
        BackGround
        ''' <summary>用紙マージン色</summary>
        Margin
        ''' <summary>グリッド色</summary>
        Grid
        ''' <summary>ブロック境界色</summary>
        BlockBorder
        ''' <summary>用紙センター色</summary>
        PageCenter
        ''' <summary>システム境界色</summary>
        SystemBorder
        ''' <summary>冷媒管2方向色</summary>
        Ref_2way
        ''' <summary>冷媒管3方向色</summary>
        Ref_3way
        ''' <summary>制御線色</summary>
        ControlWire
        ''' <summary>集約制御線色</summary>
        GroupingWire
        ''' <summary>主電源線単独色</summary>
        PowerSupply_Single
        ''' <summary>主電源線複数色</summary>
        PowerSupply_Multiple

        ''' <summary>最初の色キー</summary>
        First = colorKeys.BackGround
        ''' <summary>最後の色キー</summary>
        Last = colorKeys.PowerSupply_Multiple
    End Enum

    ''' <summary>色ﾘｽﾄ</summary>
    ''' <remarks></remarks>
    Private _colors As SortedList(Of colorKeys, Color) = Nothing

    ''' <summary>色画像</summary>
    ''' <remarks></remarks>
    Private _imageList As ImageList = Nothing

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="root"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        ' この呼び出しはデザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        InitializeForm()

        ' ウィンドウのタイトル・テキストの設定
        _root.TextManager.InitializeWindow(Me)

        ' ウィンドウの位置を指定
        _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)

        ' 一覧に色を表示する
        _colors = New SortedList(Of Option_Dialog.colorKeys, Color)
        Dim aColor As Color
        ' Walks every key by numeric value, so the keys must stay contiguous with First and Last
        ' as the end aliases. A new color needs Last moved and a case added here, in
        ' RefreshListViewImage and in RefrectionOptons, or it will get no color, a blank name, or
        ' never be saved.
        For aColorKey As colorKeys = colorKeys.First To colorKeys.Last
            Select Case aColorKey
                Case colorKeys.BackGround : aColor = SpgDrawingConfig.PaperColor                          ' 用紙
                Case colorKeys.Margin : aColor = SpgDrawingConfig.MarginColor                             ' 用紙余白
                Case colorKeys.Grid : aColor = SpgDrawingConfig.GridLightColor                            ' グリッド
                Case colorKeys.BlockBorder : aColor = SpgDrawingConfig.GridColor                          ' ブロック
                Case colorKeys.SystemBorder : aColor = SpgDrawingConfig.SystemBorderColor                 ' システム境界
                Case colorKeys.PageCenter : aColor = SpgDrawingConfig.PageCenterColor                     ' 用紙センター
                Case colorKeys.Ref_2way : aColor = SpgDrawingConfig.RefrigerantTube_2way                  ' 冷媒管(2方向)
                Case colorKeys.Ref_3way : aColor = SpgDrawingConfig.RefrigerantTube_3way                  ' 冷媒管(3方向)
                Case colorKeys.ControlWire : aColor = SpgDrawingConfig.ControlWire                        ' 制御線
                Case colorKeys.GroupingWire : aColor = SpgDrawingConfig.GroupingWire                      ' 集約制御線
                Case colorKeys.PowerSupply_Single : aColor = SpgDrawingConfig.PowerSupplyWire_Single      ' 主電源1
                Case colorKeys.PowerSupply_Multiple : aColor = SpgDrawingConfig.PowerSupplyWire_Multiple  ' 主電源2以上
            End Select
            ' SortedList keeps the keys in numeric enum order, so the swatch loop in
            ' RefreshListViewImage visits them in the same order as the item loop.
            _colors.Add(aColorKey, aColor)
        Next

        ' 初期表示
        frequencyComboBox.Items.Add("50Hz")
        frequencyComboBox.Items.Add("60Hz")
        frequencyComboBox.SelectedIndex = CInt(_root.AppConfig.DefaultFrequency)

        ' ガス種別の一覧を設定する
        Dim gasIndex As Integer
        For gasIndex = 0 To FixedDatas.GasTypes.Count - 1
            gasTypeComboBox.Items.Add(FixedDatas.GasTypes.Item(gasIndex))
            ' If several entries equal the stored default, the last one ends up selected. If none
            ' match, no item is selected.
            If FixedDatas.GasTypes.Item(gasIndex) = _root.AppConfig.DefaultGasType Then
                gasTypeComboBox.SelectedIndex = gasTypeComboBox.Items.Count - 1
            End If
        Next

        ' 画像の準備
        _imageList = New ImageList

        'フォルダ等
        companyNameTextBox.Text = _root.AppConfig.CompanyName
        projectDataFolderTextBox.Text = _root.AppConfig.CurrentFolderPath
        textExportFolderTextBox.Text = _root.AppConfig.TextExportFolderPath
        dxfExportFolderTextBox.Text = _root.AppConfig.DXFExportFolderPath

        ' 冷媒配管系統図欄印刷設定レベルを判断する
        If _root.AppConfig.SystemDiagramPrintMode = SystemDiagramPrintModeKeys.系統図 Then
            systemDiagramRadioButton1.Checked = True
        Else
            systemDiagramRadioButton2.Checked = True
        End If

        ' 系統図出力項目一覧を読み込み
        With systemDiagramSectionListView
            .BeginUpdate()
            .Items.Clear()
            Dim anItem As ListViewItem
            Dim aKey As SystemDiagramSectionKeys
            ' Each item's Tag keeps its section key. RefrectionOptons reads the key back from the
            ' Tag, not from the item's position or text.
            For aKey = SystemDiagramSectionKeys.冷媒配管_配管サイズ To SystemDiagramSectionKeys.Last
                ' Text id is 画面_環境設定_系統図印刷項目 (20800) plus the key value minus 1, so a key
                ' of value 1 reads text 20800 and value 5 reads 20804.
                anItem = .Items.Add(_root.TextManager.GetText(TextResourceKeys.画面_環境設定_系統図印刷項目 + CInt(aKey) - 1))
                anItem.Tag = aKey
                anItem.Checked = _root.AppConfig.PrintSystemDiagramSection(aKey)
            Next
            .EndUpdate()
        End With

        ' 注意！ VB6から持ってきた部品。
        ' ver 3 で 利用メーカー別の遷移を封印 "GHPだけ" 仕様なので、
        ' ここで、色々な処理が行われていると、それぞれのタブが並んでるところで、増えた3項目の追加に手間がかかる。
        ' 次期バージョンでは、現在の部品を利用せず、新規で作成してほしい。
        Me.operationMode_GroupBox.Visible = False
        ' GroupBoxの位置を詰める
        ' 1. 運用モードを非表示、会社名と初期設定の位置を詰める。
        Me.companyName_GroupBox.Top = Me.operationMode_GroupBox.Top
        Me.defaultSettings_GroupBox.Top = Me.operationMode_GroupBox.Top
        ' 2. フォルダ設定の位置を詰める
        Me.selectFolder_GroupBox.Top = Me.companyName_GroupBox.Bottom + 6

        ' ヘルプ設定
        root.SetHelpTopic(Me, HelpTopicIDs.環境設定_環境設定)
    End Sub

    ''' <summary>
    ''' ListViewの色表示部分を更新する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefreshListViewImage()
        ' The image list is detached before its images are cleared, so the view never points at
        ' swatches that are being rebuilt.
        colorListView.BeginUpdate()
        colorListView.Items.Clear()
        colorListView.SmallImageList = Nothing

        Dim aBitmap As Bitmap = Nothing
        Try
            ' 画像を準備
            _imageList.Images.Clear()
            _imageList.ImageSize = New System.Drawing.Size(16, 16)

            ' 画像の生成
            For Each aColorKey As colorKeys In _colors.Keys
                Dim aColor As Color = _colors(aColorKey)
                aBitmap = New Bitmap(16, 16)
                Dim g As Graphics = Graphics.FromImage(aBitmap)
                Using aBrush As New SolidBrush(aColor)
                    g.FillRectangle(aBrush, 0, 0, aBitmap.Size.Width, aBitmap.Size.Height)
                    ' The outline is drawn at width and height minus 1 (0 to 15) so the right and
                    ' bottom edges land inside the 16-pixel bitmap.
                    g.DrawRectangle(Pens.Black, 0, 0, aBitmap.Size.Width - 1, aBitmap.Size.Height - 1)
                    _imageList.Images.Add(CInt(aColorKey).ToString, aBitmap)
                End Using
                g.Dispose()
            Next
        Catch ex As Exception
            ' A drawing failure is reported, and the list is still rebuilt below. Items whose
            ' swatch was not added then show no image.
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        colorListView.SmallImageList = _imageList

        ' 一覧を再生成
        For aColorKey As colorKeys = colorKeys.First To colorKeys.Last
            Dim aKeyName As String = ""
            Select Case aColorKey
                Case colorKeys.BackGround : aKeyName = "BackGround"   ' 用紙
                Case colorKeys.Margin : aKeyName = "MarginColor"   ' 用紙余白
                Case colorKeys.Grid : aKeyName = "Grid"              ' グリッド
                Case colorKeys.BlockBorder : aKeyName = "BlockBorder"      ' ブロック
                Case colorKeys.SystemBorder : aKeyName = "SystemBorder"    ' システム境界
                Case colorKeys.PageCenter : aKeyName = "PageCenter"      ' 用紙センター
                Case colorKeys.Ref_2way : aKeyName = "RefTube(2way)"      ' 冷媒管(2方向)
                Case colorKeys.Ref_3way : aKeyName = "RefTube(3way)"      ' 冷媒管(3方向)
                Case colorKeys.ControlWire : aKeyName = "ControlWire"      ' 制御線
                Case colorKeys.GroupingWire : aKeyName = "GroupingWire"     ' 集約制御線
                Case colorKeys.PowerSupply_Single : aKeyName = "PowerSupplyWire_Single"  ' 主電源1
                Case colorKeys.PowerSupply_Multiple : aKeyName = "PowerSupplyWire_Multiple" ' 主電源2以上
            End Select
            Dim anItem As ListViewItem = colorListView.Items.Add(CInt(aColorKey).ToString, aKeyName, CInt(aColorKey).ToString)
            anItem.Tag = aColorKey
        Next
        colorListView.EndUpdate()
    End Sub

    ''' <summary>
    ''' 入力完了後の実反映
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RefrectionOptons()
        ' 設定変更
        ' フォルダ
        _root.AppConfig.CompanyName = companyNameTextBox.Text
        ' The folder and default fields are copied as typed, with no checks that paths exist or
        ' that an item is selected.
        _root.AppConfig.DefaultFrequency = CType(frequencyComboBox.SelectedIndex, FrequencyKeys)
        _root.AppConfig.DefaultGasType = gasTypeComboBox.Text
        _root.AppConfig.CurrentFolderPath = projectDataFolderTextBox.Text
        _root.AppConfig.TextExportFolderPath = textExportFolderTextBox.Text
        _root.AppConfig.DXFExportFolderPath = dxfExportFolderTextBox.Text

        ' 色の設定を実クラスに反映
        For Each changeColorItem As ListViewItem In colorListView.Items
            Dim aColorKey As colorKeys = CType(changeColorItem.Tag, colorKeys)
            Select Case aColorKey
                Case colorKeys.BackGround : SpgDrawingConfig.PaperColor = _colors(aColorKey)                          ' 用紙
                Case colorKeys.Margin : SpgDrawingConfig.MarginColor = _colors(aColorKey)                             ' 用紙余白
                Case colorKeys.Grid : SpgDrawingConfig.GridLightColor = _colors(aColorKey)                            ' グリッド
                Case colorKeys.BlockBorder : SpgDrawingConfig.GridColor = _colors(aColorKey)                          ' ブロック
                Case colorKeys.SystemBorder : SpgDrawingConfig.SystemBorderColor = _colors(aColorKey)                 ' システム境界
                Case colorKeys.PageCenter : SpgDrawingConfig.PageCenterColor = _colors(aColorKey)                     ' 用紙センター
                Case colorKeys.Ref_2way : SpgDrawingConfig.RefrigerantTube_2way = _colors(aColorKey)                  ' 冷媒管(2方向)
                Case colorKeys.Ref_3way : SpgDrawingConfig.RefrigerantTube_3way = _colors(aColorKey)                  ' 冷媒管(3方向)
                Case colorKeys.ControlWire : SpgDrawingConfig.ControlWire = _colors(aColorKey)                        ' 制御線
                Case colorKeys.GroupingWire : SpgDrawingConfig.GroupingWire = _colors(aColorKey)                      ' 集約制御線
                Case colorKeys.PowerSupply_Single : SpgDrawingConfig.PowerSupplyWire_Single = _colors(aColorKey)      ' 主電源1
                Case colorKeys.PowerSupply_Multiple : SpgDrawingConfig.PowerSupplyWire_Multiple = _colors(aColorKey)  ' 主電源2以上
            End Select
        Next
        With systemDiagramSectionListView
            For Each anItem As ListViewItem In .Items
                Dim aKey As SystemDiagramSectionKeys = CType(anItem.Tag, SystemDiagramSectionKeys)
                ' Writes the checked state for each listed section; sections outside the listed
                ' key range are left as they were.
                _root.AppConfig.PrintSystemDiagramSection(aKey) = anItem.Checked
            Next
        End With
        ' 冷媒配管系統図欄印刷設定レベルを判断する
        If systemDiagramRadioButton1.Checked = True Then
            ' 1. では、系統図を出力
            _root.AppConfig.SystemDiagramPrintMode = SystemDiagramPrintModeKeys.系統図
        Else
            ' 2. では、コメント出力
            _root.AppConfig.SystemDiagramPrintMode = SystemDiagramPrintModeKeys.コメント
        End If
    End Sub

    '常に取り消されるボタンをクリック時
    Private Sub cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles cancel_Button.Click
        ' Nothing is written back here, so edits held in `_colors` and in the controls are
        ' discarded.
        Me.Close()
    End Sub

    '画面を閉じるとき
    Private Sub Option_Dialog_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' 画面の位置情報を保存
        _root.AppConfig.SetFormBounds(Me)
    End Sub

    '設定を読み込む
    Private Sub Option_Dialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The swatches are first built here at Load, after the constructor has filled `_colors`.
        RefreshListViewImage()
    End Sub

    ''' <summary>
    ''' 色選択
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub colorSetting_Button_Click(sender As System.Object, e As System.EventArgs) Handles colorSetting_Button.Click
        If colorListView.SelectedItems.Count = 0 Then Return
        Dim aColorKey As colorKeys
        Using aColorDialog As New ColorDialog
        With aColorDialog
            ' Only the first selected item is used. The dialog opens preset to that key's current
            ' working color.
            aColorKey = CType(colorListView.SelectedItems(0).Tag, colorKeys)
            .Color = _colors(aColorKey)
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' Only the working copy changes, and it reaches SpgDrawingConfig only through
                ' RefrectionOptons on OK. The refresh redraws that swatch with the new color.
                _colors(aColorKey) = .Color
                RefreshListViewImage()
            End If
        End With
        End Using
    End Sub

    '完了時
    Private Sub ok_Button_Click(sender As System.Object, e As System.EventArgs) Handles ok_Button.Click
        RefrectionOptons()
    End Sub

    ''' <summary>
    ''' フォルダー参照
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BrowseButton_Click(sender As System.Object, e As System.EventArgs) Handles textOutputFolderBrowseButton.Click, projectDataFolderBrowseButton.Click, dxfOutputFolderBrowseButton.Click
        Using aFolderDialog As New FolderBrowserDialog
        With aFolderDialog
            Dim aButton As System.Windows.Forms.TextBox = Nothing
            ' One handler serves all three browse buttons, and the sender's identity picks which
            ' text box to fill.
            If sender Is projectDataFolderBrowseButton Then
                aButton = Me.projectDataFolderTextBox
            ElseIf sender Is textOutputFolderBrowseButton Then
                aButton = Me.textExportFolderTextBox
            ElseIf sender Is dxfOutputFolderBrowseButton Then
                aButton = Me.dxfExportFolderTextBox
            End If

            ' The dialog starts at the path currently typed in the box, and the box changes only
            ' when the user confirms a folder.
            .SelectedPath = aButton.Text
            .Description = "フォルダを選択してください。"
            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                aButton.Text = .SelectedPath
            End If
        End With
        End Using
    End Sub

    Private Sub colorListView_DoubleClick(sender As Object, e As System.EventArgs) Handles colorListView.DoubleClick
        ' Double-clicking an item runs the same handler as the color button, via the button's
        ' click.
        If colorListView.SelectedItems.Count > 0 Then
            colorSetting_Button.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' 位置設定押下時
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub positionSetting_Button_Click(sender As System.Object, e As System.EventArgs) Handles positionSetting_Button.Click
        Dim aDialog As New CommentSettingsDialog(_root)
        ' Opened modally with this dialog as owner. Its result does not change anything here.
        Dim aResult As System.Windows.Forms.DialogResult = aDialog.ShowDialog(Me)
        If aResult = DialogResult.OK Then
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
        aDialog.Dispose()
    End Sub

    ''' <summary>
    ''' 履歴情報の消去確認
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub clearRecentFilesButton_Click(sender As System.Object, e As System.EventArgs) Handles clearRecentFilesButton.Click
        ' The confirmation joins message entries 2 and 3 of the 画面_環境設定 text with a line break.
        Dim message As String = _root.TextManager.GetText(TextResourceKeys.画面_環境設定, TestResourceOffsetKeys.Message, 2)
        message = message & vbNewLine & _root.TextManager.GetText(TextResourceKeys.画面_環境設定, TestResourceOffsetKeys.Message, 3)
        ' The second button (No) is the default, so pressing Enter does not clear the history.
        If MessageBox.Show(message, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' The stored history is cleared first, then the main window's list is refreshed so it
            ' no longer shows the removed entries.
            _root.Documents.ClearFileAccessHistrys()
            _root.MainWindow.RefreshDocumentFileAccessHistrys()
        End If
    End Sub

    Private Sub colorListView_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles colorListView.SelectedIndexChanged
        ' The color button is enabled only while an item is selected, including after a rebuild
        ' clears the selection.
        Me.colorSetting_Button.Enabled = (Me.colorListView.SelectedItems.Count > 0)
    End Sub

End Class
End Namespace
