' Reshapes orthogonal polyline shapes on the active drawing page and keeps the tubes and wires
' linked to them in step. CollectPolygonShapes splits lines at 電磁弁 pins and at other lines' ends,
' calls CombineSdoPolyline where two ends meet, then drops duplicate and collinear vertexes,
' logging each change in an undo buffer. AfterEditProcedure then runs the active system's
' recalculations, gated by pending _refresh flags and by the input mode, and clears each flag it
' acts on. The Add...ByShape functions link a new document object to a shape through its Tag, and
' RemoveLineConnectedObject removes such objects from the system.
Option Explicit On

Imports Belsara.DrawingObjects

Partial Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region "Function and Procedures for editing shape"

    ''' <summary>
    ''' 多角形図形を集める
    ''' </summary>
    Public Sub CollectPolygonShapes(ByVal shapes As Belsara.DrawingObjects.SdoShapes,
                                    ByVal layerKey As Talvato.SpgGlobalModule.ReservedLayerKeys,
                                    Optional ByVal undoBuffer As Belsara.DrawingObjects.SdoUndoBuffer = Nothing)

        ' Picks the undo buffer: the caller's, else the page's active one, else a newly added one,
        ' so every edit below always has a buffer to record into.
        Dim targetUndoBuffer As Belsara.DrawingObjects.SdoUndoBuffer = Nothing
        If DirectCast(undoBuffer, Object) IsNot Nothing Then
            targetUndoBuffer = undoBuffer
        Else
            targetUndoBuffer = Me._sdoActivePage.UndoBuffers.ActiveItem
        End If
        If DirectCast(targetUndoBuffer, Object) Is Nothing Then
            targetUndoBuffer = Me._sdoActivePage.UndoBuffers.Add()
        End If

        Dim edit As Boolean = False

        ' In 冷媒配管 mode only, layer-1 orthogonal polylines are first split at the pin of any 電磁弁
        ' image on layer 11 that lies on them.
        If Me._inputMode = Talvato.SpgGlobalModule.InputModeTypes.冷媒配管 Then
            ' SplitSdoPolyline is handed the same shapes collection being enumerated, so after
            ' each split both loops are left and the scan starts again; it ends after a full pass
            ' with no split.
            Do
                edit = False
                For Each shape As Belsara.DrawingObjects.SdoShape In shapes
                    If shape.ShapeType = Belsara.DrawingObjects.SdoShapeTypes.イメージ AndAlso shape.LayerKey = 11 Then
                        Select Case Talvato.SpgGlobalModule.GetObjectType(shape.Tag)
                            Case Talvato.SpgGlobalModule.ObjectTypeKeys.電磁弁
                                Dim tubeMidPoint As Belsara.DrawingObjects.SdoPoint = shape.Pin
                                For Each tube As Belsara.DrawingObjects.SdoShape In shapes
                                    If tube.ShapeType = Belsara.DrawingObjects.SdoShapeTypes.直角ポリライン AndAlso tube.LayerKey = 1 Then
                                        Dim startPin As Boolean = False
                                        Dim vertexIndex As Integer = Me.PointOnSdoPolyline(tubeMidPoint, tube, startPin)
                                        ' A split happens only when PointOnSdoPolyline returns a
                                        ' non-negative index and leaves startPin False, so a valve
                                        ' sitting where startPin is reported causes no split.
                                        If vertexIndex >= 0 AndAlso Not startPin Then
                                            Me.SplitSdoPolyline(shapes, tube, tubeMidPoint, targetUndoBuffer)
                                            edit = True
                                            Exit For
                                        End If
                                    End If
                                Next
                                ' Leaves the outer For Each as well, so the Do loop restarts on
                                ' the changed collection.
                                If edit = True Then Exit For
                        End Select
                    End If
                Next


            Loop While edit = True
        End If


        ' Second pass over lines of the requested layer: each end of each line either splits
        ' another line passing through it, or is counted against ends of other lines that coincide
        ' with it. Any change restarts the whole pass.
        Do
            edit = False
            For Each shape1 As Belsara.DrawingObjects.SdoShape In shapes
                If shape1.LayerKey = CInt(layerKey) AndAlso shape1.ShapeType = Belsara.DrawingObjects.SdoShapeTypes.直角ポリライン Then
                    ' startpin 0 tests the first vertex, 1 the last vertex.
                    For startpin As Integer = 0 To 1
                        Dim nearby As Belsara.DrawingObjects.SdoShape = Nothing
                        Dim nearbyCount As Integer = 0
                        Dim pt As Boolean = False
                        Dim pinPoint As Belsara.DrawingObjects.SdoPoint
                        If startpin = 0 Then
                            pinPoint = shape1.Vertexes.Item(0)
                        Else
                            pinPoint = shape1.Vertexes.Item(shape1.Vertexes.Count - 1)
                        End If

                        '最初に線分の分割を行う
                        For Each shape2 As Belsara.DrawingObjects.SdoShape In shapes
                            If shape2.LayerKey = CInt(layerKey) AndAlso
                                shape2.ShapeType = Belsara.DrawingObjects.SdoShapeTypes.直角ポリライン AndAlso
                                DirectCast(shape2, Object) IsNot DirectCast(shape1, Object) Then

                                ' AndAlso makes SplitSdoPolyline run only when the point is on
                                ' shape2 and pt stays False; if any part fails, including a split
                                ' returning False, the ElseIf end-point test is tried instead.
                                If Me.PointOnSdoPolyline(pinPoint, shape2, pt) >= 0 AndAlso Not pt AndAlso
                                    Me.SplitSdoPolyline(shapes, shape2, pinPoint, targetUndoBuffer) Then
                                    ' The split tube's valve and kit flags are cleared and
                                    ' SizeUpIndex set to 0; AfterEditProcedure later copies
                                    ' ManualSizeUpIndex back into any tube whose SizeUpIndex is 0.
                                    If TypeOf shape2.Tag Is Belsara.DocumentObjects.Tube Then
                                        Dim tube As Belsara.DocumentObjects.Tube = DirectCast(shape2.Tag, Belsara.DocumentObjects.Tube)
                                        tube.RAPValveConnected = False
                                        tube.BallValveConnected = False
                                        tube.EEEValveConnected = False
                                        tube.SizeUpIndex = 0
                                        tube.CleanlessPipingKitConnected = False
                                        tube = Nothing
                                    End If
                                    edit = True
                                    Exit For
                                ElseIf pinPoint.Identical(shape2.Vertexes.Item(0)) Or
                                    pinPoint.Identical(shape2.Vertexes.Item(shape2.Vertexes.Count - 1)) Then
                                    ' nearby keeps only the last matching line; it is used only
                                    ' when exactly one line matched.
                                    nearbyCount += 1
                                    nearby = shape2
                                End If
                            End If
                        Next

                        If edit = True Then Exit For
                        ' Lines are joined only where exactly one other line ends at this point.
                        ' Where three ends meet, each end sees nearbyCount = 2 and nothing is
                        ' combined.
                        If nearbyCount = 1 Then
                            If Me._inputMode = Talvato.SpgGlobalModule.InputModeTypes.冷媒配管 Then
                                ' VB gives And a higher precedence than OrElse, so lines are
                                ' combined when no image is found at the point, or when the found
                                ' image's Tag is neither a SolenoidValve nor a Reducer.
                                Dim acc As Belsara.DrawingObjects.SdoShape = SearchSdoShapeEx(Me._sdoActivePage, pinPoint, Talvato.SpgGlobalModule.ReservedLayerKeys.Accessories, Belsara.DrawingObjects.SdoShapeTypes.イメージ, Nothing)
                                If DirectCast(acc, Object) Is Nothing OrElse Not TypeOf acc.Tag Is Belsara.DocumentObjects.SolenoidValve And
                                    Not TypeOf acc.Tag Is Belsara.DocumentObjects.Reducer Then
                                    If Me.CombineSdoPolyline(shapes, shape1, nearby, targetUndoBuffer) Then
                                        edit = True
                                        Exit For
                                    End If
                                End If
                            ElseIf Me._inputMode = Talvato.SpgGlobalModule.InputModeTypes.操作配線 Then
                                ' In 操作配線 mode, flg stays True only while each of the two lines
                                ' has an axis-aligned segment at its checked end. If the shared
                                ' point is a line's first vertex, its first segment is tested;
                                ' otherwise its last segment is tested. Example: a line starting
                                ' at the point with vertexes (0,0),(5,3) differs in both X and Y,
                                ' so flg becomes False and no combine happens. Each line needs at
                                ' least two vertexes.
                                Dim flg As Boolean = True
                                Dim shapeColl As New System.Collections.Generic.List(Of Belsara.DrawingObjects.SdoShape)
                                shapeColl.Add(shape1)
                                shapeColl.Add(nearby)
                                For Each shape3 As Belsara.DrawingObjects.SdoShape In shapeColl
                                    If pinPoint.Identical(shape3.Vertexes.Item(0)) Then
                                        If shape3.Vertexes.Item(0).X = shape3.Vertexes.Item(1).X Or
                                        shape3.Vertexes.Item(0).Y = shape3.Vertexes.Item(1).Y Then
                                            Continue For
                                        Else
                                            flg = False
                                            Exit For
                                        End If
                                    End If
                                    If shape3.Vertexes.Item(shape3.Vertexes.Count - 1).X = shape3.Vertexes.Item(shape3.Vertexes.Count - 2).X Or
                                        shape3.Vertexes.Item(shape3.Vertexes.Count - 1).Y = shape3.Vertexes.Item(shape3.Vertexes.Count - 2).Y Then
                                        Continue For
                                    Else
                                        flg = False
                                        Exit For
                                    End If
                                Next
                                If flg Then
                                    If Me.CombineSdoPolyline(shapes, shape1, nearby, targetUndoBuffer) Then
                                        edit = True
                                        Exit For
                                    End If
                                End If
                            ElseIf Me._inputMode = Talvato.SpgGlobalModule.InputModeTypes.電源配線 Then
                                ' 電源配線 mode combines without any further test.
                                If Me.CombineSdoPolyline(shapes, shape1, nearby, targetUndoBuffer) Then
                                    edit = True
                                    Exit For
                                End If
                            End If

                        End If
                    Next

                    ' Leaves the outer loop after a combine so the Do loop rescans the changed
                    ' collection.
                    If edit = True Then Exit For
                End If
            Next


        Loop While edit = True

        '次に全く同じ座標の点がある場合と同一直線上にある点がある場合は点を削除する
        For Each shape4 As Belsara.DrawingObjects.SdoShape In shapes

            ' Third pass, run once per line without restarting: walks the vertexes from index 1,
            ' removing a vertex equal to its predecessor or lying in the middle of a straight run.
            ' Example: (0,0),(5,0),(10,0),(10,5): at index 1 all three share Y = 0, so (5,0) goes;
            ' index 1 is now (10,0), whose neighbours (0,0) and (10,5) share neither X nor Y, so
            ' the index moves to 2 and the loop ends.
            If shape4.LayerKey = CInt(layerKey) AndAlso
                        shape4.ShapeType = Belsara.DrawingObjects.SdoShapeTypes.直角ポリライン Then
                Dim shapeVertexIndex As Integer = 1
                Do
                    If shapeVertexIndex <= shape4.Vertexes.Count - 1 AndAlso
                        shape4.Vertexes.Item(shapeVertexIndex).Equals(shape4.Vertexes.Item(shapeVertexIndex - 1)) Then
                        ' The shape is recorded as an Edit before each removal so it can be
                        ' undone, and a tube's SizeTextResetFlg is set.
                        targetUndoBuffer.AddShape(Belsara.DrawingObjects.SdoUndoActionTypes.Edit, shape4.Key, False)
                        shape4.Vertexes.Remove(shapeVertexIndex)
                        shape4.Refresh()

                        If TypeOf shape4.Tag Is Belsara.DocumentObjects.Tube Then
                            DirectCast(shape4.Tag, Belsara.DocumentObjects.Tube).SizeTextResetFlg = True
                        End If

                        ' edit is set here, but this pass repeats on the vertex index, not on
                        ' edit.
                        edit = True

                    ElseIf shapeVertexIndex + 1 <= shape4.Vertexes.Count - 1 AndAlso
                     (shape4.Vertexes.Item(shapeVertexIndex - 1).X = shape4.Vertexes.Item(shapeVertexIndex).X And
                      shape4.Vertexes.Item(shapeVertexIndex).X = shape4.Vertexes.Item(shapeVertexIndex + 1).X Or
                      shape4.Vertexes.Item(shapeVertexIndex - 1).Y = shape4.Vertexes.Item(shapeVertexIndex).Y And
                      shape4.Vertexes.Item(shapeVertexIndex).Y = shape4.Vertexes.Item(shapeVertexIndex + 1).Y) Then
                        targetUndoBuffer.AddShape(Belsara.DrawingObjects.SdoUndoActionTypes.Edit, shape4.Key, False)
                        shape4.Vertexes.Remove(shapeVertexIndex)
                        shape4.Refresh()

                        If TypeOf shape4.Tag Is Belsara.DocumentObjects.Tube Then
                            DirectCast(shape4.Tag, Belsara.DocumentObjects.Tube).SizeTextResetFlg = True
                        End If

                        edit = True

                    Else

                        ' The index advances only when nothing was removed, so after a removal the
                        ' vertex that moved into this slot is tested against the same predecessor.
                        shapeVertexIndex += 1


                    End If
                Loop While shapeVertexIndex <= shape4.Vertexes.Count - 1

            End If
        Next


    End Sub

    ''' <summary>
    ''' Runs the active system's recalculations after a drawing edit. It exits silently when the
    ''' active system, the page or the root's active document is missing. allInputMode forces the
    ''' mode-specific steps to run whatever the current mode is.
    ''' </summary>
    Public Sub AfterEditProcedure(Optional ByVal allInputMode As Boolean = False)
        If (Me._activeSystem Is Nothing) Or (DirectCast(Me._sdoActivePage, Object) Is Nothing) Or (Me._root.ActiveDocument Is Nothing) Then Exit Sub

        ' Refrigerant-side steps run only in 冷媒配管 mode or with allInputMode, each gated by its
        ' pending flag and clearing that flag after it runs, so one flagged change triggers one
        ' run. Their order is fixed: branches, connections, RAP valves, cleanless kits, size-up,
        ' model numbers, accessories.
        If Me._inputMode = Talvato.SpgGlobalModule.InputModeTypes.冷媒配管 Or allInputMode Then
            If Me._refreshBranch Then
                Me._activeSystem.RefreshBranch()
                Me._refreshBranch = False
            End If
            If Me._refreshConnection Then
                Me._activeSystem.RefreshConnections()
                Me._refreshConnection = False
            End If
            If Me._refreshAutoRAPValve Then
                Me._activeSystem.AutoCreateRAPValve()
                Me._refreshAutoRAPValve = False
            End If
            If Me._refreshCleanlessPipingKit Then
                Me._activeSystem.AutoCreateCleanlessPipingKit()
                Me._refreshCleanlessPipingKit = False
            End If
            If Me._refreshMainTubeSizeUp Then
                Me._activeSystem.RefreshAllAutoSizeUp(False)
                Me._refreshMainTubeSizeUp = False
            End If
            If Me._refreshModelName Then
                Me._activeSystem.RefreshModelNumbers()
                Me._refreshModelName = False
            End If
            If Me._refreshGenerateAccessories Then
                Me._activeSystem.GenerateTubingAccessories()
                Me._refreshGenerateAccessories = False
            End If

        End If
        ' AutoControlWireGrouping runs on every call, and a True result forces the control wire
        ' refresh even outside 操作配線 mode.
        Dim retAutoCtrlWire As Boolean = Me._activeSystem.AutoControlWireGrouping()

        If Me._inputMode = Talvato.SpgGlobalModule.InputModeTypes.操作配線 Or allInputMode Or retAutoCtrlWire Then
            Me._activeSystem.RefreshControlWire()
            Me._activeSystem.RefreshControlWiringDecoration()
        End If

        If Me._inputMode = Talvato.SpgGlobalModule.InputModeTypes.電源配線 Or allInputMode Then
            Me._activeSystem.RefreshPowerSupplyWiringConnection()
        End If
        ' These capacity, decoration and tube judgement steps run on every call, whatever the
        ' mode.
        Me._activeSystem.RefreshELBandPowerSwitchCapacity()
        Me._activeSystem.RefreshPowerSupplyWiringDecoration()

        Me._activeSystem.TubeJudgement()

        ' A tube whose SizeUpIndex is 0 takes back its non-zero ManualSizeUpIndex; this is how a
        ' manual size-up survives CollectPolygonShapes zeroing SizeUpIndex on a split.
        If Me._activeSystem.Tubes IsNot Nothing Then
            For Each tube As Belsara.DocumentObjects.Tube In Me._activeSystem.Tubes
                If tube.SizeUpIndex = 0 AndAlso
                    tube.ManualSizeUpIndex <> 0 Then

                    tube.SizeUpIndex = tube.ManualSizeUpIndex
                End If
            Next
        End If
        'これらは冷凍サイクル計算後に処理しなければならない需要家向け表示文字列算出処理
        Me._activeSystem.RefreshInformationLayer(SdoWrapperActionModeKeys.Normal)

        Me._activeSystem.RefreshGroupControlWires()

        Me._activeSystem.UpdateSystemBorder()

        If DirectCast(Me._sdoActivePage, Object) IsNot Nothing Then
            ' Shape ordering is reapplied after all the refreshes above may have added or changed
            ' shapes.
            Me.CollectShapeOrder(Me._sdoActivePage.Shapes)
        End If

        ' The result and error list are rebuilt only when flagged, after all the drawing and tube
        ' updates, and each flag is cleared once handled.
        If Me._refreshResult Then
            Me._activeSystem.RefreshResult()
            Me._refreshResult = False
        End If

        If Me._refreshErrorList Then
            Me._activeSystem.ErrorCheck(Belsara.DocumentObjects.ErrorCheckRangeKeys.All)
            Me._refreshErrorList = False
        End If

        ' The reducer undo check runs only when the stored object has both InItems and OutItems;
        ' the field is then cleared so it is handled once.
        If Not (Me._forDeltaLUndoReducer Is Nothing) AndAlso
           Me._forDeltaLUndoReducer.InItems.Count > 0 AndAlso Me._forDeltaLUndoReducer.OutItems.Count > 0 Then

            Me._activeSystem.CheckDeltaLReducerUndo(Me._forDeltaLUndoReducer)
            Me._forDeltaLUndoReducer = Nothing

        End If

        ' Because auto size-up and the information layer were already computed earlier in this
        ' call, both are run again after the reducer undo check.
        If Not (Me._forMainUndoReducer Is Nothing) AndAlso
           Me._forMainUndoReducer.InItems.Count > 0 AndAlso Me._forMainUndoReducer.OutItems.Count > 0 Then

            Me._activeSystem.CheckMain50ReducerUndo(Me._forMainUndoReducer)
            Me._activeSystem.RefreshAllAutoSizeUp(False)
            Me._activeSystem.RefreshInformationLayer(SdoWrapperActionModeKeys.Normal)
            Me._forMainUndoReducer = Nothing

        End If

    End Sub

    ''' <summary>
    ''' Creates a tube in the active system and links it both ways: shape.Tag points to the tube and
    ''' tube.Shape to the shape. The shape must be an SdoPolylineShape, or DirectCast throws an
    ''' InvalidCastException after the tube has already been added.
    ''' </summary>
    Public Function AddTubeByShape(ByVal shape As Belsara.DrawingObjects.SdoShape) As Belsara.DocumentObjects.Tube
        Dim newTube As Belsara.DocumentObjects.Tube = Me._activeSystem.Tubes.Add()
        shape.Tag = newTube
        newTube.Shape = DirectCast(shape, Belsara.DrawingObjects.SdoPolylineShape)
        Return newTube
    End Function

    ''' <summary>
    ''' Same two-way link as AddTubeByShape, for a new control wire.
    ''' </summary>
    Public Function AddControlWireByShape(ByVal shape As Belsara.DrawingObjects.SdoShape) As Belsara.DocumentObjects.ControlWire
        Dim newControlWire As Belsara.DocumentObjects.ControlWire = Me._activeSystem.ControlWires.Add()
        shape.Tag = newControlWire
        newControlWire.Shape = DirectCast(shape, Belsara.DrawingObjects.SdoPolylineShape)
        Return newControlWire
    End Function

    ''' <summary>
    ''' Same two-way link as AddTubeByShape, for a new power wire.
    ''' </summary>
    Public Function AddPowerSupplyWireByShape(ByVal shape As Belsara.DrawingObjects.SdoShape) As Belsara.DocumentObjects.PowerWire
        Dim newPowerWire As Belsara.DocumentObjects.PowerWire = Me._activeSystem.PowerWires.Add()
        shape.Tag = newPowerWire
        newPowerWire.Shape = DirectCast(shape, Belsara.DrawingObjects.SdoPolylineShape)
        Return newPowerWire
    End Function

    ''' <summary>
    ''' 様々な線分図形に関連づけられた情報を削除する
    ''' (冷媒配管/操作配線のDocumentObjectデータを削除)
    ''' </summary>
    Public Sub RemoveLineConnectedObject(ByVal shape As Belsara.DrawingObjects.SdoShape)

        ' A shape with no Tag is ignored. Every removal checks Contains first, so a second call
        ' for the same shape does nothing more. The shape itself stays on the page.
        If DirectCast(shape.Tag, Object) IsNot Nothing Then
            Select Case Talvato.SpgGlobalModule.GetObjectType(shape.Tag)
                Case Talvato.SpgGlobalModule.ObjectTypeKeys.配管

                    ' For a tube, the size, gas size, liquid size and discharge texts are removed
                    ' too: each text's shape leaves the page, then its entry leaves Comments.
                    Dim tube As Belsara.DocumentObjects.Tube = DirectCast(shape.Tag, Belsara.DocumentObjects.Tube)
                    If Me._activeSystem.Tubes.Contains(tube.Key) Then
                        Me._activeSystem.Tubes.Remove(tube.Key)
                    End If
                    ' A text is handled only while it is still registered in Comments, and its
                    ' shape is removed only if the page still holds it.
                    If DirectCast(tube.SizeText, Object) IsNot Nothing AndAlso
                    Me._activeSystem.Comments.Contains(tube.SizeText.Key) Then
                        If Me._activeSystem.SdoPage.Shapes.Contains(tube.SizeText.Shape) Then
                            Me._activeSystem.SdoPage.Shapes.Remove(tube.SizeText.Shape, True)
                        End If

                        Me._activeSystem.Comments.Remove(tube.SizeText.Key)
                    End If
                    If DirectCast(tube.GazSizeText, Object) IsNot Nothing AndAlso
                    Me._activeSystem.Comments.Contains(tube.GazSizeText.Key) Then
                        If Me._activeSystem.SdoPage.Shapes.Contains(tube.GazSizeText.Shape) Then
                            Me._activeSystem.SdoPage.Shapes.Remove(tube.GazSizeText.Shape, True)
                        End If

                        Me._activeSystem.Comments.Remove(tube.GazSizeText.Key)
                    End If
                    If DirectCast(tube.LiquidSizeText, Object) IsNot Nothing AndAlso
                    Me._activeSystem.Comments.Contains(tube.LiquidSizeText.Key) Then
                        If Me._activeSystem.SdoPage.Shapes.Contains(tube.LiquidSizeText.Shape) Then
                            Me._activeSystem.SdoPage.Shapes.Remove(tube.LiquidSizeText.Shape, True)
                        End If

                        Me._activeSystem.Comments.Remove(tube.LiquidSizeText.Key)
                    End If
                    If DirectCast(tube.DischargeText, Object) IsNot Nothing AndAlso
                    Me._activeSystem.Comments.Contains(tube.DischargeText.Key) Then
                        If Me._activeSystem.SdoPage.Shapes.Contains(tube.DischargeText.Shape) Then
                            Me._activeSystem.SdoPage.Shapes.Remove(tube.DischargeText.Shape, True)
                        End If

                        Me._activeSystem.Comments.Remove(tube.DischargeText.Key)
                    End If

                Case Talvato.SpgGlobalModule.ObjectTypeKeys.操作配線
                    Dim controlWire As Belsara.DocumentObjects.ControlWire = DirectCast(shape.Tag, Belsara.DocumentObjects.ControlWire)
                    If Me._activeSystem.ControlWires.Contains(controlWire.Key) Then
                        Me._activeSystem.ControlWires.Remove(controlWire.Key)
                    End If
                ' Link system numbers across the document are refreshed only when a link system
                ' was actually removed.
                Case Talvato.SpgGlobalModule.ObjectTypeKeys.リンク配線
                    Dim linkSystem As Belsara.DocumentObjects.LinkSystem = DirectCast(shape.Tag, Belsara.DocumentObjects.LinkSystem)
                    If Me._activeSystem.LinkSystems.Contains(linkSystem.Key) Then
                        Me._activeSystem.LinkSystems.Remove(linkSystem.Key)
                        Me._root.ActiveDocument.RefreshLinkSystemNumbers()
                    End If
                Case Talvato.SpgGlobalModule.ObjectTypeKeys.電源配線
                    Dim powerWire As Belsara.DocumentObjects.PowerWire = DirectCast(shape.Tag, Belsara.DocumentObjects.PowerWire)
                    If Me._activeSystem.PowerWires.Contains(powerWire.Key) Then
                        Me._activeSystem.PowerWires.Remove(powerWire.Key)
                    End If
            End Select

        End If

    End Sub


    ''' <summary>
    ''' Returns the first fixed indoor unit whose model name matches iuModelName and whose division
    ''' lists ouDivisionKey among its outdoor unit divisions, scanning divisions in order and,
    ''' within each, all indoor units. Returns Nothing when no pair matches.
    ''' </summary>
    Private Function IndoorUnitChangeCheck(ByVal ouDivisionKey As Integer, ByVal iuModelName As String) As Belsara.FixedDataObjects.FixedIndoorUnit

        For Each iuFixedDivision As Belsara.FixedDataObjects.FixedIndoorUnitDivision In Belsara.FixedDataObjects.FixedDatas.IndoorUnitDivisons
            If iuFixedDivision.OutdoorUnitDivisions.ContainsKey(ouDivisionKey) Then
                For Each iuFixed As Belsara.FixedDataObjects.FixedIndoorUnit In Belsara.FixedDataObjects.FixedDatas.IndoorUnits
                    If iuFixed.DivisionKey = iuFixedDivision.Key AndAlso
                        iuModelName = iuFixed.ModelName Then
                        Return iuFixed
                    End If
                Next
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' Adds short two-vertex connector lines from unit pins to nearby horizontal segments, but only
    ''' while the active system has no triple branches.
    ''' </summary>
    Private Sub AutoCreateUnitConnectTube(ByVal shapes As Belsara.DrawingObjects.SdoShapeCollection)
        '三分岐未設置の場合に限る
        If Me._activeSystem.TripleBranches.Count = 0 Then

            For Each StraighLine As Belsara.DrawingObjects.SdoShape In shapes
                If StraighLine.ShapeType = Belsara.DrawingObjects.SdoShapeTypes.直角ポリライン Then

                    Dim ptLine As Belsara.DrawingObjects.SdoPolylineShape = DirectCast(StraighLine, Belsara.DrawingObjects.SdoPolylineShape)
                    ' Each pair i, i+1 is one segment; a polyline with fewer than two vertexes
                    ' yields no segment.
                    For i As Integer = 0 To ptLine.Vertexes.Count - 2
                        If ptLine.Vertexes.Item(i).Y = ptLine.Vertexes.Item(i + 1).Y Then
                            Dim edit As Boolean = False
                            ' SpgAddSdoPolylineShape adds to the page's Shapes being enumerated,
                            ' so after each new connector the scan exits and restarts until a pass
                            ' adds none.
                            Do
                                edit = False
                                For Each OUIU As Belsara.DrawingObjects.SdoShape In Me._sdoActivePage.Shapes
                                    ' A layer-10 image qualifies when its pin's X lies between the
                                    ' segment's two X values, in either order.
                                    If OUIU.LayerKey = 10 And OUIU.ShapeType = SdoShapeTypes.イメージ _
                                        And (OUIU.Pin.X >= ptLine.Vertexes.Item(i).X And OUIU.Pin.X <= ptLine.Vertexes.Item(i + 1).X _
                                        Or OUIU.Pin.X <= ptLine.Vertexes.Item(i).X And OUIU.Pin.X >= ptLine.Vertexes.Item(i + 1).X) Then

                                        Select Case Talvato.SpgGlobalModule.GetObjectType(OUIU.Tag)
                                            Case Talvato.SpgGlobalModule.ObjectTypeKeys.室外機, Talvato.SpgGlobalModule.ObjectTypeKeys.室内機
                                                Dim isVertexLineYPosMinusPinYPos As Boolean = False
                                                ' A 室外機 pin needs a Y greater than the segment's Y,
                                                ' a 室内機 pin a smaller one, and
                                                ' GetDistanceLineAndPoint must return at most 90.
                                                ' Example: segment (0,100)-(200,100) and a 室内機 pin
                                                ' at (50,40): X 50 is in range and 100 > 40, so if
                                                ' the distance returned is 60, newPt becomes
                                                ' (50,100).
                                                If Talvato.SpgGlobalModule.GetObjectType(OUIU.Tag) = Talvato.SpgGlobalModule.ObjectTypeKeys.室外機 Then
                                                    isVertexLineYPosMinusPinYPos = ptLine.Vertexes.Item(i).Y < OUIU.Pin.Y
                                                Else
                                                    isVertexLineYPosMinusPinYPos = ptLine.Vertexes.Item(i).Y > OUIU.Pin.Y
                                                End If
                                                Dim distance As Double = Belsara.DrawingObjects.SdoTools.GetDistanceLineAndPoint(ptLine.Vertexes.Item(i), ptLine.Vertexes.Item(i + 1), OUIU.Pin)
                                                If isVertexLineYPosMinusPinYPos = True And distance <= 90 Then
                                                    Dim newPt As New SdoPoint(OUIU.Pin.X, ptLine.Vertexes.Item(i).Y)

                                                    ' No connector is made when the pin already lies on
                                                    ' the segment's Y.
                                                    If OUIU.Pin.Identical(newPt) = False Then
                                                        Dim underPtFlg As Boolean = False

                                                        For Each shape As Belsara.DrawingObjects.SdoShape In Me._sdoActivePage.Shapes
                                                            If shape.LayerKey = 1 AndAlso _
                                                                shape.ShapeType = Belsara.DrawingObjects.SdoShapeTypes.直角ポリライン Then
                                                                Dim pline As Belsara.DrawingObjects.SdoPolylineShape = DirectCast(shape, Belsara.DrawingObjects.SdoPolylineShape)
                                                                For j As Integer = 0 To pline.Vertexes.Count - 2
                                                                    Dim p1 As Belsara.DrawingObjects.SdoPoint = pline.Vertexes.Item(j)
                                                                    Dim p2 As Belsara.DrawingObjects.SdoPoint = pline.Vertexes.Item(j + 1)

                                                                    ' If the planned connector from newPt to the pin
                                                                    ' overlaps any segment of a layer-1 orthogonal
                                                                    ' polyline, underPtFlg blocks the new line.
                                                                    If Talvato.SpgGlobalModule.SpgIsLineOverlapped(newPt, OUIU.Pin, pline.Vertexes.Item(j), pline.Vertexes.Item(j + 1)) Then
                                                                        underPtFlg = True
                                                                        Exit For
                                                                    End If
                                                                Next

                                                            End If
                                                        Next

                                                        If underPtFlg = False Then
                                                            Dim newLine As Belsara.DrawingObjects.SdoPolylineShape = SpgAddSdoPolylineShape(Me._sdoActivePage.Shapes, Talvato.SpgGlobalModule.InputModeTypes.None, 0)
                                                            newLine.Vertexes.Add(newPt)
                                                            newLine.Vertexes.Add(OUIU.Pin)
                                                            newLine.Refresh()
                                                            ' The new line is recorded as an Add in the page's
                                                            ' active undo buffer, so it can be undone together
                                                            ' with the edit that caused it.
                                                            Me._sdoActivePage.UndoBuffers.ActiveItem.AddShape(SdoUndoActionTypes.Add, newLine.Key, False)
                                                            edit = True
                                                            Exit For
                                                        End If

                                                    End If

                                                End If

                                        End Select

                                    End If

                                Next


                            Loop While (edit = True)

                        End If

                    Next i

                End If
            Next

        End If
    End Sub


#End Region

End Class
