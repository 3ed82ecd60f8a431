' Runs the main window's form lifecycle, File menu, start page and system tabs for the one active
' document. Opening, creating, dropping or picking a recent file all go through OpenDocument,
' which asks DocumentCloseValidation before replacing the current document. After any document or
' system change, the Refresh methods rebuild the title, menu states, tool buttons, system tabs and
' drawing pages from the shared fields _documents, _root, _activeSystem and _sdoWrapper. Heavy
' start-up work waits for the first Activated event, which the Shown handler raises itself when no
' activation arrives. Active-system events keep the error list and tube and joint lists in step.
Imports Belsara.AppConfig
Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects
Imports Belsara.DrawingObjects
Imports Talvato.SpgGlobalModule

Partial Friend Class MainWindow
    Inherits System.Windows.Forms.Form

#Region " フィールド "

    '初期状態のウィンドウ状態

    '初期化を行うメソッドは、フォームをアクティブ化する重い処理をはじめてから行うかを表す値

    'コマンドラインから渡されたファイルのパス

#End Region

#Region " コントロール "

#End Region

#Region " プロパティ "

    ''' <summary>
    ''' 図面のラッパー。ドキュメントはこれを使って系統のページと図形を作ります。
    ''' </summary>
    Public ReadOnly Property SdoWrapper() As SPGDSSdoWrapper
        Get
            Return _sdoWrapper
        End Get
    End Property






#End Region

#Region " メソッド "

    ''' <summary>
    ''' Sets menu and toolbar enabled and visible states from whether a document is active. The
    ''' per-system edit items and the status message are set only when a document and an active
    ''' system both exist, so with no active system they keep whatever state they had last. It ends
    ''' by refreshing the Edit menu and the client area, so callers need not do so.
    ''' </summary>
    Protected Sub RefreshMenuItems()
        Dim isDocumentExist As Boolean = _documents.ActiveItem IsNot Nothing

        fileNewMenuItem.Enabled = True
        fileOpenMenuItem.Enabled = True
        fileCloseMenuItem.Enabled = isDocumentExist
        fileSaveMenuItem.Enabled = isDocumentExist
        fileSaveAsMenuItem.Enabled = isDocumentExist
        filePrintMenuItem.Enabled = isDocumentExist
        fileExportMenuItem.Enabled = isDocumentExist
        fileImportMenuItem.Enabled = isDocumentExist
        filePropertyMenuItem.Enabled = isDocumentExist
        fileExitMenuItem.Enabled = True

        ' The save and print tool buttons copy their menu items here. Other tagged buttons are
        ' copied in RefreshToolButtons.
        fileSaveToolButton.Enabled = fileSaveMenuItem.Enabled
        filePrintToolButton.Enabled = filePrintMenuItem.Enabled

        editMenuItem.Visible = isDocumentExist
        viewMenuItem.Visible = isDocumentExist

        toolMenuItem.Enabled = True
        toolErrorCheckMenuItem.Enabled = isDocumentExist
        toolLinkSystemListMenuItem.Enabled = isDocumentExist
        toolOptionMenuItem.Enabled = True

        '図面出力をDXF対応に変更
        fileExportDXFFileMenuItem.Enabled = isDocumentExist

        viewRefrigerantTubingToolButton.Visible = isDocumentExist
        viewControlWiringToolButton.Visible = isDocumentExist
        viewPowerSupplyWiringToolButton.Visible = isDocumentExist
        If _activeSystem IsNot Nothing Then
            ' The renewal separator and info item show only for a system in renewal mode, and are
            ' hidden whenever there is no active system.
            RenewalToolSeparator.Visible = (_activeSystem.OperationMode = OperationModeKeys.リニューアル)
            RenewalInfoMenuItem.Visible = (_activeSystem.OperationMode = OperationModeKeys.リニューアル)
        Else
            RenewalToolSeparator.Visible = False
            RenewalInfoMenuItem.Visible = False
        End If
        toolbarSeparator4.Visible = viewRefrigerantTubingToolButton.Visible


        toolAutoTubingToolButton.Visible = isDocumentExist
        toolAutoTubingMenuItem.Visible = isDocumentExist
        toolbarSeparator5.Visible = toolAutoTubingToolButton.Visible
        toolSwichBranch.Visible = isDocumentExist
        toolToolStripSeparator5.Visible = isDocumentExist

        toolClearToolButton.Visible = isDocumentExist
        toolClearMenuItem.Visible = isDocumentExist
        toolbarSeparator6.Visible = toolClearToolButton.Visible

        toolTableEditMenuItem.Enabled = isDocumentExist
        toolTableEditToolButton.Enabled = toolTableEditMenuItem.Enabled
        toolActualCapacityMenuItem.Enabled = isDocumentExist
        toolActualCapacityToolButton.Enabled = toolActualCapacityMenuItem.Enabled
        toolToolStripSeparator1.Visible = isDocumentExist

        zoomToolStripLabel.Visible = isDocumentExist
        zoomToolStripComboBox.Visible = isDocumentExist
        _managerModeToolStripSeparator.Visible = isDocumentExist
        _managerModeToolStripMenuItem.Visible = isDocumentExist
        If (isDocumentExist) Then
            _managerModeToolStripMenuItem.Text = _root.TextManager.GetText(TextResourceKeys.管理者パス入力_メニュー)
            ' The manager-mode entry turns itself off once the document is already in manager
            ' mode, so it cannot be entered twice.
            _managerModeToolStripMenuItem.Enabled = Not _root.ActiveDocument.Properties.ManagerMode
        End If
        If isDocumentExist AndAlso _activeSystem IsNot Nothing Then
            ' A read-only system, for example one with a custom outdoor unit, turns off every
            ' editing command in the menus and the popup menu.
            Dim canEdit As Boolean = (Not _activeSystem.IsReadOnly)
            'メニュー:編集
            editInputLineMenuItem.Enabled = canEdit
            editSystemCopyMenuItem.Enabled = canEdit
            editSystemDeleteMenuItem.Enabled = canEdit
            'メニュー:ツール
            toolAutoTubingToolButton.Enabled = canEdit
            toolAutoTubingMenuItem.Enabled = canEdit
            toolClearToolButton.Enabled = canEdit
            toolClearMenuItem.Enabled = canEdit
            toolSwichBranch.Enabled = canEdit
            'ポップアップメニュー
            popupInputLineMenuItem.Enabled = canEdit
            popupCopyMenuItem.Enabled = canEdit
            popupDeleteMenuItem.Enabled = canEdit
            popupCutMenuItem.Enabled = canEdit
            popupPasteMenuItem.Enabled = canEdit
            systemRemoveMenuItem.Enabled = canEdit
            systemCopyMenuItem.Enabled = canEdit

            If canEdit Then
                messageStatusLabel.Text = ""
                messageStatusLabel.Image = Nothing
                messageStatusLabel.ForeColor = Color.Black
            Else
                ' The read-only notice is shown in red with an information icon until a refresh
                ' finds the system editable again, which clears text, image and colour.
                messageStatusLabel.Text = "特注室外機が設置されています。編集するには「ヘルプ」－「管理者用」から機能解除してください。"
                messageStatusLabel.Image = Global.Belsara.Properties.Resources.icon_information
                messageStatusLabel.ForeColor = Color.Red
            End If
        End If
        RefreshEditMenuEnabled()
        RefreshClientAreaState()
    End Sub


    ''' <summary>
    ''' Makes each toolbar button whose Tag holds a menu item mirror that item's Enabled, Checked,
    ''' Image and caption. Only ToolStrips placed directly on the form are scanned, and only values
    ''' that differ are written.
    ''' </summary>
    Protected Sub RefreshToolButtons()
        For Each c As Control In Me.Controls
            If TypeOf c Is ToolStrip Then
                For Each ti As ToolStripItem In DirectCast(c, ToolStrip).Items
                    If TypeOf ti Is ToolStripButton AndAlso ti.Tag IsNot Nothing Then
                        Dim tb As ToolStripButton = DirectCast(ti, ToolStripButton)
                        If TypeOf tb.Tag Is ToolStripMenuItem Then
                            Dim tm As ToolStripMenuItem = DirectCast(tb.Tag, ToolStripMenuItem)
                            If tb.Enabled <> tm.Enabled Then
                                tb.Enabled = tm.Enabled
                            End If
                            If tb.Checked <> tm.Checked Then
                                tb.Checked = tm.Checked
                            End If
                            If tb.Image IsNot tm.Image Then
                                tb.Image = tm.Image
                            End If
                            ' The caption is the menu text cut before its first '(', so a menu
                            ' text such as "Save(S)" gives the button text "Save".
                            Dim menuText As String = tm.Text.Substring(0, tm.Text.IndexOf("("c))
                            If tb.Text <> menuText Then
                                tb.Text = menuText
                            End If
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' タイトルを製品名とアクティブドキュメント名（未保存時は * 付き）で表示します。
    ''' </summary>
    Protected Sub RefreshTitle()
        If _documents.ActiveItem Is Nothing Then
            Me.Text = Application.ProductName
        Else
            ' An unsaved document gets " *" after its name, for example "Plan1 * - " followed by
            ' the product name. This is why the save handlers call RefreshTitle afterwards.
            Me.Text = _documents.ActiveItem.Text & If(_documents.ActiveItem.Saved, "", " *") & " - " & Application.ProductName
        End If
    End Sub

    ''' <summary>
    ''' アクティブドキュメントの系統をタブに並べ、ページの無い系統にページを作ります。
    ''' 新規ドキュメントで系統が無い場合は最初の系統を追加します。
    ''' </summary>
    Protected Sub RefreshSystemTabAndSdoPages(ByVal newDocument As Boolean)
        Dim doc As Document = _root.ActiveDocument

        ' Tabs are removed from the last index down, so the remaining indexes stay valid while the
        ' collection shrinks.
        For i As Integer = systemC1DockingTab.TabPages.Count - 1 To 0 Step -1
            systemC1DockingTab.TabPages.Remove(systemC1DockingTab.TabPages(i))
        Next
        ' Pages of a closed document are dropped.
        For i As Integer = _sdoWrapper.Pages.Count - 1 To 0 Step -1
            Dim page As SdoPage = _sdoWrapper.Pages.ItemAt(i)
            ' A page is kept only when its Tag is a TubingSystem that still belongs to the active
            ' document. Every page goes when no document is active.
            If doc Is Nothing OrElse Not TypeOf page.Tag Is TubingSystem OrElse doc.TubingSystems.IndexOf(CType(page.Tag, TubingSystem)) < 0 Then
                _sdoWrapper.Pages.Remove(page)
            End If
        Next
        If doc Is Nothing Then Exit Sub

        ' Only a new, empty document gets a first system, named by GetUniqueText so that it cannot
        ' clash with an existing name.
        If newDocument AndAlso doc.TubingSystems.Count = 0 Then
            doc.TubingSystems.Add(doc.TubingSystems.GetUniqueText(_root.TextManager.GetText(27200)))
        End If
        ' Systems added, copied or removed are numbered again, so unlinked ones carry 0 as on load.
        doc.RefreshLinkSystemNumbers()

        For Each ts As TubingSystem In doc.TubingSystems
            ' A page is created only for systems that lack one, so pages that survived the
            ' clean-up above are reused rather than duplicated.
            If ts.SdoPage Is Nothing Then
                ts.SdoPage = _sdoWrapper.AddSdoPage(ts, ts.TabPage)
            End If
            ts.TabPage.Text = ts.Text
            ' Tabs are added back in the order of the document's system collection, so the tab
            ' order follows that collection.
            systemC1DockingTab.TabPages.Add(ts.TabPage)
        Next

        If doc.ActiveSystem Is Nothing Then
            ' With no active system, the first one is activated, which raises ActiveSystemChanged
            ' and selects its tab. An empty document is left with no active system.
            If doc.TubingSystems.Count > 0 Then doc.TubingSystems.ItemAt(0).Activate()
        Else
            ' The system may have been activated before its tab was shown, so it is shown again.
            _root_ActiveSystemChanged(doc.ActiveSystem)
        End If
    End Sub

    ''' <summary>
    ''' 表示メニューのチェック状態から、ツールボックス・エラーリスト・情報パネルの表示を切り替えます。
    ''' </summary>
    Protected Sub RefreshClientAreaState()
        ' Without a document the start page (new, open, recent files) takes the client area.
        Dim isDocumentExist As Boolean = _documents.ActiveItem IsNot Nothing
        ' The start panel and the client panel are switched as a pair, so exactly one of them is
        ' visible.
        nonActiveDocumentPanel.Dock = DockStyle.Fill
        nonActiveDocumentPanel.Visible = Not isDocumentExist
        clientAreaPanel.Visible = isDocumentExist

        ' Each View menu check collapses or shows its splitter panel. The checked state of the
        ' menu item is the only source for these panels.
        toolgraphSplitContainer.Panel1Collapsed = Not viewToolboxMenuItem.Checked
        grapherrorSplitContainer.Panel2Collapsed = Not viewErrorListMenuItem.Checked
        mainSplitContainer.Panel2Collapsed = Not viewInfoMenuItem.Checked
    End Sub


#End Region

#Region " イベント ハンドラ "

    ''' <summary>
    ''' メインウィンドウのActivatedイベントが発生したときの処理を行います。
    ''' </summary>
    Private Sub MainWindow_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated

        ' The flag makes this block run once. It is cleared first so that a later activation, or
        ' the call from MainWindow_Shown, cannot start the initialisation again.
        If _initializeActivated Then
            _initializeActivated = False
            '初期状態のウィンドウ状態を設定します。
            Me.WindowState = startWindowState

            '表示が重いのでフォームを再描画します。
            Me.Refresh()

            ' Splitter positions need the form to have its final window state and layout, which is
            ' why they are restored after WindowState and Refresh.
            _root.AppConfig.GetMainWindowSplitterState(Me)

            _root.InitializeImageManager()

            LoadUnitImageList()

            messageStatusLabel.Text = "" 'メッセージを消すために、システムステータスを設定します。

            'ドキュメントの遅延　オープン処理
            If _documents.ActiveItem Is Nothing Then
                Dim isDocumentOpen As Boolean = False
                'ドキュメントのオープン
                If Not _commandLineFilePath.Length = 0 Then
                    isDocumentOpen = OpenDocument(_commandLineFilePath, False)
                    If isDocumentOpen AndAlso _root.ActiveDocument IsNot Nothing Then
                        ' Tabs and pages are built only when the open succeeded and a document is
                        ' active.
                        RefreshSystemTabAndSdoPages(False)
                    End If
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Without a window manager (Mono under Xvfb) a shown window is not activated by itself, so the
    ''' delayed start-up of the first Activated is run here when it has not run yet.
    ''' </summary>
    Private Sub MainWindow_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' If Activated has already run, the flag is False and nothing happens. Otherwise
        ' OnActivated raises Activated and MainWindow_Activated does the delayed start-up.
        If _initializeActivated Then
            Me.OnActivated(EventArgs.Empty)
        End If
    End Sub


    ''' <summary>
    ''' メインウィンドウのDragDropイベントが発生したときの処理を行います。
    ''' </summary>
    Private Sub MainWindow_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim droppedFilePaths As String() = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
            ' Only the first dropped path is opened. Any further files in the same drop are
            ' ignored.
            If droppedFilePaths.Length >= 1 Then
                ' The window is activated before opening, so the close prompt and any dialog
                ' appear over this window.
                Me.Activate()
                MenuClickPreRoutine()
                OpenDocument(droppedFilePaths(0), False)
                If _root.ActiveDocument IsNot Nothing Then
                    RefreshSystemTabAndSdoPages(False)
                    ' The active drawing page is activated and drawn so the dropped document is
                    ' shown at once.
                    _sdoActivePage.Activate()
                    _sdoActivePage.Draw()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' メインウィンドウのDragEnterイベントが発生したときの処理を行います。
    ''' </summary>
    Private Sub MainWindow_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        ' Only file drops get the Copy effect. Any other data keeps the default effect, so the
        ' drop is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub


    ''' <summary>
    ''' メインウィンドウのFormClosedイベントが発生したときの処理を行います。
    ''' </summary>
    Private Sub MainWindow_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Bounds and splitter state are saved only after closing was allowed by FormClosing.
        _root.AppConfig.SetFormBounds(Me)
        _root.AppConfig.SetMainWindowSplitterState(Me)
    End Sub


    ''' <summary>
    ''' メインウィンドウのClosingイベントが発生したときの処理を行います。
    ''' </summary>
    Private Sub MainWindow_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is cancelled when the user chooses Cancel or when saving the unsaved document
        ' fails.
        If Not DocumentCloseValidation() Then
            e.Cancel = True
        End If
    End Sub


    ''' <summary>
    ''' メインウィンドウのロードイベントが発生したときの処理を行います。
    ''' </summary>
    ''' <remarks>
    ''' ウィンドウ表示位置を復元します。
    ''' </remarks>
    Private Sub MainWindow_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Size = _root.AppConfig.GetFormSize(Me)
        Me.Location = _root.AppConfig.GetFormLocation(Me)
        ' After size and location are restored, the position is adjusted so that the window lies
        ' on a screen.
        _root.AppConfig.SetFormPosInScreen(Me)

        '固定データをロードします。
        FixedDatas.Load()

        ' Fixed data is loaded before the component tree is filled, since the tree is built from
        ' that data.
        RefreshComponentTreeView()

    End Sub


    ''' <summary>
    ''' 新規作成またはファイルプロパティが実行されたときの処理を行います。
    ''' </summary>
    Private Sub fileNewMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles fileNewMenuItem.Click, filePropertyMenuItem.Click
        ' Shared by New and Properties. For New, the current document is closed after validation
        ' and a new one is made from the dialog values. For Properties, the dialog edits the
        ' active document, which exists because Properties is disabled without one.
        MenuClickPreRoutine()

        Dim blockSize As Integer = 0
        Dim isEdit As Boolean = sender Is filePropertyMenuItem

        '新規作成操作に限り、ドキュメントを閉じる
        If Not isEdit Then
            ' The close check is done here, before the dialog, which is why OpenDocument is later
            ' called with its third argument True to skip asking a second time.
            If Not DocumentCloseValidation() Then
                Exit Sub
            End If
        End If

        If _root.ActiveDocument IsNot Nothing Then
            blockSize = _root.ActiveDocument.Properties.DefaultBlockCount
        End If

        Dim propertyDialog As New DialogObjects.filePropertyDialog(_root, isEdit)
        Dim ret As DialogResult = propertyDialog.ShowDialog(Me)

        ' A cancelled dialog changes nothing. For New, no document is created at all.
        If ret = DialogResult.OK Then
            If Not isEdit Then
                OpenDocument(String.Empty, True, True)
            End If
            _root.ActiveDocument.Properties.SubjectName = propertyDialog.projectNameTextBox.Text
            ' The dialog lists 50 Hz at index 0. Any other index, including -1 for no selection,
            ' maps to 60 Hz.
            _root.ActiveDocument.Properties.Cycle = If(propertyDialog.frequencyComboBox.SelectedIndex = 0, CycleKeys.Hz50, CycleKeys.Hz60)
            _root.ActiveDocument.Properties.GasTypeName = propertyDialog.gasTypeComboBox.Text
            _root.ActiveDocument.Properties.SubjectNote = propertyDialog.notesTextBox.Text
            ' The NumericUpDown value is a Decimal and is converted to Integer for the block
            ' count.
            _root.ActiveDocument.Properties.DefaultBlockCount = Convert.ToInt32(propertyDialog.blockSizeNumericUpDown.Value)

            If Not isEdit Then
                ' Only a new document needs its first system, tab and page built. An edit changes
                ' properties only.
                RefreshSystemTabAndSdoPages(True)
            End If

            RefreshTitle()
            RefreshMenuItems()
            RefreshToolButtons()
            ' The active drawing page is redrawn so that changed properties show at once.
            _sdoActivePage.Draw()
        End If
        propertyDialog.Dispose()

    End Sub


    ''' <summary>
    ''' ファイルオープンが実行されたときの処理を行います。
    ''' </summary>
    Private Sub fileOpenMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileOpenMenuItem.Click

        MenuClickPreRoutine()

        ' An empty path with newFile False lets _documents.Open choose the file. If it returns
        ' Nothing, the current document stays open.
        OpenDocument(String.Empty, False)
        If _root.ActiveDocument IsNot Nothing Then
            RefreshSystemTabAndSdoPages(False)
        End If

    End Sub

    ''' <summary>
    ''' ファイルオープンツールボタンをクリックしたときの処理を行います。
    ''' </summary>
    Private Sub fileOpenToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileOpenToolButton.Click
        ' The tool button reuses the menu handler, so both paths run the same checks and
        ' refreshes.
        fileOpenMenuItem.PerformClick()
    End Sub


    ''' <summary>
    ''' ファイルクローズが実行されたときの処理を行います。
    ''' </summary>
    Private Sub fileCloseMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileCloseMenuItem.Click

        MenuClickPreRoutine()

        ' Closing stops if the user cancels or the save fails.
        If Not DocumentCloseValidation() Then
            Exit Sub
        End If

        ' After Close, the active item, the active system and all drawing pages are cleared, so no
        ' page refers to the closed document.
        _documents.ActiveItem.Close(False, Me)
        _documents.ActiveItem = Nothing
        _activeSystem = Nothing
        _sdoWrapper.Pages.Clear()

        RefreshTitle()
        ' RefreshMenuItems also calls RefreshClientAreaState, which brings back the start panel
        ' now that no document is active.
        RefreshMenuItems()
        RefreshToolButtons()

    End Sub


    ''' <summary>
    ''' ファイル保存が実行されたときの処理を行います。
    ''' </summary>
    Private Sub fileSaveMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileSaveMenuItem.Click

        MenuClickPreRoutine()

        ' Save is called without checking its result. RefreshTitle then shows or drops the " *"
        ' mark from the document's Saved state.
        _documents.ActiveItem.Save()

        RefreshTitle()

    End Sub

    ''' <summary>
    ''' ファイル保存ツールボタンをクリックしたときの処理を行います。
    ''' </summary>
    Private Sub fileSaveToolButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles fileSaveToolButton.Click
        fileSaveMenuItem.PerformClick()
    End Sub

    ''' <summary>
    ''' 名前を付けて保存が実行されたときの処理を行います。
    ''' </summary>
    Private Sub fileSaveAsMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileSaveAsMenuItem.Click

        MenuClickPreRoutine()

        ' Save As may change the document name, so the title is rebuilt from the active item
        ' afterwards.
        _documents.ActiveItem.SaveAs()

        RefreshTitle()

    End Sub

    Private Sub fileExportTextFileMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles fileExportTextFileMenuItem.Click
        MenuClickPreRoutine()
        ' The text export and import dialogs are reached through _root.Dialogs and work on the
        ' state held there.
        _root.Dialogs.ShowTextExportDialog()
    End Sub

    Private Sub fileImportTextFileMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles fileImportTextFileMenuItem.Click
        MenuClickPreRoutine()
        _root.Dialogs.ShowTextImportDialog()
    End Sub

    Private Sub fileExportDXFFileMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles fileExportDXFFileMenuItem.Click

        ' The DXF export dialog is disposed after it closes, whatever the result.
        Dim exportDialog As New DialogObjects.DXFExportDialog(_root)
        Dim ret As DialogResult = exportDialog.ShowDialog(Me)
        If ret = DialogResult.OK Then
        End If
        exportDialog.Dispose()

    End Sub

    Private Sub filePrintMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles filePrintMenuItem.Click
        MenuClickPreRoutine()
        ' Before printing, two checks each ask the user whether to go on. A No answer in either
        ' one stops the print dialog from opening.
        If _root.ActiveDocument IsNot Nothing Then

            'エラーリストチェック処理
            Dim blnCancel As Boolean = False

            'エラーリストにエラーがある場合
            For Each s As Belsara.DocumentObjects.TubingSystem In _root.ActiveDocument.TubingSystems
                ' Only the first system with entries in its error list is shown and asked about.
                ' The loop then ends whatever the answer.
                If s.ErrorLists.Count > 0 Then
                    ' When the system with errors is not the active one, its tab is selected so
                    ' that the user sees it behind the message.
                    If s IsNot _activeSystem Then
                        For Each page As C1.Win.C1Command.C1DockingTabPage In systemC1DockingTab.TabPages
                            If page.Tag Is s Then
                                systemC1DockingTab.SelectedTab = page
                                _sdoActivePage.Draw()
                                Exit For
                            End If
                        Next
                    End If
                    Dim msg As String = _root.TextManager.GetFormattedText(TextResourceKeys.システムエラーリストが残っている場合の確認, s.Text)
                    msg &= ControlChars.NewLine & _root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Message, 32)  '印刷変更許可
                    ' Button2, No, is the default, so pressing Enter cancels the print.
                    blnCancel = (System.Windows.Forms.MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No)
                    Exit For
                End If
            Next

            '1つでも配管が無い場合は、配管があるかのチェックを行います
            If Not blnCancel Then
                ' The second check adds up the length of every tube in each system. The first
                ' system whose total is 0, meaning no tubing, triggers the prompt.
                For Each s As Belsara.DocumentObjects.TubingSystem In _root.ActiveDocument.TubingSystems
                    Dim tubeLength As Double = 0
                    For Each t As Tube In s.Tubes
                        tubeLength = tubeLength + t.Length
                    Next

                    If tubeLength = 0 Then
                        If s IsNot _activeSystem Then
                            For Each page As C1.Win.C1Command.C1DockingTabPage In systemC1DockingTab.TabPages
                                If page.Tag Is s Then
                                    systemC1DockingTab.SelectedTab = page
                                    _sdoActivePage.Draw()
                                    Exit For
                                End If
                            Next
                        End If
                        Dim title As String = ""
                        Dim msg As String = ""
                        Dim conn As System.Data.OleDb.OleDbConnection = Belsara.FixedDataObjects.FixedDatas.GetMasterDatabaseConnection()
                        conn.Open()
                        ' The title and text for this prompt come from the master database's
                        ' Message table, in the row whose Key is 1.
                        Dim adapter As New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [Message] WHERE [Key] = 1", conn)
                        Dim data As New DataSet
                        adapter.Fill(data)
                        Dim table As DataTable = data.Tables(0)
                        Dim row As DataRow = table.Rows(0)

                        title = row("Title").ToString()
                        ' A '|' in the stored comment is turned into a line break for the message
                        ' box.
                        msg = row("Comment").ToString().Replace("|", vbCrLf)
                        conn.Close()

                        blnCancel = (System.Windows.Forms.MessageBox.Show(msg, title, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.No)
                        Exit For
                    End If
                Next
            End If

            'エラーが無ければ印刷処理を行います。
            If Not blnCancel Then
                ' The print dialog opens only if neither check was answered with No.
                _root.Dialogs.ShowPrintDialog()
            End If
        End If
    End Sub


    ''' <summary>
    ''' ファイル印刷ツールボタンをクリックしたときの処理を行います。
    ''' </summary>
    Private Sub filePrintToolButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles filePrintToolButton.Click
        filePrintMenuItem.PerformClick()
    End Sub


    ''' <summary>
    ''' ファイル履歴のメニューをクリックした場合の処理を行います。
    ''' </summary>
    Private Sub fileAccessHistryMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        MenuClickPreRoutine()

        ' The full path of a history entry is kept in its menu item's Tag by
        ' RefreshDocumentFileAccessHistrys.
        OpenDocument(DirectCast(DirectCast(sender, ToolStripMenuItem).Tag, String), False)
        If _root.ActiveDocument IsNot Nothing Then
            RefreshSystemTabAndSdoPages(False)
        End If

    End Sub


    ''' <summary>
    ''' プログラム終了が実行されたときの処理を行います。
    ''' </summary>
    Private Sub fileExitMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileExitMenuItem.Click

        ' Closing the form goes through FormClosing, so an unsaved document is still offered for
        ' saving.
        MenuClickPreRoutine()

        Me.Close()

    End Sub

    ''' <summary>
    ''' 新規作成ツールボタンをクリックしたときの処理を行います。
    ''' </summary>
    Private Sub fileNewToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fileNewToolButton.Click
        fileNewMenuItem.PerformClick()
    End Sub

    ''' <summary>
    ''' ドキュメントを開いていないときに、開始タブに表示している未使用のドキュメントがクリックされた場合の処理
    ''' </summary>
    Private Sub nonActiveDocumentListView_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles nonActiveDocumentListView.MouseClick

        ' With no selected item, for example a click on empty space, nothing happens.
        If nonActiveDocumentListView.SelectedItems.Count = 0 Then Exit Sub
        Dim item As ListViewItem = nonActiveDocumentListView.SelectedItems(0)

        If item.Group Is nonActiveDocumentListView.Groups(_nonActiveDocumentListViewFileGroupKey) Then
            'ファイルグループの場合
            Select Case item.ImageKey.ToLower
                Case _nonActiveDocumentNewFileImageKey.ToLower
                    Me.fileNewMenuItem.PerformClick()
                Case _nonActiveDocumentOpenFileImageKey.ToLower
                    Me.fileOpenMenuItem.PerformClick()
            End Select
        ElseIf (item.Group Is nonActiveDocumentListView.Groups(_nonActiveDocumentListViewRecentGroupKey)) Then
            'ファイル履歴グループの場合
            MenuClickPreRoutine()
            ' Recent-file items open only on a left click. Other buttons do nothing after the menu
            ' pre-routine.
            If e.Button = Windows.Forms.MouseButtons.Left Then
                OpenDocument(CType(item.Tag, String), False)
                If _root.ActiveDocument IsNot Nothing Then
                    RefreshSystemTabAndSdoPages(False)
                    _sdoActivePage.Activate()
                    _sdoActivePage.Draw()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' ドキュメントコレクションのFileAccessHistryChangedイベントが発生した場合の処理を行います。
    ''' </summary>
    ''' <remarks>ファイル履歴を部分書き換えします。</remarks>
    Public Sub RefreshDocumentFileAccessHistrys()
        '設計データ一覧部分書き換え
        Dim items As ToolStripItemCollection = DirectCast(fileAccessHistryStartSeparator.OwnerItem, ToolStripMenuItem).DropDownItems
        '開始と終端のセパレーターを検索します。
        Dim i As Integer
        ' Numbering starts at 1 and the count moves on after each entry. A value of 2 or more
        ' after the loop therefore means at least one history entry was added.
        Dim recentFileIndex As Integer = 1
        ' Every item between the start and end separators is removed from the end backwards, so
        ' each removal leaves the remaining indexes valid.
        For i = items.IndexOf(fileAccessHistryEndSeparator) - 1 To items.IndexOf(fileAccessHistryStartSeparator) + 1 Step -1
            items.RemoveAt(i)
        Next
        For Each historyFilePath As String In _documents.FileAccessHistrys
            ' The '&' makes the number an access key. For example, the first entry for a file
            ' named a.dat reads "&1 a.dat".
            Dim mi As New ToolStripMenuItem("&" & recentFileIndex.ToString() & " " & System.IO.Path.GetFileName(historyFilePath))
            mi.Tag = historyFilePath
            mi.ToolTipText = historyFilePath
            AddHandler mi.Click, AddressOf Me.fileAccessHistryMenuItem_Click
            mi.Visible = True
            ' Each entry is placed just before the end separator, so the entries keep the order of
            ' FileAccessHistrys.
            items.Insert(items.IndexOf(fileAccessHistryEndSeparator), mi)
            recentFileIndex += 1
        Next
        ' The end separator shows only when there is at least one history entry.
        If recentFileIndex >= 2 Then
            fileAccessHistryEndSeparator.Visible = True
        Else
            fileAccessHistryEndSeparator.Visible = False
        End If

        '開始用紙の最近使ったファイル部分書き換え
        i = 0
        ' The index goes forward only when an item is kept. RemoveAt moves the next item into the
        ' current slot.
        While i <= nonActiveDocumentListView.Items.Count - 1
            Dim item As ListViewItem = nonActiveDocumentListView.Items(i)
            If item.Group Is nonActiveDocumentListView.Groups(_nonActiveDocumentListViewRecentGroupKey) Then
                Me.nonActiveDocumentListView.Items.RemoveAt(i)
            Else
                i += 1
            End If
        End While
        recentFileIndex = 1
        For Each historyFilePath As String In _documents.FileAccessHistrys
            ' The start page list uses the same numbers as the menu but without the '&' access-key
            ' marker.
            Dim recentItem As ListViewItem = nonActiveDocumentListView.Items.Add(recentFileIndex.ToString() & " " & System.IO.Path.GetFileName(historyFilePath))
            recentItem.Tag = historyFilePath
            recentItem.ToolTipText = historyFilePath
            recentItem.Group = nonActiveDocumentListView.Groups(_nonActiveDocumentListViewRecentGroupKey)
            recentItem.ImageKey = _nonActiveDocumentRecentFileImageKey

            recentFileIndex += 1
        Next


    End Sub

    ''' <summary>
    ''' 指定されたファイルパスのドキュメントを開きます。
    ''' </summary>
    Protected Function OpenDocument(ByVal filePath As String, ByVal newFile As Boolean, Optional ByVal documentCloseValidationCancel As Boolean = False) As Boolean

        ' Returns True only when a document was created or opened and made active. A cancelled
        ' close check, or a null result from Add or Open, returns False.
        Dim ret As Boolean = False

        ' Callers that already ran DocumentCloseValidation pass True, so the user is not asked
        ' twice.
        If Not documentCloseValidationCancel Then
            '既存のドキュメントがある場合は閉じる処理を行うかを決定する
            If Not DocumentCloseValidation() Then
                Return ret
            End If
        End If

        Dim doc As Document = Nothing
        If newFile Then
            ' The new or opened document is obtained before the old one is closed, so a failed
            ' open leaves the current document in place.
            doc = _documents.Add()
        Else
            doc = _documents.Open(filePath)
        End If

        If doc IsNot Nothing Then

            Cursor = Cursors.WaitCursor

            If _documents.ActiveItem IsNot Nothing Then
                ' The old document is closed only after the replacement exists.
                _documents.ActiveItem.Close(False, Me)
            End If

            _documents.ActiveItem = doc

            ' Activating the first system raises ActiveSystemChanged, which refreshes tabs, lists
            ' and menus for that system.
            If _documents.ActiveItem.TubingSystems.Count > 0 Then
                'システムが一つでもある場合は、一番上のシステムを開く
                _documents.ActiveItem.TubingSystems.ItemAt(0).Activate()
            Else
                '一つもシステムが無ければ自動表示をお願いする
                _activeSystem = Nothing
                ' With no system, the tube, joint and info displays are cleared by hand, because
                ' no ActiveSystemChanged event will do it.
                UpdateTubeInfo()
                UpdateJointList()
                RefreshVisibleTubeInfoTabpage2()
                Refresh()
            End If

            RefreshComponentTreeView()
            RefreshTitle()
            RefreshMenuItems()
            RefreshToolButtons()
            ' Clicking the refrigerant tubing button puts each newly opened document into that
            ' view.
            viewRefrigerantTubingToolButton.PerformClick()
            ret = True

            ' The wait cursor is set and reset only inside this branch, so a failed open never
            ' changes the cursor.
            Cursor = Cursors.Default
        End If

        Return ret

    End Function


    ''' <summary>
    ''' 元のドキュメントに不要な変更があった場合に新しいドキュメントの読み込みを行うかの処理を返します。
    ''' </summary>
    Protected Function DocumentCloseValidation() As Boolean
        ' Returns True when there is nothing unsaved, or when the user picked No to discard the
        ' changes. It returns False on Cancel, or when Yes was picked and Save returned False.
        Dim ret As Boolean = True

        If _documents.ActiveItem IsNot Nothing AndAlso Not _documents.ActiveItem.Saved Then
            Dim msg As String = _root.TextManager.GetFormattedText(TextResourceKeys.未保存時に閉じるメッセージ, _documents.ActiveItem.Text)
            msg = msg & Environment.NewLine & Environment.NewLine & _root.TextManager.GetText(TextResourceKeys.未保存時に閉じるメッセージ2) 'フォーマットを指定する必要を無くした
            Select Case System.Windows.Forms.MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
                Case Windows.Forms.DialogResult.Yes
                    If Not _documents.ActiveItem.Save() Then
                        ret = False
                    End If
                Case Windows.Forms.DialogResult.Cancel
                    ret = False
                ' No falls through here and keeps ret True, so the unsaved changes are dropped
                ' without saving.
                Case Else
            End Select
        End If

        Return ret

    End Function

    Private Sub _documents_ItemAdded(ByVal sender As Object, ByVal e As DocumentEventArgs)
        Dim doc As Document = e.Document
    End Sub

    Private Sub _documents_FileAccessHistryChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Both the File menu history and the start page recent list are rebuilt from the document
        ' collection.
        RefreshDocumentFileAccessHistrys()
    End Sub

    ''' <summary>
    ''' アクティブな系統が変わった場合に、タブ・ページ・ツールボックス・情報表示を切り替えます。
    ''' </summary>
    Private Sub _root_ActiveSystemChanged(ByVal activeSystem As TubingSystem) Handles _root.ActiveSystemChanged
        ' The field and the wrapper are updated first, because the refresh calls below read
        ' _activeSystem.
        _activeSystem = activeSystem
        _sdoWrapper.ActiveSystem = activeSystem

        If activeSystem IsNot Nothing Then
            ' The tab is selected only if it is already in the tab control.
            ' RefreshSystemTabAndSdoPages calls this method again after adding the tabs.
            If systemC1DockingTab.TabPages.Contains(activeSystem.TabPage) Then
                systemC1DockingTab.SelectedTab = activeSystem.TabPage
            End If
            If activeSystem.SdoPage IsNot Nothing Then
                activeSystem.SdoPage.Activate()
            End If
            ' The unit function points are refreshed for the wrapper's current input mode.
            activeSystem.RefreshUnitFunctionPoints(_sdoWrapper.InputMode)
        End If

        RefreshComponentTreeView()
        RefreshMenuItems()
        RefreshToolButtons()
        UpdateTubeInfo()
        UpdateJointList()
        ' The error list handler is called directly, so the list shows the new system's errors
        ' without waiting for an ErrorListChanged event.
        _activeSystem_ErrorListChanged()
        RefreshVisibleTubeInfoTabpage2()
    End Sub

    ''' <summary>
    ''' エラーリストをアクティブな系統のエラーで作り直します。
    ''' </summary>
    Private Sub _activeSystem_ErrorListChanged() Handles _activeSystem.ErrorListChanged
        ' BeginUpdate and EndUpdate stop the list from redrawing while it is rebuilt. With no
        ' active system it is left empty.
        errorListView.BeginUpdate()
        errorListView.Items.Clear()
        If _activeSystem IsNot Nothing Then
            For Each errorItem As ErrorListItem In _activeSystem.ErrorLists
                ' The first column shows the system name. The message goes in the sub-item added
                ' below.
                Dim item As ListViewItem = errorListView.Items.Add(_activeSystem.Text)
                ' Each error level maps to an image key. A level not handled here leaves the item
                ' with no image.
                Select Case errorItem.ErrorLevel
                    Case ErrorLevelKeys.Information
                        item.ImageKey = "information"
                    Case ErrorLevelKeys.Exclamation
                        item.ImageKey = "exclamation"
                    Case ErrorLevelKeys.Critical
                        item.ImageKey = "critical"
                    Case ErrorLevelKeys.Check
                        item.ImageKey = "icon_check"
                End Select
                ' Line breaks in the message become spaces so that the row stays on one line. The
                ' tooltip keeps the full text, plus the sub-message when it is not empty.
                item.SubItems.Add(errorItem.ErrorMessage.Replace(ControlChars.CrLf, " "))
                item.ToolTipText = errorItem.ErrorMessage & If(errorItem.SubMessage.Length > 0, ControlChars.CrLf & errorItem.SubMessage, "")
                ' Each row's Tag keeps its ErrorListItem, so code that handles the list can reach
                ' the error behind a row.
                item.Tag = errorItem
            Next
        End If
        errorListView.EndUpdate()
    End Sub

    ''' <summary>
    ''' 計算結果が変わった場合に、配管・継手の一覧と配管長チェックを更新します。
    ''' </summary>
    Private Sub _activeSystem_ResultChanged() Handles _activeSystem.ResultChanged
        ' Only the tube and joint lists depend on the result, so the error list and menus are not
        ' refreshed here.
        UpdateTubeInfo()
        UpdateJointList()
    End Sub
#End Region
End Class
