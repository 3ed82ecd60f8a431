Option Explicit On
Option Strict On

Imports Talvato.CalculationObjects
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Namespace DialogObjects
Partial Friend Class actualCapacity_Dialog
    Inherits Belsara.DialogObjects.DialogBase

#Region "フィールド用変数宣言"
    Private _systemIndex As Integer = -1
    Private _outdoorIndex As Integer = -1
    Private _indoorIndex As Integer = -1
    Private _systemWR As Integer
    Private _outdoorWR As Integer
    Private _indoorWR As Integer
    ''' <summary>
    ''' Starts False, so it reads True only once SetAtypeHeader has run to its end at least one
    ''' time.
    ''' </summary>
    Private _headerInitialized As Boolean = False

#End Region

#Region "AtypeH"

#Region "SpreadHeader改造"
    ''' <summary>
    ''' Main working range of both grid builders: a header cell over rows 0 to 2 or 0 to 3, or, in
    ''' the system body, either the cooling cell in row 3 or a single cell merged over rows 3 and 4.
    ''' </summary>
    Private _item As C1.Win.C1FlexGrid.CellRange
    ''' <summary>
    ''' Second working range. In the system body it is the heating cell in row 4. In the capacity
    ''' header it is the group caption over rows 0 to 1, which keeps its value across the remaining
    ''' columns of that group.
    ''' </summary>
    Private _item2 As C1.Win.C1FlexGrid.CellRange
#End Region

#Region "システム情報"
    ''' <summary>
    ''' システム情報スプレッドのカラム
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum ASystemInformationHeaderColumns
        冷暖房
        室内外能力比
        室外温湿度条件
        相当長
        室内機補正能力合計
        室外機補正能力合計
        室内外機補正能力比
        水熱源設計風量_m3min
        水熱源設計風量_m3h
        水配管抵抗_kPa
        水配管抵抗_kgfcm2
    End Enum
#End Region

#Region "実能力"
    ''' <summary>
    ''' 実能力計算結果の列挙
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum AActualCapacityHeaderColumns
        番号_図番
        室名_品番
        冷暖房
        定格能力
        機種による能力補正係数
        空気条件による能力補正_空気条件
        空気条件による能力補正_補正係数
        配管相当長による能力補正_高低差
        配管相当長による能力補正_相当長
        配管相当長による能力補正_補正係数
        水配管長さor室配管長さ
        ''' <summary>The data rows fill the column the header titles 水配管長さor室配管長さ.</summary>
        着霜除霜による能力補正係数 = 水配管長さor室配管長さ
        補正能力_kW
        補正能力_kcal_h
        室内外補正能力比による補正係数
        実能力_kW
        実能力_kcal_h
        電気ヒータ
    End Enum
#End Region

#End Region

#Region "システムインデックス,室内外インデックス、ボディーのrowカウンタ"
        ''' <summary>
        ''' Copied from systemComboBox.SelectedIndex in SetAtypeTubingSystem, so it is -1 when no
        ''' system is selected, for example when no tubing system has an OutdoorUnitDivision.
        ''' </summary>
        Private _systemCount As Integer = 0
        Private _index As Integer = 0
        Private _count As Integer = 0
#End Region

