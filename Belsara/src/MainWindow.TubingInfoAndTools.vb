' Draws the tubing length check panels for the active tubing system, keeps the tube size lists,
' renewal panels and second tab pages in step with that system, and handles several tool menu
' commands. Each Paint handler calls its drawing method, which records the last y it drew at in
' _lastCurrentY or _lastCurrentY2. The handler then sizes its picture box from that value and
' calls RefreshTubingSizeListViewPosition, which places the lists directly below the box.
' UpdateTubeInfo rebuilds the lists through a UnitListManager and invalidates both picture boxes,
' so heights and positions follow on the next paint. The tool handlers change _activeSystem and
' then set refresh flags, call AfterEditProcedure and redraw the active page.
Option Strict Off
Imports C1.Win.C1FlexGrid
Imports Talvato.CalculationObjects
Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects

Partial Class MainWindow
    Inherits System.Windows.Forms.Form

#Region "Fields"

#End Region

#Region "Protected Properties"

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Draws up to three stacked sections, moving a running y downward: the capacity ratio heading
    ''' and value, one two-row block per entry of LengthCheckItems, and the additional refrigerant
    ''' heading. x stays at 10 except for the value row columns. The final y goes to _lastCurrentY,
    ''' and the Paint handler sizes the picture box from it.
    ''' </summary>
    Private Sub DrawTubingLengthCheck(ByVal gra As Graphics)
        Using boldFont As New Font(Me.Font.Name, Me.Font.Size, FontStyle.Bold)
            Dim x As Single = 10
            Dim y As Single = 0.0F
            ' One row is the height of a measured character in the form font plus 2 pixels. Every
            ' step below moves y by this amount or a multiple of it, so the whole layout scales
            ' with the font.
            Dim charSize As SizeF = gra.MeasureString("f", Me.Font)
            Dim lineHeight As Single = charSize.Height + 2
            ' The gradient spans the visible clip width, so each separator line shades from one
            ' caption colour to the other across the box. It is disposed at the end together with
            ' the pen and string format.
            Dim lgbrush As New Drawing2D.LinearGradientBrush(gra.VisibleClipBounds, SystemColors.GradientActiveCaption, SystemColors.GradientInactiveCaption, Drawing2D.LinearGradientMode.Horizontal)
            Dim penBrush As New Pen(lgbrush)
            ' NoWrap with ellipsis trimming keeps a long label on a single row. This matters
            ' because y advances by exactly one lineHeight per label.
            Dim rowStringFormat As New StringFormat()
            rowStringFormat.FormatFlags = StringFormatFlags.NoWrap
            rowStringFormat.Trimming = StringTrimming.EllipsisCharacter
            Dim labelText As String = ""
            labelText = Me._root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Other, 21)
            gra.DrawString(labelText, boldFont, Brushes.Black, x, y)
            y += lineHeight
            ' The separator is drawn at the top of the next row, followed by a half-row gap before
            ' the content.
            gra.DrawLine(penBrush, gra.VisibleClipBounds.Left, y, gra.VisibleClipBounds.Right, y)
            y += (lineHeight * 0.5F)

            ' The capacity block is drawn only when a system with at least one outdoor unit is
            ' active. Otherwise only the 1.5-row gap below is added.
            If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.OutdoorUnits.Count > 0 Then
                Dim fBrush As Brush = Brushes.Blue
                ' Both limits start from the typical outdoor unit's master. The upper limit may be
                ' replaced below, and it is never lowered again once raised.
                Dim opUpperLimit As Double = Me._activeSystem.OutdoorUnits.Typical.Master.MaxCapacityRatio
                Dim opLowLimit As Double = Me._activeSystem.OutdoorUnits.Typical.Master.MinCapacityRatio
                ' For the listed GHP groups, GetT1MultiMaxCapacityRatio supplies the upper limit
                ' instead of the master value.
                Select Case Me._activeSystem.OutdoorUnitDivision.GroupKey
                    Case OutdoorUnitGroupKeys.GHP_T1マルチ, OutdoorUnitGroupKeys.GHP_T2マルチ, OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ,
                            OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル, OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル, OutdoorUnitGroupKeys.GHP_U1マルチ,
                            OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル,
                            OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル
                        opUpperLimit = Me._activeSystem.GetT1MultiMaxCapacityRatio()
                End Select
                ' The master's minimum is passed in, and whatever GetGHP_WmultiMinimunCapacityRate
                ' returns becomes the lower limit used for colouring.
                opLowLimit = Me._activeSystem.GetGHP_WmultiMinimunCapacityRate(opLowLimit)
                ' Three independent checks follow. Any one of them can set the upper limit to 100
                ' when the named height-difference item has IsError2 set. The ContainsKey guards
                ' are needed because the dictionary holds only the items the system has computed.
                Dim isOver70mTarget As Boolean = Me._activeSystem.IsOver70mTarget(Me._activeSystem.OutdoorUnitDivisionID)
                If isOver70mTarget AndAlso Me._activeSystem.LengthCheckItems.ContainsKey(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室外室内高低差) Then
                    If Me._activeSystem.LengthCheckItems(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室外室内高低差).IsError2 Then
                        opUpperLimit = 100
                    End If
                End If

                ' For divisions with PasswordManegement set, an IsError2 on either
                ' height-difference item is enough to raise the limit.
                If Me._activeSystem.OutdoorUnitDivision IsNot Nothing AndAlso Me._activeSystem.OutdoorUnitDivision.PasswordManegement Then
                    If Me._activeSystem.LengthCheckItems.ContainsKey(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室外室内高低差) Then
                        If Me._activeSystem.LengthCheckItems(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室外室内高低差).IsError2 Then
                            opUpperLimit = 100
                        End If
                    End If
                    If Me._activeSystem.LengthCheckItems.ContainsKey(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室内間高低差) Then
                        If Me._activeSystem.LengthCheckItems(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室内間高低差).IsError2 Then
                            opUpperLimit = 100
                        End If
                    End If
                End If

                ' This check uses only the indoor-to-indoor height difference, and only when
                ' IsIndoorUnitVerticalInterval30m is true for the division.
                If Me._activeSystem.IsIndoorUnitVerticalInterval30m(Me._activeSystem.OutdoorUnitDivision) AndAlso Me._activeSystem.LengthCheckItems.ContainsKey(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室内間高低差) Then
                    If Me._activeSystem.LengthCheckItems(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室内間高低差).IsError2 Then
                        opUpperLimit = 100
                    End If
                End If
                ' The 能力計算DLL pattern draws two formatted rows, cooling and heating, each with two
                ' decimals. Every other pattern draws one cooling value with one decimal and a
                ' percent sign.
                If Me._activeSystem.OutdoorUnitDivision IsNot Nothing AndAlso Me._activeSystem.OutdoorUnitDivision.CalcPatternKey = CalcPatternKeys.能力計算DLL Then
                    ' 内部計算パターン
                    If Me._activeSystem.OutdoorUnits.Count > 0 Then
                        ' The cooling value turns red above the upper limit or below the lower
                        ' limit. A lower limit of 0 disables the low check. Example: upper 130 and
                        ' low 50 give red for 135 and for 45. Low 0 with cooling 10 stays blue.
                        If Me._activeSystem(CoolHeatKeys.冷房) > opUpperLimit Then
                            fBrush = Brushes.Red
                        ElseIf opLowLimit <> 0 AndAlso Me._activeSystem(CoolHeatKeys.冷房) < opLowLimit Then
                            fBrush = Brushes.Red
                        End If
                    End If
                    ' 冷房
                    Const ITEM_NO_COOL As Integer = 51353
                    ' The text manager builds the row from item number ITEM_NO_COOL and the
                    ' cooling value as text, for example 112.345 becomes "112.35".
                    labelText = Me._root.TextManager.GetFormattedText(ITEM_NO_COOL, Me._activeSystem(CoolHeatKeys.冷房).ToString("0.00"))
                    gra.DrawString(labelText, Me.Font, fBrush, x, y)
                    y += lineHeight + 1.5F
                    ' 暖房
                    fBrush = Brushes.Blue
                    ' The heating row is reset to blue and is never checked against the limits.
                    Const ITEM_NO_HEAT As Integer = 51354
                    labelText = Me._root.TextManager.GetFormattedText(ITEM_NO_HEAT, Me._activeSystem(CoolHeatKeys.暖房).ToString("0.00"))
                    gra.DrawString(labelText, Me.Font, fBrush, x, y)
                Else
                    If Me._activeSystem.OutdoorUnits.Count > 0 Then
                        If Me._activeSystem(CoolHeatKeys.冷房) > opUpperLimit Then
                            fBrush = Brushes.Red
                        ElseIf opLowLimit <> 0 AndAlso Me._activeSystem(CoolHeatKeys.冷房) < opLowLimit Then
                            fBrush = Brushes.Red
                        End If
                    End If
                    ' Example: a cooling value of 98.76 is drawn as "98.8%".
                    gra.DrawString(Me._activeSystem(CoolHeatKeys.冷房).ToString("0.0") & "%", Me.Font, fBrush, x, y)
                End If
            End If
            y += (lineHeight * 1.5F)

            ' The item section appears only when LengthCheckItems has entries. Rows are drawn in
            ' the dictionary's enumeration order.
            If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.LengthCheckItems.Count > 0 Then
                Dim rect As New RectangleF(0, y, gra.ClipBounds.Width, lineHeight)
                labelText = Me._root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Other, 22)
                gra.DrawString(labelText, boldFont, Brushes.Black, x, y)
                y += lineHeight
                gra.DrawLine(penBrush, gra.VisibleClipBounds.Left, y, gra.VisibleClipBounds.Right, y)
                y += (lineHeight * 0.5F)
                For Each pair As KeyValuePair(Of TubingLengthCheckItemKeys, TubingLengthCheckItem) In Me._activeSystem.LengthCheckItems

                    Dim item As TubingLengthCheckItem = pair.Value
                    Dim maxValueFormat As String = ""
                    Dim beforeMaxValueFormat As String = ""
                    ' The two concentration items and the maximum refrigerant amount show two
                    ' decimals for both value and maximum. Every other item shows one.
                    Select Case item.ItemType
                        Case TubingLengthCheckItemKeys.限界濃度, TubingLengthCheckItemKeys.限界濃度_最下階, TubingLengthCheckItemKeys.最大冷媒量
                            maxValueFormat = "0.00"
                            beforeMaxValueFormat = "0.00"
                        Case Else
                            maxValueFormat = "0.0"
                            beforeMaxValueFormat = maxValueFormat
                    End Select
                    Select Case item.ItemType
                        ' 限界濃度 gets a fixed extra label row before its own label, so it uses three
                        ' rows while other items use two.
                        Case TubingLengthCheckItemKeys.限界濃度
                            '2012-02-01 強制的に"限界濃度"を出力するように変更
                            labelText = "・限界濃度"
                            rect = New RectangleF(0, y, gra.ClipBounds.Width, lineHeight)
                            gra.DrawString(labelText, Me.Font, Brushes.Black, rect, rowStringFormat)
                            y += lineHeight
                    End Select
                    ' Each item's texts sit at consecutive keys: TextKey is the label, TextKey + 1
                    ' is the comparison text and TextKey + 2 is the unit.
                    labelText = Me._root.TextManager.GetText(item.TextKey)
                    ' Only the two concentration items are drawn without the "・" prefix that every
                    ' other label receives.
                    Select Case item.ItemType
                        Case TubingLengthCheckItemKeys.限界濃度, TubingLengthCheckItemKeys.限界濃度_最下階

                        Case Else
                            labelText = "・" & labelText
                    End Select
                    Dim after As String
                    ' A non-empty Mark takes the place of the comparison text from the text
                    ' manager.
                    If String.IsNullOrEmpty(item.Mark) Then
                        after = Me._root.TextManager.GetText(item.TextKey + 1)
                    Else
                        after = item.Mark
                    End If
                    Dim unit As String = Me._root.TextManager.GetText(item.TextKey + 2)
                    rect = New RectangleF(0, y, gra.ClipBounds.Width, lineHeight)
                    ' The label fills a full-width row. The value row is drawn on the next line.
                    gra.DrawString(labelText, Me.Font, Brushes.Black, rect, rowStringFormat)
                    y += lineHeight
                    Dim valueBrush As Brush = Brushes.Blue

                    ' Colour precedence: IsError gives red. Otherwise IsError2 with a positive
                    ' MaxValue2 gives magenta. Otherwise 第一分岐から最長最短 is magenta when the division
                    ' allows 50 and the value is over 40. Everything else is blue. Example:
                    ' division 50 and value 45 give magenta, while division 40 and value 45 stay
                    ' blue.
                    If item.IsError Then
                        valueBrush = Brushes.Red
                    ElseIf item.MaxValue2 > 0 And item.IsError2 Then
                        valueBrush = Brushes.Magenta
                    ElseIf item.ItemType = TubingLengthCheckItemKeys.第一分岐から最長最短 Then
                        Dim criteriaValueNew As Decimal = 50
                        Dim criteriaValue As Decimal = 40
                        If Me._activeSystem.OutdoorUnitDivision.MaxFirstBranchLongestShortest = criteriaValueNew AndAlso item.Value > criteriaValue Then
                            valueBrush = Brushes.Magenta
                        End If
                    End If
                    ' The value row uses fixed columns: value and unit at x, the comparison text
                    ' at x + 65, and the maximum with its unit in blue at x + 90. Both numbers are
                    ' formatted through ConvertFormat.
                    gra.DrawString(item.Value.ToString(ConvertFormat(maxValueFormat)) & unit, Me.Font, valueBrush, x, y)
                    gra.DrawString(after, Me.Font, Brushes.Black, x + 65, y)
                    gra.DrawString(item.MaxValue.ToString(ConvertFormat(beforeMaxValueFormat)) & unit, Me.Font, Brushes.Blue, x + 90, y)
                    y += lineHeight
                Next
            End If
            y += (lineHeight * 0.5F)
            ' The additional refrigerant heading is drawn only when the work area is not flagged
            ' as low height.
            If Me._isLowWorkingAreaHeight = False Then
                ' Renewal mode uses a literal heading. All other modes read text resource 23.
                If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.OperationMode = OperationModeKeys.リニューアル Then
                    labelText = "追加冷媒量チェック"
                Else
                    labelText = Me._root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Other, 23)
                End If
                gra.DrawString(labelText, boldFont, Brushes.Black, x, y)
                y += lineHeight
                gra.DrawLine(penBrush, gra.VisibleClipBounds.Left, y, gra.VisibleClipBounds.Right, y)
                ' With no check items, tubeListView moves directly under this heading, half a row
                ' down. For example, lineHeight 15.2 gives CInt 15, and the integer division gives
                ' 7.
                If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.LengthCheckItems.Count = 0 Then
                    Me.tubeListView.Location = New Point(Me.tubeListView.Left, y + CInt(lineHeight) \ 2)
                End If
            End If

            ' This value is stored on every call, even when sections were skipped, because the
            ' Paint handler always reads it.
            Me._lastCurrentY = y
            ' Disposes the GDI objects made above. boldFont is released by its Using block.
            rowStringFormat.Dispose()
            penBrush.Dispose()
            lgbrush.Dispose()
        End Using
    End Sub


