Imports Talvato
Imports Belsara.DrawingObjects

Namespace DocumentObjects

    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region " 配管の自動接続"

        ''' <summary>
        ''' 配管間の自動接続を行う。
        ''' </summary>
        ''' <remarks>配管間のの自動接続はこのメソッドに集約されている</remarks>
        Public Sub RefreshConnections()

            ' Rebuilds all In/Out links between tubes and the units, branches, header joints,
            ' valves and reducers from shape positions alone. It then picks the main tube and, for
            ' 3-way divisions, the tube types. While _afterEditEventCancel is set nothing is
            ' touched, and the links from the previous run stay as they are.
            If _afterEditEventCancel Then Exit Sub

            ' Every shape search in this method goes through this wrapper on _sdoPage. A found
            ' shape is mapped back to its document object through its Tag.
            Dim sdoWrapper As SPGDSSdoWrapper = _root.MainWindow.SdoWrapper
            ' Searches at unit pins use this variable. Other searches name
            ' ReservedLayerKeys.RefrigerantTubing directly, which is the same key.
            Dim layerKey As ReservedLayerKeys = ReservedLayerKeys.RefrigerantTubing '"冷媒配管"

            ' mainTube holds the candidate on the generic path and is copied into _mainTube only
            ' inside the no-triple-branch block. The centre path never writes _mainTube, and the
            ' indoor path writes it directly.
            Dim mainTube As Tube '主配管
            mainTube = Nothing
            ' These flags are set only by the GroupKey selection below. Centre is checked before
            ' indoor. Ground only changes the generic path: indoor units are linked at branch
            ' outlets and triple branches are skipped.
            Dim setCenterMainTube As Boolean = False 'センター主配管を設定
            Dim setIndoorMainTube As Boolean = False '屋内主配管を設定
            Dim setGroundMainTube As Boolean = False '上下（床置）主配管を設定

            '配管の先端座標の一覧
            Dim t As New SdoPointAndCountArray

            ' With no outdoor units the method leaves before clearing, so all previous links
            ' survive.
            If _outdoorUnits.Count = 0 Then Exit Sub

            '自動接続はレイヤーを強制的にONにする
            Dim bSpPointLayer As Boolean = _sdoPage.Layers(1).Visible
            ' The old visibility is kept in the b flags and put back by the last three lines of
            ' the method.
            _sdoPage.Layers(1).Visible = True
            ' Each layer's previous state is saved just before the layer is switched on. Both the
            ' exit for a missing division and the end of the method put all three back.
            Dim bUnitLayer As Boolean = _sdoPage.Layers(13).Visible
            _sdoPage.Layers(13).Visible = True
            Dim bAccessoryLayer As Boolean = _sdoPage.Layers(11).Visible
            _sdoPage.Layers(11).Visible = True

            '接続情報のクリア
            For Each outdoorUnitItem As OutdoorUnit In _outdoorUnits
                With outdoorUnitItem

                    ' Every link set is emptied first, and all links below are rebuilt from
                    ' geometry, so nothing from a previous run is kept.
                    .InItems.Clear()
                    .OutItems.Clear()
                    ' ReducerConnected is set again only on the generic path, when the division
                    ' has AutoCreationReducer.
                    .ReducerConnected = False

                End With
            Next

            For Each indoorUnitItem As IndoorUnit In _indoorUnits
                With indoorUnitItem

                    ' Because InItems is emptied here, the InItems.Count = 0 tests in the PAC_UX4
                    ' case below always hold, and only the function point count decides.
                    .InItems.Clear()
                    .OutItems.Clear()

                End With
            Next

            ' Ice storage units are cleared here, and cleared again in the ice storage step. That
            ' step runs only when a main tube is found on the generic path without triple
            ' branches.
            For Each iceThermalStorageUnitItem As IceThermalStorageUnit In _iceThermalStorageUnits
                With iceThermalStorageUnitItem

                    .InItems.Clear()
                    .OutItems.Clear()

                End With
            Next
            For Each tubeItem As Tube In _tubes
                With tubeItem

                    ' Every tube starts as a plain 2-way, non-main tube. The main, 3-way and
                    ' connection flags are set again further down.
                    .IsMainTube = False
                    .IsConnectIceThermalStorageUnit = False
                    .IsConnectOutdoorUnit = False
                    .InItems.Clear()
                    .OutItems.Clear()
                    .Shape.LineColor = SpgDrawingConfig.RefrigerantTube_2way
                    .Type = TubeTypes._2Way
                    If Not .Shape Is Nothing Then
                        ' Searches map a found shape back to its object through Tag, so every
                        ' TypeOf test on a Tag below relies on this.
                        .Shape.Tag = tubeItem
                    End If

                End With
            Next
            ' A branch's IsConnectOutdoorUnit flag is set again only in three places: the outdoor
            ' joins of the generic path, the outdoor tubes of the indoor path, and the
            ' single-outdoor main tube step.
            For Each branchItem As Branch In _branches
                With branchItem

                    .InItems.Clear()
                    .OutItems.Clear()
                    .IsConnectOutdoorUnit = False

                End With
            Next

            ' Header joints are cleared again in the header pass. On paths that skip that pass
            ' they stay empty.
            For Each headerJointItem As HeaderJoint In _headerJoints
                With headerJointItem

                    .InItems.Clear()
                    .OutItems.Clear()

                End With
            Next

            ' Solenoid valves are linked only when a walk passes them: upstream from a header
            ' inlet, from an indoor unit, or from a branch on the indoor side.
            For Each solenoidValveItem As SolenoidValve In _solenoidValves
                With solenoidValveItem

                    .InItems.Clear()
                    .OutItems.Clear()

                End With
            Next

            For Each compoundSolenoidValveItem As CompoundSolenoidValve In _compoundSolenoidValves
                With compoundSolenoidValveItem

                    .InItems.Clear()
                    .OutItems.Clear()
                    ' Out3WayTube is only reassigned in the compound valve pass near the end,
                    ' which runs only when a main tube exists.
                    .Out3WayTube = Nothing

                End With
            Next

            ' Reducers are relinked by the outdoor joins, the indoor path and the indoor-side
            ' walks. Several indoor units can reach the same reducer, and the Contains guards in
            ' some of those walks keep links from being added twice.
            For Each reducerItem As Reducer In _reducers
                With reducerItem

                    .InItems.Clear()
                    .OutItems.Clear()

                End With
            Next

            ' Leaving here keeps the links just cleared empty.
            If OutdoorUnitDivision Is Nothing Then
                ' This exit restores the three layers itself, because it skips the restore at the
                ' end.
                _sdoPage.Layers(1).Visible = bSpPointLayer
                _sdoPage.Layers(13).Visible = bUnitLayer
                _sdoPage.Layers(11).Visible = bAccessoryLayer
                Exit Sub
            End If

            ' This stays True unless the method reaches the reset near the end, so an exception
            ' thrown while linking leaves the tubing marked as in error.
            _tubingError = True

            ' GroupKey sets at most one layout flag. A group not listed here, or a listed group
            ' whose unit count or size matches no case, runs the generic path.
            Select Case GroupKey
                Case OutdoorUnitGroupKeys.GHP_M1ダクト32_40馬力, OutdoorUnitGroupKeys.GHP_M1ダクト40馬力, OutdoorUnitGroupKeys.GHP_マルチ_リニューアル32HP
                    ' These groups take the centre layout whatever the number of outdoor units.
                    setCenterMainTube = True
                Case OutdoorUnitGroupKeys.GHP_M1_Wマルチ60馬力, OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル60HP
                    ' These groups take the ground layout only with exactly four outdoor units.
                    ' Other counts use the generic path without it.
                    If _outdoorUnits.Count = 4 Then
                        setGroundMainTube = True
                    End If
                Case OutdoorUnitGroupKeys.GHP_T1大容量, OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量, _
                        OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量ダクト_リニューアル, OutdoorUnitGroupKeys.GHP_T2大容量, OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル, OutdoorUnitGroupKeys.GHP_U1大容量, OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル
                    ' With 3 units no flag is set, and the generic path runs unchanged.
                    Select Case OutdoorUnits.Count
                        Case Is = 4
                            setGroundMainTube = True
                        Case 3

                        ' Two outdoor units in these groups take the centre layout, so each is
                        ' linked straight to the indoor unit at the far end of its tube.
                        Case Is = 2
                            setCenterMainTube = True
                    End Select
                Case OutdoorUnitGroupKeys.PAC_UX4_設備用, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル
                    ' If SetOutdoorUnit is Nothing or its UnitSize is none of the listed values,
                    ' no flag is set and the generic path is used.
                    Dim iUnitsize As Integer
                    If Not SetOutdoorUnit Is Nothing Then
                        ' Only the UnitSize of SetOutdoorUnit is checked, not the size of each
                        ' outdoor unit.
                        iUnitsize = SetOutdoorUnit.UnitSize
                        Select Case iUnitsize
                            ' These three sizes move the points by 20 and take the indoor layout.
                            ' Size 1600 below moves them by 10 and takes the ground layout.
                            Case 850, 1120, 1400
                                If _indoorUnits.Count > 0 Then
                                    For Each indoorUnitItem As IndoorUnit In _indoorUnits
                                        ' An indoor unit drawn with a single function point is
                                        ' given two, placed horizontally on either side of its
                                        ' pin, so that one tube can be found at each. For a pin at
                                        ' (300, 200) the points become (280, 200) and (320, 200).
                                        If indoorUnitItem.InItems.Count = 0 AndAlso indoorUnitItem.Shape.FunctionPoints.Count = 1 Then
                                            indoorUnitItem.Shape.FunctionPoints.Clear()
                                            indoorUnitItem.Shape.FunctionPoints.Add(0, indoorUnitItem.Shape.Pin.X - 20, indoorUnitItem.Shape.Pin.Y, 0, False, "")
                                            indoorUnitItem.Shape.FunctionPoints.Add(0, indoorUnitItem.Shape.Pin.X + 20, indoorUnitItem.Shape.Pin.Y, 0, False, "")
                                            indoorUnitItem.Shape.Refresh()
                                        End If
                                    Next
                                End If
                                ' The flag is set even when no indoor unit needed new points. The
                                ' indoor path still does nothing unless there is exactly one
                                ' indoor unit.
                                setIndoorMainTube = True
                            Case 1600
                                If _indoorUnits.Count > 0 Then
                                    For Each indoorUnitItem As IndoorUnit In _indoorUnits
                                        If indoorUnitItem.InItems.Count = 0 AndAlso indoorUnitItem.Shape.FunctionPoints.Count = 1 Then
                                            indoorUnitItem.Shape.FunctionPoints.Clear()
                                            ' Size 1600 uses an offset of 10 instead of 20, so a
                                            ' pin at (300, 200) gives (290, 200) and (310, 200).
                                            ' It takes the ground layout instead of the indoor
                                            ' one.
                                            indoorUnitItem.Shape.FunctionPoints.Add(0, indoorUnitItem.Shape.Pin.X - 10, indoorUnitItem.Shape.Pin.Y, 0, False, "")
                                            indoorUnitItem.Shape.FunctionPoints.Add(0, indoorUnitItem.Shape.Pin.X + 10, indoorUnitItem.Shape.Pin.Y, 0, False, "")
                                            indoorUnitItem.Shape.Refresh()
                                        End If
                                    Next
                                End If
                                ' With size 1600, branches are joined as on the generic path, but
                                ' indoor units are linked at branch outlets instead of by the
                                ' indoor pass.
                                setGroundMainTube = True
                        End Select
                    End If

            End Select

            ' Centre layout: each outdoor unit's tube is linked straight to the indoor unit at its
            ' other end. No branches or reducers are followed here.
            If setCenterMainTube Then

                '各室外機の繋がっている配管チューブをInItemsに追加して、
                '配管チューブのOutItemsに各室外機を追加する
                For Each outdoorUnitItem As OutdoorUnit In _outdoorUnits
                    Dim outdoorUnitShape As SdoShape

                    ' The tube is found as a polyline on the refrigerant layer at the unit's pin,
                    ' so the tube must end exactly there.
                    outdoorUnitShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, outdoorUnitItem.Shape.Pin, layerKey, SdoShapeTypes.直角ポリライン, Nothing)

                    ' A unit whose pin has no tube, or whose found shape is not tagged as a tube,
                    ' gets no links.
                    If Not outdoorUnitShape Is Nothing AndAlso TypeOf outdoorUnitShape.Tag Is Tube Then

                        Dim tubeItem As Tube = outdoorUnitShape.Tag
                        ' The one tube found at the pin becomes the unit's output, with the unit
                        ' as its input. It is flagged as on the outdoor side.
                        outdoorUnitItem.OutItems.Add(tubeItem)
                        tubeItem.InItems.Add(outdoorUnitItem)
                        tubeItem.IsConnectOutdoorUnit = True

                        Dim tmpPoint As SdoPoint
                        ' Far end of the tube: vertex 0, unless vertex 0 is the pin, in which case
                        ' the last vertex. The same rule picks the far end everywhere below.
                        tmpPoint = outdoorUnitShape.Vertexes.Item(0)
                        If tmpPoint.Identical(outdoorUnitItem.Shape.Pin) Then
                            tmpPoint = outdoorUnitShape.Vertexes.Item(outdoorUnitShape.Vertexes.Count - 1)
                        End If

                        Dim unitShape As SdoShape
                        ' The far end is searched on the unit layer, and only an indoor unit there
                        ' is linked. A tube ending at a branch or a valve is left without an
                        ' output on this path.
                        unitShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, tmpPoint, ReservedLayerKeys.Unit, SdoShapeTypes.イメージ, Nothing)
                        If Not unitShape Is Nothing AndAlso TypeOf unitShape.Tag Is IndoorUnit Then
                            Dim indoorUnitItem As IndoorUnit = unitShape.Tag
                            ' Contains keeps the same tube from being listed twice on the indoor
                            ' unit.
                            If Not indoorUnitItem.InItems.Contains(tubeItem) Then indoorUnitItem.InItems.Add(tubeItem)
                            tubeItem.OutItems.Add(indoorUnitItem)
                        End If

                    End If

                Next outdoorUnitItem

            ElseIf setIndoorMainTube Then

                ' The indoor layout is handled only for exactly one indoor unit. With any other
                ' count only the cleared state is left on this path.
                If IndoorUnits.Count = 1 Then
                    ' The single indoor unit. It may have had its one function point split into
                    ' two above.
                    Dim indoorUnitItem As IndoorUnit
                    indoorUnitItem = _indoorUnits.ItemAt(0)

                    Dim tempbranch As Branch
                    tempbranch = Nothing

                    ' Each function point of the single indoor unit is matched to the tube ending
                    ' there.
                    For Each f As SdoFunctionPoint In indoorUnitItem.Shape.FunctionPoints.Item
                        Dim tubeShape As SdoShape
                        Dim tubeItem As Tube
                        Dim p As SdoPoint

                        ' Each function point must be a tube end on the refrigerant layer. A point
                        ' without a tube is skipped.
                        tubeShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, f.Location, layerKey, SdoShapeTypes.直角ポリライン, Nothing)
                        If Not tubeShape Is Nothing AndAlso TypeOf tubeShape.Tag Is Tube Then
                            tubeItem = tubeShape.Tag
                            ' Tubes found here flow into the indoor unit, so the unit is their
                            ' output.
                            tubeItem.OutItems.Add(indoorUnitItem)
                            indoorUnitItem.InItems.Add(tubeItem)
                            p = tubeShape.Vertexes.Item(0)
                            If p.Identical(f.Location) Then p = tubeShape.Vertexes.Item(tubeShape.Vertexes.Count - 1)
                            ' The first branch found at a tube's far end is kept. Later tubes are
                            ' linked to that same branch without looking at their own far end.
                            If tempbranch Is Nothing Then
                                ' Branch pins are compared exactly with the far end. No shape
                                ' search is used here.
                                For Each branchItem As Branch In _branches
                                    If branchItem.Shape.Pin.Identical(p) Then
                                        tempbranch = branchItem
                                        Exit For
                                    End If
                                Next
                            End If
                            If Not tempbranch Is Nothing Then
                                tempbranch.OutItems.Add(tubeItem)
                                tubeItem.InItems.Add(tempbranch)
                            End If
                        End If
                    Next

                    ' From the branch feeding the indoor unit, find its incoming tube and walk
                    ' upstream to the next branch, passing one reducer if needed. The tube
                    ' entering that branch becomes the main tube.
                    If Not tempbranch Is Nothing Then

                        Dim targetTube As Tube = Nothing
                        Dim targetBranch As Branch = Nothing
                        ' Every tube is tested against the pin of the feeding branch. The loop
                        ' stops at the first tube whose far end is itself a branch.
                        For Each tubeItem As Tube In _tubes
                            ' A tube touching the branch pin that is not already one of its
                            ' outputs is taken as its input.
                            If tubeItem.Shape.Vertexes.Contains(tempbranch.Shape.Pin, True) Then
                                If Not tempbranch.OutItems.Contains(tubeItem) Then

                                    ' The tube found becomes the feeding branch's input and flows
                                    ' into it.
                                    tempbranch.InItems.Add(tubeItem)
                                    tubeItem.OutItems.Add(tempbranch)

                                    Dim tmpPoint As SdoPoint
                                    ' tmpPoint is the end of the tube away from the feeding
                                    ' branch, where the upstream branch or reducer is looked for.
                                    tmpPoint = tubeItem.Shape.Vertexes.Item(0)
                                    If tmpPoint.Identical(tempbranch.Shape.Pin) Then
                                        tmpPoint = tubeItem.Shape.Vertexes.Item(tubeItem.Shape.Vertexes.Count - 1)
                                    End If
                                    For Each branchItem As Branch In _branches
                                        If branchItem.Shape.Pin.Identical(tmpPoint) Then
                                            ' The upstream branch feeds this tube, so it is
                                            ' recorded as the tube's input.
                                            tubeItem.InItems.Add(branchItem)
                                            branchItem.OutItems.Add(tubeItem)
                                            targetBranch = branchItem
                                            Exit For
                                        End If
                                    Next
                                    ' When no branch lies at the far end, a reducer there is
                                    ' passed, and the search continues from the tube on the other
                                    ' side of that reducer.
                                    If targetBranch Is Nothing Then
                                        For Each reducerItem As Reducer In _reducers
                                            If reducerItem.Shape.Pin.Identical(tmpPoint) Then
                                                tubeItem.InItems.Add(reducerItem)
                                                reducerItem.OutItems.Add(tubeItem)
                                                ' The tube between the branch and a reducer is
                                                ' flagged main, as well as the tube found beyond the
                                                ' reducer.
                                                tubeItem.IsMainTube = True
                                                For Each tube2 As Tube In _tubes
                                                    ' tube2 is any other tube with a vertex on the
                                                    ' reducer pin. It feeds the reducer, and its far end
                                                    ' is checked for a branch.
                                                    If Not tube2 Is tubeItem AndAlso tube2.Shape.Vertexes.Contains(reducerItem.Shape.Pin, True) Then
                                                        reducerItem.InItems.Add(tube2)
                                                        tube2.OutItems.Add(reducerItem)
                                                        ' tmpPoint moves to tube2's far end, where a branch
                                                        ' ends the search and tube2 becomes the target.
                                                        tmpPoint = tube2.Shape.Vertexes.Item(0)
                                                        If tmpPoint.Identical(reducerItem.Shape.Pin) Then
                                                            tmpPoint = tube2.Shape.Vertexes.Item(tube2.Shape.Vertexes.Count - 1)
                                                        End If
                                                        For Each branchItem As Branch In _branches
                                                            If branchItem.Shape.Pin.Identical(tmpPoint) Then
                                                                tube2.InItems.Add(branchItem)
                                                                branchItem.OutItems.Add(tube2)
                                                                targetBranch = branchItem
                                                                targetTube = tube2
                                                                Exit For
                                                            End If
                                                        Next
                                                    End If
                                                    If Not targetBranch Is Nothing Then Exit For
                                                Next
                                            End If
                                            If Not targetBranch Is Nothing Then Exit For
                                        Next
                                    Else
                                        ' A branch directly at the far end ends the search, and
                                        ' this tube becomes the main tube.
                                        targetTube = tubeItem
                                        Exit For
                                    End If

                                End If
                            End If
                        Next

                        ' targetTube is only set together with targetBranch, so the walk below
                        ' always starts from a branch.
                        If Not targetTube Is Nothing Then

                            ' With a reducer on the way, both the tube next to the feeding branch
                            ' and the tube beyond the reducer carry the main flag. Only the tube
                            ' beyond the reducer is stored in _mainTube.
                            targetTube.IsMainTube = True
                            _mainTube = targetTube

                            Dim tmpTube As Tube
                            Dim tmpPoint As SdoPoint

                            ' Outdoor tubes are linked to the branch at their far end, and those
                            ' branches are flagged IsConnectOutdoorUnit.
                            For Each outdoorUnitItem As OutdoorUnit In _outdoorUnits
                                Dim outdoorUnitShape As SdoShape
                                ' On this path, outdoor units are linked only here, after the main
                                ' tube is known.
                                outdoorUnitShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, outdoorUnitItem.Shape.Pin, layerKey, SdoShapeTypes.直角ポリライン, Nothing)
                                If Not outdoorUnitShape Is Nothing AndAlso TypeOf outdoorUnitShape.Tag Is Tube Then
                                    tmpTube = outdoorUnitShape.Tag
                                    tmpTube.IsConnectOutdoorUnit = True
                                    tmpTube.InItems.Add(outdoorUnitItem)
                                    outdoorUnitItem.OutItems.Add(tmpTube)
                                    tmpPoint = outdoorUnitShape.Vertexes.Item(0)
                                    If tmpPoint.Identical(outdoorUnitItem.Shape.Pin) Then
                                        tmpPoint = outdoorUnitShape.Vertexes.Item(outdoorUnitShape.Vertexes.Count - 1)
                                    End If
                                    For Each branchItem As Branch In _branches
                                        If branchItem.Shape.Pin.Identical(tmpPoint) Then
                                            branchItem.InItems.Add(tmpTube)
                                            tmpTube.OutItems.Add(branchItem)
                                            ' On this path, only branches reached straight from an
                                            ' outdoor tube get this flag.
                                            branchItem.IsConnectOutdoorUnit = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next outdoorUnitItem

                            Dim tmpTube2 As Tube = Nothing
                            ' The walk starts at the branch the main tube enters and moves left
                            ' from there.
                            Dim tmpBranch2 As Branch = targetBranch

                            ' Walks left from the main branch through a chain of branches. A tube
                            ' qualifies only if it is not yet linked to the current branch and its
                            ' far end lies strictly to the left on the same Y. With the branch at
                            ' (200, 100), a tube ending at (150, 100) qualifies and one ending at
                            ' (150, 120) does not. The walk stops at the first tube whose far end
                            ' is not a branch, or when no tube qualifies.
                            Do

                                For Each tubeItem As Tube In _tubes
                                    ' tmpTube2 is reset for every tube. After the For it holds a
                                    ' tube only when a match exited the loop early.
                                    tmpTube2 = Nothing
                                    ' Tubes already linked to the current branch, as input or
                                    ' output, are excluded, so the walk never goes back along a
                                    ' tube it has just used.
                                    If tubeItem.Shape.Vertexes.Contains(tmpBranch2.Shape.Pin, True) _
                                        AndAlso Not tmpBranch2.InItems.Contains(tubeItem) AndAlso Not tmpBranch2.OutItems.Contains(tubeItem) Then

                                        tmpPoint = tubeItem.Shape.Vertexes.Item(0)
                                        If tmpPoint.Identical(tmpBranch2.Shape.Pin) Then
                                            tmpPoint = tubeItem.Shape.Vertexes.Item(tubeItem.Shape.Vertexes.Count - 1)
                                        End If
                                        If tmpPoint.X < tmpBranch2.Shape.Pin.X AndAlso tmpPoint.Y = tmpBranch2.Shape.Pin.Y Then
                                            tmpTube2 = tubeItem
                                            ' The tube found flows into the current branch from
                                            ' the left.
                                            tmpBranch2.InItems.Add(tubeItem)
                                            tubeItem.OutItems.Add(tmpBranch2)

                                            Dim tmpShape As SdoShape
                                            ' Only a branch image at the far end continues the
                                            ' walk. The search here uses the branch layer, not the
                                            ' pin comparison used earlier.
                                            tmpShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, tmpPoint, ReservedLayerKeys.Branch, SdoShapeTypes.イメージ, Nothing)

                                            If Not tmpShape Is Nothing AndAlso Not tmpShape.Tag Is Nothing AndAlso TypeOf tmpShape.Tag Is Branch Then
                                                tmpBranch2 = tmpShape.Tag
                                                ' The branch at the far end becomes the current
                                                ' branch and feeds the tube. Flow therefore runs
                                                ' rightward, toward the main branch, along the
                                                ' chain.
                                                tmpBranch2.OutItems.Add(tubeItem)
                                                tubeItem.InItems.Add(tmpBranch2)
                                            Else
                                                ' Setting tmpBranch2 to Nothing ends the Do after
                                                ' this step.
                                                tmpBranch2 = Nothing
                                            End If
                                            Exit For

                                        End If
                                    End If
                                Next tubeItem

                                '繋げる配管がない、またはブランチを経由しない先端に達した
                                If tmpTube2 Is Nothing Then Exit Do
                                ' tmpBranch2 is Nothing when the last tube ended away from any
                                ' branch. That tube's link to the previous branch is kept.
                                If tmpBranch2 Is Nothing Then Exit Do

                            Loop

                        End If
                    End If
                End If
            Else

                '各室外機の繋がっている配管チューブをInItemsに追加して、
                '配管チューブのOutItemsに各室外機を追加する
                For Each outdoorUnitItem As OutdoorUnit In _outdoorUnits
                    ' Generic layout: each outdoor unit's tube is linked, and its far end is
                    ' recorded in t for the joining loops below.
                    Dim outdoorUnitShape As SdoShape
                    ' Each outdoor unit's pin must be a tube end on the refrigerant layer.
                    outdoorUnitShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, outdoorUnitItem.Shape.Pin, layerKey, SdoShapeTypes.直角ポリライン, Nothing)

                    If Not outdoorUnitShape Is Nothing AndAlso TypeOf outdoorUnitShape.Tag Is Tube Then
                        Dim tubeItem As Tube
                        tubeItem = outdoorUnitShape.Tag
                        ' The tube is the unit's output and has the unit as its input.
                        outdoorUnitItem.OutItems.Add(tubeItem)
                        tubeItem.InItems.Add(outdoorUnitItem)
                        tubeItem.IsConnectOutdoorUnit = True

                        ' With one outdoor unit its tube is the main tube from the start. With
                        ' several, the candidate comes from the joins below.
                        If _outdoorUnits.Count = 1 Then
                            tubeItem.IsMainTube = True
                        End If

                        ' The far end is stored in t, tagged with the tube. t counts the tips
                        ' recorded at each point and keeps their tubes as tags, which the joins
                        ' below read.
                        If outdoorUnitShape.Vertexes.Item(0).Identical(outdoorUnitItem.Shape.Pin) Then
                            t.Add(outdoorUnitShape.Vertexes.Item(outdoorUnitShape.Vertexes.Count - 1), tubeItem)
                        Else
                            t.Add(outdoorUnitShape.Vertexes.Item(0), tubeItem)
                        End If
                    End If
                Next
                ' Joins outdoor-side tips until a full pass adds nothing. A point with two tips
                ' and a branch under it gets both tubes as inputs. The third tube at that branch
                ' becomes the output, and its far end replaces the point. A point with one tip and
                ' a reducer under it is passed through the same way. After any join the scan
                ' restarts from index 0, because t has changed.
                If _outdoorUnits.Count > 1 Then

                    ' Set when a pass joined something, which starts another pass.
                    Dim connectedBranch As Boolean = False
                    '順次配管を追加していく
                    Do
                        connectedBranch = False
                        ' The range is fixed when the loop starts, but every join exits the loop
                        ' at once. Removing a point from t therefore never shifts an index the
                        ' loop still uses.
                        For i As Integer = 0 To t.Count - 1
                            Dim pointAndCount As SdoPointAndCount = t(i)

                            '配管とブランチ（向かい合っている）
                            If pointAndCount.Count = 2 Then

                                Dim branchShape As SdoShape
                                branchShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, pointAndCount.Point, ReservedLayerKeys.Branch, SdoShapeTypes.イメージ, Nothing)

                                ' Example: outdoor tubes A and B both end at (100, 50), where a
                                ' branch sits. The point has count 2, and A and B become branch
                                ' inputs. Tube C leaves the branch and ends at (100, 200), so
                                ' (100, 200) tagged with C replaces (100, 50) in t.
                                If Not branchShape Is Nothing AndAlso TypeOf branchShape.Tag Is Branch Then
                                    Dim branchItem As Branch = branchShape.Tag
                                    ' Every tag at the point becomes a branch input. Each tube
                                    ' among them also takes the branch as output and is flagged as
                                    ' on the outdoor side.
                                    For Each obj As Object In pointAndCount.Tags
                                        branchItem.InItems.Add(obj)
                                        If TypeOf obj Is Tube Then
                                            Dim tubeItem As Tube = obj
                                            tubeItem.OutItems.Add(branchItem)
                                            tubeItem.IsConnectOutdoorUnit = True
                                        End If
                                    Next
                                    ' A branch reached from outdoor tips is flagged. The
                                    ' separate-mode ice storage step later refuses to join its end
                                    ' tube to a branch with this flag.
                                    branchItem.IsConnectOutdoorUnit = True
                                    Dim polylineShape As SdoShape
                                    ' The branch's current inputs are passed to the search so that
                                    ' the tube returned is the one leaving the branch.
                                    polylineShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, pointAndCount.Point, ReservedLayerKeys.RefrigerantTubing, Nothing, branchItem.InItems)

                                    If Not polylineShape Is Nothing Then
                                        Dim tubeItem As Tube = polylineShape.Tag
                                        tubeItem.InItems.Add(branchItem)

                                        ' This is overwritten on every join, so the last branch
                                        ' joined decides the main tube candidate.
                                        mainTube = tubeItem

                                        ' The branch output is the tube leaving it. That tube's
                                        ' far end, pt, replaces the meeting point in t.
                                        branchItem.OutItems.Add(tubeItem)
                                        Dim pt As SdoPoint
                                        If polylineShape.Vertexes.Item(0).Identical(pointAndCount.Point) Then
                                            pt = polylineShape.Vertexes.Item(polylineShape.Vertexes.Count - 1)
                                        Else
                                            pt = polylineShape.Vertexes.Item(0)
                                        End If
                                        ' If another tip already ends at pt, the two tips can be
                                        ' joined at a branch there on a following pass.
                                        t.Add(pt, tubeItem)
                                        ' Removing the consumed point keeps it from being joined
                                        ' again on the next pass.
                                        t.Remove(pointAndCount.Point)

                                        ' In the ground layout a tube leaving a branch may end
                                        ' directly at an indoor unit. That link is made here
                                        ' because the indoor pass below is skipped when
                                        ' setGroundMainTube is set.
                                        If setGroundMainTube Then
                                            Dim unitShape As SdoShape
                                            ' Only an indoor unit image on the unit layer at the
                                            ' far end is linked. Any other object leaves the tube
                                            ' without an output.
                                            unitShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, pt, ReservedLayerKeys.Unit, SdoShapeTypes.イメージ, Nothing)

                                            If Not unitShape Is Nothing AndAlso TypeOf unitShape.Tag Is IndoorUnit Then
                                                Dim indoorUnitItem As IndoorUnit = unitShape.Tag
                                                indoorUnitItem.InItems.Add(tubeItem)
                                                tubeItem.OutItems.Add(indoorUnitItem)

                                            End If

                                        End If

                                        ' Leaving the For after a join restarts the scan over the
                                        ' changed list.
                                        connectedBranch = True
                                        Exit For

                                    End If

                                End If
                            ElseIf pointAndCount.Count = 1 Then
                                Dim reducerShape As SdoShape
                                ' A single tip is passed only through a reducer image on the
                                ' accessories layer.
                                reducerShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, pointAndCount.Point, ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing)
                                If Not reducerShape Is Nothing AndAlso TypeOf reducerShape.Tag Is Reducer Then
                                    Dim reducerItem As Reducer = reducerShape.Tag 'レデューサーの参照を取得
                                    ' A reducer join also overwrites mainTube, and it writes the
                                    ' tube entering the reducer rather than the one leaving it.
                                    For Each obj As Object In pointAndCount.Tags
                                        reducerItem.InItems.Add(obj)
                                        mainTube = DirectCast(obj, Tube)
                                        If TypeOf obj Is Tube Then
                                            Dim tubeItem As Tube = obj
                                            tubeItem.OutItems.Add(reducerItem)
                                            tubeItem.IsConnectOutdoorUnit = True
                                        End If
                                    Next
                                    Dim polylineShape As SdoShape
                                    ' The reducer inputs are excluded, so the tube found is the
                                    ' one leaving the reducer.
                                    polylineShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, pointAndCount.Point, ReservedLayerKeys.RefrigerantTubing, Nothing, reducerItem.InItems)
                                    '各Outの繋ぎ込み

                                    If Not polylineShape Is Nothing Then
                                        Dim tubeItem As Tube = polylineShape.Tag
                                        tubeItem.InItems.Add(reducerItem)

                                        reducerItem.OutItems.Add(tubeItem)
                                        Dim pt As SdoPoint
                                        If polylineShape.Vertexes.Item(0).Identical(pointAndCount.Point) Then
                                            pt = polylineShape.Vertexes.Item(polylineShape.Vertexes.Count - 1)
                                        Else
                                            pt = polylineShape.Vertexes.Item(0)
                                        End If
                                        ' The far end of the tube beyond the reducer replaces the
                                        ' reducer point. A chain of reducers and branches is
                                        ' therefore followed outward, one step per pass.
                                        t.Add(pt, tubeItem)
                                        t.Remove(pointAndCount.Point)

                                        ' A reducer join restarts the scan just as a branch join
                                        ' does.
                                        connectedBranch = True
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    Loop While connectedBranch = True

                Else
                    ' A single outdoor unit has no branches to join, so only reducers along its
                    ' tube are followed, restarting after each join as above.
                    If _outdoorUnits.Count = 1 Then
                        Dim connectedReducer As Boolean = False
                        '順次配管を追加していく
                        Do
                            connectedReducer = False
                            ' With one outdoor unit, each reducer passed moves the single tip one
                            ' tube further. Points with any other count are ignored.
                            For i As Integer = 0 To t.Count - 1
                                Dim pointAndCount As SdoPointAndCount = t(i)
                                If pointAndCount.Count = 1 Then
                                    Dim reducerShape As SdoShape
                                    reducerShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, pointAndCount.Point, ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing)
                                    If Not reducerShape Is Nothing AndAlso TypeOf reducerShape.Tag Is Reducer Then
                                        Dim reducerItem As Reducer = reducerShape.Tag 'レデューサーの参照を取得
                                        ' After this loop, mainTube is the tube entering the last
                                        ' reducer passed. When no reducer is passed, the fallback
                                        ' further down uses the unit's own tube.
                                        For Each obj As Object In pointAndCount.Tags
                                            reducerItem.InItems.Add(obj)
                                            mainTube = DirectCast(obj, Tube)
                                            If TypeOf obj Is Tube Then
                                                Dim tubeItem As Tube = obj
                                                tubeItem.OutItems.Add(reducerItem)
                                                tubeItem.IsConnectOutdoorUnit = True
                                            End If
                                        Next
                                        Dim polylineShape As SdoShape
                                        ' Excluding the reducer inputs returns the tube on the far
                                        ' side of the reducer.
                                        polylineShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, pointAndCount.Point, ReservedLayerKeys.RefrigerantTubing, Nothing, reducerItem.InItems)
                                        '各Outの繋ぎ込み

                                        If Not polylineShape Is Nothing Then
                                            Dim tubeItem As Tube = polylineShape.Tag
                                            tubeItem.InItems.Add(reducerItem)

                                            reducerItem.OutItems.Add(tubeItem)
                                            Dim pt As SdoPoint
                                            If polylineShape.Vertexes.Item(0).Identical(pointAndCount.Point) Then
                                                pt = polylineShape.Vertexes.Item(polylineShape.Vertexes.Count - 1)
                                            Else
                                                pt = polylineShape.Vertexes.Item(0)
                                            End If
                                            t.Add(pt, tubeItem)
                                            t.Remove(pointAndCount.Point)

                                            connectedReducer = True
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                        Loop While connectedReducer = True
                    End If

                End If

                'レデューサーが室外機の配管に取り付けられているかを設定する
                If OutdoorUnitDivision.AutoCreationReducer Then
                    ' ReducerConnected is set when a reducer pin lies on a tube whose first input
                    ' is an outdoor unit. Those tubes got the outdoor unit as their first input
                    ' above.
                    For Each reducerItem As Reducer In _reducers

                        Dim sdoShape2 As SdoShape
                        ' The tube under the reducer pin is searched like an outdoor tube: on the
                        ' refrigerant layer, as an orthogonal polyline.
                        sdoShape2 = sdoWrapper.SearchSdoShapeEx(_sdoPage, reducerItem.Shape.Pin, ReservedLayerKeys.RefrigerantTubing, SdoShapeTypes.直角ポリライン, Nothing)

                        If Not sdoShape2 Is Nothing AndAlso TypeOf sdoShape2.Tag Is Tube Then

                            Dim tubeItem As Tube = sdoShape2.Tag

                            If tubeItem.InItems.Count > 0 AndAlso TypeOf tubeItem.InItems(0) Is OutdoorUnit Then
                                Dim outdoorUnitItem As OutdoorUnit = tubeItem.InItems(0)
                                'レデューサーは取り付けられている
                                outdoorUnitItem.ReducerConnected = True
                            End If
                        End If
                    Next

                End If
                ' t is emptied here and refilled from the indoor side.
                t.Clear()

                ' Triple branches, header joints, compound valves and indoor units are linked only
                ' outside the ground layout.
                If Not setGroundMainTube Then

                    For Each tripleBranchItem As TripleBranch In _tripleBranches

                        With tripleBranchItem

                            '繋ぎ込みクリア
                            .InItems.Clear()
                            ' Triple branches are cleared only here. They are not in the clearing
                            ' block at the top, so the centre, indoor and ground paths leave their
                            ' earlier links in place.
                            .OutItems.Clear()

                            Dim p As SdoPoint
                            ' Function point 0 is the triple branch inlet, and Out1 to 3 are its
                            ' outlets.
                            p = tripleBranchItem.Shape.FunctionPoints.Item(0).Location

                            Dim foundShape As SdoShape
                            ' Passing Nothing as the excluded items means the first tube found at
                            ' the inlet is taken.
                            foundShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, p, ReservedLayerKeys.RefrigerantTubing, Nothing, Nothing)

                            If Not foundShape Is Nothing AndAlso TypeOf foundShape.Tag Is Tube Then
                                Dim tubeItem As Tube = foundShape.Tag
                                ' The inlet tube flows into the triple branch.
                                tubeItem.OutItems.Add(tripleBranchItem)
                                tripleBranchItem.InItems.Add(tubeItem)

                                Dim p2 As SdoPoint
                                If foundShape.Vertexes.Item(0).Identical(p) Then
                                    p2 = foundShape.Vertexes.Item(foundShape.Vertexes.Count - 1)
                                Else
                                    p2 = foundShape.Vertexes.Item(0)
                                End If

                                Dim sdoShape2 As SdoShape
                                ' Only an outdoor unit image at the far end counts as a direct
                                ' link. Any other object leaves the tube linked to the triple
                                ' branch alone.
                                sdoShape2 = sdoWrapper.SearchSdoShapeEx(_sdoPage, p2, ReservedLayerKeys.Unit, SdoShapeTypes.イメージ, Nothing)

                                If Not sdoShape2 Is Nothing AndAlso TypeOf sdoShape2.Tag Is OutdoorUnit Then
                                    '三方弁と室外機直結の場合、室外機に直結。このとき、チューブを主配管とする
                                    _mainTube = tubeItem
                                    tubeItem.IsMainTube = True

                                    Dim ou As OutdoorUnit = sdoShape2.Tag
                                    '室外機が繋がっていない場合
                                    If Not ou.OutItems.Contains(tubeItem) Then

                                        ' The outdoor unit becomes the tube's input only when the
                                        ' generic pass had not already given the unit this tube as
                                        ' an output.
                                        tubeItem.InItems.Add(ou)
                                        ' The outdoor unit is then left with this tube as its only
                                        ' output.
                                        ou.OutItems.Clear()
                                        ou.OutItems.Add(tubeItem)

                                    End If

                                End If

                            End If

                            'FunctionPointKeys.Out1から
                            '  FunctionPointKeys.Out2,FunctionPointKeys.Out3の配管に対しても行う

                            For i As TripleFunctionPointKeys = TripleFunctionPointKeys.Out1 To 3

                                ' Each outlet point is searched the same way as the inlet, with no
                                ' exclusion list.
                                p = tripleBranchItem.Shape.FunctionPoints.Item(i).Location

                                foundShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, p, ReservedLayerKeys.RefrigerantTubing, Nothing, Nothing)

                                If Not foundShape Is Nothing AndAlso TypeOf foundShape.Tag Is Tube Then
                                    Dim tubeItem As Tube = foundShape.Tag
                                    ' Outlet tubes are fed by the triple branch.
                                    tubeItem.InItems.Add(tripleBranchItem)
                                    tripleBranchItem.OutItems.Add(tubeItem)

                                    Dim p2 As SdoPoint
                                    If foundShape.Vertexes.Item(0).Identical(p) Then
                                        p2 = foundShape.Vertexes.Item(foundShape.Vertexes.Count - 1)
                                    Else
                                        p2 = foundShape.Vertexes.Item(0)
                                    End If

                                    Dim sdoShape2 As SdoShape
                                    sdoShape2 = sdoWrapper.SearchSdoShapeEx(_sdoPage, p2, ReservedLayerKeys.Unit, SdoShapeTypes.イメージ, Nothing)

                                    ' An indoor unit at the far end is linked. Any other far end
                                    ' leaves the outlet tube without an output.
                                    If Not sdoShape2 Is Nothing AndAlso TypeOf sdoShape2.Tag Is IndoorUnit Then

                                        Dim iu As IndoorUnit = sdoShape2.Tag
                                        tubeItem.OutItems.Add(iu)
                                        ' An indoor unit fed from a triple branch keeps only this
                                        ' tube as its input.
                                        iu.InItems.Clear()
                                        iu.InItems.Add(tubeItem)

                                    End If

                                End If

                            Next

                        End With

                    Next

                    ' Everything from here to the end of the main-tube handling runs only without
                    ' triple branches. With any triple branch, _mainTube is set only by the direct
                    ' outdoor link above.
                    If _tripleBranches.Count = 0 Then
                        '三方弁なし

                        For Each headerJointItem As HeaderJoint In _headerJoints

                            With headerJointItem

                                '繋ぎ込みクリア
                                .InItems.Clear()
                                ' Header joints are cleared again here, although the block at the
                                ' top already cleared them.
                                .OutItems.Clear()

                                'まず、Inを繋ぐ
                                For i As HeaderJointFunctionPointKeys = HeaderJointFunctionPointKeys.in1 To 1

                                    Dim p As SdoPoint
                                    ' Inlet ports run from in1 up to index 1. The outlet ports are
                                    ' the remaining function points, from index 2 on.
                                    p = headerJointItem.Shape.FunctionPoints.Item(i).Location

                                    Dim foundShape As SdoShape
                                    ' Passing the joint's inputs excludes a tube already found at
                                    ' the other inlet.
                                    foundShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, p, ReservedLayerKeys.RefrigerantTubing, Nothing, headerJointItem.InItems)

                                    If Not foundShape Is Nothing AndAlso TypeOf foundShape.Tag Is Tube Then

                                        Dim tubeItem As Tube = foundShape.Tag
                                        headerJointItem.InItems.Add(tubeItem)
                                        ' The inlet tube flows into the header joint.
                                        tubeItem.OutItems.Add(headerJointItem)

                                        ' pointIn is the inlet tube's far end, where the upstream
                                        ' walk continues.
                                        Dim pointIn As SdoPoint
                                        If foundShape.Vertexes.Item(0).Identical(p) Then
                                            pointIn = foundShape.Vertexes.Item(foundShape.Vertexes.Count - 1)
                                        Else
                                            pointIn = foundShape.Vertexes.Item(0)
                                        End If

                                        Dim addPointIn As Boolean = True

                                        ' For these two division IDs a solenoid valve may sit on
                                        ' the inlet tube. In that case the tube beyond the valve,
                                        ' not the inlet tube itself, becomes the tip recorded in
                                        ' t.
                                        Select Case OutdoorUnitDivisionID

                                            Case 10038, 15027

                                                Dim eletromagneticValveShape As SdoShape
                                                ' The valve is looked up as an image on the
                                                ' accessories layer at the inlet tube's far end.
                                                eletromagneticValveShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, pointIn, ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing)

                                                If Not eletromagneticValveShape Is Nothing AndAlso TypeOf eletromagneticValveShape.Tag Is SolenoidValve Then

                                                    Dim eletromagneticValve As SolenoidValve = eletromagneticValveShape.Tag
                                                    ' The inlet tube leaves the valve, so it takes the
                                                    ' valve as its input.
                                                    eletromagneticValve.OutItems.Add(tubeItem)
                                                    tubeItem.InItems.Add(eletromagneticValve)

                                                    Dim sdoShape2 As SdoShape
                                                    ' The valve outputs now hold the inlet tube, so
                                                    ' excluding them returns the tube on the other side
                                                    ' of the valve.
                                                    sdoShape2 = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, pointIn, ReservedLayerKeys.RefrigerantTubing, Nothing, eletromagneticValve.OutItems)

                                                    If Not sdoShape2 Is Nothing AndAlso TypeOf sdoShape2.Tag Is Tube Then

                                                        Dim tube2 As Tube = sdoShape2.Tag
                                                        tube2.OutItems.Add(eletromagneticValve)
                                                        eletromagneticValve.InItems.Add(tube2)

                                                        ' The tip already recorded is the far end of the
                                                        ' tube beyond the valve, so addPointIn stops the
                                                        ' inlet tube's own end from being added as well.
                                                        addPointIn = False

                                                        If sdoShape2.Vertexes.Item(0).Identical(pointIn) Then
                                                            pointIn = sdoShape2.Vertexes.Item(sdoShape2.Vertexes.Count - 1)
                                                        Else
                                                            pointIn = sdoShape2.Vertexes.Item(0)
                                                        End If
                                                        ' The far end of the tube beyond the valve is the
                                                        ' tip recorded, tagged with that tube.
                                                        t.Add(pointIn, tube2)

                                                    End If
                                                End If

                                        End Select


                                        If addPointIn Then
                                            ' Without a valve, the inlet tube's far end is the
                                            ' tip. In the joining loop below it can meet another
                                            ' indoor-side tip at a branch.
                                            t.Add(pointIn, tubeItem)
                                        End If

                                    End If

                                Next
                                ' Outlet tubes are only linked to the header joint here. Their far
                                ' ends are reached from the indoor units below.
                                For i As HeaderJointFunctionPointKeys = 2 To .Shape.FunctionPoints.Count - 1
                                    '次にOutを繋ぐ（ヘッダージョイントから室内機への接続
                                    Dim p As SdoPoint
                                    ' Outlet points run from index 2 to the last function point.
                                    p = headerJointItem.Shape.FunctionPoints.Item(i).Location
                                    Dim foundShape As SdoShape
                                    ' The joint's outputs are excluded, so each outlet finds a
                                    ' tube not yet used.
                                    foundShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, p, ReservedLayerKeys.RefrigerantTubing, Nothing, headerJointItem.OutItems)
                                    If Not foundShape Is Nothing AndAlso TypeOf foundShape.Tag Is Tube Then
                                        Dim tubeItem As Tube = foundShape.Tag
                                        headerJointItem.OutItems.Add(tubeItem)
                                        tubeItem.InItems.Add(headerJointItem)
                                    End If
                                Next

                            End With
                        Next

                        '集合電磁弁の接続（三方側の配管は一覧に記憶し、二方側はOutに繋ぐ）
                        Dim tubeList As New ArrayList
                        ' The 3-way tubes of each compound valve are only remembered in tubeList
                        ' and pointList. They are linked when reached from an indoor unit and
                        ' again in the final compound valve pass. Ports 2 to 4 are 2-way outlets
                        ' and are linked now.
                        Dim pointList As New ArrayList
                        For Each compoundSolenoidValveItem As CompoundSolenoidValve In _compoundSolenoidValves
                            ' The valve's links are cleared before its ports are searched. Its
                            ' 3-way side is cleared once more in the final compound valve pass.
                            compoundSolenoidValveItem.InItems.Clear()
                            compoundSolenoidValveItem.OutItems.Clear()
                            For i As CSVKitFunctionPointKeys = CSVKitFunctionPointKeys.inout3way1 To 1
                                Dim p As SdoPoint
                                p = compoundSolenoidValveItem.Shape.FunctionPoints.Item(i).Location
                                Dim foundShape As SdoShape
                                ' The valve inputs are still empty here, so neither 3-way port
                                ' excludes any tube.
                                foundShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, p, ReservedLayerKeys.RefrigerantTubing, Nothing, compoundSolenoidValveItem.InItems)
                                If Not foundShape Is Nothing AndAlso TypeOf foundShape.Tag Is Tube Then
                                    Dim tubeItem As Tube = foundShape.Tag
                                    ' tubeList and pointList stay parallel: index k holds a 3-way
                                    ' tube and the port where it was found. The indoor-side walks
                                    ' check tubeList to know when they have reached a valve.
                                    tubeList.Add(tubeItem)
                                    pointList.Add(p)
                                End If
                            Next
                            For i As CSVKitFunctionPointKeys = CSVKitFunctionPointKeys.out2way1 To 4
                                Dim p As SdoPoint
                                p = compoundSolenoidValveItem.Shape.FunctionPoints.Item(i).Location
                                Dim foundShape As SdoShape
                                ' Excluding the valve outputs keeps each 2-way port from taking a
                                ' tube already found at an earlier port.
                                foundShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, p, ReservedLayerKeys.RefrigerantTubing, Nothing, compoundSolenoidValveItem.OutItems)
                                If Not foundShape Is Nothing AndAlso TypeOf foundShape.Tag Is Tube Then
                                    Dim tubeItem As Tube = foundShape.Tag
                                    ' 2-way outlet tubes are fed by the valve.
                                    compoundSolenoidValveItem.OutItems.Add(tubeItem)
                                    tubeItem.InItems.Add(compoundSolenoidValveItem)
                                End If
                            Next
                        Next

                        '室内機から配管をさかのぼって繋ぐ
                        For Each indoorUnitItem As IndoorUnit In _indoorUnits
                            ' Walks upstream from each indoor unit. It takes the tube ending at
                            ' the unit's pin, goes through a solenoid valve and/or reducers, then
                            ' through a compound valve's 3-way side if one is reached. The last
                            ' tube and point reached are recorded in t for the branch joining
                            ' below.
                            Dim unitTubeShape As SdoShape
                            ' The tube is searched at the unit pin, the same way as for outdoor
                            ' units.
                            unitTubeShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, indoorUnitItem.Shape.Pin, layerKey, SdoShapeTypes.直角ポリライン, Nothing)
                            ' Tubes with fewer than two vertexes, or not ending exactly at the
                            ' pin, are ignored.
                            If Not unitTubeShape Is Nothing AndAlso unitTubeShape.Vertexes.Count >= 2 Then
                                If (unitTubeShape.Vertexes.Item(0).Identical(indoorUnitItem.Shape.Pin) Or unitTubeShape.Vertexes.Item(unitTubeShape.Vertexes.Count - 1).Identical(indoorUnitItem.Shape.Pin)) AndAlso TypeOf unitTubeShape.Tag Is Tube Then
                                    Dim tubeItem As Tube = unitTubeShape.Tag
                                    ' The tube flows into the indoor unit.
                                    indoorUnitItem.InItems.Add(tubeItem)
                                    tubeItem.OutItems.Add(indoorUnitItem)

                                    Dim com As SdoPoint
                                    If unitTubeShape.Vertexes.Item(0).Identical(indoorUnitItem.Shape.Pin) Then
                                        ' com is the tube's far end, where the upstream walk
                                        ' continues.
                                        com = unitTubeShape.Vertexes.Item(unitTubeShape.Vertexes.Count - 1)
                                    Else
                                        com = unitTubeShape.Vertexes.Item(0)
                                    End If

                                    Dim shape2 As SdoShape
                                    ' The accessories layer is searched at com. A solenoid valve
                                    ' or a reducer there is passed; any other object, or none,
                                    ' ends the walk at com.
                                    shape2 = sdoWrapper.SearchSdoShapeEx(_sdoPage, com, ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing)

                                    If Not shape2 Is Nothing Then
                                        If TypeOf shape2.Tag Is SolenoidValve Then
                                            Dim eletromagneticValve As SolenoidValve = shape2.Tag
                                            ' The tube next to the indoor unit leaves the valve.
                                            eletromagneticValve.OutItems.Add(tubeItem)
                                            tubeItem.InItems.Add(eletromagneticValve)
                                            Dim valveTubeShape As SdoShape
                                            ' The valve outputs hold the unit's tube, so excluding
                                            ' them returns the tube feeding the valve.
                                            valveTubeShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, com, ReservedLayerKeys.RefrigerantTubing, Nothing, eletromagneticValve.OutItems)
                                            If Not valveTubeShape Is Nothing AndAlso TypeOf valveTubeShape.Tag Is Tube Then
                                                tubeItem = valveTubeShape.Tag
                                                tubeItem.OutItems.Add(eletromagneticValve)
                                                eletromagneticValve.InItems.Add(tubeItem)
                                                If valveTubeShape.Vertexes.Item(0).Identical(com) Then
                                                    com = valveTubeShape.Vertexes.Item(valveTubeShape.Vertexes.Count - 1)
                                                Else
                                                    com = valveTubeShape.Vertexes.Item(0)
                                                End If
                                                Dim reducerShape As SdoShape
                                                reducerShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, com, ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing)
                                                ' A reducer at the far end of the valve's feeding
                                                ' tube is passed next.
                                                If Not reducerShape Is Nothing AndAlso TypeOf reducerShape.Tag Is Reducer Then
                                                    Dim reducerItem As Reducer = reducerShape.Tag
                                                    ' The Contains guards keep a link from being added
                                                    ' twice when the same reducer is reached from more
                                                    ' than one indoor unit.
                                                    If Not reducerItem.OutItems.Contains(tubeItem) Then reducerItem.OutItems.Add(tubeItem)
                                                    If Not tubeItem.InItems.Contains(reducerItem) Then tubeItem.InItems.Add(reducerItem)

                                                    Dim findedTube As Tube = Nothing
                                                    ' This search compares only the end vertexes of each
                                                    ' tube, unlike the Contains test used for the second
                                                    ' reducer below.
                                                    For Each tube2 As Tube In Me.Tubes
                                                        If Not tube2 Is tubeItem Then

                                                            ' Only a tube ending exactly at com is taken,
                                                            ' matched at either end, and the first match wins.
                                                            If tube2.Shape.Vertexes.Item(0).Identical(com) Then

                                                                findedTube = tube2
                                                                com = tube2.Shape.Vertexes.Item(tube2.Shape.Vertexes.Count - 1)
                                                                Exit For

                                                            ElseIf tube2.Shape.Vertexes.Item(tube2.Shape.Vertexes.Count - 1).Identical(com) Then

                                                                findedTube = tube2
                                                                com = tube2.Shape.Vertexes.Item(0)
                                                                Exit For

                                                            End If

                                                        End If
                                                    Next tube2

                                                    If Not findedTube Is Nothing Then

                                                        ' The tube found feeds the reducer.
                                                        If Not findedTube.OutItems.Contains(reducerItem) Then findedTube.OutItems.Add(reducerItem)
                                                        If Not reducerItem.InItems.Contains(findedTube) Then reducerItem.InItems.Add(findedTube)

                                                        ' tubeItem and com now refer to the tube beyond the
                                                        ' first reducer and its far end.
                                                        tubeItem = findedTube

                                                        ' A second reducer directly at the far end is passed
                                                        ' too, and the tube leaving it becomes the tip.
                                                        For Each otherReducer As Reducer In _reducers

                                                            If Not otherReducer Is reducerItem Then
                                                                ' A second reducer is matched by comparing its pin
                                                                ' with com, not by a shape search.
                                                                If otherReducer.Shape.Pin.Identical(com) Then

                                                                    If Not otherReducer.OutItems.Contains(tubeItem) Then otherReducer.OutItems.Add(tubeItem)
                                                                    If Not tubeItem.InItems.Contains(otherReducer) Then tubeItem.InItems.Add(otherReducer)

                                                                    For Each tube3 As Tube In _tubes
                                                                        ' Here a tube qualifies when any of its vertexes
                                                                        ' lies at com.
                                                                        If Not tube3 Is tubeItem AndAlso tube3.Shape.Vertexes.Contains(com, True) Then

                                                                            If Not tube3.OutItems.Contains(otherReducer) Then tube3.OutItems.Add(otherReducer)
                                                                            If Not otherReducer.InItems.Contains(tube3) Then otherReducer.InItems.Add(tube3)

                                                                            ' The tube beyond the second reducer becomes
                                                                            ' tubeItem, and its far end becomes com.
                                                                            tubeItem = tube3
                                                                            If tube3.Shape.Vertexes.Item(0).Identical(com) Then
                                                                                com = tube3.Shape.Vertexes.Item(tube3.Shape.Vertexes.Count - 1)
                                                                            Else
                                                                                com = tube3.Shape.Vertexes.Item(0)
                                                                            End If

                                                                            Exit For

                                                                        End If
                                                                    Next tube3

                                                                    Exit For

                                                                End If
                                                            End If
                                                        Next otherReducer

                                                    End If
                                                End If

                                            End If

                                        ElseIf Not shape2 Is Nothing AndAlso TypeOf shape2.Tag Is Reducer Then
                                            ' A reducer right at the indoor tube's far end is
                                            ' passed the same way. A second reducer at the far end
                                            ' of the tube beyond it is then passed too.
                                            Dim reducerItem As Reducer = shape2.Tag
                                            reducerItem.OutItems.Add(tubeItem)
                                            tubeItem.InItems.Add(reducerItem)

                                            Dim reducerTubeShape As SdoShape
                                            ' The reducer outputs hold the unit's tube, so
                                            ' excluding them returns the tube feeding the reducer.
                                            reducerTubeShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, com, ReservedLayerKeys.RefrigerantTubing, Nothing, reducerItem.OutItems)
                                            If Not reducerTubeShape Is Nothing AndAlso TypeOf reducerTubeShape.Tag Is Tube Then

                                                tubeItem = reducerTubeShape.Tag
                                                tubeItem.OutItems.Add(reducerItem)
                                                reducerItem.InItems.Add(tubeItem)

                                                If reducerTubeShape.Vertexes.Item(0).Identical(com) Then
                                                    com = reducerTubeShape.Vertexes.Item(reducerTubeShape.Vertexes.Count - 1)
                                                Else
                                                    com = reducerTubeShape.Vertexes.Item(0)
                                                End If

                                                For Each otherReducer As Reducer In _reducers
                                                    If Not otherReducer Is reducerItem Then

                                                        If otherReducer.Shape.Pin.Identical(com) Then

                                                            If Not otherReducer.OutItems.Contains(tubeItem) Then otherReducer.OutItems.Add(tubeItem)
                                                            If Not tubeItem.InItems.Contains(otherReducer) Then tubeItem.InItems.Add(otherReducer)

                                                            For Each tube2 As Tube In _tubes
                                                                ' Any other tube with a vertex on the second
                                                                ' reducer's pin feeds that reducer.
                                                                If Not tube2 Is tubeItem AndAlso tube2.Shape.Vertexes.Contains(com, True) Then

                                                                    If Not tube2.OutItems.Contains(otherReducer) Then tube2.OutItems.Add(otherReducer)
                                                                    If Not otherReducer.InItems.Contains(tube2) Then otherReducer.InItems.Add(tube2)

                                                                    tubeItem = tube2
                                                                    If tube2.Shape.Vertexes.Item(0).Identical(com) Then
                                                                        com = tube2.Shape.Vertexes.Item(tube2.Shape.Vertexes.Count - 1)
                                                                    Else
                                                                        com = tube2.Shape.Vertexes.Item(0)
                                                                    End If

                                                                    Exit For

                                                                End If
                                                            Next tube2

                                                            Exit For

                                                        End If

                                                    End If

                                                Next otherReducer

                                            End If

                                        End If
                                    End If

                                    '集合電磁弁の三方側に繋がる配管の場合
                                    If tubeList.Contains(tubeItem) Then
                                        ' The compound valve is searched as an image on the
                                        ' accessories layer at com.
                                        Dim csvShape As SdoShape
                                        csvShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, com, ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing)
                                        Dim index As Integer = 0
                                        Dim com1 As SdoPoint
                                        ' SearchFunctionPoint gives the index of the valve port at
                                        ' com.
                                        If TypeOf csvShape.Tag Is CompoundSolenoidValve AndAlso csvShape.SearchFunctionPoint(com, 0, False, index, com1) Then
                                            Dim csv As CompoundSolenoidValve = csvShape.Tag
                                            ' The 3-way tube reached from the indoor side leaves
                                            ' the valve.
                                            tubeItem.InItems.Add(csv)

                                            ' The walk crosses the valve from one 3-way port to
                                            ' the other. Arriving at port 1 continues from port
                                            ' 0's location, and arriving at port 0 continues from
                                            ' port 1's.
                                            If index = 1 Then
                                                com = csvShape.FunctionPoints.Item(0).Location
                                            ElseIf index = 0 Then
                                                com = csvShape.FunctionPoints.Item(1).Location
                                            End If

                                            Dim csvTubeShape As SdoShape
                                            ' The tube at the opposite port is searched with no
                                            ' exclusion list.
                                            csvTubeShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, com, ReservedLayerKeys.RefrigerantTubing, Nothing, Nothing)
                                            If Not csvTubeShape Is Nothing AndAlso TypeOf csvTubeShape.Tag Is Tube Then
                                                tubeItem = csvTubeShape.Tag
                                                ' That tube feeds the valve, and its far end becomes
                                                ' the tip recorded below.
                                                tubeItem.OutItems.Add(csv)
                                                csv.InItems.Add(tubeItem)
                                                If csvTubeShape.Vertexes.Item(0).Identical(com) Then
                                                    com = csvTubeShape.Vertexes.Item(csvTubeShape.Vertexes.Count - 1)
                                                Else
                                                    com = csvTubeShape.Vertexes.Item(0)
                                                End If
                                            End If
                                        End If
                                    End If

                                    ' Tip for the joining loop: point com with the last tube
                                    ' reached.
                                    t.Add(com, tubeItem)
                                End If
                            End If
                        Next

                        ' Branches are joined only with more than one indoor unit.
                        If _indoorUnits.Count > 1 Then

                            ' found is set when a pass joined a branch, which starts another pass.
                            Dim found As Boolean
                            Do
                                found = False
                                ' Bounds the Do loop by the number of tubes.
                                If t.Count > _tubes.Count Then
                                    Exit Do
                                End If
                                For i As Integer = 0 To t.Count - 1
                                    Dim pointAndCount As SdoPointAndCount = t(i)

                                    If pointAndCount.Count = 2 Then

                                        Dim branchShape As SdoShape
                                        ' Example: indoor tips from tubes D and E meet at (300,
                                        ' 100), where a branch sits. D and E become branch
                                        ' outputs. Tube F feeds the branch and ends at (300, 40),
                                        ' so (300, 40) tagged with F replaces (300, 100).
                                        branchShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, pointAndCount.Point, ReservedLayerKeys.Branch, SdoShapeTypes.イメージ, Nothing)

                                        If Not branchShape Is Nothing AndAlso TypeOf branchShape.Tag Is Branch Then
                                            'ブランチの場合
                                            Dim branchItem As Branch = branchShape.Tag
                                            ' On the indoor side the direction is reversed. Both
                                            ' tips at a branch become its outputs, and the tube
                                            ' found beyond it becomes its input.
                                            For Each obj As Object In pointAndCount.Tags
                                                branchItem.OutItems.Add(obj)
                                                If TypeOf obj Is Tube Then
                                                    Dim tubeItem As Tube = obj
                                                    tubeItem.InItems.Add(branchItem)
                                                End If
                                            Next

                                            Dim sdoShape2 As SdoShape
                                            ' Excluding the branch outputs returns the tube
                                            ' feeding the branch.
                                            sdoShape2 = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, pointAndCount.Point, ReservedLayerKeys.RefrigerantTubing, Nothing, branchItem.OutItems)
                                            If Not sdoShape2 Is Nothing Then
                                                Dim tubeItem As Tube = sdoShape2.Tag
                                                tubeItem.OutItems.Add(branchItem)
                                                ' The tube found becomes the branch input. Its far
                                                ' end, com, is where the upstream walk continues.
                                                branchItem.InItems.Add(tubeItem)

                                                Dim com As SdoPoint
                                                If sdoShape2.Vertexes.Item(0).Identical(pointAndCount.Point) Then
                                                    com = sdoShape2.Vertexes.Item(sdoShape2.Vertexes.Count - 1)
                                                Else
                                                    com = sdoShape2.Vertexes.Item(0)
                                                End If

                                                ' At most one solenoid valve and two reducers, or
                                                ' one reducer followed by one reducer or solenoid
                                                ' valve, are passed before the tip is recorded.
                                                Dim shape3 As SdoShape
                                                shape3 = sdoWrapper.SearchSdoShapeEx(_sdoPage, com, ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing)

                                                If Not shape3 Is Nothing AndAlso Not shape3.Tag Is Nothing Then

                                                    ' A valve is passed first, then up to two reducers
                                                    ' beyond it.
                                                    If TypeOf shape3.Tag Is SolenoidValve Then
                                                        Dim eletromagneticValve As SolenoidValve = shape3.Tag
                                                        eletromagneticValve.OutItems.Add(tubeItem)
                                                        tubeItem.InItems.Add(eletromagneticValve)

                                                        ' Excluding the valve outputs returns the tube
                                                        ' feeding the valve.
                                                        sdoShape2 = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, com, ReservedLayerKeys.RefrigerantTubing, Nothing, eletromagneticValve.OutItems)
                                                        If Not sdoShape2 Is Nothing AndAlso TypeOf sdoShape2.Tag Is Tube Then
                                                            tubeItem = sdoShape2.Tag
                                                            tubeItem.OutItems.Add(eletromagneticValve)
                                                            eletromagneticValve.InItems.Add(tubeItem)

                                                            If sdoShape2.Vertexes.Item(0).Identical(com) Then
                                                                com = sdoShape2.Vertexes.Item(sdoShape2.Vertexes.Count - 1)
                                                            Else
                                                                com = sdoShape2.Vertexes.Item(0)
                                                            End If

                                                            shape3 = sdoWrapper.SearchSdoShapeEx(_sdoPage, com, ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing)

                                                            ' Here the reducer is recognised by comparing
                                                            ' GetObjectType with the reducer key, not by a
                                                            ' TypeOf test.
                                                            If Not shape3 Is Nothing AndAlso GetObjectType(shape3.Tag) = ObjectTypeKeys.レデューサー Then
                                                                Dim reducerItem As Reducer = shape3.Tag
                                                                tubeItem.InItems.Add(reducerItem)
                                                                reducerItem.OutItems.Add(tubeItem)

                                                                Dim shape4 As SdoShape
                                                                shape4 = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, com, ReservedLayerKeys.RefrigerantTubing, Nothing, reducerItem.OutItems)

                                                                If Not shape4 Is Nothing AndAlso GetObjectType(shape4.Tag) = ObjectTypeKeys.配管 Then
                                                                    tubeItem = shape4.Tag
                                                                    tubeItem.OutItems.Add(reducerItem)
                                                                    reducerItem.InItems.Add(tubeItem)

                                                                    If shape4.Vertexes.Item(0).Identical(com) Then
                                                                        com = shape4.Vertexes.Item(shape4.Vertexes.Count - 1)
                                                                    Else
                                                                        com = shape4.Vertexes.Item(0)
                                                                    End If
                                                                    Dim shape5 As SdoShape
                                                                    shape5 = sdoWrapper.SearchSdoShapeEx(_sdoPage, com, ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing)
                                                                    ' A second reducer at the next far end is passed
                                                                    ' too.
                                                                    If Not shape5 Is Nothing AndAlso GetObjectType(shape5.Tag) = ObjectTypeKeys.レデューサー Then

                                                                        Dim reducer2 As Reducer = shape5.Tag
                                                                        tubeItem.InItems.Add(reducer2)
                                                                        reducer2.OutItems.Add(tubeItem)

                                                                        Dim shape6 As SdoShape = _
                                                                            sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, com, ReservedLayerKeys.RefrigerantTubing, Nothing, reducer2.OutItems)
                                                                        If Not shape6 Is Nothing AndAlso GetObjectType(shape6.Tag) = ObjectTypeKeys.配管 Then

                                                                            tubeItem = shape6.Tag
                                                                            tubeItem.OutItems.Add(reducer2)
                                                                            reducer2.InItems.Add(tubeItem)
                                                                            If shape6.Vertexes.Item(0).Identical(com) Then
                                                                                com = shape6.Vertexes.Item(shape6.Vertexes.Count - 1)
                                                                            Else
                                                                                com = shape6.Vertexes.Item(0)
                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    ElseIf TypeOf shape3.Tag Is Reducer Then
                                                        ' When a reducer comes first, its links are guarded
                                                        ' by Contains, and a reducer or a valve may follow
                                                        ' it.
                                                        Dim reducerItem As Reducer = shape3.Tag
                                                        If Not reducerItem.OutItems.Contains(tubeItem) Then reducerItem.OutItems.Add(tubeItem)
                                                        If Not tubeItem.InItems.Contains(reducerItem) Then tubeItem.InItems.Add(reducerItem)
                                                        Dim shape4 As SdoShape = _
                                                            sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, com, ReservedLayerKeys.RefrigerantTubing, Nothing, reducerItem.OutItems)

                                                        If Not shape4 Is Nothing AndAlso TypeOf shape4.Tag Is Tube Then
                                                            tubeItem = shape4.Tag
                                                            If Not tubeItem.OutItems.Contains(reducerItem) Then tubeItem.OutItems.Add(reducerItem)
                                                            If Not reducerItem.InItems.Contains(tubeItem) Then reducerItem.InItems.Add(tubeItem)

                                                            If shape4.Vertexes.Item(0).Identical(com) Then
                                                                com = shape4.Vertexes.Item(shape4.Vertexes.Count - 1)
                                                            Else
                                                                com = shape4.Vertexes.Item(0)
                                                            End If

                                                            Dim shape5 As SdoShape = _
                                                                sdoWrapper.SearchSdoShapeEx(_sdoPage, com, ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing)

                                                            If Not shape5 Is Nothing Then

                                                                Dim shape6 As SdoShape = Nothing

                                                                ' The accessory after the first reducer may be
                                                                ' another reducer or a solenoid valve. Any other
                                                                ' object leaves com where it is.
                                                                Select Case GetObjectType(shape5.Tag)

                                                                    Case ObjectTypeKeys.レデューサー
                                                                        Dim reducer2 As Reducer = shape5.Tag
                                                                        reducer2.OutItems.Add(tubeItem)
                                                                        tubeItem.InItems.Add(reducer2)

                                                                        shape6 = _
                                                                            sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, com, ReservedLayerKeys.RefrigerantTubing, Nothing, reducer2.OutItems)

                                                                        If Not shape6 Is Nothing AndAlso GetObjectType(shape6.Tag) = ObjectTypeKeys.配管 Then
                                                                            tubeItem = shape6.Tag
                                                                            tubeItem.OutItems.Add(reducer2)
                                                                            reducer2.InItems.Add(tubeItem)
                                                                        End If

                                                                    Case ObjectTypeKeys.電磁弁
                                                                        Dim solenoidValveItem As SolenoidValve = shape5.Tag
                                                                        solenoidValveItem.OutItems.Add(tubeItem)
                                                                        tubeItem.InItems.Add(solenoidValveItem)

                                                                        shape6 = _
                                                                            sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, com, ReservedLayerKeys.RefrigerantTubing, Nothing, solenoidValveItem.OutItems)

                                                                        If Not shape6 Is Nothing AndAlso GetObjectType(shape6.Tag) = ObjectTypeKeys.配管 Then
                                                                            tubeItem = shape6.Tag
                                                                            tubeItem.OutItems.Add(solenoidValveItem)
                                                                            solenoidValveItem.InItems.Add(tubeItem)
                                                                        End If

                                                                End Select

                                                                ' com moves only when the tube beyond the second
                                                                ' accessory was found.
                                                                If Not shape6 Is Nothing Then
                                                                    If shape6.Vertexes.Item(0).Identical(com) Then
                                                                        com = shape6.Vertexes.Item(shape6.Vertexes.Count - 1)
                                                                    Else
                                                                        com = shape6.Vertexes.Item(0)
                                                                    End If
                                                                End If

                                                            End If

                                                        End If
                                                    End If
                                                End If

                                                '集合電磁弁の三方側に繋がる配管の場合
                                                If tubeList.Contains(tubeItem) Then
                                                    ' A tip that reached a compound valve's 3-way tube
                                                    ' is carried across the valve, as in the indoor-unit
                                                    ' walk.
                                                    Dim shape4 As SdoShape = _
                                                        sdoWrapper.SearchSdoShapeEx(_sdoPage, com, ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing)
                                                    Dim index As Integer = 0
                                                    Dim tmpPoint2 As SdoPoint

                                                    If TypeOf shape4.Tag Is CompoundSolenoidValve AndAlso shape4.SearchFunctionPoint(com, 0, False, index, tmpPoint2) Then
                                                        Dim csv As CompoundSolenoidValve = shape4.Tag

                                                        tubeItem.InItems.Add(csv)

                                                        If index = 1 Then
                                                            com = shape4.FunctionPoints.Item(0).Location
                                                        ElseIf index = 0 Then
                                                            com = shape4.FunctionPoints.Item(0).Location
                                                        ElseIf index >= 2 And index <= 4 Then
                                                            found = True
                                                            Exit For
                                                        End If

                                                        Dim csvTubeShape As SdoShape
                                                        ' The tube at the other port is searched with no
                                                        ' exclusion list and becomes the tag of the new tip.
                                                        csvTubeShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, com, ReservedLayerKeys.RefrigerantTubing, Nothing, Nothing)
                                                        If Not csvTubeShape Is Nothing AndAlso TypeOf csvTubeShape.Tag Is Tube Then
                                                            tubeItem = csvTubeShape.Tag
                                                            tubeItem.OutItems.Add(csv)
                                                            csv.InItems.Add(tubeItem)
                                                        End If

                                                    End If

                                                End If

                                                ' The new tip is the far end reached by the walk,
                                                ' tagged with the last tube reached.
                                                t.Add(com, tubeItem)
                                                ' The branch point is replaced by the far end of its
                                                ' input tube, so the joins move upstream by one
                                                ' branch per pass.
                                                t.Remove(pointAndCount.Point)
                                                found = True
                                                ' Exiting after one join restarts the scan from the
                                                ' first point of the changed list.
                                                Exit For
                                            End If
                                        End If

                                    End If
                                Next i
                            Loop While found = True
                        End If

                        '-----------------主配管が設定されていない場合----------------------------------------------------------
                        If mainTube Is Nothing AndAlso _outdoorUnits.Count = 1 AndAlso _outdoorUnits.ItemAt(0).OutItems.Count = 1 AndAlso TypeOf _outdoorUnits.ItemAt(0).OutItems(0) Is Tube Then
                            ' The fallback takes the single outdoor unit's only output when the
                            ' joins produced no candidate.
                            mainTube = _outdoorUnits.ItemAt(0).OutItems(0)
                        End If

                        If Not mainTube Is Nothing And _outdoorUnits.Count = 1 AndAlso mainTube.OutItems.Count > 0 Then
                            If TypeOf mainTube.OutItems(0) Is Branch Then
                                ' Only the first output of the main tube is checked for a branch.
                                Dim branchItem As Branch = mainTube.OutItems(0)
                                ' The branch right after the main tube of a single outdoor unit is
                                ' flagged as on the outdoor side, which the ice storage step below
                                ' checks.
                                branchItem.IsConnectOutdoorUnit = True
                            End If
                        End If

                        _mainTube = mainTube

                        If Not _mainTube Is Nothing Then

                            Dim tmpFixedDivision As FixedDataObjects.FixedOutdoorUnitDivision = Nothing

                            ' The division of _setOutdoorUnit takes priority over
                            ' OutdoorUnitDivision when reading the ice storage mode.
                            If Not _setOutdoorUnit Is Nothing Then

                                tmpFixedDivision = _setOutdoorUnit.Division

                            Else

                                tmpFixedDivision = OutdoorUnitDivision

                            End If

                            '冷却水タンクの共用モードの場合、冷却水タンクに繋がないように主配管の向きを変更する
                            If (tmpFixedDivision.IceThemalStorageUnitModeKey = IceThermalStorageUnitModeKeys.共用) And (_iceThermalStorageUnits.Count > 0) Then

                                ' In shared mode only the first ice storage unit is relinked, and
                                ' its links are cleared first.
                                _iceThermalStorageUnits.ItemAt(0).InItems.Clear()
                                _iceThermalStorageUnits.ItemAt(0).OutItems.Clear()
                                ' The direction is changed only for a main tube with no output and
                                ' exactly one input.
                                If (_mainTube.OutItems.Count = 0) And (_mainTube.InItems.Count = 1) Then

                                    Dim com As SdoPoint
                                    If TypeOf _mainTube.InItems(0) Is Branch Then
                                        Dim branchItem As Branch = _mainTube.InItems(0)
                                        com = If(branchItem.Shape.Pin.Identical(_mainTube.Shape.Vertexes.Item(0)), _mainTube.Shape.Vertexes.Item(_mainTube.Shape.Vertexes.Count - 1), _mainTube.Shape.Vertexes.Item(0))
                                    ElseIf TypeOf _mainTube.InItems(0) Is OutdoorUnit Then
                                        Dim outdoorUnitItem As OutdoorUnit = _mainTube.InItems(0)
                                        com = If(outdoorUnitItem.Shape.Pin.Identical(_mainTube.Shape.Vertexes.Item(0)), _mainTube.Shape.Vertexes.Item(_mainTube.Shape.Vertexes.Count - 1), _mainTube.Shape.Vertexes.Item(0))
                                    End If

                                    Dim shape5 As SdoShape
                                    ' An ice storage unit image on the unit layer must lie at the
                                    ' main tube's far end.
                                    shape5 = sdoWrapper.SearchSdoShapeEx(_sdoPage, com, ReservedLayerKeys.Unit, SdoShapeTypes.イメージ, Nothing)
                                    If Not shape5 Is Nothing AndAlso TypeOf shape5.Tag Is IceThermalStorageUnit Then
                                        Dim iceThermalStorageUnitItem As IceThermalStorageUnit = shape5.Tag

                                        Dim idx As Integer
                                        Dim connectPoint As SdoPoint
                                        ' idx is the storage unit port at the main tube's far end.
                                        If shape5.SearchFunctionPoint(com, 0, False, idx, connectPoint) Then

                                            ' The main tube feeds the storage unit.
                                            _mainTube.OutItems.Add(iceThermalStorageUnitItem)
                                            iceThermalStorageUnitItem.InItems.Add(_mainTube)
                                            For i As Integer = 0 To shape5.FunctionPoints.Count - 1
                                                If Not i = idx Then
                                                    Dim com2 As SdoPoint

                                                    com2 = shape5.FunctionPoints.Item(i).Location
                                                    Dim tubeShape As SdoShape
                                                    tubeShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, com2, ReservedLayerKeys.RefrigerantTubing, Nothing, Nothing)
                                                    If Not tubeShape Is Nothing AndAlso TypeOf tubeShape.Tag Is Tube Then
                                                        Dim tubeItem As Tube = tubeShape.Tag
                                                        ' Only a tube with no input yet is taken. It then
                                                        ' leaves the storage unit.
                                                        If tubeItem.InItems.Count = 0 Then
                                                            tubeItem.InItems.Add(iceThermalStorageUnitItem)
                                                            iceThermalStorageUnitItem.OutItems.Add(tubeItem)
                                                            ' The old main tube loses its flag and its main
                                                            ' colour, and the tube leaving the storage unit
                                                            ' becomes _mainTube. The new tube's flag is set
                                                            ' after the ice storage step.
                                                            _mainTube.IsMainTube = False
                                                            _mainTube.Shape.LineColor = SpgDrawingConfig.RefrigerantTube_2way

                                                            _mainTube = tubeItem

                                                        End If
                                                    End If
                                                    ' Only the first function point other than idx is
                                                    ' tried, whether or not its tube qualified.
                                                    Exit For

                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            Else  '冷却水タンクの別置モード(通常モード)の場合、

                                ' Separate mode. Ice storage tubes are joined at branches like the
                                ' outdoor side. The last tube out is linked to the branch where it
                                ' ends, unless that branch is already flagged as on the outdoor
                                ' side.
                                Dim endTube As Tube = Nothing
                                Dim pt As SdoPoint
                                ' t is emptied again, since the indoor-side tips are no longer
                                ' needed.
                                t.Clear()
                                For Each iceThermalStorageUnitItem As IceThermalStorageUnit In _iceThermalStorageUnits
                                    iceThermalStorageUnitItem.InItems.Clear()
                                    iceThermalStorageUnitItem.OutItems.Clear()
                                    Dim foundShape As SdoShape
                                    ' Each ice storage unit's tube is searched at its pin, the
                                    ' same way as an outdoor tube.
                                    foundShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, iceThermalStorageUnitItem.Shape.Pin, layerKey, SdoShapeTypes.直角ポリライン, Nothing)
                                    If Not foundShape Is Nothing AndAlso TypeOf foundShape.Tag Is Tube Then
                                        Dim tubeItem As Tube = foundShape.Tag
                                        iceThermalStorageUnitItem.OutItems.Add(tubeItem)
                                        tubeItem.InItems.Add(iceThermalStorageUnitItem)
                                        ' Tubes from storage units are flagged as on the ice
                                        ' storage side.
                                        tubeItem.IsConnectIceThermalStorageUnit = True

                                        If foundShape.Vertexes.Item(0).Identical(iceThermalStorageUnitItem.Shape.Pin) Then
                                            pt = foundShape.Vertexes.Item(foundShape.Vertexes.Count - 1)
                                        Else
                                            pt = foundShape.Vertexes.Item(0)
                                        End If

                                        t.Add(pt, tubeItem)
                                        ' With one ice storage unit, endTube is its own tube and
                                        ' pt is its far end. With several, endTube is reset and
                                        ' then taken from the last branch join.
                                        endTube = tubeItem

                                    End If

                                Next iceThermalStorageUnitItem

                                If _iceThermalStorageUnits.Count > 1 Then

                                    endTube = Nothing
                                    Dim connectedIceBranch As Boolean
                                    Do

                                        connectedIceBranch = False

                                        For i As Integer = 0 To t.Count - 1
                                            Dim pointAndCount As SdoPointAndCount = t(i)

                                            If pointAndCount.Count = 2 Then

                                                Dim branchShape As SdoShape
                                                ' Tips meet at a branch image, as on the outdoor
                                                ' side.
                                                branchShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, pointAndCount.Point, ReservedLayerKeys.Branch, SdoShapeTypes.イメージ, Nothing)

                                                If Not branchShape Is Nothing AndAlso TypeOf branchShape.Tag Is Branch Then

                                                    Dim branchItem As Branch = branchShape.Tag
                                                    For Each obj As Object In pointAndCount.Tags
                                                        ' Both tips become branch inputs and are flagged as
                                                        ' on the ice storage side.
                                                        branchItem.InItems.Add(obj)
                                                        If TypeOf obj Is Tube Then
                                                            Dim tubeItem As Tube = obj
                                                            tubeItem.OutItems.Add(branchItem)
                                                            tubeItem.IsConnectIceThermalStorageUnit = True     '冷却水タンクとの繋がり
                                                        End If
                                                    Next

                                                    branchItem.IsConnectIceThermalStorageUnit = True
                                                    Dim sdoShape2 As SdoShape
                                                    ' Excluding the branch inputs returns the tube
                                                    ' leaving the branch.
                                                    sdoShape2 = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, pointAndCount.Point, ReservedLayerKeys.RefrigerantTubing, Nothing, branchItem.InItems)

                                                    If Not sdoShape2 Is Nothing Then

                                                        Dim tubeItem As Tube = sdoShape2.Tag

                                                        tubeItem.InItems.Add(branchItem)
                                                        ' endTube follows the last tube leaving a joined
                                                        ' branch.
                                                        endTube = tubeItem
                                                        branchItem.OutItems.Add(tubeItem)

                                                        If sdoShape2.Vertexes.Item(0).Identical(pointAndCount.Point) Then
                                                            pt = sdoShape2.Vertexes.Item(sdoShape2.Vertexes.Count - 1)
                                                        Else
                                                            pt = sdoShape2.Vertexes.Item(0)
                                                        End If

                                                        t.Add(pt, tubeItem)
                                                        ' The consumed point is replaced by the far end, pt,
                                                        ' of the outgoing tube.
                                                        t.Remove(pointAndCount.Point)

                                                        connectedIceBranch = True
                                                        Exit For

                                                    End If

                                                End If

                                            End If

                                        Next i

                                    Loop While connectedIceBranch = True

                                End If

                                If Not endTube Is Nothing Then

                                    Dim branchShape As SdoShape
                                    ' pt still holds the far end of endTube. A branch image there
                                    ' is where the ice storage line meets the rest of the tubing.
                                    branchShape = sdoWrapper.SearchSdoShapeEx(_sdoPage, pt, ReservedLayerKeys.Branch, SdoShapeTypes.イメージ, Nothing)

                                    If Not branchShape Is Nothing AndAlso TypeOf branchShape.Tag Is Branch Then

                                        Dim branchItem As Branch = branchShape.Tag

                                        ' A branch already flagged as on the outdoor side gets no
                                        ' ice storage links.
                                        If Not branchItem.IsConnectOutdoorUnit Then

                                            branchItem.InItems.Add(endTube)
                                            endTube.OutItems.Add(branchItem)

                                            endTube.IsConnectIceThermalStorageUnit = True
                                            branchItem.IsConnectIceThermalStorageUnit = True

                                            If Not mainTube Is Nothing Then
                                                ' The main tube is added as an input only if one of
                                                ' its ends lies on the branch pin. The outgoing tube
                                                ' is then searched among tubes not in the branch
                                                ' inputs.
                                                If branchItem.Shape.Pin.Identical(mainTube.Shape.Vertexes.Item(0)) Or branchItem.Shape.Pin.Identical(mainTube.Shape.Vertexes.Item(mainTube.Shape.Vertexes.Count - 1)) Then
                                                    branchItem.InItems.Add(mainTube)
                                                    mainTube.OutItems.Add(branchItem)
                                                End If

                                                '分岐にメイン配管を追加した後、分岐の先の配管を繋ぐ
                                                Dim targetShape As SdoShape
                                                ' Excluding the branch inputs, which now include
                                                ' endTube and possibly the main tube, returns the
                                                ' tube leaving the branch.
                                                targetShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, branchItem.Shape.Pin, ReservedLayerKeys.RefrigerantTubing, Nothing, branchItem.InItems)
                                                If Not targetShape Is Nothing AndAlso TypeOf targetShape.Tag Is Tube Then
                                                    Dim targetTube As Tube = targetShape.Tag

                                                    targetTube.InItems.Add(branchItem)
                                                    branchItem.OutItems.Add(targetTube)

                                                End If

                                            End If

                                        End If

                                    End If

                                End If

                            End If

                            ' Set again after the ice storage step because _mainTube may have been
                            ' replaced there.
                            _mainTube.IsMainTube = True

                            ' The main tube correction and the compound valve relinking run only
                            ' when compound valves exist.
                            If _compoundSolenoidValves.Count > 0 Then
                                Dim result As Boolean = False
                                Dim correctPoint As SdoPoint
                                ' Finds the downstream end of the main tube. If its first input is
                                ' an outdoor unit or branch, that is the end not on that input's
                                ' pin; otherwise it is the end nearer its first output.
                                If _mainTube.InItems.Count > 0 Then

                                    ' When the first input is an outdoor unit, correctPoint is the
                                    ' main tube's end away from the unit's pin. If neither end
                                    ' lies on the pin, result stays False and the distance rule
                                    ' below decides.
                                    If TypeOf _mainTube.InItems(0) Is OutdoorUnit Then

                                        If _mainTube.Shape.Vertexes.Item(0).Equals(DirectCast(_mainTube.InItems(0), OutdoorUnit).Shape.Pin) Then
                                            correctPoint = _mainTube.Shape.Vertexes.Item(_mainTube.Shape.Vertexes.Count - 1)
                                            result = True
                                        ElseIf _mainTube.Shape.Vertexes.Item(_mainTube.Shape.Vertexes.Count - 1).Equals(DirectCast(_mainTube.InItems(0), OutdoorUnit).Shape.Pin) Then
                                            correctPoint = _mainTube.Shape.Vertexes.Item(0)
                                            result = True
                                        End If

                                    ElseIf TypeOf _mainTube.InItems(0) Is Branch Then

                                        ' The same rule applies to a branch input, using the
                                        ' branch pin.
                                        If _mainTube.Shape.Vertexes.Item(0).Equals(DirectCast(_mainTube.InItems(0), Branch).Shape.Pin) Then
                                            correctPoint = _mainTube.Shape.Vertexes.Item(_mainTube.Shape.Vertexes.Count - 1)
                                            result = True
                                        ElseIf _mainTube.Shape.Vertexes.Item(_mainTube.Shape.Vertexes.Count - 1).Equals(DirectCast(_mainTube.InItems(0), Branch).Shape.Pin) Then
                                            correctPoint = _mainTube.Shape.Vertexes.Item(0)
                                            result = True
                                        End If

                                    End If
                                End If

                                ' Example: vertexes (0, 0) and (100, 0) with the output pin at
                                ' (95, 0) give distances 95 and 5, so (100, 0) is chosen. An
                                ' output of any other type is measured from (0, 0).
                                If Not result AndAlso _mainTube.OutItems.Count > 0 Then
                                    ' outPoint is the pin of the main tube's first output.
                                    Dim outPoint As SdoPoint
                                    If TypeOf _mainTube.OutItems(0) Is Branch Then
                                        outPoint = DirectCast(_mainTube.OutItems(0), Branch).Shape.Pin
                                    ElseIf TypeOf _mainTube.OutItems(0) Is HeaderJoint Then
                                        outPoint = DirectCast(_mainTube.OutItems(0), HeaderJoint).Shape.Pin
                                    ElseIf TypeOf _mainTube.OutItems(0) Is CompoundSolenoidValve Then
                                        outPoint = DirectCast(_mainTube.OutItems(0), CompoundSolenoidValve).Shape.Pin
                                    ElseIf TypeOf _mainTube.OutItems(0) Is SolenoidValve Then
                                        outPoint = DirectCast(_mainTube.OutItems(0), SolenoidValve).Shape.Pin
                                    ElseIf TypeOf _mainTube.OutItems(0) Is Reducer Then
                                        outPoint = DirectCast(_mainTube.OutItems(0), Reducer).Shape.Pin
                                    Else
                                        outPoint = New SdoPoint(0.0, 0.0)
                                    End If

                                    Dim pointDistance1 As Double = SdoTools.GetPointDistance(_mainTube.Shape.Vertexes.Item(0), outPoint)
                                    Dim pointDistance2 As Double = SdoTools.GetPointDistance(_mainTube.Shape.Vertexes.Item(_mainTube.Shape.Vertexes.Count - 1), outPoint)
                                    ' When both distances are equal, the last vertex is chosen.
                                    If pointDistance1 < pointDistance2 Then
                                        correctPoint = _mainTube.Shape.Vertexes.Item(0)
                                        result = True
                                    Else
                                        correctPoint = _mainTube.Shape.Vertexes.Item(_mainTube.Shape.Vertexes.Count - 1)
                                        result = True
                                    End If
                                End If

                                ' When no correctPoint was found, the main tube is not passed to
                                ' CorrectTubeConnectedState, but the valves are still relinked.
                                If result Then
                                    ' The main tube and its downstream end go to
                                    ' CorrectTubeConnectedState before the compound valves are
                                    ' relinked.
                                    CorrectTubeConnectedState(_mainTube, correctPoint)
                                End If

                                ' Each compound valve's 3-way side is linked again from scratch.
                                ' tubeList and pointList are reused for its two 3-way ports.
                                For Each compoundSolenoidValveItem As CompoundSolenoidValve In _compoundSolenoidValves
                                    ' index counts the 3-way ports at which a tube was found, from
                                    ' 0 to 2.
                                    Dim index As Integer = 0
                                    ' Only the 3-way side is reset. The 2-way outputs linked in
                                    ' the first valve pass are kept.
                                    compoundSolenoidValveItem.InItems.Clear()
                                    compoundSolenoidValveItem.Out3WayTube = Nothing
                                    tubeList.Clear()
                                    pointList.Clear()
                                    Dim tubeItem As Tube = Nothing
                                    For i2 As CSVKitFunctionPointKeys = CSVKitFunctionPointKeys.inout3way1 To 1
                                        Dim foundShape As SdoShape
                                        Dim point1 As SdoPoint

                                        point1 = compoundSolenoidValveItem.Shape.FunctionPoints.Item(i2).Location
                                        ' InItems was just cleared, so the search excludes
                                        ' nothing.
                                        foundShape = sdoWrapper.SearchSdoPolylineShapeByVertex(_sdoPage, point1, ReservedLayerKeys.RefrigerantTubing, Nothing, compoundSolenoidValveItem.InItems)

                                        If Not foundShape Is Nothing AndAlso TypeOf foundShape.Tag Is Tube Then
                                            index += 1
                                            tubeItem = foundShape.Tag

                                            tubeList.Add(tubeItem)
                                            pointList.Add(point1)
                                        End If
                                    Next i2
                                    ' With one 3-way tube, that tube is the input and there is no
                                    ' 3-way outlet.
                                    If index = 1 Then
                                        '一方向しか空いてない
                                        tubeItem.OutItems.Add(compoundSolenoidValveItem)
                                        compoundSolenoidValveItem.InItems.Add(tubeItem)
                                        compoundSolenoidValveItem.Out3WayTube = Nothing
                                    ElseIf index = 2 Then
                                        '二方向の点を取る
                                        Dim i As Integer = 0
                                        ' With two 3-way tubes, the one with a 二方弁 upstream is the
                                        ' input and the other becomes Out3WayTube. Otherwise a
                                        ' tube whose first output is a solenoid valve or indoor
                                        ' unit becomes Out3WayTube and the other is the input. If
                                        ' neither tube matches, Out3WayTube stays Nothing.
                                        Do
                                            ' Each of the two tubes is tried as the candidate in
                                            ' turn, starting with i = 0.
                                            Dim inTube As Tube
                                            inTube = tubeList(i)
                                            If GetTopConnectedObjectType(inTube, ObjectTypeKeys.二方弁, Nothing) Then

                                                inTube.OutItems.Add(compoundSolenoidValveItem)
                                                compoundSolenoidValveItem.InItems.Add(inTube)

                                                Dim outTube As Tube '三方弁でない方
                                                ' 1 - i picks the other tube, so with i = 0 it is
                                                ' tubeList(1).
                                                outTube = tubeList(1 - i)
                                                If Not outTube.InItems.Contains(compoundSolenoidValveItem) Then outTube.InItems.Add(compoundSolenoidValveItem)
                                                compoundSolenoidValveItem.Out3WayTube = outTube
                                                Dim rep As SdoPoint
                                                ' rep is the port where the outlet tube was found,
                                                ' so CorrectTubeConnectedState receives that tube's
                                                ' other end.
                                                rep = DirectCast(pointList(1 - i), SdoPoint)
                                                If outTube.Shape.Vertexes.Item(0).Identical(rep) Then
                                                    ' The end of the 3-way outlet tube away from the
                                                    ' valve port is passed to CorrectTubeConnectedState.
                                                    CorrectTubeConnectedState(outTube, outTube.Shape.Vertexes.Item(outTube.Shape.Vertexes.Count - 1))
                                                ElseIf outTube.Shape.Vertexes.Item(outTube.Shape.Vertexes.Count - 1).Identical(rep) Then
                                                    CorrectTubeConnectedState(outTube, outTube.Shape.Vertexes.Item(0))
                                                End If
                                                Exit Do

                                            ElseIf inTube.OutItems.Count > 0 AndAlso (TypeOf inTube.OutItems(0) Is SolenoidValve Or TypeOf inTube.OutItems(0) Is IndoorUnit) Then
                                                inTube.InItems.Add(compoundSolenoidValveItem)
                                                compoundSolenoidValveItem.Out3WayTube = inTube
                                                Dim outTube As Tube '三方弁でない方
                                                outTube = tubeList(1 - i)
                                                If Not outTube.OutItems.Contains(compoundSolenoidValveItem) Then outTube.OutItems.Add(compoundSolenoidValveItem)
                                                compoundSolenoidValveItem.InItems.Add(outTube)
                                                Dim rep As SdoPoint
                                                ' Here inTube is the outlet, so its own port,
                                                ' pointList(i), is the one used.
                                                rep = DirectCast(pointList(i), SdoPoint)
                                                If inTube.Shape.Vertexes.Item(0).Identical(rep) Then
                                                    CorrectTubeConnectedState(inTube, inTube.Shape.Vertexes.Item(inTube.Shape.Vertexes.Count - 1))
                                                ElseIf inTube.Shape.Vertexes.Item(inTube.Shape.Vertexes.Count - 1).Identical(rep) Then
                                                    CorrectTubeConnectedState(inTube, inTube.Shape.Vertexes.Item(0))
                                                End If
                                                Exit Do

                                            End If

                                            ' If the first tube matched neither rule, the second
                                            ' is tried, and the loop then ends.
                                            i += 1
                                        Loop While i <= 1

                                    End If

                                Next compoundSolenoidValveItem

                            End If

                        End If
                    End If
                End If
            End If

            ' Reached only when the linking above finished without an exception.
            _tubingError = False

            ' Tube types are recalculated only for 3-way divisions. Otherwise every tube keeps the
            ' 2-way type and colour given at the start.
            If OutdoorUnitDivision.Is3way Then
                ' Outdoor units with no outputs are skipped.
                For Each outdoorUnitItem As OutdoorUnit In _outdoorUnits
                    If outdoorUnitItem.OutItems.Count > 0 Then
                        ' Only the first output of each outdoor unit is passed to RefreshTubeType.
                        RefreshTubeType(outdoorUnitItem.OutItems.Item(0))

                    End If
                Next

                '分岐から出る配管の種類を、その先に繋がる弁により決定する
                For Each branchItem As Branch In _branches
                    ' Every output of every branch is checked, whichever path linked it.
                    For i As Integer = 0 To branchItem.OutItems.Count - 1
                        ' Only tube outputs get a type. Other objects at a branch outlet are
                        ' skipped.
                        If GetObjectType(branchItem.OutItems.Item(i)) = ObjectTypeKeys.配管 Then
                            Dim tubeItem As Tube
                            tubeItem = branchItem.OutItems.Item(i)
                            ' A branch outlet is 3-way when a solenoid valve or compound solenoid
                            ' valve lies below it, otherwise 2-way. This runs after
                            ' RefreshTubeType, so branch outlets end with the type set here.
                            If GetBottomConnectedObjectType(tubeItem, ObjectTypeKeys.電磁弁) OrElse GetBottomConnectedObjectType(tubeItem, ObjectTypeKeys.集合電磁弁) Then
                                tubeItem.Type = TubeTypes._3Way
                                tubeItem.Shape.LineColor = SpgDrawingConfig.RefrigerantTube_3way
                            Else
                                tubeItem.Type = TubeTypes._2Way
                                tubeItem.Shape.LineColor = SpgDrawingConfig.RefrigerantTube_2way
                            End If
                        End If
                    Next i
                Next branchItem
            End If


            ' Restores the visibility saved before the links were cleared.
            _sdoPage.Layers(1).Visible = bSpPointLayer
            _sdoPage.Layers(13).Visible = bUnitLayer
            _sdoPage.Layers(11).Visible = bAccessoryLayer


        End Sub

#End Region

    End Class

End Namespace
