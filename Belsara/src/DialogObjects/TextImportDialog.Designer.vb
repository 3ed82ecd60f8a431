Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextImportDialog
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
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.importObjectsGroupBox = New System.Windows.Forms.GroupBox()
        Me.indoorUnitFileNameLabel = New System.Windows.Forms.Label()
        Me.outdoorUnitFileNameLabel = New System.Windows.Forms.Label()
        Me.systemFileNameLabel = New System.Windows.Forms.Label()
        Me.fileNameLabel = New System.Windows.Forms.Label()
        Me.indoorUnitCheckBox = New System.Windows.Forms.CheckBox()
        Me.outdoorUnitCheckBox = New System.Windows.Forms.CheckBox()
        Me.systemCheckBox = New System.Windows.Forms.CheckBox()
        Me.selectAllButton = New System.Windows.Forms.Button()
        Me.importLocationGroupBox = New System.Windows.Forms.GroupBox()
        Me.importLocationRefButton = New System.Windows.Forms.Button()
        Me.importLocationTextBox = New System.Windows.Forms.TextBox()
        Me.importObjectsGroupBox.SuspendLayout()
        Me.importLocationGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(314, 156)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(89, 21)
        Me.OK_Button.TabIndex = 4
        Me.OK_Button.Tag = "29520"
        Me.OK_Button.Text = "&Import"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(409, 156)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(89, 21)
        Me.Cancel_Button.TabIndex = 5
        Me.Cancel_Button.Tag = "29522"
        Me.Cancel_Button.Text = "&Close"
        '
        'importObjectsGroupBox
        '
        Me.importObjectsGroupBox.Controls.Add(Me.indoorUnitFileNameLabel)
        Me.importObjectsGroupBox.Controls.Add(Me.outdoorUnitFileNameLabel)
        Me.importObjectsGroupBox.Controls.Add(Me.systemFileNameLabel)
        Me.importObjectsGroupBox.Controls.Add(Me.fileNameLabel)
        Me.importObjectsGroupBox.Controls.Add(Me.indoorUnitCheckBox)
        Me.importObjectsGroupBox.Controls.Add(Me.outdoorUnitCheckBox)
        Me.importObjectsGroupBox.Controls.Add(Me.systemCheckBox)
        Me.importObjectsGroupBox.Location = New System.Drawing.Point(8, 60)
        Me.importObjectsGroupBox.Name = "importObjectsGroupBox"
        Me.importObjectsGroupBox.Size = New System.Drawing.Size(490, 86)
        Me.importObjectsGroupBox.TabIndex = 9
        Me.importObjectsGroupBox.TabStop = False
        Me.importObjectsGroupBox.Tag = "29621"
        Me.importObjectsGroupBox.Text = "Import O&bject"
        '
        'indoorUnitFileNameLabel
        '
        Me.indoorUnitFileNameLabel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.indoorUnitFileNameLabel.Location = New System.Drawing.Point(245, 63)
        Me.indoorUnitFileNameLabel.Name = "indoorUnitFileNameLabel"
        Me.indoorUnitFileNameLabel.Size = New System.Drawing.Size(239, 12)
        Me.indoorUnitFileNameLabel.TabIndex = 7
        Me.indoorUnitFileNameLabel.Tag = ""
        Me.indoorUnitFileNameLabel.Text = "*"
        '
        'outdoorUnitFileNameLabel
        '
        Me.outdoorUnitFileNameLabel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.outdoorUnitFileNameLabel.Location = New System.Drawing.Point(245, 41)
        Me.outdoorUnitFileNameLabel.Name = "outdoorUnitFileNameLabel"
        Me.outdoorUnitFileNameLabel.Size = New System.Drawing.Size(239, 12)
        Me.outdoorUnitFileNameLabel.TabIndex = 6
        Me.outdoorUnitFileNameLabel.Tag = ""
        Me.outdoorUnitFileNameLabel.Text = "*"
        '
        'systemFileNameLabel
        '
        Me.systemFileNameLabel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.systemFileNameLabel.Location = New System.Drawing.Point(245, 19)
        Me.systemFileNameLabel.Name = "systemFileNameLabel"
        Me.systemFileNameLabel.Size = New System.Drawing.Size(239, 12)
        Me.systemFileNameLabel.TabIndex = 5
        Me.systemFileNameLabel.Tag = ""
        Me.systemFileNameLabel.Text = "*"
        '
        'fileNameLabel
        '
        Me.fileNameLabel.AutoSize = True
        Me.fileNameLabel.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.fileNameLabel.Location = New System.Drawing.Point(245, 0)
        Me.fileNameLabel.Name = "fileNameLabel"
        Me.fileNameLabel.Size = New System.Drawing.Size(51, 12)
        Me.fileNameLabel.TabIndex = 4
        Me.fileNameLabel.Tag = "29660"
        Me.fileNameLabel.Text = "Filename"
        '
        'indoorUnitCheckBox
        '
        Me.indoorUnitCheckBox.AutoSize = True
        Me.indoorUnitCheckBox.Location = New System.Drawing.Point(6, 62)
        Me.indoorUnitCheckBox.Name = "indoorUnitCheckBox"
        Me.indoorUnitCheckBox.Size = New System.Drawing.Size(80, 16)
        Me.indoorUnitCheckBox.TabIndex = 2
        Me.indoorUnitCheckBox.Tag = "29542"
        Me.indoorUnitCheckBox.Text = "&Indoor Unit"
        Me.indoorUnitCheckBox.UseVisualStyleBackColor = True
        '
        'outdoorUnitCheckBox
        '
        Me.outdoorUnitCheckBox.AutoSize = True
        Me.outdoorUnitCheckBox.Location = New System.Drawing.Point(6, 40)
        Me.outdoorUnitCheckBox.Name = "outdoorUnitCheckBox"
        Me.outdoorUnitCheckBox.Size = New System.Drawing.Size(89, 16)
        Me.outdoorUnitCheckBox.TabIndex = 1
        Me.outdoorUnitCheckBox.Tag = "29541"
        Me.outdoorUnitCheckBox.Text = "&Outdoor Unit"
        Me.outdoorUnitCheckBox.UseVisualStyleBackColor = True
        '
        'systemCheckBox
        '
        Me.systemCheckBox.AutoSize = True
        Me.systemCheckBox.Location = New System.Drawing.Point(6, 18)
        Me.systemCheckBox.Name = "systemCheckBox"
        Me.systemCheckBox.Size = New System.Drawing.Size(62, 16)
        Me.systemCheckBox.TabIndex = 0
        Me.systemCheckBox.Tag = "29540"
        Me.systemCheckBox.Text = "&System"
        Me.systemCheckBox.UseVisualStyleBackColor = True
        '
        'selectAllButton
        '
        Me.selectAllButton.Location = New System.Drawing.Point(8, 156)
        Me.selectAllButton.Name = "selectAllButton"
        Me.selectAllButton.Size = New System.Drawing.Size(89, 21)
        Me.selectAllButton.TabIndex = 9
        Me.selectAllButton.Tag = "29521"
        Me.selectAllButton.Text = "Select &All"
        Me.selectAllButton.UseVisualStyleBackColor = True
        '
        'importLocationGroupBox
        '
        Me.importLocationGroupBox.Controls.Add(Me.importLocationRefButton)
        Me.importLocationGroupBox.Controls.Add(Me.importLocationTextBox)
        Me.importLocationGroupBox.Location = New System.Drawing.Point(8, 4)
        Me.importLocationGroupBox.Name = "importLocationGroupBox"
        Me.importLocationGroupBox.Size = New System.Drawing.Size(490, 50)
        Me.importLocationGroupBox.TabIndex = 8
        Me.importLocationGroupBox.TabStop = False
        Me.importLocationGroupBox.Tag = "29620"
        Me.importLocationGroupBox.Text = "Import &Location"
        '
        'importLocationRefButton
        '
        Me.importLocationRefButton.Location = New System.Drawing.Point(453, 18)
        Me.importLocationRefButton.Name = "importLocationRefButton"
        Me.importLocationRefButton.Size = New System.Drawing.Size(32, 21)
        Me.importLocationRefButton.TabIndex = 2
        Me.importLocationRefButton.Text = "..."
        Me.importLocationRefButton.UseVisualStyleBackColor = True
        '
        'importLocationTextBox
        '
        Me.importLocationTextBox.Location = New System.Drawing.Point(6, 19)
        Me.importLocationTextBox.Name = "importLocationTextBox"
        Me.importLocationTextBox.Size = New System.Drawing.Size(441, 19)
        Me.importLocationTextBox.TabIndex = 0
        '
        'TextImportDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(507, 186)
        Me.Controls.Add(Me.selectAllButton)
        Me.Controls.Add(Me.importObjectsGroupBox)
        Me.Controls.Add(Me.importLocationGroupBox)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TextImportDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "29500"
        Me.Text = "Text Import"
        Me.importObjectsGroupBox.ResumeLayout(False)
        Me.importObjectsGroupBox.PerformLayout()
        Me.importLocationGroupBox.ResumeLayout(False)
        Me.importLocationGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents importObjectsGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents selectAllButton As System.Windows.Forms.Button
    Friend WithEvents indoorUnitFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents outdoorUnitFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents systemFileNameLabel As System.Windows.Forms.Label
    Friend WithEvents fileNameLabel As System.Windows.Forms.Label
    Friend WithEvents indoorUnitCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents outdoorUnitCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents systemCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents importLocationGroupBox As System.Windows.Forms.GroupBox
    Private WithEvents importLocationRefButton As System.Windows.Forms.Button
    Friend WithEvents importLocationTextBox As System.Windows.Forms.TextBox

End Class
End Namespace
