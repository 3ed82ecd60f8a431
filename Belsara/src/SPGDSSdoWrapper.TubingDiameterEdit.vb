' Opens an in-place editor for a pipe's diameters: when a tube shape is picked, the tube is
' highlighted and a balloon picture box is built holding gas and liquid combo boxes, plus a
' discharge combo for three-way tubes, tied to the tube by a leader line. The standard size shown
' in the balloon starts from the possible-size range for the active system. That size is then
' adjusted by length checks, outdoor unit group, connection type and the tube's master sizes. The
' balloon, its labels, its combos and their shared font are held in class fields, so each call
' disposes the previous balloon before building a new one. Stored renewal sizes are then restored
' into the combos, PipeDiamSelect runs once, and focus moves to the gas combo.
Imports Belsara.FixedDataObjects
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports System.Drawing.Drawing2D
Imports Talvato

Partial Friend Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

    ' 配管編集枠を表示して寸法入力可能な状態にする
    Public Sub EditTubingDiameter(shape As SdoShape)
        ' lineDirection starts at its default and is handed to each GetSdoPolylineHalfPoint call;
        ' its value later decides whether the balloon is placed for a horizontal or a vertical
        ' run.
        Dim lineDirection As LineDirectionKeys
        ' Three-way tubes get a wider balloon and an extra discharge combo; this flag drives those
        ' branches throughout the method.
        _3wayInput = DirectCast(shape.Tag, Tube).Type = TubeTypes._3Way
        Dim _xLabel2 As Label = Nothing
        ' Any visible tooltip is hidden so it does not overlap the balloon.
        If _toolTip IsNot Nothing Then
            _toolTip.Hide(_sdo.ActivePage.WindowClient)
        End If
        ' Layer 109 receives the leader line added near the end, so it must exist before
        ' AddPolyline(109) is called.
        If _sdoActivePage.Layers.Contains(109) = False Then
            _sdoActivePage.Layers.Add(109)
        End If

        'コンボボックスに候補を出すために可能な管径候補をリストに入れて使う
        Dim gK As New List(Of String)
        ' gK holds the candidate diameters as text in ascending order; the three combos are
        ' filtered from it numerically, so this order is the order shown in each list.
        gK.Add("6.35")
        gK.Add("9.52")
        gK.Add("12.70")
        gK.Add("15.88")
        gK.Add("19.05")
        gK.Add("22.22")
        gK.Add("25.40")
        gK.Add("28.58")
        gK.Add("31.75")
        ' 34.92 enters the list only for GHP systems, and then it can appear in the gas and
        ' discharge combos but not the liquid one.
        If _activeSystem.OutdoorUnitDivision.Type = EnergyTypes.GHP Then
            gK.Add("34.92") 'GHPの場合
        End If
        gK.Add("38.10")
        gK.Add("41.28")
        gK.Add("44.45")
        gK.Add("50.80")
        gK.Add("53.98")

        ' The balloon is built only when the tag is a Tube.
        If TypeOf shape.Tag Is Belsara.DocumentObjects.Tube Then
            Dim ctube As Belsara.DocumentObjects.Tube = DirectCast(shape.Tag, Belsara.DocumentObjects.Tube)
            Dim stPoint As SdoPoint
            Dim edPoint As SdoPoint
            ' Both points start at the polyline's halfway point: stPoint is moved to become the
            ' balloon's corner, while edPoint stays on the tube as the leader line's start.
            stPoint = GetSdoPolylineHalfPoint(shape, lineDirection)
            edPoint = GetSdoPolylineHalfPoint(shape, lineDirection)

            Dim pp As SdoPolylineShape
            Dim GX As Double
            Dim LX As Double
            Dim DX As Double
            Dim g As String
            Dim L As String
            Dim left As Integer = 0
            Dim ItemTop As Integer = 0
            If Me.SdoWrapperActionMode <> SdoWrapperActionModeKeys.配管径入力 Then
                Me.SdoWrapperActionMode = SdoWrapperActionModeKeys.配管径入力
            End If

            ' The tube's current line color is saved in _normalLineColor before the selection
            ' color overwrites it.
            _normalLineColor = DirectCast(ctube.Shape, SdoShape).LineColor
            DirectCast(ctube.Shape, SdoShape).LineColor = _selectLineColor
            'バルーンPICを作る
            Dim bmp As Bitmap = New Bitmap(Properties.Resources.FloatingWindowBackground, If(_3wayInput, _pipeEditWidth3Way, _pipeEditWidth2Way), _pipeEditHeight)
            ' The previous balloon is detached and disposed together with its image and font. Both
            ' are read before Dispose; the font is the one shared by all of that balloon's labels,
            ' so releasing it through _gpLabel covers them all.
            If _pictBox IsNot Nothing Then
                If _sdoActivePage.WindowClient.Controls.Contains(_pictBox) Then
                    _sdoActivePage.WindowClient.Controls.Remove(_pictBox)
                End If
                Dim oldImage = _pictBox.Image
                Dim oldFont = If(_gpLabel IsNot Nothing, _gpLabel.Font, Nothing)
                _pictBox.Dispose()
                If oldImage IsNot Nothing Then oldImage.Dispose()
                If oldFont IsNot Nothing Then oldFont.Dispose()
            End If
            _pictBox = New PictureBox
            _pictBox.Tag = shape
            _pictBox.BackColor = Color.Transparent
            _pictBox.SizeMode = PictureBoxSizeMode.AutoSize
            _pictBox.Image = bmp
            ' One font instance is shared by every label and is the one released through
            ' _gpLabel.Font when a later call replaces this balloon.
            Dim pictFont = New System.Drawing.Font("MS UI Gothic", 9, FontStyle.Regular)
            'タイトル
            _gpLabel = New Label
            _gpLabel.BackColor = Color.Transparent
            _gpLabel.Font = pictFont
            _lpLabel = New Label
            _lpLabel.BackColor = Color.Transparent
            _lpLabel.Font = pictFont
            _xLabel = New Label
            _xLabel.Width = 12
            _xLabel.BackColor = Color.Transparent
            _xLabel.Font = pictFont
            _xLabel.Text = "ｘ"
            _machLabel = New Label
            _machLabel.BackColor = Color.Transparent
            _machLabel.Font = pictFont
            ' Three-way titles autosize and the mm unit appears only in the match label; two-way
            ' labels have fixed widths and carry the unit in each title.
            If _3wayInput Then
                _gpLabel.AutoSize = True
                _gpLabel.Text = "ガス管"
                _lpLabel.AutoSize = True
                _lpLabel.Text = "液管"
                _machLabel.AutoSize = True
                _machLabel.Text = "正規サイズ(mmφ):"
                _dsLabel = New Label
                _dsLabel.AutoSize = True
                _dsLabel.BackColor = Color.Transparent
                _dsLabel.Font = pictFont
                _dsLabel.Text = "吐出管"
                ' _xLabel2 is local and exists only in three-way mode, where it separates the
                ' discharge and liquid combos.
                _xLabel2 = New Label
                _xLabel2.Width = 12
                _xLabel2.BackColor = Color.Transparent
                _xLabel2.Font = pictFont
                _xLabel2.Text = "ｘ"
            Else
                _gpLabel.Width = 85
                _gpLabel.Text = "ガス管(mmφ)"
                _lpLabel.Width = 85
                _lpLabel.Text = "液管(mmφ)"
                _machLabel.Width = 60
                _machLabel.Text = "正規サイズ:"
            End If

            '対象配管の管径は標準リストから設定する
            If ctube.Master IsNot Nothing Then
                If ctube.Master.GasPipeSize = 0 OrElse ctube.Master.LiquidPipeSize = 0 Then
                    '標準リストにない場合
                    _activeSystem.SetTubeSize(ctube)
                End If
            End If

            ' GX, LX and DX start at the range minimums; the rules that follow run in order and
            ' can overwrite them, so a later rule wins.
            Dim range As FixedTubingSizePossibleRange.SpecType = FixedDatas.TubingSizePossibleRange.GetPossibleRange(_activeSystem, ctube)
            GX = range.GasMin
            LX = range.LiquidMin
            DX = range.DischargeMin

            ' isOver60m is True when the equivalent-length check fails; the three flags are
            ' evaluated once and reused by the display rules further down.
            Dim isOver60m As Boolean = Not _activeSystem.ErrorCheck_EquivTubingLength(False)
            Dim isOver50m As Boolean = _activeSystem.Check_MainLength50mOver()
            Dim isOver40m As Boolean = _activeSystem.CheckLength_DeltaLOver40m()
            ' For the listed PAC renewal groups only a size-upped tube moves to the over-90m
            ' sizes, with the flags tested in the order 60m, 50m, 40m. Under the 50m rule, a tube
            ' not upsized by delta gets only the larger gas size, so GX becomes GasOver90m while
            ' LX stays LiquidMin.
            Select Case _activeSystem.OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル,
                     OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル,
                     OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル,
                     OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル,
                     OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                    If isOver60m Then
                        If ctube.SizeUpped Then
                            GX = range.GasOver90m
                            LX = range.LiquidOver90m
                        End If
                    ElseIf isOver50m Then
                        If ctube.SizeUpedByDelta Then
                            If ctube.SizeUpped Then
                                GX = range.GasOver90m
                                LX = range.LiquidOver90m
                            End If
                        Else
                            If ctube.SizeUpped Then
                                GX = range.GasOver90m
                            End If
                        End If
                    ElseIf isOver40m Then
                        If ctube.SizeUpped Then
                            GX = range.GasOver90m
                            LX = range.LiquidOver90m
                        End If
                    End If

                    ' Outside the PAC_UX4 equipment group, a tube whose first outlet is an indoor
                    ' unit is treated as a branch pipe. If it is longer than 30 and size-upped, it
                    ' takes each over-90m size only when that is larger than the minimum;
                    ' otherwise both sizes revert to the minimums. Example: GasMin 12.70 and
                    ' GasOver90m 15.88 give GX 15.88.
                    If _activeSystem.OutdoorUnitDivision.GroupKey <> OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル Then
                        If ctube.OutItems.Count > 0 AndAlso TypeOf (ctube.OutItems.Item(0)) Is IndoorUnit Then
                            '副管の場合30mを超えてサイズアップするときはサイズアップ後のサイズに、それ以外は標準サイズに
                            If ctube.Length > 30 AndAlso ctube.SizeUpped Then
                                If range.GasMin < range.GasOver90m Then
                                    GX = range.GasOver90m
                                End If
                                If range.LiquidMin < range.LiquidOver90m Then
                                    LX = range.LiquidOver90m
                                End If
                            Else
                                GX = range.GasMin
                                LX = range.LiquidMin
                            End If
                        End If
                    End If

                ' These GHP renewal groups ignore SizeUpped: a failed equivalent-length check
                ' alone moves both sizes to the over-90m values.
                Case OutdoorUnitGroupKeys.GHP_T1シングル_リニューアル, OutdoorUnitGroupKeys.GHP_T1マルチ_リニューアル,
                         OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル, OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル,
                         OutdoorUnitGroupKeys.GHP_S3エクセルプラス_リニューアル, OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_リニューアル,
                         OutdoorUnitGroupKeys.GHP_T2シングル_リニューアル, OutdoorUnitGroupKeys.GHP_T2マルチ_リニューアル,
                         OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル, OutdoorUnitGroupKeys.GHP_T2大空間_リニューアル,
                         OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル, OutdoorUnitGroupKeys.GHP_U1シングル_リニューアル, OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル,
                     OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル
                    If isOver60m Then
                        GX = range.GasOver90m
                        LX = range.LiquidOver90m
                    End If
            End Select

            ' 外外配管であれば標準サイズ
            If _activeSystem.IsOutdoorUnitConnectTube(ctube) Then
                GX = range.GasMin
                LX = range.LiquidMin
            End If

            ' For GHP, when IsIndoorUnitConnectTube22_56 returns True, GX and LX take the gas and
            ' Liquid variables after the call, overriding even the outdoor-unit rule.
            If _activeSystem.OutdoorUnitDivision.Type = EnergyTypes.GHP Then

                Dim gas As Decimal = 0
                Dim Liquid As Decimal = 0

                If _activeSystem.IsIndoorUnitConnectTube22_56(ctube, gas, Liquid) Then
                    GX = gas
                    LX = Liquid
                End If

            End If

            ' _preSizeLabel shows the standard size in blue. It autosizes in three-way mode and is
            ' fixed at 80 px in two-way mode.
            _preSizeLabel = New Label
            If _3wayInput Then
                _preSizeLabel.AutoSize = True
            Else
                _preSizeLabel.Width = 80
            End If
            _preSizeLabel.BackColor = Color.Transparent
            _preSizeLabel.Font = pictFont
            _preSizeLabel.ForeColor = Color.Blue
            ' The "#.00" format drops the leading zero, so 0 would print as ".00"; a zero size is
            ' shown as " － " instead, while 6.35 prints as "6.35".
            g = GX.ToString("#.00")
            If GX = 0 Then
                g = " － "
            End If
            L = LX.ToString("#.00")
            If LX = 0 Then
                L = " － "
            End If

            ' These overrides change only the displayed text g and L, and DX for three-way tubes,
            ' not GX or LX. For PAC_UL4, a size-upped tube over any length limit keeps the
            ' computed text; otherwise a main tube shows its positive master sizes.
            If Not _activeSystem Is Nothing AndAlso Not ctube.Master Is Nothing Then
                Select Case _activeSystem.OutdoorUnitDivision.GroupKey
                    Case OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル
                        'サイズアップの場合はそのままデフォルトにまかせる
                        If ctube.SizeUpped AndAlso (isOver50m OrElse isOver60m OrElse isOver40m) Then
                        ElseIf ctube.IsMainTube AndAlso Not ctube.Master Is Nothing Then
                            If ctube.Master.GasPipeSize > 0 Then
                                g = ctube.Master.GasPipeSize.ToString("#.00")
                            End If
                            If ctube.Master.LiquidPipeSize > 0 Then
                                L = ctube.Master.LiquidPipeSize.ToString("#.00")
                            End If
                        End If
                    ' The listed GHP renewal groups show the master's positive sizes, replacing
                    ' the range-based text, including the 22_56 result; three-way tubes also take
                    ' the master's discharge size.
                    Case OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル, OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_リニューアル,
                    OutdoorUnitGroupKeys.GHP_S3エクセルプラス_リニューアル,
                    OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル,
                    OutdoorUnitGroupKeys.GHP_T1マルチ_リニューアル,
                    OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル,
                    OutdoorUnitGroupKeys.GHP_T2マルチ_リニューアル,
                    OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル,
                    OutdoorUnitGroupKeys.GHP_T2大空間_リニューアル,
                    OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル,
                    OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル,
                     OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル,
                      OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量ダクト_リニューアル

                        '標準リストのサイズを表示する
                        If ctube.Master.GasPipeSize > 0 Then
                            g = ctube.Master.GasPipeSize.ToString("#.00")
                        End If
                        If ctube.Master.LiquidPipeSize > 0 Then
                            L = ctube.Master.LiquidPipeSize.ToString("#.00")
                        End If

                        If _3wayInput AndAlso ctube.Master.DischargePipeSize > 0 Then
                            DX = ctube.Master.DischargePipeSize
                        End If
                End Select
            End If

            ' Example: g "15.88", DX 12.7 and L "9.52" give "15.88x12.70x9.52"; a two-way tube
            ' would show "15.88x9.52".
            If _3wayInput Then
                Dim dx_text As String
                dx_text = DX.ToString("#.00")
                If DX = 0 Then
                    dx_text = " － "
                End If
                _preSizeLabel.Text = g & "x" & dx_text & "x" & L
            Else
                _preSizeLabel.Text = g & "x" & L
            End If
            _gazCombo = New ComboBox
            'コンボボックスに値を入れておく
            For Each s As String In gK
                ' Each string item is compared to a number, so the comparison is numeric; the gas
                ' list therefore starts at 12.70.
                If s > 9.52 Then
                    _gazCombo.Items.Add(s)
                End If
            Next
            _gazCombo.DropDownStyle = ComboBoxStyle.DropDownList
            _gazCombo.FlatStyle = FlatStyle.Flat
            _gazCombo.Width = 56
            _gazCombo.Tag = ctube
            If _3wayInput Then
                _disCombo = New ComboBox
                For Each s As String In gK
                    ' The discharge list keeps 9.52 through 38.10, both ends included.
                    If s >= 9.52 AndAlso s <= 38.1 Then
                        _disCombo.Items.Add(s)
                    End If
                Next
                _disCombo.DropDownStyle = ComboBoxStyle.DropDownList
                _disCombo.FlatStyle = FlatStyle.Flat
                _disCombo.Width = 56
            End If
            _liqCombo = New ComboBox
            For Each s As String In gK
                ' The liquid list keeps sizes below 28.58, from 6.35 to 25.40.
                If s < 28.58 Then
                    _liqCombo.Items.Add(s)
                End If
            Next
            _liqCombo.DropDownStyle = ComboBoxStyle.DropDownList
            _liqCombo.FlatStyle = FlatStyle.Flat
            _liqCombo.Width = 56

            If _3wayInput Then
                ' Three-way layout puts the gas combo 15 px from the left, the discharge combo
                ' centred, and the liquid combo 15 px from the right. Each title sits 5 px inside
                ' its combo at y 6, and each "ｘ" is centred in the gap between neighbouring
                ' combos. The match label ends where the preset label starts, at the centre of the
                ' bottom line.
                Dim center As Integer = _pictBox.Width \ 2
                _gazCombo.Location = New Drawing.Point(15, _gpLabel.Height)
                _gpLabel.Location = New System.Drawing.Point(_gazCombo.Left + 5, 6)
                _disCombo.Location = New Drawing.Point(center - _disCombo.Width \ 2, _gpLabel.Height)
                _dsLabel.Location = New System.Drawing.Point(_disCombo.Left + 5, 6)
                _liqCombo.Location = New Drawing.Point(_pictBox.Width - _liqCombo.Width - 15, _gpLabel.Height)
                _lpLabel.Location = New System.Drawing.Point(_liqCombo.Left + 5, 6)
                _xLabel.Location = New Drawing.Point(_gazCombo.Right + (_disCombo.Left - _gazCombo.Right) \ 2 - _xLabel.Width \ 2, _gpLabel.Height + 5)
                _xLabel2.Location = New Drawing.Point(_disCombo.Right + (_liqCombo.Left - _disCombo.Right) \ 2 - _xLabel.Width \ 2, _gpLabel.Height + 5)
                _preSizeLabel.Location = New Drawing.Point(center, _pictBox.Height - pictFont.Height - 3)
                _machLabel.Location = New Drawing.Point(center - _machLabel.Width, _pictBox.Height - pictFont.Height - 3)
            Else
                ' Two-way layout centres two combos plus a 44 px gap (56 - 12). Example: in a 300
                ' px balloon, left = (300 - 156) \ 2 = 72, so the gas combo is at 72, the liquid
                ' combo at 72 + 100 = 172, and "ｘ" at 150 - 3.
                Dim xLabelW As Integer = _gazCombo.Width - 12 'X の幅は使っていないが見栄えのため入れる
                left = (_pictBox.Width - (_gazCombo.Width + _liqCombo.Width + xLabelW)) \ 2
                ItemTop = _gpLabel.Height
                _gpLabel.Location = New System.Drawing.Point(left - 3, 6)
                _gazCombo.Location = New Drawing.Point(left, ItemTop)
                left = left + (_gazCombo.Width + xLabelW)
                _lpLabel.Location = New System.Drawing.Point(left - 3, 6)
                _liqCombo.Location = New Drawing.Point(left, ItemTop)
                left = _pictBox.Width \ 2
                _xLabel.Location = New Drawing.Point(left - 3, ItemTop + 5)
                ' The match and preset labels use a fixed row at y 86, with the preset label
                ' placed directly right of the match label.
                _machLabel.Location = New Drawing.Point(25, 86)
                _preSizeLabel.Location = New Drawing.Point(_machLabel.Location.X + _machLabel.Size.Width, 86)
            End If

            _pictBox.Controls.Add(_gpLabel)
            _pictBox.Controls.Add(_lpLabel)
            _pictBox.Controls.Add(_xLabel)
            _pictBox.Controls.Add(_machLabel)
            _pictBox.Controls.Add(_preSizeLabel)
            _pictBox.Controls.Add(_gazCombo)
            ' BringToFront keeps each combo above the transparent labels added before it.
            _gazCombo.BringToFront()
            _pictBox.Controls.Add(_liqCombo)
            _liqCombo.BringToFront()
            If _3wayInput Then
                _pictBox.Controls.Add(_xLabel2)
                _pictBox.Controls.Add(_dsLabel)
                _pictBox.Controls.Add(_disCombo)
                _disCombo.BringToFront()
            End If

            ' GetWorldWidth converts picture box pixels to page units before they are mixed with
            ' the fixed offsets. For a horizontal tube, the balloon is moved left by half its
            ' width, then 120 right and 3 up.
            If lineDirection = LineDirectionKeys.Horizontal Then
                '水平の配管
                stPoint.X = stPoint.X - _sdoActivePage.ScreenGraphics.GetWorldWidth(_pictBox.Width \ 2)
                stPoint.Y = stPoint.Y - 3
                stPoint.X = stPoint.X + 120
            Else
                ' For a vertical tube the balloon goes to the right of the tube; if it would pass
                ' the paper's right edge, it flips to the tube's left side.
                stPoint.X = stPoint.X + 5
                If stPoint.X + 30 + _sdoActivePage.ScreenGraphics.GetWorldWidth(_pictBox.Width) > _sdoActivePage.PaperSize.Width Then
                    stPoint.X = stPoint.X - 5 - _sdoActivePage.ScreenGraphics.GetWorldWidth(_pictBox.Width) - 5
                End If
                stPoint.Y = stPoint.Y + 9
                stPoint.X = stPoint.X + 30
            End If
            ' After this shift, rect spans the balloon's height above stPoint. EnsureVisible
            ' scrolls it into view unless the one-shot _afterScroll flag is set, and that flag is
            ' cleared here.
            stPoint.Y = stPoint.Y - 30
            Dim rect As New SdoRectRegion _
            (stPoint.X, stPoint.Y - _sdoActivePage.ScreenGraphics.GetWorldWidth(_pictBox.Height), _
            stPoint.X + _sdoActivePage.ScreenGraphics.GetWorldWidth(_pictBox.Width), stPoint.Y)
            If _afterScroll Then
                _afterScroll = False
            Else
                _sdoActivePage.EnsureVisible(rect, 100)
            End If
            _pictBox.Parent = _sdo.ActivePage.WindowClient
            ' The balloon is placed on the window client at the device point of stPoint.
            _pictBox.Location = _sdo.ActivePage.ScreenGraphics.GetDevicePoint(stPoint)
            _sdoActivePage.WindowEnterFocus = False
            ' The leader line lies on layer 109 and runs from the tube midpoint (edPoint) to
            ' stPoint offset by 8 in Y. It is move-locked so it cannot be dragged.
            pp = _sdoActivePage.Shapes.AddPolyline(109)
            pp.Pin = GetSdoPolylineHalfPoint(shape, lineDirection)
            pp.LineStyle = DashStyle.Solid
            pp.LineColor = Color.DarkRed
            pp.LineWidth = 1
            pp.MoveLocked = True
            pp.Vertexes.Add(edPoint)
            stPoint.Y = stPoint.Y - 8
            pp.Vertexes.Add(stPoint)
            pp.Refresh()

            ' _comboChg is True only while the stored renewal sizes are pushed into the combos,
            ' and it is cleared before PipeDiamSelect runs.
            _comboChg = True

            If ctube.RenewalGazPipe.Length > 0 Then
                ' An empty stored value skips the lookup; FindStringExact returns -1 when the text
                ' is not listed, which leaves the combo with no selection.
                Dim index As Integer = _gazCombo.FindStringExact(ctube.RenewalGazPipe)
                _gazCombo.SelectedIndex = index
            End If

            If ctube.RenewalLiquidPipe.Length > 0 Then
                Dim index As Integer = _liqCombo.FindStringExact(ctube.RenewalLiquidPipe)
                _liqCombo.SelectedIndex = index
            End If

            If _3wayInput Then
                If ctube.RenewalDischargePipe.Length > 0 Then
                    Dim index As Integer = _disCombo.FindStringExact(ctube.RenewalDischargePipe)
                    _disCombo.SelectedIndex = index
                End If
            End If

            _comboChg = False
            ' PipeDiamSelect is called directly, with Nothing for both sender and args, once the
            ' restore is finished.
            Call PipeDiamSelect(Nothing, Nothing)

            _pictBox.Show()
            _gazCombo.SelectionLength = _gazCombo.Text.Length
            _liqCombo.SelectionLength = 0
            If _3wayInput Then
                _disCombo.SelectionLength = 0
            End If

            ' The gas combo takes focus first; the status message says Return moves to the next
            ' field and Shift+Return moves back.
            _gazCombo.Focus()
            RaiseEvent RefreshStatusMessage("リターンで次の入力項目へ移ります。(Shift + リターンで前の入力項目に戻ります。)")
            _sdoActivePage.Draw()
        End If
    End Sub
End Class
