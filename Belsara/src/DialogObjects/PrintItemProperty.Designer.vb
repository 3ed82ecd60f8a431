Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrintItemProperty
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
        Me.okButton = New System.Windows.Forms.Button
        Me.cancel_Button = New System.Windows.Forms.Button
        Me.printItemNameGroupBox = New System.Windows.Forms.GroupBox
        Me.printItemNameTextBox = New System.Windows.Forms.TextBox
        Me.systemDiagramSizeGroupBox = New System.Windows.Forms.GroupBox
        Me.diagramSizeUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.printItemNameGroupBox.SuspendLayout()
        Me.systemDiagramSizeGroupBox.SuspendLayout()
        CType(Me.diagramSizeUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'okButton
        '
        Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.okButton.Location = New System.Drawing.Point(288, 9)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(71, 23)
        Me.okButton.TabIndex = 2
        Me.okButton.Tag = "71020"
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'cancel_Button
        '
        Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel_Button.Location = New System.Drawing.Point(288, 38)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(71, 23)
        Me.cancel_Button.TabIndex = 3
        Me.cancel_Button.Tag = "71021"
        Me.cancel_Button.Text = "Cancel"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'printItemNameGroupBox
        '
        Me.printItemNameGroupBox.Controls.Add(Me.printItemNameTextBox)
        Me.printItemNameGroupBox.Location = New System.Drawing.Point(8, 4)
        Me.printItemNameGroupBox.Margin = New System.Windows.Forms.Padding(0)
        Me.printItemNameGroupBox.Name = "printItemNameGroupBox"
        Me.printItemNameGroupBox.Size = New System.Drawing.Size(267, 49)
        Me.printItemNameGroupBox.TabIndex = 0
        Me.printItemNameGroupBox.TabStop = False
        Me.printItemNameGroupBox.Tag = "71120"
        Me.printItemNameGroupBox.Text = "&Name Of System Diagram Print Item"
        '
        'printItemNameTextBox
        '
        Me.printItemNameTextBox.Location = New System.Drawing.Point(11, 18)
        Me.printItemNameTextBox.Name = "printItemNameTextBox"
        Me.printItemNameTextBox.Size = New System.Drawing.Size(241, 19)
        Me.printItemNameTextBox.TabIndex = 0
        '
        'systemDiagramSizeGroupBox
        '
        Me.systemDiagramSizeGroupBox.Controls.Add(Me.diagramSizeUpDown)
        Me.systemDiagramSizeGroupBox.Controls.Add(Me.Label1)
        Me.systemDiagramSizeGroupBox.Location = New System.Drawing.Point(8, 58)
        Me.systemDiagramSizeGroupBox.Margin = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.systemDiagramSizeGroupBox.Name = "systemDiagramSizeGroupBox"
        Me.systemDiagramSizeGroupBox.Size = New System.Drawing.Size(267, 49)
        Me.systemDiagramSizeGroupBox.TabIndex = 1
        Me.systemDiagramSizeGroupBox.TabStop = False
        Me.systemDiagramSizeGroupBox.Tag = "71121"
        Me.systemDiagramSizeGroupBox.Text = "&Size Of System Diagram"
        '
        'diagramSizeUpDown
        '
        Me.diagramSizeUpDown.Location = New System.Drawing.Point(11, 18)
        Me.diagramSizeUpDown.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.diagramSizeUpDown.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.diagramSizeUpDown.Name = "diagramSizeUpDown"
        Me.diagramSizeUpDown.Size = New System.Drawing.Size(76, 19)
        Me.diagramSizeUpDown.TabIndex = 0
        Me.diagramSizeUpDown.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(93, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Tag = "71160"
        Me.Label1.Text = "Blocks"
        '
        'PrintItemProperty
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cancel_Button
        Me.ClientSize = New System.Drawing.Size(367, 116)
        Me.Controls.Add(Me.systemDiagramSizeGroupBox)
        Me.Controls.Add(Me.printItemNameGroupBox)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PrintItemProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "71000"
        Me.Text = "Print ItemProperty"
        Me.printItemNameGroupBox.ResumeLayout(False)
        Me.printItemNameGroupBox.PerformLayout()
        Me.systemDiagramSizeGroupBox.ResumeLayout(False)
        Me.systemDiagramSizeGroupBox.PerformLayout()
        CType(Me.diagramSizeUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents printItemNameGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents printItemNameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents systemDiagramSizeGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents diagramSizeUpDown As System.Windows.Forms.NumericUpDown
End Class
End Namespace
