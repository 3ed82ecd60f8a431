' Computes heating-mode capacity ratio, outdoor input ratio and COP for an outdoor-unit system at
' given inside dry-bulb and outside wet-bulb temperatures and a percentage operating rate.
' Calculation_A2W6N3Way builds per-unit result sets, runs the standard cycle into _resultBase1,
' then returns the first stage matching the request: _resultBase1, _resultBase3, _resultBase2 or
' _result. Every stage walks one chain: air enthalpy and mass flow, low-side saturation,
' capacity-scaled high side, compression ratio, compressor COP, compressor plus fan input, COP.
' Stages pass values through shared fields (_preCapacityRatioQi, _preHighPressure,
' _saveResult2DeltaTc, _forCalcCapacityRatio) and _resultBase2, so call order matters.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "Member"

#End Region

#Region "暖房計算"

    ''' <summary>暖房計算 外気温度(６Tr)の計算</summary>
    ''' <remarks></remarks>
    Private Sub CalculationOutsideTemperature6_Oce7capa2way()
        ' Evaluates the cycle at the default outside wet-bulb and default inside dry-bulb and
        ' stores it in _resultBase2; the final step later reads its OutsideTemperatureEnthalpy,
        ' OutsideMassQuantity, SaveLowPressureSaturationEnthalpy and RefrigerantRatioCapacity.
        With _resultBase2
            'ステップ11
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            '外気の比エンタルピ
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

            '外気室内風量
            .OutsideVolumeWindQuantity = 0D
            ' The total is reset to zero just above, so a repeated call recomputes the sum instead
            ' of adding to an old one; each unit also keeps its own share.
            For Each p As PACResultOutdoorUnit In .OutdoorUnitResults
                p.VolumeWindQuantity = Formula_CapacityWindQuantity(p.OutdoorUnit.HeatFanRPM, p.OutdoorUnit.HeatFanCount, p.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += p.VolumeWindQuantity
            Next

            '外気質量流量
            If .AirRatioCapacity <> 0D Then .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity

            '熱交性能を考慮したΔｉ１の計算結果（単位：kJ/kg）
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

            '熱交性能を考慮したΔｉ１’の計算結果（単位：kJ/kg）
            .SigmaDeltaE = .DeltaE_Revision
            ' SigmaDeltaE is the single-pass drop here, so the liquid-line enthalpy is the outside
            ' enthalpy minus the Qi-scaled drop, e.g. (40 − 20) × 0.8 = 16, giving 40 − 16 = 24.
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE

            '熱交性能を考慮した低圧飽和（液線）比エンタルピiFe(2)の計算結果を記憶しておく
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy

            ' 低圧飽和（液線）比エンタルピiFeから低圧飽和（蒸発）飽和温度Teの計算
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            'ΔｔcΔｔe （℃）of the 式 12
            .DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            ' _saveResult2DeltaTc keeps this DeltaTc for CAPA_R_calc, both here and in
            ' CalculationFinal_Oce7capa2way, so this method must run before the final one.
            _saveResult2DeltaTc = .DeltaTc
            ' ΔｔcΔｔe （℃）
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' The ratio is taken before Tc is rescaled and used at the later DeltaTe step; if
            ' DeltaTe is zero the ratio keeps its earlier value.
            If .DeltaTe <> 0D Then .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe

            '低圧機能の計算
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            '圧縮比の計算
            If (.LowPressure + 0.1D) <> 0D Then .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)

            '冷媒比容量の計算
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            '低圧飽和（蒸発）温度Teの計算
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            '低圧飽和（蒸発）比エンタルピiFeの計算
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' cap1 starts equal to _preCapacityRatioQi, so the rated-Hz ratio comes out as Qi
            ' here; in the final step cap1 may come from Capa_calc_miniVRF instead.
            Dim cap1 As Decimal = _preCapacityRatioQi
            '能力比（定格周波数換算後）の計算 式1
            If cap1 > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = cap1
            End If

            '能力比（最大周波数換算後の計算 式2
            If .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                ' Rated ratio times surplus factor, capped at Qi: 0.8 × 1.2 = 0.96 stays below Qi
                ' 1.0, while 0.8 × 1.3 = 1.04 is capped to 1.0.
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If

            ' The operating rate (percent / 100) is applied afterwards, e.g. 0.96 × 0.5 = 0.48; Tc
            ' below scales DeltaTc by this value over Qi.
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio

            '高圧飽和（凝縮）温度Tcの計算
            If _preCapacityRatioQi <> 0D Then .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi)) + _defaultInsideTemperature.HeatDB
            '高圧圧力の計算
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            'ΔｔcΔｔe （℃）の計算
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            '室外熱交温度差（℃）ΔｔeΔℓt（℃）
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' When the max-Hz ratio exceeds the rated ratio, DeltaTe is rebuilt from the new
            ' DeltaTc with the saved ratio, e.g. DeltaTc 10 and ratio 2 give DeltaTe 5, so Te
            ' moves with Tc; otherwise DeltaTe keeps the value from the current Te.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0D Then .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe

            '低圧飽和（蒸発）温度Teの計算
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe

            'その時の低圧飽和（液線）比エンタルピiFeの計算
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            '低圧圧力の計算
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            '圧縮比
            '圧縮比の計算
            '絶対圧力に換算するため0.1増しする
            If (.LowPressure + 0.1D) <> 0D Then .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            'COPｃの計算
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力ｋＷの計算
            If (.CompCOP + 1D) <> 0D Then .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1D)

            '        '---------------------------------------------------------------------------------------------------------------------
            '        '-	(11)	FAN入力の計算
            '        '---------------------------------------------------------------------------------------------------------------------
            .FanInput = 0
            ' Fan input is reset to zero above and summed per unit, mirroring the air-flow loop.
            For Each p As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Uses each unit's heating fan speed, fan count and horsepower with the
                ' calculation mode.
                p.FanInput = Formula_FanInput(p.OutdoorUnit.HeatFanRPM, p.OutdoorUnit.HeatFanCount, p.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += p.FanInput
            Next
            ''FANの段数を１段と０段とした場合の計算 （この時点では1段とする）

            ''室外側の最大能力時消費電力kW
            .OutsideInput = .CompInput + .FanInput

            '室外機入力比の計算
            If _ratedCalcInput <> 0D Then .InputRatio = .OutsideInput / _ratedCalcInput

            ' When outdoor input exceeds the allowed ratio, CAPA_R_calc receives the temperature
            ' differences, rated capacity and the CapacityRatio and CompressionRatio fields; the
            ' steps after it floor the compression ratio at 2.1 and recompute COP, compressor
            ' input, input ratio and COP from the final CapacityRatio.
            If .InputRatio > _parent.PiRatio Then
                CAPA_R_calc(_defaultInsideTemperature.HeatDB,
                            _defaultOutsideTemperature.HeatWB,
                            .DeltaTc,
                            .DeltaTe,
                            _saveResult2DeltaTc,
                            .HighPressureSaturationTemperature,
                            .LowPressureSaturationEnthalpy,
                            _preCompInput,
                            _parent.WholeOutdoorUnits.HeatRatedCapacity,
                            .CapacityRatio,
                            .CompressionRatio,
                            _parent.CalculationMode)
            Else
                ' Within the input limit the capacity ratio is simply the operating-rate-scaled
                ' max-Hz ratio.
                .CapacityRatio = .CapacityRatioMaxHz
            End If

            '圧縮比最低値2.1
            If .CompressionRatio < 2.1D Then .CompressionRatio = 2.1D

            'COPｃの計算
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力ｋＷの計算
            If (.CompCOP + 1D) <> 0D Then .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1D)

            '室外側の最大能力時消費電力kW
            .OutsideInput = .CompInput + .FanInput

            '室外機入力比の計算
            If _ratedCalcInput <> 0D Then .InputRatio = .OutsideInput / _ratedCalcInput

            'COP
            '室外機入力比 ＝０以外の時のみ計算
            '室外機入力比に消費電力を掛けているため、消費電力が0の時、COPを算出しない。
            '循環風量０（電源ON時）の時も同様
            If (.InputRatio * _ratedCalcInput) <> 0D Then .COP = (.CapacityRatio * _parent.WholeOutdoorUnits.HeatRatedCapacity) / (.InputRatio * _ratedCalcInput)

        End With
    End Sub

    ''' <summary>ステップ６の能力計算 別ブロックで計算するため</summary>
    ''' <remarks></remarks>
    Private Sub CalculationPreparation_Oce7capa2way_Final()

        '能力比の計算 能力比2W(6Tr)＝（最大風量又は最小風量時の使用温度帯(冷房0/暖房1)の室内温度／（ 冷房35℃/暖房47℃））
        If _defaultInsideTemperature.HeatDB - 47 <> 0D Then _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47) / (_defaultInsideTemperature.HeatDB - 47)

        ' tmp keeps the previous _preCapacity as the denominator of the Tc scaling below; Qi above
        ' is (parent DB − 47) / (default DB − 47), e.g. (15 − 47) / (20 − 47) ≈ 1.185.
        Dim tmp As Decimal = _preCapacity

        '能力kW
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi

        ' Capacity is rated capacity × Qi × operating rate, e.g. 10 × 0.9 × 0.5 = 4.5.
        _preCapacity = _preCapacity * _forCalcCapacityRatio

        '・高圧飽和（凝縮）温度Tcの計算 
        Dim hsat As Decimal = (_preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * (_preCapacity / tmp) + _parent.InsideTemperature.HeatDB

        ' Tc moves in proportion to the capacity change, e.g. old Tc 45, default DB 20, capacity
        ' 4.5 over 9 and parent DB 20 give 25 × 0.5 + 20 = 32.5; the old field value is read
        ' before it is overwritten on the next line.
        _preHighPressure = Formula_HighPressure(hsat)
        _preHighPressureSaturationTemperature = hsat

    End Sub

    ''' <summary>ステップ１１ 計算のロジックは２稼働でも同一 表示とか表示とか表示要素で違う</summary>
    ''' <remarks></remarks>
    Private Sub CalculationFinal_Oce7capa2way(Optional ByVal isDB6 As Boolean = False)
        ' Final step at the actual parent temperatures, written to _result; it mixes its own
        ' values with the default-condition values held in _resultBase2.
        With _result

            '類-6-1）SHFT計算無し
            '類-6-2)～－－－－－－－－－－－－－－－－－－－－－－－－－－
            '類-6-2)・要求-表-3項目8be)「循環風量kg/s」、項目8bf)	「全循環風量Σ（風量k×台数n）kg/s」
            '－	（1）-b）で求まっている

            'ステップ11-2
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)

            ''外気の比エンタルピ
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)

            '外気室内風量
            .OutsideVolumeWindQuantity = 0D
            ' Same per-unit air-flow sum as the 6Tr stage, but the specific volume comes from the
            ' parent outside wet-bulb.
            For Each p As PACResultOutdoorUnit In .OutdoorUnitResults
                p.VolumeWindQuantity = Formula_CapacityWindQuantity(p.OutdoorUnit.HeatFanRPM, p.OutdoorUnit.HeatFanCount, p.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += p.VolumeWindQuantity
            Next

            '外気質量流量
            If .AirRatioCapacity <> 0 Then .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity

            '熱交性能を考慮したΔｉ１の計算結果（単位：kJ/kg）
            .DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

            '熱交性能を考慮したΔｉ１’の計算結果（単位：kJ/kg）
            ' a)複数台(ｍ)の室外機の場合=前台までの熱交性能を考慮したΔｉ１’の計算結果をΣする
            Dim totalWindQuantity As Decimal = 0D
            ' Same specific-volume formula as AirRatioCapacity above; here it only acts as the
            ' zero guard for the SigmaDeltaE scaling.
            Dim TmpOutsideVolumeWindQuantity As Decimal = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)

            For Each p As PACResultOutdoorUnit In .OutdoorUnitResults
                totalWindQuantity += Formula_CapacityWindQuantity(p.OutdoorUnit.HeatFanRPM, p.OutdoorUnit.HeatFanCount, p.OutdoorUnit.HorsePower, _parent.CalculationMode)
            Next

            ' If the specific volume is zero, SigmaDeltaE is not assigned and keeps whatever value
            ' it had.
            If TmpOutsideVolumeWindQuantity <> 0D Then
                totalWindQuantity = totalWindQuantity / TmpOutsideVolumeWindQuantity
                ' The enthalpy drop is rescaled by the mass-flow ratio of the 6Tr stage to this
                ' stage, e.g. 16 × 2.0 / 2.5 = 12.8.
                .SigmaDeltaE = (.DeltaE_Revision * _resultBase2.OutsideMassQuantity) / .OutsideMassQuantity
            Else
                totalWindQuantity = 0D
            End If

            'iFe
            Dim iFe As Decimal = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)
            ' iFe here comes from the saturation-enthalpy formula at the outside wet-bulb, not
            ' from the outside air enthalpy; when it is zero, the enthalpy and its saved copy keep
            ' earlier values.
            If iFe <> 0 Then
                .LowPressureSaturationEnthalpy = iFe - .SigmaDeltaE
                ' The saved value is compared with the 6Tr stage's saved value to decide how cap1
                ' is derived.
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If

            '' 低圧飽和（液線）比エンタルピiFeの計算
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            'Δｔｃの計算
            .DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB 'DBはなぜ45/6.87.8



            'ΔｔeΔℓt（℃）の計算
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' ΔｔcΔｔe （℃）
            If .DeltaTe <> 0D Then .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe


            '低圧機能の計算
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)



            '圧縮比の計算
            If (.LowPressure + 0.1D) <> 0D Then .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D)

            '冷媒比容量の計算
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            '６ｔ未満補正 
            If _parent.OutsideTemperature.HeatWB < 6D Then
                ' Below 6 °C wet-bulb, LPcalc_miniVRF replaces the low pressure using these
                ' enthalpies and the 6Tr refrigerant specific volume; the compression ratio and
                ' specific volume above were already taken from the uncorrected pressure.
                .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, _
                                            .SaveLowPressureSaturationEnthalpy, _
                                            .SigmaDeltaE, _
                                            _resultBase2.RefrigerantRatioCapacity)
            End If


            '低圧飽和（蒸発）温度Teの計算
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            '低圧飽和（蒸発）比エンタルピiFeの計算
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            '能力比（定格周波数換算後）の計算
            Dim cap1 As Decimal
            ' A lower liquid-line enthalpy than at 6Tr means reduced capacity, so cap1 comes from
            ' Capa_calc_miniVRF scaled by Qi; otherwise cap1 is Qi itself.
            If .SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy Then
                cap1 = Capa_calc_miniVRF(iFe, _
                                .SaveLowPressureSaturationEnthalpy, _
                                .SigmaDeltaE, _
                                _resultBase2.RefrigerantRatioCapacity) * _preCapacityRatioQi

            Else
                cap1 = _preCapacityRatioQi
            End If

            ' Caps the rated-Hz ratio at Qi, so it never exceeds the preliminary capacity ratio.
            If cap1 > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = cap1
            End If


            '能力比（最大周波数換算後の計算
            _toRatedCapacitySurplusEnergy = 0D
            ' With a zero operating rate the factor stays zero, so the max-Hz ratio below becomes
            ' zero whenever Qi is positive.
            If _forCalcCapacityRatio <> 0D Then
                ' Surplus is divided by the operating rate before
                ' Flowchart_ToRatedCapacitySurplusEnergy adjusts it, e.g. 1.2 / 0.8 = 1.5; the 6Tr
                ' stage uses the surplus unadjusted.
                _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
                _toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(_toRatedCapacitySurplusEnergy)
            End If

            ' Same cap as the 6Tr stage: rated ratio times adjusted surplus, limited to Qi.
            If .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If


            ' Operating rate applied after the cap, so the ratio lies between zero and Qi × rate.
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio


            ''★■_preCapacityRatioQi ０はだめじゃて
            '高圧飽和（凝縮）温度Tcの計算
            If _preCapacityRatioQi <> 0D Then .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi)) + _parent.InsideTemperature.HeatDB

            '高圧圧力の計算
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)


            'ΔｔcΔｔe （℃）の計算
            .DeltaTc = .HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB

            '室外熱交温度差（℃）ΔｔeΔℓt（℃）
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature


            ' Keeps the DeltaTc/DeltaTe proportion when the max-Hz ratio rises above the rated
            ' ratio.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0D Then .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe

            '低圧飽和（蒸発）温度Teの計算
            .LowPressureSaturationTemperature = _parent.OutsideTemperature.HeatWB - .DeltaTe

            'その時の低圧飽和（液線）比エンタルピiFeの計算
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            '低圧圧力の計算
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            '圧縮比の計算
            '絶対圧力に換算するため0.1増しする
            If (.LowPressure + 0.1D) <> 0D Then .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            'COPｃの計算
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力ｋＷの計算
            If (.CompCOP + 1D) <> 0D Then .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1D)

            'ステップ11-4
            '---------------------------------------------------------------------------------------------------------------------
            '-	(11)	FAN入力の計算
            '---------------------------------------------------------------------------------------------------------------------
            .FanInput = 0
            ' Fan input reset and summed per unit as in the other stages.
            For Each p As PACResultOutdoorUnit In .OutdoorUnitResults
                p.FanInput = Formula_FanInput(p.OutdoorUnit.HeatFanRPM, p.OutdoorUnit.HeatFanCount, p.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += p.FanInput
            Next
            'FANの段数を１段と０段とした場合の計算 （この時点では1段とする）

            '室外側の最大能力時消費電力kW
            .OutsideInput = .CompInput + .FanInput

            '室外機入力比の計算
            If _ratedCalcInput <> 0D Then .InputRatio = .OutsideInput / _ratedCalcInput

            ' Same input-limit branch as the 6Tr stage, now with the parent temperatures; the 2.1
            ' floor and COP recomputation follow it.
            If .InputRatio > _parent.PiRatio Then
                CAPA_R_calc(_parent.InsideTemperature.HeatDB,
                                _parent.OutsideTemperature.HeatWB,
                                .DeltaTc,
                                .DeltaTe,
                                _saveResult2DeltaTc,
                                .HighPressureSaturationTemperature,
                                .LowPressureSaturationEnthalpy,
                                _preCompInput, _
                                _parent.WholeOutdoorUnits.HeatRatedCapacity,
                                .CapacityRatio,
                                .CompressionRatio,
                                _parent.CalculationMode)
            Else
                ' Within the limit, capacity ratio equals the operating-rate-scaled max-Hz ratio.
                .CapacityRatio = .CapacityRatioMaxHz
            End If

            '圧縮比最低値2.1
            If .CompressionRatio < 2.1D Then .CompressionRatio = 2.1D

            'COPｃの計算
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力ｋＷの計算
            If (.CompCOP + 1D) <> 0D Then .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1D)

            '室外側の最大能力時消費電力kW
            .OutsideInput = .CompInput + .FanInput

            '室外機入力比の計算
            If _ratedCalcInput <> 0D Then .InputRatio = .OutsideInput / _ratedCalcInput

            'COP
            '室外機入力比 ＝０以外の時のみ計算
            '室外機入力比に消費電力を掛けているため、消費電力が0の時、COPを算出しない。
            '循環風量０（電源ON時）の時も同様
            If (_ratedCalcInput * .InputRatio) <> 0D Then .COP = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (_ratedCalcInput * .InputRatio)

        End With
    End Sub

