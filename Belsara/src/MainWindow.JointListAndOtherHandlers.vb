' Holds event handlers of the main window. The largest, UpdateJointList, fills the joint list
' views with grouped parts of the active tubing system. The other handlers cover tube size-up
' cycling, controller address and link-system dialogs, automatic header joint tubing, layer
' toggles, new/old branch switching, manager-mode login, help and error-list navigation. They
' share the form's _root, _activeSystem, _sdoActivePage and _sdoWrapper. Edits follow one fixed
' order: set refresh flags on _sdoWrapper, call AfterEditProcedure, then redraw the page. With
' Option Strict Off, Object values such as shape Tags and IIf results are converted implicitly on
' assignment.
Option Strict Off
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.DrawingObjects.BaseCollections
Imports Belsara.DocumentObjects

Partial Friend Class MainWindow
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Forwards the toolbar click to the menu item, so the toolbar button and the menu command run
    ''' the same handler.
    ''' </summary>
    Private Sub toolTableEditToolButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolTableEditToolButton.Click
        toolTableEditMenuItem.PerformClick()
    End Sub

    ''' <summary>
    '''  継手リストを更新します
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub UpdateJointList()

        ' The joint list is rebuilt from scratch on every call. A UnitListManager that holds only
        ' the active system produces keyed items, and each item becomes one row, grouped by object
        ' type. For an Eq1600 system the view is rebuilt again from the Eq1600 lists, and a second
        ' view is filled too.
        With jointListView
            ' BeginUpdate suspends repainting until the matching EndUpdate below, so the view is
            ' not redrawn once per added row. The pair must stay balanced on every path.
            .BeginUpdate()
            ' Both items and groups are cleared, so no empty group header from an earlier call
            ' stays behind. With no active system the view is left empty.
            .Items.Clear()
            .Groups.Clear()

            If Not _activeSystem Is Nothing Then
                ' A fresh manager gets only the active system, so JointList covers that one
                ' system. UpdateUnitList has to run after the system is added and before JointList
                ' is read.
                Dim unitList As New UnitListManager(_root)
                '現在のシステムを努力AIに設定する（継手情報を工事モードから取得する）
                unitList.TubingSystems.Add(_activeSystem.Key, _activeSystem)
                unitList.UpdateUnitList()

                ' Each group is created lazily the first time its object type appears. Only types
                ' that are present get a header, and headers appear in the order their types are
                ' first met.
                Dim branchListGroup As ListViewGroup = Nothing
                Dim headerListGroup As ListViewGroup = Nothing
                Dim ballvalveListGroup As ListViewGroup = Nothing
                Dim gaspipeKitListGroup As ListViewGroup = Nothing
                Dim eeeValveListGroup As ListViewGroup = Nothing
                Dim electValveListGroup As ListViewGroup = Nothing
                Dim gatherElectValveListGroup As ListViewGroup = Nothing
                Dim reducerListGroup As ListViewGroup = Nothing
                Dim cleanupEmbeddedOnListGroup As ListViewGroup = Nothing
                Dim cleanupListGroup As ListViewGroup = Nothing

                For Each kvp As KeyValuePair(Of Integer, UnitListItem) In unitList.JointList
                    Dim objectType As ObjectTypeKeys
                    Dim objectIndex As Integer
                    ' SeparateKey splits the dictionary's integer key into an object type and an
                    ' index, both returned through the ByRef arguments.
                    unitList.SeparateKey(kvp.Key, objectType, objectIndex)

                    Dim viewListItem As ListViewItem = Nothing
                    ' Reducer rows are numbered with the index taken from the key. Every other row
                    ' uses the item's zero-based Index plus one. For example, Index 0 with model
                    ' "X" gives "[1] X", and a reducer whose key index is 3 gives "[3] X".
                    If objectType = ObjectTypeKeys.レデューサー Then
                        viewListItem = .Items.Add("[" & objectIndex.ToString & "] " & kvp.Value.ModelName)
                    Else
                        viewListItem = .Items.Add("[" & (kvp.Value.Index + 1).ToString & "] " & kvp.Value.ModelName)
                    End If
                    ' An object type not listed below leaves the row without a group, and the
                    ' ListView shows it under its default group.
                    Select Case objectType
                        Case ObjectTypeKeys.分岐菅
                            If branchListGroup Is Nothing Then
                                branchListGroup = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_分岐管))
                                .Groups.Add(branchListGroup)
                            End If
                            viewListItem.Group = branchListGroup
                        Case ObjectTypeKeys.ヘッダー
                            If headerListGroup Is Nothing Then
                                headerListGroup = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ヘッダー))
                                .Groups.Add(headerListGroup)
                            End If
                            viewListItem.Group = headerListGroup
                        Case ObjectTypeKeys.ボールバルブ
                            If ballvalveListGroup Is Nothing Then
                                ballvalveListGroup = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ボールバルブ))
                                .Groups.Add(ballvalveListGroup)
                            End If
                            viewListItem.Group = ballvalveListGroup
                        Case ObjectTypeKeys.ガス管弁キット
                            If gaspipeKitListGroup Is Nothing Then
                                gaspipeKitListGroup = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ガス管弁キット))
                                .Groups.Add(gaspipeKitListGroup)
                            End If
                            viewListItem.Group = gaspipeKitListGroup
                        Case ObjectTypeKeys.EEEバルブ
                            If eeeValveListGroup Is Nothing Then
                                eeeValveListGroup = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_EEEバルブ))
                                .Groups.Add(eeeValveListGroup)
                            End If
                            viewListItem.Group = eeeValveListGroup
                        Case ObjectTypeKeys.電磁弁
                            If electValveListGroup Is Nothing Then
                                electValveListGroup = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_電磁弁))
                                .Groups.Add(electValveListGroup)
                            End If
                            viewListItem.Group = electValveListGroup
                        Case ObjectTypeKeys.集合電磁弁
                            If gatherElectValveListGroup Is Nothing Then
                                gatherElectValveListGroup = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_集合電磁弁))
                                .Groups.Add(gatherElectValveListGroup)
                            End If
                            viewListItem.Group = gatherElectValveListGroup
                        Case ObjectTypeKeys.レデューサー
                            'レデューサー
                            If reducerListGroup Is Nothing Then
                                reducerListGroup = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_レデューサー))
                                .Groups.Add(reducerListGroup)
                            End If
                            viewListItem.Group = reducerListGroup
                        Case ObjectTypeKeys.内蔵式洗浄レス配管キット    '内蔵式
                            If cleanupEmbeddedOnListGroup Is Nothing Then
                                cleanupEmbeddedOnListGroup = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_内蔵式洗浄レス配管))
                                .Groups.Add(cleanupEmbeddedOnListGroup)
                            End If
                            viewListItem.Group = cleanupEmbeddedOnListGroup
                        Case ObjectTypeKeys.洗浄レス配管キット
                            If cleanupListGroup Is Nothing Then
                                cleanupListGroup = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_洗浄レス配管))
                                .Groups.Add(cleanupListGroup)
                            End If
                            viewListItem.Group = cleanupListGroup
                    End Select
                    ' Reducer rows get no second column. Other rows show the value the item holds
                    ' for the active system's key.
                    If objectType <> ObjectTypeKeys.レデューサー Then
                        viewListItem.SubItems.Add(kvp.Value(_activeSystem.Key).ToString)
                    End If
                Next kvp
            End If
            .EndUpdate()
        End With

        ' For an Eq1600 system, RefreshEq1600TubesAndBranches runs first so that the managers
        ' built afterwards see its results. jointListView is then refilled from Eq1600JointList1,
        ' replacing the rows built above, and jointListView2 from Eq1600JointList2. jointListView2
        ' is touched only on this path.
        If Not _activeSystem Is Nothing AndAlso _activeSystem.IsUXEquipment1600 Then
            _activeSystem.RefreshEq1600TubesAndBranches()

            With jointListView
                .BeginUpdate()
                .Items.Clear()
                .Groups.Clear()

                If Not _activeSystem Is Nothing Then
                    ' A new manager is created after the Eq1600 refresh, so its lists are built
                    ' from the refreshed tubes and branches.
                    Dim unitList As New UnitListManager(_root)
                    unitList.TubingSystems.Add(_activeSystem.Key, _activeSystem)
                    unitList.UpdateUnitList()

                    Dim branchListGroup1 As ListViewGroup = Nothing
                    Dim headerListGroup1 As ListViewGroup = Nothing
                    Dim ballvalveListGroup1 As ListViewGroup = Nothing
                    Dim gaspipeKitListGroup1 As ListViewGroup = Nothing
                    Dim eeeValveListGroup1 As ListViewGroup = Nothing
                    Dim electValveListGroup1 As ListViewGroup = Nothing
                    Dim gatherElectValveListGroup1 As ListViewGroup = Nothing
                    Dim reducerListGroup1 As ListViewGroup = Nothing
                    Dim cleanupEmbeddedOnListGroup1 As ListViewGroup = Nothing
                    Dim cleanupListGroup1 As ListViewGroup = Nothing

                    ' Same grouping and numbering rules as the main loop, but the rows come from
                    ' Eq1600JointList1. The group variables are local to this block, so new groups
                    ' are created for the cleared view.
                    For Each kvp As KeyValuePair(Of Integer, UnitListItem) In unitList.Eq1600JointList1
                        Dim objectType As ObjectTypeKeys
                        Dim objectIndex As Integer
                        unitList.SeparateKey(kvp.Key, objectType, objectIndex)

                        Dim viewListItem As ListViewItem = Nothing
                        If objectType = ObjectTypeKeys.レデューサー Then
                            viewListItem = .Items.Add("[" & objectIndex.ToString & "] " & kvp.Value.ModelName)
                        Else
                            viewListItem = .Items.Add("[" & (kvp.Value.Index + 1).ToString & "] " & kvp.Value.ModelName)
                        End If
                        Select Case objectType
                            Case ObjectTypeKeys.分岐菅
                                If branchListGroup1 Is Nothing Then
                                    branchListGroup1 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_分岐管))
                                    .Groups.Add(branchListGroup1)
                                End If
                                viewListItem.Group = branchListGroup1
                            Case ObjectTypeKeys.ヘッダー
                                If headerListGroup1 Is Nothing Then
                                    headerListGroup1 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ヘッダー))
                                    .Groups.Add(headerListGroup1)
                                End If
                                viewListItem.Group = headerListGroup1
                            Case ObjectTypeKeys.ボールバルブ
                                If ballvalveListGroup1 Is Nothing Then
                                    ballvalveListGroup1 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ボールバルブ))
                                    .Groups.Add(ballvalveListGroup1)
                                End If
                                viewListItem.Group = ballvalveListGroup1
                            Case ObjectTypeKeys.ガス管弁キット
                                If gaspipeKitListGroup1 Is Nothing Then
                                    gaspipeKitListGroup1 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ガス管弁キット))
                                    .Groups.Add(gaspipeKitListGroup1)
                                End If
                                viewListItem.Group = gaspipeKitListGroup1
                            Case ObjectTypeKeys.EEEバルブ
                                If eeeValveListGroup1 Is Nothing Then
                                    eeeValveListGroup1 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_EEEバルブ))
                                    .Groups.Add(eeeValveListGroup1)
                                End If
                                viewListItem.Group = eeeValveListGroup1
                            Case ObjectTypeKeys.電磁弁
                                If electValveListGroup1 Is Nothing Then
                                    electValveListGroup1 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_電磁弁))
                                    .Groups.Add(electValveListGroup1)
                                End If
                                viewListItem.Group = electValveListGroup1
                            Case ObjectTypeKeys.集合電磁弁
                                If gatherElectValveListGroup1 Is Nothing Then
                                    gatherElectValveListGroup1 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_集合電磁弁))
                                    .Groups.Add(gatherElectValveListGroup1)
                                End If
                                viewListItem.Group = gatherElectValveListGroup1
                            Case ObjectTypeKeys.レデューサー
                                'レデューサー
                                If reducerListGroup1 Is Nothing Then
                                    reducerListGroup1 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_レデューサー))
                                    .Groups.Add(reducerListGroup1)
                                End If
                                viewListItem.Group = reducerListGroup1
                            Case ObjectTypeKeys.内蔵式洗浄レス配管キット    '内蔵式
                                If cleanupEmbeddedOnListGroup1 Is Nothing Then
                                    cleanupEmbeddedOnListGroup1 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_内蔵式洗浄レス配管))
                                    .Groups.Add(cleanupEmbeddedOnListGroup1)
                                End If
                                viewListItem.Group = cleanupEmbeddedOnListGroup1
                            Case ObjectTypeKeys.洗浄レス配管キット
                                If cleanupListGroup1 Is Nothing Then
                                    cleanupListGroup1 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_洗浄レス配管))
                                    .Groups.Add(cleanupListGroup1)
                                End If
                                viewListItem.Group = cleanupListGroup1
                        End Select
                        If objectType <> ObjectTypeKeys.レデューサー Then
                            viewListItem.SubItems.Add(kvp.Value(_activeSystem.Key).ToString)
                        End If
                    Next kvp
                End If
                .EndUpdate()
            End With

            With jointListView2
                .BeginUpdate()
                .Items.Clear()
                .Groups.Clear()

                If Not _activeSystem Is Nothing Then
                    ' A separate manager fills the second view. Its lists are computed
                    ' independently of the one used for jointListView.
                    Dim unitList As New UnitListManager(_root)
                    '現在のシステムを努力AIに設定する（継手情報を工事モードから取得する）
                    unitList.TubingSystems.Add(_activeSystem.Key, _activeSystem)
                    unitList.UpdateUnitList()

                    Dim branchListGroup2 As ListViewGroup = Nothing
                    Dim headerListGroup2 As ListViewGroup = Nothing
                    Dim ballvalveListGroup2 As ListViewGroup = Nothing
                    Dim gaspipeKitListGroup2 As ListViewGroup = Nothing
                    Dim eeeValveListGroup2 As ListViewGroup = Nothing
                    Dim electValveListGroup2 As ListViewGroup = Nothing
                    Dim gatherElectValveListGroup2 As ListViewGroup = Nothing
                    Dim reducerListGroup2 As ListViewGroup = Nothing
                    Dim cleanupEmbeddedOnListGroup2 As ListViewGroup = Nothing
                    Dim cleanupListGroup2 As ListViewGroup = Nothing

                    ' Eq1600JointList2 feeds the second view with the same numbering, grouping and
                    ' second-column rules.
                    For Each kvp As KeyValuePair(Of Integer, UnitListItem) In unitList.Eq1600JointList2
                        Dim objectType As ObjectTypeKeys
                        Dim objectIndex As Integer
                        unitList.SeparateKey(kvp.Key, objectType, objectIndex)

                        Dim viewListItem As ListViewItem = Nothing
                        If objectType = ObjectTypeKeys.レデューサー Then
                            viewListItem = .Items.Add("[" & objectIndex.ToString & "] " & kvp.Value.ModelName)
                        Else
                            viewListItem = .Items.Add("[" & (kvp.Value.Index + 1).ToString & "] " & kvp.Value.ModelName)
                        End If
                        Select Case objectType
                            Case ObjectTypeKeys.分岐菅
                                If branchListGroup2 Is Nothing Then
                                    branchListGroup2 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_分岐管))
                                    .Groups.Add(branchListGroup2)
                                End If
                                viewListItem.Group = branchListGroup2
                            Case ObjectTypeKeys.ヘッダー
                                If headerListGroup2 Is Nothing Then
                                    headerListGroup2 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ヘッダー))
                                    .Groups.Add(headerListGroup2)
                                End If
                                viewListItem.Group = headerListGroup2
                            Case ObjectTypeKeys.ボールバルブ
                                If ballvalveListGroup2 Is Nothing Then
                                    ballvalveListGroup2 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ボールバルブ))
                                    .Groups.Add(ballvalveListGroup2)
                                End If
                                viewListItem.Group = ballvalveListGroup2
                            Case ObjectTypeKeys.ガス管弁キット
                                If gaspipeKitListGroup2 Is Nothing Then
                                    gaspipeKitListGroup2 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_ガス管弁キット))
                                    .Groups.Add(gaspipeKitListGroup2)
                                End If
                                viewListItem.Group = gaspipeKitListGroup2
                            Case ObjectTypeKeys.EEEバルブ
                                If eeeValveListGroup2 Is Nothing Then
                                    eeeValveListGroup2 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_EEEバルブ))
                                    .Groups.Add(eeeValveListGroup2)
                                End If
                                viewListItem.Group = eeeValveListGroup2
                            Case ObjectTypeKeys.電磁弁
                                If electValveListGroup2 Is Nothing Then
                                    electValveListGroup2 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_電磁弁))
                                    .Groups.Add(electValveListGroup2)
                                End If
                                viewListItem.Group = electValveListGroup2
                            Case ObjectTypeKeys.集合電磁弁
                                If gatherElectValveListGroup2 Is Nothing Then
                                    gatherElectValveListGroup2 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_集合電磁弁))
                                    .Groups.Add(gatherElectValveListGroup2)
                                End If
                                viewListItem.Group = gatherElectValveListGroup2
                            Case ObjectTypeKeys.レデューサー
                                'レデューサー
                                If reducerListGroup2 Is Nothing Then
                                    reducerListGroup2 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_レデューサー))
                                    .Groups.Add(reducerListGroup2)
                                End If
                                viewListItem.Group = reducerListGroup2
                            Case ObjectTypeKeys.内蔵式洗浄レス配管キット    '内蔵式
                                If cleanupEmbeddedOnListGroup2 Is Nothing Then
                                    cleanupEmbeddedOnListGroup2 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_内蔵式洗浄レス配管))
                                    .Groups.Add(cleanupEmbeddedOnListGroup2)
                                End If
                                viewListItem.Group = cleanupEmbeddedOnListGroup2
                            Case ObjectTypeKeys.洗浄レス配管キット
                                If cleanupListGroup2 Is Nothing Then
                                    cleanupListGroup2 = New ListViewGroup(_root.TextManager.GetText(TextResourceKeys.オブジェクト_洗浄レス配管))
                                    .Groups.Add(cleanupListGroup2)
                                End If
                                viewListItem.Group = cleanupListGroup2
                        End Select
                        If objectType <> ObjectTypeKeys.レデューサー Then
                            viewListItem.SubItems.Add(kvp.Value(_activeSystem.Key).ToString)
                        End If
                    Next kvp
                End If
                .EndUpdate()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Each selected right-angle polyline whose Tag is a Tube is advanced one size-up step. Tubes
    ''' whose current SizeUpIndex differs from ManualSizeUpIndex are skipped. The document is marked
    ''' modified only when the index actually changes.
    ''' </summary>
    Private Sub popupTubeSizeUpMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupTubeSizeUpMenuItem.Click
        '配管径のサイズアップ（巡回ボタン）
        Dim documentModified As Boolean = False
        Dim sizeUpped As Boolean = False
        Dim targetTube As Tube = Nothing
        For Each ssa As SdoShape In _sdoActivePage.Selection
            If ssa.ShapeType = SdoShapeTypes.直角ポリライン AndAlso TypeOf (ssa.Tag) Is Tube Then
                ' With Option Strict Off, the Object Tag is assigned to a Tube variable without a
                ' cast. The TypeOf test just above ensures the conversion succeeds.
                targetTube = ssa.Tag
                If targetTube.SizeUpIndex = targetTube.ManualSizeUpIndex Then
                    Dim i As Integer = targetTube.SizeUpIndex
                    ' The index is saved first so a real change can be detected. Only when
                    ' ChangeSizeUpIndex(False) moves it is the new value also stored as the manual
                    ' index, which keeps the two equal for the next click.
                    targetTube.ChangeSizeUpIndex(False)
                    If targetTube.SizeUpIndex <> i Then
                        documentModified = True
                        targetTube.ManualSizeUpIndex = targetTube.SizeUpIndex
                    Else
                    End If
                    ' IIf evaluates both values and returns an Object, which is converted to the
                    ' line width. A size-up index of 0 gives width 3, and any positive index gives
                    ' width 5.
                    CType(targetTube.Shape, SdoShape).LineWidth = IIf(targetTube.SizeUpIndex > 0, 5, 3)  '　サイズアップさせた管を太線にする。
                    If targetTube.SizeUpped Then
                        Dim msgBoxText As String
                        ' Text resource 7270 uses "|" as a line separator, and it is replaced with
                        ' CRLF before the message box is shown.
                        msgBoxText = _root.TextManager.GetText(7270).Replace("|", vbCrLf)
                        MessageBox.Show(msgBoxText, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                End If
            End If
        Next ssa
        ' The refresh flags must be set before AfterEditProcedure, so that it rebuilds model
        ' numbers, results and the error list. Nothing is refreshed or redrawn when no tube's
        ' index changed.
        If documentModified Then
            _sdoWrapper.SetRefreshFlg_ModelNumber(True)
            _sdoWrapper.SetRefreshFlg_Result(True)
            _sdoWrapper.SetRefreshFlg_ErrorList(True)
            _sdoWrapper.AfterEditProcedure(False)
            _sdoActivePage.Draw()
        End If
    End Sub

    Private Sub helpHelpMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles helpHelpMenuItem.Click
        ' MenuClickPreRoutine runs first, as in the other menu handlers. The wait cursor is shown
        ' while the help file opens.
        MenuClickPreRoutine()

        Me.Cursor = Cursors.WaitCursor

        Help.ShowHelp(Me, _root.HelpProvider.HelpNamespace)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub toolLinkSystemListMenuItem_Click(sender As Object, e As EventArgs) Handles toolLinkSystemListMenuItem.Click
        ' Opens the link-system list as a modal dialog. The result is not used. Forms shown with
        ' ShowDialog are not disposed on close, so Dispose is called explicitly.
        Dim dialog As New DialogObjects.LinkSystemListDialog(_root)

        Dim dlgResult As DialogResult = dialog.ShowDialog(Me)

        If dlgResult = Windows.Forms.DialogResult.OK Then
        End If
        dialog.Dispose()
    End Sub

    Private Sub popUpControllerAddressSettingsMenuItem_Click(sender As Object, e As EventArgs) Handles popUpControllerAddressSettingsMenuItem.Click
        Dim controllerObject As Object = Nothing
        ' Only image shapes are checked. The first selected one whose Tag is one of the four
        ' controller types is used, and Exit For ignores any later matches. The plain Or evaluates
        ' all four TypeOf tests, which only costs time.
        For Each sdo1 As SdoShape In _sdoActivePage.Selection
            If sdo1.ShapeType = SdoShapeTypes.イメージ Then
                If TypeOf sdo1.Tag Is IntelligentController Or _
                   TypeOf sdo1.Tag Is MultiController Or _
                   TypeOf sdo1.Tag Is SystemController Or _
                   TypeOf sdo1.Tag Is ComunicationAdapter Then

                    controllerObject = sdo1.Tag

                    Exit For
                End If
            End If
        Next
        ' Without such a controller in the selection, no dialog is opened.
        If controllerObject Is Nothing Then
            Exit Sub
        End If

        ' The dialog receives the controller object itself and works on it directly. The dialog
        ' result is not acted on here.
        Dim dialog As New DialogObjects.AddressSettingsDialog(_root, controllerObject)

        Dim dialogVresult As DialogResult = dialog.ShowDialog(Me)
        If dialogVresult = Windows.Forms.DialogResult.OK Then
        Else
        End If
        dialog.Dispose()

    End Sub

    Private Sub popupAutoHeaderJointTubingMenuItem_Click(sender As Object, e As EventArgs) Handles popupAutoHeaderJointTubingMenuItem.Click
        ' HeaderJointAutoTubing runs on the active system, and its Boolean result decides whether
        ' the page is refreshed. When it returns False, nothing below runs apart from resetting
        ' the cursor.
        Dim headerTubing As New AutoTubing(_root, _activeSystem)

        Me.Cursor = Cursors.WaitCursor
        If headerTubing.HeaderJointAutoTubing Then
            ' Every refresh flag is set, because automatic tubing can change any part of the
            ' drawing. AfterEditProcedure then processes them.
            _sdoWrapper.SetRefreshFlg_All(True)
            _sdoWrapper.AfterEditProcedure(False)

            ' The undo history and the selection are cleared after the automatic change, so
            ' earlier steps cannot be undone across it and no shape removed by the change stays
            ' selected.
            _sdoActivePage.UndoBuffers.Clear()
            _sdoActivePage.Selection.Clear()

            _sdoActivePage.Draw()

            RefreshEditMenuEnabled() 'Ctrl+Z(Undo)を使用可にする。
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub hideUnitToolButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles hideUnitToolButton.Click
    End Sub

    Private Sub viewTubingLengthMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewTubingLengthMenuItem.Click

        ' The check mark is toggled first, and the layer then follows the new check state. With no
        ' active system, only the check mark changes.
        viewTubingLengthMenuItem.Checked = Not viewTubingLengthMenuItem.Checked

        If Not _activeSystem Is Nothing Then
            _activeSystem.SdoPage.Layers(ReservedLayerKeys.TubingLength).Visible = viewTubingLengthMenuItem.Checked

            _activeSystem.SdoPage.Draw()
        End If
    End Sub

    Private Sub viewJointInformationMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewJointInformationMenuItem.Click
        '継手表示/非表示 Toggle
        viewJointInformationMenuItem.Checked = Not viewJointInformationMenuItem.Checked
        If Not _activeSystem Is Nothing Then
            ' The layer at fixed index 14 follows the check state and the page is redrawn. With no
            ' active system, only the check mark changes.
            _activeSystem.SdoPage.Layers(14).Visible = viewJointInformationMenuItem.Checked
            _activeSystem.SdoPage.Draw()
        End If
    End Sub

    ''' <summary>
    ''' One handler serves the form and both split containers, so the tubing size list view is
    ''' repositioned whenever any of them changes size.
    ''' </summary>
    Private Sub MainWindow_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, mainSplitContainer.Resize, grapherrorSplitContainer.Resize
        RefreshTubingSizeListViewPosition()
    End Sub

    Private Sub popupTubingDetailMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles popupTubingDetailMenuItem.Click
        ' The tubing detail dialog opens only when a system is active. It receives only _root and
        ' is disposed after it closes.
        If _activeSystem Is Nothing Then
        Else
            Dim dialog As New DialogObjects.tubingDetailDialog(_root)
            dialog.ShowDialog(Me)
            dialog.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Pairs a display text with an SdoActionModes key. ToString returns the text, and a ComboBox
    ''' with no DisplayMember shows an item by its ToString.
    ''' </summary>
    Private Class SdoModeComboItem
        Public Key As SdoActionModes
        Public Text As String
        Public Sub New(ByVal itemText As String, ByVal itemKey As SdoActionModes)
            Key = itemKey
            Text = itemText
        End Sub
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Private Sub nonDocumentImagePanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles nonDocumentImagePanel.Paint
    End Sub

    Private Sub mainSplitContainer_SplitterMoving(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterCancelEventArgs) Handles mainSplitContainer.SplitterMoving
    End Sub

    Private Sub _managerModeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _managerModeToolStripMenuItem.Click

        ' Runs only with an open document that is not already in manager mode.
        If _root.ActiveDocument Is Nothing Then Exit Sub
        If _root.ActiveDocument.Properties.ManagerMode Then Exit Sub

        ' The dialog result is ignored. Success is detected by reading ManagerMode back from the
        ' document properties after the dialog closes.
        Dim dlg As New DialogObjects.PasswordInputDialog(_root)
        dlg.StartPosition = FormStartPosition.CenterParent
        dlg.ShowDialog(Me)
        dlg.Dispose()
        If _root.ActiveDocument.Properties.ManagerMode Then
            ' After a successful login, the component tree and menus are refreshed to match
            ' manager mode. The menu item is then disabled so the login cannot be repeated.
            RefreshComponentTreeView()
            RefreshMenuItems()
            _managerModeToolStripMenuItem.Enabled = False
        End If
    End Sub

    Private Sub toolSwichBranch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolSwichBranch.Click
        ' Switching needs an outdoor unit division (the "Is Nothing = False" test means one is
        ' set) whose NewBranchFlag is True. Otherwise a message explains which condition failed
        ' and nothing changes.
        If _activeSystem Is Nothing Then Exit Sub
        If _activeSystem.OutdoorUnitDivision Is Nothing = False Then
            If _activeSystem.OutdoorUnitDivision.NewBranchFlag Then

                ' The current UseNewBranchFlag picks the direction of the switch, and the user
                ' must confirm it with OK.
                If _activeSystem.UseNewBranchFlag = False Then

                    Dim msg As String = "旧分岐管から新分岐管へ切替ます。よろしいでしょうか？"
                    Dim dResult As DialogResult = MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                    If dResult = Windows.Forms.DialogResult.OK Then
                        _activeSystem.UseNewBranchFlag = True
                        ' RefreshModelNumbers runs before UpdateJointList, so the joint list shows
                        ' model numbers for the new branch type. The after-edit step and the
                        ' redraw follow.
                        _activeSystem.RefreshModelNumbers()
                        UpdateJointList()
                        _sdoWrapper.AfterEditProcedure(False)
                        _sdoActivePage.Draw()
                    End If
                Else
                    Dim msg As String = "新分岐管から旧分岐管へ切替ます。よろしいでしょうか？"
                    Dim dResult As DialogResult = MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation)
                    If dResult = Windows.Forms.DialogResult.OK Then
                        ' The reverse switch follows the same order: flag, model numbers, joint
                        ' list, after-edit, redraw.
                        _activeSystem.UseNewBranchFlag = False
                        _activeSystem.RefreshModelNumbers()
                        UpdateJointList()
                        _sdoWrapper.AfterEditProcedure(False)
                        _sdoActivePage.Draw()
                    End If

                End If

            Else
                MessageBox.Show("室外機が新分岐管に対応していません。", Application.ProductName, MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation)
            End If
        Else
            MessageBox.Show("室外機を設置してください。", Application.ProductName, MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub helpAboutMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles helpAboutMenuItem.Click
        ' MenuClickPreRoutine runs before the shared About dialog is shown through _root.
        MenuClickPreRoutine()
        _root.Dialogs.ShowAboutDialog()
    End Sub

    ''' <summary>
    ''' ホームページ（テキスト URL）を既定のブラウザで開きます。開けない場合はその理由を表示します。
    ''' </summary>
    Private Sub helpHomePageMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles helpHomePageMenuItem.Click
        MenuClickPreRoutine()
        Try
            ' Starting a process with the URL text opens it with the shell's default handler. Any
            ' exception, such as a missing handler or a bad address, is shown as a message instead
            ' of being raised.
            Call System.Diagnostics.Process.Start(_root.TextManager.GetText(TextResourceKeys.URL))
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' エラーリストのダブルクリック：エラーの系統を表示し、関連する図形を選択します。
    ''' </summary>
    Private Sub errorListView_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles errorListView.MouseDoubleClick
        ' The item is found by hit-testing the mouse position. Clicks outside any row, or on a row
        ' whose Tag is not an ErrorListItem, do nothing.
        Dim hit As ListViewHitTestInfo = errorListView.HitTest(e.Location)
        If hit.Item Is Nothing OrElse Not TypeOf hit.Item.Tag Is ErrorListItem Then Exit Sub
        Dim errorItem As ErrorListItem = DirectCast(hit.Item.Tag, ErrorListItem)

        ' If the error belongs to a system other than the active one, that system is activated
        ' before its shape is selected.
        If errorItem.TubingSystem IsNot Nothing AndAlso errorItem.TubingSystem IsNot _activeSystem Then
            errorItem.TubingSystem.Activate()
        End If
        If errorItem.RelatedObject IsNot Nothing AndAlso _sdoActivePage IsNot Nothing Then
            ' TryCast skips related objects whose Shape is not an SdoShape. The selection is
            ' replaced with just the related shape, and the edit menu is refreshed to match it.
            Dim shape As SdoShape = TryCast(errorItem.RelatedObject.Shape, SdoShape)
            If shape IsNot Nothing Then
                _sdoActivePage.Selection.Clear()
                _sdoActivePage.Selection.Add(shape)
                RefreshEditMenuEnabled()
            End If
        End If
        ' The page is redrawn whenever an active page exists, even when no shape was selected.
        If _sdoActivePage IsNot Nothing Then _sdoActivePage.Draw()
    End Sub

End Class
