' Works out the heating cycle of an air-to-water system for the whole set of outdoor units, using
' the base class's refrigerant formulas to get capacity ratio, pressures, compressor and fan
' input, and COP. The four private routines share state through class fields.
' CalculationNowCapaSTPreValue fills the _nowCapaSTpre* baseline at a capacity ratio of 1.
' CalculationNowCapacityST runs the full cycle into _resultBase3 at the default indoor
' temperature. CalculationPreparation_A2W fills the _pre* fields, scaled by the indoor-temperature
' ratio Qi'. CalculationOutsideTemperature6_A2W runs the cycle again into _resultBase2 at the
' actual indoor temperature, with _resultBase1 as the rated reference throughout; each routine
' reads fields the ones before it write, so they must run in that order.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase


    ''' <summary>
    ''' Fills the _pre* fields for the actual indoor temperature: Qi', scaled capacity,
    ''' high-pressure saturation temperature and pressure, a low-side enthalpy corrected by ΔE, and
    ''' the compressor input target (Pi1' minus rated fan input). Qi' is (Ti − 47)/(Tdefault − 47).
    ''' For example, Ti 35 and default 20 give −12/−27 ≈ 0.444. If the default is exactly 47, Qi'
    ''' keeps whatever value it held before. It reads _nowCapaSTpreHighPressure, so
    ''' CalculationNowCapaSTPreValue must have run first.
    ''' </summary>
    Private Sub CalculationPreparation_A2W()

        'ΔTi’calc=Ti-24(Ti’-47)=13.8(℃)
        'Qi’=ΔTi’calc÷ΔTi’calc(定格)
        If _defaultInsideTemperature.HeatDB - 47 <> 0 Then _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47) / (_defaultInsideTemperature.HeatDB - 47)
        '能力pre_Capacity
        _preCapacity =
            _parent.WholeOutdoorUnits.HeatRatedCapacity *
            _preCapacityRatioQi *
            _forCalcCapacityRatio

        '高圧飽和温度pre_HighPressureSaturationTemperature
        '45-23*Qi’＋13.8＝32.9(℃)
        _preHighPressureSaturationTemperature =
            (_resultBase1.HighPressureSaturationTemperature -
                _defaultInsideTemperature.HeatDB) *
            _preCapacityRatioQi +
            _parent.InsideTemperature.HeatDB

        '高圧圧力pre_HighPressure
        '高圧圧力演算
        '＊計算モード初期値の場合は使用しない
        '　高圧圧力：上と同じ(設定条件6)
        If _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            ' When the actual indoor temperature equals the default one, the high pressure is the
            ' baseline value (the outdoor units' HeatHighPressure) rather than a value derived
            ' from the saturation temperature.
            _preHighPressure = _nowCapaSTpreHighPressure
        Else
            ' Otherwise the pressure comes from the scaled saturation temperature. For example,
            ' rated Tc 45, default 20, Qi' 0.444 and Ti 35 give 25 × 0.444 + 35 ≈ 46.1 as input.
            _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        End If

        '低圧圧力pre_LowPressure
        '低圧飽和温度pre_LowPressureSaturationTemperature
        'ΔE1（pre_deltaE）=i1-iL1=5.9(kj/kg)
        '低圧飽和エンタルピpre_LowPressureSaturationEnthalpy
        '＊算出値のため確認結果無し
        '低圧飽和温度pre_LowPressureSaturationTemperature
        '＊算出値のため確認結果無し
        '低圧飽和エンタルピ算出
        '低圧飽和エンタルピpre_LowPressureSaturationEnthalpy
        '＊算出値のため確認結果無し

        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        ' The low pressure is taken as given from the outdoor units; the temperature and enthalpy
        ' derived from it here are provisional and feed only the ΔE step below.
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        ' After this, ΔE scales the distance to the outside enthalpy by _forCalcCapacityRatio, so
        ' iL1 = iL − (iL − iL1) × ratio. A ratio of 1 leaves iL1 unchanged, and 0.5 moves it
        ' halfway toward the outside-air enthalpy before the round trip through temperature.
        _preLowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(_preLowPressureSaturationTemperature)

        '低圧飽和温度pre_LowPressureSaturationTemperature
        '低圧飽和エンタルピpre_LowPressureSaturationEnthalpy
        '[計算シートより]
        'ΔE1（pre_deltaE）
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        'iL1-ΔE1
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        '低圧飽和温度算出
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)
        '低圧圧力算出
        _preLowPressureSaturationEnthalpy =
            Formula_LowPressureSaturationEnthalpy(_preLowPressureSaturationTemperature)

        '入力（定格） x PIr Ratio
        '付録の高低圧能力補正比率　参照
        'Pi1’（pre_OutsideInput）
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio
        '低圧圧縮機入力（pre_CompInput）
        '＊算出値のため確認結果無し
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

    End Sub

    ''' <summary>
    ''' Runs the heating cycle at the actual indoor temperature into _resultBase2. It corrects ΔE
    ''' for air mass flow, sets the low side, bounds the capacity by Qi' and CMAX, then derives the
    ''' high pressure and the low side again. Next come compressor and fan input, the input-ratio
    ''' check against PiRatio (which may call CAPA_R_calc), and the final COP. It uses the _pre*
    ''' fields and reads RefrigerantRatioCapacity and BackUpDeltaTc_A2W from _resultBase3, so it
    ''' depends on CalculationPreparation_A2W and CalculationNowCapacityST having run.
    ''' </summary>
    Private Sub CalculationOutsideTemperature6_A2W()

        ' The outside-air state comes from the default outdoor wet-bulb temperature. The wind
        ' total is zeroed first so that calling this again does not add on top of an earlier sum.
        With _resultBase2

            '空気密度比(air_Ratio_Capacity）＝1.04(kg/m3)
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            '外気エンタルピ(Outside_Temperature_Enthalpy)＝30.43(kj/kg)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

            '風量合計(Outside_Volume_Wind_Quantity)
            .OutsideVolumeWindQuantity = 0

            ' Each unit's wind quantity is stored on its own result and added to the total. With
            ' no units the total stays 0, and so does the mass quantity while the density is
            ' nonzero.
            For Each result As PACResultOutdoorUnit In .OutdoorUnitResults
                ' The wind quantity depends only on fan speed, fan count, horsepower and
                ' calculation mode, not on any cycle value.
                result.VolumeWindQuantity =
                    Formula_CapacityWindQuantity(
                        result.OutdoorUnit.HeatFanRPM,
                        result.OutdoorUnit.HeatFanCount,
                        result.OutdoorUnit.HorsePower,
                        _parent.CalculationMode)
                .OutsideVolumeWindQuantity += result.VolumeWindQuantity
            Next result

            '空気重量合計(Outside_Mass_Quantity)＝0.13(m3/min)
            If .AirRatioCapacity <> 0 Then .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity

        End With

        ' ΔE revision is the gap between the outside-air enthalpy and the _pre low-side enthalpy,
        ' scaled by Qi'. For example, 30.43 − 243.80 = −213.37 at Qi' 1 becomes −106.685 at Qi'
        ' 0.5.
        _resultBase2.DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

        'm=冷房総風量(風量補正を行なう)÷空気密度λ
        '冷房総風量(Cooling_Wind_Quantity)
        '空気密度λ(air_Ratio_Capacity)
        Dim minutesCapacityQuantityRevision As Decimal = 0
        ' The local total m sums the same per-unit wind quantities again from the formula rather
        ' than from the stored results, so any change to the formula's arguments must be made in
        ' both loops.
        Dim airRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            minutesCapacityQuantityRevision +=
                Formula_CapacityWindQuantity(
                    result.OutdoorUnit.HeatFanRPM,
                    result.OutdoorUnit.HeatFanCount,
                    result.OutdoorUnit.HorsePower,
                    _parent.CalculationMode)
        Next result

        ' After dividing m by the air density, SigmaDeltaE scales ΔE by the rated mass flow (from
        ' _resultBase1) over the current one. For example, ΔE −200 with rated mass 100 and m 125
        ' gives −160.
        If airRatioCapacity <> 0 Then
            minutesCapacityQuantityRevision = minutesCapacityQuantityRevision / airRatioCapacity
            '静圧補正後ΔE(SigmaDeltaE)
            '=ΔE補正(DeltaE_Revision)×外気重量(Outside_Mass_Quantity)÷m
            _resultBase2.SigmaDeltaE = _resultBase2.DeltaE_Revision * _resultBase1.OutsideMassQuantity / minutesCapacityQuantityRevision
        Else
            ' In this branch SigmaDeltaE is not assigned, so the enthalpy below uses whatever
            ' value it already held.
            minutesCapacityQuantityRevision = 0
        End If

        '低圧圧力の飽和型飽和エンタルピ(Low_Pressure_Saturation_Enthalpy)
        '＝静圧補正後iL-静圧補正後ΔE(SigmaDeltaE)
        _resultBase2.LowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _resultBase2.SigmaDeltaE
        ' The ΔE-based enthalpy is saved before the pressure round trips overwrite it. The saved
        ' copy is the one compared with the rated low-side enthalpy and passed to
        ' Capa_calc_miniVRF, which here gets the refrigerant density ratio from _resultBase3.
        _resultBase2.SaveLowPressureSaturationEnthalpy = _resultBase2.LowPressureSaturationEnthalpy

        '蓄熱低圧飽和エンタルピ時の低圧飽和温度を算出
        '低圧圧力の飽和型飽和温度=LowPressureSaturationTemperatureFromEnthalpy(Low_Pressure_Saturation_Enthalpy)
        _resultBase2.LowPressureSaturationTemperature =
            Formula_LowPressureSaturationTemperatureFromEnthalpy(_resultBase2.LowPressureSaturationEnthalpy)

        '高圧飽和温度
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
        '低圧飽和サイクル 用 過熱度 ΔTe（DeltaTe）= 外気乾球温度(Default_OutsideTemperature)-低圧飽和温度(LowPressureSaturationTemperature)
        _resultBase2.DeltaTe = _defaultOutsideTemperature.HeatWB - _resultBase2.LowPressureSaturationTemperature

        ''↓計算シートでは「冷媒熱物性」　「低圧圧縮機吐出圧力算出」　「サイクルサーキット（一般　日本語版）」にあるが、
        ''比較しやすいようここで実行（戻しほうが良かったら戻して
        ''ΔTcをΔTeで除した値（DeltaTcDivideDeltaTe）
        If _resultBase2.DeltaTe <> 0 Then _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe

        ''低圧飽和温度算出
        ''　低圧圧力算出
        ''　低圧圧力（LowPressure）=LowPressure(低圧圧力の飽和型飽和温度)
        _resultBase2.LowPressure =
            Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        ''　圧縮比補正後圧縮比(CompressionRatio)=(高圧圧力（pre_HighPressure））+0.1*)/（低圧圧力（LowPressure)+0.1*)
        If _resultBase2.LowPressure + 0.1D <> 0 Then _resultBase2.CompressionRatio =
            (_preHighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        '冷媒密度比算出
        '　冷媒密度比(RefrigerantRatioCapacity）= 冷媒密度比（RefrigerantRatioCapacity）(低圧圧力)
        _resultBase2.RefrigerantRatioCapacity =
            Formula_RefrigerantRatioCapacity(_resultBase2.LowPressure)

        ''低圧飽和温度算出
        ''　低圧飽和温度=低圧飽和温度（LowPressureSaturationTemperature）(低圧圧力)
        _resultBase2.LowPressureSaturationTemperature =
            Formula_LowPressureSaturationTemperature(_resultBase2.LowPressure)

        ''低圧圧力算出
        ''　低圧飽和エンタルピー（LowPressureSaturationEnthalpy）=低圧飽和エンタルピー（LowPressureSaturationEnthalpy）(低圧飽和温度)
        _resultBase2.LowPressureSaturationEnthalpy =
            Formula_LowPressureSaturationEnthalpy(_resultBase2.LowPressureSaturationTemperature)

        '補正能力Qcalc1（CapacityRevision）
        Dim capacityRevision As Decimal = 0
        '=miniVRFの場合は計算を実行
        '蓄熱低圧飽和エンタルピーで計算
        If _resultBase2.SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then
            '能力算出
            '臨界点超過の場合（計算摩周）のため『low_press_present < low_press_result』で考慮 2021/01/12
            ''　能力(Capacity)=miniVRF能力(外気エンタルピ,低圧圧力の飽和型飽和エンタルピ,静圧補正後ΔE,冷媒密度比)*(miniVRFは定格) + (miniVRF以外)200*(1-(差し引き熱量/定格能力)
            capacityRevision = Capa_calc_miniVRF(
                _resultBase2.OutsideTemperatureEnthalpy, _resultBase2.SaveLowPressureSaturationEnthalpy,
                _resultBase2.SigmaDeltaE, _resultBase3.RefrigerantRatioCapacity) * _preCapacityRatioQi
        Else
            ' When the saved enthalpy is not below the rated low-side enthalpy, the correction
            ' formula is skipped and Qcalc1 is simply Qi'.
            capacityRevision = _preCapacityRatioQi
        End If

        '補正能力Qcalc1（CapacityRevision)>(Qi')　の時 補正能力Qcalc1 = (Qi')
        '    それ以外は 補正能力Qcalc1
        If capacityRevision > _preCapacityRatioQi Then
            ' Qcalc1 is capped at Qi'. For example, with Qi' 0.8, a Qcalc1 of 0.9 becomes 0.8,
            ' while 0.7 stays 0.7.
            _resultBase2.CapacityRatioRatedHz = _preCapacityRatioQi
        Else
            _resultBase2.CapacityRatioRatedHz = capacityRevision
        End If

        'CMAX'=Cr'*（CSM'/Qcalc1)
        'Cr’（CapacityRatio_PowerSupply)
        'CSM’（InsideTemperature)
        '定格能力/1.2)
        Dim capacityMax_Y As Decimal = 0
        ' The CMAX candidate is Qcalc1 × surplus ÷ _forCalcCapacityRatio. For example, 0.7 × 1.2 ÷
        ' 1.0 = 0.84.
        capacityMax_Y =
            _resultBase2.CapacityRatioRatedHz *
            (_parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy /
                _forCalcCapacityRatio)
        ' The candidate is limited to Qi' and then multiplied by _forCalcCapacityRatio, so the
        ' stored CMAX can exceed Qi' when that ratio is above 1. For example, min(0.84, 0.8) × 1.1
        ' = 0.88.
        _resultBase2.CapacityRatioMaxHz =
            If(capacityMax_Y < _preCapacityRatioQi, capacityMax_Y, _preCapacityRatioQi)
        '【1.05の計算を削除】
        _resultBase2.CapacityRatioMaxHz = _resultBase2.CapacityRatioMaxHz * _forCalcCapacityRatio

        ''高圧飽和温度算出
        ''    高圧飽和温度（HighPressureSaturationTemperature)= ΔTc (DeltaTc)*(CapMAxHz/Qi')+室内入口空気エンタルピ(InsideTemperature.HeatDB)
        If _preCapacityRatioQi <> 0 Then
            ' The high-pressure saturation temperature is rescaled by CMAX/Qi' around the actual
            ' indoor temperature, using the ΔTc taken from the _pre saturation temperature. If Qi'
            ' is 0, the previous value is kept.
            _resultBase2.HighPressureSaturationTemperature = _resultBase2.DeltaTc * (_resultBase2.CapacityRatioMaxHz / _preCapacityRatioQi) _
            + _parent.InsideTemperature.HeatDB
        End If
        ''高圧圧力を算出
        ''    高圧圧力（HighPressure) = HighPressure(飽和温度, 能力比率)
        Dim tempCompare As Decimal
        ' This sets a floor for the saturation temperature: Ti + 15 + 2.5·CMAX − 0.5. For example,
        ' Ti 35 and CMAX 0.8 give 35 + 15 + 2.0 − 0.5 = 51.5.
        tempCompare = _parent.InsideTemperature.HeatDB + 15 + (2.5D * _resultBase2.CapacityRatioMaxHz - 0.5D)
        ' Only the pressure uses the larger of the floor and the saturation temperature. The
        ' stored saturation temperature keeps the unfloored value, and ΔTc below is taken from it.
        _resultBase2.HighPressure = Formula_HighPressure(Math.Max(tempCompare, _resultBase2.HighPressureSaturationTemperature))

        ''過熱度を最大能力と補正能力にて比較　2020/10/27
        '' 2) ラグ 2 補正能力per とCmax 比較の修正をお願いします 新たにΔTe'という項目を作成し Cmax であれば
        '' ΔTe' = ΔTcreset/ΔTc*ΔTe Qcalc2であれば ΔTe' = ΔTe とします
        ''　※ΔTcresetの定義は過去ラグのExcelに記載の通りです
        ''　　基本はΔTcresetはΔTcと等しくなりますが、補正能力>Cmaxの場合はresetがかかり、ΔTcは上昇し、ΔTcresetは固定されます
        _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB
        '    低圧飽和温度(LowPressureSaturationTemperature)=室外入口空気温度(WB)
        '    -ΔTe・(Qcalc2>Cmaxのとき ΔTe'=ΔTcreset/ΔTc*ΔTe)
        _resultBase2.DeltaTe = _defaultOutsideTemperature.HeatWB - _resultBase2.LowPressureSaturationTemperature
        ' ΔTe is first taken from the low-side temperature left by the pressure round trip. When
        ' CMAX exceeds Qcalc1, ΔTe is instead the new ΔTc divided by the ΔTc/ΔTe ratio saved
        ' earlier, which keeps the old proportion. For example, a saved ratio of 2 and a new ΔTc
        ' of 12 give ΔTe 6.
        If _resultBase2.CapacityRatioMaxHz > _resultBase2.CapacityRatioRatedHz Then
            ' A zero saved ratio leaves ΔTe as just computed, which avoids dividing by zero.
            If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        ' The low side is rebuilt from ΔTe. For example, wet-bulb 7 and ΔTe 6 give 1, from which
        ' the enthalpy and low pressure below are derived.
        _resultBase2.LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - _resultBase2.DeltaTe

        ''低圧飽和エンタルピーを算出
        ''    低圧飽和エンタルピー（LowPressureSaturationEnthalpy）=低圧飽和エンタルピー（LowPressureSaturationEnthalpy）(低圧飽和温度)
        _resultBase2.LowPressureSaturationEnthalpy =
            Formula_LowPressureSaturationEnthalpy(_resultBase2.LowPressureSaturationTemperature)
        ''低圧圧力を算出
        ''    低圧圧力（LowPressure）=LowPressure(低圧飽和温度)
        _resultBase2.LowPressure =
            Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        ''圧縮比
        If _resultBase2.LowPressure + 0.1D <> 0 Then
            ' Both pressures are offset by 0.1 before dividing. For example, 2.9 and 0.9 give
            ' 3.0/1.0 = 3.0. A zero denominator keeps the earlier ratio.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        End If
        '    圧縮機COP(CompCOP)=圧縮機COP(CompressionRatio) {BG69}
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)

        '単元毎低圧圧縮機入力(IndoorCompInput)=CMAX(CapacityRatioMaxHz)*定格能力）(_parent.WholeOutdoorUnits.HeatRatedCapacity)/圧縮機COP)
        '低圧圧縮機吐出圧力
        If _resultBase2.CompCOP + 1 <> 0 Then
            ' This first compressor input is for CMAX: rated capacity × CMAX ÷ (COP + 1). For
            ' example, 10 × 0.8 ÷ 4 = 2. It is used only for the input-ratio check below.
            _resultBase2.CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * _resultBase2.CapacityRatioMaxHz) / (_resultBase2.CompCOP + 1)
        End If

        ''Fan入力の設定
        _resultBase2.FanInput = 0
        ' Fan input is zeroed and then summed per unit; it stays the same through the rest of the
        ' method.
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            result.FanInput =
                Formula_FanInput(
                    result.OutdoorUnit.HeatFanRPM,
                    result.OutdoorUnit.HeatFanCount,
                    result.OutdoorUnit.HorsePower,
                    _parent.CalculationMode)
            ' Each unit's fan input is kept on its result as well as added to the overall total.
            _resultBase2.FanInput += result.FanInput
        Next result

        '    外気系入力(計算シート)=CM=C+Fan入力(FanInput)
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        '入力比=外気系入力(OutsideInput/外気系入力（定格)(_resultBase1.OutsideInput)

        If _resultBase1.OutsideInput <> 0 Then _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        ''JadgeRatio外気系入力PI入力比のチェック
        ''入力比 > PI入力比(_parent.PiRatio)であれば、CAPA_R_calc関数を実行（①）を行い、能力比を算出
        If _resultBase2.InputRatio > _parent.PiRatio Then
            ''CAPA_R_calc（Ti,To,ΔTC,ΔTe,BackUPΔTc''最新のΔTcを設定する,TCのHL,iL,CPINCをセットし
            ''制約CMAXHZ,制約CMINHZにてOKを返す
            CAPA_R_calc(_parent.InsideTemperature.HeatDB, _defaultOutsideTemperature.HeatWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase3.BackUpDeltaTc_A2W, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationEnthalpy, _preCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, _resultBase2.CapacityRatio, _resultBase2.CompressionRatio, _parent.CalculationMode)
        Else ''入力比 <= PI入力比であれば、能力比に制約cMAXHz(CapMAxHz)を入力
            ' If the input ratio is within PiRatio, the capacity ratio is CMAX. Otherwise it comes
            ' from the CAPA_R_calc call. That call's arguments include CapacityRatio and
            ' CompressionRatio, _resultBase3's BackUpDeltaTc_A2W, and _preCompInput.
            _resultBase2.CapacityRatio = _resultBase2.CapacityRatioMaxHz
        End If

        ''圧縮比チェック
        ''  圧縮比 < 2.1 の場合は 圧縮比=2.1
        If _resultBase2.CompressionRatio < 2.1D Then _resultBase2.CompressionRatio = 2.1D

        ''圧縮機COP算出
        ''　圧縮機COP(CompCOP)=圧縮機COP(CompressionRatio){BG69}
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)

        ''圧縮機入力算出  {BG70}
        ''　単元毎低圧圧縮機入力(CompInput)=定格能力(_parent.WholeOutdoorUnits.HeatRatedCapacity)*能力比(CapacityRatio)/(圧縮機COP+1)
        If _resultBase2.CompCOP + 1 <> 0 Then
            ' The compression ratio was floored at 2.1 just before (a ratio of 1.8 becomes 2.1),
            ' so the COP here and this compressor input reflect the final capacity ratio, not
            ' CMAX.
            _resultBase2.CompInput =
                (_parent.WholeOutdoorUnits.HeatRatedCapacity * _resultBase2.CapacityRatio) / (_resultBase2.CompCOP + 1)
        End If

        '外気系入力(計算シート)=CM=圧縮機入力(CompInput)+Fan入力(FanInput)
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        '入力比=外気系入力(OutsideInput)÷外気系入力(定格)(_resultBase1.OutsideInput)
        If _resultBase1.OutsideInput <> 0 Then _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        ''JadgeRatioCOPの算出
        ''CompCOP = 定格能力(_parent.WholeOutdoorUnits.HeatRatedCapacity)*能力比(CapacityRatio)/（入力(OutsideInput)*入力比(InputRatio)）
        If _resultBase1.OutsideInput * _resultBase2.InputRatio <> 0 Then
            ' Because the input ratio equals the outside input ÷ the rated outside input, the
            ' denominator works out to the current outside input. For example, 10 × 0.8 ÷ 2.5 =
            ' 3.2.
            _resultBase2.COP = (_parent.WholeOutdoorUnits.HeatRatedCapacity * _resultBase2.CapacityRatio) / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If


    End Sub

    ''' <summary>
    ''' Fills the baseline at Qi = 1. With Qi 1 the saturation temperature works out to exactly the
    ''' rated one, (Tc − Tdefault) × 1 + Tdefault. It then takes both pressures from the outdoor
    ''' units, runs the same ΔE correction of the low-side enthalpy as the _pre path, and sets the
    ''' compressor target. CalculationPreparation_A2W and CalculationNowCapacityST both read these
    ''' fields.
    ''' </summary>
    Private Sub CalculationNowCapaSTPreValue()

        '[計算シートより]
        'Qi'（現在能力ST時）
        _nowCapaSTpreCapacityRatioQi = 1

        ''現在能力ST時能力(now_CapaST_preCapacity)=定格能力(_parent.WholeOutdoorUnits.HeatRatedCapacity)_
        '   *Qi(now_CapaST_preCapacityRatioQi)     _
        '   *冷房、暖房、冷暖平均 （「条件設定」シートの換算係数）を乗じる(_forCalcCapacityRatio)
        _nowCapaSTpreCapacity =
            _parent.WholeOutdoorUnits.HeatRatedCapacity *
            _nowCapaSTpreCapacityRatioQi *
            _forCalcCapacityRatio

        '現在能力ST時高圧飽和温度(now_CapaST_preHighPressureSaturationTemperature)
        '   =(高圧飽和温度(補正前)(HighPressureSaturationTemperature) - 高圧飽和温度(運転条件)(Default_InsideTemperature)) * 現在能力ST時Qi(now_CapaST_preCapacityRatioQi) + 高圧飽和温度(運転条件)(Default_InsideTemperature)
        _nowCapaSTpreHighPressureSaturationTemperature =
            (_resultBase1.HighPressureSaturationTemperature -
                _defaultInsideTemperature.HeatDB) *
            _nowCapaSTpreCapacityRatioQi +
            _defaultInsideTemperature.HeatDB

        '現在能力ST時高圧(now_CapaST_preHighPressure)
        _nowCapaSTpreHighPressure = _parent.WholeOutdoorUnits.HeatHighPressure

        '低圧圧力(now_CapaST_Low_Pressure)
        _nowCapaSTpreLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        '現在能力ST時低圧飽和温度(now_CapaST_preLowPressureSaturationTemperature)
        _nowCapaSTpreLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_nowCapaSTpreLowPressure)

        '現在能力ST時低圧飽和エンタルピ(now_CapaST_preLowPressureSaturationEnthalpy)
        _nowCapaSTpreLowPressureSaturationEnthalpy =
            Formula_LowPressureSaturationEnthalpy(_nowCapaSTpreLowPressureSaturationTemperature)

        '現在能力ST時ΔE1(now_CapaST_preDeltaE)=(外気エンタルピ(_resultBase1.OutsideTemperatureEnthalpy)-現在能力ST時低圧飽和エンタルピ(now_CapaST_preLowPressureSaturationEnthalpy))*能力比(後でCAPA_R_calcしてから値を入れる)(_forCalcCapacityRatio)=5.9(kj/kg)
        _nowCapaSTpreDeltaE =
            (_resultBase1.OutsideTemperatureEnthalpy - _nowCapaSTpreLowPressureSaturationEnthalpy) *
            _forCalcCapacityRatio

        '現在能力ST時低圧飽和エンタルピ(now_CapaST_preLowPressureSaturationEnthalpy)=(外気エンタルピ(_resultBase1.OutsideTemperatureEnthalpy)-現在能力ST時低圧飽和エンタルピ((now_CapaST_preDeltaE))=243.80(kj/kg)
        _nowCapaSTpreLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _nowCapaSTpreDeltaE
        '現在能力ST時低圧飽和温度(now_CapaST_preLowPressureSaturationTemperature)=LowPressureSaturationTemperatureFromEnthalpy(現在能力ST時低圧飽和エンタルピ（計算シート））=-2.51(℃)
        _nowCapaSTpreLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_nowCapaSTpreLowPressureSaturationEnthalpy)
        '現在能力ST時低圧飽和エンタルピ（now_CapaST_preLowPressureSaturationEnthalpy)=LowPressureSaturationEnthalpy(現在能力ST時低圧飽和温度(now_CapaST_preLowPressureSaturationTemperature))=243.80; (kj/kg)
        _nowCapaSTpreLowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(_nowCapaSTpreLowPressureSaturationTemperature)

        'Pi1（現在ST Pi1(now_CapaST_preOutsideInput)=入力（定格）(_resultBase1.OutsideInput)*PIr比率(_parent.PiRatio)
        _nowCapaSTpreOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio

        '低圧圧縮機入力(now_CapaST_preCompInput)=現在能力ST時Pi1(now_CapaST_preOutsideInput)-室外機FAN入力(_resultBase1_.Fan_Input)
        _nowCapaSTpreCompInput = _nowCapaSTpreOutsideInput - _resultBase1.FanInput

    End Sub

    ''' <summary>
    ''' Runs the same cycle as the A2W routine, but into _resultBase3, at the default indoor
    ''' temperature, with Qi fixed at 1 and fed by the _nowCapaSTpre* fields. It also stores
    ''' BackUpDeltaTc_A2W and RefrigerantRatioCapacity, which the later A2W cycle reads.
    ''' </summary>
    Private Sub CalculationNowCapacityST()

        'ΔTcreset=Tc_result_now_CapaST_pre-Tc
        'Tc‘calc=(ΔTcreset÷ΔTc(定格))+To

        'Qcalc1=Qcalc1(ΔTcreset,ΔTe1,ΔTcreset定格,ΔTe定格,Qc_now_CapaST_pre)
        '=Qc_now_CapaST_preを満たす負荷点（切片を含む）周辺の能力の低い方のデータ×欠測確率αにより決まる係数
        'ΔTcreset定格,ΔTe定格は　定格能力を満たす負荷点周辺のデータ
        '※Qcalc1が現在能力STpreより大きい場合、Qcalc1=現在能力ST_pre_Capacityとする。
        '(後ろの能力比率計算箇所あり)

        '常にPi1’を入力する（Txは測定環境によらず、43℃の時を考える)

        '禁止領域係数αが1以上の時CMAXを能力ガイダンス最大能力の数値とする。

        With _resultBase3

            '空気密度比(air_Ratio_Capacity）＝1.04(kg/m3)
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            '外気エンタルピ(Outside_Temperature_Enthalpy)＝30.43(kj/kg)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

            '風量合計(Outside_Volume_Wind_Quantity)
            .OutsideVolumeWindQuantity = 0

            ' The per-unit wind quantity and the total are rebuilt each call, as in the A2W cycle.
            For Each result As PACResultOutdoorUnit In .OutdoorUnitResults
                ' It takes the same arguments as the other wind-quantity calls, so all the loops
                ' give equal per-unit values.
                result.VolumeWindQuantity =
                    Formula_CapacityWindQuantity(
                        result.OutdoorUnit.HeatFanRPM,
                        result.OutdoorUnit.HeatFanCount,
                        result.OutdoorUnit.HorsePower,
                        _parent.CalculationMode)
                ' The total feeds OutsideMassQuantity; the SigmaDeltaE step below uses the rated
                ' mass flow from _resultBase1 rather than this one.
                .OutsideVolumeWindQuantity += result.VolumeWindQuantity
            Next result

            '空気重量合計(Outside_Mass_Quantity)
            If .AirRatioCapacity <> 0 Then .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity

        End With

        'ΔE1'（DeltaE)=(iL-iL1')*(Qi=1)=(30.43-243.80) * 1=-213.37(kj/kg)
        _resultBase3.DeltaE_Revision =
            (_resultBase3.OutsideTemperatureEnthalpy - _nowCapaSTpreLowPressureSaturationEnthalpy) * _nowCapaSTpreCapacityRatioQi

        'm=冷房総風量(風量補正を行なう)÷空気密度λ
        '冷房総風量(Cooling_Wind_Quantity)
        '空気密度λ(air_Ratio_Capacity)
        Dim minutesCapacityQuantityRevision As Decimal = 0

        ' This second sum must match the loop above for m to agree with the stored wind total.
        Dim airRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
        For Each result As PACResultOutdoorUnit In _resultBase3.OutdoorUnitResults
            minutesCapacityQuantityRevision +=
                Formula_CapacityWindQuantity(
                    result.OutdoorUnit.HeatFanRPM,
                    result.OutdoorUnit.HeatFanCount,
                    result.OutdoorUnit.HorsePower,
                    _parent.CalculationMode)
        Next result

        ' SigmaDeltaE scales ΔE by the rated mass flow over m. If the two are equal, ΔE passes
        ' through unchanged; if m is twice the rated flow, ΔE is halved.
        If airRatioCapacity <> 0 Then
            minutesCapacityQuantityRevision = minutesCapacityQuantityRevision / airRatioCapacity
            '静圧補正後ΔE(SigmaDeltaE)
            '=ΔE補正(DeltaE_Revision)×外気重量(Outside_Mass_Quantity)÷m
            _resultBase3.SigmaDeltaE = _resultBase3.DeltaE_Revision * _resultBase1.OutsideMassQuantity / minutesCapacityQuantityRevision
        Else
            ' As in the A2W cycle, SigmaDeltaE keeps its previous value when the air density is 0.
            minutesCapacityQuantityRevision = 0
        End If

        '低圧圧力の飽和型飽和エンタルピ(Low_Pressure_Saturation_Enthalpy)
        '＝静圧補正後iL-静圧補正後ΔE(SigmaDeltaE)
        '30.43-(-213.37)=243.80
        _resultBase3.LowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _resultBase3.SigmaDeltaE
        ' The copy is kept for the rated-enthalpy comparison and for Capa_calc_miniVRF, because
        ' the fields below are overwritten.
        _resultBase3.SaveLowPressureSaturationEnthalpy = _resultBase3.LowPressureSaturationEnthalpy

        '蓄熱低圧飽和エンタルピ時の低圧飽和温度を算出
        '低圧圧力の飽和型飽和温度=LowPressureSaturationTemperatureFromEnthalpy(Low_Pressure_Saturation_Enthalpy)
        _resultBase3.LowPressureSaturationTemperature =
            Formula_LowPressureSaturationTemperatureFromEnthalpy(_resultBase3.LowPressureSaturationEnthalpy)

        '高圧飽和温度
        'ΔTc(DeltaTc)=(現在能力ST時高圧飽和温度(now_CapaST_preHighPressureSaturationTemperature) - 高圧飽和温度(運転条件)(Default_InsideTemperature))
        _resultBase3.DeltaTc = _nowCapaSTpreHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

        '補正しない元の値をBackUpDeltaTc_A2Wへずらしておく
        _resultBase3.BackUpDeltaTc_A2W = _resultBase3.DeltaTc

        '低圧飽和サイクル 用 過熱度 ΔTe（DeltaTe）= 外気乾球温度(Default_OutsideTemperature)-低圧飽和温度(LowPressureSaturationTemperature)
        _resultBase3.DeltaTe = _defaultOutsideTemperature.HeatWB - _resultBase3.LowPressureSaturationTemperature

        ''↓計算シートでは「冷媒熱物性」　「低圧圧縮機吐出圧力算出」　「サイクルサーキット（一般　日本語版）」にあるが、
        ''比較しやすいようここで実行（戻しほうが良かったら戻して
        ''ΔTcをΔTeで除した値（DeltaTcDivideDeltaTe）
        If _resultBase3.DeltaTe <> 0 Then _resultBase3.DeltaTcDivideDeltaTe = _resultBase3.DeltaTc / _resultBase3.DeltaTe

        ''低圧飽和温度算出
        ''　低圧圧力算出
        ''　低圧圧力（LowPressure）=LowPressure(低圧圧力の飽和型飽和温度)
        _resultBase3.LowPressure =
            Formula_LowPressure(_resultBase3.LowPressureSaturationTemperature)

        ''　圧縮比補正後圧縮比(CompressionRatio)=(現在能力ST時高圧(now_CapaST_preHighPressure))+0.1*)/（低圧圧力（LowPressure)+0.1*)
        If _resultBase3.LowPressure + 0.1D <> 0 Then _resultBase3.CompressionRatio =
            (_nowCapaSTpreHighPressure + 0.1D) / (_resultBase3.LowPressure + 0.1D)

        '冷媒密度比算出
        '　冷媒密度比(RefrigerantRatioCapacity）= 冷媒密度比（RefrigerantRatioCapacity）(低圧圧力)
        _resultBase3.RefrigerantRatioCapacity =
            Formula_RefrigerantRatioCapacity(_resultBase3.LowPressure)

        ''低圧飽和温度算出
        ''　低圧飽和温度=低圧飽和温度（LowPressureSaturationTemperature）(低圧圧力)
        _resultBase3.LowPressureSaturationTemperature =
            Formula_LowPressureSaturationTemperature(_resultBase3.LowPressure)

        ''低圧圧力算出
        ''　低圧飽和エンタルピー（LowPressureSaturationEnthalpy）=低圧飽和エンタルピー（LowPressureSaturationEnthalpy）(低圧飽和温度)
        _resultBase3.LowPressureSaturationEnthalpy =
            Formula_LowPressureSaturationEnthalpy(_resultBase3.LowPressureSaturationTemperature)

        '補正能力Qcalc1（CapacityRevision）
        Dim capacityRevision As Decimal = 0

        '=miniVRFの場合は計算を実行
        '蓄熱低圧飽和エンタルピーで計算
        If _resultBase3.SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then
            '能力算出
            '　能力(Capacity)=miniVRF能力算出関数(外気エンタルピ,低圧圧力の飽和型飽和エンタルピ,静圧補正後ΔE,冷媒密度比)*(miniVRFは定格) + (miniVRF以外)200*(1-(差し引き熱量/定格能力)
            Dim capa As Decimal = 0
            ' Every input comes from _resultBase3 itself, including the refrigerant density ratio
            ' just set from the low pressure.
            capa = Capa_calc_miniVRF(
                _resultBase3.OutsideTemperatureEnthalpy,
                _resultBase3.SaveLowPressureSaturationEnthalpy,
                _resultBase3.SigmaDeltaE,
                _resultBase3.RefrigerantRatioCapacity)
            ' Multiplying by Qi = 1 leaves the computed capacity unchanged.
            capacityRevision = capa * _nowCapaSTpreCapacityRatioQi
        Else
            ' When the correction formula is skipped, Qcalc1 is 1.
            capacityRevision = _nowCapaSTpreCapacityRatioQi
        End If

        '補正能力Qcalc1（CapacityRevision)>(Qi (_nowCapaSTpreCapacityRatioQi))　の時 補正能力Qcalc1 = Qi
        '    それ以外は 補正能力Qcalc1
        If capacityRevision > _nowCapaSTpreCapacityRatioQi Then
            ' Qcalc1 is capped at Qi, so the rated-Hz ratio never exceeds 1.
            _resultBase3.CapacityRatioRatedHz = _nowCapaSTpreCapacityRatioQi
        Else
            ' A Qcalc1 at or below 1 is kept as is.
            _resultBase3.CapacityRatioRatedHz = capacityRevision
        End If

        'CMAX'=Cr'*（CSM'/Qcalc1)
        'Cr’（CapacityRatio_PowerSupply)
        'CSM’（InsideTemperature)
        '定格能力/1.2)

        '能力比(補正後)(CapacityRatioRatedHz)*定格能力サープラス(ToRatedCapacitySurplusEnergy)
        Dim CapacityRatioRatedHz_ToRatedCapacitySurplusEnergy As Decimal
        ' This path compares the product without dividing by _forCalcCapacityRatio, whereas the
        ' A2W cycle compares the divided value, so the two can choose differently when the ratio
        ' is not 1.
        CapacityRatioRatedHz_ToRatedCapacitySurplusEnergy =
            _resultBase3.CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy

        ''_nowCapaSTpreCapacityRatioQi(Qi)より比較小さい場合の処理が追加

        ''制約-大値(CapMAxHz)=(能力比(補正後)(CapacityRatioRatedHz)*定格能力サープラス)<現在能力ST時Qi(_nowCapaSTpreCapacityRatioQi) ? 能力比(CapacityRatioRatedHz)*(定格能力サープラス(ToRatedCapacitySurplusEnergy)/換算係数)
        '   : 現在能力ST時Qi(_nowCapaSTpreCapacityRatioQi)を代入
        If (CapacityRatioRatedHz_ToRatedCapacitySurplusEnergy) < _nowCapaSTpreCapacityRatioQi Then
            ' For example, Qcalc1 0.9, surplus 1.1 and ratio 1.2 give a product of 0.99, which is
            ' below 1. CMAX becomes 0.9 × 1.1 ÷ 1.2 = 0.825, and then 0.99 after the
            ' multiplication below.
            _resultBase3.CapacityRatioMaxHz = _resultBase3.CapacityRatioRatedHz * (_parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio)
        Else
            ' A product of 1 or more sets CMAX to 1 before it is scaled by _forCalcCapacityRatio.
            _resultBase3.CapacityRatioMaxHz = _nowCapaSTpreCapacityRatioQi
        End If

        '[1.05の計算を削除]
        _resultBase3.CapacityRatioMaxHz = _resultBase3.CapacityRatioMaxHz * _forCalcCapacityRatio

        ''高圧飽和温度算出
        ''    高圧飽和温度（HighPressureSaturationTemperature)= ΔTc (DeltaTc)*(CapMAxHz/_nowCapaSTpreCapacityRatioQi(現在能力ST時Qi)+室内入口空気エンタルピ(InsideTemperature.HeatDB)
        If _nowCapaSTpreCapacityRatioQi <> 0 Then
            ' The rescaling is around the default indoor temperature; with Qi 1 the factor is just
            ' CMAX.
            _resultBase3.HighPressureSaturationTemperature = _resultBase3.DeltaTc * (_resultBase3.CapacityRatioMaxHz / _nowCapaSTpreCapacityRatioQi) _
            + _defaultInsideTemperature.HeatDB
        End If
        ''高圧圧力を算出
        Dim tempCompare As Decimal
        ' The floor also uses the default indoor temperature. For example, 20 + 15 + 2.5 × 1 − 0.5
        ' = 37.
        tempCompare = _defaultInsideTemperature.HeatDB + 15 + (2.5D * _resultBase3.CapacityRatioMaxHz - 0.5D)
        ' The stored saturation temperature stays unfloored, so ΔTc below can be smaller than the
        ' one the pressure implies.
        _resultBase3.HighPressure = Formula_HighPressure(Math.Max(tempCompare, _resultBase3.HighPressureSaturationTemperature))

        ''過熱度を最大能力と補正能力にて比較　2020/10/27
        '' 2) ラグ 2 補正能力per とCmax 比較の修正をお願いします 新たにΔTe'という項目を作成し Cmax であれば
        '' ΔTe' = ΔTcreset/ΔTc*ΔTe Qcalc2であれば ΔTe' = ΔTe とします
        ''　※ΔTcresetの定義は過去ラグのExcelに記載の通りです
        ''　　基本はΔTcresetはΔTcと等しくなりますが、補正能力>Cmaxの場合はresetがかかり、ΔTcは上昇し、ΔTcresetは固定されます

        '''高圧飽和温度を元に過熱度を計算(DeltaTc,DeltaTe)　2020/10/27
        ''    ΔTc（DeltaTc）=高圧飽和温度(HighPressureSaturationTemperature)-室内入口空気温度(_defaultInsideTemperature.HeatDB)
        _resultBase3.DeltaTc = _resultBase3.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
        ''    低圧飽和温度(LowPressureSaturationTemperature)=室外入口空気温度(WB)
        ''    -ΔTe・(Qcalc2>Cmaxのとき ΔTe'=ΔTcreset/ΔTc*ΔTe)
        _resultBase3.DeltaTe = _defaultOutsideTemperature.HeatWB - _resultBase3.LowPressureSaturationTemperature
        ' Same ΔTe rule as the A2W cycle: when CMAX exceeds Qcalc1, ΔTe follows the new ΔTc
        ' through the saved ΔTc/ΔTe ratio.
        If _resultBase3.CapacityRatioMaxHz > _resultBase3.CapacityRatioRatedHz Then
            ' This is skipped when the saved ratio is 0, for example when ΔTe was 0 at that step.
            If _resultBase3.DeltaTcDivideDeltaTe <> 0 Then _resultBase3.DeltaTe = _resultBase3.DeltaTc / _resultBase3.DeltaTcDivideDeltaTe
        End If
        ' This low-side temperature drives the enthalpy, the low pressure and the compression
        ' ratio below.
        _resultBase3.LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - _resultBase3.DeltaTe

        ''低圧飽和エンタルピーを算出
        ''    低圧飽和エンタルピー（LowPressureSaturationEnthalpy）=低圧飽和エンタルピー（LowPressureSaturationEnthalpy）(低圧飽和温度)
        _resultBase3.LowPressureSaturationEnthalpy =
            Formula_LowPressureSaturationEnthalpy(_resultBase3.LowPressureSaturationTemperature)
        ''低圧圧力を算出
        ''    低圧圧力（LowPressure）=LowPressure(低圧飽和温度)
        _resultBase3.LowPressure =
            Formula_LowPressure(_resultBase3.LowPressureSaturationTemperature)

        ''圧縮比
        If _resultBase3.LowPressure + 0.1D <> 0 Then
            ' The high pressure is the floored one from above, so the compression ratio uses it
            ' rather than the baseline pressure used earlier.
            _resultBase3.CompressionRatio = (_resultBase3.HighPressure + 0.1D) / (_resultBase3.LowPressure + 0.1D)
        End If
        '    圧縮機COP(CompCOP)=圧縮機COP(CompressionRatio) {BG69}
        _resultBase3.CompCOP = Formula_CompCOP(_resultBase3.CompressionRatio, _parent.CalculationMode)

        '単元毎低圧圧縮機入力(IndoorCompInput)=CMAX(CapacityRatioMaxHz)*定格能力）(_parent.WholeOutdoorUnits.HeatRatedCapacity)/圧縮機COP)
        '低圧圧縮機吐出圧力
        If _resultBase3.CompCOP + 1 <> 0 Then
            ' The compressor input at CMAX is used only for the PiRatio comparison that follows.
            _resultBase3.CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * _resultBase3.CapacityRatioMaxHz) / (_resultBase3.CompCOP + 1)
        End If

        ''Fan入力の設定
        _resultBase3.FanInput = 0
        ' Fan input is rebuilt from zero each call.
        For Each result As PACResultOutdoorUnit In _resultBase3.OutdoorUnitResults
            result.FanInput =
                Formula_FanInput(
                    result.OutdoorUnit.HeatFanRPM,
                    result.OutdoorUnit.HeatFanCount,
                    result.OutdoorUnit.HorsePower,
                    _parent.CalculationMode)
            ' The overall fan total is added to the compressor input to give the outside input.
            _resultBase3.FanInput += result.FanInput
        Next result

        '    外気系入力(OutsideInput)=CompInput+Fan入力(FanInput)
        _resultBase3.OutsideInput = _resultBase3.CompInput + _resultBase3.FanInput
        '入力比=外気系入力(OutsideInput/外気系入力（定格)(_resultBase1.OutsideInput)

        If _resultBase1.OutsideInput <> 0 Then _resultBase3.InputRatio = _resultBase3.OutsideInput / _resultBase1.OutsideInput
        ''JadgeRatio外気系入力PI入力比のチェック
        ''入力比 > PI入力比(_parent.PiRatio)であれば、CAPA_R_calc関数を実行（①）を行い、能力比を算出
        If _resultBase3.InputRatio > _parent.PiRatio Then
            ''CAPA_R_calc（Ti,To,ΔTC,ΔTe,BackUPΔTc''最新のΔTcを設定する,TCのHL,iL,CPINCをセットし
            ''制約CMAXHZ,制約CMINHZにてOKを返す
            CAPA_R_calc(_defaultInsideTemperature.HeatDB, _defaultOutsideTemperature.HeatWB, _resultBase3.DeltaTc, _resultBase3.DeltaTe, _resultBase3.BackUpDeltaTc_A2W, _resultBase3.HighPressureSaturationTemperature, _resultBase3.LowPressureSaturationEnthalpy, _nowCapaSTpreCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, _resultBase3.CapacityRatio, _resultBase3.CompressionRatio, _parent.CalculationMode)
        Else ''入力比 <= PI入力比であれば、能力比に制約cMAXHz(CapMAxHz)を入力
            ' If the ratio is within PiRatio, the capacity ratio is CMAX. Otherwise CAPA_R_calc
            ' gets the default indoor temperature and _nowCapaSTpreCompInput in place of the A2W
            ' values.
            _resultBase3.CapacityRatio = _resultBase3.CapacityRatioMaxHz
        End If

        ''圧縮比チェック
        ''  圧縮比 < 2.1 の場合は 圧縮比=2.1
        If _resultBase3.CompressionRatio < 2.1D Then _resultBase3.CompressionRatio = 2.1D

        ''圧縮機COP算出
        ''　圧縮機COP(CompCOP)=圧縮機COP(CompressionRatio){BG69}
        _resultBase3.CompCOP = Formula_CompCOP(_resultBase3.CompressionRatio, _parent.CalculationMode)

        ''圧縮機入力算出  {BG70}
        ''　単元毎低圧圧縮機入力(CompInput)=定格能力(_parent.WholeOutdoorUnits.HeatRatedCapacity)*能力比(CapacityRatio)/(圧縮機COP+1)
        If _resultBase3.CompCOP + 1 <> 0 Then
            ' After the 2.1 floor on the compression ratio, the compressor input is recomputed
            ' from the final capacity ratio.
            _resultBase3.CompInput =
                (_parent.WholeOutdoorUnits.HeatRatedCapacity * _resultBase3.CapacityRatio) / (_resultBase3.CompCOP + 1)
        End If

        '外気系入力(計算シート)=CM=圧縮機入力(CompInput)+Fan入力(FanInput)
        _resultBase3.OutsideInput = _resultBase3.CompInput + _resultBase3.FanInput
        '入力比=外気系入力(OutsideInput)÷外気系入力(定格)(_resultBase1.OutsideInput)
        If _resultBase1.OutsideInput <> 0 Then _resultBase3.InputRatio = _resultBase3.OutsideInput / _resultBase1.OutsideInput
        ''JadgeRatioCOPの算出
        ''CompCOP = 定格能力(_parent.WholeOutdoorUnits.HeatRatedCapacity)*能力比(CapacityRatio)/（入力(OutsideInput)*入力比(InputRatio)）
        If _resultBase1.OutsideInput * _resultBase3.InputRatio <> 0 Then
            ' As in the A2W cycle, the denominator works out to the current outside input, so COP
            ' is the delivered capacity over the total input.
            _resultBase3.COP = (_parent.WholeOutdoorUnits.HeatRatedCapacity * _resultBase3.CapacityRatio) / (_resultBase1.OutsideInput * _resultBase3.InputRatio)
        End If

    End Sub


End Class
