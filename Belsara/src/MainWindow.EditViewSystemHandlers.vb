' Handles the main window's Edit, View, System and Drawing commands, and keeps the edit menu,
' popup menu and tool buttons in step with the active drawing page. Popup items, tool buttons and
' close panels forward to a main menu item through PerformClick, so each command's work lives in
' one handler. RefreshEditMenuEnabled recomputes enabled and visible states from the page's Can*
' properties and the current selection; it runs when a menu opens, when the wrapper reports a
' page, mode or selection change, and after each edit. Edits that change the drawing follow one
' order: change the page, set the wrapper's refresh flags, call AfterEditProcedure, refresh the
' menus, then Draw. The handlers share _sdoWrapper, its active page mirrored in _sdoActivePage,
' and _activeSystem, and the tab selection is kept matched to the active page.
Option Strict Off
Option Explicit On

Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Belsara.CalculationObjects
Imports Talvato.SpgGlobalModule
Imports System.Math

Partial Friend Class MainWindow
	Inherits Form
#Region " Edit Argent "


#Region " ========================== "

    ''' <summary>
    ''' Rebuilds every edit command's state in one pass: each flag starts False, selection scans
    ''' switch flags on, and the closing block turns flags into popup visibility. With no active
    ''' page only the Edit menu items are cleared here, and the popup and tool-button copies pick
    ''' that up in the closing block.
    ''' </summary>
    Private Sub RefreshEditMenuEnabled()

        Dim bl_Group As Boolean
        Dim bl_UnGroup As Boolean
        Dim bl_Property As Boolean
        Dim bl_Settei As Boolean
        Dim bl_ItemSingle As Boolean
        Dim bl_ItemMultiSetsu As Boolean
        Dim bl_Renewal As Boolean
        Dim bl_RenewalTubeDiameter As Boolean
        Dim bl_InputHeight As Boolean
        Dim bl_Triple As Boolean
        Dim bl_InputLength As Boolean

        Dim bl_HRUnionJoint As Boolean
        Dim bl_HRBoxTube As Boolean
        Dim bl_SelectBranch As Boolean
        Dim bl_TubeUp As Boolean
        ' Starts True, so with no active document or no active system the edit commands follow
        ' only the page's Can* values; only a read-only active system turns it off.
        Dim bl_Input As Boolean = True

        bl_UnGroup = False

        bl_Group = False
        bl_Property = False
        bl_Settei = False
        bl_ItemSingle = False
        bl_ItemMultiSetsu = False
        bl_Renewal = False
        bl_InputHeight = False
        bl_InputLength = False
        bl_Triple = False

        bl_HRUnionJoint = False
        bl_HRBoxTube = False
        bl_SelectBranch = False
        bl_TubeUp = False


		If _documents.ActiveItem IsNot Nothing Then
			If _activeSystem IsNot Nothing Then
				bl_Input = Not _activeSystem.IsReadOnly
			End If
		End If

		' Reads as "an active page exists"; Undo, redo and the selection scans below all need it.
		If _sdoWrapper.ActivePage Is Nothing = False Then
			Dim page As SdoPage
			page = _sdoWrapper.ActivePage

            Dim bl_SelectsFreeAndSetsu As Boolean = False
            Dim bl_ItemMultiFree As Boolean = False


            ' When input is allowed, copy, paste and delete each follow the matching page
            ' capability, and cut needs both CanCopy and CanDelete because it copies and then
            ' deletes.
            If bl_Input = True Then
                If bl_ItemMultiFree = False Then
                    editCopyMenuItem.Enabled = page.CanCopy
                Else
                    editCopyMenuItem.Enabled = False
                End If

                If bl_ItemMultiFree = False Then
                    editCutMenuItem.Enabled = page.CanCopy And page.CanDelete
                Else
                    editCutMenuItem.Enabled = False
                End If

                If bl_ItemMultiFree = False Then
                    editPasteMenuItem.Enabled = page.CanPaste
                Else
                    editPasteMenuItem.Enabled = False
                End If

                If bl_ItemMultiFree = False Then
                    editDeleteMenuItem.Enabled = page.CanDelete
                Else
                    editDeleteMenuItem.Enabled = False
                End If

            Else
                ' A read-only system disables the four clipboard and delete commands however the
                ' selection looks.
                editCopyMenuItem.Enabled = False
                editCutMenuItem.Enabled = False
                editPasteMenuItem.Enabled = False
                editDeleteMenuItem.Enabled = False
            End If

			' Popup items and tool buttons copy the Edit menu state so all three entry points
			' agree.
			popupCopyMenuItem.Enabled = editCopyMenuItem.Enabled
			editCopyToolButton.Enabled = editCopyMenuItem.Enabled

			popupCutMenuItem.Enabled = editCutMenuItem.Enabled
			editCutToolButton.Enabled = editCutMenuItem.Enabled

			popupPasteMenuItem.Enabled = editPasteMenuItem.Enabled
			editPasteToolButton.Enabled = editPasteMenuItem.Enabled

			popupDeleteMenuItem.Enabled = editDeleteMenuItem.Enabled
			editDeleteToolButton.Enabled = editDeleteMenuItem.Enabled

            ' Undo and redo are not gated by bl_Input, so they follow the page's history even on a
            ' read-only system.
            editUndoMenuItem.Enabled = page.CanUndo
			popupUndoMenuItem.Enabled = editUndoMenuItem.Enabled
			editUndoToolButton.Enabled = editUndoMenuItem.Enabled

			editRedoMenuItem.Enabled = page.CanRedo
			popupRedoMenuItem.Enabled = editRedoMenuItem.Enabled
			editRedoToolButton.Enabled = editRedoMenuItem.Enabled

			' 選択状況検知
			Dim selectedTypes As List(Of ObjectTypeKeys) = New List(Of ObjectTypeKeys)
			Dim bl_HasControlWiringGroupedUnit As Boolean = False
			' Collects the distinct object types of the selected image and text shapes; other
			' shape types add nothing to this list. A selected 室内機 also sets bl_ItemMultiSetsu and
			' records whether any such unit already has a positive ControlWiringGroupKey, and a
			' ヘッダー sets bl_ItemSingle.
			For Each shape As SdoShape In page.Selection
				If shape.ShapeType = SdoShapeTypes.イメージ Then
					Dim objectType As ObjectTypeKeys = GetObjectType(shape.Tag)
					If selectedTypes.Contains(objectType) = False Then
						selectedTypes.Add(objectType)
					End If
					If objectType = ObjectTypeKeys.室内機 Then
                        Dim unit As IndoorUnit = shape.Tag
                        If unit.ControlWiringGroupKey > 0 Then bl_HasControlWiringGroupedUnit = True
                        bl_ItemMultiSetsu = True
                    End If
                    If objectType = ObjectTypeKeys.ヘッダー Then
                        bl_ItemSingle = True
                    End If
                ElseIf shape.ShapeType = SdoShapeTypes.テキスト Then
					Dim objectType As ObjectTypeKeys = GetObjectType(shape.Tag)
					If selectedTypes.Contains(objectType) = False Then
						selectedTypes.Add(objectType)
					End If
				ElseIf shape.ShapeType = SdoShapeTypes.テキスト Then
					Dim objectType As ObjectTypeKeys = GetObjectType(shape.Tag)
					If selectedTypes.Contains(objectType) = False Then
						selectedTypes.Add(objectType)
					End If
				End If
			Next

            ' Counts how many of the three kinds 室外機, 室内機 and 氷蓄熱ユニット appear, not how many shapes.
            ' Three indoor units give 1, so properties are offered; one indoor and one outdoor
            ' unit give 2, so they are not.
            Dim selectedElementsCount As Integer = 0

            If selectedTypes.Contains(ObjectTypeKeys.室外機) Then selectedElementsCount += 1
			If selectedTypes.Contains(ObjectTypeKeys.室内機) Then selectedElementsCount += 1
			If selectedTypes.Contains(ObjectTypeKeys.氷蓄熱ユニット) Then selectedElementsCount += 1
			bl_Property = selectedElementsCount = 1

			' Any link wiring, controller or adapter in the selection turns properties on whatever
			' the count above is.
			If selectedTypes.Contains(ObjectTypeKeys.リンク配線) Or _
				selectedTypes.Contains(ObjectTypeKeys.インテリジェントコントローラ) Or _
				selectedTypes.Contains(ObjectTypeKeys.マルチコントローラ) Or _
				selectedTypes.Contains(ObjectTypeKeys.システムコントローラ) Or _
				selectedTypes.Contains(ObjectTypeKeys.通信アダプタ) Then
				bl_Property = True
			End If

			' A selection whose only type is テキスト also allows properties.
			If selectedTypes.Count = 1 And selectedTypes.Contains(ObjectTypeKeys.テキスト) Then
				bl_Property = True
			End If

			' Grouping is offered only in 操作配線 mode when 室内機 is the only counted kind and more
			' than one shape is selected. Ungrouping is offered whenever some selected indoor unit
			' already has a group key, even for a single shape.
			If _sdoWrapper.InputMode = InputModeTypes.操作配線 AndAlso selectedElementsCount = 1 AndAlso selectedTypes.Contains(ObjectTypeKeys.室内機) Then
                If page.Selection.Count > 1 Then
                    bl_Group = True
                End If

                bl_UnGroup = bl_HasControlWiringGroupedUnit

			End If

			' In 冷媒配管 mode with an active system the branch-selection item is shown, and it is
			' enabled only if some shape on the active page carries a Branch; the loop stops at
			' the first one found.
			If _sdoWrapper.InputMode = InputModeTypes.冷媒配管 Then
				If _activeSystem IsNot Nothing Then
					bl_SelectBranch = True

					Dim bl_BranchExists As Boolean = False
					For Each shape As SdoShape In _sdoActivePage.Shapes
						If TypeOf shape.Tag Is Branch Then
							bl_BranchExists = True
							Exit For
						End If
					Next

					popupSelectBranchMenuItem.Enabled = bl_BranchExists
				End If
			End If

            ' A second pass over every selected shape, of any shape type, sets the popup flags.
            ' Selecting a tube turns on length input and size-up, and the diameter item only when
            ' the active system is in リニューアル operation mode.
            For Each shape As SdoShape In page.Selection
                Select Case GetObjectType(shape.Tag)
                    Case ObjectTypeKeys.氷蓄熱ユニット
                        bl_HRUnionJoint = True
                    Case ObjectTypeKeys.室内機
                        bl_InputHeight = True
                    Case ObjectTypeKeys.配管
                        bl_InputLength = True
                        bl_TubeUp = True
                        If _activeSystem IsNot Nothing Then
                            bl_RenewalTubeDiameter = _activeSystem.OperationMode = OperationModeKeys.リニューアル
                        End If
                    Case ObjectTypeKeys.トリプル
                        bl_Triple = True
                    Case ObjectTypeKeys.インテリジェントコントローラ, ObjectTypeKeys.マルチコントローラ, ObjectTypeKeys.システムコントローラ, ObjectTypeKeys.通信アダプタ
                        bl_Settei = True
                End Select
            Next

            ' Drops only the local reference; the wrapper still holds the page.
            page = Nothing
        Else
            ' No active page: every Edit menu command is disabled, and the mirroring below passes
            ' this on to the popup items and tool buttons.
            editCopyMenuItem.Enabled = False
            editCutMenuItem.Enabled = False
            editPasteMenuItem.Enabled = False
            editDeleteMenuItem.Enabled = False
            editUndoMenuItem.Enabled = False
            editRedoMenuItem.Enabled = False
            editPropertyMenuItem.Enabled = False
        End If

        ' Header-joint auto tubing needs both a ヘッダー and at least one 室内機 in the selection.
        bl_HRBoxTube = bl_ItemSingle And bl_ItemMultiSetsu

		' Repeats the mirroring so the no-page branch also reaches the popup items and tool
		' buttons; with a page it sets the same values again.
		popupCopyMenuItem.Enabled = editCopyMenuItem.Enabled
		editCopyToolButton.Enabled = editCopyMenuItem.Enabled

		popupCutMenuItem.Enabled = editCutMenuItem.Enabled
		editCutToolButton.Enabled = editCutMenuItem.Enabled

		popupPasteMenuItem.Enabled = editPasteMenuItem.Enabled
		editPasteToolButton.Enabled = editPasteMenuItem.Enabled

		popupDeleteMenuItem.Enabled = editDeleteMenuItem.Enabled
		editDeleteToolButton.Enabled = editDeleteMenuItem.Enabled

		popupUndoMenuItem.Enabled = editUndoMenuItem.Enabled
		editUndoToolButton.Enabled = editUndoMenuItem.Enabled

		popupRedoMenuItem.Enabled = editRedoMenuItem.Enabled
		editRedoToolButton.Enabled = editRedoMenuItem.Enabled

		popupRotateTripleMenuItem.Visible = bl_Triple
		popupGroupingMenuItem.Visible = bl_Group
		popupUnGroupingMenuItem.Visible = bl_UnGroup
		popupAutoHeaderJointTubingMenuItem.Visible = bl_HRBoxTube
		' This item is always hidden, whatever the selection.
		popupAutoHRBoxTubingMenuItem.Visible = False
        popupTubeSizeUpMenuItem.Visible = bl_TubeUp
        popupInputLengthMenuItem.Visible = bl_InputLength
        popupInputDiameterMenuItem.Visible = bl_RenewalTubeDiameter
        popupSelectBranchMenuItem.Visible = bl_SelectBranch
		popupInputHeightMenuItem.Visible = bl_InputHeight
		' The separator shows when any item of its group shows. Size-up and diameter are not
		' listed, but both need a selected tube, which also sets bl_InputLength.
		popupLengthHeightSeparator.Visible = bl_InputLength Or bl_InputHeight Or bl_Triple Or bl_Group Or bl_UnGroup Or bl_Settei Or bl_HRUnionJoint Or bl_SelectBranch

		popUpControllerAddressSettingsMenuItem.Visible = bl_Settei

		popupPropertyMenuItem.Visible = bl_Property
		' Overrides the value set in the no-page branch, where bl_Property has stayed False.
		editPropertyMenuItem.Enabled = bl_Property
		popupPropertySeparator.Visible = bl_Property
		' When bl_Property is False the popup item is hidden and keeps its last Enabled value.
		If bl_Property = True Then
			popupPropertyMenuItem.Enabled = editPropertyMenuItem.Enabled
		End If

        popupTubingDetailMenuItem.Visible = bl_HRUnionJoint
    End Sub

	''' <summary>
	''' Recomputes the states just before the Edit menu drops down, so they match the current
	''' selection.
	''' </summary>
	Private Sub editMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles editMenuItem.DropDownOpening
		RefreshEditMenuEnabled()
	End Sub

	''' <summary>
	''' Points the page's active layer at the reserved layer of the current input mode, then starts
	''' right-angle polyline drawing; other input modes leave the active layer as it was.
	''' </summary>
	Private Sub editInputLineMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editInputLineMenuItem.Click
		Select Case _sdoWrapper.InputMode
			Case InputModeTypes.冷媒配管
				_sdoActivePage.ActiveLayerKey = ReservedLayerKeys.RefrigerantTubing
			Case InputModeTypes.操作配線
				_sdoActivePage.ActiveLayerKey = ReservedLayerKeys.ControlWiring
			Case InputModeTypes.電源配線
				_sdoActivePage.ActiveLayerKey = ReservedLayerKeys.PowerSupplyWiring
		End Select
		' Units placed since the view was chosen get their connection points for the line's ends.
		If _activeSystem IsNot Nothing Then _activeSystem.RefreshUnitFunctionPoints(_sdoWrapper.InputMode)
		_sdoActivePage.ActionMode = SdoActionModes.直角ポリライン
	End Sub

	''' <summary>
	''' Cut uses the same trimmed selection as copy, so the text shapes that IsShapeCopyJudgment
	''' deselects are neither copied nor deleted.
	''' </summary>
	Private Sub editCutMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles editCutMenuItem.Click
		Dim corOld As Cursor = System.Windows.Forms.Cursor.Current
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        IsShapeCopyJudgment()

        If _sdoActivePage.CanCopy Then
            _sdoActivePage.Copy()
		End If

		If _sdoActivePage.CanDelete Then
			_sdoActivePage.Delete()
			' All refresh flags are set before AfterEditProcedure so the post-edit processing
			' covers everything a delete can affect; the menus are then refreshed because the Can*
			' values have changed.
			_sdoWrapper.SetRefreshFlg_All(True)
			_sdoWrapper.AfterEditProcedure(True)
			RefreshEditMenuEnabled()
			_sdoActivePage.Draw()
		End If

		System.Windows.Forms.Cursor.Current = corOld
    End Sub

    ''' <summary>
    ''' Copy trims the selection first, so the clipboard never holds the excluded text shapes.
    ''' </summary>
    Private Sub editCopyMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editCopyMenuItem.Click
        IsShapeCopyJudgment()

        If _sdoActivePage.CanCopy Then
            _sdoActivePage.Copy()
        End If
    End Sub

    ''' <summary>
    ''' Deselects Comment text shapes on layer 102 whose status is Normal or one of the tube length
    ''' and renewal text statuses, then copies what is left. Nothing happens when the page cannot
    ''' copy, and comments with any other status stay selected.
    ''' </summary>
    Private Sub IsShapeCopyJudgment()
        Dim mar_Selection As SdoShapeCollection
        Dim num_SelectionIndex As Integer

        If _sdoActivePage.CanCopy Then
            mar_Selection = New SdoShapeCollection

            ' Walks the live selection backwards into a separate collection, so removing shapes
            ' from the selection later does not disturb the loop over the snapshot.
            For num_SelectionIndex = _sdoActivePage.Selection.Count - 1 To 0 Step -1
                mar_Selection.Add(_sdoActivePage.Selection(num_SelectionIndex))
            Next

            For Each shape As SdoShape In mar_Selection
                Dim bl_Point As Boolean = False

                If shape.ShapeType = SdoShapeTypes.テキスト Then
                    If TypeOf shape.Tag Is Comment Then
                        Dim cms_Point As Comment
                        cms_Point = shape.Tag

                        '共通部(コメント固定)

                        'Pattern & Status確認不要
                        Select Case cms_Point.Status
                            Case CommentStatusKeys.Normal
                                '試運転附記の場合
                                ' コピー対象から除外
                                If shape.LayerKey = 102 Then
                                    ' Removes the shape only if it is still selected, and redraws
                                    ' so the deselection shows on screen.
                                    If _sdoActivePage.Selection.Contains(shape.Key) = True Then
                                        _sdoActivePage.Selection.Remove(shape.Key)
                                        _sdoActivePage.Draw()
                                    End If
                                End If

                                'Pattern & Status確認
                            Case CommentStatusKeys.Tube_LengthText, CommentStatusKeys.Tube_RenewalGaz, CommentStatusKeys.Tube_RenewalLiquid, CommentStatusKeys.Tube_RenewalDischarge

                                '配管長の場合　同時にコピー不要
                                If shape.LayerKey = 102 Then
                                    'コピーセレクション内に残っている場合
                                    If _sdoActivePage.Selection.Contains(shape.Key) = True Then
                                        '選択から除外
                                        _sdoActivePage.Selection.Remove(shape.Key)
                                        ' Redraws after each removal, in the same way as the
                                        ' Normal case.
                                        _sdoActivePage.Draw()
                                    End If
                                End If
                        End Select
                    End If
                End If
            Next

            ' Copies the selection as trimmed by the loop above.
            _sdoActivePage.Copy()
        End If

    End Sub

    ''' <summary>
    ''' After paste the same refresh and post-edit sequence as delete runs, since pasted shapes may
    ''' need the same recalculation.
    ''' </summary>
    Private Sub editPasteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editPasteMenuItem.Click
		If _sdoActivePage.CanPaste Then
			Dim corOld As Cursor = System.Windows.Forms.Cursor.Current
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			_sdoActivePage.Paste()
			_sdoWrapper.SetRefreshFlg_All(True)
			_sdoWrapper.AfterEditProcedure(True)
			RefreshEditMenuEnabled()
			_sdoActivePage.Draw()
			System.Windows.Forms.Cursor.Current = corOld
		End If
	End Sub

	Private Sub editDeleteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editDeleteMenuItem.Click
		' Delete runs only in the wrapper's Normal action mode, so it does nothing during link
		' input, text input or any other special mode.
		If _sdoActivePage.CanDelete And _sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal Then
			Dim corOld As Cursor = System.Windows.Forms.Cursor.Current
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			_sdoActivePage.Delete()
			_sdoWrapper.SetRefreshFlg_All(True)
			_sdoWrapper.AfterEditProcedure(True)
			RefreshEditMenuEnabled()
			_sdoActivePage.Draw()
			System.Windows.Forms.Cursor.Current = corOld
		End If
	End Sub

	''' <summary>
	''' AfterEditEventCancel is raised only while Undo runs and is always lowered in Finally. If
	''' Undo throws, the page's whole undo history is cleared, so the failed step cannot be retried
	''' and the refreshed menus then disable undo and redo.
	''' </summary>
	Private Sub editUndoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editUndoMenuItem.Click
		If _sdoActivePage.CanUndo Then
			Dim corOld As Cursor = System.Windows.Forms.Cursor.Current
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			Try
                _activeSystem.AfterEditEventCancel = True
                _sdoActivePage.Undo()
            Catch ex As Exception
                _activeSystem.SdoPage.UndoBuffers.Clear()
            Finally
                _activeSystem.AfterEditEventCancel = False
            End Try
			' Object relations are rebuilt whether the undo succeeded or the history was cleared,
			' before the refresh flags and AfterEditProcedure run.
			_activeSystem.RefreshObjectRelation()
			_sdoWrapper.SetRefreshFlg_All(True)

			' Save直後のUndoだった場合、CommandManager.SetStateDirtyは呼ばれないので
            _sdoWrapper.AfterEditProcedure(True)

			RefreshEditMenuEnabled()
			_sdoActivePage.Draw()
			System.Windows.Forms.Cursor.Current = corOld
		End If
	End Sub

	''' <summary>
	''' Same pattern as undo: flag raised only around Redo, history cleared on failure, relations
	''' rebuilt afterwards.
	''' </summary>
	Private Sub editRedoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRedoMenuItem.Click
		If _sdoActivePage.CanRedo Then
			Dim corOld As Cursor = System.Windows.Forms.Cursor.Current
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			Try
                _activeSystem.AfterEditEventCancel = True
                _sdoActivePage.Redo()
            Catch ex As Exception
                _activeSystem.SdoPage.UndoBuffers.Clear()
            Finally
                _activeSystem.AfterEditEventCancel = False
            End Try

			_activeSystem.RefreshObjectRelation()
			_sdoWrapper.SetRefreshFlg_All(True)

			' Save直後のRedoだった場合、CommandManager.SetStateDirtyは呼ばれないので
            _sdoWrapper.AfterEditProcedure(True)

			RefreshEditMenuEnabled()
			_sdoActivePage.Draw()
			System.Windows.Forms.Cursor.Current = corOld
		End If
	End Sub

	''' <summary>
	''' A single selected link system, controller or communication adapter opens the property view
	''' for that shape; every other case, including a multiple selection, passes Nothing to
	''' ShowProperty.
	''' </summary>
	Private Sub editPropertyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editPropertyMenuItem.Click

		If _sdoActivePage.Selection.Count = 1 Then
			Dim shape As SdoShape
			shape = _sdoActivePage.Selection(0)
			If TypeOf shape.Tag Is LinkSystem Then
				_sdoWrapper.ShowProperty(shape)
				Exit Sub
			ElseIf TypeOf shape.Tag Is IntelligentController Or _
					TypeOf shape.Tag Is MultiController Or _
					TypeOf shape.Tag Is SystemController Or _
					TypeOf shape.Tag Is ComunicationAdapter Then
				_sdoWrapper.ShowProperty(shape)
				Exit Sub
			End If
		End If


		_sdoWrapper.ShowProperty(Nothing)

	End Sub

