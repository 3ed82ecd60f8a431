' Decides how refrigerant piping in a tubing system is sized and fitted. It picks ball, RAP, EEE
' and solenoid valve masters from the fixed data tables by pipe size or by the capacity connected
' above or below a tube. It automatically upsizes the main tube from the indoor/outdoor capacity
' ratio and the equivalent tubing length. It splits a tube in two with a new reducer placed on its
' drawn polyline, and merges such pairs back into one tube. Each split or merge edits the shared
' _tubes, _reducers, _comments and _sdoPage shape collections together. It then calls
' RefreshBranch, RefreshConnections and RefreshInformationLayer, in that order, so connections and
' labels match the new geometry.
Imports Talvato

Namespace DocumentObjects
Partial Friend Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    'ボールバルブ属性値の検索
    Private Function FindBallValveMaster(ByVal tb As Tube) As Belsara.FixedDataObjects.FixedBallValve
        ' Starts as Nothing; whenever no rule below finds a match (null tube, no master, group key
        ' 1 or any other unlisted key, or no table entry), the FieldSupplyBallValve entry is
        ' returned instead.
        Dim bv As Belsara.FixedDataObjects.FixedBallValve = Nothing
        If tb IsNot Nothing Then
            If tb.Master IsNot Nothing Then
                Select Case OutdoorUnitDivision.BallValveGroupKey
                    Case 1  'ビルマル
                    Case 2  'Wマル
                        ' Group 2 matches on pipe sizes only: the first entry of this group whose
                        ' gas and liquid pipe sizes both equal those of the tube's master wins.
                        For Each fbv As Belsara.FixedDataObjects.FixedBallValve In Belsara.FixedDataObjects.FixedDatas.BallValves
                            If fbv.GroupKey = OutdoorUnitDivision.BallValveGroupKey Then
                                If fbv.GasPipeSize = tb.Master.GasPipeSize And fbv.LiquidPipeSize = tb.Master.LiquidPipeSize Then
                                    bv = fbv
                                    Exit For
                                End If
                            End If
                        Next
                    Case 3  '大容量
                        Dim cap As Double
                        Dim bTubeTopConnected As Boolean = False
                        cap = 0
                        ' Group 3 sizes by capacity, so first decide which side of the tube to
                        ' count: it is top-connected if its first in-item is an outdoor unit, or
                        ' if its first out-item is a branch that reports an outdoor unit
                        ' connection.
                        If tb.InItems.Count > 0 Then
                            If TypeOf tb.InItems(0) Is OutdoorUnit Then
                                bTubeTopConnected = True
                            End If
                        End If
                        If bTubeTopConnected = False Then
                            If tb.OutItems.Count > 0 Then
                                If TypeOf tb.OutItems(0) Is Branch Then
                                    If CType(tb.OutItems(0), Branch).IsConnectOutdoorUnit = True Then
                                        bTubeTopConnected = True
                                    End If
                                End If
                            End If
                        End If
                        ' Top-connected tubes are sized from the outdoor units feeding them; any
                        ' other tube is sized from the indoor units downstream of it.
                        If bTubeTopConnected = True Then 'ここに室外機接続はいったら
                            cap = GetTopConnectedOutdoorUnitsCapacity(tb)
                        Else
                            cap = GetBottomConnectedIndoorUnitsCapacity(tb, False, Nothing)
                        End If

                        ' Takes the first entry, in table order, whose type bit mask shares a bit
                        ' with the tube type, is in the same group and has a capacity not below
                        ' cap; e.g. cap 40 against capacities 33, 45, 56 yields the 45 entry.
                        For Each fbv As Belsara.FixedDataObjects.FixedBallValve In Belsara.FixedDataObjects.FixedDatas.BallValves
                            If (fbv.TubeTypeBitFlg And tb.Type) > 0 Then    'Branch1Branch2
                                If fbv.GroupKey = OutdoorUnitDivision.BallValveGroupKey Then
                                    If cap <= fbv.Capacity Then
                                        bv = fbv
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                End Select
            End If
        End If
        If bv Is Nothing Then
            bv = Belsara.FixedDataObjects.FixedDatas.BallValves.FieldSupplyBallValve
        End If
        Return bv

    End Function

    '配管長さ確認
    Public ReadOnly Property IsValidTubingLength() As Boolean
        Get
            ' True as soon as any tube has a positive length; an empty tube collection, or one
            ' where every length is zero, gives False.
            Dim result As Boolean = False
            For Each tb As Tube In _tubes
                If tb.Length > 0 Then
                    result = True
                    Exit For
                End If
            Next
            Return result
        End Get
    End Property

    '配管オートサイズアップ
    Public Sub AutoSizeUpByCapacityRatio()
        ' Only GHP divisions are handled; any other energy type, or no division, leaves the piping
        ' and the display untouched.
        If OutdoorUnitDivision IsNot Nothing AndAlso _
            OutdoorUnitDivision.Type = EnergyTypes.GHP Then

            Dim b As Boolean

            ' Outside renewal mode every GHP group goes on; in renewal mode only the renewal
            ' groups listed here do, and all others leave at once.
            If _
                (OperationMode <> OperationModeKeys.リニューアル OrElse _
                 (OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T1シングル_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T1マルチ_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_S3エクセルプラス_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2シングル_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2マルチ_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2大空間_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_U1シングル_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル_リニューアル OrElse _
                  OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル)) Then
            Else
                Exit Sub
            End If

            '配管容量比を求める。130%以上か以下かで動作分ける。

            '130%以上
            If _
                Me(CoolHeatKeys.冷房) > 130 Then
                ' The EP hybrid groups never take the capacity-ratio upsize, though they still
                ' reach the refresh below.
                If _
                    OutdoorUnitDivision.GroupKey <> OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル AndAlso _
                    OutdoorUnitDivision.GroupKey <> OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム Then

                    'すでにメイン配管のサイズアップ済みフラグがオンの場合は実施しない。
                    If IsMainTubeSizeUpped() = False Then
                        ' The message and the upsize run only if the main tube is not yet upsized
                        ' and every tube is connected; otherwise nothing changes in this branch.
                        If _tubes.CheckConnectionAllTubes Then
                            MessageBox.Show("室内外容量比が130%を超えています。" & vbCrLf &
                                                  "メイン配管をサイズアップします。",
                                                  Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                            'サイズアップ処理
                            AutoSizeUp(False)
                        End If
                    End If
                End If

            Else
                '配管相当長さ > 80(90)ならサイズアップ処理(この中で相当長を加味した均圧菅をオン)
                b = ErrorCheck_EquivTubingLength(False) = False

                ' With no length error the upsize runs with True; with an error, a main tube that
                ' is already upsized is put back through ResetMainTubeSizeUp.
                If b Then
                    '配管相当長のエラーが発生しない場合、計算結果が130%以下ならサイズアップはオフ
                    AutoSizeUp(True)

                Else
                    '逆に配管相当長のエラーが発生していて、サイズアップ済みなら元に戻す。
                    If IsMainTubeSizeUpped() Then
                        ResetMainTubeSizeUp()
                    End If
                End If
            End If

            ' Both branches end here, so the information layer and the editor's after-edit step
            ' run even when no size changed.
            RefreshInformationLayer(SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)
            _root.MainWindow.SdoWrapper.AfterEditProcedure(False)

        End If
    End Sub

    '配管オートサイズアップ
    Public Sub AutoSizeUpByMainTubeLength()
    End Sub

    Private Sub ResetSizeUpedByDeltaL(ByRef tb As Tube)
        ' The tube is now upsized as a main tube, so it no longer counts as a ΔL40 size-up.
        tb.SizeUpedByDeltaL = False
    End Sub

    '配管分割処理
    Private Sub setDevideReducer(ByRef target As Tube, ByVal fLength As Double, ByVal rLength As Double,
                                 Optional ByVal maxFlag As Boolean = False, Optional ByVal isDelaL40 As Boolean = False,
                                 Optional ByVal isEngCapa12 As Boolean = False)

        ' An upsized tube first has its index zeroed; the split below runs only if SizeUpped then
        ' reads False.
        If target.SizeUpped Then
            target.SizeUpIndex = 0
        End If


        If target.SizeUpped = False Then
            Dim pin2 As Belsara.DrawingObjects.SdoPoint

            ' Refreshed first so that the vertex list read below reflects the current drawing.
            target.Shape.Refresh()

            Dim fromPin As Belsara.DrawingObjects.SdoPoint
            Dim length As Double
            Dim cnt As Integer
            Dim len As Double
            Dim divideIndex As Integer
            Dim pstmp As Belsara.DrawingObjects.SdoPoints
            Dim rdr As Reducer
            Dim rno As Integer
            Dim newShape As Belsara.DrawingObjects.SdoImageShape

            '新規配管作成
            Dim ntb As Tube = _tubes.Add()

            '配管図形作成
            Dim pl As Belsara.DrawingObjects.SdoPolylineShape = _sdoPage.Shapes.AddRightAnglePolylineShape(-1)
            pl.LayerKey = target.Shape.LayerKey
            ntb.Shape = pl
            pl.Tag = ntb
            ntb.SizeUpIndex = 0

            '配管に付随する直線図形最長部分を求める
            length = 0
            divideIndex = 0
            len = 0

            pin2 = New Belsara.DrawingObjects.SdoPoint(target.Shape.Vertexes.Item(0).X,
                                                     target.Shape.Vertexes.Item(0).Y)
            pstmp = New Belsara.DrawingObjects.SdoPoints(target.Shape.Vertexes.Count)
            fromPin = Nothing


            ' The pin of whatever feeds the target (outdoor unit, branch, reducer or solenoid
            ' valve) tells which end of the polyline is upstream.
            If target.InItems.Count > 0 Then
                Dim tmp As Object = target.InItems(0)

                Select Case GetObjectType(tmp)
                    Case ObjectTypeKeys.室外機
                        Dim iu As OutdoorUnit = CType(tmp, OutdoorUnit)
                        If iu.Shape IsNot Nothing Then
                            fromPin = iu.Shape.Pin
                        End If
                    Case ObjectTypeKeys.分岐菅
                        Dim br As Branch = CType(tmp, Branch)
                        If br.Shape IsNot Nothing Then
                            fromPin = br.Shape.Pin
                        End If
                    Case ObjectTypeKeys.レデューサー
                        Dim red As Reducer = CType(tmp, Reducer)
                        If red.Shape IsNot Nothing Then
                            fromPin = red.Shape.Pin
                        End If
                    Case ObjectTypeKeys.電磁弁
                        Dim sv As SolenoidValve = CType(tmp, SolenoidValve)
                        If sv.Shape IsNot Nothing Then
                            fromPin = sv.Shape.Pin
                        End If
                End Select
            End If

            Dim cl As Integer = 0
            Dim ce As Integer = target.Shape.Vertexes.Count - 1
            Dim cs As Integer = 1

            ' If vertex 0 is not at the feeding pin, the vertices are copied in reverse, so pstmp
            ' always runs from the upstream end.
            If target.Shape.Vertexes.Item(0).Identical(fromPin) = False Then
                cl = target.Shape.Vertexes.Count - 1
                ce = 0
                cs = -1
            End If

            For it As Integer = cl To ce Step cs
                pstmp.Add(target.Shape.Vertexes.Item(it).X, target.Shape.Vertexes.Item(it).Y)
            Next


            With pstmp

                ' Finds the longest segment. divideIndex is its start vertex; on a tie the earlier
                ' segment is kept, because the test is strictly less-than.
                For cnt = 0 To .Count - 2
                    len =
                        Math.Sqrt((.Item(cnt).X - .Item(cnt + 1).X) ^ 2 + (.Item(cnt).Y - .Item(cnt + 1).Y) ^ 2)

                    If length < len Then
                        length = len
                        divideIndex = cnt
                    End If
                Next

                pin2 = New Belsara.DrawingObjects.SdoPoint(.Item(divideIndex))
                '値を10の位でまるめて配管図形頂点の作成
                length = CType(length \ 10, Long) * 10


                ' The segment is treated as vertical when both ends share X, otherwise as
                ' horizontal. The split point moves half the rounded length from the segment start
                ' toward its end. For example, (0,0),(0,100),(250,100) splits the second segment
                ' at (125,100).
                If .Item(divideIndex).X = .Item(divideIndex + 1).X Then
                    pin2.Y =
                        pin2.Y + If(.Item(divideIndex).Y > .Item(divideIndex + 1).Y, -1, 1) * length * 0.5
                Else
                    pin2.X =
                        pin2.X + If(.Item(divideIndex).X > .Item(divideIndex + 1).X, -1, 1) * length * 0.5
                End If


                ' The new tube starts at the split point and takes every vertex after the longest
                ' segment's start, down to the downstream end.
                pl.Vertexes.Add(pin2)
                For cnt = divideIndex + 1 To .Count - 1
                    pl.Vertexes.Add(.Item(cnt))
                Next
                pl.Refresh()
            End With

            '長さの設定
            Dim vertexes As Belsara.DrawingObjects.SdoPoints = target.Shape.Vertexes
            ' The target is rebuilt from the upstream vertices up to the segment start, then the
            ' split point, so both halves share pin2, where the reducer goes.
            vertexes.Clear()
            For cnt = 0 To divideIndex
                vertexes.Add(pstmp.Item(cnt))
            Next
            vertexes.Add(pin2)
            vertexes = Nothing
            target.Shape.Refresh()
            ntb.Length = rLength
            ntb.BaseMaster = target.BaseMaster

            target.Length = fLength
            target.SizeUpIndex = 0


            ' The size-up index of the front half changes only on a plain split; ΔL40 and
            ' engine-capacity splits keep it at zero.
            If isDelaL40 = False Then
                If isEngCapa12 = False Then
                    target.ChangeSizeUpIndex(maxFlag)
                End If
            End If



            '配管サイズの削除
            If target.SizeText IsNot Nothing Then
                ' The old size label covers the whole unsplit tube, so its shape and comment are
                ' removed and the tube is flagged to get a new label.
                _sdoPage.Shapes.Remove(target.SizeText.Shape, True)
                _comments.Remove(target.SizeText)
                target.SizeTextResetFlg = True
            End If

            '新規レデューサー作成
            rno = 0
            ' The new reducer key is one more than the largest existing key, so it is 1 when there
            ' are no reducers yet.
            For Each rdr In _reducers
                If rdr.Key > rno Then
                    rno = rdr.Key
                End If
            Next
            rno = rno + 1
            rdr = _reducers.Add(rno)
            newShape = Nothing

            ' The reducer image is created at the origin and then moved onto pin2, the point
            ' shared by the two halves.
            newShape =
                _root.MainWindow.SdoWrapper.SpgAddSdoImageShape(_sdoPage.Shapes,
                                                       New Belsara.DrawingObjects.SdoPoint(0, 0),
                                                               "reducer_top", ObjectTypeKeys.レデューサー, ReservedLayerKeys.Unit)
            newShape.LayerKey = 11
            newShape.Pin = pin2
            newShape.Refresh()
            rdr.Shape = newShape
            newShape.Tag = rdr

            ' Branch and connection refresh run after the reducer sits on the shared point, so it
            ' can be linked between the two halves.
            RefreshBranch()
            RefreshConnections()
            RefreshInformationLayer(SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)
        End If

    End Sub

    '配管分割削除
    Private Sub RemoveReducer(ByRef fTube As Tube, ByVal rTube As Tube)
        '再帰呼び出しがないのでケアしなくてOK
        If (fTube.OutItems.Count > 0) AndAlso
           (GetObjectType(fTube.OutItems(0)) = ObjectTypeKeys.レデューサー) AndAlso
           (_tubes.Contains(rTube.Key) = True) Then

            ' The guard requires fTube to end in a reducer and rTube still to be in _tubes.
            ' rTube's size labels are cleared before it is merged away.
            ClearPipeSizeTexts(rTube, False)

            Dim red As Reducer = CType(fTube.OutItems(0), Reducer)
            If (red.OutItems.Count > 0) AndAlso (TypeOf red.OutItems(0) Is Tube) Then
                Dim cView As Tube
                Dim len As Double


                cView = rTube
                ' The merged tube's length is the sum of both halves.
                len = fTube.Length + cView.Length


                Dim it As Integer
                Dim sIndex As Integer = 1
                Dim eIndex As Integer = cView.Shape.Vertexes.Count - 1
                Dim step1 As Integer = 1
                ' Vertex 0 of the rear tube sits on the reducer pin, so copying starts at index 1.
                ' When the tube is drawn the other way, copying runs backward from the
                ' second-to-last vertex, again skipping the pin vertex.
                If cView.Shape.Vertexes.Item(0).Identical(red.Shape.Pin) = False Then
                    sIndex = cView.Shape.Vertexes.Count - 2
                    eIndex = 0
                    step1 = -1
                End If

                ' If the front tube starts at the pin, each copied vertex is inserted at index 0.
                ' Rear vertices b, c then come out as c, b, pin, so the order stays continuous;
                ' otherwise they are appended after the pin.
                Dim frontAtPin As Boolean = fTube.Shape.Vertexes.Item(0).Identical(red.Shape.Pin)
                For it = sIndex To eIndex Step step1
                    If frontAtPin = True Then
                        fTube.Shape.Vertexes.Insert(0, cView.Shape.Vertexes.Item(it))
                    Else
                        fTube.Shape.Vertexes.Add(cView.Shape.Vertexes.Item(it))
                    End If
                Next

                fTube.Shape.Refresh()
                fTube.SizeUpIndex = 0

                ResetTubeSizeupSpecialFlag(fTube)

                fTube.Length = len
                fTube.OutItems.Clear()
                ' The merged tube takes over the rear tube's first downstream item, so rTube is
                ' expected to have at least one out-item.
                fTube.OutItems.Add(cView.OutItems(0))

                ' The reducer, the rear tube's shape, its size label and the tube itself are all
                ' removed, so nothing keeps pointing at the merged-away objects.
                _sdoPage.Shapes.Remove(red.Shape, True)
                _reducers.Remove(red)

                _sdoPage.Shapes.Remove(cView.Shape, True)
                If cView.SizeText IsNot Nothing Then
                    If _sdoPage.Shapes.Contains(cView.SizeText.Shape) Then
                        _sdoPage.Shapes.Remove(cView.SizeText.Shape, True)
                    End If
                    _comments.Remove(cView.SizeText)
                End If

                _tubes.Remove(cView)


                Dim shps As Belsara.DrawingObjects.SdoShape
                Dim j As Integer

                '折れ線の多頂点を直角リストから解放して一つの直線化
                shps = fTube.Shape
                ' Tidies the joined polyline. A vertex equal to the previous one is dropped, and
                ' so is a middle vertex in line with both neighbours on one axis; e.g.
                ' (0,0),(0,50),(0,100) keeps only the ends. j does not move after a removal, so
                ' the new neighbour is checked too.
                j = 1
                Do
                    If j <= (shps.Vertexes.Count - 1) AndAlso shps.Vertexes.Item(j).Equals(shps.Vertexes.Item(j - 1)) Then
                        shps.Vertexes.Remove(j)
                        shps.Refresh()
                        If TypeOf (shps.Tag) Is Tube Then
                            DirectCast(shps.Tag, Tube).SizeTextResetFlg = True
                        End If
                    ElseIf j + 1 <= shps.Vertexes.Count - 1 Then
                        If (shps.Vertexes.Item(j - 1).X = shps.Vertexes.Item(j).X) And (shps.Vertexes.Item(j).X = shps.Vertexes.Item(j + 1).X) _
                            Or (shps.Vertexes.Item(j - 1).Y = shps.Vertexes.Item(j).Y) And (shps.Vertexes.Item(j).Y = shps.Vertexes.Item(j + 1).Y) Then
                            '垂直、水平の判定
                            shps.Vertexes.Remove(j)
                            shps.Refresh()
                            If TypeOf (shps.Tag) Is Tube Then
                                DirectCast(shps.Tag, Tube).SizeTextResetFlg = True
                            End If
                        Else
                            j = j + 1
                        End If
                    Else
                        Exit Do
                    End If
                Loop While j <= shps.Vertexes.Count - 1

                RefreshBranch()
                RefreshConnections()
                RefreshInformationLayer(SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal)
            End If
        End If

    End Sub

    '配管オートサイズアップ
    Public Sub AutoSizeUpByTotalValueOfIndoorUnits(Optional ByVal reset As Boolean = False)
    End Sub

    'レデューサ戻し処理
    Public Function ResetReducer() As Boolean
        Dim bVal As Boolean = False

        'レデューサー削除対象
        Select Case OutdoorUnitDivision.GroupKey

            ' Only these PAC groups have reducers removed; any other group returns without
            ' changes.
            Case OutdoorUnitGroupKeys.PAC_B形スーパーWマルチ氷蓄熱,
                 OutdoorUnitGroupKeys.PAC_B形水熱源3WAYマルチ,
                 OutdoorUnitGroupKeys.PAC_B形水熱源2WAYマルチ,
                 OutdoorUnitGroupKeys.PAC_BN形スーパーWマルチ,
                 OutdoorUnitGroupKeys.PAC_BN形スーパーマルチ,
                 OutdoorUnitGroupKeys.PAC_BS形スーパーWマルチ高効率,
                 OutdoorUnitGroupKeys.PAC_BN1形W3WAY,
                 OutdoorUnitGroupKeys.PAC_E形グリーンマルチ,
                 OutdoorUnitGroupKeys.PAC_UX4_2WAY,
                 OutdoorUnitGroupKeys.PAC_UX4_設備用,
                 OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用,
                 OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル,
                 OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル,
                 OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル,
                 OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ,
                 OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル,
                 OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル,
                 OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル,
                 OutdoorUnitGroupKeys.PAC_UX5_2WAY,
                 OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル,
                 OutdoorUnitGroupKeys.PAC_UXPR5_2WAY,
                 OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル,
                 OutdoorUnitGroupKeys.PAC_ULR5_2WAY,
                 OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル

                ' A main tube followed directly by a reducer is merged in place here. Its size-up
                ' special flags are not reset and no refresh is run, unlike in RemoveReducer.
                If MainTube IsNot Nothing Then
                    If MainTube.OutItems.Count > 0 Then
                        If TypeOf MainTube.OutItems(0) Is Reducer Then
                            Dim red As Reducer = CType(MainTube.OutItems(0), Reducer)
                            If red.OutItems.Count > 0 AndAlso TypeOf red.OutItems(0) Is Tube Then

                                Dim cView As Tube = CType(red.OutItems(0), Tube)
                                Dim len As Double


                                len = MainTube.Length + cView.Length


                                Dim it As Integer
                                Dim sIndex As Integer = 1
                                Dim eIndex As Integer = cView.Shape.Vertexes.Count - 1
                                Dim step1 As Integer = 1
                                ' As in RemoveReducer, the pin vertex is skipped and the copy
                                ' direction follows which end of each tube touches the reducer
                                ' pin.
                                If cView.Shape.Vertexes.Item(0).Identical(red.Shape.Pin) = False Then
                                    sIndex = cView.Shape.Vertexes.Count - 2
                                    eIndex = 0
                                    step1 = -1
                                End If



                                Dim frontAtPin As Boolean = MainTube.Shape.Vertexes.Item(0).Identical(red.Shape.Pin)
                                For it = sIndex To eIndex Step step1
                                    If frontAtPin = True Then
                                        MainTube.Shape.Vertexes.Insert(0, cView.Shape.Vertexes.Item(it))
                                    Else
                                        MainTube.Shape.Vertexes.Add(cView.Shape.Vertexes.Item(it))
                                    End If
                                Next

                                MainTube.Shape.Refresh()
                                MainTube.SizeUpIndex = 0

                                MainTube.Length = len
                                MainTube.OutItems.Clear()
                                MainTube.OutItems.Add(cView.OutItems(0))

                                _sdoPage.Shapes.Remove(red.Shape, True)
                                _reducers.Remove(red)

                                _sdoPage.Shapes.Remove(cView.Shape, True)
                                If cView.SizeText IsNot Nothing Then
                                    ClearPipeSizeTexts(cView, False)
                                End If
                                _tubes.Remove(cView)
                            End If

                        ElseIf TypeOf MainTube.OutItems(0) Is Branch Then
                            ' When the main tube feeds a branch, every other tube with the main
                            ' tube's base master that ends in exactly one reducer is paired with
                            ' the tube behind it.
                            Dim objColl As New List(Of Tube())
                            For Each cView As Tube In _tubes
                                If _
                                    cView IsNot _mainTube AndAlso cView.BaseMaster IsNot Nothing AndAlso
                                    cView.BaseMaster.Equals(_mainTube.BaseMaster) AndAlso (cView.OutItems.Count = 1) AndAlso
                                    TypeOf (cView.OutItems(0)) Is Reducer Then

                                    Dim red As Reducer = CType(cView.OutItems(0), Reducer)
                                    If (red.OutItems.Count > 0) AndAlso (TypeOf red.OutItems(0) Is Tube) Then
                                        objColl.Add(New Tube() {cView, DirectCast(red.OutItems(0), Tube)})
                                    End If
                                End If
                            Next

                            ' The pairs are collected first and merged afterwards, so _tubes is
                            ' not changed while it is being enumerated.
                            For Each obj As Tube() In objColl
                                'レデューサ削除処理
                                '内部で再度ループ回しちゃだめだからねw
                                RemoveReducer(obj(0), obj(1))
                            Next
                        End If
                    End If
                End If

            Case Else
        End Select
        ' bVal is returned at its initial False value.
        Return bVal
    End Function

    '末端ボールバルブ属性チェック
    Private Function FindRAPValveMaster(ByVal tb As Tube) As Belsara.FixedDataObjects.FixedRAPValve
        Dim keyW As Integer
        Dim rap As Belsara.FixedDataObjects.FixedRAPValve = Nothing

        If tb IsNot Nothing Then
            If tb.Master IsNot Nothing Then
                keyW = 0
                ' A RAP valve is looked up only for tubes flagged as RAP-connected; other tubes,
                ' and tubes without a master, give Nothing.
                If tb.RAPValveConnected Then
                    If (tb.OutItems.Count = 1) AndAlso (TypeOf tb.OutItems(0) Is IndoorUnit) Then
                        Dim iu As IndoorUnit = CType(tb.OutItems(0), IndoorUnit)
                        If iu.Master IsNot Nothing Then
                            ' For a tube ending in a single indoor unit, the division's attached
                            ' RAP valve index picks which of the unit's two RAP keys is used.
                            If OutdoorUnitDivision.AttachedRAPValveIndex = 0 Then
                                keyW = iu.Master.RAPValveKey1
                            Else
                                keyW = iu.Master.RAPValveKey2
                            End If
                        End If
                    End If

                    ' If no key was found, or the indoor unit's key is 0, the first RAP valve in
                    ' table order whose capacity covers the downstream indoor capacity is used.
                    If (keyW = 0) Then
                        Dim cap As Double = GetBottomConnectedIndoorUnitsCapacity(tb, False, Nothing)
                        For Each irap As Belsara.FixedDataObjects.FixedRAPValve In Belsara.FixedDataObjects.FixedDatas.RAPValves
                            If (cap <= irap.Capacity) Then
                                keyW = irap.Key
                                Exit For
                            End If
                        Next
                    End If

                End If
            End If
            ' A key of 0, or one missing from the table, gives Nothing.
            If (keyW > 0) AndAlso (Belsara.FixedDataObjects.FixedDatas.RAPValves.Contains(keyW)) Then
                rap = Belsara.FixedDataObjects.FixedDatas.RAPValves(keyW)
            Else
                rap = Nothing
            End If
        End If

        Return rap
    End Function

    'EEE属性値検索
    Private Function FindEEEValveMaster(ByVal tb As Tube) As Belsara.FixedDataObjects.FixedEEEValve
        Dim eee As Belsara.FixedDataObjects.FixedEEEValve = Nothing

        If tb IsNot Nothing Then
            If tb.Master IsNot Nothing Then
                ' No selection rule is applied: any tube with a master gets the first EEE valve in
                ' the table, or Nothing when the table is empty.
                If (Belsara.FixedDataObjects.FixedDatas.EEEValves.Count > 0) Then
                    eee = Belsara.FixedDataObjects.FixedDatas.EEEValves.ItemAt(0)
                Else
                    eee = Nothing
                End If
            End If
        End If

        Return eee
    End Function

    'ソレノイドバルブのサイズ設定
    Private Sub SetSolenoidValveSize(ByVal sv As SolenoidValve)
        ' Capacity is summed over the indoor units downstream of the valve.
        Dim cap As Double = GetBottomConnectedIndoorUnitsCapacity(sv, False, Nothing)

        ' The first valve of the division's solenoid group whose capacity covers it is chosen,
        ' e.g. 28 against capacities 22, 45 picks 45. A master with a count of 2 gets the dual
        ' image.
        For Each msv As Belsara.FixedDataObjects.FixedSolenoidValve In Belsara.FixedDataObjects.FixedDatas.SolenoidValves
            If (msv.GroupID = OutdoorUnitDivision.SolenoidValveGroupKey) AndAlso
               (cap <= msv.Capacity) Then
                sv.Master = msv
                If sv.Master.Count = 2 Then
                    sv.Shape.Image = _root.ImageManager.GetImage("solenoid_valve_dual")
                Else
                    sv.Shape.Image = _root.ImageManager.GetImage("solenoid_valve")
                End If
                sv.Shape.Refresh()
                Return
            End If
        Next

        ' With no fitting valve the master is cleared and the current image is left as it was.
        sv.Master = Nothing
    End Sub

End Class
End Namespace
