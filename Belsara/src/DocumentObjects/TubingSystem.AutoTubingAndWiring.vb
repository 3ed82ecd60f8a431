' Generates refrigerant tubing and control wiring for one tubing system on its drawing page, and
' removes a tube's size and discharge labels. AutoTubing hands the work to a separate AutoTubing
' object and, when it succeeds, gathers the page shapes onto the refrigerant tubing layer.
' AutoControlWiring clears the old control wiring, collects outdoor, storage and indoor unit
' shapes, and starts a wire at each controller-type device assigned to this system. In the
' single-unit PAC case, a device on the same row as the typical outdoor unit is routed to that
' unit, and any other device joins the indoor list. AutoControlWiringCreate then works out how the
' unit groups sit relative to each other and calls the Ou, Iu and link helpers, after which
' layers, line style and decorations are refreshed.
Imports Talvato.SpgGlobalModule
Imports System.Math
Imports System.Drawing.Drawing2D
Imports Belsara.FixedDataObjects
Imports System.Runtime.InteropServices
Imports Belsara.DataWordObjects

Namespace DocumentObjects
Partial Friend Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)


    ''' <summary>
    ''' Removes up to four labels attached to a tube: size, gas size, liquid size and discharge.
    ''' Each label is taken off the page shapes and out of the _comments collection, and then the
    ''' tube's reference is set to Nothing so the label is not removed twice. When renewalOnly is
    ''' True, SizeText is kept and only the other three are cleared.
    ''' </summary>
    Private Sub ClearPipeSizeTexts(ByVal tb As Tube, Optional ByVal renewalOnly As Boolean = False)
        If Not renewalOnly Then
            ' Containment is checked before each removal, so a label already missing from the page
            ' or from _comments is skipped, and its reference is still cleared.
            If tb.SizeText IsNot Nothing Then
                ' テキストが存在すれば削除する
                If _sdoPage.Shapes.Contains(tb.SizeText.Shape) Then
                    _sdoPage.Shapes.Remove(tb.SizeText.Shape, True)
                End If
                ' The check is made by key, but the removal is made by passing the label object
                ' itself.
                If _comments.Contains(tb.SizeText.Key) Then
                    _comments.Remove(tb.SizeText)
                End If
                tb.SizeText = Nothing
            End If
        End If

        ' This block and the two after it clear their labels whatever the value of renewalOnly.
        If tb.GazSizeText IsNot Nothing Then
            ' テキストが存在すれば削除する
            If _sdoPage.Shapes.Contains(tb.GazSizeText.Shape) Then
                _sdoPage.Shapes.Remove(tb.GazSizeText.Shape, True)
            End If
            If _comments.Contains(tb.GazSizeText.Key) Then
                _comments.Remove(tb.GazSizeText)
            End If
            tb.GazSizeText = Nothing
        End If
        If tb.LiquidSizeText IsNot Nothing Then
            ' テキストが存在すれば削除する
            If _sdoPage.Shapes.Contains(tb.LiquidSizeText.Shape) Then
                _sdoPage.Shapes.Remove(tb.LiquidSizeText.Shape, True)
            End If
            If _comments.Contains(tb.LiquidSizeText.Key) Then
                _comments.Remove(tb.LiquidSizeText)
            End If
            tb.LiquidSizeText = Nothing
        End If

        If tb.DischargeText IsNot Nothing Then
            ' テキストが存在すれば削除する
            If _sdoPage.Shapes.Contains(tb.DischargeText.Shape) Then
                _sdoPage.Shapes.Remove(tb.DischargeText.Shape, True)
            End If
            If _comments.Contains(tb.DischargeText.Key) Then
                _comments.Remove(tb.DischargeText)
            End If
            tb.DischargeText = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Walks the tube outline edge by edge, including the closing edge from the last vertex back to
    ''' the first. The first edge that contains pt decides the result: True when that edge's two
    ''' ends share the same X (a vertical edge), otherwise False. When no edge contains pt, or the
    ''' outline has no vertices, the result is False.
    ''' </summary>
    Public Function IsTubeOnPointDirectionVertical(ByVal tb As Tube, ByVal pt As Belsara.DrawingObjects.SdoPoint) As Boolean
        Dim pt1 As Belsara.DrawingObjects.SdoPoint
        Dim pt2 As Belsara.DrawingObjects.SdoPoint
        Dim res As Boolean = False
        For i As Integer = 0 To tb.Shape.Vertexes.Count - 1
            pt1 = tb.Shape.Vertexes.Item(i)
            ' Wraps around to vertex 0, so the last vertex pairs with the first and the outline is
            ' treated as closed.
            If i = tb.Shape.Vertexes.Count - 1 Then
                pt2 = tb.Shape.Vertexes.Item(0)
            Else
                pt2 = tb.Shape.Vertexes.Item(i + 1)
            End If
            If Belsara.DrawingObjects.SdoTools.PointOnLine(pt, pt1, pt2) Then
                If pt1.X = pt2.X Then
                    res = True
                Else
                    res = False
                End If
                ' Stops at the first matching edge, so a point on a corner takes the direction of
                ' the earlier of the two edges.
                Exit For
            End If
        Next
        Return res
    End Function

    Public Sub RefreshObjectRelation()


    End Sub