#End Region

#Region " ポップアップメニュー用 "

	''' <summary>
	''' Grouping changes only wiring group keys, so only the error list is flagged for refresh and
	''' AfterEditProcedure gets False.
	''' </summary>
	Private Sub popupGroupingMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popupGroupingMenuItem.Click
        If _activeSystem IsNot Nothing Then
            _activeSystem.SetControlWiringGroupKey()
            _sdoWrapper.SetRefreshFlg_ErrorList(True)
            _sdoWrapper.AfterEditProcedure(False)
            _sdoActivePage.Draw()
        End If
	End Sub

	''' <summary>
	''' Mirrors grouping: the system clears the group keys, and only the error list is refreshed.
	''' </summary>
	Private Sub popupUnGroupingMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popupUnGroupingMenuItem.Click
        If _activeSystem IsNot Nothing Then
            _activeSystem.ResetControlWiringGroupKey()
            _sdoWrapper.SetRefreshFlg_ErrorList(True)
            _sdoWrapper.AfterEditProcedure(False)
            _sdoActivePage.Draw()
        End If
    End Sub
	''' <summary>
	''' Refreshes the states before the popup opens, so its items match the current selection.
	''' </summary>
	Private Sub popupEditMenuStrip_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles popupEditMenuStrip.Opening
		RefreshEditMenuEnabled()
	End Sub

	''' <summary>
	''' Each popup item forwards to its Edit menu item, so the real handler and its checks run only
	''' once.
	''' </summary>
	Private Sub popupCopyMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupCopyMenuItem.Click
		editCopyMenuItem.PerformClick()
	End Sub

	Private Sub popupCutMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupCutMenuItem.Click
		editCutMenuItem.PerformClick()
	End Sub

	Private Sub popupPasteMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupPasteMenuItem.Click
		editPasteMenuItem.PerformClick()
	End Sub

	Private Sub popupUndoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popupUndoMenuItem.Click
		editUndoMenuItem.PerformClick()
	End Sub

	Private Sub popupRedoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popupRedoMenuItem.Click
		editRedoMenuItem.PerformClick()
	End Sub

	Private Sub popupDeleteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popupDeleteMenuItem.Click
		editDeleteMenuItem.PerformClick()
	End Sub

	Private Sub popupPropertyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles popupPropertyMenuItem.Click
		editPropertyMenuItem.PerformClick()
	End Sub

	Private Sub popupInputLineMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupInputLineMenuItem.Click
		editInputLineMenuItem.PerformClick()
	End Sub


    ''' <summary>
    ''' Acts only on the first selected tube; any other selected tubes are ignored.
    ''' </summary>
    Private Sub popupInputLengthMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupInputLengthMenuItem.Click
        For Each shape As SdoShape In _sdoActivePage.Selection
            If TypeOf shape.Tag Is Tube Then
                _sdoWrapper.EditTubingLength(shape)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Opens the diameter editor for the first selected tube after a warning check on the whole
    ''' system.
    ''' </summary>
    Private Sub popupInputDiameter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupInputDiameterMenuItem.Click

        ' Any tube of the active system with no in-item or no out-item triggers one warning that
        ' the regular size may not display, even when the selected tube itself is connected; the
        ' loop stops after the first warning.
        For Each tubeItem As Tube In _activeSystem.Tubes
            If tubeItem.InItems.Count = 0 Or tubeItem.OutItems.Count = 0 Then
                MessageBox.Show("配管の接続が不完全の為正規サイズが表示できない場合があります。", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit For
            End If
        Next
        ' Only the first selected tube gets the diameter editor.
        For Each shape As SdoShape In _sdoActivePage.Selection
            If TypeOf shape.Tag Is Tube Then
                _sdoWrapper.EditTubingDiameter(shape)
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' The wrapper takes over branch selection from here.
    ''' </summary>
    Private Sub popupSelectBranch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupSelectBranchMenuItem.Click
		_sdoWrapper.SelectBranchStart()
	End Sub

	''' <summary>
	''' Only the first selected indoor unit gets the elevation editor.
	''' </summary>
	Private Sub popupInputHeightMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupInputHeightMenuItem.Click
		For Each shape As SdoShape In _sdoActivePage.Selection
			If TypeOf shape.Tag Is IndoorUnit Then
				_sdoWrapper.EditIndoorUnitElevation(shape)
				Exit Sub
			End If
		Next
	End Sub

    ''' <summary>
    ''' One handler serves all four direction items, and the sender decides the new direction. The
    ''' triple's shape is replaced rather than rotated, and both steps go into a single undo buffer
    ''' so one Undo restores the old orientation. Only the first selected TripleBranch is handled,
    ''' followed by a notice.
    ''' </summary>
    Private Sub popupRotateTripleMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupRotateTripleLeftMenuItem.Click, popupRotateTripleTopMenuItem.Click, popupRotateTripleRightMenuItem.Click, popupRotateTripleBottomMenuItem.Click
		For Each shape As SdoShape In _sdoActivePage.Selection
			If TypeOf shape.Tag Is TripleBranch Then
				' The pin is kept before the shape is removed, so the new image is placed at the
				' same point.
				Dim pinPoint As SdoPoint = shape.Pin
				Dim undoBuffer As SdoUndoBuffer

				' The buffer is opened before removal so the Delete entry refers to the shape
				' while it still exists.
				undoBuffer = _sdoActivePage.UndoBuffers.Add()
				undoBuffer.AddShape(SdoUndoActionTypes.Delete, shape.Key, False)

				_sdoActivePage.Shapes.Remove(shape, True)

                ' The model object survives the shape's removal; only its direction and shape link
                ' change.
                Dim tripleItem As TripleBranch = shape.Tag
                If sender Is popupRotateTripleLeftMenuItem Then
                    tripleItem.Direction = BranchDirectionKeys.Left
                ElseIf sender Is popupRotateTripleTopMenuItem Then
                    tripleItem.Direction = BranchDirectionKeys.Top
                ElseIf sender Is popupRotateTripleRightMenuItem Then
                    tripleItem.Direction = BranchDirectionKeys.Right
                ElseIf sender Is popupRotateTripleBottomMenuItem Then
                    tripleItem.Direction = BranchDirectionKeys.Bottom
				End If
                ' The new image comes from the triple's image key for its new direction and goes
                ' on the Accessories layer; setting Tag links it back, so the selection scans and
                ' GetObjectType still find the triple.
                tripleItem.Shape = _sdoWrapper.SpgAddSdoImageShape(_sdoActivePage.Shapes, pinPoint, tripleItem.GetImageKey, ObjectTypeKeys.トリプル, ReservedLayerKeys.Accessories)
                tripleItem.Shape.Tag = tripleItem

                undoBuffer.AddShape(SdoUndoActionTypes.Add, tripleItem.Shape.Key, False)

				' Every refresh flag is set and then the branch flag is cleared, so
				' AfterEditProcedure refreshes everything except what that flag controls.
				_sdoWrapper.SetRefreshFlg_All(True)

				_sdoWrapper.SetRefreshFlg_Branch(False)
				_sdoWrapper.AfterEditProcedure(False)
				_sdoActivePage.Draw()

                RefreshEditMenuEnabled()

				' ダイアログ表示
				Dim mes_Pattern As String = _root.TextManager.GetText(27402) + vbCrLf + _root.TextManager.GetText(27403)
                MessageBox.Show(mes_Pattern, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

				Exit Sub
			End If
		Next
	End Sub

#End Region

#Region " ツールボタン用 "

	''' <summary>
	''' Tool buttons forward to the Edit menu items, the same as the popup items.
	''' </summary>
	Private Sub editCopyToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCopyToolButton.Click
		editCopyMenuItem.PerformClick()
	End Sub

	Private Sub editCutToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editCutToolButton.Click
		editCutMenuItem.PerformClick()
	End Sub

	Private Sub editPasteToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editPasteToolButton.Click
		editPasteMenuItem.PerformClick()
	End Sub

	Private Sub editDeleteToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editDeleteToolButton.Click
		editDeleteMenuItem.PerformClick()
	End Sub
	Private Sub editUndoToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editUndoToolButton.Click
		editUndoMenuItem.PerformClick()
    End Sub

	Private Sub editRedoToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editRedoToolButton.Click
		editRedoMenuItem.PerformClick()
	End Sub
