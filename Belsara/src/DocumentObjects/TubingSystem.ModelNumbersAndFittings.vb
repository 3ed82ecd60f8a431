' Keeps the model numbers, fittings and images of a refrigerant tubing system in step with its
' drawn network of tubes, branches, reducers, valves and header joints. Each object records its
' neighbours in InItems (upstream) and OutItems (downstream), and most lookups here read only the
' first entry of those lists. RefreshModelNumbers is the main pass. It sizes the main tube and
' then the other tubes, caps them against the main tube, and copies sizes across reducers. It then
' sizes valves, triple branches, header joints and branches, and turns each fitting's image to
' match the tube ends at its pin. CorrectTubeConnectedState rebuilds missing branch links by
' walking tubes that share a point, AutoCreateRAPValve attaches selector valves to indoor-unit
' feed tubes, and AutoCreateCleanlessPipingKit discards and recreates the cleanless piping kit
' objects for each outdoor unit.
Imports Talvato.SpgGlobalModule
Imports Belsara.FixedDataObjects
Imports Belsara.DrawingObjects
Imports Talvato.CalculationObjects
Imports Belsara.DocumentObjects.General
Imports Belsara.DocumentObjects.Summary
Imports System.Windows.Forms
Imports C1.C1Pdf
Imports System.Drawing
Imports C1.Win.C1FlexGrid