#Region "Dispose/Close"

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The disposing test follows the standard Dispose pattern: when called with False,
            ' during finalization, managed components are not touched and only the base class
            ' disposal runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs in Finally so the base form is disposed even if disposing the components
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(actualCapacity_Dialog))
        Me.actualCapacityOfIndoorUnitC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.systemInformationC1FlexGrid = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.systemTitleLabel = New System.Windows.Forms.Label()
        Me.systemComboBox = New System.Windows.Forms.ComboBox()
        Me.closeButton = New System.Windows.Forms.Button()
        CType(Me.actualCapacityOfIndoorUnitC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.systemInformationC1FlexGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'actualCapacityOfIndoorUnitC1FlexGrid
        '
        Me.actualCapacityOfIndoorUnitC1FlexGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.actualCapacityOfIndoorUnitC1FlexGrid.AllowEditing = False
        Me.actualCapacityOfIndoorUnitC1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.actualCapacityOfIndoorUnitC1FlexGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.actualCapacityOfIndoorUnitC1FlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.actualCapacityOfIndoorUnitC1FlexGrid.ColumnInfo = resources.GetString("actualCapacityOfIndoorUnitC1FlexGrid.ColumnInfo")
        Me.actualCapacityOfIndoorUnitC1FlexGrid.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.actualCapacityOfIndoorUnitC1FlexGrid.Location = New System.Drawing.Point(6, 128)
        Me.actualCapacityOfIndoorUnitC1FlexGrid.Name = "actualCapacityOfIndoorUnitC1FlexGrid"
        Me.actualCapacityOfIndoorUnitC1FlexGrid.Rows.Count = 6
        Me.actualCapacityOfIndoorUnitC1FlexGrid.Rows.DefaultSize = 18
        Me.actualCapacityOfIndoorUnitC1FlexGrid.Size = New System.Drawing.Size(631, 148)
        Me.actualCapacityOfIndoorUnitC1FlexGrid.StyleInfo = resources.GetString("actualCapacityOfIndoorUnitC1FlexGrid.StyleInfo")
        Me.actualCapacityOfIndoorUnitC1FlexGrid.TabIndex = 0
        '
        'systemInformationC1FlexGrid
        '
        Me.systemInformationC1FlexGrid.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.systemInformationC1FlexGrid.AllowEditing = False
        Me.systemInformationC1FlexGrid.AllowResizing = C1.Win.C1FlexGrid.AllowResizingEnum.None
        Me.systemInformationC1FlexGrid.AllowSorting = C1.Win.C1FlexGrid.AllowSortingEnum.None
        Me.systemInformationC1FlexGrid.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.systemInformationC1FlexGrid.AutoClipboard = True
        Me.systemInformationC1FlexGrid.BorderStyle = C1.Win.C1FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.systemInformationC1FlexGrid.ColumnInfo = resources.GetString("systemInformationC1FlexGrid.ColumnInfo")
        Me.systemInformationC1FlexGrid.Font = New System.Drawing.Font("MS UI Gothic", 9.0!)
        Me.systemInformationC1FlexGrid.Location = New System.Drawing.Point(6, 33)
        Me.systemInformationC1FlexGrid.Name = "systemInformationC1FlexGrid"
        Me.systemInformationC1FlexGrid.Rows.Count = 6
        Me.systemInformationC1FlexGrid.Rows.DefaultSize = 18
        Me.systemInformationC1FlexGrid.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.systemInformationC1FlexGrid.Size = New System.Drawing.Size(631, 89)
        Me.systemInformationC1FlexGrid.StyleInfo = resources.GetString("systemInformationC1FlexGrid.StyleInfo")
        Me.systemInformationC1FlexGrid.TabIndex = 1
        '
        'systemTitleLabel
        '
        Me.systemTitleLabel.AutoSize = True
        Me.systemTitleLabel.Location = New System.Drawing.Point(4, 9)
        Me.systemTitleLabel.Name = "systemTitleLabel"
        Me.systemTitleLabel.Size = New System.Drawing.Size(45, 12)
        Me.systemTitleLabel.TabIndex = 3
        Me.systemTitleLabel.Tag = "70310"
        Me.systemTitleLabel.Text = "System:"
        '
        'systemComboBox
        '
        Me.systemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.systemComboBox.FormattingEnabled = True
        Me.systemComboBox.Location = New System.Drawing.Point(55, 6)
        Me.systemComboBox.MaxDropDownItems = 20
        Me.systemComboBox.Name = "systemComboBox"
        Me.systemComboBox.Size = New System.Drawing.Size(188, 20)
        Me.systemComboBox.TabIndex = 4
        '
        'closeButton
        '
        Me.closeButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.closeButton.Location = New System.Drawing.Point(567, 284)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.Size = New System.Drawing.Size(70, 22)
        Me.closeButton.TabIndex = 7
        Me.closeButton.Tag = "70302"
        Me.closeButton.Text = "&Close"
        Me.closeButton.UseVisualStyleBackColor = True
        '
        'actualCapacity_Dialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(644, 312)
        Me.Controls.Add(Me.actualCapacityOfIndoorUnitC1FlexGrid)
        Me.Controls.Add(Me.systemInformationC1FlexGrid)
        Me.Controls.Add(Me.closeButton)
        Me.Controls.Add(Me.systemComboBox)
        Me.Controls.Add(Me.systemTitleLabel)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "actualCapacity_Dialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Tag = "50699"
        Me.Text = "Calculation Result of Actual Capacity"
        CType(Me.actualCapacityOfIndoorUnitC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.systemInformationC1FlexGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    ''' <summary>
    ''' Per-unit result grid. SetAtypeHeader gives it 17 columns, of which 3 are fixed, and 4 fixed
    ''' header rows.
    ''' </summary>
    Friend WithEvents actualCapacityOfIndoorUnitC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' System summary grid. SetAtypeHeader builds its fixed rows 0 to 2 with 7 or 10 columns, and
    ''' SetAtypeTubingSystem fills body rows 3 (cooling) and 4 (heating) of the same columns.
    ''' </summary>
    Friend WithEvents systemInformationC1FlexGrid As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents systemTitleLabel As System.Windows.Forms.Label
    ''' <summary>
    ''' Its items are the TubingSystem objects themselves, added in the constructor, so SelectedItem
    ''' returns a system and the listed text comes from each object's ToString.
    ''' </summary>
    Friend WithEvents systemComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents closeButton As System.Windows.Forms.Button

#Region "Private Methods"

    ''' <summary>
    ''' A型Hパネル用仕様
    ''' </summary>
    ''' <param name="ts"></param>
    ''' <remarks></remarks>
    Private Sub SetAtypeHeader(Optional ByVal ts As TubingSystem = Nothing)

#Region "定数"
        ' R and LBS are passed as the first two arguments of every GetText call in this method;
        ' only the third argument, the offset number, differs from caption to caption.
        Dim R As TextResourceKeys = TextResourceKeys.実能力計算結果確認
        Dim LBS As TestResourceOffsetKeys = TestResourceOffsetKeys.Spread

#End Region

        ' True only when ts has an OutdoorUnitDivision whose WaterHeatSource is True, the same
        ' test that sets 10 columns; it decides whether the captions for columns 7 to 9 are
        ' written.
        Dim isMultisystem As Boolean = False

#Region "SystemInformation Spread Header"

        ' Each header column spans fixed rows 0 to 2 as one merged cell, so MergedRanges is
        ' cleared and rebuilt on every call; otherwise ranges from a previously shown system would
        ' remain after the column count changes.
        With Me.systemInformationC1FlexGrid
            .Clear()

            '2011.6.1 水シス追加対応
            If Not ts Is Nothing Then
                If Not ts.OutdoorUnitDivision Is Nothing Then
                    If ts.OutdoorUnitDivision.WaterHeatSource = True Then
                        ' 10 means the 7 common columns 0 to 6 plus water columns 7, 8 and 9.
                        ' SetAtypeTubingSystem fills 7 to 9 under the same WaterHeatSource test,
                        ' so both methods must keep this condition in step.
                        .Cols.Count = 10
                        isMultisystem = True
                    Else
                        .Cols.Count = 7
                    End If
                Else
                    ' With no division, and below with no system at all, the grid keeps just the 7
                    ' common columns, which is also the layout the constructor builds when the
                    ' document has no systems.
                    .Cols.Count = 7
                End If
            Else
                .Cols.Count = 7
            End If


            ' Three fixed rows match the 0 to 2 span merged for every header cell below;
            ' SetAtypeTubingSystem sets the same value again before writing rows 3 and 4.
            .Rows.Fixed = 3
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
            .MergedRanges.Clear()
            .Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

            ' Covers enum values 0 to 6 only, which is exactly the 7 columns every system has; the
            ' water columns are added separately below.
            For ColIndex As ASystemInformationHeaderColumns = ASystemInformationHeaderColumns.冷暖房 To ASystemInformationHeaderColumns.室内外機補正能力比
                ' _item is a shared scratch range, reassigned before every use, so its previous
                ' content never matters.
                _item = .GetCellRange(0, ColIndex, 2, ColIndex)

                Select Case ColIndex
                    Case ASystemInformationHeaderColumns.冷暖房
                        ' Left empty because, when a system is shown, SetAtypeTubingSystem writes
                        ' the cooling and heating labels into rows 3 and 4 of this column.
                        _item.Data = ""
                        ' Columns 0 to 6 take 49+86+73+106+86+86+86 = 572 in width, against the
                        ' 631 width the designer gives this grid.
                        .Cols(ColIndex).Width = 49
                    Case ASystemInformationHeaderColumns.室内外能力比
                        '室内外能力比
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 35).Replace("|", Constants.vbCrLf)
                        .Cols(ColIndex).Width = 86
                    Case ASystemInformationHeaderColumns.室外温湿度条件
                        '室外温湿度条件
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 34).Replace("|", Constants.vbCrLf)
                        .Cols(ColIndex).Width = 73
                    Case ASystemInformationHeaderColumns.相当長
                        '相当長
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 24)
                        .Cols(ColIndex).Width = 106
                    Case ASystemInformationHeaderColumns.室内機補正能力合計
                        '室内機補正能力合計
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 37).Replace("|", Constants.vbCrLf)
                        .Cols(ColIndex).Width = 86
                    Case ASystemInformationHeaderColumns.室外機補正能力合計
                        '室外機補正能力合計
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 38).Replace("|", Constants.vbCrLf)
                        .Cols(ColIndex).Width = 86

                    Case ASystemInformationHeaderColumns.室内外機補正能力比
                        '室内外機補正能力比
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 39).Replace("|", Constants.vbCrLf)
                        .Cols(ColIndex).Width = 86

                End Select
                ' Added after Data is set, so the merged cell shows the text written into its
                ' range.
                .MergedRanges.Add(_item)
            Next
            '2011.6.1 水シス追加対応　ここから
            If isMultisystem = True Then
                ' Starts right after the last common column (6), so the three water columns are 7,
                ' 8 and 9.
                Dim columIndex As Integer = 7
                '水熱源設計風量 本熱+予熱
                _item = .GetCellRange(0, columIndex, 2, columIndex)
                .Cols(columIndex).Width = 86
                '水熱源設計風量 本熱+予熱
                _item.Data = Me._root.TextManager.GetText(R, LBS, 28).Replace("|", Constants.vbCrLf)
                ' Each water caption is merged over rows 0 to 2 like the common columns, so the
                ' header keeps one cell per column.
                .MergedRanges.Add(_item)

                ' columIndex steps through 7, 8 and 9, so the last water caption lands on index 9,
                ' the highest column that Cols.Count = 10 allows.
                columIndex += 1
                _item = .GetCellRange(0, columIndex, 2, columIndex)
                .Cols(columIndex).Width = 86
                '水熱源設計風量 本熱+予熱
                _item.Data = Me._root.TextManager.GetText(R, LBS, 29).Replace("|", Constants.vbCrLf)
                .MergedRanges.Add(_item)

                columIndex += 1
                _item = .GetCellRange(0, columIndex, 2, columIndex)
                .Cols(columIndex).Width = 86
                '水配管抵抗
                _item.Data = Me._root.TextManager.GetText(R, LBS, 30).Replace("|", Constants.vbCrLf)
                .MergedRanges.Add(_item)
            End If

        End With
        '2011.6.1 水シス追加対応　ここまで
#End Region

#Region "ActualCapacityOfIndoorUnit Spread Header"
        With Me.actualCapacityOfIndoorUnitC1FlexGrid
            ' 17 columns, one for each AActualCapacityHeaderColumns value (0 to 16). The first 3
            ' (number, room name, cooling/heating) stay fixed while scrolling horizontally.
            .Clear()
            .Cols.Count = 17
            .Cols.Fixed = 3
            ' Four fixed rows. Grouped columns use rows 0-1 for the group caption and rows 2-3 for
            ' their own caption; every other column merges rows 0 to 3.
            .Rows.Fixed = 4
            .AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
            .MergedRanges.Clear()
            .Styles.Fixed.TextAlign = C1.Win.C1FlexGrid.TextAlignEnum.CenterCenter

            ' The loop covers values 0 to 16. 着霜除霜による能力補正係数 shares value 10, so that column is
            ' visited once and gets the caption of the 水配管長さor室配管長さ case.
            For iColumn As AActualCapacityHeaderColumns = AActualCapacityHeaderColumns.番号_図番 To AActualCapacityHeaderColumns.電気ヒータ
                Select Case iColumn
                    ' This Select must run before the text Select below, because that one writes
                    ' into _item2 for the first column of each group.
                    Case AActualCapacityHeaderColumns.空気条件による能力補正_空気条件, AActualCapacityHeaderColumns.空気条件による能力補正_補正係数, AActualCapacityHeaderColumns.配管相当長による能力補正_高低差, AActualCapacityHeaderColumns.配管相当長による能力補正_相当長, AActualCapacityHeaderColumns.配管相当長による能力補正_補正係数, AActualCapacityHeaderColumns.補正能力_kW, AActualCapacityHeaderColumns.補正能力_kcal_h, AActualCapacityHeaderColumns.実能力_kW, AActualCapacityHeaderColumns.実能力_kcal_h
                        _item = .GetCellRange(2, iColumn, 3, iColumn)
                        ' A group range starts only at its first column and covers the following
                        ' ones. Air condition spans 5-6, corrected capacity 11-12 and actual
                        ' capacity 14-15. The equivalent-length group spans 7 to 9.
                        If iColumn = AActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Or iColumn = AActualCapacityHeaderColumns.補正能力_kW Or iColumn = AActualCapacityHeaderColumns.実能力_kW Then
                            ' In the other grouped columns _item2 still holds the group range from
                            ' the first column. It is neither written nor added again there, so
                            ' each group caption is merged only once.
                            _item2 = .GetCellRange(0, iColumn, 1, iColumn + 1)
                        ElseIf iColumn = AActualCapacityHeaderColumns.配管相当長による能力補正_高低差 Then
                            _item2 = .GetCellRange(0, iColumn, 1, iColumn + 2)
                        End If
                    Case Else
                        _item = .GetCellRange(0, iColumn, 3, iColumn)
                End Select
                Select Case iColumn
                    Case AActualCapacityHeaderColumns.番号_図番
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 70).Replace("|", Constants.vbCrLf)
                        ' The three fixed columns take 81+130+49 = 260 in width, while all 17
                        ' widths add up to 1228, well past the 631 width set in
                        ' InitializeComponent, so the other 14 columns scroll past the fixed ones.
                        .Cols(iColumn).Width = 81
                    Case AActualCapacityHeaderColumns.室名_品番
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 41).Replace("|", Constants.vbCrLf)
                        .Cols(iColumn).Width = 130
                    Case AActualCapacityHeaderColumns.冷暖房
                        ' No caption is set, so this column's merged header stays blank after
                        ' Clear.
                        .Cols(iColumn).Width = 49
                    Case AActualCapacityHeaderColumns.定格能力
                        ' The caption lines are joined with CRLF so each part appears on its own
                        ' line inside the 4-row header cell.
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 42).Replace("|", Constants.vbCrLf) & Constants.vbCrLf & Me._root.TextManager.GetText(R, LBS, 81)
                        .Cols(iColumn).Width = 61
                    Case AActualCapacityHeaderColumns.機種による能力補正係数
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 43).Replace("|", Constants.vbCrLf) & Constants.vbCrLf & Me._root.TextManager.GetText(R, LBS, 44).Replace("|", Constants.vbCrLf) & Constants.vbCrLf & Me._root.TextManager.GetText(R, LBS, 80)
                        .Cols(iColumn).Width = 77
                    Case AActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                        _item2.Data = Me._root.TextManager.GetText(R, LBS, 96).Replace("|", Constants.vbCrLf)
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 75).Replace("|", Constants.vbCrLf)
                        .Cols(iColumn).Width = 73
                    Case AActualCapacityHeaderColumns.空気条件による能力補正_補正係数
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 76).Replace("|", Constants.vbCrLf) & Constants.vbCrLf & Me._root.TextManager.GetText(R, LBS, 80)
                        .Cols(iColumn).Width = 73
                    Case AActualCapacityHeaderColumns.配管相当長による能力補正_高低差
                        ' The group caption joins two resource texts with no line break between
                        ' them, while the sub-caption on the next line separates its parts with
                        ' vbCrLf.
                        _item2.Data = Me._root.TextManager.GetText(R, LBS, 51).Replace("|", Constants.vbCrLf) & Me._root.TextManager.GetText(R, LBS, 64).Replace("|", Constants.vbCrLf)
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 71).Replace("|", Constants.vbCrLf) & Constants.vbCrLf & Me._root.TextManager.GetText(R, LBS, 83)
                        .Cols(iColumn).Width = 65
                    Case AActualCapacityHeaderColumns.配管相当長による能力補正_相当長
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 72).Replace("|", Constants.vbCrLf) & Constants.vbCrLf & Me._root.TextManager.GetText(R, LBS, 83)
                        .Cols(iColumn).Width = 65
                    Case AActualCapacityHeaderColumns.配管相当長による能力補正_補正係数
                        ' Uses the same offsets, 76 and 80, as column 6, so the two
                        ' correction-factor columns carry identical text and are told apart only
                        ' by the group captions above them.
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 76).Replace("|", Constants.vbCrLf) & Constants.vbCrLf & Me._root.TextManager.GetText(R, LBS, 80)
                        .Cols(iColumn).Width = 65
                    Case AActualCapacityHeaderColumns.水配管長さor室配管長さ
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 53).Replace("|", Constants.vbCrLf) & Constants.vbCrLf & Me._root.TextManager.GetText(R, LBS, 55).Replace("|", Constants.vbCrLf)
                        .Cols(iColumn).Width = 79
                    Case AActualCapacityHeaderColumns.補正能力_kW
                        _item2.Data = Me._root.TextManager.GetText(R, LBS, 59).Replace("|", Constants.vbCrLf)
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 84)
                        .Cols(iColumn).Width = 64
                    Case AActualCapacityHeaderColumns.補正能力_kcal_h
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 82)
                        .Cols(iColumn).Width = 64
                    Case AActualCapacityHeaderColumns.室内外補正能力比による補正係数
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 61).Replace("|", Constants.vbCrLf)
                        .Cols(iColumn).Width = 86
                    Case AActualCapacityHeaderColumns.実能力_kW
                        _item2.Data = Me._root.TextManager.GetText(R, LBS, 62).Replace("|", Constants.vbCrLf)
                        ' Offsets 84 and 82 are the same as in columns 11 and 12, so both kW/kcal
                        ' pairs show identical sub-captions under different group captions (59 and
                        ' 62).
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 84)
                        .Cols(iColumn).Width = 66
                    Case AActualCapacityHeaderColumns.実能力_kcal_h
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 82)
                        .Cols(iColumn).Width = 66
                    Case AActualCapacityHeaderColumns.電気ヒータ
                        _item.Data = Me._root.TextManager.GetText(R, LBS, 63).Replace("|", Constants.vbCrLf) & Constants.vbCrLf & Me._root.TextManager.GetText(R, LBS, 81)
                        .Cols(iColumn).Width = 64
                End Select
                Select Case iColumn
                    ' Only first-of-group columns add both ranges. Adding _item2 again in later
                    ' columns would register the same span twice.
                    Case AActualCapacityHeaderColumns.空気条件による能力補正_空気条件, AActualCapacityHeaderColumns.配管相当長による能力補正_高低差, AActualCapacityHeaderColumns.補正能力_kW, AActualCapacityHeaderColumns.実能力_kW
                        .MergedRanges.Add(_item)
                        .MergedRanges.Add(_item2)
                    Case Else
                        .MergedRanges.Add(_item)
                End Select

            Next

        End With
        ' Set only after both grids have their columns and merges, so it marks a fully built
        ' header.
        _headerInitialized = True
#End Region
    End Sub

#End Region

    ''' <summary>
    ''' Construction runs in a fixed order: controls come from InitializeComponent, then
    ''' InitializeForm and the window texts, then the system list and its selection, and last the
    ''' help topic.
    ''' </summary>
    Sub New(ByVal root As Root)
        MyBase.New(root)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.InitializeForm()

        ' Runs after InitializeComponent and InitializeForm, so the controls it works on already
        ' exist.
        root.TextManager.InitializeWindow(Me)

        Dim count = Me._root.ActiveDocument.TubingSystems.Count
        If count = 0 Then
            ' This constructor calls SetAtypeHeader only when the document has no tubing systems;
            ' with ts left as Nothing it builds the 7-column header, so both grids still show
            ' their captions.
            Me.SetAtypeHeader()
        End If
        ' Visits systems by index from 0 to count - 1, so the list keeps the document's order;
        ' with count 0 the loop body never runs.
        For i As Integer = 0 To count - 1
            Dim ts As TubingSystem = Me._root.ActiveDocument.TubingSystems.ItemAt(i)
            ' Only systems with an OutdoorUnitDivision are offered. SetAtypeHeader also reads
            ' OutdoorUnitDivision to choose the column layout.
            If Not ts.OutdoorUnitDivision Is Nothing Then
                Me.systemComboBox.Items.Add(ts)
            End If
        Next

        ' The document's active system is preselected when it is listed. Otherwise the first
        ' listed system is chosen. When no system qualifies, nothing is selected.
        If Me.systemComboBox.Items.Contains(Me._root.ActiveDocument.ActiveSystem) Then
            ' Assigning SelectedItem, or SelectedIndex below, raises the combo box's
            ' SelectedIndexChanged event while the constructor is still running.
            Me.systemComboBox.SelectedItem = Me._root.ActiveDocument.ActiveSystem
        ElseIf Me.systemComboBox.Items.Count > 0 Then
            ' For example, if the active system has no OutdoorUnitDivision it is not listed, so
            ' the earliest system in TubingSystems order that has a division is selected instead.
            Me.systemComboBox.SelectedIndex = 0
        End If

        'ヘルプトピックを指定
        root.SetHelpTopic(Me, HelpTopicIDs.実能力計算結果確認)

    End Sub

End Class
End Namespace