#Region "冷媒配管自動CALC"

    ''' <summary>
    ''' The tubing is generated by a separate AutoTubing object built from the root and this system.
    ''' The page is regrouped only when Create returns True; on False the page shapes are left as
    ''' they were.
    ''' </summary>
    Public Sub AutoTubing()

        Dim autoTubingCreate As New Belsara.DocumentObjects.AutoTubing(Me._root, Me)
        If autoTubingCreate.Create Then
            ' 全てを配管に振分ける
            Me._root.MainWindow.SdoWrapper.CollectPolygonShapes(Me._sdoPage.Shapes, ReservedLayerKeys.RefrigerantTubing)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds every control wire of this system. It clears the old wires, starts one wire per
    ''' controller-type device that belongs to this system, and then lets AutoControlWiringCreate
    ''' route between the unit groups. The lists filled here pass unit shapes, not rectangles, into
    ''' that routine, where they are turned into bounding ranges.
    ''' </summary>
    Public Sub AutoControlWiring()

        Dim cw As ControlWire

        '室、（蓄熱）室外機矩形　最大方形取得用
        Dim ouRectList As New System.Collections.Generic.List(Of Belsara.DrawingObjects.SdoShape)
        Dim iceRectList As New System.Collections.Generic.List(Of Belsara.DrawingObjects.SdoShape)
        ' Besides indoor units, this list also receives controller devices that are not on the
        ' outdoor unit's row in the PAC case, so they are routed as if they were indoor units.
        Dim iuRectList As New System.Collections.Generic.List(Of Belsara.DrawingObjects.SdoShape)

        ' Runs before anything is added to _controlWires, so wires from an earlier run do not pile
        ' up next to the new ones.
        ClearControlWiringObjects()

        '全室外機、（蓄熱）室内機の矩形をcontrolWireの分割に渡す
        For Each ou As OutdoorUnit In _outdoorUnits
            ouRectList.Add(ou.Shape)
        Next
        For Each ice As IceThermalStorageUnit In _iceThermalStorageUnits
            iceRectList.Add(ice.Shape)
        Next
        For Each iu As IndoorUnit In _indoorUnits
            iuRectList.Add(iu.Shape)
        Next
        ' 2015/09/17 e-pacのときに「操作配線」自動作成機能の追加　左上から下降、右、上昇、左、a
        Dim etypeOutDoorUnitPos As SdoRectangle
        ' Block rectangle around the typical outdoor unit's pin. Each controller's own block
        ' rectangle is compared with it to decide whether the two share a row; this needs
        ' OutdoorUnits.Typical to exist.
        etypeOutDoorUnitPos = Talvato.SpgGlobalModule.GetBlockRect(Me.OutdoorUnits.Typical.Shape.Pin)
        ' 2016/01/13 e-pac発売されているもの
        Dim e_pacFlg As Boolean
        e_pacFlg = False
        ' The flag is set only for a non-multi division whose Type is PAC; in every other case
        ' each controller wire stays at its first two vertices.
        If OutdoorUnitDivision.IsMulti = False Then
            If OutdoorUnitDivision.Type = EnergyTypes.PAC Then
                e_pacFlg = True
            End If
        End If
        ' Each intelligent controller of the whole document is checked, and only those whose
        ' TubingSystem is this instance get a wire.
        For Each intelligentCtrl As IntelligentController In _ownerCollection.Document.IntelligentControllers
            If intelligentCtrl.TubingSystem Is Me Then
                Dim intelligentControllerPos As SdoRectangle
                intelligentControllerPos = Talvato.SpgGlobalModule.GetBlockRect(intelligentCtrl.Shape.Pin)
                ' The wire object and its right-angle polyline are linked both ways: the shape's
                ' Tag points to the wire and the wire's Shape points to the polyline.
                cw = _controlWires.Add
                Dim c As Belsara.DrawingObjects.SdoPolylineShape
                c = _sdoPage.Shapes.AddRightAnglePolylineShape(2)
                c.Tag = cw
                cw.Shape = c

                ' このメソッド内だけでプロパティを設定する
                _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(c, InputModeTypes.操作配線)

                ' pin追加
                c.Vertexes.Add(intelligentCtrl.Shape.Pin)

                ' The second vertex sits directly beside the pin on the same X, shifted in Y by
                ' getSdoMillimeter(45) minus getSdoMillimeter(5), which gives every controller
                ' wire a short vertical stub.
                Dim lastPoint As New Belsara.DrawingObjects.SdoPoint(intelligentCtrl.Shape.Pin.X, intelligentCtrl.Shape.Pin.Y + getSdoMillimeter(45) - getSdoMillimeter(5))
                c.Vertexes.Add(lastPoint)

                '2016/01/13 e_pacでは左上からの線を一定にする
                If e_pacFlg = True Then
                    ' A shared row means the controller's block rectangle has exactly the same Top
                    ' and Bottom as the outdoor unit's. The third vertex then goes to the outdoor
                    ' rectangle's horizontal center, moved 30 toward the controller's side. For
                    ' example, with Left 100 and Right 300 the center is 200, so a pin at X 350
                    ' gives 230 and a pin at X 150 gives 170.
                    If etypeOutDoorUnitPos.Top = intelligentControllerPos.Top AndAlso etypeOutDoorUnitPos.Bottom = intelligentControllerPos.Bottom Then
                        lastPoint.X = (etypeOutDoorUnitPos.Left + etypeOutDoorUnitPos.Right) / 2
                        If intelligentCtrl.Shape.Pin.X > lastPoint.X Then
                            lastPoint.X = lastPoint.X + 30
                        Else
                            lastPoint.X = lastPoint.X - 30
                        End If
                        c.Vertexes.Add(lastPoint)
                        ' The last vertex goes to the outdoor unit's pin X at the vertical middle
                        ' of its block rectangle, which ends the wire on the unit itself.
                        lastPoint.X = Me.OutdoorUnits.Typical.Shape.Pin.X
                        lastPoint.Y = (etypeOutDoorUnitPos.Top + etypeOutDoorUnitPos.Bottom) / 2
                        c.Vertexes.Add(lastPoint)
                        c.Refresh()
                    Else
                        ' A controller on a different row gets no extra vertices here and is
                        ' handed to the straight-pattern routing as part of the indoor group.
                        iuRectList.Add(intelligentCtrl.Shape)
                    End If
                End If

            End If
        Next
        ' Multi controllers follow the same steps as intelligent controllers: a stub from the pin,
        ' then either a route to the outdoor unit on a shared row or a place in the indoor group.
        For Each multiCtrl As MultiController In _ownerCollection.Document.MultiControllers
            If multiCtrl.TubingSystem Is Me Then
                Dim multiControllerPos As SdoRectangle
                multiControllerPos = Talvato.SpgGlobalModule.GetBlockRect(multiCtrl.Shape.Pin)
                cw = _controlWires.Add
                Dim c As Belsara.DrawingObjects.SdoPolylineShape
                c = _sdoPage.Shapes.AddRightAnglePolylineShape(2)
                c.Tag = cw
                cw.Shape = c

                ' このメソッド内だけでプロパティを設定する
                _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(c, InputModeTypes.操作配線)

                ' pin追加
                c.Vertexes.Add(multiCtrl.Shape.Pin)

                Dim lastPoint As New Belsara.DrawingObjects.SdoPoint(multiCtrl.Shape.Pin.X, multiCtrl.Shape.Pin.Y + getSdoMillimeter(45) - getSdoMillimeter(5))
                c.Vertexes.Add(lastPoint)

                If e_pacFlg = True Then
                    If etypeOutDoorUnitPos.Top = multiControllerPos.Top AndAlso etypeOutDoorUnitPos.Bottom = multiControllerPos.Bottom Then
                        lastPoint.X = (etypeOutDoorUnitPos.Left + etypeOutDoorUnitPos.Right) / 2
                        If multiCtrl.Shape.Pin.X > lastPoint.X Then
                            lastPoint.X = lastPoint.X + 30
                        Else
                            lastPoint.X = lastPoint.X - 30
                        End If
                        c.Vertexes.Add(lastPoint)
                        lastPoint.X = Me.OutdoorUnits.Typical.Shape.Pin.X
                        lastPoint.Y = (etypeOutDoorUnitPos.Top + etypeOutDoorUnitPos.Bottom) / 2
                        c.Vertexes.Add(lastPoint)
                        c.Refresh()
                    Else
                        iuRectList.Add(multiCtrl.Shape)
                    End If
                End If

            End If
        Next
        ' System controllers follow the same stub-then-route steps, with the same row test against
        ' the typical outdoor unit.
        For Each systemCtrl As SystemController In _ownerCollection.Document.SystemControllers
            If systemCtrl.TubingSystem Is Me Then
                Dim systemControllerPos As SdoRectangle
                systemControllerPos = Talvato.SpgGlobalModule.GetBlockRect(systemCtrl.Shape.Pin)
                cw = _controlWires.Add
                Dim c As Belsara.DrawingObjects.SdoPolylineShape
                c = _sdoPage.Shapes.AddRightAnglePolylineShape(2)
                c.Tag = cw
                cw.Shape = c

                ' このメソッド内だけでプロパティを設定する
                _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(c, InputModeTypes.操作配線)

                ' pin追加
                c.Vertexes.Add(systemCtrl.Shape.Pin)

                Dim lastPoint As New Belsara.DrawingObjects.SdoPoint(systemCtrl.Shape.Pin.X, systemCtrl.Shape.Pin.Y + getSdoMillimeter(45) - getSdoMillimeter(5))
                c.Vertexes.Add(lastPoint)

                If e_pacFlg = True Then
                    If etypeOutDoorUnitPos.Top = systemControllerPos.Top AndAlso etypeOutDoorUnitPos.Bottom = systemControllerPos.Bottom Then
                        lastPoint.X = (etypeOutDoorUnitPos.Left + etypeOutDoorUnitPos.Right) / 2
                        If systemCtrl.Shape.Pin.X > lastPoint.X Then
                            lastPoint.X = lastPoint.X + 30
                        Else
                            lastPoint.X = lastPoint.X - 30
                        End If
                        c.Vertexes.Add(lastPoint)
                        lastPoint.X = Me.OutdoorUnits.Typical.Shape.Pin.X
                        lastPoint.Y = (etypeOutDoorUnitPos.Top + etypeOutDoorUnitPos.Bottom) / 2
                        c.Vertexes.Add(lastPoint)
                        c.Refresh()
                    Else
                        iuRectList.Add(systemCtrl.Shape)
                    End If
                End If

            End If
        Next
        ' Schedule timers follow the same stub-then-route steps; a timer on another row is added
        ' to the indoor group.
        For Each timer As ScheduleTimer In _ownerCollection.Document.ScheduleTimers
            If timer.TubingSystem Is Me Then
                Dim timerPos As SdoRectangle
                timerPos = Talvato.SpgGlobalModule.GetBlockRect(timer.Shape.Pin)
                cw = _controlWires.Add
                Dim c As Belsara.DrawingObjects.SdoPolylineShape
                c = _sdoPage.Shapes.AddRightAnglePolylineShape(2)
                c.Tag = cw
                cw.Shape = c

                ' このメソッド内だけでプロパティを設定する
                _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(c, InputModeTypes.操作配線)

                ' pin追加
                c.Vertexes.Add(timer.Shape.Pin)

                Dim lastPoint As New Belsara.DrawingObjects.SdoPoint(timer.Shape.Pin.X, timer.Shape.Pin.Y + getSdoMillimeter(45) - getSdoMillimeter(5))
                c.Vertexes.Add(lastPoint)

                If e_pacFlg = True Then
                    If etypeOutDoorUnitPos.Top = timerPos.Top AndAlso etypeOutDoorUnitPos.Bottom = timerPos.Bottom Then
                        lastPoint.X = (etypeOutDoorUnitPos.Left + etypeOutDoorUnitPos.Right) / 2
                        If timer.Shape.Pin.X > lastPoint.X Then
                            lastPoint.X = lastPoint.X + 30
                        Else
                            lastPoint.X = lastPoint.X - 30
                        End If
                        c.Vertexes.Add(lastPoint)
                        lastPoint.X = Me.OutdoorUnits.Typical.Shape.Pin.X
                        lastPoint.Y = (etypeOutDoorUnitPos.Top + etypeOutDoorUnitPos.Bottom) / 2
                        c.Vertexes.Add(lastPoint)
                        c.Refresh()
                    Else
                        iuRectList.Add(timer.Shape)
                    End If
                End If

            End If
        Next
        ' Gateways follow the same stub-then-route steps and the same PAC row test.
        For Each gate As GateWay In _ownerCollection.Document.GateWays
            If gate.TubingSystem Is Me Then
                Dim gatePos As SdoRectangle
                gatePos = Talvato.SpgGlobalModule.GetBlockRect(gate.Shape.Pin)
                cw = _controlWires.Add
                Dim c As Belsara.DrawingObjects.SdoPolylineShape
                c = _sdoPage.Shapes.AddRightAnglePolylineShape(2)
                c.Tag = cw
                cw.Shape = c

                ' このメソッド内だけでプロパティを設定する
                _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(c, InputModeTypes.操作配線)

                ' pin追加
                c.Vertexes.Add(gate.Shape.Pin)

                Dim lastPoint As New Belsara.DrawingObjects.SdoPoint(gate.Shape.Pin.X, gate.Shape.Pin.Y + getSdoMillimeter(45) - getSdoMillimeter(5))
                c.Vertexes.Add(lastPoint)

                If e_pacFlg = True Then
                    If etypeOutDoorUnitPos.Top = gatePos.Top AndAlso etypeOutDoorUnitPos.Bottom = gatePos.Bottom Then
                        lastPoint.X = (etypeOutDoorUnitPos.Left + etypeOutDoorUnitPos.Right) / 2
                        If gate.Shape.Pin.X > lastPoint.X Then
                            lastPoint.X = lastPoint.X + 30
                        Else
                            lastPoint.X = lastPoint.X - 30
                        End If
                        c.Vertexes.Add(lastPoint)
                        lastPoint.X = Me.OutdoorUnits.Typical.Shape.Pin.X
                        lastPoint.Y = (etypeOutDoorUnitPos.Top + etypeOutDoorUnitPos.Bottom) / 2
                        c.Vertexes.Add(lastPoint)
                        c.Refresh()
                    Else
                        iuRectList.Add(gate.Shape)
                    End If
                End If

            End If
        Next
        ' Communication adapters are the last device kind handled in this way before the
        ' straight-pattern routing runs.
        For Each adapter As ComunicationAdapter In _ownerCollection.Document.ComunicationAdapters
            If adapter.TubingSystem Is Me Then
                Dim comunicationAdapterPos As SdoRectangle
                comunicationAdapterPos = Talvato.SpgGlobalModule.GetBlockRect(adapter.Shape.Pin)
                cw = _controlWires.Add
                Dim c As Belsara.DrawingObjects.SdoPolylineShape
                c = _sdoPage.Shapes.AddRightAnglePolylineShape(2)
                c.Tag = cw
                cw.Shape = c

                ' このメソッド内だけでプロパティを設定する
                _root.MainWindow.SdoWrapper.InitializeSpgSdoPolylineShape(c, InputModeTypes.操作配線)

                ' pin追加
                c.Vertexes.Add(adapter.Shape.Pin)

                Dim lastPoint As New Belsara.DrawingObjects.SdoPoint(adapter.Shape.Pin.X, adapter.Shape.Pin.Y + getSdoMillimeter(45) - getSdoMillimeter(5))
                c.Vertexes.Add(lastPoint)

                If e_pacFlg = True Then
                    If etypeOutDoorUnitPos.Top = comunicationAdapterPos.Top AndAlso etypeOutDoorUnitPos.Bottom = comunicationAdapterPos.Bottom Then
                        lastPoint.X = (etypeOutDoorUnitPos.Left + etypeOutDoorUnitPos.Right) / 2
                        If adapter.Shape.Pin.X > lastPoint.X Then
                            lastPoint.X = lastPoint.X + 30
                        Else
                            lastPoint.X = lastPoint.X - 30
                        End If
                        c.Vertexes.Add(lastPoint)
                        lastPoint.X = Me.OutdoorUnits.Typical.Shape.Pin.X
                        lastPoint.Y = (etypeOutDoorUnitPos.Top + etypeOutDoorUnitPos.Bottom) / 2
                        c.Vertexes.Add(lastPoint)
                        c.Refresh()
                    Else
                        iuRectList.Add(adapter.Shape)
                    End If
                End If

            End If
        Next

        '直進パターンの場合の自動生成
        AutoControlWiringCreate(ouRectList, iceRectList, iuRectList)

        ' Groups the page shapes onto the control wiring layer, refreshes the wires, and then
        ' groups them again, so that any shapes created or replaced by RefreshControlWire also end
        ' up on that layer.
        Me._root.MainWindow.SdoWrapper.CollectPolygonShapes(Me._sdoPage.Shapes, ReservedLayerKeys.ControlWiring)
        RefreshControlWire()
        Me._root.MainWindow.SdoWrapper.CollectPolygonShapes(Me._sdoPage.Shapes, ReservedLayerKeys.ControlWiring)

        ' Only the E-type group with the three-wire power supply switches every wire to dash-dot.
        ' Both conditions are evaluated because And is used rather than AndAlso.
        If OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_E形エスパシオ And _powerSupplyWiringTypeKey = PowerSupplyWiringTypeKeys.電源配線3線式 Then
            ' Reuses cw as the loop variable, and wires without a shape are skipped.
            For Each cw In _controlWires
                If cw.Shape IsNot Nothing Then
                    cw.Shape.LineStyle = DashStyle.DashDot
                    cw.Shape.Refresh()
                End If

            Next
        End If

        ' Runs after the line styles are set, so the decorations are drawn over the final wires.
        RefreshControlWiringDecoration()
    End Sub

    ''' <summary>
    ''' 制御線自動生成(直進パターン)
    ''' </summary>
    ''' <param name="ouRectList">室外：選択された機器の矩形リスト</param>
    ''' <param name="o2RectList">（蓄熱）室外：選択された機器の矩形リスト</param>
    ''' <param name="iuRectList">室内：選択された機器の矩形リスト</param>
    ''' <remarks>2015/08/31追加</remarks>
    Private Sub AutoControlWiringCreate(ByVal ouRectList As System.Collections.Generic.List(Of Belsara.DrawingObjects.SdoShape), _
                                        ByVal o2RectList As System.Collections.Generic.List(Of Belsara.DrawingObjects.SdoShape), _
                                       ByVal iuRectList As System.Collections.Generic.List(Of Belsara.DrawingObjects.SdoShape))

        '室外、室内の最大外枠
        Dim ouRange, o2Range, iuRange As SdoRectangle
        ' The typical outdoor unit's shape is passed to the storage link step as the unit that
        ' wiring starts from.
        Dim typicalOuRect As Belsara.DrawingObjects.SdoShape
        '最大方形の頂点と配管位置
        Dim maxOuRectPointLB, maxOuRectPointRB As Belsara.DrawingObjects.SdoShape, isAddOuTubePointLB As Boolean
        Dim maxO2RectPointLB, maxO2RectPointRB As Belsara.DrawingObjects.SdoShape, isAddO2TubePointLB As Boolean
        Dim maxIuRectPointLT, maxIuRectPointRT As Belsara.DrawingObjects.SdoShape, isAddIuTubePointLT As Boolean
        Dim tubePointLB, tubePointRB As Belsara.DrawingObjects.SdoShape, o2TubePointLB, o2TubePointRB As Belsara.DrawingObjects.SdoShape
        Dim tubePointLT, tubePointRT As Belsara.DrawingObjects.SdoShape

        '代表ユニットは左上点から出力
        typicalOuRect = Me.OutdoorUnits.Typical.Shape

        ' The range is the bounding area of all outdoor shapes. The output points are reset to
        ' Nothing right before getUnitRangeRectMostPoint is called, so any point still Nothing
        ' afterwards was not found, and the guards below exit on that.
        ouRange = getUnitRangeRect(ouRectList)
        maxOuRectPointLB = Nothing : maxOuRectPointRB = Nothing : tubePointLB = Nothing : tubePointRB = Nothing : isAddOuTubePointLB = False
        getUnitRangeRectMostPoint(ouRectList, ouRange, _
                                  maxOuRectPointLB, maxOuRectPointRB, _
                                  tubePointLB, tubePointRB, _
                                  isAddOuTubePointLB)

        '室外の右下点からの出力をデフォルトとする
        o2Range = Nothing
        maxO2RectPointLB = Nothing : maxO2RectPointRB = Nothing : o2TubePointLB = Nothing : o2TubePointRB = Nothing : isAddO2TubePointLB = False
        ' Storage units are optional. Without them o2Range and all storage points stay Nothing,
        ' and only the outdoor-to-indoor branch further down is used.
        If o2RectList IsNot Nothing AndAlso o2RectList.Count > 0 Then
            o2Range = getUnitRangeRect(o2RectList)
            getUnitRangeRectMostPoint(o2RectList, o2Range, _
                                      maxO2RectPointLB, maxO2RectPointRB, _
                                      o2TubePointLB, o2TubePointRB, _
                                      isAddO2TubePointLB)
        End If
        iuRange = getUnitRangeRect(iuRectList)
        maxIuRectPointLT = Nothing : maxIuRectPointRT = Nothing : tubePointLT = Nothing : tubePointRT = Nothing : isAddIuTubePointLT = False
        getUnitRangeRectMostPoint(iuRectList, iuRange, _
                                  maxIuRectPointLT, maxIuRectPointRT, _
                                  tubePointLT, tubePointRT, _
                                  isAddIuTubePointLT)

        ' Without an outdoor corner, an outdoor tube point, an indoor corner and an indoor tube
        ' point no wire is drawn at all. The storage points are not checked here; they are only
        ' read when the storage list has items.
        If maxOuRectPointLB Is Nothing = True Then Exit Sub
        If tubePointRB Is Nothing = True Then Exit Sub
        If maxIuRectPointLT Is Nothing = True Then Exit Sub
        If tubePointRT Is Nothing = True Then Exit Sub
        ' The template point is the shape the next wiring step starts from. It is the outdoor
        ' group's right-bottom corner by default and is swapped for a tube point in some layouts.
        Dim templateWirePoint As Belsara.DrawingObjects.SdoShape = Nothing
        Dim isAddOuWirePointRB As Boolean = False
        ' None means no layout rule matched, and the helpers then receive None.
        Dim ouLocation As UnitLocation = UnitLocation.None, iuLocation As UnitLocation = UnitLocation.None

        '代表室外の切片&共通室内の切片
        '蓄熱室外、室内が存在する場合
        If o2RectList IsNot Nothing AndAlso o2RectList.Count > 0 Then
            '右下点から出力が基本
            templateWirePoint = maxOuRectPointRB
            ' Places the outdoor group relative to the storage group. The first rule that matches
            ' wins. Top: the outdoor corner Y is greater than the storage corner Y and the ranges
            ' overlap horizontally. Bottom: its Y is smaller and also below o2Range.Bottom. Left:
            ' the outdoor tube point is at or left of the storage corner at the same Y. Right: it
            ' is past that corner with Y no lower than both the corner and o2Range.Bottom - 100
            ' (for example, 900 when Bottom is 1000).
            If maxOuRectPointRB.Pin.Y > maxO2RectPointLB.Pin.Y AndAlso ouRange.Left < o2Range.Right Then
                ouLocation = UnitLocation.Top
            ElseIf maxOuRectPointRB.Pin.Y < maxO2RectPointLB.Pin.Y AndAlso _
                   maxOuRectPointRB.Pin.Y <> maxO2RectPointLB.Pin.Y AndAlso _
                   maxOuRectPointRB.Pin.Y < o2Range.Bottom Then
                ouLocation = UnitLocation.Bottom
            ElseIf tubePointRB.Pin.X <= maxO2RectPointLB.Pin.X AndAlso _
                   tubePointRB.Pin.Y = maxO2RectPointLB.Pin.Y Then
                ouLocation = UnitLocation.Left
            ElseIf tubePointRB.Pin.X > maxO2RectPointLB.Pin.X AndAlso _
                   tubePointRB.Pin.Y >= maxO2RectPointLB.Pin.Y AndAlso _
                   tubePointRB.Pin.Y >= o2Range.Bottom - 100 Then
                ouLocation = UnitLocation.Right
            End If
            ' In the Left layout the wire starts from the outdoor tube point instead of the
            ' rectangle corner.
            If ouLocation = UnitLocation.Left Then templateWirePoint = tubePointRB

            ' The same four rules place the indoor group relative to the storage group, with the
            ' result kept in iuLocation. Here the Right rule needs the storage tube point Y to be
            ' at most the indoor corner Y, which is the opposite of the outdoor test above.
            If maxO2RectPointRB.Pin.Y > maxIuRectPointLT.Pin.Y Then
                iuLocation = UnitLocation.Top
            ElseIf maxO2RectPointRB.Pin.Y < maxIuRectPointLT.Pin.Y AndAlso _
                   maxO2RectPointRB.Pin.Y <> maxIuRectPointLT.Pin.Y AndAlso _
                   maxO2RectPointRB.Pin.Y < iuRange.Bottom Then
                iuLocation = UnitLocation.Bottom
            ElseIf o2TubePointRB.Pin.X <= maxIuRectPointLT.Pin.X AndAlso _
                   o2TubePointRB.Pin.Y = maxIuRectPointLT.Pin.Y Then
                iuLocation = UnitLocation.Left
            ElseIf o2TubePointRB.Pin.X > maxIuRectPointLT.Pin.X AndAlso _
                    o2TubePointRB.Pin.Y <= maxIuRectPointLT.Pin.Y AndAlso _
                    o2TubePointRB.Pin.Y >= iuRange.Bottom - 100 Then
                iuLocation = UnitLocation.Right
            End If

            ' The indoor location is passed on to the outdoor segment only when the outdoor group
            ' is Left of the storage group with indoor on Top, or Right of the storage group; in
            ' other layouts None is passed. The storage link call is the same in both branches.
            If (ouLocation = UnitLocation.Left AndAlso iuLocation = UnitLocation.Top) Or ouLocation = UnitLocation.Right Then
                AutoControlWiringCreateOu(ouRectList, ouRange, templateWirePoint, tubePointRB, o2Range, maxO2RectPointLB, ouLocation, isAddOuWirePointRB, iuLocation)
                '代表O2室外と代表I2室内の配線
                AutoControlWiringCreateItsuLink(o2RectList, ouRange, templateWirePoint, typicalOuRect, tubePointRB, o2Range, maxO2RectPointLB, o2TubePointLB, _
                                                ouLocation, iuLocation)
            Else
                AutoControlWiringCreateOu(ouRectList, ouRange, templateWirePoint, tubePointRB, o2Range, maxO2RectPointLB, ouLocation, isAddOuWirePointRB, UnitLocation.None)
                '代表O2室外と代表I2室内の配線
                AutoControlWiringCreateItsuLink(o2RectList, ouRange, templateWirePoint, typicalOuRect, tubePointRB, o2Range, maxO2RectPointLB, o2TubePointLB, _
                                                ouLocation, iuLocation)
            End If

            ' Picks the starting point for the storage-to-indoor segment, and the overrides apply
            ' in order, so the later ones win. It defaults to the storage corner, switches to the
            ' storage tube point when indoor is Left, goes back to the corner when outdoor is Top,
            ' and is forced to the tube point with indoor set to Right whenever outdoor is Left
            ' and indoor has a location.
            templateWirePoint = maxO2RectPointRB
            If iuLocation = UnitLocation.Left Then templateWirePoint = o2TubePointRB
            If ouLocation = UnitLocation.Top AndAlso iuLocation = UnitLocation.Left Then
                templateWirePoint = maxO2RectPointRB
            End If
            If ouLocation = UnitLocation.Left AndAlso iuLocation <> UnitLocation.None Then
                templateWirePoint = o2TubePointRB
                iuLocation = UnitLocation.Right
            End If
            ' When both locations are Right, ouLocation is cleared before it is passed as the
            ' extra location, so the storage segments do not apply the outdoor rule a second time.
            If ouLocation = UnitLocation.Right AndAlso iuLocation = UnitLocation.Right Then
                ouLocation = UnitLocation.None
            End If
            '上段の共通室内 と蓄熱室外の配管
            AutoControlWiringCreateOu(o2RectList, o2Range, templateWirePoint, o2TubePointRB, iuRange, maxIuRectPointLT, iuLocation, isAddOuWirePointRB, ouLocation)
            '上段の代表室内 と蓄熱室外の配線
            AutoControlWiringCreateOuIuLink(o2Range, iuRange, templateWirePoint, maxIuRectPointLT, iuLocation, isAddOuWirePointRB, ouLocation)

            '下段の室内 と下段の蓄熱室外の配管
            AutoControlWiringCreateIu(iuRectList, iuRange, maxIuRectPointLT, tubePointRT, o2Range, templateWirePoint, iuLocation)

        Else
            ' Without storage units the outdoor group is placed directly against the indoor group,
            ' using the same four rules as the storage case. The Right rule here again requires
            ' the tube point Y to be at most the indoor corner Y.
            templateWirePoint = maxOuRectPointRB
            If maxOuRectPointRB.Pin.Y > maxIuRectPointLT.Pin.Y Then
                ouLocation = UnitLocation.Top
            ElseIf maxOuRectPointRB.Pin.Y < maxIuRectPointLT.Pin.Y AndAlso _
                   maxOuRectPointRB.Pin.Y <> maxIuRectPointLT.Pin.Y AndAlso _
                   maxOuRectPointRB.Pin.Y < iuRange.Bottom Then
                ouLocation = UnitLocation.Bottom
            ElseIf tubePointRB.Pin.X <= maxIuRectPointLT.Pin.X AndAlso _
                   tubePointRB.Pin.Y = maxIuRectPointLT.Pin.Y Then
                ouLocation = UnitLocation.Left
            ElseIf tubePointRB.Pin.X > maxIuRectPointLT.Pin.X AndAlso _
                   tubePointRB.Pin.Y <= maxIuRectPointLT.Pin.Y AndAlso _
                   tubePointRB.Pin.Y >= iuRange.Bottom - 100 Then
                ouLocation = UnitLocation.Right
            End If
            ' As in the storage case, the Left layout starts the wire from the outdoor tube point
            ' rather than the corner.
            If ouLocation = UnitLocation.Left Then templateWirePoint = tubePointRB

            '代表室外の切片&共通室内の切片
            AutoControlWiringCreateOu(ouRectList, ouRange, templateWirePoint, tubePointRB, iuRange, maxIuRectPointLT, ouLocation, isAddOuTubePointLB, UnitLocation.None)
            ' The link between the outdoor and indoor groups is drawn after the outdoor segment
            ' and before the indoor segment. It uses the same template point and ouLocation, and
            ' no extra location.
            AutoControlWiringCreateOuIuLink(ouRange, iuRange, templateWirePoint, maxIuRectPointLT, ouLocation, isAddOuTubePointLB, UnitLocation.None)
            ' The indoor segment uses ouRange as its opposite range in this branch, whereas the
            ' storage branch passes o2Range.
            AutoControlWiringCreateIu(iuRectList, iuRange, maxIuRectPointLT, tubePointRT, ouRange, templateWirePoint, ouLocation)

        End If


    End Sub

#End Region

End Class
End Namespace
