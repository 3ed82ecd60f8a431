' Computes the cooling capacity ratio, input ratio and COP of an outdoor-unit set at non-rated
' temperatures and indoor/outdoor capacity ratios. Calculation_Uxp6vrf is the entry point. It
' fills _resultBase1 with a rated-condition baseline through CalculationST_Uxp6vrf. It then
' derives the shared previous-calculation fields (_preCapacity, the pre pressures and saturation
' temperatures, _preCompInput, _preHighPressure_Ratio2point1) in CalculationPreparation_Uxp6vrf,
' and runs later stages that write _resultBase2 and _result. CalculationFinal_R32UL6mini is such a
' final stage: it reads those fields and both base results, so it needs the baseline and
' preparation steps to have run first.
Imports Talvato.Common

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

    ' 計算結果(外気補正前)

    ' 計算結果(外気補正込)

    ' 計算結果

#Region " 計算準備 "

    ' 前回計算の改定前能力比

    ' 前回計算の能力Qi

    ' 前回計算の能力

    ' 前回計算の高圧飽和温度

    ' 前回計算の低圧飽和温度

    ' 前回計算の高圧

    ' 前回計算の低圧

    ' 前回計算の全室外機入力

    ' 前回計算の全室外機圧縮機入力（冷凍機用COPの計算まで使う）
    ' プログラムバージョンによる値の差を抑えるためにResultBase2.COMPINPUTを使わないようにする

    ' 前回計算の高圧（Ratio=2.1 の判定用）

#End Region  ' "計算準備"

