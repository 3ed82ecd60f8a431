Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Option_Dialog
    Inherits Belsara.DialogObjects.DialogBase

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Amount of additional refrigerative")
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Number of outside piping size tolerance")
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Amount of freezer oil addition charge")
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Piping allowance length")
        Dim ListViewItem5 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Model total table")
        Me.cancel_Button = New System.Windows.Forms.Button()
        Me.ok_Button = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.overall_TabPage = New System.Windows.Forms.TabPage()
        Me.defaultSettings_GroupBox = New System.Windows.Forms.GroupBox()
        Me.gasTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.frequencyComboBox = New System.Windows.Forms.ComboBox()
        Me.gasTypeLabel = New System.Windows.Forms.Label()
        Me.frequencyLabel = New System.Windows.Forms.Label()
        Me.selectFolder_GroupBox = New System.Windows.Forms.GroupBox()
        Me.dxfExportFolderTextBox = New System.Windows.Forms.TextBox()
        Me.dxfOutputFolderBrowseButton = New System.Windows.Forms.Button()
        Me.dxfOutputDirection_Label = New System.Windows.Forms.Label()
        Me.textExportFolderTextBox = New System.Windows.Forms.TextBox()
        Me.projectDataFolderTextBox = New System.Windows.Forms.TextBox()
        Me.textOutputFolderBrowseButton = New System.Windows.Forms.Button()
        Me.projectDataFolderBrowseButton = New System.Windows.Forms.Button()
        Me.textOutputDirection_Label = New System.Windows.Forms.Label()
        Me.projectData_Label = New System.Windows.Forms.Label()
        Me.companyName_GroupBox = New System.Windows.Forms.GroupBox()
        Me.companyNameTextBox = New System.Windows.Forms.TextBox()
        Me.operationMode_GroupBox = New System.Windows.Forms.GroupBox()
        Me.selectOperationMode_Button = New System.Windows.Forms.Button()
        Me.operationModeName_Label = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.unmatched_TabPage = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.clearRecentFilesButton = New System.Windows.Forms.Button()
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox = New System.Windows.Forms.GroupBox()
        Me.systemDiagramSectionListView = New System.Windows.Forms.ListView()
        Me.outputItem_ColumnHeader = New System.Windows.Forms.ColumnHeader()
        Me.totalSystemTable_GroupBox = New System.Windows.Forms.GroupBox()
        Me.systemDiagramRadioButton2 = New System.Windows.Forms.RadioButton()
        Me.systemDiagramRadioButton1 = New System.Windows.Forms.RadioButton()
        Me.colorSet_GroupBox = New System.Windows.Forms.GroupBox()
        Me.colorListView = New System.Windows.Forms.ListView()
        Me.colorSetting_Button = New System.Windows.Forms.Button()
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox = New System.Windows.Forms.GroupBox()
        Me.positionSetting_Button = New System.Windows.Forms.Button()
        Me.doNotCreate_RadioButton = New System.Windows.Forms.RadioButton()
        Me.create_RadioButton = New System.Windows.Forms.RadioButton()
        Me.TabControl1.SuspendLayout()
        Me.overall_TabPage.SuspendLayout()
        Me.defaultSettings_GroupBox.SuspendLayout()
        Me.selectFolder_GroupBox.SuspendLayout()
        Me.companyName_GroupBox.SuspendLayout()
        Me.operationMode_GroupBox.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.unmatched_TabPage.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox.SuspendLayout()
        Me.totalSystemTable_GroupBox.SuspendLayout()
        Me.colorSet_GroupBox.SuspendLayout()
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'cancel_Button
        '
        Me.cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel_Button.Location = New System.Drawing.Point(463, 384)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.cancel_Button.TabIndex = 8
        Me.cancel_Button.Tag = "10521"
        Me.cancel_Button.Text = "Cancel"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'ok_Button
        '
        Me.ok_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ok_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ok_Button.Location = New System.Drawing.Point(382, 384)
        Me.ok_Button.Name = "ok_Button"
        Me.ok_Button.Size = New System.Drawing.Size(75, 23)
        Me.ok_Button.TabIndex = 7
        Me.ok_Button.Tag = "10520"
        Me.ok_Button.Text = "OK"
        Me.ok_Button.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.overall_TabPage)
        Me.TabControl1.Controls.Add(Me.unmatched_TabPage)
        Me.TabControl1.Location = New System.Drawing.Point(7, 7)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(531, 370)
        Me.TabControl1.TabIndex = 9
        '
        'overall_TabPage
        '
        Me.overall_TabPage.Controls.Add(Me.defaultSettings_GroupBox)
        Me.overall_TabPage.Controls.Add(Me.selectFolder_GroupBox)
        Me.overall_TabPage.Controls.Add(Me.companyName_GroupBox)
        Me.overall_TabPage.Controls.Add(Me.operationMode_GroupBox)
        Me.overall_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.overall_TabPage.Name = "overall_TabPage"
        Me.overall_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.overall_TabPage.Size = New System.Drawing.Size(523, 344)
        Me.overall_TabPage.TabIndex = 0
        Me.overall_TabPage.Tag = "20750"
        Me.overall_TabPage.Text = "Whole"
        Me.overall_TabPage.UseVisualStyleBackColor = True
        '
        'defaultSettings_GroupBox
        '
        Me.defaultSettings_GroupBox.Controls.Add(Me.gasTypeComboBox)
        Me.defaultSettings_GroupBox.Controls.Add(Me.frequencyComboBox)
        Me.defaultSettings_GroupBox.Controls.Add(Me.gasTypeLabel)
        Me.defaultSettings_GroupBox.Controls.Add(Me.frequencyLabel)
        Me.defaultSettings_GroupBox.Location = New System.Drawing.Point(273, 79)
        Me.defaultSettings_GroupBox.Name = "defaultSettings_GroupBox"
        Me.defaultSettings_GroupBox.Size = New System.Drawing.Size(243, 104)
        Me.defaultSettings_GroupBox.TabIndex = 2
        Me.defaultSettings_GroupBox.TabStop = False
        Me.defaultSettings_GroupBox.Tag = "20622"
        Me.defaultSettings_GroupBox.Text = "&Default Settings"
        '
        'gasTypeComboBox
        '
        Me.gasTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.gasTypeComboBox.FormattingEnabled = True
        Me.gasTypeComboBox.Location = New System.Drawing.Point(12, 74)
        Me.gasTypeComboBox.Name = "gasTypeComboBox"
        Me.gasTypeComboBox.Size = New System.Drawing.Size(225, 20)
        Me.gasTypeComboBox.TabIndex = 3
        '
        'frequencyComboBox
        '
        Me.frequencyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.frequencyComboBox.FormattingEnabled = True
        Me.frequencyComboBox.Location = New System.Drawing.Point(12, 34)
        Me.frequencyComboBox.Name = "frequencyComboBox"
        Me.frequencyComboBox.Size = New System.Drawing.Size(81, 20)
        Me.frequencyComboBox.TabIndex = 2
        '
        'gasTypeLabel
        '
        Me.gasTypeLabel.AutoSize = True
        Me.gasTypeLabel.Location = New System.Drawing.Point(10, 59)
        Me.gasTypeLabel.Name = "gasTypeLabel"
        Me.gasTypeLabel.Size = New System.Drawing.Size(56, 12)
        Me.gasTypeLabel.TabIndex = 1
        Me.gasTypeLabel.Tag = "20661"
        Me.gasTypeLabel.Text = "&Gas Type:"
        '
        'frequencyLabel
        '
        Me.frequencyLabel.AutoSize = True
        Me.frequencyLabel.Location = New System.Drawing.Point(10, 19)
        Me.frequencyLabel.Name = "frequencyLabel"
        Me.frequencyLabel.Size = New System.Drawing.Size(60, 12)
        Me.frequencyLabel.TabIndex = 0
        Me.frequencyLabel.Tag = "20660"
        Me.frequencyLabel.Text = "&Frequency:"
        '
        'selectFolder_GroupBox
        '
        Me.selectFolder_GroupBox.Controls.Add(Me.dxfExportFolderTextBox)
        Me.selectFolder_GroupBox.Controls.Add(Me.dxfOutputFolderBrowseButton)
        Me.selectFolder_GroupBox.Controls.Add(Me.dxfOutputDirection_Label)
        Me.selectFolder_GroupBox.Controls.Add(Me.textExportFolderTextBox)
        Me.selectFolder_GroupBox.Controls.Add(Me.projectDataFolderTextBox)
        Me.selectFolder_GroupBox.Controls.Add(Me.textOutputFolderBrowseButton)
        Me.selectFolder_GroupBox.Controls.Add(Me.projectDataFolderBrowseButton)
        Me.selectFolder_GroupBox.Controls.Add(Me.textOutputDirection_Label)
        Me.selectFolder_GroupBox.Controls.Add(Me.projectData_Label)
        Me.selectFolder_GroupBox.Location = New System.Drawing.Point(6, 189)
        Me.selectFolder_GroupBox.Name = "selectFolder_GroupBox"
        Me.selectFolder_GroupBox.Size = New System.Drawing.Size(511, 139)
        Me.selectFolder_GroupBox.TabIndex = 1
        Me.selectFolder_GroupBox.TabStop = False
        Me.selectFolder_GroupBox.Tag = "20624"
        Me.selectFolder_GroupBox.Text = "&Folder Settings"
        '
        'dxfExportFolderTextBox
        '
        Me.dxfExportFolderTextBox.Location = New System.Drawing.Point(10, 108)
        Me.dxfExportFolderTextBox.Name = "dxfExportFolderTextBox"
        Me.dxfExportFolderTextBox.Size = New System.Drawing.Size(437, 19)
        Me.dxfExportFolderTextBox.TabIndex = 10
        '
        'dxfOutputFolderBrowseButton
        '
        Me.dxfOutputFolderBrowseButton.Location = New System.Drawing.Point(447, 106)
        Me.dxfOutputFolderBrowseButton.Name = "dxfOutputFolderBrowseButton"
        Me.dxfOutputFolderBrowseButton.Size = New System.Drawing.Size(57, 22)
        Me.dxfOutputFolderBrowseButton.TabIndex = 9
        Me.dxfOutputFolderBrowseButton.Tag = "20522"
        Me.dxfOutputFolderBrowseButton.Text = "Browse..."
        Me.dxfOutputFolderBrowseButton.UseVisualStyleBackColor = True
        '
        'dxfOutputDirection_Label
        '
        Me.dxfOutputDirection_Label.AutoSize = True
        Me.dxfOutputDirection_Label.Location = New System.Drawing.Point(8, 93)
        Me.dxfOutputDirection_Label.Name = "dxfOutputDirection_Label"
        Me.dxfOutputDirection_Label.Size = New System.Drawing.Size(136, 12)
        Me.dxfOutputDirection_Label.TabIndex = 8
        Me.dxfOutputDirection_Label.Tag = "20668"
        Me.dxfOutputDirection_Label.Text = "&DXF File Export Location:"
        '
        'textExportFolderTextBox
        '
        Me.textExportFolderTextBox.Location = New System.Drawing.Point(10, 71)
        Me.textExportFolderTextBox.Name = "textExportFolderTextBox"
        Me.textExportFolderTextBox.Size = New System.Drawing.Size(437, 19)
        Me.textExportFolderTextBox.TabIndex = 7
        '
        'projectDataFolderTextBox
        '
        Me.projectDataFolderTextBox.Location = New System.Drawing.Point(10, 34)
        Me.projectDataFolderTextBox.Name = "projectDataFolderTextBox"
        Me.projectDataFolderTextBox.Size = New System.Drawing.Size(437, 19)
        Me.projectDataFolderTextBox.TabIndex = 6
        '
        'textOutputFolderBrowseButton
        '
        Me.textOutputFolderBrowseButton.Location = New System.Drawing.Point(447, 69)
        Me.textOutputFolderBrowseButton.Name = "textOutputFolderBrowseButton"
        Me.textOutputFolderBrowseButton.Size = New System.Drawing.Size(57, 22)
        Me.textOutputFolderBrowseButton.TabIndex = 5
        Me.textOutputFolderBrowseButton.Tag = "20522"
        Me.textOutputFolderBrowseButton.Text = "Browse..."
        Me.textOutputFolderBrowseButton.UseVisualStyleBackColor = True
        '
        'projectDataFolderBrowseButton
        '
        Me.projectDataFolderBrowseButton.Location = New System.Drawing.Point(447, 32)
        Me.projectDataFolderBrowseButton.Name = "projectDataFolderBrowseButton"
        Me.projectDataFolderBrowseButton.Size = New System.Drawing.Size(57, 22)
        Me.projectDataFolderBrowseButton.TabIndex = 3
        Me.projectDataFolderBrowseButton.Tag = "20522"
        Me.projectDataFolderBrowseButton.Text = "Browse..."
        Me.projectDataFolderBrowseButton.UseVisualStyleBackColor = True
        '
        'textOutputDirection_Label
        '
        Me.textOutputDirection_Label.AutoSize = True
        Me.textOutputDirection_Label.Location = New System.Drawing.Point(8, 56)
        Me.textOutputDirection_Label.Name = "textOutputDirection_Label"
        Me.textOutputDirection_Label.Size = New System.Drawing.Size(77, 12)
        Me.textOutputDirection_Label.TabIndex = 4
        Me.textOutputDirection_Label.Tag = "20667"
        Me.textOutputDirection_Label.Text = "&Text Location:"
        '
        'projectData_Label
        '
        Me.projectData_Label.AutoSize = True
        Me.projectData_Label.Location = New System.Drawing.Point(8, 18)
        Me.projectData_Label.Name = "projectData_Label"
        Me.projectData_Label.Size = New System.Drawing.Size(71, 12)
        Me.projectData_Label.TabIndex = 3
        Me.projectData_Label.Tag = "20662"
        Me.projectData_Label.Text = "P&roject Data:"
        '
        'companyName_GroupBox
        '
        Me.companyName_GroupBox.Controls.Add(Me.companyNameTextBox)
        Me.companyName_GroupBox.Location = New System.Drawing.Point(6, 79)
        Me.companyName_GroupBox.Name = "companyName_GroupBox"
        Me.companyName_GroupBox.Size = New System.Drawing.Size(261, 104)
        Me.companyName_GroupBox.TabIndex = 1
        Me.companyName_GroupBox.TabStop = False
        Me.companyName_GroupBox.Tag = "20621"
        Me.companyName_GroupBox.Text = "Company &Name"
        '
        'companyNameTextBox
        '
        Me.companyNameTextBox.Location = New System.Drawing.Point(10, 19)
        Me.companyNameTextBox.MaxLength = 120
        Me.companyNameTextBox.Multiline = True
        Me.companyNameTextBox.Name = "companyNameTextBox"
        Me.companyNameTextBox.Size = New System.Drawing.Size(241, 45)
        Me.companyNameTextBox.TabIndex = 2
        '
        'operationMode_GroupBox
        '
        Me.operationMode_GroupBox.Controls.Add(Me.selectOperationMode_Button)
        Me.operationMode_GroupBox.Controls.Add(Me.operationModeName_Label)
        Me.operationMode_GroupBox.Controls.Add(Me.PictureBox1)
        Me.operationMode_GroupBox.Location = New System.Drawing.Point(6, 3)
        Me.operationMode_GroupBox.Name = "operationMode_GroupBox"
        Me.operationMode_GroupBox.Size = New System.Drawing.Size(510, 70)
        Me.operationMode_GroupBox.TabIndex = 0
        Me.operationMode_GroupBox.TabStop = False
        Me.operationMode_GroupBox.Tag = "20620"
        Me.operationMode_GroupBox.Text = "Operation Mode..."
        '
        'selectOperationMode_Button
        '
        Me.selectOperationMode_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.selectOperationMode_Button.Location = New System.Drawing.Point(358, 42)
        Me.selectOperationMode_Button.Name = "selectOperationMode_Button"
        Me.selectOperationMode_Button.Size = New System.Drawing.Size(146, 22)
        Me.selectOperationMode_Button.TabIndex = 2
        Me.selectOperationMode_Button.Tag = "20520"
        Me.selectOperationMode_Button.Text = "&Select Operation Mode..."
        Me.selectOperationMode_Button.UseVisualStyleBackColor = True
        '
        'operationModeName_Label
        '
        Me.operationModeName_Label.AutoSize = True
        Me.operationModeName_Label.Location = New System.Drawing.Point(101, 35)
        Me.operationModeName_Label.Name = "operationModeName_Label"
        Me.operationModeName_Label.Size = New System.Drawing.Size(59, 12)
        Me.operationModeName_Label.TabIndex = 1
        Me.operationModeName_Label.Text = "PAC & GHP"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(26, 18)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(57, 44)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'unmatched_TabPage
        '
        Me.unmatched_TabPage.Controls.Add(Me.GroupBox1)
        Me.unmatched_TabPage.Controls.Add(Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox)
        Me.unmatched_TabPage.Controls.Add(Me.colorSet_GroupBox)
        Me.unmatched_TabPage.Controls.Add(Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox)
        Me.unmatched_TabPage.Location = New System.Drawing.Point(4, 22)
        Me.unmatched_TabPage.Name = "unmatched_TabPage"
        Me.unmatched_TabPage.Padding = New System.Windows.Forms.Padding(3)
        Me.unmatched_TabPage.Size = New System.Drawing.Size(523, 344)
        Me.unmatched_TabPage.TabIndex = 1
        Me.unmatched_TabPage.Tag = "20751"
        Me.unmatched_TabPage.Text = "Others"
        Me.unmatched_TabPage.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.clearRecentFilesButton)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 294)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(217, 48)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "20627"
        Me.GroupBox1.Text = "Recent Files"
        '
        'clearRecentFilesButton
        '
        Me.clearRecentFilesButton.Location = New System.Drawing.Point(127, 18)
        Me.clearRecentFilesButton.Name = "clearRecentFilesButton"
        Me.clearRecentFilesButton.Size = New System.Drawing.Size(84, 22)
        Me.clearRecentFilesButton.TabIndex = 7
        Me.clearRecentFilesButton.Tag = "20525"
        Me.clearRecentFilesButton.Text = "C&lear..."
        Me.clearRecentFilesButton.UseVisualStyleBackColor = True
        '
        'SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox
        '
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox.Controls.Add(Me.systemDiagramSectionListView)
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox.Controls.Add(Me.totalSystemTable_GroupBox)
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox.Location = New System.Drawing.Point(226, 63)
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox.Name = "SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox"
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox.Size = New System.Drawing.Size(291, 225)
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox.TabIndex = 3
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox.TabStop = False
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox.Tag = "20625"
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox.Text = "Set total table of refrigerant tubing system diagram"
        '
        'systemDiagramSectionListView
        '
        Me.systemDiagramSectionListView.CheckBoxes = True
        Me.systemDiagramSectionListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.outputItem_ColumnHeader})
        ListViewItem1.StateImageIndex = 0
        ListViewItem1.Tag = "20800"
        ListViewItem2.StateImageIndex = 0
        ListViewItem2.Tag = "20801"
        ListViewItem3.StateImageIndex = 0
        ListViewItem3.Tag = "20802"
        ListViewItem4.StateImageIndex = 0
        ListViewItem4.Tag = "20803"
        ListViewItem5.StateImageIndex = 0
        ListViewItem5.Tag = "20804"
        Me.systemDiagramSectionListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5})
        Me.systemDiagramSectionListView.Location = New System.Drawing.Point(6, 14)
        Me.systemDiagramSectionListView.Margin = New System.Windows.Forms.Padding(0)
        Me.systemDiagramSectionListView.Name = "systemDiagramSectionListView"
        Me.systemDiagramSectionListView.Size = New System.Drawing.Size(279, 131)
        Me.systemDiagramSectionListView.TabIndex = 6
        Me.systemDiagramSectionListView.UseCompatibleStateImageBehavior = False
        Me.systemDiagramSectionListView.View = System.Windows.Forms.View.Details
        '
        'outputItem_ColumnHeader
        '
        Me.outputItem_ColumnHeader.Tag = "20700"
        Me.outputItem_ColumnHeader.Text = "Output item"
        Me.outputItem_ColumnHeader.Width = 251
        '
        'totalSystemTable_GroupBox
        '
        Me.totalSystemTable_GroupBox.Controls.Add(Me.systemDiagramRadioButton2)
        Me.totalSystemTable_GroupBox.Controls.Add(Me.systemDiagramRadioButton1)
        Me.totalSystemTable_GroupBox.Location = New System.Drawing.Point(6, 152)
        Me.totalSystemTable_GroupBox.Name = "totalSystemTable_GroupBox"
        Me.totalSystemTable_GroupBox.Size = New System.Drawing.Size(279, 67)
        Me.totalSystemTable_GroupBox.TabIndex = 4
        Me.totalSystemTable_GroupBox.TabStop = False
        Me.totalSystemTable_GroupBox.Tag = "20626"
        Me.totalSystemTable_GroupBox.Text = "System diagram after it changes page"
        '
        'systemDiagramRadioButton2
        '
        Me.systemDiagramRadioButton2.AutoSize = True
        Me.systemDiagramRadioButton2.Location = New System.Drawing.Point(10, 41)
        Me.systemDiagramRadioButton2.Name = "systemDiagramRadioButton2"
        Me.systemDiagramRadioButton2.Size = New System.Drawing.Size(144, 16)
        Me.systemDiagramRadioButton2.TabIndex = 2
        Me.systemDiagramRadioButton2.TabStop = True
        Me.systemDiagramRadioButton2.Tag = "20563"
        Me.systemDiagramRadioButton2.Text = "The comment is printed"
        Me.systemDiagramRadioButton2.UseVisualStyleBackColor = True
        '
        'systemDiagramRadioButton1
        '
        Me.systemDiagramRadioButton1.AutoSize = True
        Me.systemDiagramRadioButton1.Location = New System.Drawing.Point(10, 18)
        Me.systemDiagramRadioButton1.Name = "systemDiagramRadioButton1"
        Me.systemDiagramRadioButton1.Size = New System.Drawing.Size(179, 16)
        Me.systemDiagramRadioButton1.TabIndex = 1
        Me.systemDiagramRadioButton1.TabStop = True
        Me.systemDiagramRadioButton1.Tag = "20562"
        Me.systemDiagramRadioButton1.Text = "The system diagram is printed"
        Me.systemDiagramRadioButton1.UseVisualStyleBackColor = True
        '
        'colorSet_GroupBox
        '
        Me.colorSet_GroupBox.Controls.Add(Me.colorListView)
        Me.colorSet_GroupBox.Controls.Add(Me.colorSetting_Button)
        Me.colorSet_GroupBox.Location = New System.Drawing.Point(3, 63)
        Me.colorSet_GroupBox.Name = "colorSet_GroupBox"
        Me.colorSet_GroupBox.Size = New System.Drawing.Size(217, 225)
        Me.colorSet_GroupBox.TabIndex = 2
        Me.colorSet_GroupBox.TabStop = False
        Me.colorSet_GroupBox.Tag = "20628"
        Me.colorSet_GroupBox.Text = "&Color Settings"
        '
        'colorListView
        '
        Me.colorListView.HideSelection = False
        Me.colorListView.Location = New System.Drawing.Point(6, 15)
        Me.colorListView.Name = "colorListView"
        Me.colorListView.Size = New System.Drawing.Size(205, 176)
        Me.colorListView.TabIndex = 7
        Me.colorListView.UseCompatibleStateImageBehavior = False
        Me.colorListView.View = System.Windows.Forms.View.List
        '
        'colorSetting_Button
        '
        Me.colorSetting_Button.Enabled = False
        Me.colorSetting_Button.Location = New System.Drawing.Point(127, 197)
        Me.colorSetting_Button.Name = "colorSetting_Button"
        Me.colorSetting_Button.Size = New System.Drawing.Size(84, 22)
        Me.colorSetting_Button.TabIndex = 6
        Me.colorSetting_Button.Tag = "20526"
        Me.colorSetting_Button.Text = "&Color Select..."
        Me.colorSetting_Button.UseVisualStyleBackColor = True
        '
        'automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox
        '
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.Controls.Add(Me.positionSetting_Button)
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.Controls.Add(Me.doNotCreate_RadioButton)
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.Controls.Add(Me.create_RadioButton)
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.Location = New System.Drawing.Point(3, 6)
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.Name = "automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox"
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.Size = New System.Drawing.Size(514, 51)
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.TabIndex = 1
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.TabStop = False
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.Tag = "20623"
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.Text = "&Automatically Generate Comments when Creating Indoor Unit and Copying"
        '
        'positionSetting_Button
        '
        Me.positionSetting_Button.Location = New System.Drawing.Point(402, 18)
        Me.positionSetting_Button.Name = "positionSetting_Button"
        Me.positionSetting_Button.Size = New System.Drawing.Size(106, 22)
        Me.positionSetting_Button.TabIndex = 5
        Me.positionSetting_Button.Tag = "20521"
        Me.positionSetting_Button.Text = "&Position Setting..."
        Me.positionSetting_Button.UseVisualStyleBackColor = True
        '
        'doNotCreate_RadioButton
        '
        Me.doNotCreate_RadioButton.AutoSize = True
        Me.doNotCreate_RadioButton.Location = New System.Drawing.Point(108, 22)
        Me.doNotCreate_RadioButton.Name = "doNotCreate_RadioButton"
        Me.doNotCreate_RadioButton.Size = New System.Drawing.Size(87, 16)
        Me.doNotCreate_RadioButton.TabIndex = 1
        Me.doNotCreate_RadioButton.TabStop = True
        Me.doNotCreate_RadioButton.Tag = "20561"
        Me.doNotCreate_RadioButton.Text = "Don't Create"
        Me.doNotCreate_RadioButton.UseVisualStyleBackColor = True
        Me.doNotCreate_RadioButton.Visible = False
        '
        'create_RadioButton
        '
        Me.create_RadioButton.AutoSize = True
        Me.create_RadioButton.Location = New System.Drawing.Point(10, 22)
        Me.create_RadioButton.Name = "create_RadioButton"
        Me.create_RadioButton.Size = New System.Drawing.Size(57, 16)
        Me.create_RadioButton.TabIndex = 0
        Me.create_RadioButton.TabStop = True
        Me.create_RadioButton.Tag = "20560"
        Me.create_RadioButton.Text = "Create"
        Me.create_RadioButton.UseVisualStyleBackColor = True
        Me.create_RadioButton.Visible = False
        '
        'Option_Dialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(543, 412)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.cancel_Button)
        Me.Controls.Add(Me.ok_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Option_Dialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "20500"
        Me.Text = "Environment Settings"
        Me.TabControl1.ResumeLayout(False)
        Me.overall_TabPage.ResumeLayout(False)
        Me.defaultSettings_GroupBox.ResumeLayout(False)
        Me.defaultSettings_GroupBox.PerformLayout()
        Me.selectFolder_GroupBox.ResumeLayout(False)
        Me.selectFolder_GroupBox.PerformLayout()
        Me.companyName_GroupBox.ResumeLayout(False)
        Me.companyName_GroupBox.PerformLayout()
        Me.operationMode_GroupBox.ResumeLayout(False)
        Me.operationMode_GroupBox.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.unmatched_TabPage.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox.ResumeLayout(False)
        Me.totalSystemTable_GroupBox.ResumeLayout(False)
        Me.totalSystemTable_GroupBox.PerformLayout()
        Me.colorSet_GroupBox.ResumeLayout(False)
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.ResumeLayout(False)
        Me.automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ok_Button As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents overall_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents unmatched_TabPage As System.Windows.Forms.TabPage
    Friend WithEvents selectFolder_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents companyName_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents defaultSettings_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents operationMode_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents selectOperationMode_Button As System.Windows.Forms.Button
    Friend WithEvents operationModeName_Label As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents SetTotalTableOfRefrigerantTubingSystemDiagram_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents totalSystemTable_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents colorSet_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents automaticallyGenerateCommentsWhenCreatingIndoorUnitAndCopying_GroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents gasTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents frequencyComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents gasTypeLabel As System.Windows.Forms.Label
    Friend WithEvents frequencyLabel As System.Windows.Forms.Label
    Friend WithEvents textOutputDirection_Label As System.Windows.Forms.Label
    Friend WithEvents projectData_Label As System.Windows.Forms.Label
    Friend WithEvents textOutputFolderBrowseButton As System.Windows.Forms.Button
    Friend WithEvents projectDataFolderBrowseButton As System.Windows.Forms.Button
    Friend WithEvents doNotCreate_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents create_RadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents systemDiagramRadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents systemDiagramRadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents colorSetting_Button As System.Windows.Forms.Button
    Friend WithEvents positionSetting_Button As System.Windows.Forms.Button
    Friend WithEvents systemDiagramSectionListView As System.Windows.Forms.ListView
    Friend WithEvents outputItem_ColumnHeader As System.Windows.Forms.ColumnHeader
    Friend WithEvents textExportFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents projectDataFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents companyNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents colorListView As System.Windows.Forms.ListView
    Friend WithEvents dxfExportFolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents dxfOutputFolderBrowseButton As System.Windows.Forms.Button
    Friend WithEvents dxfOutputDirection_Label As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents clearRecentFilesButton As System.Windows.Forms.Button
End Class
End Namespace
