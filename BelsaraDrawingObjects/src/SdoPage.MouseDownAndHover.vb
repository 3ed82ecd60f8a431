' Handles mouse-down input for the region, text, connect-point, location-point and paste action
' modes of a drawing page, and mouse movement with no button pressed, which sets the cursor and
' draws rubber-band previews. The mouse-down handlers act on _actionMouseMoveLocation, which
' ActionMouseMoveButtonNone replaces with the snapped point found by SearchPoint, so a click lands
' where the last preview was drawn. Adding a shape always follows one sequence: create an undo
' buffer, add the shape, raise the cancelable ShapeAdding, then either record every reported layer
' and shape in the buffer, store it and raise ShapeAdded, or remove the shape again. Each preview
' clears the window, runs the point search, lets ShapePointSearching handlers cancel it, draws the
' snap mark and preview, then refreshes the window.
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Partial Public Class SdoPage
    Inherits Belsara.DrawingObjects.BaseCollections.DataCountKeyObjectItemBase(Of SdoPages, SdoPage)

#Region "作成・削除"

#End Region


#Region "操作処理"

#Region "領域作成 領域作成モード時の操作処理"

    ''' <summary>
    ''' A left click builds a region from the shapes on the layers in ActiveRegionFindLayerKeys
    ''' around the last mouse location, and adds it to the active layer unless an identical region
    ''' already exists. The right button is accepted but does nothing.
    ''' </summary>
    Protected Sub ActionMouseDownCreateRegion(ByVal e As MouseEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim searchLayerKeys() As Integer

            searchLayerKeys = Me.ActiveRegionFindLayerKeys

            Dim v As SdoPoints = Nothing
            Dim iv() As SdoPoints = Nothing
            Dim ivCount As Integer = 0

            ' When CreateRegionVertexes returns False, no region can be formed at this point and
            ' the click is ignored silently, with no message and no redraw.
            If Me._shapes.CreateRegionVertexes(Me._actionMouseMoveLocation.X, Me._actionMouseMoveLocation.Y, searchLayerKeys, v, iv, ivCount) = True Then
                ' GetAgreeRegion compares v, iv and ivCount with existing regions, so clicking
                ' twice in the same enclosed area does not create a duplicate region.
                Dim findRegion As SdoShape = Me._shapes.GetAgreeRegion(v, iv, ivCount)

                If findRegion Is Nothing Then
                    ' The buffer is created before the region exists so that ShapeAdding handlers
                    ' receive it; it only enters the undo history through _undoBuffers.Add below,
                    ' after the add was not canceled.
                    Dim buffer As SdoUndoBuffer = Me._undoBuffers.Create()

                    ' The region is added to the collection before ShapeAdding is raised, so
                    ' handlers see it as a real shape; a cancel has to remove it again.
                    Dim region As SdoShape = Me._shapes.AddRegion(v, iv, ivCount, Me.ActiveLayerKey)
                    Dim args As New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, buffer, region, Me._activeActionArgument)
                    RaiseEvent ShapeAdding(Me, args)
                    Dim layer As SdoLayer
                    Dim shape As SdoShape

                    ' Every layer and shape listed in args after the handlers have run is recorded
                    ' as an Add entry, so handlers that add more items to these lists have them
                    ' undone together with the region.
                    If args.Cancel = False Then
                        For Each layer In args.Layers
                            buffer.AddLayer(SdoUndoActionTypes.Add, layer.Key)
                        Next
                        For Each shape In args.Shapes
                            buffer.AddShape(SdoUndoActionTypes.Add, shape.Key, False)
                        Next
                        Me._undoBuffers.Add(buffer)
                        RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input, buffer, region, Me._activeActionArgument))
                    Else
                        ' On cancel the region is removed again and nothing is written to the undo
                        ' history.
                        Me._shapes.Remove(region.Key, True)
                    End If

                    ' Draw runs whether the add was kept or canceled, so the display matches the
                    ' collection in both cases.
                    Draw()
                Else
                    ' The message tells the user that an identical region already exists at the
                    ' clicked position.
                    Dim m As String = "指定した位置に同一の領域が存在します。"
                    MessageBox.Show(m, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            End If
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
        End If
    End Sub

#End Region

#Region "文字入力 テキスト入力モード時の操作処理"

    ''' <summary>
    ''' A left click on an existing text shape selects only that shape and raises MouseDoubleClick
    ''' so the host can start editing it; a click anywhere else creates a new empty text shape at
    ''' the pointer and runs it through the ShapeAdding and undo sequence.
    ''' </summary>
    Protected Sub ActionMouseDownText(ByVal e As MouseEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The hit test uses a search rectangle built with a tolerance of 5 around the snapped
            ' location.
            Me._mouseDownShape = Me._shapes.HitTest(Me.CreateSearchRect(Me._actionMouseMoveLocation, 5))

            ' A hit on a shape that is not a text shape is handled like a miss, so a new text is
            ' created on top of it.
            If Me._mouseDownShape IsNot Nothing AndAlso Me._mouseDownShape.ShapeType = SdoShapeTypes.テキスト Then

                Me._selection.Clear()
                Me._mouseDownShape.Select()
                Me.Draw()

                ' MouseDoubleClick is raised for a single click here, giving the host the same
                ' hook it uses for editing an existing text.
                RaiseEvent MouseDoubleClick(Me, New SdoMouseEventArgs(e, Me._actionMouseMoveLocation))
            Else
                Dim text As SdoTextShape = Me._shapes.AddText(Me._actionMouseMoveLocation.X, Me._actionMouseMoveLocation.Y, "", -1)
                Me._mouseDownShape = text

                ' A pen width of 0 makes GDI+ draw a one-pixel line whatever the transform, so the
                ' dotted placeholder frame stays thin at every zoom.
                Dim p As New Pen(Color.Black, 0.0F)
                p.DashStyle = Drawing2D.DashStyle.Dot
                ' The frame is drawn straight onto the screen graphics and pushed to the picture
                ' box before ShapeAdding is raised, so it is visible while handlers run.
                Me._screenGraphics.DrawRectangle(p, Me._actionMouseMoveLocation.X, Me._actionMouseMoveLocation.Y, Me._actionMouseMoveLocation.X + text.TextFontHeight * 10, Me._actionMouseMoveLocation.Y + text.TextFontHeight)
                p.Dispose()
                Me._windowPictureBox.Refresh()

                Dim buffer As SdoUndoBuffer = Me._undoBuffers.Create
                Dim args As New SdoCancelShapesEventArgs(ShapeEventActionTypes.Input, buffer, text, Me._activeActionArgument)
                RaiseEvent ShapeAdding(Me, args)

                If args.Cancel = False Then
                    Dim layer As SdoLayer
                    Dim shape As SdoShape

                    For Each layer In args.Layers
                        buffer.AddLayer(SdoUndoActionTypes.Add, layer.Key)
                    Next
                    For Each shape In args.Shapes
                        buffer.AddShape(SdoUndoActionTypes.Add, shape.Key, False)
                    Next

                    Me._undoBuffers.Add(buffer)
                    RaiseEvent ShapeAdded(Me, New SdoShapesEventArgs(ShapeEventActionTypes.Input, buffer, text, Me._activeActionArgument))
                Else
                    ' A canceled text is removed again; the Draw that follows repaints the page
                    ' and so also replaces the placeholder frame.
                    Me._shapes.Remove(text.Key, True)
                End If
                Me.Draw()
                ' ShapeAddOperated is raised whether the add was kept or canceled, so listeners
                ' learn that an add was attempted.
                RaiseEvent ShapeAddOperated(Me, New System.EventArgs())
            End If

            ' _mouseDownShape is cleared in both branches, so no shape stays marked as pressed
            ' after a text-mode click.
            Me._mouseDownShape = Nothing
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
        End If
    End Sub

#End Region

#Region "接続点を選択"

    ''' <summary>
    ''' Edits the connect points of the first selected shape, which _selection(0) requires to exist.
    ''' A left click on an existing connect point within a search rectangle of 10 remembers the
    ''' shape and point index in _mouseDownShape and _mouseDownShapeFunctionPointIndex; a left click
    ''' elsewhere adds a connect point there; a right click on one removes it.
    ''' </summary>
    Protected Sub ActionMouseDownConnectPoint(ByVal e As MouseEventArgs)
        Dim shape As SdoShape = Me._selection(0)
        Dim functionPointIndex As Integer = 0
        ' The search runs before the button is checked because both the left and the right branch
        ' depend on whether a connect point was hit.
        Dim result As Boolean = shape.SearchFunctionPoint(Me._actionMouseMoveLocation, _
        Me.CreateSearchRect(Me._actionMouseMoveLocation, 10), _
        SdoFunctionPointTypes.ConnectPoint, False, functionPointIndex, New SdoPoint(0, 0), 0)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If result = True Then
                Me._mouseDownShape = shape
                Me._mouseDownShapeFunctionPointIndex = functionPointIndex
            Else
                ' _undoBuffers.Add may return Nothing, so the Edit entry is only recorded when a
                ' buffer exists; it is written before the point list changes.
                Dim buffer1 As SdoUndoBuffer = Me._undoBuffers.Add
                If Not buffer1 Is Nothing Then buffer1.AddShape(SdoUndoActionTypes.Edit, shape.Key, True)
                shape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, Me._actionMouseMoveLocation.X, Me._actionMouseMoveLocation.Y, 0, False, "")
                ' Refresh lets the shape rebuild its data after the point change before Draw
                ' repaints the page.
                shape.Refresh()
                Me.Draw()
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then

            If result = True Then
                Dim buffer2 As SdoUndoBuffer = Me._undoBuffers.Add
                If Not buffer2 Is Nothing Then buffer2.AddShape(SdoUndoActionTypes.Edit, shape.Key, True)
                shape.FunctionPoints.Remove(functionPointIndex)
                shape.Refresh()
                Me.Draw()
                ' Setting _actionModeContinue after a removal keeps the current action mode active
                ' after this click.
                Me._actionModeContinue = True
            End If
        End If
    End Sub

