' Checks each tube's existing renewal pipe sizes against an allowed range and counts the tubes
' that fail, but only in renewal mode. The three system-wide length conditions are computed once
' before the loop. For each tube, a range comes from the fixed size-range table: the lower bound
' depends on those conditions, the outdoor unit group and the tube's size-up flags, and the upper
' bound is always the table maximum. Each gas, liquid and discharge size is parsed from its text
' and sets a mismatch flag and an "o"/"x" display string. The 1600 counters split the error count
' between two tube sets.
Option Strict On

Imports Talvato.SpgGlobalModule
Imports Belsara.FixedDataObjects

Namespace DocumentObjects
    ''' <summary>図面詳細配管系統</summary>
    Partial Friend Class TubingSystem
        Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

        ''' <summary>
        ''' 図面詳細配管系統の計算管のリクエストを行う
        ''' </summary>
        Public Sub TubeJudgement()
            ' サイズエラー数をクリア
            TubingSizeErrorCount = 0
            ' All counters are reset first so repeated calls do not accumulate errors from earlier
            ' runs.
            Eq1600TubingSizeErrorCount1 = 0 '1600対策
            Eq1600TubingSizeErrorCount2 = 0 '1600対策

            ' In any other mode the counters stay at zero and no tube flags or texts are touched.
            If OperationMode = OperationModeKeys.リニューアル Then

                '配管長さチェック(合計長さ)
                Dim len90mOver As Boolean = Not Me.ErrorCheck_EquivTubingLength(False)
                ' 主管50m超過
                Dim lenOver50m As Boolean = Me.Check_MainLength50mOver()

                'DELTA_Lによる逆止弁ろう付け付属位置変更　2011/04/08
                '相当長 90m以下でも、残り配管長 40m超過の場合 逆止弁ろう付け付属増　よってサイズアップ
                Dim lenOverDelta As Boolean = Me.CheckLength_DeltaLOver40m()

                ' Runs before the loop so that Eq1600Tubes1 is current when errors are split
                ' between the two 1600 counters.
                If Me.IsUXEquipment1600 Then Me.RefreshEq1600TubesAndBranches() '1600対策

                For Each t As Tube In Me._tubes
                    ' The allowed range is looked up per tube, using both this system and the
                    ' tube.
                    Dim spec As FixedTubingSizePossibleRange.SpecType = FixedDatas.TubingSizePossibleRange.GetPossibleRange(Me, t)

                    '配管長さチェック（length over 30m)
                    If Me.LengthCheckItems.Count = 0 Then
                        'メソッドの外でExcel計算していない時（時系列４役）
                        Me.RefreshResult()
                    End If

                    '適正配管を求める
                    Dim tubeSize As Double = 0 '都合で初期値設定
                    ' The lower bounds start at the over-90m values when
                    ' ErrorCheck_EquivTubingLength(False) returned False, and at the base minimums
                    ' otherwise.
                    Dim gasMinLen90m As Double = If(len90mOver, spec.GasOver90m, spec.GasMin)
                    Dim liqMinLen90m As Double = If(len90mOver, spec.LiquidOver90m, spec.LiquidMin)
                    ' Despite the 30m names, these hold the table maximums and act as the upper
                    ' bounds for every tube.
                    Dim gasMinLen30m As Double = spec.GasMax
                    Dim liqMinLen30m As Double = spec.LiquidMax

                    ' Tubes without a Master skip all group-specific adjustments and keep the
                    ' bounds chosen above.
                    If t.Master IsNot Nothing Then

                        Select Case Me.OutdoorUnitDivision.GroupKey
                            Case OutdoorUnitGroupKeys.GHP_T1シングル_リニューアル,
                                 OutdoorUnitGroupKeys.GHP_T1マルチ_リニューアル,
                                 OutdoorUnitGroupKeys.GHP_T1大容量_リニューアル,
                                 OutdoorUnitGroupKeys.GHP_U1マルチ_リニューアル,
                                 OutdoorUnitGroupKeys.GHP_U1シングル_リニューアル,
                                 OutdoorUnitGroupKeys.GHP_U1大容量_リニューアル,
                                 OutdoorUnitGroupKeys.GHP_U1ハイパワープラスマルチ_リニューアル,
                                 OutdoorUnitGroupKeys.GHP_U1ハイパワープラスシングル_リニューアル,
                                 OutdoorUnitGroupKeys.GHP_U1ハイパワープラス大容量_リニューアル,
                                 OutdoorUnitGroupKeys.PAC_UX4_2WAY_リニューアル,
                                 OutdoorUnitGroupKeys.PAC_UX4_設備用_リニューアル,
                                 OutdoorUnitGroupKeys.PAC_UXK_2WAY_寒冷地用_リニューアル,
                                 OutdoorUnitGroupKeys.PAC_UL4_標準ビル用マルチ_リニューアル,
                                 OutdoorUnitGroupKeys.PAC_UX4_標準ビル用マルチ_リニューアル,
                                 OutdoorUnitGroupKeys.PAC_UXP4_高効率ビル用マルチ_リニューアル,
                                 OutdoorUnitGroupKeys.PAC_UX5_2WAY_リニューアル,
                                 OutdoorUnitGroupKeys.PAC_UXPR5_2WAY_リニューアル,
                                 OutdoorUnitGroupKeys.PAC_ULR5_2WAY_リニューアル
                                ' When the total length is over 90m, only tubes flagged SizeUpped
                                ' keep the raised bounds; all others fall back to the base
                                ' minimums.
                                If len90mOver Then
                                    'サイズアップされていなければ元に戻す。
                                    If t.SizeUpped = False Then
                                        gasMinLen90m = spec.GasMin
                                        liqMinLen90m = spec.LiquidMin
                                    End If
                                Else
                                    ' The 50m main-pipe condition takes precedence, so the delta-L
                                    ' condition is only consulted when the main pipe is not over
                                    ' 50m.
                                    If lenOver50m Then
                                        '計算書　主管50m超過
                                        '２．１８表
                                        If t.SizeUpedByDelta Then
                                            '逆止弁付き２分岐がサイズ多い場合
                                            If t.SizeUpped Then
                                                '配管サイズ  適正配管(R1)　10以下
                                                gasMinLen90m = spec.GasOver90m
                                                liqMinLen90m = spec.LiquidOver90m
                                            Else
                                                'reset行う
                                                gasMinLen90m = spec.GasMin
                                                liqMinLen90m = spec.LiquidMin
                                            End If
                                        Else
                                            '逆止弁付き２分岐がサイズアップした場合
                                            If t.SizeUpped Then
                                                '適正配管(R1) 10以下
                                                gasMinLen90m = spec.GasOver90m '90m以下適正配管
                                                ' In this branch only the gas bound is raised; the
                                                ' liquid bound stays at its base minimum.
                                                liqMinLen90m = spec.LiquidMin
                                            Else
                                                '90m以下適正配管
                                                gasMinLen90m = spec.GasMin
                                                liqMinLen90m = spec.LiquidMin
                                            End If
                                        End If

                                    ElseIf lenOverDelta Then
                                        ' Under the delta-L condition, a size-upped tube gets both
                                        ' raised bounds, and any other tube gets both base
                                        ' minimums.
                                        If t.SizeUpped Then
                                            gasMinLen90m = spec.GasOver90m
                                            liqMinLen90m = spec.LiquidOver90m
                                        Else
                                            gasMinLen90m = spec.GasMin
                                            liqMinLen90m = spec.LiquidMin
                                        End If
                                    End If

                                End If

                                'サイズアップされているか判断
                                If t.OutItems.Count > 0 AndAlso TypeOf t.OutItems(0) Is IndoorUnit Then
                                    ' For tubes whose first outgoing item is an indoor unit, this
                                    ' block overrides every choice above. A tube over 30m that is
                                    ' size-upped raises each bound only where the over-90m value
                                    ' is larger; otherwise the earlier value stands. Every other
                                    ' such tube reverts to the base minimums.
                                    If t.Length > 30 AndAlso t.SizeUpped Then
                                        'サイズアップされている時
                                        '比較する値をサイズアップする
                                        If spec.GasMin < spec.GasOver90m Then gasMinLen90m = spec.GasOver90m
                                        If spec.LiquidMin < spec.LiquidOver90m Then liqMinLen90m = spec.LiquidOver90m
                                    Else
                                        gasMinLen90m = spec.GasMin
                                        liqMinLen90m = spec.LiquidMin
                                    End If
                                End If
                        End Select
                    End If

                    '２．９表　室外機も６４．０の時
                    If Me.IsOutdoorUnitConnectTube(t) Then
                        ' Tubes connected to the outdoor unit always use the base minimums,
                        ' whatever the length conditions decided.
                        gasMinLen90m = spec.GasMin
                        liqMinLen90m = spec.LiquidMin
                    End If

                    ' Equal lower and upper bounds mean only one size is allowed.
                    Dim isSingleMinGasLen90m As Boolean = gasMinLen90m = gasMinLen30m

                    '判定値を作成し、エラー状態にセットする
                    If t.RenewalGazPipe.Length > 0 AndAlso Double.TryParse(t.RenewalGazPipe, tubeSize) Then
                        If isSingleMinGasLen90m Then
                            ' With a single allowed size, any other value is a mismatch.
                            t.gazNoMach = tubeSize <> gasMinLen90m
                        Else
                            ' Otherwise the size must lie within the inclusive range from the
                            ' lower to the upper bound.
                            t.gazNoMach = tubeSize < gasMinLen90m OrElse tubeSize > gasMinLen30m
                        End If


                        ' Four-character sizes get an extra space so they line up with
                        ' five-character ones. For example, "9.52" gives "o  9.52" and "15.88"
                        ' gives "o 15.88", both seven characters long.
                        t.textG = If(tubeSize >= gasMinLen90m AndAlso tubeSize <= gasMinLen30m, "o ", "x ")
                        If t.RenewalGazPipe.Length = 4 Then
                            t.textG += " "
                        End If

                        t.textG += t.RenewalGazPipe

                    Else
                        ' An empty or non-numeric entry always counts as a gas mismatch and is
                        ' shown as dashes.
                        t.gazNoMach = True
                        t.textG = "x -----"
                    End If


                    ' For tubes that are not three-way, disNoMatch is not set here, so it keeps
                    ' whatever value it had before. That value still feeds the error test below.
                    If t.Type = TubeTypes._3Way Then
                        If t.RenewalDischargePipe.Length > 0 AndAlso Double.TryParse(t.RenewalDischargePipe, tubeSize) Then
                            ' Discharge uses the table range directly; no length or size-up
                            ' adjustment applies to it.
                            t.disNoMatch = tubeSize < spec.DischargeMin OrElse tubeSize > spec.DischargeMax
                            ' Unlike gas and liquid, the discharge mark is taken straight from the
                            ' mismatch flag.
                            t.textD = If(t.disNoMatch = True, "x ", "o ")
                            If t.RenewalDischargePipe.Length = 4 Then
                                t.textD += " "
                            End If
                            t.textD += t.RenewalDischargePipe
                        Else
                            t.disNoMatch = True
                            t.textD = "x -----"
                        End If
                    End If

                    If t.RenewalLiquidPipe.Length > 0 AndAlso Double.TryParse(t.RenewalLiquidPipe, tubeSize) Then
                        ' The same single-size rule as for gas applies here, but using the liquid
                        ' bounds.
                        Dim isSingleMinLiqLen90m As Boolean = liqMinLen90m = liqMinLen30m
                        If isSingleMinLiqLen90m Then
                            t.liqNoMach = tubeSize <> liqMinLen90m
                        Else
                            t.liqNoMach = tubeSize < liqMinLen90m OrElse tubeSize > liqMinLen30m
                        End If

                        ' Liquid text uses the same mark and padding scheme as gas. For example, a
                        ' liquid bound range of 9.52 to 12.7 with "12.7" shows "o  12.7".
                        t.textL = If(tubeSize >= liqMinLen90m AndAlso tubeSize <= liqMinLen30m, "o ", "x ")
                        If t.RenewalLiquidPipe.Length = 4 Then
                            t.textL += " "
                        End If
                        t.textL += t.RenewalLiquidPipe
                    Else
                        ' A missing or unparsable liquid size is treated as a mismatch, just like
                        ' gas.
                        t.liqNoMach = True
                        t.textL = "x -----"
                    End If

                    'サイズエラー判定(太さのみでエラー判定)  2015/07/27
                    '「ディスプレイ上でエラーが認識できる時」という規定ではリニューアル図面での代管時に不具合
                    If t.gazNoMach = True OrElse t.liqNoMach = True OrElse t.disNoMatch = True Then
                        ' A tube counts once, however many of its gas, liquid or discharge sizes
                        ' mismatch.
                        Me.TubingSizeErrorCount += 1

                        '1600対策
                        If Me.IsUXEquipment1600 Then
                            ' Tubes whose Key is in Eq1600Tubes1 go to the first counter and all
                            ' others to the second, so for 1600 equipment the two add up to
                            ' TubingSizeErrorCount.
                            If Me.Eq1600Tubes1.Contains(t.Key) Then
                                Me.Eq1600TubingSizeErrorCount1 += 1
                            Else
                                Me.Eq1600TubingSizeErrorCount2 += 1
                            End If
                        End If
                    End If
                Next
            End If
        End Sub

    End Class
End Namespace
