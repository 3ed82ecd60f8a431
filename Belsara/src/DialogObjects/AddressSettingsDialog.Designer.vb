Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddressSettingsDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AddressSettingsDialog))
        Me.addressFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cancel_Button = New System.Windows.Forms.Button()
        Me.autoSettingsButton = New System.Windows.Forms.Button()
        Me.okButton = New System.Windows.Forms.Button()
        Me.zoneNoCorrectionsButton = New System.Windows.Forms.Button()
        Me.infomationLabel = New System.Windows.Forms.Label()
        CType(Me.addressFlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'addressFlexGrid
        '
        Me.addressFlexGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.addressFlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.addressFlexGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.addressFlexGrid.AutoClipboard = True
        Me.addressFlexGrid.AutoResize = False
        Me.addressFlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.addressFlexGrid.ColumnInfo = resources.GetString("addressFlexGrid.ColumnInfo")
        Me.addressFlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.addressFlexGrid.Location = New System.Drawing.Point(6, 6)
        Me.addressFlexGrid.Name = "addressFlexGrid"
        Me.addressFlexGrid.Rows.Count = 8
        Me.addressFlexGrid.Rows.DefaultSize = 16
        Me.addressFlexGrid.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me.addressFlexGrid.Size = New System.Drawing.Size(653, 147)
        Me.addressFlexGrid.StyleInfo = resources.GetString("addressFlexGrid.StyleInfo")
        Me.addressFlexGrid.TabIndex = 12
        '
        'cancel_Button
        '
        Me.cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cancel_Button.Location = New System.Drawing.Point(589, 161)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(70, 22)
        Me.cancel_Button.TabIndex = 13
        Me.cancel_Button.Tag = "19523"
        Me.cancel_Button.Text = "Cancel"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'autoSettingsButton
        '
        Me.autoSettingsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.autoSettingsButton.Location = New System.Drawing.Point(408, 161)
        Me.autoSettingsButton.Name = "autoSettingsButton"
        Me.autoSettingsButton.Size = New System.Drawing.Size(90, 22)
        Me.autoSettingsButton.TabIndex = 14
        Me.autoSettingsButton.Tag = "19521"
        Me.autoSettingsButton.Text = "&Auto Settings"
        Me.autoSettingsButton.UseVisualStyleBackColor = True
        '
        'okButton
        '
        Me.okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.okButton.Location = New System.Drawing.Point(513, 161)
        Me.okButton.Name = "okButton"
        Me.okButton.Size = New System.Drawing.Size(70, 22)
        Me.okButton.TabIndex = 15
        Me.okButton.Tag = "19522"
        Me.okButton.Text = "OK"
        Me.okButton.UseVisualStyleBackColor = True
        '
        'zoneNoCorrectionsButton
        '
        Me.zoneNoCorrectionsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.zoneNoCorrectionsButton.Location = New System.Drawing.Point(261, 161)
        Me.zoneNoCorrectionsButton.Name = "zoneNoCorrectionsButton"
        Me.zoneNoCorrectionsButton.Size = New System.Drawing.Size(141, 22)
        Me.zoneNoCorrectionsButton.TabIndex = 16
        Me.zoneNoCorrectionsButton.Tag = "19520"
        Me.zoneNoCorrectionsButton.Text = "&Zone No. Corrections..."
        Me.zoneNoCorrectionsButton.UseVisualStyleBackColor = True
        '
        'infomationLabel
        '
        Me.infomationLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.infomationLabel.AutoSize = True
        Me.infomationLabel.Location = New System.Drawing.Point(4, 166)
        Me.infomationLabel.Name = "infomationLabel"
        Me.infomationLabel.Size = New System.Drawing.Size(11, 12)
        Me.infomationLabel.TabIndex = 17
        Me.infomationLabel.Text = "*"
        '
        'AddressSettingsDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(666, 190)
        Me.Controls.Add(Me.infomationLabel)
        Me.Controls.Add(Me.zoneNoCorrectionsButton)
        Me.Controls.Add(Me.okButton)
        Me.Controls.Add(Me.autoSettingsButton)
        Me.Controls.Add(Me.cancel_Button)
        Me.Controls.Add(Me.addressFlexGrid)
        Me.MinimizeBox = False
        Me.Name = "AddressSettingsDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Controller Address Settings Dialog"
        CType(Me.addressFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents addressFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents autoSettingsButton As System.Windows.Forms.Button
    Friend WithEvents okButton As System.Windows.Forms.Button
    Friend WithEvents zoneNoCorrectionsButton As System.Windows.Forms.Button
    Friend WithEvents infomationLabel As System.Windows.Forms.Label


End Class
End Namespace
