' Handles the floating text box used to edit values in place on the drawing page, and starts
' placement of new unit, accessory and controller shapes. The box's Tag holds its edit target: a
' text shape is a comment, and a plain shape whose own Tag is a Tube or IndoorUnit takes a numeric
' length or elevation. A numeric edit may also warn about and change tube size-up, then raises the
' shared refresh flags before AfterEditProcedure(False), AutoSizeUpByCapacityRatio and a redraw.
' Enter hides the box and opens the next editable shape. StartUserShapeMode maps a catalogue
' object to an image key, shape type, layer and input mode, builds shapes in a detached collection
' and hands them to the page's paste action.
Imports System.Diagnostics.CodeAnalysis
Imports Belsara.Utilitys
Imports Belsara.FixedDataObjects
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Talvato.SpgGlobalModule

''' <summary>本システムのSDOのタスク処理</summary>
''' <remarks></remarks>
Partial Friend Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region "field definition"
#End Region

#Region "properties"
#End Region

#Region "ReadTextboxText"
    ''' <summary>
    ''' Writes the text box contents back to the box's Tag target. With no Tag and non-empty text it
    ''' creates a new comment; with no Tag and empty text it does nothing. The Validated handler
    ''' calls it only when a Tag is set.
    ''' </summary>
    Private Sub RefrectionText()
        If Me._textBox.Tag IsNot Nothing Then
            If TypeOf (Me._textBox.Tag) Is SdoTextShape Then
                ' A comment edited down to an empty string is removed from the page instead of
                ' being kept as a blank text shape.
                If Me._textBox.Text.Length > 0 Then
                    Dim textShape As SdoTextShape
                    textShape = DirectCast(Me._textBox.Tag, SdoTextShape)
                    textShape.Text = Me._textBox.Text
                    textShape.Refresh()
                Else
                    Me._sdoActivePage.Shapes.Remove(DirectCast(Me._textBox.Tag, SdoShape), True)
                End If

                Me._sdoActivePage.Draw()
            ElseIf TypeOf (Me._textBox.Tag) Is SdoShape Then
                ' Non-numeric input is ignored for tubes and indoor units: nothing is assigned and
                ' no refresh runs.
                If IsNumeric(Me._textBox.Text) Then
                    With DirectCast(Me._textBox.Tag, SdoShape)
                        Dim changeFlg As Boolean = False

                        If TypeOf (.Tag) Is Tube Then
                            Dim myTube As Tube = DirectCast(.Tag, Tube)
                            Dim length As Double = ConvertValue.ToDouble(Me._textBox.Text)
                            ' The new value is compared with the old one before assignment, so
                            ' changeFlg is True only for a real change. For example, typing 12
                            ' over a length of 12 leaves it False, although the value is still
                            ' assigned.
                            changeFlg = length <> myTube.Length
                            myTube.Length = length
                        ElseIf TypeOf (.Tag) Is IndoorUnit Then
                            ' Indoor units take their elevation from the same box, so one numeric
                            ' entry path serves both shape kinds.
                            Dim editIndoorUnit As IndoorUnit = DirectCast(.Tag, IndoorUnit)
                            Dim elevation As Double = ConvertValue.ToDouble(Me._textBox.Text)
                            changeFlg = elevation <> editIndoorUnit.Elevation
                            editIndoorUnit.Elevation = elevation
                        End If
                        ' Results are recalculated and size-up rules applied only on a real
                        ' change. The refresh flags and AfterEditProcedure further down still run
                        ' for any numeric input.
                        If changeFlg = True Then
                            Me._activeSystem.RefreshResult()

                            If Me._activeSystem.OperationMode = OperationModeKeys.リニューアル Then
                                '改造時には自動で太くしない
                                Dim renewalFlg As Boolean = False
                                ' In renewal mode, the main-tube size-up refresh is requested only
                                ' for the renewal group keys listed here. The request applies to
                                ' tube and elevation edits alike.
                                Select Case Me._activeSystem.OutdoorUnitDivision.GroupKey
                                    Case OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル, OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル,
                                        OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル,
                                        OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル,
                                        OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                                        renewalFlg = True
                                End Select
                                If renewalFlg Then
                                    Me._refreshMainTubeSizeUp = True
                                End If
                                '改造時に長さが30m以上でかつ太くしていないものは警告(2012/01/27)
                                If TypeOf (.Tag) Is Tube Then
                                    Dim editTube As Tube = DirectCast(.Tag, Tube)
                                    If Me._activeSystem.OutdoorUnitDivision IsNot Nothing Then
                                        Select Case Me._activeSystem.OutdoorUnitDivision.GroupKey
                                            Case OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル,
                                                OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル,
                                                OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル,
                                                OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                                                ' Only a tube whose first incoming item is a 分岐菅 and
                                                ' whose first outgoing item is a 室内機 qualifies.
                                                ' Empty In/Out lists are checked first so index 0 is
                                                ' never read on an empty list.
                                                If editTube.InItems.Count > 0 AndAlso GetObjectType(editTube.InItems(0)) = ObjectTypeKeys.分岐菅 AndAlso
                                            editTube.OutItems.Count > 0 AndAlso GetObjectType(editTube.OutItems(0)) = ObjectTypeKeys.室内機 Then
                                                    '分岐後の配管しか太く出来ないため
                                                    If editTube.Length > 30 Then
                                                        '30m以上のため太くする
                                                        If editTube.SizeUpped = False OrElse (editTube.SizeUpIndex = editTube.ManualSizeUpIndex AndAlso editTube.ManualSizeUpIndex >= 1) Then
                                                            Dim text1 As String = Me._root.TextManager.GetText(23703)
                                                            Dim text2 As String = Me._root.TextManager.GetText(23701)

                                                            MessageBox.Show(text1 & vbNewLine & text2, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                            editTube.ChangeSizeUpIndex(True)
                                                        End If
                                                    Else
                                                        ' At 30 or less, a tube that was sized up is put
                                                        ' back with ChangeSizeUpIndex(False); one that was
                                                        ' never sized up is left alone.
                                                        If editTube.SizeUpped Then
                                                            '30m未満のため戻す
                                                            editTube.ChangeSizeUpIndex(False)
                                                        End If
                                                    End If
                                                End If
                                        End Select
                                    End If
                                End If
                            Else
                                ' Outside renewal mode only tube edits request the main-tube
                                ' size-up refresh; elevation edits do not.
                                If TypeOf (.Tag) Is Tube Then
                                    Me._refreshMainTubeSizeUp = True

                                    Dim flg As Boolean = False
                                    Dim editTube As Tube = DirectCast(.Tag, Tube)
                                    Dim isClearTag As Boolean = False
                                    If Me._activeSystem.OutdoorUnitDivision IsNot Nothing Then

                                        'PACにのみ対応(2012/09/26)
                                        Select Case Me._activeSystem.OutdoorUnitDivision.GroupKey
                                            ' The non-renewal group keys checked here get the same
                                            ' branch-to-indoor-unit test and 30 m warning as in
                                            ' renewal mode.
                                            Case OutdoorUnitGroupKeys.PAC_UX4_2WAY, OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ,
                                            OutdoorUnitGroupKeys.PAC_UX5_2WAY, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, OutdoorUnitGroupKeys.PAC_ULR5_2WAY
                                                If editTube.InItems.Count > 0 AndAlso GetObjectType(editTube.InItems(0)) = ObjectTypeKeys.分岐菅 AndAlso
                                                editTube.OutItems.Count > 0 AndAlso GetObjectType(editTube.OutItems(0)) = ObjectTypeKeys.室内機 Then
                                                    '分岐後の配管しか太く出来ないため
                                                    If editTube.Length > 30 Then
                                                        '30m以上のため太くする
                                                        If editTube.SizeUpped = False OrElse (editTube.SizeUpIndex = editTube.ManualSizeUpIndex AndAlso editTube.ManualSizeUpIndex >= 1) Then
                                                            Dim text1 As String = Me._root.TextManager.GetText(23703)
                                                            Dim text2 As String = Me._root.TextManager.GetText(23701)

                                                            MessageBox.Show(text1 & vbNewLine & text2, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                                            editTube.ChangeSizeUpIndex(True)
                                                        End If
                                                    Else
                                                        If editTube.SizeUpped Then
                                                            '30m未満のため戻す
                                                            editTube.ChangeSizeUpIndex(False)
                                                        End If
                                                    End If
                                                End If
                                        End Select
                                    End If
                                End If
                            End If
                        End If


                        ' Re-collects the refrigerant tubing layer's shapes from the page before
                        ' the refresh flags are raised and AfterEditProcedure(False) is called.
                        Me.CollectPolygonShapes(Me._sdoActivePage.Shapes, ReservedLayerKeys.RefrigerantTubing, Nothing)
                        Me._refreshConnection = True
                        Me._refreshModelName = True
                        Me._refreshErrorList = True
                        Me._refreshResult = True
                        Me._refreshGenerateAccessories = True
                        Me.AfterEditProcedure(False)

                        ' Capacity-ratio size-up runs after the edit procedure and before the page
                        ' is redrawn.
                        Me._activeSystem.AutoSizeUpByCapacityRatio()

                        Me._sdoActivePage.Draw()
                    End With
                End If
            End If
        ElseIf Me._textBox.Text.Length > 0 Then
            'コメントの場合はテキスト内容をコメントに反映(2011/12/07)
            Dim pinPoint As SdoPoint = Me._sdoActivePage.ScreenGraphics.GetWorldPoint(Me._textBox.Location)
            ' Converts the box's screen location to world coordinates so the new comment appears
            ' where the box was shown.
            Dim textShape As SdoTextShape = Me._sdoActivePage.Shapes.AddText(pinPoint.X, pinPoint.Y, Me._textBox.Text, 106)
            ' The Comment and its text shape are linked both ways, through the shape's Tag and the
            ' comment's Shape. Later edits rely on this link to find the comment from the shape.
            Dim newComment As Comment = Me._activeSystem.Comments.Add()
            textShape.Tag = newComment
            newComment.Shape = textShape
            textShape.TextFontHeight = 18
            textShape.Pin = pinPoint
            textShape.PinType = CType(0, SdoShapePinTypes)
            textShape.Refresh()
        End If
    End Sub

    '全選択モードにする
    Private Sub _textBox_GotFocus(sender As Object, e As EventArgs) Handles _textBox.GotFocus
        Me._textBox.SelectionStart = 0
        Me._textBox.SelectionLength = Me._textBox.TextLength
    End Sub

    ''' <summary>
    ''' Enter commits and moves on, and Escape cancels. Hiding the box does not write the value
    ''' itself; that is left to the Validated handler, which reads the Tag.
    ''' </summary>
    Private Sub _textBox_KeyDown(sender As Object, e As KeyEventArgs) Handles _textBox.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                Me._textBox.Hide()
                ' Comments and new-comment input end the edit and give focus back to the page.
                ' Tube and unit edits chain to another shape instead.
                If Me._textBox.Tag Is Nothing Or TypeOf (Me._textBox.Tag) Is SdoTextShape Then
                    '入力ボックスのフォーカスを外す
                    Me._sdoActivePage.WindowEnterFocus = True
                    Me._sdoActivePage.AutoScroll = False
                    Me._sdoActivePage.Draw()
                Else
                    ' Finds the next shape to edit, passing whether Shift is held. Enter walks
                    ' through tube lengths and elevations without reopening the box by hand.
                    Dim nextShape As SdoShape = Me.SearchNextPositionShape(DirectCast(Me._textBox.Tag, SdoShape), e.Shift)
                    If nextShape IsNot Nothing Then
                        ' The next shape becomes the only selection before its editor opens.
                        ' EditTubingLength or EditIndoorUnitElevation is chosen by that shape's
                        ' Tag type.
                        Me._sdoActivePage.Selection.Clear()
                        Me._sdoActivePage.Selection.Add(nextShape)
                        Me._sdoActivePage.Draw()

                        If TypeOf (nextShape.Tag) Is Tube Then
                            Me.EditTubingLength(nextShape)
                        ElseIf TypeOf (nextShape.Tag) Is IndoorUnit Then
                            Me.EditIndoorUnitElevation(nextShape)
                        End If
                    End If
                End If
            Case Keys.Escape
                Me.SdoWrapperActionMode = SdoWrapperActionModeKeys.Normal
                ' The Tag is cleared before hiding. Any Validated that fires afterwards then skips
                ' RefrectionText, and the typed text is discarded.
                Me._textBox.Tag = Nothing
                Me._textBox.Hide()
                Me._sdoActivePage.Draw()
        End Select
    End Sub

    ''' <summary>
    ''' Marks the Enter character (13) as handled so it is not inserted or processed further by the
    ''' text box. KeyDown has already acted on the key.
    ''' </summary>
    Private Sub _textBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _textBox.KeyPress
        If e.KeyChar = Convert.ToChar(13) Then
            e.Handled = True
        End If
    End Sub

    Private Sub _textBox_Validated(sender As Object, e As EventArgs) Handles _textBox.Validated
        ' The Tag check keeps a box with no target from creating anything when it loses focus.
        If Me._textBox.Tag IsNot Nothing Then
            Me.RefrectionText()
        End If
    End Sub
#End Region

#Region "add user drawi9ng shape"
    ''' <summary>ユーザーイメージにより作図を開始します。</summary>
    ''' <param name="baseObject">作図開始起点オブジェクト</param>
    ''' <remarks>新規作成呼び出し</remarks>
    Public Sub StartUserShapeMode(baseObject As Object)
        Dim imageKey As String = ""
        Dim addCtrlKey As Boolean = True
        Dim isEnableButton As Boolean = True
        Dim gridWidth As Double = 200
        Dim gridHeight As Double = 200
        Dim activeLayerKey As ReservedLayerKeys
        Dim newInputMode As InputModeTypes = InputModeTypes.None
        Dim shapeType As ObjectTypeKeys = ObjectTypeKeys.None
        activeLayerKey = ReservedLayerKeys.Unit
        Dim maxCount As Integer
        If TypeOf (baseObject) Is FixedOutdoorUnitDivision Then
            '室外機ユニット
            Dim division As FixedOutdoorUnitDivision = DirectCast(baseObject, FixedOutdoorUnitDivision)
            ' A set division (SetFlg True) leaves imageKey empty, so nothing is placed from the
            ' division itself. Set units are placed further down through a FixedOutdoorUnit.
            If division.SetFlg = False Then
                imageKey = division.ImageKey
                shapeType = ObjectTypeKeys.室外機
            End If
            '追加可能かチェック
            If Me._activeSystem.OutdoorUnits.Count > 0 Then
                ' The limit counts the unit about to be placed. Example: with MaxOutdoorUnits 3
                ' and 2 units present, 3 >= 3, so both paste flags are turned off for this last
                ' placement.
                If Me._activeSystem.OutdoorUnits.Count + 1 >= Me._activeSystem.MaxOutdoorUnits Then
                    addCtrlKey = False
                    isEnableButton = False
                End If
            Else
                ' With no outdoor units yet, only a division limited to 1 turns the flags off.
                If division.MaxOutdoorUnits = 1 Then
                    addCtrlKey = False
                    isEnableButton = False
                End If
            End If
        ElseIf TypeOf (baseObject) Is FixedOutdoorUnit Then
            Dim unit As FixedOutdoorUnit = DirectCast(baseObject, FixedOutdoorUnit)
            imageKey = unit.ImageKey
            shapeType = ObjectTypeKeys.室外機
            '追加可能かチェック
            If Me._activeSystem.OutdoorUnits.Count > 0 Then
                maxCount = Me._activeSystem.MaxOutdoorUnits
                If Me._activeSystem.OutdoorUnits.Count + 1 >= maxCount Then
                    addCtrlKey = False
                    isEnableButton = False
                End If
            Else
                '単機ユニットタイプのため1台までしか設置できない
                maxCount = unit.Division.MaxOutdoorUnits
                ' A positive unit-level MaxOutdoorUnits overrides the division's value. Example:
                ' division 4 and unit 1 give maxCount 1, which turns both flags off.
                If unit.MaxOutdoorUnits > 0 Then
                    maxCount = unit.MaxOutdoorUnits
                End If
                If maxCount = 1 Then
                    addCtrlKey = False
                    isEnableButton = False
                End If
            End If

        ElseIf TypeOf (baseObject) Is FixedIndoorUnitDivision Then
            imageKey = DirectCast(baseObject, FixedIndoorUnitDivision).ImageKey
            shapeType = ObjectTypeKeys.室内機
            '追加可能かチェック
            If Me._activeSystem.IndoorUnits.Count + 1 >= Me._activeSystem.OutdoorUnits.Typical.Master.MaxIndoorUnits Then
                addCtrlKey = False
                isEnableButton = False
            End If

        ElseIf TypeOf (baseObject) Is FixedIndoorUnit Then
            imageKey = DirectCast(baseObject, FixedIndoorUnit).ImageKey
            shapeType = ObjectTypeKeys.室内機
            '追加可能かチェック
            If Me._activeSystem.IndoorUnits.Count + 1 >= Me._activeSystem.OutdoorUnits.Typical.Master.MaxIndoorUnits Then
                addCtrlKey = False
                isEnableButton = False
            End If
        ElseIf TypeOf (baseObject) Is FixedIceThermalStorageUnit Then
            imageKey = DirectCast(baseObject, FixedIceThermalStorageUnit).ImageKey
            shapeType = ObjectTypeKeys.氷蓄熱ユニット
            ' For ice thermal storage units addCtrlKey is always off. isEnableButton is turned off
            ' only when the NeedIceThermalUnits limit is reached.
            addCtrlKey = False
            '追加可能かチェック
            If Me._activeSystem.IceThermalStorageUnits.Count + 1 >= Me._activeSystem.OutdoorUnits.Typical.Master.NeedIceThermalUnits Then
                addCtrlKey = False
                isEnableButton = False
            End If

        ElseIf TypeOf (baseObject) Is FixedHeaderJoint Then
            'ヘッダーは同じキーの物を使用
            imageKey = "header_single"
            shapeType = ObjectTypeKeys.ヘッダー
            ' Headers use one shared image and a grid width of 0, are placed on the Accessories
            ' layer, and have the enable button off.
            gridWidth = 0
            isEnableButton = False
            activeLayerKey = ReservedLayerKeys.Accessories
        ElseIf TypeOf (baseObject) Is FixedSolenoidValve Then
            imageKey = "solenoid_valve"
            shapeType = ObjectTypeKeys.電磁弁
            addCtrlKey = False
            isEnableButton = False
            activeLayerKey = ReservedLayerKeys.Accessories
        ElseIf TypeOf (baseObject) Is FixedCompoundSolenoidValve Then
            imageKey = "compound_solenoid_valve"
            shapeType = ObjectTypeKeys.集合電磁弁
            addCtrlKey = False
            isEnableButton = False
            activeLayerKey = ReservedLayerKeys.Accessories
        ElseIf TypeOf (baseObject) Is ShapeTagItem Then
            ' For tag items the item type sets the shape type, and Count picks an image variant.
            ' Controllers and the power switch get their layer reassigned by shape type below.
            Dim tabItem As ShapeTagItem = DirectCast(baseObject, ShapeTagItem)
            shapeType = tabItem.ItemType
            activeLayerKey = ReservedLayerKeys.Accessories
            addCtrlKey = False
            isEnableButton = False
            Select Case tabItem.ItemType
                Case ObjectTypeKeys.ヘッダー
                    If tabItem.Count = 2 Then
                        imageKey = "header_double"
                    Else
                        imageKey = "header_single"
                    End If
                Case ObjectTypeKeys.トリプル
                    '既に配置されていればメッセージ(2011/04/27)
                    If Me._activeSystem.TripleBranches.Count > 0 Then
                        Dim text As String = Me._root.TextManager.GetText(5014)
                        MessageBox.Show(text, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    ' Counts 0 and 1 give the left variant, and 2 to 4 give top, right and bottom.
                    ' Any other count leaves imageKey empty, and nothing is placed.
                    Select Case tabItem.Count
                        Case 0, 1
                            imageKey = "triple_left"
                        Case 2
                            imageKey = "triple_top"
                        Case 3
                            imageKey = "triple_right"
                        Case 4
                            imageKey = "triple_bottom"
                    End Select
                Case ObjectTypeKeys.ボールバルブ
                    imageKey = "ballvalve_h"
                    ' Ball valves and ガス管弁キット go on the TubeAccessories layer instead of
                    ' Accessories.
                    activeLayerKey = ReservedLayerKeys.TubeAccessories
                Case ObjectTypeKeys.ガス管弁キット
                    imageKey = "rap_valve"
                    'ここで作成するキーは新規作成時のみ(2011/12/06)
                    activeLayerKey = ReservedLayerKeys.TubeAccessories
                Case ObjectTypeKeys.レデューサー
                    imageKey = "reducer_left"
                Case ObjectTypeKeys.インテリジェントコントローラ
                    imageKey = "intelligent_controller"
                Case ObjectTypeKeys.マルチコントローラ, ObjectTypeKeys.ONOFF集中コントローラ
                    If tabItem.ItemType = ObjectTypeKeys.マルチコントローラ Then
                        imageKey = "multi_controller"
                    Else
                        imageKey = "onoff_controller"
                    End If
                Case ObjectTypeKeys.システムコントローラ
                    imageKey = "system_controller"
                Case ObjectTypeKeys.ゲートウェイ
                    imageKey = "ammy_adapter"
                Case ObjectTypeKeys.スケジュールタイマー
                    imageKey = "schedule_timer"
                Case ObjectTypeKeys.通信アダプタ
                    imageKey = "communication_adapter"
                Case ObjectTypeKeys.電源開閉器
                    imageKey = "power_switch"
            End Select
        End If
        ' The shape type also picks the input mode. Controller types switch the layer to
        ' Controllers, replacing any layer chosen above.
        Select Case shapeType
            Case ObjectTypeKeys.インテリジェントコントローラ, ObjectTypeKeys.マルチコントローラ, ObjectTypeKeys.システムコントローラ,
                ObjectTypeKeys.スケジュールタイマー, ObjectTypeKeys.ゲートウェイ, ObjectTypeKeys.通信アダプタ, ObjectTypeKeys.ONOFF集中コントローラ
                newInputMode = InputModeTypes.操作配線
                activeLayerKey = ReservedLayerKeys.Controllers
            Case ObjectTypeKeys.トリプル, ObjectTypeKeys.ヘッダー, ObjectTypeKeys.電磁弁, ObjectTypeKeys.集合電磁弁, ObjectTypeKeys.ボールバルブ, ObjectTypeKeys.ガス管弁キット, ObjectTypeKeys.電動弁, ObjectTypeKeys.レデューサー
                '冷媒配管(2011/10/12)
                newInputMode = InputModeTypes.冷媒配管
            Case ObjectTypeKeys.電源開閉器
                newInputMode = InputModeTypes.電源配線
                activeLayerKey = ReservedLayerKeys.PowerSupplyWiring '電源配線レイヤー

        End Select
        ' The InputMode property is set only when a mode was chosen and it differs from the
        ' current field value. Types with no mode keep the current one.
        If newInputMode <> InputModeTypes.None And newInputMode <> Me._inputMode Then
            Me.InputMode = newInputMode
        End If
        If imageKey.Length > 0 Then
            ' An image key missing from the ImageManager shows the key in a warning and places
            ' nothing.
            If Me._root.ImageManager.Contains(imageKey) = False Then
                MessageBox.Show(imageKey & vbNewLine & "not registerd", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Else
                Dim isAddOK As Boolean = False
                Dim img As Image = Me._root.ImageManager.GetImage(imageKey)
                Dim newShape As SdoShape
                ' Shapes are built in a detached collection with no page owner. They reach the
                ' page only through SetPasteAction, at a place the user chooses.
                Dim shapes As New SdoShapes(Nothing)
                newShape = Nothing
                '室外機ユニットの場合複数行の場合の処理(2014/04/11)
                If shapeType = ObjectTypeKeys.室外機 AndAlso TypeOf baseObject Is FixedOutdoorUnit Then
                    Dim unit As FixedOutdoorUnit = DirectCast(baseObject, FixedOutdoorUnit)
                    '組ユニットの場合(2014/04/10)

                    If unit.Division.SetFlg Then
                        Dim pinX As Double = 0
                        Dim pinY As Double = 0
                        ' Set units are laid out from the 1-based SetOutdoorUnits, 200 apart in x.
                        ' The row wraps after the TopRowUnitCount-th unit. Example: 3 units with
                        ' TopRowUnitCount 2 are placed at (0,0), (200,0) and (0,-200). With a
                        ' count of 0 they stay in one row.
                        For i As Integer = 1 To unit.SetOutdoorUnits.Count
                            Dim su As FixedOutdoorUnit = DirectCast(unit.SetOutdoorUnits(i), FixedOutdoorUnit)
                            newShape = Me.SpgAddSdoImageShape(shapes, New SdoPoint(pinX, pinY), su.ImageKey, shapeType,
                                                               ReservedLayerKeys.Unit)
                            ' Each piece is tagged with its own sub-unit, and its SubItem points
                            ' back to the whole set unit chosen by the user.
                            Dim item As New ShapeTagItem(shapeType, su)
                            item.SubItem = baseObject
                            newShape.Tag = item
                            '室外機複数台の場合x座標がずれる(20140120 №073-60)
                            If unit.TopRowUnitCount > 0 AndAlso i = unit.TopRowUnitCount Then
                                pinX = 0
                                pinY -= 200
                            Else
                                '基準点の左上基準のため座標を変えない様にここで座標を足す(2012/11/27)
                                pinX += 200
                            End If
                        Next
                        isAddOK = True

                        ' A set is pasted as one group, so both repeat-add flags are turned off
                        ' whatever the limit checks said.
                        addCtrlKey = False
                        isEnableButton = False
                    End If
                End If
                If isAddOK = False Then
                    ' 優先3-007 20140525 予定対応 室外・室内複数台かけの個数に対応
                    newShape = Me.SpgAddSdoImageShape(shapes, New SdoPoint(0, 0), imageKey, shapeType, ReservedLayerKeys.Unit)
                    Dim item As New ShapeTagItem(shapeType, baseObject)
                    item.ImageKey = imageKey
                    newShape.Tag = item
                    If shapeType = ObjectTypeKeys.室内機 Then
                        Dim drawingIndoor As FixedIndoorUnitDivision = Nothing
                        '双方向の場合の線を追加(2013/06/17)
                        If TypeOf baseObject Is FixedIndoorUnit Then
                            drawingIndoor = DirectCast(baseObject, FixedIndoorUnit).Division
                        ElseIf TypeOf baseObject Is FixedIndoorUnitDivision Then
                            drawingIndoor = DirectCast(baseObject, FixedIndoorUnitDivision)
                        End If
                        ' An indoor unit whose division has TwinOutdoorUnit gets two connection
                        ' points 10 either side of its pin. Example: a pin at (0,0) gives points
                        ' (-10,0) and (10,0).
                        If drawingIndoor IsNot Nothing AndAlso drawingIndoor.TwinOutdoorUnit Then
                            newShape.FunctionPoints.Clear()
                            newShape.FunctionPoints.Add(CType(0, SdoFunctionPointTypes), newShape.Pin.X - 10, newShape.Pin.Y, 0, False, "")
                            newShape.FunctionPoints.Add(CType(0, SdoFunctionPointTypes), newShape.Pin.X + 10, newShape.Pin.Y, 0, False, "")
                        End If
                    End If
                End If
                ' The paste is anchored at the first shape's pin, with the grid size and both
                ' flags worked out above.
                If shapes.Count > 0 Then
                    Me._sdoActivePage.ActiveLayerKey = activeLayerKey
                    Me._sdoActivePage.SetPasteAction(shapes, shapes.First.Pin, addCtrlKey, isEnableButton, gridWidth, gridHeight)
                End If
            End If
        End If
    End Sub


    '開発中のテスト用(2012/12/13)
    Public Sub TestMethod()
        ' With Shift held the control wiring group keys are reset; otherwise they are assigned.
        If (Control.ModifierKeys And Keys.Shift) > 0 Then
            Me._activeSystem.ResetControlWiringGroupKey()
        Else
            Me._activeSystem.SetControlWiringGroupKey()
        End If
        ' Raises the same refresh flags as a text edit, so AfterEditProcedure(False) rebuilds the
        ' same derived data, and then redraws the page.
        Me._refreshConnection = True
        Me._refreshModelName = True
        Me._refreshErrorList = True
        Me._refreshResult = True
        Me._refreshGenerateAccessories = True
        Me.AfterEditProcedure(False)
        Me._sdoActivePage.Draw()
    End Sub
#End Region


End Class
