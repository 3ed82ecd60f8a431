Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OutdoorUnitAddressSettings
    Inherits DialogBase

    'Form は Dispose をオーバーライドして、コンポーネントの一覧をクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OutdoorUnitAddressSettings))
        Me.addressFlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.defaultSettingsButton = New System.Windows.Forms.Button()
        Me.cancel_Button = New System.Windows.Forms.Button()
        Me.ok_Button = New System.Windows.Forms.Button()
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
        Me.addressFlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.addressFlexGrid.ColumnInfo = resources.GetString("addressFlexGrid.ColumnInfo")
        Me.addressFlexGrid.Location = New System.Drawing.Point(8, 8)
        Me.addressFlexGrid.Name = "addressFlexGrid"
        Me.addressFlexGrid.Rows.Count = 12
        Me.addressFlexGrid.Rows.DefaultSize = 16
        Me.addressFlexGrid.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.addressFlexGrid.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.DelayedScroll
        Me.addressFlexGrid.Size = New System.Drawing.Size(573, 98)
        Me.addressFlexGrid.StyleInfo = resources.GetString("addressFlexGrid.StyleInfo")
        Me.addressFlexGrid.TabIndex = 11
        '
        'defaultSettingsButton
        '
        Me.defaultSettingsButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.defaultSettingsButton.Location = New System.Drawing.Point(306, 116)
        Me.defaultSettingsButton.Name = "defaultSettingsButton"
        Me.defaultSettingsButton.Size = New System.Drawing.Size(102, 22)
        Me.defaultSettingsButton.TabIndex = 13
        Me.defaultSettingsButton.Tag = "18521"
        Me.defaultSettingsButton.Text = "&Default Settings"
        Me.defaultSettingsButton.UseVisualStyleBackColor = True
        '
        'cancel_Button
        '
        Me.cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cancel_Button.Location = New System.Drawing.Point(506, 116)
        Me.cancel_Button.Name = "cancel_Button"
        Me.cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.cancel_Button.TabIndex = 15
        Me.cancel_Button.Tag = "10521"
        Me.cancel_Button.Text = "Cancel"
        Me.cancel_Button.UseVisualStyleBackColor = True
        '
        'ok_Button
        '
        Me.ok_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ok_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ok_Button.Location = New System.Drawing.Point(425, 116)
        Me.ok_Button.Name = "ok_Button"
        Me.ok_Button.Size = New System.Drawing.Size(75, 23)
        Me.ok_Button.TabIndex = 14
        Me.ok_Button.Tag = "10520"
        Me.ok_Button.Text = "OK"
        Me.ok_Button.UseVisualStyleBackColor = True
        '
        'OutdoorUnitAddressSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(589, 147)
        Me.Controls.Add(Me.cancel_Button)
        Me.Controls.Add(Me.ok_Button)
        Me.Controls.Add(Me.defaultSettingsButton)
        Me.Controls.Add(Me.addressFlexGrid)
        Me.MinimizeBox = False
        Me.Name = "OutdoorUnitAddressSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "18500"
        Me.Text = "OutdoorUnitAddressSettings"
        CType(Me.addressFlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents addressFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents defaultSettingsButton As System.Windows.Forms.Button
    Friend WithEvents cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ok_Button As System.Windows.Forms.Button
End Class
End Namespace
