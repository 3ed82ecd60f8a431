' Draws the table of power-supply wire thicknesses by run length for every used tubing system on a
' print page, or only measures its height, and declares the private row, structure and column-enum
' types used by the diagram's tables. SetPowerSupplyWireWidth lays out nine columns across the
' info area. It then walks the used tubing systems in key order, drawing a header whenever the
' system kind changes and one row per wiring item beneath it. Row values come from one of three
' sources: a current-based calculation rounded up against a fixed cross-section list, a unit's own
' width strings, or a fixed power-supply table. It reads and moves the shared position fields
' _currentY, _currentTableTopLine and _currentTableUnderLine, so a caller can measure with
' getBlockSize and then draw from the same starting point; marker characters found in any cell
' switch on footnotes printed under the table frame.
Option Strict Off
Option Explicit On

Imports Talvato.SpgGlobalModule
Imports Talvato.SpgGlobalModule.ObjectTypeKeys
Imports Belsara.FixedDataObjects
Imports Belsara.DocumentObjects
Imports System.Drawing.Printing

Namespace PrintObjects
Partial Class PrintSystemDiagram
    Inherits PrintDocumentBase

#Region "Fields"

#End Region

#Region "動力線こう長による太さ"
    ''' <summary>電源配線記号と太さ設定クラス</summary>
    Private Class PowerSupplyWiringItem

        ''' <summary>
        ''' Every cell starts as "－", so a length the data source does not fill still prints a dash;
        ''' the array holds six cells, one per length column.
        ''' </summary>
        Public Sub New(ByVal codeValue As String)
            Code = codeValue
            For i As Integer = 0 To 5
                Width(i) = "－"
            Next
        End Sub
        ''' <summary>電源配線記号</summary>
        Public Code As String = ""
        ''' <summary>最小太さ</summary>
        Public MinWidth As String = "－"
        ''' <summary>こう長ごとの太さ</summary>
        Public Width(5) As String
    End Class

    ''' <summary>
    ''' 電源配線こう長による太さタイトルおよびブロック高さ取得
    ''' </summary>
    Private Function SetPowerSupplyWireWidth(ByVal e As PrintPageEventArgs, _
                                             Optional ByVal getBlockSize As Boolean = False) As Single
        ' With getBlockSize False the method draws and returns the Y of the table bottom including
        ' the footnotes; with True it walks the same rows without drawing, returns the bottom Y of
        ' the rows alone, and restores the three position fields saved here.
        Dim width As Single
        Dim ret As Single
        Dim orgCurrentValue As Single = _currentY
        Dim orgTableUnderVal As Single = _currentTableUnderLine
        Dim orgTableTopVal As Single = _currentTableTopLine

        ' The table top is placed half a line height below the previous table's bottom line, and
        ' the title occupies the first line height beneath it.
        Dim g As Graphics = e.Graphics


        '現在位置設定
        _currentTableTopLine = _currentTableUnderLine + _normalFontHeight / 2

        ret = 0


        '項目列
        Dim columns As SortedList(Of PowerWireWidthColumns, ColumnInfo) = New SortedList(Of PowerWireWidthColumns, ColumnInfo)

        '項目列作成

        Dim column As ColumnInfo
        ' The 系統 and 記号 columns each take 10% of the info area and 最小太さ takes 16%, leaving 64%
        ' shared equally by the six length columns; each column starts where the previous one
        ' ends. For an area 600 wide this gives 60, 60, 96 and six columns of 64.
        column = New ColumnInfo(_infoArea.Left, _infoArea.Width * 0.1)
        columns.Add(PowerWireWidthColumns.系統, column)

        column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.1)
        columns.Add(PowerWireWidthColumns.記号, column)

        column = New ColumnInfo(column.Left + column.Width, _infoArea.Width * 0.16)
        columns.Add(PowerWireWidthColumns.最小太さ, column)

        For i As Integer = 0 To 5
            width = (_infoArea.Width - _infoArea.Width * 0.36) / 6
            column = New ColumnInfo(column.Left + column.Width, width)
            ' The enum sum is an Integer converted back to the key type under Option Strict Off,
            ' so i = 0..5 maps to 太さ1..太さ6; the same arithmetic finds each length column again
            ' when drawing.
            columns.Add(PowerWireWidthColumns.最小太さ + 1 + i, column)
        Next


        Dim txt As String = ""

        If getBlockSize = False Then
            'タイトルテキスト
            txt = "電源配線こう長による太さ"
            ' The title is centred over the whole info area and underlined across its full width;
            ' nothing is drawn when only measuring, but _currentY still steps past the title row
            ' in both modes.
            _textSize = g.MeasureString(txt, _normalFont)
            g.DrawString(txt, _
                         _normalFont, Brushes.Black, _
                         _infoArea.Left + (_infoArea.Width / 2) - (_textSize.Width / 2), _currentTableTopLine + _normalFontMarginTop)
            'タイトル終端罫線
            g.DrawLine(_linePen, _infoArea.Left, _currentTableTopLine + _normalFontHeight, _
                       _infoArea.Right, _currentTableTopLine + _normalFontHeight)
        End If

        ' These flags accumulate over every system and row: a cell beginning with "※" sets
        ' flg_Khmark, one ending in "*" sets flg_Huko, and one ending in "#" sets flg_Mark, and
        ' each set flag adds its footnote after the table.
        Dim flg_Khmark As Boolean = False
        Dim flg_Huko As Boolean = False
        Dim flg_Mark As Boolean = False

        _currentY = _currentTableTopLine + _normalFontHeight

        ' preTubeType starts at 0, which matches neither kind, so the first system that has an
        ' outdoor-unit division always gets a header.
        Dim preTubeType As Integer = 0
        Dim tubeType As Integer
        Dim tbs As TubingSystem

        '同種系統（PACかビルマルチか）が横に並ぶようにする
        For tbsIndex As Integer = 0 To _usedTubingSystems.Count - 1
            ' Systems are taken in the key order of _usedTubingSystems; a system without an
            ' outdoor-unit division is skipped entirely and adds no height.
            tbs = _usedTubingSystems(_usedTubingSystems.Keys(tbsIndex))
            If tbs.OutdoorUnitDivision Is Nothing Then
                Continue For
            End If

            ' Kind 1 covers every system except the PAC_E形エスパシオ group, which is kind 2; the kind
            ' selects the header layout, the length labels and how rows are filled.
            tubeType = 1
            ' sysStartY is taken before any header, so this system's vertical rules, drawn after
            ' its rows, also run through its header.
            Dim sysStartY As Single = _currentY
            If tbs.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_E形エスパシオ Then
                tubeType = 2
            End If

            If tubeType <> preTubeType Then
                '系統ごとの一覧ヘッダー
                If getBlockSize = False Then
                    ' When the kind changes after an earlier system, a full-width rule separates
                    ' the previous block from the new header.
                    If preTubeType > 0 Then
                        g.DrawLine(_linePen, _infoArea.Left, _currentY, _
                           _infoArea.Right, _currentY)
                    End If

                    'タイトルテキスト
                    txt = "系統"
                    _textSize = g.MeasureString(txt, _normalFont)
                    g.DrawString(txt, _
                                 _normalFont, Brushes.Black, _
                                 columns(PowerWireWidthColumns.系統).Center - _textSize.Width / 2, _currentY + _normalFontMarginTop)
                    ' For kind 1 the symbol and minimum-thickness columns act as one merged cell,
                    ' so the label is centred across their combined width and the rule between
                    ' them is skipped below; kind 2 labels the two columns separately.
                    If tubeType = 1 Then
                        txt = "記号＼こう長"
                        _textSize = g.MeasureString(txt, _normalFont)
                        g.DrawString(txt, _
                                     _normalFont, Brushes.Black, _
                                     columns(PowerWireWidthColumns.記号).Left + ((columns(PowerWireWidthColumns.記号).Width + columns(PowerWireWidthColumns.最小太さ).Width) / 2) - _textSize.Width / 2, _currentY + _normalFontMarginTop)
                    Else
                        txt = "記号"
                        _textSize = g.MeasureString(txt, _normalFont)
                        g.DrawString(txt, _
                                     _normalFont, Brushes.Black, _
                                     columns(PowerWireWidthColumns.記号).Center - _textSize.Width / 2, _currentY + _normalFontMarginTop)
                        txt = "最小太さ"
                        _textSize = g.MeasureString(txt, _normalFont)
                        g.DrawString(txt, _
                                     _normalFont, Brushes.Black, _
                                     columns(PowerWireWidthColumns.最小太さ).Center - _textSize.Width / 2, _currentY + _normalFontMarginTop)
                    End If

                    '太さ
                    For i As Integer = 0 To 5
                        ' The length headings differ by kind: kind 1 reads 10, 25, 50, 75, 100 and
                        ' 200 m, while kind 2 reads 10, 20, 25, 30, 50 and 80 m.
                        Dim twVal As Integer = 0
                        Select Case i
                            Case 0
                                twVal = If(tubeType = 1, 10, 10)
                            Case 1
                                twVal = If(tubeType = 1, 25, 20)
                            Case 2
                                twVal = If(tubeType = 1, 50, 25)
                            Case 3
                                twVal = If(tubeType = 1, 75, 30)
                            Case 4
                                twVal = If(tubeType = 1, 100, 50)
                            Case 5
                                twVal = If(tubeType = 1, 200, 80)
                        End Select
                        txt = twVal.ToString & "m迄"
                        _textSize = g.MeasureString(txt, _normalFont)
                        g.DrawString(txt, _
                                     _normalFont, Brushes.Black, _
                                     columns(PowerWireWidthColumns.最小太さ + 1 + i).Center - _textSize.Width / 2, _currentY + _normalFontMarginTop)
                    Next

                    'タイトルヘッダ終端罫線
                    g.DrawLine(_linePen, _infoArea.Left, _currentY + _normalFontHeight, _
                               _infoArea.Right, _currentY + _normalFontHeight)


                    '縦罫線
                    For i As Integer = 1 To PowerWireWidthColumns.max
                        ' Because i runs from 1 to max, nowColId goes from 記号 to 太さ6 and each rule
                        ' sits on that column's left edge; the left edge of 系統 is left to the
                        ' outer rectangle drawn at the end.
                        Dim nowColId As PowerWireWidthColumns = CType(PowerWireWidthColumns.系統 + i, PowerWireWidthColumns)
                        If tubeType <> 2 Then
                            If nowColId = PowerWireWidthColumns.最小太さ Then
                                Continue For
                            End If
                        End If

                        g.DrawLine(_linePen, _
                                   columns(nowColId).Left, _currentY, _
                                   columns(nowColId).Left, _currentY + _normalFontHeight)
                    Next

                End If

                ' preTubeType changes only here, in both modes. The next system of the
                ' same type then draws a separator line instead of a new header.
                preTubeType = tubeType

                '行進
                _currentY = _currentY + _normalFontHeight

            Else
                ' A system of the same kind as the one before it gets only a full-width separating
                ' rule, with no new header.
                If getBlockSize = False Then
                    '前の冷風系装置と同種なら罫線のみ
                    If tbsIndex > 0 Then
                        g.DrawLine(_linePen, _infoArea.Left, _currentY, _
                               _infoArea.Right, _currentY)
                    End If
                End If
            End If

            ' Rows are keyed 1, 2, 3… in the order they are added and are drawn by enumerating
            ' Values.
            Dim itemList As Dictionary(Of Integer, PowerSupplyWiringItem) = New Dictionary(Of Integer, PowerSupplyWiringItem)
            If tubeType = 1 Then
                For Each sw As PowerSwitch In tbs.PowerSwitches
                    ' Kind 1 builds one row per power switch, labelled by a lower-case letter
                    ' taken from the switch's IndexOf: 0 gives "a" and 1 gives "b".
                    Dim item As PowerSupplyWiringItem = New PowerSupplyWiringItem(Chr(97 + sw.IndexOf).ToString)
                    ' Single-phase is assumed unless the switch's first output is a PowerWire; in
                    ' that case its Type decides which coefficient is used below.
                    Dim pwType As PowerWireTypeKeys = PowerWireTypeKeys.単相
                    If (sw.PWOutItems.Count > 0) AndAlso (TypeOf sw.PWOutItems.Item(0) Is PowerWire) Then
                        Dim pwOut As PowerWire = sw.PWOutItems.Item(0)
                        pwType = pwOut.Type
                    End If

                    Dim objType As ObjectTypeKeys = tbs.GetPowerSupplyWiringBottomConnectedObjectType(sw)

                    Select Case objType
                        Case Is = ObjectTypeKeys.室外機
                        Case Is = ObjectTypeKeys.室内機
                    End Select


                    Dim electricCurrent As Double
                    ' The current is the total of everything connected below the switch,
                    ' multiplied by 1.2 and then by 1.25 if below 50 or by 1.1 otherwise; the
                    ' threshold is tested after the first factor. For example, 20 becomes 24 and
                    ' then 30, while 50 becomes 60 and then 66.
                    electricCurrent = tbs.GetBottomConnectedTotalElectricCurrent(sw)

                    electricCurrent = electricCurrent * 1.2

                    If electricCurrent < 50 Then
                        electricCurrent = electricCurrent * 1.25
                    Else
                        electricCurrent = electricCurrent * 1.1
                    End If

                    ' lenIndex 1 to 6 maps to the kind-1 heading lengths 10, 25, 50, 75, 100 and
                    ' 200 m, and its result goes into Width(lenIndex - 1).
                    For lenIndex As Integer = 1 To 6
                        Dim lenVal As Double = 0
                        Select Case lenIndex
                            Case Is = 1
                                lenVal = 10
                            Case Is = 2
                                lenVal = 25
                            Case Is = 3
                                lenVal = 50
                            Case Is = 4
                                lenVal = 75
                            Case Is = 5
                                lenVal = 100
                            Case Is = 6
                                lenVal = 200
                        End Select

                        ' When no outdoor unit is linked to the switch, the master of the typical
                        ' outdoor units is used instead.
                        Dim ou As FixedOutdoorUnit = tbs.GetOutdoorUnitConectedToPowerSwitch(sw)
                        If ou Is Nothing Then
                            ou = tbs.OutdoorUnits.Typical.Master
                        End If


                        Dim lineSizeStr As String

                        ' When the switch feeds an outdoor unit whose first width string is not
                        ' empty, cells are read from that unit's width strings instead of being
                        ' computed. 10 m reads index 0, 25 m index 2, 50 m index 4 and 75 m index
                        ' 5, while 100 and 200 m print "－".
                        If (objType = ObjectTypeKeys.室外機) AndAlso (ou.PowerSourceWidth(0).Length > 0) Then

                            Select Case lenVal
                                Case 10
                                    lineSizeStr = ou.PowerSourceWidth(0)
                                Case 25
                                    lineSizeStr = ou.PowerSourceWidth(2)
                                Case 50
                                    lineSizeStr = ou.PowerSourceWidth(4)
                                Case 75
                                    lineSizeStr = ou.PowerSourceWidth(5)
                                Case Else
                                    lineSizeStr = "－"
                            End Select

                            If lineSizeStr(0) = "※" Then
                                flg_Khmark = True
                            End If

                            If lineSizeStr.EndsWith("*") Then
                                flg_Huko = True
                            End If
                            If lineSizeStr.EndsWith("#") Then
                                flg_Mark = True
                            End If

                        Else
                            Dim Temp As Double = 0

                            ' Otherwise a value is computed as coefficient × current × length /
                            ' 4000, with 35.6 for single-phase and 30.8 for three-phase; any other
                            ' wire type leaves it at 0. For a single-phase current of 30 after the
                            ' factors, 25 m gives 35.6 × 30 × 25 / 4000 = 6.675.
                            Select Case pwType
                                Case PowerWireTypeKeys.単相
                                    Temp = 35.6 * electricCurrent * lenVal / 4000
                                Case PowerWireTypeKeys.三相
                                    Temp = 30.8 * electricCurrent * lenVal / 4000
                            End Select
                            '増加キリ上げ:
                            Dim wireWidth As Double = 0
                            ' The value is rounded up to the first entry of
                            ' FixedDatas.PowerSupplyWireCrossSection, walked from index 1, that is
                            ' at least as large; with the list in ascending order this is the
                            ' smallest sufficient entry.
                            For i As Integer = 1 To FixedDatas.PowerSupplyWireCrossSection.Count
                                If Temp <= FixedDatas.PowerSupplyWireCrossSection(i) Then
                                    wireWidth = FixedDatas.PowerSupplyWireCrossSection(i)
                                    Exit For
                                End If
                            Next


                            ' When no entry is large enough, wireWidth stays 0, and an entry of
                            ' 999 or more is handled the same way; both print "－". Any other entry
                            ' keeps one decimal, so an entry of 8 prints "8.0mm2".
                            If wireWidth = 0 Or wireWidth >= 999 Then
                                lineSizeStr = "－"
                            Else
                                lineSizeStr = wireWidth.ToString("0.0") & "mm2"
                            End If

                            If lineSizeStr(0) = "※" Then
                                flg_Khmark = True
                            End If

                            If lineSizeStr.EndsWith("*") Then
                                flg_Huko = True
                            End If
                            If lineSizeStr.EndsWith("#") Then
                                flg_Mark = True
                            End If
                        End If

                        ' Both branches assign lineSizeStr for every length, so all six cells of a
                        ' kind-1 row are replaced.
                        item.Width(lenIndex - 1) = lineSizeStr
                    Next
                    itemList.Add(itemList.Count + 1, item)
                Next

            Else

                '電源配線方式
                Select Case tbs.PowerSupplyWiringType


                    ' For two-wire supply, the switches are scanned for a first output wire whose
                    ' first output is an outdoor or an indoor unit; when several switches match,
                    ' the last one scanned wins.
                    Case PowerSupplyWiringTypeKeys.電源配線2線式
                        ' PAC系の場合

                        Dim otdrUnit As OutdoorUnit = Nothing
                        Dim indrUnit As IndoorUnit = Nothing

                        '電源スイッチに繋がる配線を検索
                        For Each sw As PowerSwitch In tbs.PowerSwitches
                            If (sw.PWOutItems.Count > 0) AndAlso (TypeOf sw.PWOutItems.Item(0) Is PowerWire) Then
                                Dim wire As PowerWire = sw.PWOutItems.Item(0)
                                If (wire.PWOutItems.Count > 0) AndAlso (TypeOf wire.PWOutItems.Item(0) Is Belsara.DocumentObjects.OutdoorUnit) Then
                                    otdrUnit = wire.PWOutItems.Item(0)
                                End If
                            End If

                            If (sw.PWOutItems.Count > 0) AndAlso (TypeOf sw.PWOutItems.Item(0) Is PowerWire) Then
                                Dim wire As PowerWire = sw.PWOutItems.Item(0)
                                If (wire.PWOutItems.Count > 0) AndAlso (TypeOf wire.PWOutItems.Item(0) Is Belsara.DocumentObjects.IndoorUnit) Then
                                    indrUnit = wire.PWOutItems.Item(0)
                                End If
                            End If
                        Next

                        ' Row "a" is always added. It keeps its dashes when no outdoor unit was
                        ' found; otherwise its minimum and six widths are copied as they stand
                        ' from the outdoor unit's master, and each is checked for markers.
                        Dim item As PowerSupplyWiringItem = New PowerSupplyWiringItem("a")

                        If otdrUnit IsNot Nothing Then
                            ' 室外機

                            item.MinWidth = otdrUnit.Master.PowerSourceMinWidth
                            If item.MinWidth(0) = "※"c Then
                                flg_Khmark = True
                            End If

                            If item.MinWidth.EndsWith("*") Then
                                flg_Huko = True
                            End If
                            If item.MinWidth.EndsWith("#") Then
                                flg_Mark = True
                            End If

                            For i As Integer = 0 To 5
                                Dim lineSizeStr As String
                                lineSizeStr = otdrUnit.Master.PowerSourceWidth(i)
                                item.Width(i) = lineSizeStr
                                If lineSizeStr(0) = "※"c Then
                                    flg_Khmark = True
                                End If

                                If lineSizeStr.EndsWith("*") Then
                                    flg_Huko = True
                                End If
                                If lineSizeStr.EndsWith("#") Then
                                    flg_Mark = True
                                End If
                            Next
                        End If

                        itemList.Add(itemList.Count + 1, item)

                        ' Row "ｂ" is always added too, but it is filled only when an indoor unit
                        ' was found and the system has 1 to 4 indoor units. It uses the master's
                        ' entry at the count minus 1, so three units read entry 2.
                        item = New PowerSupplyWiringItem("ｂ")

                        If tbs.IndoorUnits.Count >= 1 And tbs.IndoorUnits.Count <= 4 AndAlso indrUnit IsNot Nothing Then
                            ' 室内機 1～4台

                            item.MinWidth = indrUnit.Master.PowerSupplyWiringItem(tbs.IndoorUnits.Count - 1).MinWidth
                            If item.MinWidth(0) = "※"c Then
                                flg_Khmark = True
                            End If

                            If item.MinWidth.EndsWith("*") Then
                                flg_Huko = True
                            End If
                            If item.MinWidth.EndsWith("#") Then
                                flg_Mark = True
                            End If

                            For i As Integer = 0 To 5
                                Dim lineSizeStr As String
                                lineSizeStr = indrUnit.Master.PowerSupplyWiringItem(tbs.IndoorUnits.Count - 1).Width(i)
                                item.Width(i) = lineSizeStr
                                If item.Width(i)(0) = "※"c Then
                                    flg_Khmark = True
                                End If

                                If item.Width(i).EndsWith("*") Then
                                    flg_Huko = True
                                End If
                                If item.Width(i).EndsWith("#") Then
                                    flg_Mark = True
                                End If
                            Next
                        End If

                        itemList.Add(itemList.Count + 1, item)

                    Case Else
                        ' Other wiring types read a fixed table keyed by the main indoor unit's
                        ' wiring type ID, the typical outdoor model name and the indoor-unit
                        ' count. The ID falls back to the division's ID when the master's is 0. A
                        ' missing key adds no rows, so the system prints no number and adds no row
                        ' height.
                        Dim mainIndoor As IndoorUnit = tbs.GetEtypeMainIndoorUnit
                        If mainIndoor IsNot Nothing Then
                            Dim typeID As Integer = mainIndoor.Master.PowerSupplyWiringTypeID
                            If typeID = 0 Then
                                typeID = mainIndoor.MasterDivision.PowerSupplyWiringTypeID
                            End If
                            Dim key As String = MakePowerSupplyTableKey(typeID, tbs.OutdoorUnits.Typical.Master.ModelName, tbs.IndoorUnits.Count)
                            If FixedDatas.PowerSupplyTable.ContainsKey(key) Then
                                Dim tblItem As FixedPowerSupplyTableItem = FixedDatas.PowerSupplyTable(key)

                                ' Row "a" takes the table's outdoor minimum and lengths and row
                                ' "ｂ" takes its indoor ones, with each cell checked for markers as
                                ' in the other branches.
                                Dim itemA As PowerSupplyWiringItem = New PowerSupplyWiringItem("a")

                                itemA.MinWidth = tblItem.OutMinWidth
                                If itemA.MinWidth(0) = "※"c Then
                                    flg_Khmark = True
                                End If

                                If itemA.MinWidth.EndsWith("*") Then
                                    flg_Huko = True
                                End If
                                If itemA.MinWidth.EndsWith("#") Then
                                    flg_Mark = True
                                End If

                                For i As Integer = 0 To 5
                                    Dim lineSizeStr As String
                                    lineSizeStr = tblItem.OutLength(i)
                                    itemA.Width(i) = lineSizeStr
                                    If itemA.Width(i)(0) = "※"c Then
                                        flg_Khmark = True
                                    End If

                                    If itemA.Width(i).EndsWith("*") Then
                                        flg_Huko = True
                                    End If
                                    If itemA.Width(i).EndsWith("#") Then
                                        flg_Mark = True
                                    End If
                                Next

                                itemList.Add(itemList.Count + 1, itemA)

                                Dim itemB As PowerSupplyWiringItem = New PowerSupplyWiringItem("ｂ")

                                itemB.MinWidth = tblItem.InMinWidth
                                If itemB.MinWidth(0) = "※"c Then
                                    flg_Khmark = True
                                End If

                                If itemB.MinWidth.EndsWith("*") Then
                                    flg_Huko = True
                                End If
                                If itemB.MinWidth.EndsWith("#") Then
                                    flg_Mark = True
                                End If

                                For i As Integer = 0 To 5
                                    Dim lineSizeStr As String
                                    lineSizeStr = tblItem.InLength(i)
                                    itemB.Width(i) = lineSizeStr
                                    If itemB.Width(i)(0) = "※"c Then
                                        flg_Khmark = True
                                    End If

                                    If itemB.Width(i).EndsWith("*") Then
                                        flg_Huko = True
                                    End If
                                    If itemB.Width(i).EndsWith("#") Then
                                        flg_Mark = True
                                    End If
                                Next

                                itemList.Add(itemList.Count + 1, itemB)
                            End If
                        End If
                End Select


            End If
            ' The system number appears only in the first row, as IndexOf + 1 in two digits, so
            ' IndexOf 4 gives "[05]". Later rows draw a rule from the 記号 column rightwards,
            ' leaving the 系統 cell merged down the system's rows.
            Dim isFirst As Boolean = True
            For Each item As PowerSupplyWiringItem In itemList.Values
                If getBlockSize = False Then
                    If isFirst Then
                        txt = "[" & (tbs.IndexOf + 1).ToString("00") & "]"
                        _textSize = g.MeasureString(txt, _normalFont)
                        g.DrawString(txt, _
                                             _normalFont, Brushes.Black, _
                                             columns(PowerWireWidthColumns.系統).Center - _textSize.Width / 2, _currentY + _normalFontMarginTop)
                        isFirst = False
                    Else
                        '横線
                        g.DrawLine(_linePen, _
                                       columns(PowerWireWidthColumns.記号).Left, _currentY, _
                                       _infoArea.Right, _currentY)

                    End If


                    _textSize = g.MeasureString(item.Code, _normalFont)
                    ' Kind 1 centres the code across the merged symbol and minimum columns and
                    ' prints no minimum, while kind 2 prints the code and the minimum in their own
                    ' columns.
                    If tubeType = 1 Then
                        g.DrawString(item.Code, _
                                     _normalFont, Brushes.Black, _
                                     columns(PowerWireWidthColumns.記号).Left + ((columns(PowerWireWidthColumns.記号).Width + columns(PowerWireWidthColumns.最小太さ).Width) / 2) - _textSize.Width / 2, _currentY + _normalFontMarginTop)
                    Else
                        g.DrawString(item.Code, _
                                     _normalFont, Brushes.Black, _
                                     columns(PowerWireWidthColumns.記号).Center - _textSize.Width / 2, _currentY + _normalFontMarginTop)
                        _textSize = g.MeasureString(item.MinWidth, _normalFont)
                        g.DrawString(item.MinWidth, _
                                     _normalFont, Brushes.Black, _
                                     columns(PowerWireWidthColumns.最小太さ).Center - _textSize.Width / 2, _currentY + _normalFontMarginTop)


                    End If

                    '太さ
                    For i As Integer = 0 To 5

                        _textSize = g.MeasureString(item.Width(i), _normalFont)
                        g.DrawString(item.Width(i), _
                                     _normalFont, Brushes.Black, _
                                     columns(PowerWireWidthColumns.最小太さ + 1 + i).Center - _textSize.Width / 2, _currentY + _normalFontMarginTop)
                    Next


                End If

                '行進
                _currentY = _currentY + _normalFontHeight

            Next

            ' Vertical rules run from sysStartY down to the last row and skip the same column as
            ' the header rules, covering this system's header and rows in one stroke.
            If getBlockSize = False Then
                '縦罫線
                For i As Integer = 1 To PowerWireWidthColumns.max
                    Dim nowColId As PowerWireWidthColumns = CType(PowerWireWidthColumns.系統 + i, PowerWireWidthColumns)
                    If tubeType <> 2 Then
                        If nowColId = PowerWireWidthColumns.最小太さ Then
                            Continue For
                        End If
                    End If

                    g.DrawLine(_linePen, _
                               columns(nowColId).Left, sysStartY, _
                               columns(nowColId).Left, _currentY)
                Next

            End If

        Next

        'テーブル枠描画
        _currentTableUnderLine = _currentY
        ' The frame spans from the title's top down to the last row, and the footnotes are placed
        ' below it, outside the frame.
        If getBlockSize = False Then
            g.DrawRectangle(_linePen, _infoArea.Left, _currentTableTopLine, _infoArea.Width, _currentTableUnderLine - _currentTableTopLine)

            ' The footnote text has one line per set flag, each ending in a line feed, followed by
            ' a blank line and the closing reminder, which is always printed.
            txt = ""
            If flg_Khmark Then
                txt = "　※電源端子板の最大太さを超える接続になるため、ユニット近傍にプルボックス（現地調達）を使用してください。"
                txt = txt & vbLf
            End If
            If flg_Huko Then
                txt = txt & "　* PQ線図（風量-機外静圧）の設定が高風量ゾーンの場合は技術資料の数値を確認してください。"
                txt = txt & vbLf
            End If
            If flg_Mark Then
                txt = txt & "　# 風量、機外静圧のどちらか一方でも定格を超える場合は技術資料の数値を確認してください。"
                txt = txt & vbLf
            End If
            txt = txt & vbLf
            txt = txt & "この資料の数値については技術資料等で再度確認してください。"

            g.DrawString(txt, _
       _normalFont, Brushes.Black, _
       columns(PowerWireWidthColumns.系統).Left, _currentY + _normalFontMarginTop)

            ' The position advances by one line height more than the number of footnote lines built.
            _currentY = _currentY + (_normalFontHeight * (txt.Split(ControlChars.Lf).Length + 1))
            ' With only flg_Khmark set, the text splits into three parts, so _currentY moves down
            ' four line heights; with no flag set it splits into two parts and moves down three.
            _currentTableUnderLine = _currentY
        End If

        ' Only the local reference is cleared here; the Graphics object came from e and is not
        ' disposed.
        g = Nothing

        ret = _currentTableUnderLine



        ' Measuring restores the saved position fields so the caller's next draw starts where
        ' measurement began; _textSize keeps the last measured size in either mode.
        If getBlockSize Then
            '開始時の座標に戻す
            _currentY = orgCurrentValue
            _currentTableTopLine = orgTableTopVal
            _currentTableUnderLine = orgTableUnderVal
        End If


        Return ret
    End Function

#End Region


#Region "内部変数構造体"
    ''' <summary>
    ''' 冷媒管構成要素
    ''' </summary>
    Private Structure _RenTube
        ''' <summary>冷媒管（液）管径</summary>
        Public LiquidSize As Double
        ''' <summary>追加冷媒量</summary>
        Public AddGaz As Double
        ''' <summary>液管長</summary>
        Public Length As Double
        ''' <summary>追加冷媒量(m)</summary>
        Public TotalAddGaz As Double

        ''' <summary>
        ''' The constructor sets only the liquid size and the per-unit addition; Length and
        ''' TotalAddGaz stay at their default 0 until they are assigned.
        ''' </summary>
        Public Sub New(ByVal liquidVal As Double, ByVal addGazVal As Double)
            Me.LiquidSize = liquidVal
            Me.AddGaz = addGazVal
        End Sub
    End Structure

