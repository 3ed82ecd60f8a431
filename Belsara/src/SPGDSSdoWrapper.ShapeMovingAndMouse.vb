' Handles the active drawing page's events for moving shapes, snapping points, mouse movement,
' double clicks and mouse presses. When shapes are moved, units and controllers snap to the centre
' of a 200-unit grid cell and other symbols and lines snap to a 10-unit grid. If the moved set
' holds every indoor and outdoor unit shape of the active system, every other shape on an enabled
' layer is moved along with it. A mouse press is routed by _sdoWrapperActionMode. It can drive the
' inline editors held in _textBox, _pictBox and _selectBranchBox, toggle valves on refrigerant
' tubes, or return the wrapper to Normal mode on a right click or a click that hits nothing.
Imports System.Collections.Generic
Imports System.Runtime.Serialization.Formatters.Binary
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Belsara.GraphicObjects
Imports Belsara.ControlsEx
Imports Belsara.RuntimeObjects
Imports Talvato.SpgGlobalModule
Imports C1.C1Pdf

Partial Friend Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

    ''' <summary>
    ''' Runs while shapes are being dragged and can set e.Cancel to veto the move. It first runs
    ''' UnitShapePositionCheck, then blocks two cases for a single selected shape. After that it
    ''' snaps the moved shapes, either as one rigid group or shape by shape. Last, it moves the rest
    ''' of the page when every unit is part of the selection.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeMoving(ByVal sender As System.Object, ByVal e As Belsara.DrawingObjects.SdoOffsetCancelShapesEventArgs) Handles _sdoActivePage.ShapeMoving
        Dim adjust As Boolean
        Dim adjustPoint As SdoPoint
        Dim pinAdjust As Boolean = False
        Dim targetShape As Belsara.DrawingObjects.SdoShape
        Dim shape As SdoShape
        Dim outDoor As OutdoorUnit
        Dim inDoor As IndoorUnit
        'ＡＳＳＹ要素の移動チェック

        If UnitShapePositionCheck(e) = False Then
            Exit Sub
        End If

        ' A lone solenoid valve may only move while a right-angle polyline on the refrigerant
        ' tubing layer lies under its pin. A lone reducer can never be moved on its own, so its
        ' move is always cancelled.
        If e.Shapes.Count = 1 Then
            If TypeOf e.Shapes(0).Tag Is SolenoidValve Then
                targetShape = SearchSdoShapeEx(_sdoActivePage, _
                                               e.Shapes(0).Pin, _
                                               Talvato.SpgGlobalModule.ReservedLayerKeys.RefrigerantTubing, _
                                               SdoShapeTypes.直角ポリライン, _
                                               Nothing)
                If targetShape Is Nothing Then
                    MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.全般, 11), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    e.Cancel = True
                    Exit Sub
                End If
            ElseIf TypeOf e.Shapes(0).Tag Is Belsara.DocumentObjects.Reducer Then
                MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.全般, 11), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                e.Cancel = True
                Exit Sub
            End If
        End If


        ' Looks for the first image shape that is not tagged with a ShapeTagItem and is a unit,
        ' controller, timer, gateway or adapter. That shape becomes the anchor for snapping the
        ' whole selection, and the loop stops at the first match.
        For Each shape In e.Shapes
            '選択されたオブジェクトの中に、ASSY要素に属するシンボルがあるか
            If shape.ShapeType = SdoShapeTypes.イメージ Then
                If Not TypeOf shape.Tag Is ShapeTagItem Then
                    Select Case GetObjectType(shape.Tag)
                        '室外機、室内機、蓄熱ユニット、マルチコントローラ
                        Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.氷蓄熱ユニット
                            ' The anchor's cell centre is x \ 200 * 200 + 100, and adjustPoint is
                            ' the pin minus that centre. For example, X = 437 gives 437 \ 200 = 2,
                            ' then 400 + 100 = 500, so adjustPoint.X = -63. Integer division
                            ' truncates toward zero, so X = -50 maps to the centre 100.
                            adjustPoint = New SdoPoint(shape.Pin.X - CType(shape.Pin.X \ 200 * 200 + 100, Long), _
                                                       shape.Pin.Y - CType(shape.Pin.Y \ 200 * 200 + 100, Long))
                            adjust = True
                            Exit For
                        Case ObjectTypeKeys.インテリジェントコントローラ, ObjectTypeKeys.マルチコントローラ, ObjectTypeKeys.システムコントローラ
                            adjustPoint = New SdoPoint(shape.Pin.X - CType(shape.Pin.X \ 200 * 200 + 100, Long), _
                                                       shape.Pin.Y - CType(shape.Pin.Y \ 200 * 200 + 100, Long))
                            adjust = True
                            Exit For
                        Case ObjectTypeKeys.スケジュールタイマー
                            adjustPoint = New SdoPoint(shape.Pin.X - CType(shape.Pin.X \ 200 * 200 + 100, Long), _
                                                       shape.Pin.Y - CType(shape.Pin.Y \ 200 * 200 + 100, Long))
                            adjust = True
                            Exit For
                        Case ObjectTypeKeys.ゲートウェイ
                            adjustPoint = New SdoPoint(shape.Pin.X - CType(shape.Pin.X \ 200 * 200 + 100, Long), _
                                                       shape.Pin.Y - CType(shape.Pin.Y \ 200 * 200 + 100, Long))
                            adjust = True
                            Exit For
                        Case ObjectTypeKeys.通信アダプタ
                            adjustPoint = New SdoPoint(shape.Pin.X - CType(shape.Pin.X \ 200 * 200 + 100, Long), _
                                                       shape.Pin.Y - CType(shape.Pin.Y \ 200 * 200 + 100, Long))
                            adjust = True
                            Exit For
                    End Select
                End If
            End If
        Next


        Dim adjustPointYMM As SdoPoint
        Dim shapeTag As ShapeTagItem

        ' pinAdjust starts True and stays True only if every outdoor and indoor unit that has a
        ' shape is in the moved set. If the system has no units with shapes, it also stays True.
        pinAdjust = True
        For Each outDoor In _activeSystem.OutdoorUnits
            If outDoor.Shape IsNot Nothing Then
                If Not e.Shapes.Contains(outDoor.Shape) Then
                    pinAdjust = False
                    Exit For
                End If
            End If
        Next
        If pinAdjust = True Then
            For Each inDoor In _activeSystem.IndoorUnits
                If inDoor.Shape IsNot Nothing Then
                    If Not e.Shapes.Contains(inDoor.Shape) Then
                        pinAdjust = False
                        Exit For
                    End If
                End If
            Next
        End If

        ' Snaps each moved shape in one of two ways. With an anchor, the whole selection shifts by
        ' the same amount, so shapes keep their relative positions. Without an anchor, each shape
        ' snaps on its own according to its type.
        For Each targetShape In e.Shapes
            If adjust Then
                'ASSY要素以外ならばずらす
                targetShape.Pin = New SdoPoint(targetShape.Pin.X - adjustPoint.X, targetShape.Pin.Y - adjustPoint.Y)
                targetShape.Refresh()
            Else
                Select Case targetShape.ShapeType
                    Case SdoShapeTypes.イメージ
                        If TypeOf targetShape.Tag Is ShapeTagItem Then
                            shapeTag = DirectCast(targetShape.Tag, ShapeTagItem)
                            ' Shapes tagged with a ShapeTagItem snap by ItemType. Units and
                            ' controllers go to 200-grid cell centres. Headers, triples, solenoid
                            ' valves, ball valves and gas valve kits round to the nearest 10. The
                            ' types listed in the empty case below keep their pin as it is.
                            Select Case shapeTag.ItemType
                                Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機
                                    targetShape.Pin = New SdoPoint(CType(targetShape.Pin.X \ 200 * 200 + 100, Long), _
                                                               CType(targetShape.Pin.Y \ 200 * 200 + 100, Long))
                                Case ObjectTypeKeys.ヘッダー
                                    ' Math.Round rounds halves to even, so X = 1235 gives 123.5,
                                    ' which rounds to 124, so 1240. X = 1225 gives 122.5, which
                                    ' rounds to 122, so 1220.
                                    targetShape.Pin = New SdoPoint(Math.Round(CType(targetShape.Pin.X / 10, Double)) * 10, _
                                                                   Math.Round(CType(targetShape.Pin.Y / 10, Double)) * 10)
                                Case ObjectTypeKeys.トリプル, ObjectTypeKeys.電磁弁, ObjectTypeKeys.ボールバルブ, ObjectTypeKeys.ガス管弁キット
                                    targetShape.Pin = New SdoPoint(Math.Round(CType(targetShape.Pin.X / 10, Double)) * 10, _
                                                                   Math.Round(CType(targetShape.Pin.Y / 10, Double)) * 10)
                                Case ObjectTypeKeys.氷蓄熱ユニット, ObjectTypeKeys.分岐菅, ObjectTypeKeys.集合電磁弁, ObjectTypeKeys.HRBox, _
                                     ObjectTypeKeys.EEEバルブ, ObjectTypeKeys.電動弁, ObjectTypeKeys.配管, ObjectTypeKeys.レデューサー, ObjectTypeKeys.操作配線
                                Case ObjectTypeKeys.インテリジェントコントローラ, ObjectTypeKeys.マルチコントローラ, ObjectTypeKeys.システムコントローラ
                                    targetShape.Pin = New SdoPoint(CType(targetShape.Pin.X \ 200 * 200 + 100, Long), _
                                               CType(targetShape.Pin.Y \ 200 * 200 + 100, Long))
                                Case ObjectTypeKeys.スケジュールタイマー
                                    targetShape.Pin = New SdoPoint(CType(targetShape.Pin.X \ 200 * 200 + 100, Long), _
                                               CType(targetShape.Pin.Y \ 200 * 200 + 100, Long))
                                Case ObjectTypeKeys.ゲートウェイ
                                    targetShape.Pin = New SdoPoint(CType(targetShape.Pin.X \ 200 * 200 + 100, Long), _
                                               CType(targetShape.Pin.Y \ 200 * 200 + 100, Long))
                                Case ObjectTypeKeys.通信アダプタ
                                    targetShape.Pin = New SdoPoint(CType(targetShape.Pin.X \ 200 * 200 + 100, Long), _
                                                    CType(targetShape.Pin.Y \ 200 * 200 + 100, Long))
                            End Select
                        Else
                            Select Case GetObjectType(targetShape.Tag)
                                '室外機、室内機、蓄熱ユニット、マルチコントローラ
                                Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.氷蓄熱ユニット
                                    targetShape.Pin = New SdoPoint(CType(targetShape.Pin.X \ 200 * 200 + 100, Long), _
                                               CType(targetShape.Pin.Y \ 200 * 200 + 100, Long))
                                Case ObjectTypeKeys.インテリジェントコントローラ, ObjectTypeKeys.マルチコントローラ, ObjectTypeKeys.システムコントローラ
                                    targetShape.Pin = New SdoPoint(CType(targetShape.Pin.X \ 200 * 200 + 100, Long), _
                                               CType(targetShape.Pin.Y \ 200 * 200 + 100, Long))
                                Case ObjectTypeKeys.スケジュールタイマー
                                    targetShape.Pin = New SdoPoint(CType(targetShape.Pin.X \ 200 * 200 + 100, Long), _
                                               CType(targetShape.Pin.Y \ 200 * 200 + 100, Long))
                                Case ObjectTypeKeys.ゲートウェイ
                                    targetShape.Pin = New SdoPoint(CType(targetShape.Pin.X \ 200 * 200 + 100, Long), _
                                               CType(targetShape.Pin.Y \ 200 * 200 + 100, Long))
                                Case ObjectTypeKeys.通信アダプタ
                                    targetShape.Pin = New SdoPoint(CType(targetShape.Pin.X \ 200 * 200 + 100, Long), _
                                               CType(targetShape.Pin.Y \ 200 * 200 + 100, Long))
                                Case Else
                                    ' Other untagged images round to the nearest 10 by computing
                                    ' (x + 5) \ 10 * 10 and shifting by the difference. For X =
                                    ' 1234, (1239 \ 10) * 10 = 1230, the difference is 4, and the
                                    ' pin becomes 1230.
                                    adjustPointYMM = New SdoPoint(targetShape.Pin.X - CType(((CType(targetShape.Pin.X + 5, Long) \ 10) * 10), Long), _
                                                               targetShape.Pin.Y - CType(((CType(targetShape.Pin.Y + 5, Long) \ 10) * 10), Long))
                                    targetShape.Pin = New SdoPoint(targetShape.Pin.X - adjustPointYMM.X, targetShape.Pin.Y - adjustPointYMM.Y)
                                    targetShape.Refresh()
                            End Select
                        End If
                        targetShape.Refresh()
                    Case SdoShapeTypes.線分, SdoShapeTypes.円弧, SdoShapeTypes.直角ポリライン
                        ' Line-type shapes on layer 107 are left where they are and are not
                        ' snapped.
                        If targetShape.LayerKey = 107 Then
                            Continue For
                        End If

                        ' The first vertex decides the snap, and the pin is moved by the same
                        ' difference so the whole line shifts rigidly. If vertex 0 has X = 1236,
                        ' it rounds to 1240, the difference is -4, and the pin moves +4.
                        adjustPointYMM = New SdoPoint(targetShape.Vertexes.Item(0).X - CType(((CType(targetShape.Vertexes.Item(0).X + 5, Long) \ 10) * 10), Long), _
                                                    targetShape.Vertexes.Item(0).Y - CType(((CType(targetShape.Vertexes.Item(0).Y + 5, Long) \ 10) * 10), Long))
                        targetShape.Pin = New SdoPoint(targetShape.Pin.X - adjustPointYMM.X, targetShape.Pin.Y - adjustPointYMM.Y)
                        targetShape.Refresh()
                        ' A tube on layer 1 has moved, so SizeTextResetFlg is raised.
                        If targetShape.LayerKey = 1 AndAlso _
                           TypeOf targetShape.Tag Is Tube Then
                            DirectCast(targetShape.Tag, Tube).SizeTextResetFlg = True
                        End If
                End Select
            End If
        Next

        ' All units were moved, so the rest of the drawing follows them. Each unselected shape on
        ' an enabled layer gets the drag offset together with the same snap shift the selection
        ' received, so the relative layout is kept.
        If pinAdjust = True Then

            adjustPoint.X = e.Offset.X - adjustPoint.X
            adjustPoint.Y = e.Offset.Y - adjustPoint.Y

            For Each shape In _sdoActivePage.Shapes
                'ヘルプなどのテンポラリー要素を除く
                If _sdoActivePage.Layers(shape.LayerKey).Enabled AndAlso _
                    Not e.Shapes.Contains(shape) Then

                    ' Each following shape is recorded in the event's undo buffer as an edit
                    ' before it is moved, so the whole move can be undone together.
                    e.UndoBuffer.AddShape(SdoUndoActionTypes.Edit, shape.Key, False)
                    shape.MoveOffset(adjustPoint.X, adjustPoint.Y)
                    shape.Refresh()
                End If
            Next
            ' Sets _directShapeMoved to record that the page was moved as a whole.
            _directShapeMoved = True
        End If
    End Sub

    ''' <summary>
    ''' Adjusts the point the page found while searching for a snap target. The change is made in
    ''' place on e.SearchFoundPointDatas.FoundPoint.
    ''' </summary>
    Private Sub _sdoActivePage_ShapePointSearching(ByVal sender As System.Object, ByVal e As Belsara.DrawingObjects.SdoPointSearchingEventArgs) Handles _sdoActivePage.ShapePointSearching

        ' Math.Round rounds halves to even, so a found X of 15 becomes 20 and a found X of 25 also
        ' becomes 20.
        If Not (_sdoWrapperActionMode = SdoWrapperActionModeKeys.フリーライン入力) And _
           Not (_sdoWrapperActionMode = SdoWrapperActionModeKeys.フリー円弧入力) Then
            'フリーライン・フリー円弧入力時以外は座標を10単位に丸める
            e.SearchFoundPointDatas.FoundPoint.X = Math.Round(CType(e.SearchFoundPointDatas.FoundPoint.X / 10, Double)) * 10
            e.SearchFoundPointDatas.FoundPoint.Y = Math.Round(CType(e.SearchFoundPointDatas.FoundPoint.Y / 10, Double)) * 10
        End If
    End Sub

    ''' <summary>
    ''' Updates the tooltip only in Shape operation mode, and not while tube diameter input or
    ''' branch selection is active.
    ''' </summary>
    Private Sub _sdoActivePage_MouseMove(ByVal sender As System.Object, ByVal e As Belsara.DrawingObjects.SdoMouseEventArgs) Handles _sdoActivePage.MouseMove
        If _sdoActivePage.OperationMode <> SdoOperationModes.Shape Then Exit Sub
        If SdoWrapperActionMode = SdoWrapperActionModeKeys.配管径入力 OrElse _
                SdoWrapperActionMode = SdoWrapperActionModeKeys.分岐管選択 Then
            Exit Sub
        Else
            SetToolTipText(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Works only when exactly one shape is selected. A right-angle polyline opens tube length
    ''' editing, and any other shape opens the property view.
    ''' </summary>
    Private Sub _sdoActivePage_MouseDoubleClick(ByVal sender As System.Object, ByVal e As Belsara.DrawingObjects.SdoMouseEventArgs) Handles _sdoActivePage.MouseDoubleClick
        If _sdoActivePage.Selection.Count <> 1 Then Exit Sub
        If _sdoActivePage.Selection(0).ShapeType = SdoShapeTypes.直角ポリライン Then
            EditTubingLength(_sdoActivePage.Selection(0))
        Else
            ShowProperty(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Routes a mouse press according to the wrapper's current action mode. Each branch either
    ''' drives that mode's editor or returns to Normal.
    ''' </summary>
    Private Sub _sdoActivePage_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _sdoActivePage.MouseDown
        Select Case _sdoWrapperActionMode
            Case SdoWrapperActionModeKeys.Normal
                Select Case e.Button
                    Case Windows.Forms.MouseButtons.Left
                    Case Windows.Forms.MouseButtons.Right
                        ' flag is never set before it is tested. The context menu is raised only
                        ' in Shape and select mode, and only while the left button is not held
                        ' down.
                        Dim flag As Boolean = False

                        'ShowContextMenuイベント発生
                        If flag = False AndAlso (_sdoActivePage.OperationMode = SdoOperationModes.Shape And _
                            _sdoActivePage.ActionMode = SdoActionModes.選択) AndAlso (System.Windows.Forms.Control.MouseButtons And MouseButtons.Left) = 0 Then
                            RaiseEvent ShowContextMenu(sender, e)
                        End If
                End Select

            ' The shape being edited is taken from _textBox.Tag if there is one, otherwise from
            ' the first Tube-tagged shape on the page. Its layer and shape type then limit what a
            ' left click can hit.
            Case SdoWrapperActionModeKeys.配管長入力, SdoWrapperActionModeKeys.高低差入力
                Dim targetShape As SdoShape = Nothing
                If _textBox IsNot Nothing AndAlso _textBox.Tag IsNot Nothing Then
                    targetShape = DirectCast(_textBox.Tag, SdoShape)
                Else
                    For Each shape As SdoShape In _sdoActivePage.Shapes
                        If TypeOf shape.Tag Is Tube Then
                            targetShape = shape
                            Exit For
                        End If
                    Next
                End If
                Select Case e.Button
                    Case Windows.Forms.MouseButtons.Left
                        If targetShape IsNot Nothing Then
                            Dim selectedShape As SdoShape = SearchSdoShapeEx(_sdoActivePage, _
                                                                             _sdo.ActivePage.ScreenGraphics.GetWorldPoint(e.Location), _
                                                                             CType(targetShape.LayerKey, ReservedLayerKeys), _
                                                                             targetShape.ShapeType, Nothing)
                            ' A hit opens either the length editor or the elevation editor for the
                            ' clicked shape, depending on the mode. A miss hides the text box and
                            ' leaves the mode.
                            If selectedShape IsNot Nothing Then
                                If _sdoWrapperActionMode = SdoWrapperActionModeKeys.配管長入力 Then
                                    EditTubingLength(selectedShape)
                                Else
                                    EditIndoorUnitElevation(selectedShape)
                                End If

                            Else
                                If _textBox IsNot Nothing Then _textBox.Hide()
                                SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal
                            End If
                        End If
                    ' A right click always cancels length or elevation input.
                    Case Windows.Forms.MouseButtons.Right
                        If _textBox IsNot Nothing Then _textBox.Hide()
                        SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal
                End Select
                ' The information layer is redrawn for Normal mode after every press in these
                ' modes, even when the mode has not changed.
                _activeSystem.RefreshInformationLayer(SdoWrapperActionModeKeys.Normal)
                _sdoActivePage.Draw()

            ' Any press first closes an open diameter picker. The previous target's normal line
            ' colour is restored and the shapes on the user-interface layer are removed.
            Case SdoWrapperActionModeKeys.配管径入力
                Dim targetShape As SdoShape = Nothing
                If _pictBox IsNot Nothing AndAlso _pictBox.Tag IsNot Nothing Then
                    targetShape = DirectCast(_pictBox.Tag, SdoShape)
                    targetShape.LineColor = _normalLineColor
                    RemoveShapesByLayerKey(_sdoActivePage, Talvato.SpgGlobalModule.ReservedLayerKeys.UserInterface)
                    _pictBox.Hide()
                Else
                    For Each shape As SdoShape In _sdoActivePage.Shapes
                        If TypeOf shape.Tag Is Tube Then
                            targetShape = shape
                            Exit For
                        End If
                    Next
                End If
                ' Only a left click on a Tube-tagged shape, matching the target's layer and type,
                ' opens the diameter editor. Any other press leaves diameter input.
                If e.Button = Windows.Forms.MouseButtons.Left AndAlso targetShape IsNot Nothing Then
                    Dim selectedShape As SdoShape = SearchSdoShapeEx(_sdoActivePage, _
                                                                     _sdo.ActivePage.ScreenGraphics.GetWorldPoint(e.Location), _
                                                                     CType(targetShape.LayerKey, ReservedLayerKeys), _
                                                                     targetShape.ShapeType, Nothing)
                    If selectedShape IsNot Nothing AndAlso TypeOf selectedShape.Tag Is Tube Then
                        If _sdoWrapperActionMode = SdoWrapperActionModeKeys.配管径入力 Then
                            EditTubingDiameter(selectedShape)
                        End If
                    Else
                        SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal
                    End If
                Else
                    SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal
                End If
                ' Tube judgement runs again after every press in this mode, before the information
                ' layer is refreshed and the page is drawn.
                _activeSystem.TubeJudgement()
                _activeSystem.RefreshInformationLayer(SdoWrapperActionModeKeys.Normal)
                _sdoActivePage.Draw()

            ' Any press during branch selection hides the selection box if it is shown and returns
            ' to Normal.
            Case SdoWrapperActionModeKeys.分岐管選択
                If _selectBranchBox IsNot Nothing AndAlso _selectBranchBox.Visible = True Then
                    _selectBranchBox.Hide()
                End If
                SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal

            ' A left click edits the free text under the cursor. If no free text is there,
            ' targetShape is Nothing and EditFreeText receives only the click point. A right click
            ' leaves text input.
            Case SdoWrapperActionModeKeys.テキスト入力
                Select Case e.Button
                    Case Windows.Forms.MouseButtons.Left
                        Dim targetShape As SdoShape = _
                           SearchSdoShapeEx(_sdoActivePage, _
                                            _sdoActivePage.ScreenGraphics.GetWorldPoint(e.Location), _
                                            ReservedLayerKeys.FreeText, _
                                            SdoShapeTypes.テキスト, Nothing)
                        EditFreeText(_sdoActivePage.ScreenGraphics.GetWorldPoint(e.Location), targetShape)
                    Case Windows.Forms.MouseButtons.Right
                        SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal
                End Select
                _sdoActivePage.Draw()

            ' A right click only raises _shapeAddChainStopFlg, which signals that the chain of
            ' free lines or arcs being added should stop.
            Case SdoWrapperActionModeKeys.フリーライン入力, SdoWrapperActionModeKeys.フリー円弧入力
                Select Case e.Button
                    Case Windows.Forms.MouseButtons.Right
                        _shapeAddChainStopFlg = True
                End Select
            ' A left click toggles a valve on the refrigerant tube under the click point, rounded
            ' to the nearest 10. Any other button leaves valve input.
            Case SdoWrapperActionModeKeys.ボールバルブ入力, SdoWrapperActionModeKeys.ガス管弁キット入力, SdoWrapperActionModeKeys.EEEバルブ入力
                If e.Button = Windows.Forms.MouseButtons.Left Then
                    Dim searchPoint As SdoPoint
                    searchPoint = _sdoActivePage.ScreenGraphics.GetWorldPoint(e.Location)
                    Dim newPoint As New SdoPoint(Math.Round(CType(searchPoint.X / 10, Double)) * 10, _
                                                 Math.Round(CType(searchPoint.Y / 10, Double)) * 10)
                    Dim flag As Boolean = False
                    Dim targetShape As SdoShape = SearchSdoShapeEx(_sdoActivePage, newPoint, ReservedLayerKeys.RefrigerantTubing, SdoShapeTypes.直角ポリライン, Nothing)
                    Dim tube As Tube = Nothing
                    ' A ball valve may go on any tube. Gas valve kits and EEE valves are allowed
                    ' only when the tube's first outgoing item is an indoor unit.
                    If targetShape IsNot Nothing AndAlso TypeOf targetShape.Tag Is Tube Then
                        tube = DirectCast(targetShape.Tag, Tube)
                        If _sdoWrapperActionMode = SdoWrapperActionModeKeys.ボールバルブ入力 Then
                            flag = True
                        ElseIf tube.OutItems.Count > 0 AndAlso TypeOf tube.OutItems(0) Is IndoorUnit Then
                            'ガス管弁キット,EEEバルブは絞りとの間に。
                            flag = True
                        End If
                    End If
                    If flag Then
                        Dim offsetIndex As Integer
                        ' PointOnSdoPolyline gives the index of the segment under the click point.
                        ' It is stored as the valve's position only when a valve is added.
                        offsetIndex = PointOnSdoPolyline(newPoint, targetShape, False)
                        tube = DirectCast(targetShape.Tag, Tube)
                        Select Case _sdoWrapperActionMode
                            Case SdoWrapperActionModeKeys.ボールバルブ入力
                                ' Each valve type toggles. An existing valve is removed by
                                ' clearing its flag, resetting its position index to 0 and
                                ' clearing its master. Otherwise the valve is added at the clicked
                                ' segment.
                                If tube.BallValveConnected Then
                                    tube.BallValveConnected = False
                                    tube.BallValvePosIndex = 0
                                    tube.BallValveMaster = Nothing
                                Else
                                    tube.BallValveConnected = True
                                    tube.BallValvePosIndex = offsetIndex
                                End If
                            Case SdoWrapperActionModeKeys.ガス管弁キット入力
                                If tube.RAPValveConnected Then
                                    tube.RAPValveConnected = False
                                    tube.RAPValvePosIndex = 0
                                    tube.RAPValveMaster = Nothing
                                Else
                                    tube.RAPValveConnected = True
                                    tube.RAPValvePosIndex = offsetIndex
                                End If
                            Case SdoWrapperActionModeKeys.EEEバルブ入力
                                If tube.EEEValveConnected Then
                                    tube.EEEValveConnected = False
                                    tube.EEEValvePosIndex = 0
                                    tube.EEEValveMaster = Nothing
                                Else
                                    tube.EEEValveConnected = True
                                    tube.EEEValvePosIndex = offsetIndex
                                End If
                        End Select

                        ' Accessories are regenerated from the updated valve flags. The tube's
                        ' shape is then taken out of the selection.
                        _activeSystem.GenerateTubingAccessories()

                        If tube.Shape IsNot Nothing AndAlso _sdoActivePage.Selection.Contains(tube.Shape) Then
                            _sdoActivePage.Selection.Remove(tube.Shape)
                        End If

                        ' These refresh flags make AfterEditProcedure update the model names, the
                        ' error list and the generated accessories. After that the joint list is
                        ' updated and the page is redrawn.
                        _refreshModelName = True
                        _refreshErrorList = True
                        _refreshGenerateAccessories = True
                        AfterEditProcedure(False)
                        _root.MainWindow.UpdateJointList()
                        _sdoActivePage.Draw()
                    Else
                        ' Nothing valid was hit, so the valve's display name is put into formatted
                        ' text 5012 and shown as a warning. The mode stays as it is.
                        Dim shapeName As String = ""
                        Select Case _sdoWrapperActionMode
                            Case SdoWrapperActionModeKeys.ガス管弁キット入力
                                shapeName = _root.TextManager.GetText(TextResourceKeys.オブジェクト_ガス管弁キット)
                            Case SdoWrapperActionModeKeys.ボールバルブ入力
                                shapeName = _root.TextManager.GetText(TextResourceKeys.オブジェクト_ボールバルブ)
                            Case SdoWrapperActionModeKeys.EEEバルブ入力
                                shapeName = _root.TextManager.GetText(TextResourceKeys.オブジェクト_EEEバルブ)
                        End Select
                        shapeName = _root.TextManager.GetFormattedText(5012, shapeName)
                        MessageBox.Show(shapeName, Application.ProductName, MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Exclamation)
                    End If
                Else
                    SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal
                End If
        End Select
    End Sub
End Class
