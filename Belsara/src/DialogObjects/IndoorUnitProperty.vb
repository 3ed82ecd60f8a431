' Edits the properties of one indoor unit, or of every indoor unit in a shape selection, by
' filling the controls from a template unit and writing the edited values back. With a selection,
' the first IndoorUnit found becomes the template, and each field where a later unit differs gets
' a Various flag. A flagged field is shown blank, unselected or indeterminate, and the selection
' overload of ReflectionInputData leaves it alone unless the user enters a value. The division,
' model, remote controller and sensor lists cascade: choosing a division rebuilds the model list,
' then the remote controller list, then the sensor list. SetIndoorUnitSetting starts that chain by
' selecting the template's division. Temperature boxes are range-checked as they lose focus and
' their partner value is recomputed, and OK also checks the model and the elevation before closing
' with DialogResult.OK.
Imports Talvato.SpgGlobalModule
Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects
Imports Belsara.DrawingObjects
Imports Belsara.Utilitys
Imports Talvato.SpgGlobalModule.SpgConst

Namespace DialogObjects
Friend Class IndoorUnitProperty
    Inherits DialogBase

    ''' <summary>
    ''' The document's active system, read once in each constructor. It decides which divisions are
    ''' usable and which model capacities are listed, and it supplies the elevation shown in the
    ''' system setting label.
    ''' </summary>
    Private _activeSystem As TubingSystem = Nothing
    ''' <summary>
    ''' Template unit whose values fill the controls and whose Master is preselected in the model
    ''' list. In the selection constructor it is a new IndoorUnit that imports the first selected
    ''' unit; in the single-unit constructor it is the caller's own unit.
    ''' </summary>
    Private _indoorUnit As IndoorUnit = Nothing

    ''' <summary>
    ''' Each Various flag is True when at least two selected indoor units differ in that field. The
    ''' field is then shown blank, unselected or indeterminate, and a blank left that way is not
    ''' written back. The single-unit constructor leaves every flag False.
    ''' </summary>
    Private _divisionVarious As Boolean = False
    Private _modelNameVarious As Boolean = False
    Private _drawingVarious As Boolean = False
    Private _roomNameVarious As Boolean = False
    Private _elevationVarious As Boolean = False
    Private _remoconVarious As Boolean = False
    Private _remoconCountVarious As Boolean = False
    Private _sDBVarious As Boolean = False
    Private _wDBVarious As Boolean = False
    Private _sWBVarious As Boolean = False
    Private _wWBVarious As Boolean = False
    Private _sRHVarious As Boolean = False
    Private _wRHVarious As Boolean = False
    Private _timerVarious As Boolean = False
    Private _relayBoardVarious As Boolean = False
    Private _extensionVarious As Boolean = False
    Private _econaviVarious As Boolean = False

    ''' <summary>
    ''' Builds the dialog for a shape selection, which may also hold shapes that are not indoor
    ''' units.
    ''' </summary>
    Public Sub New(ByVal ownerRoot As Root, ByVal shapeSelection As SdoShapeSelection)
        MyBase.New(ownerRoot)

        'この呼び出しは、Windows フォーム デザイナに必要です。
        InitializeComponent()

        Me.InitializeForm()

        Me.AddKeyPressHandlers()

        ' テキストマネージャからテキストを取得し設定
        ownerRoot.TextManager.InitializeWindow(Me)

        ' Must be set before InitializeDivisionComboBox, which filters divisions by this system.
        Me._activeSystem = Me._root.ActiveDocument.ActiveSystem

        ownerRoot.SetHelpTopic(Me, HelpTopicIDs.室内機の設定_室内機設定)

        '種類コンボボックス初期化
        Me.InitializeDivisionComboBox()
        ' No division is selected yet at this point. The 無線式 and 専用リモコン entries therefore stay out
        ' of the remote controller list, and the sensor list stays empty. Both are rebuilt once
        ' SetIndoorUnitSetting selects a division and the SelectedIndexChanged handler runs.
        Me.InitializeRemoteControllerComboBox()
        Me.InitializeEcoNaviSensorComboBox()

        Dim tmpindoorUnit As New IndoorUnit
        ' Marks whether the template has been taken. If the selection holds no indoor unit, the
        ' template stays a default IndoorUnit and no flag is raised.
        Dim firstFound As Boolean = False

        For i As Integer = 0 To shapeSelection.Count - 1
            Dim shape As SdoShape = shapeSelection(i)
            ' Shapes whose Tag is not an IndoorUnit are skipped. Every other unit is compared with
            ' the first IndoorUnit found in the selection.
            If shape.Tag IsNot Nothing AndAlso TypeOf (shape.Tag) Is IndoorUnit Then
                Dim indoorTmp As IndoorUnit = CType(shape.Tag, IndoorUnit)
                If Not firstFound Then
                    firstFound = True
                    tmpindoorUnit.Import(indoorTmp, False)
                Else
                    ' Masters and divisions are compared by reference, so units count as alike
                    ' only when they point at the same fixed-data object. The text fields below
                    ' compare by value and the temperatures by exact equality, so 26.0 against
                    ' 26.05 raises the flag.
                    If indoorTmp.Master IsNot tmpindoorUnit.Master Then
                        _modelNameVarious = True
                    End If
                    If indoorTmp.MasterDivision IsNot tmpindoorUnit.MasterDivision Then
                        _divisionVarious = True
                    End If
                    If indoorTmp.DrawingNumber <> tmpindoorUnit.DrawingNumber Then
                        _drawingVarious = True
                    End If
                    If indoorTmp.RoomName <> tmpindoorUnit.RoomName Then
                        _roomNameVarious = True
                    End If
                    If indoorTmp.Elevation <> tmpindoorUnit.Elevation Then
                        _elevationVarious = True
                    End If

                    If indoorTmp.Temperature.DB.Summer <> tmpindoorUnit.Temperature.DB.Summer Then
                        _sDBVarious = True
                    End If
                    If indoorTmp.Temperature.DB.Winter <> tmpindoorUnit.Temperature.DB.Winter Then
                        _wDBVarious = True
                    End If
                    If indoorTmp.Temperature.WB.Summer <> tmpindoorUnit.Temperature.WB.Summer Then
                        _sWBVarious = True
                    End If
                    If indoorTmp.Temperature.WB.Winter <> tmpindoorUnit.Temperature.WB.Winter Then
                        _wWBVarious = True
                    End If
                    If indoorTmp.Temperature.RH.Summer <> tmpindoorUnit.Temperature.RH.Summer Then
                        _sRHVarious = True
                    End If
                    If indoorTmp.Temperature.RH.Winter <> tmpindoorUnit.Temperature.RH.Winter Then
                        _wRHVarious = True
                    End If
                    If indoorTmp.Timer <> tmpindoorUnit.Timer Then
                        _timerVarious = True
                    End If
                    If indoorTmp.RelayBoard <> tmpindoorUnit.RelayBoard Then
                        _relayBoardVarious = True
                    End If
                    If indoorTmp.RemoteControllerKey <> tmpindoorUnit.RemoteControllerKey Then
                        _remoconVarious = True
                    End If
                    If indoorTmp.RemoteControllerCount <> tmpindoorUnit.RemoteControllerCount Then
                        _remoconCountVarious = True
                    End If
                    If indoorTmp.Extension <> tmpindoorUnit.Extension Then
                        _extensionVarious = True
                    End If
                    If indoorTmp.EcoNaviKey <> tmpindoorUnit.EcoNaviKey Then
                        _econaviVarious = True
                    End If
                End If
            End If
        Next

        Me._indoorUnit = tmpindoorUnit
        ' Counts every selected shape, not only indoor units. With more than one shape the order
        ' box is cleared and disabled, which makes SetIndoorUnitSetting skip it, and the selection
        ' overload of ReflectionInputData writes Order only for a one-shape selection.
        If shapeSelection.Count > 1 Then
            Me.orderTextBox.Text = ""
            Me.orderTextBox.Enabled = False
        End If

        ' Runs after all flags are known, since the display of each field depends on its flag.
        SetIndoorUnitSetting()
    End Sub

    ''' <summary>
    ''' Builds the dialog for a single unit. Every flag stays False, so all fields are shown and all
    ''' are written back.
    ''' </summary>
    Public Sub New(ByVal ownerRoot As Root, ByVal iu As IndoorUnit)
        MyBase.New(ownerRoot)

        'この呼び出しは、Windows フォーム デザイナに必要です。
        InitializeComponent()

        Me.InitializeForm()

        Me.AddKeyPressHandlers()

        ' テキストマネージャからテキストを取得し設定
        ownerRoot.TextManager.InitializeWindow(Me)

        ' The position is restored here and again by the Load handler.
        Me.Location = Me._root.AppConfig.GetFormLocation(Me)
        Me._root.AppConfig.SetFormPosInScreen(Me)

        Me._activeSystem = Me._root.ActiveDocument.ActiveSystem

        ' The passed unit itself becomes the template, so its Master is what the model list
        ' preselects.
        Me._indoorUnit = iu

        ownerRoot.SetHelpTopic(Me, HelpTopicIDs.室内機の設定_室内機設定)

        '種類コンボボックス初期化
        Me.InitializeDivisionComboBox()
        Me.InitializeRemoteControllerComboBox()
        Me.InitializeEcoNaviSensorComboBox()

        SetIndoorUnitSetting()
    End Sub

    Private Sub SetIndoorUnitSetting()
        ' Disabled only by the selection constructor, when more than one shape is selected.
        If Me.orderTextBox.Enabled Then
            Me.orderTextBox.Text = Me._indoorUnit.Order.ToString()
        End If

        ' Read from the active system, not from the unit.
        Me.systemSettingValueLabel.Text = Me._activeSystem.Elevation.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0"))

        ' Selecting a division raises divisionComboBox_SelectedIndexChanged, which rebuilds the
        ' model, remote controller and sensor lists. It must come before the model line so that
        ' the model list already holds the template's master. When divisions vary, no division is
        ' selected and those lists are not rebuilt here.
        Me.divisionComboBox.SelectedItem = If(Me._divisionVarious, Nothing, Me._indoorUnit.MasterDivision)

        ' Overrides the first-item default picked during the rebuild, leaving the model unselected
        ' when models vary.
        Me.indoorUnitComboBox.SelectedItem = If(Me._modelNameVarious, Nothing, Me._indoorUnit.Master)

        Me.drawingNumberTextBox.Text = If(Me._drawingVarious, "", Me._indoorUnit.DrawingNumber)
        Me.roomNameTextBox.Text = If(Me._roomNameVarious, "", Me._indoorUnit.RoomName)
        ' Temperatures use the pattern ConvertFormat returns for "0.0", while humidity uses the
        ' plain "0" pattern, so a stored 55.6 shows as 56.
        Me.dbSummerTextBox.Text = If(Me._sDBVarious, "", Me._indoorUnit.Temperature.DB.Summer.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0")))
        Me.dbWinterTextBox.Text = If(Me._wDBVarious, "", Me._indoorUnit.Temperature.DB.Winter.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0")))
        Me.wbSummerTextBox.Text = If(Me._sWBVarious, "", Me._indoorUnit.Temperature.WB.Summer.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0")))
        Me.wbWinterTextBox.Text = If(Me._wWBVarious, "", Me._indoorUnit.Temperature.WB.Winter.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0")))
        Me.rhSummerTextBox.Text = If(Me._sRHVarious, "", Me._indoorUnit.Temperature.RH.Summer.ToString("0"))
        Me.rhWinterTextBox.Text = If(Me._wRHVarious, "", Me._indoorUnit.Temperature.RH.Winter.ToString("0"))
        Me.elevationTextBox.Text = If(Me._elevationVarious, "", Me._indoorUnit.Elevation.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0")))

        ' When extension varies, neither radio button is set here. The selection overload writes
        ' Extension only once one of them is checked.
        If Not Me._extensionVarious Then
            If Me._indoorUnit.Extension Then
                Me.extensionRadioButton.Checked = True
            Else
                Me.installationRadioButton.Checked = True
            End If
        End If

        ' Indeterminate marks a mixed value, and the selection overload skips the field while the
        ' box stays in that state.
        If Me._timerVarious Then
            Me.timerCheckBox.CheckState = CheckState.Indeterminate
        Else
            Me.timerCheckBox.Checked = Me._indoorUnit.Timer
        End If

        If Me._relayBoardVarious Then
            Me.relayBoardCheckBox.CheckState = CheckState.Indeterminate
        Else
            Me.relayBoardCheckBox.Checked = Me._indoorUnit.RelayBoard
        End If
        ' The remote controller is matched by key among the entries
        ' InitializeRemoteControllerComboBox kept. If the template's key was filtered out,
        ' whatever that method selected stays selected.
        With Me.remoteControllerComboBox
            If Me._remoconVarious Then
                .SelectedItem = Nothing
            Else
                For Each item As RemoteControllerItem In .Items
                    If item.Key = Me._indoorUnit.RemoteControllerKey Then
                        .SelectedItem = item
                        Exit For
                    End If
                Next
            End If
        End With

        ' The count list is rebuilt as "1" and "2", so a count maps to index count - 1; for
        ' example, 2 selects index 1. A count of 0 leaves nothing selected, and only counts of 1
        ' and 2 have an entry.
        With Me.remoteControllerCountComboBox
            .Items.Clear()
            For i As Integer = 1 To 2
                .Items.Add(i.ToString())
            Next
            If Me._remoconCountVarious Then
                .SelectedItem = Nothing
            Else
                If Me._indoorUnit.RemoteControllerCount > 0 Then
                    .SelectedIndex = Me._indoorUnit.RemoteControllerCount - 1
                End If
            End If
        End With

        ' Uses the same key match for the sensor. The list is empty when no model is selected or
        ' when the model's EcoNaviSendor is 空白.
        With Me._econaviComboBox
            If Me._econaviVarious Then
                .SelectedItem = Nothing
            Else
                For Each item As EcoNaviSensorItem In .Items
                    If item.Key = Me._indoorUnit.EcoNaviKey Then
                        .SelectedItem = item
                        Exit For
                    End If
                Next
            End If
        End With

    End Sub

    ''' <summary>
    ''' Writes every field of one unit without regard to the flags. It expects a model and a remote
    ''' controller to be selected and all six temperature boxes to hold numbers, since each is
    ''' converted directly with CType.
    ''' </summary>
    Public Sub ReflectionInputData(ByVal iu As IndoorUnit)
        iu.Master = CType(Me.indoorUnitComboBox.SelectedItem, FixedIndoorUnit)
        ' The division is taken from the chosen model, not from the division combo box.
        iu.MasterDivision = iu.Master.Division
        ' A blank order box keeps the unit's current order.
        If Me.orderTextBox.Text.Length > 0 Then
            iu.Order = CType(Me.orderTextBox.Text, Integer)
        End If
        iu.RoomName = Me.roomNameTextBox.Text
        iu.DrawingNumber = Me.drawingNumberTextBox.Text
        iu.Temperature = New Temperature(CType(Me.dbSummerTextBox.Text, Double), _
                                         CType(Me.dbWinterTextBox.Text, Double), _
                                         CType(Me.wbSummerTextBox.Text, Double), _
                                         CType(Me.wbWinterTextBox.Text, Double), _
                                         CType(Me.rhSummerTextBox.Text, Double), _
                                         CType(Me.rhWinterTextBox.Text, Double))
        iu.Elevation = ConvertValue.ToDouble(Me.elevationTextBox.Text)
        iu.RemoteControllerKey = CType(Me.remoteControllerComboBox.SelectedItem, RemoteControllerItem).Key

        If Me._econaviComboBox.SelectedItem IsNot Nothing Then
            iu.EcoNaviKey = CType(Me._econaviComboBox.SelectedItem, EcoNaviSensorItem).Key
        Else
            ' When no sensor is selected, for example because the model has none, the 空白 key is
            ' stored.
            iu.EcoNaviKey = EcoNaviSensorKeys.空白
        End If

        ' With nothing selected, SelectedIndex is -1, which stores a count of 0.
        iu.RemoteControllerCount = Me.remoteControllerCountComboBox.SelectedIndex + 1

        ' An unchecked extension button stores False, so the installation choice and no choice at
        ' all are stored alike.
        iu.Extension = Me.extensionRadioButton.Checked
    End Sub

    ''' <summary>
    ''' Applies the dialog to each IndoorUnit tagged on the selected shapes. A field is written when
    ''' its flag is False or the user gave a value. For example, two units named A and B show a
    ''' blank room name: left blank, both keep their names; with C typed in, both become C.
    ''' </summary>
    Public Sub ReflectionInputData(ByVal selection As SdoShapeSelection)
        For i As Integer = 0 To selection.Count - 1
            Dim shape As SdoShape = selection(i)
            If shape.Tag IsNot Nothing AndAlso TypeOf (shape.Tag) Is IndoorUnit Then

                Dim indoorTmp As IndoorUnit = CType(shape.Tag, IndoorUnit)

                ' Order is written only for a one-shape selection, matching the order box that the
                ' constructor disables otherwise.
                If selection.Count = 1 Then
                    indoorTmp.Order = ConvertValue.ToInt(Me.orderTextBox.Text)
                End If

                ' The condition holds when a single value was shown or the user chose one for
                ' mixed units. The chosen item is then looked up again by key in the fixed table,
                ' and that table entry is what the unit stores.
                If (Not Me._divisionVarious) Or (Me.divisionComboBox.SelectedItem IsNot Nothing) Then
                    indoorTmp.MasterDivision = FixedDatas.IndoorUnitDivisons(CType(Me.divisionComboBox.SelectedItem, FixedIndoorUnitDivision).Key)
                End If

                If (Not Me._modelNameVarious) Or (Me.indoorUnitComboBox.SelectedItem IsNot Nothing) Then
                    indoorTmp.Master = FixedDatas.IndoorUnits(CType(Me.indoorUnitComboBox.SelectedItem, FixedIndoorUnit).Key)
                End If

                If (Not Me._drawingVarious) Or (Me.drawingNumberTextBox.Text.Length > 0) Then
                    indoorTmp.DrawingNumber = Me.drawingNumberTextBox.Text
                End If
                If (Not Me._roomNameVarious) Or (Me.roomNameTextBox.Text.Length > 0) Then
                    indoorTmp.RoomName = Me.roomNameTextBox.Text
                End If

                ' Extension is written once either radio button is checked.
                If (Me.installationRadioButton.Checked) Or (Me.extensionRadioButton.Checked) Then
                    indoorTmp.Extension = If(Me.extensionRadioButton.Checked, True, False)
                End If

                If (Not Me._sDBVarious) Or (Me.dbSummerTextBox.Text.Length > 0) Then
                    indoorTmp.Temperature.DB.Summer = ConvertValue.ToDouble(Me.dbSummerTextBox.Text)
                End If
                If (Not Me._wDBVarious) Or (Me.dbWinterTextBox.Text.Length > 0) Then
                    indoorTmp.Temperature.DB.Winter = ConvertValue.ToDouble(Me.dbWinterTextBox.Text)
                End If
                If (Not Me._sWBVarious) Or (Me.wbSummerTextBox.Text.Length > 0) Then
                    indoorTmp.Temperature.WB.Summer = ConvertValue.ToDouble(Me.wbSummerTextBox.Text)
                End If
                If (Not Me._wWBVarious) Or (Me.wbWinterTextBox.Text.Length > 0) Then
                    indoorTmp.Temperature.WB.Winter = ConvertValue.ToDouble(Me.wbWinterTextBox.Text)
                End If
                If (Not Me._sRHVarious) Or (Me.rhSummerTextBox.Text.Length > 0) Then
                    indoorTmp.Temperature.RH.Summer = ConvertValue.ToDouble(Me.rhSummerTextBox.Text)
                End If
                If (Not Me._wRHVarious) Or (Me.rhWinterTextBox.Text.Length > 0) Then
                    indoorTmp.Temperature.RH.Winter = ConvertValue.ToDouble(Me.rhWinterTextBox.Text)
                End If
                If (Not Me._elevationVarious) Or (Me.elevationTextBox.Text.Length > 0) Then
                    indoorTmp.Elevation = ConvertValue.ToDouble(Me.elevationTextBox.Text)
                End If
                ' Any state other than Indeterminate counts as a choice and is written to every
                ' unit.
                If (Not Me._timerVarious) Or (Me.timerCheckBox.CheckState <> Windows.Forms.CheckState.Indeterminate) Then
                    indoorTmp.Timer = CType(Me.timerCheckBox.Checked, Boolean)
                End If
                If (Not Me._relayBoardVarious) Or (Me.relayBoardCheckBox.CheckState <> Windows.Forms.CheckState.Indeterminate) Then
                    indoorTmp.RelayBoard = CType(Me.relayBoardCheckBox.Checked, Boolean)
                End If
                ' The three list fields below are not guarded by their flags. Any selection is
                ' written to every unit, and with nothing selected each unit keeps its own value.
                If Me.remoteControllerComboBox.SelectedItem IsNot Nothing Then
                    indoorTmp.RemoteControllerKey = CType(Me.remoteControllerComboBox.SelectedItem, RemoteControllerItem).Key
                End If
                If Me._econaviComboBox.SelectedItem IsNot Nothing Then
                    indoorTmp.EcoNaviKey = CType(Me._econaviComboBox.SelectedItem, EcoNaviSensorItem).Key
                End If
                If Me.remoteControllerCountComboBox.SelectedItem IsNot Nothing Then
                    indoorTmp.RemoteControllerCount = Me.remoteControllerCountComboBox.SelectedIndex + 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the remote controller list from FixedDatas.RemoteControllers for the selected
    ''' division. 空白, 赤外線式壁掛 and 赤外線式天井埋込 are listed for every division, and 赤外線式窓枠取付, リモコンキットER and
    ''' unnamed keys are never listed. 無線式 is listed only when the division allows wireless, and
    ''' 専用リモコン only when it is the division's default key.
    ''' </summary>
    Private Sub InitializeRemoteControllerComboBox()
        ' Captured before Clear so that the current choice can be reselected after the rebuild.
        Dim tmp As RemoteControllerItem = CType(Me.remoteControllerComboBox.SelectedItem, RemoteControllerItem)
        Me.remoteControllerComboBox.Items.Clear()
        For i As Integer = 0 To FixedDatas.RemoteControllers.Count - 1
            Dim flg As Boolean = False
            ' Keys(i) and RemoteControllers(i) are read at the same index, which pairs each key
            ' with its entry.
            Select Case CType(FixedDatas.RemoteControllers.Keys(i), RemoteControllerKeys)
                Case RemoteControllerKeys.空白, _
                     RemoteControllerKeys.赤外線式壁掛, _
                     RemoteControllerKeys.赤外線式天井埋込
                    flg = True
                Case RemoteControllerKeys.赤外線式窓枠取付
                    flg = False
                Case RemoteControllerKeys.無線式
                    If Me.divisionComboBox.SelectedItem IsNot Nothing Then
                        Dim div As FixedIndoorUnitDivision = _
                            CType(Me.divisionComboBox.SelectedItem, FixedIndoorUnitDivision)
                        If div IsNot Nothing Then
                            flg = div.AllowWirelessRemocon
                        End If
                    End If
                Case RemoteControllerKeys.専用リモコン
                    If Me.divisionComboBox.SelectedItem IsNot Nothing Then
                        Dim div As FixedIndoorUnitDivision = _
                            CType(Me.divisionComboBox.SelectedItem, FixedIndoorUnitDivision)
                        If div IsNot Nothing Then
                            If div.DefaultRemoteControllerKey = RemoteControllerKeys.専用リモコン Then
                                ' Replacing tmp makes the dedicated controller the selection when
                                ' its entry is added below, replacing the earlier choice.
                                tmp = New RemoteControllerItem(CType(FixedDatas.RemoteControllers.Keys(i), RemoteControllerKeys), _
                                                               FixedDatas.RemoteControllers(i))
                                flg = True
                            End If
                        End If
                    End If
                Case RemoteControllerKeys.リモコンキットER
            End Select

            If flg Then
                Dim item As New RemoteControllerItem( _
                            CType(FixedDatas.RemoteControllers.Keys(i), RemoteControllerKeys), _
                            FixedDatas.RemoteControllers(i))
                Me.remoteControllerComboBox.Items.Add(item)
                If tmp IsNot Nothing AndAlso item.Key = tmp.Key Then
                    Me.remoteControllerComboBox.SelectedItem = item
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the sensor list from the selected model and keeps the previous choice if the
    ''' rebuilt list contains it; otherwise the エコナビなし entry is chosen. With no model selected, the
    ''' list stays empty and the group box's visibility is left as it was.
    ''' </summary>
    Private Sub InitializeEcoNaviSensorComboBox()
        Dim tmp As EcoNaviSensorItem = Nothing

        If Me._econaviComboBox.SelectedItem IsNot Nothing Then
            tmp = CType(Me._econaviComboBox.SelectedItem, EcoNaviSensorItem)
        End If

        Me._econaviComboBox.Items.Clear()
        If Me.indoorUnitComboBox.SelectedItem IsNot Nothing Then
            Dim iu As FixedIndoorUnit = _
                CType(Me.indoorUnitComboBox.SelectedItem, FixedIndoorUnit)

            ' A model whose EcoNaviSendor is 空白 hides the sensor group and gets no entries, so
            ' ReflectionInputData(iu) stores 空白 for it.
            If iu.EcoNaviSendor = EcoNaviSensorKeys.空白 Then
                Me._econaviGroupBox.Visible = False
            Else
                Me._econaviGroupBox.Visible = True
                Me._econaviComboBox.Items.Add(New EcoNaviSensorItem(EcoNaviSensorKeys.エコナビなし, EcoNaviSensorKeys.エコナビなし.ToString))

                ' The 組込み entry is offered only for the 天井カセット形４方向 category.
                If iu.Division.CategoryKey = IndoorUnitCategoryKeys.天井カセット形４方向 Then
                    Me._econaviComboBox.Items.Add(New EcoNaviSensorItem(EcoNaviSensorKeys.組込み, EcoNaviSensorKeys.組込み.ToString))
                End If
                Me._econaviComboBox.Items.Add(New EcoNaviSensorItem(EcoNaviSensorKeys.壁設置, EcoNaviSensorKeys.壁設置.ToString))
            End If
        End If

        If tmp IsNot Nothing AndAlso _
        Me._econaviComboBox.Items.Contains(tmp) Then
            Me._econaviComboBox.SelectedItem = tmp
        ElseIf Me._econaviComboBox.Items.Count > 0 Then
            For Each item As EcoNaviSensorItem In Me._econaviComboBox.Items
                If item.Key = EcoNaviSensorKeys.エコナビなし Then
                    Me._econaviComboBox.SelectedItem = item
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lists the divisions usable in the active system and moves old GHP divisions to the end of
    ''' the list, with a prefix added to their Text.
    ''' </summary>
    Private Sub InitializeDivisionComboBox()
        '種類
        Me.divisionComboBox.Items.Clear()
        Dim oldList As New List(Of FixedIndoorUnitDivision)
        For Each item As FixedIndoorUnitDivision In FixedDatas.IndoorUnitDivisons
            If item.Usable(Me._activeSystem) Then
                ' A division is treated as old only if it is a GHP item marked IsOldGHP, in a
                ' system that already has outdoor units whose division is not itself an old
                ' product.
                Dim oldFlg As Boolean = False
                '旧製品追加対応
                If item.Type = EnergyTypes.GHP AndAlso _
                    Me._activeSystem.OutdoorUnits.Count > 0 AndAlso _
                    Not Me._activeSystem.OutdoorUnitDivision.IsOldProducts AndAlso _
                    item.IsOldGHP Then
                    oldFlg = True
                End If
                If oldFlg Then
                    oldList.Add(item)
                Else
                    Me.divisionComboBox.Items.Add(item)
                End If
            End If
        Next
        '旧製品追加対応
        If oldList.Count > 0 Then
            ' The prefix is written into the shared FixedIndoorUnitDivision objects themselves.
            ' me_closing strips it again; without that step the next dialog would prefix the same
            ' text twice.
            Dim append As String
            For Each item As FixedIndoorUnitDivision In oldList
                append = item.Text
                item.Text = "旧機種" & " - " & append
                Me.divisionComboBox.Items.Add(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Lists the models of the selected division that match the document's cycle and are not
    ''' hidden. When a capacity limit applies, only models of that unit size are listed. The
    ''' template's master is preselected, or else the first model.
    ''' </summary>
    Private Sub InitializeIndoorUnitComboBox()
        ' The capacity limit comes from the master of the Typical outdoor unit, or from
        ' SetOutdoorUnit when that gives 0. A limit of 0 disables the size filter, while a limit
        ' of 10 lists only models with UnitSize 10.
        Dim checkCapacity As Integer = 0
        If Me._activeSystem.OutdoorUnits.Count > 0 Then
            checkCapacity = Me._activeSystem.OutdoorUnits.Typical.Master.LimitedCapacity
        End If
        If checkCapacity = 0 AndAlso Me._activeSystem.SetOutdoorUnit IsNot Nothing Then
            checkCapacity = Me._activeSystem.SetOutdoorUnit.LimitedCapacity
        End If

        Me.indoorUnitComboBox.Items.Clear()
        If Me.divisionComboBox.SelectedItem IsNot Nothing Then
            Dim selectedDivision As FixedIndoorUnitDivision = _
                CType(Me.divisionComboBox.SelectedItem, FixedIndoorUnitDivision)

            For Each item As FixedIndoorUnit In FixedDatas.IndoorUnits
                '設定周波数が0（全て）か機種の周波数と一致し非表示機種でなければ
                If (item.FrequencyKey = 0 Or _
                    item.FrequencyKey = _root.ActiveDocument.Properties.Cycle) AndAlso _
                    item.DivisionKey = selectedDivision.Key AndAlso _
                    item.HideFlg = False AndAlso _
                    (checkCapacity = 0 Or _
                     item.UnitSize = checkCapacity) _
                    Then
                    Dim bUsable As Boolean = True
                    If bUsable Then
                        Me.indoorUnitComboBox.Items.Add(item)
                        ' Matched by reference against the template's master.
                        If item Is Me._indoorUnit.Master Then
                            Me.indoorUnitComboBox.SelectedItem = item
                        End If
                    End If
                End If
            Next
            ' Selecting the fallback raises indoorUnitComboBox_SelectedIndexChanged, which
            ' refreshes the capacity labels and the picture.
            If Me.indoorUnitComboBox.Items.Count > 0 And Me.indoorUnitComboBox.SelectedItem Is Nothing Then
                Me.indoorUnitComboBox.SelectedItem = Me.indoorUnitComboBox.Items(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Order matters here. The model list is rebuilt first so that the sensor list, which depends
    ''' on the selected model, sees the new model. The remote controller list depends only on the
    ''' division.
    ''' </summary>
    Private Sub divisionComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles divisionComboBox.SelectedIndexChanged
        Me.InitializeIndoorUnitComboBox()
        Me.InitializeRemoteControllerComboBox()
        Me.InitializeEcoNaviSensorComboBox()
    End Sub

    ''' <summary>
    ''' Shows the horsepower and the cooling capacity for the document's cycle: Hz50 reads Cool50Hz,
    ''' and every other cycle reads Cool60Hz.
    ''' </summary>
    Private Sub indoorUnitComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles indoorUnitComboBox.SelectedIndexChanged
        If Me.indoorUnitComboBox.SelectedItem Is Nothing Then
            Me.horsePowerValueLabel.Text = ""
            Me.capacityValueLabel.Text = ""

        Else
            Dim fiu As FixedIndoorUnit = Nothing
            fiu = CType(Me.indoorUnitComboBox.SelectedItem, FixedIndoorUnit)

            Me.horsePowerValueLabel.Text = fiu.HorsePower.ToString("0.0")
            Dim cap As Double = 0
            If Me._root.ActiveDocument.Properties.Cycle = CycleKeys.Hz50 Then
                cap = fiu.Cool50Hz
            Else
                cap = fiu.Cool60Hz
            End If
            Me.capacityValueLabel.Text = cap.ToString("0.0")
            Me.capacityUnitLabel.Location = New Point(Me.capacityValueLabel.Right, Me.capacityValueLabel.Top)
        End If
        ' Repaints the picture so that it follows the new selection.
        Me.indoorUnitPictureBox.Refresh()
    End Sub

    ''' <summary>
    ''' Draws the model's image, or the division's image when no model is selected, scaled to fit
    ''' the box with its aspect ratio kept and centred.
    ''' </summary>
    Private Sub indoorUnitPictureBox_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) _
    Handles indoorUnitPictureBox.Paint
        Dim rect As Rectangle = Me.indoorUnitPictureBox.DisplayRectangle
        e.Graphics.Clear(Me.indoorUnitPictureBox.BackColor)

        Dim imgKey As String = ""
        If Me.indoorUnitComboBox.SelectedItem IsNot Nothing Then
            imgKey = CType(Me.indoorUnitComboBox.SelectedItem, FixedIndoorUnit).ImageKey
        Else
            If Me.divisionComboBox.SelectedItem IsNot Nothing Then
                imgKey = CType(Me.divisionComboBox.SelectedItem, FixedIndoorUnitDivision).ImageKey
            End If
        End If
        If imgKey.Length > 0 Then
            Dim img As Image = Me._root.ImageManager.GetImage(imgKey)
            Dim rect2 As New Rectangle
            Dim ratio As Double = CDbl(rect.Width) / CDbl(rect.Height)

            ' If the image scaled to full height would be too wide, the width is fitted instead.
            ' For example, with a 200x100 box and a 400x100 image, 100*4 = 400 > 200, so the image
            ' is drawn at 200x50.
            If rect.Height * (img.Width / img.Height) > rect.Width Then
                rect2.Width = rect.Width
                rect2.Height = CType(rect.Width * (img.Height / img.Width), Integer)
            Else
                rect2.Height = rect.Height
                rect2.Width = CType(rect2.Height * (img.Width / img.Height), Integer)
            End If
            ' Integer halves of the leftover space centre the image; in the example above, X is 0
            ' and Y is (100-50)\2 = 25.
            rect2.X = CType(rect.Width - rect2.Width, Integer) \ 2
            rect2.Y = CType(rect.Height - rect2.Height, Integer) \ 2

            e.Graphics.DrawImage(img, rect2.X, rect2.Y, rect2.Width, rect2.Height)

        End If
    End Sub

    ''' <summary>
    ''' Saves the dialog's bounds so the next opening can restore its location.
    ''' </summary>
    Private Sub IndoorUnitProperty_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me._root.AppConfig.SetFormBounds(Me)
    End Sub

    Private Sub okButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles okButton.Click
        ' A model is required, except when the selected units had different models; in that case a
        ' blank model keeps each unit's own model.
        If (Not Me._modelNameVarious) And _
           (Me.indoorUnitComboBox.SelectedItem Is Nothing) Then

            MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.画面_室内機設定, TestResourceOffsetKeys.Message, 0), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' Validate runs pending Validating checks, such as OnTemperatureValidating for a
        ' temperature box still being edited, and returns False when one of them cancels.
        If Not Me.Validate() Then
            Return
        End If
        If Me.ErrorCheck() = False Then
            Return
        End If
        ' The dialog closes with OK only here, after all three checks pass.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Checks the elevation against the lower and upper limits in FixedDatas.LimitValues and allows
    ''' one decimal digit.
    ''' </summary>
    Private Function ErrorCheck() As Boolean
        If Not NumberCheck(Me.elevationTextBox, 1, ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.室内外機高低差の下限値)), _
                                       ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.室内外機高低差の上限値)), "室内外機高低差") Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Blank text passes. Non-numeric text, a value outside lowerLimit to upperLimit, or more than
    ''' digits decimal places each focus the box, show a message naming objName and return False. On
    ''' success the text is rewritten from the parsed value, so "01.50" becomes "1.5".
    ''' </summary>
    Private Function NumberCheck(ByVal inputTextBox As TextBox, ByVal digits As Integer, ByVal lowerLimit As Double, ByVal upperLimit As Double, ByVal objName As String) As Boolean
        Dim intSmallnum As Integer
        Dim text1 As String = ""

        If inputTextBox.Text.Length = 0 Then Return True

        If Not IsNumeric(inputTextBox.Text) Then
            inputTextBox.Focus()
            text1 = String.Format("{0}の入力値が正しくありません。", objName)
            MessageBox.Show(text1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        Dim dblVal As Double = ConvertValue.ToDouble(inputTextBox.Text)
        ' Both bounds are inclusive.
        If dblVal < lowerLimit Or dblVal > upperLimit Then
            inputTextBox.Focus()
            text1 = String.Format("{0}が範囲外です。", objName)
            MessageBox.Show(text1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        ' For example, with digits 1, the value 2.35 has two decimal digits and is rejected, while
        ' 2.3 passes.
        intSmallnum = Me.SmallNumberDigits(dblVal)
        If intSmallnum > digits Then
            inputTextBox.Focus()
            text1 = String.Format("{0}の小数点以下の桁数が正しくありません。", objName)
            MessageBox.Show(text1, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        inputTextBox.Text = dblVal.ToString()

        Return True
    End Function

    ''' <summary>
    ''' Counts the digits after the '.' in the value's default string form. For 12.345 the string is
    ''' "12.345" with the '.' at index 2, so 6 - 3 = 3 digits. A value with no '.', such as 5, gives
    ''' 0.
    ''' </summary>
    Public Function SmallNumberDigits(ByVal val As Double) As Integer
        Dim valuelength As Integer = val.ToString().Length
        Dim smallnumindex As Integer
        smallnumindex = val.ToString().IndexOf(".")
        If smallnumindex = -1 Then
            Return 0
        End If
        ' This is now the index of the first decimal digit; a '.' at the very end leaves no
        ' digits.
        smallnumindex += 1
        If valuelength = smallnumindex Then
            Return 0
        End If
        Return val.ToString().Substring(smallnumindex, (valuelength - smallnumindex)).Length
    End Function

    ''' <summary>
    ''' Range-checks a temperature or humidity box as it loses focus, then recomputes the partner
    ''' value for the same season. Editing humidity sets the wet bulb from dry bulb, wet bulb and
    ''' humidity; editing either bulb sets the humidity.
    ''' </summary>
    Private Sub OnTemperatureValidating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dbSummerTextBox.Validating, dbWinterTextBox.Validating, wbSummerTextBox.Validating, wbWinterTextBox.Validating, rhSummerTextBox.Validating, rhWinterTextBox.Validating
        ' The allowed range for each field comes from the active system's minimum and maximum
        ' inside temperatures.
        Dim maxTemp As Temperature = Me._document.ActiveSystem.GetMaxInsideTemperature()
        Dim minTemp As Temperature = Me._document.ActiveSystem.GetMinInsideTemperature()
        Dim minVal As Double = 0.0
        Dim maxVal As Double = 0.0
        Dim tmpval As Double = ConvertValue.ToDouble(CType(sender, TextBox).Text)
        Dim senderTextBox As TextBox = CType(sender, TextBox)
        Dim various As Boolean = False
        If sender Is Me.dbSummerTextBox Then
            minVal = minTemp.DB.Summer
            maxVal = maxTemp.DB.Summer
            various = Me._sDBVarious
        ElseIf sender Is Me.dbWinterTextBox Then
            minVal = minTemp.DB.Winter
            maxVal = maxTemp.DB.Winter
            various = Me._wDBVarious
        ElseIf sender Is Me.wbSummerTextBox Then
            minVal = minTemp.WB.Summer
            maxVal = maxTemp.WB.Summer
            various = Me._sWBVarious
        ElseIf sender Is Me.wbWinterTextBox Then
            minVal = minTemp.WB.Winter
            maxVal = maxTemp.WB.Winter
            various = Me._wWBVarious
        ElseIf sender Is Me.rhSummerTextBox Then
            minVal = minTemp.RH.Summer
            maxVal = maxTemp.RH.Summer
            various = Me._sRHVarious
        ElseIf sender Is Me.rhWinterTextBox Then
            minVal = minTemp.RH.Winter
            maxVal = maxTemp.RH.Winter
            various = Me._wRHVarious
        End If

        ' A mixed field left blank passes untouched, skipping the range check and the
        ' recalculation. The blank then reaches the selection write-back, where it means each unit
        ' keeps its own value.
        If various AndAlso senderTextBox.Text.Length = 0 Then
            Return
        End If

        ' Out-of-range input selects the whole text, shows the allowed range and cancels, which
        ' keeps the focus in the box.
        If tmpval < minVal Or tmpval > maxVal Then
            Dim outline As String = Me._root.TextManager.GetText(16401)
            Dim disp_line As String = Me._root.TextManager.GetFormattedText(16402, New String() {minVal.ToString(), maxVal.ToString()})
            senderTextBox.SelectionStart = 0
            senderTextBox.SelectionLength = senderTextBox.TextLength
            MessageBox.Show(outline & vbCrLf & disp_line, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            e.Cancel = True
            Return
        End If

        Dim temp As CalcTemperature = New CalcTemperature()
        Dim db As Double = 0.0
        Dim rh As Double = 0.0
        Dim wb As Double = 0.0
        Dim bSummer As Boolean = False
        Dim bRH As Boolean = False

        db = 0.0
        rh = 0.0
        wb = 0.0
        bSummer = False
        bRH = False
        Dim blank As Boolean = False
        '夏冬を取得
        If sender Is Me.dbSummerTextBox Or sender Is Me.wbSummerTextBox Or sender Is Me.rhSummerTextBox Then
            db = Localize.GetTemperature(ConvertValue.ToDouble(Me.dbSummerTextBox.Text))
            wb = Localize.GetTemperature(ConvertValue.ToDouble(Me.wbSummerTextBox.Text))
            rh = ConvertValue.ToDouble(Me.rhSummerTextBox.Text)
            bSummer = True
            ' If any of the three boxes is blank, nothing is recomputed.
            blank = Me.dbSummerTextBox.Text.Length = 0 Or Me.wbSummerTextBox.Text.Length = 0 Or Me.rhSummerTextBox.Text.Length = 0
        Else
            db = Localize.GetTemperature(ConvertValue.ToDouble(Me.dbWinterTextBox.Text))
            wb = Localize.GetTemperature(ConvertValue.ToDouble(Me.wbWinterTextBox.Text))
            rh = ConvertValue.ToDouble(Me.rhWinterTextBox.Text)
            blank = Me.dbWinterTextBox.Text.Length = 0 Or Me.wbWinterTextBox.Text.Length = 0 Or Me.rhWinterTextBox.Text.Length = 0
        End If
        ' For example, after summer dry bulb is edited, GetRH(db, wb) gives the summer humidity,
        ' shown as a whole number. After summer humidity is edited, GetWB(db, wb, rh) gives the
        ' wet bulb.
        If Not blank Then
            'RHの場合
            If sender Is Me.rhSummerTextBox Or sender Is Me.rhWinterTextBox Then
                bRH = True
                wb = temp.GetWB(db, wb, rh)
            Else
                rh = temp.GetRH(db, wb)
            End If

            If bSummer Then
                If bRH Then
                    Me.wbSummerTextBox.Text = wb.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0"))
                Else
                    Me.rhSummerTextBox.Text = rh.ToString("0")
                End If
            Else
                If bRH Then
                    Me.wbWinterTextBox.Text = wb.ToString(Talvato.SpgGlobalModule.ConvertFormat("0.0"))
                Else
                    Me.rhWinterTextBox.Text = rh.ToString("0")
                End If
            End If
        End If
        ' Finally normalizes the edited box: humidity as an integer, other values with the plain
        ' "0.0" pattern.
        If sender Is Me.rhSummerTextBox Or sender Is Me.rhWinterTextBox Then
            senderTextBox.Text = ConvertValue.ToInt(senderTextBox.Text).ToString("0")
        Else
            senderTextBox.Text = ConvertValue.ToDouble(senderTextBox.Text).ToString("0.0")
        End If
    End Sub

    ''' <summary>Filters the keys typed into the order, temperature and elevation boxes.</summary>
    Private Sub AddKeyPressHandlers()
        ' One handler serves all eight boxes and tells them apart by sender.
        AddHandler Me.orderTextBox.KeyPress, New KeyPressEventHandler(AddressOf textBox_KeyPress)
        AddHandler Me.dbSummerTextBox.KeyPress, New KeyPressEventHandler(AddressOf textBox_KeyPress)
        AddHandler Me.wbSummerTextBox.KeyPress, New KeyPressEventHandler(AddressOf textBox_KeyPress)
        AddHandler Me.rhSummerTextBox.KeyPress, New KeyPressEventHandler(AddressOf textBox_KeyPress)
        AddHandler Me.dbWinterTextBox.KeyPress, New KeyPressEventHandler(AddressOf textBox_KeyPress)
        AddHandler Me.wbWinterTextBox.KeyPress, New KeyPressEventHandler(AddressOf textBox_KeyPress)
        AddHandler Me.rhWinterTextBox.KeyPress, New KeyPressEventHandler(AddressOf textBox_KeyPress)
        AddHandler Me.elevationTextBox.KeyPress, New KeyPressEventHandler(AddressOf textBox_KeyPress)
    End Sub

    ''' <summary>
    ''' Humidity boxes accept digits and Backspace; the other boxes also accept '.' and '-'. Setting
    ''' Handled drops the key, so this filters typed characters only.
    ''' </summary>
    Private Sub textBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        If sender Is Me.rhSummerTextBox Or sender Is Me.rhWinterTextBox Then
            If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And e.KeyChar <> vbBack Then
                e.Handled = True
            End If
        Else
            If (e.KeyChar < "0"c Or e.KeyChar > "9"c) And e.KeyChar <> vbBack And e.KeyChar <> "." And e.KeyChar <> "-" Then
                e.Handled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Caps the drawing number at 16 bytes in Shift_JIS. The candidate text is the current text
    ''' with the key appended at the end. If the candidate exceeds 16 bytes, the key is dropped and
    ''' the box is set to the longest prefix of the candidate that fits.
    ''' </summary>
    Private Sub drawingNoText_input(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles drawingNumberTextBox.KeyPress
        If e.KeyChar = ChrW(Keys.Back) Then
            'バックスペースキーの時
            Return
        End If
        Dim bytelen As Integer
        Dim tmpstr As String
        tmpstr = Me.drawingNumberTextBox.Text & e.KeyChar
        bytelen = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(tmpstr)
        If bytelen > 16 Then
            e.Handled = True
            Dim tmpstr2 As String = ""
            Dim i As Integer
            ' For example, 15 bytes of text plus a two-byte character gives 17 bytes. The key is
            ' dropped, and the loop's second pass finds the 15-byte current text, which is put
            ' back unchanged.
            For i = tmpstr.Length To 1 Step -1
                tmpstr2 = tmpstr.Substring(0, i)
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(tmpstr2) <= 16 Then
                    Me.drawingNumberTextBox.Text = tmpstr2
                    Exit For

                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Same rule as drawingNoText_input, with a 32-byte cap on the room name.
    ''' </summary>
    Private Sub roomNameText_Input(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles roomNameTextBox.KeyPress
        If e.KeyChar = ChrW(Keys.Back) Then
            'バックスペースキーの時
            Return
        End If
        Dim bytelen As Integer
        Dim tmpstr As String
        tmpstr = Me.roomNameTextBox.Text & e.KeyChar
        bytelen = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(tmpstr)
        If bytelen > 32 Then
            e.Handled = True
            Dim tmpstr2 As String = ""
            Dim i As Integer
            For i = tmpstr.Length To 1 Step -1
                tmpstr2 = tmpstr.Substring(0, i)
                If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(tmpstr2) <= 32 Then
                    Me.roomNameTextBox.Text = tmpstr2
                    Exit For
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Restores the saved position and keeps the form on screen. The selection constructor depends
    ''' on this handler, since it does not set the location itself.
    ''' </summary>
    Private Sub IndoorUnitProperty_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Location = Me._root.AppConfig.GetFormLocation(Me)
        Me._root.AppConfig.SetFormPosInScreen(Me)
    End Sub

    ''' <summary>
    ''' Removes the prefix that InitializeDivisionComboBox added to old divisions, restoring the
    ''' Text of the shared division objects before the form closes.
    ''' </summary>
    Private Sub me_closing(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles Me.FormClosing
        For Each div As FixedIndoorUnitDivision In Me.divisionComboBox.Items
            If div.Text.StartsWith("旧機種") Then
                div.Text = Replace(div.Text, "旧機種 - ", "")
            End If
        Next
    End Sub

End Class
End Namespace
