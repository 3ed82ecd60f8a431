Namespace DialogObjects
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class tableEditDialog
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
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tableEditDialog))
            Me.systemTabControl = New System.Windows.Forms.TabControl()
            Me.outdoorUnitTabPage = New System.Windows.Forms.TabPage()
            Me.outdoorUnitC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.indoorUnitTabPage = New System.Windows.Forms.TabPage()
            Me.indoorUnitC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.okButton = New System.Windows.Forms.Button()
            Me.tableEditSplitContainer = New System.Windows.Forms.SplitContainer()
            Me.systemC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
            Me.cancel_Button = New System.Windows.Forms.Button()
            Me._infoLabel = New System.Windows.Forms.Label()
            Me.systemTabControl.SuspendLayout()
            Me.outdoorUnitTabPage.SuspendLayout()
            CType(Me.outdoorUnitC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.indoorUnitTabPage.SuspendLayout()
            CType(Me.indoorUnitC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.tableEditSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.tableEditSplitContainer.Panel1.SuspendLayout()
            Me.tableEditSplitContainer.Panel2.SuspendLayout()
            Me.tableEditSplitContainer.SuspendLayout()
            CType(Me.systemC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'systemTabControl
            '
            Me.systemTabControl.Controls.Add(Me.outdoorUnitTabPage)
            Me.systemTabControl.Controls.Add(Me.indoorUnitTabPage)
            Me.systemTabControl.Dock = System.Windows.Forms.DockStyle.Fill
            Me.systemTabControl.Location = New System.Drawing.Point(0, 0)
            Me.systemTabControl.Name = "systemTabControl"
            Me.systemTabControl.SelectedIndex = 0
            Me.systemTabControl.Size = New System.Drawing.Size(720, 196)
            Me.systemTabControl.TabIndex = 0
            Me.systemTabControl.Tag = ""
            '
            'outdoorUnitTabPage
            '
            Me.outdoorUnitTabPage.Controls.Add(Me.outdoorUnitC1FlexGrid)
            Me.outdoorUnitTabPage.Location = New System.Drawing.Point(4, 22)
            Me.outdoorUnitTabPage.Name = "outdoorUnitTabPage"
            Me.outdoorUnitTabPage.Padding = New System.Windows.Forms.Padding(3)
            Me.outdoorUnitTabPage.Size = New System.Drawing.Size(712, 170)
            Me.outdoorUnitTabPage.TabIndex = 1
            Me.outdoorUnitTabPage.Tag = "13201"
            Me.outdoorUnitTabPage.Text = "Outdoor unit"
            Me.outdoorUnitTabPage.UseVisualStyleBackColor = True
            '
            'outdoorUnitC1FlexGrid
            '
            Me.outdoorUnitC1FlexGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
            Me.outdoorUnitC1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
            Me.outdoorUnitC1FlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
            Me.outdoorUnitC1FlexGrid.ColumnInfo = resources.GetString("outdoorUnitC1FlexGrid.ColumnInfo")
            Me.outdoorUnitC1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.outdoorUnitC1FlexGrid.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
            Me.outdoorUnitC1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
            Me.outdoorUnitC1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
            Me.outdoorUnitC1FlexGrid.Location = New System.Drawing.Point(3, 3)
            Me.outdoorUnitC1FlexGrid.Name = "outdoorUnitC1FlexGrid"
            Me.outdoorUnitC1FlexGrid.Rows.Count = 10
            Me.outdoorUnitC1FlexGrid.Rows.DefaultSize = 16
            Me.outdoorUnitC1FlexGrid.Size = New System.Drawing.Size(706, 164)
            Me.outdoorUnitC1FlexGrid.StyleInfo = resources.GetString("outdoorUnitC1FlexGrid.StyleInfo")
            Me.outdoorUnitC1FlexGrid.TabIndex = 0
            '
            'indoorUnitTabPage
            '
            Me.indoorUnitTabPage.Controls.Add(Me.indoorUnitC1FlexGrid)
            Me.indoorUnitTabPage.Location = New System.Drawing.Point(4, 22)
            Me.indoorUnitTabPage.Name = "indoorUnitTabPage"
            Me.indoorUnitTabPage.Padding = New System.Windows.Forms.Padding(3)
            Me.indoorUnitTabPage.Size = New System.Drawing.Size(712, 170)
            Me.indoorUnitTabPage.TabIndex = 2
            Me.indoorUnitTabPage.Tag = "13202"
            Me.indoorUnitTabPage.Text = "Indoor unit"
            Me.indoorUnitTabPage.UseVisualStyleBackColor = True
            '
            'indoorUnitC1FlexGrid
            '
            Me.indoorUnitC1FlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
            Me.indoorUnitC1FlexGrid.ColumnInfo = resources.GetString("indoorUnitC1FlexGrid.ColumnInfo")
            Me.indoorUnitC1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.indoorUnitC1FlexGrid.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
            Me.indoorUnitC1FlexGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
            Me.indoorUnitC1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
            Me.indoorUnitC1FlexGrid.Location = New System.Drawing.Point(3, 3)
            Me.indoorUnitC1FlexGrid.Name = "indoorUnitC1FlexGrid"
            Me.indoorUnitC1FlexGrid.Rows.Count = 10
            Me.indoorUnitC1FlexGrid.Rows.DefaultSize = 16
            Me.indoorUnitC1FlexGrid.Size = New System.Drawing.Size(706, 164)
            Me.indoorUnitC1FlexGrid.StyleInfo = resources.GetString("indoorUnitC1FlexGrid.StyleInfo")
            Me.indoorUnitC1FlexGrid.TabIndex = 0
            '
            'okButton
            '
            Me.okButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.okButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
            Me.okButton.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.okButton.Location = New System.Drawing.Point(570, 387)
            Me.okButton.Name = "okButton"
            Me.okButton.Size = New System.Drawing.Size(77, 23)
            Me.okButton.TabIndex = 2
            Me.okButton.Tag = "13020"
            Me.okButton.Text = "OK"
            Me.okButton.UseVisualStyleBackColor = True
            '
            'tableEditSplitContainer
            '
            Me.tableEditSplitContainer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                        Or System.Windows.Forms.AnchorStyles.Left) _
                        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.tableEditSplitContainer.BackColor = System.Drawing.SystemColors.Control
            Me.tableEditSplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            Me.tableEditSplitContainer.Location = New System.Drawing.Point(6, 7)
            Me.tableEditSplitContainer.Name = "tableEditSplitContainer"
            Me.tableEditSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
            '
            'tableEditSplitContainer.Panel1
            '
            Me.tableEditSplitContainer.Panel1.Controls.Add(Me.systemC1FlexGrid)
            '
            'tableEditSplitContainer.Panel2
            '
            Me.tableEditSplitContainer.Panel2.Controls.Add(Me.systemTabControl)
            Me.tableEditSplitContainer.Size = New System.Drawing.Size(724, 374)
            Me.tableEditSplitContainer.SplitterDistance = 172
            Me.tableEditSplitContainer.SplitterWidth = 2
            Me.tableEditSplitContainer.TabIndex = 4
            '
            'systemC1FlexGrid
            '
            Me.systemC1FlexGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
            Me.systemC1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
            Me.systemC1FlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.None
            Me.systemC1FlexGrid.ColumnInfo = resources.GetString("systemC1FlexGrid.ColumnInfo")
            Me.systemC1FlexGrid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.systemC1FlexGrid.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
            Me.systemC1FlexGrid.KeyActionEnter = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
            Me.systemC1FlexGrid.Location = New System.Drawing.Point(0, 0)
            Me.systemC1FlexGrid.Name = "systemC1FlexGrid"
            Me.systemC1FlexGrid.Rows.DefaultSize = 16
            Me.systemC1FlexGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Row
            Me.systemC1FlexGrid.Size = New System.Drawing.Size(720, 168)
            Me.systemC1FlexGrid.StyleInfo = resources.GetString("systemC1FlexGrid.StyleInfo")
            Me.systemC1FlexGrid.TabIndex = 0
            '
            'cancel_Button
            '
            Me.cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.cancel_Button.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
            Me.cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.cancel_Button.Location = New System.Drawing.Point(653, 387)
            Me.cancel_Button.Name = "cancel_Button"
            Me.cancel_Button.Size = New System.Drawing.Size(77, 23)
            Me.cancel_Button.TabIndex = 5
            Me.cancel_Button.Tag = "13021"
            Me.cancel_Button.Text = "Cancel"
            Me.cancel_Button.UseVisualStyleBackColor = True
            '
            '_infoLabel
            '
            Me._infoLabel.AutoSize = True
            Me._infoLabel.ForeColor = System.Drawing.Color.Red
            Me._infoLabel.Location = New System.Drawing.Point(10, 392)
            Me._infoLabel.Name = "_infoLabel"
            Me._infoLabel.Size = New System.Drawing.Size(38, 12)
            Me._infoLabel.TabIndex = 6
            Me._infoLabel.Text = "Label1"
            '
            'tableEditDialog
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(736, 415)
            Me.Controls.Add(Me._infoLabel)
            Me.Controls.Add(Me.cancel_Button)
            Me.Controls.Add(Me.tableEditSplitContainer)
            Me.Controls.Add(Me.okButton)
            Me.MinimizeBox = False
            Me.Name = "tableEditDialog"
            Me.Padding = New System.Windows.Forms.Padding(4)
            Me.ShowIcon = False
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Tag = "13000"
            Me.Text = "Edit List"
            Me.systemTabControl.ResumeLayout(False)
            Me.outdoorUnitTabPage.ResumeLayout(False)
            CType(Me.outdoorUnitC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
            Me.indoorUnitTabPage.ResumeLayout(False)
            CType(Me.indoorUnitC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
            Me.tableEditSplitContainer.Panel1.ResumeLayout(False)
            Me.tableEditSplitContainer.Panel2.ResumeLayout(False)
            CType(Me.tableEditSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
            Me.tableEditSplitContainer.ResumeLayout(False)
            CType(Me.systemC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents systemTabControl As System.Windows.Forms.TabControl
        Friend WithEvents outdoorUnitTabPage As System.Windows.Forms.TabPage
        Friend WithEvents indoorUnitTabPage As System.Windows.Forms.TabPage
        Friend WithEvents outdoorUnitC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents indoorUnitC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents okButton As System.Windows.Forms.Button
        Friend WithEvents tableEditSplitContainer As System.Windows.Forms.SplitContainer
        Friend WithEvents systemC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
        Friend WithEvents cancel_Button As System.Windows.Forms.Button
        Friend WithEvents _infoLabel As System.Windows.Forms.Label
    End Class
End Namespace
