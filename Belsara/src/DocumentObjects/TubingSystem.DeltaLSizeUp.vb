' Decides which tubes in one tubing system get a larger size under the ΔL40, main-pipe 50 m and
' coefficient-12 rules, then applies that choice. AutoSizeUp_DeltaL40 first clears earlier
' size-ups and merges reducer-split tube chains back into single tubes. It then walks the target
' branch's tubes, spending two length budgets (one for ΔL, one for the 50 m main run), and records
' in a tubeData per tube whether and where to split it. Reducer chains merged during planning are
' tracked in a Tube-to-downstream-tubes dictionary. In renewal mode the downstream pieces' renewal
' pipe values are saved by tube key, so they can be written back after setDevideReducer splits the
' tube again. A separate pass spends the 50 m budget per indoor unit, and a final pass turns each
' recorded plan into splits or size index changes.
Option Infer On

Imports Talvato

#Region " TubingSystem "

Namespace DocumentObjects

    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region " 内部変数 "

#End Region

#Region " 内部メソッドの定義 "

        ''' <summary>
        ''' isOver90 drops the main-50 budget and the main-only pass, and makes tubes sharing the
        ''' main tube's BaseMaster consume budget without being planned. The steps depend on their
        ''' order. Resets and merges of old splits run before planning. Reducers recorded during
        ''' planning are removed before the final pass, so setDevideReducer works on the merged tube
        ''' whose summed length was planned.
        ''' </summary>
        Public Sub AutoSizeUp_DeltaL40(ByVal isOver90 As Boolean, ByVal isMain50 As Boolean, ByVal isCoef12 As Boolean)
            ' With no outdoor unit division, no indoor unit or no main tube, the method returns
            ' without touching any tube.
            If OutdoorUnitDivision Is Nothing Then Exit Sub
            If IndoorUnits.Count = 0 Then Exit Sub
            If _mainTube Is Nothing Then Exit Sub
            ' With no rule active, the main tube's own earlier size-up is cleared here; other
            ' tubes are cleared in the reset loop below whatever the flags.
            If Not isOver90 AndAlso Not isMain50 AndAlso Not isCoef12 Then
                If _mainTube.SizeUpped Then
                    _mainTube.SizeUpIndex = 0
                    ResetTubeSizeupSpecialFlag(_mainTube)
                End If
            End If

            '主配管50m超・主配管冷媒量係数12kg/m超
            Dim Main50m_Length As Double = 0
            ' Under isOver90 the main-50 budget stays 0 and the main-only size-up is skipped.
            ' Otherwise the budget is 50 only when isMain50 is set, and it later caps both the
            ' branch plan and the per-indoor-unit pass.
            If Not isOver90 Then
                If isMain50 Then Main50m_Length = 50.0
                AutoSizeUpMainOnly_ByLength50orCoef12(isMain50, isCoef12, Main50m_Length)
            End If

            ' Plan per tube. Only tubes with a positive planned length are added. Each added tube
            ' is reset to SizeUpIndex 0 before its plan is applied, so an entry with no flag set
            ' ends up unsized.
            Dim tbData As Dictionary(Of Tube, tubeData) = New Dictionary(Of Tube, tubeData)     'ΔL40超、主配管50m超、配管サイズアップ適用となる配管とその配管に対するサイズアップ情報
            ' Without a first branch nothing is planned, but the main-only size-up above has
            ' already been applied.
            Dim mBranch As Branch = GetFirstBranch()
            If mBranch Is Nothing Then Exit Sub
            Dim upList As List(Of upData) = New List(Of upData)     '対象の分岐情報
            Dim upLists As List(Of upData) = New List(Of upData)    'ΔL40超対象の分岐情報
            ' Both lists are filled from the first branch: upLists drives the reset loop and
            ' upList the planning loop.
            GetDeltaLSizeUpList(mBranch, upList, upLists)
            ' Maps a tube to the one or two tubes beyond the reducers at its downstream end. It is
            ' used first for old splits, then, after Clear, for chains found during planning.
            Dim removeReducer As New Dictionary(Of Tube, List(Of Tube))

            'ΔL40超の延長レデューサーはサイズアップ対象か否かを事前に確認する為、対象分岐の先にある機器でΔL40超を満たしている機器を調べ、
            'その機器に上流でつながる配管リストを作っておく
            Dim ItubeList As List(Of Tube) = New List(Of Tube)
            ' Tubes on the upstream path of an indoor unit whose connect info reports Over30m are
            ' kept out of both the reset and the planning loop; a tube shared by several such
            ' units is stored once.
            For Each indoor As IndoorUnit In _indoorUnits
                Dim connectData As IndoorUnit.ConnectTubes = indoor.GetConnectInfo
                If connectData.Over30m Then
                    For Each tbs As Tube In connectData.TubeList
                        If Not ItubeList.Contains(tbs) Then ItubeList.Add(tbs)
                    Next
                End If
            Next

            ' サイズアップの対象とならない配管のサイズアップフラグ初期化
            For Each up As upData In upLists
                ' The main tube and tubes fed through a reducer are skipped; the latter are rear
                ' pieces of a split and are reached through the tube in front of them.
                For Each tb As Tube In up.tbList
                    If tb Is _mainTube Then Continue For
                    If GetTubeConnectObject(tb, InOutKeys.上流) = SpgGlobalModule.ObjectTypeKeys.レデューサー Then
                        Continue For
                    End If

                    ' A tube ending in a reducer is the front of a split, and its chain is
                    ' followed through at most two reducers: A→reducer→B→reducer→C stores A→[B,
                    ' C].
                    If GetTubeConnectObject(tb, InOutKeys.下流) = SpgGlobalModule.ObjectTypeKeys.レデューサー Then
                        removeReducer.Add(tb, New List(Of Tube))
                        Dim red As Reducer = tb.OutItems(0)
                        Dim tbLink As Tube = GetReducerConnectTube(red, InOutKeys.下流)
                        If tbLink IsNot Nothing Then
                            removeReducer(tb).Add(tbLink)

                            If GetTubeConnectObject(tbLink, InOutKeys.下流) = SpgGlobalModule.ObjectTypeKeys.レデューサー Then
                                Dim red2 As Reducer = tbLink.OutItems(0)
                                Dim tbLink2 As Tube = GetReducerConnectTube(red2, InOutKeys.下流)
                                If tbLink2 IsNot Nothing Then
                                    removeReducer(tb).Add(tbLink2)
                                End If
                            End If
                        End If

                    Else
                        ' Under isOver90, tubes sharing the main tube's BaseMaster keep their
                        ' size; any other tube not on an Over30m path is cleared.
                        If tb.BaseMaster IsNot Nothing Then
                            If tb.BaseMaster Is _mainTube.BaseMaster Then
                                If isOver90 = True Then
                                    Continue For
                                End If
                            End If
                        End If
                        If Not ItubeList.Contains(tb) Then
                            tb.SizeUpIndex = 0
                            ResetTubeSizeupSpecialFlag(tb)
                        End If
                    End If
                Next
            Next

            'ΔL40超と判断された場合、どれかしか適用されないので、主配管50超、主配管冷媒量係数12kg/m、どちらか一方をキャンセルする
            For Each kvp As KeyValuePair(Of Tube, List(Of Tube)) In removeReducer
                ' Three-piece chains are undone from the far reducer first. If isMain50 is on and
                ' the middle piece was sized by the main-50 rule, the tube is split again with
                ' front = Key + middle length and rear = last piece's length. For example, 10, 15
                ' and 8 give setDevideReducer(key, 25, 8, 主配管50超).
                If kvp.Value.Count = 2 Then
                    Dim isformerSizeUpByMain50 As Boolean = kvp.Value.Item(0).SizeUpedByMain50
                    Dim sumLength As Double = kvp.Key.Length + kvp.Value.Item(0).Length
                    Dim rearLength As Double = kvp.Value.Item(1).Length
                    Me.RemoveReducer(kvp.Value.Item(0), kvp.Value.Item(1))
                    Me.RemoveReducer(kvp.Key, kvp.Value.Item(0))
                    If isMain50 Then
                        If isformerSizeUpByMain50 Then
                            setDevideReducer(kvp.Key, sumLength, rearLength, SizeUpKinds.主配管50超)
                        End If
                    End If
                ElseIf kvp.Value.Count = 1 Then
                    ' A two-piece chain sized by the main-50 rule is kept while isMain50 is still
                    ' on; otherwise its reducer is removed.
                    If isMain50 AndAlso kvp.Key.SizeUpedByMain50 Then Continue For
                    Me.RemoveReducer(kvp.Key, kvp.Value.Item(0))
                End If
            Next
            ' Emptied so the planning loop can reuse the dictionary for the chains it merges.
            removeReducer.Clear()

            '分岐からみて優先的にΔL40超を適用する
            upList.Sort(AddressOf userList_Sort)
            ' upList is sorted by userList_Sort first. Each entry restarts both budgets, and a
            ' tube already in tbData keeps its first plan.
            For Each up As upData In upList                   '対象となる分岐は１本なので、一度しか通らない
                Dim sizeup_DeltaL As Double
                Dim sizeup_Main50 As Double
                Dim sizeup_onepiece As Double   'サイズアップによって増加するΔL長さ（＝分岐から複数の機器に接続されている時に、ΔL40を超えずに使用できる長さ）
                sizeup_onepiece = 0.0
                ' The ΔL budget comes from up.iuCapacity: 12 below 22.4, 20 from 22.4 to below
                ' 52.4, and 28 from 52.4 up; a capacity of 28.0 gives 20.
                Select Case up.iuCapacity
                    Case Is < 22.4      'Y06-12
                        sizeup_onepiece = 12.0
                    Case Is < 52.4      'Y14-22、Y06-24、Y06-48
                        sizeup_onepiece = 20.0
                    Case Else           'Y26-60、Y34-96
                        sizeup_onepiece = 28.0
                End Select
                sizeup_DeltaL = sizeup_onepiece
                sizeup_Main50 = Main50m_Length
                ' Both budgets are reduced by the lengths the branch info records as removed.
                ' Under isOver90 the main-50 budget starts at 0 and can go negative, which the
                ' checks below treat as spent.
                sizeup_DeltaL -= up.removedDelta40Length
                sizeup_Main50 -= up.removedMain50Length
                ' Reverses up.tbList in place, so tubes are visited in the opposite order to the
                ' one GetDeltaLSizeUpList stored, and the list keeps the new order afterwards.
                up.tbList.Reverse()

                For Each tb As Tube In up.tbList
                    ' The main tube, tubes fed through a reducer and Over30m-path tubes are
                    ' neither planned nor charged to the budgets.
                    Dim tbCheckFlag As Boolean = True
                    If tb Is _mainTube Then tbCheckFlag = False
                    If GetTubeConnectObject(tb, InOutKeys.上流) = SpgGlobalModule.ObjectTypeKeys.レデューサー Then
                        tbCheckFlag = False
                    End If
                    If ItubeList.Contains(tb) Then
                        tbCheckFlag = False
                    End If
                    If tbCheckFlag Then
                        Dim tdata As tubeData = New tubeData
                        ' Tubes sharing the main tube's BaseMaster can use both budgets; other
                        ' tubes use only the ΔL budget.
                        If tb.BaseMaster IsNot Nothing AndAlso tb.BaseMaster Is _mainTube.BaseMaster Then 'Masterがあればレデューサー挿入さほどの問題は起きないハズ
                            ' Under isOver90 such a tube only consumes both budgets and gets no
                            ' plan, because tdata.length stays 0.
                            If isOver90 Then
                                sizeup_DeltaL -= tb.Length
                                sizeup_Main50 -= tb.Length
                            Else
                                Dim nextReducer As Reducer
                                If GetTubeConnectObject(tb, InOutKeys.下流) = SpgGlobalModule.ObjectTypeKeys.レデューサー Then
                                    ' A chain already sized by ΔL and carrying a main-50 length is
                                    ' kept and charged to both budgets. A downstream piece marked
                                    ' Main50Swap is switched to a main-50 size-up, and its mark is
                                    ' cleared.
                                    If tb.SizeUpedByDeltaL AndAlso tb.SizeUpedByMain50Length > 0 Then
                                        sizeup_DeltaL -= tb.Length
                                        sizeup_Main50 -= tb.Length

                                        Dim redforSwap As Reducer = tb.OutItems(0)
                                        Dim delta40Tube As Tube = GetReducerConnectTube(redforSwap, InOutKeys.下流)
                                        If delta40Tube IsNot Nothing Then
                                            If delta40Tube.Main50Swap Then
                                                delta40Tube.ChangeSizeUpIndex(False)
                                                delta40Tube.SizeUpedByMain50 = True
                                                delta40Tube.Main50Swap = False
                                            End If
                                        End If
                                    Else
                                        ' Otherwise the whole chain is planned as one tube whose
                                        ' length sums up to three pieces. The chain is recorded so
                                        ' its reducers are removed before the plan is applied.
                                        tdata.length = tb.Length
                                        removeReducer.Add(tb, New List(Of Tube))

                                        nextReducer = tb.OutItems(0)
                                        Dim tbLink As Tube = GetReducerConnectTube(nextReducer, InOutKeys.下流)
                                        Dim nextReducer2 As Reducer = Nothing
                                        Dim tbLink2 As Tube = Nothing
                                        If tbLink IsNot Nothing Then
                                            tdata.length = tdata.length + tbLink.Length
                                            removeReducer(tb).Add(tbLink)

                                            If GetTubeConnectObject(tbLink, InOutKeys.下流) = SpgGlobalModule.ObjectTypeKeys.レデューサー Then
                                                nextReducer2 = tbLink.OutItems(0)
                                                tbLink2 = GetReducerConnectTube(nextReducer2, InOutKeys.下流)
                                            End If
                                        End If
                                        ' A two-piece chain whose rear is sized by the main-50
                                        ' rule is dropped from the plan and its length returns to
                                        ' 0. The front is charged to the ΔL budget and both pieces
                                        ' to the main-50 budget.
                                        If tbLink2 Is Nothing Then
                                            '冷媒切り替えtee以降の冷媒回収管に対して小さい管径でもかまわないと思うので
                                            'ΔL40超でのサイズアップ対象から除外するという理屈は、MINERVAにはなかったよう━Σ(ﾟДﾟ;)
                                            If tbLink IsNot Nothing AndAlso tbLink.SizeUpedByMain50 Then
                                                tdata.length = tdata.length - (tb.Length + tbLink.Length)
                                                removeReducer.Remove(tb)
                                                sizeup_DeltaL -= tb.Length
                                                sizeup_Main50 -= (tb.Length + tbLink.Length)
                                            End If
                                        Else
                                            tdata.length = tdata.length + tbLink2.Length
                                            removeReducer(tb).Add(tbLink2)
                                        End If
                                    End If
                                Else
                                    ' A tube with no downstream reducer that is already sized
                                    ' charges its length to the matching budget or budgets and is
                                    ' left alone; only an unsized tube is planned.
                                    If tb.SizeUpedByDeltaL Then
                                        sizeup_DeltaL -= tb.Length
                                    End If
                                    If tb.SizeUpedByMain50 Then
                                        sizeup_Main50 -= tb.Length
                                    End If
                                    If Not tb.SizeUpedByDeltaL AndAlso Not tb.SizeUpedByMain50 Then
                                        tdata.length = tb.Length
                                    End If
                                End If


                                ' A zero length means the tube was only charged to the budgets.
                                ' When both budgets are spent only the coefficient-12 flag is set,
                                ' and the final pass applies nothing for it beyond the reset.
                                If tdata.length <= 0 Then

                                ElseIf sizeup_DeltaL <= 0 AndAlso sizeup_Main50 <= 0 Then
                                    If isCoef12 Then
                                        tdata.isCoef12 = True
                                    End If
                                ElseIf sizeup_DeltaL >= sizeup_Main50 Then  'ΔL40に余裕がある場合はΔL40超でサイズアップ
                                    ' This branch is reached only with a positive ΔL budget. For
                                    ' example, ΔL 20, main-50 0 and length 25 give frontLength 20
                                    ' and rearLength_1 5. In both outcomes the main-50 budget is
                                    ' zeroed.
                                    tdata.isDeltaL = True
                                    If tdata.length <= sizeup_DeltaL Then
                                        sizeup_DeltaL -= tdata.length
                                        sizeup_Main50 = 0
                                    Else
                                        'ΔL40を超える長さをMaster単位で入れ替え、サイズアップ可能な間に連結レデューサーが入らないようにする
                                        tdata.frontLength = sizeup_DeltaL
                                        tdata.rearLength_1 = tdata.length - sizeup_DeltaL
                                        sizeup_DeltaL = 0
                                        sizeup_Main50 = 0
                                    End If
                                ElseIf sizeup_DeltaL < sizeup_Main50 Then   '50m超の方を優先
                                    ' Here the main-50 budget is positive and larger than the ΔL
                                    ' budget. With ΔL spent, the tube is planned for main-50 only
                                    ' and split at the remaining main-50 length if it is longer.
                                    If sizeup_DeltaL <= 0 Then    '単純にΔL40を超えている場合
                                        tdata.isMain50 = True
                                        If tdata.length <= sizeup_Main50 Then
                                            sizeup_Main50 -= tdata.length
                                        Else
                                            tdata.frontLength = sizeup_Main50
                                            tdata.rearLength_1 = tdata.length - sizeup_Main50
                                            sizeup_Main50 = 0
                                        End If
                                    ElseIf tdata.length <= sizeup_DeltaL Then   'ΔL40、50m超、双方超えていない場合、50m超の方優先のはず。
                                        tdata.isDeltaL = True
                                        sizeup_DeltaL -= tdata.length
                                        sizeup_Main50 -= tdata.length
                                    ElseIf tdata.length <= sizeup_Main50 Then   'ΔL40超、50m超を超えている
                                        tdata.isDeltaL = True
                                        If Not isCoef12 Then
                                            tdata.isMain50 = True
                                            tdata.frontLength = sizeup_DeltaL
                                            tdata.rearLength_1 = tdata.length - sizeup_DeltaL
                                        End If
                                        sizeup_DeltaL = 0
                                        sizeup_Main50 -= tdata.length
                                    Else                                        'ΔL40、50m超も超えている
                                        ' The tube is longer than both budgets. Without isCoef12
                                        ' it is cut in three: ΔL 12, main-50 40 and length 55 give
                                        ' 12, 28 and 15. With isCoef12 it is cut once at the
                                        ' main-50 length under the ΔL kind, giving 40 and 15.
                                        tdata.isDeltaL = True
                                        If isCoef12 Then
                                            'ΔL40がwarningになるよりも主配管50m超優先の方が妥当です、とのこと。
                                            tdata.frontLength = sizeup_Main50
                                            tdata.rearLength_1 = tdata.length - sizeup_Main50
                                        Else
                                            tdata.isMain50 = True
                                            tdata.frontLength = sizeup_DeltaL
                                            tdata.rearLength_1 = sizeup_Main50 - sizeup_DeltaL
                                            tdata.rearLength_2 = tdata.length - sizeup_Main50
                                        End If
                                        sizeup_DeltaL = 0
                                        sizeup_Main50 = 0
                                    End If
                                End If

                            End If
                        Else
                            ' For a tube with a different BaseMaster, a downstream chain is
                            ' followed one reducer deep and planned as one length; the main-50
                            ' budget is not used.
                            If GetTubeConnectObject(tb, InOutKeys.下流) = SpgGlobalModule.ObjectTypeKeys.レデューサー Then
                                tdata.length = tb.Length
                                removeReducer.Add(tb, New List(Of Tube))
                                Dim red As Reducer = tb.OutItems(0)
                                Dim tbLink As Tube = GetReducerConnectTube(red, InOutKeys.下流)
                                If tbLink IsNot Nothing Then
                                    tdata.length = tdata.length + tbLink.Length
                                    removeReducer(tb).Add(tbLink)
                                End If
                            ElseIf tb.SizeUpedByDeltaL Then
                                sizeup_DeltaL -= tb.Length
                            Else
                                tdata.length = tb.Length
                            End If

                            ' A longer tube is split at the remaining ΔL budget. With no ΔL budget
                            ' left the entry still goes into tbData with no flag, so the final
                            ' pass leaves it at SizeUpIndex 0.
                            If tdata.length > 0 AndAlso sizeup_DeltaL > 0 Then
                                If tdata.length <= sizeup_DeltaL Then
                                    tdata.isDeltaL = True
                                    sizeup_DeltaL -= tdata.length
                                Else
                                    tdata.isDeltaL = True
                                    tdata.frontLength = sizeup_DeltaL
                                    tdata.rearLength_1 = tdata.length - sizeup_DeltaL
                                    sizeup_DeltaL = 0
                                End If
                            End If
                        End If
                        ' Only a positive planned length is recorded, and an existing entry for
                        ' the tube is kept.
                        If tdata.length > 0 Then
                            If Not tbData.ContainsKey(tb) Then tbData.Add(tb, tdata)
                        End If
                    End If

                Next
            Next


            'リニューアル用
            Dim renewalPipe As New Dictionary(Of Integer, String())
            ' Chains recorded during planning are merged now, far reducer first. In renewal mode
            ' the downstream pieces' gas, discharge and liquid renewal pipes are saved under the
            ' front tube's Key: three values for one piece, six for two.
            For Each kvp As KeyValuePair(Of Tube, List(Of Tube)) In removeReducer
                If kvp.Value.Count = 2 Then
                    Me.RemoveReducer(kvp.Value.Item(0), kvp.Value.Item(1))
                    Me.RemoveReducer(kvp.Key, kvp.Value.Item(0))
                    If _operationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then
                        renewalPipe.Add(kvp.Key.Key, {kvp.Value.Item(0).RenewalGazPipe, kvp.Value.Item(0).RenewalDischargePipe, kvp.Value.Item(0).RenewalLiquidPipe, kvp.Value.Item(1).RenewalGazPipe,
                                                kvp.Value.Item(1).RenewalDischargePipe, kvp.Value.Item(1).RenewalLiquidPipe})
                    End If
                ElseIf kvp.Value.Count = 1 Then
                    Me.RemoveReducer(kvp.Key, kvp.Value.Item(0))
                    If _operationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then
                        renewalPipe.Add(kvp.Key.Key, {kvp.Value.Item(0).RenewalGazPipe, kvp.Value.Item(0).RenewalDischargePipe, kvp.Value.Item(0).RenewalLiquidPipe})
                    End If
                End If
            Next

            '主配管50m超
            Dim tblist_Main50m As Dictionary(Of IndoorUnit, List(Of Tube)) = New Dictionary(Of IndoorUnit, List(Of Tube))
            ' Main-50 pass per indoor unit, skipped under isOver90 because Main50m_Length is then
            ' 0.
            If isMain50 AndAlso Main50m_Length > 0.0 Then
                For Each idu As IndoorUnit In _indoorUnits
                    ' Only tubes on the unit's path from the branch that share the main tube's
                    ' BaseMaster count, and a tube shared by several units is listed under each.
                    For Each tb As Tube In GetTopConnectedTubes(idu, mBranch)
                        If Not tb Is _mainTube Then
                            If tb.Master IsNot Nothing AndAlso tb.BaseMaster.Equals(_mainTube.BaseMaster) Then
                                If Not tblist_Main50m.ContainsKey(idu) Then
                                    tblist_Main50m.Add(idu, New List(Of Tube))
                                End If
                                tblist_Main50m.Item(idu).Add(tb)
                            End If
                        End If
                    Next
                Next
                For Each tbs As List(Of Tube) In tblist_Main50m.Values
                    Dim sumLength As Double = Main50m_Length
                    ' Each unit's list is walked from the end, spending 50 m; lengths 30 then 25
                    ' size the first whole and split the second at 20 with rear 5. A tube in
                    ' tbData, or one already sized other than at a manual index of 1 or more, is
                    ' left alone but still uses up budget.
                    For i = tbs.Count - 1 To 0 Step -1
                        Dim tb As Tube = tbs.Item(i)
                        If Not tbData.ContainsKey(tb) Then
                            If Not tb.SizeUpped OrElse (tb.SizeUpIndex = tb.ManualSizeUpIndex AndAlso tb.ManualSizeUpIndex >= 1) Then
                                If tb.Length >= sumLength Then
                                    setDevideReducer(tb, sumLength, tb.Length - sumLength, SizeUpKinds.主配管50超)
                                Else
                                    tb.SizeUpedByMain50 = True
                                    tb.ChangeSizeUpIndex(False)
                                End If
                            End If
                        End If
                        sumLength -= tb.Length
                        If sumLength <= 0 Then Exit For
                    Next
                Next

            End If

            Dim removeFlag As Boolean = False
            'サイズアップ成功
            For Each kvp As KeyValuePair(Of Tube, tubeData) In tbData
                ' Every planned tube is reset before its plan, so flags from earlier runs do not
                ' mix with the new size.
                kvp.Key.SizeUpIndex = 0
                ResetTubeSizeupSpecialFlag(kvp.Key)
                removeFlag = True


                ' The first matching case wins, and the combined case must come first because its
                ' plan also has isDeltaL set.
                Select Case True

                    '主配管50m超＆ΔL40m超
                    Case kvp.Value.isDeltaL AndAlso kvp.Value.isMain50
                        ' Three-piece plan: the tube is cut at frontLength under the ΔL kind, then
                        ' the new downstream piece is cut at rearLength_1 under the main-50 kind.
                        ' In renewal mode the saved values go back to the new pieces, with the
                        ' last three used only when six were saved.
                        If kvp.Value.frontLength > 0 AndAlso kvp.Value.rearLength_1 > 0 AndAlso kvp.Value.rearLength_2 > 0 Then
                            Dim rearLength As Double = kvp.Value.rearLength_1 + kvp.Value.rearLength_2
                            setDevideReducer(kvp.Key, kvp.Value.frontLength, rearLength, SizeUpKinds.デルタL40超)
                            If GetTubeConnectObject(kvp.Key, InOutKeys.下流) = SpgGlobalModule.ObjectTypeKeys.レデューサー Then
                                Dim nextReducer As Reducer = kvp.Key.OutItems(0)
                                Dim deltaTube As Tube = GetReducerConnectTube(nextReducer, InOutKeys.下流)
                                If deltaTube IsNot Nothing Then
                                    deltaTube.SizeUpIndex = 0
                                    ResetTubeSizeupSpecialFlag(deltaTube)
                                    setDevideReducer(deltaTube, kvp.Value.rearLength_1, kvp.Value.rearLength_2, SizeUpKinds.主配管50超)
                                    If _operationMode = SpgGlobalModule.OperationModeKeys.リニューアル AndAlso GetTubeConnectObject(deltaTube, InOutKeys.下流) = SpgGlobalModule.ObjectTypeKeys.レデューサー Then
                                        Dim red As Reducer = deltaTube.OutItems(0)
                                        Dim tbLink As Tube = GetReducerConnectTube(red, InOutKeys.下流)
                                        If renewalPipe.ContainsKey(kvp.Key.Key) AndAlso renewalPipe(kvp.Key.Key).Length >= 3 Then
                                            deltaTube.RenewalGazPipe = renewalPipe(kvp.Key.Key)(0)
                                            deltaTube.RenewalDischargePipe = renewalPipe(kvp.Key.Key)(1)
                                            deltaTube.RenewalLiquidPipe = renewalPipe(kvp.Key.Key)(2)
                                        End If
                                        If tbLink IsNot Nothing AndAlso renewalPipe.ContainsKey(kvp.Key.Key) AndAlso renewalPipe(kvp.Key.Key).Length = 6 Then
                                            tbLink.RenewalGazPipe = renewalPipe(kvp.Key.Key)(3)
                                            tbLink.RenewalDischargePipe = renewalPipe(kvp.Key.Key)(4)
                                            tbLink.RenewalLiquidPipe = renewalPipe(kvp.Key.Key)(5)
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf kvp.Value.frontLength > 0 AndAlso kvp.Value.rearLength_1 > 0 Then
                            ' Two-piece combined plan: the front is cut under the ΔL kind, and the
                            ' downstream piece is reset, sized with ChangeSizeUpIndex(False) and
                            ' given the first three saved renewal values.
                            setDevideReducer(kvp.Key, kvp.Value.frontLength, kvp.Value.rearLength_1, SizeUpKinds.デルタL40超)
                            If GetTubeConnectObject(kvp.Key, InOutKeys.下流) = SpgGlobalModule.ObjectTypeKeys.レデューサー Then
                                Dim nextReducer As Reducer = kvp.Key.OutItems(0)
                                Dim deltaTube As Tube = GetReducerConnectTube(nextReducer, InOutKeys.下流)
                                If deltaTube IsNot Nothing Then
                                    deltaTube.SizeUpIndex = 0
                                    ResetTubeSizeupSpecialFlag(deltaTube)
                                    deltaTube.ChangeSizeUpIndex(False)
                                    If renewalPipe.ContainsKey(kvp.Key.Key) AndAlso renewalPipe(kvp.Key.Key).Length >= 3 Then
                                        deltaTube.RenewalGazPipe = renewalPipe(kvp.Key.Key)(0)
                                        deltaTube.RenewalDischargePipe = renewalPipe(kvp.Key.Key)(1)
                                        deltaTube.RenewalLiquidPipe = renewalPipe(kvp.Key.Key)(2)
                                    End If
                                End If
                            End If
                        End If

                        'ΔL40m超
                    Case kvp.Value.isDeltaL
                        ' For a ΔL-only split of a tube sharing the main tube's BaseMaster, the
                        ' new downstream piece is reset to unsized. For other tubes that piece
                        ' keeps what setDevideReducer gave it, and in renewal mode only its
                        ' renewal values are restored.
                        If kvp.Value.frontLength > 0 AndAlso kvp.Value.rearLength_1 > 0 Then
                            setDevideReducer(kvp.Key, kvp.Value.frontLength, kvp.Value.rearLength_1, SizeUpKinds.デルタL40超)
                            If kvp.Key.BaseMaster IsNot Nothing AndAlso kvp.Key.BaseMaster Is _mainTube.BaseMaster Then
                                Dim nextReducer As Reducer = kvp.Key.OutItems(0)
                                Dim deltaTube As Tube = GetReducerConnectTube(nextReducer, InOutKeys.下流)
                                If deltaTube IsNot Nothing Then
                                    deltaTube.SizeUpIndex = 0
                                    ResetTubeSizeupSpecialFlag(deltaTube)
                                    Dim renewalFlag As Boolean = False
                                    If Not renewalFlag AndAlso renewalPipe.ContainsKey(kvp.Key.Key) AndAlso renewalPipe(kvp.Key.Key).Length >= 3 Then
                                        deltaTube.RenewalGazPipe = renewalPipe(kvp.Key.Key)(0)
                                        deltaTube.RenewalDischargePipe = renewalPipe(kvp.Key.Key)(1)
                                        deltaTube.RenewalLiquidPipe = renewalPipe(kvp.Key.Key)(2)
                                    End If
                                End If
                            Else
                                If _operationMode = SpgGlobalModule.OperationModeKeys.リニューアル Then
                                    Dim nextReducer As Reducer = kvp.Key.OutItems(0)
                                    Dim deltaTube As Tube = GetReducerConnectTube(nextReducer, InOutKeys.下流)
                                    If deltaTube IsNot Nothing Then
                                        If renewalPipe.ContainsKey(kvp.Key.Key) AndAlso renewalPipe(kvp.Key.Key).Length >= 3 Then
                                            deltaTube.RenewalGazPipe = renewalPipe(kvp.Key.Key)(0)
                                            deltaTube.RenewalDischargePipe = renewalPipe(kvp.Key.Key)(1)
                                            deltaTube.RenewalLiquidPipe = renewalPipe(kvp.Key.Key)(2)
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' With no split, the whole tube is sized by the ΔL rule.
                            kvp.Key.SizeUpByDeltaLOver40m()
                        End If


                        'ΔL40m以下＆主配管50m超
                    Case kvp.Value.isMain50
                        ' Main-50 only: the tube is split under the main-50 kind, or sized whole
                        ' through ChangeSizeUpIndex with isCoef12 passed on.
                        If kvp.Value.frontLength > 0 AndAlso kvp.Value.rearLength_1 > 0 Then
                            setDevideReducer(kvp.Key, kvp.Value.frontLength, kvp.Value.rearLength_1, SizeUpKinds.主配管50超)
                        Else
                            If isCoef12 Then
                                kvp.Key.ChangeSizeUpIndex(True)
                            Else
                                kvp.Key.ChangeSizeUpIndex(False)
                            End If
                        End If

                    ' Coefficient-12 only: nothing is applied, so the tube stays as reset above.
                    Case kvp.Value.isCoef12

                End Select
            Next

        End Sub


#End Region

    End Class

End Namespace

#End Region