#End Region

#Region "所在ポイントを選択"

    ''' <summary>
    ''' Same flow as ActionMouseDownConnectPoint but for location points, with one difference: a
    ''' left click that misses removes the first existing location point before adding the new one,
    ''' so a click moves the location point instead of adding another.
    ''' </summary>
    Protected Sub ActionMouseDownLocationPoint(ByVal e As MouseEventArgs)
        Dim shape As SdoShape = Me._selection(0)
        Dim functionPointIndex As Integer = 0
        Dim result As Boolean = shape.SearchFunctionPoint(Me._actionMouseMoveLocation, _
        Me.CreateSearchRect(Me._actionMouseMoveLocation, 10), _
        SdoFunctionPointTypes.LocationPoint, False, functionPointIndex, New SdoPoint(0, 0), 0)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If result = True Then
                Me._mouseDownShape = shape
                Me._mouseDownShapeFunctionPointIndex = functionPointIndex
            Else
                Dim buffer1 As SdoUndoBuffer = Me._undoBuffers.Add
                If Not buffer1 Is Nothing Then buffer1.AddShape(SdoUndoActionTypes.Edit, shape.Key, True)

                ' FunctionPointFirstIndex returns a negative value when the shape has no location
                ' point yet; the new point is then simply added.
                Dim index As Integer = shape.FunctionPointFirstIndex(SdoFunctionPointTypes.LocationPoint)
                If index >= 0 Then
                    shape.FunctionPoints.Remove(index)
                End If
                shape.FunctionPoints.Add(SdoFunctionPointTypes.LocationPoint, Me._actionMouseMoveLocation.X, Me._actionMouseMoveLocation.Y, 0, False, "")
                shape.Refresh()
                Me.Draw()
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then

            If result = True Then
                Dim buffer2 As SdoUndoBuffer = Me._undoBuffers.Add
                If Not buffer2 Is Nothing Then buffer2.AddShape(SdoUndoActionTypes.Edit, shape.Key, True)
                shape.FunctionPoints.Remove(functionPointIndex)
                shape.Refresh()
                Me.Draw()
                Me._actionModeContinue = True
            End If
        End If
    End Sub

#End Region

#Region "シェイプを貼り付け"

    ''' <summary>
    ''' マウスボタンダウン時の処理です。
    ''' </summary>
    ''' <param name="e">イベントパラメータ</param>
    ''' <remarks></remarks>
    Protected Sub ActionMouseDownPaste(ByVal e As MouseEventArgs)

        '単一選択の処理
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' A left click resets both paste repeat counts to 1; the right button does nothing
            ' here.
            Me._pasteShapesCountX = 1
            Me._pasteShapesCountY = 1
        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
        End If

    End Sub