#End Region


    ''' <summary>
    ''' The handler draws only when the active system has a typical outdoor unit. It then sets the
    ''' box height to the last drawn y plus 6, so the content fits, and moves the lists below the
    ''' new bottom.
    ''' </summary>
    Private Sub tubingLengthCheckPictureBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles tubingLengthCheckPictureBox.Paint
        If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.OutdoorUnits.Count > 0 AndAlso Me._activeSystem.OutdoorUnits.Typical IsNot Nothing Then
            Me.DrawTubingLengthCheck(e.Graphics)
            Me.tubingLengthCheckPictureBox.Height = CInt(Me._lastCurrentY) + 6
            Me.RefreshTubingSizeListViewPosition()
        End If
    End Sub

    ''' <summary>
    ''' The same sequence for the second box, using DrawTubingLengthCheck2 and _lastCurrentY2.
    ''' </summary>
    Private Sub tubingLengthCheckPictureBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles tubingLengthCheckPictureBox2.Paint
        If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.OutdoorUnits.Count > 0 AndAlso Me._activeSystem.OutdoorUnits.Typical IsNot Nothing Then
            Me.DrawTubingLengthCheck2(e.Graphics)
            Me.tubingLengthCheckPictureBox2.Height = CInt(Me._lastCurrentY2) + 6
            Me.RefreshTubingSizeListViewPosition()
        End If
    End Sub
    ''' <summary>
    ''' Follows the same layout as DrawTubingLengthCheck, but reads EqLengthCheckItems2 for both the
    ''' limit overrides and the item rows. It writes _lastCurrentY2 and may move tubeListView2. A
    ''' change made to one of the two methods needs the same change in the other.
    ''' </summary>
    Private Sub DrawTubingLengthCheck2(ByVal gra As Graphics)
        Using boldFont As New Font(Me.Font.Name, Me.Font.Size, FontStyle.Bold)
            Dim x As Single = 10
            Dim y As Single = 0.0F
            Dim charSize As SizeF = gra.MeasureString("f", Me.Font)
            Dim lineHeight As Single = charSize.Height + 2
            Dim lgbrush As New Drawing2D.LinearGradientBrush(gra.VisibleClipBounds, SystemColors.GradientActiveCaption, SystemColors.GradientInactiveCaption, Drawing2D.LinearGradientMode.Horizontal)
            Dim penBrush As New Pen(lgbrush)
            Dim rowStringFormat As New StringFormat()
            rowStringFormat.FormatFlags = StringFormatFlags.NoWrap
            rowStringFormat.Trimming = StringTrimming.EllipsisCharacter
            Dim labelText As String = ""
            labelText = Me._root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Other, 21)
            gra.DrawString(labelText, boldFont, Brushes.Black, x, y)
            y += lineHeight
            gra.DrawLine(penBrush, gra.VisibleClipBounds.Left, y, gra.VisibleClipBounds.Right, y)
            y += (lineHeight * 0.5F)

            If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.OutdoorUnits.Count > 0 Then
                Dim fBrush As Brush = Brushes.Blue
                Dim opUpperLimit As Double = Me._activeSystem.OutdoorUnits.Typical.Master.MaxCapacityRatio
                Dim opLowLimit As Double = Me._activeSystem.OutdoorUnits.Typical.Master.MinCapacityRatio
                Select Case Me._activeSystem.OutdoorUnitDivision.GroupKey
                    Case OutdoorUnitGroupKeys.GHP_T1マルチ, OutdoorUnitGroupKeys.GHP_T2マルチ, OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ,
                            OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル, OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル, OutdoorUnitGroupKeys.GHP_U1マルチ,
                            OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル,
                            OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル
                        opUpperLimit = Me._activeSystem.GetT1MultiMaxCapacityRatio()
                End Select
                opLowLimit = Me._activeSystem.GetGHP_WmultiMinimunCapacityRate(opLowLimit)
                Dim isOver70mTarget As Boolean = Me._activeSystem.IsOver70mTarget(Me._activeSystem.OutdoorUnitDivisionID)
                ' The height-difference overrides here look in EqLengthCheckItems2, not
                ' LengthCheckItems, so the two panels can colour the same cooling value
                ' differently.
                If isOver70mTarget AndAlso Me._activeSystem.EqLengthCheckItems2.ContainsKey(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室外室内高低差) Then
                    If Me._activeSystem.EqLengthCheckItems2(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室外室内高低差).IsError2 Then
                        opUpperLimit = 100
                    End If
                End If

                If Me._activeSystem.OutdoorUnitDivision IsNot Nothing AndAlso Me._activeSystem.OutdoorUnitDivision.PasswordManegement Then
                    If Me._activeSystem.EqLengthCheckItems2.ContainsKey(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室外室内高低差) Then
                        If Me._activeSystem.EqLengthCheckItems2(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室外室内高低差).IsError2 Then
                            opUpperLimit = 100
                        End If
                    End If
                    If Me._activeSystem.EqLengthCheckItems2.ContainsKey(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室内間高低差) Then
                        If Me._activeSystem.EqLengthCheckItems2(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室内間高低差).IsError2 Then
                            opUpperLimit = 100
                        End If
                    End If
                End If

                If Me._activeSystem.IsIndoorUnitVerticalInterval30m(Me._activeSystem.OutdoorUnitDivision) AndAlso Me._activeSystem.EqLengthCheckItems2.ContainsKey(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室内間高低差) Then
                    If Me._activeSystem.EqLengthCheckItems2(Belsara.DocumentObjects.TubingLengthCheckItemKeys.室内間高低差).IsError2 Then
                        opUpperLimit = 100
                    End If
                End If
                If Me._activeSystem.OutdoorUnitDivision IsNot Nothing AndAlso Me._activeSystem.OutdoorUnitDivision.CalcPatternKey = CalcPatternKeys.能力計算DLL Then
                    ' 内部計算パターン
                    If Me._activeSystem.OutdoorUnits.Count > 0 Then
                        If Me._activeSystem(CoolHeatKeys.冷房) > opUpperLimit Then
                            fBrush = Brushes.Red
                        ElseIf opLowLimit <> 0 AndAlso Me._activeSystem(CoolHeatKeys.冷房) < opLowLimit Then
                            fBrush = Brushes.Red
                        End If
                    End If
                    ' 冷房
                    Const ITEM_NO_COOL As Integer = 51353
                    labelText = Me._root.TextManager.GetFormattedText(ITEM_NO_COOL, Me._activeSystem(CoolHeatKeys.冷房).ToString("0.00"))
                    gra.DrawString(labelText, Me.Font, fBrush, x, y)
                    y += lineHeight + 1.5F
                    ' 暖房
                    fBrush = Brushes.Blue
                    Const ITEM_NO_HEAT As Integer = 51354
                    labelText = Me._root.TextManager.GetFormattedText(ITEM_NO_HEAT, Me._activeSystem(CoolHeatKeys.暖房).ToString("0.00"))
                    gra.DrawString(labelText, Me.Font, fBrush, x, y)
                Else
                    If Me._activeSystem.OutdoorUnits.Count > 0 Then
                        If Me._activeSystem(CoolHeatKeys.冷房) > opUpperLimit Then
                            fBrush = Brushes.Red
                        ElseIf opLowLimit <> 0 AndAlso Me._activeSystem(CoolHeatKeys.冷房) < opLowLimit Then
                            fBrush = Brushes.Red
                        End If
                    End If
                    gra.DrawString(Me._activeSystem(CoolHeatKeys.冷房).ToString("0.0") & "%", Me.Font, fBrush, x, y)
                End If
            End If
            y += (lineHeight * 1.5F)

            ' The item block lists EqLengthCheckItems2 with the same formats, prefixes, columns
            ' and colour precedence as the first panel.
            If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.EqLengthCheckItems2.Count > 0 Then
                Dim rect As New RectangleF(0, y, gra.ClipBounds.Width, lineHeight)
                labelText = Me._root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Other, 22)
                gra.DrawString(labelText, boldFont, Brushes.Black, x, y)
                y += lineHeight
                gra.DrawLine(penBrush, gra.VisibleClipBounds.Left, y, gra.VisibleClipBounds.Right, y)
                y += (lineHeight * 0.5F)
                For Each pair As KeyValuePair(Of TubingLengthCheckItemKeys, TubingLengthCheckItem) In Me._activeSystem.EqLengthCheckItems2

                    Dim item As TubingLengthCheckItem = pair.Value
                    Dim maxValueFormat As String = ""
                    Dim beforeMaxValueFormat As String = ""
                    Select Case item.ItemType
                        Case TubingLengthCheckItemKeys.限界濃度, TubingLengthCheckItemKeys.限界濃度_最下階, TubingLengthCheckItemKeys.最大冷媒量
                            maxValueFormat = "0.00"
                            beforeMaxValueFormat = "0.00"
                        Case Else
                            maxValueFormat = "0.0"
                            beforeMaxValueFormat = maxValueFormat
                    End Select
                    Select Case item.ItemType
                        Case TubingLengthCheckItemKeys.限界濃度
                            '2012-02-01 強制的に"限界濃度"を出力するように変更
                            labelText = "・限界濃度"
                            rect = New RectangleF(0, y, gra.ClipBounds.Width, lineHeight)
                            gra.DrawString(labelText, Me.Font, Brushes.Black, rect, rowStringFormat)
                            y += lineHeight
                    End Select
                    labelText = Me._root.TextManager.GetText(item.TextKey)
                    Select Case item.ItemType
                        Case TubingLengthCheckItemKeys.限界濃度, TubingLengthCheckItemKeys.限界濃度_最下階

                        Case Else
                            labelText = "・" & labelText
                    End Select
                    Dim after As String
                    If String.IsNullOrEmpty(item.Mark) Then
                        after = Me._root.TextManager.GetText(item.TextKey + 1)
                    Else
                        after = item.Mark
                    End If
                    Dim unit As String = Me._root.TextManager.GetText(item.TextKey + 2)
                    rect = New RectangleF(0, y, gra.ClipBounds.Width, lineHeight)
                    gra.DrawString(labelText, Me.Font, Brushes.Black, rect, rowStringFormat)
                    y += lineHeight
                    Dim valueBrush As Brush = Brushes.Blue

                    If item.IsError Then
                        valueBrush = Brushes.Red
                    ElseIf item.MaxValue2 > 0 And item.IsError2 Then
                        valueBrush = Brushes.Magenta
                    ElseIf item.ItemType = TubingLengthCheckItemKeys.第一分岐から最長最短 Then
                        Dim criteriaValueNew As Decimal = 50
                        Dim criteriaValue As Decimal = 40
                        If Me._activeSystem.OutdoorUnitDivision.MaxFirstBranchLongestShortest = criteriaValueNew AndAlso item.Value > criteriaValue Then
                            valueBrush = Brushes.Magenta
                        End If
                    End If
                    gra.DrawString(item.Value.ToString(ConvertFormat(maxValueFormat)) & unit, Me.Font, valueBrush, x, y)
                    gra.DrawString(after, Me.Font, Brushes.Black, x + 65, y)
                    gra.DrawString(item.MaxValue.ToString(ConvertFormat(beforeMaxValueFormat)) & unit, Me.Font, Brushes.Blue, x + 90, y)
                    y += lineHeight
                Next
            End If


            y += (lineHeight * 0.5F)
            If Me._isLowWorkingAreaHeight = False Then
                If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.OperationMode = OperationModeKeys.リニューアル Then
                    labelText = "追加冷媒量チェック"
                Else
                    labelText = Me._root.TextManager.GetText(TextResourceKeys.画面_メインウィンドウ, TestResourceOffsetKeys.Other, 23)
                End If
                gra.DrawString(labelText, boldFont, Brushes.Black, x, y)
                y += lineHeight
                gra.DrawLine(penBrush, gra.VisibleClipBounds.Left, y, gra.VisibleClipBounds.Right, y)
                If Me._activeSystem IsNot Nothing AndAlso Me._activeSystem.EqLengthCheckItems2.Count = 0 Then
                    ' When EqLengthCheckItems2 is empty, tubeListView2 is moved below this
                    ' heading, taking its Left from tubeListView.
                    Me.tubeListView2.Location = New Point(Me.tubeListView.Left, y + CInt(lineHeight) \ 2)
                End If
            End If

            ' Read by tubingLengthCheckPictureBox2_Paint to size the second box.
            Me._lastCurrentY2 = y
            rowStringFormat.Dispose()
            penBrush.Dispose()
            lgbrush.Dispose()
        End Using
    End Sub

#Region " Tool_Click "

    ''' <summary>ツールボタン[オプション]がクリックされた時に発生します。</summary>
    Private Sub toolOptionMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolOptionMenuItem.Click
        ' Nothing changes unless the option dialog returns OK. The environment colours are
        ' refreshed first, then the information layer of each tubing system in the active
        ' document, and the active page is redrawn last.
        If Me._root.Dialogs.ShowOptionDialog = Windows.Forms.DialogResult.OK Then
            Me._sdoWrapper.RefreshEnvironmentColors()
            If Me._root.ActiveDocument IsNot Nothing Then
                For Each targetSystem As TubingSystem In Me._root.ActiveDocument.TubingSystems
                    targetSystem.RefreshInformationLayer(SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)
                Next
            End If
            If Me._sdoWrapper.ActivePage IsNot Nothing Then Me._sdoWrapper.ActivePage.Draw()
        End If
    End Sub


    ''' <summary>ツールボタン[必要能力]がクリックされた時に発生します。</summary>
    Private Sub toolActualCapacityMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolActualCapacityMenuItem.Click
        ' With no outdoor units, the handler shows text 27419 as an exclamation message box and
        ' returns without opening the dialog.
        If Me._activeSystem.OutdoorUnits.Count = 0 Then
            '室外機の選定が必要です
            Dim msg As String = Me._root.TextManager.GetText(27419)
            Windows.Forms.MessageBox.Show(msg, Windows.Forms.Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Me._root.Dialogs.ShowActualCapacityDialog()
    End Sub

    ''' <summary>ツールボタン[必要能力]がクリックされた時に発生します。</summary>
    Private Sub toolActualCapacityToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolActualCapacityToolButton.Click
        ' The toolbar button raises the menu item's click, so both controls go through the same
        ' outdoor unit check.
        Me.toolActualCapacityMenuItem.PerformClick()
    End Sub

