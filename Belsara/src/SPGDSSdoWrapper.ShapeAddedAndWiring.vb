' Reacts to shapes being added to the active drawing page and draws short helper control wires
' from horizontal wire runs down or up to nearby indoor and outdoor units. The page's ShapeAdded
' handler classifies the added shapes and raises local flags. On a paste it selects the new units
' and controllers, opens the property dialog and returns early. Otherwise it runs the routing step
' for the current input mode and raises the wrapper's refresh flags before AfterEditProcedure. It
' then shows any model-specific messages or the renewal dialog and finally raises ShapeSelected.
' RefreshLinkSystemShape rebuilds a link system's three-point wire and ties the wire and the link
' system to each other.
Option Explicit On
Option Strict On

Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Talvato.SpgGlobalModule

Partial Friend Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

    '============================================================
    '操作線コントロールの補助ワイヤーを作成
    'shapes: SdoShape.Shapes(Shapes Collention)
    '============================================================
    Private Sub AutoCreateUnitConnectControlWire(ByVal shapes As SdoShapeCollection)
        ' Only right-angle polylines among the added shapes are examined; any other shape type in
        ' the collection is ignored.
        For Each shape As SdoShape In shapes
            Select Case shape.ShapeType
                Case SdoShapeTypes.直角ポリライン
                    Dim plShape As SdoPolylineShape = CType(shape, SdoPolylineShape)
                    'オートルーティング
                    For i As Integer = 0 To plShape.Vertexes.Count - 2     '始点、終点間の最短距離を計算

                        ' Only horizontal segments get helper wires, because the helper is drawn
                        ' as a vertical drop from the segment's Y to a unit pin; vertical segments
                        ' are skipped.
                        If plShape.Vertexes(i).Y = plShape.Vertexes(i + 1).Y Then
                            Dim con_or_ind_found As Boolean = False
                            ' Each pass adds at most one helper wire and then restarts the scan of
                            ' the page, so the loop repeats until a full pass over the page adds
                            ' nothing.
                            Do
                                con_or_ind_found = False
                                '室内機と室外機の中で一番近い物を探す
                                For Each con_or_ind As SdoShape In _sdoActivePage.Shapes
                                    ' Candidates are image shapes on the unit layer; their Tag
                                    ' decides whether they are indoor or outdoor units.
                                    If con_or_ind.LayerKey = ReservedLayerKeys.Unit And con_or_ind.ShapeType = SdoShapeTypes.イメージ Then
                                        '室内機か室内機統括?
                                        Select Case Talvato.SpgGlobalModule.GetObjectType(con_or_ind.Tag)
                                            Case ObjectTypeKeys.室内機, ObjectTypeKeys.室外機
                                                Dim onExpectedSide As Boolean = False
                                                '距離が近いか？
                                                If Talvato.SpgGlobalModule.GetObjectType(con_or_ind.Tag) = ObjectTypeKeys.室外機 Then
                                                    ' Outdoor units count only when the segment's Y is
                                                    ' less than the unit pin's Y, and indoor units only
                                                    ' when it is greater, so each unit type is wired
                                                    ' from one side of the run only.
                                                    onExpectedSide = plShape.Vertexes(i).Y < con_or_ind.Pin.Y
                                                Else
                                                    onExpectedSide = plShape.Vertexes(i).Y > con_or_ind.Pin.Y
                                                End If
                                                ' Worked example: segment from (0,100) to (500,100)
                                                ' and an indoor unit pin at (200,40); 100 > 40
                                                ' passes the side test, and if this returns 60 the
                                                ' unit is within the 90 limit below.
                                                Dim sub_dist As Double = SdoTools.GetDistanceLineAndPoint(plShape.Vertexes(i), plShape.Vertexes(i + 1), con_or_ind.Pin)
                                                If onExpectedSide And sub_dist <= 90 Then
                                                    'ガイド線と制御線がほぼ一直線(90㎜以内)
                                                    'ある程度近い?
                                                    Dim check_pt As New SdoPoint(con_or_ind.Pin.X, plShape.Vertexes(i).Y)
                                                    ' check_pt is the point on the segment's Y directly
                                                    ' above or below the pin, (200,100) in the example;
                                                    ' if the pin already lies exactly there, no helper
                                                    ' is needed.
                                                    If Not con_or_ind.Pin.Identical(check_pt) Then
                                                        'ほぼ一直線ではない

                                                        '制御線のオートルーティングを行っている線と操作線が重なっているか?
                                                        Dim ol_found As Boolean = False
                                                        ' Before adding a wire, every control-wiring
                                                        ' polyline on the page is tested for overlap with
                                                        ' the planned vertical drop, so a drop that already
                                                        ' exists is not drawn twice.
                                                        For Each sub_shape As SdoShape In _sdoActivePage.Shapes
                                                            If sub_shape.LayerKey = ReservedLayerKeys.ControlWiring AndAlso sub_shape.ShapeType = SdoShapeTypes.直角ポリライン Then
                                                                Dim sub_plShape As SdoPolylineShape = CType(sub_shape, SdoPolylineShape)

                                                                For sub_i As Integer = 0 To sub_plShape.Vertexes.Count - 2
                                                                    Dim p1 As SdoPoint = sub_plShape.Vertexes(sub_i)
                                                                    Dim p2 As SdoPoint = sub_plShape.Vertexes(sub_i + 1)
                                                                    ' A match sets ol_found and leaves only the vertex
                                                                    ' loop; the outer scan of page shapes carries on,
                                                                    ' but ol_found stays True.
                                                                    If SpgIsLineOverlapped(check_pt, con_or_ind.Pin, sub_plShape.Vertexes(sub_i), sub_plShape.Vertexes(sub_i + 1)) Then
                                                                        ol_found = True
                                                                        Exit For
                                                                    End If
                                                                Next
                                                            End If
                                                        Next
                                                        ' Only when no existing control wire overlaps the
                                                        ' drop from check_pt to the pin is a new two-point
                                                        ' wire created.
                                                        If Not ol_found Then    'フラグが立っていない
                                                            '線が未接続の時
                                                            '線と線、線と赤マークが重なっていない時
                                                            Dim guide_pl As SdoPolylineShape = Me.SpgAddSdoPolylineShape(_sdoActivePage.Shapes, InputModeTypes.操作配線, 0)
                                                            guide_pl.Vertexes.Add(check_pt)
                                                            guide_pl.Vertexes.Add(con_or_ind.Pin)
                                                            guide_pl.Refresh()
                                                            ' The new wire is recorded in the page's active undo
                                                            ' item, so it can be undone together with the edit
                                                            ' that triggered it.
                                                            _sdoActivePage.UndoBuffers.ActiveItem.AddShape(SdoUndoActionTypes.Add, _
                                                                                                           guide_pl.Key, False)
                                                            ' Setting the flag and leaving the For Each right
                                                            ' away stops the enumeration of the page's shape
                                                            ' collection just after a shape was added to it; the
                                                            ' Do loop then starts a fresh scan.
                                                            con_or_ind_found = True
                                                            Exit For
                                                        End If
                                                    End If
                                                End If
                                        End Select
                                    End If
                                Next
                            Loop While con_or_ind_found
                        End If
                    Next
            End Select
        Next
    End Sub

    '============================================================
    'リンクオブジェクトによってオブジェクトの位置を再設定
    '============================================================
    Private Sub RefreshLinkSystemShape(ByVal ls As LinkSystem, ByVal shape As SdoShape, ByVal basePt As SdoPoint)
        ' pt begins at basePt and is shifted in place between the Add calls, so the three vertices
        ' are the base point and then two successive offsets from it.
        Dim pt As New SdoPoint(basePt.X, basePt.Y)
        Dim d As Double

        ' A Direction of 0 makes the wire go toward negative X; any other value makes it go toward
        ' positive X.
        d = If(ls.Direction = 0, -1, 1)

        ' Existing vertices are discarded, so the shape is fully rebuilt from basePt every time
        ' this runs.
        shape.Vertexes.Clear()
        shape.Vertexes.Add(pt)
        ' The first offset moves 30 sideways and 30 in Y, and the second moves 50 further
        ' sideways; with Direction 0 the offsets are (-30,30) and then (-50,0).
        pt.Offset(30 * d, 30)
        shape.Vertexes.Add(pt)
        pt.Offset(50 * d, 0)
        shape.Vertexes.Add(pt)
        shape.Refresh()

        ' The rebuilt shape is reinitialized as a control-wiring polyline, so it carries that
        ' mode's settings whatever it held before.
        InitializeSpgSdoPolylineShape(shape, InputModeTypes.操作配線, 0)
        ' The link system and the shape reference each other, through ls.Shape and shape.Tag; the
        ' CType throws InvalidCastException if the shape is not a polyline.
        ls.Shape = CType(shape, SdoPolylineShape)
        shape.Tag = ls

    End Sub

    ''' <summary>
    ''' 再作図モード変更
    ''' </summary>
    Private Sub _sdoActivePage_ActionModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _sdoActivePage.ActionModeChanged
        ' The page's action-mode change is re-raised from the wrapper so its own listeners receive
        ' it with the original sender and arguments.
        RaiseEvent ActionModeChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Handles every addition to the active page; depending on the action type and input mode it
    ''' selects pasted units, runs auto-routing, marks derived data for refresh and shows
    ''' model-specific messages.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeAdded(ByVal sender As Object, ByVal e As Belsara.DrawingObjects.SdoShapesEventArgs) Handles _sdoActivePage.ShapeAdded
        Dim refreshGroup As Boolean = False
        Dim refreshBranch As Boolean = False
        Dim objTypeKey As ObjectTypeKeys = ObjectTypeKeys.None
        '図形が追加された場合、次回開いた時に正常に表示されない線が入らないように対策する
        For Each shape As SdoShape In e.Shapes
            ' refreshGroup is set only for unit-layer images, so adding tubes or wires alone does
            ' not trigger the unit group refresh; refrigerant polylines set refreshBranch instead.
            If shape.LayerKey = ReservedLayerKeys.Unit AndAlso shape.ShapeType = SdoShapeTypes.イメージ Then
                '配管、操作線、電源線が追加される場合があった為、室内外機、マルチコントローラ等が追加された場合のみ処理を行う
                refreshGroup = True
            ElseIf shape.LayerKey = ReservedLayerKeys.RefrigerantTubing AndAlso shape.ShapeType = SdoShapeTypes.直角ポリライン Then
                refreshBranch = True
            End If
        Next

        ' A paste takes its own path: new units and controllers are selected and sent to the
        ' property dialog, and when anything is selected the handler returns before the general
        ' processing below.
        If e.ActionType = Belsara.DrawingObjects.ShapeEventActionTypes.Paste Then
            '図形挿入？
            _sdoActivePage.Selection.Clear()
            '配置されたもの全て選択
            For Each shape As SdoShape In e.Shapes
                If (shape.LayerKey = ReservedLayerKeys.Unit Or
                    shape.LayerKey = ReservedLayerKeys.Branch) AndAlso
                    shape.ShapeType = Belsara.DrawingObjects.SdoShapeTypes.イメージ Then

                    ' objTypeKey keeps the type of the first unit-layer or branch-layer image in
                    ' the pasted set; later shapes do not change it.
                    If objTypeKey = ObjectTypeKeys.None Then
                        objTypeKey = Talvato.SpgGlobalModule.GetObjectType(shape.Tag)
                    End If

                    Select Case Talvato.SpgGlobalModule.GetObjectType(shape.Tag)
                        Case ObjectTypeKeys.室外機
                            '新規室外機の場合、室外機、室内機を全てロックする
                            Dim oUnit As OutdoorUnit = CType(shape.Tag, OutdoorUnit)
                            ' An outdoor or indoor unit without a Master is treated as new, so it
                            ' is selected and triggers the group refresh; units that already have
                            ' a Master are left out of the selection.
                            If oUnit.Master Is Nothing Then
                                _sdoActivePage.Selection.Add(shape)
                                refreshGroup = True
                            End If
                            Select Case oUnit.MasterDivision.GroupKey
                                Case OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル,
                                     OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル,
                                     OutdoorUnitGroupKeys.PAC_UX5_2WAY,
                                     OutdoorUnitGroupKeys.PAC_UXPR5_2WAY
                                    ' The branch-pipe question is asked only for the listed group
                                    ' keys, when the open file has the old extension and the
                                    ' system's load flag is set and the new branch flag is not yet
                                    ' set.
                                    If _root.ActiveDocument.FilePath.EndsWith(Document.OldFileExtension) Then
                                        '旧分岐管モードの場合
                                        If _activeSystem.LoadSystemFlag Then
                                            '[画面へのシステム情報読み込み] フラグ有り
                                            '新分岐管に切り替えるかのメッセージを表示
                                            If Not _activeSystem.UseNewBranchFlag Then
                                                Dim msg As String = "新分岐管（CZ-）に切り替えますか？"
                                                Dim ret As DialogResult = System.Windows.Forms.MessageBox.Show(msg, Application.ProductName,
                                                                                     MessageBoxButtons.YesNo,
                                                                                     MessageBoxIcon.Exclamation)
                                                ' Answering Yes switches the system to new branch
                                                ' pipes, recalculates model numbers and refreshes
                                                ' the joint list in the main window.
                                                If ret = Windows.Forms.DialogResult.Yes Then
                                                    '「はい」を選択時、新分岐管に切り替え
                                                    _activeSystem.UseNewBranchFlag = True
                                                    _activeSystem.RefreshModelNumbers()
                                                    _root.MainWindow.UpdateJointList()
                                                End If
                                                ' The load flag is cleared whatever the answer, so
                                                ' the question is asked at most once per system
                                                ' load.
                                                _activeSystem.LoadSystemFlag = False
                                            End If
                                        End If
                                    End If
                            End Select
                        Case ObjectTypeKeys.室内機
                            '新規室内機の場合、室内機をロックする
                            Dim iUnit As IndoorUnit = CType(shape.Tag, IndoorUnit)
                            If iUnit.Master Is Nothing Then
                                _sdoActivePage.Selection.Add(shape)
                                refreshGroup = True
                            End If
                        ' The listed controller types are always selected and always trigger the
                        ' group refresh, with no check for a Master.
                        Case ObjectTypeKeys.インテリジェントコントローラ,
                             ObjectTypeKeys.マルチコントローラ,
                             ObjectTypeKeys.システムコントローラ,
                             ObjectTypeKeys.通信アダプタ,
                             ObjectTypeKeys.ONOFF集中コントローラ
                            'コントローラ類
                            _sdoActivePage.Selection.Add(shape)
                            refreshGroup = True
                    End Select
                End If
            Next

            '選択されている時
            If _sdoActivePage.Selection.Count > 0 Then

                '「図面」「システム」「要素」「番号」情報が入力ダイアログが表示される
                If Not ShowProperty(Nothing) Then
                    ' If the property dialog returns False, the page Delete runs with undo
                    ' recording switched off, and the last undo entry is then removed, so the
                    ' cancelled paste leaves nothing to undo.
                    _sdoActivePage.UndoBuffers.Enabled = False
                    _sdoActivePage.Delete()
                    _sdoActivePage.UndoBuffers.Enabled = True
                    _sdoActivePage.UndoBuffers.RemoveLast()
                End If
                ' After the paste the page goes back to selection mode whether the dialog was
                ' confirmed or cancelled.
                _sdoActivePage.ActionMode = SdoActionModes.選択
                If refreshGroup Then
                    '室外機、室内機だった場合、ツールボックスの表示を更新する
                    If objTypeKey = ObjectTypeKeys.室内機 Then
                        If Not _activeSystem.OutdoorUnitDivision Is Nothing Then
                            Select Case _activeSystem.OutdoorUnitDivision.GroupKey
                                ' For the listed group keys, when the pasted type is an indoor
                                ' unit and the chosen outdoor unit size is 850 or more, the
                                ' connection data is recalculated so the higher connectable indoor
                                ' unit count applies.
                                Case OutdoorUnitGroupKeys.PAC_UX4_設備用, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル
                                    '4馬力タイプの場合
                                    If Not _activeSystem.SetOutdoorUnit Is Nothing Then
                                        '設備用室外機選択時1200サイズ以上の場合室内機接続台数は4台まで→5台まで接続可能に仕様変更
                                        If _activeSystem.SetOutdoorUnit.UnitSize >= 850 Then
                                            _activeSystem.RefreshConnections()
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                    RaiseEvent RefreshToolBox()
                End If

                ' Exit Sub here skips auto-routing, the refresh flags, AfterEditProcedure and the
                ' messages further down; a paste that selected nothing continues with the normal
                ' processing.
                RaiseEvent ShapeSelected(sender, e)
                Exit Sub
            End If
        End If

        ' Deletions skip the routing step; every other action runs the handler for the current
        ' input mode and then refreshes the control-wiring decoration.
        If e.ActionType <> ShapeEventActionTypes.Delete Then

            ' In refrigerant mode connecting tubes are built, in control-wiring mode the helper
            ' wires are built, and in each of the three modes polygons are collected for that
            ' mode's layer.
            Select Case _inputMode
                Case InputModeTypes.冷媒配管
                    '自動配管作成
                    Me.AutoCreateUnitConnectTube(e.Shapes)
                    'ポリゴンオブジェクト作成
                    Me.CollectPolygonShapes(Me._sdoActivePage.Shapes, ReservedLayerKeys.RefrigerantTubing, Nothing)
                Case InputModeTypes.操作配線
                    '自動配線作成
                    Me.AutoCreateUnitConnectControlWire(e.Shapes)
                    Me.CollectPolygonShapes(Me._sdoActivePage.Shapes, ReservedLayerKeys.ControlWiring, Nothing)
                Case InputModeTypes.電源配線
                    'ポリゴンオブジェクト作成
                    Me.CollectPolygonShapes(Me._sdoActivePage.Shapes, ReservedLayerKeys.PowerSupplyWiring, Nothing)
                    _activeSystem.RefreshPowerSupplyWiringDecoration()
            End Select
            _activeSystem.RefreshControlWiringDecoration()
        End If

        ' The chain-stop flag is a one-shot request: it is cleared here and the page is returned
        ' to selection mode.
        If _shapeAddChainStopFlg = True Then
            _shapeAddChainStopFlg = False
            _sdoActivePage.ActionMode = SdoActionModes.選択
        End If

        ' _refreshBranch is only set, never cleared here, and only when a refrigerant polyline was
        ' added; the other refresh flags are raised on every non-paste addition.
        If refreshBranch = True Then
            Me._refreshBranch = True
        End If
        Me._refreshConnection = True
        Me._refreshModelName = True
        Me._refreshErrorList = True
        Me._refreshResult = True
        Me._refreshGenerateAccessories = True
        Me._refreshCleanlessPipingKit = True

        ' AfterEditProcedure is called only after all the refresh flags above are raised.
        AfterEditProcedure(False)

        ' A new unit or controller triggers the capacity-ratio size-up and a toolbox refresh.
        If refreshGroup Then
            _activeSystem.AutoSizeUpByCapacityRatio()
            RaiseEvent RefreshToolBox()
        End If

        ' For the listed GHP group keys, a notice about self-operation limits replaces the model
        ' comment message below.
        If objTypeKey = ObjectTypeKeys.室外機 And Not _activeSystem.OutdoorUnitDivision Is Nothing Then
            Select Case _activeSystem.GroupKey
                Case OutdoorUnitGroupKeys.GHP_S1_エクセルプラス, OutdoorUnitGroupKeys.GHP_S3_エクセルプラス,
                    OutdoorUnitGroupKeys.GHP_S3エクセルプラス_リニューアル,
                    OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル,
                    OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル,
                    OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル_リニューアル,
                    OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル
                    ' The page is drawn before the modal message box, so the added shape is
                    ' already visible while the message is shown.
                    _sdoActivePage.Draw()
                    Dim name As String = "エクセルプラス"
                    Select Case _activeSystem.GroupKey
                        Case OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル,
                             OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量,
                             OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル,
                             OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル_リニューアル,
                             OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル
                            ' The name in the message defaults to one series and is switched to
                            ' the other only for the group keys listed here.
                            name = "ハイパワープラス"
                    End Select
                    MessageBox.Show("自立運転時の使用条件によって接続可能室内機ユニット型式・" & vbCrLf &
                                         "容量・台数が異なります。" & vbCrLf &
                                         "詳しくはシステム制限(" & name & ")を参照してください。",
                                         Application.ProductName,
                                         MessageBoxButtons.OK,
                                         MessageBoxIcon.Information)
                    ' The jump skips the outdoor-unit comment message, so for these groups only
                    ' one message appears.
                    GoTo NotDisplaySameTypeMessage
            End Select
        End If

        ' For an outdoor unit, the typical unit's master comment is shown with each "|" turned
        ' into a line break; an empty comment shows nothing.
        Select Case objTypeKey
            Case ObjectTypeKeys.室外機
                '室外機の型式変更、新規作図時にメッセージを表示する
                Try
                    ' Any exception while reading the typical unit or its master, such as a
                    ' Nothing reference, is caught and ignored, so the message is simply not
                    ' shown.
                    Dim oUnit As OutdoorUnit = _activeSystem.OutdoorUnits.Typical
                    If oUnit.Master.Comment.Length > 0 Then
                        System.Windows.Forms.MessageBox.Show(oUnit.Master.Comment.Replace("|", vbCrLf),
                                                             Application.ProductName,
                                                             System.Windows.Forms.MessageBoxButtons.OK,
                                                             System.Windows.Forms.MessageBoxIcon.Information)

                    End If
                Catch ex As Exception
                End Try

        End Select
' Both the GoTo and normal flow land here, so the refrigerant size-up and the renewal handling
' below run in either case.
NotDisplaySameTypeMessage:

        ' In refrigerant mode the capacity-ratio size-up runs again, but only while the system's
        ' error list is empty.
        If Me._inputMode = InputModeTypes.冷媒配管 Then
            If _activeSystem.ErrorLists.Count = 0 Then
                _activeSystem.AutoSizeUpByCapacityRatio()
            End If
        End If

        ' The renewal UI is updated only when the number of added shapes equals the system's
        ' outdoor unit count.
        If objTypeKey = ObjectTypeKeys.室外機 And Not _activeSystem.OutdoorUnitDivision Is Nothing Then
            '作図中のものが一番最後に配置された場合
            If e.Shapes.Count = _activeSystem.OutdoorUnits.Count Then
                'リニューアルの場合、[リニューアル情報の確認] を実行
                If _activeSystem.OperationMode = OperationModeKeys.リニューアル Then
                    ' In renewal mode the renewal menu entries are shown, and unless the
                    ' configuration turns it off, the renewal info dialog opens.
                    _root.MainWindow.RenewalToolSeparator.Visible = True
                    _root.MainWindow.RenewalInfoMenuItem.Visible = True
                    If Not _root.AppConfig.NotShowRenewalInfo Then
                        _sdoActivePage.Draw()
                        Dim dlg As New Belsara.DialogObjects.RenewalInfoDialog(_root)
                        dlg.StartPosition = FormStartPosition.Manual
                        ' The modeless dialog is centered over the main window using integer
                        ' division; for example, a 1000-wide window at Left 100 and a 400-wide
                        ' dialog give Left 100 + 300 = 400.
                        dlg.Left = _root.MainWindow.Left +
                            ((_root.MainWindow.Width - dlg.Width) \ 2)
                        dlg.Top = _root.MainWindow.Top +
                            ((_root.MainWindow.Height - dlg.Height) \ 2)
                        dlg.Owner = _root.MainWindow
                        dlg.Show()
                    End If
                Else
                    ' Outside renewal mode the renewal menu entries are hidden.
                    _root.MainWindow.RenewalToolSeparator.Visible = False
                    _root.MainWindow.RenewalInfoMenuItem.Visible = False
                End If
            End If
        End If
        ' Every addition that does not leave early through the paste path ends by raising
        ' ShapeSelected with the original event arguments.
        RaiseEvent ShapeSelected(sender, e)
    End Sub


End Class