#End Region

#End Region

#Region " View Argent "

	''' <summary>
	''' Acts as a radio group over three view items: the clicked item is checked, and the other two
	''' items and their tool buttons are cleared. The clicked item's own tool button is not set
	''' here; the tool-button handlers and InputModeChanged set it.
	''' </summary>
	Private Sub viewInputModeMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewRefrigerantTubingMenuItem.Click, viewControlWiringMenuItem.Click, viewPowerSupplyMenuItem.Click
		Dim selectedItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)

		Dim wasChecked As Boolean = selectedItem.Checked
		selectedItem.Checked = True

        If sender Is viewRefrigerantTubingMenuItem Then
            viewControlWiringMenuItem.Checked = False
            viewPowerSupplyMenuItem.Checked = False
            viewControlWiringToolButton.Checked = False
            viewPowerSupplyWiringToolButton.Checked = False
            ' Setting InputMode on the wrapper is what changes how later drawing and menu checks
            ' behave.
            _sdoWrapper.InputMode = InputModeTypes.冷媒配管

        ElseIf sender Is viewControlWiringMenuItem Then
            viewRefrigerantTubingMenuItem.Checked = False
            viewPowerSupplyMenuItem.Checked = False
            viewRefrigerantTubingToolButton.Checked = False
            viewPowerSupplyWiringToolButton.Checked = False
            _sdoWrapper.InputMode = InputModeTypes.操作配線

        ElseIf sender Is viewPowerSupplyMenuItem Then
            viewRefrigerantTubingMenuItem.Checked = False
            viewControlWiringMenuItem.Checked = False
            viewRefrigerantTubingToolButton.Checked = False
            viewControlWiringToolButton.Checked = False
            _sdoWrapper.InputMode = InputModeTypes.電源配線

        End If

		' Connection points depend on the input mode, so they are rebuilt for the new mode before
		' the page redraws.
		If _activeSystem IsNot Nothing Then
			_activeSystem.RefreshUnitFunctionPoints(_sdoWrapper.InputMode)
        End If

        If _sdoActivePage IsNot Nothing Then _sdoActivePage.Draw()

    End Sub

	''' <summary>
	''' Toggles the check and lets RefreshClientAreaState lay out the panels from the menu check
	''' states.
	''' </summary>
	Private Sub viewToolboxMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewToolboxMenuItem.Click
		viewToolboxMenuItem.Checked = Not viewToolboxMenuItem.Checked
		RefreshClientAreaState()
	End Sub

	''' <summary>
	''' Closing the panel goes through the menu item so its check stays in step with the panel.
	''' </summary>
	Private Sub toolboxClosePanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolboxClosePanel.Click
		viewToolboxMenuItem.PerformClick()
	End Sub

	Private Sub viewErrorListMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewErrorListMenuItem.Click
		viewErrorListMenuItem.Checked = Not viewErrorListMenuItem.Checked
		RefreshClientAreaState()
	End Sub

	Private Sub errorListClosePanel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles errorListClosePanel.Click
		viewErrorListMenuItem.PerformClick()
	End Sub

	Private Sub viewInfoMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewInfoMenuItem.Click
		viewInfoMenuItem.Checked = Not viewInfoMenuItem.Checked
		RefreshClientAreaState()
	End Sub

	''' <summary>
	''' Switches the page to hand scrolling; other handlers change ActionMode, not OperationMode.
	''' </summary>
	Private Sub viewScrollMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles viewScrollMenuItem.Click
		_sdoActivePage.OperationMode = SdoOperationModes.HandScroll
	End Sub

	''' <summary>
	''' Opens the dialog without blocking, centred over the main window by integer division. For a
	''' window 1000 wide and a dialog 400 wide, Left is the window's Left plus 300. Setting Owner
	''' keeps the dialog above the main window.
	''' </summary>
	Private Sub renewalInfoMenuIten_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenewalInfoMenuItem.Click
		Dim btnPush As New DialogObjects.RenewalInfoDialog(_root)

		btnPush.StartPosition = FormStartPosition.Manual
		btnPush.Left = Me.Left + (((Me.Width - btnPush.Width) \ 2))
		btnPush.Top = Me.Top + (((Me.Height - btnPush.Height) \ 2))

        btnPush.Owner = Me
        btnPush.Show()
    End Sub

	Private Sub infoClosePanel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles infoClosePanel.Click
		viewInfoMenuItem.PerformClick()
	End Sub

