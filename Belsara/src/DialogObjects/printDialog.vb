' A modal print dialog that lets the user choose a printer, paper, margins, colour mode, a date
' line and which documents to output, then prints them, previews them or writes them into one PDF
' file. The constructor fills the controls from the installed printers, the document's
' PrintSetting and the saved dialog settings, and it makes sure every tubing system has
' system-diagram print items. ReadPrintItem rebuilds the check tree, where each top-level node is
' tagged with a ready PrintDocumentBase, except the system-diagram group, whose Tag is Nothing and
' whose children carry SystemDiaglamPrintItem objects. OnPrintButton_Click walks that tree in
' order, configures each checked item through InitPrintItem and sends it to the chosen output.
' WritePrintSetting copies the controls back into the document before every output and when the
' dialog closes.
Option Strict On
Option Explicit On
Imports Belsara.DocumentObjects
Imports Belsara.Utilitys
Imports Talvato

Namespace DialogObjects
Friend Class printDialog
    Inherits DialogBase

    ''' <summary>
    ''' Maps each date-class key to its display text; a SortedList keeps the entries in key order,
    ''' and that order is the order of the combo items.
    ''' </summary>
    Private _dateClassList As SortedList(Of DateClassKeys, String) = Nothing
    ''' <summary>
    ''' True while the constructor fills the controls, so that
    ''' paperSizeComboBox_SelectedIndexChanged does not write settings or rebuild the tree from
    ''' half-set controls.
    ''' </summary>
    Private _nowLoading As Boolean = False
    Private _firstActivate As Boolean = False

    Public Sub New(ByVal root As Root)
        MyBase.New(root)

        Me.InitializeComponent()
        Me.InitializeForm()

        ' Set only after InitializeComponent/InitializeForm, so the guard covers every control
        ' change made from here to the end of the constructor.
        _nowLoading = True

        root.TextManager.InitializeWindow(Me)
        Me.Size = _root.AppConfig.GetFormSize(Me)
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        _root.AppConfig.SetFormPosInScreen(Me)

        'プリンター名リストを設定する
        Dim p As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument
        Dim szName As String = ""

        ' A new PrintDocument starts on the system default printer, so that printer's entry
        ' becomes the selected one while the names are added.
        For Each szName In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            Me.printerComboBox.Items.Add(szName)
            If szName = p.PrinterSettings.PrinterName Then
                Me.printerComboBox.SelectedIndex = Me.printerComboBox.Items.Count - 1
            End If
        Next

        ' Falls back to the first printer when the default printer is not in the list; with no
        ' printers installed the combo stays empty and unselected.
        If Me.printerComboBox.SelectedIndex < 0 And Me.printerComboBox.Items.Count > 0 Then
            Me.printerComboBox.SelectedIndex = 0
        End If

        '日付区分のリストを設定する
        Me._dateClassList = New SortedList(Of DateClassKeys, String)
        ' The combo index is later cast straight to DateClassKeys and back, so the items must
        ' appear in the enum's numeric order, which the sorted keys provide whatever order these
        ' Add calls use.
        Me._dateClassList.Add(DateClassKeys.None, Me._root.TextManager.GetText( _
                TextResourceKeys.画面_印刷, TestResourceOffsetKeys.ComboBox, 2))
        Me._dateClassList.Add(DateClassKeys.System, Me._root.TextManager.GetText( _
                TextResourceKeys.画面_印刷, TestResourceOffsetKeys.ComboBox, 0))
        Me._dateClassList.Add(DateClassKeys.Input, Me._root.TextManager.GetText( _
                TextResourceKeys.画面_印刷, TestResourceOffsetKeys.ComboBox, 1))

        Dim i As String
        For Each i In Me._dateClassList.Values
            Me.dateClassComboBox.Items.Add(i)
        Next

        ' Image 0 marks a printable document node and image 1 marks the system-diagram group and
        ' its children; ReadPrintItem relies on this order.
        Me.printItemImageList.Images.Add(Belsara.Properties.Resources.Document_H_Text)
        Me.printItemImageList.Images.Add(Belsara.Properties.Resources.Document_H_Line)
        Me.printItemTreeView.ImageList = Me.printItemImageList

        '用紙リストを設定する
        Dim b As System.Drawing.Printing.PaperSize
        ' Only A3, A4, B4 and B5 are offered, taken from the default printer's paper list rather
        ' than from the printer chosen later; A4 is preselected when that printer has it.
        For Each b In p.PrinterSettings.PaperSizes
            Select Case b.Kind
                Case Drawing.Printing.PaperKind.A3, Drawing.Printing.PaperKind.A4, Drawing.Printing.PaperKind.B4, Drawing.Printing.PaperKind.B5
                    Me.paperSizeComboBox.Items.Add(b)
                    If b.Kind = Printing.PaperKind.A4 Then
                        Me.paperSizeComboBox.SelectedIndex = Me.paperSizeComboBox.Items.Count - 1
                    End If
            End Select
        Next

        '印刷項目をセットする場合は、ここで、印刷項目をセットする
        If Me._document.SystemDiagramPrintItems.Count = 0 Then
            Me.InitializeSystemDiagramPrintItems()
        Else
            '保存されている系統図印刷項目に存在しないもの＝新たに作成された系統図に対する印刷項目をセットする
            Dim foundFlag As Boolean
            ' For saved items, each tubing system that appears in some item's details gets that
            ' item's block count raised to fit its current size; a system that appears in no item
            ' gets new items of its own.
            For Each ts As TubingSystem In Me._document.TubingSystems
                foundFlag = False
                ' Every saved item is searched, so one tubing system that appears in several items
                ' raises the block count of each of them.
                For Each sdpi As SystemDiaglamPrintItem In Me._document.SystemDiagramPrintItems
                    For Each pid As PrintItemDetail In sdpi.Details
                        If pid.TubingSystem Is ts Then
                            '印刷ブロック数を改めて求める
                            Dim tmpBlockCount As Integer = 0
                            ' The block count is the larger of the border's width and height in
                            ' whole units of 200; for example X2 = 850 and Y2 = 420 give 4 and 2,
                            ' so 4 blocks.
                            Dim tmpHSize As Integer = CInt(CLng(ts.BorderRect.X2) \ CLng(200))
                            Dim tmpVSize As Integer = CInt(CLng(ts.BorderRect.Y2) \ CLng(200))

                            If tmpHSize > tmpVSize Then
                                tmpBlockCount = tmpHSize
                            Else
                                tmpBlockCount = tmpVSize
                            End If
                            ' The count only ever grows here, so a block count that was saved or
                            ' edited to a larger value is kept.
                            If tmpBlockCount > sdpi.BlockCount Then
                                sdpi.BlockCount = tmpBlockCount
                            End If

                            foundFlag = True
                            ' Leaves only the detail loop of this item; the outer loop goes on to
                            ' the next saved item.
                            Exit For
                        End If
                    Next
                Next

                If Not foundFlag Then
                    Call Me.InitializeSystemDiagramPrintItems(ts)
                End If
            Next
        End If

        ' Settings are read in this order: document settings, colour availability for the chosen
        ' printer, a default quality, then the saved dialog settings, which may override any of
        ' them.
        Me.ReadPrintSetting()
        Me.InitColorRadioButtons()

        Me.qualityComboBox.SelectedIndex = 1

        Me._root.AppConfig.GetPrintDialogSettings(Me)
        If Me.dateClassComboBox.SelectedItem Is Nothing AndAlso Me.dateClassComboBox.Items.Count > 0 Then
            Me.dateClassComboBox.SelectedItem = Me.dateClassComboBox.Items(0)
        End If

        ' Guarantees one colour mode is chosen even when the saved settings checked neither
        ' button.
        If Not Me.monochromeRadioButton.Checked And Not Me.colorRadioButton.Checked Then
            Me.monochromeRadioButton.Checked = True
        End If

        Root.SetHelpTopic(Me, HelpTopicIDs.印刷_印刷)

        ' From here on, a change of paper size writes the settings and rebuilds the print tree.
        _nowLoading = False
    End Sub

    ''' <summary>
    ''' Returns OK even when nothing was printed; the settings are saved by the FormClosed handler.
    ''' </summary>
    Private Sub closeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles closeButton.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' After a confirmed edit only the check tree is rebuilt from the document's system-diagram
    ''' items; checked states of nodes whose path still exists are kept.
    ''' </summary>
    Private Sub editOfSystemChartPrintItemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editOfSystemChartPrintItemButton.Click
        Dim f As printItemEditDialog = New printItemEditDialog(_root)
        Dim result As DialogResult = f.ShowDialog

        If result = System.Windows.Forms.DialogResult.OK Then
            Me.ReadPrintItem()
        End If

    End Sub

    ''' <summary>
    ''' Copies the document's PrintSetting into the controls; margins are shown without decimals, so
    ''' 10.6 appears as "11".
    ''' </summary>
    Private Sub ReadPrintSetting()
        Dim printSetting As PrintSetting = Me._document.PrintSetting
        With printSetting
            Me.sendToTextBox.Text = .SendTo
            ' An empty company name in the document falls back to the application-wide company
            ' name.
            If .CompanyName.Length > 0 Then
                Me.companyNameTextBox.Text = .CompanyName
            Else
                Me.companyNameTextBox.Text = Me._root.AppConfig.CompanyName
            End If
            Me.marginLeftTextBox.Text = .MarginLeft.ToString("0")
            Me.marginTopTextBox.Text = .MarginTop.ToString("0")
            Me.marginRightTextBox.Text = .MarginRight.ToString("0")
            Me.marginBottomTextBox.Text = .MarginBottom.ToString("0")
            ' The picker keeps its current value unless the key is Input; SelectedIndexChanged
            ' then sets today's date for System and hides the picker for None.
            Me.dateClassComboBox.SelectedIndex = CInt(.DateClassKey)
            If .DateClassKey = DateClassKeys.Input Then
                Me.dateTimePicker.Value = .DateValue
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes the controls back into the document's PrintSetting; DateValue is stored whatever date
    ''' class is chosen.
    ''' </summary>
    Private Sub WritePrintSetting()
        Dim printSetting As PrintSetting = Me._document.PrintSetting

        With printSetting
            .SendTo = Me.sendToTextBox.Text
            .CompanyName = Me.companyNameTextBox.Text
            .MarginLeft = ConvertValue.ToDouble(Me.marginLeftTextBox.Text)
            .MarginTop = ConvertValue.ToDouble(Me.marginTopTextBox.Text)
            .MarginRight = ConvertValue.ToDouble(Me.marginRightTextBox.Text)
            .MarginBottom = ConvertValue.ToDouble(Me.marginBottomTextBox.Text)
            ' The inverse of ReadPrintSetting's cast: the combo index is taken as the enum value.
            .DateClassKey = CType(Me.dateClassComboBox.SelectedIndex, DocumentObjects.DateClassKeys)
            .DateValue = Me.dateTimePicker.Value
            ' With no paper selected the setting falls back to A4.
            If Not Me.paperSizeComboBox.SelectedItem Is Nothing Then
                .PaperSize = CType(CType(Me.paperSizeComboBox.SelectedItem, System.Drawing.Printing.PaperSize).Kind, Drawing.Printing.PaperKind)
            Else
                .PaperSize = System.Drawing.Printing.PaperKind.A4
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds the print-item tree from scratch while keeping the user's checks: states are saved
    ''' by FullPath before the nodes are cleared and written back to nodes with the same path
    ''' afterwards. New nodes default to unchecked.
    ''' </summary>
    Private Sub ReadPrintItem()
        With Me.printItemTreeView
            .BeginUpdate()

            '現在のノードの状況を記憶する
            Dim treeNodesDic As SortedList(Of String, Boolean) = New SortedList(Of String, Boolean)
            ' Only two levels exist (the system-diagram group and its items), so the snapshot
            ' covers the whole tree.
            For Each currentTn As TreeNode In .Nodes
                treeNodesDic.Add(currentTn.FullPath, currentTn.Checked)
                If currentTn.Nodes.Count > 0 Then
                    For Each currentChildTn As TreeNode In currentTn.Nodes
                        ' When two child nodes share a path, only the first one's state is kept
                        ' and later restored to both.
                        If Not treeNodesDic.ContainsKey(currentChildTn.FullPath) Then
                            treeNodesDic.Add(currentChildTn.FullPath, currentChildTn.Checked)
                        End If
                    Next
                End If
            Next

            '一旦クリア
            .Nodes.Clear()

            ' Each rebuild creates fresh PrintDocumentBase instances, so the objects used for one
            ' output run are never reused in the next.
            Dim targetTn As TreeNode = Nothing
            Dim printDocumentBase As PrintObjects.PrintDocumentBase = Nothing

            '表紙
            printDocumentBase = New PrintObjects.PrintCoverSheet(Me._root)
            targetTn = .Nodes.Add(printDocumentBase.ToString)
            targetTn.Tag = printDocumentBase

            '機器リスト
            printDocumentBase = New PrintObjects.PrintEquipmentList(Me._root)
            targetTn = .Nodes.Add(printDocumentBase.ToString)
            targetTn.Tag = printDocumentBase

            '系統図
            Dim systemDiagignalTn As TreeNode
            Dim sdTn As TreeNode
            ' The group node's Tag stays Nothing; every other method recognises the system-diagram
            ' group by that Nothing Tag.
            systemDiagignalTn = .Nodes.Add(Me._root.TextManager.GetText(TextResourceKeys.画面_印刷, TestResourceOffsetKeys.CheckBox, 8))
            With systemDiagignalTn
                .Tag = Nothing
            End With
            Dim tmp As SystemDiaglamPrintItem
            For Each tmp In Me._document.SystemDiagramPrintItems
                ' Child nodes follow the order of the document's item collection, which is also
                ' the print order.
                sdTn = systemDiagignalTn.Nodes.Add(tmp.Text)
                sdTn.Tag = tmp
            Next
            systemDiagignalTn.Expand()

            '集計表
            printDocumentBase = New PrintObjects.PrintTotalTable(Me._root)
            targetTn = .Nodes.Add(printDocumentBase.ToString)
            targetTn.Tag = printDocumentBase

            '集計表（詳細）
            printDocumentBase = New PrintObjects.PrintTotalTableDetails(Me._root)
            targetTn = .Nodes.Add(printDocumentBase.ToString)
            targetTn.Tag = printDocumentBase

            '制御機器リストまたは制御機器選定（制御機器選定は未定のため、リストで出力する）
            If Me._root.ActiveDocument.IntelligentControllers.Count > 0 Or Me._root.ActiveDocument.SystemControllers.Count > 0 _
                    Or Me._root.ActiveDocument.MultiControllers.Count > 0 Then
                printDocumentBase = New PrintObjects.PrintControllerTable(Me._root)
                targetTn = .Nodes.Add(printDocumentBase.ToString)
                targetTn.Tag = printDocumentBase
            End If

            '計算
            printDocumentBase = New PrintObjects.PrintCalculationTable(Me._root)
            targetTn = .Nodes.Add(printDocumentBase.ToString)
            targetTn.Tag = printDocumentBase

            'エラーリスト
            Dim errorListCount As Integer = 0
            ' The error-list node appears only when at least one tubing system has errors.
            For Each ts As TubingSystem In Me._root.ActiveDocument.TubingSystems
                If ts.ErrorLists.Count > 0 Then
                    errorListCount += ts.ErrorLists.Count
                End If
            Next
            If errorListCount > 0 Then
                printDocumentBase = New PrintObjects.PrintErrorList(Me._root)
                targetTn = .Nodes.Add(printDocumentBase.ToString)
                targetTn.Tag = printDocumentBase
                ' Checked by default when it first appears; if the node existed before the
                ' rebuild, its saved state overrides this.
                targetTn.Checked = True
            End If

            Dim tn As TreeNode
            Dim childTn As TreeNode
            ' Document nodes get image 0; the group node and all its children get image 1, and the
            ' selected image matches so the icon does not change on selection.
            For Each tn In .Nodes
                If tn.Tag Is Nothing Then
                    tn.ImageIndex = 1
                Else
                    tn.ImageIndex = 0
                End If
                tn.SelectedImageIndex = tn.ImageIndex
                For Each childTn In tn.Nodes
                    childTn.ImageIndex = 1
                    childTn.SelectedImageIndex = childTn.ImageIndex
                Next
            Next

            '復元する
            For Each tn In .Nodes
                ' Restoring runs after the tree is fully built, so the group node's AfterCheck
                ' cascade sets its children first and their own saved states then replace that.
                If treeNodesDic.ContainsKey(tn.FullPath) Then
                    tn.Checked = treeNodesDic.Item(tn.FullPath)
                End If
                If tn.Nodes.Count > 0 Then
                    For Each childTn In tn.Nodes
                        If treeNodesDic.ContainsKey(childTn.FullPath) Then
                            childTn.Checked = treeNodesDic.Item(childTn.FullPath)
                        End If
                    Next
                End If
            Next

            .EndUpdate()

        End With
    End Sub

    ''' <summary>
    ''' With no argument, every saved system-diagram item is discarded and items are rebuilt for all
    ''' tubing systems; with a system given, items are only added for that system and the existing
    ''' ones are kept.
    ''' </summary>
    Private Sub InitializeSystemDiagramPrintItems(Optional ByVal targetTs As TubingSystem = Nothing)
        If IsNothing(targetTs) Then
            Me._document.SystemDiagramPrintItems.Clear()
        End If

        '印刷項目をセットする場合は、ここで、印刷項目をセットする
        Dim tmpSdPrintItem As SystemDiaglamPrintItem
        Dim tmpPrintItemDetail As PrintItemDetail
        Dim tmpBlockCount As Integer
        Dim tmpHSize As Integer
        Dim tmpVSize As Integer
        For Each ts As TubingSystem In Me._document.TubingSystems
            ' Each matching system gets one item per input mode that has a title: refrigerant
            ' piping, control wiring and power wiring, in that order.
            If targetTs Is Nothing Or ts Is targetTs Then
                ' The loop runs up to the value 3; any value there that is not one of the three
                ' named modes gets no title and adds no item.
                For inputMode As InputModeTypes = InputModeTypes.冷媒配管 To CType(3, InputModeTypes)
                    'ブロックの存在チェック
                    Dim title As String = ""
                    Select Case inputMode
                        Case InputModeTypes.冷媒配管
                            title = Me._root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図)
                        Case InputModeTypes.操作配線
                            title = Me._root.TextManager.GetText(TextResourceKeys.印刷_操作配線系統図)
                        Case InputModeTypes.電源配線
                            title = Me._root.TextManager.GetText(TextResourceKeys.印刷_電源配線系統図)
                    End Select

                    If title.Length > 0 Then
                        tmpSdPrintItem = Me._document.SystemDiagramPrintItems.Add
                        ' For example a system named "A" gives the label "A - [" plus the mode
                        ' title plus "]".
                        tmpSdPrintItem.Text = ts.Text & " - [" & title & "]"
                        tmpPrintItemDetail = New PrintItemDetail( _
                                ts, _
                                inputMode, _
                                New DrawingObjects.SdoPoint(0, 0))
                        tmpSdPrintItem.Details.Add(tmpPrintItemDetail)

                        ' The same 200-unit block rule as in the constructor; a new item starts
                        ' with one detail anchored at (0, 0) and its block count taken from the
                        ' system border.
                        tmpBlockCount = 0
                        tmpHSize = CInt(CLng(ts.BorderRect.X2) \ CLng(200))
                        tmpVSize = CInt(CLng(ts.BorderRect.Y2) \ CLng(200))

                        If tmpHSize > tmpVSize Then
                            tmpBlockCount = tmpHSize
                        Else
                            tmpBlockCount = tmpVSize
                        End If
                        If tmpBlockCount > tmpSdPrintItem.BlockCount Then
                            tmpSdPrintItem.BlockCount = tmpBlockCount
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills the system-diagram list view with one row per saved item, each row tagged with its
    ''' item.
    ''' </summary>
    Private Sub ReadSystemDiagramPrintItem()
        Me.systemDiagramPrintItemListView.Items.Clear()

        '保存されているデータをリストにセットする
        Dim li As ListViewItem = Nothing
        For Each sdpi As SystemDiaglamPrintItem In Me._document.SystemDiagramPrintItems
            li = Me.systemDiagramPrintItemListView.Items.Add(sdpi.Text)
            li.Tag = sdpi
        Next
    End Sub

    ''' <summary>
    ''' Print and preview share OnPrintButton_Click and differ only in output mode; no file path is
    ''' needed for either.
    ''' </summary>
    Private Sub printButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles printButton.Click
        Me.OnPrintButton_Click(Belsara.PrintObjects.PrintDocumentBase.OutputModes.Print, Nothing)
    End Sub

    Private Sub printPreviewButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles printPreviewButton.Click
        Me.OnPrintButton_Click(Belsara.PrintObjects.PrintDocumentBase.OutputModes.Preview, Nothing)
    End Sub

    ''' <summary>
    ''' Asks for a PDF path, writes every checked document into one PDF file, then opens the file
    ''' with the program the shell associates with PDF.
    ''' </summary>
    Private Sub pdfOutputButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pdfOutputButton.Click
        Dim fileDialog As SaveFileDialog = New SaveFileDialog()

        Dim defaultFileName As String
        ' The suggested name is the document's default save-as name with a .pdf extension, in the
        ' same folder.
        defaultFileName = IO.Path.GetFileNameWithoutExtension(Me._document.GetSaveAsDefaultFilePath) & ".pdf"

        fileDialog.InitialDirectory = IO.Path.GetDirectoryName(Me._document.GetSaveAsDefaultFilePath)
        fileDialog.FileName = IO.Path.GetFileName(defaultFileName)
        fileDialog.DefaultExt = ".pdf"
        fileDialog.Filter = "PDF File (*.pdf)|*.pdf"
        If fileDialog.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Repaints the dialog after the file dialog closes, before the long output run.
            Me.Refresh()
            Me.OnPrintButton_Click(Belsara.PrintObjects.PrintDocumentBase.OutputModes.PDF, fileDialog.FileName)

            'ファイルを開く
            If IO.File.Exists(fileDialog.FileName) Then
                Try
                    ' A failure to open the file is only reported; the PDF itself was already
                    ' saved.
                    Call System.Diagnostics.Process.Start(fileDialog.FileName)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End Try
            End If
        End If
        fileDialog.Dispose()
    End Sub

    ''' <summary>
    ''' Runs one output pass over the checked tree items in tree order. Preview gathers the
    ''' documents into one preview dialog, PDF adds their pages to one shared PDF document, and
    ''' Print sends each one to the printer as soon as it is set up.
    ''' </summary>
    Private Sub OnPrintButton_Click(ByVal outputMode As Belsara.PrintObjects.PrintDocumentBase.OutputModes, ByVal pdfFilePath As String)
        Me.Cursor = Cursors.WaitCursor

        Dim printPreviewDialog As CustomPrintPreviewDialog = Nothing
        Dim pdfDocument As C1.C1Pdf.C1PdfDocument = Nothing

        ' Preview and PDF need a container that collects all documents before anything is shown or
        ' saved; Print needs none.
        Select Case outputMode
            Case Belsara.PrintObjects.PrintDocumentBase.OutputModes.Preview
                printPreviewDialog = New CustomPrintPreviewDialog(Me._root)

            Case Belsara.PrintObjects.PrintDocumentBase.OutputModes.PDF
                ' Pages are cleared so that the first page written comes from the first printed
                ' document.
                pdfDocument = New C1.C1Pdf.C1PdfDocument(Drawing.Printing.PaperKind.A4)
                pdfDocument.FontType = C1.C1Pdf.FontTypeEnum.Embedded
                pdfDocument.Pages.Clear()
        End Select

        ' Settings are saved before output so the document and the dialog settings match what is
        ' printed.
        Me.WritePrintSetting()
        Me._root.AppConfig.SetPrintDialogSettings(Me)

        Try
            '印刷
            For Each tn As TreeNode In Me.printItemTreeView.Nodes
                ' A Nothing Tag marks the system-diagram group; each checked child gets its own
                ' new PrintSystemDiagram built from its item.
                If tn.Tag Is Nothing Then
                    '系統図
                    For Each sdpiTn As TreeNode In tn.Nodes
                        If sdpiTn.Checked Then
                            Dim sdpi As SystemDiaglamPrintItem = DirectCast(sdpiTn.Tag, SystemDiaglamPrintItem)

                            Dim printDocumentBase As PrintObjects.PrintDocumentBase = Nothing
                            printDocumentBase = New PrintObjects.PrintSystemDiagram(Me._root, sdpi)
                            Me.InitPrintItem(printDocumentBase, outputMode, pdfDocument)

                            If outputMode = Belsara.PrintObjects.PrintDocumentBase.OutputModes.Preview Then
                                printPreviewDialog.AddPrintDocument(printDocumentBase)
                            Else
                                ' In PDF mode, Print renders into the shared PDF document that
                                ' InitPrintItem passed to the item, because that mode uses a
                                ' PreviewPrintController.
                                printDocumentBase.Print()
                            End If
                        End If
                    Next
                Else
                    If tn.Checked Then
                        Dim printDocumentBase As PrintObjects.PrintDocumentBase = DirectCast(tn.Tag, PrintObjects.PrintDocumentBase)

                        Me.InitPrintItem(printDocumentBase, outputMode, pdfDocument)

                        If outputMode = Belsara.PrintObjects.PrintDocumentBase.OutputModes.Preview Then
                            printPreviewDialog.AddPrintDocument(printDocumentBase)
                        Else
                            printDocumentBase.Print()
                        End If

                    End If
                End If
            Next

            If outputMode = Belsara.PrintObjects.PrintDocumentBase.OutputModes.Preview Then
                ' Display the dialog.
                If printPreviewDialog.PrintDocuments.Count > 0 Then
                    ' The preview opens on the first collected document; when nothing was
                    ' collected the dialog is disposed without being shown.
                    printPreviewDialog.printItemToolStripComboBox.SelectedItem = printPreviewDialog.printItemToolStripComboBox.Items(0)
                    printPreviewDialog.ShowDialog()
                End If
                printPreviewDialog.Dispose()
                printPreviewDialog = Nothing
            ElseIf Not IsNothing(pdfDocument) Then
                ' The PDF is saved only after all items were written; an exception on any item
                ' skips the rest, and no file is saved.
                pdfDocument.Save(pdfFilePath)
                pdfDocument.Dispose()
                pdfDocument = Nothing
            End If

        Catch ex As Exception
            ' The cursor is reset before the message box so the box does not show the wait cursor.
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        ' Rebuilding the tree swaps in new PrintDocumentBase objects for the next run and keeps
        ' the user's checks.
        Me.ReadPrintItem()
        Me.RefreshButtonEnabled()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies the dialog's printer, paper, colour and margin choices into one print item and
    ''' attaches the output mode and PDF document. For a cover sheet it also builds the numbered
    ''' list of the other documents being output.
    ''' </summary>
    Private Sub InitPrintItem(ByVal printItem As Belsara.PrintObjects.PrintDocumentBase, ByVal outputMode As Belsara.PrintObjects.PrintDocumentBase.OutputModes, ByVal pdfDocument As C1.C1Pdf.C1PdfDocument)
        printItem.PrintDocument.PrinterSettings.PrinterName = Me.printerComboBox.Text
        printItem.PrintDocument.PrinterSettings.DefaultPageSettings.Color = False
        Dim tt As Boolean = printItem.PrintDocument.PrinterSettings.IsValid
        ' Anything other than Print, which means Preview or PDF, renders through a
        ' PreviewPrintController instead of the printer.
        If outputMode <> Belsara.PrintObjects.PrintDocumentBase.OutputModes.Print Then
            printItem.PrintDocument.PrintController = New System.Drawing.Printing.PreviewPrintController
        Else
            printItem.PrintDocument.PrintController = New System.Drawing.Printing.StandardPrintController
        End If
        ' The paper size object comes from the default printer's list built in the constructor.
        printItem.PrintDocument.DefaultPageSettings.PaperSize = DirectCast(Me.paperSizeComboBox.SelectedItem, System.Drawing.Printing.PaperSize)
        printItem.PrintDocument.DefaultPageSettings.Color = Me.colorRadioButton.Checked
        ' The margin text is converted with CInt, so a non-numeric entry throws, and
        ' OnPrintButton_Click reports it; the Margins order is left, right, top, bottom.
        printItem.Margins = New System.Drawing.Printing.Margins( _
                CInt(Me.marginLeftTextBox.Text), _
                CInt(Me.marginRightTextBox.Text), _
                CInt(Me.marginTopTextBox.Text), _
                CInt(Me.marginBottomTextBox.Text) _
                )
        printItem.OutputMode = outputMode
        printItem.PdfDocument = pdfDocument

        If TypeOf printItem Is Belsara.PrintObjects.PrintCoverSheet Then
            '表紙
            Dim coverSheet As Belsara.PrintObjects.PrintCoverSheet = DirectCast(printItem, Belsara.PrintObjects.PrintCoverSheet)
            ' Numbers run from 1 in tree order; for example, with the cover, equipment list and
            ' two diagrams checked, the list becomes 1 = equipment list, 2 = system diagrams.
            coverSheet.DocumentNames.Clear()
            For Each tn As TreeNode In Me.printItemTreeView.Nodes
                If tn.Tag Is Nothing Then
                    '系統図
                    For Each childTn As TreeNode In tn.Nodes
                        If childTn.Checked Then
                            ' The whole system-diagram group adds one entry, however many of its
                            ' children are checked.
                            coverSheet.DocumentNames.Add(coverSheet.DocumentNames.Count + 1, Me._root.TextManager.GetText(TextResourceKeys.画面_印刷, TestResourceOffsetKeys.CheckBox, 8))
                            Exit For
                        End If
                    Next
                Else
                    If tn.Checked Then
                        ' The cover sheet leaves itself out of the list, because its own node's
                        ' Tag is the item being set up.
                        If tn.Tag IsNot printItem Then
                            coverSheet.DocumentNames.Add(coverSheet.DocumentNames.Count + 1, tn.Text)
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Settings and window bounds are saved however the dialog is closed.
    ''' </summary>
    Private Sub printDialog_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.WritePrintSetting()
        Me._root.AppConfig.SetPrintDialogSettings(Me)
        Me._root.AppConfig.SetFormBounds(Me)
    End Sub

    ''' <summary>
    ''' Checking or unchecking the group node copies that state to all its children; each child's
    ''' own AfterCheck then only refreshes the buttons, since a child's Tag is never Nothing.
    ''' </summary>
    Private Sub printItemTreeView_AfterCheck(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles printItemTreeView.AfterCheck
        '親を指定した場合、子供にもチェックがつくようにする
        If e.Node.Tag Is Nothing Then
            Dim tn As TreeNode
            For Each tn In e.Node.Nodes
                tn.Checked = e.Node.Checked
            Next
        End If

        Me.RefreshButtonEnabled()
    End Sub

    ''' <summary>
    ''' Checks every top-level node; the group's cascade checks all system diagrams as well.
    ''' </summary>
    Private Sub selectAllPrintItemButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selectAllPrintItemButton.Click
        For Each tn As TreeNode In Me.printItemTreeView.Nodes
            tn.Checked = True
        Next
    End Sub

    ''' <summary>
    ''' System shows today's date read-only, Input lets the user pick a date, and None hides the
    ''' picker.
    ''' </summary>
    Private Sub dateClassComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dateClassComboBox.SelectedIndexChanged
        Select Case Me.dateClassComboBox.SelectedIndex
            Case CInt(DateClassKeys.None)
                Me.dateTimePicker.Visible = False
            Case CInt(DateClassKeys.Input)
                Me.dateTimePicker.Visible = True
                Me.dateTimePicker.Enabled = True
            Case CInt(DateClassKeys.System)
                Me.dateTimePicker.Visible = True
                Me.dateTimePicker.Enabled = False
                Me.dateTimePicker.Value = DateTime.Today
        End Select
    End Sub

    ''' <summary>
    ''' Runs after the constructor has filled the controls, so the first write stores the resolved
    ''' defaults (such as the fallback company name and the chosen paper) in the document before the
    ''' tree is built.
    ''' </summary>
    Private Sub printDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.WritePrintSetting()
        Me._root.AppConfig.SetPrintDialogSettings(Me)
        Me.ReadPrintItem()
        Me.ReadSystemDiagramPrintItem()

        Me.RefreshButtonEnabled()
    End Sub

    Private Sub printerSettingsButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles printerSettingsButton.Click
        Dim printDocument As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument()
    End Sub

    ''' <summary>
    ''' The colour choice is checked again for each newly selected printer.
    ''' </summary>
    Private Sub printerComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles printerComboBox.SelectedIndexChanged
        Me.InitColorRadioButtons()
    End Sub

    ''' <summary>
    ''' When the chosen printer cannot print in colour, the colour option is disabled and a colour
    ''' choice falls back to monochrome; a colour-capable printer leaves the current choice
    ''' unchanged.
    ''' </summary>
    Private Sub InitColorRadioButtons()
        Dim printDocument As System.Drawing.Printing.PrintDocument = New System.Drawing.Printing.PrintDocument
        printDocument.PrinterSettings.PrinterName = Me.printerComboBox.Text
        If printDocument.PrinterSettings.SupportsColor Then
            Me.colorRadioButton.Enabled = True
        Else
            Me.colorRadioButton.Enabled = False
            If Me.colorRadioButton.Checked Then
                Me.monochromeRadioButton.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Output buttons are enabled only when at least one checked node will produce a document: a
    ''' checked system-diagram child or a checked top-level document node. A checked group node with
    ''' no checked children does not count.
    ''' </summary>
    Private Sub RefreshButtonEnabled()
        Dim selectedOk As Boolean = False

        For Each tn As TreeNode In Me.printItemTreeView.Nodes
            If tn.Tag Is Nothing Then
                For Each childTn As TreeNode In tn.Nodes
                    If childTn.Checked Then
                        selectedOk = True
                        Exit For
                    End If
                Next
                ' A group with no checked child sends the search on to the next top-level node;
                ' otherwise the search ends here with a match.
                If Not selectedOk Then
                    Continue For
                End If
                Exit For
            Else
                If tn.Checked Then
                    selectedOk = True
                    Exit For
                End If
            End If
        Next

        Me.printButton.Enabled = selectedOk
        Me.printPreviewButton.Enabled = selectedOk
        Me.pdfOutputButton.Enabled = selectedOk
    End Sub

    ''' <summary>
    ''' Asks for confirmation, with No as the default, before discarding every saved system-diagram
    ''' item and rebuilding them from the tubing systems.
    ''' </summary>
    Private Sub printItemInitializeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles printItemInitializeButton.Click
        Dim message As String = Me._root.TextManager.GetText(14230) + vbCrLf + Me._root.TextManager.GetText(14231)
        Dim result As DialogResult = MessageBox.Show(message, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)

        If result = Windows.Forms.DialogResult.Yes Then
            Me.InitializeSystemDiagramPrintItems()
            Me.ReadPrintItem()
            Me.RefreshButtonEnabled()
        End If

    End Sub

    Private Sub paperSizeComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles paperSizeComboBox.SelectedIndexChanged
        ' Ignored during construction; afterwards the new paper size is written to the document
        ' before the tree is rebuilt, so newly created print objects are built after the change.
        If Not Me._nowLoading Then
            Me.WritePrintSetting()

            '印刷における用紙サイズが変更されているので、各系統図の表示も変更になる可能性がある
            Me.ReadPrintItem()
        End If
    End Sub
End Class
End Namespace
