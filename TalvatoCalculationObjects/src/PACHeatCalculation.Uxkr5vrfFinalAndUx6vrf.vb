' Computes heating-mode performance for a set of outdoor units at a given outside wet-bulb and
' inside dry-bulb temperature. The results are an input ratio, a capacity ratio and a COP, each
' relative to a rated baseline. Calculation_Ux6vrf drives the flow: it saves and adjusts the
' outside wet-bulb, derives a clamped load fraction, and gives each outdoor unit a row in three
' result sets. It then fills _resultBase1 at default temperatures through CalculationST_Ux6vrf
' and, unless rated conditions allow an early return, calls CalculationPreparation_Ux6vrf_Base2 to
' turn that baseline into shared _pre* fields. Later stages finish by copying _result into
' _inputRatio, _capacityRatio and _COP. CalculationFinal_Uxkr5vrf reads those _pre* fields plus
' _resultBase1 and _resultBase2, so all of them must be filled before it runs.
Imports System.Math
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

    ' 計算結果格納領域
#Region "計算結果格納領域"


    '　Make PreCapacityRation  2017/01/27
#End Region

#Region "Uxpr5vrfB2対応 2021/12/06"
#End Region

#Region "最終結果計算"
    ''' <summary>
    ''' Builds _result for the current, adjusted outside wet-bulb in steps keyed to the sheet cells
    ''' named in the comments. It derives the low pressure, then a capacity ratio capped by
    ''' _preCapacityRatioQi and scaled by the load fraction, then the high pressure and the
    ''' compressor and fan input. It checks the input against the PiRatioH budget and finally
    ''' applies band corrections based on the unadjusted outside wet-bulb.
    ''' </summary>
    Private Sub CalculationFinal_Uxkr5vrf()

        '初期化処理
        _result.AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
        ' Outside-air enthalpy at the current wet-bulb; when that wet-bulb is below 6 it is fed to
        ' LPcalc_miniVRF further down.
        _result.OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_parent.OutsideTemperature.HeatWB)
        ' Reset before summing so the total holds only this call's per-unit airflows.
        _result.OutsideVolumeWindQuantity = 0
        For Each resultRow1 As PACResultOutdoorUnit In _result.OutdoorUnitResults
            '室外機の風量計算(2016.1.28追加)
            resultRow1.VolumeWindQuantity = Formula_CapacityWindQuantity(resultRow1.OutdoorUnit.HeatFanRPM, resultRow1.OutdoorUnit.HeatFanCount, resultRow1.OutdoorUnit.HorsePower, _parent.CalculationMode)
            '室外機のトータル風量計算(2016.1.28追加)
            _result.OutsideVolumeWindQuantity += resultRow1.VolumeWindQuantity
        Next

        ' When AirRatioCapacity is zero the division is skipped and OutsideMassQuantity keeps
        ' whatever value it already held.
        If _result.AirRatioCapacity <> 0 Then
            _result.OutsideMassQuantity = _result.OutsideVolumeWindQuantity / _result.AirRatioCapacity
        End If

        '最終結果計算起動処理-------------------------------------------
        'B4セル計算処理
        _result.DeltaE_Revision = (_resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _preCapacityRatioQi

        'B12セル計算処理
        Dim SigmaVolWindQua As Decimal = 0
        ' Recomputes the same air ratio and airflow total as above, so after the division below
        ' SigmaVolWindQua equals _result.OutsideMassQuantity.
        Dim AirRateCapa As Decimal = Formula_AirRateCapacity(_parent.OutsideTemperature.HeatWB)
        For Each resultRow1 As PACResultOutdoorUnit In _result.OutdoorUnitResults
            SigmaVolWindQua += Formula_CapacityWindQuantity(resultRow1.OutdoorUnit.HeatFanRPM, resultRow1.OutdoorUnit.HeatFanCount, resultRow1.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next
        If AirRateCapa <> 0 Then
            SigmaVolWindQua = SigmaVolWindQua / AirRateCapa
            ' Scales the enthalpy correction by baseline mass flow over current mass flow; e.g.
            ' DeltaE_Revision 20, baseline 100 and current 80 give 25. When AirRateCapa is zero,
            ' SigmaDeltaE is not assigned here.
            _result.SigmaDeltaE = (_result.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / SigmaVolWindQua
        Else
            SigmaVolWindQua = 0
        End If

        'B6セル計算処理
        Dim OldLowPressureSaturationEnthalpy As Decimal
        ' The enthalpy formula is evaluated with the outside wet-bulb as its temperature argument;
        ' a zero result leaves the low-pressure enthalpy and its saved copy unchanged.
        OldLowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(_parent.OutsideTemperature.HeatWB)
        If OldLowPressureSaturationEnthalpy <> 0 Then
            _result.LowPressureSaturationEnthalpy = OldLowPressureSaturationEnthalpy - _result.SigmaDeltaE
            ' This saved copy survives the later overwrite of LowPressureSaturationEnthalpy and is
            ' read both by the wet-bulb below 6 branch and by the comparison with _resultBase2
            ' below.
            _result.SaveLowPressureSaturationEnthalpy = _result.LowPressureSaturationEnthalpy
        End If

        'B5セル計算処理
        _result.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_result.LowPressureSaturationEnthalpy)

        'B7セル計算処理
        _result.DeltaTc = _preHighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB

        'B8セル計算処理
        _result.DeltaTe = _parent.OutsideTemperature.HeatWB - _result.LowPressureSaturationTemperature

        'B9セル計算処理
        If _result.DeltaTe <> 0 Then
            ' Kept for the later rescaling of DeltaTe when CapacityRatioMaxHz exceeds
            ' CapacityRatioRatedHz; when DeltaTe is zero the ratio keeps its previous value.
            _result.DeltaTcDivideDeltaTe = _result.DeltaTc / _result.DeltaTe
        End If

        'B10セル計算処理
        '低圧（Ｐｅ）=IF(低圧飽和温度Ｔｅ－1>0, VLOOKUP(低圧飽和温度Ｔｅ,圧力テーブル!A2:B220,2),0)
        _result.LowPressure = Formula_LowPressure(_result.LowPressureSaturationTemperature)

        'B11セル計算処理
        If (_result.LowPressure + 0.1D) <> 0 Then
            ' The same 0.1 offset is added to both pressures before dividing; the guard trips only
            ' when LowPressure is exactly -0.1.
            _result.CompressionRatio = (_preHighPressure + 0.1D) / (_result.LowPressure + 0.1D)
        End If

        'B12セル計算処理
        _result.RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(_result.LowPressure)

        '#If C12<6  => LPcalc_miniVRF(C6, C4, B12, C9)
        If _parent.OutsideTemperature.HeatWB < 6 Then
            ' Below 6 the pressure from Formula_LowPressure is replaced by LPcalc_miniVRF, which
            ' takes _resultBase2's refrigerant capacity rather than the one just computed. The
            ' next two steps re-derive temperature and enthalpy from whichever pressure is left.
            _result.LowPressure = LPcalc_miniVRF(_result.OutsideTemperatureEnthalpy, _result.SaveLowPressureSaturationEnthalpy, _result.SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity)
        End If

        'B13セル計算処理
        _result.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_result.LowPressure)

        'B6セル計算処理
        _result.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(_result.LowPressureSaturationTemperature)

        Dim CapaRatioC12 As Decimal

        ' A lower saved enthalpy than in the Base2 run triggers the Capa_calc_miniVRF reduction,
        ' scaled by _preCapacityRatioQi; otherwise the ratio is _preCapacityRatioQi itself.
        If _result.SaveLowPressureSaturationEnthalpy < _resultBase2.SaveLowPressureSaturationEnthalpy Then
            CapaRatioC12 = Capa_calc_miniVRF(OldLowPressureSaturationEnthalpy, _result.SaveLowPressureSaturationEnthalpy, _result.SigmaDeltaE, _resultBase2.RefrigerantRatioCapacity) * _preCapacityRatioQi
        Else
            CapaRatioC12 = _preCapacityRatioQi 'Cellculation_CapacityRatio_C12
        End If

        ' Caps the rated-speed ratio at _preCapacityRatioQi; e.g. with Qi 1, a C12 of 1.05 becomes
        ' 1 while 0.92 is kept.
        If CapaRatioC12 > _preCapacityRatioQi Then
            _result.CapacityRatioRatedHz = _preCapacityRatioQi
        Else
            _result.CapacityRatioRatedHz = CapaRatioC12
        End If

        'C16セル計算処理
        _toRatedCapacitySurplusEnergy = 0
        ' With a zero load fraction the surplus factor stays 0, which makes CapacityRatioMaxHz 0
        ' below whenever Qi is positive.
        If _forCalcCapacityRatio <> 0 Then
            _toRatedCapacitySurplusEnergy = _parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / _forCalcCapacityRatio
            _toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(_toRatedCapacitySurplusEnergy)
        End If

        'If C12*C14/1<PreCapacity_Ratio_Qi =>    C12*C14/1,    Else PreCapacity_Ratio_Qi
        If (_result.CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy) < _preCapacityRatioQi Then
            ' Takes the smaller of RatedHz times surplus and Qi, then multiplies by the load
            ' fraction; e.g. 0.9 × 1.2 = 1.08 is capped to Qi 1, and times 0.8 gives 0.8.
            _result.CapacityRatioMaxHz = _result.CapacityRatioRatedHz * _toRatedCapacitySurplusEnergy
        Else
            _result.CapacityRatioMaxHz = _preCapacityRatioQi
        End If
        _result.CapacityRatioMaxHz = _result.CapacityRatioMaxHz * _forCalcCapacityRatio

        '高圧飽和温度Ｔｃ（℃）
        If _preCapacityRatioQi <> 0 Then
            ' Scales the condensing temperature rise linearly by MaxHz/Qi; e.g. DeltaTc 20, ratio
            ' 0.8 and inside 20 °C give 36 °C. DeltaTc is then recomputed from this temperature.
            _result.HighPressureSaturationTemperature = ((_result.DeltaTc * (_result.CapacityRatioMaxHz / _preCapacityRatioQi)) + _parent.InsideTemperature.HeatDB) 'B7/d5*B15+DA7!B4
        End If

        '高圧（Ｐｃ）
        _result.HighPressure = Formula_HighPressure(_result.HighPressureSaturationTemperature)

        'B7セル計算処理
        _result.DeltaTc = _result.HighPressureSaturationTemperature - _parent.InsideTemperature.HeatDB

        'B8セル計算処理
        _result.DeltaTe = _parent.OutsideTemperature.HeatWB - _result.LowPressureSaturationTemperature
        '| |   | If B15  >  B12 and B9  <>  0
        If (_result.CapacityRatioMaxHz > _result.CapacityRatioRatedHz) AndAlso (_result.DeltaTcDivideDeltaTe <> 0) Then
            '    |   | B8=B7/B9
            _result.DeltaTe = _result.DeltaTc / _result.DeltaTcDivideDeltaTe
        End If

        '低圧飽和温度Ｔｅ（℃）
        _result.LowPressureSaturationTemperature = _parent.OutsideTemperature.HeatWB - _result.DeltaTe
        '低圧飽和ｴﾝﾀﾙﾋﾟｰ（ｋＪ／ｋｇ）
        _result.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(_result.LowPressureSaturationTemperature)
        '低圧（Ｐe）
        _result.LowPressure = Formula_LowPressure(_result.LowPressureSaturationTemperature)

        '|b_圧縮比  | B11=IF(B10<>0, (B6+0.1) / (B10 + 0.1),0)
        If (_result.LowPressure + 0.1D) <> 0 Then
            ' Recomputed from the new high pressure and from the low pressure derived from the
            ' adjusted DeltaTe; the 2.1 floor is applied only later, after the capacity step.
            _result.CompressionRatio = (_result.HighPressure + 0.1D) / (_result.LowPressure + 0.1D)
        End If
        'B16セル計算処理　圧縮機COP
        _result.CompCOP = Formula_CompCOP(_result.CompressionRatio, _parent.CalculationMode)


        'B17セル計算処理
        If (_result.CompCOP + 1) <> 0 Then
            ' Compressor input = rated capacity × capacity ratio / (COP + 1); e.g. 28 × 0.8 / (4 +
            ' 1) = 4.48.
            _result.CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * _result.CapacityRatioMaxHz) / (_result.CompCOP + 1)
        End If
        'B18室外機消費電力

        _result.FanInput = 0
        For Each resultRow1 As PACResultOutdoorUnit In _result.OutdoorUnitResults
            ' Fan power for each unit is stored on its row and summed into the total that was
            ' zeroed just before the loop.
            resultRow1.FanInput = Formula_FanInput(resultRow1.OutdoorUnit.HeatFanRPM, resultRow1.OutdoorUnit.HeatFanCount, resultRow1.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _result.FanInput += resultRow1.FanInput
        Next


        'B20セル計算処理
        _result.OutsideInput = _result.CompInput + _result.FanInput

        ' InputRatio is relative to the baseline outside input; when the baseline is zero it keeps
        ' its previous value.
        If _resultBase1.OutsideInput <> 0 Then
            '消費電力比（R-a,b）
            _result.InputRatio = _result.OutsideInput / _resultBase1.OutsideInput
        End If

        ' Compressor budget from CalculationPreparation_Ux6vrf_Base2, which is baseline input ×
        ' PiRatioH minus fan input. When InputRatio exceeds PiRatioH, this budget goes to
        ' CAPA_R_calc together with _result.CapacityRatio and _result.CompressionRatio; otherwise
        ' CapacityRatio is taken straight from CapacityRatioMaxHz.
        Dim PreOutsideInput As Decimal = _preCompInput


        'If B12 / A12 > E22, then
        If _result.InputRatio > _parent.PiRatioH Then


            'B22セル計算処理
            'B22=CAPA_R_calc(B8,B38,B13,B15,B9,B20,B38,B12,B11, B22, B18, 0))
            'B23セル計算処理
            'B23=B22+ B37*B13*E22
            Call CAPA_R_calc(_parent.InsideTemperature.HeatDB, _parent.OutsideTemperature.HeatWB, _result.DeltaTc, _result.DeltaTe, _resultBase1.DeltaTc, _result.HighPressureSaturationTemperature, _result.LowPressureSaturationEnthalpy, PreOutsideInput,
                             _parent.WholeOutdoorUnits.HeatRatedCapacity, _result.CapacityRatio, _result.CompressionRatio, _parent.CalculationMode)

        Else
            'If B12 / A12 <E22, then
            'B23
            _result.CapacityRatio = _result.CapacityRatioMaxHz
        End If

        '圧縮比の下限
        If _result.CompressionRatio < 2.1D Then
            ' Applied after either branch, so the COP recomputed next never uses a ratio below
            ' 2.1.
            _result.CompressionRatio = 2.1D
        End If

        '圧縮機COP
        _result.CompCOP = Formula_CompCOP(_result.CompressionRatio, _parent.CalculationMode)

        'E26 =    E22 / (E25 + 1) #
        If (_result.CompCOP + 1) <> 0 Then
            ' Inputs are recomputed with CapacityRatio, which may now be lower than
            ' CapacityRatioMaxHz.
            _result.CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * _result.CapacityRatio) / (_result.CompCOP + 1)
        End If

        'E28外気消費電力
        _result.OutsideInput = _result.CompInput + _result.FanInput
        '消費電力比（R-a,b）
        If _resultBase1.OutsideInput <> 0 Then
            _result.InputRatio = _result.OutsideInput / _resultBase1.OutsideInput
        End If

        'COP
        If (_resultBase1.OutsideInput * _result.InputRatio) <> 0 Then
            ' With a nonzero baseline the denominator equals _result.OutsideInput, so COP is
            ' delivered heat over the current outside input.
            _result.COP = (_parent.WholeOutdoorUnits.HeatRatedCapacity * _result.CapacityRatio) / (_resultBase1.OutsideInput * _result.InputRatio)
        End If

        ' Bands on the wet-bulb saved before adjustment. At 6 and above, and from -15 up to -8,
        ' CapacityRatio is kept. From 3 to 6 and from -8 to 3 it is rebuilt from Qi × load
        ' fraction. Below -15 an HP-dependent term is added.
        If _parent.OriginalOutTemp.HeatWB >= 6 Then
            '    |   | E30    =    if(B1>=6,B23,
            _result.CapacityRatio_Correct1 = _result.CapacityRatio
        Else

            ' In the 3 to 6 band the factor is 1 at the default wet-bulb and moves by 0.08 per 3
            ' °C of difference. In the -8 to 3 band it is 1 at -8 and 1 + 0.08 × 10 / 9 ≈ 1.089 at
            ' 2.
            If _parent.OriginalOutTemp.HeatWB >= 3 Then
                ' Else if A11>= 3 and B1 < 6,
                _result.CapacityRatio_Correct1 = (_preCapacityRatioQi * _forCalcCapacityRatio * (1 - (0.08D * (_parent.OriginalOutTemp.HeatWB - _defaultOutsideTemperature.HeatWB) / 3)))
            ElseIf _parent.OriginalOutTemp.HeatWB >= -8 Then
                'Else  if A11>= -8 and B1 < 3, =PreCapacity_Ratio_Qi*PreCapacityRatio*(1+(0.08*(A11-(-8))/9)),
                _result.CapacityRatio_Correct1 = (_preCapacityRatioQi * _forCalcCapacityRatio * (1 + (0.08D * (_parent.OriginalOutTemp.HeatWB - (-8)) / 9)))
            ElseIf _parent.OriginalOutTemp.HeatWB >= -15 Then
                'Else if A11>= -15 and B1 < -8,b23,
                _result.CapacityRatio_Correct1 = _result.CapacityRatio
            Else
                ' Load fraction capped at 1 for the correction term below.
                Dim PreCapacityRatio As Decimal = 0
                If _forCalcCapacityRatio < 1 Then
                    PreCapacityRatio = _forCalcCapacityRatio
                Else
                    PreCapacityRatio = 1
                End If 'PreCapacityRatio


                '圧縮機HPにて仕分け20221011追加
                Dim Flag_CapacityRatio_Correct1 As Boolean
                ' Stays True only if every outdoor unit is 10 HP; an empty unit list also leaves
                ' it True.
                Flag_CapacityRatio_Correct1 = True
                For Each TmpOutdoorUnit In _parent.OutdoorUnits
                    If TmpOutdoorUnit.HorsePower <> 10 Then
                        Flag_CapacityRatio_Correct1 = False
                        Exit For
                    End If
                Next

                ' Below -15 the factor WB + 15 is negative, so this lowers the ratio; e.g. at WB
                ' -20 and fraction 0.8, all 10 HP gives -0.104 and any other mix gives -0.04.
                If Flag_CapacityRatio_Correct1 Then
                    '10HP
                    'Else = B23+0.026*(A1+15)*PreCapacityRatio
                    _result.CapacityRatio_Correct1 = _result.CapacityRatio + (0.026D * (_parent.OriginalOutTemp.HeatWB + 15) * PreCapacityRatio)

                Else
                    'Else = B23+0.01*(A1+15)*PreCapacityRatio
                    '他
                    _result.CapacityRatio_Correct1 = _result.CapacityRatio + (0.01D * (_parent.OriginalOutTemp.HeatWB + 15) * PreCapacityRatio)
                End If


            End If

        End If
        ' Expresses the correction in capacity units by multiplying the ratio difference by rated
        ' capacity.
        _result.CapacityDifference1 = (_result.CapacityRatio_Correct1 - _result.CapacityRatio) * _parent.WholeOutdoorUnits.HeatRatedCapacity

        '13段目 =C31 (1回目の能力差分)
        '14段目　IF E32>0,E31*1.1, ELSE E31*0.9  '39 C31_over_zero
        If _result.CapacityDifference1 > 0 Then
            ' Positive differences grow by 10% and all others are multiplied by 0.9; e.g. 2
            ' becomes 2.2 and -2 becomes -1.8.
            _result.CapacityDifference2 = (_result.CapacityDifference1) * 1.1D
        Else
            _result.CapacityDifference2 = (_result.CapacityDifference1) * 0.9D
        End If
        ' 15段目(能力UP後の消費電力) 	=	E28+(E32/E25)
        Dim OutsideInput_Collect_Calc As Decimal = _result.OutsideInput + (_result.CapacityDifference2 / _result.COP)
        ' 16段目	=IF(A11<3,IF（室外機HPが12HPなら,AB15*1.05, AB15*1.17),AB15)
        If _parent.OriginalOutTemp.HeatWB < 3 Then
            '圧縮機HPにて仕分け20221011追加
            Dim Flag_CapacityRatio_Correct1 As Boolean
            ' Same all-units test as above but for 12 HP; an empty list counts as all 12 HP.
            Flag_CapacityRatio_Correct1 = True
            For Each TmpOutdoorUnit In _parent.OutdoorUnits
                If TmpOutdoorUnit.HorsePower <> 12 Then
                    Flag_CapacityRatio_Correct1 = False
                    Exit For
                End If
            Next

            ' Below wet-bulb 3 the corrected input is raised 5% when every unit is 12 HP and 17%
            ' otherwise.
            If Flag_CapacityRatio_Correct1 Then
                '12HP
                _result.OutsideInput_Collect_Calc = OutsideInput_Collect_Calc * 1.05D
            Else
                '他
                _result.OutsideInput_Collect_Calc = OutsideInput_Collect_Calc * 1.17D
            End If

        Else
            ' From wet-bulb 3 upward the corrected input is used unscaled.
            _result.OutsideInput_Collect_Calc = OutsideInput_Collect_Calc
        End If

        ' 17段目	=IF((B12/A12)>A15,A12*E22,AB16)
        Dim PreOutsideInput_Calc As Decimal = _resultBase1.OutsideInput * _parent.PiRatioH
        'If B12 / A12 >E22, 
        If _result.OutsideInput_Collect_Calc > PreOutsideInput_Calc Then
            '17段目A12*E22
            _result.OutsideInput_Collect1 = PreOutsideInput_Calc
        Else
            '16段目A16
            _result.OutsideInput_Collect1 = _result.OutsideInput_Collect_Calc
        End If

        ' Corrected input as a fraction of baseline input; left unchanged when the baseline is
        ' zero.
        If _resultBase1.OutsideInput <> 0 Then
            ' Below, any input removed by the PiRatioH cap is converted back to capacity at the
            ' current COP. For example, a 1.0 cut at COP 3 takes 3 off Correct1 × rated capacity
            ' before the division by rated capacity.
            _result.OutsideInput_Collect2 = _result.OutsideInput_Collect1 / _resultBase1.OutsideInput
        End If

        '  |   |b23_Correct2 =    (E30*A14 + (E37-E36) * E31)/A14 '35 CapacityRatio_Correct2


        _result.CapacityRatio_Correct2 = ((_result.CapacityRatio_Correct1 * _parent.WholeOutdoorUnits.HeatRatedCapacity) + (_result.OutsideInput_Collect1 - _result.OutsideInput_Collect_Calc) * _result.COP) / _parent.WholeOutdoorUnits.HeatRatedCapacity

    End Sub

#End Region

#Region "30分毎計算"
    ''' <summary>
    ''' Main per-interval entry. It overwrites _parent.OutsideTemperature.HeatWB with the adjusted
    ''' value after saving the original in OriginalOutTemp, so callers see the adjusted temperature
    ''' afterwards. It returns True on each of its three exits.
    ''' </summary>
    Private Function Calculation_Ux6vrf() As Boolean
        '元の外気温度を退避しておく
        _parent.OriginalOutTemp.HeatWB = _parent.OutsideTemperature.HeatWB

        '▼プランエナジー計算判定追加　2020/02/19 Call 搬送エンタルピーにおける外気WB計算
        _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB_Uxpr5vrf(_parent.OutsideTemperature.HeatWB)

        '▲プランエナジー計算判定追加　2020/02/19 Call 搬送エンタルピーにおける外気WB計算

        '台数分の割合にて計算
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits
#Region "Uxpr5vrfB2対応 2021/12/06"
        '2.計算式変更 
        '④「『使用建屋の容量比率』のCROSSコンポーネント」内の計算式を変更 → 完了 2021/10/13
        'When the capacity ratio > 130% ,capacity ratio = 130%
        If _forCalcCapacityRatio > 130 Then _forCalcCapacityRatio = 130
        'When the capacity ratio > 100% ,capacity ratio = capacity ratio * 0.25 + 75%
        If _forCalcCapacityRatio > 100 Then _forCalcCapacityRatio = 0.25 * _forCalcCapacityRatio + 75
