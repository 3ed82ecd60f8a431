' Builds and draws the power-supply wiring of the tubing system's page.
' SetPowerSupplyWiringConnection walks the drawing recursively from a switch or unit. It links
' power switches, power wires, indoor units and outdoor units through their PWInItems and
' PWOutItems lists and picks each wire's phase type, using a shared list of shape keys to mark the
' wires and units already reached. RefreshPowerSupplyWiringDecoration then reads those links and
' wire types to redraw the decoration layer with slash marks, leakage-breaker images, letter
' labels and pull boxes. SelectPowerWiringTypeKey sets the wiring-system key that both the phase
' choice and the labelling read, so results depend on choosing it before linking and refreshing.
Imports C1.C1Pdf
Imports Talvato.FixedDataModule
Imports Belsara.DrawingObjects
Imports Talvato.SpgGlobalModule
Imports System.Math
Imports Talvato.CalculationObjects

Namespace DocumentObjects
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "fields"
#End Region

#Region "Private"

        '------------------------------------------------------------------------------------------
        '  関数名　：SetPowerSupplyWiringConnection()
        '  機能　　：電源配線系統の結線状態を設定
        '  引数　　：入力値 --- inObj :意匠図シェイプに結びついているオブジェクト
        '             　       searchedObjectList : すでに処理されていることがわかっているシェイプのキーを格納するリスト
        '          出力値　なし
        '  備考　　：
        '------------------------------------------------------------------------------------------
        Private Sub SetPowerSupplyWiringConnection(ByVal inObj As Object, ByVal pt As SdoPoint, ByVal searchedObjectList As List(Of Integer))
            ' Only the power-wire case reads this flag: it is set when another wire continues from
            ' pt, and while it stays False the wire's own ends are tested against indoor and
            ' outdoor unit rectangles instead.
            Dim blnHitFlag As Boolean = False

            ' For a switch or a wire, pt is the point the walk arrived at and is matched exactly
            ' against wire end vertexes. The unit cases instead test wire ends against the unit's
            ' rectangle. The recursion is as deep as the longest chain of linked shapes.
            Select Case GetObjectType(inObj)
                Case ObjectTypeKeys.電源開閉器
                    Dim powerSwitch As PowerSwitch = inObj

                    ' Exit Select below stops at the first matching wire, so a switch is linked to
                    ' at most one outgoing wire per call.
                    For Each powerWire As PowerWire In _powerWires
                        'まだ未処理の場合
                        If Not searchedObjectList.Contains(powerWire.Shape.Key) Then
                            Dim intEndPointIndex As Integer = -1
                            ' Worked example: for a wire with 4 vertexes whose vertex 0 equals pt,
                            ' the index becomes 3 and the walk continues from the far end. If pt
                            ' matches only an inner vertex, the index stays -1 and the wire is
                            ' skipped.
                            If pt.Identical(powerWire.Shape.Vertexes.Item(0)) Then
                                intEndPointIndex = powerWire.Shape.Vertexes.Count - 1
                            ElseIf pt.Identical(powerWire.Shape.Vertexes.Item(powerWire.Shape.Vertexes.Count - 1)) Then
                                intEndPointIndex = 0
                            End If
                            If intEndPointIndex <> -1 Then
                                '結線オブジェクトを設定
                                powerWire.PWInItems.Add(powerSwitch)
                                ' Each link is recorded on both sides: the wire's in-list gets the
                                ' source and the source's out-list gets the wire.
                                ' RefreshPowerSupplyWiringDecoration later reads the switch's
                                ' first out item.
                                powerSwitch.PWOutItems.Add(powerWire)

                                'この始點から強制的に結線をセットするため,検索対象リストに追加しておく
                                searchedObjectList.Add(powerWire.Shape.Key)

                                ' The wire's key is added before recursing. Otherwise, in the wire
                                ' case, the wire's own end vertex would match the point passed in
                                ' and it would link to itself without end.
                                SetPowerSupplyWiringConnection(powerWire, powerWire.Shape.Vertexes.Item(intEndPointIndex), searchedObjectList)
                                blnHitFlag = True
                                Exit Select
                            End If
                        End If
                    Next

                Case ObjectTypeKeys.電源配線
                    Dim powerWire As PowerWire = inObj

                    ' Unlike the switch case there is no Exit here, so every unvisited wire
                    ' meeting at pt is linked and the walk branches into one recursion per wire.
                    For Each nextPowerWire As PowerWire In _powerWires
                        'まだ未処理の場合
                        If Not searchedObjectList.Contains(nextPowerWire.Shape.Key) Then
                            Dim intEndPointIndex As Integer = -1
                            If pt.Identical(nextPowerWire.Shape.Vertexes.Item(0)) Then
                                intEndPointIndex = nextPowerWire.Shape.Vertexes.Count - 1
                            ElseIf pt.Identical(nextPowerWire.Shape.Vertexes.Item(nextPowerWire.Shape.Vertexes.Count - 1)) Then
                                intEndPointIndex = 0
                            End If
                            If intEndPointIndex <> -1 Then
                                '結線オブジェクトを設定
                                nextPowerWire.PWInItems.Add(powerWire)
                                powerWire.PWOutItems.Add(nextPowerWire)

                                'この始點から強制的に結線をセットするため,検索対象リストに追加しておく
                                searchedObjectList.Add(nextPowerWire.Shape.Key)
                                'リークアース装置を自動的に追加する必要があるか確認する
                                Dim isNecessaryToAddElb As Boolean = False
                                ' In a building-multi division the check is made on the current
                                ' wire, not the next one. If GetPoweryWireConnectedOutdoorUnits
                                ' returns any outdoor unit for it, the wire is forced to
                                ' three-phase.
                                If IsBuildingMulti(OutdoorUnitDivision) Then
                                    Dim connectedOutdoorUnits As New List(Of OutdoorUnit)
                                    GetPoweryWireConnectedOutdoorUnits(powerWire, connectedOutdoorUnits)

                                    If connectedOutdoorUnits.Count > 0 Then
                                        isNecessaryToAddElb = True
                                    End If
                                    '自動的に追加する必要がある場合、電源配線のタイプを三相にする
                                    If isNecessaryToAddElb Then

                                        powerWire.Type = PowerWireTypeKeys.三相

                                    End If

                                End If

                                ' The walk continues from the far end of the next wire, which is
                                ' the same index rule as in the switch case.
                                SetPowerSupplyWiringConnection(nextPowerWire, nextPowerWire.Shape.Vertexes.Item(intEndPointIndex), searchedObjectList)
                                blnHitFlag = True
                            End If
                        End If
                    Next

                    ' A unit is searched only when no wire continued at pt. Both ends of the
                    ' current wire are tested against each unit's rectangle, not pt alone.
                    If blnHitFlag = False Then
                        For Each indoorUnit As IndoorUnit In _indoorUnits
                            'まだ書替をしていない場合
                            If Not searchedObjectList.Contains(indoorUnit.Shape.Key) Then
                                Dim intEndPointIndex As Integer = -1
                                If PointInRect(indoorUnit.Shape.RectRegion, powerWire.Shape.Vertexes.Item(0)) Then
                                    intEndPointIndex = powerWire.Shape.Vertexes.Count - 1
                                ElseIf PointInRect(indoorUnit.Shape.RectRegion, powerWire.Shape.Vertexes.Item(powerWire.Shape.Vertexes.Count - 1)) Then
                                    intEndPointIndex = 0
                                End If
                                If intEndPointIndex <> -1 Then
                                    '結線オブジェクトを設定
                                    indoorUnit.PWInItems.Add(powerWire)
                                    powerWire.PWOutItems.Add(indoorUnit)
                                    '電源配線施工区分を追加
                                    If PowerSupplyWiringType = PowerSupplyWiringTypeKeys.電源配線3線式 Then

                                        ' In the three-wire system every wire reaching an indoor
                                        ' unit is three-phase. Otherwise the wire follows the unit
                                        ' master's supply key, and any key other than three-phase
                                        ' becomes single-phase.
                                        powerWire.Type = PowerWireTypeKeys.三相

                                    Else
                                        powerWire.Type = If(indoorUnit.Master.PowerSupplyKey = PowerWireTypeKeys.三相, PowerWireTypeKeys.三相, PowerWireTypeKeys.単相)

                                    End If
                                    'この始點から強制的に結線をセットするため,検索対象リストに追加しておく
                                    searchedObjectList.Add(indoorUnit.Shape.Key)

                                    ' Recursing from the unit's pin lets the indoor-unit case find
                                    ' further wires leaving this unit. Exit For links only the
                                    ' first matching indoor unit.
                                    SetPowerSupplyWiringConnection(indoorUnit, indoorUnit.Shape.Pin, searchedObjectList)
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    ' The indoor search above never sets blnHitFlag, so this outdoor search also
                    ' runs when an indoor unit was just linked, as long as no wire continued at
                    ' pt.
                    If blnHitFlag = False Then
                        For Each outdoorUnit As OutdoorUnit In _outdoorUnits
                            'まだ書替をしていない場合
                            If Not searchedObjectList.Contains(outdoorUnit.Shape.Key) Then
                                Dim intEndPointIndex As Integer = -1
                                If PointInRect(outdoorUnit.Shape.RectRegion, powerWire.Shape.Vertexes.Item(0)) Then
                                    intEndPointIndex = powerWire.Shape.Vertexes.Count - 1
                                ElseIf PointInRect(outdoorUnit.Shape.RectRegion, powerWire.Shape.Vertexes.Item(powerWire.Shape.Vertexes.Count - 1)) Then
                                    intEndPointIndex = 0
                                End If
                                If intEndPointIndex <> -1 Then
                                    '結線オブジェクトを設定
                                    outdoorUnit.PWInItems.Add(powerWire)
                                    powerWire.PWOutItems.Add(outdoorUnit)
                                    ' For outdoor units the phase comes only from the unit
                                    ' master's supply key, with no override from the wiring
                                    ' system.
                                    powerWire.Type = If(outdoorUnit.Master.PowerSupplyKey = PowerWireTypeKeys.三相, PowerWireTypeKeys.三相, PowerWireTypeKeys.単相)

                                    'この始點から強制的に結線をセットするため,検索対象リストに追加しておく
                                    searchedObjectList.Add(outdoorUnit.Shape.Key)

                                    SetPowerSupplyWiringConnection(outdoorUnit, outdoorUnit.Shape.Pin, searchedObjectList)
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                ' Here the outdoor unit is the source: the wire goes into its out-list and the
                ' unit into the wire's in-list, the reverse of the linking done in the wire case.
                Case ObjectTypeKeys.室外機
                    Dim outdoorUnit As OutdoorUnit = inObj
                    '接続されている電源配線を検索
                    For Each powerWire As PowerWire In _powerWires
                        If Not searchedObjectList.Contains(powerWire.Shape.Key) Then
                            Dim intEndPointIndex As Integer = -1

                            If PointInRect(outdoorUnit.Shape.RectRegion, powerWire.Shape.Vertexes.Item(0)) Then
                                intEndPointIndex = powerWire.Shape.Vertexes.Count - 1
                            ElseIf PointInRect(outdoorUnit.Shape.RectRegion, powerWire.Shape.Vertexes.Item(powerWire.Shape.Vertexes.Count - 1)) Then
                                intEndPointIndex = 0
                            End If
                            If intEndPointIndex <> -1 Then
                                '設定
                                outdoorUnit.PWOutItems.Add(powerWire)
                                powerWire.PWInItems.Add(outdoorUnit)
                                ' The first wire whose end lies inside the unit rectangle is
                                ' linked (Exit Select). Its type follows the master's supply key,
                                ' and the walk continues from the wire's other end.
                                powerWire.Type = If(outdoorUnit.Master.PowerSupplyKey = PowerWireTypeKeys.三相, PowerWireTypeKeys.三相, PowerWireTypeKeys.単相)

                                'この始點から強制的に結線をセットするため,検索対象リストに追加しておく
                                searchedObjectList.Add(powerWire.Shape.Key)

                                SetPowerSupplyWiringConnection(powerWire, powerWire.Shape.Vertexes.Item(intEndPointIndex), searchedObjectList)
                                blnHitFlag = True
                                Exit Select
                            End If
                        End If
                    Next

                ' This is the same as the outdoor case, except that the three-wire system forces
                ' the outgoing wire to three-phase.
                Case ObjectTypeKeys.室内機
                    Dim indoorUnit As IndoorUnit = inObj
                    '接続されている電源配線を検索
                    For Each powerWire As PowerWire In _powerWires
                        If Not searchedObjectList.Contains(powerWire.Shape.Key) Then
                            Dim intEndPointIndex As Integer = -1

                            If PointInRect(indoorUnit.Shape.RectRegion, powerWire.Shape.Vertexes.Item(0)) Then
                                intEndPointIndex = powerWire.Shape.Vertexes.Count - 1
                            ElseIf PointInRect(indoorUnit.Shape.RectRegion, powerWire.Shape.Vertexes.Item(powerWire.Shape.Vertexes.Count - 1)) Then
                                intEndPointIndex = 0
                            End If
                            If intEndPointIndex <> -1 Then
                                '設定
                                indoorUnit.PWOutItems.Add(powerWire)
                                powerWire.PWInItems.Add(indoorUnit)

                                '電源配線施工区分を追加
                                If PowerSupplyWiringType = PowerSupplyWiringTypeKeys.電源配線3線式 Then
                                    powerWire.Type = PowerWireTypeKeys.三相
                                Else
                                    powerWire.Type = If(indoorUnit.Master.PowerSupplyKey = PowerWireTypeKeys.三相, PowerWireTypeKeys.三相, PowerWireTypeKeys.単相)
                                End If

                                'この始點から強制的に結線をセットするため,検索対象リストに追加しておく
                                searchedObjectList.Add(powerWire.Shape.Key)

                                SetPowerSupplyWiringConnection(powerWire, powerWire.Shape.Vertexes.Item(intEndPointIndex), searchedObjectList)
                                blnHitFlag = True
                                Exit Select
                            End If
                        End If
                    Next
            End Select
        End Sub

