' Handles the drawing page's ShapeAdding event for the tubing-system editor. It first validates
' every incoming shape against the active tubing system and may cancel the whole add; it then
' turns each accepted shape into a domain object held by the active system or the active document.
' Palette shapes carry a ShapeTagItem and get new objects. Shapes already tagged with a domain
' object, as on paste or import, have their masters re-resolved against FixedDatas and are copied
' into fresh objects through Import. Shape and object are bound both ways through Tag and Shape,
' pins are snapped to a grid, and _shapeAddChainStopFlg tells the click-to-place chain whether to
' stop after this add. Text shapes become Comments and right-angle polylines become tubes or
' wires, both routed by _inputMode.
Option Strict Off
Option Explicit On

Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.DocumentObjects
Imports Belsara.FixedDataObjects
Imports C1.Win.C1FlexGrid
Imports System.Math

Partial Friend Class SPGDSSdoWrapper
    Inherits SdoWrapperBase


    ''' <summary>
    ''' Runs in two passes over e.Shapes. The validation pass may set e.Cancel and return before any
    ''' object is created, so a rejected add there leaves the active system untouched. The commit
    ''' pass creates and links objects, so a cancel raised in it comes after objects for earlier
    ''' shapes of the same batch have already been added to their collections.
    ''' </summary>
    Private Sub _sdoActivePage_ShapeAdding(ByVal sender As Object, ByVal e As SdoCancelShapesEventArgs) Handles _sdoActivePage.ShapeAdding
        Dim cancelFlg As Boolean = False
        ' When UnitShapePositionCheck returns False, the handler returns at once without setting
        ' e.Cancel and without touching the chain flag or the action mode.
        If Not UnitShapePositionCheck(e) Then
            Exit Sub
        End If

        ' A read-only system rejects every add before any unit compatibility is examined.
        If _activeSystem.IsReadOnly Then
            e.Cancel = True
            Exit Sub
        End If


        '機器追加時にオーナーユニットと付帯機器の互換性を判定
        Dim updateFlg As Boolean = True
        ' Validation pass: only image shapes whose Tag is already an OutdoorUnit or IndoorUnit are
        ' examined, which is the paste/import path. Palette shapes carry a ShapeTagItem and pass
        ' this loop without a check.
        For Each oShape As SdoShape In e.Shapes
            Select Case oShape.ShapeType
                Case SdoShapeTypes.イメージ
                    Dim oNewShape As SdoImageShape = oShape
                    If TypeOf oNewShape.Tag Is OutdoorUnit Then
                        Dim oUnitMaster As OutdoorUnit = oNewShape.Tag
                        If Not oUnitMaster.Master Is Nothing Then
                            ' The carried master is replaced by the FixedDatas entry with the same
                            ' key, so the division and image come from current master data rather
                            ' than from what the pasted object held.
                            oUnitMaster.Master = FixedDatas.OutdoorUnits(oUnitMaster.Master.Key)
                            oUnitMaster.MasterDivision = oUnitMaster.Master.Division
                            oNewShape.Image = _root.ImageManager.GetImage(oUnitMaster.Master.ImageKey)
                        Else
                            ' With no model, only the division is known; it is re-resolved by key
                            ' the same way, and its image is used instead.
                            If Not oUnitMaster.MasterDivision Is Nothing Then
                                oUnitMaster.MasterDivision = FixedDatas.OutdoorUnitDivisions(oUnitMaster.MasterDivision.Key)
                                oNewShape.Image = _root.ImageManager.GetImage(oUnitMaster.MasterDivision.ImageKey)
                            End If
                        End If
                        ' An outdoor unit that is not usable in the active system can still be
                        ' accepted. If the system already has an outdoor division, the pasted unit
                        ' must be of that same division. Otherwise every existing indoor unit must
                        ' have a replacement model for the new division, as returned by
                        ' IndoorUnitChangeCheck.
                        If Not oUnitMaster.MasterDivision.Usable(_activeSystem) Then
                            If _activeSystem.OutdoorUnitDivisionID > 0 Then
                                '追加した機器がアクティブシステムで使用可能かを調べる
                                If oUnitMaster.MasterDivision.Key <> _activeSystem.OutdoorUnitDivisionID Then
                                    updateFlg = False
                                End If
                            Else
                                ' One indoor unit without a replacement (Nothing) is enough to
                                ' reject, so the scan stops there; with no indoor units the loop
                                ' does nothing and the unit is accepted.
                                For Each indoor As IndoorUnit In _activeSystem.IndoorUnits
                                    If Me.IndoorUnitChangeCheck(oUnitMaster.MasterDivision.Key, indoor.Master.ModelName) Is Nothing Then
                                        updateFlg = False
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    ElseIf TypeOf oNewShape.Tag Is IndoorUnit Then
                        ' Indoor units get the same re-resolution as outdoor units, but the
                        ' division is taken from the master only when a master exists; a
                        ' division-only unit keeps its carried division object unchanged.
                        Dim oUnitMaster As IndoorUnit = oNewShape.Tag
                        If Not oUnitMaster.Master Is Nothing Then
                            oUnitMaster.Master = FixedDatas.IndoorUnits(oUnitMaster.Master.Key)
                        End If
                        If Not oUnitMaster.Master Is Nothing Then
                            oUnitMaster.MasterDivision = oUnitMaster.Master.Division
                        End If
                        If Not oUnitMaster.Master Is Nothing Then
                            oNewShape.Image = _root.ImageManager.GetImage(oUnitMaster.Master.ImageKey)
                        Else
                            If Not oUnitMaster.MasterDivision Is Nothing Then
                                oNewShape.Image = _root.ImageManager.GetImage(oUnitMaster.MasterDivision.ImageKey)
                            End If
                        End If

                        ' An unusable indoor unit is accepted when a replacement model exists for
                        ' the system's outdoor division, or, with no outdoor division yet, for at
                        ' least one outdoor division allowed by the first existing indoor unit.
                        If Not oUnitMaster.MasterDivision.Usable(_activeSystem) Then
                            If _activeSystem.OutdoorUnitDivisionID > 0 Then
                                If Me.IndoorUnitChangeCheck(_activeSystem.OutdoorUnitDivisionID, oUnitMaster.Master.ModelName) Is Nothing Then
                                    updateFlg = False
                                End If
                            Else
                                ' With no indoor units and no outdoor division, nothing constrains
                                ' the new unit and the flag is left as it was.
                                If _activeSystem.IndoorUnits.Count > 0 Then
                                    Dim oIndoorUnit1 As IndoorUnit = _activeSystem.IndoorUnits.ItemAt(0)
                                    ' The flag ends True on the first outdoor division that yields
                                    ' a replacement and False if none does. Example: the first
                                    ' unit allows divisions 3 and 5 and only 5 has a replacement;
                                    ' 3 sets False, 5 sets True and the loop exits, so the add
                                    ' goes on.
                                    For Each ou As Integer In oIndoorUnit1.MasterDivision.OutdoorUnitDivisions.Keys
                                        If Me.IndoorUnitChangeCheck(ou, oUnitMaster.Master.ModelName) Is Nothing Then
                                            updateFlg = False
                                        Else
                                            updateFlg = True
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
            End Select

            ' Checked after each shape, so one rejected unit cancels the whole batch even if other
            ' shapes in it were fine.
            If Not updateFlg Then
                Dim Message As String = _root.TextManager.GetText(27433)
                MessageBox.Show(Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                ' Besides cancelling, the page is switched back to the selection action mode so
                ' placement does not continue at the next click.
                e.Cancel = True
                _shapeAddChainStopFlg = True    '図面クリックによる機器追加を中止するためのフラグをセットする。
                _sdoActivePage.ActionMode = SdoActionModes.選択
                Exit Sub
            End If
        Next

        '2010/04/07 ユニット追加可能台数チェック --- START
        If Not _activeSystem Is Nothing Then
            ' All checks below need the system's outdoor division; without one, only the per-unit
            ' check above has applied.
            If Not _activeSystem.OutdoorUnitDivision Is Nothing Then
                'GHP室外機はチェックを行う
                Select Case _activeSystem.OutdoorUnitDivision.GroupKey
                    ' Only the listed GHP multi groups get the unit-conflict check, and only once
                    ' the system already holds indoor units; the check is given the incoming
                    ' shapes as well as the system's own state.
                    Case OutdoorUnitGroupKeys.GHP_T1マルチ, _
                        OutdoorUnitGroupKeys.GHP_T2マルチ, _
                        OutdoorUnitGroupKeys.GHP_T1マルチ_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_T2マルチ_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ, _
                        OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル, _
                        OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_S3_エクセルプラス, _
                        OutdoorUnitGroupKeys.GHP_S3エクセルプラス_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_U1マルチ, _
                        OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, _
                        OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル

                        If _activeSystem.IndoorUnits.Count > 0 Then
                            ' Each failed check in this block ends the same way: cancel, stop the
                            ' placement chain, return to selection mode and leave. This handler
                            ' shows no message of its own for these failures.
                            If Not _activeSystem.Check_T1Multi_IndoorUnitConflicts(e.Shapes) Then
                                e.Cancel = True
                                _shapeAddChainStopFlg = True
                                _sdoActivePage.ActionMode = SdoActionModes.選択
                                Exit Sub
                            End If
                        End If
                End Select
                '2010/04/07 ユニット追加可能台数チェック --- END

                If Not _activeSystem.Check_HighFresh(False, e.Shapes) Then
                    e.Cancel = True
                    _shapeAddChainStopFlg = True
                    _sdoActivePage.ActionMode = SdoActionModes.選択
                    Exit Sub
                End If

                'GHPの場合は、床マルチ混合系の判定を行う
                '追加した機器をいれて、GHPの場合に床面開放機器設置は3台以下にする
                '追加した機器をいれてGHPの場合に床面開放機器と設置最大を超える冷媒直膨コイルユニット設置は3台以下にする
                If _activeSystem.OutdoorUnitDivision.Type = EnergyTypes.GHP Then
                    If Not _activeSystem.Check_GHP_FloorMultiMix(False, e.Shapes) Then
                        e.Cancel = True
                        _shapeAddChainStopFlg = True
                        _sdoActivePage.ActionMode = SdoActionModes.選択
                        Exit Sub
                    End If
                    If Not _activeSystem.Check_GHP_DirectExpansionCoil(False, e.Shapes) Then
                        e.Cancel = True
                        _shapeAddChainStopFlg = True
                        _sdoActivePage.ActionMode = SdoActionModes.選択
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' Commit pass. The chain-stop flag is reset here, then set True by branches that should
        ' end click-to-place after one placement, such as headers, compound valves, triples,
        ' reducers, controllers, and units whose count reached its limit.
        _shapeAddChainStopFlg = False
        For Each oShape As SdoShape In e.Shapes
            Select Case oShape.ShapeType
                Case SdoShapeTypes.イメージ
                    Dim oNewShape As SdoImageShape = oShape
                    ' A ShapeTagItem tag means the shape came from the palette: its ItemType picks
                    ' which object to create, and its Item holds the model or division chosen
                    ' there.
                    If TypeOf oShape.Tag Is ShapeTagItem Then
                        Dim t As ShapeTagItem = oNewShape.Tag
                        Select Case t.ItemType
                            Case ObjectTypeKeys.室外機, ObjectTypeKeys.室内機, ObjectTypeKeys.氷蓄熱ユニット
                                ' Units snap to the centre of a 200-unit grid cell: X = 1234 gives
                                ' 1234 \ 200 = 6, then 6 * 200 + 100 = 1300. Headers, valves and
                                ' similar items below snap to the nearest 10 instead, and
                                ' controllers use GetBlockCenter.
                                oNewShape.Pin = New SdoPoint((oNewShape.Pin.X \ 200) * 200 + 100, (oNewShape.Pin.Y \ 200) * 200 + 100)
                                '室外機
                                If t.ItemType = ObjectTypeKeys.室外機 Then
                                    Dim oUnit As OutdoorUnit = _activeSystem.OutdoorUnits.Add
                                    ' The palette item is either a division alone, which leaves
                                    ' Master Nothing so the model is chosen later, or a concrete
                                    ' model whose division is taken from it.
                                    If TypeOf t.Item Is FixedOutdoorUnitDivision Then
                                        oUnit.Master = Nothing
                                        oUnit.MasterDivision = t.Item
                                    Else
                                        oUnit.Master = t.Item
                                        oUnit.MasterDivision = oUnit.Master.Division
                                        ' A SubItem is stored as the system's SetOutdoorUnit,
                                        ' which later takes priority over the typical outdoor unit
                                        ' as the source of the indoor-unit limit, and it ends the
                                        ' placement chain.
                                        If Not t.SubItem Is Nothing Then
                                            _activeSystem.SetOutdoorUnit = t.SubItem
                                            _shapeAddChainStopFlg = True
                                        End If

                                    End If
                                    ' Tag and Shape are set on both sides so later code can go
                                    ' from shape to object and back.
                                    oNewShape.Tag = oUnit
                                    oUnit.Shape = oNewShape

                                    ' Only the two water-source PAC_B multi groups get an initial
                                    ' water flow, and only when a model is known; a division-only
                                    ' unit keeps its WaterFlow unchanged.
                                    If oUnit.MasterDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形水熱源2WAYマルチ _
                                            Or oUnit.MasterDivision.GroupKey = OutdoorUnitGroupKeys.PAC_B形水熱源3WAYマルチ Then

                                        If Not oUnit.Master Is Nothing Then
                                            oUnit.WaterFlow = oUnit.Master.InitialWaterFlow
                                        End If

                                    End If
                                    ' Placing stops once the outdoor count reaches
                                    ' MaxOutdoorUnits; the >= also covers a count already above
                                    ' the limit.
                                    If _activeSystem.OutdoorUnits.Count >= _activeSystem.MaxOutdoorUnits Then
                                        _shapeAddChainStopFlg = True
                                    End If

                                    '室内機
                                ElseIf t.ItemType = ObjectTypeKeys.室内機 Then
                                    ' Indoor units follow the same division-or-model rule as
                                    ' outdoor units.
                                    Dim oUnit As IndoorUnit = _activeSystem.IndoorUnits.Add
                                    If TypeOf t.Item Is FixedIndoorUnitDivision Then
                                        oUnit.Master = Nothing
                                        oUnit.MasterDivision = t.Item
                                    Else
                                        oUnit.Master = t.Item
                                        oUnit.MasterDivision = oUnit.Master.Division
                                    End If

                                    ' The remote controller starts from the division's default;
                                    ' RemoteControllerCount is set to 1 only when that default is
                                    ' a real controller, otherwise it is left as Add created it.
                                    oUnit.RemoteControllerKey = oUnit.MasterDivision.DefaultRemoteControllerKey
                                    'ﾃﾞﾌｫﾙﾄ設定が「ﾘﾓｺﾝなし」はrcCountをインクリメントさせない
                                    If oUnit.RemoteControllerKey <> RemoteControllerKeys.None Then
                                        oUnit.RemoteControllerCount = 1
                                    End If

                                    ' EcoNaviKey is first cleared to 空白 and then overwritten from
                                    ' the model's EcoNaviSendor, so a division-only unit keeps 空白.
                                    oUnit.EcoNaviKey = EcoNaviSensorKeys.空白
                                    If Not oUnit.Master Is Nothing Then
                                        oUnit.EcoNaviKey = oUnit.Master.EcoNaviSendor
                                    End If

                                    ' For R32 or auto-grouping divisions, the new unit is aligned
                                    ' with the existing units. The scan leaves nextGroupNumber at
                                    ' the last non-zero ControlWiringGroupKey met, or 1 if none.
                                    ' It clears the new unit's remote once a unit with a remote
                                    ' has been passed. Example: units A (no remote), B (remote),
                                    ' C; at C the flag is already set, so the new unit gets None
                                    ' and count 0.
                                    If _activeSystem.OutdoorUnitDivision.RefrigerantType = RefrigerantTypeKeys.R32 OrElse _
                                        _activeSystem.OutdoorUnitDivision.AutoGrouping Then
                                        Dim nextGroupNumber As Integer = 1
                                        Dim isSetRC As Boolean = False
                                        For Each i As IndoorUnit In _activeSystem.IndoorUnits
                                            If i.ControlWiringGroupKey > 0 Then
                                                nextGroupNumber = i.ControlWiringGroupKey
                                            End If
                                            If isSetRC Then
                                                oUnit.RemoteControllerKey = RemoteControllerKeys.None
                                                oUnit.RemoteControllerCount = 0
                                            ElseIf i.RemoteControllerKey <> RemoteControllerKeys.None Then
                                                isSetRC = True
                                            End If
                                        Next

                                        ' The group number is applied only for auto-grouping; an
                                        ' R32 division without auto-grouping gets the remote rule
                                        ' but keeps its own ControlWiringGroupKey.
                                        If _activeSystem.OutdoorUnitDivision.AutoGrouping Then
                                            oUnit.ControlWiringGroupKey = nextGroupNumber
                                        End If
                                    End If

                                    ' GHP large-space groups with auto-grouping recompute both
                                    ' values in blocks of six indoor units, counted by position in
                                    ' IndoorUnits.
                                    If _activeSystem.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_S1_大空間 _
                                        OrElse _activeSystem.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T1大空間 _
                                        OrElse _activeSystem.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2大空間 _
                                        OrElse _activeSystem.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_T2大空間_リニューアル Then
                                        If _activeSystem.OutdoorUnitDivision.AutoGrouping Then
                                            Dim nextGroupNumber As Integer = 0
                                            Dim setR410aIndex As Integer = 0
                                            Dim setR410aKey As RemoteControllerKeys = RemoteControllerKeys.None
                                            Dim isGroupTop As Boolean
                                            Dim isSetRC As Boolean

                                            ' setR410aIndex is the unit's position, and positions
                                            ' 0, 6, 12 and so on open a block. nextGroupNumber
                                            ' rises by one for each block opener whose
                                            ' ControlWiringGroupKey is above 0. With 7 units where
                                            ' positions 0 and 6 are grouped, it ends at 2; it ends
                                            ' at 0 if no opener is grouped.
                                            For Each i As IndoorUnit In _activeSystem.IndoorUnits
                                                'GHP大空間は6台分をグルーピングするため、加算間隔は6台目ごとにする
                                                If setR410aIndex Mod 6 = 0 Then
                                                    isGroupTop = True
                                                Else
                                                    isGroupTop = False
                                                End If

                                                If i.ControlWiringGroupKey > 0 Then
                                                    If isGroupTop Then
                                                        nextGroupNumber = nextGroupNumber + 1
                                                    End If
                                                End If

                                                ' Within a block, the first unit with a remote is
                                                ' remembered, and every later unit in that block
                                                ' clears the new unit's remote. At a later block
                                                ' opener without a remote, the new unit instead
                                                ' takes the remembered key. The new unit ends with
                                                ' whatever the last step of the scan wrote.
                                                If isGroupTop Then
                                                    isSetRC = False
                                                End If

                                                If isSetRC Then
                                                    oUnit.RemoteControllerKey = RemoteControllerKeys.None
                                                    oUnit.RemoteControllerCount = 0
                                                ElseIf i.RemoteControllerKey <> RemoteControllerKeys.None Then
                                                    setR410aKey = i.RemoteControllerKey
                                                    isSetRC = True
                                                ElseIf setR410aIndex > 0 And isGroupTop Then
                                                    oUnit.RemoteControllerKey = setR410aKey
                                                    isSetRC = True
                                                End If
                                                setR410aIndex += 1
                                            Next

                                            ' Assigned unconditionally in this branch, so it
                                            ' replaces any number set by the auto-grouping rule
                                            ' above.
                                            oUnit.ControlWiringGroupKey = nextGroupNumber
                                        End If
                                    End If

                                    ' Order is set to IndoorUnits.Count as read after Add.
                                    oUnit.Order = _activeSystem.IndoorUnits.Count
                                    oNewShape.Tag = oUnit

                                    oUnit.Shape = oNewShape
                                    ' The indoor limit comes from the typical outdoor unit's model
                                    ' unless a SetOutdoorUnit was chosen, which takes priority;
                                    ' reaching the limit ends the placement chain.
                                    Dim maxIndoor As Integer = _activeSystem.OutdoorUnits.Typical.Master.MaxIndoorUnits
                                    If Not _activeSystem.SetOutdoorUnit Is Nothing Then
                                        maxIndoor = _activeSystem.SetOutdoorUnit.MaxIndoorUnits
                                    End If
                                    If _activeSystem.IndoorUnits.Count >= maxIndoor Then
                                        _shapeAddChainStopFlg = True
                                    End If
                                ElseIf t.ItemType = ObjectTypeKeys.氷蓄熱ユニット Then
                                    ' Ice thermal storage units take t.Item as their model, and
                                    ' placing stops once their count reaches the
                                    ' NeedIceThermalUnits of the typical outdoor unit's model.
                                    Dim oUnit As IceThermalStorageUnit = _activeSystem.IceThermalStorageUnits.Add
                                    oUnit.Master = t.Item
                                    oNewShape.Tag = oUnit
                                    oUnit.Shape = oNewShape
                                    If _activeSystem.IceThermalStorageUnits.Count >= _activeSystem.OutdoorUnits.Typical.Master.NeedIceThermalUnits Then
                                        _shapeAddChainStopFlg = True
                                    End If
                                End If
                            ' For headers and triples the tag's Item is itself a ShapeTagItem; the
                            ' master is copied only when that inner item is the expected fixed
                            ' type, otherwise Master stays as Add left it.
                            Case ObjectTypeKeys.ヘッダー
                                Dim oUnit As HeaderJoint = _activeSystem.HeaderJoints.Add
                                Dim t0 As ShapeTagItem = t.Item
                                If TypeOf t0.Item Is FixedHeaderJoint Then
                                    oUnit.Master = t0.Item
                                End If

                                oUnit.Shape = oNewShape
                                oNewShape.Tag = oUnit
                                ' Rounds to the nearest 10 with Math.Round's default to-even rule:
                                ' X = 1234 gives 1230, and X = 1235 gives 123.5, rounded to 124,
                                ' so 1240. Refresh redraws the shape at its snapped position.
                                oNewShape.Pin = New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                                oNewShape.Refresh()
                                _shapeAddChainStopFlg = True
                            Case ObjectTypeKeys.電磁弁
                                ' A solenoid valve must sit on a refrigerant tube. The snapped
                                ' point is searched for a right-angle polyline on the
                                ' RefrigerantTubing layer, and that same snapped point becomes the
                                ' pin if the valve is accepted.
                                Dim pt As New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                                Dim foundShape As SdoShape = Me.SearchSdoShapeEx(_sdoActivePage, pt, ReservedLayerKeys.RefrigerantTubing, SdoShapeTypes.直角ポリライン, Nothing)
                                If Not foundShape Is Nothing Then
                                    '電磁弁直下に接続された機器の合計容量が、テーブル８の封入可能量の最大値を超えている場合

                                    If TypeOf foundShape.Tag Is Tube Then
                                        Dim tubeMaster As Tube = foundShape.Tag

                                        Dim indoorUnits As New List(Of IndoorUnit)
                                        _activeSystem.EnumBottomConnectedIndoorUnits(tubeMaster, indoorUnits, False)
                                        ' The capacity limit applies only when two or more indoor
                                        ' units hang below the tube; with one or none, the valve
                                        ' is added without it.
                                        If indoorUnits.Count >= 2 Then
                                            '電磁弁直下の水蓄熱ユニットの容量を取得する。
                                            Dim capacity As Double = System.Math.Round(_activeSystem.GetBottomConnectedIndoorUnitsCapacity(tubeMaster, False, Nothing), 2, MidpointRounding.AwayFromZero)
                                            'テーブル8の封入可能量の最大値と冷媒種類から適切は電磁弁を取得する。
                                            'コーディング対応の為、不要　マスの電磁弁グループ内のものから上記バリューを取得
                                            Dim maxCapacity As Double = 0
                                            ' The limit is the largest Capacity among master
                                            ' valves of the division's solenoid valve group with
                                            ' Count below 2. Example: group valves of 10 and 16
                                            ' with Count 1 and 25 with Count 2 give 16, so a
                                            ' capacity of 18 is rejected. If no valve matches, the
                                            ' limit stays 0 and any positive capacity is rejected.
                                            Dim myGroupKey As Integer = _activeSystem.OutdoorUnitDivision.SolenoidValveGroupKey
                                            For Each s As FixedSolenoidValve In FixedDatas.SolenoidValves
                                                If s.GroupID = myGroupKey AndAlso s.Count < 2 AndAlso s.Capacity > maxCapacity Then
                                                    maxCapacity = s.Capacity
                                                End If
                                            Next
                                            '適切な電磁弁がなかったらエラーメッセージ
                                            If capacity > maxCapacity Then
                                                ' Exit Sub here also skips every shape after this
                                                ' one in e.Shapes, whereas the no-tube case below
                                                ' cancels and lets the loop go on.
                                                MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.モード_電磁弁, TestResourceOffsetKeys.Message, 1), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                                e.Cancel = True
                                                Exit Sub
                                            End If

                                        End If
                                    End If


                                    ' The valve object is created only after the checks pass, so a
                                    ' rejected valve leaves no SolenoidValve behind; this branch
                                    ' leaves the placement chain running.
                                    Dim oUnit As SolenoidValve = _activeSystem.SolenoidValves.Add
                                    oUnit.Shape = oNewShape
                                    oNewShape.Tag = oUnit
                                    oNewShape.Pin = pt
                                    oNewShape.Refresh()
                                Else
                                    MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.モード_電磁弁, TestResourceOffsetKeys.Message, 3), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    e.Cancel = True
                                End If
                            Case ObjectTypeKeys.集合電磁弁
                                ' Compound valves need no tube under them, unlike single valves
                                ' and reducers.
                                Dim oUnit As CompoundSolenoidValve = _activeSystem.CompoundSolenoidValves.Add
                                oUnit.Shape = oNewShape
                                oNewShape.Tag = oUnit
                                oNewShape.Pin = New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                                oNewShape.Refresh()
                                _shapeAddChainStopFlg = True
                            Case ObjectTypeKeys.トリプル
                                '20140916 トリプル追加時削除できないよう対応 左の方向追加時などはデフォルト値を追加すればかぶせることなく表示される
                                Dim oUnit As TripleBranch = _activeSystem.TripleBranches.Add
                                Dim t0 As ShapeTagItem = t.Item
                                If TypeOf t0.Item Is FixedBranch Then
                                    oUnit.Master = t0.Item
                                End If
                                ' The palette image key fixes the branch direction; any other key
                                ' leaves Direction at the value Add gave.
                                Select Case t.ImageKey
                                    Case "triple_left"
                                        oUnit.Direction = BranchDirectionKeys.Left
                                    Case "triple_top"
                                        oUnit.Direction = BranchDirectionKeys.Top
                                    Case "triple_right"
                                        oUnit.Direction = BranchDirectionKeys.Right
                                    Case "triple_bottom"
                                        oUnit.Direction = BranchDirectionKeys.Bottom
                                End Select
                                oUnit.Shape = oNewShape
                                oNewShape.Tag = oUnit
                                oNewShape.Pin = New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                                oNewShape.Refresh()
                                _shapeAddChainStopFlg = True
                            Case ObjectTypeKeys.レデューサー
                                Dim pt As New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                                ' Reducers need a refrigerant tube at the snapped point, like
                                ' solenoid valves, but have no capacity check.
                                Dim foundShape As SdoShape = Me.SearchSdoShapeEx(_sdoActivePage, pt, ReservedLayerKeys.RefrigerantTubing, SdoShapeTypes.直角ポリライン, Nothing)
                                If Not foundShape Is Nothing Then
                                    Dim oUnit As Reducer = _activeSystem.Reducers.Add
                                    oUnit.Shape = oNewShape
                                    oNewShape.Tag = oUnit
                                    oNewShape.Pin = pt
                                    oNewShape.Refresh()
                                    _shapeAddChainStopFlg = True
                                Else
                                    MessageBox.Show(_root.TextManager.GetText(TextResourceKeys.モード_レデューサー, TestResourceOffsetKeys.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    e.Cancel = True

                                End If

                            Case ObjectTypeKeys.インテリジェントコントローラ
                                ' Controllers, gateways, timers and adapters are added to the
                                ' active document rather than to the tubing system, and are linked
                                ' back to it through TubingSystem. Their pin goes through
                                ' GetBlockCenter instead of the 10-unit rounding.
                                oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                                Dim oUnit As IntelligentController = _root.ActiveDocument.IntelligentControllers.Add
                                oNewShape.Tag = oUnit
                                oUnit.Shape = oNewShape
                                oUnit.TubingSystem = _activeSystem
                                _shapeAddChainStopFlg = True
                            Case ObjectTypeKeys.マルチコントローラ, _
                                    ObjectTypeKeys.ONOFF集中コントローラ
                                oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                                Dim oUnit As MultiController = _root.ActiveDocument.MultiControllers.Add
                                oNewShape.Tag = oUnit
                                oUnit.Shape = oNewShape
                                oUnit.TubingSystem = _activeSystem
                                ' One MultiController class serves both palette items; Type
                                ' records which one was placed.
                                If t.ItemType = ObjectTypeKeys.マルチコントローラ Then
                                    oUnit.Type = MultiControllerKeys.MultiController
                                Else
                                    oUnit.Type = MultiControllerKeys.ONOFFController
                                End If

                                _shapeAddChainStopFlg = True
                            Case ObjectTypeKeys.システムコントローラ
                                oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                                Dim oUnit As SystemController = _root.ActiveDocument.SystemControllers.Add
                                oNewShape.Tag = oUnit
                                oUnit.Shape = oNewShape
                                oUnit.TubingSystem = _activeSystem
                                _shapeAddChainStopFlg = True
                            Case ObjectTypeKeys.ゲートウェイ
                                oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                                Dim oUnit As GateWay = _root.ActiveDocument.GateWays.Add
                                oNewShape.Tag = oUnit
                                oUnit.Shape = oNewShape
                                oUnit.TubingSystem = _activeSystem
                                _shapeAddChainStopFlg = True
                            Case ObjectTypeKeys.スケジュールタイマー
                                oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                                Dim oUnit As ScheduleTimer = _root.ActiveDocument.ScheduleTimers.Add
                                oNewShape.Tag = oUnit
                                oUnit.Shape = oNewShape
                                oUnit.TubingSystem = _activeSystem
                                _shapeAddChainStopFlg = True
                            Case ObjectTypeKeys.通信アダプタ
                                oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                                Dim oUnit As ComunicationAdapter = _root.ActiveDocument.ComunicationAdapters.Add
                                oNewShape.Tag = oUnit
                                oUnit.Shape = oNewShape
                                oUnit.TubingSystem = _activeSystem
                                _shapeAddChainStopFlg = True
                            Case ObjectTypeKeys.電源開閉器
                                ' Power switches are added to the system but, unlike most other
                                ' items, leave the placement chain running.
                                Dim oUnit As PowerSwitch = _activeSystem.PowerSwitches.Add
                                oNewShape.Tag = oUnit
                                oUnit.Shape = oNewShape
                                oNewShape.Pin = New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                                oNewShape.Refresh()
                            ' These item types get no object here; their shapes only receive the
                            ' Refresh after the type checks.
                            Case ObjectTypeKeys.分岐菅, _
                                    ObjectTypeKeys.HRBox, _
                                    ObjectTypeKeys.ボールバルブ, _
                                    ObjectTypeKeys.ガス管弁キット, _
                                    ObjectTypeKeys.EEEバルブ, _
                                    ObjectTypeKeys.電動弁, _
                                    ObjectTypeKeys.配管, _
                                    ObjectTypeKeys.操作配線, _
                                    ObjectTypeKeys.リンク配線, _
                                    ObjectTypeKeys.電源配線, _
                                    ObjectTypeKeys.ELB, _
                                    ObjectTypeKeys.テキスト
                        End Select
                    ElseIf TypeOf oNewShape.Tag Is OutdoorUnit Then
                        ' Paste/import path: the tag is a domain object from elsewhere. Its
                        ' masters are re-resolved from FixedDatas, then a new object is created in
                        ' the active system and filled by Import, and the shape ends tagged with
                        ' the new object.
                        oNewShape.Pin = New SdoPoint((oNewShape.Pin.X \ 200) * 200 + 100, (oNewShape.Pin.Y \ 200) * 200 + 100)
                        Dim unit As OutdoorUnit = oNewShape.Tag
                        If Not unit.Master Is Nothing Then
                            unit.Master = FixedDatas.OutdoorUnits(unit.Master.Key) 'データベースから取り出しマージ
                            unit.MasterDivision = unit.Master.Division
                            oNewShape.Image = _root.ImageManager.GetImage(unit.Master.ImageKey)
                        Else
                            If Not unit.MasterDivision Is Nothing Then
                                unit.MasterDivision = FixedDatas.OutdoorUnitDivisions(unit.MasterDivision.Key) 'データベースから取り出しマージ
                                oNewShape.Image = _root.ImageManager.GetImage(unit.MasterDivision.ImageKey)
                            End If
                        End If
                        ' When the pasted outdoor unit is unusable and the system has no outdoor
                        ' unit yet, existing indoor units are switched to their replacement models
                        ' for its division; units without a replacement stay unchanged. Nothing is
                        ' rejected at this point.
                        If Not unit.MasterDivision.Usable(_activeSystem) Then
                            If _activeSystem.OutdoorUnits.Count = 0 Then
                                '既存の点の変換処理

                                For Each indoor As IndoorUnit In _activeSystem.IndoorUnits
                                    Dim iMaster As FixedIndoorUnit = Me.IndoorUnitChangeCheck(unit.MasterDivision.Key, indoor.Master.ModelName)
                                    If Not iMaster Is Nothing Then
                                        indoor.Master = FixedDatas.IndoorUnits(iMaster.Key)
                                        indoor.MasterDivision = FixedDatas.IndoorUnitDivisons(iMaster.DivisionKey)
                                    End If
                                Next
                            End If
                        End If
                        ' Import copies from the source unit after the shape is set on the new
                        ' one; indoor and ice storage units are imported the same way with False.
                        Dim newUnit As OutdoorUnit = _activeSystem.OutdoorUnits.Add
                        newUnit.Shape = oNewShape
                        newUnit.Import(unit, False)
                        oNewShape.Tag = newUnit
                    ElseIf TypeOf oNewShape.Tag Is IndoorUnit Then
                        oNewShape.Pin = New SdoPoint((oNewShape.Pin.X \ 200) * 200 + 100, (oNewShape.Pin.Y \ 200) * 200 + 100)
                        Dim unit As IndoorUnit = oNewShape.Tag
                        ' Looked up by key only when the carried master is set; a unit placed by
                        ' division alone keeps an empty master.
                        If Not unit.Master Is Nothing Then
                            unit.Master = FixedDatas.IndoorUnits(unit.Master.Key) 'データベースから取り出しマージ
                        End If
                        If Not unit.Master Is Nothing Then
                            unit.MasterDivision = unit.Master.Division
                        End If
                        If Not unit.Master Is Nothing Then
                            oNewShape.Image = _root.ImageManager.GetImage(unit.Master.ImageKey)
                        Else
                            If Not unit.MasterDivision Is Nothing Then
                                oNewShape.Image = _root.ImageManager.GetImage(unit.MasterDivision.ImageKey)
                            End If
                        End If

                        Dim newUnit As IndoorUnit = _activeSystem.IndoorUnits.Add
                        newUnit.Shape = oNewShape
                        newUnit.Import(unit, False)
                        ' Usability is judged on the source unit's division, but replacements are
                        ' written to the new unit, whose master came from Import.
                        If Not unit.MasterDivision.Usable(_activeSystem) Then
                            '既存の室外機に追加できない場合
                            If _activeSystem.OutdoorUnitDivisionID > 0 Then
                                '既存の室外機に入替可能である
                                Dim iMaster As FixedIndoorUnit = Me.IndoorUnitChangeCheck(_activeSystem.OutdoorUnitDivisionID, newUnit.Master.ModelName)
                                If Not iMaster Is Nothing Then
                                    newUnit.Master = FixedDatas.IndoorUnits(iMaster.Key)
                                    newUnit.MasterDivision = FixedDatas.IndoorUnitDivisons(iMaster.DivisionKey)
                                End If
                            Else
                                ' Each outdoor division allowed by the first indoor unit is tried,
                                ' and the first replacement found is taken; if none is found, the
                                ' imported master stays.
                                If _activeSystem.IndoorUnits.Count > 0 Then
                                    '室外機未定でも既存の室内機に入替可能である
                                    Dim iu As IndoorUnit = _activeSystem.IndoorUnits.ItemAt(0)
                                    For Each divKey As Integer In iu.MasterDivision.OutdoorUnitDivisions.Keys
                                        Dim divUnit As FixedIndoorUnit = _
                                            Me.IndoorUnitChangeCheck(divKey, newUnit.Master.ModelName)
                                        If Not divUnit Is Nothing Then
                                            newUnit.Master = FixedDatas.IndoorUnits(divUnit.Key)
                                            newUnit.MasterDivision = FixedDatas.IndoorUnitDivisons(divUnit.DivisionKey)
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' Order is set only on paste; other action types do not touch Order in
                        ' this handler.
                        If e.ActionType = ShapeEventActionTypes.Paste Then
                            'Pasteの場合は追加した時点で接続順を付与する
                            newUnit.Order = _activeSystem.IndoorUnits.Count
                        End If
                        oNewShape.Tag = newUnit
                    ElseIf TypeOf oNewShape.Tag Is IceThermalStorageUnit Then
                        'インポート時の機器追加チェック処理は行わない。
                        oNewShape.Pin = New SdoPoint((oNewShape.Pin.X \ 200) * 200 + 100, (oNewShape.Pin.Y \ 200) * 200 + 100)
                        Dim unit As IceThermalStorageUnit = oNewShape.Tag
                        If Not unit.Master Is Nothing Then
                            unit.Master = FixedDatas.IceThermalStorageUnits(unit.Master.Key) 'データベースから取り出しマージ
                        End If
                        If Not unit.Master Is Nothing Then
                            oNewShape.Image = _root.ImageManager.GetImage(unit.Master.ImageKey)
                        End If
                        Dim newUnit As IceThermalStorageUnit = _activeSystem.IceThermalStorageUnits.Add
                        newUnit.Shape = oNewShape
                        newUnit.Import(unit, False)
                        oNewShape.Tag = newUnit
                    ElseIf TypeOf oNewShape.Tag Is HeaderJoint Then
                        ' Header, valve and compound valve shapes get a fixed image key rather
                        ' than one taken from the object, then the same 10-unit snap and master
                        ' re-resolution before Import.
                        oNewShape.Image = _root.ImageManager.GetImage("header_single")
                        oNewShape.Pin = New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                        '既存の点の変換処理
                        Dim h1 As HeaderJoint = oNewShape.Tag
                        If Not h1.Master Is Nothing Then
                            h1.Master = FixedDatas.HeaderJoints(h1.Master.Key) 'データベースから取り出しマージ
                        End If
                        Dim oUnit As HeaderJoint = _activeSystem.HeaderJoints.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(h1)
                        oNewShape.Tag = oUnit
                    ElseIf TypeOf oNewShape.Tag Is SolenoidValve Then
                        oNewShape.Image = _root.ImageManager.GetImage("solenoid_valve")
                        oNewShape.Pin = New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                        '既存の点の変換処理
                        Dim h1 As SolenoidValve = oNewShape.Tag
                        If Not h1.Master Is Nothing Then
                            h1.Master = FixedDatas.SolenoidValves(h1.Master.Key) 'データベースから取り出しマージ
                        End If
                        Dim oUnit As SolenoidValve = _activeSystem.SolenoidValves.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(h1)
                        oNewShape.Tag = oUnit
                    ElseIf TypeOf oNewShape.Tag Is CompoundSolenoidValve Then
                        oNewShape.Image = _root.ImageManager.GetImage("compound_solenoid_valve")
                        oNewShape.Pin = New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                        '既存の点の変換処理
                        Dim h1 As CompoundSolenoidValve = oNewShape.Tag
                        If Not h1.Master Is Nothing Then
                            h1.Master = FixedDatas.CompoundSolenoidValves(h1.Master.Key) 'データベースから取り出しマージ
                        End If
                        Dim oUnit As CompoundSolenoidValve = _activeSystem.CompoundSolenoidValves.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(h1)
                        oNewShape.Tag = oUnit
                    ElseIf TypeOf oNewShape.Tag Is TripleBranch Then
                        'インポート時の機器追加チェック処理は行わない。
                        Dim t1 As TripleBranch = oNewShape.Tag
                        ' Triple and reducer images are taken from the source object's GetImageKey
                        ' rather than a fixed key.
                        oNewShape.Image = _root.ImageManager.GetImage(t1.GetImageKey)
                        oNewShape.Pin = New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                        '既存の点の変換処理
                        If Not t1.Master Is Nothing Then
                            t1.Master = FixedDatas.Branches(t1.Master.Key) 'データベースから取り出しマージ
                        End If
                        Dim oUnit As TripleBranch = _activeSystem.TripleBranches.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(t1)
                        oNewShape.Tag = oUnit
                        '14.010.321 コピー＆ペーストやインポートでレデューサーが自動配置される事があるため、その事を考慮した
                    ElseIf TypeOf oNewShape.Tag Is Reducer Then
                        'インポート時の機器追加チェック処理は行わない。
                        Dim h1 As Reducer = oNewShape.Tag
                        oNewShape.Image = _root.ImageManager.GetImage(h1.GetImageKey)
                        oNewShape.Pin = New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                        '既存の点の変換処理
                        Dim oUnit As Reducer = _activeSystem.Reducers.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(h1)
                        oNewShape.Tag = oUnit
                        '拡張長獲得によるレデューサー自動追加の場合
                        'ペースト、コピペ、インポートの場合
                        If h1.InItems.Count > 0 AndAlso TypeOf h1.InItems(0) Is Tube Then
                            Dim inTube As Tube = h1.InItems(0)
                            If inTube.SizeUpedByDeltaL Then
                                oUnit.IsDeltaLSizeUpped = True
                                oUnit.UndoBufLength_IN = inTube.Length
                                If h1.OutItems.Count > 0 AndAlso TypeOf h1.OutItems(0) Is Tube Then
                                    oUnit.UndoBufLength_OUT = CType(h1.OutItems(0), Tube).Length
                                    _forDeltaLUndoReducer = oUnit
                                End If
                                _sdoActivePage.UndoBuffers.Clear()
                            End If
                            ' Both flags can be set at once; the Main50 incoming length then
                            ' overwrites the ΔL one on the same reducer.
                            If inTube.SizeUpedByMain50 Then
                                oUnit.IsMain50SizeUpped = True
                                oUnit.UndoBufLength_IN = inTube.Length
                                If h1.OutItems.Count > 0 AndAlso TypeOf h1.OutItems(0) Is Tube Then
                                    oUnit.UndoBufLength_OUT = CType(h1.OutItems(0), Tube).Length
                                    _forMainUndoReducer = oUnit
                                End If
                                _sdoActivePage.UndoBuffers.Clear()
                            End If
                        End If


                    ElseIf TypeOf oNewShape.Tag Is IntelligentController Then
                        Dim t1 As IntelligentController = oNewShape.Tag
                        oNewShape.Image = _root.ImageManager.GetImage("intelligent_controller")
                        oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                        Dim oUnit As IntelligentController = _root.ActiveDocument.IntelligentControllers.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(t1)
                        oNewShape.Tag = oUnit
                        oUnit.TubingSystem = _activeSystem
                    ElseIf TypeOf oNewShape.Tag Is MultiController Then
                        Dim t1 As MultiController = oNewShape.Tag
                        oNewShape.Image = _root.ImageManager.GetImage("multi_controller")
                        oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                        Dim oUnit As MultiController = _root.ActiveDocument.MultiControllers.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(t1)
                        oNewShape.Tag = oUnit
                        oUnit.TubingSystem = _activeSystem
                    ElseIf TypeOf oNewShape.Tag Is SystemController Then
                        Dim t1 As SystemController = oNewShape.Tag
                        oNewShape.Image = _root.ImageManager.GetImage("system_controller")
                        oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                        Dim oUnit As SystemController = _root.ActiveDocument.SystemControllers.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(t1)
                        oNewShape.Tag = oUnit
                        oUnit.TubingSystem = _activeSystem
                    ElseIf TypeOf oNewShape.Tag Is GateWay Then
                        Dim t1 As GateWay = oNewShape.Tag
                        oNewShape.Image = _root.ImageManager.GetImage("ammy_adapter")
                        oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                        Dim oUnit As GateWay = _root.ActiveDocument.GateWays.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(t1)
                        oNewShape.Tag = oUnit
                        oUnit.TubingSystem = _activeSystem
                    ElseIf TypeOf oNewShape.Tag Is ScheduleTimer Then
                        Dim t1 As ScheduleTimer = oNewShape.Tag
                        oNewShape.Image = _root.ImageManager.GetImage("schedule_timer")
                        oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                        Dim oUnit As ScheduleTimer = _root.ActiveDocument.ScheduleTimers.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(t1)
                        oNewShape.Tag = oUnit
                        oUnit.TubingSystem = _activeSystem
                    ElseIf TypeOf oNewShape.Tag Is ComunicationAdapter Then
                        Dim t1 As ComunicationAdapter = oNewShape.Tag
                        oNewShape.Image = _root.ImageManager.GetImage("communication_adapter")
                        oNewShape.Pin = GetBlockCenter(oNewShape.Pin)
                        Dim oUnit As ComunicationAdapter = _root.ActiveDocument.ComunicationAdapters.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(t1)
                        oNewShape.Tag = oUnit
                        oUnit.TubingSystem = _activeSystem
                    ElseIf TypeOf oNewShape.Tag Is PowerSwitch Then
                        Dim h1 As PowerSwitch = oNewShape.Tag
                        oNewShape.Image = _root.ImageManager.GetImage("power_switch")
                        oNewShape.Pin = New SdoPoint(Math.Round(oNewShape.Pin.X / 10) * 10, Math.Round(oNewShape.Pin.Y / 10) * 10)
                        '既存の点の変換処理
                        Dim oUnit As PowerSwitch = _activeSystem.PowerSwitches.Add
                        oUnit.Shape = oNewShape
                        oUnit.Import(h1)
                        oNewShape.Tag = oUnit
                    End If
                    ' Every image shape is redrawn here, including ones that already called
                    ' Refresh above.
                    oNewShape.Refresh()
                Case SdoShapeTypes.テキスト
                    'コメントの追加
                    Dim bCommentDeleted As Boolean = False
                    '20140204 不具合修正 No.302 配管をコピー＆ペーストしたとき、コメントも一緒に貼り付けられるように対応
                    'rejectの時コピペ可能に対応
                    If e.ActionType = ShapeEventActionTypes.Paste Then
                        ' On paste, a normal comment owned by a tube is removed from the page
                        ' instead of being re-created as a new Comment.
                        If TypeOf oShape.Tag Is Comment Then
                            Dim FreeText As Comment = oShape.Tag
                            If FreeText.Status = CommentStatusKeys.Normal AndAlso TypeOf FreeText.OwnerObject Is Tube Then
                                _sdoActivePage.Shapes.Remove(oShape, True)
                                bCommentDeleted = True
                            End If
                        End If
                    End If

                    ' Every other text shape gets a new Comment in the active system; status and
                    ' owner come from a carried Comment, otherwise Normal with no owner.
                    If Not bCommentDeleted Then
                        Dim FreeText As Comment = _activeSystem.Comments.Add
                        If TypeOf oShape.Tag Is Comment Then
                            Dim t As Comment = oShape.Tag
                            FreeText.Status = t.Status
                            If Not t.OwnerObject Is Nothing Then
                                FreeText.OwnerObject = t.OwnerObject
                            Else
                                FreeText.OwnerObject = Nothing
                            End If
                        Else
                            FreeText.Status = CommentStatusKeys.Normal
                            FreeText.OwnerObject = Nothing
                        End If

                        FreeText.Shape = oShape
                        oShape.Tag = FreeText
                        ' The layer follows the current input mode; in any other mode the shape
                        ' keeps its layer.
                        Select Case _inputMode
                            Case InputModeTypes.冷媒配管
                                oShape.LayerKey = ReservedLayerKeys.FreeText_RefrigerantTubing
                            Case InputModeTypes.操作配線
                                oShape.LayerKey = ReservedLayerKeys.FreeText_ControlWiring
                            Case InputModeTypes.電源配線
                                oShape.LayerKey = ReservedLayerKeys.FreeText_PowerSupplyWiring
                        End Select


                        'パレットから配置した場合は、配置直後にテキスト編集を行う

                        If e.ActionType = ShapeEventActionTypes.Paste Then
                            ' On paste the text opens for editing at once; a cancelled edit or an
                            ' empty text cancels the add, otherwise the shape is given ZOrder(0).
                            If Me.EditFreeText(oShape.Pin, oShape) Then
                                If DirectCast(oShape, SdoTextShape).Text.Length = 0 Then
                                    e.Cancel = True
                                Else
                                    oShape.ZOrder(0)
                                End If
                            Else
                                e.Cancel = True

                            End If
                        Else
                            oShape.ZOrder(0)
                        End If
                    End If
                Case SdoShapeTypes.直角ポリライン
                    '配管
                    Me.InitializeSpgSdoPolylineShape(oShape, InputModeTypes.None, 0)
                    Select Case _inputMode
                        Case InputModeTypes.冷媒配管
                            AddTubeByShape(oShape)
                        Case InputModeTypes.操作配線
                            AddControlWireByShape(oShape)
                        Case InputModeTypes.電源配線
                            AddPowerSupplyWireByShape(oShape)
                    End Select
                    oShape.ZOrder(0)

            End Select
        Next


    End Sub

End Class
