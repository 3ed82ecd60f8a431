' Generates the power-supply wiring drawing for one tubing system. It clears earlier auto-routed
' wiring and recomputes the system border. It then creates PowerWire and PowerSwitch model
' objects, each paired through Tag and Shape with a right-angle polyline or a 20 by 20 image shape
' on the page. For the PAC_E形エスパシオ group with a wiring type other than 電源配線2線式 or None, one switch
' sits beside the Typical outdoor unit and the single-phase indoor units are chained row by row in
' a serpentine sweep. Every other case gives each outdoor and ice thermal storage unit its own
' wire and switch, then runs a separate switch and sweep for single-phase and for three-phase
' indoor units, turning between rows at the border edges that UpdateSystemBorder sets.
Option Strict Off
Option Explicit On

Imports Belsara.DrawingObjects
Imports System.Collections.Generic
Imports Talvato.SpgGlobalModule

Namespace DocumentObjects
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

        ''' -------------------------------------------------------------------------------
        ''' <summary>
        ''' 電源配線の自動生成を行う
        ''' </summary>
        ''' -------------------------------------------------------------------------------
        Public Sub AutoPowerSupplyWiring()

            ' These four variables are reused for every wire and switch created below, and each
            ' creation overwrites them. The general branch reads shapePowerSwitch after its own
            ' creation block and relies on it holding the switch made last.
            Dim powerWire As PowerWire = Nothing
            Dim powerSwitch As PowerSwitch = Nothing
            Dim shapeWire As SdoPolylineShape = Nothing
            Dim shapePowerSwitch As SdoImageShape = Nothing
            Dim sdoPoint As SdoPoint

            '電源配線オートルートのデコレーションをクリア
            ClearPowerWiringObjects()

            '室内外機のアイコンの位置から二点鎖線の位置を更新する
            UpdateSystemBorder()

            ' Without an outdoor unit division nothing is routed. The earlier wiring has already
            ' been cleared and the border updated, and the Sub exits here before the closing
            ' decoration refresh.
            If OutdoorUnitDivision Is Nothing Then
                Exit Sub
            End If

            Dim indoorsEachYDict As New SortedList(Of Double, Double)
            ' Keyed by IndoorUnit.Key, so the SortedList enumerates units in ascending key order
            ' and Add throws if two units share a key. Because the selection loops below use
            ' strict comparisons, the lowest-keyed unit wins when two units tie on X. The list is
            ' rebuilt for each sweep and emptied unit by unit as wires are drawn.
            Dim indoorsEachYDict3 As SortedList(Of Integer, IndoorUnit) = Nothing

            ' The condition uses non-short-circuit And, so both sides are evaluated.
            ' PowerSupplyWiringType only matters for the PAC_E形エスパシオ group, and 電源配線2線式 or None
            ' sends that group to the general routing in the Else part.
            If OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_E形エスパシオ And (Not (PowerSupplyWiringType = PowerSupplyWiringTypeKeys.電源配線2線式) And Not (PowerSupplyWiringType = PowerSupplyWiringTypeKeys.None)) Then
                '電源配線は普通の配線とは異なるので特殊処理をかける
                Dim bottomY As Double = 0.0R
                Dim topY As Double = Double.MaxValue
                ' The Typical outdoor unit is the single reference for both the side test and the
                ' start of the route. No other outdoor unit in _outdoorUnits gets a wire in this
                ' branch.
                Dim outdoorUnit As OutdoorUnit = _outdoorUnits.Typical
                ' These are two bit flags built from pin positions. outdoorUnitSide gets bit 1
                ' when some indoor unit has a larger Y than the reference and bit 2 when one has a
                ' smaller Y. indoorUnitSide gets bit 1 for an indoor unit on the same Y with
                ' smaller X, and bit 2 for one with larger X. A value of 3 therefore means indoor
                ' units lie on both sides.
                Dim indoorUnitSide As Integer = 0
                Dim outdoorUnitSide As Integer = 0

                For Each indoorUnit As IndoorUnit In _indoorUnits
                    If indoorUnit.Shape.Pin.Y > bottomY Then
                        bottomY = indoorUnit.Shape.Pin.Y
                    End If
                    If indoorUnit.Shape.Pin.Y < topY Then
                        topY = indoorUnit.Shape.Pin.Y
                    End If
                    If indoorUnit.Shape.Pin.Y > outdoorUnit.Shape.Pin.Y Then
                        outdoorUnitSide = outdoorUnitSide Or 1
                    End If
                    If indoorUnit.Shape.Pin.Y < outdoorUnit.Shape.Pin.Y Then
                        outdoorUnitSide = outdoorUnitSide Or 2
                    End If
                    If indoorUnit.Shape.Pin.Y = outdoorUnit.Shape.Pin.Y Then
                        If indoorUnit.Shape.Pin.X < outdoorUnit.Shape.Pin.X Then
                            indoorUnitSide = indoorUnitSide Or 1
                        ElseIf indoorUnit.Shape.Pin.X > outdoorUnit.Shape.Pin.X Then
                            indoorUnitSide = indoorUnitSide Or 2
                        End If
                    End If
                Next

                ' When ice thermal storage units exist, only the first one is used, and the same
                ' flags are OR-ed again against its pin. Routing therefore stops if indoor units
                ' straddle either the outdoor unit or that storage unit in Y, or sit on its row on
                ' both sides.
                If _iceThermalStorageUnits.Count > 0 Then
                    Dim iceThermalStorageUnit As IceThermalStorageUnit = _iceThermalStorageUnits.ItemAt(0)
                    For Each indoorUnit As IndoorUnit In _indoorUnits
                        If indoorUnit.Shape.Pin.Y > bottomY Then
                            bottomY = indoorUnit.Shape.Pin.Y
                        End If
                        If indoorUnit.Shape.Pin.Y < topY Then
                            topY = indoorUnit.Shape.Pin.Y
                        End If
                        If indoorUnit.Shape.Pin.Y > iceThermalStorageUnit.Shape.Pin.Y Then
                            outdoorUnitSide = outdoorUnitSide Or 1
                        End If
                        If indoorUnit.Shape.Pin.Y < iceThermalStorageUnit.Shape.Pin.Y Then
                            outdoorUnitSide = outdoorUnitSide Or 2
                        End If
                        If indoorUnit.Shape.Pin.Y = iceThermalStorageUnit.Shape.Pin.Y Then
                            If indoorUnit.Shape.Pin.X < iceThermalStorageUnit.Shape.Pin.X Then
                                indoorUnitSide = indoorUnitSide Or 1
                            ElseIf indoorUnit.Shape.Pin.X > iceThermalStorageUnit.Shape.Pin.X Then
                                indoorUnitSide = indoorUnitSide Or 2
                            End If
                        End If
                    Next
                End If

                ' Example: an outdoor pin at Y 200 with indoor units at Y 100 and Y 300 sets
                ' outdoorUnitSide to 1 Or 2 = 3. The message is shown and no wiring is created;
                ' the cleared wiring stays cleared and the closing decoration refresh is not
                ' reached.
                If indoorUnitSide = 3 Or outdoorUnitSide = 3 Then
                    MessageBox.Show("室内外機の位置関係により電源配線を自動生成できませんでした。" & vbNewLine & _
                                    "手動で入力してください。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' sameSide is captured before the defaults below overwrite the flags. With no
                ' same-row unit the route behaves as if the units were on the larger-X side. With
                ' no unit above or below, including when there are no indoor units at all, it
                ' behaves as if they had larger Y.
                Dim sameSide As Boolean = Not (indoorUnitSide = 0)
                If indoorUnitSide = 0 Then indoorUnitSide = 2
                If outdoorUnitSide = 0 Then outdoorUnitSide = 1

                'オートルートスタート位置の決定
                Dim iStartSide As Integer = 0

                ' The outdoor wire leaves toward smaller X (iStartSide 1) only when indoor units
                ' share the outdoor row on the larger-X side. Otherwise it leaves toward larger X.
                If sameSide Then
                    If indoorUnitSide = 2 Then
                        iStartSide = 1
                    Else
                        iStartSide = 0
                    End If
                Else
                    iStartSide = 0
                End If

                '室外機移動
                powerWire = Me._powerWires.Add
                ' In this branch the outdoor wire is 三相 only when the Typical unit's master key is
                ' 三相; any other key gives 単相.
                powerWire.Type = If(outdoorUnit.Master.PowerSupplyKey = PowerWireTypeKeys.三相, PowerWireTypeKeys.三相, PowerWireTypeKeys.単相)
                shapeWire = Me._sdoPage.Shapes.AddRightAnglePolylineShape(4)
                ' Tag and Shape link the model object and the drawing shape in both directions.
                ' Every wire and switch below is paired the same way right after creation.
                shapeWire.Tag = powerWire
                powerWire.Shape = shapeWire

                ' The wire's Type is assigned before this call because its value is passed in
                ' along with the 電源配線 input mode. Every creation block below keeps that order.
                Me._root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shapeWire, Talvato.SpgGlobalModule.InputModeTypes.電源配線, powerWire.Type)

                ' Example: pin (200, 300) with iStartSide 0 gives vertices (210, 300), (210, 240),
                ' (250, 240); with iStartSide 1 the X values become 190 and 150. The last point
                ' stays in sdoPoint because the power switch is placed there.
                sdoPoint = New SdoPoint(outdoorUnit.Shape.Pin.X + If(iStartSide = 1, -1, 1) * 10, outdoorUnit.Shape.Pin.Y)
                shapeWire.Vertexes.Add(sdoPoint)
                sdoPoint = New SdoPoint(sdoPoint.X, outdoorUnit.Shape.Pin.Y - 60.0R)
                shapeWire.Vertexes.Add(sdoPoint)
                sdoPoint = New SdoPoint(outdoorUnit.Shape.Pin.X + If(iStartSide = 1, -1, 1) * 10 * 5, sdoPoint.Y)
                shapeWire.Vertexes.Add(sdoPoint)
                shapeWire.Refresh()

                '遮断器描画
                powerSwitch = Me._powerSwitches.Add
                ' The switch image is 20 by 20 on the PowerSupplyWiring layer, anchored at the
                ' last vertex of the wire just drawn, and is size-locked after creation.
                shapePowerSwitch = Me._root.MainWindow.SdoWrapper.SpgAddSdoImageShape(Me._sdoPage.Shapes, _
                                                                                       sdoPoint, _
                                                                                       New SdoSize(20.0R, 20.0R), _
                                                                                       Me._root.ImageManager.GetImage("power_switch"), _
                                                                                       ObjectTypeKeys.電源開閉器, _
                                                                                       ReservedLayerKeys.PowerSupplyWiring, _
                                                                                       "")
                shapePowerSwitch.Tag = powerSwitch
                powerSwitch.Shape = shapePowerSwitch
                shapePowerSwitch.SizeLocked = True
                shapePowerSwitch.Refresh()

                'オートルートスタート位置の決定
                Dim baseUnitY As Double = 0.0R
                Dim inBottomY As Double = 0.0R
                Dim inTopY As Double = Double.MaxValue
                ' iStartY picks the horizontal sweep direction: 0 takes the smallest X on a row
                ' first and approaches each unit from its smaller-X side, while 1 takes the
                ' largest X first. iStartX picks the row order: 0 starts at the smallest Y and
                ' moves to the next smallest, while 1 starts at the largest Y and moves to the
                ' next largest.
                Dim iStartY As Integer = If((indoorUnitSide = 2), 0, 1)
                Dim iStartX As Integer = If((outdoorUnitSide = 2), 1, 0)

                indoorsEachYDict3 = New SortedList(Of Integer, IndoorUnit)
                For Each indoorUnit As IndoorUnit In _indoorUnits
                    ' Only single-phase indoor units are collected in this branch, so three-phase
                    ' indoor units receive no wire here.
                    If indoorUnit.Master.PowerSupplyKey = PowerWireTypeKeys.単相 Then
                        indoorsEachYDict3.Add(indoorUnit.Key, indoorUnit)
                        If indoorUnit.Shape.Pin.Y > inBottomY Then
                            inBottomY = indoorUnit.Shape.Pin.Y
                        End If
                        If indoorUnit.Shape.Pin.Y < inTopY Then
                            inTopY = indoorUnit.Shape.Pin.Y
                        End If
                    End If
                Next

                Dim baseUnit3Y As Double = 0.0R
                Dim indoorUnitD As IndoorUnit = Nothing
                Dim nextY As Double = 0.0R
                Dim nextTopY As Double = Double.MaxValue
                Dim inStartX As Double = 0.0R
                Dim connectFirst As Boolean = True
                ' When sameSide, the sweep begins on the outermost row in the chosen order, at a
                ' point 10 beside the outdoor pin. The lead-in block below replaces both values
                ' when sameSide is False.
                baseUnitY = If(iStartX = 0, inTopY, inBottomY)
                inStartX = outdoorUnit.Shape.Pin.X + If(iStartY = 1, -1, 1) * 10
                nextY = 0.0R
                nextTopY = Double.MaxValue
                ' This pass finds the first row to reach (the smallest or largest Y over all
                ' single-phase units), which equals inTopY or inBottomY. Only the lead-in wire
                ' reads it; the loop resets both values on each pass.
                For Each indoorUnit As IndoorUnit In indoorsEachYDict3.Values
                    If iStartX = 0 Then
                        If indoorUnit.Shape.Pin.Y < nextTopY Then
                            nextTopY = indoorUnit.Shape.Pin.Y
                        End If
                    Else
                        If indoorUnit.Shape.Pin.Y > nextY Then
                            nextY = indoorUnit.Shape.Pin.Y
                        End If
                    End If
                Next

                '配線の描画
                If OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_E形エスパシオ And sameSide = False Then

                    '室外機移動の配線描画
                    powerWire = Me._powerWires.Add
                    ' The type follows PowerSupplyWiringType: 電源配線3線式 gives 三相 and anything else
                    ' gives 単相. Every indoor wire in this branch uses the same rule.
                    powerWire.Type = If(PowerSupplyWiringType = PowerSupplyWiringTypeKeys.電源配線3線式, PowerWireTypeKeys.三相, PowerWireTypeKeys.単相)
                    shapeWire = Me._sdoPage.Shapes.AddRightAnglePolylineShape(4)
                    shapeWire.Tag = powerWire
                    powerWire.Shape = shapeWire

                    Me._root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shapeWire, Talvato.SpgGlobalModule.InputModeTypes.電源配線, powerWire.Type)

                    ' This lead-in wire is drawn when no indoor unit shares the outdoor row. It
                    ' starts 10 toward smaller X from the outdoor pin and goes 40 toward smaller
                    ' Y. It then runs across to the border edge where the sweep starts (X1 when
                    ' sweeping toward larger X, X2 otherwise) and follows the border to the first
                    ' row.
                    sdoPoint = New SdoPoint(outdoorUnit.Shape.Pin.X - 10, outdoorUnit.Shape.Pin.Y)
                    shapeWire.Vertexes.Add(sdoPoint)
                    sdoPoint = New SdoPoint(sdoPoint.X, outdoorUnit.Shape.Pin.Y - 40)
                    shapeWire.Vertexes.Add(sdoPoint)
                    sdoPoint = New SdoPoint(If(iStartY = 1, BorderRect.X2, BorderRect.X1), sdoPoint.Y)
                    shapeWire.Vertexes.Add(sdoPoint)
                    sdoPoint = New SdoPoint(sdoPoint.X, If(iStartX = 0, nextTopY, nextY))
                    shapeWire.Vertexes.Add(sdoPoint)
                    shapeWire.Refresh()

                    ' The sweep continues from where the lead-in ends, so the first branch wire
                    ' starts on the border edge at the first row's Y.
                    inStartX = sdoPoint.X
                    baseUnitY = sdoPoint.Y
                End If

                ' Each pass either wires one unit on the current row or moves to another row. A
                ' move always lands on a row that still holds units, because the next Y is taken
                ' only from remaining units off the current row. The loop ends once every
                ' collected unit has been removed.
                While indoorsEachYDict3.Count > 0

                    ' Despite its name, baseUnit3Y holds the best X found so far on the current
                    ' row. It is seeded with Double.MaxValue for a smallest-X search and with 0
                    ' for a largest-X search.
                    If iStartY = 0 Then
                        baseUnit3Y = Double.MaxValue
                    Else
                        baseUnit3Y = 0.0R
                    End If
                    indoorUnitD = Nothing
                    nextY = 0.0R
                    nextTopY = Double.MaxValue
                    ' Units on the current row compete for indoorUnitD by X, and all other
                    ' remaining units only feed the candidate next row. Row membership uses exact
                    ' equality of pin Y, so units whose Y differs by any amount count as different
                    ' rows.
                    For Each indoorUnit As IndoorUnit In indoorsEachYDict3.Values
                        If indoorUnit.Shape.Pin.Y = baseUnitY Then
                            If iStartY = 0 Then
                                If indoorUnit.Shape.Pin.X < baseUnit3Y Then
                                    baseUnit3Y = indoorUnit.Shape.Pin.X
                                    indoorUnitD = indoorUnit
                                End If
                            Else
                                If indoorUnit.Shape.Pin.X > baseUnit3Y Then
                                    baseUnit3Y = indoorUnit.Shape.Pin.X
                                    indoorUnitD = indoorUnit
                                End If
                            End If
                        Else
                            If iStartX = 0 Then
                                If indoorUnit.Shape.Pin.Y < nextTopY Then
                                    nextTopY = indoorUnit.Shape.Pin.Y
                                End If
                            Else
                                If indoorUnit.Shape.Pin.Y > nextY Then
                                    nextY = indoorUnit.Shape.Pin.Y
                                End If
                            End If
                        End If
                    Next

                    ' This is the branch wire to the chosen unit. Example with iStartY 0, inStartX
                    ' 210, row Y 300 and a unit at X 260: the vertices are (210, 300), (210, 260),
                    ' (250, 260), (250, 300), and the next wire starts at X 270 on the unit's far
                    ' side.
                    If Not indoorUnitD Is Nothing Then
                        powerWire = Me._powerWires.Add
                        powerWire.Type = If(PowerSupplyWiringType = PowerSupplyWiringTypeKeys.電源配線3線式, PowerWireTypeKeys.三相, PowerWireTypeKeys.単相)
                        shapeWire = Me._sdoPage.Shapes.AddRightAnglePolylineShape(4)
                        shapeWire.Tag = powerWire
                        powerWire.Shape = shapeWire

                        Me._root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shapeWire, Talvato.SpgGlobalModule.InputModeTypes.電源配線, powerWire.Type)

                        sdoPoint = New SdoPoint(inStartX, baseUnitY)
                        shapeWire.Vertexes.Add(sdoPoint)
                        sdoPoint = New SdoPoint(inStartX, sdoPoint.Y - 40.0R)
                        shapeWire.Vertexes.Add(sdoPoint)
                        sdoPoint = New SdoPoint(indoorUnitD.Shape.Pin.X + If(iStartY = 0, -10, 10), sdoPoint.Y)
                        shapeWire.Vertexes.Add(sdoPoint)
                        sdoPoint = New SdoPoint(sdoPoint.X, indoorUnitD.Shape.Pin.Y)
                        shapeWire.Vertexes.Add(sdoPoint)
                        shapeWire.Refresh()

                        inStartX = indoorUnitD.Shape.Pin.X + If(iStartY = 0, 10, -10)
                        ' Removing the unit is what lets the row empty out and the loop finish.
                        indoorsEachYDict3.Remove(indoorUnitD.Key)
                    Else
                        ' The row is exhausted. A wire rises 40 from the current start, runs to
                        ' the border edge ahead in the sweep direction (X2 when moving toward
                        ' larger X), then follows the border to the next row.
                        powerWire = Me._powerWires.Add
                        powerWire.Type = If(PowerSupplyWiringType = PowerSupplyWiringTypeKeys.電源配線3線式, PowerWireTypeKeys.三相, PowerWireTypeKeys.単相)
                        shapeWire = Me._sdoPage.Shapes.AddRightAnglePolylineShape(4)
                        shapeWire.Tag = powerWire
                        powerWire.Shape = shapeWire

                        Me._root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shapeWire, Talvato.SpgGlobalModule.InputModeTypes.電源配線, powerWire.Type)

                        sdoPoint = New SdoPoint(inStartX, baseUnitY)
                        shapeWire.Vertexes.Add(sdoPoint)
                        sdoPoint = New SdoPoint(inStartX, baseUnitY - 40.0R)
                        shapeWire.Vertexes.Add(sdoPoint)
                        If iStartY = 0 Then
                            inStartX = _borderRect.X2
                        Else
                            inStartX = _borderRect.X1
                        End If
                        sdoPoint = New SdoPoint(inStartX, sdoPoint.Y)
                        shapeWire.Vertexes.Add(sdoPoint)
                        sdoPoint = New SdoPoint(inStartX, If(iStartX = 0, nextTopY, nextY))
                        shapeWire.Vertexes.Add(sdoPoint)
                        shapeWire.Refresh()

                        ' Flipping iStartY makes the route serpentine: toward larger X on one row
                        ' and back toward smaller X on the next. inStartX stays at the border
                        ' edge, so the next row's first wire starts there.
                        iStartY = If(iStartY = 0, 1, 0)
                        baseUnitY = If(iStartX = 0, nextTopY, nextY)
                    End If
                End While
            Else
                '室外機移動
                For Each outdoorUnit As OutdoorUnit In _outdoorUnits

                    ' Each outdoor unit gets one wire: 単相 when its master key is 単相, 三相 for any
                    ' other key. Example: pin (100, 400) gives vertices (100, 400), (100, 340),
                    ' (150, 340), and the unit's switch sits at the last of these.
                    powerWire = Me._powerWires.Add
                    If outdoorUnit.Master.PowerSupplyKey = PowerWireTypeKeys.単相 Then
                        powerWire.Type = PowerWireTypeKeys.単相
                    Else
                        powerWire.Type = PowerWireTypeKeys.三相
                    End If
                    shapeWire = Me._sdoPage.Shapes.AddRightAnglePolylineShape(4)
                    shapeWire.Tag = powerWire
                    powerWire.Shape = shapeWire

                    Me._root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shapeWire, Talvato.SpgGlobalModule.InputModeTypes.電源配線, powerWire.Type)

                    shapeWire.Vertexes.Add(outdoorUnit.Shape.Pin)
                    sdoPoint = New SdoPoint(outdoorUnit.Shape.Pin.X, outdoorUnit.Shape.Pin.Y - 60.0R)
                    shapeWire.Vertexes.Add(sdoPoint)
                    sdoPoint = New SdoPoint(outdoorUnit.Shape.Pin.X + 50.0R, sdoPoint.Y)
                    shapeWire.Vertexes.Add(sdoPoint)
                    shapeWire.Refresh()

                    '遮断器描画
                    powerSwitch = Me._powerSwitches.Add
                    shapePowerSwitch = Me._root.MainWindow.SdoWrapper.SpgAddSdoImageShape(Me._sdoPage.Shapes, _
                                                                                           sdoPoint, _
                                                                                           New SdoSize(20.0R, 20.0R), _
                                                                                           Me._root.ImageManager.GetImage("power_switch"), _
                                                                                           ObjectTypeKeys.電源開閉器, _
                                                                                           ReservedLayerKeys.PowerSupplyWiring, _
                                                                                           "")
                    shapePowerSwitch.Tag = powerSwitch
                    powerSwitch.Shape = shapePowerSwitch
                    shapePowerSwitch.SizeLocked = True
                    shapePowerSwitch.Refresh()

                Next

                '蓄熱槽移動
                For Each iceThermalStorageUnit As IceThermalStorageUnit In _iceThermalStorageUnits

                    powerWire = Me._powerWires.Add
                    If iceThermalStorageUnit.Master.PowerSupplyKey = PowerWireTypeKeys.単相 Then
                        powerWire.Type = PowerWireTypeKeys.単相
                    Else
                        powerWire.Type = PowerWireTypeKeys.三相
                    End If
                    shapeWire = Me._sdoPage.Shapes.AddRightAnglePolylineShape(4)
                    shapeWire.Tag = powerWire
                    powerWire.Shape = shapeWire

                    Me._root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shapeWire, Talvato.SpgGlobalModule.InputModeTypes.電源配線, powerWire.Type)

                    shapeWire.Vertexes.Add(iceThermalStorageUnit.Shape.Pin)
                    ' Ice thermal storage units get the same shape, except that a 単相 wire rises 40
                    ' instead of 60. The two types therefore end at different Y values.
                    sdoPoint = New SdoPoint(iceThermalStorageUnit.Shape.Pin.X, _
                                            iceThermalStorageUnit.Shape.Pin.Y - If((powerWire.Type = PowerWireTypeKeys.単相), 40.0R, 60.0R))
                    shapeWire.Vertexes.Add(sdoPoint)
                    sdoPoint = New SdoPoint(iceThermalStorageUnit.Shape.Pin.X + 50.0R, sdoPoint.Y)
                    shapeWire.Vertexes.Add(sdoPoint)
                    shapeWire.Refresh()

                    '遮断器描画
                    powerSwitch = Me._powerSwitches.Add
                    shapePowerSwitch = Me._root.MainWindow.SdoWrapper.SpgAddSdoImageShape(Me._sdoPage.Shapes, _
                                                                                           sdoPoint, _
                                                                                           New SdoSize(20.0R, 20.0R), _
                                                                                           Me._root.ImageManager.GetImage("power_switch"), _
                                                                                           ObjectTypeKeys.電源開閉器, _
                                                                                           ReservedLayerKeys.PowerSupplyWiring, _
                                                                                           "")
                    shapePowerSwitch.Tag = powerSwitch
                    powerSwitch.Shape = shapePowerSwitch
                    shapePowerSwitch.SizeLocked = True
                    shapePowerSwitch.Refresh()
                Next

                ' These are two independent sweeps: iType 0 wires the single-phase indoor units
                ' and iType 1 the three-phase ones. Each gets its own switch when units exist.
                ' Units with any other key are in neither sweep.
                For iType As Integer = 0 To 1
                    Dim baseY, nextY, inStartX As Double
                    Dim nextY2 As Integer

                    baseY = 0.0R
                    nextY = 0.0R
                    inStartX = Double.MaxValue
                    nextY2 = 0

                    ' The collected units give nextY, the largest pin Y, which becomes the first
                    ' row of the sweep.
                    indoorsEachYDict3 = New SortedList(Of Integer, IndoorUnit)
                    For Each indoorUnit As IndoorUnit In _indoorUnits
                        If (iType = 0 And indoorUnit.Master.PowerSupplyKey = PowerWireTypeKeys.単相) Or (iType = 1 And indoorUnit.Master.PowerSupplyKey = PowerWireTypeKeys.三相) Then
                            indoorsEachYDict3.Add(indoorUnit.Key, indoorUnit)
                            If indoorUnit.Shape.Pin.Y > nextY Then
                                nextY = indoorUnit.Shape.Pin.Y
                            End If
                            If indoorUnit.Shape.Pin.Y < inStartX Then
                                inStartX = indoorUnit.Shape.Pin.Y
                            End If
                        End If
                    Next

                    If indoorsEachYDict3.Count > 0 Then

                        ' The switch sits 50 inside the X1 border edge, at 40 (single-phase) or 80
                        ' (three-phase) toward smaller Y from the first row. Example: X1 = 0 and a
                        ' first row at Y 500 give (50, 460) for single-phase and (50, 420) for
                        ' three-phase.
                        sdoPoint = New SdoPoint(_borderRect.X1 + 50.0R, _
                                                nextY - If(iType = 0, 40.0R, 80.0R))
                        powerSwitch = Me._powerSwitches.Add
                        shapePowerSwitch = Me._root.MainWindow.SdoWrapper.SpgAddSdoImageShape(Me._sdoPage.Shapes, _
                                                                                               sdoPoint, _
                                                                                               New SdoSize(20.0R, 20.0R), _
                                                                                               Me._root.ImageManager.GetImage("power_switch"), _
                                                                                               ObjectTypeKeys.電源開閉器, _
                                                                                               ReservedLayerKeys.PowerSupplyWiring, _
                                                                                               "")
                        shapePowerSwitch.Tag = powerSwitch
                        powerSwitch.Shape = shapePowerSwitch
                        shapePowerSwitch.SizeLocked = True
                        shapePowerSwitch.Refresh()
                    End If

                    Dim baseUnit3Y As Double = 0.0R
                    Dim indoorUnitD As IndoorUnit = Nothing
                    Dim nextY3 As Double = 0.0R
                    Dim outStartX As Double = 0.0R
                    Dim connectFirst As Boolean = True

                    baseY = nextY
                    ' The first wire leaves from the switch's X. shapePowerSwitch is the switch
                    ' created last, which is this sweep's switch whenever units were collected.
                    ' When none were collected, the While loop below does not run.
                    outStartX = shapePowerSwitch.Pin.X

                    While indoorsEachYDict3.Count > 0

                        ' nextY2 is the horizontal direction flag for this sweep: 0 takes the
                        ' smallest X first and 1 the largest X first.
                        If nextY2 = 0 Then
                            baseUnit3Y = Double.MaxValue
                        Else
                            baseUnit3Y = 0.0R
                        End If
                        indoorUnitD = Nothing
                        nextY3 = 0.0R
                        For Each indoorUnit As IndoorUnit In indoorsEachYDict3.Values
                            If indoorUnit.Shape.Pin.Y = baseY Then
                                If nextY2 = 0 Then
                                    If indoorUnit.Shape.Pin.X < baseUnit3Y Then
                                        baseUnit3Y = indoorUnit.Shape.Pin.X
                                        indoorUnitD = indoorUnit
                                    End If
                                Else
                                    If indoorUnit.Shape.Pin.X > baseUnit3Y Then
                                        baseUnit3Y = indoorUnit.Shape.Pin.X
                                        indoorUnitD = indoorUnit
                                    End If
                                End If
                            Else
                                ' nextY3 takes the largest Y among remaining units off the current
                                ' row. Rows with larger Y have already been emptied, so rows are
                                ' visited in descending Y; for example, rows 500, 300 and 100 are
                                ' taken in that order.
                                If indoorUnit.Shape.Pin.Y > nextY3 Then
                                    nextY3 = indoorUnit.Shape.Pin.Y
                                End If
                            End If
                        Next

                        If Not indoorUnitD Is Nothing Then
                            powerWire = Me._powerWires.Add
                            powerWire.Type = If(iType = 0, PowerWireTypeKeys.単相, PowerWireTypeKeys.三相)
                            shapeWire = Me._sdoPage.Shapes.AddRightAnglePolylineShape(4)
                            shapeWire.Tag = powerWire
                            powerWire.Shape = shapeWire

                            Me._root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shapeWire, Talvato.SpgGlobalModule.InputModeTypes.電源配線, powerWire.Type)

                            ' Chained routing applies only to single-phase units, and only when
                            ' IsBuildingMulti returns False for the division. Three-phase units,
                            ' and single-phase ones otherwise, use the track routing in the Else
                            ' part.
                            If iType = 0 AndAlso IsBuildingMulti(OutdoorUnitDivision) = False Then
                                ' The first wire starts at the switch pin itself. The switch
                                ' already lies 40 toward smaller Y from the first row, so this
                                ' wire needs no rising segment and goes straight across and then
                                ' to the unit. Later wires start on the row and rise 40 first.
                                If connectFirst Then
                                    sdoPoint = New SdoPoint(outStartX, shapePowerSwitch.Pin.Y)
                                Else
                                    sdoPoint = New SdoPoint(outStartX, baseY)
                                End If
                                shapeWire.Vertexes.Add(sdoPoint)

                                If connectFirst = False Then
                                    sdoPoint = New SdoPoint(outStartX, sdoPoint.Y - 40.0R)
                                    shapeWire.Vertexes.Add(sdoPoint)
                                End If

                                sdoPoint = New SdoPoint(indoorUnitD.Shape.Pin.X + If(nextY2 = 0, -10, 10), sdoPoint.Y)
                                shapeWire.Vertexes.Add(sdoPoint)
                                sdoPoint = New SdoPoint(sdoPoint.X, indoorUnitD.Shape.Pin.Y)
                                shapeWire.Vertexes.Add(sdoPoint)

                                shapeWire.Refresh()

                                ' Example with nextY2 0: for a unit at X 300 the wire ends at X
                                ' 290, and the next wire starts at X 310 on the unit's far side.
                                outStartX = indoorUnitD.Shape.Pin.X + If(nextY2 = 0, 10, -10)
                            Else
                                ' In track routing, the wire runs along a horizontal track offset
                                ' 40 (single-phase) or 80 (three-phase) toward smaller Y from the
                                ' row. It goes from outStartX to directly above the unit.
                                If iType = 0 Then
                                    sdoPoint = New SdoPoint(outStartX, baseY - 40.0R)
                                Else
                                    sdoPoint = New SdoPoint(outStartX, baseY - 80.0R)
                                End If
                                shapeWire.Vertexes.Add(sdoPoint)

                                sdoPoint = New SdoPoint(indoorUnitD.Shape.Pin.X, sdoPoint.Y)
                                shapeWire.Vertexes.Add(sdoPoint)

                                ' The count still includes this unit, so more than 1 means another
                                ' unit of this type remains. Then the track wire ends above the
                                ' unit and a separate short wire joins the unit pin to the track.
                                ' The last unit instead gets that drop appended to the track wire
                                ' itself. Example: a single-phase pin at (300, 500) gives a drop
                                ' wire from (300, 500) to (300, 460).
                                If indoorsEachYDict3.Count > 1 Then
                                    shapeWire.Refresh()

                                    powerWire = Me._powerWires.Add
                                    powerWire.Type = If(iType = 0, PowerWireTypeKeys.単相, PowerWireTypeKeys.三相)
                                    shapeWire = Me._sdoPage.Shapes.AddRightAnglePolylineShape(4)
                                    shapeWire.Tag = powerWire
                                    powerWire.Shape = shapeWire

                                    Me._root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shapeWire, Talvato.SpgGlobalModule.InputModeTypes.電源配線, powerWire.Type)

                                    sdoPoint = New SdoPoint(indoorUnitD.Shape.Pin.X, indoorUnitD.Shape.Pin.Y)
                                    shapeWire.Vertexes.Add(sdoPoint)
                                    If iType = 0 Then
                                        sdoPoint = New SdoPoint(sdoPoint.X, sdoPoint.Y - 40.0R)
                                    Else
                                        sdoPoint = New SdoPoint(sdoPoint.X, sdoPoint.Y - 80.0R)
                                    End If
                                    shapeWire.Vertexes.Add(sdoPoint)
                                Else
                                    sdoPoint = New SdoPoint(indoorUnitD.Shape.Pin.X, indoorUnitD.Shape.Pin.Y)
                                    shapeWire.Vertexes.Add(sdoPoint)
                                End If

                                shapeWire.Refresh()

                                ' The next track segment continues from directly above this unit,
                                ' not from beside it as in chained routing.
                                outStartX = indoorUnitD.Shape.Pin.X
                            End If

                            ' Removal happens for both routing styles. connectFirst turns off, so
                            ' every later chained wire, including those after a row change, starts
                            ' on its row and rises 40.
                            indoorsEachYDict3.Remove(indoorUnitD.Key)
                            connectFirst = False
                        Else
                            ' The row is exhausted under chained routing. The wire rises 40 from
                            ' the current start, runs to the border edge ahead (X2 when moving
                            ' toward larger X), then follows the border to the next row's pin Y,
                            ' where the next wire picks up.
                            If iType = 0 AndAlso IsBuildingMulti(OutdoorUnitDivision) = False Then
                                powerWire = Me._powerWires.Add
                                powerWire.Type = If(iType = 0, PowerWireTypeKeys.単相, PowerWireTypeKeys.三相)
                                shapeWire = Me._sdoPage.Shapes.AddRightAnglePolylineShape(4)
                                shapeWire.Tag = powerWire
                                powerWire.Shape = shapeWire

                                Me._root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shapeWire, Talvato.SpgGlobalModule.InputModeTypes.電源配線, powerWire.Type)

                                sdoPoint = New SdoPoint(outStartX, baseY)
                                shapeWire.Vertexes.Add(sdoPoint)
                                sdoPoint = New SdoPoint(outStartX, baseY - 40.0R)
                                shapeWire.Vertexes.Add(sdoPoint)
                                If nextY2 = 0 Then
                                    outStartX = _borderRect.X2
                                Else
                                    outStartX = _borderRect.X1
                                End If
                                sdoPoint = New SdoPoint(outStartX, sdoPoint.Y)
                                shapeWire.Vertexes.Add(sdoPoint)
                                sdoPoint = New SdoPoint(outStartX, nextY3)
                                shapeWire.Vertexes.Add(sdoPoint)

                                shapeWire.Refresh()
                            Else
                                ' The row is exhausted under track routing, so the track runs to
                                ' the border edge and then along it to the next row's track. The
                                ' three-phase track turns 10 inside the border, so its segment
                                ' along the border runs at a different X from the single-phase
                                ' one.
                                powerWire = Me._powerWires.Add
                                powerWire.Type = If(iType = 0, PowerWireTypeKeys.単相, PowerWireTypeKeys.三相)
                                shapeWire = Me._sdoPage.Shapes.AddRightAnglePolylineShape(4)
                                shapeWire.Tag = powerWire
                                powerWire.Shape = shapeWire

                                Me._root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(shapeWire, Talvato.SpgGlobalModule.InputModeTypes.電源配線, powerWire.Type)

                                If iType = 0 Then
                                    sdoPoint = New SdoPoint(outStartX, baseY - 40.0R)
                                Else
                                    sdoPoint = New SdoPoint(outStartX, baseY - 80.0R)
                                End If
                                shapeWire.Vertexes.Add(sdoPoint)
                                If nextY2 = 0 Then
                                    If iType = 0 Then
                                        outStartX = _borderRect.X2
                                    Else
                                        outStartX = _borderRect.X2 - 10.0R
                                    End If
                                Else
                                    If iType = 0 Then
                                        outStartX = _borderRect.X1
                                    Else
                                        outStartX = _borderRect.X1 + 10.0R
                                    End If
                                End If
                                sdoPoint = New SdoPoint(outStartX, sdoPoint.Y)
                                shapeWire.Vertexes.Add(sdoPoint)
                                If iType = 0 Then
                                    ' Example: X2 = 800, three-phase, moving from row 500 to row
                                    ' 300 gives vertices (outStartX, 420), (790, 420), (790, 220).
                                    sdoPoint = New SdoPoint(outStartX, nextY3 - 40.0R)
                                Else
                                    sdoPoint = New SdoPoint(outStartX, nextY3 - 80.0R)
                                End If
                                shapeWire.Vertexes.Add(sdoPoint)

                                shapeWire.Refresh()
                            End If

                            ' Flipping the direction and making the next row current gives the
                            ' same serpentine order as the special branch.
                            nextY2 = If(nextY2 = 0, 1, 0)
                            baseY = nextY3
                        End If
                    End While
                Next
            End If

            '電源配線用のデコレーションを描画
            RefreshControlWiringDecoration()
        End Sub

    End Class
End Namespace