Namespace DocumentObjects

    Partial Friend Class TubingSystem
        Inherits Belsara.DocumentObjects.DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

        '分岐菅から配管への接続の修正を行う
        Private Function CorrectTubeConnectedState(ByVal tb As Tube, ByVal pt As Belsara.DrawingObjects.SdoPoint) As Boolean
            ' Links a tube that has no downstream item to the branch drawn at pt. It then recurses
            ' into every other tube whose first or last vertex lies on pt, so a chain of tube,
            ' branch and tube is linked outward from the starting point.
            Dim ret As Boolean = False
            ' Only tubes with an empty OutItems are repaired, and this check also ends the
            ' recursion. The starting tube gets the branch in its OutItems before the loop, so a
            ' recursive call that comes back to it does nothing.
            If tb.OutItems.Count = 0 Then
                Dim br As Branch = Nothing

                ' Hit-tests the page at pt on the branch layer, matching only image and
                ' right-angle polyline shapes, and recovers the owning Branch from the shape's
                ' Tag.
                Dim sdoShape As Belsara.DrawingObjects.SdoShape = _
                    Me.Root.MainWindow.SdoWrapper.SearchSdoShapeEx(_sdoPage, pt, _
                    Talvato.SpgGlobalModule.ReservedLayerKeys.Branch, Belsara.DrawingObjects.SdoShapeTypes.イメージ Or _
                    Belsara.DrawingObjects.SdoShapeTypes.直角ポリライン, Nothing)

                If Not sdoShape Is Nothing Then
                    If TypeOf (sdoShape.Tag) Is Branch Then
                        br = CType(sdoShape.Tag, Branch)
                    End If
                End If
                If Not br Is Nothing Then
                    ' A branch that already has an upstream item is left untouched, so only the
                    ' first tube found feeding it can claim it.
                    If br.InItems.Count = 0 Then
                        br.InItems.Add(tb)
                        If Not tb.OutItems.Contains(br) Then tb.OutItems.Add(br)

                        Dim tbtmp As Tube
                        For Each tbtmp In Me._tubes
                            If Not tbtmp Is tb Then
                                Dim ptindex As Integer = -1
                                ' ptindex picks the far end of the neighbouring tube. If the
                                ' neighbour's first vertex touches pt, the walk continues from its
                                ' last vertex, and the reverse if its last vertex touches pt. For
                                ' example, a 4-vertex tube that starts at pt gives ptindex 3.
                                If tbtmp.Shape.Vertexes.Item(0).Equals(pt) Then
                                    ptindex = tbtmp.Shape.Vertexes.Count - 1
                                ElseIf tbtmp.Shape.Vertexes.Item(tbtmp.Shape.Vertexes.Count - 1).Equals(pt) Then
                                    ptindex = 0
                                End If
                                If ptindex <> -1 Then
                                    ' Prevents duplicate downstream links; the neighbour takes the
                                    ' branch as its upstream item only when it has none yet.
                                    If Not br.OutItems.Contains(tbtmp) Then
                                        br.OutItems.Add(tbtmp)
                                        If tbtmp.InItems.Count = 0 Then
                                            tbtmp.InItems.Add(br)
                                        End If
                                    End If
                                    ' Recurses from the neighbour's far end to link whatever
                                    ' branch lies there.
                                    Dim flg As Boolean = CorrectTubeConnectedState(tbtmp, tbtmp.Shape.Vertexes.Item(ptindex))
                                End If
                            End If
                        Next

                    End If
                End If
            End If
            Return ret
        End Function

        '配管などの接続されているシェイプの型式を最新にする
        Public Sub RefreshModelNumbers()

            ' Recomputes the master of every tube and fitting from the current connections and
            ' capacities, then refreshes the fitting images to match the geometry.
            Dim dsw As SPGDSSdoWrapper = Me._root.MainWindow.SdoWrapper
            Dim slKey As Talvato.SpgGlobalModule.ReservedLayerKeys = Talvato.SpgGlobalModule.ReservedLayerKeys.RefrigerantTubing
            Dim tb As Tube = Nothing
            Dim isBrSelect As Boolean = False
            Dim isIceThermalSelect As Boolean = False


            ' totalCapa is the summed cooling capacity of all outdoor units, and it later caps the
            ' indoor-side capacity used to size branches.
            Dim totalCapa As Double = 0
            Dim selectOutdoorUnitNumbers As New Talvato.SpgGlobalModule.SdoPointAndCountArray

            '合計能力を求める
            totalCapa = 0
            ' With no outdoor units the method returns at once, so no sizes or images are
            ' refreshed.
            If Me._outdoorUnits.Count = 0 Then Exit Sub
            For Each ou As OutdoorUnit In Me._outdoorUnits
                totalCapa += ou.GetCapacity(CoolHeatKeys.冷房)
            Next

            '配管の型式などを最新にする

            If Not Me._mainTube Is Nothing Then Me.SetTubeSize(Me._mainTube)

            ' The main tube is sized before this loop so its BaseMaster is current when the other
            ' tubes are compared against it.
            For Each tb In Me._tubes
                ' Tubes fed by a reducer are skipped here because their model is copied later from
                ' the tube above the reducer.
                If tb.InItems.Count > 0 AndAlso TypeOf (tb.InItems(0)) Is Reducer Then
                    '縮小管がある場合にはそこから型式をとってくるので配管はスキップ
                Else

                    If Not tb.Equals(Me._mainTube) Then Me.SetTubeSize(tb)

                    'リニューアルでメインの配管サイズを引き継ぐタイプ以外の場合はスキップ
                    Dim tmpflg As Boolean = True
                    ' Outside renewal mode the capping below always runs. In renewal mode it runs
                    ' only for the listed outdoor unit groups and is skipped for every other
                    ' group.
                    If Me.OperationMode = OperationModeKeys.リニューアル AndAlso Not Me.OutdoorUnitDivision Is Nothing Then
                        Select Case Me.OutdoorUnitDivision.GroupKey
                            Case Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, _
                                 Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル, _
                                 Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, _
                                 Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル, _
                                 Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, _
                                 Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, _
                                 Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, _
                                 Talvato.SpgGlobalModule.OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                                '2013/11/8 次世代機種追加
                            Case Else
                                tmpflg = False
                        End Select
                    End If
                    If tmpflg Then

                        '配管サイズがメインの配管より大きくならないよう調整
                        If Not tb.IsConnectOutdoorUnit AndAlso _
                            (Not tb.Master Is Nothing And Not Me._mainTube Is Nothing) AndAlso Not Me._mainTube.Master Is Nothing Then

                            ' A 2-way tube takes the main tube's whole BaseMaster if either its
                            ' gas or liquid size exceeds the main tube's, and a 3-way tube also
                            ' checks the discharge size. For example, a tube with a larger gas
                            ' size but a smaller liquid size still takes the full main-tube model,
                            ' not just the gas size.
                            If tb.Type = Talvato.SpgGlobalModule.TubeTypes._2Way Then
                                If tb.BaseMaster.GasPipeSize > Me._mainTube.BaseMaster.GasPipeSize Or _
                                    tb.BaseMaster.LiquidPipeSize > Me._mainTube.BaseMaster.LiquidPipeSize Then
                                    tb.BaseMaster = _mainTube.BaseMaster
                                End If
                            ElseIf tb.Type = Talvato.SpgGlobalModule.TubeTypes._3Way Then
                                If tb.BaseMaster.GasPipeSize > Me._mainTube.BaseMaster.GasPipeSize Or _
                                     tb.BaseMaster.LiquidPipeSize > Me._mainTube.BaseMaster.LiquidPipeSize Or _
                                     tb.BaseMaster.DischargePipeSize > Me._mainTube.BaseMaster.DischargePipeSize Then
                                    tb.BaseMaster = _mainTube.BaseMaster
                                End If
                            End If
                        End If
                    End If

                    ' Valve masters are looked up again only for tubes already flagged as carrying
                    ' that valve; the flags themselves are not changed here.
                    If tb.BallValveConnected Then
                        tb.BallValveMaster = Me.FindBallValveMaster(tb)
                    End If
                    If tb.RAPValveConnected Then
                        tb.RAPValveMaster = Me.FindRAPValveMaster(tb)
                    End If
                    If tb.EEEValveConnected Then
                        tb.EEEValveMaster = Me.FindEEEValveMaster(tb)
                    End If
                End If
            Next

            'PAC-B形氷蓄熱エコアイス別置の場合の配管サイズを調整する  2008/11/07
            If Not Me.OutdoorUnitDivision Is Nothing AndAlso Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形氷蓄熱エコアイス別置 AndAlso Me._indoorUnits.Count = 4 Then

                '氷蓄熱ユニットを見つける  (最初に見つかった配管)
                Dim masterIceThermalTube As Belsara.FixedDataObjects.FixedTube = Nothing
                ' This block applies only to the ice-storage separate-unit group with exactly four
                ' indoor units. The first ice storage unit whose first downstream item is a tube
                ' supplies the reference model.
                For Each ist As IceThermalStorageUnit In Me._iceThermalStorageUnits
                    If ist.OutItems.Count > 0 AndAlso _
                       Talvato.SpgGlobalModule.GetObjectType(ist.OutItems(0)) = ObjectTypeKeys.配管 Then
                        masterIceThermalTube = CType(ist.OutItems(0), Tube).Master
                        Exit For
                    End If
                Next
                If Not masterIceThermalTube Is Nothing Then
                    '分岐菅の主配管と一致する型番を計算する
                    For Each tb In Me._tubes
                        ' Every tube running from one branch to another is reset to the catalogue
                        ' tube that matches the reference gas and liquid sizes, with 0 passed as
                        ' the third size.
                        If tb.InItems.Count > 0 AndAlso _
                           Talvato.SpgGlobalModule.GetObjectType(tb.InItems(0)) = ObjectTypeKeys.分岐菅 AndAlso _
                           tb.OutItems.Count > 0 AndAlso _
                           Talvato.SpgGlobalModule.GetObjectType(tb.OutItems(0)) = ObjectTypeKeys.分岐菅 Then

                            tb.BaseMaster = Belsara.FixedDataObjects.FixedDatas.Tubes.Find(masterIceThermalTube.GasPipeSize, masterIceThermalTube.LiquidPipeSize, 0)
                        End If
                    Next
                End If

            End If

            '縮小管から配管集計を行っていた場合には縮小管の上下にある配管と同じ型式にしておく
            If Me._reducers.Count > 0 Then

                ' Runs after all sizing so the upstream tube's BaseMaster is final. Each tube
                ' below a reducer takes the model of the tube feeding that reducer, which is why
                ' such tubes were skipped in the first loop.
                For Each tb In Me._tubes
                    If tb IsNot Nothing AndAlso tb.InItems.Count > 0 AndAlso TypeOf tb.InItems(0) Is Reducer Then
                        Dim rctmp As Reducer = CType(tb.InItems(0), Reducer)
                        If rctmp.InItems.Count > 0 AndAlso TypeOf rctmp.InItems(0) Is Tube Then
                            '   縮小管から配管の集計を行っているパターン
                            '   縮小管の上流にある菅と同じ型式にする
                            Dim tbtmp As Tube = CType(rctmp.InItems(0), Tube)
                            tb.BaseMaster = tbtmp.BaseMaster
                        End If
                    End If

                Next
            End If

            '電磁弁
            Dim sov As SolenoidValve
            ' Solenoid valves are sized only after the tubes have their final models.
            For Each sov In Me._solenoidValves
                Me.SetSolenoidValveSize(sov)
            Next

            '2008/05/14  多岐管式冷媒分配ユニットのみ
            Dim csov As CompoundSolenoidValve
            ' Compound solenoid valves are sized in a separate pass from the plain solenoid
            ' valves.
            For Each csov In Me._compoundSolenoidValves
                Me.SetCompoundSolenoidValveSize(csov)
            Next

            '三分岐
            Dim trbr As TripleBranch
            ' triBr caches the first catalogue branch flagged as triple in the division's branch
            ' group. The search runs at most once, every triple branch gets the same master, and
            ' that master stays Nothing when no entry matches.
            Dim triBr As Belsara.FixedDataObjects.FixedBranch = Nothing

            For Each trbr In Me._tripleBranches
                If triBr Is Nothing Then
                    For Each brt As Belsara.FixedDataObjects.FixedBranch In Belsara.FixedDataObjects.FixedDatas.Branches
                        If brt.GroupKey = Me.OutdoorUnitDivision.BranchGroupKey AndAlso brt.IsTriple Then
                            triBr = brt
                            Exit For
                        End If
                    Next
                End If
                trbr.Master = triBr
            Next

            '縮小管
            Dim rc As Reducer
            ' pt0 is the end of the upstream tube that touches the reducer pin and pt1 is the next
            ' vertex along it, so the image follows the tube's last segment. For example, pt0
            ' (10,10) and pt1 (10,40) share X and pt1.Y is greater, so reducer_top is used.
            For Each rc In Me._reducers
                If rc.InItems.Count > 0 AndAlso TypeOf (rc.InItems(0)) Is Tube Then
                    Dim rctb As Tube = CType(rc.InItems(0), Tube)
                    Dim pt0 As SdoPoint = New SdoPoint
                    Dim pt1 As SdoPoint = New SdoPoint
                    If rctb.Shape.Vertexes.Item(0).Identical(rc.Shape.Pin) Then
                        pt0 = rctb.Shape.Vertexes.Item(0)
                        pt1 = rctb.Shape.Vertexes.Item(1)
                    Else
                        pt0 = rctb.Shape.Vertexes.Item(rctb.Shape.Vertexes.Count - 1)
                        pt1 = rctb.Shape.Vertexes.Item(rctb.Shape.Vertexes.Count - 2)
                    End If
                    If pt0.X = pt1.X Then
                        If pt1.Y > pt0.Y Then
                            rc.Shape.Image = Me._root.ImageManager.GetImage("reducer_top")
                        Else
                            rc.Shape.Image = Me._root.ImageManager.GetImage("reducer_bottom")
                        End If
                    ElseIf pt1.X > pt0.X Then
                        rc.Shape.Image = Me._root.ImageManager.GetImage("reducer_right")
                    Else
                        rc.Shape.Image = Me._root.ImageManager.GetImage("reducer_left")
                    End If
                Else
                    ' A reducer without an upstream tube falls back to the top image.
                    rc.Shape.Image = Me._root.ImageManager.GetImage("reducer_top")
                End If
                ' Redraws the reducer so the newly chosen image takes effect on the page.
                rc.Shape.Refresh()
            Next

            Dim headjoint As HeaderJoint
            ' A header joint whose upstream tube fits no catalogue range gets a Nothing master.
            For Each headjoint In Me._headerJoints
                headjoint.Master = Me.SetHeaderSize(headjoint)
            Next

            '二重分岐管
            Dim br As Branch
            For Each br In Me._branches
                Dim fbCapa As Double = 0
                Dim fbSetTeesMode As Boolean = False
                ' fbSetTeesMode marks a branch on the outdoor side of a system with more than one
                ' outdoor unit. Such a branch is fed either directly by an outdoor unit or by
                ' another outdoor-side branch, and it is sized from outdoor capacity instead of
                ' indoor capacity.
                If Me._outdoorUnits.Count > 1 AndAlso br.IsConnectOutdoorUnit Then
                    If br.InItems.Count > 0 AndAlso TypeOf (br.InItems(0)) Is Tube Then
                        Dim tbtmp As Tube = CType(br.InItems(0), Tube)
                        If tbtmp.InItems.Count > 0 Then
                            If TypeOf (tbtmp.InItems(0)) Is OutdoorUnit Then
                                '   室外機から直接
                                fbSetTeesMode = True
                            ElseIf TypeOf (tbtmp.InItems(0)) Is Branch Then
                                '   上流が二重分岐管
                                Dim Brtmp As Branch = CType(tbtmp.InItems(0), Branch)
                                If Brtmp.IsConnectOutdoorUnit Then
                                    fbSetTeesMode = True
                                End If
                            End If
                        End If
                    End If
                End If
                If fbSetTeesMode Then
                    ' When the branch feeds the main tube and a set outdoor unit exists, that
                    ' unit's rated cooling capacity is used: the 50 Hz value for a 50 Hz cycle,
                    ' otherwise the 60 Hz value.
                    If Not Me.SetOutdoorUnit Is Nothing AndAlso _
                        br.OutItems.Count > 0 AndAlso TypeOf (br.OutItems(0)) Is Tube AndAlso _
                        br.OutItems(0) Is Me._mainTube Then
                        fbCapa = If(Me._ownerCollection.Document.Properties.Cycle = CycleKeys.Hz50, Me.SetOutdoorUnit.Cool50Hz, Me.SetOutdoorUnit.Cool60Hz)
                    End If
                    ' A capacity of zero falls back to the outdoor units connected above the
                    ' branch. This happens when there is no set unit, the branch feeds another
                    ' tube, or the rating is zero.
                    If fbCapa = 0 Then fbCapa = Me.GetTopConnectedOutdoorUnitsCapacity(br)

                Else
                    ' Indoor-side branches are sized from the indoor capacity below them, capped
                    ' at totalCapa. For example, 56 below with 45 of outdoor capacity sizes the
                    ' branch for 45.
                    fbCapa = Me.GetBottomConnectedIndoorUnitsCapacity(br, False, Nothing)
                    If fbCapa > totalCapa Then fbCapa = totalCapa
                End If
                br.Master = Me.SetBranchSize(fbCapa, br)

                If Not br.Shape Is Nothing Then

                    ' Outside renewal mode the master alone decides the image. In renewal mode
                    ' UseTeesImage overrides it: a tees master keeps the branch image when
                    ' UseTeesImage is false, and a non-tees master gets the tees image when it is
                    ' true.
                    If Not br.Master Is Nothing Then
                        If br.Master.IsTees Then
                            If Me.OperationMode = OperationModeKeys.リニューアル AndAlso Not br.UseTeesImage Then
                                Me.SetBanchImage(br)
                            Else
                                Me.SetTeesImage(br, True)
                            End If
                        Else
                            If Me.OperationMode = OperationModeKeys.リニューアル AndAlso br.UseTeesImage Then
                                Me.SetTeesImage(br, False)
                            Else
                                Me.SetBanchImage(br)
                            End If
                        End If
                    End If
                ElseIf Not br.Shape Is Nothing Then
                    If br.IsConnectOutdoorUnit Then
                        Me.SetTeesImage(br, True)
                    Else
                        Me.SetBanchImage(br)
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Ors together the directions in which each connected tube leaves the branch pin and
        ''' points the tees image at a side with no tube. Every in and out item is cast to Tube, so
        ''' the branch must connect only tubes.
        ''' </summary>
        Private Sub SetTeesImage(ByVal br As Branch, ByVal orgFlg As Boolean)
            '分岐菅やリニューアルの間接膨張の集合配管の分岐部のイメージを回転させる

            Dim dir As Talvato.SpgGlobalModule.TubeDirectionKeys = Talvato.SpgGlobalModule.TubeDirectionKeys.None
            Dim polyline As Belsara.DrawingObjects.SdoPolylineShape
            Dim tb As Tube = Nothing
            polyline = Nothing
            Dim i As Integer
            For i = 0 To br.InItems.Count - 1
                tb = CType(br.InItems(i), Tube)
                polyline = tb.Shape
                Dim pt0 As Belsara.DrawingObjects.SdoPoint
                Dim pt1 As Belsara.DrawingObjects.SdoPoint
                ' pt0 is the tube end on the branch pin and pt1 its neighbouring vertex; if the
                ' first vertex does not match the pin, the last vertex is assumed to sit on it.
                If br.Shape.Pin.Equals(polyline.Vertexes.Item(0)) Then
                    pt0 = polyline.Vertexes.Item(0)
                    pt1 = polyline.Vertexes.Item(1)
                Else
                    pt0 = polyline.Vertexes.Item(polyline.Vertexes.Count - 1)
                    pt1 = polyline.Vertexes.Item(polyline.Vertexes.Count - 2)
                End If
                dir = dir Or GetLineDirection(pt0, pt0, pt1)
            Next
            For i = 0 To br.OutItems.Count - 1

                tb = CType(br.OutItems(i), Tube)
                polyline = tb.Shape
                Dim pt0 As Belsara.DrawingObjects.SdoPoint
                Dim pt1 As Belsara.DrawingObjects.SdoPoint
                If br.Shape.Pin.Equals(polyline.Vertexes.Item(0)) Then
                    pt0 = polyline.Vertexes.Item(0)
                    pt1 = polyline.Vertexes.Item(1)
                Else
                    pt0 = polyline.Vertexes.Item(polyline.Vertexes.Count - 1)
                    pt1 = polyline.Vertexes.Item(polyline.Vertexes.Count - 2)
                End If
                dir = dir Or GetLineDirection(pt0, pt0, pt1)
            Next

            ' Sides are tested in the order Left, Top, Right, so the first free side wins and all
            ' four occupied falls through to tees_top. For example, tubes on the top, right and
            ' bottom leave the Left bit clear, and tees_right is chosen.
            If (dir And Talvato.SpgGlobalModule.TubeDirectionKeys.Left) = 0 Then
                br.Shape.Image = Me._root.ImageManager.GetImage("tees_right")
            ElseIf (dir And Talvato.SpgGlobalModule.TubeDirectionKeys.Top) = 0 Then
                br.Shape.Image = Me._root.ImageManager.GetImage("tees_bottom")

            ElseIf (dir And Talvato.SpgGlobalModule.TubeDirectionKeys.Right) = 0 Then
                br.Shape.Image = Me._root.ImageManager.GetImage("tees_left")

            Else
                br.Shape.Image = Me._root.ImageManager.GetImage("tees_top")

            End If
        End Sub

        ''' <summary>
        ''' Orients the branch image from one tube: the only downstream tube when there is exactly
        ''' one, otherwise the first upstream tube. No image change happens when neither is a tube
        ''' or the tube has no shape.
        ''' </summary>
        Private Sub SetBanchImage(ByVal br As Branch)
            Dim tb As Tube = Nothing
            If br.OutItems.Count = 1 AndAlso TypeOf (br.OutItems(0)) Is Tube Then
                tb = CType(br.OutItems(0), Tube)
            ElseIf br.InItems.Count > 0 AndAlso TypeOf (br.InItems(0)) Is Tube Then
                tb = CType(br.InItems(0), Tube)
            End If
            If Not tb Is Nothing Then
                If Not tb.Shape Is Nothing Then
                    'イメージが描かれる
                    Dim polyline As Belsara.DrawingObjects.SdoPolylineShape = tb.Shape
                    Dim pt0 As Belsara.DrawingObjects.SdoPoint
                    Dim pt1 As Belsara.DrawingObjects.SdoPoint
                    ' The pin is matched with Identical, whereas SetTeesImage uses Equals; when
                    ' the first vertex does not match, the last vertex is taken as the end on the
                    ' pin.
                    If br.Shape.Pin.Identical(polyline.Vertexes.Item(0)) Then
                        pt0 = polyline.Vertexes.Item(0)
                        pt1 = polyline.Vertexes.Item(1)
                    Else
                        pt0 = polyline.Vertexes.Item(polyline.Vertexes.Count - 1)
                        pt1 = polyline.Vertexes.Item(polyline.Vertexes.Count - 2)
                    End If
                    ' The direction of the tube's end segment relative to the pin selects one of
                    ' four images; any other direction value leaves the current image as it is.
                    Dim dir As Talvato.SpgGlobalModule.TubeDirectionKeys = Talvato.SpgGlobalModule.GetLineDirection(br.Shape.Pin, pt0, pt1)
                    Select Case dir
                        Case Talvato.SpgGlobalModule.TubeDirectionKeys.Left
                            '左
                            br.Shape.Image = Me._root.ImageManager.GetImage("branch_left")

                        Case Talvato.SpgGlobalModule.TubeDirectionKeys.Top
                            '上
                            br.Shape.Image = Me._root.ImageManager.GetImage("branch_top")

                        Case Talvato.SpgGlobalModule.TubeDirectionKeys.Right
                            '右
                            br.Shape.Image = Me._root.ImageManager.GetImage("branch_right")

                        Case Talvato.SpgGlobalModule.TubeDirectionKeys.Bottom
                            '下
                            br.Shape.Image = Me._root.ImageManager.GetImage("branch_bottom")

                    End Select
                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns the first catalogue header joint in the division's header group whose gas and
        ''' liquid ranges both contain the upstream tube's master sizes. Nothing is returned when
        ''' there is no upstream tube, the tube has no master, or no range fits.
        ''' </summary>
        Public Function SetHeaderSize(ByVal hj As HeaderJoint) As Belsara.FixedDataObjects.FixedHeaderJoint
            Dim retObj As Belsara.FixedDataObjects.FixedHeaderJoint = Nothing

            If hj.InItems.Count > 0 AndAlso TypeOf (hj.InItems(0)) Is Tube Then
                Dim tb As Tube = CType(hj.InItems(0), Tube)
                If Not tb.Master Is Nothing Then
                    For Each hjm As Belsara.FixedDataObjects.FixedHeaderJoint In Belsara.FixedDataObjects.FixedDatas.HeaderJoints
                        If hjm.GroupID = Me.OutdoorUnitDivision.HeaderBranchGroupKey Then
                            Select Case Me.OutdoorUnitDivisionID
                                Case 10038, 15027
                                    ' For the two listed division IDs, a joint also has to carry
                                    ' the same tube type flag as the tube.
                                    If tb.Type <> hjm.TubeTypeBitFlg Then Continue For

                            End Select
                            ' Both bounds are inclusive. For example, a gas size equal to MaxGas
                            ' still matches, provided the liquid size is also within its range.
                            If tb.Master.GasPipeSize >= hjm.MinGas And _
                               tb.Master.GasPipeSize <= hjm.MaxGas And _
                               tb.Master.LiquidPipeSize >= hjm.MinLiquid And _
                               tb.Master.LiquidPipeSize <= hjm.MaxLiquid Then
                                retObj = hjm
                                Exit For
                            End If
                        End If
                    Next

                End If
            End If

            Return retObj

        End Function

        ''' <summary>
        ''' For divisions that are not 3-way, attaches a RAP selector valve to the tube that feeds
        ''' each indoor unit. The valve key comes from the indoor unit's master, key 1 or key 2
        ''' depending on whether AttachedRAPValveIndex is 0.
        ''' </summary>
        Public Sub AutoCreateRAPValve()
            'RAP選択弁
            If Me.OutdoorUnitDivision Is Nothing Then Exit Sub
            If Not Me.OutdoorUnitDivision.Is3way Then
                Dim indr As IndoorUnit
                For Each indr In Me._indoorUnits
                    If Not indr.Master Is Nothing Then
                        Dim rapvc As Integer = 0
                        If Me.OutdoorUnitDivision.AttachedRAPValveIndex = 0 Then
                            rapvc = indr.Master.RAPValveKey1
                        Else
                            rapvc = indr.Master.RAPValveKey2
                        End If

                        '2008/02/21 ハイブリッドシステムの時にはキャリア数なのか能力なのかを判別してRAP選択弁を選ぶ処理を加える
                        Select Case Me.OutdoorUnitDivision.GroupKey
                            Case OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, _
                                OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル
                                ' For the two hybrid groups, the listed indoor division keys
                                ' replace the master's valve key with fixed catalogue keys; other
                                ' indoor divisions keep the key chosen above.
                                If indr.Master.DivisionKey = 10173 OrElse indr.Master.DivisionKey = 10175 Then
                                    rapvc = 7
                                ElseIf indr.Master.DivisionKey = 10174 OrElse indr.Master.DivisionKey = 10172 Then
                                    rapvc = 6
                                End If
                            Case Else

                        End Select

                        ' A key of 0, or one missing from the catalogue, attaches nothing. Units
                        ' that do not qualify keep whatever valve state their tube already has.
                        If rapvc > 0 AndAlso Belsara.FixedDataObjects.FixedDatas.RAPValves.Contains(rapvc) Then
                            ' The valve goes only on a tube that is the indoor unit's single
                            ' upstream item and that itself has exactly one upstream item that is
                            ' not an outdoor unit.
                            If indr.InItems.Count = 1 AndAlso TypeOf (indr.InItems(0)) Is Tube Then
                                Dim tb As Tube = CType(indr.InItems(0), Tube)
                                If tb.InItems.Count = 1 AndAlso Not TypeOf (tb.InItems(0)) Is OutdoorUnit Then
                                    tb.RAPValveConnected = True
                                    tb.RAPValveMaster = Belsara.FixedDataObjects.FixedDatas.RAPValves(rapvc)

                                    ' RAPValvePosIndex is the start vertex of the segment next to
                                    ' the indoor unit: 0 when the tube begins at the unit's pin,
                                    ' otherwise the second-to-last vertex. For example, a 5-vertex
                                    ' tube ending at the unit gives 3.
                                    If tb.Shape.Vertexes.Item(0).Equals(indr.Shape.Pin) Then
                                        tb.RAPValvePosIndex = 0
                                    Else
                                        tb.RAPValvePosIndex = tb.Shape.Vertexes.Count - 2
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End Sub

        '洗浄レス配管キット
        Public Sub AutoCreateCleanlessPipingKit()

            ' Existing kits are always removed first and the collection cleared, so each call
            ' rebuilds from scratch; without a division only the removal happens.
            Dim rebuildData As Boolean = False
            If Me.OutdoorUnitDivision Is Nothing Then rebuildData = True

            Dim cleanless As CleanlessPipingKit

            For Each cleanless In Me._cleanlessPipingKits
                If Not cleanless.Shape Is Nothing AndAlso Me._sdoPage.Shapes.Contains(cleanless.Shape.Key) Then
                    ' The parent link is cleared before removal so the kit shape is detached from
                    ' its outdoor unit.
                    Me._sdoPage.Shapes.Item(cleanless.Shape.Key).ParentShapeKey = -1
                    Me._sdoPage.Shapes.Remove(cleanless.Shape.Key, False)
                End If
            Next
            Me._cleanlessPipingKits.Clear()

            If rebuildData Then Exit Sub

            For Each outdr As OutdoorUnit In Me._outdoorUnits
                ' Each outdoor unit whose master names a kit gets exactly one kit object, with its
                ' master found by model name.
                If Not outdr.Master Is Nothing AndAlso outdr.Master.CleanlessPipingKit <> "" Then

                    ' Built-in kits, as reported by IsNaizo, get a drawn marker shape; other kits
                    ' are created as data only, with no shape.
                    If Belsara.FixedDataObjects.FixedDatas.CleanlessPipingKits.IsNaizo(outdr.Master.CleanlessPipingKit) Then
                        Dim naizo As CleanlessPipingKit = Nothing
                        naizo = Me._cleanlessPipingKits.Add()
                        naizo.OutdoorUnitKey = outdr.Key
                        naizo.Master = Belsara.FixedDataObjects.FixedDatas.CleanlessPipingKits.FindModelName(outdr.Master.CleanlessPipingKit)

                        ' The marker sits at the outdoor unit's pin X, offset 5 in Y from the
                        ' unit's bottom-left point, and is anchored by its own bottom-left corner.
                        Dim imgsh As SdoImageShape = _sdoPage.Shapes.AddImage(New SdoPoint(outdr.Shape.Pin.X, outdr.Shape.GetLeftBottomPoint.Y + 5), _
                                                                              Me._root.ImageManager.GetImage("cleanless_pipingkit"), 13)
                        imgsh.PinType = SdoShapePinTypes.LeftBottom
                        imgsh.Width = 20
                        imgsh.Height = 20
                        ' The marker is fixed at 20 by 20, cannot be moved on its own, and is
                        ' parented to the outdoor unit with ParentAsync so it follows the unit.
                        imgsh.SizeLocked = True
                        naizo.Shape = imgsh
                        ' The Tag links the shape back to its kit, the same way branch shapes are
                        ' resolved through their Tag in CorrectTubeConnectedState.
                        imgsh.Tag = naizo
                        imgsh.MoveLocked = True
                        imgsh.ParentShapeKey = outdr.Shape.Key
                        imgsh.ParentAsync = True
                        outdr.Shape.Refresh()
                        imgsh.Refresh()
                    Else
                        Dim naizo As CleanlessPipingKit = Nothing
                        naizo = Me._cleanlessPipingKits.Add()
                        ' Only data-only kits get ObjectType set explicitly; built-in kits keep
                        ' the default value from Add.
                        naizo.ObjectType = ObjectTypeKeys.洗浄レス配管キット
                        naizo.OutdoorUnitKey = outdr.Key
                        naizo.Master = Belsara.FixedDataObjects.FixedDatas.CleanlessPipingKits.FindModelName(outdr.Master.CleanlessPipingKit)
                    End If
                End If

            Next


        End Sub

        '設計データ

    End Class

End Namespace
