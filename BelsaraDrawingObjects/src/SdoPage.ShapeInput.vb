' Turns mouse-down clicks into drawing shapes on a page, in two stages chosen by the current
' action mode. ActionMouseDownInputShapeStart builds a provisional shape in _activeActionShapes at
' the click point. Only the drawing-reference-point mode writes to _shapes at that stage.
' ActionMouseDownInputShapeEnd later either advances that shape for another click or commits it.
' Every commit follows one sequence: create an undo buffer, add the shape to _shapes, raise
' ShapeAdding, then either record the resulting layers and shapes in the buffer, push it and raise
' ShapeAdded, or remove the shape again when a handler set Cancel. Both methods read the click
' position from _actionMouseMoveLocation rather than from the MouseEventArgs they receive, so that
' field must hold the intended point before either is called.
Imports System.IO
Imports System.Windows.Forms

Imports Belsara.DrawingObjects.BaseCollections
Imports Belsara.DrawingObjects.PathData.WorkPathScriptExtended


Partial Public Class SdoPage
    Inherits DataCountKeyObjectItemBase(Of SdoPages, SdoPage)

#Region "プロパティー・変数"

#Region "ActionMode"

#End Region

#End Region

#Region "メソッド"

#Region "入力イベント"

    ''' <summary>
    ''' Advances or finishes the input of _activeActionShape according to _actionMode. It returns
    ''' True in only three situations: the 折線 case after its line was accepted, the 円弧 case on its
    ''' second click, and the polyline cases when the ShapeQueryContinueInput handler set Continue.
    ''' Every other path returns False. Apart from the second arc click and a continued polyline,
    ''' each path sets _activeActionShape to Nothing. Most cases end with Draw and ShapeAddOperated,
    ''' which are raised whether or not the add was cancelled.
    ''' </summary>
    Protected Function ActionMouseDownInputShapeEnd(ByVal e As MouseEventArgs) As Boolean

        ' Each mode case below uses its own group of these locals, and no local is shared between
        ' cases.
        Dim CancelShapesArgs As SdoCancelShapesEventArgs
        Dim CancelShape As SdoShape
        Dim CancelUndoBuffer As SdoUndoBuffer
        Dim CancelLayer As SdoLayer
        Dim CancelLine As SdoShape
        Dim NewCancelShapes As SdoShapeCollection
        Dim NewCancelArcArgs2 As SdoCancelShapesEventArgs
        Dim NewCancelArc2 As SdoShape
        Dim NewShapeUndoBuffer2 As SdoUndoBuffer
        Dim LLCornerPoint As SdoPoint
        Dim URCornerPoint As SdoPoint
        Dim TempValue2 As SdoPoint
        Dim SwapPoint As SdoPoint
        Dim NewCancelLayer2 As SdoLayer
        Dim NewCancelArc2b As SdoShape
        Dim NewCancelRectArgs2 As SdoCancelShapesEventArgs
        Dim NewCancelRect2 As SdoShapeCollection
        Dim NewShapeUndoBuffer2b As SdoUndoBuffer
        Dim NewCancelLayer2b As SdoLayer
        Dim NewCancelLine2 As SdoShape
        Dim NewCancelRectLine2 As SdoShape
        Dim NewCancelCircles2 As SdoShapeCollection
        Dim NewCancelCircleArgs2 As SdoCancelShapesEventArgs
        Dim NewCicle2 As SdoShape
        Dim NewShapeUndoBuffer2c As SdoUndoBuffer
        Dim NewCancelLayer2c As SdoLayer
        Dim NewCancelShape2 As SdoShape
        Dim NewCancelShapeQueryContinueInputArgs As SdoShapeQueryContinueInputEventArgs
        Dim NewCancelShapes2 As SdoShapeCollection
        Dim NewCancelShapesArgs2 As SdoCancelShapesEventArgs
        Dim NewCancelShape3 As SdoShape
        Dim NewShapeUndoBuffer2d As SdoUndoBuffer
        Dim NewCancelLayer2d As SdoLayer
        Dim NewCancelShape2d As SdoShape
        Dim NewCancelShapeQueryContinueInputArgs2 As SdoShapeQueryContinueInputEventArgs
        Dim NewCancelShapes3 As SdoShapeCollection
        Dim NewCancelShapesArgs3 As SdoCancelShapesEventArgs
        Dim NewCancelShape4 As SdoShape
        Dim NewShapeUndoBuffer2e As SdoUndoBuffer
        Dim NewCancelLayer2e As SdoLayer
        Dim NewCancelShape2e As SdoShape
        Dim NewCancelShapes4 As SdoShapeCollection
        Dim NewCancelShapesArgs4 As SdoCancelShapesEventArgs
        Dim NewCancelShape5 As SdoShape
        Dim NewShapeUndoBuffer2f As SdoUndoBuffer
        Dim NewCancelLayer2f As SdoLayer
        Dim NewCancelShape2f As SdoShape
        Dim NewCancelShapes5 As SdoShapeCollection
        Dim NewCancelShapesArgs5 As SdoCancelShapesEventArgs
        Dim NewCancelShape6 As SdoShape
        Dim NewShapeUndoBuffer2g As SdoUndoBuffer
        Dim PinPoint As SdoPoint
        Dim NewCancelLayer2g As SdoLayer
        Dim NewCancelShape2g As SdoShape

        '戻り値用
        Dim result As Boolean = True

        ' result starts as True, and the 折線 case leaves it untouched on success, which is why that
        ' case alone returns True after an accepted add.
        Select Case _actionMode

            Case SdoActionModes.折線
                '図形No.1:折線
                CancelUndoBuffer = _undoBuffers.Create

                ' The committed line runs from the first vertex of the provisional line (the start
                ' click) to this click. It is added straight to _shapes, so a cancelled add has to
                ' remove it again below.
                CancelShape = _shapes.AddLine(_activeActionShape.Vertexes.Item(0).X, _
                                              _activeActionShape.Vertexes.Item(0).Y, _
                                              _actionMouseMoveLocation.X, _
                                              _actionMouseMoveLocation.Y, _
                                              -1)
                ' The undo buffer travels to handlers inside the args but is pushed onto
                ' _undoBuffers only after acceptance; on cancel it is simply dropped.
                CancelShapesArgs = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, CancelUndoBuffer, CancelShape, _activeActionArgument)

                ' What gets recorded for undo is the Layers and Shapes collections of the args as
                ' they stand after the handlers return, not just CancelShape.
                RaiseEvent ShapeAdding(Me, CancelShapesArgs)

                If CancelShapesArgs.Cancel = False Then

                    For Each CancelLayer In CancelShapesArgs.Layers
                        ' Layers are recorded before shapes, each as an Add action keyed by its
                        ' Key, and every commit in this file keeps that order.
                        CancelUndoBuffer.AddLayer(SdoUndoActionTypes.Add, CancelLayer.Key)
                    Next

                    For Each CancelLine In CancelShapesArgs.Shapes
                        CancelUndoBuffer.AddShape(SdoUndoActionTypes.Add, CancelLine.Key, False)
                    Next

                    ' Pushing the buffer before raising ShapeAdded means ShapeAdded handlers
                    ' already find the entry on _undoBuffers.
                    _undoBuffers.Add(CancelUndoBuffer)
                    RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input,
                                                                     CancelUndoBuffer,
                                                                     CancelShape,
                                                                     _activeActionArgument))
                Else
                    ' On the cancel path the line is already in _shapes, so it is removed by key
                    ' and the method returns False.
                    _shapes.Remove(CancelShape.Key, True)
                    result = False
                End If

                ' This case reads the provisional line's vertices, so another End call in this
                ' mode needs _activeActionShape set again by a Start call.
                _activeActionShape = Nothing
                Me.Draw()

                RaiseEvent ShapeAddOperated(Me, New EventArgs)

            ' The arc takes three clicks. Start sets the handle to 終点, and the second click fixes
            ' the end point and switches the handle to 中心点. The third click supplies the point
            ' that is passed between start and end to GetCircleData.
            Case SdoActionModes.円弧
                '図形No.2:円弧

                If _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.終点 Then

                    '2回目のマウスダウン

                    With _activeActionShape
                        ' On the second click only the end vertex is fixed and the handle changes,
                        ' so result stays True and nothing is added to _shapes yet.
                        .Vertexes.Item(1) = _actionMouseMoveLocation
                        _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.中心点
                    End With

                Else

                    '3回目のマウスダウン
                    With _activeActionShape
                        ' On the third click, start, end and the clicked point are copied into
                        ' locals for the circle computation.
                        LLCornerPoint = .Vertexes.Item(0)  '始点
                        URCornerPoint = .Vertexes.Item(1)  '終点
                        TempValue2 = _actionMouseMoveLocation  '中心点

                        ' The shape's Center and Radius are handed to GetCircleData as its last
                        ' two arguments, and nothing else in this case sets them before Refresh.
                        SdoTools.GetCircleData(LLCornerPoint, _
                                               TempValue2, _
                                               URCornerPoint, _
                                               .Center, _
                                               .Radius)

                        ' The locals are written back to vertices 0 and 1 after the call, so any
                        ' change GetCircleData makes to them reaches the shape.
                        .Vertexes.Item(0) = LLCornerPoint
                        .Vertexes.Item(1) = URCornerPoint

                        'CCW でチェック
                        If SdoTools.CCW(LLCornerPoint, URCornerPoint, TempValue2) = 1 Then
                            ' When CCW gives 1 for start, end and the clicked point, the two
                            ' endpoints are swapped, so arcs clicked in opposite directions end up
                            ' with the same endpoint order relative to the clicked point.
                            SwapPoint = .Vertexes.Item(0)
                            .Vertexes.Item(0) = .Vertexes.Item(1)
                            .Vertexes.Item(1) = SwapPoint
                        End If

                        ' Refresh follows all geometry changes and runs before AddShape places the
                        ' shape in _shapes.
                        .Refresh()

                    End With

                    NewShapeUndoBuffer2 = _undoBuffers.Create

                    ' AddShape returns a collection whose first item is taken as the committed
                    ' arc. That item, not _activeActionShape, is what gets removed on cancel.
                    NewCancelShapes = _shapes.AddShape(_activeActionShape, Me.ActiveLayer, Nothing)
                    NewCancelArc2 = NewCancelShapes.Item(0)
                    NewCancelArcArgs2 = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, NewShapeUndoBuffer2, NewCancelArc2, _activeActionArgument)

                    RaiseEvent ShapeAdding(Me, NewCancelArcArgs2)
                    If NewCancelArcArgs2.Cancel = False Then

                        For Each NewCancelLayer2 In NewCancelArcArgs2.Layers
                            NewShapeUndoBuffer2.AddLayer(SdoUndoActionTypes.Add, NewCancelLayer2.Key)
                        Next

                        For Each NewCancelArc2b In NewCancelArcArgs2.Shapes
                            NewShapeUndoBuffer2.AddShape(SdoUndoActionTypes.Add, NewCancelArc2b.Key, False)
                        Next

                        _undoBuffers.Add(NewShapeUndoBuffer2)
                        RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input,
                                                                         NewShapeUndoBuffer2,
                                                                         NewCancelArc2,
                                                                         _activeActionArgument))
                    Else
                        _shapes.Remove(NewCancelArc2.Key, True)
                    End If

                    _activeActionShape = Nothing

                    ' Unlike 折線, this case returns False after the third click even when the add
                    ' was accepted.
                    result = False

                    Me.Draw()

                    RaiseEvent ShapeAddOperated(Me, New EventArgs)
                End If

            ' A rectangle in this mode is committed as four separate lines rather than as one
            ' rectangle shape. The provisional rectangle from Start only supplies its Pin corner.
            Case SdoActionModes.長方形の線分

                '図形No.8:長方形の線分

                With _activeActionShape
                    NewShapeUndoBuffer2b = _undoBuffers.Create

                    NewCancelRect2 = New SdoShapeCollection
                    ' The lines run around from Pin to the clicked corner, each ending where the
                    ' next begins. For Pin (0,0) and a click at (10,5) they are (0,0)-(10,0),
                    ' (10,0)-(10,5), (10,5)-(0,5) and (0,5)-(0,0).
                    NewCancelRect2.Add(_shapes.AddLine(.Pin.X,
                                                       .Pin.Y,
                                                       _actionMouseMoveLocation.X,
                                                       .Pin.Y,
                                                       -1))
                    NewCancelRect2.Add(_shapes.AddLine(_actionMouseMoveLocation.X,
                                                       .Pin.Y,
                                                       _actionMouseMoveLocation.X,
                                                       _actionMouseMoveLocation.Y,
                                                       -1))
                    NewCancelRect2.Add(_shapes.AddLine(_actionMouseMoveLocation.X,
                                                       _actionMouseMoveLocation.Y,
                                                       .Pin.X,
                                                       _actionMouseMoveLocation.Y,
                                                       -1))
                    NewCancelRect2.Add(_shapes.AddLine(.Pin.X,
                                                       _actionMouseMoveLocation.Y,
                                                       .Pin.X,
                                                       .Pin.Y,
                                                       -1))

                    ' All four lines go into a single args object with a single undo buffer, so
                    ' they are accepted or cancelled together.
                    NewCancelRectArgs2 = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, NewShapeUndoBuffer2b, NewCancelRect2, _activeActionArgument)

                    '長方形の線分機能を作成

                    RaiseEvent ShapeAdding(Me, NewCancelRectArgs2)
                    If NewCancelRectArgs2.Cancel = False Then

                        For Each NewCancelLayer2b In NewCancelRectArgs2.Layers
                            NewShapeUndoBuffer2b.AddLayer(SdoUndoActionTypes.Add, NewCancelLayer2b.Key)
                        Next

                        For Each NewCancelLine2 In NewCancelRectArgs2.Shapes
                            NewShapeUndoBuffer2b.AddShape(SdoUndoActionTypes.Add, NewCancelLine2.Key, False)
                        Next

                        _undoBuffers.Add(NewShapeUndoBuffer2b)
                        RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input,
                                                                         NewShapeUndoBuffer2b,
                                                                         NewCancelRect2,
                                                                         _activeActionArgument))
                    Else
                        ' On cancel, each line is removed individually because each was added to
                        ' _shapes on its own.
                        For Each NewCancelRectLine2 In NewCancelRect2
                            _shapes.Remove(NewCancelRectLine2.Key, True)
                        Next
                    End If

                End With

                ' The provisional rectangle itself is never added to _shapes in this mode; it is
                ' only released.
                _activeActionShape = Nothing

                result = False

                Me.Draw()

                RaiseEvent ShapeAddOperated(Me, New EventArgs)

            Case SdoActionModes.円

                '図形No.4:円

                With _activeActionShape
                    ' The center was fixed at Start, and the radius is the distance from it to
                    ' this click. For example, center (0,0) and a click at (3,4) give a radius of
                    ' 5.
                    .Radius = SdoTools.GetPointDistance(.Center.X, .Center.Y, _actionMouseMoveLocation.X, _actionMouseMoveLocation.Y)
                    .Refresh()
                End With

                NewShapeUndoBuffer2c = _undoBuffers.Create

                ' The committed circle is the first item AddShape returns, and that item is what
                ' the cancel path removes.
                NewCancelCircles2 = _shapes.AddShape(_activeActionShape, Me.ActiveLayer, Nothing)
                NewCicle2 = NewCancelCircles2.Item(0)
                NewCancelCircleArgs2 = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, NewShapeUndoBuffer2c, NewCicle2, _activeActionArgument)

                RaiseEvent ShapeAdding(Me, NewCancelCircleArgs2)

                If NewCancelCircleArgs2.Cancel = False Then

                    For Each NewCancelLayer2c In NewCancelCircleArgs2.Layers
                        NewShapeUndoBuffer2c.AddLayer(SdoUndoActionTypes.Add, NewCancelLayer2c.Key)
                    Next

                    For Each NewCancelShape2 In NewCancelCircleArgs2.Shapes
                        NewShapeUndoBuffer2c.AddShape(SdoUndoActionTypes.Add, NewCancelShape2.Key, False)
                    Next

                    _undoBuffers.Add(NewShapeUndoBuffer2c)
                    RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input,
                                                                     NewShapeUndoBuffer2c,
                                                                     NewCicle2,
                                                                     _activeActionArgument))
                Else
                    _shapes.Remove(NewCicle2.Key, True)
                End If

                _activeActionShape = Nothing
                result = False
                Me.Draw()

                RaiseEvent ShapeAddOperated(Me, New EventArgs)

            ' ポリライン and スプライン share this path. Each click appends the click point as a new vertex,
            ' and the shape stays provisional until input stops.
            Case SdoActionModes.ポリライン, SdoActionModes.スプライン

                '図形No.3:ポリライン

                With _activeActionShape
                    '編集点 終点
                    .Vertexes.Add(_actionMouseMoveLocation.X, _actionMouseMoveLocation.Y)

                    .Refresh()
                End With

                ' When _actionMouseMovedShapeFunctionPointStatus is True, input ends at once
                ' without asking. Otherwise the handler's Continue value becomes the return value.
                If _actionMouseMovedShapeFunctionPointStatus = True Then
                    'シェイプ機能点が選択されている状態ならば連続入力確認メッセージを表示しない
                    result = False
                Else
                    '軌跡作成を継続するか問い合わせる（一度連続入力確認メッセージを表示した）
                    NewCancelShapeQueryContinueInputArgs = New SdoShapeQueryContinueInputEventArgs(_actionMouseMoveLocation)

                    RaiseEvent ShapeQueryContinueInput(Me, NewCancelShapeQueryContinueInputArgs)
                    result = NewCancelShapeQueryContinueInputArgs.Continue
                End If

                ' Only a False result commits. With True, _activeActionShape keeps its vertices
                ' and the next click appends another.
                If result = False Then
                    NewShapeUndoBuffer2d = _undoBuffers.Create()

                    ' The committed shape includes the vertex appended by this click.
                    NewCancelShapes2 = _shapes.AddShape(_activeActionShape, Me.ActiveLayer, Nothing)
                    NewCancelShape3 = NewCancelShapes2.Item(0)
                    NewCancelShapesArgs2 = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, NewShapeUndoBuffer2d, NewCancelShape3, _activeActionArgument)

                    RaiseEvent ShapeAdding(Me, NewCancelShapesArgs2)
                    If NewCancelShapesArgs2.Cancel = False Then

                        For Each NewCancelLayer2d In NewCancelShapesArgs2.Layers
                            NewShapeUndoBuffer2d.AddLayer(SdoUndoActionTypes.Add, NewCancelLayer2d.Key)
                        Next

                        For Each NewCancelShape2d In NewCancelShapesArgs2.Shapes
                            NewShapeUndoBuffer2d.AddShape(SdoUndoActionTypes.Add, NewCancelShape2d.Key, False)
                        Next

                        _undoBuffers.Add(NewShapeUndoBuffer2d)
                        RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input,
                                                                         NewShapeUndoBuffer2d,
                                                                         NewCancelShape3,
                                                                         _activeActionArgument))
                    Else
                        _shapes.Remove(NewCancelShape3.Key, True)
                    End If

                    _activeActionShape = Nothing
                End If

                Me.Draw()

                RaiseEvent ShapeAddOperated(Me, New EventArgs)

            ' The right-angle polyline merges a click that extends the last straight segment,
            ' instead of adding a collinear vertex.
            Case SdoActionModes.直角ポリライン

                '図形No.14:直角ポリライン

                With _activeActionShape
                    '編集点 終点

                    If .Vertexes.Count <= 1 Then
                        ' With only the start vertex there is no segment to extend yet, so the
                        ' click is always appended.
                        .Vertexes.Add(_actionMouseMoveLocation.X, _actionMouseMoveLocation.Y)
                    Else
                        ' Take vertices (0,0),(5,0) and a click at (8,0): the last two Y values
                        ' match and the click's Y matches the last vertex, so (5,0) is replaced
                        ' and the shape becomes (0,0),(8,0). A click at (5,4) passes neither test
                        ' and is appended. Equality goes through IdenticalPointValue, not =.
                        If SdoPoint.IdenticalPointValue(.Vertexes.Item(.Vertexes.Count - 1).Y, .Vertexes.Item(.Vertexes.Count - 2).Y) AndAlso _
                            SdoPoint.IdenticalPointValue(_actionMouseMoveLocation.Y, .Vertexes.Item(.Vertexes.Count - 1).Y) Then
                            .Vertexes.Item(.Vertexes.Count - 1) = _actionMouseMoveLocation
                        ElseIf SdoPoint.IdenticalPointValue(.Vertexes.Item(.Vertexes.Count - 1).X, .Vertexes.Item(.Vertexes.Count - 2).X) AndAlso _
                           SdoPoint.IdenticalPointValue(_actionMouseMoveLocation.X, .Vertexes.Item(.Vertexes.Count - 1).X) Then
                            .Vertexes.Item(.Vertexes.Count - 1) = _actionMouseMoveLocation
                        Else
                            ' A click that turns a corner, or follows a segment that is neither
                            ' horizontal nor vertical, always adds a new vertex.
                            .Vertexes.Add(_actionMouseMoveLocation.X, _actionMouseMoveLocation.Y)
                        End If
                    End If

                    .Refresh()
                End With

                If _actionMouseMovedShapeFunctionPointStatus = True Then
                    'シェイプ機能点が選択されている状態ならば連続入力確認メッセージを表示しない
                    result = False
                Else
                    '軌跡作成を継続するか問い合わせる（一度連続入力確認メッセージを表示した）
                    NewCancelShapeQueryContinueInputArgs2 = New SdoShapeQueryContinueInputEventArgs(_actionMouseMoveLocation)

                    RaiseEvent ShapeQueryContinueInput(Me, NewCancelShapeQueryContinueInputArgs2)
                    result = NewCancelShapeQueryContinueInputArgs2.Continue
                End If

                ' Committing mirrors the polyline path, and the shape again includes the vertex
                ' handled by this click.
                If result = False Then
                    NewShapeUndoBuffer2e = _undoBuffers.Create()

                    NewCancelShapes3 = _shapes.AddShape(_activeActionShape, Me.ActiveLayer, Nothing)
                    NewCancelShape4 = NewCancelShapes3.Item(0)
                    NewCancelShapesArgs3 = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, NewShapeUndoBuffer2e, NewCancelShape4, _activeActionArgument)

                    RaiseEvent ShapeAdding(Me, NewCancelShapesArgs3)
                    If NewCancelShapesArgs3.Cancel = False Then

                        For Each NewCancelLayer2e In NewCancelShapesArgs3.Layers
                            NewShapeUndoBuffer2e.AddLayer(SdoUndoActionTypes.Add, NewCancelLayer2e.Key)
                        Next

                        For Each NewCancelShape2e In NewCancelShapesArgs3.Shapes
                            NewShapeUndoBuffer2e.AddShape(SdoUndoActionTypes.Add, NewCancelShape2e.Key, False)
                        Next

                        _undoBuffers.Add(NewShapeUndoBuffer2e)
                        RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input,
                                                                         NewShapeUndoBuffer2e,
                                                                         NewCancelShape4,
                                                                         _activeActionArgument))
                    Else
                        _shapes.Remove(NewCancelShape4.Key, True)
                    End If

                    _activeActionShape = Nothing
                End If

                Me.Draw()

                RaiseEvent ShapeAddOperated(Me, New EventArgs)

            ' The reference point committed here takes both its Pin and its Center from the click.
            Case SdoActionModes.図面基準点

                '図形No.16:図面基準点
                With _activeActionShape
                    .Pin = _actionMouseMoveLocation
                    .Center = _actionMouseMoveLocation
                    .Refresh()
                End With

                NewShapeUndoBuffer2f = _undoBuffers.Create()


                NewCancelShapes4 = _shapes.AddShape(_activeActionShape, Me.ActiveLayer, Nothing)
                NewCancelShape5 = NewCancelShapes4.Item(0)
                NewCancelShapesArgs4 = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, NewShapeUndoBuffer2f, NewCancelShape5, _activeActionArgument)

                RaiseEvent ShapeAdding(Me, NewCancelShapesArgs4)
                If NewCancelShapesArgs4.Cancel = False Then

                    For Each NewCancelLayer2f In NewCancelShapesArgs4.Layers
                        NewShapeUndoBuffer2f.AddLayer(SdoUndoActionTypes.Add, NewCancelLayer2f.Key)
                    Next

                    For Each NewCancelShape2f In NewCancelShapesArgs4.Shapes
                        NewShapeUndoBuffer2f.AddShape(SdoUndoActionTypes.Add, NewCancelShape2f.Key, False)
                    Next

                    _undoBuffers.Add(NewShapeUndoBuffer2f)
                    RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input,
                                                                     NewShapeUndoBuffer2f,
                                                                     NewCancelShape5,
                                                                     _activeActionArgument))
                Else
                    _shapes.Remove(NewCancelShape5.Key, True)
                End If

                _activeActionShape = Nothing

                result = False

                Me.Draw()

                RaiseEvent ShapeAddOperated(Me, New EventArgs)

            ' Measurement adds nothing to _shapes or to the undo buffers. It collects lines in
            ' _activeActionShapes and reports them through events.
            Case SdoActionModes.測定

                result = False

                ' The current line's end becomes the click point before the number of collected
                ' lines is checked.
                _activeActionShape.Vertexes.Item(1) = _actionMouseMoveLocation

                ' With a single collected line, the user is asked for the Y direction and no
                ' measurement is made yet.
                If _activeActionShapes.Count = 1 Then
                    'Y方向が指定された

                    RaiseEvent ShowMessage(Me, New SdoShowMessage("Y方向を選択してください"))

                ElseIf _activeActionShapes.Count = 2 Then
                    '演算

                    Me.Draw()

                    ' With two lines, Draw runs first so both measure lines are painted over a
                    ' fresh redraw. The empty message clears the prompt. Measuring then receives
                    ' the start and end of the first line followed by those of the current line.
                    Dim MeasureShape As SdoShape
                    MeasureShape = _activeActionShapes.First()
                    Me.DrawMeasureLine(MeasureShape.Vertexes.Item(0), MeasureShape.Vertexes.Item(1))
                    Me.DrawMeasureLine(_activeActionShape.Vertexes.Item(0), _actionMouseMoveLocation)
                    RaiseEvent ShowMessage(Me, New SdoShowMessage(""))
                    RaiseEvent Measuring(Me, New SdoMeasuringEventArgs(MeasureShape.Vertexes.Item(0),
                                                                       MeasureShape.Vertexes.Item(1),
                                                                       _activeActionShape.Vertexes.Item(0),
                                                                       _activeActionShape.Vertexes.Item(1)))
                End If

                ' Only the current line reference is cleared; the collected lines remain in
                ' _activeActionShapes.
                _activeActionShape = Nothing

            ' The remaining modes, including 長方形 and 楕円, are committed as a box. Width and height
            ' are the absolute distances from Pin to the click, and Pin moves to the smaller
            ' coordinate on each axis.
            Case Else

                With _activeActionShape
                    ' For Pin (10,10) and a click at (4,15), Width is 6, Height is 5 and Pin
                    ' becomes (4,10). Dragging up or left therefore still gives a positive size,
                    ' with Pin as the minimum corner.
                    .Width = Math.Abs(_actionMouseMoveLocation.X - .Pin.X)
                    .Height = Math.Abs(_actionMouseMoveLocation.Y - .Pin.Y)

                    ' Pin is changed through a local copy and then assigned back whole.
                    PinPoint = .Pin
                    If _actionMouseMoveLocation.X < PinPoint.X Then PinPoint.X = _actionMouseMoveLocation.X
                    If _actionMouseMoveLocation.Y < PinPoint.Y Then PinPoint.Y = _actionMouseMoveLocation.Y
                    .Pin = PinPoint

                    .Refresh()
                End With

                NewShapeUndoBuffer2g = _undoBuffers.Create()

                ' As in the other cases, the first item AddShape returns is the shape reported to
                ' handlers and removed on cancel.
                NewCancelShapes5 = _shapes.AddShape(_activeActionShape, Me.ActiveLayer, Nothing)
                NewCancelShape6 = NewCancelShapes5.Item(0)
                NewCancelShapesArgs5 = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, NewShapeUndoBuffer2g, NewCancelShape6, _activeActionArgument)

                RaiseEvent ShapeAdding(Me, NewCancelShapesArgs5)
                If NewCancelShapesArgs5.Cancel = False Then

                    For Each NewCancelLayer2g In NewCancelShapesArgs5.Layers
                        NewShapeUndoBuffer2g.AddLayer(SdoUndoActionTypes.Add, NewCancelLayer2g.Key)
                    Next

                    For Each NewCancelShape2g In NewCancelShapesArgs5.Shapes
                        NewShapeUndoBuffer2g.AddShape(SdoUndoActionTypes.Add, NewCancelShape2g.Key, False)
                    Next

                    _undoBuffers.Add(NewShapeUndoBuffer2g)
                    RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input,
                                                                     NewShapeUndoBuffer2g,
                                                                     NewCancelShape6,
                                                                     _activeActionArgument))
                Else
                    _shapes.Remove(NewCancelShape6.Key, True)
                End If

                _activeActionShape = Nothing

                result = False

                Me.Draw()

                RaiseEvent ShapeAddOperated(Me, New EventArgs)

        End Select

        Return result

    End Function

    ''' <summary>
    ''' マウスタウン位置でシェイプの入力を開始する
    ''' </summary>
    ''' <param name="e"></param>
    Protected Sub ActionMouseDownInputShapeStart(ByVal e As MouseEventArgs)

        Dim NewCancelShapeArgs As SdoCancelShapesEventArgs
        Dim NewCancelPoint As SdoShape
        Dim NewCancelShapeUndoBuffer As SdoUndoBuffer
        Dim NewCancelLayer As SdoLayer
        Dim NewCancelShape As SdoShape

        ' Each case creates a provisional shape collapsed to the click point and stores it as both
        ' _activeActionShape and _mouseDownShape. It also sets
        ' _mouseDownShapeEditHandle.HandleType, which the 円弧 case of ActionMouseDownInputShapeEnd
        ' tests. These shapes go into _activeActionShapes, not _shapes, so nothing is undoable
        ' until End commits.
        Select Case _actionMode

            Case SdoActionModes.折線
                '図形No.1:折線
                _activeActionShape = _activeActionShapes.AddLine(_actionMouseMoveLocation.X,
                                                                 _actionMouseMoveLocation.Y,
                                                                 _actionMouseMoveLocation.X,
                                                                 _actionMouseMoveLocation.Y,
                                                                 -1)
                ' The line's start and end both sit on the click until End moves the end to the
                ' next click.
                _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.終点

                _mouseDownShape = _activeActionShape

            Case SdoActionModes.円弧
                '図形No.2:円弧

                _activeActionShape = _activeActionShapes.AddArc(_actionMouseMoveLocation.X, _actionMouseMoveLocation.Y,
                                                                _actionMouseMoveLocation.X, _actionMouseMoveLocation.Y,
                                                                _actionMouseMoveLocation.X, _actionMouseMoveLocation.Y,
                                                                1.0, -1)
                ' All three arc points start at the click. 終点 is the handle value End tests to
                ' tell the second click from the third.
                _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.終点

                _mouseDownShape = _activeActionShape

            ' Both rectangle modes start the same zero-size rectangle with handle 右下; they differ
            ' only in how End commits them.
            Case SdoActionModes.長方形の線分, SdoActionModes.長方形
                '図形No.8:長方形の線分
                '図形No.9:長方形

                _activeActionShape = _activeActionShapes.AddRectangle(_actionMouseMoveLocation.X,
                                                                      _actionMouseMoveLocation.Y,
                                                                      _actionMouseMoveLocation.X,
                                                                      _actionMouseMoveLocation.Y,
                                                                      -1)
                _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.右下

                _mouseDownShape = _activeActionShape

            Case SdoActionModes.円

                '図形No.4:円

                _activeActionShape = _activeActionShapes.AddCircle(_actionMouseMoveLocation.X,
                                                                   _actionMouseMoveLocation.Y,
                                                                   0, -1)
                ' The circle is centered on the click with radius 0, and End sets the radius from
                ' the next click.
                _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.始点

                _mouseDownShape = _activeActionShape

            Case SdoActionModes.楕円

                '図形No.5:楕円

                _activeActionShape = _activeActionShapes.AddEllipse(_actionMouseMoveLocation.X,
                                                                    _actionMouseMoveLocation.Y,
                                                                    _actionMouseMoveLocation.X,
                                                                    _actionMouseMoveLocation.Y,
                                                                    -1)
                _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.右下

                _mouseDownShape = _activeActionShape

            Case SdoActionModes.ポリライン

                '図形No.3:ポリライン

                _activeActionShape = _activeActionShapes.Add(SdoShapeTypes.ポリライン, SdoShapeKeys.None, -1)
                ' Clearing first leaves exactly one vertex, whatever Add put there, so each later
                ' click adds the next vertex.
                _activeActionShape.Vertexes.Clear()
                _activeActionShape.Vertexes.Add(_actionMouseMoveLocation.X, _actionMouseMoveLocation.Y)
                _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.始点

                _mouseDownShape = _activeActionShape

            Case SdoActionModes.直角ポリライン

                '図形No.14:直角ポリライン

                _activeActionShape = _activeActionShapes.Add(SdoShapeTypes.直角ポリライン, SdoShapeKeys.None, -1)
                ' As with the polyline, the shape starts with exactly one vertex. End's
                ' right-angle logic treats that count as having no segment yet.
                _activeActionShape.Vertexes.Clear()
                _activeActionShape.Vertexes.Add(_actionMouseMoveLocation.X, _actionMouseMoveLocation.Y)
                _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.始点

                _mouseDownShape = _activeActionShape

            Case SdoActionModes.スプライン

                '図形No.10:スプライン

                _activeActionShape = _activeActionShapes.Add(SdoShapeTypes.スプライン, SdoShapeKeys.None, -1)
                ' The spline starts with the single click vertex, and End appends further vertices
                ' through the shared polyline path.
                _activeActionShape.Vertexes.Clear()
                _activeActionShape.Vertexes.Add(_actionMouseMoveLocation.X, _actionMouseMoveLocation.Y)
                _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.始点

                _mouseDownShape = _activeActionShape

            Case SdoActionModes.図面基準点

                '図形No.16:図面基準点

                If Me._shapes.StartingPointShapeKeys.Count = 0 Then

                    NewCancelShapeUndoBuffer = _undoBuffers.Create()

                    ' Unlike the other modes, the point is added to _shapes immediately and goes
                    ' through the full ShapeAdding commit sequence at mouse-down.
                    NewCancelPoint = _shapes.AddStartingPoint(_actionMouseMoveLocation.X, _actionMouseMoveLocation.Y, -1)
                    NewCancelShapeArgs = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, NewCancelShapeUndoBuffer, NewCancelPoint, _activeActionArgument)

                    RaiseEvent ShapeAdding(Me, NewCancelShapeArgs)
                    If NewCancelShapeArgs.Cancel = False Then

                        For Each NewCancelLayer In NewCancelShapeArgs.Layers
                            NewCancelShapeUndoBuffer.AddLayer(SdoUndoActionTypes.Add, NewCancelLayer.Key)
                        Next

                        For Each NewCancelShape In NewCancelShapeArgs.Shapes
                            NewCancelShapeUndoBuffer.AddShape(SdoUndoActionTypes.Add, NewCancelShape.Key, False)
                        Next

                        _undoBuffers.Add(NewCancelShapeUndoBuffer)
                        RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input,
                                                                         NewCancelShapeUndoBuffer,
                                                                         NewCancelPoint,
                                                                         _activeActionArgument))
                    Else
                        _shapes.Remove(NewCancelPoint.Key, True)
                    End If

                    ' MoveStartingPoint and Draw run after either branch, accepted or cancelled,
                    ' using this page's key and the click point.
                    MoveStartingPoint(Me._key, _actionMouseMoveLocation)
                    Me.Draw()

                End If


            Case SdoActionModes.測定
                ' Measurement starts a zero-length line, as 折線 does. End fills in its end point
                ' and counts the lines collected in _activeActionShapes.
                _activeActionShape = _activeActionShapes.AddLine(_actionMouseMoveLocation.X,
                                                                 _actionMouseMoveLocation.Y,
                                                                 _actionMouseMoveLocation.X,
                                                                 _actionMouseMoveLocation.Y,
                                                                 -1)
                _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.終点

                _mouseDownShape = _activeActionShape

        End Select

    End Sub

#End Region

#End Region

End Class