#End Region

#Region " System Argent "

	''' <summary>
	''' 系統を追加します。プロパティダイアログをキャンセルした場合は追加しません。
	''' </summary>
	Private Sub editSystemAddMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSystemAddMenuItem.Click, systemAddMenuItem.Click
		' The new system is added first under a unique name built from a text resource. If the
		' dialog is cancelled it is removed again, so cancelling leaves the collection as it was.
		If _root.ActiveDocument Is Nothing Then Exit Sub
		MenuClickPreRoutine()
		Dim systems As TubingSystems = _root.ActiveDocument.TubingSystems
		Dim ts As TubingSystem = systems.Add(systems.GetUniqueText(_root.TextManager.GetText(27200)))
		Dim dialog As New DialogObjects.systemPropertyDialog(_root, ts)
		If dialog.ShowDialog(Me) = DialogResult.OK Then
			' The entered data is copied into the system before the tabs and pages are rebuilt,
			' and only then is the system activated.
			dialog.ReflectionInputData(ts)
			RefreshSystemTabAndSdoPages(False)
			ts.Activate()
			RefreshTitle()
		Else
			systems.Remove(ts)
		End If
		dialog.Dispose()
	End Sub

	''' <summary>
	''' アクティブな系統を確認の上で削除します。
	''' </summary>
	Private Sub editSystemDeleteMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSystemDeleteMenuItem.Click, systemRemoveMenuItem.Click
		' The confirmation shows the system's name, and Cancel is the default button.
		If _activeSystem Is Nothing Then Exit Sub
		MenuClickPreRoutine()
		Dim ts As TubingSystem = _activeSystem
		If MessageBox.Show(ts.Text, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) <> DialogResult.OK Then Exit Sub

		' The tab, the drawing page and the system are removed in that order, and the active
		' system is then cleared so the rebuild does not keep a removed system.
		systemC1DockingTab.TabPages.Remove(ts.TabPage)
		If ts.SdoPage IsNot Nothing Then _sdoWrapper.Pages.Remove(ts.SdoPage)
		_root.ActiveDocument.TubingSystems.Remove(ts)
		_root.ActiveDocument.TubingSystems.ActiveSystem = Nothing
		RefreshSystemTabAndSdoPages(False)
		RefreshTitle()
		RefreshMenuItems()
	End Sub

	''' <summary>
	''' アクティブな系統を図形ごと複写した系統を追加します。
	''' </summary>
	Private Sub editSystemCopyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSystemCopyMenuItem.Click, systemCopyMenuItem.Click
		' Duplicates the active system, shapes included, under a unique name derived from the
		' source's name.
		If _activeSystem Is Nothing Then Exit Sub
		MenuClickPreRoutine()
		Dim source As TubingSystem = _activeSystem
		Dim systems As TubingSystems = _root.ActiveDocument.TubingSystems
		Dim ts As TubingSystem = systems.Add(systems.GetUniqueText(source.Text))
		Dim text As String = ts.Text
		' The page is created before Import so the copied content has a page to go on.
		ts.SdoPage = _sdoWrapper.AddSdoPage(ts, ts.TabPage)
		ts.Import(source, False, True)
		' Restores the unique name in case Import replaced it with the source's text.
		ts.Text = text
		RefreshSystemTabAndSdoPages(False)
		ts.Activate()
		_sdoWrapper.SetRefreshFlg_All(True)
		_sdoWrapper.AfterEditProcedure(False)
		_sdoActivePage.Draw()
		RefreshTitle()
	End Sub

	''' <summary>
	''' アクティブな系統のプロパティを編集します。
	''' </summary>
	Private Sub editSystemPropertyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles editSystemPropertyMenuItem.Click, systemPropertyMenuItem.Click, systemC1DockingTab.DoubleClick
		' Also runs on a double-click of the system tabs.
		If _activeSystem Is Nothing Then Exit Sub
		MenuClickPreRoutine()
		Dim ts As TubingSystem = _activeSystem
		Dim oldBlockCount As Integer = ts.CanvasBlockCount
		Dim dialog As New DialogObjects.systemPropertyDialog(_root, ts)
		If dialog.ShowDialog(Me) = DialogResult.OK Then
			dialog.ReflectionInputData(ts)
			ts.TabPage.Text = ts.Text
			' The draw area is rebuilt only when the canvas block count changed; the tab text
			' follows the name either way.
			If ts.CanvasBlockCount <> oldBlockCount Then
				_sdoWrapper.RefreshDrawArea(ts.SdoPage)
			End If
			_sdoWrapper.AfterEditProcedure(True)
			_sdoActivePage.Draw()
			RefreshTitle()
		End If
		dialog.Dispose()
	End Sub

	Private Sub systemC1DockingTab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles systemC1DockingTab.SelectedIndexChanged
		' Only a system of the active document is activated; tabs of a closed document may still
		' be selected while the tabs are rebuilt.
		If _root.ActiveDocument IsNot Nothing AndAlso systemC1DockingTab.SelectedTab IsNot Nothing AndAlso TypeOf systemC1DockingTab.SelectedTab.Tag Is TubingSystem Then
			Dim ts As TubingSystem = CType(systemC1DockingTab.SelectedTab.Tag, TubingSystem)
			' The IndexOf check skips systems that are no longer in the active document.
			If _root.ActiveDocument.TubingSystems.IndexOf(ts) >= 0 Then ts.Activate()
		End If
	End Sub

	Private Sub systemC1DockingTab_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles systemC1DockingTab.MouseClick
		' The tab context menu opens at the click point, and only when a system is active.
		If e.Button = MouseButtons.Right AndAlso _activeSystem IsNot Nothing Then
			systemTabContextMenuStrip.Show(systemC1DockingTab, e.Location)
		End If
	End Sub