#Region " 計算最終 "

    ''' <summary>
    ''' 計算最終（R32UL6MINI用）
    ''' </summary>
    Private Sub CalculationFinal_R32UL6mini(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)

        ' Despite its name this holds a temperature: outside DB plus the airflow-based ΔTc, before
        ' the high-pressure floor is applied. It is passed as the previous value to the
        ' compression ratio correction.
        Dim preDeltaTc As Decimal

        ' The first, airflow-based high-pressure saturation temperature, kept unchanged for the TE
        ' two-point method near the end.
        Dim preHighPressureSaturationTemperature As Decimal

        ' The before-revision capacity ratio scaled by the indoor/outdoor capacity percentage. It
        ' decides whether the capacity and input ratios fall back to the values from the 19°C WB
        ' run.
        Dim calcCapaRaito As Decimal

        ' Reference value for detecting whether the compression ratio corrections moved the
        ' high-pressure saturation temperature; ΔTc is rederived only when they did.
        Dim saveHighPressureSaturationTemperature As Decimal

        ' Mass from the rated fan airflow, kept as the divisor that rescales each unit's airflow
        ' once the mass is recomputed from ΔT.
        Dim preOutsideMassQuantity As Decimal

        ' Every value below is written into _result; _resultBase1 and _resultBase2 are only read
        ' as reference values.
        With _result

            '------------------------------------------------
            '能力比計算
            '------------------------------------------------
            ' 空気比能力
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)

            ' 外気風量
            .OutsideVolumeWindQuantity = 0

            Dim outdoorUnitResult As PACResultOutdoorUnit

            ' Relies on _result.OutdoorUnitResults holding one entry per outdoor unit, created in
            ' Calculation_Uxp6vrf. The total is the rated fan airflow summed over the units.
            For Each outdoorUnitResult In .OutdoorUnitResults
                ' 風量
                outdoorUnitResult.VolumeWindQuantity = Formula_VolumeWindQuantity(outdoorUnitResult.OutdoorUnit.CoolFanRPM, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity

            Next

            ' With a zero air ratio capacity the mass keeps whatever value _result already held.
            If .AirRatioCapacity <> 0 Then

                ' 外気質量
                .OutsideMassQuantity = (.OutsideVolumeWindQuantity / .AirRatioCapacity)

            End If

            ' Scales the previous ΔTc inversely with the airflow relative to the baseline. For
            ' example, a previous high-pressure saturation temperature of 45 with a default DB of
            ' 35 gives 10; with 1.25 times the baseline mass the result is 8.
            If .OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then

                ' 温度差
                .DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)

            End If

            ' Uses the previous low-pressure saturation temperature, because this stage has not
            ' derived its own low side yet.
            .DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature

            If .DeltaTe <> 0 Then

                ' This ratio is kept so that later steps can rederive ΔTe from a corrected ΔTc
                ' with the same proportion.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe

            End If

            ' 高圧飽和温度
            .HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + .DeltaTc

            ' Captured before the pressure floor and the corrections change it.
            preHighPressureSaturationTemperature = .HighPressureSaturationTemperature

            ' 高圧
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' 圧縮比
            If (_preLowPressure + 0.1D) <> 0 Then
                ' Both pressures get the same +0.1 offset. The low side is the previous low
                ' pressure because no current low pressure exists yet.
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If

            ' 圧縮機COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' The first compressor input is based on the previous capacity. With a zero COP the
            ' earlier CompInput stays in place; the comparison with _preCompInput below depends on
            ' it.
            If .CompCOP <> 0 Then

                ' 圧縮機入力
                .CompInput = _preCapacity / .CompCOP

            End If

            ' ファン入力
            .FanInput = 0

            Dim resultOutdoorUnit As PACResultOutdoorUnit

            ' The fan input is evaluated at each unit's rated cooling fan speed and summed into
            ' the total.
            For Each resultOutdoorUnit In .OutdoorUnitResults
                ' ファン入力
                resultOutdoorUnit.FanInput = Formula_FanInput(resultOutdoorUnit.OutdoorUnit.CoolFanRPM, resultOutdoorUnit.OutdoorUnit.CoolFanCount, resultOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .FanInput += resultOutdoorUnit.FanInput
            Next

            ' 外気入力
            .OutsideInput = .CompInput + .FanInput

            ' 入力比
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            '高圧（強済・値設定）
            If (.HighPressure < _preHighPressure_Ratio2point1) Then
                ' Floors the high pressure so the compression ratio at the previous low pressure
                ' is at least _parent.CompressionRatio. For example, with a ratio of 2.1 and a
                ' previous low pressure of 0.9, the floor is 2.1 × 1.0 − 0.1 = 2.0, so 1.8 becomes
                ' 2.0 and the ratio becomes 2.1.
                .HighPressure = _preHighPressure_Ratio2point1
            End If

            ' Stored after the floor, so this value is never below the floor. The later test "≤
            ' floor" holds only when the floor was applied or matched exactly.
            .SaveHighPressure = .HighPressure

            ' 圧縮比
            If (_preLowPressure + 0.1D) <> 0 Then
                ' Recomputed because the floor may have raised the high pressure.
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If

            ' 高圧飽和温度
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(.HighPressure)

            ' 温度差
            'PIPELEN=0の時
            preDeltaTc = _parent.OutsideTemperature.CoolDB + .DeltaTc
            ' Snapshot of the saturation temperature implied by the floored high pressure.
            saveHighPressureSaturationTemperature = .HighPressureSaturationTemperature

            ' The corrections run only when both temperature differences are nonzero; otherwise
            ' the floored values stand.
            If (.DeltaTc <> 0 And .DeltaTe <> 0) Then

                Dim saveCompressionRatio As Decimal

                saveCompressionRatio = .CompressionRatio

                ' When the compressor input exceeds the previous compressor input (rated input
                ' times PiRatio minus the baseline fan input), the compression ratio is
                ' recomputed. The capacity passed in is the rated capacity scaled by
                ' _forCalcCapacityRatio.
                If .CompInput > _preCompInput Then

                    ' 圧縮比修正により高圧飽和温度変わる、一度圧縮比のみで計算する（プログラム上の再計算)

                    .CompressionRatio = Calculation_CompressionRatioUnder130Percent( _
                                        _parent.OutsideTemperature.CoolDB, _
                                        _parent.InsideTemperature.CoolWB, _
                                        .DeltaTc, _
                                        .DeltaTe, _
                                        _resultBase1.DeltaTe, _
                                        preDeltaTc, _
                                        _preLowPressureSaturationTemperature, _
                                        _preCompInput, _
                                        _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
                End If

                ' The saturation temperature is re-solved only if the compression ratio actually
                ' changed.
                If .CompressionRatio <> saveCompressionRatio Then

                    .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature( _
                                                             _parent.OutsideTemperature.CoolDB, _
                                                             _parent.InsideTemperature.CoolWB, _
                                                             .DeltaTc, _
                                                             .DeltaTe, _
                                                             .HighPressureSaturationTemperature, _
                                                             _preLowPressureSaturationTemperature, _
                                                             .CompressionRatio)
                End If
            End If

            ' 高圧飽和温度
            If .HighPressureSaturationTemperature <> saveHighPressureSaturationTemperature Then

                ' ΔTc follows the corrected saturation temperature; if it is unchanged, the
                ' airflow-based ΔTc is kept.
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB

            End If

            ' ΔTe
            If .DeltaTcDivideDeltaTe <> 0 Then
                ' Keeps ΔTc/ΔTe constant. For example, with a ratio of 2, ΔTc 12 gives ΔTe 6.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            ' 低圧飽和温度
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe

            ' 高圧
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' The high pressure before the F2WAY adjustments. It feeds both F2WAY calls and the
            ' maximum-pressure check further down.
            Dim preHighPressure2 As Decimal = .HighPressure

            ' 低圧
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 圧縮比
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' 高圧飽和温度
            .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY( _
                                                            preHighPressure2, _
                                                            .HighPressureSaturationTemperature)

            ' 高圧飽和温度
            If .HighPressureSaturationTemperature <> saveHighPressureSaturationTemperature Then

                ' Repeats the ΔTc/ΔTe/pressure chain because the F2WAY step may have moved the
                ' saturation temperature.
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB

            End If

            ' ΔTe
            If .DeltaTcDivideDeltaTe <> 0 Then
                ' A zero ratio leaves ΔTe as computed in the previous pass.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            ' 低圧飽和温度
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe

            ' 高圧
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' 低圧
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 圧縮比
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' TE2点法
            .LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY( _
                                                    preHighPressure2, _
                                                    .HighPressureSaturationTemperature, _
                                                    .LowPressureSaturationTemperature, _
                                                    preHighPressureSaturationTemperature)

            ' 低圧
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 圧縮比
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' ΔTe
            .DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature

            ' ΔTc/ΔTe
            If .DeltaTe = 0 Then
                ' Guards the division. A zero ratio later forces ΔTe to 0.
                .DeltaTcDivideDeltaTe = 0
            Else
                ' The ratio is refreshed from the two-point low side, so the ΔTe rederived below
                ' is consistent with it.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            '圧縮比修正
            If preHighPressure2 >= _parent.MaxPressure Then

                ' When the pre-F2WAY high pressure reaches the model's maximum pressure, the
                ' compression ratio is corrected again. This time it uses the current saturation
                ' temperatures instead of the previous ones.
                .CompressionRatio = Calculation_CompressionRatioUnder130Percent( _
                                    _parent.OutsideTemperature.CoolDB, _
                                    _parent.InsideTemperature.CoolWB, _
                                    .DeltaTc, _
                                    .DeltaTe, _
                                    _resultBase1.DeltaTe, _
                                    .HighPressureSaturationTemperature, _
                                    .LowPressureSaturationTemperature, _
                                    _preCompInput, _
                                    _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)

                '高圧飽和温度
                '高圧飽和温度を再計算
                Dim highPressureSaturationTemperature As Decimal = .HighPressureSaturationTemperature
                ' The local variable above holds the value before the re-solve, so ΔTc is updated
                ' only on an actual change.
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature( _
                                                     _parent.OutsideTemperature.CoolDB, _
                                                     _parent.InsideTemperature.CoolWB, _
                                                     .DeltaTc, _
                                                     .DeltaTe, _
                                                     .HighPressureSaturationTemperature, _
                                                     .LowPressureSaturationTemperature, _
                                                     .CompressionRatio)
                '高圧飽和温度が変わった場合
                If .HighPressureSaturationTemperature <> highPressureSaturationTemperature Then

                    ' ΔTc
                    .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB

                End If

            End If

            ' ΔTe（複製）
            If .DeltaTcDivideDeltaTe <> 0 Then

                ' ΔTe
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe

            Else

                ' ΔTe
                .DeltaTe = 0

            End If

            '能力比
            If _forCalcCapacityRatio <= 1 Then

                If (_resultBase1.DeltaTe * _forCalcCapacityRatio) <> 0 Then
                    ' Capacity follows ΔTe relative to the baseline ΔTe, scaled by the calculation
                    ' capacity ratio. For example, ΔTe 9 against a baseline of 10 at a ratio of
                    ' 0.8 gives 0.72.
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                End If
            Else
                ' Above a ratio of 1, the ratio multiplier is applied only when the indoor WB is
                ' at least the default. For colder indoor air only the ΔTe ratio is used.
                If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then

                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio

                Else

                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe)

                End If

            End If

            ' 改定前能力比の保存
            _beforeRevisionCapacityRatio = .CapacityRatio

            '能力補正(判定基準の切り分け、2010/02/12) 2018/12/24追加 過渡特性対応
            calcCapaRaito = _beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100

            ' 能力補正（奥行イコール未満の物件に適用）室内を定格条件の時、能力比が100%より大きい場合（2010/02/10)
            If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100) Then
                ' The indoor WB threshold of 19 matches the WB used for the nested run in
                ' Calculation_Uxp6vrf, which supplies calcSubCapaRaito.
                If _parent.InsideTemperature.CoolWB < 19 Then
                    ' 能力補正①
                    If (calcSubCapaRaito > 0) Then
                        ' 能力補正判定
                        If (calcCapaRaito) >= calcSubCapaRaito Then
                            ' The capacity ratio is limited to the 19°C WB result. For example,
                            ' with 0.95 before revision at 120%, calcCapaRaito is 1.14; against a
                            ' sub value of 1.10 the ratio becomes 1.10.
                            .CapacityRatio = calcSubCapaRaito
                        Else
                            .CapacityRatio = calcCapaRaito
                        End If
                    End If
                End If
            End If

            ' High-ambient derating. At 52°C the factor is 0.93 × (1 − 0.228) = 0.71796. At 43°C
            ' the second branch gives 1 − 0.5 × 0.03 = 0.985. At 40°C and below nothing changes.
            If _parent.OutsideTemperature.CoolDB > 46 Then
                .CapacityRatio = .CapacityRatio * 0.93D * (1 - (((_parent.OutsideTemperature.CoolDB - 46) / 6D) * 0.228D))
            ElseIf _parent.OutsideTemperature.CoolDB > 40 Then
                .CapacityRatio = .CapacityRatio * (1 - (((_parent.OutsideTemperature.CoolDB - 40) / 6D) * 0.03D))
            End If

            ' ΔT
            .DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB

            ' Kept so each unit's airflow can be rescaled by the new-to-old mass ratio.
            preOutsideMassQuantity = .OutsideMassQuantity

            ' 外気質量
            If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then
                ' When the floor was hit, the mass comes from _resultBase2 scaled inversely by ΔT.
                ' For example, a base2 ΔT of 10 against a current 12.5 gives 0.8 times the base2
                ' mass.
                .OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / .DeltaT)

            End If

            ' 外気風量
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity

            Dim index As Integer = 1

            ' Each unit's airflow is scaled by the same mass ratio. For example, 100 at a mass
            ' going from 50 to 40 becomes 80, and the fan speed is derived from that airflow.
            For Each resultOutdoorUnit In .OutdoorUnitResults

                ' 風量
                resultOutdoorUnit.WindQuantity = (resultOutdoorUnit.VolumeWindQuantity * .OutsideMassQuantity) / preOutsideMassQuantity

                ' ファン回転数
                resultOutdoorUnit.FanRPM = Formula_FanRPM(resultOutdoorUnit.WindQuantity, resultOutdoorUnit.OutdoorUnit.CoolFanCount, resultOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)

                index += 1

            Next

            ' 圧縮機COP
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' The compressor input now uses the rated capacity times the corrected and derated
            ' capacity ratio.
            If .CompCOP <> 0 Then

                ' 圧縮機入力
                .CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio) / .CompCOP

            End If

            ' ファン入力
            .FanInput = 0

            ' The fan input is re-evaluated at the recomputed fan speeds instead of the rated
            ' ones.
            For Each resultOutdoorUnit In .OutdoorUnitResults

                ' ファン入力
                resultOutdoorUnit.FanInput = Formula_FanInput(resultOutdoorUnit.FanRPM, resultOutdoorUnit.OutdoorUnit.CoolFanCount, resultOutdoorUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)

                .FanInput += resultOutdoorUnit.FanInput

            Next

            ' 外気入力
            .OutsideInput = .CompInput + .FanInput

            ' 入力比
            If _resultBase1.OutsideInput <> 0 Then
                ' This input ratio supersedes the earlier one, now that compressor and fan inputs
                ' reflect the corrected state.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            '入力比
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 Then
                ' The same condition as the capacity limit: above 100% with indoor WB below 19.
                If _parent.InsideTemperature.CoolWB < 19 Then
                    Dim calcInputRatio As Decimal = .InputRatio
                    ' If the capacity was clamped to the 19°C WB result, the input ratio takes the
                    ' matching sub value.
                    If calcCapaRaito >= calcSubCapaRaito Then
                        calcInputRatio = calcSubInputRaito
                    End If

                    ' Otherwise the input ratio is capped at the sub value, so the result is the
                    ' smaller of the two.
                    If calcInputRatio <= calcSubInputRaito Then
                        .InputRatio = calcInputRatio
                    Else
                        .InputRatio = calcSubInputRaito
                    End If
                End If
            End If

            ' COP
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                ' The numerator uses the before-revision capacity ratio. The 19°C WB cap and the
                ' high-ambient derating therefore affect COP only through the input ratio.
                .COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * .InputRatio)
            End If

        End With

    End Sub

#End Region  ' "計算最終"

#Region " 共通処理 "


#Region " Uxp6vrf "

    ''' <summary>
    ''' 冷房時計算(Uxp6vrf)
    ''' </summary>
    ''' <returns>True:計算成功 False:計算失敗</returns>
    ''' <remarks></remarks>
    Private Function Calculation_Uxp6vrf() As Boolean

        ' 計算能力比
        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits
        ' The percentage is capped at 130.
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If

        ' 計算能力比上限130%する（CurInY=0.25 * CurInX + 75）
        If _forCalcCapacityRatio > 100 Then
            ' Compresses the range above 100: 120 becomes 105 and 130 becomes 107.5. Values up to
            ' 100 pass through unchanged.
            _forCalcCapacityRatio = 0.25 * _forCalcCapacityRatio + 75
        End If
        ' Converted from percent to a fraction; for example 105 becomes 1.05.
        _forCalcCapacityRatio /= 100

        ' 計算結果クラスの生成
        Dim outdoorUnit As PACOutdoorUnit

        ' Builds three parallel result lists in the same unit order, each entry referencing the
        ' same PACOutdoorUnit. Later stages iterate these lists instead of _parent.OutdoorUnits.
        For Each outdoorUnit In _parent.OutdoorUnits

            Dim resultOutdoorUnitBase1 As New PACResultOutdoorUnit()

            resultOutdoorUnitBase1.OutdoorUnit = outdoorUnit
            _resultBase1.OutdoorUnitResults.Add(resultOutdoorUnitBase1)

            Dim resultOutdoorUnitBase2 As New PACResultOutdoorUnit()

            resultOutdoorUnitBase2.OutdoorUnit = outdoorUnit
            _resultBase2.OutdoorUnitResults.Add(resultOutdoorUnitBase2)

            Dim resultOutdoorUnit As New PACResultOutdoorUnit()

            resultOutdoorUnit.OutdoorUnit = outdoorUnit
            _result.OutdoorUnitResults.Add(resultOutdoorUnit)

        Next

        ' 前回計算の能力Qi
        If (_defaultInsideTemperature.CoolWB - 4) <> 0 Then
            ' Load factor from the indoor WB measured above 4. For example, with a default of 19
            ' and an indoor WB of 22: 18 / 15 = 1.2.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        ' 計算（ST）
        CalculationST_Uxp6vrf()

        ' At exactly rated capacity ratio and default temperatures the baseline is the answer:
        ' both ratios are 1 and COP is the baseline COP.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 _
            AndAlso _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB _
            AndAlso _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then

            ' 入力比
            _inputRatio = 1.0

            ' 能力比
            _capacityRatio = 1.0

            ' COP
            _COP = _resultBase1.COP

            Return True

        Else

            ' These stay 0 when the nested run is skipped or returns False. That disables the 19°C
            ' WB limits in the final stages, for example through the calcSubCapaRaito > 0 test.
            Dim preInputRatio As Decimal = 0.0
            Dim preCapacityRatio As Decimal = 0.0

            ' The nested run is needed only above 100% with an indoor WB below default, the case
            ' the final stage limits against the 19°C WB result.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 _
                AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB Then

                Dim vrf As PACCalculation

                ' A second calculation built from the same parent, with indoor WB fixed at 19, the
                ' Uxp6vrf mode, and the heating add-on ratio set to 0.
                vrf = New PACCalculation(_parent)

                '' 冷房負荷 19℃WB
                vrf.InsideTemperature.CoolWB = 19
                '' 計算モード
                vrf.CalculationMode = PACCalculation.PACCalculationModeKeys.Uxp6vrf
                '' 暖房時配管による能力比上乗せ比率 0%
                vrf.HeatCapacityRatioIndoorAndOutdoorUnits = 0

                Try

                    If vrf.StartCalculation() Then

                        ' Takes the nested run's before-revision capacity ratio and its input
                        ' ratio as the sub limits.
                        preCapacityRatio = vrf.Cool.BeforeRevisionCapacityRatio
                        preInputRatio = vrf.Cool._inputRatio

                    End If

                Catch ex As Exception

                    '' 計算中にエラーとなった場合は計算内容を不正とする
                    Return False

                End Try

            End If

            '計算（外気温度T1）
            CalculationPreparation_Uxp6vrf()

            ' Must run after the preparation step because it reads the previous-calculation
            ' fields; it fills _resultBase2.
            CalculationOutsideTemperature35_Uxp6vrf(preCapacityRatio, preInputRatio)

            ' At the default outside temperature the outside-temperature stage already covers the
            ' case, so its _resultBase2 values are returned without the final stage.
            If _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB Then

                ' 入力比
                _inputRatio = _resultBase2.InputRatio

                ' 能力比
                _capacityRatio = _resultBase2.CapacityRatio

                ' COP
                _COP = _resultBase2.COP

                Return True

            Else

                ' 計算（FINAL）
                CalculationFinal_Uxp6vrf(preCapacityRatio, preInputRatio)

                ' 入力比
                _inputRatio = _result.InputRatio

                ' 能力比
                _capacityRatio = _result.CapacityRatio

                ' COP
                _COP = _result.COP

                Return True

            End If

        End If

    End Function

    ''' <summary>
    ''' 計算(標準時)(Uxp6vrf)
    ''' </summary>
    Private Sub CalculationST_Uxp6vrf()

        ' Fills the rated-condition baseline at the default temperatures, using the catalog
        ' cooling pressures of the whole outdoor-unit set.
        With _resultBase1

            ' 空気比能力（T1）
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)

            ' 外気風量
            .OutsideVolumeWindQuantity = 0

            ' Keys run 1, 2, 3 in unit order, so Add never meets a duplicate key.
            Dim windQuantityResults As New Dictionary(Of Integer, Decimal)
            Dim outdoorUnitIndex As Integer = 1
            Dim outdoorUnit As PACOutdoorUnit

            For Each outdoorUnit In _parent.OutdoorUnits

                ' 風量
                Dim windQuantity As Decimal = Formula_VolumeWindQuantity(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)

                '  外気質量計算に使用するため
                windQuantityResults.Add(outdoorUnitIndex, windQuantity)

                .OutsideVolumeWindQuantity += windQuantity

                outdoorUnitIndex += 1
            Next
            '　存在チェック
            For index As Integer = 1 To 4
                windQuantityResults.ContainsKey(index)
            Next

            Dim precoolCapacityRatio As Double = .OutsideMassQuantity

            ' 外気質量
            If .AirRatioCapacity <> 0 Then
                ' Mass is airflow divided by the air ratio capacity; the final stage compares
                ' against this value.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            Dim highPressureSaturationTemperature As Decimal = _defaultOutsideTemperature.CoolDB + .DeltaTc

            ' 高圧飽和温度（T1）
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)

            ' ΔTc
            .DeltaTc = .HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

            ' 低圧飽和温度（T1）
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)

            ' ΔTe
            .DeltaTe = _defaultInsideTemperature.CoolWB - .LowPressureSaturationTemperature

            ' ΔTc/ΔTe
            If .DeltaTe <> 0 Then
                ' The baseline ΔTc/ΔTe ratio, derived from the catalog high and low pressures.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            ' 高圧飽和温度（T1）
            .HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + .DeltaTc

            ' Rebuilds the saturation temperature from default DB plus ΔTc; it equals the value
            ' derived from the catalog high pressure.
            highPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + .DeltaTc

            ' 高圧（T1）
            .HighPressure = Formula_HighPressure(highPressureSaturationTemperature)

            ' 圧縮比（T1）
            .CompressionRatio = (.HighPressure + 0.1D) / (Formula_LowPressure(.LowPressureSaturationTemperature) + 0.1D)

            ' 圧縮機COP（T1）
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' The baseline compressor input is the rated capacity over the compressor COP; a zero
            ' COP leaves it unset.
            If .CompCOP <> 0 Then

                ' 圧縮機入力（T1）
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / .CompCOP

            End If

            ' ファン入力（T1）
            .FanInput = 0

            Dim fanInputResults As New Dictionary(Of Integer, Decimal)
            outdoorUnitIndex = 1

            For Each outdoorUnit In _parent.OutdoorUnits

                ' ファン入力
                Dim fanInput As Decimal = Formula_FanInput(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)

                '  外気入力計算に使用するため
                fanInputResults.Add(outdoorUnitIndex, fanInput)

                ' Baseline fan input at rated fan speed, summed over the units.
                .FanInput += fanInput

                outdoorUnitIndex += 1
            Next
            '　存在チェック
            For index As Integer = 1 To 4
                fanInputResults.ContainsKey(index)
            Next

            ' 外気入力（T1）
            .OutsideInput = .CompInput + .FanInput

            ' COP（T1）
            If .OutsideInput <> 0 Then
                ' Baseline COP = rated capacity / (compressor input + fan input).
                .COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / .OutsideInput
            End If
        End With
    End Sub

    ''' <summary>
    ''' 計算準備(Uxp6vrf)
    ''' </summary>
    Private Sub CalculationPreparation_Uxp6vrf()

        ' 前回計算の能力Qi
        If (_defaultInsideTemperature.CoolWB - 4) <> 0 Then
            ' Recomputed with the same formula, then used to scale the rated capacity, the
            ' high-side excess over 35 and the low-side drop below 19. For example, a baseline
            ' saturation temperature of 45 with Qi 1.2 and a ratio of 1.05 gives 10 × 1.26 + 35 =
            ' 47.6. _preHighPressure_Ratio2point1 is the high pressure giving
            ' _parent.CompressionRatio at the previous low pressure.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        ' 前回計算の能力
        _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        ' 前回計算の高圧飽和温度
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _forCalcCapacityRatio + 35

        ' 前回計算の高圧
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        ' 前回計算の低圧飽和温度
        _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - (19 - _resultBase1.LowPressureSaturationTemperature) * _preCapacityRatioQi

        ' 前回計算の低圧
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)

        ' 前回計算の全室外機入力
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio

        ' 前回計算の全室外機圧縮機入力（冷凍機用COPの計算まで使う）
        ' プログラムバージョンによる値の差を抑えるためにResultBase2.COMPINPUTを使わないようにする
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

        ' 前回計算の高圧（Ratio=2.1 の判定用）
        _preHighPressure_Ratio2point1 = (_parent.CompressionRatio * (_preLowPressure + 0.1D)) - 0.1D

    End Sub

#End Region

#End Region

End Class
