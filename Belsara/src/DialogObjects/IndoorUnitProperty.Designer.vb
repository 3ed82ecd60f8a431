Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IndoorUnitProperty
    Inherits DialogBase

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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.roomNameLabel = New System.Windows.Forms.Label()
        Me.roomNameTextBox = New System.Windows.Forms.TextBox()
        Me.roomNumberLabel = New System.Windows.Forms.Label()
        Me.orderTextBox = New System.Windows.Forms.TextBox()
        Me.indoorUnitGroupBox = New System.Windows.Forms.GroupBox()
        Me.indoorUnitImageLabel = New System.Windows.Forms.Label()
        Me.indoorUnitPictureBox = New System.Windows.Forms.PictureBox()
        Me.horsePowerValueLabel = New System.Windows.Forms.Label()
        Me.capacityValueLabel = New System.Windows.Forms.Label()
        Me.indoorUnitComboBox = New System.Windows.Forms.ComboBox()
        Me.divisionComboBox = New System.Windows.Forms.ComboBox()
        Me.horsePowerLabel = New System.Windows.Forms.Label()
        Me.capacityUnitLabel = New System.Windows.Forms.Label()
        Me.capacityLabel = New System.Windows.Forms.Label()
        Me.modelNameLabel = New System.Windows.Forms.Label()
        Me.typeLabel = New System.Windows.Forms.Label()
        Me.extensionRadioButton = New System.Windows.Forms.RadioButton()
        Me.installationRadioButton = New System.Windows.Forms.RadioButton()
        Me.drawingNumberTextBox = New System.Windows.Forms.TextBox()
        Me.drawingNoLabel = New System.Windows.Forms.Label()
        Me.dbLabel = New System.Windows.Forms.Label()
        Me.dbSummerTextBox = New System.Windows.Forms.TextBox()
        Me.summerLabel = New System.Windows.Forms.Label()
        Me.indoorConditionsGroupBox = New System.Windows.Forms.GroupBox()
        Me.rhWinterTextBox = New System.Windows.Forms.TextBox()
        Me.indoorConditionsWinterRhUnitLabel = New System.Windows.Forms.Label()
        Me.indoorConditionsWinterWbUnitLabel = New System.Windows.Forms.Label()
        Me.indoorConditionsWinterDbUnitLabel = New System.Windows.Forms.Label()
        Me.wbWinterTextBox = New System.Windows.Forms.TextBox()
        Me.dbWinterTextBox = New System.Windows.Forms.TextBox()
        Me.rhSummerTextBox = New System.Windows.Forms.TextBox()
        Me.winterLabel = New System.Windows.Forms.Label()
        Me.indoorConditionsSummerRhUnitLabel = New System.Windows.Forms.Label()
        Me.rhLabel = New System.Windows.Forms.Label()
        Me.wbLabel = New System.Windows.Forms.Label()
        Me.indoorConditionsSummerWbUnitLabel = New System.Windows.Forms.Label()
        Me.indoorConditionsSummerLabel = New System.Windows.Forms.Label()
        Me.wbSummerTextBox = New System.Windows.Forms.TextBox()
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox = New System.Windows.Forms.GroupBox()
        Me.explanationLabel = New System.Windows.Forms.Label()
        Me.systemSettingValueLabel = New System.Windows.Forms.Label()
        Me.systemSettingLabel = New System.Windows.Forms.Label()
        Me.systemSettingUnitLabel = New System.Windows.Forms.Label()
        Me.elevDifferenceIndoorAndOutodoorUnitsUnitLabel = New System.Windows.Forms.Label()
        Me.elevationTextBox = New System.Windows.Forms.TextBox()
        Me.remoteControllerGroupBox = New System.Windows.Forms.GroupBox()
        Me.remoteControllerComboBox = New System.Windows.Forms.ComboBox()
        Me.remoteControllerCountComboBox = New System.Windows.Forms.ComboBox()
        Me.remoteControllerCountLabel = New System.Windows.Forms.Label()
        Me.remoteControllerLabel = New System.Windows.Forms.Label()
        Me.controllersGroupBox = New System.Windows.Forms.GroupBox()
        Me.relayBoardCheckBox = New System.Windows.Forms.CheckBox()
        Me.timerCheckBox = New System.Windows.Forms.CheckBox()
        Me.okButton = New System.Windows.Forms.Button()
        Me.cancel_Button = New System.Windows.Forms.Button()
        Me._econaviGroupBox = New System.Windows.Forms.GroupBox()
        Me._econaviComboBox = New System.Windows.Forms.ComboBox()
        Me._econaviLabel = New System.Windows.Forms.Label()
        Me.indoorUnitGroupBox.SuspendLayout()
        CType(Me.indoorUnitPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.indoorConditionsGroupBox.SuspendLayout()
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.SuspendLayout()
        Me.remoteControllerGroupBox.SuspendLayout()
        Me.controllersGroupBox.SuspendLayout()
        Me._econaviGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'roomNameLabel
        '
        Me.roomNameLabel.AutoSize = True
        Me.roomNameLabel.Location = New System.Drawing.Point(8, 9)
        Me.roomNameLabel.Name = "roomNameLabel"
        Me.roomNameLabel.Size = New System.Drawing.Size(69, 12)
        Me.roomNameLabel.TabIndex = 0
        Me.roomNameLabel.Tag = "16160"
        Me.roomNameLabel.Text = "Room Name:"
        '
        'roomNameTextBox
        '
        Me.roomNameTextBox.Location = New System.Drawing.Point(89, 6)
        Me.roomNameTextBox.MaxLength = 16
        Me.roomNameTextBox.Name = "roomNameTextBox"
        Me.roomNameTextBox.Size = New System.Drawing.Size(164, 19)
        Me.roomNameTextBox.TabIndex = 1
        '
        'roomNumberLabel
        '
        Me.roomNumberLabel.AutoSize = True
        Me.roomNumberLabel.Location = New System.Drawing.Point(307, 9)
        Me.roomNumberLabel.Name = "roomNumberLabel"
        Me.roomNumberLabel.Size = New System.Drawing.Size(106, 12)
        Me.roomNumberLabel.TabIndex = 2
        Me.roomNumberLabel.Tag = "16161"
        Me.roomNumberLabel.Text = "Indoor &Unit Number:"
        Me.roomNumberLabel.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'orderTextBox
        '
        Me.orderTextBox.Location = New System.Drawing.Point(419, 6)
        Me.orderTextBox.MaxLength = 2
        Me.orderTextBox.Name = "orderTextBox"
        Me.orderTextBox.Size = New System.Drawing.Size(57, 19)
        Me.orderTextBox.TabIndex = 3
        '
        'indoorUnitGroupBox
        '
        Me.indoorUnitGroupBox.Controls.Add(Me.indoorUnitImageLabel)
        Me.indoorUnitGroupBox.Controls.Add(Me.indoorUnitPictureBox)
        Me.indoorUnitGroupBox.Controls.Add(Me.horsePowerValueLabel)
        Me.indoorUnitGroupBox.Controls.Add(Me.capacityValueLabel)
        Me.indoorUnitGroupBox.Controls.Add(Me.indoorUnitComboBox)
        Me.indoorUnitGroupBox.Controls.Add(Me.divisionComboBox)
        Me.indoorUnitGroupBox.Controls.Add(Me.horsePowerLabel)
        Me.indoorUnitGroupBox.Controls.Add(Me.capacityUnitLabel)
        Me.indoorUnitGroupBox.Controls.Add(Me.capacityLabel)
        Me.indoorUnitGroupBox.Controls.Add(Me.modelNameLabel)
        Me.indoorUnitGroupBox.Controls.Add(Me.typeLabel)
        Me.indoorUnitGroupBox.Controls.Add(Me.extensionRadioButton)
        Me.indoorUnitGroupBox.Controls.Add(Me.installationRadioButton)
        Me.indoorUnitGroupBox.Controls.Add(Me.drawingNumberTextBox)
        Me.indoorUnitGroupBox.Controls.Add(Me.drawingNoLabel)
        Me.indoorUnitGroupBox.Location = New System.Drawing.Point(8, 31)
        Me.indoorUnitGroupBox.Name = "indoorUnitGroupBox"
        Me.indoorUnitGroupBox.Size = New System.Drawing.Size(469, 121)
        Me.indoorUnitGroupBox.TabIndex = 4
        Me.indoorUnitGroupBox.TabStop = False
        Me.indoorUnitGroupBox.Tag = "16120"
        Me.indoorUnitGroupBox.Text = "&Indoor Unit"
        '
        'indoorUnitImageLabel
        '
        Me.indoorUnitImageLabel.AutoSize = True
        Me.indoorUnitImageLabel.Location = New System.Drawing.Point(372, 18)
        Me.indoorUnitImageLabel.Name = "indoorUnitImageLabel"
        Me.indoorUnitImageLabel.Size = New System.Drawing.Size(35, 12)
        Me.indoorUnitImageLabel.TabIndex = 13
        Me.indoorUnitImageLabel.Tag = "16164"
        Me.indoorUnitImageLabel.Text = "Image"
        Me.indoorUnitImageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'indoorUnitPictureBox
        '
        Me.indoorUnitPictureBox.BackColor = System.Drawing.Color.White
        Me.indoorUnitPictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.indoorUnitPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.indoorUnitPictureBox.Location = New System.Drawing.Point(328, 38)
        Me.indoorUnitPictureBox.Name = "indoorUnitPictureBox"
        Me.indoorUnitPictureBox.Size = New System.Drawing.Size(130, 74)
        Me.indoorUnitPictureBox.TabIndex = 17
        Me.indoorUnitPictureBox.TabStop = False
        '
        'horsePowerValueLabel
        '
        Me.horsePowerValueLabel.AutoSize = True
        Me.horsePowerValueLabel.ForeColor = System.Drawing.Color.Blue
        Me.horsePowerValueLabel.Location = New System.Drawing.Point(173, 97)
        Me.horsePowerValueLabel.Name = "horsePowerValueLabel"
        Me.horsePowerValueLabel.Size = New System.Drawing.Size(19, 12)
        Me.horsePowerValueLabel.TabIndex = 11
        Me.horsePowerValueLabel.Text = "0.0"
        '
        'capacityValueLabel
        '
        Me.capacityValueLabel.AutoSize = True
        Me.capacityValueLabel.ForeColor = System.Drawing.Color.Blue
        Me.capacityValueLabel.Location = New System.Drawing.Point(65, 97)
        Me.capacityValueLabel.Name = "capacityValueLabel"
        Me.capacityValueLabel.Size = New System.Drawing.Size(19, 12)
        Me.capacityValueLabel.TabIndex = 9
        Me.capacityValueLabel.Text = "0.0"
        '
        'indoorUnitComboBox
        '
        Me.indoorUnitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.indoorUnitComboBox.FormattingEnabled = True
        Me.indoorUnitComboBox.Location = New System.Drawing.Point(79, 67)
        Me.indoorUnitComboBox.MaxDropDownItems = 20
        Me.indoorUnitComboBox.Name = "indoorUnitComboBox"
        Me.indoorUnitComboBox.Size = New System.Drawing.Size(241, 20)
        Me.indoorUnitComboBox.TabIndex = 7
        '
        'divisionComboBox
        '
        Me.divisionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.divisionComboBox.FormattingEnabled = True
        Me.divisionComboBox.Location = New System.Drawing.Point(79, 41)
        Me.divisionComboBox.MaxDropDownItems = 20
        Me.divisionComboBox.Name = "divisionComboBox"
        Me.divisionComboBox.Size = New System.Drawing.Size(241, 20)
        Me.divisionComboBox.TabIndex = 5
        '
        'horsePowerLabel
        '
        Me.horsePowerLabel.AutoSize = True
        Me.horsePowerLabel.Location = New System.Drawing.Point(198, 97)
        Me.horsePowerLabel.Name = "horsePowerLabel"
        Me.horsePowerLabel.Size = New System.Drawing.Size(17, 12)
        Me.horsePowerLabel.TabIndex = 12
        Me.horsePowerLabel.Tag = "16168"
        Me.horsePowerLabel.Text = "hp"
        '
        'capacityUnitLabel
        '
        Me.capacityUnitLabel.AutoSize = True
        Me.capacityUnitLabel.Location = New System.Drawing.Point(94, 97)
        Me.capacityUnitLabel.Name = "capacityUnitLabel"
        Me.capacityUnitLabel.Size = New System.Drawing.Size(19, 12)
        Me.capacityUnitLabel.TabIndex = 10
        Me.capacityUnitLabel.Tag = "16167"
        Me.capacityUnitLabel.Text = "kw"
        '
        'capacityLabel
        '
        Me.capacityLabel.AutoSize = True
        Me.capacityLabel.Location = New System.Drawing.Point(9, 97)
        Me.capacityLabel.Name = "capacityLabel"
        Me.capacityLabel.Size = New System.Drawing.Size(50, 12)
        Me.capacityLabel.TabIndex = 8
        Me.capacityLabel.Tag = "16166"
        Me.capacityLabel.Text = "Capacity"
        '
        'modelNameLabel
        '
        Me.modelNameLabel.AutoSize = True
        Me.modelNameLabel.Location = New System.Drawing.Point(9, 71)
        Me.modelNameLabel.Name = "modelNameLabel"
        Me.modelNameLabel.Size = New System.Drawing.Size(70, 12)
        Me.modelNameLabel.TabIndex = 6
        Me.modelNameLabel.Tag = "16165"
        Me.modelNameLabel.Text = "Model Name:"
        '
        'typeLabel
        '
        Me.typeLabel.AutoSize = True
        Me.typeLabel.Location = New System.Drawing.Point(9, 45)
        Me.typeLabel.Name = "typeLabel"
        Me.typeLabel.Size = New System.Drawing.Size(32, 12)
        Me.typeLabel.TabIndex = 4
        Me.typeLabel.Tag = "16163"
        Me.typeLabel.Text = "Type:"
        '
        'extensionRadioButton
        '
        Me.extensionRadioButton.AutoSize = True
        Me.extensionRadioButton.Location = New System.Drawing.Point(267, 16)
        Me.extensionRadioButton.Name = "extensionRadioButton"
        Me.extensionRadioButton.Size = New System.Drawing.Size(73, 16)
        Me.extensionRadioButton.TabIndex = 3
        Me.extensionRadioButton.TabStop = True
        Me.extensionRadioButton.Tag = "16061"
        Me.extensionRadioButton.Text = "Extension"
        Me.extensionRadioButton.UseVisualStyleBackColor = True
        '
        'installationRadioButton
        '
        Me.installationRadioButton.AutoSize = True
        Me.installationRadioButton.Location = New System.Drawing.Point(182, 16)
        Me.installationRadioButton.Name = "installationRadioButton"
        Me.installationRadioButton.Size = New System.Drawing.Size(79, 16)
        Me.installationRadioButton.TabIndex = 2
        Me.installationRadioButton.TabStop = True
        Me.installationRadioButton.Tag = "16060"
        Me.installationRadioButton.Text = "Installation"
        Me.installationRadioButton.UseVisualStyleBackColor = True
        '
        'drawingNumberTextBox
        '
        Me.drawingNumberTextBox.Location = New System.Drawing.Point(79, 15)
        Me.drawingNumberTextBox.MaxLength = 16
        Me.drawingNumberTextBox.Name = "drawingNumberTextBox"
        Me.drawingNumberTextBox.Size = New System.Drawing.Size(88, 19)
        Me.drawingNumberTextBox.TabIndex = 1
        '
        'drawingNoLabel
        '
        Me.drawingNoLabel.AutoSize = True
        Me.drawingNoLabel.Location = New System.Drawing.Point(9, 20)
        Me.drawingNoLabel.Name = "drawingNoLabel"
        Me.drawingNoLabel.Size = New System.Drawing.Size(66, 12)
        Me.drawingNoLabel.TabIndex = 0
        Me.drawingNoLabel.Tag = "16162"
        Me.drawingNoLabel.Text = "Drawing No:"
        '
        'dbLabel
        '
        Me.dbLabel.AutoSize = True
        Me.dbLabel.Location = New System.Drawing.Point(55, 20)
        Me.dbLabel.Name = "dbLabel"
        Me.dbLabel.Size = New System.Drawing.Size(21, 12)
        Me.dbLabel.TabIndex = 14
        Me.dbLabel.Tag = "16169"
        Me.dbLabel.Text = "DB"
        '
        'dbSummerTextBox
        '
        Me.dbSummerTextBox.Location = New System.Drawing.Point(57, 35)
        Me.dbSummerTextBox.MaxLength = 5
        Me.dbSummerTextBox.Name = "dbSummerTextBox"
        Me.dbSummerTextBox.Size = New System.Drawing.Size(31, 19)
        Me.dbSummerTextBox.TabIndex = 1
        Me.dbSummerTextBox.Text = "00.0"
        Me.dbSummerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'summerLabel
        '
        Me.summerLabel.AutoSize = True
        Me.summerLabel.Location = New System.Drawing.Point(9, 38)
        Me.summerLabel.Name = "summerLabel"
        Me.summerLabel.Size = New System.Drawing.Size(48, 12)
        Me.summerLabel.TabIndex = 0
        Me.summerLabel.Tag = "16172"
        Me.summerLabel.Text = "Summer:"
        '
        'indoorConditionsGroupBox
        '
        Me.indoorConditionsGroupBox.Controls.Add(Me.rhWinterTextBox)
        Me.indoorConditionsGroupBox.Controls.Add(Me.indoorConditionsWinterRhUnitLabel)
        Me.indoorConditionsGroupBox.Controls.Add(Me.indoorConditionsWinterWbUnitLabel)
        Me.indoorConditionsGroupBox.Controls.Add(Me.indoorConditionsWinterDbUnitLabel)
        Me.indoorConditionsGroupBox.Controls.Add(Me.wbWinterTextBox)
        Me.indoorConditionsGroupBox.Controls.Add(Me.dbWinterTextBox)
        Me.indoorConditionsGroupBox.Controls.Add(Me.rhSummerTextBox)
        Me.indoorConditionsGroupBox.Controls.Add(Me.winterLabel)
        Me.indoorConditionsGroupBox.Controls.Add(Me.indoorConditionsSummerRhUnitLabel)
        Me.indoorConditionsGroupBox.Controls.Add(Me.rhLabel)
        Me.indoorConditionsGroupBox.Controls.Add(Me.wbLabel)
        Me.indoorConditionsGroupBox.Controls.Add(Me.indoorConditionsSummerWbUnitLabel)
        Me.indoorConditionsGroupBox.Controls.Add(Me.indoorConditionsSummerLabel)
        Me.indoorConditionsGroupBox.Controls.Add(Me.wbSummerTextBox)
        Me.indoorConditionsGroupBox.Controls.Add(Me.summerLabel)
        Me.indoorConditionsGroupBox.Controls.Add(Me.dbSummerTextBox)
        Me.indoorConditionsGroupBox.Controls.Add(Me.dbLabel)
        Me.indoorConditionsGroupBox.Location = New System.Drawing.Point(8, 158)
        Me.indoorConditionsGroupBox.Name = "indoorConditionsGroupBox"
        Me.indoorConditionsGroupBox.Size = New System.Drawing.Size(246, 91)
        Me.indoorConditionsGroupBox.TabIndex = 5
        Me.indoorConditionsGroupBox.TabStop = False
        Me.indoorConditionsGroupBox.Tag = "16121"
        Me.indoorConditionsGroupBox.Text = "I&ndoor Conditions"
        '
        'rhWinterTextBox
        '
        Me.rhWinterTextBox.Location = New System.Drawing.Point(175, 60)
        Me.rhWinterTextBox.MaxLength = 3
        Me.rhWinterTextBox.Name = "rhWinterTextBox"
        Me.rhWinterTextBox.Size = New System.Drawing.Size(31, 19)
        Me.rhWinterTextBox.TabIndex = 12
        Me.rhWinterTextBox.Text = "00.0"
        Me.rhWinterTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'indoorConditionsWinterRhUnitLabel
        '
        Me.indoorConditionsWinterRhUnitLabel.AutoSize = True
        Me.indoorConditionsWinterRhUnitLabel.Location = New System.Drawing.Point(212, 63)
        Me.indoorConditionsWinterRhUnitLabel.Name = "indoorConditionsWinterRhUnitLabel"
        Me.indoorConditionsWinterRhUnitLabel.Size = New System.Drawing.Size(11, 12)
        Me.indoorConditionsWinterRhUnitLabel.TabIndex = 13
        Me.indoorConditionsWinterRhUnitLabel.Tag = "16175"
        Me.indoorConditionsWinterRhUnitLabel.Text = "%"
        '
        'indoorConditionsWinterWbUnitLabel
        '
        Me.indoorConditionsWinterWbUnitLabel.AutoSize = True
        Me.indoorConditionsWinterWbUnitLabel.Location = New System.Drawing.Point(152, 63)
        Me.indoorConditionsWinterWbUnitLabel.Name = "indoorConditionsWinterWbUnitLabel"
        Me.indoorConditionsWinterWbUnitLabel.Size = New System.Drawing.Size(13, 12)
        Me.indoorConditionsWinterWbUnitLabel.TabIndex = 11
        Me.indoorConditionsWinterWbUnitLabel.Tag = "16174"
        Me.indoorConditionsWinterWbUnitLabel.Text = "C"
        '
        'indoorConditionsWinterDbUnitLabel
        '
        Me.indoorConditionsWinterDbUnitLabel.AutoSize = True
        Me.indoorConditionsWinterDbUnitLabel.Location = New System.Drawing.Point(94, 63)
        Me.indoorConditionsWinterDbUnitLabel.Name = "indoorConditionsWinterDbUnitLabel"
        Me.indoorConditionsWinterDbUnitLabel.Size = New System.Drawing.Size(13, 12)
        Me.indoorConditionsWinterDbUnitLabel.TabIndex = 9
        Me.indoorConditionsWinterDbUnitLabel.Tag = "16174"
        Me.indoorConditionsWinterDbUnitLabel.Text = "C"
        '
        'wbWinterTextBox
        '
        Me.wbWinterTextBox.Location = New System.Drawing.Point(115, 60)
        Me.wbWinterTextBox.MaxLength = 5
        Me.wbWinterTextBox.Name = "wbWinterTextBox"
        Me.wbWinterTextBox.Size = New System.Drawing.Size(31, 19)
        Me.wbWinterTextBox.TabIndex = 10
        Me.wbWinterTextBox.Text = "00.0"
        Me.wbWinterTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'dbWinterTextBox
        '
        Me.dbWinterTextBox.Location = New System.Drawing.Point(57, 60)
        Me.dbWinterTextBox.MaxLength = 5
        Me.dbWinterTextBox.Name = "dbWinterTextBox"
        Me.dbWinterTextBox.Size = New System.Drawing.Size(31, 19)
        Me.dbWinterTextBox.TabIndex = 8
        Me.dbWinterTextBox.Text = "00.0"
        Me.dbWinterTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'rhSummerTextBox
        '
        Me.rhSummerTextBox.Location = New System.Drawing.Point(175, 35)
        Me.rhSummerTextBox.MaxLength = 3
        Me.rhSummerTextBox.Name = "rhSummerTextBox"
        Me.rhSummerTextBox.Size = New System.Drawing.Size(31, 19)
        Me.rhSummerTextBox.TabIndex = 5
        Me.rhSummerTextBox.Text = "00.0"
        Me.rhSummerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'winterLabel
        '
        Me.winterLabel.AutoSize = True
        Me.winterLabel.Location = New System.Drawing.Point(9, 63)
        Me.winterLabel.Name = "winterLabel"
        Me.winterLabel.Size = New System.Drawing.Size(39, 12)
        Me.winterLabel.TabIndex = 7
        Me.winterLabel.Tag = "16173"
        Me.winterLabel.Text = "Winter:"
        '
        'indoorConditionsSummerRhUnitLabel
        '
        Me.indoorConditionsSummerRhUnitLabel.AutoSize = True
        Me.indoorConditionsSummerRhUnitLabel.Location = New System.Drawing.Point(212, 38)
        Me.indoorConditionsSummerRhUnitLabel.Name = "indoorConditionsSummerRhUnitLabel"
        Me.indoorConditionsSummerRhUnitLabel.Size = New System.Drawing.Size(11, 12)
        Me.indoorConditionsSummerRhUnitLabel.TabIndex = 6
        Me.indoorConditionsSummerRhUnitLabel.Tag = "16175"
        Me.indoorConditionsSummerRhUnitLabel.Text = "%"
        '
        'rhLabel
        '
        Me.rhLabel.AutoSize = True
        Me.rhLabel.Location = New System.Drawing.Point(173, 20)
        Me.rhLabel.Name = "rhLabel"
        Me.rhLabel.Size = New System.Drawing.Size(21, 12)
        Me.rhLabel.TabIndex = 16
        Me.rhLabel.Tag = "16171"
        Me.rhLabel.Text = "RH"
        '
        'wbLabel
        '
        Me.wbLabel.AutoSize = True
        Me.wbLabel.Location = New System.Drawing.Point(113, 20)
        Me.wbLabel.Name = "wbLabel"
        Me.wbLabel.Size = New System.Drawing.Size(22, 12)
        Me.wbLabel.TabIndex = 15
        Me.wbLabel.Tag = "16170"
        Me.wbLabel.Text = "WB"
        '
        'indoorConditionsSummerWbUnitLabel
        '
        Me.indoorConditionsSummerWbUnitLabel.AutoSize = True
        Me.indoorConditionsSummerWbUnitLabel.Location = New System.Drawing.Point(152, 38)
        Me.indoorConditionsSummerWbUnitLabel.Name = "indoorConditionsSummerWbUnitLabel"
        Me.indoorConditionsSummerWbUnitLabel.Size = New System.Drawing.Size(13, 12)
        Me.indoorConditionsSummerWbUnitLabel.TabIndex = 4
        Me.indoorConditionsSummerWbUnitLabel.Tag = "16174"
        Me.indoorConditionsSummerWbUnitLabel.Text = "C"
        '
        'indoorConditionsSummerLabel
        '
        Me.indoorConditionsSummerLabel.AutoSize = True
        Me.indoorConditionsSummerLabel.Location = New System.Drawing.Point(94, 38)
        Me.indoorConditionsSummerLabel.Name = "indoorConditionsSummerLabel"
        Me.indoorConditionsSummerLabel.Size = New System.Drawing.Size(13, 12)
        Me.indoorConditionsSummerLabel.TabIndex = 2
        Me.indoorConditionsSummerLabel.Tag = "16174"
        Me.indoorConditionsSummerLabel.Text = "C"
        '
        'wbSummerTextBox
        '
        Me.wbSummerTextBox.Location = New System.Drawing.Point(115, 35)
        Me.wbSummerTextBox.MaxLength = 5
        Me.wbSummerTextBox.Name = "wbSummerTextBox"
        Me.wbSummerTextBox.Size = New System.Drawing.Size(31, 19)
        Me.wbSummerTextBox.TabIndex = 3
        Me.wbSummerTextBox.Text = "00.0"
        Me.wbSummerTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ElevDifferenceIndoorAndOutdoorUnitsGroupBox
        '
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Controls.Add(Me.explanationLabel)
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Controls.Add(Me.systemSettingValueLabel)
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Controls.Add(Me.systemSettingLabel)
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Controls.Add(Me.systemSettingUnitLabel)
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Controls.Add(Me.elevDifferenceIndoorAndOutodoorUnitsUnitLabel)
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Controls.Add(Me.elevationTextBox)
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Location = New System.Drawing.Point(260, 158)
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Name = "ElevDifferenceIndoorAndOutdoorUnitsGroupBox"
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Size = New System.Drawing.Size(217, 91)
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.TabIndex = 6
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.TabStop = False
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Tag = "16122"
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.Text = "&Elev. Difference Indoor and Outdoor Units"
        '
        'explanationLabel
        '
        Me.explanationLabel.Location = New System.Drawing.Point(6, 60)
        Me.explanationLabel.Name = "explanationLabel"
        Me.explanationLabel.Size = New System.Drawing.Size(203, 24)
        Me.explanationLabel.TabIndex = 5
        Me.explanationLabel.Tag = "16178"
        Me.explanationLabel.Text = "The system setting value is applied if no value is entered."
        '
        'systemSettingValueLabel
        '
        Me.systemSettingValueLabel.AutoSize = True
        Me.systemSettingValueLabel.ForeColor = System.Drawing.Color.Blue
        Me.systemSettingValueLabel.Location = New System.Drawing.Point(132, 42)
        Me.systemSettingValueLabel.Name = "systemSettingValueLabel"
        Me.systemSettingValueLabel.Size = New System.Drawing.Size(19, 12)
        Me.systemSettingValueLabel.TabIndex = 3
        Me.systemSettingValueLabel.Text = "0.0"
        '
        'systemSettingLabel
        '
        Me.systemSettingLabel.AutoSize = True
        Me.systemSettingLabel.Location = New System.Drawing.Point(93, 26)
        Me.systemSettingLabel.Name = "systemSettingLabel"
        Me.systemSettingLabel.Size = New System.Drawing.Size(116, 12)
        Me.systemSettingLabel.TabIndex = 2
        Me.systemSettingLabel.Tag = "16177"
        Me.systemSettingLabel.Text = "System Setting Value"
        Me.systemSettingLabel.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'systemSettingUnitLabel
        '
        Me.systemSettingUnitLabel.AutoSize = True
        Me.systemSettingUnitLabel.Location = New System.Drawing.Point(157, 42)
        Me.systemSettingUnitLabel.Name = "systemSettingUnitLabel"
        Me.systemSettingUnitLabel.Size = New System.Drawing.Size(14, 12)
        Me.systemSettingUnitLabel.TabIndex = 4
        Me.systemSettingUnitLabel.Tag = "16176"
        Me.systemSettingUnitLabel.Text = "m"
        '
        'elevDifferenceIndoorAndOutodoorUnitsUnitLabel
        '
        Me.elevDifferenceIndoorAndOutodoorUnitsUnitLabel.AutoSize = True
        Me.elevDifferenceIndoorAndOutodoorUnitsUnitLabel.Location = New System.Drawing.Point(63, 29)
        Me.elevDifferenceIndoorAndOutodoorUnitsUnitLabel.Name = "elevDifferenceIndoorAndOutodoorUnitsUnitLabel"
        Me.elevDifferenceIndoorAndOutodoorUnitsUnitLabel.Size = New System.Drawing.Size(14, 12)
        Me.elevDifferenceIndoorAndOutodoorUnitsUnitLabel.TabIndex = 1
        Me.elevDifferenceIndoorAndOutodoorUnitsUnitLabel.Tag = "16176"
        Me.elevDifferenceIndoorAndOutodoorUnitsUnitLabel.Text = "m"
        '
        'elevationTextBox
        '
        Me.elevationTextBox.Location = New System.Drawing.Point(16, 26)
        Me.elevationTextBox.MaxLength = 6
        Me.elevationTextBox.Name = "elevationTextBox"
        Me.elevationTextBox.Size = New System.Drawing.Size(41, 19)
        Me.elevationTextBox.TabIndex = 0
        Me.elevationTextBox.Text = "00.0"
        Me.elevationTextBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'remoteControllerGroupBox
        '
        Me.remoteControllerGroupBox.Controls.Add(Me.remoteControllerComboBox)
        Me.remoteControllerGroupBox.Controls.Add(Me.remoteControllerCountComboBox)
        Me.remoteControllerGroupBox.Controls.Add(Me.remoteControllerCountLabel)
        Me.remoteControllerGroupBox.Controls.Add(Me.remoteControllerLabel)
        Me.remoteControllerGroupBox.Location = New System.Drawing.Point(8, 255)
        Me.remoteControllerGroupBox.Name = "remoteControllerGroupBox"
        Me.remoteControllerGroupBox.Size = New System.Drawing.Size(340, 72)
        Me.remoteControllerGroupBox.TabIndex = 7
        Me.remoteControllerGroupBox.TabStop = False
        Me.remoteControllerGroupBox.Tag = "16123"
        Me.remoteControllerGroupBox.Text = "&Remote Controller"
        '
        'remoteControllerComboBox
        '
        Me.remoteControllerComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.remoteControllerComboBox.FormattingEnabled = True
        Me.remoteControllerComboBox.Location = New System.Drawing.Point(137, 19)
        Me.remoteControllerComboBox.Name = "remoteControllerComboBox"
        Me.remoteControllerComboBox.Size = New System.Drawing.Size(197, 20)
        Me.remoteControllerComboBox.TabIndex = 1
        '
        'remoteControllerCountComboBox
        '
        Me.remoteControllerCountComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.remoteControllerCountComboBox.FormattingEnabled = True
        Me.remoteControllerCountComboBox.Location = New System.Drawing.Point(137, 42)
        Me.remoteControllerCountComboBox.Name = "remoteControllerCountComboBox"
        Me.remoteControllerCountComboBox.Size = New System.Drawing.Size(61, 20)
        Me.remoteControllerCountComboBox.TabIndex = 3
        '
        'remoteControllerCountLabel
        '
        Me.remoteControllerCountLabel.AutoSize = True
        Me.remoteControllerCountLabel.Location = New System.Drawing.Point(9, 45)
        Me.remoteControllerCountLabel.Name = "remoteControllerCountLabel"
        Me.remoteControllerCountLabel.Size = New System.Drawing.Size(91, 12)
        Me.remoteControllerCountLabel.TabIndex = 2
        Me.remoteControllerCountLabel.Tag = "16180"
        Me.remoteControllerCountLabel.Text = "Number of Units:"
        '
        'remoteControllerLabel
        '
        Me.remoteControllerLabel.AutoSize = True
        Me.remoteControllerLabel.Location = New System.Drawing.Point(9, 22)
        Me.remoteControllerLabel.Name = "remoteControllerLabel"
        Me.remoteControllerLabel.Size = New System.Drawing.Size(129, 12)
        Me.remoteControllerLabel.TabIndex = 0
        Me.remoteControllerLabel.Tag = "16179"
        Me.remoteControllerLabel.Text = "Remote Controller Type:"
        '
        'controllersGroupBox
        '
        Me.controllersGroupBox.Controls.Add(Me.relayBoardCheckBox)
        Me.controllersGroupBox.Controls.Add(Me.timerCheckBox)
        Me.controllersGroupBox.Location = New System.Drawing.Point(354, 255)
        Me.controllersGroupBox.Name = "controllersGroupBox"
        Me.controllersGroupBox.Size = New System.Drawing.Size(122, 72)
        Me.controllersGroupBox.TabIndex = 8
        Me.controllersGroupBox.TabStop = False
        Me.controllersGroupBox.Tag = "16124"
        Me.controllersGroupBox.Text = "&Controllers"
        '
        'relayBoardCheckBox
        '
        Me.relayBoardCheckBox.AutoSize = True
        Me.relayBoardCheckBox.Location = New System.Drawing.Point(10, 41)
        Me.relayBoardCheckBox.Name = "relayBoardCheckBox"
        Me.relayBoardCheckBox.Size = New System.Drawing.Size(87, 16)
        Me.relayBoardCheckBox.TabIndex = 1
        Me.relayBoardCheckBox.Tag = "16041"
        Me.relayBoardCheckBox.Text = "&Relay Board"
        Me.relayBoardCheckBox.UseVisualStyleBackColor = True
        '
        'timerCheckBox
        '
        Me.timerCheckBox.AutoSize = True
        Me.timerCheckBox.Location = New System.Drawing.Point(10, 18)
        Me.timerCheckBox.Name = "timerCheckBox"
        Me.timerCheckBox.Size = New System.Drawing.Size(53, 16)
        Me.timerCheckBox.TabIndex = 0
        Me.timerCheckBox.Tag = "16040"
        Me.timerCheckBox.Text = "&Timer"
        Me.timerCheckBox.UseVisualStyleBackColor = True
        '
        'okButton
        '
        Me.okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.okButton.Location = New System.Drawing.Point(330, 366)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(70, 23)
        Me.okButton.TabIndex = 9
        Me.okButton.Tag = "16020"
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'cancel_Button
        '
        Me.cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel_Button.Location = New System.Drawing.Point(406, 366)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(70, 23)
        Me.cancel_Button.TabIndex = 10
        Me.cancel_Button.Tag = "16021"
        Me.cancel_Button.Text = "Cancel"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        '_econaviGroupBox
        '
        Me._econaviGroupBox.Controls.Add(Me._econaviComboBox)
        Me._econaviGroupBox.Controls.Add(Me._econaviLabel)
        Me._econaviGroupBox.Location = New System.Drawing.Point(8, 336)
        Me._econaviGroupBox.Name = "_econaviGroupBox"
        Me._econaviGroupBox.Size = New System.Drawing.Size(309, 53)
        Me._econaviGroupBox.TabIndex = 7
        Me._econaviGroupBox.TabStop = False
        Me._econaviGroupBox.Tag = ""
        Me._econaviGroupBox.Text = "エコナビセンサー"
        Me._econaviGroupBox.Visible = False
        '
        '_econaviComboBox
        '
        Me._econaviComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me._econaviComboBox.FormattingEnabled = True
        Me._econaviComboBox.Location = New System.Drawing.Point(137, 19)
        Me._econaviComboBox.Name = "_econaviComboBox"
        Me._econaviComboBox.Size = New System.Drawing.Size(156, 20)
        Me._econaviComboBox.TabIndex = 1
        '
        '_econaviLabel
        '
        Me._econaviLabel.AutoSize = True
        Me._econaviLabel.Location = New System.Drawing.Point(9, 22)
        Me._econaviLabel.Name = "_econaviLabel"
        Me._econaviLabel.Size = New System.Drawing.Size(64, 12)
        Me._econaviLabel.TabIndex = 0
        Me._econaviLabel.Tag = ""
        Me._econaviLabel.Text = "エコナビ種類"
        '
        'IndoorUnitProperty
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cancel_Button
        Me.ClientSize = New System.Drawing.Size(485, 398)
        Me.Controls.Add(Me.cancel_Button)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.controllersGroupBox)
        Me.Controls.Add(Me._econaviGroupBox)
        Me.Controls.Add(Me.remoteControllerGroupBox)
        Me.Controls.Add(Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox)
        Me.Controls.Add(Me.indoorConditionsGroupBox)
        Me.Controls.Add(Me.indoorUnitGroupBox)
        Me.Controls.Add(Me.orderTextBox)
        Me.Controls.Add(Me.roomNumberLabel)
        Me.Controls.Add(Me.roomNameTextBox)
        Me.Controls.Add(Me.roomNameLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "IndoorUnitProperty"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "16000"
        Me.Text = "Indoor Unit Property"
        Me.indoorUnitGroupBox.ResumeLayout(False)
        Me.indoorUnitGroupBox.PerformLayout()
        CType(Me.indoorUnitPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.indoorConditionsGroupBox.ResumeLayout(False)
        Me.indoorConditionsGroupBox.PerformLayout()
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.ResumeLayout(False)
        Me.ElevDifferenceIndoorAndOutdoorUnitsGroupBox.PerformLayout()
        Me.remoteControllerGroupBox.ResumeLayout(False)
        Me.remoteControllerGroupBox.PerformLayout()
        Me.controllersGroupBox.ResumeLayout(False)
        Me.controllersGroupBox.PerformLayout()
        Me._econaviGroupBox.ResumeLayout(False)
        Me._econaviGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents roomNameLabel As System.Windows.Forms.Label
    Friend WithEvents roomNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents roomNumberLabel As System.Windows.Forms.Label
    Friend WithEvents orderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents indoorUnitGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents horsePowerLabel As System.Windows.Forms.Label
    Friend WithEvents capacityUnitLabel As System.Windows.Forms.Label
    Friend WithEvents capacityLabel As System.Windows.Forms.Label
    Friend WithEvents modelNameLabel As System.Windows.Forms.Label
    Friend WithEvents typeLabel As System.Windows.Forms.Label
    Friend WithEvents extensionRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents installationRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents drawingNumberTextBox As System.Windows.Forms.TextBox
    Friend WithEvents drawingNoLabel As System.Windows.Forms.Label
    Friend WithEvents horsePowerValueLabel As System.Windows.Forms.Label
    Friend WithEvents capacityValueLabel As System.Windows.Forms.Label
    Friend WithEvents indoorUnitComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents divisionComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents indoorUnitPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents indoorUnitImageLabel As System.Windows.Forms.Label
    Friend WithEvents dbLabel As System.Windows.Forms.Label
    Friend WithEvents dbSummerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents summerLabel As System.Windows.Forms.Label
    Friend WithEvents indoorConditionsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents wbSummerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents rhSummerTextBox As System.Windows.Forms.TextBox
    Friend WithEvents winterLabel As System.Windows.Forms.Label
    Friend WithEvents indoorConditionsSummerRhUnitLabel As System.Windows.Forms.Label
    Friend WithEvents rhLabel As System.Windows.Forms.Label
    Friend WithEvents wbLabel As System.Windows.Forms.Label
    Friend WithEvents indoorConditionsSummerWbUnitLabel As System.Windows.Forms.Label
    Friend WithEvents indoorConditionsSummerLabel As System.Windows.Forms.Label
    Friend WithEvents rhWinterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents indoorConditionsWinterRhUnitLabel As System.Windows.Forms.Label
    Friend WithEvents indoorConditionsWinterWbUnitLabel As System.Windows.Forms.Label
    Friend WithEvents indoorConditionsWinterDbUnitLabel As System.Windows.Forms.Label
    Friend WithEvents wbWinterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents dbWinterTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ElevDifferenceIndoorAndOutdoorUnitsGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents explanationLabel As System.Windows.Forms.Label
    Friend WithEvents systemSettingValueLabel As System.Windows.Forms.Label
    Friend WithEvents systemSettingLabel As System.Windows.Forms.Label
    Friend WithEvents systemSettingUnitLabel As System.Windows.Forms.Label
    Friend WithEvents elevDifferenceIndoorAndOutodoorUnitsUnitLabel As System.Windows.Forms.Label
    Friend WithEvents elevationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents remoteControllerGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents remoteControllerComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents remoteControllerCountComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents remoteControllerCountLabel As System.Windows.Forms.Label
    Friend WithEvents remoteControllerLabel As System.Windows.Forms.Label
    Friend WithEvents controllersGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents timerCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents relayBoardCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents _econaviGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents _econaviComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents _econaviLabel As System.Windows.Forms.Label
End Class
End Namespace
