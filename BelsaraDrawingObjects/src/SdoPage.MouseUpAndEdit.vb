' Handles the page's pointer and editing work: grid snapping, finishing a drag on mouse-up,
' placing pasted shapes, rubber-band selection, paste-preview keys, and the copy, paste, delete,
' group and select commands. The mouse-up handlers read drag state held in page fields (mouse-down
' location, last move location, grabbed shape and handle) and turn it into changes to _shapes and
' _selection. Most changes follow one pattern: create an undo buffer, record shapes, apply the
' change, raise a cancelable "-ing" event, then either add the buffer and raise the "-ed" event or
' roll the change back. Each path ends with Draw or a window refresh.
Imports System.Drawing.Drawing2D
Imports System.IO

Partial Public Class SdoPage
    Inherits BaseCollections.DataCountKeyObjectItemBase(Of SdoPages, SdoPage)

#Region "メソッド"

    ''' <summary>
    ''' グリッド上の指定ポイントから方眼上の直交するラインを検索する
    ''' </summary>
    ''' <param name="searchStartp">検索ラインスタートポイント[in]</param>
    ''' <param name="searchEndp">検索ラインエンドポイント[in]</param>
    ''' <param name="foundPoint">検索ポイント[in,out]</param>
    ''' <param name="foundSnapType">スナップタイプ[in,out]</param>
    ''' <returns>True=方眼直交ラインを検出した False=検出しなかった</returns>
    ''' <remarks></remarks>
    Public Function SearchRightAngleLineOnGrid(ByRef searchStartp As SdoPoint, ByRef searchEndp As SdoPoint, ByRef foundPoint As SdoPoint, Optional ByRef foundSnapType As SdoSnapTypes = SdoSnapTypes.None) As Boolean

        ' Stays False unless at least one axis snaps to a grid line.
        Dim ret As Boolean = False

        ' foundPoint starts as the end point, and only a coordinate that snaps is replaced, so on
        ' a False result it still equals searchEndp.
        foundPoint = searchEndp

        foundSnapType = SdoSnapTypes.None

        ' Snapping only happens while the grid is shown; otherwise the method returns False with
        ' foundPoint unchanged.
        If _gridVisible = True Then

            Dim VFound As Boolean = False
            Dim HFound As Boolean = False

            '検索半径
            Dim searchRadiusX As Double = ScreenGraphics.GetWorldWidth(8)
            ' The tolerance is 8 screen pixels converted to world units on each axis, so the snap
            ' distance looks the same on screen at any zoom.
            Dim searchRadiusY As Double = ScreenGraphics.GetWorldHeight(8)

            ' The grid is anchored at the center of the first starting-point shape, or at (0,0)
            ' when the page has none.
            Dim startPoint As New SdoPoint(0, 0)

            If _shapes.StartingPointShapeKeys.Count <> 0 Then
                startPoint = _shapes(_shapes.StartingPointShapeKeys(0)).Center
            End If

            '水平線を求める
            Dim hor As Double

            ' A zero interval would divide by zero below, so that axis is skipped and cannot snap.
            If _gridHorizonInterval <> 0 Then

                ' Int floors toward negative infinity, which puts hor on a grid line. Example:
                ' origin Y 0, interval 10, end Y 23: Int(-2.3) = -3, so hor = 0 - 10 * -3 = 30.
                hor = startPoint.Y - (_gridHorizonInterval * Int((startPoint.Y - searchEndp.Y) / _gridHorizonInterval))

                ' Moves to the neighbouring line when that one is nearer. In the example |23 - 30|
                ' = 7 > 5, so hor becomes 30 - 10 = 20.
                If Math.Abs(searchEndp.Y - hor) > (_gridHorizonInterval / 2) Then
                    hor = hor + (Math.Sign(searchEndp.Y - hor) * _gridHorizonInterval)
                End If

                'スナップ条件に合っているかを調べる
                If searchEndp.Y >= (hor - searchRadiusY) AndAlso searchEndp.Y <= (hor + searchRadiusY) Then
                    ' Only the Y coordinate snaps here. X is decided separately, so both axes can
                    ' snap together.
                    foundPoint.Y = hor
                    HFound = True
                End If

            End If

            '垂直線を求める
            Dim ver As Double

            If _gridVerticalInterval <> 0 Then

                ' Same rounding as the horizontal case, written the other way round. Example:
                ' origin X 0, interval 10, end X 27: Int(2.7) = 2, ver = 20; |27 - 20| = 7 > 5, so
                ' ver becomes 30.
                ver = startPoint.X + (_gridVerticalInterval * Int((searchEndp.X - startPoint.X) / _gridVerticalInterval))

                If Math.Abs(searchEndp.X - ver) > (_gridVerticalInterval / 2) Then
                    ver = ver + (Math.Sign(searchEndp.X - ver) * _gridVerticalInterval)
                End If

                'スナップ条件に合っているかを調べる
                If searchEndp.X >= (ver - searchRadiusX) AndAlso searchEndp.X <= (ver + searchRadiusX) Then
                    foundPoint.X = ver
                    VFound = True
                End If

            End If

            ' A horizontal snap is kept only if one of two PointOnLine tests passes: the end point
            ' against the start and the snapped point, or the snapped point against the start and
            ' the end. If both fail, Y goes back to the cursor value and the hit is dropped.
            If HFound = True Then
                '水平調査点が見つかった

                If SdoTools.PointOnLine(searchEndp, searchStartp, New SdoPoint(searchEndp.X, foundPoint.Y)) = False Then
                    If SdoTools.PointOnLine(New SdoPoint(searchEndp.X, foundPoint.Y), searchStartp, searchEndp) = False Then
                        foundPoint.Y = searchEndp.Y
                        HFound = False
                    End If
                End If

            End If

            ' Same check for the vertical snap, using the snapped X and the unsnapped Y.
            If VFound = True Then
                '垂直調査点が見つかった

                If SdoTools.PointOnLine(searchEndp, searchStartp, New SdoPoint(foundPoint.X, searchEndp.Y)) = False Then
                    If SdoTools.PointOnLine(New SdoPoint(foundPoint.X, searchEndp.Y), searchStartp, searchEndp) = False Then
                        foundPoint.X = searchEndp.X
                        VFound = False
                    End If
                End If

            End If

            ' Both axes snapped gives a grid intersection (交点). Exactly one gives a point on a
            ' line (線上点).
            If VFound = True AndAlso HFound = True Then
                foundSnapType = SdoSnapTypes.交点
                ret = True

            ElseIf VFound = True OrElse HFound = True Then
                foundSnapType = SdoSnapTypes.線上点
                ret = True

            End If

        End If

        Return ret

    End Function

    ''' <summary>
    ''' グリッド上の指定ポイントから方眼上のラインを検索する
    ''' </summary>
    ''' <param name="searchPoint">検索ポイント[in]</param>
    ''' <param name="linePoint1">方眼上のライン１[in]</param>
    ''' <param name="linePoint2">方眼上のライン２[in]</param>
    ''' <param name="foundPoint">検索ポイント[in,out]</param>
    ''' <returns>True=方眼上のラインを検出した  False=ラインは検出できなかった</returns>
    ''' <remarks></remarks>
    Public Function SearchPointLineOnGrid(ByRef searchPoint As SdoPoint, ByRef linePoint1 As SdoPoint, ByRef linePoint2 As SdoPoint, ByRef foundPoint As SdoPoint) As Boolean

        ' Unlike SearchRightAngleLineOnGrid, this finds where the given line crosses the nearest
        ' grid line, and it reports no snap type.
        Dim ret As Boolean = False

        foundPoint = searchPoint

        ' With the grid hidden, foundPoint stays equal to searchPoint and the result is False.
        If _gridVisible = True Then

            Dim VFound As Boolean = False
            Dim HFound As Boolean = False

            '検索半径
            Dim searchRadiusX As Double = ScreenGraphics.GetWorldWidth(8)
            ' The tolerance is 8 screen pixels in world units, the same as the right-angle search.
            Dim searchRadiusY As Double = ScreenGraphics.GetWorldHeight(8)

            ' Grid origin is the first starting-point shape's center, or (0,0) if the page has
            ' none.
            Dim startPoint As New SdoPoint(0, 0)

            If _shapes.StartingPointShapeKeys.Count <> 0 Then
                startPoint = _shapes(_shapes.StartingPointShapeKeys(0)).Center
            End If

            '水平線を求める
            Dim hor As Double

            If _gridHorizonInterval <> 0 Then

                ' Nearest horizontal grid line to searchPoint.Y, using the same floor-and-adjust
                ' rounding as SearchRightAngleLineOnGrid.
                hor = startPoint.Y - (_gridHorizonInterval * Int((startPoint.Y - searchPoint.Y) / _gridHorizonInterval))

                If Math.Abs(searchPoint.Y - hor) > (_gridHorizonInterval / 2) Then
                    hor = hor + (Math.Sign(searchPoint.Y - hor) * _gridHorizonInterval)
                End If

                'スナップ条件に合っているかを調べる
                If SdoPoint.IdenticalPointValue(linePoint1.Y, hor) = False OrElse _
                   SdoPoint.IdenticalPointValue(linePoint2.Y, hor) = False Then

                    ' This runs unless both line endpoints already lie on this grid line, in which
                    ' case no single crossing exists. The grid line is cut down to a short segment
                    ' reaching searchRadiusX each side of the cursor.
                    Dim gridStartPoint As New SdoPoint(searchPoint.X - searchRadiusX, hor)
                    Dim gridEndPoint As New SdoPoint(searchPoint.X + searchRadiusX, hor)
                    Dim result As New SdoPoint

                    ' The crossing is accepted only if it also lies within the vertical tolerance
                    ' of the cursor. Only Y is taken from it; X stays at searchPoint.X.
                    If SdoTools.GetLineIntersectPoint(linePoint1, linePoint2, gridStartPoint, gridEndPoint, result) = True Then

                        If result.Y >= (searchPoint.Y - searchRadiusY) AndAlso result.Y <= (searchPoint.Y + searchRadiusY) Then
                            foundPoint.Y = result.Y
                            HFound = True
                        End If

                    End If
                End If
            End If

            '垂直線を求める
            Dim ver As Double

            If _gridVerticalInterval <> 0 Then

                ' Nearest vertical grid line to searchPoint.X, rounded as above.
                ver = startPoint.X + (_gridVerticalInterval * Int((searchPoint.X - startPoint.X) / _gridVerticalInterval))

                If Math.Abs(searchPoint.X - ver) > (_gridVerticalInterval / 2) Then
                    ver = ver + (Math.Sign(searchPoint.X - ver) * _gridVerticalInterval)
                End If

                'スナップ条件に合っているかを調べる
                If SdoPoint.IdenticalPointValue(linePoint1.X, ver) = False OrElse _
                   SdoPoint.IdenticalPointValue(linePoint2.X, ver) = False Then

                    ' The vertical grid line is cut down to a segment reaching searchRadiusY above
                    ' and below the cursor, skipped when the given line already runs along it.
                    Dim gridStartPoint As New SdoPoint(ver, searchPoint.Y - searchRadiusY)
                    Dim gridEndPoint As New SdoPoint(ver, searchPoint.Y + searchRadiusY)
                    Dim result As New SdoPoint

                    If SdoTools.GetLineIntersectPoint(linePoint1, linePoint2, gridStartPoint, gridEndPoint, result) = True Then

                        ' Only X is taken from an accepted vertical crossing.
                        If result.X >= (searchPoint.X - searchRadiusX) AndAlso result.X <= (searchPoint.X + searchRadiusX) Then
                            foundPoint.X = result.X
                            VFound = True
                        End If
                    End If
                End If
            End If

            ' True when either axis found a crossing. Both can adjust foundPoint in one call.
            If VFound = True OrElse HFound = True Then
                ret = True
            End If
        End If

        Return ret

    End Function

    ''' <summary>
    ''' マウスボタンアップ時の「選択」処理 (MouseUpメソッドから呼ばれる）
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub ActionMouseUpSelection(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' mainPoint is the drag offset. With no handle grabbed it is measured from the mouse-down
        ' location; otherwise from the grabbed handle's point. Example: down at (10,10), last move
        ' at (15,12) gives (5,2).
        Dim mainPoint As New SdoPoint(0, 0)

        If _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.None Then
            mainPoint.X = _actionMouseMoveLocation.X - _mouseDownLocation.X
            mainPoint.Y = _actionMouseMoveLocation.Y - _mouseDownLocation.Y
        Else
            mainPoint.X = _actionMouseMoveLocation.X - _mouseDownShapeEditHandle.Point.X
            mainPoint.Y = _actionMouseMoveLocation.Y - _mouseDownShapeEditHandle.Point.Y
        End If

        '直前にマウスの移動を伴うマウスダウンイベントが発生している場合
        If _actionSelectionMouseMoved = True Then

            '移動量に変化があった場合
            If SdoPoint.IdenticalPointValue(mainPoint.X, 0) = False OrElse SdoPoint.IdenticalPointValue(mainPoint.Y, 0) = False Then

                ' No handle, or the move handle, means the shapes are translated. Any other handle
                ' reshapes only the shape under the mouse.
                If _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.None OrElse _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.移動 Then

                    ' The starting-point center is saved before moving, so a move of the
                    ' starting-point shape can be detected afterwards.
                    Dim startPin As New SdoPoint()

                    If _shapes.StartingPointShapeKeys.Count <> 0 Then
                        startPin = _shapes(_shapes.StartingPointShapeKeys(0)).Center
                    End If

                    ' The buffer is created but not added yet. It reaches the undo history only if
                    ' no handler cancels.
                    Dim ubItem As SdoUndoBuffer = _undoBuffers.Create
                    Dim ubShapes As New SdoShapeCollection()

                    ' With two or more top-level shapes selected, every selected shape that
                    ' CanMove allows is moved. Otherwise only the shape under the mouse is moved.
                    If _selection.IsParentShapeTwoOrMore = True Then
                        For Each shape As SdoShape In _selection
                            If _selection.CanMove(shape) = True Then
                                ubShapes.Add(shape)
                            End If
                        Next
                    Else
                        ubShapes.Add(_mouseDownShape)
                    End If

                    For Each shape As SdoShape In ubShapes
                        ' State is recorded before MoveOffset, because the cancel branch rebuilds
                        ' shapes from this recorded data.
                        ubItem.AddShape(SdoUndoActionTypes.Edit, shape.Key, True)
                        shape.MoveOffset(mainPoint.X, mainPoint.Y)
                        shape.Refresh()
                    Next

                    If ubShapes.Count > 0 Then

                        Dim args = New SdoOffsetCancelShapesEventArgs(ShapeEventActionTypes.Edit, ubItem, mainPoint, ubShapes, _activeActionArgument)

                        ' Handlers see the offset and the moved shapes and may set Cancel.
                        RaiseEvent ShapeMoving(Me, args)

                        If args.Cancel = False Then

                            _undoBuffers.Add(ubItem)

                            ' If the starting-point shape moved with the selection,
                            ' MoveStartingPoint is called with the page key and the new center.
                            If _shapes.StartingPointShapeKeys.Count <> 0 Then
                                Dim rPin As SdoPoint = _shapes(_shapes.StartingPointShapeKeys(0)).Center
                                If startPin.Identical(rPin) = False Then
                                    MoveStartingPoint(_key, rPin)
                                End If
                            End If

                            RaiseEvent ShapeMoved(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Edit, ubItem, ubShapes, _activeActionArgument))

                        Else

                            ' Cancel path: each recorded shape is deserialized and imported back
                            ' into the live shape, restoring its pre-drag state.
                            For Each usItem As SdoUndoBufferItem In ubItem
                                Dim rShape As SdoShape = SdoShape.Deserialize(usItem.ShapeSerializeDatas)
                                _shapes.Item(rShape.Key).Import(rShape, True)
                                _shapes.Item(rShape.Key).Refresh()
                            Next

                        End If

                        Draw()
                    End If

                Else

                    ' Handle edit: the same record, apply, event and restore sequence, applied to
                    ' the single shape through MoveHandleOffset.
                    Dim ubShape As SdoShape = _mouseDownShape
                    Dim startPin As New SdoPoint()

                    If _shapes.StartingPointShapeKeys.Count <> 0 Then
                        startPin = _shapes(_shapes.StartingPointShapeKeys(0)).Center
                    End If

                    Dim ubItem As SdoUndoBuffer = _undoBuffers.Create
                    ' Recorded before MoveHandleOffset so that cancelling can restore the original
                    ' geometry.
                    ubItem.AddShape(SdoUndoActionTypes.Edit, ubShape.Key, True)

                    'デフォルトの図形変更処理をおこなう
                    ubShape.MoveHandleOffset(_mouseDownShapeEditHandle, mainPoint.X, mainPoint.Y)
                    ubShape.Refresh()

                    'ここからユーザーイベント処理
                    Dim args = New SdoOffsetCancelShapesEventArgs(ShapeEventActionTypes.Edit, ubItem, mainPoint, ubShape, _activeActionArgument)

                    RaiseEvent ShapeMoving(Me, args)

                    If args.Cancel = False Then

                        _undoBuffers.Add(ubItem)

                        If _shapes.StartingPointShapeKeys.Count <> 0 Then
                            Dim rPin As SdoPoint = _shapes(_shapes.StartingPointShapeKeys(0)).Center
                            If startPin.Identical(rPin) = False Then
                                MoveStartingPoint(_key, rPin)
                            End If
                        End If

                        RaiseEvent ShapeMoved(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Edit, ubItem, ubShape, _activeActionArgument))
                    Else
                        For Each usItem As SdoUndoBufferItem In ubItem
                            Dim rShape As SdoShape = SdoShape.Deserialize(usItem.ShapeSerializeDatas)
                            _shapes.Item(rShape.Key).Import(rShape, True)
                            _shapes.Item(rShape.Key).Refresh()
                        Next
                    End If

                    Draw()
                End If
            End If

            ' The cursor is reset after any drag, even one that ended where it started.
            If _windowPictureBox.Cursor IsNot SdoConstants.DefaultCursor Then
                _windowPictureBox.Cursor = SdoConstants.DefaultCursor
            End If

        End If

        ' Runs on every selection mouse-up, moved or not, releasing the line base point lock on
        ' selected text shapes.
        For Each shape As SdoShape In _selection
            If shape.ShapeType = SdoShapeTypes.テキスト Then
                DirectCast(shape, SdoTextShape).TextDrawerLineBasePointMoveLock = False
            End If
        Next

    End Sub

    ''' <summary>
    ''' マウスボタンアップ時の「地点」処理 (MouseUpメソッドから呼ばれる）
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub ActionMouseUpFunctionPoint(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Needs a shape hit at mouse-down and a valid function-point index. The point jumps to the
        ' last move location, and no undo entry is recorded.
        If _mouseDownShape Is Nothing = False AndAlso _mouseDownShapeFunctionPointIndex >= 0 Then

            With _mouseDownShape
                .FunctionPoints.Item(_mouseDownShapeFunctionPointIndex).Location = _actionMouseMoveLocation
                .Refresh()
            End With

            Draw()

        End If

    End Sub

    ''' <summary>
    ''' マウスボタンアップ時の「貼り付け」処理 (MouseUpメソッドから呼ばれる）
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub ActionMouseUpPaste(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' Pasting happens only when mouse-down did not land on a shape.
        If _mouseDownShape Is Nothing = True Then

            '貼り付け数ループ
            If _activeActionShapes.Count > 0 Then

                Dim addLayers As New System.Collections.Generic.List(Of SdoLayer)
                Dim addShapes As New SdoShapeCollection

                '貼り付けする数
                For x As Integer = 0 To _pasteShapesCountX - 1
                    For y As Integer = 0 To _pasteShapesCountY - 1

                        'ペーストバッファーの図形をすべてループ
                        For Each shape As SdoShape In _activeActionShapes

                            ' 親形状のないもの（なお、グループ配下の形状も処理する）
                            If shape.ParentShapeKey = SdoShapeKeys.None Then

                                Dim isAdd As Boolean = True

                                ' A page keeps at most one starting point. If it already has
                                ' exactly one, a pasted shape that is, or contains, a starting
                                ' point is skipped.
                                If shape.ShapeType = SdoShapeTypes.図面基準点 AndAlso _shapes.StartingPointShapeKeys.Count = 1 Then
                                    isAdd = False
                                Else

                                    '配下にも図面基準点があるもの。すでにあるものと同じものは追加できない
                                    Dim childShapes As SdoShapeCollection = shape.GetAllChildShapes
                                    For i As Integer = 0 To childShapes.Count - 1
                                        If childShapes(i).ShapeType = SdoShapeTypes.図面基準点 AndAlso _shapes.StartingPointShapeKeys.Count = 1 Then
                                            isAdd = False
                                            Exit For
                                        End If
                                    Next

                                End If


                                If isAdd Then

                                    Dim shapesAddLayers As List(Of SdoLayer) = Nothing
                                    ' AddShape adds the shape (with any children) and returns the
                                    ' added shapes. Any layers it created come back through
                                    ' shapesAddLayers. Item(0) is the one placed.
                                    Dim shapesAdded As SdoShapeCollection = _shapes.AddShape(shape, Nothing, shapesAddLayers)
                                    Dim s As SdoShape = shapesAdded.Item(0)
                                    ' Moves the pin onto the mouse-down point, plus the tile step.
                                    ' Example: pin X 100, mouse X 300, StepX 40, column x = 2
                                    ' gives an X offset of 200 + 80 = 280.
                                    s.MoveOffset((_actionMouseDownLocation.X - _pasteShapesPin.X) + (_pasteShapesStepX * x), (_actionMouseDownLocation.Y - _pasteShapesPin.Y) + (_pasteShapesStepY * y))
                                    s.Refresh()

                                    'ステップ毎の0、180、360度おきに鏡面反転
                                    'ステップ毎の90、270度おきに上下反転

                                    Dim rr As SdoRectRegion = s.RectRegion
                                    ' Angles in [315,360), [0,45) or [135,225) count as
                                    ' horizontal: odd columns are mirrored left-right about the
                                    ' bounding-box center. Other angles mirror odd rows
                                    ' top-bottom. Example: angle 90 at row 1 is flipped
                                    ' vertically.
                                    Dim angle As Double = s.Angle
                                    If angle >= 360 - 45 OrElse angle < 0 + 45 OrElse (angle >= 180 - 45 AndAlso angle < 180 + 45) Then

                                        If x Mod 2 = 0 Then
                                        Else
                                            s.ReverseHorizon((rr.X1 + rr.X2) / 2, False)
                                            s.Refresh()
                                        End If

                                    Else

                                        If y Mod 2 <> 0 Then
                                            s.ReverseVertical((rr.Y1 + rr.Y2) / 2, False)
                                            s.Refresh()
                                        End If

                                    End If

                                    addLayers.AddRange(shapesAddLayers)
                                    addShapes.AddRange(shapesAdded)

                                End If

                            End If

                        Next

                    Next
                Next

                ' The shapes are already on the page when the event fires. Undo entries are taken
                ' from args.Layers and args.Shapes as the handlers leave them.
                Dim ubItem As SdoUndoBuffer = _undoBuffers.Create
                Dim args = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Paste, ubItem, addLayers, addShapes, _activeActionArgument)

                RaiseEvent ShapeAdding(Me, args)

                If args.Cancel = False Then
                    For Each layer As SdoLayer In args.Layers
                        ubItem.AddLayer(SdoUndoActionTypes.Add, layer.Key)
                    Next
                    For Each shape As SdoShape In args.Shapes
                        ubItem.AddShape(SdoUndoActionTypes.Add, shape.Key, False)
                    Next
                    _undoBuffers.Add(ubItem)
                    RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Paste, ubItem, addShapes, _activeActionArgument))

                Else
                    ' Cancel removes exactly the layers and shapes this paste created.
                    For Each layer As SdoLayer In addLayers
                        _layers.Remove(layer.Key)
                    Next
                    For Each shape As SdoShape In addShapes
                        _shapes.Remove(shape.Key, True)
                    Next
                End If

                Draw()
            End If

        End If

    End Sub

    ''' <summary>
    ''' マウスボタンアップ時の「選択（アクティブ形状なし)」処理 - コンテキストメニュー等による操作の優先（MouseUpメソッドから呼ばれる）
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Sub ActionMouseUpSelectionNonActiveShapes(ByVal e As System.Windows.Forms.MouseEventArgs)

        ' The rubber band runs from mouse-down to the last move location. If nothing new was
        ' selected, the window is cleared and refreshed instead of redrawn.
        If _actionSelectionMouseDownd = True Then

            Dim selectRange As New SdoRectRegion(_mouseDownLocation.X, _mouseDownLocation.Y, _mouseMoveLocation.X, _mouseMoveLocation.Y)

            If SelectRect(selectRange) = 0 Then
                WindowClear()
                WindowRefresh()
            Else
                Draw()
            End If

            'フォーカスイベントを発生する
            OnShapeSelected(New System.EventArgs)

        End If

    End Sub

    ''' <summary>
    ''' すでに解釈されたキー入力をWindowPictureBoxコントロールにキー入力処理として流している
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub _windowPictureBox_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles _windowPictureBox.PreviewKeyDown

        ' Escape backs out one step per press: first to Shape operation mode, then, if already
        ' there, to the 選択 action.
        Select Case e.KeyCode
            Case Keys.Escape

                If _operationMode <> SdoOperationModes.Shape Then

                    Me.OperationMode = SdoOperationModes.Shape

                ElseIf Me.ActionMode <> SdoActionModes.選択 Then

                    Me.ActionMode = SdoActionModes.選択

                End If

            ' Navigation keys change only the floating paste preview: Shape mode, paste action,
            ' and a first active shape whose top-most shape is a group.
            Case Keys.PageUp, Keys.PageDown, Keys.End, Keys.Home, Keys.Left, Keys.Up, Keys.Right, Keys.Down

                '貼り付け時の処理
                If _operationMode = SdoOperationModes.Shape Then
                    If Me.ActionMode = SdoActionModes.貼り付け Then
                        If _activeActionShapes Is Nothing = False AndAlso _activeActionShapes.Count <> 1 Then

                            Dim activeActionShape As SdoShape = _activeActionShapes.First.TopMost

                            If activeActionShape.ShapeType = SdoShapeTypes.グループ Then
                                '複数の形状の場合

                                Select Case e.KeyCode
                                    Case Keys.Home
                                        ' Home steps the pin type forward and End steps it back,
                                        ' wrapping between LeftTop and RightBottom.
                                        If activeActionShape.PinType = SdoShapePinTypes.RightBottom Then
                                            activeActionShape.PinType = SdoShapePinTypes.LeftTop
                                        Else
                                            activeActionShape.PinType += 1
                                        End If
                                    Case Keys.End
                                        If activeActionShape.PinType = SdoShapePinTypes.LeftTop Then
                                            activeActionShape.PinType = SdoShapePinTypes.RightBottom
                                        Else
                                            activeActionShape.PinType -= 1
                                        End If
                                    Case Keys.PageUp

                                        '45度回転
                                        activeActionShape.Angle -= 45

                                    Case Keys.PageDown

                                        '45度回転
                                        activeActionShape.Angle += 45


                                    Case Keys.Left, Keys.Right
                                        ' Left/Right mirror about the pin's X, and Up/Down about
                                        ' its Y, so the pin stays in place.
                                        activeActionShape.ReverseHorizon(activeActionShape.Pin.X, False)
                                    Case Keys.Up, Keys.Down
                                        activeActionShape.ReverseVertical(activeActionShape.Pin.Y, False)
                                End Select

                                activeActionShape.Refresh()

                                ' Only the moving paste preview is redrawn, not the full page.
                                WindowClear()
                                DrawMovingPasteShapes()
                                WindowRefresh()

                            End If

                        End If
                    End If
                End If

        End Select

        ' PreviewKeyDown is raised again to page listeners for every key, including ones handled
        ' above.
        RaiseEvent PreviewKeyDown(Me, e)

    End Sub

    ''' <summary>
    ''' Raised after rubber-band selection, SelectAll, and any deletion that removed selected
    ''' shapes.
    ''' </summary>
    Public Sub OnShapeSelected(ByVal e As System.EventArgs)
        RaiseEvent ShapeSelected(Me, e)
    End Sub

    ''' <summary>
    ''' 元に戻すがあるかを調べる
    ''' </summary>
    ''' <returns>True ＝ あり False ＝ なし</returns>
    ''' <remarks></remarks>
    Public Function CanUndo() As Boolean
        Return _undoBuffers.CanUndo
    End Function

    ''' <summary>
    ''' やり直しがあるかを調べる
    ''' </summary>
    ''' <returns>True ＝ あり False ＝ なし</returns>
    ''' <remarks></remarks>
    Public Function CanRedo() As Boolean
        Return _undoBuffers.CanRado
    End Function

    ''' <summary>
    ''' コピーできるかを調べる
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanCopy() As Boolean
        ' Copy needs at least one selected shape.
        If _selection.Count <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 削除できるかを調べる
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanDelete() As Boolean
        If _selection.Count <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' 貼り付けできるかを調べる
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanPaste() As Boolean
        ' Reads the shared clipboard page on Root, which Copy fills.
        If Root.ClipboardPage.Shapes.Count <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' グループ化できるかを調べる
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanGroup() As Boolean

        ' Depends only on the selection. SetGroup itself still stops when the single top-level
        ' shape is already a group.
        Return _selection.IsParentShapeOneOrMore

    End Function

    ''' <summary>
    ''' ユーザー操作でグループ解除できるかを調べる
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanUnGroup() As Boolean
        ' True if any selected shape is a group. UnGroup still skips nested or group-locked
        ' groups, so it may do nothing.
        Dim ret As Boolean = False
        For Each shape As SdoShape In _selection
            If shape.ShapeType = SdoShapeTypes.グループ Then
                ret = True
                Exit For
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' コピー
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Copy()

        Dim clipboardPage As SdoPage = Root.ClipboardPage

        ' クリップボードPAGEをクリア
        clipboardPage.Shapes.Clear()

        clipboardPage.Layers.Clear()

        For Each shape As SdoShape In _selection

            ' A shape whose top-most shape is not selected is cloned and detached from its parent,
            ' so it pastes on its own. Other shapes are added as they are.
            If shape.ParentAsync AndAlso _selection.Contains(shape.TopMost) = False Then
                Dim cloneShape As SdoShape = shape.Clone
                cloneShape.ParentShapeKey = SdoShapeKeys.None
                clipboardPage.Shapes.AddShape(cloneShape, Nothing, Nothing)
            Else
                clipboardPage.Shapes.AddShape(shape, Nothing, Nothing)
            End If

        Next

        clipboardPage = Nothing

    End Sub

    ''' <summary>
    ''' 貼り付け
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Paste()

        Paste(True, True)

    End Sub

    Public Sub Paste(ByVal extensionOperationX As Boolean, ByVal extensionOperationY As Boolean)

        Dim clipboardShapes As SdoShapes = Root.ClipboardPage.Shapes

        ' Counts top-level clipboard shapes to choose the paste reference point.
        Dim topCount As Integer = 0
        For Each shape As SdoShape In clipboardShapes
            If shape.ParentShapeKey = SdoShapeKeys.None Then topCount += 1
        Next

        Dim point As New SdoPoint()

        ' With one top-level shape its pin is used. With several, the center of their combined
        ' bounds is used. Example: X 0 to 100, Y 20 to 60 gives (50,40).
        If topCount <= 1 Then
            point = clipboardShapes.First.TopMost.Pin
        Else
            Dim rr As SdoRectRegion = clipboardShapes.GetAllRangeRect
            point = New SdoPoint((rr.X2 + rr.X1) / 2, (rr.Y2 + rr.Y1) / 2)
        End If

        ' Nothing is added here. SetPasteAction receives the clipboard shapes, the reference point
        ' and the extension flags.
        SetPasteAction(clipboardShapes, point, extensionOperationX, extensionOperationY)

    End Sub

    ''' <summary>
    ''' 削除
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Delete()

        Dim ubShapes As New SdoShapeCollection

        ' Copied in reverse into a separate collection, so removing from _selection later cannot
        ' upset this list.
        For i As Integer = _selection.Count - 1 To 0 Step -1
            ubShapes.Add(_selection(i))
        Next

        Dim ubItem As SdoUndoBuffer = _undoBuffers.Create
        ' Built with shapes only. Layers appear in args.Layers only if handlers add them.
        Dim args = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Delete, ubItem, ubShapes, Nothing)

        RaiseEvent ShapeDeleting(Me, args)

        If args.Cancel = False Then

            Dim selectionFlag As Boolean = False
            For Each layer As SdoLayer In args.Layers
                ubItem.AddLayer(SdoUndoActionTypes.Delete, layer.Key)
            Next

            For Each shape As SdoShape In args.Shapes

                ' Shapes no longer in the page are skipped. The rest are recorded before removal
                ' so undo can restore them.
                If _shapes.Contains(shape) Then
                    ubItem.AddShape(SdoUndoActionTypes.Delete, shape.Key, True)
                    If _selection.Contains(shape.Key) Then
                        _selection.Remove(shape.Key)
                        selectionFlag = True
                    End If
                    _shapes.Remove(shape.Key, True)
                End If

            Next

            _undoBuffers.Add(ubItem)

            ' ShapeDeleted receives the original list, not any list changed by handlers.
            RaiseEvent ShapeDeleted(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Delete, ubItem, ubShapes, Nothing))

            Draw()

            ' ShapeSelected fires only when the deletion actually removed selected shapes.
            If selectionFlag = True Then
                OnShapeSelected(New System.EventArgs)
            End If

        End If

    End Sub

    ''' <summary>
    ''' グループ化
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SetGroup()

        ' -1 marks "no layer yet". The group goes on the layer of the first top-level selected
        ' shape.
        Dim parentLayerKey As Integer = -1
        Dim groupShapes As New SdoShapeCollection

        For Each shape As SdoShape In _selection
            If shape.ParentShapeKey = SdoShapeKeys.None Then
                If parentLayerKey = -1 Then parentLayerKey = shape.LayerKey
                groupShapes.Add(shape)
            End If
        Next

        ' Regrouping a lone group is pointless. Note that an empty groupShapes still continues.
        If groupShapes.Count = 1 AndAlso groupShapes(0).ShapeType = SdoShapeTypes.グループ Then
            'グループ化出来るものが一個でかつ　グループの場合処理を終了する
            Exit Sub
        End If

        Dim gs As SdoGroupShape = _shapes.AddGroup(Nothing, parentLayerKey)

        If gs Is Nothing = False Then

            ' Add, unlike Create, puts the buffer straight into the history. Grouping raises no
            ' cancelable event.
            Dim ubItem As SdoUndoBuffer = _undoBuffers.Add

            If ubItem Is Nothing = False Then

                ' The order is: new group recorded as Add, members as Edit, then the group again
                ' as Edit, all before SetGroup links them.
                ubItem.AddShape(SdoUndoActionTypes.Add, gs.Key, False)

                For Each s As SdoShape In groupShapes
                    ubItem.AddShape(SdoUndoActionTypes.Edit, s.Key, False)
                Next

                ubItem.AddShape(SdoUndoActionTypes.Edit, gs.Key, False)

                _shapes.SetGroup(gs, groupShapes)

            End If

            ' After grouping, the selection holds only the new group.
            _selection.Clear()

            gs.Select()

        End If

        Draw()

    End Sub

    ''' <summary>
    ''' グループ解除
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UnGroup()

        Dim ubItem As SdoUndoBuffer = Nothing

        ' Walks backwards because groups are removed from _selection inside the loop.
        For i As Integer = _selection.Count - 1 To 0 Step -1

            Dim shape As SdoShape = _selection.Item(i)

            ' Only top-level, unlocked groups are dissolved.
            If shape.ShapeType = SdoShapeTypes.グループ AndAlso shape.ParentShapeKey = SdoShapeKeys.None AndAlso shape.GroupLocked = False Then

                ' A single undo buffer is shared by all groups dissolved in one call. It is
                ' created when the first group is found.
                If ubItem Is Nothing Then ubItem = _undoBuffers.Add

                If ubItem Is Nothing = False Then
                    For Each s As SdoShapeKeys In shape.ChildShapeKeys
                        ubItem.AddShape(SdoUndoActionTypes.Edit, s, False)
                    Next
                    ubItem.AddShape(SdoUndoActionTypes.Edit, shape.Key, False)
                End If

                _selection.Remove(shape)

                ' Children are detached and selected in place of the group.
                For j As Integer = shape.ChildShapeKeys.Count - 1 To 0 Step -1
                    Dim s As SdoShape = _shapes.Item(shape.ChildShapeKeys.Item(j))
                    s.ParentShapeKey = SdoShapeKeys.None
                    s.Select()
                Next

                shape.ChildShapeKeys.Clear()

                ' Recorded as Delete after the Edit entries, so undo can rebuild the group and its
                ' links.
                If ubItem Is Nothing = False Then
                    ubItem.AddShape(SdoUndoActionTypes.Delete, shape.Key, False)
                End If

                _shapes.Remove(shape, True)

            End If

        Next

        Draw()

    End Sub

    ''' <summary>
    ''' 範囲内にある要素を選択する
    ''' </summary>
    ''' <param name="rectRegion">範囲</param>
    ''' <returns>選択された図形の数</returns>
    ''' <remarks></remarks>
    Public Function SelectRect(ByRef rectRegion As SdoRectRegion) As Integer

        ' The return value is the growth of the selection. Example: 3 selected before, 5 after
        ' gives 2.
        Dim startCount As Integer = _selection.Count

        Dim searchRange As SdoRectRegion = rectRegion

        For Each shape As SdoShape In _shapes
            ' Only shapes on enabled layers that SearchOfVisible matches against the range are
            ' selected.
            If shape.Layer.Enabled = True AndAlso shape.SearchOfVisible(searchRange) = True Then
                shape.Select()
            End If
        Next

        Return _selection.Count - startCount

    End Function

    ''' <summary>
    ''' すべてを選択する
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SelectAll()

        For Each shape As SdoShape In _shapes
            ' Shapes whose top-most shape is already selected are skipped, as are shapes on layers
            ' that cannot be edited.
            If shape.Layer.CanEdit AndAlso _selection.Contains(shape.TopMost) = False Then
                shape.Select()
            End If
        Next

        Draw()

        OnShapeSelected(New System.EventArgs)

    End Sub

#End Region

End Class
