' Implements layout checks and automatic pipe size-up for one tubing system, working over its
' outdoor units, branches, tubes, solenoid valves and main tube. The check functions return True
' when nothing is wrong, and the density functions divide the refrigerant amount by a room volume.
' IsMainTubeSizeUpped and AutoSizeUp share the same group-key dispatch, so the tubes one checks
' are the tubes the other enlarges. The two recursive walkers follow the InItems and OutItems
' links between drawing objects, upstream to collect tubes and downstream to collect indoor units.
' AutoControlWireGrouping drives the page selection and SetControlWiringGroupKey to wire units
' behind each solenoid valve.
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects

Namespace DocumentObjects
Partial Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    'チェック項目

    ''' <summary>
    ''' 過負荷対応形チェック対象配管かどうか
    ''' </summary>
    ''' <param name="outdoorUnitDivisionID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsOver70mTarget(ByVal outdoorUnitDivisionID As Talvato.SpgGlobalModule.OutdoorUnitDivisionKeys) As Boolean

        ' Defaults to False, so any division key not listed in the Select below is not a target.
        Dim isNow As Boolean = False

        ' The five Case groups all give True, so a key's result depends only on whether it appears
        ' in one of them.
        Select Case outdoorUnitDivisionID
            Case OutdoorUnitDivisionKeys.GHP_T1マルチタイプ, OutdoorUnitDivisionKeys.GHP_T2マルチタイプ _
                , OutdoorUnitDivisionKeys.GHP_T1シングルタイプ
                isNow = True
            Case OutdoorUnitDivisionKeys.GHP_T1マルチタイプ_リニューアル _
                , OutdoorUnitDivisionKeys.GHP_T2マルチタイプ_リニューアル
                isNow = True
            Case OutdoorUnitDivisionKeys.GHP_U1マルチタイプ, OutdoorUnitDivisionKeys.GHP_U1シングルタイプ _
                , OutdoorUnitDivisionKeys.GHP_U1マルチタイプ_リニューアル
                isNow = True
            Case OutdoorUnitDivisionKeys.GHP_T1ハイパワーマルチタイプ, OutdoorUnitDivisionKeys.GHP_T1ハイパワーマルチシングルタイプ
                isNow = True
            Case OutdoorUnitDivisionKeys.GHP_T2ハイパワーマルチタイプ, OutdoorUnitDivisionKeys.GHP_T1ハイパワーマルチタイプ_リニューアル _
                , OutdoorUnitDivisionKeys.GHP_T2ハイパワーマルチタイプ_リニューアル
                isNow = True
            Case Else
        End Select

        Return isNow

    End Function

    ''' <summary>
    ''' 密度上限値（冷媒量（kg）／部屋容量（m3））
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcLimitDensity() As Double

        ' RoomCapacity is read once so the positive check and the divisor use the same value.
        Dim roomVol As Double = Me.RoomCapacity

        ' A zero or negative room volume gives 0 instead of a division by zero or a negative
        ' density.
        If roomVol > 0 Then
            ' Rounds to two decimals with midpoints away from zero; for example, 12.345 kg over 50
            ' m3 is 0.2469 and returns 0.25.
            Return Math.Round(GetRefrigerantAmount(False, 0) / roomVol, 2, MidpointRounding.AwayFromZero)
        End If

        Return 0

    End Function


    ''' <summary>
    ''' 密度上限値（冷媒量（kg）／部屋容量（m3））
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalcBottomLimitDensity() As Double

        ' Same calculation as CalcLimitDensity, but divided by BottomRoomCapacity instead of
        ' RoomCapacity.
        Dim roomVol As Double = Me.BottomRoomCapacity

        If roomVol > 0 Then
            Return Math.Round(GetRefrigerantAmount(False, 0) / roomVol, 2, MidpointRounding.AwayFromZero)
        End If

        Return 0

    End Function

    ''' <summary>
    ''' 最大相当管長（油戻しを考慮）
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ErrorCheck_EquivTubingLength(Optional ByVal MessageCancelFlg As Boolean = False) As Boolean

        ' True means the check passed; it only becomes False when the length rule below is
        ' exceeded.
        Dim IsCheck As Boolean = True
        Dim IsMessage As Boolean = False

        ' With no outdoor unit division there is no rule to apply, so the check passes.
        If Me.OutdoorUnitDivision Is Nothing Then Return IsCheck

        ' RefreshResult runs before _lengthCheckItems is read below.
        RefreshResult()

        ' Only divisions flagged with ShowTubingLengthOver90mMessage take part in the 90 limit;
        ' every other division passes.
        If Me.OutdoorUnitDivision.ShowTubingLengthOver90mMessage Then
            IsMessage = True
        End If

        If IsMessage Then
            '2016.08.02 特1種GHPはメッセージを表示（特1種は、90m）
            If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.最大配管長) Then
                ' The stored length is scaled by _measureCoefficient before the comparison; for
                ' example, 80 with a coefficient of 1.2 gives 96, which fails, while exactly 90
                ' still passes.
                If _lengthCheckItems(TubingLengthCheckItemKeys.最大配管長).Value * _measureCoefficient > 90 Then
                    IsCheck = False
                End If
            End If
        End If

        Return IsCheck

    End Function

    ''' <summary>
    ''' 室外機の高さ
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ErrorCheck_OutdoorUnits() As Boolean

        Dim IsCheck As Boolean = True

        Return IsCheck

    End Function

    ''' <summary>
    ''' メイン配管サイズアップのチェック
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsMainTubeSizeUpped() As Boolean

        ' Starts as True and only becomes False when a checked tube is found not size-upped, so a
        ' system with no matching tubes counts as size-upped.
        Dim Result As Boolean = True

        ' The tubes examined here are chosen by the same group-key rules that AutoSizeUp uses to
        ' enlarge them.
        Select Case Me.GroupKey

            Case OutdoorUnitGroupKeys.GHP_M1ダクト32_40馬力, OutdoorUnitGroupKeys.GHP_マルチ_リニューアル32HP

                ' Only outdoor units whose single outlet is a Tube are examined, and the first
                ' tube that is not size-upped ends the loop.
                For Each Item As OutdoorUnit In _outdoorUnits
                    If Item.OutItems.Count = 1 AndAlso TypeOf Item.OutItems.Item(0) Is Tube Then
                        Dim Tb As Tube = Item.OutItems.Item(0)

                        '主管
                        If Not Tb.SizeUpped Then
                            Result = False
                            Exit For
                        End If
                    End If
                Next
            Case OutdoorUnitGroupKeys.GHP_M1_Wマルチ60馬力, OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル60HP

                ' For these groups, the single outlet tubes of each branch are examined instead of
                ' the outdoor unit outlets.
                For Each Item As Branch In _branches
                    If Item.OutItems.Count = 1 AndAlso TypeOf Item.OutItems.Item(0) Is Tube Then
                        Dim Tb As Tube = CType(Item.OutItems.Item(0), Tube)

                        If Not Tb.SizeUpped Then
                            Result = False
                            Exit For
                        End If
                    End If
                Next
            Case OutdoorUnitGroupKeys.GHP_T1大容量, OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル, OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量, OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量ダクト_リニューアル, OutdoorUnitGroupKeys.GHP_T2大容量, OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル, OutdoorUnitGroupKeys.GHP_U1大容量, OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル

                ' For the large-capacity groups, two outdoor units means their outlet tubes are
                ' checked, four means the branch outlet tubes are checked, and any other count
                ' leaves the result True.
                If Me.OutdoorUnits.Count = 2 Then

                    For Each Item As OutdoorUnit In _outdoorUnits
                        If Item.OutItems.Count = 1 AndAlso TypeOf Item.OutItems.Item(0) Is Tube Then
                            Dim Tb As Tube = Item.OutItems.Item(0)

                            '主管
                            If Not Tb.SizeUpped Then
                                Result = False
                                Exit For
                            End If
                        End If
                    Next

                ElseIf Me.OutdoorUnits.Count = 4 Then
                    ' With four outdoor units, the check moves to the single outlet tubes of the
                    ' branches.
                    For Each Item As Branch In _branches
                        If Item.OutItems.Count = 1 AndAlso TypeOf Item.OutItems.Item(0) Is Tube Then
                            Dim Tb As Tube = CType(Item.OutItems.Item(0), Tube)

                            If Not Tb.SizeUpped Then
                                Result = False
                                Exit For
                            End If
                        End If
                    Next
                End If

            Case Else 'あとは主管のみ

                ' Other groups check only _mainTube, and a system without a main tube reports
                ' True.
                If _mainTube IsNot Nothing Then

                    ' Looks up the main tube's key in Tubes to see whether it still belongs to
                    ' this system.
                    If Me.Tubes.Contains(_mainTube.Key) Then
                        If Not _mainTube.SizeUpped Then
                            Result = False
                        End If
                    Else
                        ' A main tube no longer in Tubes is dropped, so later calls and AutoSizeUp
                        ' skip it; this check therefore changes state as a side effect.
                        _mainTube = Nothing
                    End If

                End If

        End Select

        Return Result

    End Function

    ''' <summary>
    ''' 配管が内容するかどうか
    ''' </summary>
    ''' <returns></returns>
    Public Function IsIndoorUnitVerticalInterval30m(ByVal _outdoorUnitDivision As Belsara.FixedDataObjects.FixedOutdoorUnitDivision) As Boolean

        ' Defaults to False, so a Nothing division or a key not in the list gives False.
        Dim result As Boolean = False

        ' Only the division's Key is compared, against the fixed list of numeric keys below.
        If _outdoorUnitDivision Is Nothing = False Then
            Select Case _outdoorUnitDivision.Key
                Case 110, 111, 112, 113, 114, 115, 5018, 5019, 5022, 5023, 5024, 5025, 145, 146, 149, 150, 5034, 5035, 5038, 5039, 151, 152, 153, 154, 155, 156, 5040, 5041, 5042, 5043, 5044, 5045
                    result = True
            End Select
        End If

        Return result

    End Function


    ''' <summary>
    ''' For a PAC_BN1形W3WAY system, gives the indoor units behind each solenoid valve one
    ''' control-wiring group and a single standard remote controller, and returns True if any
    ''' valve's units were rewired.
    ''' </summary>
    Public Function AutoControlWireGrouping() As Boolean

        Dim IsSet As Boolean = False

        ''床埋め込み用のグループが形成されているかチェック）
        If Me.OutdoorUnitDivision Is Nothing Then Return False
        ''用BN1形かどうか
        If Me.OutdoorUnitDivision.GroupKey <> OutdoorUnitGroupKeys.PAC_BN1形W3WAY Then Return False

        ' Each solenoid valve is handled on its own, so one call can rewire several groups.
        For Each valve As SolenoidValve In _solenoidValves

            ' A fresh list per valve, filled by EnumBottomConnectedIndoorUnits with the units
            ' downstream of that valve.
            Dim bottomconnectedIndorrUnits As New List(Of IndoorUnit)

            EnumBottomConnectedIndoorUnits(valve, bottomconnectedIndorrUnits, False)

            ' A single unit behind a valve needs no shared wiring, so only two or more units are
            ' handled.
            If bottomconnectedIndorrUnits.Count > 1 Then

                ' Works as a small state value: -1 means no unit has a nonzero key yet, a positive
                ' value means every keyed unit shares that key, and -2 means the keys disagree.
                Dim ControlWireGrouopNumber As Integer = -1

                For Each _iu As IndoorUnit In bottomconnectedIndorrUnits
                    If _iu.ControlWiringGroupKey <> 0 Then
                        If ControlWireGrouopNumber = -1 Then
                            ControlWireGrouopNumber = _iu.ControlWiringGroupKey
                        Else
                            ' For example, keys 0, 3, 3 leave the value at 3 and the valve is
                            ' skipped, while keys 3 and 4 set it to -2 and the units are rewired.
                            If ControlWireGrouopNumber <> _iu.ControlWiringGroupKey Then
                                ControlWireGrouopNumber = -2
                            End If
                        End If
                    End If
                Next

                ' Rewiring happens when no unit has a group key or the keys conflict; units that
                ' already share one key are left alone.
                If ControlWireGrouopNumber <= 0 Then
                    'control wire のグループKeyが割り当てられていないときのみコントロールワイヤーをセットする
                    '一旦すべてクリア
                    _sdoPage.Selection.Clear()
                    ' The first unit in list order gets the standard remote with a count of 1, and
                    ' every later unit is set to none with a count of 0.
                    Dim baseRemoteConroller As Boolean = True
                    For Each _iu As IndoorUnit In bottomconnectedIndorrUnits
                        _sdoPage.Selection.Add(_iu.Shape)
                        If baseRemoteConroller Then
                            baseRemoteConroller = False
                            _iu.RemoteControllerKey = RemoteControllerKeys.標準リモコン
                            _iu.RemoteControllerCount = 1
                        Else
                            _iu.RemoteControllerKey = RemoteControllerKeys.None
                            _iu.RemoteControllerCount = 0
                        End If
                    Next
                    'control wire を結線する
                    SetControlWiringGroupKey()

                    '一旦すべて解除
                    _sdoPage.Selection.Clear()
                    ' The page selection is cleared just before this point, so it ends empty
                    ' whether or not any valve was rewired.
                    IsSet = True

                End If

            End If

        Next

        Return IsSet

    End Function

    ''' <summary>
    ''' オートサイズアップ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub AutoSizeUp(Optional ByVal is90mOver As Boolean = False)

        ' Uses the same group-key dispatch as IsMainTubeSizeUpped, so a call here can turn that
        ' check to True.
        Select Case Me.GroupKey

            Case OutdoorUnitGroupKeys.GHP_M1ダクト32_40馬力 _
                , OutdoorUnitGroupKeys.GHP_マルチ_リニューアル32HP

                ' Only outdoor units whose single outlet is a Tube are enlarged.
                For Each Item As OutdoorUnit In _outdoorUnits
                    If Item.OutItems.Count = 1 AndAlso TypeOf Item.OutItems.Item(0) Is Tube Then
                        Dim Tb As Tube = Item.OutItems.Item(0)

                        ' A tube is enlarged if it is not size-upped yet, or if its current index
                        ' equals a manual index of at least 1; for example, SizeUpIndex 1 with
                        ' ManualSizeUpIndex 1 is enlarged again.
                        If Not Tb.SizeUpped OrElse (Tb.SizeUpIndex = Tb.ManualSizeUpIndex AndAlso Tb.ManualSizeUpIndex >= 1) Then
                            Tb.ChangeSizeUpIndex(True)
                            ' A line width of 5 marks the enlarged tube on the drawing.
                            CType(Tb.Shape, SdoShape).LineWidth = 5
                        End If
                    End If
                Next
            Case OutdoorUnitGroupKeys.GHP_M1_Wマルチ60馬力 _
                , OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル60HP

                ' For the W-multi groups, the single outlet tubes of the branches are enlarged
                ' instead, under the same condition.
                For Each Item As Branch In _branches
                    If Item.OutItems.Count = 1 AndAlso TypeOf Item.OutItems.Item(0) Is Tube Then
                        Dim Tb As Tube = CType(Item.OutItems.Item(0), Tube)

                        If Not Tb.SizeUpped OrElse (Tb.SizeUpIndex = Tb.ManualSizeUpIndex AndAlso Tb.ManualSizeUpIndex >= 1) Then
                            Tb.ChangeSizeUpIndex(True)
                            CType(Tb.Shape, SdoShape).LineWidth = 5
                        End If
                    End If
                Next
            Case OutdoorUnitGroupKeys.GHP_T1大容量, OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル, OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量, OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量ダクト_リニューアル, OutdoorUnitGroupKeys.GHP_T2大容量, OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル, OutdoorUnitGroupKeys.GHP_U1大容量, OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル

                ' As in IsMainTubeSizeUpped, two outdoor units means their outlet tubes and four
                ' means the branch outlet tubes; any other count changes nothing.
                Select Case OutdoorUnits.Count
                    Case 2

                        For Each Item As OutdoorUnit In _outdoorUnits
                            If Item.OutItems.Count = 1 AndAlso TypeOf Item.OutItems.Item(0) Is Tube Then
                                Dim Tb As Tube = Item.OutItems.Item(0)

                                '主管
                                If Not Tb.SizeUpped OrElse (Tb.SizeUpIndex = Tb.ManualSizeUpIndex AndAlso Tb.ManualSizeUpIndex >= 1) Then
                                    Tb.ChangeSizeUpIndex(True)
                                    CType(Tb.Shape, SdoShape).LineWidth = 5
                                End If
                            End If
                        Next

                    Case 4
                        For Each Item As Branch In _branches
                            If Item.OutItems.Count = 1 AndAlso TypeOf Item.OutItems.Item(0) Is Tube Then
                                Dim Tb As Tube = CType(Item.OutItems.Item(0), Tube)

                                If Not Tb.SizeUpped OrElse (Tb.SizeUpIndex = Tb.ManualSizeUpIndex AndAlso Tb.ManualSizeUpIndex >= 1) Then
                                    Tb.ChangeSizeUpIndex(True)
                                    CType(Tb.Shape, SdoShape).LineWidth = 5
                                End If
                            End If
                        Next
                End Select

            Case Else 'あとは主管のみ
                If _mainTube Is Nothing = False Then

                    ' The main tube's BaseMaster is kept so the non-GHP path can find other tubes
                    ' that share the same master object.
                    Dim baseTube As FixedTube = _mainTube.BaseMaster

                    ' Setting the index to 0 first makes ChangeSizeUpIndex work from the
                    ' unenlarged size, whatever index the tube had before.
                    _mainTube.SizeUpIndex = 0
                    _mainTube.ChangeSizeUpIndex(True)
                    CType(_mainTube.Shape, SdoShape).LineWidth = 5

                    ' GHP divisions enlarge the other non-terminal tubes; everything else,
                    ' including a Nothing division, goes to the BaseMaster match below.
                    If Me.OutdoorUnitDivision IsNot Nothing AndAlso Me.OutdoorUnitDivision.Type = EnergyTypes.GHP Then

                        For Each _tube As Tube In _tubes
                            If Object.ReferenceEquals(_tube, _mainTube) = False Then
                                Dim boolSet As Boolean = False
                                ' With several outdoor units, a tube fed directly by an outdoor
                                ' unit is skipped; otherwise a tube is enlarged only when its
                                ' first outlet is not an indoor unit, and a tube with no outlets
                                ' is skipped.
                                If _outdoorUnits.Count > 1 And _tube.InItems.Count > 0 AndAlso TypeOf _tube.InItems.Item(0) Is OutdoorUnit Then
                                    boolSet = False
                                ElseIf _tube.OutItems.Count > 0 AndAlso TypeOf _tube.OutItems.Item(0) Is IndoorUnit = False Then
                                    boolSet = True
                                End If

                                If boolSet Then
                                    _tube.SizeUpIndex = 0
                                    _tube.ChangeSizeUpIndex(True)
                                    ' ChangeSizeUpIndex may leave a tube unenlarged, so the
                                    ' drawing is only marked when SizeUpped is True afterward.
                                    If _tube.SizeUpped Then
                                        'サイズアップされてないのものもある
                                        CType(_tube.Shape, SdoShape).LineWidth = 5
                                    End If
                                End If
                            End If
                        Next

                    Else
                        'ヒートポン300の場合は全ての主管サイズをアップする
                        For Each _tube As Tube In _tubes
                            ' Matches by reference on BaseMaster, so only tubes sharing the main
                            ' tube's exact master object are enlarged.
                            If Object.ReferenceEquals(_tube, _mainTube) = False And Object.ReferenceEquals(_tube.BaseMaster, baseTube) = True Then
                                ' With several outdoor units, tubes connected to an outdoor unit
                                ' are left alone; with one unit, every matching tube is enlarged.
                                If _outdoorUnits.Count = 1 OrElse _tube.IsConnectOutdoorUnit = False Then
                                    _tube.SizeUpIndex = 0
                                    _tube.ChangeSizeUpIndex(True)
                                    ' ResetSizeUpedByDeltaL runs on these tubes after the
                                    ' enlargement, which does not happen on the GHP path.
                                    Me.ResetSizeUpedByDeltaL(_tube)
                                    CType(_tube.Shape, SdoShape).LineWidth = 5
                                End If
                            End If
                        Next
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' 配管に接続するオブジェクトタイプの判別
    ''' </summary>
    ''' <param name="tb"></param>
    ''' <param name="isOut">True=>出力側 false=>流入側</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CheckTubeConnectObject(ByVal tb As Tube, ByVal isOut As Boolean) As ObjectTypeKeys

        ' Returns None when the requested side has no connected items.
        Dim Result As ObjectTypeKeys = ObjectTypeKeys.None

        ' Only the first item on the chosen side is classified, even if the tube lists several.
        If isOut Then
            If tb.OutItems.Count > 0 Then
                Result = GetObjectType(tb.OutItems(0))
            End If
        Else
            If tb.InItems.Count > 0 Then
                Result = GetObjectType(tb.InItems(0))
            End If
        End If

        Return Result

    End Function

    ''' <summary>
    ''' 上流部で接続する配管の取得
    ''' </summary>
    ''' <param name="startObj"></param>
    ''' <param name="endObj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetTopConnectedTubes(ByVal startObj As Object, ByVal endObj As Object) As List(Of Tube)

        Dim result As New List(Of Tube)

        ' Reaching endObj stops the walk, so endObj and everything above it are left out.
        If startObj Is endObj Then
            Return result
        End If

        ' Walks upstream through the first inlet of each object, and only Tube objects are added;
        ' for example, tube A fed by branch B fed by tube C returns A then C until endObj or a
        ' dead end.
        Select Case GetObjectType(startObj)
            Case ObjectTypeKeys.配管
                Dim TypedObj As Tube = startObj
                result.Add(TypedObj)
                If TypedObj.InItems.Count > 0 Then
                    result.AddRange(GetTopConnectedTubes(TypedObj.InItems(0), endObj))
                End If
            Case ObjectTypeKeys.分岐菅
                Dim TypedObj As Branch = startObj
                If TypedObj.InItems.Count > 0 Then
                    result.AddRange(GetTopConnectedTubes(TypedObj.InItems(0), endObj))
                End If
            Case ObjectTypeKeys.ヘッダー
                Dim TypedObj As HeaderJoint = startObj
                If TypedObj.InItems.Count > 0 Then
                    result.AddRange(GetTopConnectedTubes(TypedObj.InItems(0), endObj))
                End If
            Case ObjectTypeKeys.電磁弁
                Dim TypedObj As SolenoidValve = startObj
                If TypedObj.InItems.Count > 0 Then
                    result.AddRange(GetTopConnectedTubes(TypedObj.InItems(0), endObj))
                End If
            Case ObjectTypeKeys.レデューサー
                Dim TypedObj As Reducer = startObj
                If TypedObj.InItems.Count > 0 Then
                    result.AddRange(GetTopConnectedTubes(TypedObj.InItems(0), endObj))
                End If
            Case ObjectTypeKeys.集合電磁弁
                Dim TypedObj As CompoundSolenoidValve = startObj
                If TypedObj.InItems.Count > 0 Then
                    result.AddRange(GetTopConnectedTubes(TypedObj.InItems(0), endObj))
                End If
            ' An ice thermal storage unit, an outdoor unit or any unlisted type ends the walk
            ' without adding anything.
            Case ObjectTypeKeys.氷蓄熱ユニット
            Case ObjectTypeKeys.室内機
                Dim TypedObj As IndoorUnit = startObj
                If TypedObj.InItems.Count > 0 Then
                    result.AddRange(GetTopConnectedTubes(TypedObj.InItems(0), endObj))
                End If
            Case ObjectTypeKeys.トリプル
                Dim TypedObj As TripleBranch = startObj
                If TypedObj.InItems.Count > 0 Then
                    result.AddRange(GetTopConnectedTubes(TypedObj.InItems(0), endObj))
                End If
        End Select

        Return result

    End Function

    ''' <summary>
    ''' 下流部で接続する室内機の取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetBottomConnectedIndoorUnits(ByVal startObj As Object) As List(Of IndoorUnit)

        ' Walks downstream depth-first and collects indoor units in the order they are reached.
        Dim result As New List(Of IndoorUnit)

        ' Single-outlet objects follow only their first outlet, while branches, headers, compound
        ' valves and triple branches follow every outlet.
        Select Case GetObjectType(startObj)
            Case ObjectTypeKeys.室外機
                Dim TypedObj As OutdoorUnit = startObj
                If TypedObj.OutItems.Count > 0 Then
                    result.AddRange(GetBottomConnectedIndoorUnits(TypedObj.OutItems(0)))
                End If
            Case ObjectTypeKeys.配管
                Dim TypedObj As Tube = startObj
                If TypedObj.OutItems.Count > 0 Then
                    result.AddRange(GetBottomConnectedIndoorUnits(TypedObj.OutItems(0)))
                End If
            Case ObjectTypeKeys.分岐菅
                Dim TypedObj As Branch = startObj
                ' At a branch, an outlet tube that reports IsConnectIceThermalStorageUnit is
                ' skipped along with everything below it.
                For Each Item As Object In TypedObj.OutItems
                    Dim leadsToIceStorage As Boolean = False
                    If TypeOf Item Is Tube Then
                        If CType(Item, Tube).IsConnectIceThermalStorageUnit Then
                            leadsToIceStorage = True
                        End If
                    End If
                    If Not leadsToIceStorage Then
                        result.AddRange(GetBottomConnectedIndoorUnits(Item))
                    End If
                Next
            Case ObjectTypeKeys.ヘッダー
                Dim TypedObj As HeaderJoint = startObj
                For Each Item As Object In TypedObj.OutItems
                    result.AddRange(GetBottomConnectedIndoorUnits(Item))
                Next
            Case ObjectTypeKeys.電磁弁
                Dim TypedObj As SolenoidValve = startObj
                If TypedObj.OutItems.Count > 0 Then
                    result.AddRange(GetBottomConnectedIndoorUnits(TypedObj.OutItems(0)))
                End If
            Case ObjectTypeKeys.レデューサー
                Dim TypedObj As Reducer = startObj
                If TypedObj.OutItems.Count > 0 Then
                    result.AddRange(GetBottomConnectedIndoorUnits(TypedObj.OutItems(0)))
                End If
            Case ObjectTypeKeys.集合電磁弁
                Dim TypedObj As CompoundSolenoidValve = startObj
                For Each Item As Object In TypedObj.OutItems
                    result.AddRange(GetBottomConnectedIndoorUnits(Item))
                Next
                ' A compound solenoid valve also follows its separate Out3WayTube, which is not
                ' one of its OutItems.
                If TypedObj.Out3WayTube IsNot Nothing Then
                    result.AddRange(GetBottomConnectedIndoorUnits(TypedObj.Out3WayTube))
                End If
            Case ObjectTypeKeys.氷蓄熱ユニット
                Dim TypedObj As IceThermalStorageUnit = startObj
                If TypedObj.OutItems.Count > 0 Then
                    result.AddRange(GetBottomConnectedIndoorUnits(TypedObj.OutItems(0)))
                End If
            ' An indoor unit ends its path: it is added and nothing beyond it is followed.
            Case ObjectTypeKeys.室内機
                Dim TypedObj As IndoorUnit = startObj
                result.Add(TypedObj)
            Case ObjectTypeKeys.トリプル
                Dim TypedObj As TripleBranch = startObj
                For Each Item As Object In TypedObj.OutItems
                    result.AddRange(GetBottomConnectedIndoorUnits(Item))
                Next
        End Select

        ' Unlisted object types, or objects with no outlets, add nothing, so the list may be
        ' empty.
        Return result

    End Function


End Class
End Namespace
