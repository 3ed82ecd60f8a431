' Draws one tubing system's block of the actual capacity calculation table onto a print page and
' reports whether the whole block fit. It runs the capacity calculation, writes the system
' heading, then the outdoor unit rows through SetOutdoorUnit_E, then one two-line row per indoor
' unit (cooling above, heating below), then a total row, and finally the frame and column rules.
' Page position is kept in the shared fields _currentY, _OutdoorIndex and _IndoorIndex. Rows
' advance _currentY, and an index field is left at the first unit that did not fit, so a later
' call resumes from that unit. Column positions come from _colsE.
Imports System.Drawing.Text
Imports Talvato.SpgGlobalModule
Imports System.Drawing.Drawing2D
Imports Belsara.DocumentObjects
Imports C1.C1Pdf

Namespace PrintObjects
  Partial Friend Class PrintCalculationTable
    Inherits PrintDocumentBase
    '標準サイズフォント幅

#Region " 実能力計算表 "

    Private Function SetActualCapacityOfIndoorAndOutdoorUnitsDetails_E(ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal ts As TubingSystem) As Boolean

      ' The PAC-only pass in hybrid mode must run first, because its result is an input to the
      ' full calculation. Every printed value comes from calcResult, the full pass.
      Dim calcResult As CalculationActualCapacity
      Dim calcResultPAC As CalculationActualCapacity = ts.Calculation(CalculatingExceptionMode.ハイブリッド, EnergyTypes.PAC, Nothing)
      calcResult = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, calcResultPAC)
      '印刷を続ける場合true
      Dim printContinue As Boolean = True

      Dim s As String = ""

      Dim printPosY As Single
      Dim printPosYOld As Single
      Dim col As ColumnInfo
      Dim writeCount As Integer = 0
      Dim writeCountOutdoorMax As Integer = 0
      Dim writeCountIndoorMax As Integer = 0
      Dim outdoorUnitPrinted As Boolean = False

      Dim TextRect As RectangleF
      Dim sf As StringFormat
      Dim ecKeysMax As Integer
      Dim encTextAlign As TextAlignKeys
      Dim setOutdoorUnitWrited As Boolean

      Dim setUnit As OutdoorUnit
      Dim targetOutdoorUnit As OutdoorUnit
      Dim targetIndoorUnit As IndoorUnit
      Dim writeLineCount As Integer
      Dim eckey As EColKeys
      Dim ehKey As CoolHeatKeys
      Dim ehKey2 As CoolHeatKeys
      Dim totalCapacity As Decimal
      Dim indoor As IndoorUnit
      Dim eclKey As EColKeys

      Dim g As Graphics = e.Graphics

      'テーブル開始ラインセット
      printPosY = _currentY

      '出力値初期化
      printPosYOld = 0.0
      ' printPosY is zeroed here but set again from _currentY before the heading is drawn, so only
      ' that later value matters.
      writeCount = 0
      outdoorUnitPrinted = False
      printPosY = 0

      ecKeysMax = 4

      ' Four font heights must remain below _currentY. Otherwise the method returns False before
      ' drawing anything, not even the frame.
      If _currentY + _normalFontHeight * ecKeysMax > _drawArea.Bottom Then
        Return False
      End If

      '■■■ [01] 系統名…　■■■
      printPosY = _currentY + _normalFontTopSpace

      ' IndexOf is zero-based and is shown two-digit and one-based. For example, IndexOf 0 with
      ' text "A" gives "[01] A", and IndexOf 11 gives "[12] A".
      s = "[" & (ts.IndexOf + 1).ToString("00") & "] " & ts.Text

      col = _colsE(EColKeys.系統名)
      ' The box is indented half a character and is one line high. With EllipsisWord, a long
      ' system name is cut at a word and ends in an ellipsis instead of spilling out of the 系統名
      ' column.
      TextRect = New RectangleF(col.Left + _normalFontWidth / 2, printPosY, col.Width - _normalFontWidth / 2, _normalFontHeight)
      sf = New StringFormat()
      sf.Trimming = StringTrimming.EllipsisWord

      g.DrawString(s, _normalFont, Brushes.Black, TextRect, sf)
      sf.Dispose()

      printPosY += _normalFontHeight
      ' This line and the name above use the local printPosY, not _currentY. They sit in the 系統名
      ' column beside the unit rows drawn next, rather than pushing those rows down.
      s = _root.TextManager.GetFormattedText(TextResourceKeys.TargetTubingSystemMeasureCoefficient, ts.MeasureCoefficient.ToString(ConvertFormat("0.0")))

      g.DrawString(s, _normalFont, Brushes.Black, _colsE(EColKeys.系統名).Left + _normalFontWidth, printPosY)

      If ts.OutdoorUnits.Count = 0 Then

        '全機種を計算対象外にした場合、ダミーのためrowを設定しておく
        writeCountOutdoorMax = 1
      Else

        setOutdoorUnitWrited = False
        'セットユニットがあれば先に印刷する ＲＯＯＰなどの４馬力同士はダウンサイジングしていので室外機は
        'リストに存在しない
        If (ts.SetOutdoorUnit IsNot Nothing And _OutdoorIndex = 0) Then
          '出力すべき行数チェック
          ' The set unit's row (two lines and two top spaces) goes on this page only with the eight
          ' rows under it that the first outdoor unit needs; left alone at the page end it would
          ' be printed again on the next page, as _OutdoorIndex is still 0 there.
          If _currentY + _normalFontHeight * (2 + 8) + _normalFontTopSpace * 2 > _drawArea.Bottom Then
            ' Setting printContinue to False here skips the outdoor loop, the indoor rows and the
            ' total row. The frame for the part already drawn is still drawn below.
            printContinue = False
          Else


            'UWZ00168564 【No.02-0435】複数系統図の表示バグ
            setUnit = New OutdoorUnit
            ' The set model is wrapped in a new OutdoorUnit so it is drawn by the same
            ' SetOutdoorUnit_E as the listed units. For those listed units, the last argument
            ' becomes False once this set row has printed.
            setUnit.Master = ts.SetOutdoorUnit

            SetOutdoorUnit_E(e, calcResult, ts, setUnit, True)

            setOutdoorUnitWrited = True
            outdoorUnitPrinted = True
            'UWZ00168564 【No.02-0435】複数系統図の表示バグ
          End If

        End If

        If printContinue Then

          ' The loop control variable is the field _OutdoorIndex. After Exit For it holds the
          ' index of the unit that did not fit. After a full run it equals Count, so later calls
          ' for this system skip the loop.
          For _OutdoorIndex = _OutdoorIndex To ts.OutdoorUnits.Count - 1
            '出力すべき行数チェック
            If _currentY + _normalFontHeight * (8 + 0) > _drawArea.Bottom Then
              printContinue = False
              Exit For
            End If

            targetOutdoorUnit = ts.OutdoorUnits.ItemAt(_OutdoorIndex)
            ' A unit without Master is neither drawn nor counted. Its space check has still been
            ' made.
            If targetOutdoorUnit.Master Is Nothing Then Continue For

            writeCountOutdoorMax += 1

            SetOutdoorUnit_E(e, calcResult, ts, targetOutdoorUnit, Not setOutdoorUnitWrited)
            outdoorUnitPrinted = True

          Next
        End If
      End If

      If printContinue Then
        ' The full-width separator under the outdoor section is drawn only when this call printed
        ' at least one outdoor row.
        If outdoorUnitPrinted Then
          _currentY += _normalFontTopSpace
          g.DrawLine(_linePen, _colsE(EColKeys.番号_図番).Left, _currentY, _colsE(EColKeys.実能力_kW).Right, _currentY)

        End If

        If ts.IndoorUnits.Count = 0 Then

          '全機種を計算対象外にした場合、ダミーのためrowを設定しておく
          writeCountIndoorMax = 1
        Else

          With ts.IndoorUnits
            ' Like the outdoor loop, this loop resumes at the field _IndoorIndex and leaves it at
            ' the unit that did not fit.
            For _IndoorIndex = _IndoorIndex To .Count - 1
              '出力すべき行数チェック
              'まず出力する表の行数・列数を求めます。
              writeLineCount = 4

              ' The last unit also reserves room for the total row. For example, with a font
              ' height of 10, a middle unit needs 10 × (4 + 5) = 90 below _currentY, and the last
              ' unit needs 10 × (8 + 5) = 130.
              If _IndoorIndex = ts.IndoorUnits.Count - 1 Then
                writeLineCount += 4
              End If

              If _currentY + _normalFontHeight * (writeLineCount + 5) >
                              _drawArea.Bottom Then

                printContinue = False
                Exit For
              End If

              targetIndoorUnit = ts.IndoorUnits.ItemAt(_IndoorIndex)
              ' Units without Master are skipped after the space check, so they never get a row or
              ' a place in the totals.
              If targetIndoorUnit.Master Is Nothing Then Continue For

              writeCountIndoorMax += 1

              'それから表の中に文字を描きます

              For eckey = EColKeys.番号_図番 To EColKeys.実能力_kW

                ' For each column, the cooling value goes on the upper line at _currentY plus one
                ' top space. The heating value goes on the lower line, one font height and two top
                ' spaces down.
                For ehKey = CoolHeatKeys.冷房 To CoolHeatKeys.暖房
                  encTextAlign = TextAlignKeys.Center
                  s = ""
                  Select Case eckey
                    Case EColKeys.番号_図番
                      If ehKey = CoolHeatKeys.冷房 Then
                        ' + binds tighter than &, so the index is added before joining. IndexOf 2
                        ' prints "(3)".
                        s = "(" & targetIndoorUnit.IndexOf + 1 & ")"
                      Else
                        s = targetIndoorUnit.DrawingNumber
                        encTextAlign = TextAlignKeys.Left

                      End If

                    Case EColKeys.室名_品番
                      If ehKey = CoolHeatKeys.冷房 Then
                        s = targetIndoorUnit.Master.ModelName
                      Else
                        s = targetIndoorUnit.RoomName
                      End If
                      encTextAlign = TextAlignKeys.Left

                    Case EColKeys.冷暖房

                      If ehKey = CoolHeatKeys.冷房 Then
                        s = _root.TextManager.GetText(TextResourceKeys.Cool)
                      Else
                        s = _root.TextManager.GetText(TextResourceKeys.Heat)
                      End If
                    Case EColKeys.定格能力
                      s = calcResult.IndoorUnitCalcResult(targetIndoorUnit.Key).RatedCapacity(ehKey).ToString(ConvertFormat("0.0"))
                      encTextAlign = TextAlignKeys.Right
                    ' Cases with no body leave s empty, so these cells stay blank on both lines.
                    Case EColKeys.室内外接続容量比
                    Case EColKeys.空気条件_温湿度
                      ' For example, summer DB 27 and RH 47 print "27.0", then the 度 text and a
                      ' space, then "47" and the percent text.
                      s = If(ehKey = CoolHeatKeys.冷房, targetIndoorUnit.Temperature.DB.Summer, targetIndoorUnit.Temperature.DB.Winter).ToString(ConvertFormat("0.0"))
                      s = s & _root.TextManager.GetText(TextResourceKeys.度) & " "
                      s = s & If(ehKey = CoolHeatKeys.冷房, targetIndoorUnit.Temperature.RH.Summer, targetIndoorUnit.Temperature.RH.Winter).ToString(ConvertFormat("0"))
                      s = s & _root.TextManager.GetText(TextResourceKeys.Percent)

                    Case EColKeys.空気条件_補正係数
                      s = calcResult.IndoorUnitCalcResult(targetIndoorUnit.Key).CapaEstimationByTemp(ehKey).ToString(ConvertFormat("0.00"))
                    Case EColKeys.補正能力_kW
                      s = calcResult.IndoorUnitCalcResult(targetIndoorUnit.Key).TempNouryoku(ehKey).ToString(ConvertFormat("0.00"))
                      encTextAlign = TextAlignKeys.Right
                    Case EColKeys.着霜除霜_補正係数
                    ' Elevation and equivalent length are shown only on the cooling line. Their
                    ' heating cells stay blank.
                    Case EColKeys.配管相当長_高低差

                      If (ehKey = CoolHeatKeys.冷房) Then
                        s = calcResult.IndoorUnitCalcResult(targetIndoorUnit.Key).Elevation.ToString(ConvertFormat("0.0"))
                      End If


                    Case EColKeys.配管相当長_相当長
                      'エラーでない場合に値が出力される。
                      If (ehKey = CoolHeatKeys.冷房) Then
                        s = calcResult.IndoorUnitCalcResult(targetIndoorUnit.Key).EquivLength(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                      End If

                    Case EColKeys.配管相当長_補正係数
                      s = calcResult.IndoorUnitCalcResult(targetIndoorUnit.Key).CapaEstimationByLength(ehKey).ToString(ConvertFormat("0.00"))

                    Case EColKeys.室内機配分比率
                      ' The distribution ratio is printed as a percentage. A ratio of 0.3456
                      ' becomes "34.56".
                      s = (System.Convert.ToDouble(calcResult.IndoorUnitCalcResult(targetIndoorUnit.Key).Haibunritu(ehKey)) * 100).ToString(ConvertFormat("0.00"))
                      encTextAlign = TextAlignKeys.Right

                    Case EColKeys.室内機補正能力
                      s = calcResult.IndoorUnitCalcResult(targetIndoorUnit.Key).TempNouryoku3(ehKey).ToString(ConvertFormat("0.00"))
                      encTextAlign = TextAlignKeys.Right

                    Case EColKeys.実能力_kW
                      s = calcResult.IndoorUnitCalcResult(targetIndoorUnit.Key).ActualCapacity_kw(ehKey).ToString(ConvertFormat("0.00"))
                      encTextAlign = TextAlignKeys.Right

                  End Select
                  ' Blank cells are skipped. The measured width is needed to place centred and
                  ' right-aligned text.
                  If s.Length > 0 Then

                    _textSize = g.MeasureString(s, _normalFont)

                    Select Case encTextAlign
                      Case TextAlignKeys.Left
                        If ehKey = CoolHeatKeys.冷房 Then
                          g.DrawString(s, _normalFont, Brushes.Black,
                                      _colsE(eckey).Left + _normalFontWidth / 2, _currentY + _normalFontTopSpace)
                        Else
                          g.DrawString(s, _normalFont, Brushes.Black,
                                                       _colsE(eckey).Left + _normalFontWidth / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                        End If
                      Case TextAlignKeys.Center
                        If ehKey = CoolHeatKeys.冷房 Then
                          ' Centred text is offset by half its measured width from the column
                          ' centre.
                          g.DrawString(s, _normalFont, Brushes.Black, _colsE(eckey).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
                        Else
                          g.DrawString(s, _normalFont, Brushes.Black, _colsE(eckey).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                        End If
                      Case TextAlignKeys.Right
                        If ehKey = CoolHeatKeys.冷房 Then
                          ' Right-aligned text ends half a character width inside the column's
                          ' right edge.
                          g.DrawString(s, _normalFont, Brushes.Black, _colsE(eckey).Right - _textSize.Width - _normalFontWidth / 2, _currentY + _normalFontTopSpace)
                        Else
                          g.DrawString(s, _normalFont, Brushes.Black, _colsE(eckey).Right - _textSize.Width - _normalFontWidth / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
                        End If

                    End Select
                  End If
                Next

              Next

              '線表示処理
              g.DrawLine(_linePen, _colsE(EColKeys.冷暖房).Left, _currentY + _normalFontHeight + _normalFontTopSpace,
                               _colsE(EColKeys.定格能力).Right, _currentY + _normalFontHeight + _normalFontTopSpace)

              ' Short dividers between the cooling and heating lines are drawn only across these
              ' three column ranges and the 冷暖房 to 定格能力 range above. The number and room-name
              ' columns have no divider, so their two values share one cell.
              g.DrawLine(_linePen, _colsE(EColKeys.空気条件_温湿度).Left, _currentY + _normalFontHeight + _normalFontTopSpace,
                              _colsE(EColKeys.補正能力_kW).Right, _currentY + _normalFontHeight + _normalFontTopSpace)

              g.DrawLine(_linePen, _colsE(EColKeys.配管相当長_補正係数).Left, _currentY + _normalFontHeight + _normalFontTopSpace,
                              _colsE(EColKeys.実能力_kW).Right, _currentY + _normalFontHeight + _normalFontTopSpace)

              ' Each indoor row is two lines plus two top spaces tall. With a font height of 10
              ' and a top space of 2, that is 24.
              _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2
              g.DrawLine(_linePen, _colsE(EColKeys.番号_図番).Left, _currentY, _colsE(EColKeys.実能力_kW).Right, _currentY)

            Next

          End With
        End If
      End If

      ' The total row is drawn only when every indoor unit fit. When a later call resumes and
      ' finishes, the total is drawn there.
      If printContinue Then

        '系統の合計の表示
        s = _root.TextManager.GetText(TextResourceKeys.印刷_実能力計算表_GHP, TestResourceOffsetKeys.Base, 33)
        _textSize = g.MeasureString(s, _normalFont)
        ' The label is centred in 室名_品番 and placed about halfway down the two-line total row.
        g.DrawString(s, _normalFont, Brushes.Black, _colsE(EColKeys.室名_品番).Center - _textSize.Width / 2, _currentY + (_normalFontHeight + _normalFontTopSpace * 3) / 2)
        For ehKey2 = CoolHeatKeys.冷房 To CoolHeatKeys.暖房

          s = _root.TextManager.GetText(If(ehKey2 = CoolHeatKeys.冷房, TextResourceKeys.Cool, TextResourceKeys.Heat))
          _textSize = g.MeasureString(s, _normalFont)
          If ehKey2 = CoolHeatKeys.冷房 Then
            g.DrawString(s, _normalFont, Brushes.Black, _colsE(EColKeys.冷暖房).Center - _textSize.Width / 2, _currentY + _normalFontTopSpace)
          Else
            g.DrawString(s, _normalFont, Brushes.Black, _colsE(EColKeys.冷暖房).Center - _textSize.Width / 2, _currentY + _normalFontHeight + _normalFontTopSpace * 2)
          End If

          'USPR00032
          totalCapacity = 0
          ' The sum runs over every indoor unit with a Master, not only those printed in this
          ' call, so it stays complete across page breaks. For example, 3.55 and 2.20 give "5.75".
          For Each indoor In ts.IndoorUnits
            If indoor.Master Is Nothing Then Continue For
            totalCapacity += calcResult.IndoorUnitCalcResult(indoor.Key).ActualCapacity_kw(ehKey2)
          Next
          'USPR00032

          s = totalCapacity.ToString(ConvertFormat("0.00"))
          _textSize = g.MeasureString(s, _normalFont)
          If ehKey2 = CoolHeatKeys.冷房 Then
            g.DrawString(s, _normalFont, Brushes.Black, _colsE(EColKeys.実能力_kW).Right - _textSize.Width - _normalFontWidth / 2,
                         _currentY + _normalFontTopSpace)
          Else
            g.DrawString(s, _normalFont, Brushes.Black, _colsE(EColKeys.実能力_kW).Right - _textSize.Width - _normalFontWidth / 2,
                         _currentY + _normalFontHeight + _normalFontTopSpace * 2)
          End If

        Next

        ' These dividers repeat the indoor-row pattern, so the total row lines up with the rows
        ' above it.
        g.DrawLine(_linePen, _colsE(EColKeys.冷暖房).Left, _currentY + _normalFontHeight + _normalFontTopSpace,
                           _colsE(EColKeys.定格能力).Right, _currentY + _normalFontHeight + _normalFontTopSpace)

        g.DrawLine(_linePen, _colsE(EColKeys.空気条件_温湿度).Left, _currentY + _normalFontHeight + _normalFontTopSpace,
                          _colsE(EColKeys.補正能力_kW).Right, _currentY + _normalFontHeight + _normalFontTopSpace)

        g.DrawLine(_linePen, _colsE(EColKeys.配管相当長_補正係数).Left, _currentY + _normalFontHeight + _normalFontTopSpace,
                          _colsE(EColKeys.実能力_kW).Right, _currentY + _normalFontHeight + _normalFontTopSpace)

        _currentY += _normalFontHeight * 2 + _normalFontTopSpace * 2
        g.DrawLine(_linePen, _colsE(EColKeys.番号_図番).Left, _currentY, _colsE(EColKeys.実能力_kW).Right, _currentY)
      End If

      ' Where a system has no units on one side, that side still counts as one row because of the
      ' dummy settings above.
      writeCount = Math.Max(writeCountOutdoorMax, writeCountIndoorMax)
      ' The frame spans from _currentTableTopLine, which this method reads but does not set, down
      ' to this line. The frame is drawn even when printContinue is False, closing the part
      ' already printed.
      _currentTableUnderLine = _currentY

      '／＼実能力系統印刷

      'テーブルを書く

      _currentY = _currentTableUnderLine

      '外枠の線書き
      g.DrawRectangle(_linePen, _drawArea.Left, _currentTableTopLine,
                              _drawArea.Width, _currentTableUnderLine - _currentTableTopLine)

      ' A rule is drawn at each column's left edge. For the three listed columns, the rule starts
      ' two lines and one and a half top spaces below the table top, so the header area above
      ' stays open across that boundary.
      For eclKey = EColKeys.番号_図番 To EColKeys.実能力_kW

        Select Case eclKey
          Case EColKeys.空気条件_補正係数, EColKeys.配管相当長_相当長, EColKeys.配管相当長_補正係数
            g.DrawLine(_linePen,
                    _colsE(eclKey).Left, _currentTableTopLine + _normalFontHeight * 2 + _normalFontTopSpace * 1.5F,
                    _colsE(eclKey).Left, _currentTableUnderLine)
          Case Else
            g.DrawLine(_linePen,
                    _colsE(eclKey).Left, _currentTableTopLine,
                    _colsE(eclKey).Left, _currentTableUnderLine)
        End Select

      Next

      ' Only the local reference is dropped. The Graphics object still belongs to the page event
      ' arguments.
      g = Nothing

      ' True means the whole system, including its total row, was printed. False means something
      ' did not fit, and the index fields mark the unit to resume from.
      Return printContinue

    End Function

#End Region

  End Class

End Namespace
