' Gives mouse-move feedback on a drawing page: dragging the selection or one of its edit handles,
' dragging a function point, and previewing a tiled paste. Each preview is drawn as a temporary
' overlay that is wiped with WindowClear first and shown with WindowRefresh last. Where snapping
' applies, the handler fills an SdoSearchPointDatas with the snap kinds to try. SearchPoint then
' turns the raw cursor into an SdoSearchFoundPointDatas, ShapePointSearching is raised so a
' handler can cancel, and only after that does the found point replace _actionMouseMoveLocation
' and DrawSearchPointSnapMark draw the guides. SearchPoint tries snaps in a fixed order: pole line
' from the previous point, function points, right-angle connect points, shape geometry scanned
' from the last shape backwards, and finally the grid through SearchPointOnGrid. The handlers read
' state that the mouse-down step must already have set: _mouseDownShape,
' _mouseDownShapeEditHandle, _actionMouseDownLocation and _mouseActionDrawArgs.
Option Compare Binary
Option Explicit On
Option Strict On

Imports System.Drawing
Imports Belsara.DrawingObjects.BaseCollections

Partial Public Class SdoPage
    Inherits DataCountKeyObjectItemBase(Of SdoPages, SdoPage)

#Region "ConnectPoint関連"

#End Region

#Region "21_変数"

#End Region

