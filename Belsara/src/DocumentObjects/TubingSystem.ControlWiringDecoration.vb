' Redraws the control-wiring decorations on this tubing system's drawing page and rebuilds its
' power-supply wiring connections. RefreshControlWiringDecoration first clears the decoration
' layer. It then adds, in order: slash marks on control wires, tick marks and labels for link
' systems, and remote-controller, timer and relay-board images for indoor and outdoor units. After
' those come a service link adapter for one outdoor-unit group, terminal blocks for gateways that
' belong to this system, and eco-navi sensors. EnumBottomConnectedIndoorUnits walks downstream
' through the piping and collects the indoor units it reaches into a caller-supplied list.
' RefreshPowerSupplyWiringConnection clears every in/out power link and then re-seeds the links
' from each power switch.
Imports System.Math
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule

Namespace DocumentObjects

    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region " フィールド "

#End Region

#Region " インスタンスメソッド "


#Region " 操作配線デコレーション更新 "
        ' *********************************************************************************
        '  機能      : 操作配線デコレーション更新
        '
        '  返り値    : なし
        '
        '  機能説明  : 操作配線デコレーション図形を更新する
        '
        '  備考      :
        ' *********************************************************************************
        Public Sub RefreshControlWiringDecoration()

            ' Every image placed below uses this 20 by 20 size, except the gateway terminal block,
            ' which is given 30 by 30 explicitly after it is added.
            Dim blockSize As New SdoSize(20, 20)                ' 「ブロック」サイズ

            Dim imageShape As SdoImageShape = Nothing           ' 「イメージ」図形
            Dim polyline As SdoPolylineShape = Nothing          ' 「ポリライン」図形
            Dim line As SdoLineShape = Nothing                  ' 「直線」図形
            Dim filename As String = ""                         ' 「ファイル名」図形
            Dim controlWire As ControlWire                      ' 操作配線オブジェクト
            ' The number of strokes in each control-wire slash mark: 3 for three-wire power
            ' wiring, otherwise 2. A wire connected to a controller overrides this to 2.
            Dim branchNumber As Integer = 2                     ' 分岐数
            Dim cwPointSize As Integer                          ' 操作配線ポイントサイズ
            Dim cwPoint As New SdoPoint                         ' 操作配線ポイント
            ' Never assigned directly here; it is read after being passed to
            ' GetSdoPolylineHalfPoint for each control wire, so it reflects the last wire
            ' examined.
            Dim direction As LineDirectionKeys                  ' 操作配線の方向

            ' With three-wire power wiring, each plain control-wire mark gets three strokes
            ' instead of two.
            If _powerSupplyWiringTypeKey = PowerSupplyWiringTypeKeys.電源配線3線式 Then
                branchNumber = 3
            Else
                branchNumber = 2
            End If

            ' 操作配線デコレーションをクリア
            _root.MainWindow.SdoWrapper.RemoveShapesByLayerKey(_sdoPage, ReservedLayerKeys.ControlWiringDecoration)

            ' まず配管系統の操作配線箇所にマークを付ける
            For Each controlWire In _controlWires
                ' Control wires that have no shape on the page are skipped entirely.
                If Not controlWire.Shape Is Nothing Then
                    cwPoint = _root.MainWindow.SdoWrapper.GetSdoPolylineHalfPoint(controlWire.Shape, direction)
                    ' The mark is placed at the polyline's half point. Slanted wires get no mark,
                    ' and the last AddSlush argument tells it whether the wire at that point runs
                    ' horizontally.
                    If direction <> LineDirectionKeys.Slant Then
                        cwPointSize = branchNumber
                        ' A wire leading to a controller always gets two strokes, even in a
                        ' three-wire system.
                        If Me.IsConnectedControler(controlWire) = True Then
                            cwPointSize = 2
                        End If
                        Me.AddSlush(cwPoint, cwPointSize, ReservedLayerKeys.ControlWiringDecoration, _
                                    Color.Empty, direction = LineDirectionKeys.Horizontal)

                    End If
                End If
            Next

            ' リンクシステムオブジェクト
            Dim linkSystem As LinkSystem
            ' Each linked system gets two parallel short strokes near its shape and, when it
            ' points at another tubing system, that system's name as a label.
            For Each linkSystem In Me._linkSystems
                ' Link systems without a shape are skipped.
                If Not linkSystem.Shape Is Nothing Then

                    Dim shape As SdoLineShape
                    Dim point As New SdoPoint(linkSystem.Shape.Vertexes.Item(2).X, linkSystem.Shape.Vertexes.Item(2).Y)   ' 文字列ポイント

                    ' Each stroke is a 10 by 20 diagonal centred on the point, running from (x-5,
                    ' y-10) to (x+5, y+10). The same stroke geometry is used for the relay-board
                    ' marks further down.
                    shape = Me._sdoPage.Shapes.AddLine(point.X - 5, point.Y - 10, point.X + 5, point.Y + 10, 3)   ' ラインシェイプ追加
                    shape.LineColor = SpgDrawingConfig.ControlWire                                                  ' ライン色設定
                    shape.LineWidth = 1

                    ' Shifts the second stroke by (±10)/2 = 5 units: left when Direction is 0,
                    ' right otherwise. For example, a vertex at x=200 with Direction 0 gives
                    ' strokes at x=200 and x=195.
                    point.Offset((If(linkSystem.Direction = 0, -1, 1) * 10) / 2, 0)                                        ' ポイントのオフセット

                    shape = Me._sdoPage.Shapes.AddLine(point.X - 5, point.Y - 10, point.X + 5, point.Y + 10, 3)   ' ラインシェイプ追加
                    shape.LineColor = SpgDrawingConfig.ControlWire                                                  ' ライン色設定
                    shape.LineWidth = 1

                    point.Offset(25, 0)                                                                             ' ポイントのオフセット
                    If Not linkSystem.TubingSystem Is Nothing Then
                        ' The label's x comes from vertex Item(1), not from the stroke point.
                        ' Because only x offsets were applied, its y is the vertex Item(2) y minus
                        ' 12.
                        Dim strText As String = linkSystem.TubingSystem.Text                                                    ' 文字列

                        ' 文字列シェイプ追加 (x=室外機配置位置, y=現在のy位置-オフセット)
                        Dim textShape As SdoTextShape = Me._sdoPage.Shapes.AddText(linkSystem.Shape.Vertexes.Item(1).X, point.Y - 12, strText, 3)

                        ' Direction 0 centres the label on its x; any other direction anchors the
                        ' label's left edge there.
                        If linkSystem.Direction = 0 Then
                            textShape.PinType = SdoShapePinTypes.CenterMiddle
                        Else
                            textShape.PinType = SdoShapePinTypes.LeftMiddle
                        End If

                        textShape.TextFontHeight = 10

                        textShape.Refresh()
                    End If
                End If
            Next


            ' 室内機
            For Each Iu As IndoorUnit In Me._indoorUnits
                ' Indoor units without a shape get neither controller images nor relay-board
                ' drawings.
                If Not Iu.Shape Is Nothing Then

                    ' リモートコントローラ型式コードに対応するイメージを配置する
                    Dim point As SdoPoint = Iu.Shape.Pin
                    Dim point2 As SdoPoint


                    ' The controller image row sits 70 units in negative y from the unit's pin.
                    point.Offset(0, -70)

                    ' 種類の文字列を取得する
                    Select Case Iu.RemoteControllerKey
                        ' When a standard controller has a second unit, the main image is moved 10
                        ' left so the child image, placed 20 to the right later, straddles the
                        ' unit. For a pin at x=100, the images land at 90 and 110.
                        Case RemoteControllerKeys.標準リモコン
                            filename = "remote_controller"
                            If Iu.RemoteControllerCount > 1 Then
                                point.Offset(-10, 0)
                            End If
                        Case RemoteControllerKeys.標準リモコン_子機
                            filename = "remote_controller_child"
                        Case RemoteControllerKeys.専用リモコン
                            filename = "remote_controller_attached"
                        Case RemoteControllerKeys.ワイヤレスリモコン
                            filename = "remote_controller_wireless"
                        ' An unknown controller key leaves filename empty, so nothing is drawn
                        ' unless a timer is set.
                        Case Else
                            filename = ""
                    End Select
                    ' A timer alone becomes the only image. If a controller image is also present,
                    ' everything shifts another 10 left to make room for the timer image later.
                    ' Example: a standard controller with count 2 and a timer at pin x=100 gives
                    ' images at 80, 100 and 120.
                    If Iu.Timer = True Then
                        If filename.Length = 0 Then
                            filename = "timer"
                        Else
                            point.Offset(-10, 0)
                        End If
                    End If

                    ' ファイル名の設定があればイメージを配置する
                    If filename.Length > 0 Then

                        ' A wireless controller has no wire to the unit. Instead a zigzag is drawn
                        ' below the image point through (x-5, y+10), (x+5, y+20), (x-5, y+30) and
                        ' (x+5, y+40), followed by two 10-unit lines from the last vertex.
                        If Iu.RemoteControllerKey = RemoteControllerKeys.ワイヤレスリモコン Then
                            '無線型はアンテナ線を引く
                            polyline = Me._sdoPage.Shapes.AddPolyline(3)                                        ' ライン定義追加
                            polyline.LineColor = SpgDrawingConfig.ControlWire                                   ' ライン色設定
                            polyline.LineWidth = 1

                            Dim antenna As New SdoPoint(point.X - 5, point.Y + 10)
                            polyline.Vertexes.Add(antenna.X, antenna.Y)
                            antenna.Offset(10, 10)
                            polyline.Vertexes.Add(antenna.X, antenna.Y)
                            antenna.Offset(-10, 10)
                            polyline.Vertexes.Add(antenna.X, antenna.Y)
                            antenna.Offset(10, 10)
                            polyline.Vertexes.Add(antenna.X, antenna.Y)
                            polyline.Refresh()

                            line = Me._sdoPage.Shapes.AddLine(antenna.X, antenna.Y, antenna.X - 10, antenna.Y, 3)    ' ラインシェイプ追加
                            line.LineColor = SpgDrawingConfig.ControlWire                                           ' ライン色設定
                            line.LineWidth = 1
                            line = Me._sdoPage.Shapes.AddLine(antenna.X, antenna.Y, antenna.X, antenna.Y - 10, 3)   ' ラインシェイプ追加
                            line.LineColor = SpgDrawingConfig.ControlWire                                           ' ライン色設定
                            line.LineWidth = 1
                        Else
                            ' Wired controllers get a vertical line at the unit's pin x, from the
                            ' pin up to the image row, even when the image itself was shifted
                            ' sideways. A two-stroke slash is placed on this line, 30 units from
                            ' the image row.
                            line = Me._sdoPage.Shapes.AddLine(Iu.Shape.Pin.X, Iu.Shape.Pin.Y, Iu.Shape.Pin.X, point.Y, 3)    ' ラインシェイプ追加
                            line.LineColor = SpgDrawingConfig.ControlWire                                       ' ライン色設定
                            line.LineWidth = 1
                            Me.AddSlush(New SdoPoint(Iu.Shape.Pin.X, point.Y + 30), 2, ReservedLayerKeys.ControlWiringDecoration, _
                                        Color.Empty, False)
                        End If

                        ' リモートコントローラ画像を配置する
                        imageShape = Me._sdoPage.Shapes.AddImage(point, blockSize, Me._root.ImageManager.GetImage(filename), 3)  ' イメージシェイプ追加
                        imageShape.PinType = SdoShapePinTypes.CenterMiddle                                     ' ピンタイプ設定
                        imageShape.Pin = point                                                                  ' ピン設定
                        imageShape.Refresh()


                        ' The child image goes 20 to the right of the main image. Setting filename
                        ' here also makes the timer check below treat this as a non-timer image.
                        If Iu.RemoteControllerCount > 1 Then
                            filename = "remote_controller_child"
                            point.Offset(20, 0)
                            ' リモートコントローラ画像を配置する
                            imageShape = Me._sdoPage.Shapes.AddImage(point, blockSize, Me._root.ImageManager.GetImage(filename), 3)  ' イメージシェイプ追加
                            imageShape.PinType = SdoShapePinTypes.CenterMiddle                                     ' ピンタイプ設定
                            imageShape.Pin = point                                                                  ' ピン設定
                            imageShape.Refresh()
                        End If

                        ' The check on "timer" stops a second timer image from appearing when the
                        ' timer was already drawn as the only image.
                        If filename <> "timer" And Iu.Timer = True Then
                            filename = "timer"
                            ' The timer image sits 20 right of the last placed controller image.
                            point2 = point
                            point2.Offset(20, 0)
                            ' タイマー画像を配置する
                            imageShape = Me._sdoPage.Shapes.AddImage(point2, blockSize, Me._root.ImageManager.GetImage(filename), 3)  ' イメージシェイプ追加
                            imageShape.PinType = SdoShapePinTypes.CenterMiddle                                     ' ピンタイプ設定
                            imageShape.Pin = point2                                                                 ' ピン設定
                            imageShape.Refresh()
                        End If

                    End If

                    ' リレー基板
                    If Iu.RelayBoard = True Then
                        ' Relay-board lead starting 10 below the pin: diagonally 50 left and 50
                        ' up, then 30 further left. It ends at (x-80, y-40) relative to the pin.
                        polyline = Me._sdoPage.Shapes.AddPolyline(3)                                        ' ライン定義追加
                        polyline.LineColor = SpgDrawingConfig.ControlWire                                   ' ライン色設定
                        polyline.LineWidth = 1

                        Dim pointCW1 As SdoPoint
                        pointCW1 = Iu.Shape.Pin
                        Dim pointControllor As New SdoPoint(pointCW1.X, pointCW1.Y + 10)
                        polyline.Vertexes.Add(pointControllor.X, pointControllor.Y)
                        pointControllor.Offset(-50, -50)
                        polyline.Vertexes.Add(pointControllor.X, pointControllor.Y)
                        pointControllor.Offset(-30, 0)
                        polyline.Vertexes.Add(pointControllor.X, pointControllor.Y)
                        polyline.Refresh()

                        ' ラインシェイプ追加
                        line = Me._sdoPage.Shapes.AddLine(pointControllor.X - 5, _
                                                          pointControllor.Y - 10, _
                                                          pointControllor.X + 5, _
                                                          pointControllor.Y + 10, 3)
                        line.LineColor = SpgDrawingConfig.ControlWire                                       ' ライン色設定
                        line.LineWidth = 1
                        ' The second stroke sits 5 units left of the first, at x-85.
                        pointControllor.Offset(-5, 0)
                        ' ラインシェイプ追加
                        line = Me._sdoPage.Shapes.AddLine(pointControllor.X - 5, _
                                                          pointControllor.Y - 10, _
                                                          pointControllor.X + 5, _
                                                          pointControllor.Y + 10, 3)
                        line.LineColor = SpgDrawingConfig.ControlWire                                       ' ライン色設定
                        line.LineWidth = 1

                        ' The relay-board image is centred 25 right of the second stroke, at
                        ' (x-60, y-40) from the unit pin.
                        pointControllor.Offset(25, 0)

                        ' リレー基板画像を配置する
                        filename = "relayboard_for_indoor"
                        imageShape = Me._sdoPage.Shapes.AddImage(pointControllor, blockSize, _
                                                                 Me._root.ImageManager.GetImage(filename), 3)
                        imageShape.PinType = SdoShapePinTypes.CenterMiddle                                     ' ピンタイプ設定
                        imageShape.Pin = pointControllor                                                        ' ピン設定
                        imageShape.Refresh()
                    End If
                End If
            Next


            ' 室外機／リレー基板
            For Each Ou As OutdoorUnit In Me._outdoorUnits
                ' Same relay-board drawing as for indoor units, except the lead starts at the pin
                ' itself. The image therefore lands at (x-60, y-50) from the outdoor unit pin.
                If Ou.RelayBoard = True Then
                    polyline = Me._sdoPage.Shapes.AddPolyline(3)                                        ' ライン定義追加
                    polyline.LineColor = SpgDrawingConfig.ControlWire                                   ' ライン色設定
                    polyline.LineWidth = 1

                    Dim pointControllor As New SdoPoint(Ou.Shape.Pin.X, Ou.Shape.Pin.Y)
                    polyline.Vertexes.Add(pointControllor.X, pointControllor.Y)
                    pointControllor.Offset(-50, -50)
                    polyline.Vertexes.Add(pointControllor.X, pointControllor.Y)
                    pointControllor.Offset(-30, 0)
                    polyline.Vertexes.Add(pointControllor.X, pointControllor.Y)
                    polyline.Refresh()

                    ' ラインシェイプ追加
                    line = Me._sdoPage.Shapes.AddLine(pointControllor.X - 5, _
                                                      pointControllor.Y - 10, _
                                                      pointControllor.X + 5, _
                                                      pointControllor.Y + 10, 3)
                    line.LineColor = SpgDrawingConfig.ControlWire                                       ' ライン色設定
                    line.LineWidth = 1
                    pointControllor.Offset(-5, 0)
                    ' ラインシェイプ追加
                    line = Me._sdoPage.Shapes.AddLine(pointControllor.X - 5, _
                                                      pointControllor.Y - 10, _
                                                      pointControllor.X + 5, _
                                                      pointControllor.Y + 10, 3)
                    line.LineColor = SpgDrawingConfig.ControlWire                                       ' ライン色設定
                    line.LineWidth = 1

                    pointControllor.Offset(25, 0)

                    ' リレー基板画像を配置する
                    filename = "relayboard_for_outdoor"
                    imageShape = Me._sdoPage.Shapes.AddImage(pointControllor, blockSize, _
                                                             Me._root.ImageManager.GetImage(filename), 3)
                    imageShape.PinType = SdoShapePinTypes.CenterMiddle                                     ' ピンタイプ設定
                    imageShape.Pin = pointControllor                                                        ' ピン設定
                    imageShape.Refresh()
                End If
            Next

            ' エスパシオのときはサービスリンクアダプターを表示
            If Me.OutdoorUnitDivision IsNot Nothing Then

                ' The service link adapter is only considered for outdoor units in this group.
                If Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_E形エスパシオ Then

                    '表示すべき条件かどうかを判断する
                    Dim flag As Boolean = False

                    ' The adapter is shown if this system has a controller connected or, failing
                    ' that, if another system sharing a non-zero link system number does. A link
                    ' number of 0 skips the search.
                    If Me.ControllerConnected = True Then           ' 所属配管系統
                        flag = True
                    Else
                        If Me.LinkSystemNumber > 0 Then
                            ' The search scans every tubing system in the owning document and
                            ' excludes this one by reference.
                            For Each t As TubingSystem In Me._ownerCollection.Document.TubingSystems
                                If t IsNot Me Then
                                    If t.LinkSystemNumber = Me.LinkSystemNumber Then
                                        If t.ControllerConnected = True Then
                                            flag = True
                                            Exit For
                                        End If
                                    End If
                                End If
                            Next
                        End If

                    End If

                    If flag = True Then

                        '代表室外機を基準にしてサービスリンクアダプタを配置する
                        Dim outdoorUnit As OutdoorUnit = Me.OutdoorUnits.Typical

                        ' The adapter is centred 25 units in positive y from the pin of the
                        ' typical outdoor unit.
                        Dim point As New SdoPoint(outdoorUnit.Shape.Pin.X, outdoorUnit.Shape.Pin.Y)
                        point.Offset(0, 25)

                        ' イメージシェイプ追加
                        imageShape = _sdoPage.Shapes.AddImage(point, blockSize, Me._root.ImageManager.GetImage("s_link_adapter"), 3)
                        imageShape.PinType = SdoShapePinTypes.CenterMiddle     ' ピンタイプ設定
                        imageShape.Pin = point                                  ' ピン設定
                        imageShape.Tag = "s_link_adapter"                       ' タグ設定

                        imageShape.ZOrder(0)                                    ' 最背面に配置する

                        imageShape.Refresh()

                    End If

                End If
            End If

            ' 操作部端子台
            For Each gateway As GateWay In Me._ownerCollection.Document.GateWays
                ' Only gateways assigned to this tubing system are drawn. The check is by
                ' reference, across all gateways in the document.
                If gateway.TubingSystem Is Me Then
                    polyline = Me._sdoPage.Shapes.AddPolyline(3)                                        ' ライン定義追加
                    polyline.LineColor = SpgDrawingConfig.ControlWire                                   ' ライン色設定
                    polyline.LineWidth = 1

                    ' A solid lead goes 50 left of the gateway pin and then 30 in positive y. The
                    ' terminal-block image hangs from that end point by its top centre.
                    Dim point As New SdoPoint(gateway.Shape.Pin.X, gateway.Shape.Pin.Y)
                    polyline.Vertexes.Add(point)
                    point.Offset(-50, 0)
                    polyline.Vertexes.Add(point)
                    point.Offset(0, 30)
                    polyline.Vertexes.Add(point)
                    polyline.LineStyle = Drawing2D.DashStyle.Solid
                    polyline.Refresh()
                    ' イメージシェイプ追加
                    imageShape = _sdoPage.Shapes.AddImage(point, Me._root.ImageManager.GetImage("amy_terminal"), 3)
                    imageShape.Width = 30
                    imageShape.Height = 30
                    imageShape.PinType = SdoShapePinTypes.CenterTop  ' ピンタイプ設定
                    imageShape.Refresh()
                    'テキスト追加
                    Dim labelText As String = Me._root.TextManager.GetText(TextResourceKeys.印刷_操作配線系統図, 50)
                    ' The caption is placed 30 below the lead end, which matches the terminal
                    ' image's height, so it sits directly under the image.
                    Dim inputTextShape As SdoTextShape = _sdoPage.Shapes.AddText(point.X, point.Y + 30, labelText, 3)

                    ' 文字列スタイル
                    inputTextShape.PinType = SdoShapePinTypes.CenterTop
                    inputTextShape.TextFontHeight = 18

                    inputTextShape.Refresh()

                End If
            Next

            ' 室内機
            For Each Iu As IndoorUnit In Me._indoorUnits
                If Not Iu.Shape Is Nothing Then
                    ' エコナビセンサーがある場合は室内機から引き込み線を追加する
                    Dim point As SdoPoint
                    Select Case Iu.EcoNaviKey
                        Case EcoNaviSensorKeys.組込み
                            ' A built-in sensor is drawn at the unit pin offset by (+10, +10) and
                            ' brought in front of the unit shape so that the unit does not hide
                            ' it.
                            point = New SdoPoint(Iu.Shape.Pin.X + 10, Iu.Shape.Pin.Y + 10)
                            filename = "econavi_sensor"
                            imageShape = _sdoPage.Shapes.AddImage(point, blockSize, Me._root.ImageManager.GetImage(filename), 3)  ' イメージシェイプ追加
                            imageShape.PinType = SdoShapePinTypes.CenterMiddle                                                  ' ピンタイプ設定
                            imageShape.Pin = point
                            imageShape.Tag = "econavi_sensor"                                                                    ' タグ設定
                            Me._sdoPage.Shapes.SetOrderFront(imageShape, Iu.Shape)                                              ' イメージの前面に配置
                            imageShape.Refresh()
                        Case EcoNaviSensorKeys.壁設置
                            Dim sensopoint As SdoPoint     ' センサーの挿入位置
                            ' A wall-mounted sensor sits at (x-30, y-70) from the pin. It is
                            ' joined by a diagonal from the pin to (x-30, y-30) and then a
                            ' vertical line up to the sensor.
                            sensopoint = New SdoPoint(Iu.Shape.Pin.X - 30, Iu.Shape.Pin.Y - 70)
                            filename = "econavi_sensor"
                            imageShape = _sdoPage.Shapes.AddImage(sensopoint, blockSize, Me._root.ImageManager.GetImage(filename), 3)  ' イメージシェイプ追加
                            imageShape.PinType = SdoShapePinTypes.CenterMiddle                                                  ' ピンタイプ設定
                            imageShape.Pin = sensopoint
                            Me._sdoPage.Shapes.SetOrderFront(imageShape, Iu.Shape)                                              ' イメージの前面に配置
                            imageShape.Refresh()

                            line = _sdoPage.Shapes.AddLine(Iu.Shape.Pin.X, Iu.Shape.Pin.Y, sensopoint.X, Iu.Shape.Pin.Y - 30, 3)
                            line.LineColor = SpgDrawingConfig.ControlWire                                           ' ライン色設定
                            line.LineWidth = 1
                            line = _sdoPage.Shapes.AddLine(sensopoint.X, Iu.Shape.Pin.Y - 30, sensopoint.X, sensopoint.Y, 3)
                            line.LineColor = SpgDrawingConfig.ControlWire                                           ' ライン色設定
                            line.LineWidth = 1
                            ' The slash lands 30 from the sensor on the vertical run, at y-40
                            ' relative to the unit pin.
                            Me.AddSlush(New SdoPoint(sensopoint.X, sensopoint.Y + 30), 2, ReservedLayerKeys.ControlWiringDecoration, _
                                        Color.Empty, False)
                    End Select
                End If
            Next
        End Sub
