' Prints the "A" layout body of a calculation table page: one tubing system's details, then a pair
' of footnotes. SetActualCapacityOfIndoorAndOutdoorUnitsDetails_A draws a left column of system
' information. To its right it draws two rows, cooling then heating, for each indoor unit across
' the _colsA columns, followed by rules and a border. It moves the shared cursor _currentY and
' resumes from _IndoorIndex when a page fills. It also records in the _system…CurrentY fields
' where the information and detail sections ended. SetNotes_A reads _systemInformationCurrentY and
' _currentY to place its notes below whichever of those is lower.
Imports Belsara.DocumentObjects
Imports Belsara.PrintObjects
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports Talvato
Imports Talvato.SpgGlobalModule
Imports C1.C1Pdf

Namespace PrintObjects
Partial Class PrintCalculationTable
    Inherits PrintDocumentBase

#Region "書式定数定義"
#End Region

#Region "プライベート変数の定義"
    '描画関連

#End Region

#Region "細部項目印刷"

    ''' <summary>
    ''' Returns False when the block does not fully fit on the page, either at the up-front height
    ''' check or partway through the indoor rows. In the partway case _IndoorIndex keeps the first
    ''' unprinted unit so a later call can continue from it.
    ''' </summary>
    Private Function SetActualCapacityOfIndoorAndOutdoorUnitsDetails_A(ByVal e As PrintPageEventArgs,
                                                                      ByVal ts As TubingSystem) As Boolean

        Dim result_flag As Boolean = True
        Dim g As Graphics = e.Graphics
        ' The calculation is run once per call, and each indoor-unit column below looks its result
        ' up by iu.Key.
        Dim calcu As CalculationActualCapacity = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)

        Dim IuCount As Integer = 0
        Dim yPoint As Single = 0
        Dim tx As String = ""

        'システム情報行数
        Dim siDetailsCount As Integer = 13 + (ts.OutdoorUnits.Count)

        'if current line is over the table,then return 
        If _currentY + (_normalFontHeight + _normalFontTopSpace) * siDetailsCount > _drawArea.Bottom Then Return False

        'アンドアダ係数の場合
        Dim capacityCancelled As Boolean = True
        ' With no OutdoorUnitDivision, capacityCancelled stays True and the capacity columns are left blank.
        If (ts.OutdoorUnitDivision IsNot Nothing) Then
            capacityCancelled = ts.OutdoorUnitDivision.ActualCapacityCancel
        End If


        'Y座標を+2空ける
        yPoint = _currentY + _normalFontTopSpace
        ' IndexOf is zero-based and padded to two digits, so the first system is labelled "[01] "
        ' followed by its text.
        tx = "[" & (ts.IndexOf + 1).ToString("00") + "] " & ts.Text

        ' The name is clipped to the 系統名 column width, less half a character, with a word-boundary
        ' ellipsis so a long name cannot spill into the detail columns.
        Dim rect As RectangleF = New RectangleF(_colsA(AColKeys.系統名).Left + _normalFontWidth / 2, yPoint, _colsA(AColKeys.系統名).Width - _normalFontWidth / 2, _normalFontHeight)
        Dim sf1 As New StringFormat
        sf1.Trimming = StringTrimming.EllipsisWord
        g.DrawString(tx, _normalFont, Brushes.Black, rect, sf1)
        sf1.Dispose()

        yPoint = yPoint + _normalFontHeight * 2
        tx = _root.TextManager.GetText(TextResourceKeys.オブジェクト_室外機)
        g.DrawString(tx, _normalFont, Brushes.Black, _colsA(AColKeys.系統名).Left + _normalFontWidth, yPoint)

        For Each ou As OutdoorUnit In ts.OutdoorUnits

            ' Outdoor units without a Master print no line and do not move yPoint.
            If (ou.Master IsNot Nothing) Then
                yPoint += _normalFontHeight
                g.DrawString(ou.Master.ModelName, _normalFont, Brushes.Black, _colsA(AColKeys.系統名).Left + _normalFontWidth * 2, yPoint)
            End If

        Next

        yPoint = yPoint + _normalFontHeight * 2
        tx = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 71)
        g.DrawString(tx, _normalFont, Brushes.Black, _colsA(AColKeys.系統名).Left + _normalFontWidth, yPoint)
        yPoint = yPoint + _normalFontHeight
        ' The value from the cooling-keyed indexer of the tubing system is printed with two
        ' decimals and a percent sign, under the label taken from text offset 71.
        g.DrawString(ts(CoolHeatKeys.冷房).ToString(ConvertFormat("0.00")) & "%", _normalFont, Brushes.Black, _colsA(AColKeys.系統名).Left + _normalFontWidth * 2, yPoint)
        yPoint = yPoint + _normalFontHeight * 2
        tx = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_旧, TestResourceOffsetKeys.Base, 73)
        g.DrawString(tx, _normalFont, Brushes.Black, _colsA(AColKeys.系統名).Left + _normalFontWidth, yPoint)
        yPoint = yPoint + _normalFontHeight
        tx = _root.TextManager.GetFormattedText(TextResourceKeys.印刷_冷房時外気条件, ts.Temperature.DB.Summer.ToString(ConvertFormat("0.0")), ts.Temperature.RH.Summer.ToString())
        g.DrawString(tx, _normalFont, Brushes.Black, _colsA(AColKeys.系統名).Left + _normalFontWidth, yPoint)
        '暖房時の表示
        yPoint = yPoint + _normalFontHeight
        tx = _root.TextManager.GetFormattedText(TextResourceKeys.印刷_暖房時外気条件, ts.Temperature.DB.Winter.ToString(ConvertFormat("0.0")), ts.Temperature.RH.Winter.ToString())
        g.DrawString(tx, _normalFont, Brushes.Black, _colsA(AColKeys.系統名).Left + _normalFontWidth, yPoint)
        'アンドアダ係数　印刷
        yPoint = yPoint + _normalFontHeight * 2
        tx = _root.TextManager.GetFormattedText(TextResourceKeys.印刷_システム係数, ts.MeasureCoefficient.ToString(ConvertFormat("0.0")))
        g.DrawString(tx, _normalFont, Brushes.Black, _colsA(AColKeys.系統名).Left + _normalFontWidth, yPoint)


        ' The previous information bottom is kept so the border logic further down can size this
        ' system's box relative to it.
        _BeforeSystemInformationCurrentY = _systemInformationCurrentY
        ' The information section ends one line plus its top spacing below the coefficient line.
        _systemInformationCurrentY = yPoint + _normalFontHeight + _normalFontTopSpace


        _OutdoorIndex = 0
        ' With no outdoor units, no indoor rows are drawn and IuCount is forced to 1.
        If ts.OutdoorUnits.Count = 0 Then
            IuCount = 1
        Else
            ' The loop variable is the field itself, so printing resumes at the unit where the
            ' previous page stopped. After a full pass it equals IndoorUnits.Count.
            For _IndoorIndex = _IndoorIndex To ts.IndoorUnits.Count - 1
                'Current Line is over the Table
                If _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2 > _drawArea.Bottom Then
                    result_flag = False
                    Exit For
                End If

                Dim canvas1 As Boolean = False
                Dim iu As IndoorUnit = ts.IndoorUnits.ItemAt(_IndoorIndex)
                ' Units without a Master are skipped without drawing and are not counted in
                ' IuCount.
                If iu.Master Is Nothing Then Continue For


                IuCount = IuCount + 1

                '** キャンバス部分の表示 *****************************************************************************************
                For i As AColKeys = 1 To 13
                    For cchi As CoolHeatKeys = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                        Dim ta As TextAlignKeys = TextAlignKeys.Center

                        '２行目の表示位置はタイムリーに変更する
                        yPoint = _currentY + (If(cchi = CoolHeatKeys.冷房, _normalFontTopSpace, _normalFontHeight + _normalFontTopSpace * 2))

                        tx = ""

                        ' When capacityCancelled is set, every column after 冷暖房 keeps an empty tx, so only
                        ' number, name and cooling/heating labels print.
                        If capacityCancelled And i > AColKeys.冷暖房 Then

                        ElseIf i = AColKeys.番号_機番 Then
                            If cchi = CoolHeatKeys.冷房 Then
                                tx = "(" & iu.Order.ToString() & ")"
                            Else
                                tx = iu.DrawingNumber
                                ta = TextAlignKeys.Left
                            End If
                        ElseIf i = AColKeys.室名_品名 Then
                            If cchi = CoolHeatKeys.冷房 Then
                                tx = iu.RoomName
                            Else
                                tx = iu.Master.ModelName
                            End If
                            ta = TextAlignKeys.Left
                        ElseIf i = AColKeys.冷暖房 Then
                            tx = _root.TextManager.GetText(If(cchi = CoolHeatKeys.冷房, TextResourceKeys.テキスト_冷房KEY1, TextResourceKeys.テキスト_暖房KEY1))
                        ElseIf i = AColKeys.定格能力 Then
                            tx = calcu.IndoorUnitCalcResult(iu.Key).RatedCapacity(cchi).ToString(ConvertFormat(_kw_format))
                            ta = TextAlignKeys.Right
                        ElseIf i = AColKeys.室内ユニット補正能力 Then
                            tx = calcu.IndoorUnitCalcResult(iu.Key).EstimationCapa_kw(cchi).ToString(ConvertFormat(_kw_format))
                            ta = TextAlignKeys.Right
                        ElseIf i = AColKeys.室内温湿度条件 Then
                            tx = (If(cchi = CoolHeatKeys.冷房, iu.Temperature.DB.Summer, iu.Temperature.DB.Winter)).ToString(ConvertFormat("0.0")) & _root.TextManager.GetText(TextResourceKeys.度) & " "
                            tx = tx & (If(cchi = CoolHeatKeys.冷房, iu.Temperature.RH.Summer, iu.Temperature.RH.Winter)).ToString(ConvertFormat("0")) & _root.TextManager.GetText(TextResourceKeys.Percent)
                        ElseIf i = AColKeys.温度条件による能力補正係数 Then
                            tx = calcu.IndoorUnitCalcResult(iu.Key).CapaEstimationByTemp(cchi).ToString(ConvertFormat("0.0"))
                        ElseIf i = AColKeys.配管相当長_高低差 Then
                            ' The elevation and equivalent-length columns print a single value on
                            ' the cooling pass only. It is nudged down two top spaces so it sits
                            ' between the two rows.
                            If cchi <> CoolHeatKeys.冷房 Then Continue For
                            tx = calcu.IndoorUnitCalcResult(iu.Key).Elevation.ToString(ConvertFormat("0.0"))
                            yPoint = yPoint + _normalFontTopSpace * 2
                        ElseIf i = AColKeys.配管相当長_相当長 Then
                            If cchi <> CoolHeatKeys.冷房 Then Continue For
                            tx = calcu.IndoorUnitCalcResult(iu.Key)(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                            yPoint = yPoint + _normalFontTopSpace * 2
                        ElseIf i = AColKeys.配管相当長_補正係数 Then
                            tx = calcu.IndoorUnitCalcResult(iu.Key).CapaEstimationByLength(cchi).ToString(ConvertFormat("0.0"))
                        ElseIf i = AColKeys.実能力_kW Then
                            tx = calcu.IndoorUnitCalcResult(iu.Key).ActualCapacity_kw(cchi).ToString(ConvertFormat(_kw_format))
                            ta = TextAlignKeys.Right
                        ElseIf i = AColKeys.実能力_kcal_h Then
                            tx = calcu.IndoorUnitCalcResult(iu.Key).ActualCapacity_kcal(cchi).ToString(ConvertFormat(_kcal_format))
                            ta = TextAlignKeys.Right
                        ElseIf i = AColKeys.電気ヒータ Then
                            ' The heater value appears only on the heating row and only when its
                            ' capacity is positive; otherwise tx stays empty and nothing is drawn.
                            If cchi = CoolHeatKeys.暖房 And iu.Master.HeaterCapacity > 0 Then
                                tx = iu.Master.HeaterCapacity.ToString(ConvertFormat("0.0"))
                                ta = TextAlignKeys.Right
                            End If
                        End If

                        ' An empty tx means there is nothing to draw, as with cancelled capacity
                        ' columns, a missing heater value or an empty source string.
                        If tx.Length > 0 Then
                            _textSize = g.MeasureString(tx, _normalFont)
                            Select Case ta
                                Case TextAlignKeys.Left
                                    ' Left alignment indents by half a character. Right alignment
                                    ' ends half a character before the column edge, so with Right
                                    ' 500, text width 40 and char width 10, x is 455.
                                    g.DrawString(tx, _normalFont, Brushes.Black, _colsA(i).Left + _normalFontWidth / 2, yPoint)
                                Case TextAlignKeys.Center
                                    g.DrawString(tx, _normalFont, Brushes.Black, _colsA(i).Center - (_textSize.Width / 2), yPoint)
                                Case TextAlignKeys.Right
                                    g.DrawString(tx, _normalFont, Brushes.Black, _colsA(i).Right - _normalFontWidth / 2 - _textSize.Width, yPoint)
                            End Select

                        End If
                    Next

                Next


                ' The cooling/heating divider spans 冷暖房 through 温度条件による能力補正係数 and 配管相当長_補正係数
                ' through 実能力_kcal_h. It skips the single-value piping columns between them and
                ' the number, name and heater columns.
                g.DrawLine(_linePen, _colsA(AColKeys.冷暖房).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsA(AColKeys.温度条件による能力補正係数).Right, _currentY + _normalFontHeight + _normalFontTopSpace)
                g.DrawLine(_linePen, _colsA(AColKeys.配管相当長_補正係数).Left, _currentY + _normalFontHeight + _normalFontTopSpace, _colsA(AColKeys.実能力_kcal_h).Right, _currentY + _normalFontHeight + _normalFontTopSpace)

                _currentY = _currentY + _normalFontHeight * 2 + _normalFontTopSpace * 2

                ' This line closes the unit's two-row band from the number column through the
                ' heater column.
                g.DrawLine(_linePen, _colsA(CInt(AColKeys.番号_機番)).Left, _currentY, _colsA(CInt(AColKeys.電気ヒータ)).Right, _currentY) '８行目
            Next
        End If
        '** キャンバス部分の表示　終了 *********************************************************************************************

        _BeforeSystemDetailsCurrentY = _systemDetailsCurrentY
        _systemDetailsCurrentY = _currentY
        Dim siInfoRows As Integer = Math.Max(siDetailsCount, 4 * IuCount)
        For tcolI As AColKeys = AColKeys.系統名 To AColKeys.電気ヒータ

            ' Column dividers start four lines below the table top. They end at the bottom of the
            ' indoor rows, which may be above the end of the information column.
            g.DrawLine(_linePen, _colsA(tcolI).Right, _currentTableTopLine + _normalFontHeight * 4, _colsA(tcolI).Right, _currentY)
        Next

        ' When _systemCount is zero, the box runs from the table top to whichever section ended
        ' lower.
        If _systemCount = 0 Then
            If _systemDetailsCurrentY > _systemInformationCurrentY Then
                _currentTableUnderLine = _systemDetailsCurrentY
            Else
                _currentTableUnderLine = _systemInformationCurrentY
            End If
            g.DrawRectangle(_linePen, _colsA(AColKeys.系統名).Left, _currentTableTopLine, _colsA(AColKeys.電気ヒータ).Right - _colsA(AColKeys.系統名).Left, _currentTableUnderLine - _currentTableTopLine)
        Else
            If _BeforeSystemDetailsCurrentY > _BeforeSystemInformationCurrentY Then
                ' The box height repeats how far the longer section advanced. For example, with
                ' top 100 and details moving from 300 to 420, the underline becomes 220 and a
                ' 120-high box is drawn from 300.
                _currentTableUnderLine = _currentTableTopLine + _systemDetailsCurrentY - _BeforeSystemDetailsCurrentY
                g.DrawRectangle(_linePen, _colsA(AColKeys.系統名).Left, _BeforeSystemDetailsCurrentY,
                                _colsA(AColKeys.電気ヒータ).Right - _colsA(AColKeys.系統名).Left, _currentTableUnderLine - _currentTableTopLine)
            Else
                _currentTableUnderLine = _currentTableTopLine + _systemInformationCurrentY - _BeforeSystemInformationCurrentY
                g.DrawRectangle(_linePen, _colsA(AColKeys.系統名).Left, _BeforeSystemInformationCurrentY,
                                _colsA(AColKeys.電気ヒータ).Right - _colsA(AColKeys.系統名).Left, _currentTableUnderLine - _currentTableTopLine)
            End If
        End If

        ' The cursor continues below the lower of the two sections, so a long information column
        ' pushes the next system down even when there are few indoor units.
        If _systemDetailsCurrentY > _systemInformationCurrentY Then
            _currentY = _systemDetailsCurrentY
        Else
            _currentY = _systemInformationCurrentY
        End If
        g.DrawRectangle(_linePen, _colsA(AColKeys.系統名).Left, _currentTableTopLine,
                        _colsA(AColKeys.電気ヒータ).Right - _colsA(AColKeys.系統名).Left, _currentY - _currentTableTopLine)

        ' This only clears the local reference; the Graphics object belongs to the print event and
        ' is not disposed here.
        g = Nothing

        Return result_flag
    End Function

#End Region

#Region "Notes印刷"
    ''' <summary>
    ''' Writes two fixed Japanese notes below the lower of the information and detail sections. They
    ''' say that the temperature correction coefficient ② includes a frosting/defrosting correction,
    ''' and that actual capacity ①×②×③ is capped at the maximum capacity.
    ''' </summary>
    Private Sub SetNotes_A(ByVal e As PrintPageEventArgs)
        Dim tx As String = ""
        Dim g As Graphics = e.Graphics
        Dim txNotes As String = "注："
        ' The width of the "注：" prefix is measured once so both note lines can be indented to
        ' start just after it.
        Dim s1 As SizeF = g.MeasureString(txNotes, _normalFont)
        Dim height As Single = 0.0
        Dim lineLeft As Single
        Dim lineTop As Single

        ' The notes start below whichever of _systemInformationCurrentY and _currentY is lower on
        ' the page.
        If _systemInformationCurrentY > _currentY Then
            height = _systemInformationCurrentY
        Else
            height = _currentY
        End If

        ' Pass 0 draws the prefix directly and sets up note ②. Pass 1 sets up the second note. The
        ' shared DrawString after the branch prints the note text of each pass.
        For i As Integer = 0 To 1
            If i = 0 Then
                tx = txNotes
                _textSize = g.MeasureString(tx, _normalFont)
                lineLeft = _colsA(AColKeys.配管相当長_相当長).Left
                ' Half a text height of gap is left between the table bottom and the first note
                ' line.
                lineTop = height + _textSize.Height * 0.5
                g.DrawString(tx, _normalFont, Brushes.Black, lineLeft, lineTop)
                tx = "②温度条件による能力補正係数に着霜・除霜時による補正係数が含まれます。"
                _textSize = g.MeasureString(tx, _normalFont)
                lineLeft = _colsA(AColKeys.配管相当長_相当長).Left + s1.Width
                lineTop = height + _textSize.Height * 0.5

            ElseIf i = 1 Then
                tx = "①×②×③の実能力が最大能力を超えた場合は実能力＝最大能力となります。"
                lineLeft = _colsA(AColKeys.配管相当長_相当長).Left + s1.Width
                ' The second line is placed one text height below the first, using the height
                ' measured for note ② on the previous pass.
                lineTop = height + _textSize.Height * 1.5

            End If
            g.DrawString(tx, _normalFont, Brushes.Black, lineLeft, lineTop)
        Next
        g = Nothing
    End Sub
#End Region

End Class

End Namespace
