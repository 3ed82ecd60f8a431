' Works out heating performance (capacity ratio, input ratio and COP) by carrying the refrigerant
' cycle through staged result sets. _resultBase1 is the reference, _resultBase2 is taken at the
' default outdoor and indoor temperatures, and _result at the actual ones. Preparation methods
' fill shared _pre* fields (capacity ratio Qi, pre high pressure, pre low-side enthalpy, pre
' compressor input) that the stage methods only read, so preparation must run first. Each stage
' walks the same chain: airflow and enthalpy, low-side saturation, capacity limits, high side,
' then compressor and fan inputs. Calculation_Ulr5vrf drives the sequence and stops at the first
' stage whose conditions already match.
Option Strict On

Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "Calculation_Ext_Uresqvrf"
    ''' <summary>
    ''' Runs the cycle chain at the default outdoor wet-bulb and default indoor dry-bulb into
    ''' _resultBase2, reading the _pre* fields and comparing against _resultBase1. Each division is
    ''' guarded, so a zero denominator leaves the target property at its earlier value instead of
    ''' failing.
    ''' </summary>
    Private Sub CalculationOutsideTemperature6_Uxpr5vrf()
        With _resultBase2
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB) '(1)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB) '(2)
            .OutsideVolumeWindQuantity = 0D
            ' Per-unit fan airflow is stored on each unit result and summed; the total is reset
            ' just before so a repeated run does not accumulate.
            For Each unit As PACResultOutdoorUnit In .OutdoorUnitResults
                unit.VolumeWindQuantity = Formula_CapacityWindQuantity(unit.OutdoorUnit.HeatFanRPM, unit.OutdoorUnit.HeatFanCount, unit.OutdoorUnit.HorsePower, _parent.CalculationMode) '(24)
                .OutsideVolumeWindQuantity += unit.VolumeWindQuantity '(3)
            Next

            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity '(4)
            End If

            ' Enthalpy gap between outdoor air and the prepared low-side saturation enthalpy,
            ' scaled by Qi.
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi '(5)

            Dim tempUnitKind As Decimal

            Dim tempUnitWind As Decimal = 0
            Dim tempSumUnitWind As Decimal
            ' tempSumUnitWind is the same air ratio capacity as .AirRatioCapacity, so the loop and
            ' division below reproduce this stage's air mass flow.
            tempSumUnitWind = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            For Each unit As PACResultOutdoorUnit In .OutdoorUnitResults
                tempUnitKind = Formula_CapacityWindQuantity(unit.OutdoorUnit.HeatFanRPM, unit.OutdoorUnit.HeatFanCount, unit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                tempUnitWind += tempUnitKind
            Next

            ' SigmaDeltaE rescales the enthalpy drop by reference air mass over current air mass:
            ' DeltaE_Revision 10, reference mass 100, current mass 125 give 10 × 100 / 125 = 8.
            ' When the air ratio capacity is zero, SigmaDeltaE is not assigned and keeps its
            ' earlier value.
            If tempSumUnitWind = 0 Then
                'error
                tempUnitWind = 0
            Else
                tempUnitWind = tempUnitWind / tempSumUnitWind
                .SigmaDeltaE = (.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / tempUnitWind
            End If

            ' The air-balance enthalpy is kept in SaveLowPressureSaturationEnthalpy because the
            ' working value is overwritten twice below, and the capacity limit compares the saved
            ' one.
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE '(6)
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy) '(7)
            .DeltaTc = _preHighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB '(8)
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature '(9)

            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe '(10)
            End If

            ' The compression ratio pairs the prepared high pressure with this stage's low
            ' pressure, with 0.1 added to both before dividing.
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature) '(11)

            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D) '(12)
            End If

            ' Temperature and enthalpy are re-derived from the pressure so all three low-side
            ' values agree with one pressure.
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure) '(13)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure) '(14)

            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature) '(15)

            Dim CalcMin As Decimal = 0
            ' Capa_calc_miniVRF caps capacity only when the saved enthalpy has fallen below the
            ' reference's; otherwise Qi is the candidate. Clamping then gives CapacityRatioRatedHz
            ' = min(CalcMin, Qi): Qi 0.9 and CalcMin 0.95 give 0.9.
            If .SaveLowPressureSaturationEnthalpy < _resultBase1.LowPressureSaturationEnthalpy Then
                CalcMin = Capa_calc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase1.RefrigerantRatioCapacity) * _preCapacityRatioQi
            Else
                CalcMin = _preCapacityRatioQi
            End If

            If CalcMin > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = CalcMin
            End If

            ' The max-Hz ratio is the rated ratio raised by the outdoor units' surplus factor but
            ' not above Qi, then multiplied by _forCalcCapacityRatio: rated 0.8, surplus 1.2, Qi
            ' 0.9 give min(0.96, 0.9) = 0.9, which becomes 0.9675 with a factor of 1.075.
            If .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If


            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio

            ' The condensing temperature difference scales with MaxHz/Qi: DeltaTc 20 and MaxHz/Qi
            ' 1.075 put the high side 21.5 above indoor dry-bulb. With Qi zero the high-side
            ' temperature keeps its earlier value.
            If _preCapacityRatioQi <> 0 Then
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + _defaultInsideTemperature.HeatDB '(19)
            End If

            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature) '(20)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB '(21)
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature '(22)

            ' Above rated frequency, DeltaTe is rescaled to keep the DeltaTc/DeltaTe ratio
            ' captured before the high side moved, so the evaporator gap widens with the condenser
            ' gap.
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz Then
                If Not .DeltaTcDivideDeltaTe = 0 Then
                    .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe '(25)
                End If
            End If

            ' Low-side values are rebuilt from DeltaTe; when the rescale did not apply, this
            ' yields the same saturation temperature it started from.
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe '(27)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature) '(28)

            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D) '(29)
            End If

            ' First pass of compressor input uses the max-Hz ratio, dividing delivered capacity by
            ' COP + 1.
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)  '(30)

            If .CompCOP + 1 <> 0 Then
                .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1)  '(31)
            End If

            ' Fan input does not depend on capacity, so this sum carries unchanged into the second
            ' pass below.
            .FanInput = 0
            For Each unit As PACResultOutdoorUnit In .OutdoorUnitResults
                unit.FanInput = Formula_FanInput(unit.OutdoorUnit.HeatFanRPM, unit.OutdoorUnit.HeatFanCount, unit.OutdoorUnit.HorsePower, _parent.CalculationMode) '(32)
                .FanInput += unit.FanInput
            Next

            .OutsideInput = .CompInput + .FanInput  '(33)

            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput '(34)
            End If

            ' When the input ratio exceeds PiRatioH, CAPA_R_calc receives the temperatures,
            ' temperature differences, the _preCompInput budget and rated capacity along with
            ' .CapacityRatio and .CompressionRatio; otherwise capacity ratio is the max-Hz value
            ' as is.
            If .InputRatio > _parent.PiRatioH Then
                Call CAPA_R_calc(_defaultInsideTemperature.HeatDB, _defaultOutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, _preCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz  '(Y)
            End If

            ' The 2.1 floor is applied before COP is recomputed, so the second pass never
            ' evaluates the COP formula below that ratio.
            If .CompressionRatio < 2.1D Then
                .CompressionRatio = 2.1D
            End If

            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode) '(30)

            If .CompCOP + 1 <> 0 Then
                .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1) '(31)
            End If

            .OutsideInput = .CompInput + .FanInput '(33)

            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput '(34)
            End If

            ' With a nonzero reference input this denominator equals OutsideInput, so COP is
            ' delivered capacity over total input: 0.9 × 28 over 7 gives 3.6.
            If .InputRatio * _resultBase1.OutsideInput <> 0 Then
                .COP = (.CapacityRatio * _parent.WholeOutdoorUnits.HeatRatedCapacity) / (.InputRatio * _resultBase1.OutsideInput) '(35)
            End If

        End With
    End Sub