#End Region


#Region "Click"
    ''' <summary>
    ''' Uses the same outdoor unit check. On OK, every system re-sorts its indoor units with
    ''' SortByOrder(Nothing). The error list and result flags are set before
    ''' AfterEditProcedure(True) runs, and then the active page is drawn.
    ''' </summary>
    Private Sub toolTableEditMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolTableEditMenuItem.Click
        If Me._activeSystem.OutdoorUnits.Count = 0 Then
            Dim msg As String = Me._root.TextManager.GetText(27419)
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        Dim ret As DialogResult = Me._root.Dialogs.ShowTableEdit

        If ret = DialogResult.OK Then
            For Each targetSystem As TubingSystem In Me._root.ActiveDocument.TubingSystems
                targetSystem.IndoorUnits.SortByOrder(Nothing)
            Next
            Me._sdoWrapper.SetRefreshFlg_ErrorList(True)
            Me._sdoWrapper.SetRefreshFlg_Result(True)
            Me._sdoWrapper.AfterEditProcedure(True)
            Me._sdoActivePage.Draw()
        End If
    End Sub
#End Region

#Region "配管情報"

    ''' <summary>
    ''' 配管サイズの一覧（リニューアル時は液管径ごとの一覧）をアクティブな系統で作り直し、配管長チェックを再描画します。
    ''' UX1600 の系統では二つ目の一覧にも表示します。
    ''' </summary>
    Public Sub UpdateTubeInfo()
        ' Computed before the lists are built. It decides at the end which of the normal or
        ' renewal controls are visible.
        Dim isRenewal As Boolean = _activeSystem IsNot Nothing AndAlso _activeSystem.OperationMode = OperationModeKeys.リニューアル
        Dim unitList As UnitListManager = Nothing
        If _activeSystem IsNot Nothing Then
            ' A fresh UnitListManager holds only the active system, so the lists never include
            ' other systems in the document.
            unitList = New UnitListManager(_root)
            unitList.TubingSystems.Add(_activeSystem.Key, _activeSystem)
            ' For IsUXEquipment1600 systems, the tubes and branches are refreshed before
            ' UpdateUnitList so the Eq1600 lists are built from current data.
            If _activeSystem.IsUXEquipment1600 Then
                _activeSystem.RefreshEq1600TubesAndBranches()
            End If
            unitList.UpdateUnitList()
        End If

        ' Three cases. With no system, both main lists are cleared. A 1600 system fills all four
        ' lists. Otherwise only the main pair is filled, and tubeListView2 and RenewalListView2
        ' keep their previous items.
        If unitList Is Nothing Then
            FillTubeListView(tubeListView, Nothing, False)
            FillTubeListView(RenewalListView, Nothing, True)
        ElseIf _activeSystem.IsUXEquipment1600 Then
            FillTubeListView(tubeListView, unitList.Eq1600TubeList1, False)
            FillTubeListView(RenewalListView, unitList.Eq1600TubeListR1, True)
            FillTubeListView(tubeListView2, unitList.Eq1600TubeList2, False)
            FillTubeListView(RenewalListView2, unitList.Eq1600TubeListR2, True)
        Else
            FillTubeListView(tubeListView, unitList.TubeList, False)
            FillTubeListView(RenewalListView, unitList.TubeListRenewal, True)
        End If

        ' Renewal mode shows the renewal lists and judge panels and hides the tube lists. Both
        ' pairs are switched together, while the second tab pages themselves are governed by
        ' RefreshVisibleTubeInfoTabpage2.
        tubeListView.Visible = Not isRenewal
        tubeListView2.Visible = Not isRenewal
        RenewalListView.Visible = isRenewal
        RenewalListView2.Visible = isRenewal
        DiamJudgePanel.Visible = isRenewal
        DiamJudgePanel2.Visible = isRenewal

        ' Invalidating makes both Paint handlers run again and recompute their box heights. The
        ' call below positions the lists from the heights as they stand now.
        tubingLengthCheckPictureBox.Invalidate()
        tubingLengthCheckPictureBox2.Invalidate()
        RefreshTubingSizeListViewPosition()
    End Sub

    ''' <summary>
    ''' 一覧を作り直す。通常は記号・ガス管・吐出管・液管・長さ、リニューアルは液管径・配管長・追加冷媒・小計。
    ''' </summary>
    Private Sub FillTubeListView(ByVal view As ListView, ByVal items As SortedList(Of Integer, UnitListItem), ByVal renewal As Boolean)
        ' BeginUpdate and EndUpdate stop the list from repainting after each row. Clearing first
        ' means passing Nothing leaves the list empty.
        view.BeginUpdate()
        view.Items.Clear()
        If items IsNot Nothing Then
            For Each kvp As KeyValuePair(Of Integer, UnitListItem) In items
                ' Lengths and charges are looked up by the active system's key, so _activeSystem
                ' must be set whenever items is not Nothing. UpdateTubeInfo only passes lists when
                ' a system exists.
                Dim length As Double = kvp.Value.Length(_activeSystem.Key)
                If renewal Then
                    Dim addCharge As Double = kvp.Value.AddCharge(_activeSystem.Key)
                    ' A renewal row has an empty first column, then the model name, length, added
                    ' charge and subtotal. Example: 12.5 with 0.054 gives "12.5", "0.054" and
                    ' "0.675".
                    Dim item As ListViewItem = view.Items.Add("")
                    item.SubItems.Add(kvp.Value.ModelName)
                    item.SubItems.Add(length.ToString("0.0"))
                    item.SubItems.Add(addCharge.ToString("0.000"))
                    item.SubItems.Add((length * addCharge).ToString("0.000"))
                Else
                    ' A normal row needs a FixedTube as LinkObject. CType raises
                    ' InvalidCastException for any other type.
                    Dim master As FixedDataObjects.FixedTube = CType(kvp.Value.LinkObject, FixedDataObjects.FixedTube)
                    Dim item As ListViewItem = view.Items.Add(master.Text)
                    item.SubItems.Add(Localize.GetTubingSizeText(master.GasPipeSize))
                    ' The discharge size column is filled only for _3Way tubes. Other tubes show
                    ' "-".
                    item.SubItems.Add(If(master.TubeType = TubeTypes._3Way, Localize.GetTubingSizeText(master.DischargePipeSize), "-"))
                    item.SubItems.Add(Localize.GetTubingSizeText(master.LiquidPipeSize))
                    item.SubItems.Add(length.ToString("0.0"))
                    ' The FixedTube master is kept in Tag so the row can be traced back to its
                    ' master data.
                    item.Tag = master
                End If
            Next
        End If
        view.EndUpdate()
    End Sub

    ''' <summary>
    ''' UX1600 の系統の場合だけ、二つ目の結果タブと継手タブを表示します。
    ''' </summary>
    Public Sub RefreshVisibleTubeInfoTabpage2()
        ' The second result and branch pages are shown only for IsUXEquipment1600 systems. The
        ' Contains checks make repeated calls harmless, whichever state the pages are in.
        Dim show As Boolean = _activeSystem IsNot Nothing AndAlso _activeSystem.IsUXEquipment1600
        If show Then
            If Not InformationC1DockingTab.TabPages.Contains(_tempResultC1TabPage2) Then
                ' Inserting at IndexOf + 1 places each second page directly after its first
                ' counterpart.
                InformationC1DockingTab.TabPages.Insert(InformationC1DockingTab.TabPages.IndexOf(resultC1TabPage) + 1, _tempResultC1TabPage2)
            End If
            If Not InformationC1DockingTab.TabPages.Contains(_tempBranchC1TabPage2) Then
                InformationC1DockingTab.TabPages.Insert(InformationC1DockingTab.TabPages.IndexOf(branchC1TabPage) + 1, _tempBranchC1TabPage2)
            End If
        Else
            If InformationC1DockingTab.TabPages.Contains(_tempResultC1TabPage2) Then
                InformationC1DockingTab.TabPages.Remove(_tempResultC1TabPage2)
            End If
            If InformationC1DockingTab.TabPages.Contains(_tempBranchC1TabPage2) Then
                InformationC1DockingTab.TabPages.Remove(_tempBranchC1TabPage2)
            End If
        End If
    End Sub

    ''' <summary>
    ''' 配管長チェックの描画範囲の下に、配管サイズ一覧（リニューアル時は一覧と判定パネル）を並べます。
    ''' 縦幅の狭い画面では一覧は専用タブにあるので動かしません。
    ''' </summary>
    Private Sub RefreshTubingSizeListViewPosition()
        ' With a low work area height the lists are not repositioned at all.
        If _isLowWorkingAreaHeight Then Exit Sub
        PlaceTubingSizeListView(tubingLengthCheckPictureBox, tubeListView, RenewalListView, DiamJudgePanel)
        PlaceTubingSizeListView(tubingLengthCheckPictureBox2, tubeListView2, RenewalListView2, DiamJudgePanel2)
    End Sub

    Private Sub PlaceTubingSizeListView(ByVal checkBox As PictureBox, ByVal tubeView As ListView, ByVal renewalView As ListView, ByVal judgePanel As Panel)
        ' Resize events arrive while InitializeComponent is still placing the controls.
        If tubeView.Parent Is Nothing Then Exit Sub
        ' The lists start 3 pixels below the check box. The tube list stretches to 3 pixels above
        ' the parent's bottom, with a minimum of 40. Example: client height 500 and box bottom 297
        ' give top 300 and height 197. Client height 320 would give 17, which is raised to 40.
        Dim top As Integer = checkBox.Bottom + 3
        Dim clientHeight As Integer = tubeView.Parent.ClientSize.Height
        tubeView.Top = top
        tubeView.Height = Math.Max(clientHeight - top - 3, 40)
        renewalView.Top = top
        ' The renewal list has the fixed height _renewalListHeit, and the judge panel sits 3
        ' pixels below it.
        renewalView.Height = _renewalListHeit
        judgePanel.Top = renewalView.Bottom + 3
    End Sub

    ''' <summary>
    ''' リニューアル：許容範囲外の配管数を表示します。
    ''' </summary>
    Public Sub PipseDiamJudgeCountRefresh(ByVal count As Integer)
        ' Both panels show the same count. The warning picture appears only for a count above
        ' zero.
        JudgeOutPipeCountLabel.Text = count.ToString
        JudgeOutPipeCountLabel2.Text = count.ToString
        OutJudgePictureBox.Visible = count > 0
        OutJudgePictureBox2.Visible = count > 0
    End Sub

    ''' <summary>
    ''' リニューアル：冷凍機油の追加量を表示します。データに追加量が無いため単位だけを表示します。
    ''' </summary>
    Public Sub AddOilsRefresh()
        ' Both labels get the same unit-only text.
        AddOilCountLabel.Text = " cc"
        AddOilCountLabel2.Text = " cc"
    End Sub

    ''' <summary>
    ''' リニューアル：追加冷媒量の合計を表示します。
    ''' </summary>
    Public Sub AddFreezeGazRefresh()
        ' A fresh single-system UnitListManager sums the renewal added charge and the other
        ' charge. With no system the label reads "0.0 kg". Example: 3.2 + 1.1 is shown as "4.3
        ' kg".
        Dim total As Double = 0
        If _activeSystem IsNot Nothing Then
            Dim unitList As New UnitListManager(_root)
            unitList.TubingSystems.Add(_activeSystem.Key, _activeSystem)
            unitList.UpdateUnitList()
            total = unitList.TotalAddChargeRenewal + unitList.TotalOtherChargeRenewal
        End If
        totalFrzCountLabel.Text = total.ToString("0.0") & " kg"
        ' The second label copies the first, so both always match.
        totalFrzCountLabel2.Text = totalFrzCountLabel.Text
    End Sub

