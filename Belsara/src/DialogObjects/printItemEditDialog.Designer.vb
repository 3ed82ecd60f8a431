Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class printItemEditDialog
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
        Me.components = New System.ComponentModel.Container
        Me.containerPanel = New System.Windows.Forms.Panel
        Me.itemGraphSplitContainer = New System.Windows.Forms.SplitContainer
        Me.printItemTreeView = New System.Windows.Forms.TreeView
        Me.toolBoxLabel = New System.Windows.Forms.Label
        Me.graphSystemSplitContainer = New System.Windows.Forms.SplitContainer
        Me.sdoPictureBox = New System.Windows.Forms.PictureBox
        Me.systemTreeView = New System.Windows.Forms.TreeView
        Me.Label2 = New System.Windows.Forms.Label
        Me.closeButton = New System.Windows.Forms.Button
        Me.workImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.newItemToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.removeItemToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.sizeToolStripComboBox = New System.Windows.Forms.ToolStripComboBox
        Me.propertyToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.movePrevToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.moveNextToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.zoomToolStripLabel = New System.Windows.Forms.ToolStripLabel
        Me.zoomToolStripComboBox = New System.Windows.Forms.ToolStripComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.popupContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.popupDeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.containerPanel.SuspendLayout()
        Me.itemGraphSplitContainer.Panel1.SuspendLayout()
        Me.itemGraphSplitContainer.Panel2.SuspendLayout()
        Me.itemGraphSplitContainer.SuspendLayout()
        Me.graphSystemSplitContainer.Panel1.SuspendLayout()
        Me.graphSystemSplitContainer.Panel2.SuspendLayout()
        Me.graphSystemSplitContainer.SuspendLayout()
        CType(Me.sdoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.popupContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'containerPanel
        '
        Me.containerPanel.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.containerPanel.Controls.Add(Me.itemGraphSplitContainer)
        Me.containerPanel.Location = New System.Drawing.Point(0, 25)
        Me.containerPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.containerPanel.Name = "containerPanel"
        Me.containerPanel.Size = New System.Drawing.Size(747, 444)
        Me.containerPanel.TabIndex = 0
        '
        'itemGraphSplitContainer
        '
        Me.itemGraphSplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.itemGraphSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.itemGraphSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.itemGraphSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.itemGraphSplitContainer.Name = "itemGraphSplitContainer"
        '
        'itemGraphSplitContainer.Panel1
        '
        Me.itemGraphSplitContainer.Panel1.Controls.Add(Me.printItemTreeView)
        Me.itemGraphSplitContainer.Panel1.Controls.Add(Me.toolBoxLabel)
        '
        'itemGraphSplitContainer.Panel2
        '
        Me.itemGraphSplitContainer.Panel2.Controls.Add(Me.graphSystemSplitContainer)
        Me.itemGraphSplitContainer.Size = New System.Drawing.Size(747, 444)
        Me.itemGraphSplitContainer.SplitterDistance = 139
        Me.itemGraphSplitContainer.TabIndex = 1
        '
        'printItemTreeView
        '
        Me.printItemTreeView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.printItemTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.printItemTreeView.HideSelection = False
        Me.printItemTreeView.Indent = 14
        Me.printItemTreeView.Location = New System.Drawing.Point(0, 15)
        Me.printItemTreeView.Name = "printItemTreeView"
        Me.printItemTreeView.ShowPlusMinus = False
        Me.printItemTreeView.ShowRootLines = False
        Me.printItemTreeView.Size = New System.Drawing.Size(135, 425)
        Me.printItemTreeView.TabIndex = 3
        '
        'toolBoxLabel
        '
        Me.toolBoxLabel.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.toolBoxLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolBoxLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.toolBoxLabel.Location = New System.Drawing.Point(0, 0)
        Me.toolBoxLabel.Name = "toolBoxLabel"
        Me.toolBoxLabel.Size = New System.Drawing.Size(135, 15)
        Me.toolBoxLabel.TabIndex = 2
        Me.toolBoxLabel.Tag = "70661"
        Me.toolBoxLabel.Text = "Print Item"
        Me.toolBoxLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'graphSystemSplitContainer
        '
        Me.graphSystemSplitContainer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.graphSystemSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.graphSystemSplitContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel2
        Me.graphSystemSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.graphSystemSplitContainer.Name = "graphSystemSplitContainer"
        '
        'graphSystemSplitContainer.Panel1
        '
        Me.graphSystemSplitContainer.Panel1.Controls.Add(Me.sdoPictureBox)
        '
        'graphSystemSplitContainer.Panel2
        '
        Me.graphSystemSplitContainer.Panel2.Controls.Add(Me.systemTreeView)
        Me.graphSystemSplitContainer.Panel2.Controls.Add(Me.Label2)
        Me.graphSystemSplitContainer.Size = New System.Drawing.Size(604, 444)
        Me.graphSystemSplitContainer.SplitterDistance = 448
        Me.graphSystemSplitContainer.TabIndex = 0
        '
        'sdoPictureBox
        '
        Me.sdoPictureBox.BackColor = System.Drawing.SystemColors.Info
        Me.sdoPictureBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sdoPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.sdoPictureBox.Name = "sdoPictureBox"
        Me.sdoPictureBox.Size = New System.Drawing.Size(444, 440)
        Me.sdoPictureBox.TabIndex = 0
        Me.sdoPictureBox.TabStop = False
        '
        'systemTreeView
        '
        Me.systemTreeView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.systemTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.systemTreeView.HideSelection = False
        Me.systemTreeView.Indent = 14
        Me.systemTreeView.Location = New System.Drawing.Point(0, 15)
        Me.systemTreeView.Name = "systemTreeView"
        Me.systemTreeView.ShowPlusMinus = False
        Me.systemTreeView.ShowRootLines = False
        Me.systemTreeView.Size = New System.Drawing.Size(148, 425)
        Me.systemTreeView.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(148, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Tag = "70662"
        Me.Label2.Text = "System Diagram"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'closeButton
        '
        Me.closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.closeButton.Location = New System.Drawing.Point(666, 475)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(75, 23)
        Me.closeButton.TabIndex = 7
        Me.closeButton.Tag = "10520"
        Me.closeButton.Text = "xxx"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'workImageList
        '
        Me.workImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.workImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.workImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.newItemToolStripButton, Me.removeItemToolStripButton, Me.ToolStripSeparator1, Me.ToolStripLabel1, Me.sizeToolStripComboBox, Me.propertyToolStripButton, Me.ToolStripSeparator3, Me.movePrevToolStripButton, Me.moveNextToolStripButton, Me.ToolStripSeparator2, Me.zoomToolStripLabel, Me.zoomToolStripComboBox})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(747, 26)
        Me.ToolStrip1.TabIndex = 9
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'newItemToolStripButton
        '
        Me.newItemToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.newItemToolStripButton.Image = Global.Belsara.Properties.Resources.NewDocument
        Me.newItemToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.newItemToolStripButton.Name = "newItemToolStripButton"
        Me.newItemToolStripButton.Size = New System.Drawing.Size(23, 23)
        Me.newItemToolStripButton.Text = "ToolStripButton1"
        Me.newItemToolStripButton.ToolTipText = "70720"
        '
        'removeItemToolStripButton
        '
        Me.removeItemToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.removeItemToolStripButton.Image = Global.Belsara.Properties.Resources.DeleteRed
        Me.removeItemToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.removeItemToolStripButton.Name = "removeItemToolStripButton"
        Me.removeItemToolStripButton.Size = New System.Drawing.Size(23, 23)
        Me.removeItemToolStripButton.Text = "ToolStripButton2"
        Me.removeItemToolStripButton.ToolTipText = "70721"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 26)
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(37, 23)
        Me.ToolStripLabel1.Tag = "70726"
        Me.ToolStripLabel1.Text = "Size:"
        '
        'sizeToolStripComboBox
        '
        Me.sizeToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.sizeToolStripComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.sizeToolStripComboBox.Name = "sizeToolStripComboBox"
        Me.sizeToolStripComboBox.Size = New System.Drawing.Size(75, 26)
        '
        'propertyToolStripButton
        '
        Me.propertyToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.propertyToolStripButton.Image = Global.Belsara.Properties.Resources.Properties
        Me.propertyToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.propertyToolStripButton.Name = "propertyToolStripButton"
        Me.propertyToolStripButton.Size = New System.Drawing.Size(23, 23)
        Me.propertyToolStripButton.Text = "ToolStripButton1"
        Me.propertyToolStripButton.ToolTipText = "70722"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 26)
        Me.ToolStripSeparator3.Visible = False
        '
        'movePrevToolStripButton
        '
        Me.movePrevToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.movePrevToolStripButton.Image = Global.Belsara.Properties.Resources.MoveUp
        Me.movePrevToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.movePrevToolStripButton.Name = "movePrevToolStripButton"
        Me.movePrevToolStripButton.Size = New System.Drawing.Size(23, 23)
        Me.movePrevToolStripButton.Text = "ToolStripButton3"
        Me.movePrevToolStripButton.ToolTipText = "70723"
        Me.movePrevToolStripButton.Visible = False
        '
        'moveNextToolStripButton
        '
        Me.moveNextToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.moveNextToolStripButton.Image = Global.Belsara.Properties.Resources.MoveDown
        Me.moveNextToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.moveNextToolStripButton.Name = "moveNextToolStripButton"
        Me.moveNextToolStripButton.Size = New System.Drawing.Size(23, 23)
        Me.moveNextToolStripButton.Text = "ToolStripButton4"
        Me.moveNextToolStripButton.ToolTipText = "70724"
        Me.moveNextToolStripButton.Visible = False
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 26)
        '
        'zoomToolStripLabel
        '
        Me.zoomToolStripLabel.Name = "zoomToolStripLabel"
        Me.zoomToolStripLabel.Size = New System.Drawing.Size(47, 23)
        Me.zoomToolStripLabel.Tag = "70725"
        Me.zoomToolStripLabel.Text = "Zoom:"
        '
        'zoomToolStripComboBox
        '
        Me.zoomToolStripComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.zoomToolStripComboBox.Name = "zoomToolStripComboBox"
        Me.zoomToolStripComboBox.Size = New System.Drawing.Size(75, 26)
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 480)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(23, 12)
        Me.Label1.TabIndex = 10
        Me.Label1.Tag = "70660"
        Me.Label1.Text = "xxx"
        '
        'popupContextMenuStrip
        '
        Me.popupContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.popupDeleteMenuItem})
        Me.popupContextMenuStrip.Name = "popupContextMenuStrip"
        Me.popupContextMenuStrip.Size = New System.Drawing.Size(120, 26)
        '
        'popupDeleteMenuItem
        '
        Me.popupDeleteMenuItem.Image = Global.Belsara.Properties.Resources.Delete
        Me.popupDeleteMenuItem.Name = "popupDeleteMenuItem"
        Me.popupDeleteMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.popupDeleteMenuItem.Text = "削除(&D)"
        '
        'printItemEditDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(747, 504)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.containerPanel)
        Me.Controls.Add(Me.closeButton)
        Me.MinimizeBox = False
        Me.Name = "printItemEditDialog"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Of System Diagram Print Item"
        Me.containerPanel.ResumeLayout(False)
        Me.itemGraphSplitContainer.Panel1.ResumeLayout(False)
        Me.itemGraphSplitContainer.Panel2.ResumeLayout(False)
        Me.itemGraphSplitContainer.ResumeLayout(False)
        Me.graphSystemSplitContainer.Panel1.ResumeLayout(False)
        Me.graphSystemSplitContainer.Panel2.ResumeLayout(False)
        Me.graphSystemSplitContainer.ResumeLayout(False)
        CType(Me.sdoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.popupContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents containerPanel As System.Windows.Forms.Panel
    Friend WithEvents itemGraphSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents graphSystemSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents sdoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents workImageList As System.Windows.Forms.ImageList
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents newItemToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents removeItemToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents movePrevToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents moveNextToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents zoomToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents zoomToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents popupContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents popupDeleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents propertyToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents printItemTreeView As System.Windows.Forms.TreeView
    Friend WithEvents toolBoxLabel As System.Windows.Forms.Label
    Friend WithEvents systemTreeView As System.Windows.Forms.TreeView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents sizeToolStripComboBox As System.Windows.Forms.ToolStripComboBox
End Class
End Namespace
