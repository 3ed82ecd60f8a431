' Rebuilds the tubing system's length-check items and fills in each item's measured value and its
' limits. RefreshResult first clears both check dictionaries. It then decides from the
' outdoor-unit group, division and set which check keys apply. Next it walks the dictionary,
' computing each item's Value from the tube graph (indoor units, main tube, reducers, branches)
' and its MaxValue or MaxValue2 from the typical master, the division, the set or fixed
' LimitValues. Systems flagged IsUXEquipment1600 take a separate path that evaluates two kits, one
' into _lengthCheckItems and one into _eqLengthCheckItems2. Afterwards a few cross-item limits are
' adjusted, items left with no limit are dropped, and ResultChanged is raised.
Imports Belsara.Utilitys
Imports Belsara.FixedDataObjects
Imports Talvato.SpgGlobalModule

Namespace DocumentObjects


    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region " 結果再計算 "
        ''' <summary>
        ''' 結果を再計算します。
        ''' </summary>
        ''' <remarks>１つの配管接続系統が作成されたときに毎回呼ぶのは、重いので
        ''' 個別の呼び出しにする</remarks>
        Public Sub RefreshResult()
            ' Sum of the Length of every tube in _tubes. It feeds the 総和長 item and the 500-based
            ' rule of 室内間高低差.
            Dim tubeTotalLength As Double = 0
            ' Receives the 第一分岐から最長最短 value when that item is evaluated in the loop. The 計算 mode
            ' of 室内間高低差 reads it, so it stays 0 unless that item was visited earlier in the same
            ' loop.
            Dim br0 As Double = 0

            '配管長チェック項目を作り直す
            _lengthCheckItems.Clear()
            ' The second dictionary is only filled on the IsUXEquipment1600 path, so clearing it
            ' here keeps second-kit results from surviving a refresh on the normal path. Both
            ' clears run before the early exits. With no outdoor units the method returns without
            ' raising ResultChanged. With no master it jumps to lblLast, where the adjustments
            ' find no keys and ResultChanged is still raised.
            _eqLengthCheckItems2.Clear()
            '室外機が存在しない場合は、以降の計算を行わない
            If _outdoorUnits.Count = 0 Then Exit Sub
            ' Without a model there are no limits to check: only the lists are refreshed.
            If _outdoorUnits.Typical.Master Is Nothing Then GoTo lblLast

            '配管全長を取得
            For Each tubeObj As Tube In _tubes
                tubeTotalLength += tubeObj.Length
            Next

            ' Equipment-1600 systems go to the Else branch, which measures two kits separately.
            ' Everything up to that Else builds and evaluates one check list.
            If Not IsUXEquipment1600 Then
                ' True only for the two UX4 設備用 groups. It makes the list add 各室外機から第一分岐最大 (with
                ' more than one outdoor unit) instead of 第一分岐から最長最短 and the branch-to-indoor item.
                Dim flgDegree As Boolean = False

                ' Set only when the set unit's division is PAC, multi and has SetFlg. It adds
                ' 各室外機から第一分岐最大 on the non-flgDegree path when two or more outdoor units exist.
                Dim multiTypicalDegreeFlg As Boolean = False

                'UX4設備用の場合にtrueにする
                If OutdoorUnitDivision IsNot Nothing Then
                    Select Case OutdoorUnitDivision.GroupKey
                        Case OutdoorUnitGroupKeys.PAC_UX4_設備用, _
                                OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル
                            flgDegree = True
                    End Select
                End If

                'マルチ同時化台数　2台以上の設定でtrueにする
                If Me.SetOutdoorUnit IsNot Nothing AndAlso _
                                Me.SetOutdoorUnit.Division.Type = EnergyTypes.PAC AndAlso Me.SetOutdoorUnit.Division.IsMulti AndAlso Me.SetOutdoorUnit.Division.SetFlg Then
                    multiTypicalDegreeFlg = True
                End If

                ' True for the GHP large-capacity groups below. It keeps them out of the general
                ' list at the ElseIf, so they only get the short list built inside the Select.
                Dim limitOverOption As Boolean = False

                ' This Select compares Me.GroupKey, while the UX4 test above and the general lists
                ' below compare OutdoorUnitDivision.GroupKey.
                If Me.OutdoorUnitDivision.Type = EnergyTypes.GHP Then

                    Select Case GroupKey

                        Case OutdoorUnitGroupKeys.GHP_T1大容量, _
                                OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量, _
                                OutdoorUnitGroupKeys.GHP_T2大容量, _
                                OutdoorUnitGroupKeys.GHP_U1大容量, _
                                OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量
                            ' メイン配管長 is added only with exactly four outdoor units. The loop
                            ' measures it under the same four-unit condition, from the first
                            ' indoor unit's incoming tubes.
                            If Me.OutdoorUnits.Count = 4 Then

                                _lengthCheckItems.Add(TubingLengthCheckItemKeys.メイン配管長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.メイン配管長))

                            End If
                            _lengthCheckItems.Add(TubingLengthCheckItemKeys.最大配管長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大配管長))

                            _lengthCheckItems.Add(TubingLengthCheckItemKeys.室外室内高低差, New TubingLengthCheckItem(TubingLengthCheckItemKeys.室外室内高低差))
                            limitOverOption = True
                        ' The リニューアル variants of these groups never get メイン配管長, only the maximum
                        ' length and the outdoor-indoor elevation items.
                        Case OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル, _
                                OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量ダクト_リニューアル, _
                                OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル, _
                                OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル, _
                                OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル
                            _lengthCheckItems.Add(TubingLengthCheckItemKeys.最大配管長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大配管長))

                            _lengthCheckItems.Add(TubingLengthCheckItemKeys.室外室内高低差, New TubingLengthCheckItem(TubingLengthCheckItemKeys.室外室内高低差))

                            limitOverOption = True
                    End Select

                End If

                ' The M1 duct, W-multi and multi renewal groups get their own short list instead
                ' of the general one. Only GHP_M1_Wマルチ60馬力 adds メイン配管長, which the loop measures as
                ' the longest incoming tube of the first indoor unit.
                If Me.OutdoorUnitDivision.Type = EnergyTypes.GHP AndAlso _
                                            ((Me.GroupKey = OutdoorUnitGroupKeys.GHP_M1ダクト32_40馬力) Or _
                                                    (Me.GroupKey = OutdoorUnitGroupKeys.GHP_M1_Wマルチ60馬力) Or _
                                                    (Me.GroupKey = OutdoorUnitGroupKeys.GHP_マルチ_リニューアル32HP) Or _
                                                    (Me.GroupKey = OutdoorUnitGroupKeys.GHP_Wマルチ_リニューアル60HP)) Then

                    If Me.GroupKey = OutdoorUnitGroupKeys.GHP_M1_Wマルチ60馬力 Then

                        _lengthCheckItems.Add(TubingLengthCheckItemKeys.メイン配管長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.メイン配管長))

                    End If
                    _lengthCheckItems.Add(TubingLengthCheckItemKeys.最大配管長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大配管長))

                    _lengthCheckItems.Add(TubingLengthCheckItemKeys.室外室内高低差, New TubingLengthCheckItem(TubingLengthCheckItemKeys.室外室内高低差))

                ElseIf Not limitOverOption Then
                    'メイン配管長
                    '新たな機種追加時に、チェックOFF設定漏れを無くす為に判定条件を変更
                    'ただし、以下の機種はメイン配管長のチェックをスルーする
                    'E形グリーンマルチ、UX4、UX4設備用、UXK、UL4、S3エクセルプラス、UX5、UXPR5、ULR5
                    'その他、機種区分でメイン配管長チェックのキャンセルが設定されている機種もスルーする

                    If Me.MaxOutdoorUnits > 1 Then
                        Select Case OutdoorUnitDivision.GroupKey
                            Case OutdoorUnitGroupKeys.PAC_E形グリーンマルチ, _
                                    OutdoorUnitGroupKeys.PAC_UX4_2WAY, _
                                        OutdoorUnitGroupKeys.PAC_UX4_設備用, _
                                        OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, _
                                        OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ, _
                                        OutdoorUnitGroupKeys.GHP_S3_エクセルプラス, _
                                        OutdoorUnitGroupKeys.PAC_UX5_2WAY, _
                                        OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, _
                                        OutdoorUnitGroupKeys.PAC_ULR5_2WAY

                                'スルーする機種

                            Case Else
                                '20120718追加：スルーだけは個別IF分岐
                                If OutdoorUnitDivision.MainTubeLengthCheckCancelFlg = False Then
                                    _lengthCheckItems.Add(TubingLengthCheckItemKeys.メイン配管長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.メイン配管長))
                                End If
                        End Select
                    End If

                    '最大配管長
                    _lengthCheckItems.Add(TubingLengthCheckItemKeys.最大配管長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大配管長))

                    '最大配管相当長
                    _lengthCheckItems.Add(TubingLengthCheckItemKeys.最大配管相当長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大配管相当長))

                    '各室外機から第一分岐最大
                    '追加
                    If flgDegree Then

                        ' Needs more than one outdoor unit. For flgDegree groups neither
                        ' 第一分岐から最長最短 nor any branch-to-indoor item is added.
                        If _outdoorUnits.Count > 1 Then

                            _lengthCheckItems.Add(TubingLengthCheckItemKeys.各室外機から第一分岐最大, New TubingLengthCheckItem(TubingLengthCheckItemKeys.各室外機から第一分岐最大))
                        End If
                    Else
                        ' On this path 第一分岐から最長最短 and one branch-to-indoor item are always added.
                        ' 各室外機から第一分岐最大 is added only for a multi set with more than one outdoor
                        ' unit.
                        If multiTypicalDegreeFlg AndAlso _outdoorUnits.Count > 1 Then

                            _lengthCheckItems.Add(TubingLengthCheckItemKeys.各室外機から第一分岐最大, New TubingLengthCheckItem(TubingLengthCheckItemKeys.各室外機から第一分岐最大))
                        End If

                        '第一分岐から最長最短
                        _lengthCheckItems.Add(TubingLengthCheckItemKeys.第一分岐から最長最短, New TubingLengthCheckItem(TubingLengthCheckItemKeys.第一分岐から最長最短))

                        ' Only an E形エスパシオ division with exactly four indoor units gets
                        ' 第一分岐から室内機最大, which is measured from the main tube. Every other case gets
                        ' 分岐から室内機.
                        If Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_E形エスパシオ AndAlso Me.IndoorUnits.Count = 4 Then
                            '第一分岐から室内機最大
                            _lengthCheckItems.Add(TubingLengthCheckItemKeys.第一分岐から室内機最大, New TubingLengthCheckItem(TubingLengthCheckItemKeys.第一分岐から室内機最大))

                        Else
                            '分岐から室内機最大
                            _lengthCheckItems.Add(TubingLengthCheckItemKeys.分岐から室内機, New TubingLengthCheckItem(TubingLengthCheckItemKeys.分岐から室内機))

                        End If

                    End If

                    ' The division's MaxOutdoorPipingLongestShortest is tried first, then the set
                    ' division's. The loop picks the limit in the same order, so the item is only
                    ' added when one of them gives a positive limit.
                    If Me.OutdoorUnitDivision.MaxOutdoorPipingLongestShortest > 0 Then
                        '室外接続配管最長最短
                        _lengthCheckItems.Add(TubingLengthCheckItemKeys.室外接続配管最長最短, New TubingLengthCheckItem(TubingLengthCheckItemKeys.室外接続配管最長最短))

                    ElseIf Me.SetOutdoorUnit IsNot Nothing AndAlso SetOutdoorUnit.Division.MaxOutdoorPipingLongestShortest > 0 Then
                        _lengthCheckItems.Add(TubingLengthCheckItemKeys.室外接続配管最長最短, New TubingLengthCheckItem(TubingLengthCheckItemKeys.室外接続配管最長最短))

                    End If

                    '室外室内高低差
                    _lengthCheckItems.Add(TubingLengthCheckItemKeys.室外室内高低差, New TubingLengthCheckItem(TubingLengthCheckItemKeys.室外室内高低差))

                    '室内間高低差
                    If Me.MaxIndoorUnits > 1 Then
                        '室内機が2台以上接続可能の場合
                        _lengthCheckItems.Add(TubingLengthCheckItemKeys.室内間高低差, New TubingLengthCheckItem(TubingLengthCheckItemKeys.室内間高低差))

                    End If

                    ' An Espacio division with AllowTriple and exactly four indoor units adds
                    ' 第二分岐から室内機, except for the two listed ice-storage groups. Its limit later
                    ' comes only from the master's MaxUpper2ndBranchToIndoorUnit.
                    If Me.OutdoorUnitDivision.GlobalCategory = Talvato.SpgGlobalModule.GlobalCategoryKeys.PAC_Espacio AndAlso _
                           (Me.OutdoorUnitDivision.AllowTriple And _indoorUnits.Count = 4) Then
                        'Eスパシオ
                        Select Case Me.OutdoorUnitDivision.GroupKey
                            Case OutdoorUnitGroupKeys.PAC_BSBN形氷蓄熱エコアイス, _
                                    OutdoorUnitGroupKeys.PAC_BN形エコアイス
                                '氷蓄熱系の場合は追加しない

                            Case Else
                                _lengthCheckItems.Add(TubingLengthCheckItemKeys.第二分岐から室内機, New TubingLengthCheckItem(TubingLengthCheckItemKeys.第二分岐から室内機))

                        End Select
                    End If

                    If Me.OutdoorUnitDivision.Type <> EnergyTypes.GHP Then
                        '機種区分.区分がGHPでない場合
                        _lengthCheckItems.Add(TubingLengthCheckItemKeys.総和長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.総和長))
                    End If

                    '限界濃度
                    If OutdoorUnitDivision IsNot Nothing AndAlso OutdoorUnitDivision.LimitDensityDisableFlag Then

                    Else
                        ' Both density items are added together and compared later against fixed
                        ' LimitValues. Both are skipped when the division sets
                        ' LimitDensityDisableFlag.
                        _lengthCheckItems.Add(TubingLengthCheckItemKeys.限界濃度, New TubingLengthCheckItem(TubingLengthCheckItemKeys.限界濃度))
                        _lengthCheckItems.Add(TubingLengthCheckItemKeys.限界濃度_最下階, New TubingLengthCheckItem(TubingLengthCheckItemKeys.限界濃度_最下階))
                    End If

                    '最大冷媒量
                    Select Case OutdoorUnitDivision.GroupKey
                        ' 最大冷媒量 is only added for the listed PAC groups and the two GHP EP hybrid
                        ' groups. Dictionary.Add throws on a duplicate key, so every key on each
                        ' path is added at most once.
                        Case OutdoorUnitGroupKeys.PAC_6Series_EcoMulti_2way, _
                            OutdoorUnitGroupKeys.PAC_E形グリーンマルチ, _
                            OutdoorUnitGroupKeys.PAC_miniECO, _
                            OutdoorUnitGroupKeys.PAC_6Series_EcoMulti_3way, _
                            OutdoorUnitGroupKeys.PAC_UX4_2WAY, _
                            OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, _
                            OutdoorUnitGroupKeys.PAC_Split_8HP, _
                            OutdoorUnitGroupKeys.PAC_7Series_EcoMulti_2Way, _
                            OutdoorUnitGroupKeys.PAC_mini_8_10HP, _
                            OutdoorUnitGroupKeys.PAC_UX4_設備用, _
                            OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル, _
                            OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, _
                            OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, _
                            OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ, _
                            OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル, _
                            OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, _
                            OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル, _
                            OutdoorUnitGroupKeys.PAC_UX5_2WAY, _
                            OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, _
                            OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, _
                            OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, _
                            OutdoorUnitGroupKeys.PAC_ULR5_2WAY, _
                            OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                            ' This type check sits inside the PAC group list, so a division of
                            ' type GHP never gets 最大冷媒量 through this case.
                            If OutdoorUnitDivision.Type <> EnergyTypes.GHP Then

                                _lengthCheckItems.Add(TubingLengthCheckItemKeys.最大冷媒量, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大冷媒量))
                            End If


                        ' The GHP EP hybrid groups add the item without any type check.
                        Case OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル
                            '最大冷媒量
                            _lengthCheckItems.Add(TubingLengthCheckItemKeys.最大冷媒量, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大冷媒量))

                    End Select
                End If

                ' The loop reads each item by key and only changes its fields, never adding or
                ' removing keys, so updating items while enumerating _lengthCheckItems does not
                ' break the enumeration. Items that depend on others (br0, and the first-branch
                ' value read by 室内間高低差) only see results of items already visited.
                Dim checkItem As TubingLengthCheckItem
                For Each item As KeyValuePair(Of TubingLengthCheckItemKeys, TubingLengthCheckItem) In _lengthCheckItems
                    checkItem = _lengthCheckItems(item.Key)

                    ' Each case sets Value (the measured figure) and MaxValue (the limit).
                    ' MaxValue2, a second limit, is set only in a few cases. An item whose
                    ' MaxValue and MaxValue2 both stay 0 is dropped at the end unless it is
                    ' 室内間高低差.
                    Select Case checkItem.ItemType

                        Case TubingLengthCheckItemKeys.メイン配管長
                            ' For GHP_M1_Wマルチ60馬力 the main length is the longest Tube among the
                            ' first indoor unit's InItems, with non-Tube items ignored. With no
                            ' indoor units Value is not assigned here, but the limit below still
                            ' is.
                            If Me.GroupKey = OutdoorUnitGroupKeys.GHP_M1_Wマルチ60馬力 Then
                                '追加:2012.07.23 ▼

                                If _indoorUnits.Count > 0 Then

                                    Dim indoor As IndoorUnit = _indoorUnits.ItemAt(0)
                                    'メイン管

                                    Dim tubeLENmain As Double = 0

                                    ' Example: InItems holding tubes of 12 and 18 and one non-tube
                                    ' object give tubeLENmain = 18.
                                    For i As Integer = 0 To indoor.InItems.Count - 1

                                        If TypeOf indoor.InItems(i) Is Tube Then
                                            Dim tItemMain As Tube

                                            tItemMain = DirectCast(indoor.InItems(i), Tube)

                                            If tItemMain.Length > tubeLENmain Then

                                                tubeLENmain = tItemMain.Length

                                            End If

                                        End If

                                    Next

                                    checkItem.Value = tubeLENmain

                                End If

                            ElseIf (Me.GroupKey = OutdoorUnitGroupKeys.GHP_T1大容量 OrElse _
                                        Me.GroupKey = OutdoorUnitGroupKeys.GHP_T2大容量 OrElse _
                                        Me.GroupKey = OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_大容量 OrElse _
                                        Me.GroupKey = OutdoorUnitGroupKeys.GHP_U1大容量 OrElse _
                                        Me.GroupKey = OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量) AndAlso _
                                        Me.OutdoorUnits.Count = 4 Then

                                ' Large-capacity groups with four outdoor units use the same
                                ' longest-incoming-tube rule on the first indoor unit.
                                If _indoorUnits.Count > 0 Then

                                    Dim indoor As IndoorUnit = DirectCast(_indoorUnits.ItemAt(0), IndoorUnit)
                                    'メイン管

                                    Dim tubeLENmain As Double = 0

                                    For j As Integer = 0 To indoor.InItems.Count - 1

                                        If TypeOf indoor.InItems(j) Is Tube Then
                                            Dim tItemMain As Tube

                                            tItemMain = DirectCast(indoor.InItems(j), Tube)

                                            If tItemMain.Length > tubeLENmain Then

                                                tubeLENmain = tItemMain.Length

                                            End If

                                        End If

                                    Next

                                    '追加:2012.07.23▲

                                    checkItem.Value = tubeLENmain

                                End If

                            Else


                                ' Every other group measures from _mainTube. Without a main tube,
                                ' Value is not assigned, but MaxValue is still set after this If.
                                If _mainTube IsNot Nothing Then

                                    Dim dWTotalLength As Double = 0
                                    Dim mainTubeItem As Tube = _mainTube

                                    dWTotalLength = mainTubeItem.Length

                                    '20120518追加: チェックが動作していないため修正
                                    'レデューサーを挟んだ配管を認識していない為、長さを加算する
                                    If mainTubeItem.OutItems.Count > 0 AndAlso GetObjectType(mainTubeItem.OutItems(0)) = ObjectTypeKeys.レデューサー Then
                                        Dim reducerItem As Reducer = CType(mainTubeItem.OutItems(0), Reducer)

                                        If reducerItem.OutItems.Count > 0 AndAlso GetObjectType(reducerItem.OutItems(0)) = ObjectTypeKeys.配管 Then
                                            'レデューサーの次がメイン管と仮定
                                            dWTotalLength += CType(reducerItem.OutItems(0), Tube).Length

                                            mainTubeItem = CType(reducerItem.OutItems(0), Tube)
                                        End If

                                    End If

                                    '追加: 2012.09.12: 区間Eの場合(分岐が続けて2つ繋がって並んでいる為のチェック)
                                    '区間E
                                    '分岐の先に接続されている、メイン管と同じサイズの配管の長さの最長を取得し、現在、計算中の値と加算する
                                    If mainTubeItem.OutItems.Count > 0 AndAlso GetObjectType(mainTubeItem.OutItems(0)) = ObjectTypeKeys.分岐菅 Then

                                        Dim brItem As Branch
                                        Dim brItemLength As Double

                                        brItem = CType(mainTubeItem.OutItems(0), Branch)
                                        brItemLength = 0


                                        ' For each indoor unit, tubes from GetTopConnectedTubes
                                        ' between that unit and the branch are summed when they
                                        ' match the main tube's size. The largest per-unit sum is
                                        ' kept. Example: main 30, tube after reducer 5, matching
                                        ' tubes of 8 and 4 toward unit A and 6 toward unit B give
                                        ' 30 + 5 + max(12, 6) = 47.
                                        For Each itemIndoor As IndoorUnit In _indoorUnits

                                            Dim itemTubeLength As Double = 0

                                            brItem = CType(mainTubeItem.OutItems(0), Branch)

                                            For Each connectedTube As Tube In GetTopConnectedTubes(itemIndoor, brItem)

                                                Dim sameSize As Boolean = False

                                                ' In リニューアル mode sizes are compared through the
                                                ' renewal pipe strings parsed as Decimal. Gas and
                                                ' liquid must parse on both tubes. If discharge also
                                                ' parses on both, all three must be equal; otherwise
                                                ' gas and liquid equality is enough. Any gas or
                                                ' liquid parse failure leaves sameSize False.
                                                If OperationMode = OperationModeKeys.リニューアル Then
                                                    Dim mainDischarge As Decimal
                                                    Dim mainGaz As Decimal
                                                    Dim mainLiquid As Decimal
                                                    Dim connectedDischarge As Decimal
                                                    Dim connectedGaz As Decimal
                                                    Dim connectedLiquid As Decimal

                                                    If Decimal.TryParse(mainTubeItem.RenewalGazPipe, mainGaz) AndAlso _
                                                            Decimal.TryParse(mainTubeItem.RenewalLiquidPipe, mainLiquid) AndAlso _
                                                            Decimal.TryParse(connectedTube.RenewalGazPipe, connectedGaz) AndAlso _
                                                            Decimal.TryParse(connectedTube.RenewalLiquidPipe, connectedLiquid) Then

                                                        If Decimal.TryParse(mainTubeItem.RenewalDischargePipe, mainDischarge) AndAlso _
                                                                Decimal.TryParse(connectedTube.RenewalDischargePipe, connectedDischarge) Then
                                                            If mainGaz = connectedGaz AndAlso mainLiquid = connectedLiquid AndAlso mainDischarge = connectedDischarge Then
                                                                sameSize = True
                                                            End If
                                                        ElseIf mainGaz = connectedGaz AndAlso mainLiquid = connectedLiquid Then
                                                            sameSize = True
                                                        End If
                                                    End If

                                                ElseIf connectedTube.Master IsNot Nothing AndAlso connectedTube.Master.Equals(mainTubeItem.Master) Then
                                                    sameSize = True
                                                End If

                                                ' A matching tube with no OutItems is not counted.
                                                If sameSize AndAlso connectedTube.OutItems.Count > 0 Then
                                                    Select Case GetObjectType(connectedTube.OutItems(0))
                                                        Case ObjectTypeKeys.室内機, ObjectTypeKeys.電磁弁
                                                            ' Continue For moves to the next connected tube, so
                                                            ' only a tube that ends at an indoor unit or
                                                            ' solenoid valve is skipped. The rest of that unit's
                                                            ' path is still summed.
                                                            Continue For
                                                    End Select

                                                    itemTubeLength += connectedTube.Length
                                                End If

                                            Next

                                            ' Math.Max keeps one unit's path, not the total over
                                            ' all units.
                                            brItemLength = Math.Max(brItemLength, itemTubeLength)

                                        Next

                                        ' With no indoor units brItemLength stays 0, and only the
                                        ' main tube and any reducer continuation count.
                                        dWTotalLength += brItemLength

                                    End If


                                    checkItem.Value = dWTotalLength
                                End If
                            End If

                            ' The limit is the division's MaxMainTubeLength when positive.
                            ' Otherwise it is the fixed Ｗマルチメイン配管長の最大 limit value converted with
                            ' CDbl.
                            If OutdoorUnitDivision.MaxMainTubeLength > 0 Then
                                checkItem.MaxValue = OutdoorUnitDivision.MaxMainTubeLength
                            Else


                                checkItem.MaxValue = CDbl(FixedDatas.LimitValues(LimitValueKeys.Ｗマルチメイン配管長の最大))
                            End If

                        ' Both items take the longest GetTopConnectedTubeLength over all indoor
                        ' units, with no start object. They differ only in the coefficient and in
                        ' the master limit.
                        Case TubingLengthCheckItemKeys.最大配管長, TubingLengthCheckItemKeys.最大配管相当長

                            Dim brMax As Double = 0

                            For Each indoor As IndoorUnit In _indoorUnits

                                Dim brInd As Double = Me.GetTopConnectedTubeLength(indoor, Nothing, False, Nothing)

                                If brInd > brMax Then

                                    brMax = brInd

                                End If

                            Next

                            checkItem.Value = brMax

                            If checkItem.ItemType = TubingLengthCheckItemKeys.最大配管相当長 Then

                                '計測係数に設定する値(管1本の計測しているため本数を取得する)
                                Dim measureCoefficient As Double = _measureCoefficient
                                ' A zero _measureCoefficient is treated as 1 so the equivalent
                                ' length never collapses to 0. Example: a longest run of 40 with
                                ' coefficient 2 gives 80; with coefficient 0 it stays 40.
                                If measureCoefficient = 0 Then
                                    measureCoefficient = 1
                                End If

                                checkItem.Value *= measureCoefficient

                                checkItem.MaxValue = Me.OutdoorUnits.Typical.Master.MaxEquivLength
                            Else
                                checkItem.MaxValue = Me.OutdoorUnits.Typical.Master.MaxTubeLength
                            End If

                            ' When the master has a positive MaxTubeLength2 and any tube in the
                            ' system is SizeUpped, that limit replaces the one just set, for both
                            ' the length item and the equivalent-length item.
                            If Me.OutdoorUnits.Typical.Master.MaxTubeLength2 > 0 Then

                                For Each sizeTube As Tube In _tubes
                                    If sizeTube.SizeUpped Then
                                        checkItem.MaxValue = Me.OutdoorUnits.Typical.Master.MaxTubeLength2
                                        Exit For
                                    End If
                                Next
                            End If
                        ' Each indoor unit's length is measured from _mainTube, and longest minus
                        ' shortest is stored. Example: runs of 25, 40 and 32 give 15. With one
                        ' indoor unit the spread is 0.
                        Case TubingLengthCheckItemKeys.第一分岐から最長最短

                            '分岐管が存在しない場合計算しない(F10対応)　何もしない,elseを記述するよりメンテナンスしやすくなる
                            If _mainTube IsNot Nothing AndAlso _mainTube.OutItems.Count > 0 Then
                                Dim longest As Double = 0
                                Dim shortest As Double = Double.MaxValue
                                Dim dw1stTubes As Object = _mainTube.OutItems(0)

                                For Each indoor As IndoorUnit In _indoorUnits
                                    Dim br As Double = Me.GetTopConnectedTubeLength(indoor, _mainTube, False, Nothing)
                                    If br > longest Then
                                        longest = br
                                    End If
                                    If br < shortest Then
                                        shortest = br
                                    End If
                                Next
                                checkItem.Value = longest - shortest
                            End If
                            ' MaxValue and br0 are set even when no branch was measured; br0 then
                            ' takes whatever Value the item already holds.
                            checkItem.MaxValue = OutdoorUnitDivision.MaxFirstBranchLongestShortest
                            br0 = checkItem.Value

                        Case TubingLengthCheckItemKeys.第一分岐から室内機最大
                            '分岐管が存在しない場合計算しない(F10対応)　何もしない,elseを記述するよりメンテナンスしやすくなる
                            If _mainTube IsNot Nothing AndAlso _mainTube.OutItems.Count > 0 Then
                                ' Same measurement from _mainTube, but only the longest run
                                ' counts. The limit prefers the master's MaxBranchToIndoor and
                                ' falls back to the division's.
                                Dim longest As Double = 0
                                For Each indoor As IndoorUnit In _indoorUnits
                                    Dim br As Double = Me.GetTopConnectedTubeLength(indoor, _mainTube, False, Nothing)
                                    If br > longest Then
                                        longest = br
                                    End If
                                Next
                                checkItem.Value = longest
                            End If

                            If Me.OutdoorUnits.Typical.Master.MaxBranchToIndoor > 0 Then
                                checkItem.MaxValue = Me.OutdoorUnits.Typical.Master.MaxBranchToIndoor
                            Else
                                checkItem.MaxValue = OutdoorUnitDivision.MaxBranchToIndoor
                            End If


                        Case TubingLengthCheckItemKeys.分岐から室内機, TubingLengthCheckItemKeys.第二分岐から室内機
                            '===========================================================================
                            '各室内機の手前が分岐・トリプル・ヘッダー・集合電磁弁である配管の長さの最大を求める
                            '===========================================================================

                            Dim dWLength As Double = 0

                            For Each indoor As IndoorUnit In _indoorUnits
                                ' Only units whose first InItem is a Tube are considered. The
                                ' object type found at the inside end of that tube decides whether
                                ' the unit counts. Both keys share this measurement and differ
                                ' only in their limit.
                                If indoor.InItems.Count > 0 AndAlso TypeOf indoor.InItems(0) Is Tube Then
                                    Dim tubeItem As Tube = DirectCast(indoor.InItems(0), Tube)
                                    Dim topObj As Talvato.SpgGlobalModule.ObjectTypeKeys = GetTubeInsideConnectedObjectType(tubeItem)

                                    Dim dWCheck As Boolean = False

                                    '追加: 第二分岐から室内機を判定するように修正
                                    Select Case topObj
                                        Case Talvato.SpgGlobalModule.ObjectTypeKeys.分岐菅, _
                                                Talvato.SpgGlobalModule.ObjectTypeKeys.トリプル, _
                                                Talvato.SpgGlobalModule.ObjectTypeKeys.ヘッダー, _
                                                Talvato.SpgGlobalModule.ObjectTypeKeys.集合電磁弁
                                            dWCheck = True
                                    End Select

                                    If dWCheck Then
                                        '各室内機の手前が分岐(Brで追跡)
                                        Dim br As Double = GetTopConnectedTubeLength(tubeItem, topObj, False)
                                        If br > dWLength Then
                                            dWLength = br
                                        End If
                                    End If
                                End If
                            Next

                            checkItem.Value = dWLength

                            If checkItem.ItemType = TubingLengthCheckItemKeys.分岐から室内機 Then

                                If Me.OutdoorUnits.Typical.Master.MaxBranchToIndoor > 0 Then
                                    checkItem.MaxValue = Me.OutdoorUnits.Typical.Master.MaxBranchToIndoor
                                Else
                                    checkItem.MaxValue = OutdoorUnitDivision.MaxBranchToIndoor
                                End If

                            Else
                                ' 第二分岐から室内機 has no fallback, so if the master gives 0 the item is
                                ' dropped at the end.
                                checkItem.MaxValue = _
                                    Me.OutdoorUnits.Typical.Master.MaxUpper2ndBranchToIndoorUnit


                            End If



                        ' Picks the indoor unit with the largest absolute elevation, an elevation
                        ' of 0 counting as the system's _elevation. The signed value of that unit
                        ' is then stored, so the sign decides which master limit applies. Example:
                        ' units at -20 and +10 give Value -20. On a tie the first unit found is
                        ' kept.
                        Case TubingLengthCheckItemKeys.室外室内高低差

                            Dim maxElevation As Double = 0
                            Dim maxElevationIndoorUnit As IndoorUnit = Nothing

                            Dim indoorElevation As Double = 0

                            For Each indoor As IndoorUnit In _indoorUnits
                                indoorElevation = Math.Abs(indoor.Elevation)

                                If indoorElevation = 0 Then indoorElevation = Math.Abs(_elevation)

                                If indoorElevation > maxElevation Then

                                    maxElevation = indoorElevation

                                    maxElevationIndoorUnit = indoor

                                End If
                            Next

                            indoorElevation = 0

                            If maxElevationIndoorUnit IsNot Nothing Then
                                indoorElevation = maxElevationIndoorUnit.Elevation
                            End If

                            ' With no indoor units, or when the chosen unit's own elevation is 0,
                            ' the system _elevation is used.
                            If indoorElevation = 0 Then indoorElevation = _elevation

                            checkItem.Value = indoorElevation


                            ' A Value of 0 or more is checked against MaxElevation, and
                            ' PasswordManegement adds a second limit of 50. A negative Value uses
                            ' MinElevation as MaxValue and replaces the Mark text.
                            If checkItem.Value >= 0 Then
                                '0以上の場合マスタのMaxElevationを参照する

                                checkItem.MaxValue = _outdoorUnits.Typical.Master.MaxElevation

                                If Me.OutdoorUnitDivision.PasswordManegement Then
                                    checkItem.MaxValue2 = 50
                                End If

                            Else
                                checkItem.MaxValue = _outdoorUnits.Typical.Master.MinElevation

                                'エラーメッセージを変える → コンスタントテキスト
                                checkItem.Mark = _root.TextManager.GetText(TextResourceKeys.配管長チェック_室外室内最大高低差, 3)
                            End If
                        Case TubingLengthCheckItemKeys.室内間高低差
                            '判定方法に基づいた式を適用する。条件は「室内機ユニットが2台以上使用できる場合」
                            Dim lengthRuleApplied As Boolean = False
                            ' This 0 limit may survive, because 室内間高低差 is the one item never
                            ' removed for having no limit.
                            checkItem.MaxValue = 0

                            Select Case OutdoorUnitDivision.GroupKey
                                Case OutdoorUnitGroupKeys.PAC_E形グリーンマルチ, _
                                            OutdoorUnitGroupKeys.PAC_E形グリーンマルチ_リニューアル, _
                                            OutdoorUnitGroupKeys.PAC_UX4_2WAY, _
                                            OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, _
                                            OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, _
                                            OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ, _
                                            OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル, _
                                            OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, _
                                            OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル, _
                                            OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, _
                                            OutdoorUnitGroupKeys.PAC_UX5_2WAY, _
                                            OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, _
                                            OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, _
                                            OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, _
                                            OutdoorUnitGroupKeys.PAC_ULR5_2WAY, _
                                            OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                                    ' Applies only to the listed PAC groups with a total tube
                                    ' length over 500. The limit is 15 × (2 − total / 500),
                                    ' rounded to 2 decimals and floored at 0. Example: a total of
                                    ' 600 gives 15 × 0.8 = 12; a total of 1000 or more gives 0.
                                    If tubeTotalLength > 500 Then
                                        lengthRuleApplied = True

                                        checkItem.MaxValue = 15 * (2 - tubeTotalLength / 500)
                                        checkItem.MaxValue = Math.Round(checkItem.MaxValue, 2, MidpointRounding.AwayFromZero)

                                        If checkItem.MaxValue < 0 Then
                                            checkItem.MaxValue = 0
                                        End If

                                    End If

                            End Select

                            ' lengthRuleApplied stays False when the group is not in the list above, or the
                            ' total length is 500 or less. In that case the limit comes from the
                            ' master's MaxElevationMode. With any other mode, MaxValue stays at
                            ' the 0 set at 619.
                            If lengthRuleApplied = False Then

                                ' 直接 takes the master's MaxIndoorUnitsElevation. 計算 uses 35 − br0
                                ' / 2, clamped to the range 0 to 15. Examples: br0 = 30 gives 20,
                                ' capped to 15; br0 = 50 gives 10; br0 = 80 gives −5, raised to 0.
                                Select Case _outdoorUnits.Typical.Master.MaxElevationMode

                                    Case MaxElevationModeKeys.直接
                                        checkItem.MaxValue = _outdoorUnits.Typical.Master.MaxIndoorUnitsElevation
                                    Case MaxElevationModeKeys.計算
                                        checkItem.MaxValue = 35 - br0 / 2
                                        checkItem.MaxValue = Math.Round(checkItem.MaxValue, 2, MidpointRounding.AwayFromZero)

                                        If checkItem.MaxValue < 0 Then
                                            checkItem.MaxValue = 0
                                        ElseIf checkItem.MaxValue > 15 Then
                                            checkItem.MaxValue = 15

                                        End If
                                End Select

                            End If

                            ' The value is the largest absolute elevation difference between any
                            ' two different indoor units, with elevations of 0 replaced by
                            ' _elevation. Example: units at 3, 0 (with _elevation 5) and −4 give
                            ' 9. One or no indoor unit gives 0.
                            Dim maxIndoorElevationDiff As Double = 0

                            For Each indoor As IndoorUnit In _indoorUnits
                                Dim indoorElevation As Double = indoor.Elevation

                                If indoorElevation = 0 Then indoorElevation = _elevation

                                For Each indoor2 As IndoorUnit In _indoorUnits
                                    If indoor2 IsNot indoor Then

                                        Dim indoorElevation2 As Double = indoor2.Elevation

                                        If indoorElevation2 = 0 Then indoorElevation2 = _elevation

                                        ' Each pair is compared in both orders, which does not
                                        ' change the maximum.
                                        Dim br6 As Double = Math.Abs(indoorElevation - indoorElevation2)

                                        If br6 > maxIndoorElevationDiff Then

                                            maxIndoorElevationDiff = br6

                                        End If
                                    End If
                                Next
                            Next

                            checkItem.Value = maxIndoorElevationDiff

                            If OutdoorUnitDivision IsNot Nothing AndAlso OutdoorUnitDivision.PasswordManegement Then

                            ElseIf IsIndoorUnitVerticalInterval30m(OutdoorUnitDivision) = False Then


                                ' Exit Select leaves only the Select on checkItem.ItemType. The loop
                                ' goes on with the next item, and the first-branch-based limit
                                ' below is skipped. With PasswordManegement set, the empty branch
                                ' lets the code fall through to it.
                                Exit Select
                            End If

                            ' When no length rule applied and 第一分岐から最長最短 exists, this replaces the
                            ' limit chosen by MaxElevationMode. It uses that item's current Value
                            ' as br3.
                            If (lengthRuleApplied = False) AndAlso (_lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.第一分岐から最長最短)) Then

                                Dim br3 As Double = _lengthCheckItems(TubingLengthCheckItemKeys.第一分岐から最長最短).Value

                                Dim result As Double = 0

                                ' If the height difference is at most 15, the limit is 15.
                                ' Otherwise, br3 up to 30 gives 30, and larger br3 gives 52.5 −
                                ' 0.75 × br3 floored at 15. Examples: br3 = 40 gives 22.5; br3 =
                                ' 60 gives 7.5, raised to 15. Any limit above 15 also gets
                                ' MaxValue2 = 15.
                                If maxIndoorElevationDiff <= 15 Then

                                    result = 15

                                ElseIf br3 <= 30 Then
                                    result = 30
                                Else
                                    result = 52.5 - 0.75 * br3

                                    If result < 15 Then
                                        result = 15
                                    End If
                                End If

                                checkItem.MaxValue = Math.Round(result, 2, MidpointRounding.AwayFromZero)

                                If checkItem.MaxValue > 15 Then
                                    checkItem.MaxValue2 = 15
                                End If
                            End If


                        ' The limit is the constant 10. The value is the largest
                        ' GetOutdoorUnitFromFirstBranchMax over all outdoor units. This path only
                        ' adds the item when more than one outdoor unit exists, so the
                        ' Double.MinValue start is always replaced.
                        Case TubingLengthCheckItemKeys.各室外機から第一分岐最大
                            checkItem.MaxValue = 10
                            Dim br As Double = Double.MinValue

                            For Each ouItem As OutdoorUnit In _outdoorUnits
                                Dim br2 As Double = GetOutdoorUnitFromFirstBranchMax(ouItem, False, Nothing, Nothing)

                                If br2 > br Then
                                    br = br2
                                End If
                            Next

                            checkItem.Value = br

                        Case TubingLengthCheckItemKeys.総和長
                            ' Uses the total summed at the top. A positive MaxTotalTubeLength on
                            ' the set overrides the typical master's limit.
                            checkItem.Value = tubeTotalLength

                            '20120815追加：セットの場合、セットに設定された総長の制限値を使用する
                            If SetOutdoorUnit IsNot Nothing AndAlso SetOutdoorUnit.MaxTotalTubeLength > 0 Then

                                checkItem.MaxValue = SetOutdoorUnit.MaxTotalTubeLength
                            Else
                                'タイピカル.マスタの最大配管総長
                                checkItem.MaxValue = Me.OutdoorUnits.Typical.Master.MaxTotalTubeLength
                            End If

                        Case TubingLengthCheckItemKeys.限界濃度
                            checkItem.Value = CalcLimitDensity()
                            checkItem.MaxValue = ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.限界濃度_上限))
                        Case TubingLengthCheckItemKeys.限界濃度_最下階
                            checkItem.Value = CalcBottomLimitDensity()
                            checkItem.MaxValue = ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.限界濃度_上限2))
                        Case TubingLengthCheckItemKeys.最大冷媒量
                            ' The outdoor unit count is capped at 4 and used as the index count −
                            ' 1 into the MaxRefrigerantAmount arrays, so the index stays within 0
                            ' to 3. Example: 6 units read index 3. The method already returned
                            ' when the count is 0.
                            Dim br10 As Integer = _outdoorUnits.Count
                            If br10 < 0 Then
                                br10 = 1
                            ElseIf br10 > 4 Then
                                br10 = 4
                            End If

                            checkItem.MaxValue = 0

                            ' The limit is looked up in this order: the set's own amount, then its
                            ' division's. Without a set: the typical master's amount, then the
                            ' division's. The value comes from GetRefrigerantAmount with 0 as the
                            ' second argument, where the 1600 path passes its pass number.
                            If Me.SetOutdoorUnit IsNot Nothing Then

                                If Me.SetOutdoorUnit.MaxRefrigerantAmount(br10 - 1) > 0 Then

                                    checkItem.MaxValue = Me.SetOutdoorUnit.MaxRefrigerantAmount(br10 - 1)
                                Else
                                    checkItem.MaxValue = Me.SetOutdoorUnit.Division.MaxRefrigerantAmount(br10 - 1)
                                End If

                            Else
                                If Me.OutdoorUnits.Typical.Master.MaxRefrigerantAmount(br10 - 1) > 0 Then

                                    checkItem.MaxValue = Me.OutdoorUnits.Typical.Master.MaxRefrigerantAmount(br10 - 1)
                                Else
                                    checkItem.MaxValue = OutdoorUnitDivision.MaxRefrigerantAmount(br10 - 1)
                                End If
                            End If

                            checkItem.Value = GetRefrigerantAmount(False, 0)
                        Case TubingLengthCheckItemKeys.室外接続配管最長最短
                            '追加
                            Dim br9 As Double = Double.MinValue
                            Dim br10 As Double = Double.MaxValue


                            For Each ouItem As OutdoorUnit In _outdoorUnits
                                ' Each outdoor unit's length comes from
                                ' GetBottomConnectedTubeLength against _mainTube. The Value is
                                ' longest minus shortest. Example: 3, 7 and 5 give 4.
                                Dim br2 As Double = GetBottomConnectedTubeLength(ouItem, False, _mainTube)


                                If br2 > br9 Then
                                    br9 = br2
                                End If

                                If br2 < br10 Then
                                    br10 = br2
                                End If
                            Next

                            checkItem.Value = br9 - br10


                            ' The division's limit is used first and the set division's only when
                            ' the division gives 0, matching the order used when the item was
                            ' added.
                            checkItem.MaxValue = OutdoorUnitDivision.MaxOutdoorPipingLongestShortest

                            If checkItem.MaxValue = 0 AndAlso Me.SetOutdoorUnit IsNot Nothing AndAlso SetOutdoorUnit.Division.MaxOutdoorPipingLongestShortest > 0 Then
                                checkItem.MaxValue = SetOutdoorUnit.Division.MaxOutdoorPipingLongestShortest
                            End If


                    End Select
                Next


            Else
                'ハイパワー増設キットの場合
                'メインロジック

                Me.RefreshEq1600TubesAndBranches()

                '文字列は不要、ただし配管長チェックNO.は必要
                _lengthCheckItems.Add(TubingLengthCheckItemKeys.最大配管長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大配管長))
                ' Kit one's items go into _lengthCheckItems, so the cross-item adjustments after
                ' this branch, which use _lengthCheckItems directly, act only on kit one. Kit
                ' two's copy in _eqLengthCheckItems2 is not touched by them.
                _lengthCheckItems.Add(TubingLengthCheckItemKeys.最大配管相当長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大配管相当長))
                _lengthCheckItems.Add(TubingLengthCheckItemKeys.各室外機から第一分岐最大, New TubingLengthCheckItem(TubingLengthCheckItemKeys.各室外機から第一分岐最大))
                _lengthCheckItems.Add(TubingLengthCheckItemKeys.室外室内高低差, New TubingLengthCheckItem(TubingLengthCheckItemKeys.室外室内高低差))
                _lengthCheckItems.Add(TubingLengthCheckItemKeys.限界濃度, New TubingLengthCheckItem(TubingLengthCheckItemKeys.限界濃度))
                _lengthCheckItems.Add(TubingLengthCheckItemKeys.限界濃度_最下階, New TubingLengthCheckItem(TubingLengthCheckItemKeys.限界濃度_最下階))
                _lengthCheckItems.Add(TubingLengthCheckItemKeys.最大冷媒量, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大冷媒量))

                '文字列は不要、ただし配管長チェックNO.は必要
                _eqLengthCheckItems2.Add(TubingLengthCheckItemKeys.最大配管長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大配管長))
                _eqLengthCheckItems2.Add(TubingLengthCheckItemKeys.最大配管相当長, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大配管相当長))
                _eqLengthCheckItems2.Add(TubingLengthCheckItemKeys.各室外機から第一分岐最大, New TubingLengthCheckItem(TubingLengthCheckItemKeys.各室外機から第一分岐最大))
                _eqLengthCheckItems2.Add(TubingLengthCheckItemKeys.室外室内高低差, New TubingLengthCheckItem(TubingLengthCheckItemKeys.室外室内高低差))
                _eqLengthCheckItems2.Add(TubingLengthCheckItemKeys.限界濃度, New TubingLengthCheckItem(TubingLengthCheckItemKeys.限界濃度))
                _eqLengthCheckItems2.Add(TubingLengthCheckItemKeys.限界濃度_最下階, New TubingLengthCheckItem(TubingLengthCheckItemKeys.限界濃度_最下階))
                _eqLengthCheckItems2.Add(TubingLengthCheckItemKeys.最大冷媒量, New TubingLengthCheckItem(TubingLengthCheckItemKeys.最大冷媒量))

                ' Pass 1 uses _lengthCheckItems, _eq1600Tubes1 and _eq1600Ous1. Pass 2 uses
                ' _eqLengthCheckItems2, _eq1600Tubes2 and every outdoor unit not in _eq1600Ous1.
                ' These collections are read only after RefreshEq1600TubesAndBranches has run
                ' above.
                For flgEq1600Btn As Integer = 1 To 2
                    Dim dWLengthCheckItem As Dictionary(Of TubingLengthCheckItemKeys, TubingLengthCheckItem) = _lengthCheckItems
                    Dim dWTubes As Tubes = _eq1600Tubes1
                    Dim dWOus As New List(Of OutdoorUnit)

                    ' dWOus is a new list in each pass, so clearing it for pass 2 leaves
                    ' _eq1600Ous1 itself untouched.
                    dWOus.AddRange(_eq1600Ous1)

                    If flgEq1600Btn = 2 Then
                        dWLengthCheckItem = _eqLengthCheckItems2
                        dWTubes = _eq1600Tubes2

                        dWOus.Clear()

                        For Each dWOuItem As OutdoorUnit In Me.OutdoorUnits

                            If _eq1600Ous1.Contains(dWOuItem) = False Then
                                dWOus.Add(dWOuItem)
                            End If
                        Next
                    End If

                    ' Same enumerate-and-update pattern as the main loop. Only the kit's tubes,
                    ' outdoor units and item list differ; indoor units, elevation and density are
                    ' taken from the whole system.
                    For Each item As KeyValuePair(Of TubingLengthCheckItemKeys, TubingLengthCheckItem) In dWLengthCheckItem

                        Dim checkItem As TubingLengthCheckItem = dWLengthCheckItem(item.Key)

                        Select Case checkItem.ItemType

                            Case TubingLengthCheckItemKeys.最大配管長, TubingLengthCheckItemKeys.最大配管相当長

                                Dim br As Double = 0

                                For Each indoor As IndoorUnit In _indoorUnits

                                    For Each inTube As Tube In indoor.InItems

                                        ' Only incoming tubes that belong to this kit's Tubes,
                                        ' looked up by Key, are measured. The measurement starts
                                        ' from that tube rather than from the indoor unit.
                                        If dWTubes.Contains(inTube.Key) Then

                                            Dim brInd As Double = Me.GetTopConnectedTubeLength(inTube, Nothing, False, Nothing)

                                            If brInd > br Then
                                                br = brInd
                                            End If

                                        End If
                                    Next


                                Next

                                checkItem.Value = br

                                If checkItem.ItemType = TubingLengthCheckItemKeys.最大配管相当長 Then

                                    '計測係数に設定する値(管1本の計測しているため本数を取得する)
                                    Dim measureCoefficient As Double = _measureCoefficient
                                    If measureCoefficient = 0 Then
                                        measureCoefficient = 1
                                    End If


                                    checkItem.Value *= measureCoefficient

                                    checkItem.MaxValue = Me.OutdoorUnits.Typical.Master.MaxEquivLength
                                Else
                                    checkItem.MaxValue = Me.OutdoorUnits.Typical.Master.MaxTubeLength
                                End If

                                ' The SizeUpped override only looks at this kit's tubes, so one
                                ' kit can get MaxTubeLength2 while the other keeps the normal
                                ' limit.
                                If Me.OutdoorUnits.Typical.Master.MaxTubeLength2 > 0 Then

                                    For Each item2 As Tube In dWTubes
                                        If item2.SizeUpped Then
                                            checkItem.MaxValue = Me.OutdoorUnits.Typical.Master.MaxTubeLength2
                                            Exit For
                                        End If
                                    Next
                                End If


                            Case TubingLengthCheckItemKeys.各室外機から第一分岐最大

                                checkItem.MaxValue = 10
                                ' Starts at 0, unlike the main path, so a kit with no outdoor
                                ' units reports 0.
                                Dim br As Double = 0

                                For Each ouItem As OutdoorUnit In dWOus
                                    Dim br2 As Double = GetOutdoorUnitFromFirstBranchMax(ouItem, False, Nothing, Nothing)

                                    If br2 > br Then

                                        br = br2
                                    End If
                                Next

                                checkItem.Value = br


                            ' Same elevation rule as the main path over all indoor units, so both
                            ' kits get the same value and limits.
                            Case TubingLengthCheckItemKeys.室外室内高低差

                                Dim maxElevation As Double = 0
                                Dim maxElevationIndoorUnit As IndoorUnit = Nothing

                                Dim indoorElevation As Double = 0

                                For Each indoor As IndoorUnit In _indoorUnits
                                    indoorElevation = Math.Abs(indoor.Elevation)

                                    If indoorElevation = 0 Then indoorElevation = Math.Abs(_elevation)

                                    If indoorElevation > maxElevation Then

                                        maxElevation = indoorElevation

                                        maxElevationIndoorUnit = indoor

                                    End If
                                Next

                                indoorElevation = 0

                                If maxElevationIndoorUnit IsNot Nothing Then
                                    indoorElevation = maxElevationIndoorUnit.Elevation
                                End If

                                If indoorElevation = 0 Then indoorElevation = _elevation

                                checkItem.Value = indoorElevation


                                If checkItem.Value >= 0 Then
                                    '0以上の場合マスタのMaxElevationを参照する

                                    checkItem.MaxValue = _outdoorUnits.Typical.Master.MaxElevation

                                    If Me.OutdoorUnitDivision.PasswordManegement Then
                                        checkItem.MaxValue2 = 50
                                    End If

                                Else
                                    checkItem.MaxValue = _outdoorUnits.Typical.Master.MinElevation

                                    'エラーメッセージを変える → コンスタントテキスト
                                    checkItem.Mark = _root.TextManager.GetText(TextResourceKeys.配管長チェック_室外室内最大高低差, 3)
                                End If

                            Case TubingLengthCheckItemKeys.限界濃度
                                checkItem.Value = CalcLimitDensity()
                                checkItem.MaxValue = ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.限界濃度_上限))
                            Case TubingLengthCheckItemKeys.限界濃度_最下階
                                checkItem.Value = CalcBottomLimitDensity()
                                checkItem.MaxValue = ConvertValue.ToDouble(FixedDatas.LimitValues(LimitValueKeys.限界濃度_上限2))
                            Case TubingLengthCheckItemKeys.最大冷媒量
                                '最大冷媒量はキット単位とし、キットごとに冷媒量を計算する
                                checkItem.MaxValue = CDbl(Me.SetOutdoorUnit.Division.MaxRefrigerantAmount(3) / 2)

                                checkItem.Value = Me.GetRefrigerantAmount(False, flgEq1600Btn)
                        End Select
                    Next

                Next

            End If
            '2011/07/08 テクニカルガイドと異なる判定の対応範囲内のものに基づいた処理の追加


            If OutdoorUnitDivision IsNot Nothing AndAlso OutdoorUnitDivision.PasswordManegement Then


            ElseIf IsIndoorUnitVerticalInterval30m(OutdoorUnitDivision) = False Then

                ' The first-branch limit adjustment below is skipped unless the division has
                ' PasswordManegement or IsIndoorUnitVerticalInterval30m returns True.
                GoTo lblLast

            End If


            ' When both items exist, the 室内間高低差 Value replaces the 第一分岐から最長最短 limit. A difference
            ' of at most 15 gives 50, over 30 gives 30, and values in between give 70 − (4/3) ×
            ' difference, rounded to 2 decimals. Example: 21 gives 42. At 15 and 30 the formula
            ' meets 50 and 30.
            If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.第一分岐から最長最短) Then
                Dim checkItem As TubingLengthCheckItem = _lengthCheckItems(TubingLengthCheckItemKeys.第一分岐から最長最短)

                '室内機同士の高低差がある場合に処理を行う

                If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.室内間高低差) Then
                    Dim tubeVerticalIntervalNum As Double
                    ' This is the pairwise maximum computed in the loop, not the item's limit.
                    tubeVerticalIntervalNum = _lengthCheckItems(TubingLengthCheckItemKeys.室内間高低差).Value

                    Select Case tubeVerticalIntervalNum

                        Case Is <= 15

                            checkItem.MaxValue = 50

                        Case Is > 30
                            '30m超過の場合
                            checkItem.MaxValue = 30

                        Case Else
                            '15<高低差<=30の場合
                            '小数点2位まで
                            Dim lng As Double = 70 - (4 / 3) * tubeVerticalIntervalNum

                            checkItem.MaxValue = Math.Round(lng, 2, MidpointRounding.AwayFromZero)

                    End Select

                End If

            End If

' Reached directly when the master is missing or the vertical-interval rule is off. The steps
' below run on every path except the early return with no outdoor units.
lblLast:
            '2011/07/25
            '70m超過項目対象機種判定
            '第一分岐から最長最短と室内外高低差の値が制限値を超える場合に異常扱いにする。

            If IsOver70mTarget(CType(OutdoorUnitDivisionID, OutdoorUnitDivisionKeys)) Then
                If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.室外室内高低差) Then


                    '室外室内高低差が異常扱いである場合

                    If _lengthCheckItems(TubingLengthCheckItemKeys.室外室内高低差).IsError Then

                        _lengthCheckItems(TubingLengthCheckItemKeys.室外室内高低差).MaxValue = 70
                        '20120210 第2制限値として50を設定する
                        _lengthCheckItems(TubingLengthCheckItemKeys.室外室内高低差).MaxValue2 = 50

                        If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.第一分岐から最長最短) Then

                            _lengthCheckItems(TubingLengthCheckItemKeys.第一分岐から最長最短).MaxValue = 30

                        End If

                        If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.室内間高低差) Then

                            _lengthCheckItems(TubingLengthCheckItemKeys.室内間高低差).MaxValue = 8

                        End If

                    End If

                End If
            End If

            ' Keys are collected first and removed afterwards, because removing from a Dictionary
            ' while enumerating its Keys throws InvalidOperationException.
            Dim removeKeys As New List(Of TubingLengthCheckItemKeys)

            For Each item As TubingLengthCheckItemKeys In Me.LengthCheckItems.Keys

                ' An item whose MaxValue and MaxValue2 are both 0 is dropped. 室内間高低差 stays even
                ' then, for example after the 500-based rule floors its limit at 0.
                If Me.LengthCheckItems(item).MaxValue = 0 AndAlso Me.LengthCheckItems(item).MaxValue2 = 0 AndAlso item <> TubingLengthCheckItemKeys.室内間高低差 Then

                    removeKeys.Add(item)
                End If
            Next

            For Each item As TubingLengthCheckItemKeys In removeKeys

                Me.LengthCheckItems.Remove(item)

            Next

            ' Raised on every path except the early return when there are no outdoor units.
            RaiseEvent ResultChanged()
        End Sub
#End Region

    End Class

End Namespace