#End Region

#Region "Public"

        ''' <summary>
        ''' Rebuilds every power-wiring decoration from the links and types set by
        ''' SetPowerSupplyWiringConnection. Because the whole decoration layer is cleared first,
        ''' repeated calls redraw the layer instead of stacking duplicate shapes.
        ''' </summary>
        Public Sub RefreshPowerSupplyWiringDecoration()
            Dim strText As String = ""
            ' This 20x20 size is the initial size of each added image and also the vertical shift
            ' used for wires feeding outdoor units.
            Dim PullboxImageSize As New SdoSize(20, 20)

            Dim LeakageBreakerImage As SdoImageShape = Nothing
            Dim pptJointPointPolyLine As SdoPolylineShape = Nothing
            Dim l2lPowerSupplyWiringLine As SdoLineShape = Nothing

            strText = ""

            Dim firstElbDirection As Boolean

            Dim vals As Integer = 2
            Dim pt As New SdoPoint

            If _powerSupplyWiringTypeKey = PowerSupplyWiringTypeKeys.電源配線3線式 Then
                vals = 3
            Else
                vals = 2
            End If

            '結線装飾該当オブジェクトをすべて削除
            _root.MainWindow.SdoWrapper.RemoveShapesByLayerKey(_sdoPage, ReservedLayerKeys.PowerSupplyWiringDecoration)

            ' Each wire gets slash marks at its midpoint. GetSdoPolylineHalfPoint also returns
            ' whether the wire runs horizontally, vertically or slanted.
            For Each powerWire As PowerWire In _powerWires
                If powerWire.Shape IsNot Nothing Then
                    Dim direction As LineDirectionKeys
                    pt = _root.MainWindow.SdoWrapper.GetSdoPolylineHalfPoint(powerWire.Shape, direction)
                    ' When a vertical wire's first out item is an outdoor unit, the mark is moved
                    ' 20 units toward smaller Y.
                    If direction = LineDirectionKeys.Vertical AndAlso powerWire.PWOutItems.Count > 0 AndAlso TypeOf powerWire.PWOutItems.Item(0) Is OutdoorUnit Then
                        pt.Y -= PullboxImageSize.Height
                    End If
                    ' Single-phase wires get 2 slashes and every other type gets 3, each with its
                    ' own drawing style. Slanted wires get none, and the last argument is True
                    ' only for horizontal wires.
                    If direction <> LineDirectionKeys.Slant Then AddSlush(pt, If(powerWire.Type = PowerWireTypeKeys.単相, 2, 3), ReservedLayerKeys.PowerSupplyWiringDecoration, If(powerWire.Type = PowerWireTypeKeys.単相, SpgDrawingConfig.PowerSupplyWire_Single, SpgDrawingConfig.PowerSupplyWire_Multiple), direction = LineDirectionKeys.Horizontal)
                End If
            Next

            Dim hitFlag As Boolean

            For Each powerSwitch As PowerSwitch In _powerSwitches
                ' Only switches whose first out item is a wire get a leakage breaker.
                If powerSwitch.Shape IsNot Nothing AndAlso powerSwitch.PWOutItems.Count > 0 AndAlso TypeOf (powerSwitch.PWOutItems.Item(0)) Is PowerWire Then
                    Dim powerWire As PowerWire = powerSwitch.PWOutItems.Item(0)
                    Dim firstPt As SdoPoint = New SdoPoint
                    Dim secondPt As SdoPoint = New SdoPoint

                    hitFlag = False
                    ' The end touching the switch pin and its neighbouring vertex give the
                    ' direction of the first segment. For vertexes (100,50),(160,50) with the pin
                    ' at (100,50), firstPt is (100,50) and secondPt is (160,50). This reads a
                    ' second vertex, so the wire needs at least two.
                    If powerSwitch.Shape.Pin.Identical(powerWire.Shape.Vertexes.Item(0)) Then
                        firstPt = powerWire.Shape.Vertexes.Item(0)
                        secondPt = powerWire.Shape.Vertexes.Item(1)
                        hitFlag = True
                    ElseIf powerSwitch.Shape.Pin.Identical(powerWire.Shape.Vertexes.Item(powerWire.Shape.Vertexes.Count - 1)) Then
                        firstPt = powerWire.Shape.Vertexes.Item(powerWire.Shape.Vertexes.Count - 1)
                        secondPt = powerWire.Shape.Vertexes.Item(powerWire.Shape.Vertexes.Count - 2)
                        hitFlag = True
                    End If

                    ' A breaker is drawn only when the first segment is horizontal. In the
                    ' example, 100 < 160 gives True, so the wire leaves to the right and the
                    ' breaker goes on the left.
                    If hitFlag AndAlso firstPt.Y = secondPt.Y And firstPt.X <> secondPt.X Then
                        firstElbDirection = If(firstPt.X < secondPt.X, True, False)  '判断は左右、True: Right、False：Left
                        ' The image is created at the leftover midpoint pt and then moved by
                        ' setting its pin. With the pin at X=100, the breaker centre is at 70 for
                        ' a rightward wire and at 130 otherwise, and its size becomes 40x20.
                        LeakageBreakerImage = _sdoPage.Shapes.AddImage(pt, PullboxImageSize, _root.ImageManager.GetImage("elb"), ReservedLayerKeys.PowerSupplyWiringDecoration)
                        LeakageBreakerImage.PinType = SdoShapePinTypes.CenterMiddle
                        If firstElbDirection Then
                            LeakageBreakerImage.Pin = New SdoPoint(powerSwitch.Shape.Pin.X - 10 - 20, powerSwitch.Shape.Pin.Y)
                        Else
                            LeakageBreakerImage.Pin = New SdoPoint(powerSwitch.Shape.Pin.X + 10 + 20, powerSwitch.Shape.Pin.Y)
                        End If
                        LeakageBreakerImage.Width = 40
                        LeakageBreakerImage.Height = 20
                        LeakageBreakerImage.Refresh()

                        'Aa列置換
                        strText = Chr(97 + powerSwitch.IndexOf)
                        ' Chr(97) is "a", so a switch with IndexOf 0 is labelled "a" and one with
                        ' IndexOf 2 is labelled "c". The label sits 25 units beyond the breaker
                        ' centre on the outer side, which gives X=45 in the example.
                        Dim sampAdd As SdoTextShape = _sdoPage.Shapes.AddText(pt.X, pt.Y, strText, ReservedLayerKeys.PowerSupplyWiringDecoration)

                        sampAdd.PinType = SdoShapePinTypes.CenterMiddle
                        sampAdd.Pin = New SdoPoint(LeakageBreakerImage.Pin.X + If(firstElbDirection, -25, +25), LeakageBreakerImage.Pin.Y)
                        sampAdd.TextFontName = SpgDrawingConfig.InformationFontName
                        sampAdd.TextFontHeight = 18
                        sampAdd.Refresh()

                        '開閉器の記号を置換
                        strText = powerSwitch.SwitchText
                        If strText.Length > 0 Then
                            Dim swShape As SdoImageShape = powerSwitch.Shape
                            ' The switch text is placed on the switch's top edge (pin Y minus half
                            ' its height). It goes at the left edge when the wire runs right and
                            ' at the right edge otherwise.
                            sampAdd = _sdoPage.Shapes.AddText(swShape.Pin.X + If(firstElbDirection, -swShape.Width / 2, swShape.Width / 2), swShape.Pin.Y - swShape.Height / 2, strText, ReservedLayerKeys.PowerSupplyWiringDecoration)
                            sampAdd.PinType = If(firstElbDirection, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.LeftBottom)
                            sampAdd.TextFontName = SpgDrawingConfig.InformationFontName
                            sampAdd.TextFontHeight = 11
                            sampAdd.Refresh()
                        End If

                        'Elbの記号を置換
                        strText = powerSwitch.ELBText
                        If strText.Length > 0 Then
                            ' The breaker text is placed on the breaker's top edge, offset 15
                            ' units from its centre (40/2 - 5): to the right with LeftBottom for a
                            ' rightward wire, and to the left with CenterBottom otherwise.
                            sampAdd = _sdoPage.Shapes.AddText(LeakageBreakerImage.Pin.X + If(firstElbDirection, LeakageBreakerImage.Width / 2 - 5, -LeakageBreakerImage.Width / 2 + 5), LeakageBreakerImage.Pin.Y - LeakageBreakerImage.Height / 2, strText, ReservedLayerKeys.PowerSupplyWiringDecoration)
                            sampAdd.PinType = If(firstElbDirection, SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom)
                            sampAdd.TextFontName = SpgDrawingConfig.InformationFontName
                            sampAdd.TextFontHeight = 11
                            sampAdd.Refresh()
                        End If
                    End If
                End If
            Next

            '３線式だったら、L2LレイヤのL2L線に電源工事部品を照会する。
            Select Case _powerSupplyWiringTypeKey
                ' In the three- and four-wire systems, one letter is added to the first wire whose
                ' only in item is an outdoor unit and whose only out item is an indoor unit.
                Case PowerSupplyWiringTypeKeys.電源配線3線式, PowerSupplyWiringTypeKeys.電源配線4線式
                    Dim direction1 As LineDirectionKeys
                    For Each powerWire As PowerWire In _powerWires
                        Dim inObjectType As Integer = If(powerWire.PWInItems.Count = 1 AndAlso TypeOf (powerWire.PWInItems.Item(0)) Is OutdoorUnit, 1, 0)
                        Dim outObjectType As Integer = If(powerWire.PWOutItems.Count = 1 AndAlso TypeOf (powerWire.PWOutItems.Item(0)) Is IndoorUnit, 1, 0)
                        ' Both values are 0 or 1, and And on them gives 1 only when both are 1,
                        ' which converts to True.
                        If inObjectType And outObjectType Then

                            ' The letter follows the switch count, so with 2 switches it is "c".
                            strText = Chr(97 + _powerSwitches.Count)
                            Dim sampAdd As SdoTextShape
                            pt = _root.MainWindow.SdoWrapper.GetSdoPolylineHalfPoint(powerWire.Shape, direction1)
                            ' The label is moved 10 units off the midpoint: to the side of a
                            ' vertical wire, or below a horizontal one on the Y axis. Exit For
                            ' then stops after the first matching wire.
                            If direction1 = LineDirectionKeys.Vertical Then
                                pt = New SdoPoint(pt.X + 10, pt.Y)
                            Else
                                pt = New SdoPoint(pt.X, pt.Y + 10)
                            End If
                            sampAdd = _sdoPage.Shapes.AddText(pt.X, pt.Y, strText, ReservedLayerKeys.PowerSupplyWiringDecoration)
                            sampAdd.PinType = If(direction1 = LineDirectionKeys.Vertical, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.LeftMiddle)
                            sampAdd.TextFontName = SpgDrawingConfig.InformationFontName
                            sampAdd.TextFontHeight = 18
                            sampAdd.Refresh()
                            Exit For
                        End If
                    Next
            End Select

            Dim blnIsElbNecessary As Boolean

            Dim pullBoxPointLst As SdoPointAndCountArray = New SdoPointAndCountArray

            ' Both ends of each wire are collected as pull-box candidates. In a building-multi
            ' division, wires with a connected outdoor unit are left out.
            For Each powerWire As PowerWire In _powerWires
                blnIsElbNecessary = False
                '自動的にELBを追加する必要があるか確認する
                If IsBuildingMulti(OutdoorUnitDivision) Then
                    Dim connectedOutdoorUnits As New List(Of OutdoorUnit)
                    GetPoweryWireConnectedOutdoorUnits(powerWire, connectedOutdoorUnits)

                    If connectedOutdoorUnits.Count > 0 Then
                        blnIsElbNecessary = True
                    End If
                End If

                If powerWire.Shape IsNot Nothing AndAlso Not blnIsElbNecessary Then
                    pullBoxPointLst.Add(powerWire.Shape.Vertexes.Item(0), Nothing)
                    pullBoxPointLst.Add(powerWire.Shape.Vertexes.Item(powerWire.Shape.Vertexes.Count - 1), Nothing)
                End If
            Next

            For i = 0 To pullBoxPointLst.Count - 1
                Dim currentPoint As SdoPointAndCount = pullBoxPointLst(i)
                ' A pull box is drawn only at entries whose Count is 3 or more. It is created at
                ' pt, resized to 10x10 and centred on the entry's point.
                If currentPoint.Count >= 3 Then
                    LeakageBreakerImage = _sdoPage.Shapes.AddImage(pt, PullboxImageSize, _root.ImageManager.GetImage("pullbox"), ReservedLayerKeys.PowerSupplyWiringDecoration)
                    LeakageBreakerImage.Height = 10
                    LeakageBreakerImage.Width = 10
                    LeakageBreakerImage.PinType = SdoShapePinTypes.CenterMiddle
                    LeakageBreakerImage.Pin = New SdoPoint(currentPoint.Point.X, currentPoint.Point.Y)
                    LeakageBreakerImage.Refresh()
                End If
            Next
        End Sub

        ''' <summary>
        ''' Offers the three-wire choice only when no indoor unit's master has a three-phase supply
        ''' key, and units without a master are ignored. The key changes only when the dialog
        ''' returns OK, so cancelling keeps the previous key. The dialog is disposed after it
        ''' closes, whatever the result.
        ''' </summary>
        Public Sub SelectPowerWiringTypeKey()
            Dim powerWiringTypeDialog = New Belsara.DialogObjects.PowerSupplyWiringTypeSelectDialog(_root)
            Dim dlgResult As DialogResult
            Dim blnHit As Boolean = False
            For Each indoorUnit As IndoorUnit In _indoorUnits
                If indoorUnit.Master IsNot Nothing Then
                    If indoorUnit.Master.PowerSupplyKey = PowerWireTypeKeys.三相 Then
                        blnHit = True
                        Exit For
                    End If
                End If
            Next
            powerWiringTypeDialog.AllowTriple = Not blnHit

            dlgResult = powerWiringTypeDialog.ShowDialog()
            If dlgResult = Windows.Forms.DialogResult.OK Then
                _powerSupplyWiringTypeKey = powerWiringTypeDialog.PowerSupplyWiringTypeKey
            End If
            powerWiringTypeDialog.Dispose()
        End Sub

#End Region

    End Class

End Namespace