#Region "33-51_ActionMouseMoveSelection"
    ''' <summary>
    ''' Handles the selection action. With no edit handle hit, the whole shape (or the movable
    ''' selection) is previewed as moving once the drag passes an 8-unit dead zone. With a handle
    ''' hit, that handle is dragged with snapping once past a 6-unit dead zone. With no shape under
    ''' the mouse-down, a drag selection rectangle is drawn instead.
    ''' </summary>
    Protected Sub ActionMouseMoveSelection(ByVal e As MouseEventArgs)
        If _mouseDownShape IsNot Nothing Then
            Dim g As SdoGraphics
            g = _mouseActionDrawArgs.Graphics
            ' The overlay from the previous move is erased first, so each move shows only the
            ' current preview until WindowRefresh at the end presents it.
            WindowClear()

            ' HandleType None means the press landed on the shape body rather than a handle, so
            ' the action is a whole-shape move measured from the mouse-down location.
            If _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.None Then
                'パラメータがNoneなので、形状が移動と回転の場合である。
                'まず、移動できなければ、何もしない。
                If _mouseDownShape.MoveLocked = False Then

                    '移動制限以下の時は、座標を移動しない(クリックのみは除外)
                    If Math.Abs(_actionMouseMoveLocation.X - _actionMouseDownLocation.X) >=
                                    _screenGraphics.GetWorldWidth(8) OrElse
                        Math.Abs(_actionMouseMoveLocation.Y - _actionMouseDownLocation.Y) >=
                                    _screenGraphics.GetWorldHeight(8) Then

                        ' Right-angle mode keeps only the larger axis of the drag. For example,
                        ' down (0,0) and move (10,3) gives |10| >= |3|, so Y is forced back to 0
                        ' and the preview moves to (10,0); a tie keeps the horizontal move.
                        If Root.RightAngleActionMode = True Then
                            If Math.Abs(_actionMouseMoveLocation.X - _actionMouseDownLocation.X) >=
                                Math.Abs(_actionMouseMoveLocation.Y - _actionMouseDownLocation.Y) Then
                                _actionMouseMoveLocation.Y = _actionMouseDownLocation.Y
                            Else
                                _actionMouseMoveLocation.X = _actionMouseDownLocation.X
                            End If
                        End If

                        ' Collects every shape the preview must redraw at the offset position;
                        ' descendants are added explicitly so grouped children travel with their
                        ' parent.
                        Dim selectedShapes As SdoShapes
                        selectedShapes = New SdoShapes(Me)
                        ' When the selection holds two or more parent shapes, each selected shape
                        ' that passes CanMove is added with all its descendants; shapes that fail
                        ' CanMove are left out of the preview.
                        If _selection.IsParentShapeTwoOrMore = True Then
                            For Each selShape As SdoShape In _selection
                                'オブジェクトが移動可能なら、描画対象に追加
                                If _selection.CanMove(selShape) Then
                                    Dim childShapes As SdoShapeCollection
                                    selectedShapes.Add(selShape)
                                    childShapes = selShape.GetAllChildShapes()
                                    For Each sdoChild As SdoShape In childShapes
                                        selectedShapes.Add(sdoChild)
                                    Next

                                End If
                            Next
                        Else
                            selectedShapes = New SdoShapes(Me)
                            ' With a single parent shape, only the mouse-down shape and its own
                            ' descendants are previewed, whatever else is selected.
                            selectedShapes.Add(_mouseDownShape)

                            Dim childShapes As SdoShapeCollection
                            childShapes = _mouseDownShape.GetAllChildShapes()
                            For Each sdoChild As SdoShape In childShapes
                                selectedShapes.Add(sdoChild)
                            Next

                            Dim textShape As SdoTextShape
                            textShape = TryCast(_mouseDownShape, SdoTextShape)
                            ' The move lock on the text shape is set only when the rectangle hit
                            ' at mouse-down falls inside the text shape's region.
                            If textShape IsNot Nothing Then
                                If textShape.RectInRegion(_mouseDownHitTestRect) = True Then
                                    textShape.TextDrawerLineBasePointMoveLock = True
                                End If
                            End If
                        End If

                        ' The preview offset is the vector from the mouse-down location to the
                        ' (possibly axis-locked) move location; the shapes themselves are not
                        ' changed here.
                        DrawMovingPasteShapes(_mouseActionDrawArgs, selectedShapes, False,
                                              _actionMouseDownLocation, _actionMouseMoveLocation)
                        '選択オブジェクトがマウスダウンオブジェクトの場合は通知している。
                        _actionSelectionMouseMoved = True
                    Else
                        'オブジェクトを動かさないので、マウスムーブ座標をマウスダウン座標と同じにする。
                        _actionMouseMoveLocation = _actionMouseDownLocation
                    End If
                Else
                    'オブジェクトを動かさないので、マウスムーブ座標をマウスダウン座標と同じにする。
                    _actionMouseMoveLocation = _actionMouseDownLocation
                End If
            Else
                'パラメータがNone以外　move と　CurveのCp1,Cp2,
                'Left,Right,Top,Bottomのリサイズの５つある。
                If (_mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.移動 AndAlso
                      _mouseDownShape.MoveLocked = False) OrElse
                     ((_mouseDownShapeEditHandle.HandleType <> SdoShapeEditHandleTypes.移動 AndAlso
                      _mouseDownShape.TopMost.SizeLocked = False) OrElse
                      _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.調整点) Then

                    ' The dead zone is measured from the handle's own point rather than from the
                    ' mouse-down location, so a press slightly off the handle does not count as
                    ' movement.
                    If Math.Abs(_actionMouseMoveLocation.X - _mouseDownShapeEditHandle.Point.X) >=
                                    _screenGraphics.GetWorldWidth(6) OrElse
                         Math.Abs(_actionMouseMoveLocation.Y - _mouseDownShapeEditHandle.Point.Y) >=
                                    _screenGraphics.GetWorldHeight(6) Then

                        ' Same axis lock as the body move, but relative to the handle point: the
                        ' coordinate on the smaller axis is reset to the handle's.
                        If Root.RightAngleActionMode = True Then
                            If Math.Abs(_actionMouseMoveLocation.X - _mouseDownShapeEditHandle.Point.X) >=
                                Math.Abs(_actionMouseMoveLocation.Y - _mouseDownShapeEditHandle.Point.Y) Then
                                _actionMouseMoveLocation.Y = _mouseDownShapeEditHandle.Point.Y
                            Else
                                _actionMouseMoveLocation.X = _mouseDownShapeEditHandle.Point.X
                            End If
                        End If

                        ' The handle's original point is the previous point, so pole-line snapping
                        ' and the right-angle line searches in SearchPoint measure from where the
                        ' handle started.
                        Dim searchPointDatas As SdoSearchPointDatas
                        searchPointDatas = New SdoSearchPointDatas
                        searchPointDatas.SearchPrevPoint = _mouseDownShapeEditHandle.Point
                        searchPointDatas.SearchPrevPointFlag = True
                        searchPointDatas.SearchPoint = _actionMouseMoveLocation
                        searchPointDatas.RightAngleActionMode = Root.RightAngleActionMode
                        ' Only spline, polyline and right-angle polyline shapes pass the dragged
                        ' shape as SourceShape. SearchPoint as shown does not read SourceShape, so
                        ' it only reaches ShapePointSearching handlers through the event args.
                        Select Case _mouseDownShape.ShapeType
                            Case SdoShapeTypes.スプライン, SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン
                                searchPointDatas.SourceShape = Me._mouseDownShape
                            Case Else
                                searchPointDatas.SourceShape = Nothing
                        End Select
                        ' All four snap stages are enabled, and function-point matching looks only
                        ' at connect points.
                        searchPointDatas.NormalPointSearch = True
                        searchPointDatas.GridLineSearch = True
                        searchPointDatas.FunctionPointSearch = True
                        searchPointDatas.RightAngleNearConnectPointSearch = True
                        searchPointDatas.FunctionPointType = SdoFunctionPointTypes.ConnectPoint

                        Dim shapePointSearchingArgs As SdoPointSearchingEventArgs
                        Dim searchFoundPointDatas As SdoSearchFoundPointDatas
                        shapePointSearchingArgs = New SdoPointSearchingEventArgs(e,
                                                                                 _actionMouseMoveLocation,
                                                                                 searchPointDatas,
                                                                                 searchFoundPointDatas, False)
                        ' The search result is computed before the event is raised, so handlers
                        ' see the proposed snap and can change it or set Cancel.
                        Me.SearchPoint(searchPointDatas, shapePointSearchingArgs.SearchFoundPointDatas)
                        RaiseEvent ShapePointSearching(Me, shapePointSearchingArgs)

                        '移動結果がエディットポイントの１つ前座標と同じになったかどうか調べる
                        If shapePointSearchingArgs.Cancel = False AndAlso
                                Not shapePointSearchingArgs.SearchFoundPointDatas.FoundPoint.Identical(_mouseDownShapeEditHandle.Point) Then

                            ' The snapped point replaces the raw cursor position. A snap that
                            ' lands exactly back on the handle point is treated like no move and
                            ' resets the location in the Else branch below.
                            _actionMouseMoveLocation = shapePointSearchingArgs.SearchFoundPointDatas.FoundPoint

                            Dim moveLeng As Double
                            Dim moveHeight As Double
                            ' These are the deltas applied to the preview. For example, handle
                            ' (100,50) snapped to (130,50) gives moveLeng 30 and moveHeight 0.
                            moveLeng = _actionMouseMoveLocation.X - _mouseDownShapeEditHandle.Point.X
                            moveHeight = _actionMouseMoveLocation.Y - _mouseDownShapeEditHandle.Point.Y

                            ' A move-type handle shifts whole shapes by the delta; any other
                            ' handle type reshapes the shape through DrawEditHandleMoving.
                            If _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.移動 Then

                                '複数のオブジェクトの描画開始
                                If _selection.IsParentShapeTwoOrMore Then
                                    ' With two or more parent shapes, the selection draws all of
                                    ' its members moved by the same delta.
                                    _selection.DrawMoving(_mouseActionDrawArgs, moveLeng, moveHeight)
                                Else
                                    Dim textShape As SdoTextShape
                                    textShape = TryCast(_mouseDownShape, SdoTextShape)
                                    If textShape IsNot Nothing Then
                                        textShape.TextDrawerLineBasePointMoveLock = True
                                    End If
                                    ' With a single parent shape, only the mouse-down shape is
                                    ' drawn moved, after its text line base point has been locked.
                                    _mouseDownShape.DrawMoving(_mouseActionDrawArgs, moveLeng, moveHeight)
                                End If
                            Else
                                'パラメータが移動を除く編集ハンドルなら
                                'オブジェクトの調節点を動かす
                                _mouseDownShape.DrawEditHandleMoving(_mouseActionDrawArgs, _mouseDownShapeEditHandle, moveLeng, moveHeight)
                            End If

                            'マウスダウンした調節点ハンドルと動かした調節点の軌跡
                            Dim viewPoint As Point
                            ' The handle's start point is converted to device coordinates so the
                            ' 7x7 marker is pixel-sized and centred: it spans X-3 to X+3.
                            viewPoint = _screenGraphics.GetDevicePoint(_mouseDownShapeEditHandle.Point)
                            g.Device.FillRectangle(_mouseActionDrawArgs.ActiveEditHandleBrush,
                                                        viewPoint.X - 3, viewPoint.Y - 3, 7, 7)

                            ' The support line runs from the handle's start point to the snapped
                            ' end point, in world coordinates.
                            g.DrawLine(_mouseActionDrawArgs.SupportDrawPen, _mouseDownShapeEditHandle.Point, _actionMouseMoveLocation)
                            'サーチ点スナップマークを描画する
                            DrawSearchPointSnapMark(searchPointDatas, shapePointSearchingArgs.SearchFoundPointDatas)

                            '選択オブジェクトがマウスダウンオブジェクトの場合は通知している。
                            _actionSelectionMouseMoved = True
                        Else
                            'オブジェクトを動かさないので、マウスムーブ座標をマウスダウン座標と同じにする。
                            _actionMouseMoveLocation = _mouseDownShapeEditHandle.Point
                        End If
                    Else
                        'オブジェクトを動かさないので、マウスムーブ座標をマウスダウン座標と同じにする。
                        _actionMouseMoveLocation = _mouseDownShapeEditHandle.Point
                    End If
                Else
                    'オブジェクトをサイズ変更できないので、マウスムーブ座標をマウスダウン座標と同じにする。
                    _actionMouseMoveLocation = _mouseDownShapeEditHandle.Point
                End If
            End If
            ' Presents everything drawn since WindowClear; the rubber-band branch below does not
            ' go through this clear/refresh pair.
            WindowRefresh()
        Else
            '未選択ならシフトキーを押している時は複数選択のドラッグ選択矩形を描画する(オブジェクトが無いなどの時は単一クリック選択矩形となる)
            DrawSelectionRect(_mouseActionDrawArgs, _actionMouseDownLocation, _mouseMoveLocation)
        End If

    End Sub
#End Region

#Region "60-71_ActionMouseMovePoint"
    ''' <summary>
    ''' Handles dragging a shape's function point. It runs only when a shape was pressed and a
    ''' function point index (0 or more) was recorded at mouse-down.
    ''' </summary>
    Protected Sub ActionMouseMovePoint(ByVal e As MouseEventArgs)
        If _mouseDownShape IsNot Nothing AndAlso _mouseDownShapeFunctionPointIndex >= 0 Then
            Dim g As SdoGraphics
            g = _mouseActionDrawArgs.Graphics
            WindowClear()

            Dim searchPointDatas As SdoSearchPointDatas
            searchPointDatas = New SdoSearchPointDatas
            ' SearchPrevPointFlag is False, so the previous point set here is not used. That
            ' disables the pole-line stage and the prev-point line searches in SearchPoint, and
            ' right-angle mode is forced off.
            searchPointDatas.SearchPrevPoint = _actionMouseDownLocation
            searchPointDatas.SearchPrevPointFlag = False
            searchPointDatas.SearchPoint = Me._actionMouseMoveLocation
            searchPointDatas.SourceShape = Nothing
            searchPointDatas.RightAngleActionMode = False
            searchPointDatas.NormalPointSearch = True
            searchPointDatas.GridLineSearch = True
            searchPointDatas.FunctionPointSearch = True
            searchPointDatas.RightAngleNearConnectPointSearch = True
            ' In connect-point mode the snap targets other shapes' connect points; in every other
            ' mode it targets location points, which SearchPoint reports as 所属点.
            If _actionMode = SdoActionModes.接続ポイント Then
                searchPointDatas.FunctionPointType = SdoFunctionPointTypes.ConnectPoint
            Else
                searchPointDatas.FunctionPointType = SdoFunctionPointTypes.LocationPoint
            End If

            Dim searchFoundPointDatas As SdoSearchFoundPointDatas
            Dim shapePointSearchingArgs As SdoPointSearchingEventArgs
            shapePointSearchingArgs = New SdoPointSearchingEventArgs(e,
                                                                     _actionMouseMoveLocation,
                                                                     searchPointDatas,
                                                                     searchFoundPointDatas, False)
            ' The result is filled before ShapePointSearching so handlers can inspect it or
            ' cancel.
            Me.SearchPoint(searchPointDatas, shapePointSearchingArgs.SearchFoundPointDatas)
            RaiseEvent ShapePointSearching(Me, shapePointSearchingArgs)

            ' When the search is cancelled nothing is drawn, and _actionMouseMoveLocation keeps
            ' the raw cursor position.
            If shapePointSearchingArgs.Cancel = False Then
                'サーチ点スナップマークを描画する
                DrawSearchPointSnapMark(searchPointDatas, shapePointSearchingArgs.SearchFoundPointDatas)

                ' The found point is adopted only after the snap mark has been drawn from the same
                ' search data.
                _actionMouseMoveLocation = shapePointSearchingArgs.SearchFoundPointDatas.FoundPoint

                Dim fitConnectPointBrush As Brush
                fitConnectPointBrush = _mouseActionDrawArgs.FitConnectPointBrush
                Dim viewPoint As Point
                viewPoint = _screenGraphics.GetDevicePoint(_actionMouseMoveLocation)
                ' A 5x5 device-pixel square centred on the snapped point (X-2 to X+2) marks where
                ' the function point would land.
                g.Device.FillRectangle(fitConnectPointBrush, viewPoint.X - 2, viewPoint.Y - 2, 5, 5)
                WindowRefresh()
            End If
        End If
    End Sub
#End Region

#Region "73-83_ActionMouseMovePaste"
    ''' <summary>
    ''' Previews a tiled paste while the button is still up. It only acts when extension along X or
    ''' Y is enabled, and draws an outline for each extra copy across the dragged area.
    ''' </summary>
    Protected Sub ActionMouseMovePaste(ByVal e As MouseEventArgs)
        If _mouseDownShape Is Nothing Then
            'まだマウスダウンされていないとき
            If _pasteShapesExtensionOperationX OrElse _pasteShapesExtensionOperationY Then

                Dim g As SdoGraphics
                g = _mouseActionDrawArgs.Graphics

                WindowClear()
                Dim searchPointDatas As SdoSearchPointDatas
                searchPointDatas = New SdoSearchPointDatas
                ' The previous point is the paste anchor at _actionMouseDownLocation, so pole-line
                ' snapping is measured from the anchor.
                searchPointDatas.SearchPrevPoint = _actionMouseDownLocation
                searchPointDatas.SearchPrevPointFlag = True
                searchPointDatas.SearchPoint = _actionMouseMoveLocation
                searchPointDatas.SourceShape = Nothing
                searchPointDatas.RightAngleActionMode = False
                searchPointDatas.NormalPointSearch = True
                searchPointDatas.GridLineSearch = True
                searchPointDatas.FunctionPointSearch = True
                searchPointDatas.RightAngleNearConnectPointSearch = True
                searchPointDatas.FunctionPointType = SdoFunctionPointTypes.ConnectPoint

                Dim searchFoundPointDatas As SdoSearchFoundPointDatas
                Dim shapePointSearchingArgs As SdoPointSearchingEventArgs
                shapePointSearchingArgs = New SdoPointSearchingEventArgs(e, _actionMouseMoveLocation, searchPointDatas, searchFoundPointDatas, False)
                Me.SearchPoint(searchPointDatas, shapePointSearchingArgs.SearchFoundPointDatas)
                RaiseEvent ShapePointSearching(Me, shapePointSearchingArgs)

                If shapePointSearchingArgs.Cancel = False Then
                    'サーチ点スナップマークを描画する
                    DrawSearchPointSnapMark(searchPointDatas, shapePointSearchingArgs.SearchFoundPointDatas)

                    ' Tile counts and direction are worked out from the snapped cursor, not the
                    ' raw one.
                    _actionMouseMoveLocation = shapePointSearchingArgs.SearchFoundPointDatas.FoundPoint

                    Dim topMostShape As SdoShape
                    ' The pin of the first pasted shape's top-most ancestor is the reference
                    ' point; each copy's outline is placed relative to it.
                    topMostShape = _activeActionShapes.First.TopMost
                    Dim shapesRangeRect As SdoRectRegion
                    shapesRangeRect = _activeActionShapes.GetAllRangeRect
                    Dim firstPastePin As SdoPoint
                    Dim firstPasteRectLeftTop As SdoPoint
                    Dim firstPasteRectSize As SdoSize
                    firstPastePin = topMostShape.Pin
                    firstPasteRectLeftTop = New SdoPoint(shapesRangeRect.X1, shapesRangeRect.Y1)
                    ' Width and height of the bounding rectangle that covers all pasted shapes.
                    firstPasteRectSize = New SdoSize(shapesRangeRect.X2 - shapesRangeRect.X1, shapesRangeRect.Y2 - shapesRangeRect.Y1)

                    '形状を複数追加
                    If firstPasteRectSize.Width <> 0 OrElse firstPasteRectSize.Height <> 0 Then

                        ' A zero extent on one axis is replaced by one device unit in world size.
                        ' This keeps the step on that axis non-zero, since the count below divides
                        ' by it when no interval is set.
                        If firstPasteRectSize.Width = 0 Then
                            firstPasteRectSize.Width = _screenGraphics.GetWorldWidth(1)
                        End If
                        If firstPasteRectSize.Height = 0 Then
                            firstPasteRectSize.Height = _screenGraphics.GetWorldHeight(1)
                        End If

                        'X座標
                        Me._pasteShapesStepX = If(_pasteShapesIntervalX <= 0,
                                                  firstPasteRectSize.Width,
                                                  _pasteShapesIntervalX)
                        ' The step is either the configured interval or, when that is zero or
                        ' less, the shape extent. Its sign follows the drag: dragging left from
                        ' X=200 to X=50 with width 60 gives step -60.
                        If _actionMouseMoveLocation.X < _actionMouseDownLocation.X Then
                            _pasteShapesStepX = -_pasteShapesStepX
                        End If
                        'Y座標
                        Me._pasteShapesStepY = If(_pasteShapesIntervalY <= 0,
                                                  firstPasteRectSize.Height,
                                                  _pasteShapesIntervalY)
                        If _actionMouseMoveLocation.Y < _actionMouseDownLocation.Y Then
                            _pasteShapesStepY = -_pasteShapesStepY
                        End If

                        'ドラッグ量に対して複数のオブジェクトを作成するための数量を算出
                        If Me._pasteShapesExtensionOperationX Then
                            'X座標方向のコピー数を求める
                            Me._pasteShapesCountX =
                            CInt(Int(
                            Math.Abs(_actionMouseMoveLocation.X - _actionMouseDownLocation.X) /
                            Math.Abs(Me._pasteShapesStepX))) + 1
                        End If
                        ' The count is the whole number of steps that fit into the drag plus one
                        ' for the original. For example, a 250 drag with step 100 gives Int(2.5)+1
                        ' = 3. An axis whose extension flag is off keeps its previous count.
                        If Me._pasteShapesExtensionOperationY Then
                            'Y座標方向のコピー数を求める
                            Me._pasteShapesCountY =
                            CInt(Int(
                            Math.Abs(_actionMouseMoveLocation.Y - _actionMouseDownLocation.Y) /
                            Math.Abs(Me._pasteShapesStepY))) + 1
                        End If

                        Dim dawPin As Pen
                        '２行目以降
                        dawPin = _mouseActionDrawArgs.DrawPen
                        ' One device unit converted to world size is taken off the far corner so
                        ' adjacent tile outlines do not overlap by the pen width.
                        Dim minimumPenWidth As Integer
                        Dim minimumPenHeight As Integer
                        minimumPenWidth = _screenGraphics.GetDeviceWidth(1)
                        minimumPenHeight = _screenGraphics.GetDeviceHeight(1)

                        Dim tempX As Integer
                        Dim tempY As Integer
                        ' Cell (0,0) is skipped because that copy is the original shapes, drawn by
                        ' DrawMoving after the loop.
                        For tempX = 0 To _pasteShapesCountX - 1
                            For tempY = 0 To _pasteShapesCountY - 1
                                If tempX <> 0 OrElse tempY <> 0 Then
                                    Dim left As Double
                                    Dim top As Double
                                    ' Worked example: down X 200, rectangle left 10, pin X 30,
                                    ' step 60. For tempX 1, left = 200 + (10-30) + 60 = 240; the
                                    ' same rule on Y gives top.
                                    left = _actionMouseDownLocation.X +
                                           (firstPasteRectLeftTop.X - firstPastePin.X) +
                                           _pasteShapesStepX * tempX
                                    top = _actionMouseDownLocation.Y +
                                          (firstPasteRectLeftTop.Y - firstPastePin.Y) +
                                          _pasteShapesStepY * tempY
                                    ' The last two arguments are the far-corner coordinates (left
                                    ' plus width, top plus height), not a width and height.
                                    g.DrawRectangle(dawPin, left, top,
                                                    left + firstPasteRectSize.Width - minimumPenWidth,
                                                    top + firstPasteRectSize.Height - minimumPenHeight)
                                End If
                            Next tempY
                        Next tempX
                    Else
                        '１行目の描画矩形の幅・高さが０と言うことは、すべてのグループメンバが縦または横に１列に並んでいる状態であるので描画しない
                    End If

                    ' The original shapes are drawn shifted so their paste pin sits on the anchor
                    ' point.
                    _activeActionShapes.DrawMoving(_mouseActionDrawArgs, _actionMouseDownLocation.X - Me._pasteShapesPin.X, _actionMouseDownLocation.Y - Me._pasteShapesPin.Y)
                    ' A support rectangle shows the dragged area between the anchor and the
                    ' snapped cursor.
                    g.DrawRectangle(_mouseActionDrawArgs.SupportDrawPen, _actionMouseDownLocation, _actionMouseMoveLocation)

                    WindowRefresh()
                End If
            End If
        End If
    End Sub
#End Region

#Region "95-97_SearchPoint"
    '指定点を型データの情報をもとに検索する
    Protected Function SearchPoint(searchPointDatas As SdoSearchPointDatas, ByRef searchFoundPointDatas As SdoSearchFoundPointDatas) As Boolean
        ' Records that the pole-line stage moved the search point. The geometry stage then
        ' searches along the line from the previous point instead of doing a free on-line search.
        Dim prevPointSearched As Boolean
        prevPointSearched = False

        ' The function result becomes True once any stage produces a definite snap. Later stages
        ' test it so that an earlier, higher-priority snap is not overwritten.
        SearchPoint = False

        ' The output is reset so that with no snap, FoundPoint is the raw search point, the snap
        ' type is None and -1 means no function point was found.
        searchFoundPointDatas.FoundShape = Nothing
        searchFoundPointDatas.FoundPoint = searchPointDatas.SearchPoint
        searchFoundPointDatas.FoundSnapType = SdoSnapTypes.None
        searchFoundPointDatas.FoundFunctionPointIndex = -1
        searchFoundPointDatas.FoundRightAngleNearConnectPoints = Nothing

        ' The pole-line stage needs a previous point and runs only outside right-angle mode and
        ' unless Shift alone is held. A hit moves the search point onto the pole line but leaves
        ' the result False, so later stages still search around the projected point.
        If searchPointDatas.NormalPointSearch AndAlso
            searchPointDatas.SearchPrevPointFlag Then
            '前座標点が設定されているとき
            If searchPointDatas.RightAngleActionMode = False AndAlso
                            Control.ModifierKeys <> Keys.Shift AndAlso
                            SearchPoleLine(searchPointDatas.SearchPrevPoint, searchPointDatas.SearchPoint, searchFoundPointDatas.FoundPoint) Then
                '極線上なら
                searchPointDatas.SearchPoint = searchFoundPointDatas.FoundPoint
                prevPointSearched = True
            End If
        End If

        If searchPointDatas.FunctionPointSearch Then
            '機能点の優先順位は最後に型データ（配列）に確かされている形状であり、
            '同じ形状内においては接続点＞所属点である。

            If SearchPoint = False Then
                Dim searchRect As SdoRectRegion
                ' The function-point search box is built around the current search point with size
                ' argument 10.
                searchRect = CreateSearchRect(searchPointDatas.SearchPoint, 10)
                ' On a hit, the shape, function point index and exact point are written straight
                ' into the output through the ByRef arguments.
                If _shapes.SearchFunctionPoint(searchPointDatas.SearchPoint, searchRect,
                                                 searchPointDatas.FunctionPointType,
                                               searchFoundPointDatas.FoundShape, searchFoundPointDatas.FoundFunctionPointIndex, searchFoundPointDatas.FoundPoint) Then
                    ' The snap type only reflects which kind of function point was searched for.
                    If searchPointDatas.FunctionPointType = SdoFunctionPointTypes.LocationPoint Then
                        searchFoundPointDatas.FoundSnapType = SdoSnapTypes.所属点
                    Else
                        searchFoundPointDatas.FoundSnapType = SdoSnapTypes.接続点
                    End If
                    SearchPoint = True

                    ' Listeners are told which connect point was hit; the event is raised on every
                    ' successful function-point match.
                    Dim connectPointHitedArgs As SdoConnectPointHitEventArgs
                    connectPointHitedArgs = New SdoConnectPointHitEventArgs(searchFoundPointDatas.FoundShape, searchFoundPointDatas.FoundFunctionPointIndex, searchFoundPointDatas.FoundPoint)
                    RaiseEvent ConnectPointHited(Me, connectPointHitedArgs)
                End If
            End If

            ' Raised on every miss in this stage, including location-point searches, so listeners
            ' can clear any earlier hit state.
            If SearchPoint = False Then
                RaiseEvent ConnectPointNon(Me, New EventArgs)
            End If
        End If

        ' The right-angle stage does not set the result. On a hit it moves the search point onto
        ' the aligned point and keeps the candidate list, which the final block falls back to if
        ' nothing else snaps.
        If SearchPoint = False AndAlso
            searchPointDatas.RightAngleNearConnectPointSearch Then
            '水平垂直接続点検索
            Dim searchRect As SdoRectRegion
            searchRect = CreateSearchRect(searchPointDatas.SearchPoint, 10)
            If _shapes.SearchRightAngleNearConnectPoint(searchPointDatas.SearchPoint, searchRect,
                                           searchFoundPointDatas.FoundRightAngleNearConnectPoint,
                                               searchFoundPointDatas.FoundRightAngleNearConnectPoints) Then
                searchPointDatas.SearchPoint = searchFoundPointDatas.FoundRightAngleNearConnectPoint
            End If
        End If

        If SearchPoint = False AndAlso
                    searchPointDatas.NormalPointSearch Then
            Dim pointWidth As Double
            ' Each candidate shape's bounds are widened by 11 device units in world size, so
            ' points just outside the outline still count.
            pointWidth = _screenGraphics.GetWorldWidth(11)
            Dim pointHeight As Double
            pointHeight = _screenGraphics.GetWorldHeight(11)
            Dim searchingShape As SdoShape
            ' Shapes are scanned from the last in the collection backwards, so a later shape wins
            ' when several are near the point.
            searchingShape = _shapes.Last
            Do While Not searchingShape Is Nothing
                ' Only top-level shapes, or children whose ParentAsync is True, are tested
                ' directly; other children are skipped.
                If searchingShape.ParentShapeKey = SdoShapeKeys.None OrElse
                            searchingShape.ParentAsync = True Then

                    Dim searchShapeHitTestRect As SdoRectRegion
                    searchShapeHitTestRect = New SdoRectRegion(searchingShape.RectRegion)
                    searchShapeHitTestRect.X1 = searchShapeHitTestRect.X1 - pointWidth
                    searchShapeHitTestRect.Y1 = searchShapeHitTestRect.Y1 - pointHeight
                    searchShapeHitTestRect.X2 = searchShapeHitTestRect.X2 + pointWidth
                    searchShapeHitTestRect.Y2 = searchShapeHitTestRect.Y2 + pointHeight
                    If SdoTools.PointInRect(searchShapeHitTestRect, searchPointDatas.SearchPoint) Then
                        '形状の非所属部分（端点、交点、中間点、中心点、線上点）を検索する
                        If searchPointDatas.SearchPrevPointFlag AndAlso
                            searchPointDatas.RightAngleActionMode Then
                            If searchingShape.SearchLineTip(searchPointDatas.SearchPrevPoint, searchPointDatas.SearchPoint, searchFoundPointDatas.FoundPoint) Then
                                searchFoundPointDatas.FoundSnapType = SdoSnapTypes.端点
                                SearchPoint = True
                                Exit Do
                            End If
                            If searchingShape.SearchLineMiddle(searchPointDatas.SearchPrevPoint, searchPointDatas.SearchPoint, searchFoundPointDatas.FoundPoint) Then
                                searchFoundPointDatas.FoundSnapType = SdoSnapTypes.中間点
                                SearchPoint = True
                                Exit Do
                            End If
                            If searchingShape.SearchLineCenter(searchPointDatas.SearchPrevPoint, searchPointDatas.SearchPoint, searchFoundPointDatas.FoundPoint) Then
                                searchFoundPointDatas.FoundSnapType = SdoSnapTypes.中心点
                                SearchPoint = True
                                Exit Do
                            End If
                            If searchingShape.SearchLineOnLine(searchPointDatas.SearchPrevPoint, searchPointDatas.SearchPoint, searchFoundPointDatas.FoundPoint, searchFoundPointDatas.FoundLinePoint1, searchFoundPointDatas.FoundLinePoint2) Then
                                searchFoundPointDatas.FoundSnapType = SdoSnapTypes.線上点
                                SearchPoint = True
                                Exit Do
                            End If
                        Else
                            ' In free mode the order is end point, intersection with other shapes,
                            ' middle, center, then on-line point, and the first hit ends the scan.
                            If searchingShape.SearchPointTip(searchPointDatas.SearchPoint, searchFoundPointDatas.FoundPoint) Then
                                searchFoundPointDatas.FoundSnapType = SdoSnapTypes.端点
                                SearchPoint = True
                                Exit Do
                            End If
                            '交点が有ればそれを採用
                            If Me._shapes.SearchPointIntersect(searchingShape, searchPointDatas.SearchPoint, searchFoundPointDatas.FoundPoint) Then
                                searchFoundPointDatas.FoundSnapType = SdoSnapTypes.交点
                                SearchPoint = True
                                Exit Do
                            End If
                            If searchingShape.SearchPointMiddle(searchPointDatas.SearchPoint, searchFoundPointDatas.FoundPoint) Then
                                searchFoundPointDatas.FoundSnapType = SdoSnapTypes.中間点
                                SearchPoint = True
                                Exit Do
                            End If
                            If searchingShape.SearchPointCenter(searchPointDatas.SearchPoint, searchFoundPointDatas.FoundPoint) Then
                                searchFoundPointDatas.FoundSnapType = SdoSnapTypes.中心点
                                SearchPoint = True
                                Exit Do
                            End If
                            ' After a pole-line snap, the on-line point is searched along the line
                            ' from the previous point, so the result stays on the pole line.
                            If prevPointSearched Then
                                Dim polelineFoundPoint As SdoSearchFoundPointDatas
                                polelineFoundPoint = New SdoSearchFoundPointDatas
                                If searchingShape.SearchLineOnLine(searchPointDatas.SearchPrevPoint, searchPointDatas.SearchPoint, polelineFoundPoint.FoundPoint, polelineFoundPoint.FoundLinePoint1, polelineFoundPoint.FoundLinePoint2) = True Then
                                    searchFoundPointDatas.FoundSnapType = SdoSnapTypes.線上点
                                    searchFoundPointDatas.FoundPoint = polelineFoundPoint.FoundPoint
                                    searchFoundPointDatas.FoundLinePoint1 = polelineFoundPoint.FoundLinePoint1
                                    searchFoundPointDatas.FoundLinePoint2 = polelineFoundPoint.FoundLinePoint2
                                    SearchPoint = True
                                    Exit Do
                                End If
                            Else
                                ' A scratch result collects the on-line point and the two end
                                ' points of the segment that was hit; these are copied out only on
                                ' success.
                                Dim foundPoint As SdoSearchFoundPointDatas
                                foundPoint = New SdoSearchFoundPointDatas
                                If searchingShape.SearchPointOnLine(searchPointDatas.SearchPoint, foundPoint.FoundPoint, foundPoint.FoundLinePoint1, foundPoint.FoundLinePoint2) Then
                                    searchFoundPointDatas.FoundSnapType = SdoSnapTypes.線上点
                                    searchFoundPointDatas.FoundPoint = foundPoint.FoundPoint
                                    searchFoundPointDatas.FoundLinePoint1 = foundPoint.FoundLinePoint1
                                    searchFoundPointDatas.FoundLinePoint2 = foundPoint.FoundLinePoint2
                                    SearchPoint = True
                                    Exit Do
                                End If
                            End If
                        End If
                    End If
                End If

                ' Previous returns Nothing past the first shape, which ends the loop. So
                ' searchingShape is Nothing after a full scan without a hit, and is the hit shape
                ' after Exit Do.
                searchingShape = _shapes.Previous(searchingShape)
            Loop

            If SearchPoint Then
                ' Only the geometry stage records the shape here; the function-point stage has
                ' already set FoundShape itself.
                searchFoundPointDatas.FoundShape = searchingShape
            End If

            '格子上の点を検索する(格子の表示・非表示に関わらず有)
            If searchPointDatas.GridLineSearch Then
                ' The grid is tried only when nothing else snapped; it uses the constrained line
                ' search in right-angle mode with a previous point, and the plain point search
                ' otherwise.
                If SearchPoint = False Then
                    If searchPointDatas.SearchPrevPointFlag AndAlso
                        searchPointDatas.RightAngleActionMode Then
                        If SearchRightAngleLineOnGrid(searchPointDatas.SearchPrevPoint, searchPointDatas.SearchPoint,
                                                        searchFoundPointDatas.FoundPoint, searchFoundPointDatas.FoundSnapType) Then
                            SearchPoint = True
                        End If
                    Else
                        If SearchPointOnGrid(searchPointDatas.SearchPoint, searchFoundPointDatas.FoundPoint, searchFoundPointDatas.FoundSnapType) Then
                            SearchPoint = True
                        End If
                    End If
                Else
                    ' When a shape line was hit, the point where that segment crosses a grid line
                    ' is preferred and reported as 交点.
                    If searchFoundPointDatas.FoundSnapType = SdoSnapTypes.線上点 Then
                        searchPointDatas.SearchPoint = searchFoundPointDatas.FoundPoint
                        Dim onLinePoint As SdoPoint
                        onLinePoint = Nothing
                        If SearchPointLineOnGrid(searchPointDatas.SearchPoint, searchFoundPointDatas.FoundLinePoint1, searchFoundPointDatas.FoundLinePoint2, onLinePoint) Then
                            searchFoundPointDatas.FoundPoint = onLinePoint
                            searchFoundPointDatas.FoundSnapType = SdoSnapTypes.交点
                        End If
                    End If
                End If
            End If

        End If


        ' A non-Nothing candidate list means the right-angle stage found aligned connect points,
        ' and this block reconciles them with the main result.
        If Not searchFoundPointDatas.FoundRightAngleNearConnectPoints Is Nothing Then
            '本検索により点が発見した場合は水平垂直点を打ち消し
            If SearchPoint = True Then
                ' A connect-point snap overrides the right-angle guides, so the list is dropped.
                If searchFoundPointDatas.FoundSnapType = SdoSnapTypes.接続点 Then
                    searchFoundPointDatas.FoundRightAngleNearConnectPoints = Nothing
                Else
                    Dim searchRect As SdoRectRegion
                    ' A zero-size search at the found point checks whether the found point is
                    ' itself aligned. The guide list is kept only when the aligned point is
                    ' exactly the found point.
                    searchRect = CreateSearchRect(searchFoundPointDatas.FoundPoint, 0)
                    If _shapes.SearchRightAngleNearConnectPoint(searchFoundPointDatas.FoundPoint, searchRect,
                                                searchFoundPointDatas.FoundRightAngleNearConnectPoint,
                                                    searchFoundPointDatas.FoundRightAngleNearConnectPoints) = True Then
                        If Not searchFoundPointDatas.FoundPoint.Identical(searchFoundPointDatas.FoundRightAngleNearConnectPoint) Then
                            searchFoundPointDatas.FoundRightAngleNearConnectPoints = Nothing
                        End If
                    End If
                End If
            Else
                ' When nothing else snapped, the aligned connect point becomes the answer with its
                ' own snap type and the result is True.
                searchFoundPointDatas.FoundPoint = searchFoundPointDatas.FoundRightAngleNearConnectPoint
                searchFoundPointDatas.FoundSnapType = SdoSnapTypes.水平垂直先の接続点
                SearchPoint = True
            End If
        End If
    End Function
#End Region

    ''' <summary>
    ''' Chooses which guides to draw for a finished search. A pole line is drawn only outside
    ''' right-angle mode, connect-point guide lines go with each snap mark, and the True argument to
    ''' DrawSnapMark marks a result that lies on a pole line from the previous point.
    ''' </summary>
    Protected Sub DrawSearchPointSnapMark(ByRef searchPointDatas As SdoSearchPointDatas, ByRef searchFoundPointDatas As SdoSearchFoundPointDatas)

        ' In right-angle mode nothing is drawn unless some snap type was found, and no pole line
        ' is ever drawn.
        If searchPointDatas.RightAngleActionMode Then
            If searchFoundPointDatas.FoundSnapType <> SdoSnapTypes.None Then
                DrawConnectPointGuideLine(_mouseActionDrawArgs, searchFoundPointDatas.FoundRightAngleNearConnectPoint, searchFoundPointDatas.FoundRightAngleNearConnectPoints)
                If searchPointDatas.SearchPrevPointFlag Then
                    If IsPoleLine(searchPointDatas.SearchPrevPoint, searchFoundPointDatas.FoundPoint) Then
                        DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, True)
                    Else
                        DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, False)
                    End If
                Else
                    DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, False)
                End If
            End If
        Else
            ' Outside right-angle mode with a previous point, a pole line is drawn whenever the
            ' result lies on one, even when no snap type was found.
            If searchPointDatas.SearchPrevPointFlag Then
                If searchFoundPointDatas.FoundSnapType <> SdoSnapTypes.None Then
                    If IsPoleLine(searchPointDatas.SearchPrevPoint, searchFoundPointDatas.FoundPoint) Then
                        DrawPoleLine(_mouseActionDrawArgs, searchPointDatas.SearchPrevPoint, searchFoundPointDatas.FoundPoint)

                        DrawConnectPointGuideLine(_mouseActionDrawArgs, searchFoundPointDatas.FoundRightAngleNearConnectPoint, searchFoundPointDatas.FoundRightAngleNearConnectPoints)

                        DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, True)
                    Else
                        DrawConnectPointGuideLine(_mouseActionDrawArgs, searchFoundPointDatas.FoundRightAngleNearConnectPoint, searchFoundPointDatas.FoundRightAngleNearConnectPoints)
                        DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, False)
                    End If
                Else
                    If IsPoleLine(searchPointDatas.SearchPrevPoint, searchFoundPointDatas.FoundPoint) Then
                        DrawPoleLine(_mouseActionDrawArgs, searchPointDatas.SearchPrevPoint, searchFoundPointDatas.FoundPoint)
                        DrawConnectPointGuideLine(_mouseActionDrawArgs, searchFoundPointDatas.FoundRightAngleNearConnectPoint, searchFoundPointDatas.FoundRightAngleNearConnectPoints)
                        DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, True)
                    End If
                End If
            Else
                ' Without a previous point there is no pole line, so only a found snap draws
                ' guides and a mark.
                If searchFoundPointDatas.FoundSnapType <> SdoSnapTypes.None Then
                    DrawConnectPointGuideLine(_mouseActionDrawArgs, searchFoundPointDatas.FoundRightAngleNearConnectPoint, searchFoundPointDatas.FoundRightAngleNearConnectPoints)
                    DrawSnapMark(_mouseActionDrawArgs, searchFoundPointDatas, False)
                End If
            End If
        End If
    End Sub

#Region "SearchPointOnGrid"
    ''' <summary>
    ''' Snaps a point to the nearest horizontal and/or vertical grid line within 8 device units,
    ''' measuring the grid from an origin. It does nothing while the grid is hidden, and searchPoint
    ''' is read but not changed.
    ''' </summary>
    Public Function SearchPointOnGrid(ByRef searchPoint As SdoPoint, ByRef foundPoint As SdoPoint, Optional ByRef foundSnapType As SdoSnapTypes = SdoSnapTypes.None) As Boolean
        Dim hit As Boolean
        hit = False

        ' The default output is the unchanged point with no snap, which is what callers get when
        ' the grid is hidden or no line is close enough.
        foundPoint = searchPoint
        foundSnapType = SdoSnapTypes.None

        If _gridVisible Then
            Dim x_hit As Boolean
            Dim y_hit As Boolean
            Dim searchRegionWidth As Double
            Dim searchRegionHeight As Double
            Dim startingPoint As SdoPoint
            x_hit = False
            y_hit = False

            searchRegionWidth = ScreenGraphics.GetWorldWidth(8)
            searchRegionHeight = ScreenGraphics.GetWorldHeight(8)

            '基点座標
            startingPoint = New SdoPoint(0, 0)
            ' The grid origin is the center of the first starting-point shape when one is
            ' registered, and (0,0) otherwise.
            If _shapes.StartingPointShapeKeys.Count <> 0 Then
                startingPoint = _shapes.Item(_shapes.StartingPointShapeKeys.Item(0)).Center
            End If

            ' A zero interval skips that axis entirely, which also avoids a division by zero.
            If _gridHorizonInterval <> 0 Then
                '水平格子線
                Dim gridHorizonArea As Double
                gridHorizonArea = startingPoint.Y -
                    (_gridHorizonInterval * Int((startingPoint.Y - searchPoint.Y) / _gridHorizonInterval))
                If Math.Abs(searchPoint.Y - gridHorizonArea) > (_gridHorizonInterval / 2) Then
                    gridHorizonArea = gridHorizonArea + Math.Sign(searchPoint.Y - gridHorizonArea) * _gridHorizonInterval
                End If
                If searchPoint.Y >= gridHorizonArea - searchRegionHeight AndAlso searchPoint.Y <= gridHorizonArea + searchRegionHeight Then
                    foundPoint.Y = gridHorizonArea
                    y_hit = True
                End If
            End If

            If _gridVerticalInterval <> 0 Then
                '垂直格子線
                Dim gridVerticalArea As Double
                ' Same rounding for vertical lines. With origin X 0, interval 10 and search X 27:
                ' Int(2.7) = 2 gives 20; 27 is 7 away, so the line moves to 30.
                gridVerticalArea = startingPoint.X +
                    (_gridVerticalInterval * Int((searchPoint.X - startingPoint.X) / _gridVerticalInterval))
                If Math.Abs(searchPoint.X - gridVerticalArea) > (_gridVerticalInterval / 2) Then
                    gridVerticalArea = gridVerticalArea + Math.Sign(searchPoint.X - gridVerticalArea) * _gridVerticalInterval
                End If
                If searchPoint.X >= gridVerticalArea - searchRegionWidth AndAlso searchPoint.X <= gridVerticalArea + searchRegionWidth Then
                    foundPoint.X = gridVerticalArea
                    x_hit = True
                End If
            End If

            ' A hit on both axes is a grid crossing (交点). A hit on one axis is an on-line snap
            ' (線上点), and the other coordinate keeps its raw value.
            If x_hit AndAlso y_hit Then
                '格子点
                foundSnapType = SdoSnapTypes.交点
                hit = True
            ElseIf x_hit OrElse y_hit Then
                '格子線上点
                foundSnapType = SdoSnapTypes.線上点
                hit = True
            End If
        End If

        Return hit
    End Function
#End Region

End Class