#End Region

#Region " 指定した室内機から下にたどるように接続されている室内機たちを求める "
        ' ************************************************************************************************
        '  機能      :  指定した室内機から下にたどるように接続されている室内機たちを求める
        '
        '  返り値    : 室内機
        '
        '  機能説明  : 
        '      
        '  備考      :
        ' ************************************************************************************************
        Public Function EnumBottomConnectedIndoorUnits(ByVal startObj As Object, _
                                                       ByVal list As List(Of IndoorUnit), _
                                                       Optional ByVal overReducer As Boolean = False) As IndoorUnit


            ' Works by recursion on the object's type. Indoor units are appended to the list,
            ' branches recurse into every output, and valves and tubes follow only their first
            ' output. Reducers are crossed only when overReducer is True, while ice-storage units
            ' and any other type end the walk.
            Dim oj As [ObjectTypeKeys] = GetObjectType(startObj)

            Select Case oj
                Case [ObjectTypeKeys].室内機
                    Dim indoorUnit As IndoorUnit
                    indoorUnit = CType(startObj, IndoorUnit)
                    list.Add(indoorUnit)

                Case ObjectTypeKeys.氷蓄熱ユニット
                    Exit Select

                Case ObjectTypeKeys.分岐菅
                    Dim branch As Branch
                    branch = CType(startObj, Branch)
                    For i As Integer = 0 To branch.OutItems.Count - 1
                        EnumBottomConnectedIndoorUnits(branch.OutItems(i), list, overReducer)
                    Next

                Case ObjectTypeKeys.電磁弁
                    Dim solenoidValve As SolenoidValve
                    solenoidValve = CType(startObj, SolenoidValve)
                    If solenoidValve.OutItems.Count > 0 Then
                        EnumBottomConnectedIndoorUnits(solenoidValve.OutItems(0), list, overReducer)
                    End If

                Case ObjectTypeKeys.配管
                    Dim tube As Tube
                    tube = CType(startObj, Tube)
                    If tube.OutItems.Count > 0 Then
                        EnumBottomConnectedIndoorUnits(tube.OutItems(0), list, overReducer)
                    End If

                Case ObjectTypeKeys.レデューサー
                    If overReducer = True Then
                        Dim reducer As Reducer
                        reducer = CType(startObj, Reducer)
                        If reducer.OutItems.Count > 0 Then
                            EnumBottomConnectedIndoorUnits(reducer.OutItems(0), list, overReducer)
                        End If
                    End If
            End Select
            ' Always returns Nothing; the result is delivered only through the list argument,
            ' which callers must create beforehand.
            Return Nothing
        End Function