#End Region

#Region "成績計算"

    ''' <summary>
    ''' Returns True on every path; the outcome lives in _capacityRatio, _inputRatio, _COP and
    ''' _reviceInputRatio.
    ''' </summary>
    Private Function Calculation_A2W6N3Way() As Boolean

        '実運転率の範囲外なので終了
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits > 100 Then
            ' An operating rate above 100 % is outside the handled range, so all outputs are
            ' zeroed.
            _capacityRatio = 0D
            _inputRatio = 0D
            _COP = 0D
            _reviceInputRatio = 0D
            Return True
        End If

        '-	計算で使用する能力の能力比はエクセルの能力比と同様に０～１で処理する。（周波数ＨＺの計算：（２）項目３ａ））
        '-	（２）項目７）～１４）	 工程計算の能力比QiはF201からのため、実運転率F201と能力比の関連システムを構築する。

        '実運転率F201と能力比の関連
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits / 100

        '＃実運転率は、ここでの能力比ではなく計算結果に対し適用する。
        '＃（F201の範囲は、０－１００％）

        For Each outdoor As PACOutdoorUnit In _parent.OutdoorUnits
            ' Each result set gets its own PACResultOutdoorUnit per outdoor unit, so per-unit air
            ' flow and fan input from one stage do not overwrite another's.
            Dim opaResult As New PACResultOutdoorUnit
            opaResult.OutdoorUnit = outdoor
            _resultBase1.OutdoorUnitResults.Add(opaResult)

            opaResult = New PACResultOutdoorUnit
            opaResult.OutdoorUnit = outdoor
            _resultBase2.OutdoorUnitResults.Add(opaResult)

            opaResult = New PACResultOutdoorUnit
            opaResult.OutdoorUnit = outdoor
            _resultBase3.OutdoorUnitResults.Add(opaResult)

            opaResult = New PACResultOutdoorUnit
            opaResult.OutdoorUnit = outdoor
            _result.OutdoorUnitResults.Add(opaResult)
        Next

        '2稼働のフローチャートの数式で処理する 空調負荷・能力一覧表では3W 2W 1W　だが出力表示は能力AがO/Uモードが　Hd Cl Clの数値が無い場合O/Uモードをdefaultの計算処理の時
        '1の計算で最大周波数換算の能力比が１０００に持っていくための係数なので1より小さくなる

        Call CalculationST_A2W()

        ' Full rate at default temperatures: the standard cycle is the answer, so both ratios are
        ' 1 and COP comes from _resultBase1.
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            'ST計算の結果を出力する

            _inputRatio = 1D
            _capacityRatio = 1D
            _COP = _resultBase1.COP
            _reviceInputRatio = _inputRatio
            Return True
        End If

        ' These fill _resultBase3, whose values are returned at the next check.
        Call CalculationNowCapaSTPreValue()
        Call CalculationNowCapacityST()

        ' Default temperatures with a reduced rate return the _resultBase3 values.
        If _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB AndAlso
           _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            _inputRatio = _resultBase3.InputRatio
            _capacityRatio = _resultBase3.CapacityRatio
            _COP = _resultBase3.COP
            _reviceInputRatio = _inputRatio
            Return True
        End If

        ' These prepare and fill _resultBase2 at the default outside wet-bulb.
        Call CalculationPreparation_A2W()
        Call CalculationOutsideTemperature6_A2W()

        ' Only the inside dry-bulb differs, so the _resultBase2 values are the answer.
        If _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB Then
            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            _reviceInputRatio = _inputRatio
            Return True
        End If

        ' Outside wet-bulb differs from default, so the full final stage runs into _result.
        Call CalculationFinal_A2W()

        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP
        ' The revised input ratio equals the input ratio on every path.
        _reviceInputRatio = _inputRatio

        Return True

    End Function

    ''' <summary>
    ''' Standard cycle: starts from the system's rated heating high and low pressures at default
    ''' temperatures, applies no capacity-ratio scaling, and stores results in _resultBase1 for the
    ''' later stages.
    ''' </summary>
    Private Sub CalculationST_A2W()

        With _resultBase1

            'ステップ5
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            ''外気の比エンタルピ
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
            ''外気室内風量
            .OutsideVolumeWindQuantity = 0D
            For Each p As PACResultOutdoorUnit In .OutdoorUnitResults
                p.VolumeWindQuantity = Formula_CapacityWindQuantity(p.OutdoorUnit.HeatFanRPM, p.OutdoorUnit.HeatFanCount, p.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity += p.VolumeWindQuantity
            Next
            '外気質量流量
            If .AirRatioCapacity <> 0 Then .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity

            ' ステップ6を中に作る 熱交性能を加味した低圧飽和（蒸発）温度Toを計算する (通常のパターン)
            ' 低圧飽和（蒸発）温度Teは６Tr換算で計算してあるのは室外機（1台目）の換算圧力にても、２稼働・3稼働はこちらの計算結果を参照するため
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)
            ' Te and iFe come from the rated low pressure before the enthalpy difference is taken.
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ''外気比エンタルピtoの計算
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy
            ''低圧飽和（液線）比エンタルピiFe(1)からとその時の低圧飽和温度（液線）Te(2)を計算する
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            ' Converting enthalpy to temperature and back aligns Te with iFe across both formula
            ' pairs before the pressures are derived.
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            '/熱交性能を考慮したΔｉ１の計算結果（単位：kJ/kg）
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy

            '低圧機能の計算
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            '低圧飽和（蒸発）温度Teの計算
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            ''その時の低圧飽和（液線）比エンタルピiFeの計算
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            'ΔｔcΔｔe （℃）of the 式 12
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            ' ΔｔcΔｔe （℃）
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' Rated DeltaTc/DeltaTe ratio, kept with this stage's results.
            If .DeltaTe <> 0 Then .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe

            '低圧圧力の計算
            Dim low As Decimal = Formula_LowPressure(.LowPressureSaturationTemperature)
            ''高圧圧力の計算
            Dim high As Decimal = _parent.WholeOutdoorUnits.HeatHighPressure
            ' The rated high pressure is replaced by the pressure recomputed from Tc, so both
            ' pressures in the compression ratio follow the formulas, e.g. (2.9 + 0.1) / (0.7 +
            ' 0.1) = 3.75.
            high = Formula_HighPressure(.HighPressureSaturationTemperature)


            '圧縮比の計算
            .CompressionRatio = (high + 0.1D) / (low + 0.1D)

            '冷媒比容量の計算
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            'COPｃの計算
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力ｋＷの計算
            .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity / (.CompCOP + 1D)
            '１階建ての場合
            'FANの段数を１段と０段とした場合の計算 （この時点では1段とする）
            .FanInput = 0
            ' Fan input summed per unit; COP below is rated capacity over compressor plus fan
            ' input, e.g. 28 / (6.5 + 0.5) = 4.0.
            For Each p As PACResultOutdoorUnit In .OutdoorUnitResults
                p.FanInput = Formula_FanInput(p.OutdoorUnit.HeatFanRPM, p.OutdoorUnit.HeatFanCount, p.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += p.FanInput
            Next
            ' 外側の最大能力時消費電力kW
            .OutsideInput = .CompInput + .FanInput
            ''室外機入力の計算
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput

        End With

    End Sub

#End Region


End Class
