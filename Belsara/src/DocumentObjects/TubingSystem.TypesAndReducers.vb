' Part of the tubing-system class that handles reducers and upstream tracing of the piping graph.
' Two undo handlers put tubes around a reducer back to their buffered lengths and re-derive their
' size-up flags and indices; both then refresh model numbers and the information layer.
' setDevideReducer splits one tube shape into a front and a rear tube at the middle of its longest
' segment and places a new reducer image there. RefreshEq1600TubesAndBranches walks upstream from
' each dual-fed indoor unit with GetTopConnectedTubesAndBranches to fill the class's eq1600 tube,
' branch and outdoor-unit collections.
Imports Talvato
Imports Belsara.DrawingObjects


Namespace DocumentObjects

#Region "接続系統"

    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

        ''' <summary>
        ''' Side selector for connection lookups such as GetTubeConnectObject; 上流 is 1 and 下流
        ''' follows as 2.
        ''' </summary>
        Public Enum InOutKeys As Integer
            上流 = 1
            下流
        End Enum

        ''' <summary>
        ''' Reasons a tube can be sized up, numbered from 1; setDevideReducer acts only on デルタL40超
        ''' and 主配管50超.
        ''' </summary>
        Public Enum SizeUpKinds As Integer
            相当長90超 = 1
            主配管50超
            係数12超
            デルタL40超
        End Enum

        Public Delegate Sub ErrorListChangedEventHandler()
        Public Delegate Sub ResultChangedEventHandler()

        ''' <summary>
        ''' Additional-charge amounts per category, each stored as a Decimal and again as a display
        ''' string.
        ''' </summary>
        Public Structure AddChargeResult
            Dim TubeAddCharge As Decimal
            Dim OutdoorUnitsAddCharge As Decimal
            Dim IndoorUnitsAddCharge As Decimal

            Dim StorageUnitsAddCharge As Decimal

            Dim SystemAddCharge As Decimal
            Dim TotalAddCharge As Decimal

            Dim TubeAddChargeStr As String
            Dim OutdoorUnitsAddChargeStr As String
            Dim IndoorUnitsAddChargeStr As String
            Dim StorageUnitsAddChargeStr As String
            Dim SystemAddChargeStr As String
            Dim TotalAddChargeStr As String
        End Structure

        ''' <summary>
        ''' Per-tube working record holding a total length, a front length and two rear lengths,
        ''' plus one flag per size-up reason.
        ''' </summary>
        Private Structure tubeData
            Public length As Double
            Public frontLength As Double
            Public rearLength_1 As Double
            Public rearLength_2 As Double
            Public isEquiv90 As Boolean
            Public isDeltaL As Boolean
            Public isMain50 As Boolean
            Public isCoef12 As Boolean
        End Structure

        ''' <summary>
        ''' Working record tying an indoor unit to a path length, its tube list, its capacity and
        ''' the lengths removed under the delta-40 and main-50 rules.
        ''' </summary>
        Private Structure upData
            Public iu As IndoorUnit
            Public length As Double
            Public tbList As List(Of Tube)
            Public iuCapacity As Double
            Public removedDelta40Length As Double
            Public removedMain50Length As Double
        End Structure


        ''' <summary>
        ''' Does nothing unless the outdoor unit group is one of the listed 2WAY or building-multi
        ''' groups and the reducer was sized up for delta L. Both undo buffers must also be
        ''' positive, and both sides must be tubes.
        ''' </summary>
        Public Sub CheckDeltaLReducerUndo(ByVal rd As Reducer)

            If Me.OutdoorUnitDivision IsNot Nothing Then
                If Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX4_2WAY OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用 OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX5_2WAY OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UXPR5_2WAY OrElse _
                     Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_ULR5_2WAY OrElse _
                    Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル Then

                    ' Zeroing both undo buffers further down makes this test fail on a repeat
                    ' call, so each buffered undo is applied only once.
                    If rd.IsDeltaLSizeUpped AndAlso _
                            rd.UndoBufLength_IN > 0 AndAlso rd.UndoBufLength_OUT > 0 AndAlso _
                            rd.InItems.Count > 0 AndAlso TypeOf rd.InItems(0) Is Tube AndAlso _
                            rd.OutItems.Count > 0 AndAlso TypeOf rd.OutItems(0) Is Tube Then

                        Dim tbIN As Tube = CType(rd.InItems(0), Tube)
                        Dim bkLen As Double = tbIN.SizeUpedByMain50Length
                        ' The upstream tube takes back its buffered length, then its size-up is
                        ' recomputed from index 0 by the delta-L rule.
                        tbIN.Length = rd.UndoBufLength_IN
                        tbIN.SizeUpIndex = 0
                        tbIN.SizeUpByDeltaLOver40m()
                        tbIN.SizeTextResetFlg = True

                        Dim tbOUT As Tube = CType(rd.OutItems(0), Tube)
                        tbOUT.Length = rd.UndoBufLength_OUT
                        ' When another reducer sits downstream, the tube after it takes tbOUT's
                        ' base master so both stay on the same pipe spec.
                        If GetTubeConnectObject(tbOUT, InOutKeys.下流) = ObjectTypeKeys.レデューサー Then
                            Dim nextTube As Tube
                            Dim rde As Reducer = CType(tbOUT.OutItems(0), Reducer)

                            nextTube = GetReducerConnectTube(rde, InOutKeys.下流)
                            If nextTube IsNot Nothing Then
                                nextTube.BaseMaster = tbOUT.BaseMaster
                            End If

                        End If

                        ' The downstream tube keeps a main-50 size-up only when it shares the main
                        ' tube's base master, main length is over 50 m, and the upstream tube
                        ' carries the double-reducer flag. Every other case clears its index and
                        ' special flags.
                        If tbOUT.BaseMaster IsNot Nothing AndAlso tbOUT.BaseMaster Is _mainTube.BaseMaster Then
                            If Check_MainLength50mOver() = True Then
                                If tbIN.DoubleAddReducer = True Then
                                    tbOUT.ChangeSizeUpIndex(False)
                                    tbOUT.SizeUpedByMain50 = True
                                End If
                            Else
                                tbOUT.SizeUpIndex = 0
                                Call Me.ResetTubeSizeupSpecialFlag(tbOUT)
                            End If
                        Else
                            tbOUT.SizeUpIndex = 0
                            Call Me.ResetTubeSizeupSpecialFlag(tbOUT)
                        End If
                        tbOUT.SizeTextResetFlg = True

                        rd.UndoBufLength_IN = 0.0
                        rd.UndoBufLength_OUT = 0.0

                        ' Model numbers and automatic size-ups are recomputed before the
                        ' information layer is redrawn so the display shows the restored lengths.
                        Me.RefreshModelNumbers()
                        Me.RefreshAllAutoSizeUp(False)

                        Me.RefreshInformationLayer(SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)

                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' In renewal mode only the listed groups continue; in other modes the method stops when
        ''' the main tube is already sized up. The undo itself runs only when the reducer was sized
        ''' up by the main-50 rule, both buffers are positive and both sides are tubes.
        ''' </summary>
        Public Sub CheckMain50ReducerUndo(ByVal rd As Reducer)

            If Me.OutdoorUnitDivision IsNot Nothing Then
                If Me.OperationMode = OperationModeKeys.リニューアル Then
                    Select Case Me.OutdoorUnitDivision.GroupKey
                        Case OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル, OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用 _
                                , OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル _
                                , OutdoorUnitGroupKeys.PAC_ULR5_2WAY _
                                , OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                        Case Else
                            Exit Sub
                    End Select
                Else
                    If Me.IsMainTubeSizeUpped() Then Exit Sub
                End If

                If rd.IsMain50SizeUpped AndAlso rd.UndoBufLength_IN > 0 AndAlso rd.UndoBufLength_OUT > 0 AndAlso _
                    rd.InItems.Count > 0 AndAlso TypeOf rd.InItems(0) Is Tube AndAlso _
                    rd.OutItems.Count > 0 AndAlso TypeOf rd.OutItems(0) Is Tube Then

                    Dim tbIN As Tube = CType(rd.InItems(0), Tube)
                    ' The upstream tube gets its buffered length and clean flags, then is sized up
                    ' again. The argument to ChangeSizeUpIndex is the coefficient-over-12 check,
                    ' and the tube is marked as sized up by main 50.
                    tbIN.Length = rd.UndoBufLength_IN
                    tbIN.SizeUpIndex = 0
                    ResetTubeSizeupSpecialFlag(tbIN)
                    If CheckCoef_Over12() Then
                        tbIN.ChangeSizeUpIndex(True)
                    Else
                        tbIN.ChangeSizeUpIndex(False)
                    End If
                    tbIN.SizeUpedByMain50 = True
                    tbIN.SizeTextResetFlg = True

                    Dim tbOUT As Tube = CType(rd.OutItems(0), Tube)
                    ' The downstream tube is restored to its buffered length with no size-up and
                    ' no special flags.
                    tbOUT.Length = rd.UndoBufLength_OUT
                    tbOUT.SizeUpIndex = 0
                    ResetTubeSizeupSpecialFlag(tbOUT)
                    tbOUT.SizeTextResetFlg = True

                    ' Clearing the buffers stops the guard above from passing again for this
                    ' reducer.
                    rd.UndoBufLength_IN = 0.0
                    rd.UndoBufLength_OUT = 0.0

                    Me.RefreshModelNumbers()
                    Me.RefreshInformationLayer(SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)

                End If
            End If
        End Sub


        ''' <summary>
        ''' Clears all five size-up markers the undo and split paths rely on, including the stored
        ''' main-50 length and the double-reducer flag.
        ''' </summary>
        Private Sub ResetTubeSizeupSpecialFlag(ByRef tb As Tube)

            tb.SizeUpedByMain50 = False
            tb.SizeUpedByMain50Length = 0
            tb.DoubleAddReducer = False
            tb.SizeUpedByDeltaL = False
            tb.SizeUpedByDelta = False

        End Sub

        ''' <summary>
        ''' Handles only the delta-L-over-40 and main-50 kinds; every other kind returns at once.
        ''' The target's shape is cut at a midpoint, fLength goes to the front part and rLength to a
        ''' new rear tube. A reducer is placed at the cut.
        ''' </summary>
        Private Sub setDevideReducer(ByRef target As Tube, ByVal fLength As Double, ByVal rLength As Double, _
                                   ByVal sizeupKind As SizeUpKinds)
            Select Case sizeupKind
                Case SizeUpKinds.デルタL40超, SizeUpKinds.主配管50超

                Case SizeUpKinds.係数12超
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
            ' An existing size-up is reset first, so the block below runs for every accepted
            ' target.
            If target.SizeUpped Then
                target.SizeUpIndex = 0
            End If
            If target.SizeUpped = False Then
                CType(target.Shape, Belsara.DrawingObjects.SdoShape).Refresh()

                ' The new tube key is one above the largest existing key, and never below 2
                ' because the search starts at 1.
                Dim tubesMaxKey As Integer = 1
                For Each tb As Tube In Me._tubes
                    If tubesMaxKey < tb.Key Then
                        tubesMaxKey = tb.Key
                    End If
                Next
                Dim rearTube As Tube = Me._tubes.Add(tubesMaxKey + 1)
                Dim senLinear As Belsara.DrawingObjects.SdoPolylineShape = Me._sdoPage.Shapes.AddRightAnglePolylineShape(-1)
                senLinear.LayerKey = target.Shape.LayerKey
                rearTube.Shape = senLinear
                senLinear.Tag = rearTube

                rearTube.SizeUpIndex = 0

                Dim gokei As Double = 0.0
                Dim kijyunVx As Integer = 0
                Dim ekigoki As Double = 0.0

                Dim edge1 As New Belsara.DrawingObjects.SdoPoint(target.Shape.Vertexes.Item(0).X, target.Shape.Vertexes.Item(0).Y)
                Dim vertexes As New Belsara.DrawingObjects.SdoPoints(target.Shape.Vertexes.Count)
                Dim sp As New Belsara.DrawingObjects.SdoPoint
                Dim tubVertexes As Belsara.DrawingObjects.SdoPoints = target.Shape.Vertexes

                ' sp becomes the pin of whatever feeds the tube, whether an outdoor unit, branch,
                ' reducer or solenoid valve. It is used to find which end of the polyline is
                ' upstream.
                If target.InItems.Count > 0 Then
                    Dim inObj As Object = target.InItems(0)
                    Select Case GetObjectType(inObj)
                        Case ObjectTypeKeys.室外機
                            Dim ou As OutdoorUnit = CType(inObj, OutdoorUnit)
                            If ou.Shape IsNot Nothing Then
                                sp = ou.Shape.Pin
                            End If
                        Case ObjectTypeKeys.分岐菅
                            Dim br As Branch = CType(inObj, Branch)
                            If br.Shape IsNot Nothing Then
                                sp = br.Shape.Pin
                            End If
                        Case ObjectTypeKeys.レデューサー
                            Dim rdc As Reducer = CType(inObj, Reducer)
                            If rdc.Shape IsNot Nothing Then
                                sp = rdc.Shape.Pin
                            End If
                        Case ObjectTypeKeys.電磁弁
                            Dim sv As SolenoidValve = CType(inObj, SolenoidValve)
                            If sv.Shape IsNot Nothing Then
                                sp = sv.Shape.Pin
                            End If
                    End Select
                End If

                'First loop from 0 point of the tube To other points. first point is most closed point from tube data.
                Dim startIdx As Integer = 0
                Dim endIdx As Integer = tubVertexes.Count - 1
                Dim stepIdx As Integer = 1
                ' If vertex 0 is not at the upstream pin, the points are copied in reverse order.
                ' That way vertexes always runs from the upstream end.
                If Not tubVertexes.Item(0).Identical(sp) Then
                    startIdx = tubVertexes.Count - 1
                    endIdx = 0
                    stepIdx = -1
                End If
                For idxB As Integer = startIdx To endIdx Step stepIdx
                    vertexes.Add(tubVertexes.Item(idxB).X, tubVertexes.Item(idxB).Y)
                Next idxB
                tubVertexes = Nothing

                'Second loop from 0 point of the tube To other points. second point is most far point from tube data.
                Dim vCalced As Belsara.DrawingObjects.SdoPoints = vertexes
                ' Finds the longest segment between consecutive points; kijyunVx is the index of
                ' its first point. A strictly greater test keeps the earliest segment when lengths
                ' tie.
                For idxC As Integer = 0 To vCalced.Count - 2
                    ekigoki = System.Math.Sqrt((System.Math.Pow(vCalced.Item(idxC).X - vCalced.Item(idxC + 1).X, 2) + _
                        System.Math.Pow(vCalced.Item(idxC).Y - vCalced.Item(idxC + 1).Y, 2)))
                    If ekigoki > gokei Then
                        gokei = ekigoki
                        kijyunVx = idxC
                    End If
                Next idxC

                'Calc RefPoint and rearPoint and assign to rearLinear
                edge1 = New Belsara.DrawingObjects.SdoPoint(vCalced.Item(kijyunVx))
                ' The longest length is rounded and cut down to a multiple of 10 before halving.
                ' For example, 137.4 rounds to 137, 137 \ 10 is 13, so gokei is 130 and the cut
                ' lies 65 from the segment start.
                gokei = ((Math.Round(gokei) \ 10) * 10)
                ' Segments are treated as axis-aligned. Equal X means a vertical segment, so only
                ' Y moves, toward the next point. For example, from (0,200) to (0,50) the length
                ' is 150, half is 75, Y falls, and edge1 becomes (0,125).
                If vCalced.Item(kijyunVx).X = vCalced.Item(kijyunVx + 1).X Then
                    edge1.Y = edge1.Y + _
                        If(vCalced.Item(kijyunVx).Y > vCalced.Item(kijyunVx + 1).Y, -1, 1) * gokei * 0.5
                Else
                    edge1.X = edge1.X + _
                        If(vCalced.Item(kijyunVx).X > vCalced.Item(kijyunVx + 1).X, -1, 1) * gokei * 0.5
                End If
                ' The rear tube's polyline starts at the cut point and continues through every
                ' vertex after the split segment.
                senLinear.Vertexes.Add(edge1)
                For lineP1 As Integer = kijyunVx + 1 To vCalced.Count - 1
                    senLinear.Vertexes.Add(vCalced.Item(lineP1))
                Next
                senLinear.Refresh()
                vCalced = Nothing

                'Third joint branch's line points.
                Dim vTube As Belsara.DrawingObjects.SdoPoints = target.Shape.Vertexes
                ' The original shape is rebuilt as the front part, keeping vertices 0 to kijyunVx
                ' from the upstream-ordered copy and ending at the cut point.
                vTube.Clear()
                For vtIdx As Integer = 0 To kijyunVx
                    vTube.Add(vertexes.Item(vtIdx))
                Next
                vTube.Add(edge1)
                vTube = Nothing

                target.Shape.Refresh()
                ' The rear tube inherits the target's base master; the target keeps only the front
                ' length and is sized up again from index 0.
                rearTube.Length = rLength
                rearTube.BaseMaster = target.BaseMaster
                target.Length = fLength
                target.SizeUpIndex = 0
                Select Case sizeupKind
                    Case SizeUpKinds.デルタL40超
                        target.SizeUpByDeltaLOver40m()
                        target.SizeUpedByDeltaL = True
                        target.SizeUpedByMain50 = False
                    Case SizeUpKinds.主配管50超
                        target.ChangeSizeUpIndex(False)
                        target.SizeUpedByMain50 = True
                        target.SizeUpedByDeltaL = False
                End Select

                ' Any size label is removed from the page and the comment list and flagged for
                ' re-creation, because the old text no longer matches the shortened tube.
                If Not target.SizeText Is Nothing Then
                    Me._sdoPage.Shapes.Remove(CType(target.SizeText.Shape, Belsara.DrawingObjects.SdoShape), True)
                    Me._comments.Remove(target.SizeText)
                    target.SizeTextResetFlg = True
                End If

                ' The reducer key is one above the largest existing reducer key, starting from 0.
                Dim key As Integer = 0
                For Each rd As Reducer In Me._reducers
                    If rd.Key > key Then key = rd.Key
                Next
                Dim newReducer As Reducer = Me._reducers.Add(key + 1)

                Dim sdoPic As Belsara.DrawingObjects.SdoImageShape = Nothing

                sdoPic = Me._root.MainWindow.SdoWrapper.SpgAddSdoImageShape(Me._sdoPage.Shapes, _
                                                                                New Belsara.DrawingObjects.SdoPoint(0, 0), "reducer_top", _
                                                                                ObjectTypeKeys.レデューサー, ReservedLayerKeys.Unit)
                ' The reducer image is pinned at the cut point shared by the front and rear tubes.
                ' The following refreshes rebuild branches and connections, which is presumably
                ' how the new reducer is linked to both tubes.
                sdoPic.LayerKey = 11
                sdoPic.Pin = edge1
                sdoPic.Refresh()
                newReducer.Shape = sdoPic
                sdoPic.Tag = newReducer
                Me.RefreshBranch()
                Me.RefreshConnections()
                Me.RefreshModelNumbers()
            End If
        End Sub

#Region "テスト"

        ''' <summary>
        ''' True only for a tube other than the main tube, in a system with more than one outdoor
        ''' unit, whose upstream object is an outdoor unit.
        ''' </summary>
        Public Function IsOutdoorUnitConnectTube(ByVal tb As Tube) As Boolean
            Dim ret As Boolean = False
            If tb IsNot Nothing AndAlso Me._mainTube IsNot Nothing Then
                If tb IsNot Me._mainTube AndAlso Me._outdoorUnits.Count > 1 Then
                    If Me.GetTubeConnectObject(tb, InOutKeys.上流) = ObjectTypeKeys.室外機 Then
                        ret = True
                    End If
                End If
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Looks at the tube's downstream items and stops at the first indoor unit whose unit size
        ''' is between 22 and 56 inclusive. That unit's gas and liquid pipe sizes are written back.
        ''' The ByRef sizes stay untouched when the result is False, and the main tube always gives
        ''' False.
        ''' </summary>
        Public Function IsIndoorUnitConnectTube22_56(ByVal tb As Tube, ByRef GasPipeSize As Decimal, ByRef LiquidPipeSize As Decimal) As Boolean
            Dim ret As Boolean = False
            If tb IsNot Nothing AndAlso Me._mainTube IsNot Nothing Then
                If tb IsNot Me._mainTube Then
                    For Each obj As Object In tb.OutItems
                        If TypeOf obj Is IndoorUnit Then
                            Dim iu As IndoorUnit = CType(obj, IndoorUnit)
                            If iu.Master.UnitSize >= 22 And iu.Master.UnitSize <= 56 Then
                                ret = True
                                GasPipeSize = iu.Master.GasPipeSize
                                LiquidPipeSize = iu.Master.LiquidPipeSize
                                Exit For
                            End If
                        End If
                    Next
                End If
            End If
            Return ret
        End Function

#End Region

        ''' <summary>
        ''' All five eq1600 collections are emptied first, so they describe only the current layout.
        ''' They are filled only for UX equipment 1600 systems with indoor units present.
        ''' </summary>
        Public Sub RefreshEq1600TubesAndBranches()
            Me._eq1600Tubes1.Clear()
            Me._eq1600Tubes2.Clear()
            Me._eq1600branches1.Clear()
            Me._eq1600branches2.Clear()
            Me._eq1600Ous1.Clear()
            Dim tmpOus As New List(Of OutdoorUnit)()
            If Me.OutdoorUnitDivision IsNot Nothing AndAlso Me.IsUXEquipment1600 Then
                If Me.IndoorUnits.Count > 0 AndAlso Me.IndoorUnits.Count > 0 Then
                    Dim iu As IndoorUnit
                    For Each iu In Me.IndoorUnits
                        ' Only indoor units fed by exactly two items are traced. Each feed is
                        ' followed upstream, and the path that reaches the typical outdoor unit
                        ' goes into set 1.
                        If iu.InItems.Count = 2 Then
                            tmpOus.Clear()
                            Call GetTopConnectedTubesAndBranches(iu.InItems(0), Me._eq1600Tubes1, Me._eq1600branches1, tmpOus)
                            ' When the first feed reaches the typical unit, its outdoor units go
                            ' into _eq1600Ous1 and the second feed goes into set 2.
                            If tmpOus.Contains(Me.OutdoorUnits.Typical) Then
                                Me._eq1600Ous1.AddRange(tmpOus)
                                Call GetTopConnectedTubesAndBranches(iu.InItems(1), Me._eq1600Tubes2, Me._eq1600branches2, tmpOus)
                            Else
                                ' Otherwise the first feed's results are dropped from set 1, that
                                ' feed is traced again into set 2, and the second feed is traced
                                ' into set 1 along with its outdoor units.
                                Me._eq1600Tubes1.Clear()
                                Me._eq1600branches1.Clear()
                                Call GetTopConnectedTubesAndBranches(iu.InItems(0), Me._eq1600Tubes2, Me._eq1600branches2, tmpOus)
                                Call GetTopConnectedTubesAndBranches(iu.InItems(1), Me._eq1600Tubes1, Me._eq1600branches1, Me._eq1600Ous1)
                            End If
                        End If
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Recursively follows InItems upstream from startObj until it reaches outdoor units or
        ''' items with no feed. Along the way it adds copies of visited tubes and branches, keyed as
        ''' in the source, to the given collections. Outdoor units at the top go into endOus.
        ''' </summary>
        Public Sub GetTopConnectedTubesAndBranches(ByVal startObj As Object, _
                                                   ByRef tubes As Tubes, ByRef branches As Branches, _
                                                   ByRef endOus As List(Of OutdoorUnit))
            Select Case GetObjectType(startObj)
                Case ObjectTypeKeys.室外機
                    Dim ou As OutdoorUnit = CType(startObj, OutdoorUnit)
                    endOus.Add(ou)
                Case ObjectTypeKeys.配管
                    Dim tb As Tube = CType(startObj, Tube)
                    tubes.Add(tb.Key)
                    ' The copy is made with Import, and the three renewal pipe values are then set
                    ' from the source tube explicitly.
                    tubes(tb.Key).Import(tb, False)
                    tubes(tb.Key).RenewalLiquidPipe = tb.RenewalLiquidPipe
                    tubes(tb.Key).RenewalGazPipe = tb.RenewalGazPipe
                    tubes(tb.Key).RenewalDischargePipe = tb.RenewalDischargePipe
                    If tb.InItems.Count > 0 Then
                        GetTopConnectedTubesAndBranches(tb.InItems(0), tubes, branches, endOus)
                    End If
                Case ObjectTypeKeys.分岐菅
                    Dim br As Branch = CType(startObj, Branch)
                    branches.Add(br.Key)
                    branches(br.Key).Import(br, False)
                    ' Branches are the only nodes that follow every incoming item; the other node
                    ' types follow only their first.
                    If br.InItems.Count > 0 Then
                        For Each obj As Object In br.InItems
                            GetTopConnectedTubesAndBranches(obj, tubes, branches, endOus)
                        Next
                    End If
                Case ObjectTypeKeys.ヘッダー
                    Dim hj As HeaderJoint = CType(startObj, HeaderJoint)
                    If hj.InItems.Count > 0 Then
                        GetTopConnectedTubesAndBranches(hj.InItems(0), tubes, branches, endOus)
                    End If
                Case ObjectTypeKeys.電磁弁
                    Dim sv As SolenoidValve = CType(startObj, SolenoidValve)
                    If sv.InItems.Count > 0 Then
                        GetTopConnectedTubesAndBranches(sv.InItems(0), tubes, branches, endOus)
                    End If
                Case ObjectTypeKeys.レデューサー
                    Dim rdc As Reducer = CType(startObj, Reducer)
                    If rdc.InItems.Count > 0 Then
                        GetTopConnectedTubesAndBranches(rdc.InItems(0), tubes, branches, endOus)
                    End If
                Case ObjectTypeKeys.集合電磁弁
                    Dim csv As CompoundSolenoidValve = CType(startObj, CompoundSolenoidValve)
                    If csv.InItems.Count > 0 Then
                        GetTopConnectedTubesAndBranches(csv.InItems(0), tubes, branches, endOus)
                    End If
                ' An ice storage unit ends the walk with nothing recorded, and so does any object
                ' type not listed here.
                Case ObjectTypeKeys.氷蓄熱ユニット

                Case ObjectTypeKeys.室内機
                    Dim iu As IndoorUnit = CType(startObj, IndoorUnit)
                    If iu.InItems.Count > 0 Then
                        GetTopConnectedTubesAndBranches(iu.InItems(0), tubes, branches, endOus)
                    End If
                Case ObjectTypeKeys.トリプル
                    Dim tpb As TripleBranch = CType(startObj, TripleBranch)
                    If tpb.InItems.Count > 0 Then
                        GetTopConnectedTubesAndBranches(tpb.InItems(0), tubes, branches, endOus)
                    End If
            End Select
        End Sub

    End Class

#End Region

End Namespace
