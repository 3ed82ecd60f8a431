Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LinkSettingDialog
    Inherits Belsara.DialogObjects.DialogBase

    'Form は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.directionGroupBox = New System.Windows.Forms.GroupBox()
        Me.dirRightRadioButton = New System.Windows.Forms.RadioButton()
        Me.dirLeftRadioButton = New System.Windows.Forms.RadioButton()
        Me.connectedToGroupBox = New System.Windows.Forms.GroupBox()
        Me.systemComboBox = New System.Windows.Forms.ComboBox()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.directionGroupBox.SuspendLayout()
        Me.connectedToGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'directionGroupBox
        '
        Me.directionGroupBox.Controls.Add(Me.dirRightRadioButton)
        Me.directionGroupBox.Controls.Add(Me.dirLeftRadioButton)
        Me.directionGroupBox.Location = New System.Drawing.Point(8, 4)
        Me.directionGroupBox.Name = "directionGroupBox"
        Me.directionGroupBox.Size = New System.Drawing.Size(230, 50)
        Me.directionGroupBox.TabIndex = 0
        Me.directionGroupBox.TabStop = False
        Me.directionGroupBox.Tag = "17620"
        Me.directionGroupBox.Text = "&Direction"
        '
        'dirRightRadioButton
        '
        Me.dirRightRadioButton.AutoSize = True
        Me.dirRightRadioButton.Location = New System.Drawing.Point(122, 18)
        Me.dirRightRadioButton.Name = "dirRightRadioButton"
        Me.dirRightRadioButton.Size = New System.Drawing.Size(50, 16)
        Me.dirRightRadioButton.TabIndex = 1
        Me.dirRightRadioButton.TabStop = True
        Me.dirRightRadioButton.Tag = "17562"
        Me.dirRightRadioButton.Text = "&Right"
        Me.dirRightRadioButton.UseVisualStyleBackColor = True
        '
        'dirLeftRadioButton
        '
        Me.dirLeftRadioButton.AutoSize = True
        Me.dirLeftRadioButton.Location = New System.Drawing.Point(12, 18)
        Me.dirLeftRadioButton.Name = "dirLeftRadioButton"
        Me.dirLeftRadioButton.Size = New System.Drawing.Size(43, 16)
        Me.dirLeftRadioButton.TabIndex = 0
        Me.dirLeftRadioButton.TabStop = True
        Me.dirLeftRadioButton.Tag = "17560"
        Me.dirLeftRadioButton.Text = "&Left"
        Me.dirLeftRadioButton.UseVisualStyleBackColor = True
        '
        'connectedToGroupBox
        '
        Me.connectedToGroupBox.Controls.Add(Me.systemComboBox)
        Me.connectedToGroupBox.Location = New System.Drawing.Point(8, 60)
        Me.connectedToGroupBox.Name = "connectedToGroupBox"
        Me.connectedToGroupBox.Size = New System.Drawing.Size(230, 50)
        Me.connectedToGroupBox.TabIndex = 1
        Me.connectedToGroupBox.TabStop = False
        Me.connectedToGroupBox.Tag = "17621"
        Me.connectedToGroupBox.Text = "&Connected to"
        '
        'systemComboBox
        '
        Me.systemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.systemComboBox.FormattingEnabled = True
        Me.systemComboBox.Location = New System.Drawing.Point(12, 18)
        Me.systemComboBox.Name = "systemComboBox"
        Me.systemComboBox.Size = New System.Drawing.Size(206, 20)
        Me.systemComboBox.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(98, 122)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 2
        Me.OK_Button.Tag = "17520"
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(171, 122)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 3
        Me.Cancel_Button.Tag = "17521"
        Me.Cancel_Button.Text = "Cancel"
        '
        'LinkSettingDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(247, 151)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.connectedToGroupBox)
        Me.Controls.Add(Me.directionGroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LinkSettingDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "17500"
        Me.Text = "Connection Settings"
        Me.directionGroupBox.ResumeLayout(False)
        Me.directionGroupBox.PerformLayout()
        Me.connectedToGroupBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents directionGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents dirRightRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents dirLeftRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents connectedToGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents systemComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
End Namespace