#End Region

#Region "内部変数列挙体 Private Enum"
    ''' <summary>
    ''' タイトルテーブル項目列識別子
    ''' </summary>
    Private Enum NameColumns
        物件名称_タイトル = 0
        物件名称
        周波数_タイトル
        周波数
        ''' <summary>
        ''' max aliases the last member, 周波数 = 3, so a loop from 0 to max covers all four columns.
        ''' </summary>
        max = 周波数
    End Enum

    ''' <summary>
    ''' 凡例テーブル項目列
    ''' </summary>
    Private Enum PowerMarkColumns
        記号
        名称
        ''' <summary>
        ''' 記号 is 0 and max aliases 名称 = 1.
        ''' </summary>
        max = 名称
    End Enum

    ''' <summary>
    ''' 機器リスト項目列番号
    ''' </summary>
    Private Enum UnitListColumns
        タイプ
        品番
        ''' <summary>
        ''' _1 to _4 follow 品番 as values 2 to 5, so max equals 5.
        ''' </summary>
        _1
        _2
        _3
        _4
        max = _4
    End Enum

    ''' <summary>
    ''' 操作配線線種および名称項目番号
    ''' </summary>
    Private Enum ControlWireColumns
        図面線種
        操作線の名称
        ''' <summary>
        ''' max aliases 操作線の名称 = 1.
        ''' </summary>
        max = 操作線の名称
    End Enum

    ''' <summary>
    ''' 接続可能コントローラ一覧項目列
    ''' </summary>
    Private Enum ControllerColumns
        記号
        コントローラ等の名称
        品番
        ''' <summary>
        ''' max aliases 品番 = 2, covering three columns from 0.
        ''' </summary>
        max = 品番
    End Enum

    ''' <summary>
    ''' 配線部材等の名称項目列
    ''' </summary>
    Private Enum JointTypeColumns
        記号
        継手類種類
        品番
        ''' <summary>
        ''' _1 to _4 take values 3 to 6 after 品番 = 2, so max equals 6.
        ''' </summary>
        _1
        _2
        _3
        _4
        max = _4
    End Enum
    ''' <summary>
    ''' 電源配線線種項目列
    ''' </summary>
    Private Enum PowerWireColumns
        線種
        名称
        ''' <summary>
        ''' max aliases 名称 = 1.
        ''' </summary>
        max = 名称
    End Enum

    ''' <summary>
    ''' 動力配線こう長による太さタイトル項目列
    ''' </summary>
    Private Enum PowerWireWidthColumns
        系統
        記号
        最小太さ
        太さ1
        太さ2
        太さ3
        太さ4
        太さ5
        太さ6
        ''' <summary>
        ''' The values run from 系統 = 0 to 太さ6 = 8. The drawing code relies on 太さ1..太さ6 directly
        ''' following 最小太さ, because it reaches them as 最小太さ + 1 + i, and on max being the last
        ''' column in its rule loops.
        ''' </summary>
        max = 太さ6
    End Enum


    ''' <summary>
    ''' 配管サイズ項目列
    ''' </summary>
    Private Enum TubingSizeColumnsHeader
        記号
        配管サイズ
        ''' <summary>
        ''' 配管サイズ is 1 and _1 to _4 are 2 to 5, so max equals 5.
        ''' </summary>
        _1
        _2
        _3
        _4
        max = _4
    End Enum

    ''' <summary>
    ''' 配管長チェック項目列
    ''' </summary>
    Private Enum TubingLengthColumns
        許容範囲
        ''' <summary>
        ''' _1 to _4 are 1 to 4 after 許容範囲 = 0, so max equals 4.
        ''' </summary>
        _1
        _2
        _3
        _4
        max = _4
    End Enum

    ''' <summary>
    ''' 限界濃度項目列
    ''' </summary>
    Private Enum LimitDensityColumns
        記号
        冷媒量_室容量
        ''' <summary>
        ''' max aliases 冷媒量_室容量 = 1.
        ''' </summary>
        max = 冷媒量_室容量
    End Enum

    ''' <summary>
    ''' 書き出し対象ブロック項目列
    ''' </summary>
    Private Enum PrintBlockKeys
        ''' <summary>
        ''' None = 0 is also the default value of an unassigned PrintBlockKeys variable. The other
        ''' keys follow from 1 to 15 in declaration order, with the three Renewal_ keys at 5 to 7.
        ''' </summary>
        None = 0
        タイトル
        限界濃度
        備考
        配管サイズ
        Renewal_配管サイズ
        Renewal_配管サイズ判定結果
        Renewal_冷凍機油追加チャージ量
        配管長チェック
        継手リスト
        機器リスト
        操作配線線種
        コントローラ一覧
        配線部材等の名称
        電源配線線種
        電源線こう長
    End Enum



    ''' <summary>
    ''' 冷媒管列ヘッダー
    ''' </summary>
    Private Enum RenewalTubeColumnsHeader
        液管サイズ
        追加冷媒量
        ''' <summary>
        ''' _1 to _4 are 2 to 5 after 追加冷媒量 = 1, so max equals 5.
        ''' </summary>
        _1
        _2
        _3
        _4
        max = _4
    End Enum


#End Region

    End Class
End Namespace
