Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CustomPrintPreviewDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CustomPrintPreviewDialog))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.closeToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.zoomToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.printItemTitleToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.printItemToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.pageTitleToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.pageToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.previousToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.nextToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.printPreview = New System.Windows.Forms.PrintPreviewControl()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.CanOverflow = False
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.closeToolStripButton, Me.ToolStripLabel1, Me.zoomToolStripComboBox, Me.printItemTitleToolStripLabel, Me.printItemToolStripComboBox, Me.pageTitleToolStripLabel, Me.pageToolStripComboBox, Me.previousToolStripButton, Me.nextToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(759, 26)
        Me.ToolStrip1.TabIndex = 10
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'closeToolStripButton
        '
        Me.closeToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.closeToolStripButton.Name = "closeToolStripButton"
        Me.closeToolStripButton.Size = New System.Drawing.Size(51, 23)
        Me.closeToolStripButton.Tag = "14220"
        Me.closeToolStripButton.Text = " Close "
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(51, 23)
        Me.ToolStripLabel1.Tag = "14221"
        Me.ToolStripLabel1.Text = " Zoom:"
        '
        'zoomToolStripComboBox
        '
        Me.zoomToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.zoomToolStripComboBox.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.zoomToolStripComboBox.Items.AddRange(New Object() {"500%", "200%", "150%", "100%", "50%", "All"})
        Me.zoomToolStripComboBox.Name = "zoomToolStripComboBox"
        Me.zoomToolStripComboBox.Size = New System.Drawing.Size(75, 26)
        '
        'printItemTitleToolStripLabel
        '
        Me.printItemTitleToolStripLabel.Name = "printItemTitleToolStripLabel"
        Me.printItemTitleToolStripLabel.Size = New System.Drawing.Size(116, 23)
        Me.printItemTitleToolStripLabel.Tag = "14222"
        Me.printItemTitleToolStripLabel.Text = " Print Item Name:"
        '
        'printItemToolStripComboBox
        '
        Me.printItemToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.printItemToolStripComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.printItemToolStripComboBox.MaxDropDownItems = 20
        Me.printItemToolStripComboBox.Name = "printItemToolStripComboBox"
        Me.printItemToolStripComboBox.Size = New System.Drawing.Size(300, 26)
        '
        'pageTitleToolStripLabel
        '
        Me.pageTitleToolStripLabel.Name = "pageTitleToolStripLabel"
        Me.pageTitleToolStripLabel.Size = New System.Drawing.Size(45, 23)
        Me.pageTitleToolStripLabel.Tag = "56002"
        Me.pageTitleToolStripLabel.Text = " Page:"
        '
        'pageToolStripComboBox
        '
        Me.pageToolStripComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pageToolStripComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.pageToolStripComboBox.Name = "pageToolStripComboBox"
        Me.pageToolStripComboBox.Size = New System.Drawing.Size(75, 26)
        '
        'previousToolStripButton
        '
        Me.previousToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.previousToolStripButton.Image = Global.Belsara.Properties.Resources.NavBack
        Me.previousToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.previousToolStripButton.Name = "previousToolStripButton"
        Me.previousToolStripButton.Size = New System.Drawing.Size(23, 23)
        Me.previousToolStripButton.Text = "ToolStripButton1"
        Me.previousToolStripButton.ToolTipText = "Previous Page"
        '
        'nextToolStripButton
        '
        Me.nextToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.nextToolStripButton.Image = Global.Belsara.Properties.Resources.NavForward
        Me.nextToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.nextToolStripButton.Name = "nextToolStripButton"
        Me.nextToolStripButton.Size = New System.Drawing.Size(23, 23)
        Me.nextToolStripButton.Text = "ToolStripButton2"
        Me.nextToolStripButton.ToolTipText = "Next Page"
        '
        'printPreview
        '
        Me.printPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.printPreview.Location = New System.Drawing.Point(0, 26)
        Me.printPreview.Name = "printPreview"
        Me.printPreview.Size = New System.Drawing.Size(759, 461)
        Me.printPreview.TabIndex = 11
        Me.printPreview.UseAntiAlias = True
        '
        'CustomPrintPreviewDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(759, 487)
        Me.Controls.Add(Me.printPreview)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "CustomPrintPreviewDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "14000"
        Me.Text = "Print Preview Dialog"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
Friend WithEvents printItemTitleToolStripLabel As System.Windows.Forms.ToolStripLabel
 Friend WithEvents printItemToolStripComboBox As System.Windows.Forms.ToolStripComboBox
Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
 Friend WithEvents zoomToolStripComboBox As System.Windows.Forms.ToolStripComboBox
Friend WithEvents printPreview As System.Windows.Forms.PrintPreviewControl
 Friend WithEvents closeToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents pageTitleToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents pageToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents previousToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents nextToolStripButton As System.Windows.Forms.ToolStripButton
End Class
End Namespace