#End Region

#Region "Calculation_Ext_Uresqvrf"
    ''' <summary>
    ''' Derives the _pre* values for the final stage, ending with the compressor-input budget:
    ''' reference total input times PiRatioH, minus reference fan input.
    ''' </summary>
    Private Sub CalculationPreparation_Uxpr5vrf_Final()
        '1'
        If _defaultInsideTemperature.HeatDB - 47D <> 0 Then
            ' Qi measures how far indoor dry-bulb sits from 47 relative to the default: default 20
            ' and actual 22 give (22 − 47) / (20 − 47) ≈ 0.926. If the default equals 47, Qi keeps
            ' its previous value.
            _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47D) / (_defaultInsideTemperature.HeatDB - 47D)   '1'
        End If

        '2'
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio  '２'

        '3'
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _parent.InsideTemperature.HeatDB   '3'
        ' The pre high side takes the reference condensing difference, scales it by Qi and adds
        ' the actual indoor dry-bulb; the pressure follows from that temperature.
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)  '4'

        '5'
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure   '5'
        ' The low side starts from the outdoor units' heating low pressure, converted to
        ' saturation temperature.
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)  '6'

        Dim Temp2 As Decimal = 0
        Dim Temp As Decimal = 0

        'CalcLowPressureSaturationEnthalpyKai-----------------------------
        Temp2 = _preLowPressureSaturationTemperature
        ' VB's ^ works in Double, so the cubic is evaluated in Double and CDec returns it to
        ' Decimal as the low-side enthalpy.
        Temp = CDec(0.000295465097800582 * (Temp2 ^ 3) + 0.02372061 * (Temp2 ^ 2) + 1.733412246 * Temp2 + 9.41350948)      '6

        '7'
        _preLowPressureSaturationEnthalpy = Temp   '7    

        '8
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio  '8

        '9
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE '9

        '10
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)   '10 Expansion 'cmd01039

        'CalcLowPressureSaturationEnthalpyKai 2回目-----------------------------
        Temp2 = _preLowPressureSaturationTemperature
        ' Between the two cubics the enthalpy is pulled toward the reference outdoor enthalpy as
        ' OE − (OE − h) × r (OE 30, h 20, r 0.9 give 21), then taken to temperature and back so
        ' both agree.
        Temp = CDec(0.000295465097800582 * (Temp2 ^ 3) + 0.02372061 * (Temp2 ^ 2) + 1.733412246 * Temp2 + 9.41350948)  '11

        '12
        _preLowPressureSaturationEnthalpy = Temp   '12

        '13
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH   '13

        '14
        _preCompInput = _preOutsideInput - _resultBase1.FanInput  '14
    End Sub

    ''' <summary>
    ''' Same chain as the default-temperature stage but at the actual outdoor wet-bulb and indoor
    ''' dry-bulb, writing _result; differences lie in the enthalpy source, the low-pressure
    ''' override, the limit reference and the surplus factor.
    ''' </summary>
    Private Sub CalculationFinal_Uxpr5vrf()
        With _result
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB) '(1)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB) '(2)
            .OutsideVolumeWindQuantity = 0D
            For Each unit As PACResultOutdoorUnit In .OutdoorUnitResults
                unit.VolumeWindQuantity = Formula_CapacityWindQuantity(unit.OutdoorUnit.HeatFanRPM, unit.OutdoorUnit.HeatFanCount, unit.OutdoorUnit.HorsePower, _parent.CalculationMode) '(24)
                .OutsideVolumeWindQuantity += unit.VolumeWindQuantity '(3)
            Next

            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity '(4)
            End If

            ' The enthalpy gap uses _resultBase2's outdoor enthalpy, not this stage's.
            .DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi '(5)

            Dim tempUnitKind As Decimal

            Dim tempUnitWind As Decimal = 0
            Dim tempSumUnitWind As Decimal
            tempSumUnitWind = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
            For Each unit As PACResultOutdoorUnit In .OutdoorUnitResults
                tempUnitKind = Formula_CapacityWindQuantity(unit.OutdoorUnit.HeatFanRPM, unit.OutdoorUnit.HeatFanCount, unit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                tempUnitWind += tempUnitKind
            Next

            If tempSumUnitWind = 0 Then
                'error
                tempUnitWind = 0
            Else
                tempUnitWind = tempUnitWind / tempSumUnitWind
                .SigmaDeltaE = (.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / tempUnitWind
            End If

            ' The low side starts from saturation enthalpy at the outdoor wet-bulb rather than
            ' outdoor air enthalpy; if that is zero, neither the working nor the saved enthalpy is
            ' assigned.
            Dim CalcLPSE As Decimal = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB) '(6)
            If CalcLPSE = 0 Then
                'error
            Else
                .LowPressureSaturationEnthalpy = CalcLPSE - .SigmaDeltaE '(6)
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy) '(7)
            .DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB '(8)
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature '(9)

            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe '(10)
            End If

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature) '(11)

            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D) '(12)
            End If

            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure) '(13)

            ' Below an outdoor wet-bulb of 6, LPcalc_miniVRF replaces the low pressure using
            ' base2's refrigerant ratio capacity; otherwise the air-balance pressure stands.
            If _parent.OutsideTemperature.HeatWB < 6D Then
                .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity)
            End If

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure) '(14)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature) '(15)

            Dim CalcMin As Decimal = 0
            ' The limit compares against base2's saved enthalpy and passes CalcLPSE in place of
            ' outdoor air enthalpy.
            If .SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy Then
                CalcMin = Capa_calc_miniVRF(CalcLPSE, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity) * _preCapacityRatioQi  '階段的な線の変化を防ぐため。
            Else
                CalcMin = _preCapacityRatioQi
            End If

            If CalcMin > _preCapacityRatioQi Then
                .CapacityRatioRatedHz = _preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = CalcMin
            End If

            ' The surplus factor is divided by _forCalcCapacityRatio before
            ' Flowchart_ToRatedCapacitySurplusEnergy (1.2 / 1.075 ≈ 1.116). With a zero ratio it
            ' stays zero, so the max-Hz ratio becomes 0 whenever Qi is positive.
            _toRatedCapacitySurplusEnergy = 0.0D
            If _forCalcCapacityRatio <> 0 Then
                _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
                _toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(_toRatedCapacitySurplusEnergy)
            End If

            If .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy < _preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = _preCapacityRatioQi
            End If

            .CapacityRatioMaxHz = .CapacityRatioMaxHz * _forCalcCapacityRatio

            If _preCapacityRatioQi <> 0 Then
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + _parent.InsideTemperature.HeatDB '(19)
            End If

            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature) '(20)
            .DeltaTc = .HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB '(21)
            .DeltaTe = _parent.OutsideTemperature.HeatWB - .LowPressureSaturationTemperature '(22)

            If .CapacityRatioMaxHz > .CapacityRatioRatedHz Then
                If Not .DeltaTcDivideDeltaTe = 0 Then
                    .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe '(25)
                End If
            End If

            .LowPressureSaturationTemperature = _parent.OutsideTemperature.HeatWB - .DeltaTe '(27)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature) '(28)

            If .LowPressure + 0.1D <> 0 Then
                .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D) '(29)
            End If

            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode) '(30)

            If .CompCOP + 1 <> 0 Then
                .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1) '(31)
            End If

            .FanInput = 0
            For Each unit As PACResultOutdoorUnit In .OutdoorUnitResults
                unit.FanInput = Formula_FanInput(unit.OutdoorUnit.HeatFanRPM, unit.OutdoorUnit.HeatFanCount, unit.OutdoorUnit.HorsePower, _parent.CalculationMode) '(32)
                .FanInput += unit.FanInput
            Next

            .OutsideInput = .CompInput + .FanInput  '(33)

            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput '(34)
            End If

            'v2.0.0.4
            Dim CalcCompInput As Decimal = _preCompInput 'cmd01046

            ' CalcCompInput is a local copy, so whatever CAPA_R_calc does with that argument,
            ' _preCompInput keeps its value.
            If .InputRatio > _parent.PiRatioH Then
                Call CAPA_R_calc(_parent.InsideTemperature.HeatDB, _parent.OutsideTemperature.HeatWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTc, .HighPressureSaturationTemperature, .LowPressureSaturationEnthalpy, CalcCompInput, _parent.WholeOutdoorUnits.HeatRatedCapacity, .CapacityRatio, .CompressionRatio, _parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz  '(Y)
            End If

            If .CompressionRatio < 2.1D Then
                .CompressionRatio = 2.1D
            End If

            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode) '(30)

            If .CompCOP + 1 <> 0 Then
                .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1) '(31)
            End If

            .OutsideInput = .CompInput + .FanInput '(33)

            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput '(34)
            End If

            ' Same COP as the default stage: with a nonzero reference input the denominator is
            ' this stage's OutsideInput.
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                .COP = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (_resultBase1.OutsideInput * .InputRatio) '(35)
            End If

        End With
    End Sub


    ''' <summary>
    ''' Runs the staged calculation and publishes _inputRatio, _capacityRatio and _COP from the
    ''' first stage whose conditions match.
    ''' </summary>
    Private Function Calculation_Ulr5vrf() As Boolean
        ' The original wet-bulb is kept on _parent before being replaced; each later comparison
        ' and stage reads the replaced value.
        _parent.OriginalOutTemp.HeatWB = _parent.OutsideTemperature.HeatWB
        _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB_Ulr5vrf(_parent.OutsideTemperature.HeatWB)

        ' The indoor/outdoor ratio is capped at 130 and compressed above 100 by a quarter: 120
        ' gives 0.25 × 120 + 75 = 105, 130 gives 107.5, then 1.075 as a fraction.
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits
        If _forCalcCapacityRatio > 130D Then
            _forCalcCapacityRatio = 130D
        End If


        If _forCalcCapacityRatio > 100D Then
            _forCalcCapacityRatio = CDec(0.25 * _forCalcCapacityRatio + 75)
        End If

        _forCalcCapacityRatio /= 100D

        ' Each outdoor unit gets its own result row in all three result sets, all pointing at the
        ' same unit; the stage loops iterate these rows.
        For Each unit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim unitResult1 As New PACResultOutdoorUnit
            unitResult1.OutdoorUnit = unit
            _resultBase1.OutdoorUnitResults.Add(unitResult1)

            Dim unitResult2 As New PACResultOutdoorUnit
            unitResult2.OutdoorUnit = unit
            _resultBase2.OutdoorUnitResults.Add(unitResult2)

            Dim unitResult3 As New PACResultOutdoorUnit
            unitResult3.OutdoorUnit = unit
            _result.OutdoorUnitResults.Add(unitResult3)
        Next

        Call CalculationST_Ulr5vrf()

        ' At 100 percent ratio and default temperatures, both ratios are 1 and COP is the
        ' reference COP, skipping later stages. And evaluates all three comparisons.
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100D And _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            _inputRatio = 1.0D
            _capacityRatio = 1.0D
            _COP = _resultBase1.COP
            Return True
        End If

        Call CalculationPreparation_Ulr5vrf_Base2()
        Call CalculationOutsideTemperature6_Ulr5vrf()

        ' Temperatures at default but ratio not 100: the base2 stage already answers.
        If _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB AndAlso _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            Return True
        End If

        Call CalculationPreparation_Ulr5vrf_Final()
        Call CalculationFinal_Ulr5vrf()

        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP

        ' Each path in this function returns True.
        Return True

    End Function

#End Region

End Class
