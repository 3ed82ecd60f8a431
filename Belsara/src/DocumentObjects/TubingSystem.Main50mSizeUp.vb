' Sizes up refrigerant tubes when the main tube run exceeds 50 m, and sorts indoor units by how
' far their path length exceeds the shortest one. AutoSizeUpByMainTubeLengthOver50meter first
' calls AutoSizeUpMainOnly_ByLength50orCoef12 with a 50 m budget passed ByRef. The main tube, plus
' any tube just past a reducer, takes its share of that budget first. What is left is then spent
' on the tubes that share the main tube's BaseMaster along each indoor unit's path from the first
' branch, splitting a tube with setDevideReducer where the budget runs out. The methods share the
' object graph held in _mainTube, _tubes, _indoorUnits, _outdoorUnits, _operationMode and
' OutdoorUnitDivision, and walk it only through the first element of each InItems or OutItems
' list.
Option Strict On
Option Explicit On

Imports Talvato.SpgGlobalModule
Imports Belsara.FixedDataObjects

Namespace DocumentObjects
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "メンバー変数"

#End Region

#Region "自動サイズアップ処理"

        ''' <summary>
        ''' 管のレデューサーに接続する管を取得する
        ''' </summary>
        ''' <param name="rd">レデューサー</param>
        ''' <param name="inOut">レデューサーへの流入・流出識別キー</param>
        ''' <returns>管</returns>
        ''' <remarks></remarks>
        Private Function GetReducerConnectTube(ByVal rd As Reducer, ByVal inOut As InOutKeys) As Tube
            ' Stays Nothing when the chosen side of the reducer is empty or its first item is not
            ' a Tube. Any inOut value other than 下流 or 上流 also leaves it Nothing.
            Dim tb As Tube = Nothing

            ' Only the first connected item is looked at, so a reducer is treated as having one
            ' tube on each side.
            If inOut = InOutKeys.下流 Then
                If rd.OutItems.Count > 0 AndAlso TypeOf (rd.OutItems.Item(0)) Is Tube Then
                    tb = DirectCast(rd.OutItems.Item(0), Tube)
                End If
            ElseIf inOut = InOutKeys.上流 Then
                If rd.InItems.Count > 0 AndAlso TypeOf (rd.InItems.Item(0)) Is Tube Then
                    tb = DirectCast(rd.InItems.Item(0), Tube)
                End If
            End If
            Return tb
        End Function
#End Region

#Region "主管50m超サイズアップ処理"
        ''' <summary>
        ''' 主管50m超え自動サイズアップ
        ''' 主管50m超えに伴い、ガス管・液管をサイズアップ対象に設定
        ''' </summary>
        ''' <param name="isCoef12">係数1.2倍を適用するフラグ</param>
        ''' <remarks></remarks>
        Public Sub AutoSizeUpByMainTubeLengthOver50meter(ByVal isCoef12 As Boolean)

            ' Both guards matter because every later step reads OutdoorUnitDivision.GroupKey or
            ' _mainTube.BaseMaster.
            If Me.OutdoorUnitDivision Is Nothing Then Return
            If Me._mainTube Is Nothing Then Return

            ' Only the listed outdoor unit groups get the 50 m treatment. Any other group falls to
            ' Case Else and nothing is changed.
            Select Case Me.OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.PAC_B形スーパーWマルチ氷蓄熱,
                        OutdoorUnitGroupKeys.PAC_B形水熱源3WAYマルチ,
                        OutdoorUnitGroupKeys.PAC_B形水熱源2WAYマルチ,
                        OutdoorUnitGroupKeys.PAC_BN形スーパーWマルチ,
                        OutdoorUnitGroupKeys.PAC_BS形スーパーWマルチ高効率,
                        OutdoorUnitGroupKeys.PAC_BN1形W3WAY,
                        OutdoorUnitGroupKeys.PAC_E形グリーンマルチ,
                        OutdoorUnitGroupKeys.PAC_UX4_2WAY, OutdoorUnitGroupKeys.PAC_UX4_設備用,
                        OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル,
                        OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル,
                        OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル,
                        OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル,
                        OutdoorUnitGroupKeys.PAC_UX5_2WAY, OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_ULR5_2WAY, OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                    ' Collects each tube on the path of any indoor unit whose connect info reports
                    ' Over30m, without duplicates. The no-fill branch below uses this list to
                    ' leave those tubes' size-up untouched.
                    Dim lst50over As New List(Of Tube)

                    For Each iu As IndoorUnit In Me._indoorUnits
                        Dim c As IndoorUnit.ConnectTubes = iu.GetConnectInfo

                        If iu.GetConnectInfo.Over30m Then
                            For Each tb As Tube In c.TubeList
                                If Not lst50over.Contains(tb) Then lst50over.Add(tb)
                            Next
                        End If
                    Next


                    '主管の50m超えに伴い、ガス管と液管も50m超え対象
                    '(室内機から分岐管より主管に向かって管長を計算する)
                    Dim AutoSizeUpMainOrgLength50 As Double = 50
                    ' The main tube is handled first and consumes part of the 50 m budget through
                    ' the ByRef argument. For example, a 30 m main tube with no reducer leaves 20,
                    ' and a 60 m main tube leaves 0.
                    Me.AutoSizeUpMainOnly_ByLength50orCoef12(True, isCoef12, AutoSizeUpMainOrgLength50)

                    '主管50m超え処理対象フラグが残ってる場合、
                    '残りの部分をガス管と液管のサイズアップ対象とする

                    '1stレベルの分岐管を取得
                    Dim bd As Branch = Me.GetFirstBranch
                    ' Without a first branch there is no path to walk, so nothing past the main
                    ' tube is changed.
                    If bd Is Nothing Then Return

                    '室外機に接続されている管リストの取得(ガス管、液管はスルーするため、)
                    Dim lstTb As New List(Of Tube)
                    ' Tubes between the first branch and the outdoor units are gathered here so
                    ' that both loops below skip them.
                    For Each ou As OutdoorUnit In Me._outdoorUnits
                        lstTb.AddRange(Me.GetTopConnectedTubes(bd, ou))
                    Next

                    '主管に対して同軸となっているガス管、液管を処理し各種データキーを保存
                    Dim dic_Main50Sibling As New Dictionary(Of Tube, List(Of Tube))
                    ' A budget at or below zero means the main tube used up the whole 50 m. Every
                    ' other tube sharing the main tube's BaseMaster then loses its size-up, except
                    ' tubes feeding a reducer and tubes on an over-30 m indoor path.
                    If AutoSizeUpMainOrgLength50 <= 0 Then
                        '50m超の穴埋めが発生しない場合
                        For Each tb As Tube In _tubes
                            ' A tube is a candidate only when it shares the main tube's
                            ' BaseMaster, is not the main tube itself, and does not lie between
                            ' the first branch and an outdoor unit.
                            If tb IsNot Me._mainTube AndAlso tb.BaseMaster IsNot Nothing AndAlso tb.BaseMaster Is Me._mainTube.BaseMaster AndAlso Not lstTb.Contains(tb) Then
                                If lst50over.Contains(tb) Then Continue For
                                ' A tube whose upstream is a reducer is skipped here, because the
                                ' tube upstream of that reducer handles it as part of its chain.
                                If Me.GetTubeConnectObject(tb, InOutKeys.上流) <> ObjectTypeKeys.レデューサー Then
                                    Dim SetSerialOff As Boolean = True
                                    ' SetSerialOff starts True and is cleared only for tubes that
                                    ' lead into a reducer, so the reducer chain can be merged
                                    ' below rather than reset.
                                    Select Case Me.GetTubeConnectObject(tb, InOutKeys.下流)
                                        Case ObjectTypeKeys.レデューサー
                                            ' 次管がレデューサーの場合、次々管も確認する
                                            SetSerialOff = False

                                            'レデューサーに接続している管を取得
                                            dic_Main50Sibling.Add(tb, New List(Of Tube))
                                            ' The cast relies on the GetTubeConnectObject check
                                            ' above, which confirmed that OutItems(0) is a
                                            ' reducer.
                                            Dim rd As Reducer = CType(tb.OutItems.Item(0), Reducer)
                                            Dim rdTb As Tube = Me.GetReducerConnectTube(rd, InOutKeys.下流)
                                            If rdTb IsNot Nothing Then
                                                dic_Main50Sibling(tb).Add(rdTb)
                                                'さらにレデューサーがある場合
                                                If Me.GetTubeConnectObject(rdTb, InOutKeys.下流) = ObjectTypeKeys.レデューサー Then
                                                    ' At most two reducers are followed in a row, so
                                                    ' each dictionary entry holds one or two downstream
                                                    ' tubes.
                                                    Dim rd2 As Reducer = CType(rdTb.OutItems.Item(0), Reducer)
                                                    Dim rd2Tb As Tube = Me.GetReducerConnectTube(rd2, InOutKeys.下流)
                                                    If rd2Tb IsNot Nothing Then
                                                        dic_Main50Sibling(tb).Add(rd2Tb)
                                                    End If
                                                End If
                                            End If
                                        Case ObjectTypeKeys.室内機
                                            If Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_7Series_EcoMulti_2Way OrElse _
                                               Me.OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.PAC_mini_8_10HP Then
                                                If tb.SizeUpped Then
                                                    If tb.Length > 30 Then
                                                        SetSerialOff = False
                                                    End If
                                                End If

                                            End If
                                    End Select
                                    ' The size-up index is cleared to zero together with the
                                    ' special flags, so the tube goes back to the base size.
                                    If SetSerialOff Then
                                        'マルチサイズアップに即されたものを除外
                                        tb.SizeUpIndex = 0
                                        Me.ResetTubeSizeupSpecialFlag(tb)
                                    End If
                                End If
                            End If
                        Next

                        '主管の任意サイズアップからの除外保存データに従ってレデューサーを削除する（２つ連続はあり得ない）
                        For Each kvp As KeyValuePair(Of Tube, List(Of Tube)) In dic_Main50Sibling
                            ' With two reducers, the downstream one is removed first, then the one
                            ' next to the key tube, so each call joins tubes that are directly
                            ' linked at that moment.
                            If kvp.Value.Count = 2 Then
                                Me.RemoveReducer(kvp.Value.Item(0), kvp.Value.Item(1))
                                Me.RemoveReducer(kvp.Key, kvp.Value.Item(0))
                            ElseIf kvp.Value.Count = 1 Then
                                Me.RemoveReducer(kvp.Key, kvp.Value.Item(0))
                            End If
                        Next



                    Else
                        '50m超の穴埋めが必要な場合

                        For Each tb As Tube In _tubes
                            ' Budget remains here, so reducer chains are recorded whatever the
                            ' state of the indoor paths. Tubes on over-30 m paths are not excluded
                            ' in this branch.
                            If tb IsNot Me._mainTube AndAlso tb.BaseMaster IsNot Nothing AndAlso tb.BaseMaster Is Me._mainTube.BaseMaster AndAlso Not lstTb.Contains(tb) Then

                                ' A chain starts only at a tube that feeds a reducer and is not
                                ' itself fed by one, so no tube is recorded twice.
                                If Me.GetTubeConnectObject(tb, InOutKeys.下流) = ObjectTypeKeys.レデューサー AndAlso Me.GetTubeConnectObject(tb, InOutKeys.上流) <> ObjectTypeKeys.レデューサー Then
                                    'レデューサーに接続している管を取得
                                    dic_Main50Sibling.Add(tb, New List(Of Tube))
                                    Dim rd As Reducer = CType(tb.OutItems.Item(0), Reducer)
                                    Dim rdTb As Tube = Me.GetReducerConnectTube(rd, InOutKeys.下流)
                                    If rdTb IsNot Nothing Then
                                        dic_Main50Sibling(tb).Add(rdTb)
                                        'さらにレデューサーがある場合
                                        If Me.GetTubeConnectObject(rdTb, InOutKeys.下流) = ObjectTypeKeys.レデューサー Then
                                            Dim rd2 As Reducer = CType(rdTb.OutItems.Item(0), Reducer)
                                            Dim rd2Tb As Tube = Me.GetReducerConnectTube(rd2, InOutKeys.下流)
                                            If rd2Tb IsNot Nothing Then
                                                dic_Main50Sibling(tb).Add(rd2Tb)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' Maps the upstream tube's Key to the renewal gas, discharge and liquid
                        ' pipe strings of the tube that was past its single reducer. This lets a
                        ' split made later hand the same values on.
                        Dim dicTmpRedata As New Dictionary(Of Integer, String())
                        For Each kvp As KeyValuePair(Of Tube, List(Of Tube)) In dic_Main50Sibling
                            If kvp.Value.Count = 2 Then
                                Me.RemoveReducer(kvp.Value.Item(0), kvp.Value.Item(1))
                                Me.RemoveReducer(kvp.Key, kvp.Value.Item(0))
                            ElseIf kvp.Value.Count = 1 Then
                                Me.RemoveReducer(kvp.Key, kvp.Value.Item(0))

                                'リニューアル対象の場合、配管径を一時保管
                                If Me._operationMode = OperationModeKeys.リニューアル Then
                                    ' Values are saved only for chains with a single reducer.
                                    ' Two-reducer chains are merged without saving them.
                                    dicTmpRedata.Add(kvp.Key.Key, New String() {kvp.Value.Item(0).RenewalGazPipe,
                                                     kvp.Value.Item(0).RenewalDischargePipe,
                                                      kvp.Value.Item(0).RenewalLiquidPipe})
                                End If
                            End If
                        Next

                        '室内機ごとに分岐管から50mの範囲を取得し、50m未満であるなら主管方向に向かって次のOUTのパスを取得
                        Dim dicIndTb As New Dictionary(Of IndoorUnit, List(Of Tube))
                        ' Each indoor unit starts with the full remaining budget. The loop below
                        ' lowers it by the length of tubes handed over to other units.
                        Dim lstIuLen As New Dictionary(Of IndoorUnit, Double)
                        For Each iu As IndoorUnit In Me._indoorUnits
                            dicIndTb.Add(iu, New List(Of Tube))
                            ' The list added on the line above is replaced at once by the tubes
                            ' between the unit and the first branch.
                            dicIndTb(iu) = GetTopConnectedTubes(iu, bd)
                            lstIuLen(iu) = AutoSizeUpMainOrgLength50
                        Next

                        ' 室内機接続部分から分岐管までの管を逆順にする
                        For Each iuKvp As KeyValuePair(Of IndoorUnit, List(Of Tube)) In dicIndTb
                            ' The budget loop further down spends leftLen in list order, so this
                            ' reversal decides which end of each path is sized up first.
                            iuKvp.Value.Reverse()

                            Dim lstRemove As New List(Of Tube)

                            For Each tb As Tube In iuKvp.Value
                                ' Tubes that do not share the main tube's BaseMaster are dropped
                                ' from the unit's list entirely, and their length does not count
                                ' against its budget.
                                If tb IsNot Me._mainTube AndAlso tb.BaseMaster IsNot Nothing AndAlso tb.BaseMaster Is Me._mainTube.BaseMaster Then
                                    '他の室内機に接続する管があれば除外し、残り長さから差し引く
                                    Dim existOtherIU As Boolean = False
                                    For Each iuKvp2 As KeyValuePair(Of IndoorUnit, List(Of Tube)) In dicIndTb
                                        ' Removal happens after each unit's scan, so a tube shared
                                        ' by units A and B is dropped from whichever is enumerated
                                        ' first. It stays with the last unit whose list still
                                        ' holds it, and only the units that gave it up deduct its
                                        ' length.
                                        If iuKvp2.Key IsNot iuKvp.Key AndAlso iuKvp2.Value.Contains(tb) Then
                                            lstRemove.Add(tb)
                                            ' For example, a 50 m remaining budget with a 12 m
                                            ' shared tube given up leaves 38 m for this unit's own
                                            ' tubes.
                                            lstIuLen(iuKvp.Key) -= tb.Length
                                            existOtherIU = True
                                            Exit For
                                        End If
                                    Next
                                    If existOtherIU Then Continue For
                                Else
                                    '分岐管までに設定された上位管(暫定)があれば対象として除外
                                    lstRemove.Add(tb)
                                End If
                            Next

                            ' Removal is deferred to this point because a list cannot change while
                            ' For Each is walking it.
                            For Each rv As Tube In lstRemove
                                iuKvp.Value.Remove(rv)
                            Next
                        Next

                        '室内機ベースのリストから50m対象内の管を取得し、マルチ25超ならサイズアップ処理

                        For Each iu As KeyValuePair(Of IndoorUnit, List(Of Tube)) In dicIndTb
                            ' leftLen is this unit's budget after deducting shared tubes, and it
                            ' runs down as tubes are sized up.
                            Dim leftLen As Double = lstIuLen(iu.Key)
                            For Each tb As Tube In iu.Value
                                If tb IsNot _mainTube AndAlso tb.BaseMaster IsNot Nothing AndAlso tb.BaseMaster Is _mainTube.BaseMaster Then

                                    ' The last tube into an indoor unit or solenoid valve is
                                    ' skipped and keeps whatever size-up it already has.
                                    If tb.OutItems.Count > 0 Then
                                        Select Case GetObjectType(tb.OutItems(0))
                                            Case ObjectTypeKeys.室内機, ObjectTypeKeys.電磁弁
                                                '室内機が流出先ならスルー
                                                Continue For
                                        End Select
                                    End If
                                    '50m内の長さであるならサイズアップ
                                    If leftLen > 0 Then
                                        '残った50m内にすべてに収まる
                                        If tb.Length <= leftLen Then
                                            ' A tube that fits inside the budget is reset and then
                                            ' sized up again. For example, with leftLen 20, tubes
                                            ' of 10 and 15 m give: 10 fits and leaves 10, then 15
                                            ' does not fit.
                                            tb.SizeUpIndex = 0
                                            ResetTubeSizeupSpecialFlag(tb)
                                            tb.ChangeSizeUpIndex(isCoef12)
                                            ' The budget shrinks by the whole tube length. A tube
                                            ' of exactly leftLen brings it to zero, so every later
                                            ' tube on this path is reset.
                                            leftLen -= tb.Length
                                        Else
                                            '50mからあふれ分がある場合、分配レデューサーを作成
                                            If tb.SizeUpedByMain50 Then
                                                ' A tube already marked SizeUpedByMain50, which the
                                                ' main-tube pass sets when a reducer already exists,
                                                ' is sized up whole instead of being split again.
                                                tb.SizeUpIndex = 0
                                                ResetTubeSizeupSpecialFlag(tb)
                                                ' The flag is set again after the reset so that the
                                                ' tube stays marked.
                                                tb.SizeUpedByMain50 = True
                                                tb.ChangeSizeUpIndex(isCoef12)
                                            Else
                                                ' Splits the tube into a leftLen part and the
                                                ' overflow part. For example, a 15 m tube with 10 m
                                                ' left becomes 10 m plus 5 m.
                                                Me.setDevideReducer(tb, leftLen, tb.Length - leftLen, SizeUpKinds.主配管50超)

                                                '分配レデューサー作成と同時に配管径の引き継ぎ
                                                If _operationMode = OperationModeKeys.リニューアル Then
                                                    ' The cast assumes setDevideReducer has placed a
                                                    ' reducer as this tube's first downstream item.
                                                    Dim rd As Reducer = CType(tb.OutItems.Item(0), Reducer)
                                                    Dim rdTb As Tube = GetReducerConnectTube(rd, InOutKeys.下流)
                                                    If rdTb IsNot Nothing Then
                                                        '引き継ぎを行う
                                                        If dicTmpRedata.ContainsKey(tb.Key) Then
                                                            ' The saved strings are looked up by the key of the
                                                            ' tube that is being split. Values exist only when
                                                            ' that tube had a single reducer that was removed
                                                            ' above.
                                                            rdTb.RenewalGazPipe = dicTmpRedata(tb.Key)(0)
                                                            rdTb.RenewalDischargePipe = dicTmpRedata(tb.Key)(1)
                                                            rdTb.RenewalLiquidPipe = dicTmpRedata(tb.Key)(2)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                            ' The budget is used up once a tube has been split or
                                            ' fully marked, so every later tube on this unit's
                                            ' path falls to the reset branch.
                                            leftLen = 0
                                        End If
                                    Else
                                        '50mに達しているものは残余サイズアップ対象とする
                                        tb.SizeUpIndex = 0
                                        ' Once the budget is used up, tubes are reset to the base
                                        ' size with their special flags cleared.
                                        ResetTubeSizeupSpecialFlag(tb)
                                    End If
                                End If
                            Next
                        Next
                    End If

                ' Groups outside the list leave every tube unchanged.
                Case Else
                    Return

            End Select

        End Sub

#End Region
        ''' <summary>
        ''' 一次分岐管の取得
        ''' </summary>
        ''' <returns>一次分岐管</returns>
        ''' <remarks></remarks>
        Private Function GetFirstBranch() As Branch
            ' Returns Nothing unless the main tube leads to a branch, either directly or through
            ' exactly one reducer and one tube.
            Dim bd As Branch = Nothing
            If Me._mainTube IsNot Nothing AndAlso Me._mainTube.OutItems.Count > 0 Then
                Dim ot As ObjectTypeKeys = GetObjectType(Me._mainTube.OutItems(0))
                ' The branch must be the first downstream item of the main tube. Any other item
                ' type at that position gives Nothing.
                If ot = ObjectTypeKeys.分岐菅 Then
                    bd = CType(Me._mainTube.OutItems(0), Branch)
                ElseIf ot = ObjectTypeKeys.レデューサー Then
                    Dim rd As Reducer = CType(Me._mainTube.OutItems(0), Reducer)
                    If rd.OutItems.Count > 0 AndAlso TypeOf (rd.OutItems.Item(0)) Is Tube Then
                        Dim tb As Tube = CType(rd.OutItems.Item(0), Tube)
                        ' Only a single reducer hop is followed. A second reducer before the
                        ' branch gives Nothing.
                        If tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems.Item(0)) Is Branch Then
                            bd = CType(tb.OutItems.Item(0), Branch)
                        End If
                    End If
                End If
            End If
            Return bd
        End Function

        ''' <summary>
        ''' 管に接続された機器のオブジェクトタイプを取得する
        ''' </summary>
        ''' <param name="tb">対象の管</param>
        ''' <param name="InOut">接続オブジェクトの場所キー</param>
        ''' <returns>オブジェクトタイプキー</returns>
        ''' <remarks></remarks>
        Public Function GetTubeConnectObject(ByVal tb As Tube, ByVal InOut As InOutKeys) As ObjectTypeKeys
            ' None is returned when the chosen side has no items, or when InOut is neither 下流 nor
            ' 上流.
            Dim ot As ObjectTypeKeys = ObjectTypeKeys.None

            If InOut = InOutKeys.下流 Then
                ' Only the first item is classified, so a tube feeding several objects reports the
                ' type of the first one.
                If tb.OutItems.Count > 0 Then
                    ot = GetObjectType(tb.OutItems(0))
                End If
            ElseIf InOut = InOutKeys.上流 Then
                If tb.InItems.Count > 0 Then
                    ot = GetObjectType(tb.InItems(0))
                End If
            End If

            Return ot
        End Function

        ' ΔL40超リストの並び順：能力の小さい順、同じ能力なら配管長の短い順
        ' (a tube shared by several entries stays with the last one, the largest capacity)
        Private Shared Function upDataComp(ByVal x As upData, ByVal y As upData) As Integer
            ' Orders by ascending capacity first, and uses length only to break ties. For example,
            ' (capacity 5, 30 m) comes before (capacity 5, 45 m), which comes before (capacity 7,
            ' 20 m).
            Dim result As Integer = x.iuCapacity.CompareTo(y.iuCapacity)
            If result = 0 Then result = x.length.CompareTo(y.length)
            Return result
        End Function

        ' 閾値内リストの並び順：配管長の短い順
        Private Shared Function upDataCompLength(ByVal x As upData, ByVal y As upData) As Integer
            ' Ascending path length, so the shortest path comes first and the longest comes last.
            Return x.length.CompareTo(y.length)
        End Function

        ' ΔL40超の適用順：分岐から遠い(配管長の長い)室内機から
        Private Shared Function userList_Sort(ByVal x As upData, ByVal y As upData) As Integer
            ' The operands are swapped, so the order is descending, with the longest path first.
            Return y.length.CompareTo(x.length)
        End Function

        ' 室内機を分配レデューサー削除後、分配に関係のない短い風上側から長い風上側になるように並び替える
        Private Sub GetDeltaLSizeUpList(ByVal firstBranch As Branch,
                                        ByRef overList As List(Of upData),
                                        ByRef resetList As List(Of upData))

            ' 各室内機に配管されている長さを取得する
            ' 各室内機に配管されている長さの内、一番短い一次分岐管からの長さを求める。
            Dim shortestIndoor As IndoorUnit = Nothing
            ' 0 serves as the not-yet-set marker, so the first unit always seeds both the shortest
            ' length and the shortest unit.
            Dim shortestIndoorLen As Double = 0.0#
            Dim workLen As Double
            For Each indoor As IndoorUnit In Me.IndoorUnits
                workLen = Me.GetTopConnectedTubeLength(indoor, firstBranch, False, Nothing)
                ' Each path length is the length from the unit up to firstBranch as returned by
                ' GetTopConnectedTubeLength, called with False and Nothing.
                If shortestIndoorLen = 0.0# OrElse shortestIndoorLen > workLen Then
                    shortestIndoorLen = workLen
                    shortestIndoor = indoor
                End If
            Next

            ' 一番短い一次分岐管からの長さ、と各室内機に配管されている長さの差が
            ' 閾値を超えているものはリストA(lstOver)、閾値内のものはリストB(lstReset)に分ける。
            Dim lstOver As New List(Of upData)
            Dim lstReset As New List(Of upData)
            ' The value read from the division is replaced on the next line, so the split below
            ' uses 40 m.
            Dim shortestLong2 As Double = OutdoorUnitDivision.AlertFirstBranchLongestShortest
            shortestLong2 = 40#
            For Each indoor As IndoorUnit In Me.IndoorUnits
                workLen = Me.GetTopConnectedTubeLength(indoor, firstBranch, False, Nothing)
                Dim work As New upData()
                work.length = workLen
                work.iu = indoor
                work.tbList = Me.GetTopConnectedTubes(indoor, firstBranch)
                ' The test is strictly greater than. With a shortest path of 10 m, a 55 m unit has
                ' a difference of 45 and goes to the over list, while a 50 m unit has exactly 40
                ' and goes to the reset list.
                If workLen - shortestIndoorLen > shortestLong2 Then
                    ' Only over-list entries get a capacity. It starts from the unit's own cooling
                    ' capacity, and the units found below are added to it.
                    work.iuCapacity = Convert.ToDouble(indoor.GetCapacity(CoolHeatKeys.冷房))
                    For Each tb As Tube In work.tbList
                        Select Case GetTubeConnectObject(tb, InOutKeys.上流)
                            Case ObjectTypeKeys.分岐菅
                                ' Sibling units are counted only at sub-branches. The first branch
                                ' itself is skipped, so the whole system is not added.
                                Dim tbb As Branch = CType(tb.InItems(0), Branch)
                                If tbb IsNot firstBranch Then
                                    For Each objv As Object In tbb.OutItems
                                        If TypeOf objv Is Tube Then
                                            Dim tbd As Tube = CType(objv, Tube)
                                            If tbd IsNot tb Then
                                                ' 分岐の流入先流出先にあるパイプについて下流の室内機を探す。
                                                ' 室内機が結線の流出先として配下にある
                                                Dim iutmp As IndoorUnit = Nothing
                                                ' A sibling unit is found only when it sits directly
                                                ' below the sibling tube, or below a solenoid valve
                                                ' and one further tube. Deeper units are not
                                                ' counted.
                                                Select Case GetTubeConnectObject(tbd, InOutKeys.下流)
                                                    Case ObjectTypeKeys.室内機
                                                        iutmp = DirectCast(tbd.OutItems.Item(0), IndoorUnit)
                                                    Case ObjectTypeKeys.電磁弁
                                                        Dim sv As SolenoidValve = DirectCast(tbd.OutItems(0), SolenoidValve)
                                                        If sv.OutItems.Count > 0 AndAlso TypeOf sv.OutItems(0) Is Tube Then
                                                            Dim tbe As Tube = DirectCast(sv.OutItems(0), Tube)
                                                            If GetTubeConnectObject(tbe, InOutKeys.下流) = ObjectTypeKeys.室内機 Then
                                                                ' 電磁弁下流の管下流に室内機があるパターン
                                                                iutmp = DirectCast(tbe.OutItems(0), IndoorUnit)
                                                            End If
                                                        End If
                                                End Select
                                                ' 室内機が見つかった場合はその室内機の能力を積算する。
                                                If Not iutmp Is Nothing Then
                                                    ' Each sibling unit found adds its cooling capacity.
                                                    ' For example, a 5.6 unit with one 3.6 sibling gives
                                                    ' a capacity of 9.2.
                                                    work.iuCapacity += Convert.ToDouble(iutmp.GetCapacity(CoolHeatKeys.冷房))
                                                End If

                                            End If
                                        End If
                                    Next

                                End If
                            Case ObjectTypeKeys.トリプル
                                '処理対象外
                            Case ObjectTypeKeys.ヘッダー
                                '処理対象外
                            Case ObjectTypeKeys.電磁弁
                                '処理対象外
                            Case ObjectTypeKeys.集合電磁弁
                                '処理対象外
                            Case ObjectTypeKeys.HRBox
                                '処理対象外
                        End Select
                    Next
                    lstOver.Add(work)
                Else
                    lstReset.Add(work)
                End If
            Next

            ' ソート処理
            lstOver.Sort(AddressOf upDataComp)
            ' Both sorts run before the duplicate removal below, which relies on this order when
            ' it assigns shared tubes to later entries.
            lstReset.Sort(AddressOf upDataCompLength)

            ' sort処理の後に分配レデューサーの一つ上の配管と一番の一次分岐管配下の配管のsizeUP調整を行う
            Dim cnt As Integer

            Dim upp As upData
            Dim tbUpped As List(Of Tube)
            ' Each entry gives up the tubes that a later entry with equal or greater capacity also
            ' contains. The loop counts down from the end and stops upon reaching the current
            ' index.
            For cnt = 0 To lstOver.Count - 1

                upp = lstOver.Item(cnt)
                tbUpped = New List(Of Tube)

                For Each tb As Tube In upp.tbList
                    For ncnt = lstOver.Count - 1 To 0 Step -1
                        If ncnt <= cnt Then Exit For
                        ' Because the list is sorted by ascending capacity, a later entry normally
                        ' meets the capacity test, so a shared tube ends up only in the last entry
                        ' that holds it.
                        If lstOver.Item(ncnt).iuCapacity >= upp.iuCapacity AndAlso lstOver.Item(ncnt).tbList.Contains(tb) Then
                            tbUpped.Add(tb)
                            Exit For
                        End If
                    Next
                Next

                ' The lengths of the removed tubes are summed per entry. The part that shares the
                ' main tube's BaseMaster is also kept separately, in removedMain50Length.
                For Each tbd As Tube In tbUpped
                    upp.removedDelta40Length += tbd.Length
                    ' _mainTube is dereferenced here, so this method needs a main tube to be set.
                    If Not tbd.BaseMaster Is Nothing AndAlso tbd.BaseMaster Is _mainTube.BaseMaster Then
                        upp.removedMain50Length += tbd.Length
                    End If
                    upp.tbList.Remove(tbd)
                Next
                ' Storing upp back keeps the list entry in step with the copy whose length totals
                ' were just changed.
                lstOver(cnt) = upp
            Next


            ' The reset entries are cleaned the same way against later reset entries, but no
            ' removed lengths are added up for them.
            For cnt = 0 To lstReset.Count - 1
                upp = lstReset.Item(cnt)
                tbUpped = New List(Of Tube)
                For Each tb As Tube In upp.tbList
                    For ncnt = lstReset.Count - 1 To 0 Step -1
                        If ncnt <= cnt Then Exit For
                        If lstReset.Item(ncnt).iuCapacity >= upp.iuCapacity AndAlso lstReset.Item(ncnt).tbList.Contains(tb) Then
                            tbUpped.Add(tb)
                            Exit For
                        End If
                    Next
                    ' A tube that any over-list entry still holds after its own cleanup is also
                    ' removed from reset entries, so the over list takes priority.
                    For Each uppd As upData In lstOver
                        If uppd.tbList.Contains(tb) Then
                            If Not tbUpped.Contains(tb) Then
                                tbUpped.Add(tb)
                            End If
                        End If
                    Next
                Next
                ' Removal is done after the scan so that tbList is not changed while it is being
                ' walked.
                For Each tbd As Tube In tbUpped
                    upp.tbList.Remove(tbd)
                Next
                lstReset(cnt) = upp
            Next

            ' Both results are returned only through the ByRef parameters. The over list is sorted
            ' by capacity and the reset list by length.
            overList = lstOver
            resetList = lstReset


        End Sub
        ''' <summary>
        ''' 主配管自動サイズアップ関数
        ''' </summary>
        ''' <param name="isMain50">主配管50m超え処理前かを示すフラグ</param>
        ''' <param name="isCoef12">係数1.2倍を適用するフラグ</param>
        ''' <param name="upLength">残り長さ50m</param>
        ''' <remarks></remarks>
        Public Sub AutoSizeUpMainOnly_ByLength50orCoef12(ByVal isMain50 As Boolean, ByVal isCoef12 As Boolean, ByRef upLength As Double)
            '50m超え処理前ならば、主配管の最大長さ(50m)にサイズを上げる
            If isMain50 Then
                ' The length checked against the budget is the main tube plus the tube just past a
                ' downstream reducer, if there is one. For example, 35 m plus 20 m gives 55 m.
                Dim mLength As Double = Me._mainTube.Length
                Dim existReducer As Boolean = False
                Dim MainToWallTube As Tube = Nothing
                ' _mainTube is dereferenced without a check. The caller shown returns earlier when
                ' it is Nothing.
                If GetTubeConnectObject(Me._mainTube, InOutKeys.下流) = ObjectTypeKeys.レデューサー Then
                    Dim rd As Reducer = CType(Me._mainTube.OutItems.Item(0), Reducer)
                    MainToWallTube = GetReducerConnectTube(rd, InOutKeys.下流)
                    If MainToWallTube IsNot Nothing Then
                        mLength += MainToWallTube.Length
                        existReducer = True
                    End If
                End If

                ' When the combined length fits, the reducer is removed so that both pieces are
                ' joined and sized up as a single tube.
                If mLength <= upLength Then
                    If existReducer Then
                        '主配管の後ろにレデューサーがある場合、主配管とレデューサー先の配管の長さに合わせてサイズアップ
                        Me.RemoveReducer(Me._mainTube, MainToWallTube)
                    End If
                    ' The tube is reset to index 0 and its special flags are cleared before
                    ' ChangeSizeUpIndex runs, so the size-up starts from the base size.
                    Me._mainTube.SizeUpIndex = 0
                    Me.ResetTubeSizeupSpecialFlag(Me._mainTube)
                    If isCoef12 Then
                        Me._mainTube.ChangeSizeUpIndex(True)
                    Else
                        Me._mainTube.ChangeSizeUpIndex(False)
                    End If
                    ' The leftover budget is passed back to the caller. For example, a 30 m main
                    ' tube with 50 m of budget returns 20.
                    upLength -= mLength
                Else
                    '主配管の長さが残り長さよりも長い場合
                    If existReducer Then

                        ' Both pieces on either side of the existing reducer are reset. Only the
                        ' main tube is sized up, and only when isCoef12 is False.
                        Me._mainTube.SizeUpIndex = 0
                        Me.ResetTubeSizeupSpecialFlag(Me._mainTube)
                        MainToWallTube.SizeUpIndex = 0
                        Me.ResetTubeSizeupSpecialFlag(MainToWallTube)

                        '第2段階へ
                        If Not isCoef12 Then
                            ' Under isCoef12 the main tube stays at index 0 here, but it is still
                            ' marked SizeUpedByMain50.
                            Me._mainTube.ChangeSizeUpIndex(False)
                        End If
                        ' This flag makes the later per-path pass size up a marked tube whole
                        ' instead of splitting it.
                        Me._mainTube.SizeUpedByMain50 = True

                    Else
                        '第2項＋第3項の長さ > 残り(50m) : 第3項の長さ >= 残り
                        'レデューサーの作成を行うため、一旦仮として主配管をアップする
                        setDevideReducer(Me._mainTube, upLength, mLength - upLength, SizeUpKinds.主配管50超)

                    End If
                    ' Either overflow case spends the whole budget, so the branch-path pass starts
                    ' with nothing left.
                    upLength = 0
                End If
            ElseIf Not isCoef12 Then
                'マルチ係数適用じゃなければ
                Me._mainTube.SizeUpIndex = 0
                ' This runs only when isMain50 is False and isCoef12 is False. When both are
                ' False-and-True, as isMain50 False with isCoef12 True, nothing changes and
                ' upLength keeps its value.
                Me.ResetSizeUpWithMainTube(True)
                ' Clearing the budget makes sure a caller reading upLength gets nothing left to
                ' spend after a full reset.
                upLength = 0
            End If
        End Sub

    End Class
End Namespace