#End Region
        ' The percentage is clamped above, then turned into a fraction: 120 → 0.25 × 120 + 75 =
        ' 105 → 1.05; 150 → 130 → 107.5 → 1.075; 80 → 0.8.
        _forCalcCapacityRatio /= 100

        '各結果に室外機分作成
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits

            Dim ResultRow As PACResultOutdoorUnit

            '基本計算に室外機分作成()
            ResultRow = New PACResultOutdoorUnit
            ' Each of the three result sets gets its own row object, all pointing at the same
            ' outdoor unit. Rows are appended, so running this again on the same result sets adds
            ' duplicate rows.
            ResultRow.OutdoorUnit = outdoorUnit
            _resultBase1.OutdoorUnitResults.Add(ResultRow)

            '残差計算に室外機分作成
            ResultRow = New PACResultOutdoorUnit
            ResultRow.OutdoorUnit = outdoorUnit
            _resultBase2.OutdoorUnitResults.Add(ResultRow)

            '最終結果に室外機分作成
            ResultRow = New PACResultOutdoorUnit
            ResultRow.OutdoorUnit = outdoorUnit
            _result.OutdoorUnitResults.Add(ResultRow)

        Next


        'B1セルの計算　定格での計算実施
        CalculationST_Ux6vrf()


        'B1セルの計算　定格なら定格結果流用
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 And
                _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And
                _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then

            '基本セルの計算
            _inputRatio = 1 '消費電力比(R-a,b)
            _capacityRatio = 1 '容量比(Qt/Qo)
            ' Rated shortcut: load ratio exactly 100 and adjusted wet-bulb and inside dry-bulb
            ' equal to the defaults, so the ratios are 1 and only COP comes from _resultBase1.
            _COP = _resultBase1.COP 'COP


            'JavaScript Line2656;
            _result.CapacityRatio_Correct1 = _capacityRatio

            ' Leaves before the Base2 and final stages, so of the correction fields in _result
            ' only CapacityRatio_Correct1 is set.
            Calculation_Ux6vrf = True
            Exit Function
        End If

        '残差5の準備計算
        CalculationPreparation_Ux6vrf_Base2()
        '6段目の計算

        CalculationOutsideTemperature6_Ux6vrf()
        'B2セルの計算　定格の場合には
        If _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB AndAlso
                _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            '基本セルの計算
            _inputRatio = _resultBase2.InputRatio '消費電力比(R-a,b)
            ' Rated temperatures with a load other than 100: the results are taken from
            ' _resultBase2 as left by the preceding stage call.
            _capacityRatio = _resultBase2.CapacityRatio  '容量比(Qt/Qo)
            _COP = _resultBase2.COP 'COP


            'JavaScript Line2656;

            _result.CapacityRatio_Correct1 = _resultBase2.CapacityRatio_Correct1

            Calculation_Ux6vrf = True
            Exit Function
        End If

        '最終結果の準備計算

        CalculationPreparation_Ux6vrf_Final()

        ' Reached only when the adjusted outside wet-bulb or the inside dry-bulb differs from its
        ' default.
        CalculationFinal_Ux6vrf()

        ' Publishes the final figures through the shared fields.
        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP

        Calculation_Ux6vrf = True


    End Function