#End Region

#Region "ツール"

    ''' <summary>
    ''' 表示中の入力モードの自動配管（冷媒配管・操作配線・電源配線）を行います。
    ''' </summary>
    Private Sub toolAutoTubingMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolAutoTubingMenuItem.Click, toolAutoTubingToolButton.Click
        ' Read-only systems, and a missing system, leave the drawing untouched.
        If _activeSystem Is Nothing OrElse _activeSystem.IsReadOnly Then Exit Sub
        ' Every automatic routing starts from the placed outdoor units.
        If _activeSystem.OutdoorUnits.Count = 0 Then Exit Sub
        ' MenuClickPreRoutine runs before the wait cursor is shown.
        MenuClickPreRoutine()
        Me.Cursor = Cursors.WaitCursor
        ' The input mode picks which routing runs. Any other mode routes nothing but still goes
        ' through the refresh below.
        Select Case _sdoWrapper.InputMode
            Case InputModeTypes.冷媒配管
                _activeSystem.AutoTubing()
            Case InputModeTypes.操作配線
                _activeSystem.AutoControlWiring()
            Case InputModeTypes.電源配線
                ' An E形 system is wired by the type chosen here; Cancel keeps the current one.
                If _activeSystem.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_E形エスパシオ Then
                    _activeSystem.SelectPowerWiringTypeKey()
                End If
                _activeSystem.AutoPowerSupplyWiring()
        End Select
        ' After routing, all refresh flags are set, then AfterEditProcedure(False) runs. The undo
        ' buffers are cleared, so neither the automatic routing nor earlier steps can be undone.
        ' The selection is cleared, the page is redrawn, and the edit menu is updated to match.
        _sdoWrapper.SetRefreshFlg_All(True)
        _sdoWrapper.AfterEditProcedure(False)
        _sdoActivePage.UndoBuffers.Clear()
        _sdoActivePage.Selection.Clear()
        _sdoActivePage.Draw()
        RefreshEditMenuEnabled()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' 確認の上、表示中の入力モードの配管・配線を全て削除します。
    ''' </summary>
    Private Sub toolClearMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolClearMenuItem.Click, toolClearToolButton.Click
        If _activeSystem Is Nothing OrElse _activeSystem.IsReadOnly Then Exit Sub
        MenuClickPreRoutine()
        ' The prompt reuses the menu text with its "&" mnemonic removed. Cancel is the default
        ' button, and any result other than OK leaves everything unchanged.
        If MessageBox.Show(toolClearMenuItem.Text.Replace("&", ""), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then Exit Sub
        Select Case _sdoWrapper.InputMode
            Case InputModeTypes.冷媒配管
                _activeSystem.ClearTubingObjects()
            Case InputModeTypes.操作配線
                _activeSystem.ClearControlWiringObjects()
            Case InputModeTypes.電源配線
                _activeSystem.ClearPowerWiringObjects()
        End Select
        ' Uses the same post-edit sequence as automatic routing, including clearing the undo
        ' buffers.
        _sdoWrapper.SetRefreshFlg_All(True)
        _sdoWrapper.AfterEditProcedure(False)
        _sdoActivePage.UndoBuffers.Clear()
        _sdoActivePage.Selection.Clear()
        _sdoActivePage.Draw()
        RefreshEditMenuEnabled()
    End Sub

#End Region

End Class
