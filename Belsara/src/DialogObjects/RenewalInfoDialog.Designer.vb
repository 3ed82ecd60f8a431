Namespace DialogObjects
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RenewalInfoDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RenewalInfoDialog))
        Me.DocPanel = New System.Windows.Forms.Panel
        Me.InfoLabel1 = New System.Windows.Forms.Label
        Me.MaterialGrid = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.NoShowCheckBox = New System.Windows.Forms.CheckBox
        Me.OKButton = New System.Windows.Forms.Button
        Me.DocPanel.SuspendLayout()
        CType(Me.MaterialGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DocPanel
        '
        Me.DocPanel.BackColor = System.Drawing.Color.White
        Me.DocPanel.Controls.Add(Me.InfoLabel1)
        Me.DocPanel.Controls.Add(Me.MaterialGrid)
        Me.DocPanel.Controls.Add(Me.NoShowCheckBox)
        Me.DocPanel.Controls.Add(Me.OKButton)
        Me.DocPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DocPanel.Location = New System.Drawing.Point(0, 0)
        Me.DocPanel.Name = "DocPanel"
        Me.DocPanel.Size = New System.Drawing.Size(585, 322)
        Me.DocPanel.TabIndex = 0
        '
        'InfoLabel1
        '
        Me.InfoLabel1.AutoSize = True
        Me.InfoLabel1.ForeColor = System.Drawing.Color.MediumBlue
        Me.InfoLabel1.Location = New System.Drawing.Point(11, 15)
        Me.InfoLabel1.Name = "InfoLabel1"
        Me.InfoLabel1.Size = New System.Drawing.Size(459, 216)
        Me.InfoLabel1.TabIndex = 4
        Me.InfoLabel1.Text = resources.GetString("InfoLabel1.Text")
        '
        'MaterialGrid
        '
        Me.MaterialGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.MaterialGrid.AllowEditing = False
        Me.MaterialGrid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
        Me.MaterialGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.MaterialGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.MaterialGrid.AutoGenerateColumns = False
        Me.MaterialGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.MaterialGrid.ColumnInfo = resources.GetString("MaterialGrid.ColumnInfo")
        Me.MaterialGrid.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.MaterialGrid.ForeColor = System.Drawing.Color.MediumBlue
        Me.MaterialGrid.HighLight = C1.Win.C1FlexGrid.HighLightEnum.Never
        Me.MaterialGrid.Location = New System.Drawing.Point(13, 239)
        Me.MaterialGrid.Name = "MaterialGrid"
        Me.MaterialGrid.Rows.Count = 3
        Me.MaterialGrid.Rows.DefaultSize = 18
        Me.MaterialGrid.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.MaterialGrid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
        Me.MaterialGrid.ShowSortPosition = C1.Win.C1FlexGrid.ShowSortPositionEnum.None
        Me.MaterialGrid.Size = New System.Drawing.Size(560, 55)
        Me.MaterialGrid.StyleInfo = resources.GetString("MaterialGrid.StyleInfo")
        Me.MaterialGrid.TabIndex = 3
        '
        'NoShowCheckBox
        '
        Me.NoShowCheckBox.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.NoShowCheckBox.AutoSize = True
        Me.NoShowCheckBox.ForeColor = System.Drawing.Color.MediumBlue
        Me.NoShowCheckBox.Location = New System.Drawing.Point(12, 297)
        Me.NoShowCheckBox.Name = "NoShowCheckBox"
        Me.NoShowCheckBox.Size = New System.Drawing.Size(209, 16)
        Me.NoShowCheckBox.TabIndex = 1
        Me.NoShowCheckBox.Text = "室外機設置時にこの画面を表示しない"
        Me.NoShowCheckBox.UseVisualStyleBackColor = True
        '
        'OKButton
        '
        Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OKButton.Location = New System.Drawing.Point(503, 10)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(70, 23)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "OK"
        Me.OKButton.UseVisualStyleBackColor = True
        '
        'RenewalInfoDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(585, 322)
        Me.Controls.Add(Me.DocPanel)
        Me.Name = "RenewalInfoDialog"
        Me.ShowIcon = False
        Me.Text = "既設配管を利用するための基本事項"
        Me.DocPanel.ResumeLayout(False)
        Me.DocPanel.PerformLayout()
        CType(Me.MaterialGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DocPanel As System.Windows.Forms.Panel
    Friend WithEvents NoShowCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents MaterialGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents InfoLabel1 As System.Windows.Forms.Label
End Class
End Namespace
