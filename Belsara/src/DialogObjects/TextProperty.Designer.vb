Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextProperty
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
        Me.cancel_Button = New System.Windows.Forms.Button
        Me.okButton = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.commentTextBox = New System.Windows.Forms.TextBox
        Me.textHeightGroupBox = New System.Windows.Forms.GroupBox
        Me.textHeightNumericUpDown = New System.Windows.Forms.NumericUpDown
        Me._cololrGroupBox = New System.Windows.Forms.GroupBox
        Me.chooseColorButton = New System.Windows.Forms.Button
        Me.colorSamplePictureBox = New System.Windows.Forms.PictureBox
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.fontNameLabel = New System.Windows.Forms.Label
        Me.chooseFontButton = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.schematicDiagramTypeComboBox = New System.Windows.Forms.ComboBox
        Me.GroupBox1.SuspendLayout()
        Me.textHeightGroupBox.SuspendLayout()
        CType(Me.textHeightNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._cololrGroupBox.SuspendLayout()
        CType(Me.colorSamplePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cancel_Button
        '
        Me.cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel_Button.Location = New System.Drawing.Point(315, 40)
        Me.cancel_Button.Margin = New System.Windows.Forms.Padding(0)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(70, 23)
        Me.cancel_Button.TabIndex = 6
        Me.cancel_Button.Tag = "80021"
        Me.cancel_Button.Text = "Cancel"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'okButton
        '
        Me.okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(315, 9)
        Me.okButton.Margin = New System.Windows.Forms.Padding(0, 0, 4, 0)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(70, 23)
        Me.okButton.TabIndex = 5
        Me.okButton.Tag = "80020"
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.commentTextBox)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(284, 47)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "80120"
        Me.GroupBox1.Text = "Text"
        '
        'commentTextBox
        '
        Me.commentTextBox.Location = New System.Drawing.Point(6, 18)
        Me.commentTextBox.MaxLength = 64
        Me.commentTextBox.Name = "commentTextBox"
        Me.commentTextBox.Size = New System.Drawing.Size(272, 19)
        Me.commentTextBox.TabIndex = 0
        '
        'textHeightGroupBox
        '
        Me.textHeightGroupBox.Controls.Add(Me.textHeightNumericUpDown)
        Me.textHeightGroupBox.Location = New System.Drawing.Point(12, 182)
        Me.textHeightGroupBox.Name = "textHeightGroupBox"
        Me.textHeightGroupBox.Size = New System.Drawing.Size(124, 50)
        Me.textHeightGroupBox.TabIndex = 3
        Me.textHeightGroupBox.TabStop = False
        Me.textHeightGroupBox.Tag = "80122"
        Me.textHeightGroupBox.Text = "Height"
        '
        'textHeightNumericUpDown
        '
        Me.textHeightNumericUpDown.Location = New System.Drawing.Point(6, 18)
        Me.textHeightNumericUpDown.Name = "textHeightNumericUpDown"
        Me.textHeightNumericUpDown.Size = New System.Drawing.Size(53, 19)
        Me.textHeightNumericUpDown.TabIndex = 0
        '
        '_cololrGroupBox
        '
        Me._cololrGroupBox.Controls.Add(Me.chooseColorButton)
        Me._cololrGroupBox.Controls.Add(Me.colorSamplePictureBox)
        Me._cololrGroupBox.Location = New System.Drawing.Point(142, 182)
        Me._cololrGroupBox.Name = "_cololrGroupBox"
        Me._cololrGroupBox.Size = New System.Drawing.Size(154, 50)
        Me._cololrGroupBox.TabIndex = 4
        Me._cololrGroupBox.TabStop = False
        Me._cololrGroupBox.Tag = "80123"
        Me._cololrGroupBox.Text = "Color"
        '
        'chooseColorButton
        '
        Me.chooseColorButton.Location = New System.Drawing.Point(51, 14)
        Me.chooseColorButton.Name = "chooseColorButton"
        Me.chooseColorButton.Size = New System.Drawing.Size(97, 23)
        Me.chooseColorButton.TabIndex = 0
        Me.chooseColorButton.Tag = "80023"
        Me.chooseColorButton.Text = "Choose Color..."
        Me.chooseColorButton.UseVisualStyleBackColor = True
        '
        'colorSamplePictureBox
        '
        Me.colorSamplePictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.colorSamplePictureBox.Location = New System.Drawing.Point(7, 18)
        Me.colorSamplePictureBox.Name = "colorSamplePictureBox"
        Me.colorSamplePictureBox.Size = New System.Drawing.Size(20, 19)
        Me.colorSamplePictureBox.TabIndex = 0
        Me.colorSamplePictureBox.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.fontNameLabel)
        Me.GroupBox4.Controls.Add(Me.chooseFontButton)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 124)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(284, 52)
        Me.GroupBox4.TabIndex = 2
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Tag = "80121"
        Me.GroupBox4.Text = "Font"
        '
        'fontNameLabel
        '
        Me.fontNameLabel.AutoSize = True
        Me.fontNameLabel.Location = New System.Drawing.Point(12, 23)
        Me.fontNameLabel.Name = "fontNameLabel"
        Me.fontNameLabel.Size = New System.Drawing.Size(61, 12)
        Me.fontNameLabel.TabIndex = 0
        Me.fontNameLabel.Text = "Font Name"
        '
        'chooseFontButton
        '
        Me.chooseFontButton.Location = New System.Drawing.Point(181, 18)
        Me.chooseFontButton.Name = "chooseFontButton"
        Me.chooseFontButton.Size = New System.Drawing.Size(97, 23)
        Me.chooseFontButton.TabIndex = 1
        Me.chooseFontButton.Tag = "80022"
        Me.chooseFontButton.Text = "Choose Font..."
        Me.chooseFontButton.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.schematicDiagramTypeComboBox)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 66)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(284, 52)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Tag = "80124"
        Me.GroupBox2.Text = "Schematic Diagram Type"
        '
        'schematicDiagramTypeComboBox
        '
        Me.schematicDiagramTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.schematicDiagramTypeComboBox.FormattingEnabled = True
        Me.schematicDiagramTypeComboBox.Location = New System.Drawing.Point(6, 18)
        Me.schematicDiagramTypeComboBox.Name = "schematicDiagramTypeComboBox"
        Me.schematicDiagramTypeComboBox.Size = New System.Drawing.Size(272, 20)
        Me.schematicDiagramTypeComboBox.TabIndex = 0
        '
        'TextProperty
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cancel_Button
        Me.ClientSize = New System.Drawing.Size(398, 244)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me._cololrGroupBox)
        Me.Controls.Add(Me.textHeightGroupBox)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cancel_Button)
        Me.Controls.Add(Me.okButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TextProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = "80000"
        Me.Text = "Text Property"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.textHeightGroupBox.ResumeLayout(False)
        CType(Me.textHeightNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me._cololrGroupBox.ResumeLayout(False)
        CType(Me.colorSamplePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents commentTextBox As System.Windows.Forms.TextBox
    Friend WithEvents textHeightGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents textHeightNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents _cololrGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents chooseColorButton As System.Windows.Forms.Button
    Friend WithEvents colorSamplePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chooseFontButton As System.Windows.Forms.Button
    Friend WithEvents fontNameLabel As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents schematicDiagramTypeComboBox As System.Windows.Forms.ComboBox
End Class
End Namespace
