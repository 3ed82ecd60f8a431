' Handles the drawing page's events for the SPG wrapper and the helpers that prepare mode changes.
' In link input mode, a mouse-up snaps the click to a 10-unit grid and hit-tests outdoor units and
' control wiring; it then opens the link dialog, shows a warning or selects the wiring. When
' shapes come back through paste, undo/redo or delete, the restore handler rebinds each image
' shape's unit to a model object in _activeSystem and cleans up tube size comments. Scroll, wheel
' and zoom hide, dispose or reopen the in-place editors held in _textBox, _pictBox and
' _selectBranchBox. Those handlers and RenewalCallBefore share that editor state and the action
' mode.
Imports Belsara.DialogObjects
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule

Partial Friend Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region " Define Property / Method "

#Region " Event Handlers "

#Region " >> Property "

    ' ++++++++++++++++++++++++++++++++++
    ' + イベント
    ' ++++++++++++++++++++++++++++++++++

#End Region

#Region " >> Handlers "

    ''' <summary>
    ''' Only two action-mode groups react to a mouse-up. In the valve and gas-kit input modes, the
    ''' selection is cleared and the page redrawn. In link input mode, a left click runs the hit
    ''' test and a right click returns to Normal.
    ''' </summary>
    Private Sub _sdoActivePage_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _sdoActivePage.MouseUp
        Select Case _sdoWrapperActionMode
            Case SdoWrapperActionModeKeys.ボールバルブ入力, SdoWrapperActionModeKeys.ガス管弁キット入力
                _sdoActivePage.Selection.Clear()
                _sdoActivePage.Draw()
            Case SdoWrapperActionModeKeys.リンク入力
                Select Case e.Button
                    Case MouseButtons.Left
                        Dim worldPoint As SdoPoint = _sdoActivePage.ScreenGraphics.GetWorldPoint(e.Location)
                        ' Rounds each world coordinate to the nearest multiple of 10, so the hit
                        ' test uses grid points: (123.4, 87.6) becomes (120, 90). Math.Round
                        ' rounds halves to even, so 125 gives 120 and 135 gives 140.
                        Dim snapPoint As New SdoPoint(Math.Round(worldPoint.X / 10) * 10, Math.Round(worldPoint.Y / 10) * 10)
                        ' Hit codes: 0 means nothing was hit. 1 means an outdoor unit with zero or
                        ' one link systems. 2 means an outdoor unit that already has two or more.
                        ' 3 means a control-wiring polyline whose tag is a LinkSystem.
                        Dim hitKind As Integer = 0
                        Dim wiringShape As SdoShape = Nothing
                        Dim unitShape As SdoShape = SearchSdoShapeEx(_sdoActivePage, snapPoint, ReservedLayerKeys.Unit, SdoShapeTypes.イメージ, Nothing)
                        If unitShape IsNot Nothing AndAlso TypeOf unitShape.Tag Is OutdoorUnit Then
                            If _activeSystem.LinkSystems.Count <= 1 Then
                                hitKind = 1
                            Else
                                hitKind = 2
                            End If
                        End If
                        ' Wiring is searched only when no usable unit was hit. A wiring hit
                        ' therefore overrides code 2, and the limit message appears only when no
                        ' wiring lies under the point.
                        If hitKind = 0 Or hitKind = 2 Then
                            wiringShape = SearchSdoShapeEx(_sdoActivePage, snapPoint, ReservedLayerKeys.ControlWiring, SdoShapeTypes.直角ポリライン, Nothing)
                            If wiringShape IsNot Nothing AndAlso TypeOf wiringShape.Tag Is LinkSystem Then
                                hitKind = 3
                            End If
                        End If
                        Select Case hitKind
                            Case 1
                                Using dialog As New LinkSettingDialog(_root)
                                ' Code 1 allows at most one existing link. If there is one, the
                                ' radio button for the direction it already uses is disabled:
                                ' Direction 0 is left (see where newLink.Direction is set). Each
                                ' side can then hold only one link.
                                If _activeSystem.LinkSystems.Count > 0 Then
                                    If _activeSystem.LinkSystems.ItemAt(0).Direction = 0 Then
                                        dialog.dirLeftRadioButton.Enabled = False
                                    Else
                                        dialog.dirRightRadioButton.Enabled = False
                                    End If
                                End If
                                ' Leaving here inside the Using block still disposes the dialog,
                                ' and nothing is added on cancel.
                                If dialog.ShowDialog() <> DialogResult.OK Then
                                    Exit Sub
                                End If
                                ' If the dialog returns OK but no system is selected, no link
                                ' system or shape is created.
                                If dialog.systemComboBox.SelectedItem IsNot Nothing Then
                                    Dim newLink As LinkSystem = _activeSystem.LinkSystems.Add()
                                    newLink.Direction = If(dialog.dirLeftRadioButton.Checked, 0, 1)
                                    newLink.TubingSystem = CType(dialog.systemComboBox.SelectedItem, TubingSystem)
                                    ' The new polyline is added to the page first and then shaped
                                    ' by RefreshLinkSystemShape from the link data and the outdoor
                                    ' unit's pin.
                                    Dim linkShape As SdoPolylineShape = _sdoActivePage.Shapes.AddRightAnglePolylineShape(2)
                                    RefreshLinkSystemShape(newLink, linkShape, unitShape.Pin)
                                    ' Link systems are renumbered only after the new one is added,
                                    ' so its number reflects the updated collection.
                                    _root.ActiveDocument.RefreshLinkSystemNumbers()
                                    AfterEditProcedure(False)
                                    _sdoActivePage.Draw()
                                End If
                                End Using
                            Case 2
                                ' Code 2 shows a warning message from the text resources and
                                ' changes nothing.
                                MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.全般, 13), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Case 3
                                ' Code 3 replaces the selection with the wiring shape and shows
                                ' its properties.
                                _sdoActivePage.Selection.Clear()
                                _sdoActivePage.Selection.Add(wiringShape)
                                ShowProperty(wiringShape)
                        End Select
                    Case MouseButtons.Right
                        ' Assigns through the SdoWrapperActionMode property rather than the field
                        ' read at the top of this handler.
                        SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal
                End Select
        End Select
    End Sub

    Private Sub _sdoActivePage_ShapeSelected(ByVal sender As Object, ByVal e As EventArgs) Handles _sdoActivePage.ShapeSelected
        RaiseEvent ShapeSelected(sender, e)
    End Sub

    ''' <summary>
    ''' Rebinds restored shapes to model objects. On paste, each unit-tagged image gets a new
    ''' OutdoorUnit or IndoorUnit in _activeSystem, and each right-angle polyline goes to
    ''' AddTubeByShape. On undo/redo, outdoor units are also re-added, while indoor units are
    ''' matched to existing ones by key. On delete, tubes lose their size-text comments. Refresh
    ''' flags and AfterEditProcedure run for every action type.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeRestoring(ByVal sender As Object, ByVal e As SdoShapesEventArgs) Handles _sdoActivePage.ShapeRestoring
        If e.ActionType = ShapeEventActionTypes.Paste Then
            For Each shape As SdoShape In e.Shapes
                Select Case shape.ShapeType
                    Case SdoShapeTypes.イメージ
                        Dim imageShape As SdoImageShape = CType(shape, SdoImageShape)
                        If TypeOf imageShape.Tag Is OutdoorUnit Then
                            Dim sourceOutdoor As OutdoorUnit = CType(imageShape.Tag, OutdoorUnit)
                            ' Replaces the carried Master with the FixedDatas.OutdoorUnits entry
                            ' of the same key. It is tested for Nothing again before use.
                            If sourceOutdoor.Master IsNot Nothing Then sourceOutdoor.Master = FixedDatas.OutdoorUnits(sourceOutdoor.Master.Key)
                            If sourceOutdoor.Master IsNot Nothing Then
                                sourceOutdoor.MasterDivision = sourceOutdoor.Master.Division
                            End If
                            ' The image comes from the master's ImageKey, or else from the
                            ' division's. If both are Nothing, the shape keeps its current image.
                            If sourceOutdoor.Master IsNot Nothing Then
                                imageShape.Image = _root.ImageManager.GetImage(sourceOutdoor.Master.ImageKey)
                            ElseIf sourceOutdoor.MasterDivision IsNot Nothing Then
                                imageShape.Image = _root.ImageManager.GetImage(sourceOutdoor.MasterDivision.ImageKey)
                            End If
                            Dim newOutdoor As OutdoorUnit = _activeSystem.OutdoorUnits.Add()
                            newOutdoor.Import(sourceOutdoor, False)
                            ' The binding goes both ways: the new unit's Shape points at the image
                            ' shape, and the shape's Tag is replaced by the new unit instead of
                            ' the pasted copy.
                            newOutdoor.Shape = imageShape
                            imageShape.Tag = newOutdoor
                            imageShape.Refresh()
                        ElseIf TypeOf imageShape.Tag Is IndoorUnit Then
                            Dim sourceIndoor As IndoorUnit = CType(imageShape.Tag, IndoorUnit)
                            ' Same master lookup as for outdoor units, against
                            ' FixedDatas.IndoorUnits.
                            If sourceIndoor.Master IsNot Nothing Then sourceIndoor.Master = FixedDatas.IndoorUnits(sourceIndoor.Master.Key)
                            If sourceIndoor.Master IsNot Nothing Then
                                sourceIndoor.MasterDivision = sourceIndoor.Master.Division
                            End If
                            If sourceIndoor.Master IsNot Nothing Then
                                imageShape.Image = _root.ImageManager.GetImage(sourceIndoor.Master.ImageKey)
                            ElseIf sourceIndoor.MasterDivision IsNot Nothing Then
                                imageShape.Image = _root.ImageManager.GetImage(sourceIndoor.MasterDivision.ImageKey)
                            End If
                            Dim newIndoor As IndoorUnit = _activeSystem.IndoorUnits.Add()
                            newIndoor.Import(sourceIndoor, False)
                            newIndoor.Shape = imageShape
                            imageShape.Tag = newIndoor
                            imageShape.Refresh()
                        End If
                    ' Pasted right-angle polylines are handed to AddTubeByShape. Other shape types
                    ' are left as they are.
                    Case SdoShapeTypes.直角ポリライン
                        AddTubeByShape(shape)
                End Select
            Next
        ElseIf e.ActionType = ShapeEventActionTypes.UndoRedo Then
            For Each shape As SdoShape In e.Shapes
                If shape.ShapeType = SdoShapeTypes.イメージ Then
                    Dim imageShape As SdoImageShape = CType(shape, SdoImageShape)
                    If TypeOf imageShape.Tag Is OutdoorUnit Then
                        Dim sourceOutdoor As OutdoorUnit = CType(imageShape.Tag, OutdoorUnit)
                        ' The undo/redo path repeats the paste steps for outdoor units, including
                        ' adding a new OutdoorUnit to _activeSystem.
                        If sourceOutdoor.Master IsNot Nothing Then sourceOutdoor.Master = FixedDatas.OutdoorUnits(sourceOutdoor.Master.Key)
                        If sourceOutdoor.Master IsNot Nothing Then
                            sourceOutdoor.MasterDivision = sourceOutdoor.Master.Division
                        End If
                        If sourceOutdoor.Master IsNot Nothing Then
                            imageShape.Image = _root.ImageManager.GetImage(sourceOutdoor.Master.ImageKey)
                        ElseIf sourceOutdoor.MasterDivision IsNot Nothing Then
                            imageShape.Image = _root.ImageManager.GetImage(sourceOutdoor.MasterDivision.ImageKey)
                        End If
                        Dim newOutdoor As OutdoorUnit = _activeSystem.OutdoorUnits.Add()
                        newOutdoor.Import(sourceOutdoor, False)
                        newOutdoor.Shape = imageShape
                        imageShape.Tag = newOutdoor
                        imageShape.Refresh()
                    ElseIf TypeOf imageShape.Tag Is IndoorUnit Then
                        Dim sourceIndoor As IndoorUnit = CType(imageShape.Tag, IndoorUnit)
                        If sourceIndoor.Master IsNot Nothing Then sourceIndoor.Master = FixedDatas.IndoorUnits(sourceIndoor.Master.Key)
                        If sourceIndoor.Master IsNot Nothing Then
                            sourceIndoor.MasterDivision = sourceIndoor.Master.Division
                        End If
                        If sourceIndoor.Master IsNot Nothing Then
                            imageShape.Image = _root.ImageManager.GetImage(sourceIndoor.Master.ImageKey)
                        ElseIf sourceIndoor.MasterDivision IsNot Nothing Then
                            imageShape.Image = _root.ImageManager.GetImage(sourceIndoor.MasterDivision.ImageKey)
                        End If
                        ' Indoor units on undo/redo reuse the unit with the same key in
                        ' _activeSystem. If none exists, only the image is updated and the shape
                        ' keeps its old tag.
                        Dim existingIndoor As IndoorUnit = _activeSystem.IndoorUnits(sourceIndoor.Key)
                        If existingIndoor IsNot Nothing Then
                            existingIndoor.Import(sourceIndoor, False)
                            existingIndoor.Shape = imageShape
                            imageShape.Tag = existingIndoor
                            imageShape.Refresh()
                        End If
                    End If
                End If
            Next
        ElseIf e.ActionType = ShapeEventActionTypes.Delete Then
            For Each shape As SdoShape In e.Shapes
                If shape.ShapeType = SdoShapeTypes.直角ポリライン Then
                    ' Only polylines tagged as Tube are handled on delete.
                    If TypeOf shape.Tag Is Tube Then
                        Dim tubeItem As Tube = CType(shape.Tag, Tube)
                        If tubeItem.SizeText IsNot Nothing Then
                            ' The comment and its shape are removed only if the comment is still
                            ' in _activeSystem.Comments. SizeText is cleared in either case, so
                            ' the tube never points at a removed comment.
                            If _activeSystem.Comments.Contains(tubeItem.SizeText.Key) Then
                                If tubeItem.SizeText.Shape IsNot Nothing Then
                                    _activeSystem.SdoPage.Shapes.Remove(tubeItem.SizeText.Shape, True)
                                End If
                                _activeSystem.Comments.Remove(tubeItem.SizeText)
                            End If
                            tubeItem.SizeText = Nothing
                        End If
                    End If
                End If
            Next
        End If
        ' These flags are set after every restore, whatever the action type, before
        ' AfterEditProcedure runs.
        _refreshConnection = True
        _refreshModelName = True
        _refreshErrorList = True
        _refreshResult = True
        _refreshGenerateAccessories = True
        AfterEditProcedure(False)
    End Sub

    ''' <summary>
    ''' While a right-angle polyline is being drawn, input stops when the last point lands on an
    ''' existing right-angle polyline. A tube being drawn therefore ends where it meets another.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeQueryContinueInput(ByVal sender As Object, ByVal e As SdoShapeQueryContinueInputEventArgs) Handles _sdoActivePage.ShapeQueryContinueInput
        If _sdoActivePage.ActionMode = SdoActionModes.直角ポリライン AndAlso SearchSdoShapeEx(_sdoActivePage, e.LastLocation, ReservedLayerKeys.None, SdoShapeTypes.直角ポリライン, Nothing) IsNot Nothing Then
            e.Continue = False
        End If
    End Sub

    Private Sub _sdoActivePage_ZoomChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _sdoActivePage.ZoomChanged
        RaiseEvent ZoomChanged(sender, e)
    End Sub

    ''' <summary>
    ''' A wheel turn over an in-place editor closes it. In length input, the text box is detached,
    ''' its tag cleared and the box disposed. In diameter input, the highlighted tube is recolored,
    ''' the picture box disposed and the interface layer cleared.
    ''' </summary>
    Private Sub tbInputing_mouseWheel(ByVal sender As Object, ByVal e As MouseEventArgs) Handles _textBox.MouseWheel, _pictBox.MouseWheel, _gazCombo.MouseWheel, _liqCombo.MouseWheel
        If SdoWrapperActionMode = SdoWrapperActionModeKeys.配管長入力 Then
            If _sdoActivePage.WindowClient.Controls.Contains(_textBox) Then
                _sdoActivePage.WindowClient.Controls.Remove(_textBox)
            End If
            If _textBox.Tag IsNot Nothing Then
                _textBox.Tag = Nothing
            End If
            _textBox.Dispose()
        End If
        If SdoWrapperActionMode = SdoWrapperActionModeKeys.配管径入力 Then
            If _pictBox.Tag IsNot Nothing Then
                Dim selectedShape As SdoShape = CType(_pictBox.Tag, SdoShape)
                ' Resets the tube highlighted for diameter editing to _normalLineColor before the
                ' editor is dropped.
                selectedShape.LineColor = _normalLineColor
                _pictBox.Tag = Nothing
            End If
            If _sdoActivePage.WindowClient.Controls.Contains(_pictBox) Then
                _sdoActivePage.WindowClient.Controls.Remove(_pictBox)
            End If
            _pictBox.Dispose()
            RemoveShapesByLayerKey(_sdoActivePage, ReservedLayerKeys.UserInterface)
            _sdoActivePage.Draw()
            ' Passing through Normal makes the next assignment a change from Normal back to 配管径入力,
            ' rather than setting the mode it already has.
            SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal
            SdoWrapperActionMode = SdoWrapperActionModeKeys.配管径入力
        End If
    End Sub

    ''' <summary>
    ''' In branch selection mode, a mouse zoom hides the branch box if it is showing. The box is
    ''' hidden, not disposed.
    ''' </summary>
    Private Sub _sdoActivePage_MouseZoom(ByVal sender As Object, ByVal e As SdoCancelMouseEventArgs) Handles _sdoActivePage.MouseZoom
        If SdoWrapperActionMode = SdoWrapperActionModeKeys.分岐管選択 AndAlso _selectBranchBox IsNot Nothing AndAlso _selectBranchBox.Visible Then
            _selectBranchBox.Hide()
        End If
    End Sub

    ''' <summary>
    ''' In length or diameter input, the active editor is hidden while the page scrolls. When
    ''' scrolling ends, the editor is reopened for the polyline stored in its Tag.
    ''' </summary>
    Private Sub _sdoActivePage_Scroll(ByVal sender As Object, ByVal e As SdoPageScrollEventArgs) Handles _sdoActivePage.PageScroll
        If SdoWrapperActionMode = SdoWrapperActionModeKeys.配管長入力 Then
            If e.Scrolling AndAlso _textBox IsNot Nothing Then
                _textBox.Hide()
            End If
            If e.ScrollEnd AndAlso _textBox IsNot Nothing AndAlso _textBox.Tag IsNot Nothing AndAlso TypeOf _textBox.Tag Is SdoPolylineShape Then
                Dim lengthShape As SdoShape = CType(_textBox.Tag, SdoShape)
                ' _afterScroll is set before EditTubingLength, so that call runs with the flag
                ' already true.
                _afterScroll = True
                EditTubingLength(lengthShape)
            End If
        End If
        If SdoWrapperActionMode = SdoWrapperActionModeKeys.配管径入力 Then
            If e.Scrolling AndAlso _pictBox IsNot Nothing Then
                ' The diameter editor's interface-layer shapes are removed as well as hiding the
                ' picture box.
                RemoveShapesByLayerKey(_sdoActivePage, ReservedLayerKeys.UserInterface)
                _pictBox.Hide()
            End If
            ' Reopens only when the Tag is a polyline shape. A null or other tag leaves the editor
            ' hidden.
            If e.ScrollEnd AndAlso _pictBox IsNot Nothing AndAlso _pictBox.Tag IsNot Nothing AndAlso TypeOf _pictBox.Tag Is SdoPolylineShape Then
                Dim diameterShape As SdoShape = CType(_pictBox.Tag, SdoShape)
                _afterScroll = True
                EditTubingDiameter(diameterShape)
            End If
        End If
    End Sub
#End Region

#End Region

#Region " >> Method "

    ''' <summary>
    ''' Returns True only when the active system's outdoor-unit division has PasswordManegement set
    ''' and the document is not in ManagerMode. If there is no active system or division, it returns
    ''' False.
    ''' </summary>
    Private Function EditOnlyManagerMode() As Boolean
        Dim result As Boolean = False
        If _activeSystem IsNot Nothing AndAlso _activeSystem.OutdoorUnitDivision IsNot Nothing AndAlso _activeSystem.OutdoorUnitDivision.PasswordManegement AndAlso Not _root.ActiveDocument.Properties.ManagerMode Then
            result = True
        End If
        Return result
    End Function

    ''' <summary>
    ''' Detaches and disposes each in-place editor that exists: text box, diameter picture box and
    ''' branch box. It then clears the selection and redraws. Before disposing, the highlighted
    ''' tube's color is restored and the interface layer cleared.
    ''' </summary>
    Private Sub RenewalCallBefore()
        If _textBox IsNot Nothing Then
            If _sdoActivePage.WindowClient.Controls.Contains(_textBox) Then
                _sdoActivePage.WindowClient.Controls.Remove(_textBox)
            End If
            _textBox.Dispose()
        End If
        If _pictBox IsNot Nothing Then
            If _pictBox.Tag IsNot Nothing Then
                Dim selectedShape As SdoShape = CType(_pictBox.Tag, SdoShape)
                selectedShape.LineColor = _normalLineColor
                _pictBox.Tag = Nothing
            End If
            If _sdoActivePage.WindowClient.Controls.Contains(_pictBox) Then
                _sdoActivePage.WindowClient.Controls.Remove(_pictBox)
            End If
            _pictBox.Dispose()
            RemoveShapesByLayerKey(_sdoActivePage, ReservedLayerKeys.UserInterface)
        End If
        If _selectBranchBox IsNot Nothing Then
            If _sdoActivePage.WindowClient.Controls.Contains(_selectBranchBox) Then
                _sdoActivePage.WindowClient.Controls.Remove(_selectBranchBox)
            End If
            _selectBranchBox.Dispose()
        End If
        _sdoActivePage.Selection.Clear()
        _sdoActivePage.Draw()
    End Sub

    ''' <summary>
    ''' Always tears down the editors first. The tooltip is hidden and the mode switched only if
    ''' branch selection is not already active, so a repeat call just resets the editors.
    ''' </summary>
    Public Sub SelectBranchStart()
        RenewalCallBefore()
        If SdoWrapperActionMode <> SdoWrapperActionModeKeys.分岐管選択 Then
            If _toolTip IsNot Nothing Then
                _toolTip.Hide(_sdo.ActivePage.WindowClient)
            End If
            SdoWrapperActionMode = SdoWrapperActionModeKeys.分岐管選択
        End If
    End Sub
#End Region

#End Region

#Region " define internal property / method / field "

#Region "  >> Property "
    ' SDO Action Mode

    'ConnectionComponents関係で使用
    'Modelの選択が行われた時のTrue
    'Generate Accessoriesが押されたときのTrue
    'Result Listが押されたときのTrue
    'エラーリスト更新

    '通常時　Color

    ' 分岐管選択時に選択可能なパイプを選択するためのPictureBox

#End Region

#End Region

End Class