#Region "定格100%計算"
    ''' <summary>
    ''' Fills _resultBase1 at the default outside wet-bulb and inside dry-bulb with capacity ratio
    ''' 1. Its OutsideInput, FanInput, OutsideMassQuantity and temperatures are the reference that
    ''' later stages divide by or start from.
    ''' </summary>
    Private Sub CalculationST_Ux6vrf()

#Region "先に基本計算"
        With _resultBase1
            ' Uses the default wet-bulb, not the current one, so the baseline does not depend on
            ' the interval's conditions.
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)
            .OutsideVolumeWindQuantity = 0
            For Each BaseRow1 As PACResultOutdoorUnit In .OutdoorUnitResults
                'VolumeWindQuantity
                BaseRow1.VolumeWindQuantity = Formula_CapacityWindQuantity(BaseRow1.OutdoorUnit.HeatFanRPM, BaseRow1.OutdoorUnit.HeatFanCount, BaseRow1.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .OutsideVolumeWindQuantity = .OutsideVolumeWindQuantity + BaseRow1.VolumeWindQuantity
            Next

            If .AirRatioCapacity <> 0 Then
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' Saturation temperatures come from the units' rated heating high and low pressures.
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)


            Dim LPcalc_LowPressureSaturationEnthalpy As Decimal = 0 'OP22
            Dim TmpLowPressureSaturationTemperature As Decimal = .LowPressureSaturationTemperature
            ' Cubic in Te that gives enthalpy; e.g. Te 0 gives 9.41350948 and Te -10 gives about
            ' -5.844.
            LPcalc_LowPressureSaturationEnthalpy = TmpLowPressureSaturationTemperature ^ 3 * 0.000295465 + TmpLowPressureSaturationTemperature ^ 2 * 0.02372061 + TmpLowPressureSaturationTemperature * 1.733412246 + 9.41350948
            .LowPressureSaturationEnthalpy = LPcalc_LowPressureSaturationEnthalpy

            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy
            ' These two lines set DeltaE_Revision and leave the enthalpy at the polynomial value,
            ' apart from Decimal rounding.
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            ' Converting back through the enthalpy formula gives a new Te; the block below repeats
            ' the polynomial and the inversion once more from that Te.
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            TmpLowPressureSaturationTemperature = .LowPressureSaturationTemperature
            LPcalc_LowPressureSaturationEnthalpy = TmpLowPressureSaturationTemperature ^ 3 * 0.000295465 + TmpLowPressureSaturationTemperature ^ 2 * 0.02372061 + TmpLowPressureSaturationTemperature * 1.733412246 + 9.41350948
            .LowPressureSaturationEnthalpy = LPcalc_LowPressureSaturationEnthalpy

            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature
            ' The ratio is left unset when DeltaTe is zero.
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' Provisional ratio from the rated high pressure; it is replaced below once
            ' HighPressure has been derived.
            .CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (.LowPressure + 0.1D)
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)


            ' DeltaTc + default dry-bulb reproduces the saturation temperature computed earlier,
            ' and HighPressure is now derived from it.
            .HighPressureSaturationTemperature = .DeltaTc + _defaultInsideTemperature.HeatDB
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)


            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature



            ' WB - DeltaTe restates the temperature from Formula_LowPressureSaturationTemperature
            ' above, and pressure and enthalpy are re-derived from it.
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaTe

            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            'b_圧縮比
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)


            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            ' Capacity ratio 1 at rated conditions.
            .CompInput = _parent.WholeOutdoorUnits.HeatRatedCapacity * 1 / (.CompCOP + 1)

            .FanInput = 0
            For Each BaseRow2 As PACResultOutdoorUnit In .OutdoorUnitResults
                'FanInput
                BaseRow2.FanInput = Formula_FanInput(BaseRow2.OutdoorUnit.HeatFanRPM, BaseRow2.OutdoorUnit.HeatFanCount, BaseRow2.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += BaseRow2.FanInput
            Next

            ' Baseline outside input; InputRatio elsewhere is OutsideInput divided by this.
            .OutsideInput = .CompInput + .FanInput

            ' Baseline COP, reused directly when the rated shortcut is taken.
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput

        End With
#End Region

    End Sub
#End Region

#Region "残差副２計算"

    ''' <summary>
    ''' Sets the _pre* fields read by CalculationFinal_Uxkr5vrf from _resultBase1 and
    ''' _forCalcCapacityRatio, so CalculationST_Ux6vrf and the load-fraction clamp must run first.
    ''' </summary>
    Private Sub CalculationPreparation_Ux6vrf_Base2()

        '前処理

        '    |   |  $E$4  | =1                                                  | 前回比容量割合        |

        _preCapacityRatioQi = 1

        '    |   | B5     | =B1*B3*E4              | PreCapacity           |
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        '    |   |    $B$6| =(B$2.HighPressureSaturationTemperature-$A$25)*E4+$A$25 | 高圧飽和温度Ｔｃ（℃）     | Pre
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _defaultInsideTemperature.HeatDB


        'B7セル計算処理
        '高圧（Ｐｃ）=IF(高圧飽和温度Ｔｃ-1>0, VLOOKUP(高圧飽和温度Ｔｃ,テーブル!A2:D220,3),0)
        If _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            ' At the default inside dry-bulb the rated high pressure is used directly. Otherwise
            ' it is derived with Formula_HighPressure from the pre temperature, which equals the
            ' baseline temperature while Qi is 1.
            _preHighPressure = _parent.WholeOutdoorUnits.HeatHighPressure
        Else
            _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        End If


        '低圧（Ｐe）
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        '低圧飽和温度Ｔｅ（℃）
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        Dim LPcalc_LowPressureSaturationEnthalpy As Decimal = 0 'OP22
        Dim TmpLowPressureSaturationTemperature As Decimal = _preLowPressureSaturationTemperature
        ' Same cubic as in CalculationST_Ux6vrf.
        LPcalc_LowPressureSaturationEnthalpy = TmpLowPressureSaturationTemperature ^ 3 * 0.000295465 + TmpLowPressureSaturationTemperature ^ 2 * 0.02372061 + TmpLowPressureSaturationTemperature * 1.733412246 + 9.41350948

        '低圧飽和ｴﾝﾀﾙﾋﾟｰ（ｋＪ／ｋｇ）
        _preLowPressureSaturationEnthalpy = LPcalc_LowPressureSaturationEnthalpy


        ' Load-scaled enthalpy drop; e.g. outside 50, low 30 and fraction 0.8 give 16, and the
        ' next line sets the low enthalpy to 34.
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
#Region "Uxpr5vrfB2対応 2021/12/06"
        '⑥「計算対象　基本」_残差5_前準備計算_の『室外機の出口・入口焼け面積比計算』コンポーネント』内の計算式を変更 → 完了 2021/10/06
#End Region
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE

        '低圧飽和温度Ｔｅ（℃）
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)

        ' Te comes from the load-scaled enthalpy, and the enthalpy is then recomputed from that Te
        ' with the cubic.
        TmpLowPressureSaturationTemperature = _preLowPressureSaturationTemperature
        LPcalc_LowPressureSaturationEnthalpy = TmpLowPressureSaturationTemperature ^ 3 * 0.000295465 + TmpLowPressureSaturationTemperature ^ 2 * 0.02372061 + TmpLowPressureSaturationTemperature * 1.733412246 + 9.41350948
        '低圧飽和ｴﾝﾀﾙﾋﾟｰ（ｋＪ／ｋｇ）
        _preLowPressureSaturationEnthalpy = LPcalc_LowPressureSaturationEnthalpy

        ' Input budget is PiRatioH times the baseline, and the compressor share removes baseline
        ' fan power. For example, 10 × 1.2 = 12 minus 0.5 gives 11.5, which
        ' CalculationFinal_Uxkr5vrf passes to CAPA_R_calc.
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

    End Sub

#End Region

#End Region

End Class
