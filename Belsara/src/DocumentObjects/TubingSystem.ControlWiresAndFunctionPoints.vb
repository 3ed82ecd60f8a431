' Three routines work on this tubing system's drawing page and on its outdoor units, indoor units
' and solenoid valves, using the shared fields _sdoPage, _root, _outdoorUnits, _indoorUnits and
' _solenoidValves. RefreshControlWire looks for right-angle polylines on layer key 2 that meet end
' to end, three at one point. When that point lies close to the pin of a unit or controller image,
' it extends one arm to the far end of a perpendicular arm and hands the other two arms to
' CombineSdoPolyline. It then rescans the page until a pass makes no change.
' RefreshUnitFunctionPoints rebuilds the connect points of every unit image for the given input
' mode, and Check_GroupControlWire resets and then recomputes the group-wiring and
' remote-controller error flags on the indoor units.
Option Strict On
Option Explicit On

Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule


Namespace DocumentObjects

Partial Friend Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    '-------------------------------------------------------------------------------
    '　機能：グループ配線が描かれている配管系統の処理を行う
    '　引数：None
    '　戻値：None
    '-------------------------------------------------------------------------------
    Public Sub RefreshControlWire()
        ' Result is set when a pass has rewritten shapes. Both For Each loops over _sdoPage.Shapes
        ' are then left at once, and the Do loop starts a fresh scan from the first shape, so no
        ' enumeration carries on over a collection it has just changed. The method returns only
        ' after a full pass finds nothing to rewrite.
        Dim Result As Boolean = False
        ' These four slots record which polyline leaves the junction in each direction. Smaller Y
        ' counts as Top and larger Y as Bottom. The Left slot holds an arm whose end segment runs
        ' from the junction toward larger X, and the Right slot holds one that runs toward smaller
        ' X.
        Dim ShapeSdoTop As SdoShape = Nothing
        Dim ShapeSdoBottom As SdoShape = Nothing
        Dim ShapeSdoLeft As SdoShape = Nothing
        Dim ShapeSdoRight As SdoShape = Nothing
        ' LeftPoint is the tube end being tested as a junction, and RightPoint is the vertex next
        ' to it, which gives the direction of that end segment.
        Dim LeftPoint As SdoPoint
        Dim RightPoint As SdoPoint

        '「RefreshControlWireの処理を行って、リターンを受けない」を
        'リターンがある毎に実行を繰り返す為のループ
        Do

            'リターンフラグをクリア
            Result = False

            '現在のリターンになるForEachループからの脱出処理を行う為の制御
            For Each ShapeSdoTube As SdoShape In _sdoPage.Shapes

                '管の場合
                If ShapeSdoTube.LayerKey = 2 Then
                    If ShapeSdoTube.ShapeType = SdoShapeTypes.直角ポリライン Then
                        '直線の場合

                        If ShapeSdoTube.Vertexes.Count >= 2 Then
                            '接続点(2つ)で処理する為のF0R文
                            For Count As Integer = 0 To 1

                                ' The count starts at 1 for the tube itself, and each other
                                ' polyline with an end at LeftPoint adds one, so a value of 3
                                ' means exactly three polylines meet at that point.
                                Dim MatchCount As Integer = 1

                                '接続点取得
                                If Count = 0 Then
                                    LeftPoint = ShapeSdoTube.Vertexes.Item(0)
                                    RightPoint = ShapeSdoTube.Vertexes.Item(1)
                                Else
                                    LeftPoint = ShapeSdoTube.Vertexes.Item(ShapeSdoTube.Vertexes.Count - 1)
                                    RightPoint = ShapeSdoTube.Vertexes.Item(ShapeSdoTube.Vertexes.Count - 2)
                                End If

                                '縦垂直か横垂直の判断
                                'Line(下から上)
                                ShapeSdoLeft = Nothing
                                ' The slots are cleared for each end so that arms found for the
                                ' previous end, or for an earlier tube, cannot count toward this
                                ' junction.
                                ShapeSdoRight = Nothing
                                ShapeSdoTop = Nothing
                                ShapeSdoBottom = Nothing

                                ' Example: LeftPoint (100,200) and RightPoint (100,150) share X,
                                ' and LeftPoint.Y is the larger, so the tube runs upward and goes
                                ' into the Top slot. If the two points coincide, no slot is set.
                                If LeftPoint.X = RightPoint.X Then
                                    If LeftPoint.Y > RightPoint.Y Then
                                        ShapeSdoTop = ShapeSdoTube

                                        'Lineの座標反対(上から下)
                                    ElseIf LeftPoint.Y < RightPoint.Y Then
                                        ShapeSdoBottom = ShapeSdoTube
                                    End If
                                Else

                                    'Line(左から右)
                                    If LeftPoint.X < RightPoint.X Then
                                        ' Example: LeftPoint (100,200) and RightPoint (300,200)
                                        ' put the tube into the Left slot, because its end segment
                                        ' runs toward larger X.
                                        ShapeSdoLeft = ShapeSdoTube

                                        'Lineの座標反対(右から左)
                                    ElseIf LeftPoint.X > RightPoint.X Then
                                        ShapeSdoRight = ShapeSdoTube

                                    End If
                                End If

                                'ForEach
                                For Each ShapeSdoControlWire As SdoShape In _sdoPage.Shapes

                                    'Line座標(upper left)
                                    Dim ControlWirePoint(1) As SdoPoint

                                    'グループ配線の時
                                    If ShapeSdoControlWire.LayerKey = 2 Then
                                        ' The comparison is by reference, so the tube never counts
                                        ' as its own partner, even if another shape has the same
                                        ' vertices.
                                        If ShapeSdoControlWire.ShapeType = SdoShapeTypes.直角ポリライン AndAlso ShapeSdoControlWire IsNot ShapeSdoTube Then
                                            'Lineの時(自分自身以外)

                                            '比較するLine座標の左側の座標が存在したらvertexes数を一つ数える
                                            If LeftPoint.Identical(ShapeSdoControlWire.Vertexes.Item(0)) Then
                                                MatchCount = MatchCount + 1
                                                '座標を取得する
                                                ControlWirePoint(0) = ShapeSdoControlWire.Vertexes.Item(0)
                                                ControlWirePoint(1) = ShapeSdoControlWire.Vertexes.Item(1)

                                                'Lineの座標反対の場合
                                            ElseIf LeftPoint.Identical(ShapeSdoControlWire.Vertexes.Item(ShapeSdoControlWire.Vertexes.Count - 1)) Then
                                                MatchCount = MatchCount + 1
                                                '座標を取得する
                                                ControlWirePoint(0) = ShapeSdoControlWire.Vertexes.Item(ShapeSdoControlWire.Vertexes.Count - 1)
                                                ControlWirePoint(1) = ShapeSdoControlWire.Vertexes.Item(ShapeSdoControlWire.Vertexes.Count - 2)

                                            Else
                                                '接続していないLineは対象外
                                                Continue For
                                            End If

                                            'Line座標(左から右かの判断)
                                            If ControlWirePoint(0).Y = ControlWirePoint(1).Y Then

                                                'Lineの座標が(左から右)
                                                If ControlWirePoint(1).X > LeftPoint.X Then
                                                    ShapeSdoLeft = ShapeSdoControlWire

                                                    'Lineの座標反対(右から左)
                                                ElseIf ControlWirePoint(1).X < LeftPoint.X Then
                                                    ShapeSdoRight = ShapeSdoControlWire
                                                End If

                                                '上から下への判断
                                            ElseIf ControlWirePoint(0).X = ControlWirePoint(1).X Then

                                                'Lineの座標(上から下)
                                                If ControlWirePoint(1).Y < LeftPoint.Y Then
                                                    ShapeSdoTop = ShapeSdoControlWire

                                                    'Lineの座標反対(下から上)
                                                ElseIf ControlWirePoint(1).Y > LeftPoint.Y Then
                                                    ShapeSdoBottom = ShapeSdoControlWire
                                                End If

                                            End If

                                        End If

                                    End If

                                Next

                                'ShapeSdoのvertexes数が2つあるかどうかの検証
                                If MatchCount = 3 Then

                                    'ShapeSdoLeft,Top,Rightが同時に存在する場合の時
                                    If Not ShapeSdoRight Is Nothing And Not ShapeSdoLeft Is Nothing And Not ShapeSdoTop Is Nothing Then
                                        ' UnitPoint_left becomes the far end of the Top arm,
                                        ' meaning the vertex at the opposite end from the
                                        ' junction. The image search below is made at that point.
                                        Dim UnitPoint_left As SdoPoint = New SdoPoint

                                        'SdoTopの座標を取得する
                                        If LeftPoint.Identical(ShapeSdoTop.Vertexes.Item(0)) Then
                                            UnitPoint_left = ShapeSdoTop.Vertexes.Item(ShapeSdoTop.Vertexes.Count - 1)
                                        Else
                                            UnitPoint_left = ShapeSdoTop.Vertexes.Item(0)
                                        End If

                                        ' The search uses the Unit reserved layer first and falls
                                        ' back to the Controllers layer only when it returns
                                        ' Nothing. If neither search finds an image, this junction
                                        ' is left alone.
                                        Dim SdoWrapper_left As SdoShape = _root.MainWindow.SdoWrapper.SearchSdoShapeEx(_sdoPage, UnitPoint_left, ReservedLayerKeys.Unit, SdoShapeTypes.イメージ, Nothing)

                                        If SdoWrapper_left Is Nothing Then
                                            SdoWrapper_left = _root.MainWindow.SdoWrapper.SearchSdoShapeEx(_sdoPage, UnitPoint_left, ReservedLayerKeys.Controllers, SdoShapeTypes.イメージ, Nothing)
                                        End If

                                        If Not SdoWrapper_left Is Nothing Then

                                            'ユニットの範囲内に含まれる処理に置き換え
                                            Dim SdoTubeLeft As SdoShape = SdoWrapper_left
                                            Dim SdoTubePin_left As SdoPoint = SdoTubeLeft.Pin
                                            ' The rewrite goes ahead only if the found image's pin
                                            ' lies within 100 of the junction. For example, a pin
                                            ' at a distance of 80 passes and one at 120 does not.
                                            Dim Distance_left As Double = SdoTools.GetPointDistance(LeftPoint, SdoTubePin_left)
                                            SdoTubeLeft.Pin = SdoTubePin_left
                                            If Distance_left <= 100 Then

                                                'Topの座標取得
                                                If LeftPoint.Identical(ShapeSdoTop.Vertexes.Item(0)) Then
                                                    UnitPoint_left = ShapeSdoTop.Vertexes.Item(ShapeSdoTop.Vertexes.Count - 1)
                                                ElseIf LeftPoint.Identical(ShapeSdoTop.Vertexes.Item(ShapeSdoTop.Vertexes.Count - 1)) Then
                                                    UnitPoint_left = ShapeSdoTop.Vertexes.Item(0)
                                                End If

                                                'Leftの結合点がLineの座標と一致する場合の処理
                                                If LeftPoint.Identical(ShapeSdoLeft.Vertexes.Item(0)) Then
                                                    ShapeSdoLeft.Vertexes.Item(0).X = ShapeSdoLeft.Vertexes.Item(0).X + 30
                                                    ShapeSdoLeft.Vertexes.Insert(0, UnitPoint_left)
                                                ElseIf LeftPoint.Identical(ShapeSdoLeft.Vertexes.Item(ShapeSdoLeft.Vertexes.Count - 1)) Then
                                                    ShapeSdoLeft.Vertexes.Item(ShapeSdoLeft.Vertexes.Count - 1).X = ShapeSdoLeft.Vertexes.Item(ShapeSdoLeft.Vertexes.Count - 1).X + 30
                                                    ShapeSdoLeft.Vertexes.Add(UnitPoint_left)
                                                End If


                                                'グループ配線を更新
                                                ShapeSdoLeft.Refresh()

                                                'Topのlineを削除する
                                                _root.MainWindow.SdoWrapper.CombineSdoPolyline(_sdoPage.Shapes, ShapeSdoRight, ShapeSdoTop, _sdoPage.UndoBuffers.ActiveItem)

                                                Result = True
                                            End If
                                        End If

                                        'ShapeSdoLeft,Bottom,Rightが同時に存在する場合の時
                                    ElseIf Not ShapeSdoRight Is Nothing And Not ShapeSdoLeft Is Nothing And Not ShapeSdoBottom Is Nothing Then
                                        ' This follows the same steps as the Top case, but takes
                                        ' the far end of the Bottom arm. Right and Bottom are then
                                        ' combined.
                                        Dim UnitPoint_left As SdoPoint = New SdoPoint

                                        'SdoBottomの座標を取得する
                                        If LeftPoint.Identical(ShapeSdoBottom.Vertexes.Item(0)) Then
                                            UnitPoint_left = ShapeSdoBottom.Vertexes.Item(ShapeSdoBottom.Vertexes.Count - 1)
                                        Else
                                            UnitPoint_left = ShapeSdoBottom.Vertexes.Item(0)
                                        End If

                                        ' The search order is the same as before: the Unit layer
                                        ' first, then the Controllers layer, both at the far end
                                        ' of Bottom.
                                        Dim SdoWrapper_left As SdoShape = _root.MainWindow.SdoWrapper.SearchSdoShapeEx(_sdoPage, UnitPoint_left, ReservedLayerKeys.Unit, SdoShapeTypes.イメージ, Nothing)

                                        If SdoWrapper_left Is Nothing Then
                                            SdoWrapper_left = _root.MainWindow.SdoWrapper.SearchSdoShapeEx(_sdoPage, UnitPoint_left, ReservedLayerKeys.Controllers, SdoShapeTypes.イメージ, Nothing)
                                        End If

                                        If Not SdoWrapper_left Is Nothing Then

                                            'ユニットの範囲内に含まれる処理に置き換え
                                            Dim SdoTubeLeft As SdoShape = SdoWrapper_left
                                            Dim SdoTubePin_left As SdoPoint = SdoTubeLeft.Pin
                                            Dim Distance_left As Double = SdoTools.GetPointDistance(LeftPoint, SdoTubePin_left)
                                            SdoTubeLeft.Pin = SdoTubePin_left
                                            ' The same 100 limit on the distance from the junction
                                            ' to the image pin applies.
                                            If Distance_left <= 100 Then

                                                'Bottomの座標取得
                                                If LeftPoint.Identical(ShapeSdoBottom.Vertexes.Item(0)) Then
                                                    UnitPoint_left = ShapeSdoBottom.Vertexes.Item(ShapeSdoBottom.Vertexes.Count - 1)
                                                ElseIf LeftPoint.Identical(ShapeSdoBottom.Vertexes.Item(ShapeSdoBottom.Vertexes.Count - 1)) Then
                                                    UnitPoint_left = ShapeSdoBottom.Vertexes.Item(0)
                                                End If

                                                'Leftの結合点がLineの座標と一致する場合の処理
                                                If LeftPoint.Identical(ShapeSdoLeft.Vertexes.Item(0)) Then
                                                    ShapeSdoLeft.Vertexes.Item(0).X = ShapeSdoLeft.Vertexes.Item(0).X + 30
                                                    ShapeSdoLeft.Vertexes.Insert(0, UnitPoint_left)
                                                ElseIf LeftPoint.Identical(ShapeSdoLeft.Vertexes.Item(ShapeSdoLeft.Vertexes.Count - 1)) Then
                                                    ShapeSdoLeft.Vertexes.Item(ShapeSdoLeft.Vertexes.Count - 1).X = ShapeSdoLeft.Vertexes.Item(ShapeSdoLeft.Vertexes.Count - 1).X + 30
                                                    ShapeSdoLeft.Vertexes.Add(UnitPoint_left)
                                                End If
                                                'グループ配線を更新
                                                ShapeSdoLeft.Refresh()
                                                'Bottomのlineを削除する
                                                _root.MainWindow.SdoWrapper.CombineSdoPolyline(_sdoPage.Shapes, ShapeSdoRight, ShapeSdoBottom, _sdoPage.UndoBuffers.ActiveItem)
                                                Result = True
                                            End If
                                        End If
                                        'ShapeSdoTop,Bottom,Rightが同時に存在する場合の時
                                    ElseIf Not ShapeSdoRight Is Nothing And Not ShapeSdoBottom Is Nothing And Not ShapeSdoTop Is Nothing Then
                                        ' In this case the Right arm is rewritten toward the far
                                        ' end of Top, and the two vertical arms, Bottom and Top,
                                        ' are combined.
                                        Dim UnitPoint_left As SdoPoint = New SdoPoint

                                        'SdoTopの座標を取得する
                                        If LeftPoint.Identical(ShapeSdoTop.Vertexes.Item(0)) Then
                                            UnitPoint_left = ShapeSdoTop.Vertexes.Item(ShapeSdoTop.Vertexes.Count - 1)
                                        Else
                                            UnitPoint_left = ShapeSdoTop.Vertexes.Item(0)
                                        End If

                                        Dim SdoWrapper_left As SdoShape = _root.MainWindow.SdoWrapper.SearchSdoShapeEx(_sdoPage, UnitPoint_left, ReservedLayerKeys.Unit, SdoShapeTypes.イメージ, Nothing)

                                        If SdoWrapper_left Is Nothing Then
                                            SdoWrapper_left = _root.MainWindow.SdoWrapper.SearchSdoShapeEx(_sdoPage, UnitPoint_left, ReservedLayerKeys.Controllers, SdoShapeTypes.イメージ, Nothing)
                                        End If

                                        If Not SdoWrapper_left Is Nothing Then

                                            'ユニットの範囲内に含まれる処理に置き換え
                                            Dim SdoTubeLeft As SdoShape = SdoWrapper_left
                                            Dim SdoTubePin_left As SdoPoint = SdoTubeLeft.Pin
                                            Dim Distance_left As Double = SdoTools.GetPointDistance(LeftPoint, SdoTubePin_left)
                                            SdoTubeLeft.Pin = SdoTubePin_left
                                            ' The rewrite is again limited to an image pin within
                                            ' 100 of the junction.
                                            If Distance_left <= 100 Then

                                                '座標のLeftとのつなぎ先がtopの座標と一致する場合
                                                If LeftPoint.Identical(ShapeSdoTop.Vertexes.Item(0)) Then
                                                    UnitPoint_left = ShapeSdoTop.Vertexes.Item(ShapeSdoTop.Vertexes.Count - 1)
                                                ElseIf LeftPoint.Identical(ShapeSdoTop.Vertexes.Item(ShapeSdoTop.Vertexes.Count - 1)) Then
                                                    UnitPoint_left = ShapeSdoTop.Vertexes.Item(0)
                                                End If

                                                'Rightの結合点がLineの座標と一致する場合の処理
                                                If LeftPoint.Identical(ShapeSdoRight.Vertexes.Item(0)) Then
                                                    ShapeSdoRight.Vertexes.Item(0).X = ShapeSdoRight.Vertexes.Item(0).X - 30
                                                    ShapeSdoRight.Vertexes.Insert(0, UnitPoint_left)
                                                ElseIf LeftPoint.Identical(ShapeSdoRight.Vertexes.Item(ShapeSdoRight.Vertexes.Count - 1)) Then
                                                    ShapeSdoRight.Vertexes.Item(ShapeSdoRight.Vertexes.Count - 1).X = ShapeSdoRight.Vertexes.Item(ShapeSdoRight.Vertexes.Count - 1).X - 30
                                                    ShapeSdoRight.Vertexes.Add(UnitPoint_left)
                                                End If

                                                'グループ配線を更新
                                                ShapeSdoRight.Refresh()

                                                'Topのlineを削除する
                                                _root.MainWindow.SdoWrapper.CombineSdoPolyline(_sdoPage.Shapes, ShapeSdoBottom, ShapeSdoTop, _sdoPage.UndoBuffers.ActiveItem)
                                                Result = True
                                            End If
                                        End If
                                    End If
                                ElseIf MatchCount = 4 Then
                                End If

                                ' After a rewrite, the tube's other end is not tested, because the
                                ' shapes it was matched against have changed.
                                If Result Then Exit For

                            Next

                            ' The scan of the page ends once either end of this tube caused a
                            ' rewrite. The Count loop stops at that end, so the tube's other
                            ' end is not tested on the changed shapes.
                            If Result Then Exit For

                        End If
                    End If
                End If

            Next

        Loop While Result

    End Sub

    '-------------------------------------------------------------------------------
    '　機能：ユニットの接続点図形をモードに応じて切り換える
    '　引数：Mode - [I/ ]:
    '　戻値：None
    '-------------------------------------------------------------------------------
    Public Sub RefreshUnitFunctionPoints( _
        ByVal mode As Talvato.SpgGlobalModule.InputModeTypes _
        )

        ' Only the 冷媒配管, 操作配線 and 電源配線 modes rebuild points, and any other mode leaves every
        ' unit's function points as they were. Each rebuilt point is a ConnectPoint placed at a
        ' fixed X offset from the shape's Pin, always at the pin's Y.
        Dim OutdoorUnit As OutdoorUnit
        Dim IndoorUnit As IndoorUnit
        Dim SdoImageShape As SdoImageShape

        Select Case mode

            ' The two modes listed here share the same rules: one centred point for each outdoor
            ' unit, and for indoor units a count that depends on twin status, the system's
            ' GroupKey and the outdoor unit size.
            Case InputModeTypes.冷媒配管, InputModeTypes.操作配線

                '-----------------------------------------------------------------------
                ' 室外機
                '-----------------------------------------------------------------------
                For Each OutdoorUnit In _outdoorUnits
                    SdoImageShape = OutdoorUnit.Shape

                    ' Clearing before adding means repeated calls replace the points rather than
                    ' adding to them.
                    SdoImageShape.FunctionPoints.Clear()

                    SdoImageShape.FunctionPoints.Add( _
                        SdoFunctionPointTypes.ConnectPoint, _
                        SdoImageShape.Pin.X, _
                        SdoImageShape.Pin.Y, _
                        0, _
                        False, _
                        "" _
                        )
                    ' Refresh is called only after the shape's point list has been fully rebuilt.
                    SdoImageShape.Refresh()
                Next OutdoorUnit

                '-----------------------------------------------------------------------
                ' 室内機
                '-----------------------------------------------------------------------
                For Each IndoorUnit In _indoorUnits
                    ' Each indoor unit is handled independently, and its image is cleared before
                    ' one of the branches below adds its points.
                    SdoImageShape = IndoorUnit.Shape

                    SdoImageShape.FunctionPoints.Clear()

                    'ツインの時
                    If IndoorUnit.MasterDivision IsNot Nothing AndAlso IndoorUnit.MasterDivision.TwinOutdoorUnit Then

                        SdoImageShape.FunctionPoints.Add( _
                            SdoFunctionPointTypes.ConnectPoint, _
                            SdoImageShape.Pin.X - 10, _
                            SdoImageShape.Pin.Y, _
                            0, _
                            False, _
                            "" _
                                )

                        SdoImageShape.FunctionPoints.Add( _
                            SdoFunctionPointTypes.ConnectPoint, _
                            SdoImageShape.Pin.X + 10, _
                            SdoImageShape.Pin.Y, _
                            0, _
                            False, _
                            "" _
                                )

                        '基板工事ユニットの時
                    ElseIf GroupKey = OutdoorUnitGroupKeys.PAC_UX4_設備用 _
                        OrElse GroupKey = OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル Then

                        'ユニットが廃止になった時のエラー回避
                        If SetOutdoorUnit IsNot Nothing Then

                            ' Sizes 850, 1120 and 1400 give two points 20 either side of the pin,
                            ' and size 1600 gives two points 10 either side. Points are added only
                            ' when the unit has no InItems, so a unit with InItems, or any other
                            ' size, ends with no connect point at all. When SetOutdoorUnit is
                            ' Nothing, the unit gets one point at the pin.
                            Select Case SetOutdoorUnit.UnitSize

                                Case 850, 1120, 1400
                                    '入力口があるかどうか
                                    If IndoorUnit.InItems.Count = 0 Then

                                        SdoImageShape.FunctionPoints.Add( _
                                            SdoFunctionPointTypes.ConnectPoint, _
                                            SdoImageShape.Pin.X - 20, _
                                            SdoImageShape.Pin.Y, _
                                            0, _
                                            False, _
                                            "" _
                                        )

                                        SdoImageShape.FunctionPoints.Add( _
                                            SdoFunctionPointTypes.ConnectPoint, _
                                            SdoImageShape.Pin.X + 20, _
                                            SdoImageShape.Pin.Y, _
                                            0, _
                                            False, _
                                            "" _
                                        )

                                    End If
                                    Exit Select

                                Case 1600
                                    '入力口があるかどうか
                                    If IndoorUnit.InItems.Count = 0 Then

                                        SdoImageShape.FunctionPoints.Add( _
                                           SdoFunctionPointTypes.ConnectPoint, _
                                           SdoImageShape.Pin.X - 10, _
                                           SdoImageShape.Pin.Y, _
                                           0, _
                                           False, _
                                           "" _
                                        )

                                        SdoImageShape.FunctionPoints.Add( _
                                            SdoFunctionPointTypes.ConnectPoint, _
                                            SdoImageShape.Pin.X + 10, _
                                            SdoImageShape.Pin.Y, _
                                            0, _
                                            False, _
                                            "" _
                                        )

                                    End If
                                    Exit Select

                            End Select

                        Else
                            '室内機がシングル接続の時
                            SdoImageShape.FunctionPoints.Add( _
                                SdoFunctionPointTypes.ConnectPoint, _
                                SdoImageShape.Pin.X, _
                                SdoImageShape.Pin.Y, _
                                0, _
                                False, _
                                "" _
                            )
                        End If

                        'その他のシリーズは全ててシングル接続
                    Else
                        ' A non-twin unit outside those two group keys gets a single point exactly
                        ' at its pin.
                        SdoImageShape.FunctionPoints.Add( _
                            SdoFunctionPointTypes.ConnectPoint, _
                            SdoImageShape.Pin.X, _
                            SdoImageShape.Pin.Y, _
                            0, _
                            False, _
                            "" _
                        )
                    End If

                    SdoImageShape.Refresh()
                Next IndoorUnit

            ' In 電源配線 mode, every outdoor unit gets a centred point. Indoor units get two or one
            ' points depending on their power supply key.
            Case InputModeTypes.電源配線

                '-----------------------------------------------------------------------
                ' 室外機
                '-----------------------------------------------------------------------
                For Each OutdoorUnit In _outdoorUnits
                    SdoImageShape = OutdoorUnit.Shape

                    SdoImageShape.FunctionPoints.Clear()
                    ' This centred point is always added, so in the group-key case below an
                    ' outdoor unit ends with three points: at the pin, and 10 to each side.
                    SdoImageShape.FunctionPoints.Add( _
                        SdoFunctionPointTypes.ConnectPoint, _
                        SdoImageShape.Pin.X, _
                        SdoImageShape.Pin.Y, _
                        0, _
                        False, _
                        "" _
                        )

                    'E形エスパシオの時
                    If OutdoorUnitDivision IsNot Nothing AndAlso OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_E形エスパシオ Then

                        'ツインの時
                        SdoImageShape.FunctionPoints.Add( _
                            SdoFunctionPointTypes.ConnectPoint, _
                            SdoImageShape.Pin.X - 10, _
                            SdoImageShape.Pin.Y, _
                            0, _
                            False, _
                            "" _
                            )

                        'ツインの時
                        SdoImageShape.FunctionPoints.Add( _
                            SdoFunctionPointTypes.ConnectPoint, _
                            SdoImageShape.Pin.X + 10, _
                            SdoImageShape.Pin.Y, _
                            0, _
                            False, _
                            "" _
                            )

                    End If

                    SdoImageShape.Refresh()
                Next OutdoorUnit

                '-----------------------------------------------------------------------
                ' 室内機
                '-----------------------------------------------------------------------
                For Each IndoorUnit In _indoorUnits
                    ' A unit whose Master.PowerSupplyKey is 単相 gets two points 10 either side of
                    ' the pin, and any other key gets one point at the pin.
                    SdoImageShape = IndoorUnit.Shape

                    SdoImageShape.FunctionPoints.Clear()

                    '単相ならば
                    If IndoorUnit.Master.PowerSupplyKey = PowerWireTypeKeys.単相 Then

                        'ツインの時
                        SdoImageShape.FunctionPoints.Add( _
                            SdoFunctionPointTypes.ConnectPoint, _
                            SdoImageShape.Pin.X - 10, _
                            SdoImageShape.Pin.Y, _
                            0, _
                            False, _
                            "" _
                            )

                        'ツインの時
                        SdoImageShape.FunctionPoints.Add( _
                            SdoFunctionPointTypes.ConnectPoint, _
                            SdoImageShape.Pin.X + 10, _
                            SdoImageShape.Pin.Y, _
                            0, _
                            False, _
                            "" _
                            )

                    Else

                        SdoImageShape.FunctionPoints.Add( _
                                   SdoFunctionPointTypes.ConnectPoint, _
                                   SdoImageShape.Pin.X, _
                                   SdoImageShape.Pin.Y, _
                                   0, _
                                   False, _
                                   "" _
                               )

                    End If

                    SdoImageShape.Refresh()
                Next IndoorUnit


        End Select

    End Sub

    '-------------------------------------------------------------------------------
    '　機能：リモコン台数違反<2011>/グループ制御配線エラー<2012>チェック処理を行う
    '　引数：なし
    '　戻値：なし
    '　備考：呼び出し元では、Root.InquiryObjectStateNotificationInformによって、
    '       戻り値を変換する
    '-------------------------------------------------------------------------------
    Public Sub Check_GroupControlWire()

        'チェック前に、不要エラーステータスを削除する
        Dim ControlWirGroupKeyMax As Integer = 0
        ' Every indoor unit's flags are reset before either early exit below, so no flag from an
        ' earlier call survives even when the rest of the check is skipped. The same pass finds
        ' the largest ControlWiringGroupKey, which bounds the per-key loop at the end.
        For Each unit As IndoorUnit In _indoorUnits

            '組み合わせ違反エラーのクリアを行う
            unit.GroupControlWiringError = False
            unit.RemoteControllerError = IndoorUnit.RemoteControllerErrorState.None

            'ControlWirGroupKeyMaxの更新を行う
            If unit.ControlWiringGroupKey > ControlWirGroupKeyMax Then
                ControlWirGroupKeyMax = unit.ControlWiringGroupKey
            End If
        Next unit

        '未設定ならば
        If OutdoorUnitDivision Is Nothing Then
            Exit Sub
        End If

        '以下は、現状、「C.4形W3RはTwin系」の時のみ、だけである
        If OutdoorUnitDivision.GroupKey <> OutdoorUnitGroupKeys.PAC_BN1形W3WAY Then
            ' When the division is unset or has any other group key, only the reset above runs,
            ' and the per-key remote-controller count at the end is skipped as well.
            Exit Sub
        End If

        'COP<3253>のグループ配線チェックを行う
        For Each valve As SolenoidValve In _solenoidValves

            '外部出力配管系統が存在しなかったらスキップ
            If valve.OutItems.Count <= 0 Then
                Continue For
            End If

            '外部出力配管系統が管以外ならスキップ
            If TypeOf valve.OutItems.Item(0) IsNot Tube Then
                Continue For
            End If

            'configure
            Dim tube0 As Tube = DirectCast(valve.OutItems.Item(0), Tube)

            '管が設備範囲を跨る時
            '|_1 AC ○Q1 流入配管 -------|----- ○ 室内ユニット
            '                     -------|----- ○ 室内ユニット
            '                     Y0K1  Y0K2

            If tube0.OutItems.Count <= 0 Then
                Continue For
            End If

            '開閉弁の下流が分岐でなかったらスキップ
            If TypeOf tube0.OutItems.Item(0) IsNot Branch Then
                Continue For
            End If

            Dim branchItem As Branch = DirectCast(tube0.OutItems.Item(0), Branch)

            'アウトアイテムが1つ以下ならグループ配線関係のままスキップ
            If branchItem.OutItems.Count <= 1 Then
                ' A branch with one output or none is skipped, so the checks below apply only
                ' where at least two paths leave the branch.
                Continue For
            End If

            'グループ配線を構成する室内機を蓄積するリスト
            Dim controlWireGroup As New List(Of IndoorUnit)

            ' The value -1 means no unit has been seen yet. It then takes the first unit's key,
            ' and becomes -2 once any unit differs. Example: keys 3,3 keep 3, while keys 3,4 give
            ' -2.
            Dim controlWiringGroupKey As Integer = -1
            ' This counts units that have any remote controller. Each unit adds at most one,
            ' whatever its RemoteControllerCount is.
            Dim remoteControllerCount As Integer = 0
            Dim semisenFlg As Boolean = False

            For idx As Integer = 0 To branchItem.OutItems.Count - 1

                '室内機でなかったらスキップ
                If TypeOf branchItem.OutItems(idx) IsNot Tube Then
                    Continue For
                End If

                'configure
                Dim outTube As Tube = DirectCast(branchItem.OutItems(idx), Tube)
                If (outTube.OutItems.Count <= 0) OrElse (TypeOf outTube.OutItems.Item(0) IsNot IndoorUnit) Then
                    Continue For
                End If

                Dim outIndoorUnit As IndoorUnit = DirectCast(outTube.OutItems(0), IndoorUnit)
                ' Units are added in branch output order, so Item(0) below is the unit reached
                ' through the lowest output index.
                controlWireGroup.Add(outIndoorUnit)

                'セミセン対応のユニットが使われていたらセミセン対応フラグを立てる
                If outIndoorUnit.MasterDivision IsNot Nothing AndAlso outIndoorUnit.MasterDivision.SemisenFlg Then
                    semisenFlg = True
                End If

                If controlWiringGroupKey = -1 Then
                    controlWiringGroupKey = outIndoorUnit.ControlWiringGroupKey

                ElseIf outIndoorUnit.ControlWiringGroupKey <> controlWiringGroupKey Then
                    'グループ配線が異なる代入形跡が見られたら
                    controlWiringGroupKey = -2
                End If

                'リモコン有りならばリモコンカウントをアップ
                If outIndoorUnit.RemoteControllerKey <> RemoteControllerKeys.None Then
                    remoteControllerCount += 1
                End If

            Next idx

            'セミセン対応ユニットがあった時
            If semisenFlg Then

                'グループ配線対はセミセン対応のユニットになるので配線グループの全てが対象
                For Each unit As IndoorUnit In controlWireGroup
                    ' GroupControlWiringError is set on every collected unit of the branch, not
                    ' only on the units that have the flag.
                    unit.GroupControlWiringError = True
                Next

            End If

            '2台以上のリモコン有りユニットが接続されていたら
            If 1 < remoteControllerCount Then
                '配線グループの先頭にリモコンエラーを立てる
                controlWireGroup.Item(0).RemoteControllerError = IndoorUnit.RemoteControllerErrorState.グループ配線エラー
            End If

            ' Example: two units with keys 2,2 and one remote controller pass. Keys 2,0 (giving
            ' -2), keys 0,0, no remote controller at all, or two remote controllers each mark the
            ' first unit. A branch with one indoor unit is never marked here.
            If (controlWireGroup.Count > 1) AndAlso (controlWiringGroupKey <= 0 Or remoteControllerCount = 0 Or remoteControllerCount > 1) Then
                '配線グループが接続されているのに、有効なグループIDになっていない
                '又は、リモコンを持つユニットがなかったり、2つ以上存在する
                controlWireGroup.Item(0).RemoteControllerError = IndoorUnit.RemoteControllerErrorState.グループ配線エラー
            End If

        Next valve

        ' The second phase totals RemoteControllerCount per control-wiring group key from 1 up to
        ' the maximum found earlier. Keys of 0 or less are never checked.
        Dim ControlWirGroupKey As Integer = 0
        '室内機のセンサ台数のグループ毎の状態をチェックする
        For ControlWirGroupKey = 1 To ControlWirGroupKeyMax

            Dim RemoteControllerCountControlWirGroupKey As Integer = 0

            For Each unit As IndoorUnit In _indoorUnits

                '同一配線グループキーか？
                If unit.ControlWiringGroupKey <> ControlWirGroupKey Then
                    Continue For
                End If

                If unit.RemoteControllerKey <> RemoteControllerKeys.None Then
                    ' Only units with a remote-controller key add their RemoteControllerCount.
                    ' Example: units A and B in group 2 with a count of 1 each total 2, and so
                    ' does a single unit with a count of 2.
                    RemoteControllerCountControlWirGroupKey += unit.RemoteControllerCount
                End If

            Next

            ' Every unit in an over-count group gets リモコン台数エラー. Because this phase runs after the
            ' branch checks, it replaces any グループ配線エラー set on those units above.
            If RemoteControllerCountControlWirGroupKey > 1 Then
                'センサの数が2台以上なら、エラーをセット
                For Each unit As IndoorUnit In _indoorUnits
                    If unit.ControlWiringGroupKey <> ControlWirGroupKey Then
                        Continue For
                    End If
                    unit.RemoteControllerError = IndoorUnit.RemoteControllerErrorState.リモコン台数エラー
                Next
            End If

        Next

    End Sub

End Class

End Namespace
