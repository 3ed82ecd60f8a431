Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PowerSupplyWiringTypeSelectDialog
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.under80meterRadioButton = New System.Windows.Forms.RadioButton()
        Me.over80meterRadioButton = New System.Windows.Forms.RadioButton()
        Me.wiringTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me.fourWireRadioButton = New System.Windows.Forms.RadioButton()
        Me.twoWireRadioButton = New System.Windows.Forms.RadioButton()
        Me.cancel_Button = New System.Windows.Forms.Button()
        Me.okButton = New System.Windows.Forms.Button()
        Me.wiringTypeGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'under80meterRadioButton
        '
        Me.under80meterRadioButton.AutoSize = True
        Me.under80meterRadioButton.Checked = True
        Me.under80meterRadioButton.Location = New System.Drawing.Point(12, 12)
        Me.under80meterRadioButton.Name = "under80meterRadioButton"
        Me.under80meterRadioButton.Size = New System.Drawing.Size(178, 16)
        Me.under80meterRadioButton.TabIndex = 0
        Me.under80meterRadioButton.TabStop = True
        Me.under80meterRadioButton.Text = "室内外接続線80m以下(3線式)"
        Me.under80meterRadioButton.UseVisualStyleBackColor = True
        '
        'over80meterRadioButton
        '
        Me.over80meterRadioButton.AutoSize = True
        Me.over80meterRadioButton.Location = New System.Drawing.Point(12, 34)
        Me.over80meterRadioButton.Name = "over80meterRadioButton"
        Me.over80meterRadioButton.Size = New System.Drawing.Size(128, 16)
        Me.over80meterRadioButton.TabIndex = 1
        Me.over80meterRadioButton.Text = "室内外接続線80m超"
        Me.over80meterRadioButton.UseVisualStyleBackColor = True
        '
        'wiringTypeGroupBox
        '
        Me.wiringTypeGroupBox.Controls.Add(Me.fourWireRadioButton)
        Me.wiringTypeGroupBox.Controls.Add(Me.twoWireRadioButton)
        Me.wiringTypeGroupBox.Enabled = False
        Me.wiringTypeGroupBox.Location = New System.Drawing.Point(12, 56)
        Me.wiringTypeGroupBox.Name = "wiringTypeGroupBox"
        Me.wiringTypeGroupBox.Size = New System.Drawing.Size(187, 69)
        Me.wiringTypeGroupBox.TabIndex = 2
        Me.wiringTypeGroupBox.TabStop = False
        Me.wiringTypeGroupBox.Text = "配線方式"
        '
        'fourWireRadioButton
        '
        Me.fourWireRadioButton.AutoSize = True
        Me.fourWireRadioButton.Location = New System.Drawing.Point(15, 40)
        Me.fourWireRadioButton.Name = "fourWireRadioButton"
        Me.fourWireRadioButton.Size = New System.Drawing.Size(91, 16)
        Me.fourWireRadioButton.TabIndex = 1
        Me.fourWireRadioButton.Text = "4線式(1電源)"
        Me.fourWireRadioButton.UseVisualStyleBackColor = True
        '
        'twoWireRadioButton
        '
        Me.twoWireRadioButton.AutoSize = True
        Me.twoWireRadioButton.Checked = True
        Me.twoWireRadioButton.Location = New System.Drawing.Point(15, 18)
        Me.twoWireRadioButton.Name = "twoWireRadioButton"
        Me.twoWireRadioButton.Size = New System.Drawing.Size(109, 16)
        Me.twoWireRadioButton.TabIndex = 0
        Me.twoWireRadioButton.TabStop = True
        Me.twoWireRadioButton.Text = "2線式(個別電源)"
        Me.twoWireRadioButton.UseVisualStyleBackColor = True
        '
        'cancel_Button
        '
        Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel_Button.Location = New System.Drawing.Point(213, 42)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.cancel_Button.TabIndex = 4
        Me.cancel_Button.Tag = "10521"
        Me.cancel_Button.Text = "キャンセル"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'okButton
        '
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(213, 12)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(75, 23)
        Me.okButton.TabIndex = 3
        Me.okButton.Tag = "10520"
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'PowerSupplyWiringTypeSelectDialog
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cancel_Button
        Me.ClientSize = New System.Drawing.Size(301, 136)
        Me.ControlBox = False
        Me.Controls.Add(Me.cancel_Button)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.wiringTypeGroupBox)
        Me.Controls.Add(Me.over80meterRadioButton)
        Me.Controls.Add(Me.under80meterRadioButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PowerSupplyWiringTypeSelectDialog"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "配線方式の選択"
        Me.wiringTypeGroupBox.ResumeLayout(False)
        Me.wiringTypeGroupBox.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents under80meterRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents over80meterRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents wiringTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents fourWireRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents twoWireRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents okButton As System.Windows.Forms.Button
End Class
End Namespace