#End Region

#Region " 電源配線情報を更新する "
        ' *********************************************************************************
        '  機能      : 電源配線情報を更新する
        '
        '  返り値    : なし
        '
        '  機能説明  : 電源配線の接続情報をクリアし、電源スイッチから接続情報を設定し直す
        '
        '  備考      :
        ' *********************************************************************************
        Public Sub RefreshPowerSupplyWiringConnection()

            Dim result As List(Of Integer)
            Dim powerSwitch As PowerSwitch
            Dim powerWire As PowerWire

            ' Every power link on wires, switches and both kinds of unit is cleared first, so the
            ' walk below rebuilds the connections from nothing rather than adding to stale ones.
            For Each powerWire In _powerWires
                powerWire.PWInItems.Clear()
                powerWire.PWOutItems.Clear()
            Next

            For Each powerSwitch In _powerSwitches
                powerSwitch.PWInItems.Clear()
                powerSwitch.PWOutItems.Clear()
            Next

            Dim outdoorUnit As OutdoorUnit
            For Each outdoorUnit In _outdoorUnits
                outdoorUnit.PWInItems.Clear()
                outdoorUnit.PWOutItems.Clear()
            Next
            Dim indoorUnit As IndoorUnit
            For Each indoorUnit In _indoorUnits
                indoorUnit.PWInItems.Clear()
                indoorUnit.PWOutItems.Clear()
            Next


            ' A single list of shape keys is shared by all the walks. Each switch's own key is
            ' added just before its walk starts from the switch pin, so later walks receive every
            ' key gathered by earlier ones.
            result = New List(Of Integer)
            For Each powerSwitch In _powerSwitches
                result.Add(powerSwitch.Shape.Key)
                SetPowerSupplyWiringConnection(powerSwitch, powerSwitch.Shape.Pin, result)
            Next
        End Sub
#End Region

#End Region

    End Class

End Namespace
