' Redraws the accessory graphics of one tubing system on its drawing page, in one method. The
' method clears the accessory layer first, then may draw an oil balance pipe that links the
' outdoor units. It then recomputes each tube's cleanless piping kit flags from the outdoor units'
' masters. Last, it places kit and valve images along each tube. The flag update must come before
' the image loop, because that loop counts and draws the kit from those flags.
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects

Namespace DocumentObjects
Partial Friend Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region " チューブアクセサリの配置"

    ''--------------------------------------------------------------------------------
    '' <summary>
    ''     チューブアクセサリを配置する </summary>
    ''--------------------------------------------------------------------------------
    Public Sub GenerateTubingAccessories()

        ''▼ チューブアクセサリオブジェクトを PinPoint 毎に削除
        _root.MainWindow.SdoWrapper.RemoveShapesByLayerKey(_sdoPage, ReservedLayerKeys.TubeAccessories)

        ''"均油管を表示する必要があるか？を調べる
        Dim GenerateOilIndicator As Boolean = False
        ' With no outdoor unit division the flag stays False, so no balance pipe is drawn.
        If Me.OutdoorUnitDivision IsNot Nothing Then

            ' For GHP only the two hybrid group keys qualify; other GHP groups never get the pipe.
            ' Every non-GHP division qualifies once there are at least two outdoor units.
            If Me.OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                If Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム OrElse Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル Then
                    GenerateOilIndicator = (_outdoorUnits.Count > 1)
                End If
            Else
                '圧縮機が付属しているもの全てにGenerateOilIndicator
                GenerateOilIndicator = (_outdoorUnits.Count > 1)
            End If
        End If

        ' The pipe also needs a master division with a non-empty BalancePipeSize, because that
        ' size is printed in the label.
        If GenerateOilIndicator AndAlso _outdoorUnits.Typical.MasterDivision Is Nothing = False AndAlso _outdoorUnits.Typical.MasterDivision.BalancePipeSize.Length > 0 Then

            ' Set once the two-row path below has handled drawing, so the single-row fallback
            ' further down is skipped.
            Dim _SDOGenerated As Boolean = False

            If Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX4_設備用 OrElse Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル Then

                ' Only this unit size takes the two-row layout, in which units may sit on two
                ' distinct Y values.
                If Me.SetOutdoorUnit IsNot Nothing AndAlso Me.SetOutdoorUnit.UnitSize = 1600 Then

                    ' Collects up to two distinct pin Y values, using 0 to mean unset. For Y
                    ' values 300, 300, 500 the rows are 300 and 500 and _devide stays True. For Y
                    ' values 300, 500, 700 the third value clears _devide and the loop exits.
                    Dim _devide As Boolean = True
                    Dim _tmpy1 As Double = 0
                    Dim _tmpy2 As Double = 0

                    For Each _unit As OutdoorUnit In Me._outdoorUnits
                        If _tmpy1 = 0 Then
                            _tmpy1 = _unit.Shape.Pin.Y
                        Else
                            If _unit.Shape.Pin.Y <> _tmpy1 Then
                                If _tmpy2 = 0 Then
                                    _tmpy2 = _unit.Shape.Pin.Y
                                Else
                                    If _unit.Shape.Pin.Y <> _tmpy2 Then
                                        _devide = False
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next
                    ' When every unit shares one Y, _tmpy2 stays 0. That pass then normally finds
                    ' no units and is skipped by the count check below.
                    Dim _ypoints As Double() = {_tmpy1, _tmpy2}

                    If _devide Then

                        ' Each row gets its own riser lines, header line and label, built the same
                        ' way as in the single-row path.
                        For Each _ypoint As Double In _ypoints

                            ' Keyed by X, so units come out left to right. Add throws on a
                            ' duplicate key, so two units in one row with the same X raise an
                            ' exception.
                            Dim _xpoints As New SortedList(Of Double, Double)
                            Dim _xtmp As Double = Double.MaxValue
                            Dim _xtmp_max As Double = 0
                            Dim _x2 As Double = 0
                            Dim _ydelta As Double = 0
                            Dim _shape As SdoShape = Nothing

                            For Each _unit As OutdoorUnit In Me._outdoorUnits
                                If _unit.Shape.Pin.Y = _ypoint Then
                                    _xpoints.Add(_unit.Shape.Pin.X, _unit.Shape.Pin.X)
                                    ' Each riser starts 10 right of the unit pin and runs from the
                                    ' unit's Y to Y - 40. The header line uses that Y - 40 value.
                                    _x2 = _unit.Shape.Pin.X + 10
                                    If _x2 < _xtmp Then
                                        _xtmp = _x2
                                    End If
                                    If _x2 > _xtmp_max Then
                                        _xtmp_max = _x2
                                    End If

                                    _ydelta = _unit.Shape.Pin.Y - 40

                                    _shape = _sdoPage.Shapes.AddLine(_x2, _unit.Shape.Pin.Y, _x2, _ydelta, -1)
                                    Me._root.MainWindow.SdoWrapper.InitializeSpgSdoLineShape(_shape, InputModeTypes.冷媒配管, 0)
                                    _shape.LayerKey = 15
                                    _shape.Refresh()
                                End If
                            Next

                            ' Header segments run between neighbouring units, with gaps left near
                            ' each riser. For X = 100, 300, 500 this gives 110→295, 305→495 and a
                            ' last stub 505→510. With a single X of 100 it gives 115→110.
                            For i As Integer = 0 To _xpoints.Count - 1
                                Dim _x As Double = 0
                                Dim _xEnd As Double = 0

                                If i = _xpoints.Count - 1 Then
                                    _x = _xpoints.Values(_xpoints.Count - 1) + 5
                                    _xEnd = _xpoints.Values(_xpoints.Count - 1) + 10
                                Else
                                    _x = _xpoints.Values(i)
                                    _xEnd = _xpoints.Values(i + 1)
                                End If

                                If i = 0 Then
                                    _x = _x + 10
                                ElseIf i < _xpoints.Count - 1 Then
                                    _x = _x + 5
                                End If

                                If i < _xpoints.Count - 1 Then
                                    _xEnd = _xEnd - 5
                                End If

                                _shape = _sdoPage.Shapes.AddLine(_x, _ydelta, _xEnd, _ydelta, -1)
                                Me._root.MainWindow.SdoWrapper.InitializeSpgSdoLineShape(_shape, InputModeTypes.冷媒配管, 0)
                                _shape.LayerKey = 15
                                _shape.Refresh()
                            Next

                            ' The label is centred on the first two X values, so a row with fewer
                            ' than two units keeps its lines but gets no label.
                            If _xpoints.Count < 2 Then
                                Continue For
                            End If

                            '均油管の場合
                            Dim _oiltext As String = Me._root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, 23) & " " & Me._root.TextManager.GetFormattedText(50324, New String() {Me._outdoorUnits.Typical.MasterDivision.BalancePipeSize})

                            ' The label sits midway between the two leftmost units, 5 from the
                            ' header line toward the unit row.
                            Dim _pntTitle As New SdoPoint((_xpoints.Values(0) + _xpoints.Values(1)) / 2, _ydelta + 5)

                            Dim _lblTitle As SdoTextShape = Me._sdoPage.Shapes.AddText(_pntTitle.X, _pntTitle.Y, _oiltext, 15)

                            _lblTitle.TextFontName = SpgDrawingConfig.InformationFontName
                            _lblTitle.TextFontHeight = 18
                            _lblTitle.PinType = SdoShapePinTypes.CenterMiddle

                            _lblTitle.Pin = New SdoPoint((_xpoints.Values(0) + _xpoints.Values(1)) / 2, _ydelta + 5)

                            _lblTitle.Refresh()
                        Next
                    End If
                    ' Set even when _devide is False, so a layout with three or more rows draws no
                    ' pipe at all.
                    _SDOGenerated = True

                End If

            End If

            ' Fallback path for all other divisions, and for size-1600 divisions that did not take
            ' the two-row path above.
            If _SDOGenerated = False Then

                ' Any unit off the first unit's Y disables drawing. Multi-row layouts here
                ' therefore get no balance pipe.
                Dim _list_y1Flg As Boolean = True
                Dim _YDelta1 As Double = 0
                For Each _unit As OutdoorUnit In Me._outdoorUnits
                    If _YDelta1 = 0 Then
                        _YDelta1 = _unit.Shape.Pin.Y
                    Else
                        If _unit.Shape.Pin.Y <> _YDelta1 Then
                            _list_y1Flg = False
                            Exit For
                        End If
                    End If
                Next
                ' Same riser, header and label construction as the per-row path. There is no count
                ' check, but GenerateOilIndicator already required more than one unit, so
                ' Values(1) exists.
                If _list_y1Flg Then
                    Dim _xpoints As New SortedList(Of Double, Double)
                    Dim _xtmp As Double = Double.MaxValue
                    Dim _xtmp_max As Double = 0
                    Dim _x2 As Double = 0
                    Dim _ydelta As Double = 0
                    Dim _shape As SdoShape = Nothing

                    For Each _unit As OutdoorUnit In Me._outdoorUnits
                        _xpoints.Add(_unit.Shape.Pin.X, _unit.Shape.Pin.X)
                        _x2 = _unit.Shape.Pin.X + 10
                        If _x2 < _xtmp Then
                            _xtmp = _x2
                        End If
                        If _x2 > _xtmp_max Then
                            _xtmp_max = _x2
                        End If

                        _ydelta = _unit.Shape.Pin.Y - 40

                        _shape = _sdoPage.Shapes.AddLine(_x2, _unit.Shape.Pin.Y, _x2, _ydelta, -1)

                        Me._root.MainWindow.SdoWrapper.InitializeSpgSdoLineShape(_shape, InputModeTypes.冷媒配管, 0)
                        _shape.LayerKey = 15
                        _shape.Refresh()

                    Next

                    For i As Integer = 0 To _xpoints.Count - 1
                        Dim _x As Double = 0
                        Dim _xEnd As Double = 0

                        If i = _xpoints.Count - 1 Then
                            _x = _xpoints.Values(_xpoints.Count - 1) + 5
                            _xEnd = _xpoints.Values(_xpoints.Count - 1) + 10
                        Else
                            _x = _xpoints.Values(i)
                            _xEnd = _xpoints.Values(i + 1)
                        End If


                        If i = 0 Then
                            _x = _x + 10
                        ElseIf i < _xpoints.Count - 1 Then
                            _x = _x + 5
                        End If

                        If i < _xpoints.Count - 1 Then
                            _xEnd = _xEnd - 5
                        End If

                        _shape = _sdoPage.Shapes.AddLine(_x, _ydelta, _xEnd, _ydelta, -1)

                        Me._root.MainWindow.SdoWrapper.InitializeSpgSdoLineShape(_shape, InputModeTypes.冷媒配管, 0)

                        _shape.LayerKey = 15
                        _shape.Refresh()

                    Next

                    '均油管の場合
                    Dim _oiltext As String = Me._root.TextManager.GetText(TextResourceKeys.印刷_冷媒配管系統図, 23) & " " & Me._root.TextManager.GetFormattedText(50324, New String() {Me._outdoorUnits.Typical.MasterDivision.BalancePipeSize})

                    ' As above, the label is centred between the two leftmost units.
                    Dim _pntTitle As New SdoPoint((_xpoints.Values(0) + _xpoints.Values(1)) / 2, _ydelta + 5)

                    Dim _lblTitle As SdoTextShape = Me._sdoPage.Shapes.AddText(_pntTitle.X, _pntTitle.Y, _oiltext, 15)

                    _lblTitle.TextFontName = SpgDrawingConfig.InformationFontName
                    _lblTitle.TextFontHeight = 18
                    _lblTitle.PinType = SdoShapePinTypes.CenterMiddle

                    _lblTitle.Pin = New SdoPoint((_xpoints.Values(0) + _xpoints.Values(1)) / 2, _ydelta + 5)

                    _lblTitle.Refresh()

                End If

            End If

        End If

        ''▼ 接続されているかどうか更新
        If Me.OutdoorUnitDivision Is Nothing Then

            '全てのチューブに対して、洗浄レス配管キットは接続しないことにする
            For Each _tube As Tube In Me._tubes
                ' Without a division, every tube loses its kit link before the drawing loop reads
                ' the flags.
                _tube.CleanlessPipingKitConnected = False
                _tube.CleanlessPipingKitMaster = Nothing
            Next
        Else

            ' Only the first outgoing item of each unit is considered, and it is cast to Tube. It
            ' is reset, then flagged only when the master's kit is not IsNaizo. Tubes not fed by
            ' such a unit keep their previous flags.
            For Each unit As OutdoorUnit In Me._outdoorUnits

                If Not unit.Master Is Nothing AndAlso unit.Master.CleanlessPipingKit <> "" Then
                    Dim _outut As Tube = Nothing
                    If unit.OutItems.Count > 0 Then
                        _outut = CType(unit.OutItems(0), Tube)
                        _outut.CleanlessPipingKitConnected = False
                        _outut.CleanlessPipingKitMaster = Nothing
                    End If

                    If FixedDatas.CleanlessPipingKits.IsNaizo(unit.Master.CleanlessPipingKit) = False Then
                        If unit.OutItems.Count > 0 Then
                            _outut.CleanlessPipingKitConnected = True
                        End If
                    End If

                End If

            Next

        End If

        ' Declared once and filled by GetSdoPolylineHalfPoint for each tube. Both the offsets and
        ' the image choice read it.
        Dim _direction As LineDirectionKeys

        For Each _tube As Tube In Me._tubes
            ' Each connected accessory is allotted 15 units of space along the tube, and the run
            ' is centred on the tube's midpoint.
            Dim _count As Integer = 0

            If _tube.BallValveConnected Then
                _count += 1
            End If

            If _tube.RAPValveConnected Then
                _count += 1
            End If

            If _tube.EEEValveConnected Then
                _count += 1
            End If

            If _tube.CleanlessPipingKitConnected Then
                _count += 1
            End If

            ''▼ 1つでも対象オプションが接続されていれば
            If _count > 0 Then
                ' Example with three accessories on a vertical tube: the start shifts by 22.5 in
                ' Y. Each valve then steps _point by 15 back toward the centre. Horizontal tubes
                ' shift X the opposite way.
                Dim _point As SdoPoint = _root.MainWindow.SdoWrapper.GetSdoPolylineHalfPoint(_tube.Shape, _direction)

                If _direction = LineDirectionKeys.Vertical Then
                    _point.Y = _point.Y + (15 * _count) / 2
                Else
                    _point.X = _point.X - (15 * _count) / 2
                End If


                ''▼ 接続されていれば描画
                If _tube.CleanlessPipingKitConnected Then

                    Dim _start_point As SdoPoint
                    Dim _end_point As SdoPoint

                    Dim _pipekit_direction As LineDirectionKeys

                    'x形状用
                    Dim start_point_3 As SdoPoint = Nothing

                    ' The kit is drawn only when the tube's first incoming item is an outdoor
                    ' unit; otherwise just the valves are placed.
                    If _tube.InItems.Count > 0 AndAlso TypeOf _tube.InItems(0) Is OutdoorUnit Then
                        Dim _unit As OutdoorUnit = CType(_tube.InItems(0), OutdoorUnit)

                        ' Takes the segment at whichever end of the polyline coincides with the
                        ' unit's pin. The second vertex from that end gives its direction.
                        If _tube.Shape.Vertexes.Item(0).Identical(_unit.Shape.Pin) Then
                            _start_point = _tube.Shape.Vertexes.Item(0)
                            _end_point = _tube.Shape.Vertexes.Item(1)
                        Else
                            _start_point = _tube.Shape.Vertexes.Item(_tube.Shape.Vertexes.Count - 1)
                            _end_point = _tube.Shape.Vertexes.Item(_tube.Shape.Vertexes.Count - 2)
                        End If

                        ' The kit position is set only when the start X leaves remainder 100
                        ' against 200. For example, X = 300 gives the first segment's midpoint,
                        ' while X = 400 leaves it Nothing.
                        If _start_point.X Mod 200 = 100 Then
                            start_point_3 = New SdoPoint((_start_point.X + _end_point.X) / 2, (_start_point.Y + _end_point.Y) / 2)
                        End If


                        ' The direction comes from the first segment alone. Only Vertical picks
                        ' the upright image; Horizontal and Slant both use the left image.
                        If _start_point.Y = _end_point.Y Then
                            _pipekit_direction = LineDirectionKeys.Horizontal
                        ElseIf _start_point.X = _end_point.X Then
                            _pipekit_direction = LineDirectionKeys.Vertical
                        Else
                            _pipekit_direction = LineDirectionKeys.Slant
                        End If

                        Dim _pipekit_Shape As SdoShape
                        ' Placed at start_point_3, near the unit end, rather than at the centred
                        ' _point used by the valves.
                        _pipekit_Shape = _root.MainWindow.SdoWrapper.SpgAddSdoImageShape(_sdoPage.Shapes, start_point_3, If(_pipekit_direction = LineDirectionKeys.Vertical, "cleanless_pipingkit", "cleanless_pipingkit_left"), ObjectTypeKeys.洗浄レス配管キット, ReservedLayerKeys.TubeAccessories)
                        Dim _tag As New ShapeTagItem(ObjectTypeKeys.洗浄レス配管キット, Nothing)


                        _tag.SubItem = _tube
                        _pipekit_Shape.Tag = _tag


                        ' Still advances _point, by 20 rather than the 15 counted per accessory,
                        ' so the valves after it are shifted.
                        If _direction = LineDirectionKeys.Vertical Then
                            _point.Y = _point.Y - 20
                        Else
                            _point.X = _point.X + 20
                        End If

                        ' Links every kit of this unit to the new image and copies its master onto
                        ' the tube. When several kits match, the last one's master remains.
                        For Each _kit As CleanlessPipingKit In Me.CleanlessPipingKits
                            If _kit.OutdoorUnitKey = _unit.Key Then
                                _kit.Shape = CType(_pipekit_Shape, SdoImageShape)
                                _tube.CleanlessPipingKitMaster = _kit.Master
                            End If
                        Next
                    End If

                End If

                ' The tag's SubItem ties each accessory image back to its tube. Placement order is
                ' kit, ball valve, RAP valve, EEE valve.
                If _tube.BallValveConnected Then
                    Dim _ballvalve_Shape As SdoShape
                    _ballvalve_Shape = _root.MainWindow.SdoWrapper.SpgAddSdoImageShape(_sdoPage.Shapes, _point, If(_direction = LineDirectionKeys.Vertical, "ballvalve_v", "ballvalve_h"), ObjectTypeKeys.ボールバルブ, ReservedLayerKeys.TubeAccessories)
                    Dim _tag As New ShapeTagItem(ObjectTypeKeys.ボールバルブ, Nothing)
                    _tag.SubItem = _tube
                    _ballvalve_Shape.Tag = _tag
                    If _direction = LineDirectionKeys.Vertical Then
                        _point.Y = _point.Y - 15
                    Else
                        _point.X = _point.X + 15
                    End If
                End If

                ' Uses one image whatever the direction. The shape reference is kept on the tube
                ' and cleared here only for tubes with at least one accessory; tubes with none
                ' keep their previous reference.
                If _tube.RAPValveConnected Then
                    Dim _switch As SdoShape
                    _switch = _root.MainWindow.SdoWrapper.SpgAddSdoImageShape(_sdoPage.Shapes, _point, ("rap_valve"), ObjectTypeKeys.ガス管弁キット, ReservedLayerKeys.TubeAccessories)
                    Dim _tag As New ShapeTagItem(ObjectTypeKeys.ガス管弁キット, Nothing)
                    _tag.SubItem = _tube
                    _switch.Tag = _tag
                    If _direction = LineDirectionKeys.Vertical Then
                        _point.Y = _point.Y - 15
                    Else
                        _point.X = _point.X + 15
                    End If
                    _tube.RAPValveShape = CType(_switch, SdoImageShape)
                Else
                    _tube.RAPValveShape = Nothing
                End If

                ' Placed last in the run, so it lands furthest along from the starting offset.
                If _tube.EEEValveConnected Then
                    Dim _switch As SdoShape
                    _switch = _root.MainWindow.SdoWrapper.SpgAddSdoImageShape(_sdoPage.Shapes, _point, If(_direction = LineDirectionKeys.Vertical, "eeevalve_v", "eeevalve_h"), ObjectTypeKeys.EEEバルブ, ReservedLayerKeys.TubeAccessories)
                    Dim _tag As New ShapeTagItem(ObjectTypeKeys.EEEバルブ, Nothing)
                    _tag.SubItem = _tube
                    _switch.Tag = _tag
                    If _direction = LineDirectionKeys.Vertical Then
                        _point.Y = _point.Y - 15
                    Else
                        _point.X = _point.X + 15
                    End If
                End If

            End If
        Next
    End Sub
#End Region


End Class
End Namespace
