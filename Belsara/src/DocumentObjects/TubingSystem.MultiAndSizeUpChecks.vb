' Checks and classifies a tubing system by its outdoor unit group and its indoor unit mix, and
' drives the automatic tube size-up. The check methods read the shared state OutdoorUnitDivision,
' _mainTube, _outdoorUnits, _indoorUnits and _lengthCheckItems, and return flags.
' RefreshAllAutoSizeUp combines those flags into one size-up action and then refreshes branches,
' connections and model numbers. The indoor-conflict check and ShowSizeUpMessage report to the
' user through modal message boxes. The GHP methods map a group key and the indoor units to a
' capacity rate or a TseriesGHPType, and GetAddChargeValue is a fixed lookup by liquid pipe size.
Imports Talvato.SpgGlobalModule
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects

Namespace DocumentObjects

    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region " Fields "

#End Region


#Region " Methods "
        ''' <summary>
        ''' G-T1、G-T1マルチで最小比率が変わる一律の設定であれば、落とし込み時に反映されるようにする
        ''' </summary>
        ''' <param name="normalRate"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetGHP_WmultiMinimunCapacityRate(ByVal normalRate As Double) As Double
            ' The default result is normalRate, and it is returned unchanged unless every
            ' condition below holds.
            Dim minimumRate As Double = normalRate

            ' Applies only to a GHP division that allows at most two outdoor units and has exactly
            ' two placed. AndAlso short-circuits, so a Nothing division never reaches the property
            ' reads.
            If OutdoorUnitDivision IsNot Nothing AndAlso OutdoorUnitDivision.Type = EnergyTypes.GHP _
                AndAlso OutdoorUnitDivision.MaxOutdoorUnits = 2 _
                AndAlso _outdoorUnits.Count = 2 Then
                ' The rate is changed only if at least one of the two units has a special action
                ' key other than None. The loop stops at the first such unit.
                Dim hasSpecialAction As Boolean = False
                For Each outdoor As OutdoorUnit In _outdoorUnits
                    If outdoor.Master.SpecialActionKey <> OutdoorUnitSpecialActionKeys.None Then
                        hasSpecialAction = True
                        Exit For
                    End If
                Next
                If hasSpecialAction Then
                    ' A minimumCapacity of 0 means "not yet set", so a unit whose cooling capacity
                    ' is 0 lets the next unit's capacity become the minimum.
                    Dim minimumCapacity As Double = 0, maxCapacity As Double = 0
                    For Each outdoor As OutdoorUnit In _outdoorUnits
                        Dim capacity As Double = CDbl(outdoor.GetCapacity(CoolHeatKeys.冷房))
                        maxCapacity += capacity
                        If minimumCapacity = 0 Then
                            minimumCapacity = capacity
                        ElseIf capacity < minimumCapacity Then
                            minimumCapacity = capacity
                        End If
                    Next
                    ' Guards against division by zero when both capacities are 0.
                    If minimumCapacity <> 0 AndAlso maxCapacity <> 0 Then
                        ' This is half the smaller unit's share of the total cooling capacity, in
                        ' percent. For example, capacities 45 and 56 give 45 / 2 / 101 * 100 ≈
                        ' 22.28.
                        minimumRate = minimumCapacity / 2 / maxCapacity * 100
                    End If
                End If
            End If
            Return minimumRate
        End Function

        ''' <summary>
        ''' T1マルチ室内機の組み合わせチェック
        ''' </summary>
        ''' <param name="eShapes"></param>
        ''' <remarks></remarks>
        Public Function Check_T1Multi_IndoorUnitConflicts(ByVal eShapes As SdoShapeCollection) As Boolean

            ' An empty string means no conflict. The first message found ends both loops, so at
            ' most one message is shown.
            Dim c_msg As String = ""

            For Each sdo As SdoShape In eShapes       '選択されている図形を解析する。

                ' Shapes whose Tag is not a ShapeTagItem are skipped. The category comes from a
                ' FixedIndoorUnit's division or from a FixedIndoorUnitDivision directly, and any
                ' other item leaves None and is skipped.
                If TypeOf sdo.Tag Is ShapeTagItem Then
                    Dim tagItem As ShapeTagItem = DirectCast(sdo.Tag, ShapeTagItem)
                    Dim indoorControlKey As IndoorUnitCategoryKeys = IndoorUnitCategoryKeys.None

                    If TypeOf tagItem.Item Is FixedIndoorUnit Then
                        Dim ciu As FixedIndoorUnit = DirectCast(tagItem.Item, FixedIndoorUnit)
                        indoorControlKey = ciu.Division.CategoryKey

                    ElseIf TypeOf tagItem.Item Is FixedIndoorUnitDivision Then
                        Dim ciu As FixedIndoorUnitDivision = DirectCast(tagItem.Item, FixedIndoorUnitDivision)
                        indoorControlKey = ciu.CategoryKey

                    End If

                    If indoorControlKey <> IndoorUnitCategoryKeys.None Then
                        ' The selected category is compared against every indoor unit already in
                        ' this system.
                        For Each indoor As IndoorUnit In IndoorUnits
                            ' The rule works in both directions: 直膨コイル付外気処理ユニット and the two
                            ' ハイフレッシュ categories cannot join a system holding either クリーンＰＡＣ
                            ' category, and the reverse also applies.
                            Select Case indoorControlKey
                                Case IndoorUnitCategoryKeys.直膨コイル付外気処理ユニット
                                    If indoor.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.クリーンＰＡＣ_吸込一体形 _
                                            OrElse indoor.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.クリーンＰＡＣ_壁下吸込形 Then
                                        c_msg = "直膨コイル付外気処理ユニットは、クリーンエアコンとは組み合わせできません。"
                                    End If

                                Case IndoorUnitCategoryKeys.床置形ハイフレッシュ, _
                                     IndoorUnitCategoryKeys.天井埋込形ハイフレッシュ
                                    If indoor.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.クリーンＰＡＣ_吸込一体形 _
                                            OrElse indoor.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.クリーンＰＡＣ_壁下吸込形 Then
                                        c_msg = "ハイフレッシュタイプは、クリーンエアコンとは組み合わせできません。"
                                    End If

                                Case IndoorUnitCategoryKeys.クリーンＰＡＣ_吸込一体形, _
                                     IndoorUnitCategoryKeys.クリーンＰＡＣ_壁下吸込形
                                    If indoor.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.直膨コイル付外気処理ユニット Then
                                        c_msg = "クリーンエアコンは、直膨コイル付外気処理ユニットとは組み合わせできません。"

                                    ElseIf indoor.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.床置形ハイフレッシュ _
                                            OrElse indoor.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.天井埋込形ハイフレッシュ Then
                                        c_msg = "クリーンエアコンは、ハイフレッシュタイプとは組み合わせできません。"

                                    End If

                            End Select

                            If c_msg <> "" Then
                                Exit For
                            End If

                        Next
                    End If
                End If
                If c_msg <> "" Then
                    Exit For
                End If
            Next

            ' Returns False after showing the warning. True means no conflict was found, which
            ' includes an empty shape collection.
            If c_msg <> "" Then
                MessageBox.Show(c_msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return False
            End If

            Return True

        End Function

        ''' <summary>
        ''' T2マルチKXをT1機器での室内機を組み合わせている場合にバージョンをT1にする処理を追加
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTseriesMultitType() As TseriesGHPType
            ' TseriesGHPType.none is returned when no group rule matches, or when a multi group
            ' has no indoor units.
            Dim ghpt As TseriesGHPType = TseriesGHPType.none

            Dim isT2ghp As Boolean = False

            ' OutdoorUnitDivision is read without a Nothing check, so it must be set before this
            ' is called. isT2ghp marks the multi groups whose result depends on the indoor units.
            Select Case OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.GHP_T1マルチ, OutdoorUnitGroupKeys.GHP_T1マルチ_リニューアル
                    isT2ghp = True
                Case OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ, OutdoorUnitGroupKeys.GHP_T1_3Wayマルチ_リニューアル
                    isT2ghp = True
                Case OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル, OutdoorUnitGroupKeys.GHP_S3_HiPowerエクセル_リニューアル
                    isT2ghp = True
                Case OutdoorUnitGroupKeys.GHP_T2マルチ, OutdoorUnitGroupKeys.GHP_T2マルチ_リニューアル, _
                        OutdoorUnitGroupKeys.GHP_U1マルチ, OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル
                    isT2ghp = True
                Case OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム, OutdoorUnitGroupKeys.GHP_EP_ハイブリッド_リニューアル
                    isT2ghp = True
                Case OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル
                    isT2ghp = True
                Case Else
            End Select

            ' Single, large-capacity, S3 エクセルプラス and 大空間 groups return a fixed type regardless of
            ' the indoor units.
            Select Case OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.GHP_T1シングル, OutdoorUnitGroupKeys.GHP_T1シングル_リニューアル
                    Return TseriesGHPType.System4
                Case OutdoorUnitGroupKeys.GHP_T2シングル, OutdoorUnitGroupKeys.GHP_T2シングル_リニューアル,
                    OutdoorUnitGroupKeys.GHP_U1シングル, OutdoorUnitGroupKeys.GHP_U1シングル_リニューアル
                    Return TseriesGHPType.System4
                Case OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル, OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル_リニューアル
                    Return TseriesGHPType.System4
                Case Else

            End Select

            Select Case OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.GHP_T1大容量, OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル
                    Return TseriesGHPType.System5
                Case OutdoorUnitGroupKeys.GHP_T2大容量, OutdoorUnitGroupKeys.GHP_T2大容量_リニューアル,
                         OutdoorUnitGroupKeys.GHP_U1大容量, OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル
                    Return TseriesGHPType.System5
                Case OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量, OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル
                    Return TseriesGHPType.System5
                Case Else

            End Select

            If OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_S3_エクセルプラス OrElse _
                     OutdoorUnitDivision.GroupKey = OutdoorUnitGroupKeys.GHP_S3エクセルプラス_リニューアル Then
                Return TseriesGHPType.System8
            End If

            Select Case OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.GHP_T1大空間,
                    OutdoorUnitGroupKeys.GHP_T2大空間,
                    OutdoorUnitGroupKeys.GHP_T2大空間_リニューアル
                    Return TseriesGHPType.大空間
                Case Else

            End Select
            ' Only the multi groups flagged above, with at least one indoor unit, reach the indoor
            ' classification.
            If isT2ghp AndAlso IndoorUnits.Count > 0 Then
                Dim highFresh As Boolean = False
                Dim directCoil As Boolean = False
                Dim direct71 As Boolean = False
                Dim direct73 As Boolean = False
                Dim buildin As Boolean = False
                Dim indoor As IndoorUnit

                ' Once a 直膨コイル付外気処理ユニット or a high-fresh unit has been seen, the size flags stop
                ' being updated for it and for all later units.
                For Each indoor In IndoorUnits
                    If indoor.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.直膨コイル付外気処理ユニット Then
                        directCoil = True
                    End If
                    If indoor.MasterDivision.HighFreshFlg = True Then
                        highFresh = True
                    End If

                    If directCoil = False AndAlso highFresh = False Then
                        ' Size 140 counts as buildin for 壁ビルトイン形 and as direct73 otherwise. Sizes
                        ' above 160 count as direct71, and every other size (for example 56 or
                        ' 160) counts as direct73.
                        If indoor.Master.UnitSize = 140 Then
                            If indoor.MasterDivision.CategoryKey = IndoorUnitCategoryKeys.壁ビルトイン形 Then
                                buildin = True
                            Else
                                direct73 = True
                            End If
                        ElseIf indoor.Master.UnitSize > 160 Then
                            direct71 = True
                        Else
                            direct73 = True
                        End If

                    End If
                Next

                ' The first true case wins, in the order highFresh, directCoil, buildin, direct71,
                ' direct73. For example, units of size 224 and 56 give System3, a lone 224 gives
                ' System2, and a lone 56 gives System1.
                Select Case True
                    Case highFresh
                        ghpt = TseriesGHPType.System6
                    Case directCoil
                        ghpt = TseriesGHPType.System7
                    Case buildin
                        If direct73 Then
                            ghpt = TseriesGHPType.System3
                        Else
                            ghpt = TseriesGHPType.System2
                        End If
                    Case direct71
                        If direct73 Then
                            ghpt = TseriesGHPType.System3
                        Else
                            ghpt = TseriesGHPType.System2
                        End If
                    Case direct73
                        ghpt = TseriesGHPType.System1
                End Select
            End If

            Return ghpt
        End Function

#Region "リサイクル"

        ''' <summary>
        ''' 追加充填量の取得
        ''' </summary>
        ''' <param name="liquidPipeSize">液側配管サイズ</param>
        ''' <returns>追加充填量</returns>
        ''' <remarks></remarks>
        Public Function GetAddChargeValue(ByVal liquidPipeSize As Decimal) As Decimal
            ' Sizes must match exactly as Decimal, and each table value is divided by 1000. For
            ' example, 12.7 returns 0.128, and any unlisted size returns 0.
            Select Case liquidPipeSize
                Case 6.35D
                    Return 26D / 1000
                Case 9.52D
                    Return 56D / 1000
                Case 12.7D
                    Return 128D / 1000
                Case 15.88D
                    Return 185D / 1000
                Case 19.05D
                    Return 259D / 1000
                Case 22.22D
                    Return 366D / 1000
                Case 25.4D
                    Return 456D / 1000
                Case Else
                    Return 0D
            End Select
        End Function

#End Region

#End Region

        Public Function Check_MainLength50mOver() As Boolean
            ' The main run is compared with this 50 using a strict greater-than.
            Dim inAlertLength As Double = 50
            Dim mainLength As Double = 0

            ' Without a division or a main tube, the result is False.
            If OutdoorUnitDivision Is Nothing OrElse _mainTube Is Nothing Then
                Return False
            End If

            ' Only the listed PAC groups are checked, and every other group returns False.
            Select Case OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.PAC_B形スーパーWマルチ氷蓄熱, OutdoorUnitGroupKeys.PAC_B形水熱源3WAYマルチ, _
                    OutdoorUnitGroupKeys.PAC_B形水熱源2WAYマルチ, OutdoorUnitGroupKeys.PAC_BN形スーパーWマルチ, _
                    OutdoorUnitGroupKeys.PAC_BS形スーパーWマルチ高効率, OutdoorUnitGroupKeys.PAC_BN1形W3WAY, _
                    OutdoorUnitGroupKeys.PAC_E形グリーンマルチ, _
                    OutdoorUnitGroupKeys.PAC_UX4_2WAY, OutdoorUnitGroupKeys.PAC_UX4_設備用, _
                    OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル, _
                    OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, _
                    OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, _
                    OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル, _
                    OutdoorUnitGroupKeys.PAC_UX5_2WAY, OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, _
                    OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, _
                    OutdoorUnitGroupKeys.PAC_ULR5_2WAY, OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル

                Case Else
                    Return False
            End Select

            ' When a reducer directly follows the main tube, the tube after the reducer is added
            ' to the main length. mainTube then moves to that tube, so the branch lookup starts
            ' past the reducer.
            Dim mainTube As Tube = _mainTube
            mainLength = mainTube.Length
            If mainTube.OutItems.Count > 0 AndAlso GetObjectType(mainTube.OutItems(0)) = ObjectTypeKeys.レデューサー Then
                Dim mainReducer As Reducer = CType(mainTube.OutItems(0), Reducer)
                If mainReducer.OutItems.Count > 0 AndAlso GetObjectType(mainReducer.OutItems(0)) = ObjectTypeKeys.配管 Then
                    mainLength = mainLength + CType(mainReducer.OutItems(0), Tube).Length
                    mainTube = CType(mainReducer.OutItems(0), Tube)
                End If
            End If
            ' Indoor paths are measured only when the first item after the main run is a branch.
            ' Otherwise the main length alone is compared with 50.
            If mainTube.OutItems.Count > 0 AndAlso GetObjectType(mainTube.OutItems(0)) = ObjectTypeKeys.分岐菅 Then
                Dim firstBranch As Branch = CType(mainTube.OutItems(0), Branch)
                Dim deltaL As Double = 0
                For Each indoor As IndoorUnit In _indoorUnits
                    Dim length As Double = 0
                    firstBranch = CType(mainTube.OutItems(0), Branch)
                    ' For each indoor unit, this sums the tubes on its path from the first branch
                    ' that share the main tube's BaseMaster. Tubes whose first output is an indoor
                    ' unit or a 電磁弁 are left out.
                    For Each t As Tube In GetTopConnectedTubes(indoor, firstBranch)
                        If t.BaseMaster IsNot Nothing AndAlso t.BaseMaster.Equals(mainTube.BaseMaster) AndAlso t.OutItems.Count > 0 Then
                            Select Case GetObjectType(t.OutItems(0))
                                Case ObjectTypeKeys.室内機, ObjectTypeKeys.電磁弁
                                Case Else
                                    length += t.Length
                            End Select
                        End If
                    Next
                    ' Returns True as soon as one indoor path pushes the total past 50. For
                    ' example, a main length of 30 plus a path of 25 gives 55.
                    If mainLength + length > inAlertLength Then
                        Return True
                    End If
                    ' deltaL keeps the longest indoor path, and it is added to the main length
                    ' after the loop.
                    deltaL = Math.Max(deltaL, length)
                Next
                mainLength = mainLength + deltaL
            End If
            Return mainLength > inAlertLength

        End Function


        ''' <summary>
        ''' 繰り返し配管の自動サイズアップ
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub RefreshAllAutoSizeUp(Optional ByVal isFileOpen As Boolean = False)
            ' With no division or main tube, nothing is sized up or reset, and the refresh calls
            ' at the end are also skipped.
            If OutdoorUnitDivision Is Nothing OrElse _mainTube Is Nothing Then
                Exit Sub
            End If
            'サイズアップの種類
            'A  相当長計算結果 > 90m　かつ　ΔL40mを越えているシステム
            'B  室内機－主配管最長 > 50m　且つ加入する事により　それぞれの必要長さを超える室内機（台数）がある。
            'C  加入する事により　それぞれの係数　12mを超える室内機（台数）がある。

            Dim isOver90 As Boolean  'A条件  相当長>90 Over90
            Dim isDeltaOver40 As Boolean  'ΔL40m
            Dim mainOver50 As Boolean  'B  室内機－主配管最長 > 50m　且つ加入する事により　それぞれの必要長さを超える室内機（台数）がある。
            Dim SigmaOver12 As Boolean  ''C  加入する事により　それぞれの係数　12mを超える室内機（台数）がある。

            ' isOver90 is the negation of the equivalent-length check, so it is True when that
            ' check fails.
            isOver90 = Not Me.ErrorCheck_EquivTubingLength(False)
            isDeltaOver40 = CheckLength_DeltaLOver40m()
            mainOver50 = Check_MainLength50mOver()
            SigmaOver12 = CheckCoef_Over12()

            ' The first matching case wins, so an equivalent-length failure takes precedence over
            ' all the other conditions.
            Select Case True
                Case isOver90

                    'A  相当長計算結果 > 90m　かつ　ΔL40mを越えているシステム
                    If Not isFileOpen Then
                        ' Messages are suppressed when isFileOpen is True, so opening a file
                        ' recomputes size-ups without prompts. ShowSizeUpMessage also stays silent
                        ' once the main tube is already sized up.
                        ShowSizeUpMessage(SizeUpKinds.相当長90超)
                    End If
                    ' Main tubes are always sized up in this case. The ΔL size-up is then applied
                    ' or reset depending on the ΔL check, with True passed to the reset.
                    AutoSizeUp_MainTubes(False)
                    If isDeltaOver40 Then
                        AutoSizeUp_DeltaL40(isOver90, False, False)
                    Else
                        ResetDelaLSizeUp(True)
                    End If
                Case isOver90 AndAlso Not SigmaOver12 AndAlso Not mainOver50 AndAlso Not isDeltaOver40

                ' The main-over-50 size-up runs only when ΔL is not over 40. The ΔL size-up is
                ' reset first, and then tubes are sized up using the SigmaOver12 flag.
                Case Not isOver90 AndAlso mainOver50 AndAlso Not isDeltaOver40
                    ResetDelaLSizeUp(False)
                    If Not isFileOpen Then
                        ShowSizeUpMessage(SizeUpKinds.主配管50超)
                    End If
                    AutoSizeUpByMainTubeLengthOver50meter(SigmaOver12)

                ' Reached only when the equivalent length is within limits, so False is passed as
                ' the first argument.
                Case isDeltaOver40

                    'B  室内機－主配管最長 > 50m　且つ加入する事により　それぞれの必要長さを超える室内機（台数）がある場合
                    AutoSizeUp_DeltaL40(False, mainOver50, SigmaOver12)

                ' When no condition holds, both the main-tube and the ΔL size-ups are reset.
                Case Else
                    ResetSizeUpWithMainTube(False)
                    ResetDelaLSizeUp(False)

            End Select

            ' Runs after every size-up path, so branches, connections and model numbers reflect
            ' the current tube sizes.
            RefreshBranch()
            RefreshConnections()
            RefreshModelNumbers()
        End Sub
        Public Function CheckLength_DeltaLOver40m() As Boolean
            ' Each early Exit Function returns the default False.
            Dim isOverAlert As Boolean = False

            If OutdoorUnitDivision Is Nothing OrElse _mainTube Is Nothing Then
                Exit Function
            End If

            ' ΔL needs at least two indoor units, so one unit or none gives False.
            If _indoorUnits.Count <= 1 Then
                Exit Function
            End If


            ' Only the listed PAC groups are checked, and every other group returns False.
            Select Case OutdoorUnitDivision.GroupKey
                Case OutdoorUnitGroupKeys.PAC_UX4_2WAY, OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル, _
                     OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル, _
                    OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ, OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル, OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル,
                        OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル, _
                        OutdoorUnitGroupKeys.PAC_UX5_2WAY, OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_UXPR5_2WAY, OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル, OutdoorUnitGroupKeys.PAC_ULR5_2WAY
                Case Else
                    Exit Function
            End Select


            Dim baseDeltaLValue As Double = OutdoorUnitDivision.AlertFirstBranchLongestShortest
            baseDeltaLValue = 40D
            ' Compares the stored 第一分岐から最長最短 value with 40, and a missing entry gives False. For
            ' example, 40 gives False while 40.5 gives True.
            If _lengthCheckItems.ContainsKey(TubingLengthCheckItemKeys.第一分岐から最長最短) _
                    AndAlso _lengthCheckItems(TubingLengthCheckItemKeys.第一分岐から最長最短).Value > baseDeltaLValue Then
                isOverAlert = True
            End If

            Return isOverAlert
        End Function
        Public Function CheckCoef_Over12() As Boolean

            Dim isErrorLiquid As Boolean = False

            Return isErrorLiquid

        End Function

        Public Sub ShowSizeUpMessage(ByVal kind As SizeUpKinds)
            ' No message is shown when there is no main tube or it is already sized up, so a
            ' repeated refresh does not show the warning again.
            If _mainTube Is Nothing OrElse _mainTube.SizeUpped Then
                Exit Sub
            End If

            ' Texts come from TextManager by id, with "|" replaced by line breaks. Each kind
            ' appends the shared detail text 7270, and kinds not listed here show nothing.
            Select Case kind
                Case SizeUpKinds.相当長90超
                    Dim message As String = _root.TextManager.GetText(23700)
                    Dim str As String = _root.TextManager.GetText(23701)
                    str &= vbCrLf & vbCrLf & _root.TextManager.GetText(7270).Replace("|", vbCrLf)
                    MessageBox.Show(message & vbCrLf & str, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Case SizeUpKinds.主配管50超
                    Dim message As String = _root.TextManager.GetText(7269).Replace("|", vbCrLf)
                    Dim messageDetail As String = _root.TextManager.GetText(7270).Replace("|", vbCrLf)
                    MessageBox.Show(message & vbCrLf & vbCrLf & messageDetail, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Case SizeUpKinds.係数12超
                    Dim message As String = _root.TextManager.GetText(7272).Replace("|", vbCrLf)
                    Dim messageDetail As String = _root.TextManager.GetText(7270).Replace("|", vbCrLf)
                    MessageBox.Show(message & vbCrLf & vbCrLf & messageDetail, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Case Else
                    Exit Sub
            End Select

        End Sub

    End Class

End Namespace
