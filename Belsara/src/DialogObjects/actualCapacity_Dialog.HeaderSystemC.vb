' Builds the multi-line column headers of the two result grids on the actual-capacity dialog, and
' fills the summary rows of the system grid for a chosen tubing system. SetCtypeHeader clears both
' grids and sets their column counts, fixed rows, widths and merged header cells, taking every
' caption from the shared TextManager. When it finishes it sets _headerInitialized.
' SetCtypeTubingSystem reshapes the system grid to two data rows. It either blanks those rows when
' no system is passed, or writes the ratio, outdoor conditions and equivalent-length text of the
' given TubingSystem. Both methods use the class-level cell ranges _item and _item2 as scratch
' slots.
Imports C1.Win.C1FlexGrid
Imports Talvato
Imports Belsara.DocumentObjects
Imports Belsara.Report.TextManager

Namespace DialogObjects
Partial Friend Class actualCapacity_Dialog
    Inherits Belsara.DialogObjects.DialogBase

#Region " ヘッダー設定:文字列を作成 "

    ''' <summary>
    ''' Each caption is looked up by the result-check base key plus an offset set and an index. A
    ''' "|" inside a resource string marks a line break and is turned into vbCrLf, so one merged
    ''' header cell can show several lines.
    ''' </summary>
    Private Sub SetCtypeHeader()
        Dim headerBaseKey As TextResourceKeys = TextResourceKeys.実能力計算結果確認
        Dim headerTestKey As TestResourceOffsetKeys = TestResourceOffsetKeys.Spread
        With systemInformationC1FlexGrid
            ' Clearing with ClearFlags.All and emptying MergedRanges before rebuilding means a
            ' repeated call starts from a blank grid instead of stacking duplicate merges.
            .Clear(ClearFlags.All)
            .Cols.Count = 7
            .Rows.Fixed = 3
            .AllowMerging = AllowMergingEnum.Custom
            .MergedRanges.Clear()
            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

            ' Each column from 冷暖房 up to index 6 becomes one block spanning the fixed rows 0 to 2.
            ' Columns not named in the Select keep their default width and get no caption here.
            For i As Integer = ASystemInformationHeaderColumns.冷暖房 To 6
                _item = .GetCellRange(0, i, 2, i)
                Select Case CType(i, ASystemInformationHeaderColumns)
                    Case ASystemInformationHeaderColumns.冷暖房
                        _item.Data = ""
                        .Cols(i).Width = 49
                    Case ASystemInformationHeaderColumns.室内外能力比
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey, 21).Replace("|", vbCrLf)
                        .Cols(i).Width = 86
                    Case ASystemInformationHeaderColumns.室外温湿度条件
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey, 34).Replace("|", vbCrLf)
                        .Cols(i).Width = 73
                    Case ASystemInformationHeaderColumns.相当長
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey, 24).Replace("|", vbCrLf)
                        .Cols(i).Width = 106
                End Select
                ' Under custom merging only the ranges listed in MergedRanges are joined, so a
                ' column's three header rows show as one cell only because its range is added
                ' here.
                .MergedRanges.Add(_item)
            Next
        End With
        With actualCapacityOfIndoorUnitC1FlexGrid
            Dim headerTestKey2 As TestResourceOffsetKeys = TestResourceOffsetKeys.Message
            .Clear(ClearFlags.All)
            ' Fourteen columns with four fixed rows. Most headers span rows 0 to 3, while the two
            ' grouped headings take rows 0 and 1 over their sub-columns, whose own captions sit in
            ' rows 2 and 3.
            .Cols.Count = 14
            .Rows.Fixed = 4
            .AllowMerging = AllowMergingEnum.Custom
            .MergedRanges.Clear()
            .Styles.Fixed.TextAlign = TextAlignEnum.CenterCenter

            For i As Integer = CActualCapacityHeaderColumns.番号_図番 To CActualCapacityHeaderColumns.実能力
                Select Case CType(i, CActualCapacityHeaderColumns)
                    Case CActualCapacityHeaderColumns.空気条件による能力補正_空気条件, _
                        CActualCapacityHeaderColumns.空気条件による能力補正_補正比, _
                        CActualCapacityHeaderColumns.配管相当長による補正_高低差, _
                        CActualCapacityHeaderColumns.配管相当長による補正_相当長, _
                        CActualCapacityHeaderColumns.配管相当長による補正_補正係数
                        ' A sub-column caption occupies only the lower two header rows.
                        _item = .GetCellRange(2, i, 3, i)
                        ' The group heading starts at the first sub-column of each group. It is
                        ' two columns wide (i to i+1) for the air-condition correction group and
                        ' three wide (i to i+2) for the pipe equivalent-length group. For later
                        ' sub-columns a range is also computed here, but it gets no data and is
                        ' not added to MergedRanges.
                        If i = CActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Then
                            _item2 = .GetCellRange(0, i, 1, i + 1)
                        Else
                            _item2 = .GetCellRange(0, i, 1, i + 2)
                        End If

                    ' Any column outside the two groups fills all four header rows as a single
                    ' cell.
                    Case Else
                        _item = .GetCellRange(0, i, 3, i)
                End Select
                ' A second pass over the same column sets caption and width, using the _item and
                ' _item2 picked in the Select above for the same i.
                Select Case CType(i, CActualCapacityHeaderColumns)
                    Case CActualCapacityHeaderColumns.番号_図番
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 0).Replace("|", vbCrLf)
                        .Cols(i).Width = 81
                    Case CActualCapacityHeaderColumns.室名_品番
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 1).Replace("|", vbCrLf)
                        .Cols(i).Width = 130
                    Case CActualCapacityHeaderColumns.冷暖房
                        ' Only the width is set here; no caption is written, so the cell keeps
                        ' what the Clear left.
                        .Cols(i).Width = 49
                    Case CActualCapacityHeaderColumns.定格能力
                        ' Most cases below follow this pattern: the Message-set caption, a line
                        ' break, then a second line from the Spread set (index 80, 81 or 83
                        ' depending on the column).
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 2).Replace("|", vbCrLf) & vbCrLf _
                                     & _root.TextManager.GetText(headerBaseKey, headerTestKey, 81)
                        .Cols(i).Width = 61
                    Case CActualCapacityHeaderColumns.室内外接続容量比
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 3).Replace("|", vbCrLf) & vbCrLf _
                                     & _root.TextManager.GetText(headerBaseKey, headerTestKey, 80)
                        .Cols(i).Width = 73
                    Case CActualCapacityHeaderColumns.空気条件による能力補正_空気条件
                        _item2.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 4).Replace("|", vbCrLf)
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 5).Replace("|", vbCrLf)
                        .Cols(i).Width = 73
                    Case CActualCapacityHeaderColumns.空気条件による能力補正_補正比
                        ' The Spread text is appended right after the caption with no vbCrLf
                        ' between them, so a second line appears only where the resource text
                        ' itself carries a "|".
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 6).Replace("|", vbCrLf) & _
                                     _root.TextManager.GetText(headerBaseKey, headerTestKey, 80).Replace("|", vbCrLf)
                        .Cols(i).Width = 53
                    Case CActualCapacityHeaderColumns.補正能力
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 7).Replace("|", vbCrLf) & vbCrLf _
                                     & _root.TextManager.GetText(headerBaseKey, headerTestKey, 81)
                        .Cols(i).Width = 73
                    Case CActualCapacityHeaderColumns.配管相当長による補正_高低差
                        _item2.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 8).Replace("|", vbCrLf)
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 9).Replace("|", vbCrLf) & vbCrLf & _
                                     _root.TextManager.GetText(headerBaseKey, headerTestKey, 83)
                        .Cols(i).Width = 55
                    Case CActualCapacityHeaderColumns.配管相当長による補正_相当長
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 10).Replace("|", vbCrLf) & vbCrLf _
                                     & _root.TextManager.GetText(headerBaseKey, headerTestKey, 83)
                        .Cols(i).Width = 46
                    Case CActualCapacityHeaderColumns.配管相当長による補正_補正係数
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 11).Replace("|", vbCrLf) & vbCrLf _
                                     & _root.TextManager.GetText(headerBaseKey, headerTestKey, 80)
                        .Cols(i).Width = 65
                    Case CActualCapacityHeaderColumns.室内機配分比率
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 12).Replace("|", vbCrLf) & vbCrLf _
                                     & _root.TextManager.GetText(headerBaseKey, headerTestKey, 80)
                        .Cols(i).Width = 61
                    Case CActualCapacityHeaderColumns.室内機補正能力
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 13).Replace("|", vbCrLf) & vbCrLf _
                                     & _root.TextManager.GetText(headerBaseKey, headerTestKey, 81)
                        .Cols(i).Width = 61
                    Case CActualCapacityHeaderColumns.実能力
                        _item.Data = _root.TextManager.GetText(headerBaseKey, headerTestKey2, 14).Replace("|", vbCrLf) & vbCrLf _
                                     & _root.TextManager.GetText(headerBaseKey, headerTestKey, 81)
                        .Cols(i).Width = 61
                End Select
                ' Only the first column of each group adds its group heading range, so each
                ' heading is registered once even though _item2 was reassigned for the other
                ' sub-columns.
                If i = CActualCapacityHeaderColumns.空気条件による能力補正_空気条件 Or i = CActualCapacityHeaderColumns.配管相当長による補正_高低差 Then
                    .MergedRanges.Add(_item)
                    .MergedRanges.Add(_item2)
                Else
                    .MergedRanges.Add(_item)
                End If
            Next
        End With
        ' Set only after both grids have been fully rebuilt.
        _headerInitialized = True

    End Sub

#End Region

#Region " 系統設定:文字列を作成 "

    ''' <summary>
    ''' ts may be Nothing, in which case data rows 3 and 4 are blanked but keep their colours.
    ''' Otherwise they are filled from ts: in the split columns, row 3 takes the 冷房 values and row 4
    ''' the 暖房 values.
    ''' </summary>
    Private Sub SetCtypeTubingSystem(ByVal ts As TubingSystem)
        With systemInformationC1FlexGrid
            ' Sets the grid to four columns and five rows. With three fixed rows, this leaves
            ' exactly rows 3 and 4 for data, which every GetCellRange call below addresses.
            .Cols.Count = 4
            .Rows.Count = 5
            .Rows.Fixed = 3
            .AllowMerging = AllowMergingEnum.Custom
            ' Stores the combo box's current index; a standard ComboBox reports -1 when nothing is
            ' selected.
            _systemCount = systemComboBox.SelectedIndex
            ' This branch sets only styles and empty data; no range is added to MergedRanges.
            If ts Is Nothing Then
                For i As Integer = CSystemInformationHeaderColumns.冷暖房 To CSystemInformationHeaderColumns.相当長
                    Select Case CType(i, CSystemInformationHeaderColumns)
                        ' These two columns use one white cell across both data rows.
                        Case CSystemInformationHeaderColumns.室内外能力比, CSystemInformationHeaderColumns.相当長
                            _item = .GetCellRange(3, i, 4, i)
                            _item.Data = ""
                            _item.StyleNew.BackColor = Color.White
                            borderColor()
                        ' The other columns are split, with row 3 light cyan and row 4 light
                        ' yellow with a light gray border colour and BorderDirEnum.None.
                        Case Else
                            _item = .GetCellRange(3, i)
                            _item.StyleNew.BackColor = Color.LightCyan
                            borderColor()
                            _item.Data = ""
                            _item2 = .GetCellRange(4, i)
                            _item2.StyleNew.BackColor = Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = BorderDirEnum.None

                            _item2.Data = ""
                    End Select
                Next
            Else
                ' Uses the same layout as the empty branch, plus column data types and alignment;
                ' the second Select below writes into the ranges chosen here.
                For i As Integer = CSystemInformationHeaderColumns.冷暖房 To CSystemInformationHeaderColumns.相当長
                    Select Case CType(i, CSystemInformationHeaderColumns)
                        Case CSystemInformationHeaderColumns.室内外能力比, CSystemInformationHeaderColumns.相当長
                            _item = .GetCellRange(3, i, 4, i)
                            _item.StyleNew.BackColor = Color.White
                            borderColor()
                            ' The ratio column is bottom-aligned, and the equivalent-length column
                            ' is typed as String and centred.
                            If i = CSystemInformationHeaderColumns.室内外能力比 Then
                                .Cols(i).TextAlign = TextAlignEnum.CenterBottom
                            Else
                                .Cols(i).DataType = GetType(String)
                                .Cols(i).TextAlign = TextAlignEnum.CenterCenter
                            End If
                        Case Else
                            .Cols(i).DataType = GetType(String)
                            .Cols(i).TextAlign = TextAlignEnum.CenterBottom
                            _item = .GetCellRange(3, i)
                            _item.StyleNew.BackColor = Color.LightCyan
                            borderColor()
                            _item2 = .GetCellRange(4, i)
                            _item2.StyleNew.BackColor = Color.LightYellow
                            _item2.StyleNew.Border.Color = Color.LightGray
                            _item2.StyleNew.Border.Direction = BorderDirEnum.None

                    End Select
                    ' Relies on the _item and _item2 set in the Select above during the same pass.
                    ' For the merged columns, _item2 still holds an earlier column's range and is
                    ' not touched.
                    Select Case CType(i, CSystemInformationHeaderColumns)
                        Case CSystemInformationHeaderColumns.冷暖房
                            ' The labels for the two split rows come from Spread offsets 11 and
                            ' 12.
                            _item.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 11)
                            _item2.Data = _root.TextManager.GetText(TextResourceKeys.実能力計算結果確認, TestResourceOffsetKeys.Spread, 12)
                        Case CSystemInformationHeaderColumns.室内外能力比
                            ' Only the 冷房 entry of USRCP is shown, in the merged cell spanning
                            ' both rows, formatted through ConvertFormat("0.00").
                            _item.Data = ts.USRCP(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00"))
                        Case CSystemInformationHeaderColumns.室外温湿度条件
                            ' The 冷房 pass builds the row-3 text from the Summer values, and the 暖房
                            ' pass builds the row-4 text from the Winter values.
                            For j As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                                ' Each text is the dry-bulb value, the degree text, a space, the
                                ' humidity as a whole number and then the percent text.
                                Dim result As String = CType(If(j = CoolHeatKeys.冷房, ts.Temperature.DB.Summer, ts.Temperature.DB.Winter), Double).ToString(ConvertFormat("0.0"))
                                result = result & _root.TextManager.GetText(TextResourceKeys.度) & " "
                                ' If the stored humidity is fractional, CType to Integer rounds to
                                ' nearest with ties to even, so 62.5 shows as 62 and 63.5 as 64.
                                result = result & CType(If(j = CoolHeatKeys.冷房, ts.Temperature.RH.Summer, ts.Temperature.RH.Winter), Integer).ToString()
                                result = result & _root.TextManager.GetText(TextResourceKeys.Percent)
                                If j = CoolHeatKeys.冷房 Then
                                    _item.Data = result
                                Else
                                    _item2.Data = result
                                End If
                            Next
                        Case CSystemInformationHeaderColumns.相当長
                            ' The coefficient, formatted via ConvertFormat("0.0"), is inserted
                            ' into formatted text resource 70314.
                            _item.Data = _root.TextManager.GetFormattedText(70314, ts.MeasureCoefficient.ToString(ConvertFormat("0.0")))
                    End Select
                    ' Merged columns register their two-row range, while split columns register
                    ' each single cell so the two rows stay separate under custom merging.
                    If i = CSystemInformationHeaderColumns.室内外能力比 Or i = CSystemInformationHeaderColumns.相当長 Then
                        .MergedRanges.Add(_item)
                    Else
                        .MergedRanges.Add(_item)
                        .MergedRanges.Add(_item2)
                    End If
                Next
            End If

        End With

    End Sub

#End Region

End Class
End Namespace