#End Region

#Region "振動ボタン押下していない時のマウス移動処理"

    ''' <summary>
    ''' With no button pressed, select mode only updates the cursor from the edit handle under the
    ''' pointer, while drawing modes set a cross or region cursor and redraw the rubber-band preview
    ''' for the current mode. Neither path changes the cursor while _handScrolling is True.
    ''' </summary>
    Protected Sub ActionMouseMoveButtonNone(ByVal e As MouseEventArgs)
        Dim g As SdoGraphics = Me._mouseActionDrawArgs.Graphics
        Dim c As Cursor
        Dim mouseDownShapeEditHandle As SdoShapeEditHandle

        '選択
        If Me._actionMode = SdoActionModes.選択 Then
            If Me._handScrolling = False Then
                mouseDownShapeEditHandle = Nothing
                ' SearchEditHandle returns the selected shape whose edit handle lies under the
                ' pointer and fills mouseDownShapeEditHandle; when it returns Nothing the default
                ' cursor set on the next line is kept.
                Dim shape As SdoShape = Me._selection.SearchEditHandle(Me._mouseMoveLocation, mouseDownShapeEditHandle)

                c = SdoConstants.DefaultCursor
                If shape IsNot Nothing Then
                    Select Case mouseDownShapeEditHandle.HandleType
                        ' Only the eight resize handles get a directional cursor; every other
                        ' handle type shows ObjectMovingBeforeCursor.
                        Case SdoShapeEditHandleTypes.左上, SdoShapeEditHandleTypes.上中, SdoShapeEditHandleTypes.右上, SdoShapeEditHandleTypes.左中, SdoShapeEditHandleTypes.右中, SdoShapeEditHandleTypes.左下, SdoShapeEditHandleTypes.下中, SdoShapeEditHandleTypes.右下
                            Dim handleIndex As Integer = 0
                            ' Opposite handles share one of four cursor directions: 0 is NE-SW, 1
                            ' is N-S, 2 is NW-SE and 3 is W-E.
                            Select Case mouseDownShapeEditHandle.HandleType
                                Case SdoShapeEditHandleTypes.左下, SdoShapeEditHandleTypes.右上
                                    handleIndex = 0
                                Case SdoShapeEditHandleTypes.上中, SdoShapeEditHandleTypes.下中
                                    handleIndex = 1
                                Case SdoShapeEditHandleTypes.左上, SdoShapeEditHandleTypes.右下
                                    handleIndex = 2
                                Case SdoShapeEditHandleTypes.左中, SdoShapeEditHandleTypes.右中
                                    handleIndex = 3
                            End Select

                            ' The index is advanced one step per 45 degrees of rotation, in bands
                            ' centred on multiples of 45; for example the top-centre handle (index
                            ' 1) of a shape at 50 degrees gets 1 + 1 = 2, the NW-SE cursor. Angles
                            ' above 337.5 fall through every branch and add nothing, like angles
                            ' near 0.
                            Dim angle As Double = shape.Angle
                            If angle <= 22.5 Then
                                handleIndex = handleIndex + 0
                            ElseIf angle <= 67.5 Then
                                handleIndex = handleIndex + 1
                            ElseIf angle <= 112.5 Then
                                handleIndex = handleIndex + 2
                            ElseIf angle <= 157.5 Then
                                handleIndex = handleIndex + 3
                            ElseIf angle <= 202.5 Then
                                handleIndex = handleIndex + 0
                            ElseIf angle <= 247.5 Then
                                handleIndex = handleIndex + 1
                            ElseIf angle <= 292.5 Then
                                handleIndex = handleIndex + 2
                            ElseIf angle <= 337.5 Then
                                handleIndex = handleIndex + 3
                            End If
                            ' Wraps the index back into 0 to 3; for example 3 + 3 = 6 becomes 2.
                            If handleIndex > 3 Then handleIndex = handleIndex - 4

                            Select Case handleIndex
                                Case 0
                                    c = System.Windows.Forms.Cursors.SizeNESW
                                Case 1
                                    c = System.Windows.Forms.Cursors.SizeNS
                                Case 2
                                    c = System.Windows.Forms.Cursors.SizeNWSE
                                Case 3
                                    c = System.Windows.Forms.Cursors.SizeWE
                            End Select

                        Case Else
                            c = SdoConstants.ObjectMovingBeforeCursor
                    End Select
                End If

                Me._windowPictureBox.Cursor = c
            End If

        Else

            If Me._handScrolling = False Then
                ' The region mode has its own cursor; every other drawing mode uses the cross
                ' cursor.
                If Me._actionMode = SdoActionModes.領域 Then
                    Me._windowPictureBox.Cursor = SdoConstants.CreateRegionCursor
                Else
                    Me._windowPictureBox.Cursor = System.Windows.Forms.Cursors.Cross
                End If
            End If

            'マウス移動処理
            Select Case Me._actionMode
                ' Modes whose preview runs from the mouse-down location to the pointer.
                Case SdoActionModes.折線, SdoActionModes.長方形の線分, SdoActionModes.長方形, SdoActionModes.円, SdoActionModes.楕円, SdoActionModes.円弧, SdoActionModes.測定
                    ' In right-angle mode, once a polyline segment is in progress, the pointer is
                    ' locked to the dominant axis; for example with the button pressed at (0, 0)
                    ' and the pointer at (10, 3), Y becomes 0, giving (10, 0).
                    If Not Me._activeActionShape Is Nothing AndAlso Me._actionMode = SdoActionModes.折線 AndAlso Me.Root.RightAngleActionMode = True Then
                        If Math.Abs(Me._actionMouseMoveLocation.X - Me._actionMouseDownLocation.X) >= Math.Abs(Me._actionMouseMoveLocation.Y - Me._actionMouseDownLocation.Y) Then
                            Me._actionMouseMoveLocation.Y = Me._actionMouseDownLocation.Y
                        Else
                            Me._actionMouseMoveLocation.X = Me._actionMouseDownLocation.X
                        End If
                    End If

                    'ウィンドウクリア
                    Me.WindowClear()

                    'ポイント探査実行
                    Dim searchPointDatas As New SdoSearchPointDatas
                    With searchPointDatas
                        .SearchPrevPoint = Me._actionMouseDownLocation
                        ' The previous point only takes part in the search while a shape is being
                        ' drawn, which is when SearchPoint can relate the new point to it.
                        .SearchPrevPointFlag = Not Me._activeActionShape Is Nothing
                        .SearchPoint = Me._actionMouseMoveLocation
                        .SourceShape = Nothing
                        ' Right-angle snapping is passed to the search only in the 折線 mode,
                        ' matching the axis lock above.
                        .RightAngleActionMode = If(Me._actionMode = SdoActionModes.折線, Me.Root.RightAngleActionMode, False)
                        .NormalPointSearch = True
                        .GridLineSearch = True
                        .FunctionPointSearch = True
                        .RightAngleNearConnectPointSearch = True
                        .FunctionPointType = SdoFunctionPointTypes.ConnectPoint
                        Dim fpds As New SdoSearchFoundPointDatas

                        'ポイント探査イベントを呼ぶ
                        Dim e1 As New SdoPointSearchingEventArgs(e, Me._actionMouseMoveLocation, searchPointDatas, fpds, False)
                        ' The search fills the found data before ShapePointSearching is raised, so
                        ' handlers can inspect or change the result or cancel it.
                        Me.SearchPoint(searchPointDatas, e1.SearchFoundPointDatas)
                        RaiseEvent ShapePointSearching(Me, e1)
                        ' On cancel no snap mark, preview or refresh happens, and
                        ' _actionMouseMoveLocation keeps the unsnapped pointer position.
                        If e1.Cancel = False Then
                            Me.DrawSearchPointSnapMark(searchPointDatas, e1.SearchFoundPointDatas)
                            ' True when the snapped point is an existing function point, that is,
                            ' when the found function point index is not negative.
                            Me._actionMouseMovedShapeFunctionPointStatus = If(e1.SearchFoundPointDatas.FoundFunctionPointIndex < 0, False, True)

                            ' Storing the snapped point here is what makes the next mouse-down use
                            ' it instead of the raw pointer position.
                            Me._actionMouseMoveLocation = e1.SearchFoundPointDatas.FoundPoint

                            ' x and y are the offset from the mouse-down location to the snapped
                            ' point, used for the circle radius and passed to
                            ' DrawEditHandleMoving.
                            Dim x As Double = Me._actionMouseMoveLocation.X - Me._actionMouseDownLocation.X
                            Dim y As Double = Me._actionMouseMoveLocation.Y - Me._actionMouseDownLocation.Y

                            If Me._actionMode = SdoActionModes.測定 Then
                                ' The finished measurement line from the first collected shape is
                                ' drawn when one shape is collected and none is in progress, or
                                ' when two or more are collected.
                                If (Me._activeActionShapes.Count = 1 AndAlso Me._activeActionShape Is Nothing) OrElse Me._activeActionShapes.Count >= 2 Then
                                    Dim shape As SdoShape = Me._activeActionShapes.First
                                    Me.DrawMeasureLine(shape.Vertexes.Item(0), shape.Vertexes.Item(1))
                                End If

                                If Not Me._activeActionShape Is Nothing Then
                                    ' The live measurement line runs from the first vertex of the
                                    ' shape in progress to the snapped pointer.
                                    Me.DrawMeasureLine(Me._activeActionShape.Vertexes.Item(0), Me._actionMouseMoveLocation)
                                End If
                            Else
                                If Not Me._activeActionShape Is Nothing Then
                                    If Me._actionMode = SdoActionModes.円 Then
                                        ' The radius is the distance from the mouse-down point; an
                                        ' offset of (3, 4) gives a radius of 5.
                                        Me._activeActionShape.Radius = Math.Sqrt(x ^ 2 + y ^ 2)
                                    End If
                                    If Me._actionMode = SdoActionModes.円弧 Then
                                        With Me._activeActionShape
                                            Dim p As Pen = Me._mouseActionDrawArgs.DrawPen
                                            ' When the centre handle is active, the preview is the
                                            ' circle through vertexes 0 and 1 and the raw pointer
                                            ' position _mouseMoveLocation; GetCircleData returns
                                            ' its centre in t4 and radius in t5, and nothing is
                                            ' drawn when it returns False.
                                            If Me._mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.中心点 Then
                                                Dim t1 As SdoPoint = .Vertexes.Item(0)
                                                Dim t2 As SdoPoint = .Vertexes.Item(1)
                                                Dim t3 As SdoPoint = Me._mouseMoveLocation
                                                Dim t4 As New SdoPoint
                                                Dim t5 As Double = 0
                                                If SdoTools.GetCircleData(t1, t3, t2, t4, t5) = True Then
                                                    Dim points As SdoPoints = Nothing
                                                    ' The orientation reported by CCW for the three
                                                    ' points decides which end vertex is passed to
                                                    ' CreateArcPoints first.
                                                    If SdoTools.CCW(t1, t2, t3) = 1 Then
                                                        points = SdoTools.CreateArcPoints(t4, t5, t2, t1, .CircleDivMinCount, .CircleDivMaxLineLength)
                                                    Else
                                                        points = SdoTools.CreateArcPoints(t4, t5, t1, t2, .CircleDivMinCount, .CircleDivMaxLineLength)
                                                    End If
                                                    g.DrawLines(p, points)
                                                End If
                                            Else
                                                ' Without the centre handle, only a line from the
                                                ' shape centre to the snapped pointer is previewed.
                                                g.DrawLine(p, .Center.X, .Center.Y, Me._actionMouseMoveLocation.X, Me._actionMouseMoveLocation.Y)
                                            End If
                                        End With
                                    Else
                                        ' All other modes let the shape draw its own preview,
                                        ' moved by the offset x and y from the active edit handle.
                                        Me._activeActionShape.DrawEditHandleMoving(Me._mouseActionDrawArgs, Me._mouseDownShapeEditHandle, x, y)
                                    End If
                                End If
                            End If

                            'ウィンドウリフレッシュ
                            Me.WindowRefresh()
                        End If

                    End With

                Case SdoActionModes.ポリライン, SdoActionModes.直角ポリライン, SdoActionModes.スプライン
                    ' z is True when the global right-angle mode is on or the mode is 直角ポリライン,
                    ' which always works at right angles.
                    Dim z As Boolean = If((Me.Root.RightAngleActionMode = False AndAlso Me._actionMode <> SdoActionModes.直角ポリライン), False, True)

                    ' The axis lock only applies once a shape is in progress and so has a
                    ' mouse-down location to lock to.
                    If Not Me._activeActionShape Is Nothing Then
                        If z = True Then
                            If Math.Abs(Me._actionMouseMoveLocation.X - Me._actionMouseDownLocation.X) >= Math.Abs(Me._actionMouseMoveLocation.Y - Me._actionMouseDownLocation.Y) Then
                                Me._actionMouseMoveLocation.Y = Me._actionMouseDownLocation.Y
                            Else
                                Me._actionMouseMoveLocation.X = Me._actionMouseDownLocation.X
                            End If
                        End If
                    End If

                    'ウィンドウクリア
                    Me.WindowClear()

                    'ポイント探査実行
                    Dim searchPointDatas As New SdoSearchPointDatas
                    With searchPointDatas
                        .SearchPrevPoint = Me._actionMouseDownLocation
                        .SearchPrevPointFlag = Not Me._activeActionShape Is Nothing
                        .SearchPoint = Me._actionMouseMoveLocation
                        .SourceShape = Nothing
                        .RightAngleActionMode = z
                        .NormalPointSearch = True
                        .GridLineSearch = True
                        .FunctionPointSearch = True
                        .RightAngleNearConnectPointSearch = True
                        .FunctionPointType = SdoFunctionPointTypes.ConnectPoint
                        Dim fpds As New SdoSearchFoundPointDatas

                        'ポイント探査イベントを呼ぶ
                        Dim e1 As New SdoPointSearchingEventArgs(e, Me._actionMouseMoveLocation, searchPointDatas, fpds, False)
                        Me.SearchPoint(searchPointDatas, e1.SearchFoundPointDatas)
                        RaiseEvent ShapePointSearching(Me, e1)
                        If e1.Cancel = False Then
                            Me.DrawSearchPointSnapMark(searchPointDatas, e1.SearchFoundPointDatas)
                            Me._actionMouseMovedShapeFunctionPointStatus = If(e1.SearchFoundPointDatas.FoundFunctionPointIndex < 0, False, True)

                            Me._actionMouseMoveLocation = e1.SearchFoundPointDatas.FoundPoint

                            Dim x As Double = Me._actionMouseMoveLocation.X - Me._actionMouseDownLocation.X
                            Dim y As Double = Me._actionMouseMoveLocation.Y - Me._actionMouseDownLocation.Y

                            If Not Me._activeActionShape Is Nothing Then
                                Dim p As Pen = Me._mouseActionDrawArgs.DrawPen

                                If Me._actionMode = SdoActionModes.ポリライン OrElse Me._actionMode = SdoActionModes.直角ポリライン Then
                                    ' The preview draws every committed segment, then a
                                    ' rubber-band segment from the last vertex to the pointer.
                                    With Me._activeActionShape.Vertexes
                                        Dim index As Integer
                                        For index = 0 To .Count - 2
                                            g.DrawLine(p, .Item(index), .Item(index + 1))
                                        Next

                                        g.DrawLine(p, .Item(.Count - 1), Me._actionMouseMoveLocation)
                                    End With
                                Else
                                    With Me._activeActionShape
                                        Dim vertexesCount As Integer = .Vertexes.Count

                                        ' With a single vertex the spline preview is a straight
                                        ' line to the pointer.
                                        If vertexesCount > 1 Then
                                            ' No preview is drawn while the pointer sits exactly
                                            ' on the last vertex.
                                            If .Vertexes.Item(vertexesCount - 1).Identical(Me._actionMouseMoveLocation) = False Then

                                                Dim index As Integer
                                                ' Draws the stored WorkDatas points as a polyline
                                                ' but stops short of the last 100 of them; with 101
                                                ' or fewer points the loop draws nothing.
                                                For index = 1 To .WorkDatas.Count - 101
                                                    g.DrawLine(p, .WorkDatas.Item(index - 1), .WorkDatas.Item(index))
                                                Next

                                                ' Builds the control points for the curve tail:
                                                ' index 0 is a lead-in point, then the last two or
                                                ' three vertexes, then the pointer, then the pointer
                                                ' again. Five elements give two curve pieces; the
                                                ' six-element ReDim, used from three vertexes on,
                                                ' gives three.
                                                Dim vertexes(4) As SdoPoint
                                                Dim vertexesIndex As Integer = 1

                                                If vertexesCount > 2 Then
                                                    ReDim vertexes(5)
                                                    ' With two vertexes the array is v0, v0, v1,
                                                    ' pointer, pointer; with three it is v0, v0, v1, v2,
                                                    ' pointer, pointer.
                                                    vertexes(vertexesIndex) = .Vertexes.Item(vertexesCount - 3)
                                                    vertexesIndex = vertexesIndex + 1
                                                End If

                                                vertexes(vertexesIndex) = .Vertexes.Item(vertexesCount - 2)
                                                vertexes(vertexesIndex + 1) = .Vertexes.Item(vertexesCount - 1)
                                                vertexes(vertexesIndex + 2).X = Me._actionMouseMoveLocation.X
                                                vertexes(vertexesIndex + 2).Y = Me._actionMouseMoveLocation.Y

                                                ' From four vertexes on, the vertex before the tail
                                                ' becomes the lead-in point; otherwise the first
                                                ' tail point is repeated so the first curve piece
                                                ' has a start neighbour.
                                                If vertexesCount > 3 Then
                                                    vertexes(0) = .Vertexes.Item(vertexesCount - 4)
                                                Else
                                                    vertexes(0) = vertexes(1)
                                                End If
                                                ' Repeating the pointer as the last control point
                                                ' gives the final piece an end neighbour.
                                                vertexes(vertexesIndex + 3) = vertexes(vertexesIndex + 2)

                                                Dim i As Integer
                                                For i = 1 To vertexes.Length - 3
                                                    ' Each window of four consecutive control points is
                                                    ' converted by GetBezierCvt into the Bézier data bc
                                                    ' for one curve piece.
                                                    Dim bc As SdoPoint4 = SdoTools.GetBezierCvt(vertexes(i - 1), vertexes(i), vertexes(i + 1), vertexes(i + 2))
                                                    Dim pt1 As New SdoPoint(bc.X1, bc.Y1)

                                                    ' Each piece is drawn as 25 straight steps at t = k
                                                    ' / 25 for k from 1 to 25, starting from the point
                                                    ' X1, Y1 of bc; vertexesIndex is reused as the step
                                                    ' counter.
                                                    For vertexesIndex = 1 To Int(25)
                                                        Dim pt2 As SdoPoint = SdoTools.GetBezierData(bc, vertexesIndex / 25)
                                                        g.DrawLine(p, pt1, pt2)
                                                        pt1 = pt2
                                                    Next
                                                Next
                                            End If
                                        Else
                                            g.DrawLine(p, .Vertexes.Item(0).X, .Vertexes.Item(0).Y, Me._actionMouseMoveLocation.X, Me._actionMouseMoveLocation.Y)
                                        End If
                                    End With
                                End If
                            End If

                            'ウィンドウリフレッシュ
                            Me.WindowRefresh()
                        End If
                    End With

                ' The drawing reference point mode only shows the snap mark: there is no previous
                ' point, no right-angle snapping and no shape preview.
                Case SdoActionModes.図面基準点

                    'ウィンドウクリア
                    Me.WindowClear()

                    'ポイント探査実行
                    Dim searchPointDatas As New SdoSearchPointDatas
                    With searchPointDatas
                        .SearchPrevPoint = Me._actionMouseDownLocation
                        .SearchPrevPointFlag = False
                        .SearchPoint = Me._actionMouseMoveLocation
                        .SourceShape = Nothing
                        .RightAngleActionMode = False
                        .NormalPointSearch = True
                        .GridLineSearch = True
                        .FunctionPointSearch = True
                        .RightAngleNearConnectPointSearch = True
                        .FunctionPointType = SdoFunctionPointTypes.ConnectPoint
                        Dim fpds As New SdoSearchFoundPointDatas

                        'ポイント探査イベントを呼ぶ
                        Dim e1 As New SdoPointSearchingEventArgs(e, Me._actionMouseMoveLocation, searchPointDatas, fpds, False)
                        Me.SearchPoint(searchPointDatas, e1.SearchFoundPointDatas)
                        RaiseEvent ShapePointSearching(Me, e1)
                        If e1.Cancel = False Then
                            Me.DrawSearchPointSnapMark(searchPointDatas, e1.SearchFoundPointDatas)

                            Me._actionMouseMoveLocation = e1.SearchFoundPointDatas.FoundPoint

                            'ウィンドウリフレッシュ
                            Me.WindowRefresh()
                        End If
                    End With

                Case SdoActionModes.接続ポイント, SdoActionModes.所在ポイント
                    ' Snapping is only shown while _selection.IsParentShapeOne is True, the
                    ' selection state in which the mouse-down handlers above act on _selection(0).
                    If Me._selection.IsParentShapeOne = True Then
                        'ウィンドウクリア
                        Me.WindowClear()

                        'ポイント探査実行
                        Dim searchPointDatas As New SdoSearchPointDatas
                        With searchPointDatas
                            .SearchPrevPoint = Me._actionMouseDownLocation
                            .SearchPrevPointFlag = False
                            .SearchPoint = Me._actionMouseMoveLocation
                            .SourceShape = Nothing
                            .RightAngleActionMode = False
                            .NormalPointSearch = True
                            .GridLineSearch = True
                            .FunctionPointSearch = True
                            .RightAngleNearConnectPointSearch = True
                            ' The function point type searched for follows the mode, so connect
                            ' points snap to connect points and location points to location
                            ' points.
                            If Me._actionMode = SdoActionModes.接続ポイント Then
                                .FunctionPointType = SdoFunctionPointTypes.ConnectPoint
                            Else
                                .FunctionPointType = SdoFunctionPointTypes.LocationPoint
                            End If
                            Dim fpds As New SdoSearchFoundPointDatas

                            'ポイント探査イベントを呼ぶ
                            Dim e1 As New SdoPointSearchingEventArgs(e, Me._actionMouseMoveLocation, searchPointDatas, fpds, False)
                            Me.SearchPoint(searchPointDatas, e1.SearchFoundPointDatas)
                            RaiseEvent ShapePointSearching(Me, e1)
                            If e1.Cancel = False Then
                                Me.DrawSearchPointSnapMark(searchPointDatas, e1.SearchFoundPointDatas)

                                Me._actionMouseMoveLocation = e1.SearchFoundPointDatas.FoundPoint

                                'ウィンドウリフレッシュ
                                Me.WindowRefresh()
                            End If
                        End With
                    End If

                ' Paste mode skips the point search and redraws the shapes being pasted on every
                ' move.
                Case SdoActionModes.貼り付け

                    'ウィンドウクリア
                    Me.WindowClear()

                    '貼り付けシェイプの描写
                    Me.DrawMovingPasteShapes()

                    'ウィンドウリフレッシュ
                    Me.WindowRefresh()

            End Select
        End If

    End Sub

    ''' <summary>
    ''' Draws a measurement line in device pixels: a blue line three pixels wide between the two
    ''' points, plus a one-pixel tick across each end. Each tick is found by rotating a point 16
    ''' pixels to the right of that end about the end by the line angle plus and minus Radians(90).
    ''' </summary>
    Protected Sub DrawMeasureLine(ByVal startPoint As SdoPoint, ByVal endPoint As SdoPoint)
        Dim g As SdoGraphics = Me._mouseActionDrawArgs.Graphics
        Dim rightAngle As Double = SdoMath.Radians(90)
        Dim p As New Pen(Color.Blue, 3.0F)
        Dim sp, ep As System.Drawing.Point
        ' Both points are converted to device coordinates first, so the 16-pixel tick offset keeps
        ' the same screen size at every zoom.
        sp = g.GetDevicePoint(startPoint)
        ep = g.GetDevicePoint(endPoint)

        Dim pt1 As New SdoPoint(sp)
        Dim pt2 As New SdoPoint(ep)
        Dim angle As Double = SdoTools.GetLineAngle(pt1, pt2)

        ' pt is rebuilt before each rotation so that all four rotations start from an unrotated
        ' point 16 pixels to the right of the end they turn around.
        Dim pt As New SdoPoint((sp.X + 16), sp.Y)
        Dim pt0 As SdoPoint = SdoTools.GetRotationPoint(pt, New SdoPoint(sp), angle + rightAngle)

        pt = New SdoPoint((sp.X + 16), sp.Y)
        Dim pt3 As SdoPoint = SdoTools.GetRotationPoint(pt, New SdoPoint(sp), angle - rightAngle)

        pt = New SdoPoint((ep.X + 16), ep.Y)
        Dim pt4 As SdoPoint = SdoTools.GetRotationPoint(pt, New SdoPoint(ep), angle + rightAngle)

        pt = New SdoPoint((ep.X + 16), ep.Y)
        Dim pt5 As SdoPoint = SdoTools.GetRotationPoint(pt, New SdoPoint(ep), angle - rightAngle)

        Dim p1 As Point = pt0.ToPoint
        Dim p2 As Point = pt3.ToPoint
        Dim p3 As Point = pt4.ToPoint
        Dim p4 As Point = pt5.ToPoint

        Dim linep As Pen = New Pen(Color.Blue, 1.0F)
        ' Lines are drawn straight onto g.Device with device points, bypassing the page coordinate
        ' conversion.
        g.Device.DrawLine(linep, p1, p2)
        g.Device.DrawLine(linep, p3, p4)
        g.Device.DrawLine(p, sp, ep)
        ' Both pens are created in this method and disposed once the three lines are drawn.
        p.Dispose()
        linep.Dispose()
    End Sub

#End Region

#End Region

End Class
