Partial Class MainWindow
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        Dim fileListViewGroup As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("File", System.Windows.Forms.HorizontalAlignment.Left)
        Dim recentFilesListViewGroup As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Recent Files", System.Windows.Forms.HorizontalAlignment.Left)
        Dim newFileListViewItem As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("New File", _nonActiveDocumentNewFileImageKey)
        Dim openFileListViewItem As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Open File", _nonActiveDocumentOpenFileImageKey)
        Dim recentFileListViewItem As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("xxx", _nonActiveDocumentRecentFileImageKey)
        Me.mainMenuStrip = New System.Windows.Forms.MenuStrip
        Me.fileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileNewMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileOpenMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileCloseMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.fileSaveMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileSaveAsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.fileExportMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileExportTextFileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileExportDXFFileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileImportMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileImportTextFileMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.filePrintMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.filePropertyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.fileAccessHistryStartSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.fileAccessHistryEndSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.fileExitMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editInputLineMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.editCutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editCopyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editPasteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editDeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editAllSelectMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.editUndoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editRedoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.editSystemAddMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editSystemDeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.editSystemCopyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.editSystemPropertyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.editPropertyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewRefrigerantTubingMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewControlWiringMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewPowerSupplyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.viewTubingLengthMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewJointInformationMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.viewToolboxMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewInfoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewErrorListMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.viewToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.viewScrollMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RenewalToolSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.RenewalInfoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolAutoTubingMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolClearMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.toolTableEditMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolActualCapacityMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.toolLinkSystemListMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.toolErrorCheckMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.toolSwichBranch = New System.Windows.Forms.ToolStripMenuItem
        Me.toolToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.toolOptionMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.helpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.helpHelpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me._managerModeToolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me._managerModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.helpSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.helpHomePageMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.helpLicenseSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.helpAboutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.debugMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.debugShowKeysMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.debugSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.debugPrintTestMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.debugDialogsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.debugTestMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.saveDXFDiagramMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.loadDXFDiagramMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.debugSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.debugSelectBaseSizePipe = New System.Windows.Forms.ToolStripMenuItem
        Me.mainToolStrip = New System.Windows.Forms.ToolStrip
        Me.fileNewToolButton = New System.Windows.Forms.ToolStripButton
        Me.fileOpenToolButton = New System.Windows.Forms.ToolStripButton
        Me.fileSaveToolButton = New System.Windows.Forms.ToolStripButton
        Me.toolbarSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.filePrintToolButton = New System.Windows.Forms.ToolStripButton
        Me.toolbarSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.editCutToolButton = New System.Windows.Forms.ToolStripButton
        Me.editCopyToolButton = New System.Windows.Forms.ToolStripButton
        Me.editPasteToolButton = New System.Windows.Forms.ToolStripButton
        Me.editDeleteToolButton = New System.Windows.Forms.ToolStripButton
        Me.toolbarSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.editUndoToolButton = New System.Windows.Forms.ToolStripButton
        Me.editRedoToolButton = New System.Windows.Forms.ToolStripButton
        Me.toolbarSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.viewRefrigerantTubingToolButton = New System.Windows.Forms.ToolStripButton
        Me.viewControlWiringToolButton = New System.Windows.Forms.ToolStripButton
        Me.viewPowerSupplyWiringToolButton = New System.Windows.Forms.ToolStripButton
        Me.toolbarSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.toolAutoTubingToolButton = New System.Windows.Forms.ToolStripButton
        Me.toolClearToolButton = New System.Windows.Forms.ToolStripButton
        Me.toolbarSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.toolTableEditToolButton = New System.Windows.Forms.ToolStripButton
        Me.toolActualCapacityToolButton = New System.Windows.Forms.ToolStripButton
        Me.toolbarSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.zoomToolStripLabel = New System.Windows.Forms.ToolStripLabel
        Me.zoomToolStripComboBox = New System.Windows.Forms.ToolStripComboBox
        Me.hideUnitToolButton = New System.Windows.Forms.ToolStripButton
        Me.equipmentImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.general16x16ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.mainStatusStrip = New System.Windows.Forms.StatusStrip
        Me.messageStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.mainToolStripProgressBar = New System.Windows.Forms.ToolStripProgressBar
        Me.clientAreaPanel = New System.Windows.Forms.Panel
        Me.mainSplitContainer = New System.Windows.Forms.SplitContainer
        Me.toolgraphSplitContainer = New System.Windows.Forms.SplitContainer
        Me.toolboxClosePanel = New System.Windows.Forms.Panel
        Me.equipmentTreeView = New System.Windows.Forms.TreeView
        Me.unitImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.toolBoxLabel = New System.Windows.Forms.Label
        Me.grapherrorSplitContainer = New System.Windows.Forms.SplitContainer
        Me.graphPainPanel = New System.Windows.Forms.Panel
        Me.systemC1DockingTab = New C1.Win.C1Command.C1DockingTab
        Me.dummyC1DockingTabPage = New C1.Win.C1Command.C1DockingTabPage
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.errorListClosePanel = New System.Windows.Forms.Panel
        Me.errorListView = New System.Windows.Forms.ListView
        Me.systemColumnHeader = New System.Windows.Forms.ColumnHeader
        Me.errorColumnHeader = New System.Windows.Forms.ColumnHeader
        Me.errorListLabel = New System.Windows.Forms.Label
        Me.infoClosePanel = New System.Windows.Forms.Panel
        Me.InformationC1DockingTab = New C1.Win.C1Command.C1DockingTab
        Me.resultC1TabPage = New C1.Win.C1Command.C1DockingTabPage
        Me.DiamJudgePanel = New System.Windows.Forms.Panel
        Me.totalFrzUpCountLabel = New System.Windows.Forms.Label
        Me.totalFrzCountLabel = New System.Windows.Forms.Label
        Me.totalFreezeUpperLabel = New System.Windows.Forms.Label
        Me.totalFreezeLabel = New System.Windows.Forms.Label
        Me.AddOilCountLabel = New System.Windows.Forms.Label
        Me.AddOliLabel = New System.Windows.Forms.Label
        Me.FreezeOliLabel = New System.Windows.Forms.Label
        Me.DiamJudgeLabel = New System.Windows.Forms.Label
        Me.OutJudgePictureBox = New System.Windows.Forms.PictureBox
        Me.OutOfJudgePipeLabel = New System.Windows.Forms.Label
        Me.JudgeOutPipeCountLabel = New System.Windows.Forms.Label
        Me.RenewalListView = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.tubeListView = New System.Windows.Forms.ListView
        Me.Mark = New System.Windows.Forms.ColumnHeader
        Me.Gas = New System.Windows.Forms.ColumnHeader
        Me.Discharge = New System.Windows.Forms.ColumnHeader
        Me.Liquid = New System.Windows.Forms.ColumnHeader
        Me.Length = New System.Windows.Forms.ColumnHeader
        Me.tubingLengthCheckPictureBox = New System.Windows.Forms.PictureBox
        Me.branchC1TabPage = New C1.Win.C1Command.C1DockingTabPage
        Me.jointListView = New System.Windows.Forms.ListView
        Me.modelNameColumn = New System.Windows.Forms.ColumnHeader
        Me.countColumn = New System.Windows.Forms.ColumnHeader
        Me.resultC1TabPage2 = New C1.Win.C1Command.C1DockingTabPage
        Me.DiamJudgePanel2 = New System.Windows.Forms.Panel
        Me.totalFrzUpCountLabel2 = New System.Windows.Forms.Label
        Me.totalFrzCountLabel2 = New System.Windows.Forms.Label
        Me.totalFreezeUpperLabel2 = New System.Windows.Forms.Label
        Me.totalFreezeLabel2 = New System.Windows.Forms.Label
        Me.AddOilCountLabel2 = New System.Windows.Forms.Label
        Me.AddOliLabel2 = New System.Windows.Forms.Label
        Me.FreezeOliLabel2 = New System.Windows.Forms.Label
        Me.DiamJudgeLabel2 = New System.Windows.Forms.Label
        Me.OutJudgePictureBox2 = New System.Windows.Forms.PictureBox
        Me.OutOfJudgePipeLabel2 = New System.Windows.Forms.Label
        Me.JudgeOutPipeCountLabel2 = New System.Windows.Forms.Label
        Me.RenewalListView2 = New System.Windows.Forms.ListView
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.tubeListView2 = New System.Windows.Forms.ListView
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader14 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader15 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader16 = New System.Windows.Forms.ColumnHeader
        Me.tubingLengthCheckPictureBox2 = New System.Windows.Forms.PictureBox
        Me.branchC1TabPage2 = New C1.Win.C1Command.C1DockingTabPage
        Me.jointListView2 = New System.Windows.Forms.ListView
        Me.ColumnHeader17 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader18 = New System.Windows.Forms.ColumnHeader
        Me.Label3 = New System.Windows.Forms.Label
        Me.nonActiveDocumentImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.systemTabContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.systemAddMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.systemRemoveMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.systemInsertMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.systemCopyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.systemSep1MenuItem = New System.Windows.Forms.ToolStripSeparator
        Me.systemPropertyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.nonActiveDocumentPanel = New System.Windows.Forms.Panel
        Me.nonDocumentImagePanel = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.nonActiveDocumentListView = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me._brandLogoImagePanel = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.toolboxImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.popupEditMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.popupInputLineMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.popupCutMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupCopyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupPasteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupDeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.popupUndoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupRedoMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupLengthHeightSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.popupRotateTripleMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupRotateTripleLeftMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupRotateTripleTopMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupRotateTripleRightMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupRotateTripleBottomMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupTubeSizeUpMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupInputLengthMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupInputDiameterMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupSelectBranchMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupInputHeightMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupGroupingMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupUnGroupingMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popUpControllerAddressSettingsMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupAutoHeaderJointTubingMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupAutoHRBoxTubingMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupTubingDetailMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.popupPropertySeparator = New System.Windows.Forms.ToolStripSeparator
        Me.popupPropertyMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mainMenuStrip.SuspendLayout()
        Me.mainToolStrip.SuspendLayout()
        Me.mainStatusStrip.SuspendLayout()
        Me.clientAreaPanel.SuspendLayout()
        CType(Me.mainSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainSplitContainer.Panel1.SuspendLayout()
        Me.mainSplitContainer.Panel2.SuspendLayout()
        Me.mainSplitContainer.SuspendLayout()
        CType(Me.toolgraphSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolgraphSplitContainer.Panel1.SuspendLayout()
        Me.toolgraphSplitContainer.Panel2.SuspendLayout()
        Me.toolgraphSplitContainer.SuspendLayout()
        CType(Me.grapherrorSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grapherrorSplitContainer.Panel1.SuspendLayout()
        Me.grapherrorSplitContainer.Panel2.SuspendLayout()
        Me.grapherrorSplitContainer.SuspendLayout()
        Me.graphPainPanel.SuspendLayout()
        CType(Me.systemC1DockingTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.systemC1DockingTab.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.InformationC1DockingTab, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.InformationC1DockingTab.SuspendLayout()
        Me.resultC1TabPage.SuspendLayout()
        Me.DiamJudgePanel.SuspendLayout()
        CType(Me.OutJudgePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tubingLengthCheckPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.branchC1TabPage.SuspendLayout()
        Me.resultC1TabPage2.SuspendLayout()
        Me.DiamJudgePanel2.SuspendLayout()
        CType(Me.OutJudgePictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tubingLengthCheckPictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.branchC1TabPage2.SuspendLayout()
        Me.systemTabContextMenuStrip.SuspendLayout()
        Me.nonActiveDocumentPanel.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.popupEditMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'mainMenuStrip
        '
        Me.mainMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileMenuItem, Me.editMenuItem, Me.viewMenuItem, Me.toolMenuItem, Me.helpMenuItem, Me.debugMenuItem})
        Me.mainMenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.mainMenuStrip.Name = "mainMenuStrip"
        Me.mainMenuStrip.Size = New System.Drawing.Size(864, 24)
        Me.mainMenuStrip.TabIndex = 0
        Me.mainMenuStrip.Text = "MenuStrip1"
        '
        'fileMenuItem
        '
        Me.fileMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileNewMenuItem, Me.fileOpenMenuItem, Me.fileCloseMenuItem, Me.fileSeparator1, Me.fileSaveMenuItem, Me.fileSaveAsMenuItem, Me.fileSeparator2, Me.fileExportMenuItem, Me.fileImportMenuItem, Me.fileSeparator3, Me.filePrintMenuItem, Me.fileSeparator4, Me.filePropertyMenuItem, Me.fileAccessHistryStartSeparator, Me.fileAccessHistryEndSeparator, Me.fileExitMenuItem})
        Me.fileMenuItem.Name = "fileMenuItem"
        Me.fileMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.fileMenuItem.Tag = "4000"
        Me.fileMenuItem.Text = "&File"
        '
        'fileNewMenuItem
        '
        Me.fileNewMenuItem.Image = Global.Belsara.Properties.Resources.NewDocument
        Me.fileNewMenuItem.Name = "fileNewMenuItem"
        Me.fileNewMenuItem.ShortcutKeyDisplayString = ""
        Me.fileNewMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.fileNewMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.fileNewMenuItem.Tag = "4001"
        Me.fileNewMenuItem.Text = "&New..."
        '
        'fileOpenMenuItem
        '
        Me.fileOpenMenuItem.Image = Global.Belsara.Properties.Resources.Open
        Me.fileOpenMenuItem.Name = "fileOpenMenuItem"
        Me.fileOpenMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.fileOpenMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.fileOpenMenuItem.Tag = "4002"
        Me.fileOpenMenuItem.Text = "&Open..."
        '
        'fileCloseMenuItem
        '
        Me.fileCloseMenuItem.Name = "fileCloseMenuItem"
        Me.fileCloseMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.fileCloseMenuItem.Tag = "4003"
        Me.fileCloseMenuItem.Text = "&Close"
        '
        'fileSeparator1
        '
        Me.fileSeparator1.Name = "fileSeparator1"
        Me.fileSeparator1.Size = New System.Drawing.Size(151, 6)
        '
        'fileSaveMenuItem
        '
        Me.fileSaveMenuItem.Image = Global.Belsara.Properties.Resources.Save
        Me.fileSaveMenuItem.Name = "fileSaveMenuItem"
        Me.fileSaveMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.fileSaveMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.fileSaveMenuItem.Tag = "4004"
        Me.fileSaveMenuItem.Text = "&Save"
        '
        'fileSaveAsMenuItem
        '
        Me.fileSaveAsMenuItem.Name = "fileSaveAsMenuItem"
        Me.fileSaveAsMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.fileSaveAsMenuItem.Tag = "4005"
        Me.fileSaveAsMenuItem.Text = "Save&As..."
        '
        'fileSeparator2
        '
        Me.fileSeparator2.Name = "fileSeparator2"
        Me.fileSeparator2.Size = New System.Drawing.Size(151, 6)
        '
        'fileExportMenuItem
        '
        Me.fileExportMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileExportTextFileMenuItem, Me.fileExportDXFFileMenuItem})
        Me.fileExportMenuItem.Name = "fileExportMenuItem"
        Me.fileExportMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.fileExportMenuItem.Tag = "4009"
        Me.fileExportMenuItem.Text = "&Export..."
        '
        'fileExportTextFileMenuItem
        '
        Me.fileExportTextFileMenuItem.Image = Global.Belsara.Properties.Resources.toolbar_export_text
        Me.fileExportTextFileMenuItem.Name = "fileExportTextFileMenuItem"
        Me.fileExportTextFileMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.fileExportTextFileMenuItem.Tag = "4011"
        Me.fileExportTextFileMenuItem.Text = "&Text File..."
        '
        'fileExportDXFFileMenuItem
        '
        Me.fileExportDXFFileMenuItem.Image = Global.Belsara.Properties.Resources.toolbar_export_dxf
        Me.fileExportDXFFileMenuItem.Name = "fileExportDXFFileMenuItem"
        Me.fileExportDXFFileMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.fileExportDXFFileMenuItem.Tag = "4012"
        Me.fileExportDXFFileMenuItem.Text = "&DXF File..."
        '
        'fileImportMenuItem
        '
        Me.fileImportMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileImportTextFileMenuItem})
        Me.fileImportMenuItem.Name = "fileImportMenuItem"
        Me.fileImportMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.fileImportMenuItem.Tag = "4010"
        Me.fileImportMenuItem.Text = "Import..."
        '
        'fileImportTextFileMenuItem
        '
        Me.fileImportTextFileMenuItem.Image = Global.Belsara.Properties.Resources.toolbar_import_text
        Me.fileImportTextFileMenuItem.Name = "fileImportTextFileMenuItem"
        Me.fileImportTextFileMenuItem.Size = New System.Drawing.Size(125, 22)
        Me.fileImportTextFileMenuItem.Tag = "4013"
        Me.fileImportTextFileMenuItem.Text = "&Text File..."
        '
        'fileSeparator3
        '
        Me.fileSeparator3.Name = "fileSeparator3"
        Me.fileSeparator3.Size = New System.Drawing.Size(151, 6)
        '
        'filePrintMenuItem
        '
        Me.filePrintMenuItem.Image = Global.Belsara.Properties.Resources.Print
        Me.filePrintMenuItem.Name = "filePrintMenuItem"
        Me.filePrintMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.filePrintMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.filePrintMenuItem.Tag = "4006"
        Me.filePrintMenuItem.Text = "&Print..."
        '
        'fileSeparator4
        '
        Me.fileSeparator4.Name = "fileSeparator4"
        Me.fileSeparator4.Size = New System.Drawing.Size(151, 6)
        '
        'filePropertyMenuItem
        '
        Me.filePropertyMenuItem.Image = Global.Belsara.Properties.Resources.Properties
        Me.filePropertyMenuItem.Name = "filePropertyMenuItem"
        Me.filePropertyMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.filePropertyMenuItem.Tag = "4007"
        Me.filePropertyMenuItem.Text = "P&roperty..."
        '
        'fileAccessHistryStartSeparator
        '
        Me.fileAccessHistryStartSeparator.Name = "fileAccessHistryStartSeparator"
        Me.fileAccessHistryStartSeparator.Size = New System.Drawing.Size(151, 6)
        '
        'fileAccessHistryEndSeparator
        '
        Me.fileAccessHistryEndSeparator.Name = "fileAccessHistryEndSeparator"
        Me.fileAccessHistryEndSeparator.Size = New System.Drawing.Size(151, 6)
        Me.fileAccessHistryEndSeparator.Visible = False
        '
        'fileExitMenuItem
        '
        Me.fileExitMenuItem.Name = "fileExitMenuItem"
        Me.fileExitMenuItem.Size = New System.Drawing.Size(154, 22)
        Me.fileExitMenuItem.Tag = "4008"
        Me.fileExitMenuItem.Text = "E&xit"
        '
        'editMenuItem
        '
        Me.editMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.editInputLineMenuItem, Me.editSeparator1, Me.editCutMenuItem, Me.editCopyMenuItem, Me.editPasteMenuItem, Me.editDeleteMenuItem, Me.editAllSelectMenuItem, Me.editSeparator2, Me.editUndoMenuItem, Me.editRedoMenuItem, Me.editSeparator3, Me.ToolStripMenuItem1, Me.ToolStripSeparator8, Me.editPropertyMenuItem})
        Me.editMenuItem.Name = "editMenuItem"
        Me.editMenuItem.Size = New System.Drawing.Size(39, 20)
        Me.editMenuItem.Tag = "4300"
        Me.editMenuItem.Text = "&Edit"
        '
        'editInputLineMenuItem
        '
        Me.editInputLineMenuItem.Image = Global.Belsara.Properties.Resources.Input_Tube
        Me.editInputLineMenuItem.Name = "editInputLineMenuItem"
        Me.editInputLineMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.editInputLineMenuItem.Tag = "4301"
        Me.editInputLineMenuItem.Text = "Input &Line"
        '
        'editSeparator1
        '
        Me.editSeparator1.Name = "editSeparator1"
        Me.editSeparator1.Size = New System.Drawing.Size(160, 6)
        '
        'editCutMenuItem
        '
        Me.editCutMenuItem.Image = Global.Belsara.Properties.Resources.Cut
        Me.editCutMenuItem.Name = "editCutMenuItem"
        Me.editCutMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.editCutMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.editCutMenuItem.Tag = "4305"
        Me.editCutMenuItem.Text = "Cu&t"
        '
        'editCopyMenuItem
        '
        Me.editCopyMenuItem.Image = Global.Belsara.Properties.Resources.Copy
        Me.editCopyMenuItem.Name = "editCopyMenuItem"
        Me.editCopyMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.editCopyMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.editCopyMenuItem.Tag = "4306"
        Me.editCopyMenuItem.Text = "&Copy"
        '
        'editPasteMenuItem
        '
        Me.editPasteMenuItem.Image = Global.Belsara.Properties.Resources.Paste
        Me.editPasteMenuItem.Name = "editPasteMenuItem"
        Me.editPasteMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.editPasteMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.editPasteMenuItem.Tag = "4307"
        Me.editPasteMenuItem.Text = "&Paste"
        '
        'editDeleteMenuItem
        '
        Me.editDeleteMenuItem.Image = Global.Belsara.Properties.Resources.Delete
        Me.editDeleteMenuItem.Name = "editDeleteMenuItem"
        Me.editDeleteMenuItem.ShortcutKeyDisplayString = ""
        Me.editDeleteMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.editDeleteMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.editDeleteMenuItem.Tag = "4308"
        Me.editDeleteMenuItem.Text = "&Delete"
        '
        'editAllSelectMenuItem
        '
        Me.editAllSelectMenuItem.Name = "editAllSelectMenuItem"
        Me.editAllSelectMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.editAllSelectMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.editAllSelectMenuItem.Tag = "4309"
        Me.editAllSelectMenuItem.Text = "&Select All"
        Me.editAllSelectMenuItem.Visible = False
        '
        'editSeparator2
        '
        Me.editSeparator2.Name = "editSeparator2"
        Me.editSeparator2.Size = New System.Drawing.Size(160, 6)
        '
        'editUndoMenuItem
        '
        Me.editUndoMenuItem.Image = Global.Belsara.Properties.Resources.Edit_Undo
        Me.editUndoMenuItem.Name = "editUndoMenuItem"
        Me.editUndoMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.editUndoMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.editUndoMenuItem.Tag = "4310"
        Me.editUndoMenuItem.Text = "&Undu"
        '
        'editRedoMenuItem
        '
        Me.editRedoMenuItem.Image = Global.Belsara.Properties.Resources.Edit_Redo
        Me.editRedoMenuItem.Name = "editRedoMenuItem"
        Me.editRedoMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.editRedoMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.editRedoMenuItem.Tag = "4311"
        Me.editRedoMenuItem.Text = "&Redu"
        '
        'editSeparator3
        '
        Me.editSeparator3.Name = "editSeparator3"
        Me.editSeparator3.Size = New System.Drawing.Size(160, 6)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.editSystemAddMenuItem, Me.editSystemDeleteMenuItem, Me.editSystemCopyMenuItem, Me.ToolStripSeparator9, Me.editSystemPropertyMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(163, 22)
        Me.ToolStripMenuItem1.Tag = "4312"
        Me.ToolStripMenuItem1.Text = "&System Edit"
        '
        'editSystemAddMenuItem
        '
        Me.editSystemAddMenuItem.Image = Global.Belsara.Properties.Resources.Document
        Me.editSystemAddMenuItem.Name = "editSystemAddMenuItem"
        Me.editSystemAddMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.editSystemAddMenuItem.Tag = "4320"
        Me.editSystemAddMenuItem.Text = "追加(&A)"
        '
        'editSystemDeleteMenuItem
        '
        Me.editSystemDeleteMenuItem.Image = Global.Belsara.Properties.Resources.Delete
        Me.editSystemDeleteMenuItem.Name = "editSystemDeleteMenuItem"
        Me.editSystemDeleteMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.editSystemDeleteMenuItem.Tag = "4321"
        Me.editSystemDeleteMenuItem.Text = "&Delete"
        '
        'editSystemCopyMenuItem
        '
        Me.editSystemCopyMenuItem.Image = Global.Belsara.Properties.Resources.Copy
        Me.editSystemCopyMenuItem.Name = "editSystemCopyMenuItem"
        Me.editSystemCopyMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.editSystemCopyMenuItem.Tag = "4322"
        Me.editSystemCopyMenuItem.Text = "&Copy"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(126, 6)
        '
        'editSystemPropertyMenuItem
        '
        Me.editSystemPropertyMenuItem.Image = Global.Belsara.Properties.Resources.Properties
        Me.editSystemPropertyMenuItem.Name = "editSystemPropertyMenuItem"
        Me.editSystemPropertyMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.editSystemPropertyMenuItem.Tag = "4323"
        Me.editSystemPropertyMenuItem.Text = "プロパティ(&I)"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(160, 6)
        '
        'editPropertyMenuItem
        '
        Me.editPropertyMenuItem.Image = Global.Belsara.Properties.Resources.Properties
        Me.editPropertyMenuItem.Name = "editPropertyMenuItem"
        Me.editPropertyMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.editPropertyMenuItem.Size = New System.Drawing.Size(163, 22)
        Me.editPropertyMenuItem.Tag = "4313"
        Me.editPropertyMenuItem.Text = "Pr&operty"
        '
        'viewMenuItem
        '
        Me.viewMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.viewRefrigerantTubingMenuItem, Me.viewControlWiringMenuItem, Me.viewPowerSupplyMenuItem, Me.viewToolStripSeparator1, Me.viewTubingLengthMenuItem, Me.viewJointInformationMenuItem, Me.viewToolStripSeparator2, Me.viewToolboxMenuItem, Me.viewInfoMenuItem, Me.viewErrorListMenuItem, Me.viewToolStripSeparator3, Me.viewScrollMenuItem, Me.RenewalToolSeparator, Me.RenewalInfoMenuItem})
        Me.viewMenuItem.Name = "viewMenuItem"
        Me.viewMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.viewMenuItem.Tag = "4100"
        Me.viewMenuItem.Text = "&View"
        '
        'viewRefrigerantTubingMenuItem
        '
        Me.viewRefrigerantTubingMenuItem.Checked = True
        Me.viewRefrigerantTubingMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.viewRefrigerantTubingMenuItem.Image = Global.Belsara.Properties.Resources.Input_Tube
        Me.viewRefrigerantTubingMenuItem.Name = "viewRefrigerantTubingMenuItem"
        Me.viewRefrigerantTubingMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D1), System.Windows.Forms.Keys)
        Me.viewRefrigerantTubingMenuItem.Size = New System.Drawing.Size(327, 22)
        Me.viewRefrigerantTubingMenuItem.Tag = "4101"
        Me.viewRefrigerantTubingMenuItem.Text = "&Refrigerant Tubing Schematic Diagram"
        '
        'viewControlWiringMenuItem
        '
        Me.viewControlWiringMenuItem.Image = Global.Belsara.Properties.Resources.Input_ControlWire
        Me.viewControlWiringMenuItem.Name = "viewControlWiringMenuItem"
        Me.viewControlWiringMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D2), System.Windows.Forms.Keys)
        Me.viewControlWiringMenuItem.Size = New System.Drawing.Size(327, 22)
        Me.viewControlWiringMenuItem.Tag = "4102"
        Me.viewControlWiringMenuItem.Text = "&Control Wiring Schematic Diagram"
        '
        'viewPowerSupplyMenuItem
        '
        Me.viewPowerSupplyMenuItem.Image = Global.Belsara.Properties.Resources.Input_PowerSupplyWire
        Me.viewPowerSupplyMenuItem.Name = "viewPowerSupplyMenuItem"
        Me.viewPowerSupplyMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D3), System.Windows.Forms.Keys)
        Me.viewPowerSupplyMenuItem.Size = New System.Drawing.Size(327, 22)
        Me.viewPowerSupplyMenuItem.Tag = "4103"
        Me.viewPowerSupplyMenuItem.Text = "&Power Supply Wiring Schematic Diagram"
        '
        'viewToolStripSeparator1
        '
        Me.viewToolStripSeparator1.Name = "viewToolStripSeparator1"
        Me.viewToolStripSeparator1.Size = New System.Drawing.Size(324, 6)
        '
        'viewTubingLengthMenuItem
        '
        Me.viewTubingLengthMenuItem.Checked = True
        Me.viewTubingLengthMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.viewTubingLengthMenuItem.Name = "viewTubingLengthMenuItem"
        Me.viewTubingLengthMenuItem.Size = New System.Drawing.Size(327, 22)
        Me.viewTubingLengthMenuItem.Text = "Tubing &Length"
        '
        'viewJointInformationMenuItem
        '
        Me.viewJointInformationMenuItem.Checked = True
        Me.viewJointInformationMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.viewJointInformationMenuItem.Name = "viewJointInformationMenuItem"
        Me.viewJointInformationMenuItem.Size = New System.Drawing.Size(327, 22)
        Me.viewJointInformationMenuItem.Text = "&Joint Information"
        '
        'viewToolStripSeparator2
        '
        Me.viewToolStripSeparator2.Name = "viewToolStripSeparator2"
        Me.viewToolStripSeparator2.Size = New System.Drawing.Size(324, 6)
        '
        'viewToolboxMenuItem
        '
        Me.viewToolboxMenuItem.Checked = True
        Me.viewToolboxMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.viewToolboxMenuItem.Name = "viewToolboxMenuItem"
        Me.viewToolboxMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
        Me.viewToolboxMenuItem.Size = New System.Drawing.Size(327, 22)
        Me.viewToolboxMenuItem.Tag = "4104"
        Me.viewToolboxMenuItem.Text = "&Toolbox"
        '
        'viewInfoMenuItem
        '
        Me.viewInfoMenuItem.Checked = True
        Me.viewInfoMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.viewInfoMenuItem.Name = "viewInfoMenuItem"
        Me.viewInfoMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.viewInfoMenuItem.Size = New System.Drawing.Size(327, 22)
        Me.viewInfoMenuItem.Tag = "4105"
        Me.viewInfoMenuItem.Text = "&Information Pane"
        '
        'viewErrorListMenuItem
        '
        Me.viewErrorListMenuItem.Checked = True
        Me.viewErrorListMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.viewErrorListMenuItem.Name = "viewErrorListMenuItem"
        Me.viewErrorListMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.viewErrorListMenuItem.Size = New System.Drawing.Size(327, 22)
        Me.viewErrorListMenuItem.Tag = "4106"
        Me.viewErrorListMenuItem.Text = "&Error List"
        '
        'viewToolStripSeparator3
        '
        Me.viewToolStripSeparator3.Name = "viewToolStripSeparator3"
        Me.viewToolStripSeparator3.Size = New System.Drawing.Size(324, 6)
        '
        'viewScrollMenuItem
        '
        Me.viewScrollMenuItem.Name = "viewScrollMenuItem"
        Me.viewScrollMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.viewScrollMenuItem.Size = New System.Drawing.Size(327, 22)
        Me.viewScrollMenuItem.Tag = "4107"
        Me.viewScrollMenuItem.Text = "&Scroll"
        '
        'RenewalToolSeparator
        '
        Me.RenewalToolSeparator.Name = "RenewalToolSeparator"
        Me.RenewalToolSeparator.Size = New System.Drawing.Size(324, 6)
        '
        'RenewalInfoMenuItem
        '
        Me.RenewalInfoMenuItem.Name = "RenewalInfoMenuItem"
        Me.RenewalInfoMenuItem.Size = New System.Drawing.Size(327, 22)
        Me.RenewalInfoMenuItem.Text = "既設配管を利用するための基本事項"
        '
        'toolMenuItem
        '
        Me.toolMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.toolAutoTubingMenuItem, Me.toolClearMenuItem, Me.toolToolStripSeparator1, Me.toolTableEditMenuItem, Me.toolActualCapacityMenuItem, Me.toolToolStripSeparator2, Me.toolLinkSystemListMenuItem, Me.toolToolStripSeparator3, Me.toolErrorCheckMenuItem, Me.toolToolStripSeparator4, Me.toolSwichBranch, Me.toolToolStripSeparator5, Me.toolOptionMenuItem})
        Me.toolMenuItem.Name = "toolMenuItem"
        Me.toolMenuItem.Size = New System.Drawing.Size(41, 20)
        Me.toolMenuItem.Tag = "4400"
        Me.toolMenuItem.Text = "&Tool"
        '
        'toolAutoTubingMenuItem
        '
        Me.toolAutoTubingMenuItem.Image = Global.Belsara.Properties.Resources.toolbox_autotubing
        Me.toolAutoTubingMenuItem.Name = "toolAutoTubingMenuItem"
        Me.toolAutoTubingMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.toolAutoTubingMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.toolAutoTubingMenuItem.Tag = "4401"
        Me.toolAutoTubingMenuItem.Text = "&Automatic Tubing..."
        '
        'toolClearMenuItem
        '
        Me.toolClearMenuItem.Image = Global.Belsara.Properties.Resources.DeleteRed
        Me.toolClearMenuItem.Name = "toolClearMenuItem"
        Me.toolClearMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.toolClearMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.toolClearMenuItem.Tag = "4402"
        Me.toolClearMenuItem.Text = "&Delete All"
        '
        'toolToolStripSeparator1
        '
        Me.toolToolStripSeparator1.Name = "toolToolStripSeparator1"
        Me.toolToolStripSeparator1.Size = New System.Drawing.Size(267, 6)
        '
        'toolTableEditMenuItem
        '
        Me.toolTableEditMenuItem.Image = Global.Belsara.Properties.Resources.table_edit
        Me.toolTableEditMenuItem.Name = "toolTableEditMenuItem"
        Me.toolTableEditMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.toolTableEditMenuItem.Tag = "4408"
        Me.toolTableEditMenuItem.Text = "&Table Edit..."
        '
        'toolActualCapacityMenuItem
        '
        Me.toolActualCapacityMenuItem.Image = Global.Belsara.Properties.Resources.actual_capacity
        Me.toolActualCapacityMenuItem.Name = "toolActualCapacityMenuItem"
        Me.toolActualCapacityMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.toolActualCapacityMenuItem.Tag = "4405"
        Me.toolActualCapacityMenuItem.Text = "&Calculation Table of Actual Capacity..."
        '
        'toolToolStripSeparator2
        '
        Me.toolToolStripSeparator2.Name = "toolToolStripSeparator2"
        Me.toolToolStripSeparator2.Size = New System.Drawing.Size(267, 6)
        '
        'toolLinkSystemListMenuItem
        '
        Me.toolLinkSystemListMenuItem.Image = Global.Belsara.Properties.Resources.link_system_list
        Me.toolLinkSystemListMenuItem.Name = "toolLinkSystemListMenuItem"
        Me.toolLinkSystemListMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.toolLinkSystemListMenuItem.Tag = "4411"
        Me.toolLinkSystemListMenuItem.Text = "&Link System List..."
        '
        'toolToolStripSeparator3
        '
        Me.toolToolStripSeparator3.Name = "toolToolStripSeparator3"
        Me.toolToolStripSeparator3.Size = New System.Drawing.Size(267, 6)
        Me.toolToolStripSeparator3.Visible = False
        '
        'toolErrorCheckMenuItem
        '
        Me.toolErrorCheckMenuItem.Name = "toolErrorCheckMenuItem"
        Me.toolErrorCheckMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.toolErrorCheckMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.toolErrorCheckMenuItem.Tag = "4403"
        Me.toolErrorCheckMenuItem.Text = "&Error Check"
        Me.toolErrorCheckMenuItem.Visible = False
        '
        'toolToolStripSeparator4
        '
        Me.toolToolStripSeparator4.Name = "toolToolStripSeparator4"
        Me.toolToolStripSeparator4.Size = New System.Drawing.Size(267, 6)
        '
        'toolSwichBranch
        '
        Me.toolSwichBranch.Image = Global.Belsara.Properties.Resources.toolbox_branch
        Me.toolSwichBranch.Name = "toolSwichBranch"
        Me.toolSwichBranch.Size = New System.Drawing.Size(270, 22)
        Me.toolSwichBranch.Tag = "100002"
        Me.toolSwichBranch.Text = "&Branch Swich"
        '
        'toolToolStripSeparator5
        '
        Me.toolToolStripSeparator5.Name = "toolToolStripSeparator5"
        Me.toolToolStripSeparator5.Size = New System.Drawing.Size(267, 6)
        '
        'toolOptionMenuItem
        '
        Me.toolOptionMenuItem.Name = "toolOptionMenuItem"
        Me.toolOptionMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.toolOptionMenuItem.Tag = "4404"
        Me.toolOptionMenuItem.Text = "&Options..."
        '
        'helpMenuItem
        '
        Me.helpMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.helpHelpMenuItem, Me._managerModeToolStripSeparator, Me._managerModeToolStripMenuItem, Me.helpSeparator1, Me.helpHomePageMenuItem, Me.helpLicenseSeparator, Me.helpAboutMenuItem})
        Me.helpMenuItem.Name = "helpMenuItem"
        Me.helpMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.helpMenuItem.Tag = "4200"
        Me.helpMenuItem.Text = "&Help"
        '
        'helpHelpMenuItem
        '
        Me.helpHelpMenuItem.Image = Global.Belsara.Properties.Resources.Help
        Me.helpHelpMenuItem.Name = "helpHelpMenuItem"
        Me.helpHelpMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.helpHelpMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.helpHelpMenuItem.Tag = "4201"
        Me.helpHelpMenuItem.Text = "&Help..."
        '
        '_managerModeToolStripSeparator
        '
        Me._managerModeToolStripSeparator.Name = "_managerModeToolStripSeparator"
        Me._managerModeToolStripSeparator.Size = New System.Drawing.Size(236, 6)
        '
        '_managerModeToolStripMenuItem
        '
        Me._managerModeToolStripMenuItem.Name = "_managerModeToolStripMenuItem"
        Me._managerModeToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me._managerModeToolStripMenuItem.Text = "ManagerMode..."
        '
        'helpSeparator1
        '
        Me.helpSeparator1.Name = "helpSeparator1"
        Me.helpSeparator1.Size = New System.Drawing.Size(236, 6)
        '
        'helpHomePageMenuItem
        '
        Me.helpHomePageMenuItem.Image = Global.Belsara.Properties.Resources.HTMLPage
        Me.helpHomePageMenuItem.Name = "helpHomePageMenuItem"
        Me.helpHomePageMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.helpHomePageMenuItem.Tag = "4202"
        Me.helpHomePageMenuItem.Text = "Talvato Electric Co.,Ltd. &Web Site"
        '
        'helpLicenseSeparator
        '
        Me.helpLicenseSeparator.Name = "helpLicenseSeparator"
        Me.helpLicenseSeparator.Size = New System.Drawing.Size(236, 6)
        '
        'helpAboutMenuItem
        '
        Me.helpAboutMenuItem.Name = "helpAboutMenuItem"
        Me.helpAboutMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.helpAboutMenuItem.Tag = "4203"
        Me.helpAboutMenuItem.Text = "&Version Information..."
        '
        'debugMenuItem
        '
        Me.debugMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.debugShowKeysMenuItem, Me.debugSeparator1, Me.debugPrintTestMenuItem, Me.debugDialogsMenuItem, Me.debugTestMenuItem, Me.saveDXFDiagramMenuItem, Me.loadDXFDiagramMenuItem, Me.debugSeparator2, Me.debugSelectBaseSizePipe})
        Me.debugMenuItem.Name = "debugMenuItem"
        Me.debugMenuItem.Size = New System.Drawing.Size(70, 20)
        Me.debugMenuItem.Text = "Debug(&D)"
        '
        'debugShowKeysMenuItem
        '
        Me.debugShowKeysMenuItem.Name = "debugShowKeysMenuItem"
        Me.debugShowKeysMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.debugShowKeysMenuItem.Text = "&Show Debug Information"
        '
        'debugSeparator1
        '
        Me.debugSeparator1.Name = "debugSeparator1"
        Me.debugSeparator1.Size = New System.Drawing.Size(219, 6)
        '
        'debugPrintTestMenuItem
        '
        Me.debugPrintTestMenuItem.Name = "debugPrintTestMenuItem"
        Me.debugPrintTestMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.debugPrintTestMenuItem.Text = "PrintTest(&P)"
        '
        'debugDialogsMenuItem
        '
        Me.debugDialogsMenuItem.Name = "debugDialogsMenuItem"
        Me.debugDialogsMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.debugDialogsMenuItem.Text = "Dialogs(&D)"
        '
        'debugTestMenuItem
        '
        Me.debugTestMenuItem.Name = "debugTestMenuItem"
        Me.debugTestMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.debugTestMenuItem.Text = "Test(&T)"
        '
        'saveDXFDiagramMenuItem
        '
        Me.saveDXFDiagramMenuItem.Name = "saveDXFDiagramMenuItem"
        Me.saveDXFDiagramMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.saveDXFDiagramMenuItem.Text = "DXF用画像データの保存..."
        '
        'loadDXFDiagramMenuItem
        '
        Me.loadDXFDiagramMenuItem.Name = "loadDXFDiagramMenuItem"
        Me.loadDXFDiagramMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.loadDXFDiagramMenuItem.Text = "DXF用画像データの読み込み..."
        '
        'debugSeparator2
        '
        Me.debugSeparator2.Name = "debugSeparator2"
        Me.debugSeparator2.Size = New System.Drawing.Size(219, 6)
        '
        'debugSelectBaseSizePipe
        '
        Me.debugSelectBaseSizePipe.Name = "debugSelectBaseSizePipe"
        Me.debugSelectBaseSizePipe.Size = New System.Drawing.Size(222, 22)
        Me.debugSelectBaseSizePipe.Text = "既設正規サイズ選択"
        '
        'mainToolStrip
        '
        Me.mainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.mainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileNewToolButton, Me.fileOpenToolButton, Me.fileSaveToolButton, Me.toolbarSeparator1, Me.filePrintToolButton, Me.toolbarSeparator2, Me.editCutToolButton, Me.editCopyToolButton, Me.editPasteToolButton, Me.editDeleteToolButton, Me.toolbarSeparator3, Me.editUndoToolButton, Me.editRedoToolButton, Me.toolbarSeparator4, Me.viewRefrigerantTubingToolButton, Me.viewControlWiringToolButton, Me.viewPowerSupplyWiringToolButton, Me.toolbarSeparator5, Me.toolAutoTubingToolButton, Me.toolClearToolButton, Me.toolbarSeparator6, Me.toolTableEditToolButton, Me.toolActualCapacityToolButton, Me.toolbarSeparator7, Me.zoomToolStripLabel, Me.zoomToolStripComboBox, Me.hideUnitToolButton})
        Me.mainToolStrip.Location = New System.Drawing.Point(0, 24)
        Me.mainToolStrip.Name = "mainToolStrip"
        Me.mainToolStrip.Size = New System.Drawing.Size(864, 27)
        Me.mainToolStrip.TabIndex = 13
        '
        'fileNewToolButton
        '
        Me.fileNewToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.fileNewToolButton.Image = Global.Belsara.Properties.Resources.NewDocument
        Me.fileNewToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.fileNewToolButton.Name = "fileNewToolButton"
        Me.fileNewToolButton.Padding = New System.Windows.Forms.Padding(2)
        Me.fileNewToolButton.Size = New System.Drawing.Size(24, 24)
        Me.fileNewToolButton.Tag = ""
        Me.fileNewToolButton.ToolTipText = "27220"
        '
        'fileOpenToolButton
        '
        Me.fileOpenToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.fileOpenToolButton.Image = Global.Belsara.Properties.Resources.Open
        Me.fileOpenToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.fileOpenToolButton.Name = "fileOpenToolButton"
        Me.fileOpenToolButton.Padding = New System.Windows.Forms.Padding(2)
        Me.fileOpenToolButton.Size = New System.Drawing.Size(24, 24)
        Me.fileOpenToolButton.Tag = ""
        Me.fileOpenToolButton.ToolTipText = "27221"
        '
        'fileSaveToolButton
        '
        Me.fileSaveToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.fileSaveToolButton.Image = Global.Belsara.Properties.Resources.Save
        Me.fileSaveToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.fileSaveToolButton.Name = "fileSaveToolButton"
        Me.fileSaveToolButton.Padding = New System.Windows.Forms.Padding(2)
        Me.fileSaveToolButton.Size = New System.Drawing.Size(24, 24)
        Me.fileSaveToolButton.Tag = ""
        Me.fileSaveToolButton.ToolTipText = "27222"
        '
        'toolbarSeparator1
        '
        Me.toolbarSeparator1.Name = "toolbarSeparator1"
        Me.toolbarSeparator1.Padding = New System.Windows.Forms.Padding(2)
        Me.toolbarSeparator1.Size = New System.Drawing.Size(6, 27)
        '
        'filePrintToolButton
        '
        Me.filePrintToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.filePrintToolButton.Image = Global.Belsara.Properties.Resources.Print
        Me.filePrintToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.filePrintToolButton.Name = "filePrintToolButton"
        Me.filePrintToolButton.Padding = New System.Windows.Forms.Padding(2)
        Me.filePrintToolButton.Size = New System.Drawing.Size(24, 24)
        Me.filePrintToolButton.Tag = ""
        Me.filePrintToolButton.ToolTipText = "27223"
        '
        'toolbarSeparator2
        '
        Me.toolbarSeparator2.Name = "toolbarSeparator2"
        Me.toolbarSeparator2.Padding = New System.Windows.Forms.Padding(2)
        Me.toolbarSeparator2.Size = New System.Drawing.Size(6, 27)
        '
        'editCutToolButton
        '
        Me.editCutToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.editCutToolButton.Image = Global.Belsara.Properties.Resources.Cut
        Me.editCutToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.editCutToolButton.Name = "editCutToolButton"
        Me.editCutToolButton.Padding = New System.Windows.Forms.Padding(2)
        Me.editCutToolButton.Size = New System.Drawing.Size(24, 24)
        Me.editCutToolButton.Tag = ""
        Me.editCutToolButton.ToolTipText = "27224"
        '
        'editCopyToolButton
        '
        Me.editCopyToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.editCopyToolButton.Image = Global.Belsara.Properties.Resources.Copy
        Me.editCopyToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.editCopyToolButton.Name = "editCopyToolButton"
        Me.editCopyToolButton.Padding = New System.Windows.Forms.Padding(2)
        Me.editCopyToolButton.Size = New System.Drawing.Size(24, 24)
        Me.editCopyToolButton.Tag = ""
        Me.editCopyToolButton.ToolTipText = "27225"
        '
        'editPasteToolButton
        '
        Me.editPasteToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.editPasteToolButton.Image = Global.Belsara.Properties.Resources.Paste
        Me.editPasteToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.editPasteToolButton.Name = "editPasteToolButton"
        Me.editPasteToolButton.Padding = New System.Windows.Forms.Padding(2)
        Me.editPasteToolButton.Size = New System.Drawing.Size(24, 24)
        Me.editPasteToolButton.Tag = ""
        Me.editPasteToolButton.ToolTipText = "27226"
        '
        'editDeleteToolButton
        '
        Me.editDeleteToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.editDeleteToolButton.Image = Global.Belsara.Properties.Resources.Delete
        Me.editDeleteToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.editDeleteToolButton.Name = "editDeleteToolButton"
        Me.editDeleteToolButton.Padding = New System.Windows.Forms.Padding(2)
        Me.editDeleteToolButton.Size = New System.Drawing.Size(24, 24)
        Me.editDeleteToolButton.Tag = ""
        Me.editDeleteToolButton.ToolTipText = "27227"
        '
        'toolbarSeparator3
        '
        Me.toolbarSeparator3.Name = "toolbarSeparator3"
        Me.toolbarSeparator3.Padding = New System.Windows.Forms.Padding(2)
        Me.toolbarSeparator3.Size = New System.Drawing.Size(6, 27)
        '
        'editUndoToolButton
        '
        Me.editUndoToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.editUndoToolButton.Image = Global.Belsara.Properties.Resources.Edit_Undo
        Me.editUndoToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.editUndoToolButton.Name = "editUndoToolButton"
        Me.editUndoToolButton.Size = New System.Drawing.Size(23, 24)
        Me.editUndoToolButton.Tag = ""
        Me.editUndoToolButton.Text = "ToolStripButton1"
        Me.editUndoToolButton.ToolTipText = "27228"
        '
        'editRedoToolButton
        '
        Me.editRedoToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.editRedoToolButton.Image = Global.Belsara.Properties.Resources.Edit_Redo
        Me.editRedoToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.editRedoToolButton.Name = "editRedoToolButton"
        Me.editRedoToolButton.Size = New System.Drawing.Size(23, 24)
        Me.editRedoToolButton.Tag = ""
        Me.editRedoToolButton.Text = "ToolStripButton1"
        Me.editRedoToolButton.ToolTipText = "27229"
        '
        'toolbarSeparator4
        '
        Me.toolbarSeparator4.Name = "toolbarSeparator4"
        Me.toolbarSeparator4.Size = New System.Drawing.Size(6, 27)
        '
        'viewRefrigerantTubingToolButton
        '
        Me.viewRefrigerantTubingToolButton.CheckOnClick = True
        Me.viewRefrigerantTubingToolButton.Image = Global.Belsara.Properties.Resources.Input_Tube
        Me.viewRefrigerantTubingToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.viewRefrigerantTubingToolButton.Name = "viewRefrigerantTubingToolButton"
        Me.viewRefrigerantTubingToolButton.Size = New System.Drawing.Size(74, 24)
        Me.viewRefrigerantTubingToolButton.Tag = "23001"
        Me.viewRefrigerantTubingToolButton.Text = "Ref, Tube"
        Me.viewRefrigerantTubingToolButton.ToolTipText = "23461"
        '
        'viewControlWiringToolButton
        '
        Me.viewControlWiringToolButton.CheckOnClick = True
        Me.viewControlWiringToolButton.Image = Global.Belsara.Properties.Resources.Input_ControlWire
        Me.viewControlWiringToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.viewControlWiringToolButton.Name = "viewControlWiringToolButton"
        Me.viewControlWiringToolButton.Size = New System.Drawing.Size(82, 24)
        Me.viewControlWiringToolButton.Tag = "23002"
        Me.viewControlWiringToolButton.Text = "Cont, Wire"
        Me.viewControlWiringToolButton.ToolTipText = "23462"
        '
        'viewPowerSupplyWiringToolButton
        '
        Me.viewPowerSupplyWiringToolButton.CheckOnClick = True
        Me.viewPowerSupplyWiringToolButton.Image = Global.Belsara.Properties.Resources.Input_PowerSupplyWire
        Me.viewPowerSupplyWiringToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.viewPowerSupplyWiringToolButton.Name = "viewPowerSupplyWiringToolButton"
        Me.viewPowerSupplyWiringToolButton.Size = New System.Drawing.Size(87, 24)
        Me.viewPowerSupplyWiringToolButton.Tag = "23003"
        Me.viewPowerSupplyWiringToolButton.Text = "Power Wire"
        Me.viewPowerSupplyWiringToolButton.ToolTipText = "23463"
        '
        'toolbarSeparator5
        '
        Me.toolbarSeparator5.Name = "toolbarSeparator5"
        Me.toolbarSeparator5.Size = New System.Drawing.Size(6, 27)
        '
        'toolAutoTubingToolButton
        '
        Me.toolAutoTubingToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolAutoTubingToolButton.Image = Global.Belsara.Properties.Resources.toolbox_autotubing
        Me.toolAutoTubingToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolAutoTubingToolButton.Name = "toolAutoTubingToolButton"
        Me.toolAutoTubingToolButton.Size = New System.Drawing.Size(23, 24)
        Me.toolAutoTubingToolButton.Text = "ToolStripButton1"
        Me.toolAutoTubingToolButton.ToolTipText = "27237"
        '
        'toolClearToolButton
        '
        Me.toolClearToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolClearToolButton.Image = Global.Belsara.Properties.Resources.DeleteRed
        Me.toolClearToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolClearToolButton.Name = "toolClearToolButton"
        Me.toolClearToolButton.Size = New System.Drawing.Size(23, 24)
        Me.toolClearToolButton.Text = "ToolStripButton1"
        Me.toolClearToolButton.ToolTipText = "27240"
        '
        'toolbarSeparator6
        '
        Me.toolbarSeparator6.Name = "toolbarSeparator6"
        Me.toolbarSeparator6.Size = New System.Drawing.Size(6, 27)
        '
        'toolTableEditToolButton
        '
        Me.toolTableEditToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolTableEditToolButton.Image = Global.Belsara.Properties.Resources.table_edit
        Me.toolTableEditToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolTableEditToolButton.Name = "toolTableEditToolButton"
        Me.toolTableEditToolButton.Size = New System.Drawing.Size(23, 24)
        Me.toolTableEditToolButton.Text = "ToolStripButton1"
        Me.toolTableEditToolButton.ToolTipText = "27244"
        '
        'toolActualCapacityToolButton
        '
        Me.toolActualCapacityToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.toolActualCapacityToolButton.Image = Global.Belsara.Properties.Resources.actual_capacity
        Me.toolActualCapacityToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.toolActualCapacityToolButton.Name = "toolActualCapacityToolButton"
        Me.toolActualCapacityToolButton.Size = New System.Drawing.Size(23, 24)
        Me.toolActualCapacityToolButton.Text = "ToolStripButton1"
        Me.toolActualCapacityToolButton.ToolTipText = "27243"
        '
        'toolbarSeparator7
        '
        Me.toolbarSeparator7.Name = "toolbarSeparator7"
        Me.toolbarSeparator7.Size = New System.Drawing.Size(6, 27)
        '
        'zoomToolStripLabel
        '
        Me.zoomToolStripLabel.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.zoomToolStripLabel.Name = "zoomToolStripLabel"
        Me.zoomToolStripLabel.Size = New System.Drawing.Size(47, 24)
        Me.zoomToolStripLabel.Text = "  Zoom:"
        '
        'zoomToolStripComboBox
        '
        Me.zoomToolStripComboBox.DropDownWidth = 75
        Me.zoomToolStripComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.zoomToolStripComboBox.MaxDropDownItems = 20
        Me.zoomToolStripComboBox.Name = "zoomToolStripComboBox"
        Me.zoomToolStripComboBox.Size = New System.Drawing.Size(75, 27)
        '
        'hideUnitToolButton
        '
        Me.hideUnitToolButton.CheckOnClick = True
        Me.hideUnitToolButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.hideUnitToolButton.Image = CType(resources.GetObject("hideUnitToolButton.Image"), System.Drawing.Image)
        Me.hideUnitToolButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.hideUnitToolButton.Name = "hideUnitToolButton"
        Me.hideUnitToolButton.Size = New System.Drawing.Size(23, 24)
        Me.hideUnitToolButton.Text = "ToolStripButton1"
        Me.hideUnitToolButton.ToolTipText = "Hide Units"
        '
        'equipmentImageList
        '
        Me.equipmentImageList.ImageStream = CType(resources.GetObject("equipmentImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.equipmentImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.equipmentImageList.Images.SetKeyName(0, "outdoorunit01")
        Me.equipmentImageList.Images.SetKeyName(1, "iu_4way")
        Me.equipmentImageList.Images.SetKeyName(2, "heatstorageunit01")
        Me.equipmentImageList.Images.SetKeyName(3, "iu_1way")
        Me.equipmentImageList.Images.SetKeyName(4, "iu_2way")
        Me.equipmentImageList.Images.SetKeyName(5, "iu_wallmounted")
        Me.equipmentImageList.Images.SetKeyName(6, "iu_wallbuiltin")
        Me.equipmentImageList.Images.SetKeyName(7, "iu_1way_highceiling")
        Me.equipmentImageList.Images.SetKeyName(8, "iu_concealedduct")
        Me.equipmentImageList.Images.SetKeyName(9, "iu_builtincassette")
        Me.equipmentImageList.Images.SetKeyName(10, "branch_branch_right")
        Me.equipmentImageList.Images.SetKeyName(11, "iu_perimeta")
        Me.equipmentImageList.Images.SetKeyName(12, "iu_perimeta_floor")
        Me.equipmentImageList.Images.SetKeyName(13, "iu_floor")
        Me.equipmentImageList.Images.SetKeyName(14, "iu_floor_duct")
        Me.equipmentImageList.Images.SetKeyName(15, "iu_floor_prenum")
        Me.equipmentImageList.Images.SetKeyName(16, "iu_ceiling_hanged")
        Me.equipmentImageList.Images.SetKeyName(17, "iu_highflesh")
        Me.equipmentImageList.Images.SetKeyName(18, "iu_cleanpac_a")
        Me.equipmentImageList.Images.SetKeyName(19, "iu_cleanpac_b")
        Me.equipmentImageList.Images.SetKeyName(20, "iu_coilouterair")
        Me.equipmentImageList.Images.SetKeyName(21, "iu_kitchen")
        Me.equipmentImageList.Images.SetKeyName(22, "iu_ceilingfilled")
        Me.equipmentImageList.Images.SetKeyName(23, "iu_floorpackage")
        Me.equipmentImageList.Images.SetKeyName(24, "controller_inteligent")
        '
        'general16x16ImageList
        '
        Me.general16x16ImageList.ImageStream = CType(resources.GetObject("general16x16ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.general16x16ImageList.TransparentColor = System.Drawing.Color.Magenta
        Me.general16x16ImageList.Images.SetKeyName(0, "exclamation")
        Me.general16x16ImageList.Images.SetKeyName(1, "information")
        Me.general16x16ImageList.Images.SetKeyName(2, "critical")
        '
        'mainStatusStrip
        '
        Me.mainStatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.messageStatusLabel, Me.mainToolStripProgressBar})
        Me.mainStatusStrip.Location = New System.Drawing.Point(0, 615)
        Me.mainStatusStrip.MinimumSize = New System.Drawing.Size(0, 24)
        Me.mainStatusStrip.Name = "mainStatusStrip"
        Me.mainStatusStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.mainStatusStrip.Size = New System.Drawing.Size(864, 24)
        Me.mainStatusStrip.TabIndex = 20
        '
        'messageStatusLabel
        '
        Me.messageStatusLabel.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.messageStatusLabel.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.messageStatusLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.messageStatusLabel.Name = "messageStatusLabel"
        Me.messageStatusLabel.Size = New System.Drawing.Size(849, 19)
        Me.messageStatusLabel.Spring = True
        Me.messageStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mainToolStripProgressBar
        '
        Me.mainToolStripProgressBar.Name = "mainToolStripProgressBar"
        Me.mainToolStripProgressBar.Size = New System.Drawing.Size(100, 18)
        Me.mainToolStripProgressBar.Visible = False
        '
        'clientAreaPanel
        '
        Me.clientAreaPanel.Controls.Add(Me.mainSplitContainer)
        Me.clientAreaPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clientAreaPanel.Location = New System.Drawing.Point(0, 51)
        Me.clientAreaPanel.Name = "clientAreaPanel"
        Me.clientAreaPanel.Size = New System.Drawing.Size(864, 564)
        Me.clientAreaPanel.TabIndex = 21
        '
        'mainSplitContainer
        '
        Me.mainSplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.mainSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.mainSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.mainSplitContainer.Name = "mainSplitContainer"
        '
        'mainSplitContainer.Panel1
        '
        Me.mainSplitContainer.Panel1.Controls.Add(Me.toolgraphSplitContainer)
        '
        'mainSplitContainer.Panel2
        '
        Me.mainSplitContainer.Panel2.Controls.Add(Me.infoClosePanel)
        Me.mainSplitContainer.Panel2.Controls.Add(Me.InformationC1DockingTab)
        Me.mainSplitContainer.Panel2.Controls.Add(Me.Label3)
        Me.mainSplitContainer.Size = New System.Drawing.Size(864, 564)
        Me.mainSplitContainer.SplitterDistance = 700
        Me.mainSplitContainer.SplitterWidth = 2
        Me.mainSplitContainer.TabIndex = 17
        '
        'toolgraphSplitContainer
        '
        Me.toolgraphSplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.toolgraphSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.toolgraphSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.toolgraphSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.toolgraphSplitContainer.Name = "toolgraphSplitContainer"
        '
        'toolgraphSplitContainer.Panel1
        '
        Me.toolgraphSplitContainer.Panel1.Controls.Add(Me.toolboxClosePanel)
        Me.toolgraphSplitContainer.Panel1.Controls.Add(Me.equipmentTreeView)
        Me.toolgraphSplitContainer.Panel1.Controls.Add(Me.toolBoxLabel)
        '
        'toolgraphSplitContainer.Panel2
        '
        Me.toolgraphSplitContainer.Panel2.Controls.Add(Me.grapherrorSplitContainer)
        Me.toolgraphSplitContainer.Size = New System.Drawing.Size(700, 564)
        Me.toolgraphSplitContainer.SplitterDistance = 185
        Me.toolgraphSplitContainer.SplitterWidth = 2
        Me.toolgraphSplitContainer.TabIndex = 1
        '
        'toolboxClosePanel
        '
        Me.toolboxClosePanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.toolboxClosePanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.toolboxClosePanel.BackgroundImage = CType(resources.GetObject("toolboxClosePanel.BackgroundImage"), System.Drawing.Image)
        Me.toolboxClosePanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.toolboxClosePanel.Location = New System.Drawing.Point(166, 0)
        Me.toolboxClosePanel.Name = "toolboxClosePanel"
        Me.toolboxClosePanel.Size = New System.Drawing.Size(14, 14)
        Me.toolboxClosePanel.TabIndex = 3
        '
        'equipmentTreeView
        '
        Me.equipmentTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.equipmentTreeView.HideSelection = False
        Me.equipmentTreeView.HotTracking = True
        Me.equipmentTreeView.ImageIndex = 0
        Me.equipmentTreeView.ImageList = Me.unitImageList
        Me.equipmentTreeView.Indent = 19
        Me.equipmentTreeView.Location = New System.Drawing.Point(0, 15)
        Me.equipmentTreeView.Name = "equipmentTreeView"
        Me.equipmentTreeView.PathSeparator = "/"
        Me.equipmentTreeView.SelectedImageIndex = 0
        Me.equipmentTreeView.ShowNodeToolTips = True
        Me.equipmentTreeView.Size = New System.Drawing.Size(181, 545)
        Me.equipmentTreeView.TabIndex = 2
        '
        'unitImageList
        '
        Me.unitImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.unitImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.unitImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'toolBoxLabel
        '
        Me.toolBoxLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.toolBoxLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolBoxLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.toolBoxLabel.Location = New System.Drawing.Point(0, 0)
        Me.toolBoxLabel.Name = "toolBoxLabel"
        Me.toolBoxLabel.Size = New System.Drawing.Size(181, 15)
        Me.toolBoxLabel.TabIndex = 1
        Me.toolBoxLabel.Tag = "27160"
        Me.toolBoxLabel.Text = "Toolbox"
        Me.toolBoxLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grapherrorSplitContainer
        '
        Me.grapherrorSplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grapherrorSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grapherrorSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.grapherrorSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.grapherrorSplitContainer.Name = "grapherrorSplitContainer"
        Me.grapherrorSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'grapherrorSplitContainer.Panel1
        '
        Me.grapherrorSplitContainer.Panel1.Controls.Add(Me.graphPainPanel)
        '
        'grapherrorSplitContainer.Panel2
        '
        Me.grapherrorSplitContainer.Panel2.Controls.Add(Me.Panel2)
        Me.grapherrorSplitContainer.Size = New System.Drawing.Size(513, 564)
        Me.grapherrorSplitContainer.SplitterDistance = 537
        Me.grapherrorSplitContainer.SplitterWidth = 2
        Me.grapherrorSplitContainer.TabIndex = 0
        '
        'graphPainPanel
        '
        Me.graphPainPanel.Controls.Add(Me.systemC1DockingTab)
        Me.graphPainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.graphPainPanel.Location = New System.Drawing.Point(0, 0)
        Me.graphPainPanel.Name = "graphPainPanel"
        Me.graphPainPanel.Padding = New System.Windows.Forms.Padding(2, 2, 0, 0)
        Me.graphPainPanel.Size = New System.Drawing.Size(509, 533)
        Me.graphPainPanel.TabIndex = 0
        '
        'systemC1DockingTab
        '
        Me.systemC1DockingTab.CanMoveTabs = True
        Me.systemC1DockingTab.Controls.Add(Me.dummyC1DockingTabPage)
        Me.systemC1DockingTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.systemC1DockingTab.ImageList = Me.general16x16ImageList
        Me.systemC1DockingTab.Location = New System.Drawing.Point(2, 2)
        Me.systemC1DockingTab.Name = "systemC1DockingTab"
        Me.systemC1DockingTab.Padding = New System.Drawing.Point(5, 3)
        Me.systemC1DockingTab.SelectedIndex = 1
        Me.systemC1DockingTab.ShowTabList = True
        Me.systemC1DockingTab.Size = New System.Drawing.Size(507, 531)
        Me.systemC1DockingTab.TabAreaSpacing = 1
        Me.systemC1DockingTab.TabIndex = 0
        Me.systemC1DockingTab.TabsCanFocus = False
        Me.systemC1DockingTab.TabsSpacing = 2
        Me.systemC1DockingTab.TabStyle = C1.Win.C1Command.TabStyleEnum.Rounded
        Me.systemC1DockingTab.VisualStyle = C1.Win.C1Command.VisualStyle.Office2003Silver
        Me.systemC1DockingTab.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2003Silver
        '
        'dummyC1DockingTabPage
        '
        Me.dummyC1DockingTabPage.BackColor = System.Drawing.Color.White
        Me.dummyC1DockingTabPage.ImageIndex = 1
        Me.dummyC1DockingTabPage.Location = New System.Drawing.Point(2, 25)
        Me.dummyC1DockingTabPage.Name = "dummyC1DockingTabPage"
        Me.dummyC1DockingTabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.dummyC1DockingTabPage.Size = New System.Drawing.Size(501, 502)
        Me.dummyC1DockingTabPage.TabIndex = 0
        Me.dummyC1DockingTabPage.Tag = "27200"
        Me.dummyC1DockingTabPage.Text = "System1"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.errorListClosePanel)
        Me.Panel2.Controls.Add(Me.errorListView)
        Me.Panel2.Controls.Add(Me.errorListLabel)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(509, 21)
        Me.Panel2.TabIndex = 0
        '
        'errorListClosePanel
        '
        Me.errorListClosePanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.errorListClosePanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.errorListClosePanel.BackgroundImage = CType(resources.GetObject("errorListClosePanel.BackgroundImage"), System.Drawing.Image)
        Me.errorListClosePanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.errorListClosePanel.Location = New System.Drawing.Point(494, 0)
        Me.errorListClosePanel.Name = "errorListClosePanel"
        Me.errorListClosePanel.Size = New System.Drawing.Size(14, 14)
        Me.errorListClosePanel.TabIndex = 2
        '
        'errorListView
        '
        Me.errorListView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.errorListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.systemColumnHeader, Me.errorColumnHeader})
        Me.errorListView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.errorListView.FullRowSelect = True
        Me.errorListView.GridLines = True
        Me.errorListView.Location = New System.Drawing.Point(0, 15)
        Me.errorListView.Name = "errorListView"
        Me.errorListView.ShowItemToolTips = True
        Me.errorListView.Size = New System.Drawing.Size(509, 6)
        Me.errorListView.SmallImageList = Me.general16x16ImageList
        Me.errorListView.TabIndex = 1
        Me.errorListView.UseCompatibleStateImageBehavior = False
        Me.errorListView.View = System.Windows.Forms.View.Details
        '
        'systemColumnHeader
        '
        Me.systemColumnHeader.Tag = "27140"
        Me.systemColumnHeader.Text = "System"
        Me.systemColumnHeader.Width = 78
        '
        'errorColumnHeader
        '
        Me.errorColumnHeader.Tag = "27141"
        Me.errorColumnHeader.Text = "Contents"
        Me.errorColumnHeader.Width = 366
        '
        'errorListLabel
        '
        Me.errorListLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.errorListLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.errorListLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.errorListLabel.Location = New System.Drawing.Point(0, 0)
        Me.errorListLabel.Name = "errorListLabel"
        Me.errorListLabel.Size = New System.Drawing.Size(509, 15)
        Me.errorListLabel.TabIndex = 0
        Me.errorListLabel.Tag = "27161"
        Me.errorListLabel.Text = "Error List"
        Me.errorListLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'infoClosePanel
        '
        Me.infoClosePanel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.infoClosePanel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.infoClosePanel.BackgroundImage = CType(resources.GetObject("infoClosePanel.BackgroundImage"), System.Drawing.Image)
        Me.infoClosePanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.infoClosePanel.Location = New System.Drawing.Point(221, 0)
        Me.infoClosePanel.Name = "infoClosePanel"
        Me.infoClosePanel.Size = New System.Drawing.Size(14, 14)
        Me.infoClosePanel.TabIndex = 4
        '
        'InformationC1DockingTab
        '
        Me.InformationC1DockingTab.Controls.Add(Me.resultC1TabPage)
        Me.InformationC1DockingTab.Controls.Add(Me.branchC1TabPage)
        Me.InformationC1DockingTab.Controls.Add(Me.resultC1TabPage2)
        Me.InformationC1DockingTab.Controls.Add(Me.branchC1TabPage2)
        Me.InformationC1DockingTab.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InformationC1DockingTab.ImageList = Me.general16x16ImageList
        Me.InformationC1DockingTab.Location = New System.Drawing.Point(0, 15)
        Me.InformationC1DockingTab.Name = "InformationC1DockingTab"
        Me.InformationC1DockingTab.SelectedIndex = 1
        Me.InformationC1DockingTab.Size = New System.Drawing.Size(158, 545)
        Me.InformationC1DockingTab.TabAreaSpacing = 1
        Me.InformationC1DockingTab.TabIndex = 3
        Me.InformationC1DockingTab.TabsSpacing = 1
        Me.InformationC1DockingTab.TabStyle = C1.Win.C1Command.TabStyleEnum.Rounded
        Me.InformationC1DockingTab.VisualStyle = C1.Win.C1Command.VisualStyle.Office2003Silver
        Me.InformationC1DockingTab.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2003Silver
        '
        'resultC1TabPage
        '
        Me.resultC1TabPage.BackColor = System.Drawing.Color.White
        Me.resultC1TabPage.Controls.Add(Me.DiamJudgePanel)
        Me.resultC1TabPage.Controls.Add(Me.RenewalListView)
        Me.resultC1TabPage.Controls.Add(Me.tubeListView)
        Me.resultC1TabPage.Controls.Add(Me.tubingLengthCheckPictureBox)
        Me.resultC1TabPage.Location = New System.Drawing.Point(2, 23)
        Me.resultC1TabPage.Name = "resultC1TabPage"
        Me.resultC1TabPage.Padding = New System.Windows.Forms.Padding(2)
        Me.resultC1TabPage.Size = New System.Drawing.Size(152, 518)
        Me.resultC1TabPage.TabIndex = 0
        Me.resultC1TabPage.Tag = "27201"
        Me.resultC1TabPage.Text = "Tube"
        '
        'DiamJudgePanel
        '
        Me.DiamJudgePanel.AutoScroll = True
        Me.DiamJudgePanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DiamJudgePanel.Controls.Add(Me.totalFrzUpCountLabel)
        Me.DiamJudgePanel.Controls.Add(Me.totalFrzCountLabel)
        Me.DiamJudgePanel.Controls.Add(Me.totalFreezeUpperLabel)
        Me.DiamJudgePanel.Controls.Add(Me.totalFreezeLabel)
        Me.DiamJudgePanel.Controls.Add(Me.AddOilCountLabel)
        Me.DiamJudgePanel.Controls.Add(Me.AddOliLabel)
        Me.DiamJudgePanel.Controls.Add(Me.FreezeOliLabel)
        Me.DiamJudgePanel.Controls.Add(Me.DiamJudgeLabel)
        Me.DiamJudgePanel.Controls.Add(Me.OutJudgePictureBox)
        Me.DiamJudgePanel.Controls.Add(Me.OutOfJudgePipeLabel)
        Me.DiamJudgePanel.Controls.Add(Me.JudgeOutPipeCountLabel)
        Me.DiamJudgePanel.Location = New System.Drawing.Point(3, 405)
        Me.DiamJudgePanel.Margin = New System.Windows.Forms.Padding(4, 3, 3, 3)
        Me.DiamJudgePanel.Name = "DiamJudgePanel"
        Me.DiamJudgePanel.Size = New System.Drawing.Size(175, 110)
        Me.DiamJudgePanel.TabIndex = 30
        '
        'totalFrzUpCountLabel
        '
        Me.totalFrzUpCountLabel.Location = New System.Drawing.Point(105, 19)
        Me.totalFrzUpCountLabel.Name = "totalFrzUpCountLabel"
        Me.totalFrzUpCountLabel.Size = New System.Drawing.Size(60, 12)
        Me.totalFrzUpCountLabel.TabIndex = 10
        Me.totalFrzUpCountLabel.Text = "kg"
        '
        'totalFrzCountLabel
        '
        Me.totalFrzCountLabel.Location = New System.Drawing.Point(105, 3)
        Me.totalFrzCountLabel.Name = "totalFrzCountLabel"
        Me.totalFrzCountLabel.Size = New System.Drawing.Size(60, 12)
        Me.totalFrzCountLabel.TabIndex = 9
        Me.totalFrzCountLabel.Text = "kg"
        '
        'totalFreezeUpperLabel
        '
        Me.totalFreezeUpperLabel.AutoSize = True
        Me.totalFreezeUpperLabel.Location = New System.Drawing.Point(2, 19)
        Me.totalFreezeUpperLabel.Name = "totalFreezeUpperLabel"
        Me.totalFreezeUpperLabel.Size = New System.Drawing.Size(89, 12)
        Me.totalFreezeUpperLabel.TabIndex = 8
        Me.totalFreezeUpperLabel.Text = "総冷媒量の上限:"
        '
        'totalFreezeLabel
        '
        Me.totalFreezeLabel.AutoSize = True
        Me.totalFreezeLabel.Location = New System.Drawing.Point(2, 3)
        Me.totalFreezeLabel.Name = "totalFreezeLabel"
        Me.totalFreezeLabel.Size = New System.Drawing.Size(101, 12)
        Me.totalFreezeLabel.TabIndex = 7
        Me.totalFreezeLabel.Text = "追加冷媒量の合計:"
        '
        'AddOilCountLabel
        '
        Me.AddOilCountLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddOilCountLabel.Location = New System.Drawing.Point(105, 56)
        Me.AddOilCountLabel.Name = "AddOilCountLabel"
        Me.AddOilCountLabel.Size = New System.Drawing.Size(60, 12)
        Me.AddOilCountLabel.TabIndex = 6
        Me.AddOilCountLabel.Text = " cc"
        Me.AddOilCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AddOliLabel
        '
        Me.AddOliLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddOliLabel.AutoSize = True
        Me.AddOliLabel.Location = New System.Drawing.Point(12, 56)
        Me.AddOliLabel.Name = "AddOliLabel"
        Me.AddOliLabel.Size = New System.Drawing.Size(80, 12)
        Me.AddOliLabel.TabIndex = 5
        Me.AddOliLabel.Text = "追加チャージ量:"
        '
        'FreezeOliLabel
        '
        Me.FreezeOliLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FreezeOliLabel.AutoSize = True
        Me.FreezeOliLabel.Location = New System.Drawing.Point(2, 42)
        Me.FreezeOliLabel.Name = "FreezeOliLabel"
        Me.FreezeOliLabel.Size = New System.Drawing.Size(53, 12)
        Me.FreezeOliLabel.TabIndex = 4
        Me.FreezeOliLabel.Text = "冷凍機油"
        '
        'DiamJudgeLabel
        '
        Me.DiamJudgeLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DiamJudgeLabel.AutoSize = True
        Me.DiamJudgeLabel.Location = New System.Drawing.Point(2, 77)
        Me.DiamJudgeLabel.Name = "DiamJudgeLabel"
        Me.DiamJudgeLabel.Size = New System.Drawing.Size(106, 12)
        Me.DiamJudgeLabel.TabIndex = 3
        Me.DiamJudgeLabel.Text = "配管サイズ判定結果"
        '
        'OutJudgePictureBox
        '
        Me.OutJudgePictureBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OutJudgePictureBox.Image = Global.Belsara.Properties.Resources.icon_exclamation
        Me.OutJudgePictureBox.Location = New System.Drawing.Point(147, 89)
        Me.OutJudgePictureBox.Name = "OutJudgePictureBox"
        Me.OutJudgePictureBox.Size = New System.Drawing.Size(16, 16)
        Me.OutJudgePictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.OutJudgePictureBox.TabIndex = 2
        Me.OutJudgePictureBox.TabStop = False
        '
        'OutOfJudgePipeLabel
        '
        Me.OutOfJudgePipeLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OutOfJudgePipeLabel.AutoSize = True
        Me.OutOfJudgePipeLabel.Location = New System.Drawing.Point(12, 93)
        Me.OutOfJudgePipeLabel.Name = "OutOfJudgePipeLabel"
        Me.OutOfJudgePipeLabel.Size = New System.Drawing.Size(103, 12)
        Me.OutOfJudgePipeLabel.TabIndex = 0
        Me.OutOfJudgePipeLabel.Text = "許容範囲外配管数:"
        '
        'JudgeOutPipeCountLabel
        '
        Me.JudgeOutPipeCountLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.JudgeOutPipeCountLabel.AutoSize = True
        Me.JudgeOutPipeCountLabel.Location = New System.Drawing.Point(129, 93)
        Me.JudgeOutPipeCountLabel.Name = "JudgeOutPipeCountLabel"
        Me.JudgeOutPipeCountLabel.Size = New System.Drawing.Size(11, 12)
        Me.JudgeOutPipeCountLabel.TabIndex = 1
        Me.JudgeOutPipeCountLabel.Text = "5"
        '
        'RenewalListView
        '
        Me.RenewalListView.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RenewalListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.RenewalListView.FullRowSelect = True
        Me.RenewalListView.GridLines = True
        Me.RenewalListView.Location = New System.Drawing.Point(3, 213)
        Me.RenewalListView.MultiSelect = False
        Me.RenewalListView.Name = "RenewalListView"
        Me.RenewalListView.Size = New System.Drawing.Size(151, 140)
        Me.RenewalListView.TabIndex = 31
        Me.RenewalListView.UseCompatibleStateImageBehavior = False
        Me.RenewalListView.View = System.Windows.Forms.View.Details
        Me.RenewalListView.Visible = False
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Tag = ""
        Me.ColumnHeader2.Text = "Dummy"
        Me.ColumnHeader2.Width = 0
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Tag = ""
        Me.ColumnHeader3.Text = "液管径"
        Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader3.Width = 53
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Tag = ""
        Me.ColumnHeader4.Text = "配管長"
        Me.ColumnHeader4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader4.Width = 54
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Tag = ""
        Me.ColumnHeader5.Text = "追加冷媒"
        Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "小計"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader6.Width = 50
        '
        'tubeListView
        '
        Me.tubeListView.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tubeListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.Mark, Me.Gas, Me.Discharge, Me.Liquid, Me.Length})
        Me.tubeListView.FullRowSelect = True
        Me.tubeListView.GridLines = True
        Me.tubeListView.Location = New System.Drawing.Point(3, 213)
        Me.tubeListView.MultiSelect = False
        Me.tubeListView.Name = "tubeListView"
        Me.tubeListView.Size = New System.Drawing.Size(147, 250)
        Me.tubeListView.TabIndex = 29
        Me.tubeListView.UseCompatibleStateImageBehavior = False
        Me.tubeListView.View = System.Windows.Forms.View.Details
        '
        'Mark
        '
        Me.Mark.Tag = "27142"
        Me.Mark.Text = "Code"
        Me.Mark.Width = 39
        '
        'Gas
        '
        Me.Gas.Tag = "27143"
        Me.Gas.Text = "Gas"
        Me.Gas.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Gas.Width = 46
        '
        'Discharge
        '
        Me.Discharge.Tag = "27145"
        Me.Discharge.Text = "Discharge"
        Me.Discharge.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Discharge.Width = 46
        '
        'Liquid
        '
        Me.Liquid.Tag = "27144"
        Me.Liquid.Text = "Liquid"
        Me.Liquid.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.Liquid.Width = 46
        '
        'Length
        '
        Me.Length.Tag = "27146"
        Me.Length.Text = "Length"
        Me.Length.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Length.Width = 40
        '
        'tubingLengthCheckPictureBox
        '
        Me.tubingLengthCheckPictureBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tubingLengthCheckPictureBox.Location = New System.Drawing.Point(2, 2)
        Me.tubingLengthCheckPictureBox.Name = "tubingLengthCheckPictureBox"
        Me.tubingLengthCheckPictureBox.Size = New System.Drawing.Size(148, 186)
        Me.tubingLengthCheckPictureBox.TabIndex = 28
        Me.tubingLengthCheckPictureBox.TabStop = False
        '
        'branchC1TabPage
        '
        Me.branchC1TabPage.BackColor = System.Drawing.SystemColors.Window
        Me.branchC1TabPage.Controls.Add(Me.jointListView)
        Me.branchC1TabPage.Location = New System.Drawing.Point(2, 23)
        Me.branchC1TabPage.Name = "branchC1TabPage"
        Me.branchC1TabPage.Size = New System.Drawing.Size(152, 518)
        Me.branchC1TabPage.TabBackColor = System.Drawing.SystemColors.Window
        Me.branchC1TabPage.TabBackColorSelected = System.Drawing.SystemColors.Window
        Me.branchC1TabPage.TabIndex = 1
        Me.branchC1TabPage.Tag = "27202"
        Me.branchC1TabPage.Text = "Joint"
        '
        'jointListView
        '
        Me.jointListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.jointListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.modelNameColumn, Me.countColumn})
        Me.jointListView.FullRowSelect = True
        Me.jointListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.jointListView.Location = New System.Drawing.Point(3, 3)
        Me.jointListView.MultiSelect = False
        Me.jointListView.Name = "jointListView"
        Me.jointListView.Size = New System.Drawing.Size(146, 512)
        Me.jointListView.TabIndex = 0
        Me.jointListView.UseCompatibleStateImageBehavior = False
        Me.jointListView.View = System.Windows.Forms.View.Details
        '
        'modelNameColumn
        '
        Me.modelNameColumn.Tag = "27147"
        Me.modelNameColumn.Text = "Model Name"
        Me.modelNameColumn.Width = 124
        '
        'countColumn
        '
        Me.countColumn.Tag = "27148"
        Me.countColumn.Text = "Count"
        Me.countColumn.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'resultC1TabPage2
        '
        Me.resultC1TabPage2.BackColor = System.Drawing.Color.White
        Me.resultC1TabPage2.Controls.Add(Me.DiamJudgePanel2)
        Me.resultC1TabPage2.Controls.Add(Me.RenewalListView2)
        Me.resultC1TabPage2.Controls.Add(Me.tubeListView2)
        Me.resultC1TabPage2.Controls.Add(Me.tubingLengthCheckPictureBox2)
        Me.resultC1TabPage2.Location = New System.Drawing.Point(2, 23)
        Me.resultC1TabPage2.Name = "resultC1TabPage2"
        Me.resultC1TabPage2.Padding = New System.Windows.Forms.Padding(2)
        Me.resultC1TabPage2.Size = New System.Drawing.Size(152, 518)
        Me.resultC1TabPage2.TabIndex = 2
        Me.resultC1TabPage2.Tag = ""
        Me.resultC1TabPage2.Text = "配管②"
        '
        'DiamJudgePanel2
        '
        Me.DiamJudgePanel2.AutoScroll = True
        Me.DiamJudgePanel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DiamJudgePanel2.Controls.Add(Me.totalFrzUpCountLabel2)
        Me.DiamJudgePanel2.Controls.Add(Me.totalFrzCountLabel2)
        Me.DiamJudgePanel2.Controls.Add(Me.totalFreezeUpperLabel2)
        Me.DiamJudgePanel2.Controls.Add(Me.totalFreezeLabel2)
        Me.DiamJudgePanel2.Controls.Add(Me.AddOilCountLabel2)
        Me.DiamJudgePanel2.Controls.Add(Me.AddOliLabel2)
        Me.DiamJudgePanel2.Controls.Add(Me.FreezeOliLabel2)
        Me.DiamJudgePanel2.Controls.Add(Me.DiamJudgeLabel2)
        Me.DiamJudgePanel2.Controls.Add(Me.OutJudgePictureBox2)
        Me.DiamJudgePanel2.Controls.Add(Me.OutOfJudgePipeLabel2)
        Me.DiamJudgePanel2.Controls.Add(Me.JudgeOutPipeCountLabel2)
        Me.DiamJudgePanel2.Location = New System.Drawing.Point(3, 405)
        Me.DiamJudgePanel2.Margin = New System.Windows.Forms.Padding(4, 3, 3, 3)
        Me.DiamJudgePanel2.Name = "DiamJudgePanel2"
        Me.DiamJudgePanel2.Size = New System.Drawing.Size(175, 110)
        Me.DiamJudgePanel2.TabIndex = 30
        '
        'totalFrzUpCountLabel2
        '
        Me.totalFrzUpCountLabel2.Location = New System.Drawing.Point(105, 19)
        Me.totalFrzUpCountLabel2.Name = "totalFrzUpCountLabel2"
        Me.totalFrzUpCountLabel2.Size = New System.Drawing.Size(60, 12)
        Me.totalFrzUpCountLabel2.TabIndex = 10
        Me.totalFrzUpCountLabel2.Text = "kg"
        '
        'totalFrzCountLabel2
        '
        Me.totalFrzCountLabel2.Location = New System.Drawing.Point(105, 3)
        Me.totalFrzCountLabel2.Name = "totalFrzCountLabel2"
        Me.totalFrzCountLabel2.Size = New System.Drawing.Size(60, 12)
        Me.totalFrzCountLabel2.TabIndex = 9
        Me.totalFrzCountLabel2.Text = "kg"
        '
        'totalFreezeUpperLabel2
        '
        Me.totalFreezeUpperLabel2.AutoSize = True
        Me.totalFreezeUpperLabel2.Location = New System.Drawing.Point(2, 19)
        Me.totalFreezeUpperLabel2.Name = "totalFreezeUpperLabel2"
        Me.totalFreezeUpperLabel2.Size = New System.Drawing.Size(89, 12)
        Me.totalFreezeUpperLabel2.TabIndex = 8
        Me.totalFreezeUpperLabel2.Text = "総冷媒量の上限:"
        '
        'totalFreezeLabel2
        '
        Me.totalFreezeLabel2.AutoSize = True
        Me.totalFreezeLabel2.Location = New System.Drawing.Point(2, 3)
        Me.totalFreezeLabel2.Name = "totalFreezeLabel2"
        Me.totalFreezeLabel2.Size = New System.Drawing.Size(89, 12)
        Me.totalFreezeLabel2.TabIndex = 7
        Me.totalFreezeLabel2.Text = "総冷媒量の合計:"
        '
        'AddOilCountLabel2
        '
        Me.AddOilCountLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddOilCountLabel2.Location = New System.Drawing.Point(105, 56)
        Me.AddOilCountLabel2.Name = "AddOilCountLabel2"
        Me.AddOilCountLabel2.Size = New System.Drawing.Size(60, 12)
        Me.AddOilCountLabel2.TabIndex = 6
        Me.AddOilCountLabel2.Text = " cc"
        Me.AddOilCountLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AddOliLabel2
        '
        Me.AddOliLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.AddOliLabel2.AutoSize = True
        Me.AddOliLabel2.Location = New System.Drawing.Point(12, 56)
        Me.AddOliLabel2.Name = "AddOliLabel2"
        Me.AddOliLabel2.Size = New System.Drawing.Size(80, 12)
        Me.AddOliLabel2.TabIndex = 5
        Me.AddOliLabel2.Text = "追加チャージ量:"
        '
        'FreezeOliLabel2
        '
        Me.FreezeOliLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.FreezeOliLabel2.AutoSize = True
        Me.FreezeOliLabel2.Location = New System.Drawing.Point(2, 42)
        Me.FreezeOliLabel2.Name = "FreezeOliLabel2"
        Me.FreezeOliLabel2.Size = New System.Drawing.Size(53, 12)
        Me.FreezeOliLabel2.TabIndex = 4
        Me.FreezeOliLabel2.Text = "冷凍機油"
        '
        'DiamJudgeLabel2
        '
        Me.DiamJudgeLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DiamJudgeLabel2.AutoSize = True
        Me.DiamJudgeLabel2.Location = New System.Drawing.Point(2, 77)
        Me.DiamJudgeLabel2.Name = "DiamJudgeLabel2"
        Me.DiamJudgeLabel2.Size = New System.Drawing.Size(106, 12)
        Me.DiamJudgeLabel2.TabIndex = 3
        Me.DiamJudgeLabel2.Text = "配管サイズ判定結果"
        '
        'OutJudgePictureBox2
        '
        Me.OutJudgePictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OutJudgePictureBox2.Image = Global.Belsara.Properties.Resources.icon_exclamation
        Me.OutJudgePictureBox2.Location = New System.Drawing.Point(147, 89)
        Me.OutJudgePictureBox2.Name = "OutJudgePictureBox2"
        Me.OutJudgePictureBox2.Size = New System.Drawing.Size(16, 16)
        Me.OutJudgePictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.OutJudgePictureBox2.TabIndex = 2
        Me.OutJudgePictureBox2.TabStop = False
        '
        'OutOfJudgePipeLabel2
        '
        Me.OutOfJudgePipeLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.OutOfJudgePipeLabel2.AutoSize = True
        Me.OutOfJudgePipeLabel2.Location = New System.Drawing.Point(12, 93)
        Me.OutOfJudgePipeLabel2.Name = "OutOfJudgePipeLabel2"
        Me.OutOfJudgePipeLabel2.Size = New System.Drawing.Size(103, 12)
        Me.OutOfJudgePipeLabel2.TabIndex = 0
        Me.OutOfJudgePipeLabel2.Text = "許容範囲外配管数:"
        '
        'JudgeOutPipeCountLabel2
        '
        Me.JudgeOutPipeCountLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.JudgeOutPipeCountLabel2.AutoSize = True
        Me.JudgeOutPipeCountLabel2.Location = New System.Drawing.Point(129, 93)
        Me.JudgeOutPipeCountLabel2.Name = "JudgeOutPipeCountLabel2"
        Me.JudgeOutPipeCountLabel2.Size = New System.Drawing.Size(11, 12)
        Me.JudgeOutPipeCountLabel2.TabIndex = 1
        Me.JudgeOutPipeCountLabel2.Text = "5"
        '
        'RenewalListView2
        '
        Me.RenewalListView2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RenewalListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11})
        Me.RenewalListView2.FullRowSelect = True
        Me.RenewalListView2.GridLines = True
        Me.RenewalListView2.Location = New System.Drawing.Point(3, 213)
        Me.RenewalListView2.MultiSelect = False
        Me.RenewalListView2.Name = "RenewalListView2"
        Me.RenewalListView2.Size = New System.Drawing.Size(151, 140)
        Me.RenewalListView2.TabIndex = 31
        Me.RenewalListView2.UseCompatibleStateImageBehavior = False
        Me.RenewalListView2.View = System.Windows.Forms.View.Details
        Me.RenewalListView2.Visible = False
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Tag = ""
        Me.ColumnHeader7.Text = "Dummy"
        Me.ColumnHeader7.Width = 0
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Tag = ""
        Me.ColumnHeader8.Text = "液管径"
        Me.ColumnHeader8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader8.Width = 53
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Tag = ""
        Me.ColumnHeader9.Text = "配管長"
        Me.ColumnHeader9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader9.Width = 54
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Tag = ""
        Me.ColumnHeader10.Text = "追加冷媒"
        Me.ColumnHeader10.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "小計"
        Me.ColumnHeader11.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader11.Width = 50
        '
        'tubeListView2
        '
        Me.tubeListView2.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tubeListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader15, Me.ColumnHeader16})
        Me.tubeListView2.FullRowSelect = True
        Me.tubeListView2.GridLines = True
        Me.tubeListView2.Location = New System.Drawing.Point(3, 213)
        Me.tubeListView2.MultiSelect = False
        Me.tubeListView2.Name = "tubeListView2"
        Me.tubeListView2.Size = New System.Drawing.Size(147, 250)
        Me.tubeListView2.TabIndex = 29
        Me.tubeListView2.UseCompatibleStateImageBehavior = False
        Me.tubeListView2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Tag = "27142"
        Me.ColumnHeader12.Text = "Code"
        Me.ColumnHeader12.Width = 39
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Tag = "27143"
        Me.ColumnHeader13.Text = "Gas"
        Me.ColumnHeader13.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader13.Width = 46
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Tag = "27145"
        Me.ColumnHeader14.Text = "Discharge"
        Me.ColumnHeader14.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader14.Width = 46
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Tag = "27144"
        Me.ColumnHeader15.Text = "Liquid"
        Me.ColumnHeader15.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeader15.Width = 46
        '
        'ColumnHeader16
        '
        Me.ColumnHeader16.Tag = "27146"
        Me.ColumnHeader16.Text = "Length"
        Me.ColumnHeader16.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader16.Width = 40
        '
        'tubingLengthCheckPictureBox2
        '
        Me.tubingLengthCheckPictureBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tubingLengthCheckPictureBox2.Location = New System.Drawing.Point(2, 2)
        Me.tubingLengthCheckPictureBox2.Name = "tubingLengthCheckPictureBox2"
        Me.tubingLengthCheckPictureBox2.Size = New System.Drawing.Size(148, 186)
        Me.tubingLengthCheckPictureBox2.TabIndex = 28
        Me.tubingLengthCheckPictureBox2.TabStop = False
        '
        'branchC1TabPage2
        '
        Me.branchC1TabPage2.BackColor = System.Drawing.SystemColors.Window
        Me.branchC1TabPage2.Controls.Add(Me.jointListView2)
        Me.branchC1TabPage2.Location = New System.Drawing.Point(2, 23)
        Me.branchC1TabPage2.Name = "branchC1TabPage2"
        Me.branchC1TabPage2.Size = New System.Drawing.Size(152, 518)
        Me.branchC1TabPage2.TabBackColor = System.Drawing.SystemColors.Window
        Me.branchC1TabPage2.TabBackColorSelected = System.Drawing.SystemColors.Window
        Me.branchC1TabPage2.TabIndex = 3
        Me.branchC1TabPage2.Tag = ""
        Me.branchC1TabPage2.Text = "継手類②"
        Me.branchC1TabPage2.Visible = False
        '
        'jointListView2
        '
        Me.jointListView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.jointListView2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader17, Me.ColumnHeader18})
        Me.jointListView2.FullRowSelect = True
        Me.jointListView2.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.jointListView2.Location = New System.Drawing.Point(3, 3)
        Me.jointListView2.MultiSelect = False
        Me.jointListView2.Name = "jointListView2"
        Me.jointListView2.Size = New System.Drawing.Size(146, 512)
        Me.jointListView2.TabIndex = 0
        Me.jointListView2.UseCompatibleStateImageBehavior = False
        Me.jointListView2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader17
        '
        Me.ColumnHeader17.Tag = "27147"
        Me.ColumnHeader17.Text = "Model Name"
        Me.ColumnHeader17.Width = 124
        '
        'ColumnHeader18
        '
        Me.ColumnHeader18.Tag = "27148"
        Me.ColumnHeader18.Text = "Count"
        Me.ColumnHeader18.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(158, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Tag = "27162"
        Me.Label3.Text = "Information"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nonActiveDocumentImageList
        '
        Me.nonActiveDocumentImageList.ImageStream = CType(resources.GetObject("nonActiveDocumentImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.nonActiveDocumentImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.nonActiveDocumentImageList.Images.SetKeyName(0, _nonActiveDocumentNewFileImageKey)
        Me.nonActiveDocumentImageList.Images.SetKeyName(1, _nonActiveDocumentOpenFileImageKey)
        Me.nonActiveDocumentImageList.Images.SetKeyName(2, _nonActiveDocumentRecentFileImageKey)
        '
        'systemTabContextMenuStrip
        '
        Me.systemTabContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.systemAddMenuItem, Me.systemRemoveMenuItem, Me.systemInsertMenuItem, Me.systemCopyMenuItem, Me.systemSep1MenuItem, Me.systemPropertyMenuItem})
        Me.systemTabContextMenuStrip.Name = "systemTabContextMenuStrip"
        Me.systemTabContextMenuStrip.Size = New System.Drawing.Size(158, 120)
        '
        'systemAddMenuItem
        '
        Me.systemAddMenuItem.Image = Global.Belsara.Properties.Resources.Document
        Me.systemAddMenuItem.Name = "systemAddMenuItem"
        Me.systemAddMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.systemAddMenuItem.Tag = "4601"
        Me.systemAddMenuItem.Text = "系統の追加(&A)..."
        '
        'systemRemoveMenuItem
        '
        Me.systemRemoveMenuItem.Image = Global.Belsara.Properties.Resources.Delete
        Me.systemRemoveMenuItem.Name = "systemRemoveMenuItem"
        Me.systemRemoveMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.systemRemoveMenuItem.Tag = "4602"
        Me.systemRemoveMenuItem.Text = "系統の削除(&R)..."
        '
        'systemInsertMenuItem
        '
        Me.systemInsertMenuItem.Image = Global.Belsara.Properties.Resources.InsertRow
        Me.systemInsertMenuItem.Name = "systemInsertMenuItem"
        Me.systemInsertMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.systemInsertMenuItem.Tag = "4603"
        Me.systemInsertMenuItem.Text = "系統の挿入(&I)..."
        Me.systemInsertMenuItem.Visible = False
        '
        'systemCopyMenuItem
        '
        Me.systemCopyMenuItem.Image = Global.Belsara.Properties.Resources.Copy
        Me.systemCopyMenuItem.Name = "systemCopyMenuItem"
        Me.systemCopyMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.systemCopyMenuItem.Tag = "4604"
        Me.systemCopyMenuItem.Text = "系統のコピー(&C)"
        '
        'systemSep1MenuItem
        '
        Me.systemSep1MenuItem.Name = "systemSep1MenuItem"
        Me.systemSep1MenuItem.Size = New System.Drawing.Size(154, 6)
        '
        'systemPropertyMenuItem
        '
        Me.systemPropertyMenuItem.Image = Global.Belsara.Properties.Resources.Properties
        Me.systemPropertyMenuItem.Name = "systemPropertyMenuItem"
        Me.systemPropertyMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.systemPropertyMenuItem.Tag = "4605"
        Me.systemPropertyMenuItem.Text = "プロパティ(&P)"
        '
        'nonActiveDocumentPanel
        '
        Me.nonActiveDocumentPanel.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.nonActiveDocumentPanel.Controls.Add(Me.nonDocumentImagePanel)
        Me.nonActiveDocumentPanel.Controls.Add(Me.Panel3)
        Me.nonActiveDocumentPanel.Location = New System.Drawing.Point(282, 12)
        Me.nonActiveDocumentPanel.Name = "nonActiveDocumentPanel"
        Me.nonActiveDocumentPanel.Size = New System.Drawing.Size(328, 240)
        Me.nonActiveDocumentPanel.TabIndex = 25
        Me.nonActiveDocumentPanel.Visible = False
        '
        'nonDocumentImagePanel
        '
        Me.nonDocumentImagePanel.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.nonDocumentImagePanel.BackgroundImage = CType(resources.GetObject("nonDocumentImagePanel.BackgroundImage"), System.Drawing.Image)
        Me.nonDocumentImagePanel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.nonDocumentImagePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.nonDocumentImagePanel.Location = New System.Drawing.Point(204, 0)
        Me.nonDocumentImagePanel.Name = "nonDocumentImagePanel"
        Me.nonDocumentImagePanel.Size = New System.Drawing.Size(124, 240)
        Me.nonDocumentImagePanel.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Window
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.nonActiveDocumentListView)
        Me.Panel3.Controls.Add(Me._brandLogoImagePanel)
        Me.Panel3.Controls.Add(Me.GroupBox2)
        Me.Panel3.Controls.Add(Me.GroupBox1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(4)
        Me.Panel3.Size = New System.Drawing.Size(204, 240)
        Me.Panel3.TabIndex = 0
        '
        'nonActiveDocumentListView
        '
        Me.nonActiveDocumentListView.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.nonActiveDocumentListView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.nonActiveDocumentListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.nonActiveDocumentListView.Dock = System.Windows.Forms.DockStyle.Fill
        fileListViewGroup.Header = "File"
        fileListViewGroup.Name = _nonActiveDocumentListViewFileGroupKey
        fileListViewGroup.Tag = "27500"
        recentFilesListViewGroup.Header = "Recent Files"
        recentFilesListViewGroup.Name = _nonActiveDocumentListViewRecentGroupKey
        recentFilesListViewGroup.Tag = "27503"
        Me.nonActiveDocumentListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {fileListViewGroup, recentFilesListViewGroup})
        Me.nonActiveDocumentListView.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.nonActiveDocumentListView.HotTracking = True
        Me.nonActiveDocumentListView.HoverSelection = True
        newFileListViewItem.Group = fileListViewGroup
        newFileListViewItem.Tag = "27501"
        openFileListViewItem.Group = fileListViewGroup
        openFileListViewItem.Tag = "27502"
        recentFileListViewItem.Group = recentFilesListViewGroup
        Me.nonActiveDocumentListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {newFileListViewItem, openFileListViewItem, recentFileListViewItem})
        Me.nonActiveDocumentListView.Location = New System.Drawing.Point(4, 4)
        Me.nonActiveDocumentListView.MultiSelect = False
        Me.nonActiveDocumentListView.Name = "nonActiveDocumentListView"
        Me.nonActiveDocumentListView.ShowItemToolTips = True
        Me.nonActiveDocumentListView.Size = New System.Drawing.Size(192, 197)
        Me.nonActiveDocumentListView.SmallImageList = Me.nonActiveDocumentImageList
        Me.nonActiveDocumentListView.TabIndex = 4
        Me.nonActiveDocumentListView.UseCompatibleStateImageBehavior = False
        Me.nonActiveDocumentListView.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "RecentFiles"
        Me.ColumnHeader1.Width = 190
        '
        '_brandLogoImagePanel
        '
        Me._brandLogoImagePanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me._brandLogoImagePanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me._brandLogoImagePanel.Location = New System.Drawing.Point(4, 201)
        Me._brandLogoImagePanel.Name = "_brandLogoImagePanel"
        Me._brandLogoImagePanel.Size = New System.Drawing.Size(192, 31)
        Me._brandLogoImagePanel.TabIndex = 3
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(30, 246)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(191, 74)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "ファイル(&F)"
        Me.GroupBox2.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label2.Location = New System.Drawing.Point(9, 38)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "既存のファイルを開く(&O)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label1.Location = New System.Drawing.Point(9, 18)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "新規ファイル(&N)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(31, 326)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(191, 320)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "最近使用したファイル(&J)"
        Me.GroupBox1.Visible = False
        '
        'toolboxImageList
        '
        Me.toolboxImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.toolboxImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.toolboxImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'popupEditMenuStrip
        '
        Me.popupEditMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popupInputLineMenuItem, Me.ToolStripSeparator6, Me.popupCutMenuItem, Me.popupCopyMenuItem, Me.popupPasteMenuItem, Me.popupDeleteMenuItem, Me.ToolStripSeparator4, Me.popupUndoMenuItem, Me.popupRedoMenuItem, Me.popupLengthHeightSeparator, Me.popupRotateTripleMenuItem, Me.popupTubeSizeUpMenuItem, Me.popupInputLengthMenuItem, Me.popupInputDiameterMenuItem, Me.popupSelectBranchMenuItem, Me.popupInputHeightMenuItem, Me.popupGroupingMenuItem, Me.popupUnGroupingMenuItem, Me.popUpControllerAddressSettingsMenuItem, Me.popupAutoHeaderJointTubingMenuItem, Me.popupAutoHRBoxTubingMenuItem, Me.popupTubingDetailMenuItem, Me.popupPropertySeparator, Me.popupPropertyMenuItem})
        Me.popupEditMenuStrip.Name = "editContextMenuStrip"
        Me.popupEditMenuStrip.Size = New System.Drawing.Size(233, 468)
        '
        'popupInputLineMenuItem
        '
        Me.popupInputLineMenuItem.Image = Global.Belsara.Properties.Resources.Input_Tube
        Me.popupInputLineMenuItem.Name = "popupInputLineMenuItem"
        Me.popupInputLineMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupInputLineMenuItem.Tag = "4501"
        Me.popupInputLineMenuItem.Text = "配管を入力(&L)"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(229, 6)
        '
        'popupCutMenuItem
        '
        Me.popupCutMenuItem.Image = Global.Belsara.Properties.Resources.Cut
        Me.popupCutMenuItem.Name = "popupCutMenuItem"
        Me.popupCutMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupCutMenuItem.Tag = "4502"
        Me.popupCutMenuItem.Text = "Cu&t"
        '
        'popupCopyMenuItem
        '
        Me.popupCopyMenuItem.Image = Global.Belsara.Properties.Resources.Copy
        Me.popupCopyMenuItem.Name = "popupCopyMenuItem"
        Me.popupCopyMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupCopyMenuItem.Tag = "4503"
        Me.popupCopyMenuItem.Text = "&Copy"
        '
        'popupPasteMenuItem
        '
        Me.popupPasteMenuItem.Image = Global.Belsara.Properties.Resources.Paste
        Me.popupPasteMenuItem.Name = "popupPasteMenuItem"
        Me.popupPasteMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupPasteMenuItem.Tag = "4504"
        Me.popupPasteMenuItem.Text = "&Paste"
        '
        'popupDeleteMenuItem
        '
        Me.popupDeleteMenuItem.Image = Global.Belsara.Properties.Resources.Delete
        Me.popupDeleteMenuItem.Name = "popupDeleteMenuItem"
        Me.popupDeleteMenuItem.ShortcutKeyDisplayString = ""
        Me.popupDeleteMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupDeleteMenuItem.Tag = "4505"
        Me.popupDeleteMenuItem.Text = "&Delete"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(229, 6)
        Me.ToolStripSeparator4.Visible = False
        '
        'popupUndoMenuItem
        '
        Me.popupUndoMenuItem.Image = Global.Belsara.Properties.Resources.Edit_Undo
        Me.popupUndoMenuItem.Name = "popupUndoMenuItem"
        Me.popupUndoMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupUndoMenuItem.Tag = "4506"
        Me.popupUndoMenuItem.Text = "&Undu"
        Me.popupUndoMenuItem.Visible = False
        '
        'popupRedoMenuItem
        '
        Me.popupRedoMenuItem.Image = Global.Belsara.Properties.Resources.Edit_Redo
        Me.popupRedoMenuItem.Name = "popupRedoMenuItem"
        Me.popupRedoMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupRedoMenuItem.Tag = "4507"
        Me.popupRedoMenuItem.Text = "&Redu"
        Me.popupRedoMenuItem.Visible = False
        '
        'popupLengthHeightSeparator
        '
        Me.popupLengthHeightSeparator.Name = "popupLengthHeightSeparator"
        Me.popupLengthHeightSeparator.Size = New System.Drawing.Size(229, 6)
        '
        'popupRotateTripleMenuItem
        '
        Me.popupRotateTripleMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popupRotateTripleLeftMenuItem, Me.popupRotateTripleTopMenuItem, Me.popupRotateTripleRightMenuItem, Me.popupRotateTripleBottomMenuItem})
        Me.popupRotateTripleMenuItem.Image = Global.Belsara.Properties.Resources.toolbox_triple_left
        Me.popupRotateTripleMenuItem.Name = "popupRotateTripleMenuItem"
        Me.popupRotateTripleMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupRotateTripleMenuItem.Tag = "4508"
        Me.popupRotateTripleMenuItem.Text = "&Rotate Triple Branch"
        Me.popupRotateTripleMenuItem.Visible = False
        '
        'popupRotateTripleLeftMenuItem
        '
        Me.popupRotateTripleLeftMenuItem.Image = Global.Belsara.Properties.Resources.toolbox_triple_left
        Me.popupRotateTripleLeftMenuItem.Name = "popupRotateTripleLeftMenuItem"
        Me.popupRotateTripleLeftMenuItem.Size = New System.Drawing.Size(126, 22)
        Me.popupRotateTripleLeftMenuItem.Tag = "4520"
        Me.popupRotateTripleLeftMenuItem.Text = "&Left In"
        '
        'popupRotateTripleTopMenuItem
        '
        Me.popupRotateTripleTopMenuItem.Image = Global.Belsara.Properties.Resources.toolbox_triple_top
        Me.popupRotateTripleTopMenuItem.Name = "popupRotateTripleTopMenuItem"
        Me.popupRotateTripleTopMenuItem.Size = New System.Drawing.Size(126, 22)
        Me.popupRotateTripleTopMenuItem.Tag = "4521"
        Me.popupRotateTripleTopMenuItem.Text = "&Top In"
        '
        'popupRotateTripleRightMenuItem
        '
        Me.popupRotateTripleRightMenuItem.Image = Global.Belsara.Properties.Resources.toolbox_triple_right
        Me.popupRotateTripleRightMenuItem.Name = "popupRotateTripleRightMenuItem"
        Me.popupRotateTripleRightMenuItem.Size = New System.Drawing.Size(126, 22)
        Me.popupRotateTripleRightMenuItem.Tag = "4522"
        Me.popupRotateTripleRightMenuItem.Text = "&Right In"
        '
        'popupRotateTripleBottomMenuItem
        '
        Me.popupRotateTripleBottomMenuItem.Image = Global.Belsara.Properties.Resources.toolbox_triple_bottom
        Me.popupRotateTripleBottomMenuItem.Name = "popupRotateTripleBottomMenuItem"
        Me.popupRotateTripleBottomMenuItem.Size = New System.Drawing.Size(126, 22)
        Me.popupRotateTripleBottomMenuItem.Tag = "4523"
        Me.popupRotateTripleBottomMenuItem.Text = "Bottom In"
        '
        'popupTubeSizeUpMenuItem
        '
        Me.popupTubeSizeUpMenuItem.Image = Global.Belsara.Properties.Resources.toolbar_IncreaseTubingSize
        Me.popupTubeSizeUpMenuItem.Name = "popupTubeSizeUpMenuItem"
        Me.popupTubeSizeUpMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupTubeSizeUpMenuItem.Tag = "4509"
        Me.popupTubeSizeUpMenuItem.Text = "&Increase Tubing Size"
        '
        'popupInputLengthMenuItem
        '
        Me.popupInputLengthMenuItem.Image = Global.Belsara.Properties.Resources.Input_Length
        Me.popupInputLengthMenuItem.Name = "popupInputLengthMenuItem"
        Me.popupInputLengthMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupInputLengthMenuItem.Tag = "4510"
        Me.popupInputLengthMenuItem.Text = "Input Tubing &Length"
        '
        'popupInputDiameterMenuItem
        '
        Me.popupInputDiameterMenuItem.Image = Global.Belsara.Properties.Resources.Input_TubeDiameter
        Me.popupInputDiameterMenuItem.Name = "popupInputDiameterMenuItem"
        Me.popupInputDiameterMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupInputDiameterMenuItem.Text = "配管径を入力(&T)"
        '
        'popupSelectBranchMenuItem
        '
        Me.popupSelectBranchMenuItem.Image = Global.Belsara.Properties.Resources.Input_Branch
        Me.popupSelectBranchMenuItem.Name = "popupSelectBranchMenuItem"
        Me.popupSelectBranchMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupSelectBranchMenuItem.Text = "分岐管選択(&B)"
        '
        'popupInputHeightMenuItem
        '
        Me.popupInputHeightMenuItem.Image = Global.Belsara.Properties.Resources.Input_Height
        Me.popupInputHeightMenuItem.Name = "popupInputHeightMenuItem"
        Me.popupInputHeightMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupInputHeightMenuItem.Tag = "4511"
        Me.popupInputHeightMenuItem.Text = "Input &Elev, Difference"
        '
        'popupGroupingMenuItem
        '
        Me.popupGroupingMenuItem.Image = Global.Belsara.Properties.Resources.toolbox_grouping
        Me.popupGroupingMenuItem.Name = "popupGroupingMenuItem"
        Me.popupGroupingMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupGroupingMenuItem.Tag = "4513"
        Me.popupGroupingMenuItem.Text = "Set &Group Control"
        '
        'popupUnGroupingMenuItem
        '
        Me.popupUnGroupingMenuItem.Image = Global.Belsara.Properties.Resources.toolbox_ungrouping
        Me.popupUnGroupingMenuItem.Name = "popupUnGroupingMenuItem"
        Me.popupUnGroupingMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupUnGroupingMenuItem.Tag = "4514"
        Me.popupUnGroupingMenuItem.Text = "Cancel G&roup Control"
        '
        'popUpControllerAddressSettingsMenuItem
        '
        Me.popUpControllerAddressSettingsMenuItem.Image = Global.Belsara.Properties.Resources.toolbar_address
        Me.popUpControllerAddressSettingsMenuItem.Name = "popUpControllerAddressSettingsMenuItem"
        Me.popUpControllerAddressSettingsMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popUpControllerAddressSettingsMenuItem.Tag = "4515"
        Me.popUpControllerAddressSettingsMenuItem.Text = "Controller Address Settings..."
        '
        'popupAutoHeaderJointTubingMenuItem
        '
        Me.popupAutoHeaderJointTubingMenuItem.Image = Global.Belsara.Properties.Resources.toolbar_AutoTubingHeader
        Me.popupAutoHeaderJointTubingMenuItem.Name = "popupAutoHeaderJointTubingMenuItem"
        Me.popupAutoHeaderJointTubingMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupAutoHeaderJointTubingMenuItem.Tag = "4516"
        Me.popupAutoHeaderJointTubingMenuItem.Text = "&Auto Tubing for Header Joint  "
        '
        'popupAutoHRBoxTubingMenuItem
        '
        Me.popupAutoHRBoxTubingMenuItem.Image = Global.Belsara.Properties.Resources.toolbar_AutoTubingHRBox
        Me.popupAutoHRBoxTubingMenuItem.Name = "popupAutoHRBoxTubingMenuItem"
        Me.popupAutoHRBoxTubingMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupAutoHRBoxTubingMenuItem.Text = "Auto Tubing for HRBox Joint"
        '
        'popupTubingDetailMenuItem
        '
        Me.popupTubingDetailMenuItem.Image = Global.Belsara.Properties.Resources.toolbar_iceunit
        Me.popupTubingDetailMenuItem.Name = "popupTubingDetailMenuItem"
        Me.popupTubingDetailMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupTubingDetailMenuItem.Text = "蓄熱槽接続配管詳細の確認"
        Me.popupTubingDetailMenuItem.Visible = False
        '
        'popupPropertySeparator
        '
        Me.popupPropertySeparator.Name = "popupPropertySeparator"
        Me.popupPropertySeparator.Size = New System.Drawing.Size(229, 6)
        '
        'popupPropertyMenuItem
        '
        Me.popupPropertyMenuItem.Image = Global.Belsara.Properties.Resources.Properties
        Me.popupPropertyMenuItem.Name = "popupPropertyMenuItem"
        Me.popupPropertyMenuItem.Size = New System.Drawing.Size(232, 22)
        Me.popupPropertyMenuItem.Tag = "4512"
        Me.popupPropertyMenuItem.Text = "Pr&operty"
        '
        'MainWindow
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(864, 639)
        Me.Controls.Add(Me.nonActiveDocumentPanel)
        Me.Controls.Add(Me.clientAreaPanel)
        Me.Controls.Add(Me.mainStatusStrip)
        Me.Controls.Add(Me.mainToolStrip)
        Me.Controls.Add(Me.mainMenuStrip)
        Me.Name = "MainWindow"
        Me.mainMenuStrip.ResumeLayout(False)
        Me.mainMenuStrip.PerformLayout()
        Me.mainToolStrip.ResumeLayout(False)
        Me.mainToolStrip.PerformLayout()
        Me.mainStatusStrip.ResumeLayout(False)
        Me.mainStatusStrip.PerformLayout()
        Me.clientAreaPanel.ResumeLayout(False)
        Me.mainSplitContainer.Panel1.ResumeLayout(False)
        Me.mainSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.mainSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainSplitContainer.ResumeLayout(False)
        Me.toolgraphSplitContainer.Panel1.ResumeLayout(False)
        Me.toolgraphSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.toolgraphSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toolgraphSplitContainer.ResumeLayout(False)
        Me.grapherrorSplitContainer.Panel1.ResumeLayout(False)
        Me.grapherrorSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.grapherrorSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grapherrorSplitContainer.ResumeLayout(False)
        Me.graphPainPanel.ResumeLayout(False)
        CType(Me.systemC1DockingTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.systemC1DockingTab.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.InformationC1DockingTab, System.ComponentModel.ISupportInitialize).EndInit()
        Me.InformationC1DockingTab.ResumeLayout(False)
        Me.resultC1TabPage.ResumeLayout(False)
        Me.DiamJudgePanel.ResumeLayout(False)
        Me.DiamJudgePanel.PerformLayout()
        CType(Me.OutJudgePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tubingLengthCheckPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.branchC1TabPage.ResumeLayout(False)
        Me.resultC1TabPage2.ResumeLayout(False)
        Me.DiamJudgePanel2.ResumeLayout(False)
        Me.DiamJudgePanel2.PerformLayout()
        CType(Me.OutJudgePictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tubingLengthCheckPictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.branchC1TabPage2.ResumeLayout(False)
        Me.systemTabContextMenuStrip.ResumeLayout(False)
        Me.nonActiveDocumentPanel.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.popupEditMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
