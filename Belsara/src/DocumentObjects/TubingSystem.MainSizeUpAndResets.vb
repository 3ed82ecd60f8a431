' Undoes or reapplies size-up on the tubes in _tubes that share the main tube's BaseMaster, or on
' the tubes along each indoor unit's path, depending on the outdoor unit group key. The tube scans
' all work the same way: a tube whose InOutKeys.下流 item is a reducer is followed through up to two
' chained reducers. The tubes found this way are collected and their reducers are removed only
' after the scan ends, with the farther reducer removed first. AutoSizeUp_MainTubes calls
' ResetSizeUpWithMainTube before it raises any size-up. The shared state is _mainTube, _tubes,
' _indoorUnits and _outdoorUnits.
Imports Talvato

Namespace DocumentObjects
Partial Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "コネクター"

#End Region

#Region "フィールド変数"
#End Region

#Region "コンストラクター"

#End Region

#Region "プロパティー"
#End Region

#Region "メソッド"

    ''' <summary>主管以外の順サイズアップを元に戻す</summary>
    Public Sub ResetSizeUpWithMainTube(Optional ByVal onlyMainTube As Boolean = False)
        ' With no division or no main tube there is nothing to measure against, so the method
        ' returns without changing anything.
        If OutdoorUnitDivision Is Nothing OrElse _mainTube Is Nothing Then
            Return
        End If
        Dim isOver30mCoef21Only As Boolean = False
        Dim over30mTubes As List(Of Tube)
        ' The Select Case has no Case Else, so for any group key not listed below this method
        ' changes nothing, not even the main tube.
        Select Case OutdoorUnitDivision.GroupKey
            Case OutdoorUnitGroupKeys.PAC_B形スーパーWマルチ氷蓄熱, OutdoorUnitGroupKeys.PAC_B形水熱源3WAYマルチ _
               , OutdoorUnitGroupKeys.PAC_B形水熱源2WAYマルチ, OutdoorUnitGroupKeys.PAC_BN形スーパーWマルチ _
               , OutdoorUnitGroupKeys.PAC_BN形スーパーマルチ, OutdoorUnitGroupKeys.PAC_BS形スーパーWマルチ高効率 _
               , OutdoorUnitGroupKeys.PAC_BN1形W3WAY, OutdoorUnitGroupKeys.PAC_E形グリーンマルチ _
               , OutdoorUnitGroupKeys.PAC_UX4_2WAY, OutdoorUnitGroupKeys.PAC_UX4_設備用 _
               , OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル _
               , OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル _
               , OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル _
               , OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル _
               , OutdoorUnitGroupKeys.PAC_UX5_2WAY, OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル _
               , OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル _
               , OutdoorUnitGroupKeys.PAC_ULR5_2WAY, OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル

                isOver30mCoef21Only = True

                ' Follows the main tube's reducer chain. tube1 lies past the first reducer and
                ' tube2 past a second one. The tube1–tube2 reducer is removed before the
                ' main–tube1 one. The cast assumes OutItems(0) is the reducer that
                ' GetTubeConnectObject reported.
                Select Case GetTubeConnectObject(_mainTube, InOutKeys.下流)
                    Case ObjectTypeKeys.レデューサー
                        Dim reduER As Reducer = CType(_mainTube.OutItems(0), Reducer)
                        Dim tube1 As Tube = GetReducerConnectTube(reduER, InOutKeys.下流)
                        If Not tube1 Is Nothing Then
                            If GetTubeConnectObject(tube1, InOutKeys.下流) = ObjectTypeKeys.レデューサー Then
                                Dim reduER2 As Reducer = CType(tube1.OutItems(0), Reducer)
                                Dim tube2 As Tube = GetReducerConnectTube(reduER2, InOutKeys.下流)
                                If tube2 IsNot Nothing Then
                                    RemoveReducer(tube1, tube2)
                                End If
                            End If
                            RemoveReducer(_mainTube, tube1)
                        End If
                End Select

                ' The main tube is reset before the onlyMainTube check, so it is reset even when
                ' onlyMainTube is True.
                _mainTube.SizeUpIndex = 0
                ResetTubeSizeupSpecialFlag(_mainTube)

                ' With onlyMainTube set, the other tubes keep their size-up and the over-30m set
                ' is never built.
                If onlyMainTube Then Return
                over30mTubes = New List(Of Tube)

                If isOver30mCoef21Only = True Then
                    ' Collects, without duplicates, every tube on the connection path of any
                    ' indoor unit whose connect info reports Over30m; the scan below leaves these
                    ' tubes untouched.
                    For Each indoor As IndoorUnit In _indoorUnits
                        Dim cinfo As IndoorUnit.ConnectTubes = indoor.GetConnectInfo
                        If cinfo.Over30m Then
                            For Each t As Tube In cinfo.TubeList
                                If Not over30mTubes.Contains(t) Then
                                    over30mTubes.Add(t)
                                End If
                            Next
                        End If
                    Next
                End If

                Dim pairTubes As New Dictionary(Of Tube, List(Of Tube))
                Dim checkedTube As New List(Of Tube)
                ' Candidates are tubes other than the main tube whose BaseMaster is the same
                ' instance as the main tube's (a reference comparison) and that are currently
                ' SizeUpped.
                For Each t As Tube In _tubes
                    If t Is _mainTube OrElse t.BaseMaster Is Nothing _
                        OrElse t.BaseMaster IsNot _mainTube.BaseMaster OrElse t.SizeUpped = False Then
                        Continue For
                    End If

                    ' When there is more than one outdoor unit, a tube whose InOutKeys.上流 object
                    ' is an outdoor unit keeps its size-up.
                    If _outdoorUnits.Count > 1 AndAlso GetTubeConnectObject(t, InOutKeys.上流) = ObjectTypeKeys.室外機 Then
                        Continue For
                    End If

                    ' over30らの確認
                    If isOver30mCoef21Only Then
                        If over30mTubes.Contains(t) Then Continue For
                    End If

                    ' checkedTube records tubes already reached through a reducer chain, so they
                    ' are not handled again as chain heads. It also keeps each pairTubes key
                    ' unique, so Add cannot throw on a duplicate key.
                    If checkedTube.Contains(t) = False Then
                        checkedTube.Add(t)
                        Select Case GetTubeConnectObject(t, InOutKeys.下流)
                            Case ObjectTypeKeys.レデューサー
                                ' The head tube and its one or two downstream partners are only
                                ' recorded here; reducer removal and the index reset wait for the
                                ' loop at the end.
                                pairTubes.Add(t, New List(Of Tube))
                                Dim reduER As Reducer = CType(t.OutItems(0), Reducer)
                                Dim tube1 As Tube = GetReducerConnectTube(reduER, InOutKeys.下流)
                                If Not tube1 Is Nothing Then
                                    pairTubes(t).Add(tube1)
                                    checkedTube.Add(tube1)
                                    If GetTubeConnectObject(tube1, InOutKeys.下流) = ObjectTypeKeys.レデューサー Then
                                        Dim reduER2 As Reducer = CType(tube1.OutItems(0), Reducer)
                                        Dim tube2 As Tube = GetReducerConnectTube(reduER2, InOutKeys.下流)
                                        If Not tube2 Is Nothing Then
                                            pairTubes(t).Add(tube2)
                                            checkedTube.Add(tube2)
                                        End If
                                    End If
                                End If
                            ' A tube ending at an indoor unit keeps its size-up when it is longer
                            ' than 30. For example, Length 35 is skipped, while Length 25 gets
                            ' SizeUpIndex 0 and its special flags cleared.
                            Case ObjectTypeKeys.室内機
                                If isOver30mCoef21Only Then
                                    If t.Length > 30 Then
                                        Continue For
                                    Else
                                        t.SizeUpIndex = 0
                                        ResetTubeSizeupSpecialFlag(t)
                                    End If
                                End If
                            ' Any other endpoint, such as a branch, is reset directly because
                            ' there is no reducer to remove.
                            Case Else
                                t.SizeUpIndex = 0
                                ResetTubeSizeupSpecialFlag(t)
                        End Select
                    End If

                Next
                ' One partner means a single reducer between key and partner. Two partners means
                ' the reducer between them is removed first, then the one next to the key. Only
                ' the key tube's index and flags are reset here.
                For Each pair As KeyValuePair(Of Tube, List(Of Tube)) In pairTubes
                    If pair.Value.Count = 1 Then
                        RemoveReducer(pair.Key, pair.Value.Item(0))
                    ElseIf pair.Value.Count = 2 Then
                        RemoveReducer(pair.Value.Item(0), pair.Value.Item(1))
                        RemoveReducer(pair.Key, pair.Value.Item(0))
                    End If
                    pair.Key.SizeUpIndex = 0
                    ResetTubeSizeupSpecialFlag(pair.Key)
                Next

        End Select

    End Sub

    ''' <summary>主管を順サイズアップする</summary>
    Public Sub AutoSizeUp_MainTubes(Optional ByVal isCoef12 As Boolean = False)
        If OutdoorUnitDivision Is Nothing OrElse _mainTube Is Nothing Then
            Return
        End If

        ' Clears earlier size-up first, so the pass below always begins from reset tubes.
        ResetSizeUpWithMainTube(False)

        Dim pairTubes As New Dictionary(Of Tube, List(Of Tube))
        For Each t As Tube In _tubes
            If t.BaseMaster Is Nothing Then
                Continue For
            End If
            ' Unlike the reset, this pass includes the main tube itself, compares BaseMaster with
            ' Equals instead of by reference, and does not require SizeUpped.
            If t Is _mainTube OrElse t.BaseMaster.Equals(_mainTube.BaseMaster) Then
                Dim check As Boolean = True
                ' Skips a tube that is already a chain head or a partner in pairTubes, so a chain
                ' is sized up once through its head.
                If pairTubes.ContainsKey(t) Then
                    check = False
                Else
                    For Each tl As List(Of Tube) In pairTubes.Values
                        If tl.Contains(t) Then
                            check = False
                            Exit For
                        End If
                    Next
                End If
                If check Then
                    Dim canSizeUp As Boolean = True
                    ' The main tube is exempt from the outdoor-unit checks. For any other tube, an
                    ' upstream outdoor unit (when there are several outdoor units) or a first
                    ' outgoing Branch with IsConnectOutdoorUnit blocks size-up.
                    If t IsNot _mainTube Then
                        If _outdoorUnits.Count > 1 AndAlso GetTubeConnectObject(t, InOutKeys.上流) = ObjectTypeKeys.室外機 Then
                            canSizeUp = False
                        End If

                        ' The Count check guards OutItems(0) before GetObjectType reads it.
                        If canSizeUp AndAlso t.OutItems.Count > 0 AndAlso GetObjectType(t.OutItems(0)) = ObjectTypeKeys.分岐菅 Then
                            Dim brc As Branch = CType(t.OutItems(0), Branch)
                            If brc.IsConnectOutdoorUnit Then
                                canSizeUp = False
                            End If
                        End If
                    End If
                    If canSizeUp Then
                        Select Case GetTubeConnectObject(t, InOutKeys.下流)
                            Case ObjectTypeKeys.レデューサー
                                Dim reduER As Reducer = CType(t.OutItems(0), Reducer)
                                Dim tube1 As Tube = GetReducerConnectTube(reduER, InOutKeys.下流)
                                ' A reducer whose downstream tube cannot be resolved leaves the
                                ' head tube untouched in this pass, neither recorded nor resized.
                                If Not tube1 Is Nothing Then
                                    pairTubes.Add(t, New List(Of Tube))
                                    pairTubes(t).Add(tube1)
                                    If GetTubeConnectObject(tube1, InOutKeys.下流) = ObjectTypeKeys.レデューサー Then
                                        Dim reduER2 As Reducer = CType(tube1.OutItems(0), Reducer)
                                        Dim tube2 As Tube = GetReducerConnectTube(reduER2, InOutKeys.下流)
                                        If Not tube2 Is Nothing Then
                                            pairTubes(t).Add(tube2)
                                        End If
                                    End If
                                End If
                            Case Else
                                ' The index is zeroed before ChangeSizeUpIndex(True) so each
                                ' size-up starts from 0. With isCoef12 the tube stays at 0.
                                t.SizeUpIndex = 0
                                If Not isCoef12 Then
                                    t.ChangeSizeUpIndex(True)
                                End If
                                ' LineWidth is set to 5 whether or not isCoef12 applied the
                                ' size-up. The cast assumes Shape is an SdoShape.
                                CType(t.Shape, Belsara.DrawingObjects.SdoShape).LineWidth = 5
                        End Select
                    End If
                End If
            End If
        Next

        ' Same chain handling as the reset loop: the farther reducer goes first, then the key tube
        ' is zeroed, cleared and, unless isCoef12, sized up again and drawn with width 5.
        For Each pair As KeyValuePair(Of Tube, List(Of Tube)) In pairTubes
            If pair.Value.Count = 1 Then
                RemoveReducer(pair.Key, pair.Value.Item(0))
            ElseIf pair.Value.Count = 2 Then
                RemoveReducer(pair.Value.Item(0), pair.Value.Item(1))
                RemoveReducer(pair.Key, pair.Value.Item(0))
            End If
            pair.Key.SizeUpIndex = 0
            ResetTubeSizeupSpecialFlag(pair.Key)
            If Not isCoef12 Then
                pair.Key.ChangeSizeUpIndex(True)
            End If
            CType(pair.Key.Shape, Belsara.DrawingObjects.SdoShape).LineWidth = 5
        Next
    End Sub
    'Coef1.6:業者指摘事項(2008/04/25)

    ''' <summary>ΔｔＬのサイズアップを元に戻す</summary>
    Public Sub ResetDelaLSizeUp(Optional ByVal over90 As Boolean = False)
        Dim firstB As Branch
        ' This uses the system's own GroupKey rather than OutdoorUnitDivision.GroupKey. Only the
        ' listed keys continue, and only when GetFirstBranch finds a branch.
        Select Case GroupKey
            Case OutdoorUnitGroupKeys.PAC_UX4_2WAY _
               , OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル _
               , OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用 _
               , OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ _
               , OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル _
               , OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル _
               , OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル _
               , OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル _
               , OutdoorUnitGroupKeys.PAC_UX5_2WAY _
               , OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル _
               , OutdoorUnitGroupKeys.PAC_UXPR5_2WAY _
               , OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル _
               , OutdoorUnitGroupKeys.PAC_ULR5_2WAY _
               , OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                firstB = GetFirstBranch()
                If firstB Is Nothing Then Return
            Case Else
                Return

        End Select

        ' Same over-30m collection as in ResetSizeUpWithMainTube; every tube in it keeps its
        ' size-up.
        Dim over30m As New List(Of Tube)

        For Each indoor As IndoorUnit In _indoorUnits
            Dim cinfo As IndoorUnit.ConnectTubes = indoor.GetConnectInfo
            If cinfo.Over30m Then
                For Each t As Tube In cinfo.TubeList
                    If Not over30m.Contains(t) Then
                        over30m.Add(t)
                    End If
                Next
            End If
        Next

        ' リセット対象検索
        For Each id As IndoorUnit In _indoorUnits
            ' GetTopConnectedTubes gives the tubes connecting this unit and firstB; the list is
            ' reversed before the scan.
            Dim tlist As List(Of Tube) = GetTopConnectedTubes(id, firstB)
            tlist.Reverse()
            ' ペア配管
            Dim pairTubes As New Dictionary(Of Tube, Tube)

            ' checkedTube and pairTubes are rebuilt for each indoor unit, so a tube shared by
            ' several units is evaluated again for each one.
            Dim checkedTube As New List(Of Tube)
            For Each t As Tube In tlist
                If t Is _mainTube Then Continue For
                If checkedTube.Contains(t) = False Then
                    If t.SizeUpped Then
                        Dim canReset As Boolean = True
                        ' A tube flagged SizeUpedByMain50 is never reset here.
                        If t.SizeUpedByMain50 Then
                            canReset = False
                        End If
                        ' With over90, tubes sharing the main tube's BaseMaster instance keep
                        ' their size-up.
                        If canReset AndAlso t.BaseMaster IsNot Nothing AndAlso t.BaseMaster Is _mainTube.BaseMaster Then
                            If over90 Then
                                canReset = False
                            End If
                        End If

                        If over30m.Contains(t) Then
                            canReset = False
                        End If

                        If canReset Then
                            Select Case GetTubeConnectObject(t, InOutKeys.下流)
                                Case ObjectTypeKeys.室内機
                                    ' As in the other reset, an indoor-unit tube longer than 30
                                    ' keeps its size-up.
                                    If t.Length > 30 Then
                                        canReset = False
                                    End If
                                Case ObjectTypeKeys.レデューサー
                                    'ΔｔＬ-> 75 -> ΔｔＬと連続していればΔLに入らず減径している

                                    If t.SizeUpedByDeltaL Then
                                        Dim red As Reducer = CType(t.OutItems(0), Reducer)
                                        Dim nt As Tube = GetReducerConnectTube(red, InOutKeys.下流)
                                        If nt IsNot Nothing Then
                                            pairTubes.Add(t, nt)
                                            checkedTube.Add(nt)
                                            canReset = False
                                        End If
                                    End If
                            End Select

                        End If

                        If canReset Then
                            t.SizeUpIndex = 0
                            ResetTubeSizeupSpecialFlag(t)
                        End If

                    End If

                End If

                ' Every visited tube is marked, including those that were skipped, so a later
                ' occurrence in the same list is ignored.
                checkedTube.Add(t)

            Next

            ' Reducer removal happens after the scan of this unit's list, then the head tube's
            ' index and flags are cleared; the downstream tube is not reset.
            For Each r As KeyValuePair(Of Tube, Tube) In pairTubes
                RemoveReducer(r.Key, r.Value)
                r.Key.SizeUpIndex = 0
                ResetTubeSizeupSpecialFlag(r.Key)
            Next

        Next

    End Sub

#End Region

End Class
End Namespace
