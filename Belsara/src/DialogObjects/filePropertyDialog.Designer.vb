Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class filePropertyDialog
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
        Me.projectNameGroupBox = New System.Windows.Forms.GroupBox()
        Me.projectNameTextBox = New System.Windows.Forms.TextBox()
        Me.frequencyGroupBox = New System.Windows.Forms.GroupBox()
        Me.frequencyComboBox = New System.Windows.Forms.ComboBox()
        Me.gasTypeGroupBox = New System.Windows.Forms.GroupBox()
        Me.gasTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.notesGroupBox = New System.Windows.Forms.GroupBox()
        Me.notesTextBox = New System.Windows.Forms.TextBox()
        Me.okButton = New System.Windows.Forms.Button()
        Me.cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.blockSizeNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.projectNameGroupBox.SuspendLayout()
        Me.frequencyGroupBox.SuspendLayout()
        Me.gasTypeGroupBox.SuspendLayout()
        Me.notesGroupBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.blockSizeNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'projectNameGroupBox
        '
        Me.projectNameGroupBox.Controls.Add(Me.projectNameTextBox)
        Me.projectNameGroupBox.Location = New System.Drawing.Point(8, 4)
        Me.projectNameGroupBox.Name = "projectNameGroupBox"
        Me.projectNameGroupBox.Size = New System.Drawing.Size(284, 49)
        Me.projectNameGroupBox.TabIndex = 0
        Me.projectNameGroupBox.TabStop = False
        Me.projectNameGroupBox.Tag = "10620"
        Me.projectNameGroupBox.Text = "&Project Name"
        '
        'projectNameTextBox
        '
        Me.projectNameTextBox.Location = New System.Drawing.Point(7, 18)
        Me.projectNameTextBox.MaxLength = 60
        Me.projectNameTextBox.Name = "projectNameTextBox"
        Me.projectNameTextBox.Size = New System.Drawing.Size(271, 19)
        Me.projectNameTextBox.TabIndex = 0
        '
        'frequencyGroupBox
        '
        Me.frequencyGroupBox.Controls.Add(Me.frequencyComboBox)
        Me.frequencyGroupBox.Location = New System.Drawing.Point(8, 59)
        Me.frequencyGroupBox.Name = "frequencyGroupBox"
        Me.frequencyGroupBox.Size = New System.Drawing.Size(89, 50)
        Me.frequencyGroupBox.TabIndex = 1
        Me.frequencyGroupBox.TabStop = False
        Me.frequencyGroupBox.Tag = "10621"
        Me.frequencyGroupBox.Text = "&Frequency"
        '
        'frequencyComboBox
        '
        Me.frequencyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.frequencyComboBox.FormattingEnabled = True
        Me.frequencyComboBox.Location = New System.Drawing.Point(6, 18)
        Me.frequencyComboBox.Name = "frequencyComboBox"
        Me.frequencyComboBox.Size = New System.Drawing.Size(77, 20)
        Me.frequencyComboBox.TabIndex = 0
        '
        'gasTypeGroupBox
        '
        Me.gasTypeGroupBox.Controls.Add(Me.gasTypeComboBox)
        Me.gasTypeGroupBox.Location = New System.Drawing.Point(103, 59)
        Me.gasTypeGroupBox.Name = "gasTypeGroupBox"
        Me.gasTypeGroupBox.Size = New System.Drawing.Size(189, 50)
        Me.gasTypeGroupBox.TabIndex = 2
        Me.gasTypeGroupBox.TabStop = False
        Me.gasTypeGroupBox.Tag = "10622"
        Me.gasTypeGroupBox.Text = "&Gas Type"
        '
        'gasTypeComboBox
        '
        Me.gasTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.gasTypeComboBox.FormattingEnabled = True
        Me.gasTypeComboBox.Location = New System.Drawing.Point(6, 18)
        Me.gasTypeComboBox.Name = "gasTypeComboBox"
        Me.gasTypeComboBox.Size = New System.Drawing.Size(177, 20)
        Me.gasTypeComboBox.TabIndex = 0
        '
        'notesGroupBox
        '
        Me.notesGroupBox.Controls.Add(Me.notesTextBox)
        Me.notesGroupBox.Location = New System.Drawing.Point(8, 171)
        Me.notesGroupBox.Name = "notesGroupBox"
        Me.notesGroupBox.Size = New System.Drawing.Size(284, 96)
        Me.notesGroupBox.TabIndex = 4
        Me.notesGroupBox.TabStop = False
        Me.notesGroupBox.Tag = "10623"
        Me.notesGroupBox.Text = "&Notes"
        '
        'notesTextBox
        '
        Me.notesTextBox.Location = New System.Drawing.Point(7, 15)
        Me.notesTextBox.MaxLength = 120
        Me.notesTextBox.Multiline = True
        Me.notesTextBox.Name = "notesTextBox"
        Me.notesTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.notesTextBox.Size = New System.Drawing.Size(271, 71)
        Me.notesTextBox.TabIndex = 0
        '
        'okButton
        '
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(302, 12)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(75, 23)
        Me.okButton.TabIndex = 5
        Me.okButton.Tag = "10520"
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'cancel_Button
        '
        Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel_Button.Location = New System.Drawing.Point(302, 42)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.cancel_Button.TabIndex = 6
        Me.cancel_Button.Tag = "10521"
        Me.cancel_Button.Text = "Cancel"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.blockSizeNumericUpDown)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 115)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(284, 50)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "10624"
        Me.GroupBox1.Text = "&Default Canvas Size"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(63, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 12)
        Me.Label1.TabIndex = 2
        Me.Label1.Tag = "10660"
        Me.Label1.Text = "Blocks"
        '
        'blockSizeNumericUpDown
        '
        Me.blockSizeNumericUpDown.Location = New System.Drawing.Point(6, 18)
        Me.blockSizeNumericUpDown.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.blockSizeNumericUpDown.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.blockSizeNumericUpDown.Name = "blockSizeNumericUpDown"
        Me.blockSizeNumericUpDown.Size = New System.Drawing.Size(51, 19)
        Me.blockSizeNumericUpDown.TabIndex = 1
        Me.blockSizeNumericUpDown.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'filePropertyDialog
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cancel_Button
        Me.ClientSize = New System.Drawing.Size(387, 275)
        Me.Controls.Add(Me.cancel_Button)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gasTypeGroupBox)
        Me.Controls.Add(Me.frequencyGroupBox)
        Me.Controls.Add(Me.notesGroupBox)
        Me.Controls.Add(Me.projectNameGroupBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "filePropertyDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "10500"
        Me.Text = "File Property"
        Me.projectNameGroupBox.ResumeLayout(False)
        Me.projectNameGroupBox.PerformLayout()
        Me.frequencyGroupBox.ResumeLayout(False)
        Me.gasTypeGroupBox.ResumeLayout(False)
        Me.notesGroupBox.ResumeLayout(False)
        Me.notesGroupBox.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.blockSizeNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents projectNameGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents projectNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents frequencyGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents frequencyComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents gasTypeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents gasTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents notesGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents notesTextBox As System.Windows.Forms.TextBox
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents blockSizeNumericUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
