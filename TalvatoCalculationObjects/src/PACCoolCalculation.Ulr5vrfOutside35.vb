' Computes the cooling results in _resultBase2 for a second operating point, starting from the
' _pre* values and the _resultBase1 results, which must be filled before this runs. It first
' derives air flow, temperature differences, pressures, compression ratio and inputs at the
' default outdoor dry bulb. It then refines the high saturation temperature, DeltaTc, DeltaTe,
' both pressures and the compression ratio through the Flowchart_ helpers, with extra steps once
' high pressure reaches MaxPressure. The final DeltaTe gives a capacity ratio, which is capped and
' corrected for high outdoor temperature. Fan speeds, compressor, fan and total input, input ratio
' and COP are then recomputed, and _beforeRevisionCapacityRatio is written along the way.
Option Strict On

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "Fields"

#End Region


#Region "Calculation"

    '以下は計算フロー⑩

    Private Sub CalculationOutsideTemperature35_Ulr5vrf(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)

        ' Air ratio capacity at the default outdoor dry bulb. It turns the summed volume flow into
        ' a mass flow here, and the adjusted mass flow back into volume flow further down.
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)

        ' Totals in _resultBase2 are accumulated with +=, so they are reset first or a repeated
        ' run would add onto earlier sums.
        _resultBase2.OutsideVolumeWindQuantity = Decimal.Zero
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' Each unit's volume flow comes from its rated cooling fan RPM, fan count and
            ' horsepower. It is kept on the unit because the later per-unit loop rescales it.
            outdoorUnitResult.VolumeWindQuantity =
                Formula_VolumeWindQuantity(outdoorUnitResult.OutdoorUnit.CoolFanRPM,
                                           outdoorUnitResult.OutdoorUnit.CoolFanCount,
                                           outdoorUnitResult.OutdoorUnit.HorsePower,
                                           _parent.CalculationMode)
            _resultBase2.OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity
        Next
        ' When the air ratio capacity is zero, OutsideMassQuantity keeps whatever value it already
        ' held.
        If _resultBase2.AirRatioCapacity <> Decimal.Zero Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        End If

        ' Condensing difference taken against the default outdoor dry bulb; deltaT0_calc keeps
        ' this first value so it can be restored if the F2WAY refinement leaves the temperature
        ' unchanged.
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Dim deltaT0_calc As Decimal = _resultBase2.DeltaTc

        ' Evaporating difference is the indoor wet bulb minus the previous low saturation
        ' temperature.
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature

        If _resultBase2.DeltaTe <> Decimal.Zero Then
            ' The ratio is stored so DeltaTe can later be rebuilt from a revised DeltaTc in the
            ' same proportion, e.g. DeltaTc 12 and DeltaTe 8 give 1.5, and a new DeltaTc of 15
            ' then gives DeltaTe 10.
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If

        ' DeltaTc was taken from the same default dry bulb, so this reproduces the previous high
        ' saturation temperature; the copy is passed to later helpers as the reference value.
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc  '＠高圧飽和温度(TC) (6)
        Dim preHighPressureSaturationTemperature_Calc As Decimal = _resultBase2.HighPressureSaturationTemperature

        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        If _preLowPressure + 0.1D <> Decimal.Zero Then
            ' Pressures are offset by 0.1 before dividing; the guard only blocks a zero
            ' denominator, in which case the ratio keeps its prior value.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)    '＠圧縮機COP(COP) (10)
        If _resultBase2.CompCOP <> Decimal.Zero Then
            ' First compressor input uses the previous capacity; it is compared against
            ' _preCompInput to decide whether the compression ratio must be recalculated.
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP          '＠圧縮機入力(Pm) = ⑨(2) / ⑩(10)
        End If

        _resultBase2.FanInput = Decimal.Zero
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' This first fan input uses each unit's rated cooling fan RPM, not a recomputed speed.
            outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.OutdoorUnit.CoolFanRPM,
                                                          outdoorUnitResult.OutdoorUnit.CoolFanCount,
                                                          outdoorUnitResult.OutdoorUnit.HorsePower,
                                                          _parent.CalculationMode)
            _resultBase2.FanInput += outdoorUnitResult.FanInput
        Next

        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput       '＠入力(1) = ⑩(11) + ⑩(12)

        If _resultBase1.OutsideInput <> Decimal.Zero Then
            ' Input ratio relative to the base result; it is left unchanged when the base input is
            ' zero.
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput     '＠入力比(1.3) = ⑩(1) / ⑨(1)
        End If

        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
            ' High pressure is floored at _preHighPressure_Ratio2point1, and SaveHighPressure
            ' records the floored value for the later mass-flow check.
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If

        _resultBase2.SaveHighPressure = _resultBase2.HighPressure

        If _parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> Decimal.Zero Then
            ' Compression ratio is recomputed so it reflects the floored high pressure.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        '高圧飽和温度(TC) = f（高圧(MPa)）
        If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            ' Only when the indoor wet bulb differs from the default does the saturation
            ' temperature follow the floored pressure; otherwise it keeps the value set from
            ' DeltaTc.
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
        End If

        Dim startSettingTemperature As Decimal = _parent.OutsideTemperature.CoolDB + _resultBase2.DeltaTc

        ' Snapshot used to detect whether the flowchart steps below changed the high saturation
        ' temperature.
        Dim preHighPressureSaturationTemperature_Save As Decimal = _resultBase2.HighPressureSaturationTemperature

        ' Both differences must be nonzero, since they are passed into the compression ratio and
        ' flowchart helpers.
        If _resultBase2.DeltaTc <> Decimal.Zero And _resultBase2.DeltaTe <> Decimal.Zero Then

            Dim preCompressionRatio As Decimal = _resultBase2.CompressionRatio
            '圧縮機入力が⑨の入力以上の場合
            If _resultBase2.CompInput > _preCompInput Then
                ' Only when compressor input exceeds the previous input is the compression ratio
                ' replaced by the helper's result. The helper is given the rated capacity scaled
                ' by _forCalcCapacityRatio, and its result is converted with CDec.
                _resultBase2.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe, preHighPressureSaturationTemperature_Calc, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
            End If

            '圧縮比(7)が変わった場合
            If preCompressionRatio <> _resultBase2.CompressionRatio Then
                ' A new high saturation temperature is solved only when the compression ratio
                ' actually changed.
                _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            End If
        End If

        If _resultBase2.HighPressureSaturationTemperature <> preHighPressureSaturationTemperature_Save Then
            ' DeltaTc follows a changed saturation temperature; otherwise it keeps its earlier
            ' value.
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If

        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe     '＠差温⑩(9) = ①(6) ÷ ①(10)
        End If

        ' Low saturation temperature follows from the indoor wet bulb and the rebuilt DeltaTe.
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        ' highPressureHere keeps this pressure for the MaxPressure tests and as input to both
        ' F2WAY helpers, even after HighPressure is overwritten.
        Dim highPressureHere As Decimal = _resultBase2.HighPressure

        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        '＠圧縮比(7) = 高圧と低圧から式で計算
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        '高圧(MPa)、高圧飽和温度(TC)から高圧飽和温度(TC)を計算
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(highPressureHere, _resultBase2.HighPressureSaturationTemperature)
        ' If the refinement leaves the temperature equal to the snapshot, DeltaTc reverts to the
        ' first value instead of keeping any intermediate one.
        If _resultBase2.HighPressureSaturationTemperature <> preHighPressureSaturationTemperature_Save Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            _resultBase2.DeltaTc = deltaT0_calc
        End If

        '式による低圧飽和温度の再計算
        '＠差温⑩(9)　＝　⑩(6)　÷　⑩(10)
        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If

        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

        '＠高圧(MPa)
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        ' 低圧(MPa)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        '＠圧縮比(7)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        '＠低圧飽和温度（TE）
        _resultBase2.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(highPressureHere, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, preHighPressureSaturationTemperature_Calc)
        ' Low pressure and compression ratio are recomputed so they match the refined low
        ' saturation temperature.
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature
        ' The ratio is refreshed from the final differences. A zero DeltaTe gives a zero ratio,
        ' which then forces DeltaTe to zero below.
        _resultBase2.DeltaTcDivideDeltaTe = If(_resultBase2.DeltaTe = Decimal.Zero, Decimal.Zero, _resultBase2.DeltaTc / _resultBase2.DeltaTe)

        '高圧力(MPa) ≧ 仮定条件出力上限圧力(MaxPr)の場合
        If highPressureHere >= _parent.MaxPressure Then
            ' At or above MaxPressure the compression ratio is recomputed from the current
            ' saturation temperatures.
            _resultBase2.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
        End If

        '高圧力(MPa) > 仮定条件出力上限圧力(MaxPr)の場合
        Dim preHighPressureSaturationTemperature31 As Decimal
        ' Only strictly above MaxPressure is the high saturation temperature solved again; at
        ' exact equality only the compression ratio changes.
        If highPressureHere > _parent.MaxPressure Then
            preHighPressureSaturationTemperature31 = _resultBase2.HighPressureSaturationTemperature

            _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _resultBase2.CompressionRatio)

            If preHighPressureSaturationTemperature31 <> _resultBase2.HighPressureSaturationTemperature Then
                _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            End If
        End If

        '＠差温⑩(9) = ①(6) ÷ ①(10)
        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        Else
            _resultBase2.DeltaTe = Decimal.Zero
        End If

        ' ＠能力比(8)
        If _forCalcCapacityRatio <= Decimal.One Then
            If _resultBase1.DeltaTe * _forCalcCapacityRatio <> Decimal.Zero Then
                ' E.g. DeltaTe 9 against a base DeltaTe of 10 with a factor of 0.9 gives 9 / 10 ×
                ' 0.9 = 0.81.
                _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
            End If
        Else
            '室内温度(wb) ≧ 室内デフォルト温度(冷房wb) のとき
            If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
            Else
                ' With a factor above one and the indoor wet bulb below default, the factor is not
                ' applied.
                _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe)
            End If
        End If

        ' The unrevised ratio is kept for the COP, so the caps and temperature correction below do
        ' not affect COP.
        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio

        ' E.g. 0.9 × 120 / 100 = 1.08; used as the cap candidate and in the input-ratio rule
        ' further down.
        Dim ratioWork3 As Decimal = _beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100D
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D AndAlso
             _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB AndAlso
             calcSubCapaRaito > Decimal.Zero Then
            ' Takes the smaller of ratioWork3 and calcSubCapaRaito, e.g. 1.08 against 1.0 gives
            ' 1.0.
            If ratioWork3 >= calcSubCapaRaito Then
                _resultBase2.CapacityRatio = calcSubCapaRaito
            Else
                _resultBase2.CapacityRatio = ratioWork3
            End If
        End If

        '外気温が43℃以上のときの補正
        Dim capacityRatioWork As Decimal
        ' Quadratic reduction computed in Double, e.g. at 45 the factor is 1 − 0.006 × 2² = 0.976.
        If _parent.OutsideTemperature.CoolDB >= 43D Then
            capacityRatioWork =
                CDec(System.Convert.ToDouble(_resultBase2.CapacityRatio) * (1 - 0.006 *
                (System.Math.Pow(System.Convert.ToDouble(_parent.OutsideTemperature.CoolDB - 43D), 2))))
            _resultBase2.CapacityRatio = capacityRatioWork
        End If

        '＠差温⑩(5) = ②＠高圧飽和温度（TC）- ① (dbt)
        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        ' The mass flow before adjustment is the divisor when each unit's flow is scaled.
        Dim preOutsideMassQuantity As Decimal = _resultBase2.OutsideMassQuantity

        If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaTc / _resultBase2.DeltaTc)
        End If
        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity


        ' Each unit's wind quantity is its volume flow scaled by new over old mass flow, and its
        ' fan RPM is derived from that.
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            '⑩(4.3) =  ⑩(2.X)　×　＠外気流量質量(1.2) ÷ ⑩(3)
            outdoorUnitResult.WindQuantity =
                outdoorUnitResult.VolumeWindQuantity * _resultBase2.OutsideMassQuantity / preOutsideMassQuantity
            outdoorUnitResult.FanRPM =
                Formula_FanRPM(outdoorUnitResult.WindQuantity, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next

        ' COP and compressor input now use the final compression ratio and the capped capacity
        ' ratio.
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)   '＠圧縮機COP(COP)

        If _resultBase2.CompCOP <> Decimal.Zero Then
            _resultBase2.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio / _resultBase2.CompCOP    '＠圧縮機入力(Pm)
        End If
        _resultBase2.FanInput = Decimal.Zero

        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' Fan input now uses the recomputed FanRPM rather than the rated fan RPM.
            outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.FanRPM,
                                                          outdoorUnitResult.OutdoorUnit.CoolFanCount,
                                                          outdoorUnitResult.OutdoorUnit.HorsePower,
                                                          _parent.CalculationMode)

            _resultBase2.FanInput += outdoorUnitResult.FanInput
        Next

        '　入力(1)　＝　⑩(11) + ⑩(12)
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput


        If _resultBase1.OutsideInput <> Decimal.Zero Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        ' When capacity was capped, i.e. ratioWork3 reached calcSubCapaRaito, input ratio becomes
        ' calcSubInputRaito; otherwise it takes the smaller of the computed ratio and
        ' calcSubInputRaito.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D AndAlso _
            _parent.InsideTemperature.CoolWB < 19D Then

            Dim compInput_Devide_maxValue As Decimal = _resultBase2.InputRatio

            If ratioWork3 >= calcSubCapaRaito Then
                compInput_Devide_maxValue = calcSubInputRaito
            End If

            '２つの値のうち小さい方の値を入れる
            If compInput_Devide_maxValue <= calcSubInputRaito Then
                _resultBase2.InputRatio = compInput_Devide_maxValue
            Else
                _resultBase2.InputRatio = calcSubInputRaito
            End If

        End If

        '＠COP(1.5)
        If _resultBase1.OutsideInput * _resultBase2.InputRatio <> Decimal.Zero Then
            ' E.g. rated capacity 28, unrevised ratio 0.9, base input 8 and input ratio 1.05 give
            ' 25.2 / 8.4 = 3.0.
            _resultBase2.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If
    End Sub

#End Region


End Class
