' Handles the property dialogs and polyline editing for the shapes on the active drawing page.
' ShowProperty looks at the current selection, or at one shape passed in, and picks a single
' object type. It opens the matching dialog and writes the accepted values back into the objects
' held in the shape tags. It then redraws the shape images and sets the refresh flags that
' AfterEditProcedure and the system refresh calls rely on. UnitShapePositionCheck can cancel a
' move when two unit or controller images would share a 200-unit grid cell. CombineSdoPolyline and
' SplitSdoPolyline join or cut polylines and record each change in the undo buffer before they
' change the shapes.
Imports Belsara.DialogObjects
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Talvato.SpgGlobalModule

Partial Friend Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region "プロパティーダイアログ"
    ''' <summary>
    ''' シェイプのプロパティーダイアログを表示
    ''' </summary>
    Public Overloads Function ShowProperty(Optional ByVal editShape As SdoShape = Nothing) As Boolean

        ' bRefresh becomes the return value and turns True only after the common OK handling at
        ' the end has run.
        Dim bRefresh As Boolean = False
        Dim ret As DialogResult = DialogResult.Cancel
        Dim objectType As ObjectTypeKeys = ObjectTypeKeys.None
        Dim selectObjectType As ObjectTypeKeys = ObjectTypeKeys.None
        Dim bTextProperty As Boolean = False
        Dim bRefreshToolBox As Boolean = False
        ' Every dialog depends on at least one outdoor unit existing, so with none the method
        ' shows a warning and returns False before it looks at the selection.
        If Me._activeSystem.OutdoorUnits.Count = 0 Then
            Dim mseg As String = Me._root.TextManager.GetText(27419)
            MessageBox.Show(mseg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Dim bDeleted As Boolean = False
        ' Checks whether every selected shape is text and stops at the first shape that is not; an
        ' empty selection leaves bTextProperty False.
        Do
            bDeleted = False
            For Each shape As SdoShape In Me._sdoActivePage.Selection
                If shape.ShapeType = SdoShapeTypes.テキスト Then
                    bTextProperty = True
                Else
                    bTextProperty = False
                    Exit For
                End If
            Next
        Loop While bDeleted
        ' A text-only selection gets its own dialog and returns straight away, so none of the unit
        ' refresh flags or the common post-processing run for text.
        If bTextProperty Then
            Dim txtProp As TextProperty = New TextProperty(Me._root, Me._sdoActivePage.Selection)
            ' Places the dialog 10 pixels below the top-left corner of the selection bounds,
            ' converted from page coordinates to device and then screen coordinates.
            Dim rect As SdoRectRegion = Me._sdoActivePage.Selection.GetRangeRect
            Dim spt As SdoPoint = New SdoPoint(rect.X1, rect.Y1)
            Dim pt As Point = Me._sdoActivePage.ScreenGraphics.GetDevicePoint(spt)
            pt.Offset(0, 10)
            pt = Me._sdoActivePage.WindowClient.PointToScreen(pt)
            txtProp.Location = pt
            ret = txtProp.ShowDialog(Me._root.MainWindow)
            If ret = DialogResult.OK Then
                txtProp.RefrectionData(Me._sdoActivePage.Selection)
                Me._sdoActivePage.Draw()
                txtProp.Dispose()
                Return True
            Else
                txtProp.Dispose()
                Return False
            End If
        End If
        ' With no shape passed in, the selection is reduced to the images that have a dialog; with
        ' a shape passed in, only that shape's tag decides the type.
        If editShape Is Nothing Then
            Dim bDeleted1 As Boolean = False
            ' Removing a shape changes the collection being enumerated, so each removal leaves the
            ' For Each and the outer Do starts the scan again until a full pass removes nothing.
            Do
                bDeleted1 = False
                For Each shape As SdoShape In Me._sdoActivePage.Selection
                    If shape.ShapeType = SdoShapeTypes.イメージ Then
                        Select Case GetObjectType(shape.Tag)
                            Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.氷蓄熱ユニット
                                '処理なし
                            Case ObjectTypeKeys.インテリジェントコントローラ, ObjectTypeKeys.マルチコントローラ, ObjectTypeKeys.システムコントローラ, ObjectTypeKeys.通信アダプタ
                            ' Image shapes whose tag is none of the listed unit or controller
                            ' types are dropped from the selection.
                            Case Else
                                Me._sdoActivePage.Selection.Remove(shape)
                                bDeleted1 = True
                                Exit For
                        End Select
                    Else
                        Me._sdoActivePage.Selection.Remove(shape)
                        bDeleted1 = True
                        Exit For
                    End If
                Next
            Loop While bDeleted1
            ' The first image fixes selectObjectType; any later image of a different type turns it
            ' into Merge and stops the scan. Example: two ObjectTypeKeys.室内機 images and one
            ' ObjectTypeKeys.室外機 image give Merge.
            For Each shape As SdoShape In Me._sdoActivePage.Selection
                If shape.ShapeType = SdoShapeTypes.イメージ Then
                    objectType = GetObjectType(shape.Tag)
                    If selectObjectType = ObjectTypeKeys.None Then
                        selectObjectType = objectType
                    Else
                        If objectType <> selectObjectType Then
                            selectObjectType = ObjectTypeKeys.Merge
                            Exit For
                        End If
                    End If
                Else
                    Me._sdoActivePage.Selection.Remove(shape)
                End If
            Next
        Else
            selectObjectType = GetObjectType(editShape.Tag)
        End If

        ' Mixed types cannot share a dialog, so a warning is shown and nothing is edited.
        If selectObjectType = ObjectTypeKeys.Merge Then
            Dim mseg As String = Me._root.TextManager.GetText(TextResourceKeys.全般, 8)
            MessageBox.Show(mseg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        ' An empty filtered selection with no shape passed in still triggers a redraw, so the
        ' removed shapes no longer appear highlighted.
        If selectObjectType = ObjectTypeKeys.None And editShape Is Nothing Then
            Me._sdoActivePage.Draw()
            Return False
        End If
        ' Set only by the outdoor and indoor branches; it later decides whether capacity-based
        ' size-up and model numbers are recomputed.
        Dim bRefreshUnitInformation As Boolean = False

        Select Case selectObjectType
            Case ObjectTypeKeys.室外機

                ' Stays Nothing in the multi-selection path and is reassigned per shape inside
                ' that loop.
                Dim outdoorShape As SdoImageShape = editShape
                Dim outdoorProp As OutdoorUnitProperty = Nothing
                Dim outdoor As OutdoorUnit = Nothing

                ' A passed-in shape opens the single-unit form of the dialog; otherwise the dialog
                ' is built over the whole selection.
                If editShape IsNot Nothing Then
                    outdoor = editShape.Tag     'シェイプに関連している室外機
                    outdoorProp = New OutdoorUnitProperty(Me._root, outdoor)
                Else
                    '複数室外機に対するプロパティダイアログ
                    outdoorProp = New OutdoorUnitProperty(Me._root, Me._sdoActivePage.Selection)
                End If
                ret = outdoorProp.ShowDialog(Me._root.MainWindow)
                ' Cancel leaves the units and all refresh flags untouched; the dialog is disposed
                ' in both cases.
                If ret = DialogResult.OK Then
                    bRefreshToolBox = True
                    If editShape IsNot Nothing Then
                        outdoorProp.ReflectionInputData(outdoor)
                        ' The tag is assigned again after the dialog writes its data, so the shape
                        ' keeps pointing at the updated unit.
                        outdoorShape.Tag = outdoor   'データー操作後、室外機データでタグを更新する
                        ' The image key comes from Master when it is set, otherwise from
                        ' MasterDivision; with neither set, the image is left as it was.
                        If Not outdoor.Master Is Nothing Then
                            Me.RefreshImageShapeImage(outdoorShape, outdoor.Master.ImageKey)
                        ElseIf Not outdoor.MasterDivision Is Nothing Then
                            Me.RefreshImageShapeImage(outdoorShape, outdoor.MasterDivision.ImageKey)
                        End If
                        ' These flags are left for AfterEditProcedure to act on; the outdoor path
                        ' clears _refreshAutoRAPValve, while the indoor path sets it.
                        Me._refreshModelName = True
                        Me._refreshErrorList = True
                        Me._refreshResult = True
                        Me._refreshGenerateAccessories = True
                        Me._refreshAutoRAPValve = False
                        Me._refreshCleanlessPipingKit = True

                    Else
                        ' The dialog writes to all selected units first, then each shape's image
                        ' is refreshed from its own unit.
                        outdoorProp.ReflectionInputData(Me._sdoActivePage.Selection)
                        '複数室外機に対する処理
                        For Each shape As SdoShape In Me._sdoActivePage.Selection
                            outdoorShape = shape
                            ' Only shapes whose tag is an OutdoorUnit get a new image.
                            If TypeOf outdoorShape.Tag Is OutdoorUnit Then
                                outdoor = outdoorShape.Tag
                                If Not outdoor.Master Is Nothing Then
                                    Me.RefreshImageShapeImage(outdoorShape, outdoor.Master.ImageKey)
                                ElseIf Not outdoor.MasterDivision Is Nothing Then
                                    Me.RefreshImageShapeImage(outdoorShape, outdoor.MasterDivision.ImageKey)
                                End If
                            End If
                        Next
                        Me._refreshModelName = True
                        Me._refreshErrorList = True
                        Me._refreshResult = True
                        Me._refreshGenerateAccessories = True
                        Me._refreshAutoRAPValve = False
                        Me._refreshCleanlessPipingKit = True
                    End If

                    bRefreshUnitInformation = True
                End If
                outdoorProp.Dispose()
            Case ObjectTypeKeys.室内機

                ' Follows the same single versus multi pattern as the outdoor branch. It also
                ' keeps the indoor unit order in step and sets _refreshMainTubeSizeUp.
                Dim indoorShape As SdoImageShape = editShape
                Dim indoor As IndoorUnit = Nothing
                Dim indoorProp As IndoorUnitProperty = Nothing

                If editShape IsNot Nothing Then
                    indoor = editShape.Tag     'シェイプに関連している室内機
                    indoorProp = New IndoorUnitProperty(Me._root, indoor)
                Else
                    '複数室内機に対するプロパティダイアログ
                    indoorProp = New IndoorUnitProperty(Me._root, Me._sdoActivePage.Selection)
                End If
                ret = indoorProp.ShowDialog(Me._root.MainWindow)
                If ret = DialogResult.OK Then
                    bRefreshToolBox = True
                    If editShape IsNot Nothing Then
                        indoorProp.ReflectionInputData(indoor)

                        indoorShape.Tag = indoor
                        If Not indoor.Master Is Nothing Then
                            Me.RefreshImageShapeImage(indoorShape, indoor.Master.ImageKey)
                        ElseIf Not indoor.MasterDivision Is Nothing Then
                            Me.RefreshImageShapeImage(indoorShape, indoor.MasterDivision.ImageKey)
                        End If
                        ' The edited unit is re-sorted within the system's indoor unit list after
                        ' its data changes.
                        _activeSystem.IndoorUnits.SortByOrder(indoor)
                        Me._refreshModelName = True
                        Me._refreshErrorList = True
                        Me._refreshResult = True
                        Me._refreshAutoRAPValve = True
                        Me._refreshGenerateAccessories = True
                    Else
                        '複数室内機に対する処理
                        indoorProp.ReflectionInputData(Me._sdoActivePage.Selection)

                        For Each shape As SdoShape In Me._sdoActivePage.Selection
                            indoorShape = shape
                            If TypeOf indoorShape.Tag Is IndoorUnit Then
                                indoor = indoorShape.Tag
                                If Not indoor.Master Is Nothing Then
                                    Me.RefreshImageShapeImage(indoorShape, indoor.Master.ImageKey)
                                ElseIf Not indoor.MasterDivision Is Nothing Then
                                    Me.RefreshImageShapeImage(indoorShape, indoor.MasterDivision.ImageKey)
                                End If

                                ' In the multi-selection path the order is only re-sorted when
                                ' exactly one shape is selected.
                                If Me._sdoActivePage.Selection.Count = 1 Then
                                    _activeSystem.IndoorUnits.SortByOrder(indoor)
                                End If

                            End If
                        Next

                        Me._refreshModelName = True
                        Me._refreshErrorList = True
                        Me._refreshResult = True
                        Me._refreshAutoRAPValve = True
                        Me._refreshGenerateAccessories = True
                    End If

                    bRefreshUnitInformation = True
                    Me._refreshMainTubeSizeUp = True
                End If
                indoorProp.Dispose()
            ' Only the first selected shape is edited, and its image key comes from Master alone,
            ' with no MasterDivision fallback.
            Case ObjectTypeKeys.氷蓄熱ユニット
                If Me._sdoActivePage.Selection.Count > 0 Then
                    Dim shape As SdoShape = Me._sdoActivePage.Selection.Item(0)
                    Dim iceShape As SdoImageShape = shape
                    Dim iceUnit As IceThermalStorageUnit = shape.Tag
                    Dim iceProp As IceThermalStorageUnitProperty = New IceThermalStorageUnitProperty(Me._root, iceUnit)
                    ret = iceProp.ShowDialog(Me._root.MainWindow)

                    If ret = DialogResult.OK Then
                        iceProp.ReflectionInputData(iceUnit)
                        iceShape.Tag = iceUnit
                        Me.RefreshImageShapeImage(iceShape, iceUnit.Master.ImageKey)
                        Me._refreshResult = True
                        Me._refreshErrorList = True
                        Me._refreshModelName = True
                        ' Only the ice thermal storage branch asks for the connections to be
                        ' refreshed.
                        Me._refreshConnection = True
                        Me._refreshAutoRAPValve = False
                        bRefreshToolBox = True
                    End If
                    iceProp.Dispose()
                End If
            ' The link wiring dialog starts with the current tubing system and direction, where 0
            ' selects the left radio button and any other value selects the right one.
            Case ObjectTypeKeys.リンク配線
                If Me._sdoActivePage.Selection.Count > 0 Then
                    Dim polyline As SdoShape = Me._sdoActivePage.Selection.Item(0)
                    Dim linksystem As LinkSystem = polyline.Tag
                    Dim lnkset As LinkSettingDialog = New LinkSettingDialog(Me._root)
                    lnkset.systemComboBox.SelectedItem = linksystem.TubingSystem
                    If linksystem.Direction = 0 Then
                        lnkset.dirLeftRadioButton.Checked = True
                        ' When the system has exactly two link systems, the button for the
                        ' opposite direction is disabled, so the current direction cannot be
                        ' switched.
                        If Me._activeSystem.LinkSystems.Count = 2 Then
                            lnkset.dirRightRadioButton.Enabled = False
                        End If
                    Else
                        lnkset.dirRightRadioButton.Checked = True
                        If Me._activeSystem.LinkSystems.Count = 2 Then
                            lnkset.dirLeftRadioButton.Enabled = False
                        End If
                    End If
                    ret = lnkset.ShowDialog()
                    If ret = DialogResult.OK Then
                        ' The link is only updated and redrawn from its first vertex when a system
                        ' is selected. Link numbers are renumbered on any OK, even with no system
                        ' selected.
                        If lnkset.systemComboBox.SelectedItem IsNot Nothing Then
                            linksystem.TubingSystem = CType(lnkset.systemComboBox.SelectedItem, TubingSystem)
                            linksystem.Direction = If(lnkset.dirLeftRadioButton.Checked, 0, 1)
                            Me.RefreshLinkSystemShape(linksystem, polyline, polyline.Vertexes.Item(0))
                        End If
                        Me._root.ActiveDocument.RefreshLinkSystemNumbers()
                    End If
                    lnkset.Dispose()
                End If
            ' Controller dialogs work on the tag of the first selected shape; an OK result only
            ' triggers the common post-processing below.
            Case ObjectTypeKeys.インテリジェントコントローラ, ObjectTypeKeys.マルチコントローラ, ObjectTypeKeys.システムコントローラ, ObjectTypeKeys.通信アダプタ
                Dim selshape As SdoShape = Me._sdoActivePage.Selection.Item(0)
                Dim ctrlprop As ControllerProperty = New ControllerProperty(Me._root, selshape.Tag)
                ret = ctrlprop.ShowDialog(Me._root.MainWindow)
                ctrlprop.Dispose()
        End Select

        ' Common post-processing for every dialog branch that returned OK: it redecorates the
        ' control wiring, runs AfterEditProcedure with the flags set above, and redraws the page.
        If ret = DialogResult.OK Then
            bRefresh = True
            Me._activeSystem.RefreshControlWiringDecoration()
            Me.AfterEditProcedure(False)

            ' Unit capacity size-up and model numbers are recomputed only after an outdoor or
            ' indoor unit edit.
            If bRefreshUnitInformation Then
                Me._activeSystem.AutoSizeUpByCapacityRatio()
                Me._activeSystem.RefreshModelNumbers()
            End If

            Me._sdoActivePage.Draw()
        End If
        ' The tool box is told to refresh after the outdoor, indoor or ice thermal storage dialogs
        ' are accepted.
        If bRefreshToolBox Then
            RaiseEvent RefreshToolBox()
        End If

        Return bRefresh

    End Function

    ''' <summary>
    ''' 配管折り返し位置チェック
    ''' </summary>
    Private Function UnitShapePositionCheck(ByVal e As SdoCancelShapesEventArgs) As Boolean
        ' The check runs only when the first shape in the event is an image. Its tag type decides
        ' whether every shape in the event has its position checked.
        Dim posShape As SdoImageShape
        Dim portPos As SdoPoint
        Dim moveShape As SdoShape
        Dim changShape As SdoShape

        If e.Shapes(0).ShapeType = SdoShapeTypes.イメージ Then

            posShape = e.Shapes(0)

            Dim bPosition As Boolean = False
            ' Tags of type ShapeTagItem are classified by ItemType; other tags go through
            ' GetObjectType. Only the second list includes ObjectTypeKeys.スケジュールタイマー.
            If TypeOf posShape.Tag Is ShapeTagItem Then

                Select Case CType(posShape.Tag, ShapeTagItem).ItemType
                    Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.氷蓄熱ユニット
                        bPosition = True
                    Case ObjectTypeKeys.インテリジェントコントローラ, _
                            ObjectTypeKeys.マルチコントローラ, _
                            ObjectTypeKeys.システムコントローラ, _
                            ObjectTypeKeys.ゲートウェイ, _
                            ObjectTypeKeys.通信アダプタ
                        bPosition = True
                End Select
            Else
                Select Case GetObjectType(posShape.Tag)
                    Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.氷蓄熱ユニット
                        bPosition = True
                    Case ObjectTypeKeys.インテリジェントコントローラ, _
                        ObjectTypeKeys.マルチコントローラ, _
                        ObjectTypeKeys.システムコントローラ, _
                        ObjectTypeKeys.スケジュールタイマー, _
                        ObjectTypeKeys.ゲートウェイ, _
                        ObjectTypeKeys.通信アダプタ
                        bPosition = True

                End Select
            End If

            If bPosition Then
                For Each moveShape In e.Shapes
                    ' Snaps the pin to the centre of its 200-unit grid cell using integer
                    ' division. Example: a pin at (450, 199) gives (2*200+100, 0*200+100) = (500,
                    ' 100).
                    portPos = New SdoPoint((CLng(moveShape.Pin.X) \ 200) * 200 + 100, (CLng(moveShape.Pin.Y) \ 200) * 200 + 100)
                    changShape = SearchSdoShapeEx(Me._sdoActivePage, portPos, ReservedLayerKeys.None, SdoShapeTypes.イメージ, Nothing)

                    '折り返し地点に他のイメージシェイプが無いかをチェック
                    Do While Not changShape Is Nothing

                        If Not changShape Is moveShape Then
                            Exit Do
                        Else
                            changShape = SearchSdoShapeEx(Me._sdoActivePage, moveShape.Pin, ReservedLayerKeys.None, SdoShapeTypes.イメージ, changShape)
                        End If
                    Loop

                    ' A collision cancels the whole move through e.Cancel after warning the user,
                    ' and no further shapes are checked.
                    If Not changShape Is Nothing AndAlso Not changShape Is moveShape Then
                        MessageBox.Show(Me._root.TextManager.GetText(TextResourceKeys.全般, 9), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        e.Cancel = True
                        Return False
                    End If
                Next
            End If
        End If
        ' Returns True when the first shape is not an image, when its type is not listed, or when
        ' no collision is found.
        Return True
    End Function

    ''' <summary>
    ''' SdoShapeの結合処理
    ''' </summary>
    Public Overloads Function CombineSdoPolyline(ByVal shapes As SdoShapes, ByVal shape1 As SdoShape, ByVal shape2 As SdoShape, ByVal undo As SdoUndoBuffer) As Boolean
        ' The copy keeps shape1's original vertex order after shape1.Vertexes is cleared, and both
        ' end tests below use it.
        Dim shapeVertexes As SdoPoints = New SdoPoints(shape1.Vertexes)
        Dim sttVertexNo As Integer, endVertexNo As Integer, readAddNo As Integer = 1
        'ポイントの追加順序を設定する。
        If shapeVertexes.Item(shapeVertexes.Count - 1).Identical(shape2.Vertexes.Item(0)) Or _
            shapeVertexes.Item(shapeVertexes.Count - 1).Identical(shape2.Vertexes.Item(shape2.Vertexes.Count - 1)) Then
            sttVertexNo = 0
            endVertexNo = shapeVertexes.Count - 1
            readAddNo = 1
        ElseIf shapeVertexes.Item(0).Identical(shape2.Vertexes.Item(0)) Or _
            shapeVertexes.Item(0).Identical(shape2.Vertexes.Item(shape2.Vertexes.Count - 1)) Then
            sttVertexNo = shapeVertexes.Count - 1
            endVertexNo = 0
            readAddNo = -1
        Else
            Return False
        End If

        ' The edit is recorded in the undo buffer before the vertices are cleared, so undo can
        ' restore the old geometry.
        undo.AddShape(SdoUndoActionTypes.Edit, shape1.Key, False)
        shape1.Vertexes.Clear()
        Dim i As Integer
        For i = sttVertexNo To endVertexNo Step readAddNo
            shape1.Vertexes.Add(shapeVertexes.Item(i))
        Next
        ' Appends shape2's vertices without the shared point. If shape2's first vertex is the
        ' shared one, copying runs forward from index 1; otherwise it runs backward from Count-2.
        ' Example: (C,B,A) joined with (E,D,C) gives A,B,C, then D,E.
        If shape2.Vertexes.Item(0).Identical(shapeVertexes.Item(0)) Or _
            shape2.Vertexes.Item(0).Identical(shapeVertexes.Item(shapeVertexes.Count - 1)) Then
            sttVertexNo = 1
            endVertexNo = shape2.Vertexes.Count - 1
            readAddNo = 1
        Else
            sttVertexNo = shape2.Vertexes.Count - 2
            endVertexNo = 0
            readAddNo = -1
        End If
        For i = sttVertexNo To endVertexNo Step readAddNo
            shape1.Vertexes.Add(shape2.Vertexes.Item(i))
        Next
        shape1.Refresh()
        ' Merging tube shapes resets the size text and adds shape2's length to shape1's tube.
        If TypeOf shape1.Tag Is Tube Then
            Dim tagTube As Tube = shape1.Tag
            tagTube.SizeTextResetFlg = True
        End If

        If TypeOf shape1.Tag Is Tube AndAlso TypeOf shape2.Tag Is Tube Then
            Dim tube1 As Tube = shape1.Tag
            Dim tube2 As Tube = shape2.Tag

            tube1.Length += tube2.Length
            ' When tube1 was sized up by DeltaL and tube2 by Main50, tube2's length is kept as the
            ' Main50 length and a double reducer is flagged.
            If tube1.SizeUpedByDeltaL = True Then
                If tube2.SizeUpedByMain50 = True Then
                    tube1.SizeUpedByMain50Length = tube2.Length
                    tube1.DoubleAddReducer = True
                    If _activeSystem.GetTubeConnectObject(tube2, TubingSystem.InOutKeys.下流) =
                                            ObjectTypeKeys.分岐菅 Then
                    End If
                End If

            Else
                ' Otherwise Main50Swap takes tube2's Main50 flag if either tube has one. When
                ' neither does, both size-up indexes are reset to 0.
                If tube1.SizeUpedByMain50 OrElse tube2.SizeUpedByMain50 Then
                    tube1.Main50Swap = tube2.SizeUpedByMain50
                Else
                    tube1.SizeUpIndex = 0
                    tube2.SizeUpIndex = 0
                End If

            End If
        End If

        ' shape2 is recorded as deleted and its connected objects are detached before it is
        ' removed from the collection.
        undo.AddShape(SdoUndoActionTypes.Delete, shape2.Key, False)

        RemoveLineConnectedObject(shape2)

        shapes.Remove(shape2, True)

        Return True
    End Function
    ''' <summary>
    ''' SdoShapeの分離
    ''' </summary>
    Protected Overloads Function SplitSdoPolyline(ByVal shapes As SdoShapes, ByVal polyline As SdoShape, ByVal splitPt As SdoPoint, ByVal undo As SdoUndoBuffer) As Boolean
        Dim onVertex As Boolean = False
        Dim cutLine As SdoPolylineShape
        Dim result As Boolean
        Dim vertexes As SdoPoints
        Dim idx As Integer
        ' PointOnSdoPolyline gives the index of the vertex where the split point lies between that
        ' vertex and the next. It sets onVertex when the point sits exactly on that vertex, and it
        ' returns a negative value when the point is not on the line.
        Dim VertexNo As Integer = Me.PointOnSdoPolyline(splitPt, polyline, onVertex)
        If VertexNo >= 0 Then
            ' A split at the last vertex, at the first vertex, or at a point coinciding with
            ' either end would leave one part with no length, so it is refused.
            If VertexNo = polyline.Vertexes.Count - 1 Or (VertexNo = 0 And onVertex) Then
                Return False
            Else
                If SdoTools.GetPointDistance(polyline.Vertexes.Item(0), splitPt) = 0 Or _
                    SdoTools.GetPointDistance(polyline.Vertexes.Item(polyline.Vertexes.Count - 1), splitPt) = 0 Then
                    Return False
                End If
            End If

            ' The vertices are copied before the original is cleared, and any exception during the
            ' split returns False.
            Try
                '分離前に情報を退避する。
                vertexes = New SdoPoints(polyline.Vertexes)
                '分離後のシェイプを作成する。
                cutLine = Me.SpgAddSdoPolylineShape(shapes, InputModeTypes.None, 0)
                ' The new polyline is recorded as an undo Add before it gets its vertices.
                undo.AddShape(SdoUndoActionTypes.Add, cutLine.Key, False)
                ' The cut line starts at the split point, or at vertex VertexNo when the split is
                ' on a vertex, and continues with the vertices after it. Example: P0..P3 split at
                ' S between P1 and P2 gives S,P2,P3.
                If onVertex Then
                    cutLine.Vertexes.Add(vertexes.Item(VertexNo))
                Else
                    cutLine.Vertexes.Add(splitPt)
                End If

                For idx = VertexNo + 1 To vertexes.Count - 1
                    cutLine.Vertexes.Add(vertexes.Item(idx))
                Next
                cutLine.Refresh()

                ' The original keeps vertices 0 through VertexNo and ends at the split point, so
                ' both parts share it. In the example it becomes P0,P1,S; a split on vertex P1
                ' gives P0,P1.
                undo.AddShape(SdoUndoActionTypes.Edit, polyline.Key, False)
                polyline.Vertexes.Clear()
                For idx = 0 To VertexNo
                    polyline.Vertexes.Add(vertexes.Item(idx))
                Next
                If Not onVertex Then
                    polyline.Vertexes.Add(splitPt)
                End If
                polyline.Refresh()

                ' Only the original shape's tube has its size text reset.
                If TypeOf polyline.Tag Is Tube Then
                    Dim tagTube As Tube = polyline.Tag
                    tagTube.SizeTextResetFlg = True
                End If
                result = True

            Catch ex As Exception
                Return False
            End Try
            Return result
        End If
        Return False
    End Function
#End Region

End Class
