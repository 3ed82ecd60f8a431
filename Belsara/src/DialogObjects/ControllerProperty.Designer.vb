Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ControllerProperty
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cancel_Button = New System.Windows.Forms.Button()
        Me.ok_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.numberUpDown = New System.Windows.Forms.NumericUpDown()
        Me.numberLabel = New System.Windows.Forms.Label()
        Me.zoneUpDown = New System.Windows.Forms.NumericUpDown()
        Me.zoneLabel = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numberUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.zoneUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cancel_Button
        '
        Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel_Button.Location = New System.Drawing.Point(116, 89)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.cancel_Button.TabIndex = 2
        Me.cancel_Button.Tag = "17021"
        Me.cancel_Button.Text = "Cancel"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'ok_Button
        '
        Me.ok_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ok_Button.Location = New System.Drawing.Point(35, 89)
        Me.ok_Button.Name = "ok_Button"
        Me.ok_Button.Size = New System.Drawing.Size(75, 23)
        Me.ok_Button.TabIndex = 1
        Me.ok_Button.Tag = "17020"
        Me.ok_Button.Text = "OK"
        Me.ok_Button.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.numberUpDown)
        Me.GroupBox1.Controls.Add(Me.numberLabel)
        Me.GroupBox1.Controls.Add(Me.zoneUpDown)
        Me.GroupBox1.Controls.Add(Me.zoneLabel)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(185, 73)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Tag = "17120"
        Me.GroupBox1.Text = "Settings"
        '
        'numberUpDown
        '
        Me.numberUpDown.Location = New System.Drawing.Point(117, 18)
        Me.numberUpDown.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.numberUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numberUpDown.Name = "numberUpDown"
        Me.numberUpDown.Size = New System.Drawing.Size(56, 19)
        Me.numberUpDown.TabIndex = 1
        Me.numberUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.numberUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numberLabel
        '
        Me.numberLabel.AutoSize = True
        Me.numberLabel.Location = New System.Drawing.Point(11, 20)
        Me.numberLabel.Name = "numberLabel"
        Me.numberLabel.Size = New System.Drawing.Size(46, 12)
        Me.numberLabel.TabIndex = 0
        Me.numberLabel.Tag = "17162"
        Me.numberLabel.Text = "&Number:"
        '
        'zoneUpDown
        '
        Me.zoneUpDown.Location = New System.Drawing.Point(117, 43)
        Me.zoneUpDown.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.zoneUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.zoneUpDown.Name = "zoneUpDown"
        Me.zoneUpDown.Size = New System.Drawing.Size(56, 19)
        Me.zoneUpDown.TabIndex = 3
        Me.zoneUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.zoneUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'zoneLabel
        '
        Me.zoneLabel.AutoSize = True
        Me.zoneLabel.Location = New System.Drawing.Point(11, 45)
        Me.zoneLabel.Name = "zoneLabel"
        Me.zoneLabel.Size = New System.Drawing.Size(32, 12)
        Me.zoneLabel.TabIndex = 2
        Me.zoneLabel.Tag = "17160"
        Me.zoneLabel.Text = "&Zone:"
        '
        'ControllerProperty
        '
        Me.AcceptButton = Me.ok_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cancel_Button
        Me.ClientSize = New System.Drawing.Size(199, 120)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cancel_Button)
        Me.Controls.Add(Me.ok_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ControllerProperty"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "17000"
        Me.Text = "ControllerProperty"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numberUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.zoneUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ok_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents zoneUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents zoneLabel As System.Windows.Forms.Label
    Friend WithEvents numberUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents numberLabel As System.Windows.Forms.Label

End Class
End Namespace