#End Region

#Region " Drawing Argent "

	''' <summary>
	''' 機器ツリーのクリック：入力モードの切替、リンク・テキスト入力、機器の配置を開始します。
	''' </summary>
	Private Sub equipmentTreeView_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles equipmentTreeView.NodeMouseClick
		' Only left clicks on nodes that carry a tag are handled, and nothing happens when there
		' is no active system or it is read-only.
		If e.Button <> MouseButtons.Left OrElse e.Node.Tag Is Nothing Then Exit Sub
		If _activeSystem Is Nothing OrElse _activeSystem.IsReadOnly Then Exit Sub
		equipmentTreeView.SelectedNode = e.Node

		' Line nodes first switch the view, so InputMode is set, and then start line input, which
		' picks the layer from that mode. Link and text nodes only change the wrapper's action
		' mode, and any other tag starts placing that user shape.
		If TypeOf e.Node.Tag Is InputModeTypes Then
			Select Case CType(e.Node.Tag, InputModeTypes)
				Case InputModeTypes.冷媒配管
					viewRefrigerantTubingMenuItem.PerformClick()
					editInputLineMenuItem.PerformClick()
				Case InputModeTypes.操作配線
					viewControlWiringMenuItem.PerformClick()
					editInputLineMenuItem.PerformClick()
				Case InputModeTypes.電源配線
					viewPowerSupplyMenuItem.PerformClick()
					editInputLineMenuItem.PerformClick()
				Case InputModeTypes.リンク
					_sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.リンク入力
				Case InputModeTypes.テキスト
					_sdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.テキスト入力
			End Select
		Else
			_sdoWrapper.StartUserShapeMode(e.Node.Tag)
		End If
	End Sub

	''' <summary>
	''' The button checks itself because the view handler clears only the other two buttons.
	''' </summary>
	Private Sub viewRefrigerantTubingToolButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewRefrigerantTubingToolButton.Click
		viewRefrigerantTubingToolButton.Checked = True
		viewRefrigerantTubingMenuItem.PerformClick()
	End Sub

	Private Sub viewControlWiringToolButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewControlWiringToolButton.Click
		viewControlWiringToolButton.Checked = True
		viewControlWiringMenuItem.PerformClick()
	End Sub

	Private Sub viewPowerSupplyWiringToolButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewPowerSupplyWiringToolButton.Click
		viewPowerSupplyWiringToolButton.Checked = True
		viewPowerSupplyMenuItem.PerformClick()
	End Sub

	''' <summary>
	''' 入力モードが変わった場合に、表示メニューとツールボタンのチェックを合わせます。
	''' </summary>
	Private Sub _sdoWrapper_InputModeChanged(ByVal newMode As InputModeTypes) Handles _sdoWrapper.InputModeChanged
		' Resets all six checks from the new mode, so mode changes made elsewhere are also shown.
		viewRefrigerantTubingMenuItem.Checked = (newMode = InputModeTypes.冷媒配管)
		viewRefrigerantTubingToolButton.Checked = viewRefrigerantTubingMenuItem.Checked
		viewControlWiringMenuItem.Checked = (newMode = InputModeTypes.操作配線)
		viewControlWiringToolButton.Checked = viewControlWiringMenuItem.Checked
		viewPowerSupplyMenuItem.Checked = (newMode = InputModeTypes.電源配線)
		viewPowerSupplyWiringToolButton.Checked = viewPowerSupplyMenuItem.Checked
	End Sub

	''' <summary>
	''' 表示ページが変わった場合に、ページとタブの選択を合わせます。
	''' </summary>
	Private Sub _sdoWrapper_ActivePageChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sdoWrapper.ActivePageChanged
		' Keeps _sdoActivePage equal to the wrapper's page, which the edit handlers rely on. The
		' tab is changed only when it differs and still belongs to the control, and the zoom box
		' shows the page zoom rounded to a whole percent.
		_sdoActivePage = _sdoWrapper.ActivePage
		If _sdoActivePage IsNot Nothing AndAlso TypeOf _sdoActivePage.Tag Is TubingSystem Then
			Dim tabPage As C1.Win.C1Command.C1DockingTabPage = CType(_sdoActivePage.Tag, TubingSystem).TabPage
			If systemC1DockingTab.SelectedTab IsNot tabPage AndAlso systemC1DockingTab.TabPages.Contains(tabPage) Then
				systemC1DockingTab.SelectedTab = tabPage
			End If
			zoomToolStripComboBox.Text = _sdoActivePage.Zoom.ToString("0") & "%"
		End If
		RefreshEditMenuEnabled()
	End Sub

	''' <summary>
	''' One handler serves both action-mode changes and shape selection.
	''' </summary>
	Private Sub _sdoWrapper_ActionModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sdoWrapper.ActionModeChanged, _sdoWrapper.ShapeSelected
		RefreshEditMenuEnabled()
	End Sub

	''' <summary>
	''' The menus are refreshed before the popup opens at the current mouse screen position.
	''' </summary>
	Private Sub _sdoWrapper_ShowContextMenu(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles _sdoWrapper.ShowContextMenu
		RefreshEditMenuEnabled()
		popupEditMenuStrip.Show(Control.MousePosition)
	End Sub

	Private Sub _sdoWrapper_RefreshStatusMessage(ByVal message As String) Handles _sdoWrapper.RefreshStatusMessage
		messageStatusLabel.Text = message
	End Sub

	''' <summary>
	''' Rebuilds the component tree when the wrapper asks for it.
	''' </summary>
	Private Sub _sdoWrapper_RefreshToolBox() Handles _sdoWrapper.RefreshToolBox
		RefreshComponentTreeView()
	End Sub

	Private Sub _sdoWrapper_ZoomChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sdoWrapper.ZoomChanged
		' Only the displayed text changes, e.g. "125%".
		zoomToolStripComboBox.Text = _sdoActivePage.Zoom.ToString("0") & "%"
	End Sub

	''' <summary>
	''' 表示倍率：0 は全体表示、-1 は系統全体、その他は倍率（％）。
	''' </summary>
	Private Sub zoomToolStripComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles zoomToolStripComboBox.SelectedIndexChanged
		' TryCast ignores items that are not ZoomItem. -1 is checked first: it zooms to a square
		' from the origin of 200 units per canvas block, so 10 blocks give 2000 by 2000, and 10
		' blocks are also used when no system is active.
		Dim item As ZoomItem = TryCast(zoomToolStripComboBox.SelectedItem, ZoomItem)
		If item Is Nothing OrElse _sdoActivePage Is Nothing Then Exit Sub
		If item.ZoomValue = -1 Then
			Dim size As Double = 200 * If(_activeSystem Is Nothing, 10, _activeSystem.CanvasBlockCount)
			_sdoActivePage.ZoomArea(New SdoRectRegion(0, 0, size, size))
		ElseIf item.ZoomAll Then
			_sdoActivePage.ZoomAll()
		Else
			_sdoActivePage.SetZoom(item.ZoomValue)
		End If
	End Sub

	''' <summary>
	''' 倍率の直接入力：Enter で入力した数値（％）に拡大します。
	''' </summary>
	Private Sub zoomToolStripComboBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles zoomToolStripComboBox.KeyDown
		' On Enter the percent sign and spaces are removed and the rest is parsed with the current
		' culture, so "150 %" gives 150. Text that does not parse, and zero or negative values,
		' are ignored, and Enter is marked handled either way.
		If e.KeyCode = Keys.Enter Then
			Dim value As Double
			If _sdoActivePage IsNot Nothing AndAlso Double.TryParse(zoomToolStripComboBox.Text.Replace("%", "").Trim, value) AndAlso value > 0 Then
				_sdoActivePage.SetZoom(value)
			End If
			e.Handled = True
		End If
	End Sub

	Private Sub zoomToolStripComboBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles zoomToolStripComboBox.KeyPress
		' Only digits, the percent sign, the decimal point and editing keys are typed in.
		If Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar <> "%"c AndAlso e.KeyChar <> "."c AndAlso Not Char.IsControl(e.KeyChar) Then
			' Marking the key handled drops the character from the box.
			e.Handled = True
		End If
	End Sub

#End Region

End Class
