Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class printDialog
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(printDialog))
        Me.sendToGroupBox = New System.Windows.Forms.GroupBox()
        Me.sendToTextBox = New System.Windows.Forms.TextBox()
        Me.companyNameGroupBox = New System.Windows.Forms.GroupBox()
        Me.companyNameTextBox = New System.Windows.Forms.TextBox()
        Me.systemDateGroupBox = New System.Windows.Forms.GroupBox()
        Me.dateClassComboBox = New System.Windows.Forms.ComboBox()
        Me.dateTimePicker = New System.Windows.Forms.DateTimePicker()
        Me.printItemsGroupBox = New System.Windows.Forms.GroupBox()
        Me.printItemTreeView = New System.Windows.Forms.TreeView()
        Me.editOfSystemChartPrintItemButton = New System.Windows.Forms.Button()
        Me.selectAllPrintItemButton = New System.Windows.Forms.Button()
        Me.printItemInitializeButton = New System.Windows.Forms.Button()
        Me.printItemListView = New System.Windows.Forms.ListView()
        Me.systemChartPrintItemGroupBox = New System.Windows.Forms.GroupBox()
        Me.systemDiagramPrintItemListView = New System.Windows.Forms.ListView()
        Me.useThePrinterGroupBox = New System.Windows.Forms.GroupBox()
        Me.monochromeRadioButton = New System.Windows.Forms.RadioButton()
        Me.colorRadioButton = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.paperSizeComboBox = New System.Windows.Forms.ComboBox()
        Me.printerLabel = New System.Windows.Forms.Label()
        Me.printerComboBox = New System.Windows.Forms.ComboBox()
        Me.printerSettingsButton = New System.Windows.Forms.Button()
        Me.printPreviewButton = New System.Windows.Forms.Button()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.pdfOutputButton = New System.Windows.Forms.Button()
        Me.printButton = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.marginBottomTextBox = New System.Windows.Forms.TextBox()
        Me.marginRightTextBox = New System.Windows.Forms.TextBox()
        Me.marginLeftTextBox = New System.Windows.Forms.TextBox()
        Me.marginTopTextBox = New System.Windows.Forms.TextBox()
        Me.printerGroupBox = New System.Windows.Forms.GroupBox()
        Me.propertyButton = New System.Windows.Forms.Button()
        Me.printerNameLabel = New System.Windows.Forms.Label()
        Me.printItemImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.qualityComboBox = New System.Windows.Forms.ComboBox()
        Me.sendToGroupBox.SuspendLayout()
        Me.companyNameGroupBox.SuspendLayout()
        Me.systemDateGroupBox.SuspendLayout()
        Me.printItemsGroupBox.SuspendLayout()
        Me.systemChartPrintItemGroupBox.SuspendLayout()
        Me.useThePrinterGroupBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.printerGroupBox.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'sendToGroupBox
        '
        Me.sendToGroupBox.Controls.Add(Me.sendToTextBox)
        Me.sendToGroupBox.Location = New System.Drawing.Point(6, 3)
        Me.sendToGroupBox.Name = "sendToGroupBox"
        Me.sendToGroupBox.Size = New System.Drawing.Size(267, 49)
        Me.sendToGroupBox.TabIndex = 0
        Me.sendToGroupBox.TabStop = False
        Me.sendToGroupBox.Tag = "13620"
        Me.sendToGroupBox.Text = "Send &To"
        '
        'sendToTextBox
        '
        Me.sendToTextBox.Location = New System.Drawing.Point(11, 18)
        Me.sendToTextBox.MaxLength = 100
        Me.sendToTextBox.Name = "sendToTextBox"
        Me.sendToTextBox.Size = New System.Drawing.Size(241, 19)
        Me.sendToTextBox.TabIndex = 0
        '
        'companyNameGroupBox
        '
        Me.companyNameGroupBox.Controls.Add(Me.companyNameTextBox)
        Me.companyNameGroupBox.Location = New System.Drawing.Point(6, 58)
        Me.companyNameGroupBox.Name = "companyNameGroupBox"
        Me.companyNameGroupBox.Size = New System.Drawing.Size(267, 79)
        Me.companyNameGroupBox.TabIndex = 1
        Me.companyNameGroupBox.TabStop = False
        Me.companyNameGroupBox.Tag = "13623"
        Me.companyNameGroupBox.Text = "Company &Name"
        '
        'companyNameTextBox
        '
        Me.companyNameTextBox.Location = New System.Drawing.Point(11, 18)
        Me.companyNameTextBox.MaxLength = 90
        Me.companyNameTextBox.Multiline = True
        Me.companyNameTextBox.Name = "companyNameTextBox"
        Me.companyNameTextBox.Size = New System.Drawing.Size(241, 45)
        Me.companyNameTextBox.TabIndex = 0
        '
        'systemDateGroupBox
        '
        Me.systemDateGroupBox.Controls.Add(Me.dateClassComboBox)
        Me.systemDateGroupBox.Controls.Add(Me.dateTimePicker)
        Me.systemDateGroupBox.Location = New System.Drawing.Point(6, 143)
        Me.systemDateGroupBox.Name = "systemDateGroupBox"
        Me.systemDateGroupBox.Size = New System.Drawing.Size(267, 47)
        Me.systemDateGroupBox.TabIndex = 2
        Me.systemDateGroupBox.TabStop = False
        Me.systemDateGroupBox.Tag = "13621"
        Me.systemDateGroupBox.Text = "&Date"
        '
        'dateClassComboBox
        '
        Me.dateClassComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.dateClassComboBox.FormattingEnabled = True
        Me.dateClassComboBox.Location = New System.Drawing.Point(11, 17)
        Me.dateClassComboBox.Name = "dateClassComboBox"
        Me.dateClassComboBox.Size = New System.Drawing.Size(114, 20)
        Me.dateClassComboBox.TabIndex = 0
        '
        'dateTimePicker
        '
        Me.dateTimePicker.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dateTimePicker.Location = New System.Drawing.Point(131, 17)
        Me.dateTimePicker.Name = "dateTimePicker"
        Me.dateTimePicker.Size = New System.Drawing.Size(121, 19)
        Me.dateTimePicker.TabIndex = 1
        '
        'printItemsGroupBox
        '
        Me.printItemsGroupBox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.printItemsGroupBox.Controls.Add(Me.printItemTreeView)
        Me.printItemsGroupBox.Controls.Add(Me.editOfSystemChartPrintItemButton)
        Me.printItemsGroupBox.Controls.Add(Me.selectAllPrintItemButton)
        Me.printItemsGroupBox.Location = New System.Drawing.Point(279, 3)
        Me.printItemsGroupBox.Name = "printItemsGroupBox"
        Me.printItemsGroupBox.Size = New System.Drawing.Size(356, 344)
        Me.printItemsGroupBox.TabIndex = 4
        Me.printItemsGroupBox.TabStop = False
        Me.printItemsGroupBox.Tag = "13624"
        Me.printItemsGroupBox.Text = "Print &Items"
        '
        'printItemTreeView
        '
        Me.printItemTreeView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.printItemTreeView.CheckBoxes = True
        Me.printItemTreeView.ItemHeight = 16
        Me.printItemTreeView.Location = New System.Drawing.Point(10, 18)
        Me.printItemTreeView.Name = "printItemTreeView"
        Me.printItemTreeView.Size = New System.Drawing.Size(336, 286)
        Me.printItemTreeView.TabIndex = 0
        '
        'editOfSystemChartPrintItemButton
        '
        Me.editOfSystemChartPrintItemButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.editOfSystemChartPrintItemButton.Location = New System.Drawing.Point(183, 312)
        Me.editOfSystemChartPrintItemButton.Name = "editOfSystemChartPrintItemButton"
        Me.editOfSystemChartPrintItemButton.Size = New System.Drawing.Size(163, 23)
        Me.editOfSystemChartPrintItemButton.TabIndex = 2
        Me.editOfSystemChartPrintItemButton.Tag = "13524"
        Me.editOfSystemChartPrintItemButton.Text = "&Edit Print Item"
        Me.editOfSystemChartPrintItemButton.UseVisualStyleBackColor = True
        '
        'selectAllPrintItemButton
        '
        Me.selectAllPrintItemButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.selectAllPrintItemButton.Location = New System.Drawing.Point(10, 312)
        Me.selectAllPrintItemButton.Name = "selectAllPrintItemButton"
        Me.selectAllPrintItemButton.Size = New System.Drawing.Size(80, 23)
        Me.selectAllPrintItemButton.TabIndex = 1
        Me.selectAllPrintItemButton.Tag = "13523"
        Me.selectAllPrintItemButton.Text = "Select &All"
        Me.selectAllPrintItemButton.UseVisualStyleBackColor = True
        '
        'printItemInitializeButton
        '
        Me.printItemInitializeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.printItemInitializeButton.Location = New System.Drawing.Point(6, 358)
        Me.printItemInitializeButton.Name = "printItemInitializeButton"
        Me.printItemInitializeButton.Size = New System.Drawing.Size(181, 23)
        Me.printItemInitializeButton.TabIndex = 5
        Me.printItemInitializeButton.Tag = "13528"
        Me.printItemInitializeButton.Text = "Initiali&ze Print Item"
        Me.printItemInitializeButton.UseVisualStyleBackColor = True
        '
        'printItemListView
        '
        Me.printItemListView.CheckBoxes = True
        Me.printItemListView.Location = New System.Drawing.Point(593, 98)
        Me.printItemListView.Name = "printItemListView"
        Me.printItemListView.Size = New System.Drawing.Size(277, 208)
        Me.printItemListView.TabIndex = 11
        Me.printItemListView.UseCompatibleStateImageBehavior = False
        Me.printItemListView.View = System.Windows.Forms.View.List
        Me.printItemListView.Visible = False
        '
        'systemChartPrintItemGroupBox
        '
        Me.systemChartPrintItemGroupBox.Controls.Add(Me.systemDiagramPrintItemListView)
        Me.systemChartPrintItemGroupBox.Location = New System.Drawing.Point(618, 12)
        Me.systemChartPrintItemGroupBox.Name = "systemChartPrintItemGroupBox"
        Me.systemChartPrintItemGroupBox.Size = New System.Drawing.Size(232, 262)
        Me.systemChartPrintItemGroupBox.TabIndex = 10
        Me.systemChartPrintItemGroupBox.TabStop = False
        Me.systemChartPrintItemGroupBox.Tag = "13626"
        Me.systemChartPrintItemGroupBox.Text = "S&ystem Diagram Print Items"
        Me.systemChartPrintItemGroupBox.Visible = False
        '
        'systemDiagramPrintItemListView
        '
        Me.systemDiagramPrintItemListView.CheckBoxes = True
        Me.systemDiagramPrintItemListView.Location = New System.Drawing.Point(10, 18)
        Me.systemDiagramPrintItemListView.Name = "systemDiagramPrintItemListView"
        Me.systemDiagramPrintItemListView.Size = New System.Drawing.Size(213, 208)
        Me.systemDiagramPrintItemListView.TabIndex = 12
        Me.systemDiagramPrintItemListView.UseCompatibleStateImageBehavior = False
        Me.systemDiagramPrintItemListView.View = System.Windows.Forms.View.List
        '
        'useThePrinterGroupBox
        '
        Me.useThePrinterGroupBox.Controls.Add(Me.monochromeRadioButton)
        Me.useThePrinterGroupBox.Controls.Add(Me.colorRadioButton)
        Me.useThePrinterGroupBox.Controls.Add(Me.Label2)
        Me.useThePrinterGroupBox.Controls.Add(Me.Label1)
        Me.useThePrinterGroupBox.Controls.Add(Me.paperSizeComboBox)
        Me.useThePrinterGroupBox.Controls.Add(Me.printerLabel)
        Me.useThePrinterGroupBox.Controls.Add(Me.printerComboBox)
        Me.useThePrinterGroupBox.Location = New System.Drawing.Point(6, 196)
        Me.useThePrinterGroupBox.Name = "useThePrinterGroupBox"
        Me.useThePrinterGroupBox.Size = New System.Drawing.Size(267, 151)
        Me.useThePrinterGroupBox.TabIndex = 3
        Me.useThePrinterGroupBox.TabStop = False
        Me.useThePrinterGroupBox.Tag = "13625"
        Me.useThePrinterGroupBox.Text = "Printer Settings"
        '
        'monochromeRadioButton
        '
        Me.monochromeRadioButton.AutoSize = True
        Me.monochromeRadioButton.Location = New System.Drawing.Point(11, 124)
        Me.monochromeRadioButton.Name = "monochromeRadioButton"
        Me.monochromeRadioButton.Size = New System.Drawing.Size(87, 16)
        Me.monochromeRadioButton.TabIndex = 5
        Me.monochromeRadioButton.TabStop = True
        Me.monochromeRadioButton.Tag = "13940"
        Me.monochromeRadioButton.Text = "Monochrome"
        Me.monochromeRadioButton.UseVisualStyleBackColor = True
        '
        'colorRadioButton
        '
        Me.colorRadioButton.AutoSize = True
        Me.colorRadioButton.Location = New System.Drawing.Point(131, 122)
        Me.colorRadioButton.Name = "colorRadioButton"
        Me.colorRadioButton.Size = New System.Drawing.Size(50, 16)
        Me.colorRadioButton.TabIndex = 6
        Me.colorRadioButton.TabStop = True
        Me.colorRadioButton.Tag = "13941"
        Me.colorRadioButton.Text = "Color"
        Me.colorRadioButton.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 106)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 12)
        Me.Label2.TabIndex = 4
        Me.Label2.Tag = "13667"
        Me.Label2.Text = "C&olor Setting:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 62)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Tag = "13666"
        Me.Label1.Text = "Paper &Size:"
        '
        'paperSizeComboBox
        '
        Me.paperSizeComboBox.DisplayMember = "PaperName"
        Me.paperSizeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.paperSizeComboBox.FormattingEnabled = True
        Me.paperSizeComboBox.Location = New System.Drawing.Point(11, 80)
        Me.paperSizeComboBox.MaxDropDownItems = 20
        Me.paperSizeComboBox.Name = "paperSizeComboBox"
        Me.paperSizeComboBox.Size = New System.Drawing.Size(241, 20)
        Me.paperSizeComboBox.TabIndex = 3
        '
        'printerLabel
        '
        Me.printerLabel.AutoSize = True
        Me.printerLabel.Location = New System.Drawing.Point(9, 18)
        Me.printerLabel.Margin = New System.Windows.Forms.Padding(3)
        Me.printerLabel.Name = "printerLabel"
        Me.printerLabel.Size = New System.Drawing.Size(88, 12)
        Me.printerLabel.TabIndex = 0
        Me.printerLabel.Tag = "13665"
        Me.printerLabel.Text = "&Use The Printer:"
        '
        'printerComboBox
        '
        Me.printerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.printerComboBox.FormattingEnabled = True
        Me.printerComboBox.Location = New System.Drawing.Point(11, 36)
        Me.printerComboBox.MaxDropDownItems = 20
        Me.printerComboBox.Name = "printerComboBox"
        Me.printerComboBox.Size = New System.Drawing.Size(241, 20)
        Me.printerComboBox.TabIndex = 1
        '
        'printerSettingsButton
        '
        Me.printerSettingsButton.Location = New System.Drawing.Point(77, 442)
        Me.printerSettingsButton.Name = "printerSettingsButton"
        Me.printerSettingsButton.Size = New System.Drawing.Size(104, 23)
        Me.printerSettingsButton.TabIndex = 11
        Me.printerSettingsButton.Tag = "13521"
        Me.printerSettingsButton.Text = "Printer &Settings..."
        Me.printerSettingsButton.UseVisualStyleBackColor = True
        Me.printerSettingsButton.Visible = False
        '
        'printPreviewButton
        '
        Me.printPreviewButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.printPreviewButton.Location = New System.Drawing.Point(367, 358)
        Me.printPreviewButton.Margin = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.printPreviewButton.Name = "printPreviewButton"
        Me.printPreviewButton.Size = New System.Drawing.Size(101, 23)
        Me.printPreviewButton.TabIndex = 7
        Me.printPreviewButton.Tag = "13526"
        Me.printPreviewButton.Text = "P&review"
        Me.printPreviewButton.UseVisualStyleBackColor = True
        '
        'closeButton
        '
        Me.closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.closeButton.Location = New System.Drawing.Point(561, 358)
        Me.closeButton.Margin = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(74, 23)
        Me.closeButton.TabIndex = 9
        Me.closeButton.Tag = "13522"
        Me.closeButton.Text = "&Close"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'pdfOutputButton
        '
        Me.pdfOutputButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pdfOutputButton.Enabled = False
        Me.pdfOutputButton.Location = New System.Drawing.Point(260, 358)
        Me.pdfOutputButton.Margin = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.pdfOutputButton.Name = "pdfOutputButton"
        Me.pdfOutputButton.Size = New System.Drawing.Size(101, 23)
        Me.pdfOutputButton.TabIndex = 6
        Me.pdfOutputButton.Tag = "13527"
        Me.pdfOutputButton.Text = "PD&F Output..."
        Me.pdfOutputButton.UseVisualStyleBackColor = True
        '
        'printButton
        '
        Me.printButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.printButton.Location = New System.Drawing.Point(474, 358)
        Me.printButton.Margin = New System.Windows.Forms.Padding(3, 8, 3, 3)
        Me.printButton.Name = "printButton"
        Me.printButton.Size = New System.Drawing.Size(74, 23)
        Me.printButton.TabIndex = 8
        Me.printButton.Tag = "13525"
        Me.printButton.Text = "&Print"
        Me.printButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.marginBottomTextBox)
        Me.GroupBox1.Controls.Add(Me.marginRightTextBox)
        Me.GroupBox1.Controls.Add(Me.marginLeftTextBox)
        Me.GroupBox1.Controls.Add(Me.marginTopTextBox)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 442)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(178, 103)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Margins(mm)"
        Me.GroupBox1.Visible = False
        '
        'marginBottomTextBox
        '
        Me.marginBottomTextBox.Location = New System.Drawing.Point(70, 70)
        Me.marginBottomTextBox.Name = "marginBottomTextBox"
        Me.marginBottomTextBox.Size = New System.Drawing.Size(36, 19)
        Me.marginBottomTextBox.TabIndex = 3
        Me.marginBottomTextBox.Text = "10"
        '
        'marginRightTextBox
        '
        Me.marginRightTextBox.Location = New System.Drawing.Point(105, 43)
        Me.marginRightTextBox.Name = "marginRightTextBox"
        Me.marginRightTextBox.Size = New System.Drawing.Size(36, 19)
        Me.marginRightTextBox.TabIndex = 2
        Me.marginRightTextBox.Text = "10"
        '
        'marginLeftTextBox
        '
        Me.marginLeftTextBox.Location = New System.Drawing.Point(34, 43)
        Me.marginLeftTextBox.Name = "marginLeftTextBox"
        Me.marginLeftTextBox.Size = New System.Drawing.Size(36, 19)
        Me.marginLeftTextBox.TabIndex = 1
        Me.marginLeftTextBox.Text = "10"
        '
        'marginTopTextBox
        '
        Me.marginTopTextBox.Location = New System.Drawing.Point(70, 18)
        Me.marginTopTextBox.Name = "marginTopTextBox"
        Me.marginTopTextBox.Size = New System.Drawing.Size(36, 19)
        Me.marginTopTextBox.TabIndex = 0
        Me.marginTopTextBox.Text = "10"
        '
        'printerGroupBox
        '
        Me.printerGroupBox.Controls.Add(Me.propertyButton)
        Me.printerGroupBox.Controls.Add(Me.printerNameLabel)
        Me.printerGroupBox.Location = New System.Drawing.Point(190, 442)
        Me.printerGroupBox.Name = "printerGroupBox"
        Me.printerGroupBox.Size = New System.Drawing.Size(408, 51)
        Me.printerGroupBox.TabIndex = 12
        Me.printerGroupBox.TabStop = False
        Me.printerGroupBox.Tag = "1390"
        Me.printerGroupBox.Text = "xxx"
        Me.printerGroupBox.Visible = False
        '
        'propertyButton
        '
        Me.propertyButton.Location = New System.Drawing.Point(280, 17)
        Me.propertyButton.Name = "propertyButton"
        Me.propertyButton.Size = New System.Drawing.Size(96, 23)
        Me.propertyButton.TabIndex = 11
        Me.propertyButton.Tag = "13920"
        Me.propertyButton.Text = "xxx"
        Me.propertyButton.UseVisualStyleBackColor = True
        '
        'printerNameLabel
        '
        Me.printerNameLabel.AutoSize = True
        Me.printerNameLabel.Location = New System.Drawing.Point(10, 21)
        Me.printerNameLabel.Name = "printerNameLabel"
        Me.printerNameLabel.Size = New System.Drawing.Size(23, 12)
        Me.printerNameLabel.TabIndex = 3
        Me.printerNameLabel.Tag = "13930"
        Me.printerNameLabel.Text = "xxx"
        '
        'printItemImageList
        '
        Me.printItemImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.printItemImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.printItemImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.qualityComboBox)
        Me.GroupBox2.Location = New System.Drawing.Point(241, 387)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(267, 49)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "System Diagram &Quality"
        Me.GroupBox2.Visible = False
        '
        'qualityComboBox
        '
        Me.qualityComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.qualityComboBox.FormattingEnabled = True
        Me.qualityComboBox.Items.AddRange(New Object() {"Low", "Middle", "High"})
        Me.qualityComboBox.Location = New System.Drawing.Point(11, 18)
        Me.qualityComboBox.MaxDropDownItems = 20
        Me.qualityComboBox.Name = "qualityComboBox"
        Me.qualityComboBox.Size = New System.Drawing.Size(241, 20)
        Me.qualityComboBox.TabIndex = 2
        '
        'printDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(641, 390)
        Me.Controls.Add(Me.printItemInitializeButton)
        Me.Controls.Add(Me.printerSettingsButton)
        Me.Controls.Add(Me.systemChartPrintItemGroupBox)
        Me.Controls.Add(Me.printButton)
        Me.Controls.Add(Me.pdfOutputButton)
        Me.Controls.Add(Me.printItemListView)
        Me.Controls.Add(Me.printPreviewButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.useThePrinterGroupBox)
        Me.Controls.Add(Me.sendToGroupBox)
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.companyNameGroupBox)
        Me.Controls.Add(Me.printItemsGroupBox)
        Me.Controls.Add(Me.systemDateGroupBox)
        Me.Controls.Add(Me.printerGroupBox)
        Me.Controls.Add(Me.GroupBox2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "printDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "13500"
        Me.Text = "Print"
        Me.sendToGroupBox.ResumeLayout(False)
        Me.sendToGroupBox.PerformLayout()
        Me.companyNameGroupBox.ResumeLayout(False)
        Me.companyNameGroupBox.PerformLayout()
        Me.systemDateGroupBox.ResumeLayout(False)
        Me.printItemsGroupBox.ResumeLayout(False)
        Me.systemChartPrintItemGroupBox.ResumeLayout(False)
        Me.useThePrinterGroupBox.ResumeLayout(False)
        Me.useThePrinterGroupBox.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.printerGroupBox.ResumeLayout(False)
        Me.printerGroupBox.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents sendToGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents sendToTextBox As System.Windows.Forms.TextBox
    Friend WithEvents companyNameGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents systemDateGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents dateClassComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents dateTimePicker As System.Windows.Forms.DateTimePicker
    Friend WithEvents printItemsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents selectAllPrintItemButton As System.Windows.Forms.Button
    Friend WithEvents systemChartPrintItemGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents editOfSystemChartPrintItemButton As System.Windows.Forms.Button
    Friend WithEvents useThePrinterGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents printerSettingsButton As System.Windows.Forms.Button
    Friend WithEvents printerLabel As System.Windows.Forms.Label
    Friend WithEvents printPreviewButton As System.Windows.Forms.Button
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents pdfOutputButton As System.Windows.Forms.Button
    Friend WithEvents printButton As System.Windows.Forms.Button
    Friend WithEvents printItemListView As System.Windows.Forms.ListView
    Friend WithEvents systemDiagramPrintItemListView As System.Windows.Forms.ListView
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents marginBottomTextBox As System.Windows.Forms.TextBox
    Friend WithEvents marginRightTextBox As System.Windows.Forms.TextBox
    Friend WithEvents marginLeftTextBox As System.Windows.Forms.TextBox
    Friend WithEvents marginTopTextBox As System.Windows.Forms.TextBox
    Friend WithEvents printerGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents printerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents propertyButton As System.Windows.Forms.Button
    Friend WithEvents printerNameLabel As System.Windows.Forms.Label
    Friend WithEvents companyNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents printItemTreeView As System.Windows.Forms.TreeView
    Friend WithEvents printItemImageList As System.Windows.Forms.ImageList
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents paperSizeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents monochromeRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents colorRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents qualityComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents printItemInitializeButton As System.Windows.Forms.Button
End Class
End Namespace
