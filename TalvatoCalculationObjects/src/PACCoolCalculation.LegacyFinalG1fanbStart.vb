' Computes cooling capacity ratio, input ratio and COP when the capacity ratio, outside dry-bulb
' or inside wet-bulb temperature differ from their defaults. Calculation_G1fanb drives the flow.
' It first fixes the capacity ratio in _forCalcCapacityRatio and creates one result entry per
' outdoor unit in _resultBase1, _resultBase2 and _result. It then runs the provisional
' calculation. CalculationPreparation_G1fanb derives the shared "pre" (load-uncorrected) fields
' from _resultBase1, and the outside-temperature and final steps follow. CalculationFinal reads
' those pre fields together with _resultBase1 and _resultBase2, so it only gives meaningful
' results after the preparation step has filled them.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "変数"

#End Region

#Region "計算処理（ST/N・F/S自動OU）"
    ''' <summary>
    ''' 「計算処理（ST/N・F/S自動OU）」フロー（基本計算結果2計算）
    ''' </summary>
    Private Sub CalculationFinal()
        ' Every step below writes into the final result object through its ResultBase2 view.
        Dim resultBase2x As PACCalculationCoolResultBase2 = _result

        '(冷)外気風量能力比 Formula_AirRateCapacity(N) 8.4
        resultBase2x.AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)

        '(冷)室外風量(m3/min) Formula_VolumeWindQuantity(BA,B,BE) 8.7、7.10、8.11
        resultBase2x.OutsideVolumeWindQuantity = 0
        ' The total outdoor volume flow is the sum of each unit's flow, computed from its rated
        ' cooling fan RPM, fan count and horsepower.
        For Each r As PACResultOutdoorUnit In resultBase2x.OutdoorUnitResults
            r.VolumeWindQuantity = Formula_VolumeWindQuantity(r.OutdoorUnit.CoolFanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)
            resultBase2x.OutsideVolumeWindQuantity += r.VolumeWindQuantity
        Next

        '(冷)外気質量風量(kg/min) AB/AC
        '外気風量÷外気風量能力比
        If resultBase2x.AirRatioCapacity <> 0 Then
            ' Mass flow is the volume flow divided by the air ratio capacity; when that ratio is
            ' zero, the previous mass value is kept.
            resultBase2x.OutsideMassQuantity = resultBase2x.OutsideVolumeWindQuantity / resultBase2x.AirRatioCapacity  '0.10
        End If

        '(冷)ΔTc 外気質量風量比による補正 AF/H30
        If resultBase2x.OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then
            ' Scales the pre-correction condensing temperature rise inversely with the mass-flow
            ' ratio to base 1. Example: preHPST 47 and default DB 35 give 12; a mass ratio of 1.2
            ' turns this into ΔTc 10.
            resultBase2x.DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (resultBase2x.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)
        End If

        ' ΔTe
        resultBase2x.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature

        '(冷)ΔTc/ΔTe
        If resultBase2x.DeltaTe <> 0 Then
            ' This ΔTc/ΔTe proportion is stored so that ΔTe can be re-derived whenever ΔTc is
            ' later recomputed.
            resultBase2x.DeltaTcDivideDeltaTe = resultBase2x.DeltaTc / resultBase2x.DeltaTe ' 0.2
        End If

        '(冷)高圧飽和温度(℃) N5+N6
        Dim baseHighPressureSaturationTemperature As Decimal
        ' This first-pass high saturation temperature is kept in
        ' baseHighPressureSaturationTemperature for the NorF2way low-pressure flowchart.
        resultBase2x.HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + resultBase2x.DeltaTc
        baseHighPressureSaturationTemperature = resultBase2x.HighPressureSaturationTemperature


        '(冷)高圧(MPa) Formula_HighPressure(AR) 8.22
        resultBase2x.HighPressure = Formula_HighPressure(resultBase2x.HighPressureSaturationTemperature)

        '(冷)圧縮比 (AQ + 0.1) / (AW + 0.1)
        '次元なし
        If _preLowPressure + 0.1D <> 0 Then
            ' Both pressures are shifted by 0.1 before dividing; the ratio is left unset when the
            ' pre low pressure plus 0.1 is zero.
            resultBase2x.CompressionRatio = (resultBase2x.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        '【圧縮機COP（冷）】(3次元補間)
        '3次元補間データ(N5) Formula_CompCOP(圧縮比計算),(ADモード)
        resultBase2x.CompCOP = Formula_CompCOP(resultBase2x.CompressionRatio, _parent.CalculationMode)

        '【圧縮機入力(kW)】ST/N・F/S自動OU  AY/AZ  
        '負荷補正前能力÷圧縮機COP
        If resultBase2x.CompCOP <> 0 Then
            ' Compressor input is the load-uncorrected capacity divided by the compressor COP for
            ' this compression ratio.
            resultBase2x.CompInput = _preCapacity / resultBase2x.CompCOP
        End If

        '(冷)室外ファン入力(kW)  Formula_FanInput(BA,B,KW,AD) 10.1  
        resultBase2x.FanInput = 0
        '室外ファン入力
        For Each r As PACResultOutdoorUnit In resultBase2x.OutdoorUnitResults
            r.FanInput = Formula_FanInput(r.OutdoorUnit.CoolFanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)
            resultBase2x.FanInput += r.FanInput
        Next

        '(冷)室外入力(kW)  (N3 + N4)
        resultBase2x.OutsideInput = resultBase2x.CompInput + resultBase2x.FanInput

        '(冷)入力比 ?/O31
        '=室外入力比。ST/N・F/S自動OU  基本計算結果2 N8 ÷ 基本計算結果1 O31
        If _resultBase1.OutsideInput <> 0 Then
            ' The input ratio is taken relative to base calculation 1's outdoor input; it is
            ' skipped when that input is zero.
            resultBase2x.InputRatio = resultBase2x.OutsideInput / _resultBase1.OutsideInput
        End If

        ' Floors the high pressure at the pressure that gives the default compression ratio at the
        ' pre low pressure. Example: HP 1.8 with a floor of 2.0 is raised to 2.0, so the ratio
        ' recomputed below equals the default.
        If resultBase2x.HighPressure < _preHighPressure_Ratio2point1 Then
            resultBase2x.HighPressure = _preHighPressure_Ratio2point1
        End If

        ' The floored pressure is saved here, because it later decides whether the outdoor mass
        ' flow is rescaled.
        resultBase2x.SaveHighPressure = resultBase2x.HighPressure

        '(冷)圧縮比 (AQ + 0.1) / (AW + 0.1)
        '次元なし
        If _preLowPressure + 0.1D <> 0 Then
            resultBase2x.CompressionRatio = (resultBase2x.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
            ' Converts the floored high pressure back to a saturation temperature, so that
            ' temperature and pressure agree after the clamp.
            resultBase2x.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(resultBase2x.HighPressure)
        Else
            resultBase2x.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(resultBase2x.HighPressure)
        End If

        ' The unclamped temperature (outside DB + ΔTc) feeds the under-130% ratio calculation.
        ' HighPressureSaturationTemperatureF records the post-clamp value so later changes can be
        ' detected.
        Dim HighPressureSaturationTemperaturenbase As Decimal = _parent.OutsideTemperature.CoolDB + resultBase2x.DeltaTc
        Dim HighPressureSaturationTemperatureF As Decimal = resultBase2x.HighPressureSaturationTemperature

        ' ΔTc・ΔTeが有効な時
        If resultBase2x.DeltaTc <> 0 And resultBase2x.DeltaTe <> 0 Then
            ' Keeps the current ratio so the next step can tell whether the recalculation changed
            ' it.
            Dim oldCompressionRatioX As Decimal = resultBase2x.CompressionRatio

            ' The compression ratio is recalculated only when the compressor input exceeds the
            ' load-uncorrected compressor input.
            If resultBase2x.CompInput > (_preCompInput) Then

                ' 圧縮比
                resultBase2x.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, resultBase2x.DeltaTc, resultBase2x.DeltaTe, _resultBase1.DeltaTe, HighPressureSaturationTemperaturenbase, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)

            End If

            ' In Renewal mode the high saturation temperature is always re-derived through the
            ' flowchart; in other modes only when the compression ratio changed.
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Renewal Or Not resultBase2x.CompressionRatio = oldCompressionRatioX Then
                '(冷)高圧飽和温度(℃) 
                resultBase2x.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, resultBase2x.DeltaTc, resultBase2x.DeltaTe, resultBase2x.HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, resultBase2x.CompressionRatio)
            End If
        End If


        '(冷)ΔTc(℃) BJ30+AD30 
        '(冷)高圧飽和温度(℃) - 外気乾球温度
        If resultBase2x.HighPressureSaturationTemperature <> HighPressureSaturationTemperatureF Then
            ' ΔTc is recomputed only when the saturation temperature moved away from its
            ' post-clamp value.
            resultBase2x.DeltaTc = resultBase2x.HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
        End If


        ' ΔTe（冷）
        If resultBase2x.DeltaTcDivideDeltaTe <> 0 Then
            ' Re-derives ΔTe from the new ΔTc while keeping the stored proportion. Example: ΔTc 10
            ' with a ratio of 0.8 gives ΔTe 12.5.
            resultBase2x.DeltaTe = resultBase2x.DeltaTc / resultBase2x.DeltaTcDivideDeltaTe ' BL30/BG30:  0.2
        End If

        '(冷)低圧飽和温度(℃)
        resultBase2x.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - resultBase2x.DeltaTe

        ' High Pressure
        If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
            resultBase2x.HighPressure = Formula_HighPressure(resultBase2x.HighPressureSaturationTemperature)
        Else
            resultBase2x.HighPressure = Formula_HighPressure(resultBase2x.HighPressureSaturationTemperature)
        End If


        '高圧（補正前）を保持
        Dim resultBase2xHighPressureBase As Decimal = resultBase2x.HighPressure

        ' This high pressure, taken before flowchart-2, is kept in resultBase2xHighPressureBase
        ' for the NorF2way branches below.
        resultBase2x.LowPressure = Formula_LowPressure(resultBase2x.LowPressureSaturationTemperature)

        ' Only these four modes recompute the compression ratio from the new pressures; other
        ' modes keep the ratio from the earlier steps.
        If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Renewal Or _
           _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.MiniVRF Or _
           _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Nor6N3way Or _
           _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.Ren6N3way Then
            resultBase2x.CompressionRatio = (resultBase2x.HighPressure + 0.1D) / (resultBase2x.LowPressure + 0.1D)
        End If

        'フローチャート-2 
        Dim Sw As Boolean = False
        ' Chooses whether flowchart-2 runs. Normal mode runs it only above 43 °C outside DB,
        ' Renewal never does, and the other listed modes always do. Any mode not listed leaves the
        ' flag False.
        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.Normal
                If _parent.OutsideTemperature.CoolDB > 43 Then
                    Sw = True
                End If
            Case PACCalculation.PACCalculationModeKeys.Renewal
                Sw = False
            Case PACCalculation.PACCalculationModeKeys.MiniVRF
                Sw = True
            Case PACCalculation.PACCalculationModeKeys.Nor6N3way
                Sw = True
            Case PACCalculation.PACCalculationModeKeys.Ren6N3way
                Sw = True
            Case PACCalculation.PACCalculationModeKeys.NorF2way
                Sw = True
        End Select

        If Sw = True Then
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
                ' NorF2way adjusts the temperature from the pre-flowchart high pressure; the other
                ' modes use the temperature-difference flowchart.
                resultBase2x.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(resultBase2xHighPressureBase, resultBase2x.HighPressureSaturationTemperature)
            Else
                'フローチャート-2 (冷)高圧飽和温度AU
                resultBase2x.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature2(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, resultBase2x.DeltaTc, resultBase2x.DeltaTe, resultBase2x.HighPressureSaturationTemperature, resultBase2x.LowPressureSaturationTemperature)
            End If

            ' (冷)高圧飽和温度(℃)が変わった時はΔTcを再計算
            If HighPressureSaturationTemperatureF <> resultBase2x.HighPressureSaturationTemperature Then
                ' The comparison is against the post-clamp temperature, not against the value just
                ' before flowchart-2.
                resultBase2x.DeltaTc = resultBase2x.HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If


            If resultBase2x.DeltaTcDivideDeltaTe <> 0 Then
                resultBase2x.DeltaTe = resultBase2x.DeltaTc / resultBase2x.DeltaTcDivideDeltaTe
            End If

            ' (冷)低圧飽和温度(℃)
            'N6   低圧飽和温度（℃）   ST/N・F/S自動OU   基本計算結果2
            ' ここより後ろの計算は、低圧飽和温度とΔTeの整合をとっている。
            resultBase2x.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - resultBase2x.DeltaTe

            ' High Pressure
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
                resultBase2x.HighPressure = Formula_HighPressure(resultBase2x.HighPressureSaturationTemperature)
            Else
                resultBase2x.HighPressure = Formula_HighPressure(resultBase2x.HighPressureSaturationTemperature)
            End If

            'NOR/F2WAY :フローチャート-2  
            ' Low Saturation pressure & High Pressure Saturation
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
                ' NorF2way also corrects the low saturation temperature, using the first-pass high
                ' saturation temperature recorded early in the method.
                resultBase2x.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(resultBase2xHighPressureBase, resultBase2x.HighPressureSaturationTemperature, resultBase2x.LowPressureSaturationTemperature, baseHighPressureSaturationTemperature)
            End If

            '(冷)低圧(MPa)
            resultBase2x.LowPressure = Formula_LowPressure(resultBase2x.LowPressureSaturationTemperature)

            ' (冷)圧縮比
            resultBase2x.CompressionRatio = (resultBase2x.HighPressure + 0.1D) / (resultBase2x.LowPressure + 0.1D)

            ' NOR/F2WAY :フローチャート-2
            ' (冷)ΔTe
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
                ' For NorF2way, ΔTe is re-derived from the corrected low saturation temperature so
                ' the two stay consistent.
                resultBase2x.DeltaTe = _parent.InsideTemperature.CoolWB - resultBase2x.LowPressureSaturationTemperature
            End If

        End If

        ' NOR/F2WAY :フローチャート-2
        If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
            ' The proportion is refreshed before ΔTc may change. When ΔTe is zero it becomes 0,
            ' which forces ΔTe to 0 further down.
            resultBase2x.DeltaTcDivideDeltaTe = If(resultBase2x.DeltaTe = 0, 0, resultBase2x.DeltaTc / resultBase2x.DeltaTe)

            ' 最大圧力以上の時は圧縮比を再計算
            If resultBase2xHighPressureBase >= _parent.MaxPressure Then
                ' Above the maximum pressure, the compression ratio is recalculated from the
                ' current temperatures instead of the pre-correction ones.
                resultBase2x.CompressionRatio = Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, resultBase2x.DeltaTc, resultBase2x.DeltaTe, _resultBase1.DeltaTe, resultBase2x.HighPressureSaturationTemperature, resultBase2x.LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
            End If
            ' HighPreSaturationTemperature
            ' DeltaTc
            If resultBase2xHighPressureBase >= _parent.MaxPressure Then
                ' Holds the temperature so that ΔTc is updated only if the flowchart actually
                ' changes it.
                Dim isF As Decimal = resultBase2x.HighPressureSaturationTemperature

                resultBase2x.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, resultBase2x.DeltaTc, resultBase2x.DeltaTe, resultBase2x.HighPressureSaturationTemperature, resultBase2x.LowPressureSaturationTemperature, resultBase2x.CompressionRatio)
                If resultBase2x.HighPressureSaturationTemperature <> isF Then
                    resultBase2x.DeltaTc = resultBase2x.HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
                End If

            End If

            If resultBase2x.DeltaTcDivideDeltaTe <> 0 Then
                ' Restores ΔTe from the possibly updated ΔTc using the NorF2way proportion.
                resultBase2x.DeltaTe = resultBase2x.DeltaTc / resultBase2x.DeltaTcDivideDeltaTe
            Else
                resultBase2x.DeltaTe = 0
            End If
        End If

        '(冷)能力比 
        If _parent.StCalc IsNot Nothing Then
            ' When a separate standard calculation exists, its ΔTe is the reference: base 1 when
            ' the ratio is exactly 1, otherwise its final result. Example: ΔTe 12, reference 15
            ' and ratio 1.05 give 0.84.
            If _forCalcCapacityRatio = 1 Then
                If _parent.StCalc.Cool.ResultBase1.DeltaTe <> 0 And _forCalcCapacityRatio <> 0 Then
                    resultBase2x.CapacityRatio = (resultBase2x.DeltaTe / _parent.StCalc.Cool.ResultBase1.DeltaTe) * _forCalcCapacityRatio
                End If

            Else
                If _parent.StCalc.Cool.ResultFinal.DeltaTe <> 0 And _forCalcCapacityRatio <> 0 Then
                    resultBase2x.CapacityRatio = (resultBase2x.DeltaTe / _parent.StCalc.Cool.ResultFinal.DeltaTe) * _forCalcCapacityRatio
                End If
            End If
        Else
            ' Without a standard calculation, this instance's own base 1 ΔTe is the reference.
            If _resultBase1.DeltaTe <> 0 And _forCalcCapacityRatio <> 0 Then
                resultBase2x.CapacityRatio = (resultBase2x.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
            End If
        End If

        '\NOR/F2WAY :能力比計算
        '非NOR/F2WAY :能力比計算(ΔTeによる約分を行っているため)
        '能力が100% 以下の時に適用する.
        If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way AndAlso (_forCalcCapacityRatio * 100 > 100 And _parent.InsideTemperature.CoolWB < 19) Then
            ' For NorF2way above 100% capacity with inside WB below 19, the ΔTe ratio is used
            ' without the capacity multiplier, overriding the value just set.
            If _parent.StCalc IsNot Nothing Then
                If _parent.StCalc.Cool.ResultFinal.DeltaTe <> 0 Then
                    resultBase2x.CapacityRatio = resultBase2x.DeltaTe / _parent.StCalc.Cool.ResultFinal.DeltaTe
                End If
            Else
                If _resultBase1.DeltaTe <> 0 Then
                    resultBase2x.CapacityRatio = resultBase2x.DeltaTe / _resultBase1.DeltaTe
                End If
            End If


        End If

        '(冷)ΔT(℃)
        resultBase2x.DeltaT = resultBase2x.HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB

        '(冷)外気質量風量(kg/min) Formula_VolumeWindQuantity(HDA,HDB,HDN) 9.7、9.10、9.11 
        ' 補正値が 入力された場合を除き計算を行う. 
        ' Backup of OutsideMassQuantity(4)
        Dim resultBase2xOutsideMassQuantityBase As Decimal = resultBase2x.OutsideMassQuantity
        ' The mass flow is rescaled only when the saved high pressure did not exceed the floor. It
        ' becomes base 2's mass times base 2's ΔT over the new ΔT. Example: 100 × 12/10 = 120.
        If resultBase2x.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            resultBase2x.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / resultBase2x.DeltaT)
        End If

        '(冷)外気風量
        'Formula_VolumeWindQuantity(HDA,HDB,HDN) 9.7、9.10、9.11
        resultBase2x.OutsideVolumeWindQuantity = resultBase2x.OutsideMassQuantity * resultBase2x.AirRatioCapacity    'AB/AC

        '(冷)風量  AB/AC*BV
        For Each r As PACResultOutdoorUnit In resultBase2x.OutdoorUnitResults
            ' Each unit's flow is scaled by the new-to-old mass ratio, using the backup taken
            ' before the rescale. Example: 50 m3/min × 120/100 = 60.
            r.WindQuantity = (r.VolumeWindQuantity * resultBase2x.OutsideMassQuantity) / resultBase2xOutsideMassQuantityBase
            ' The RPM derived here replaces the rated cooling RPM when fan input is recomputed
            ' below.
            r.FanRPM = Formula_FanRPM(r.WindQuantity, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next

        '(冷)圧縮機COP  (N4)  ST/N・F/S自動OU  基本計算結果2
        resultBase2x.CompCOP = Formula_CompCOP(resultBase2x.CompressionRatio, _parent.CalculationMode)

        '圧縮機入力 能力比に置換 
        '(冷)圧縮機入力(kW) 定格能力×能力比÷N4


        If resultBase2x.CompCOP <> 0 Then
            ' Compressor input now comes from rated capacity × final capacity ratio, rather than
            ' from the load-uncorrected capacity used earlier.
            resultBase2x.CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity * resultBase2x.CapacityRatio) / resultBase2x.CompCOP  ' R30/N4
        End If


        '(冷)室外ファン入力(kW)  Formula_FanInput(BA,B,KW,AD) 10.1

        resultBase2x.FanInput = 0
        For Each r As PACResultOutdoorUnit In resultBase2x.OutdoorUnitResults
            r.FanInput = Formula_FanInput(r.FanRPM, r.OutdoorUnit.CoolFanCount, r.OutdoorUnit.HorsePower, _parent.CalculationMode)
            resultBase2x.FanInput += r.FanInput
        Next

        '(冷)室外入力(kW)  (N3 + N4)
        resultBase2x.OutsideInput = resultBase2x.CompInput + resultBase2x.FanInput

        '(冷)入力比 ?/O31
        If _resultBase1.OutsideInput <> 0 Then
            resultBase2x.InputRatio = resultBase2x.OutsideInput / _resultBase1.OutsideInput
        End If

        '(冷)COP 
        '定格能力×能力比 ÷ (基本計算結果1の室外入力×入力比)
        If _resultBase1.OutsideInput * resultBase2x.InputRatio <> 0 Then
            ' With a nonzero base 1 input, the denominator equals this result's outdoor input, so
            ' COP is delivered capacity over outdoor input.
            resultBase2x.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * resultBase2x.CapacityRatio / (_resultBase1.OutsideInput * resultBase2x.InputRatio)
        End If

        _beforeRevisionCapacityRatio = ResultFinal.CapacityRatio
    End Sub

#End Region

#Region "G1fanb追加"
    ''' <summary>
    ''' Returns True when a result is set and False only when the nested 19 °C calculation throws.
    ''' </summary>
    Private Function Calculation_G1fanb() As Boolean

        '能力比固定

        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits
        ' Ratios above 100% are capped at 130 and compressed to a quarter slope. Example: 120
        ' becomes 105, giving 1.05; 140 becomes 107.5, giving 1.075; 80 gives 0.80.
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If
        If _forCalcCapacityRatio > 100 Then
            _forCalcCapacityRatio = 0.25 * _forCalcCapacityRatio + 75
        End If
        _forCalcCapacityRatio /= 100

        ' Each outdoor unit gets its own fresh entry in all three result sets, so the per-unit
        ' loops see one entry per unit. A second call would append duplicates.
        For Each outdoorUnitX As PACOutdoorUnit In _parent.OutdoorUnits

            Dim rd As New PACResultOutdoorUnit
            rd.OutdoorUnit = outdoorUnitX
            _resultBase1.OutdoorUnitResults.Add(rd)

            rd = New PACResultOutdoorUnit
            rd.OutdoorUnit = outdoorUnitX
            _resultBase2.OutdoorUnitResults.Add(rd)

            rd = New PACResultOutdoorUnit
            rd.OutdoorUnit = outdoorUnitX
            _result.OutdoorUnitResults.Add(rd)

        Next

        '負荷補正前吸込み比
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        '圧縮比
        If _parent.DefaultCompression <> 0 Then
            ' Falls back to 1.6 when no default compression is set; the preparation step later
            ' overwrites this value.
            _preHighPressure_Ratio2point1 = _parent.DefaultCompression
        Else
            _preHighPressure_Ratio2point1 = 1.6D
        End If

        '暫定計算
        Me.CalculationST_Oce7b2Way()

        '能力比が100％、外気・内気が標準温度の時は、以降の計算は行わない。

        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 AndAlso _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB AndAlso _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then

            _inputRatio = 1
            _capacityRatio = 1
            _COP = _resultBase1.COP
            Return True
        Else
            Dim beforeRevisionRatio As Decimal = 0.0
            Dim inputRatio As Decimal = 0.0
            ' For over-100% capacity with a cold inside WB, a copy of the parent runs at 19 °C
            ' with heat ratio 0. If StartCalculation returns False, both reference values stay 0.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB Then

                Dim cParentx As New PACCalculation(_parent)
                cParentx.InsideTemperature.CoolWB = 19
                cParentx.CalculationMode = _parent.CalculationMode
                cParentx.HeatCapacityRatioIndoorAndOutdoorUnits = 0
                Try
                    If cParentx.StartCalculation Then
                        beforeRevisionRatio = cParentx.Cool.BeforeRevisionCapacityRatio
                        inputRatio = cParentx.Cool._inputRatio
                    End If
                Catch ex As Exception
                    ' Any failure of the nested calculation aborts the whole calculation with
                    ' False before any ratio is set.
                    Return False
                End Try
            End If

            ' 計算準備
            CalculationPreparation_G1fanb()

            ' 外気温度35℃以外の時
            CalculationOutsideTemperature35_G1fanb(beforeRevisionRatio, inputRatio)

            '外気35止まり
            If _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB Then
                _inputRatio = _resultBase2.InputRatio
                _capacityRatio = _resultBase2.CapacityRatio

                _COP = _resultBase2.COP
                Return True
            End If

            '最終計算
            Me.CalculationFinal_G1fanb(beforeRevisionRatio, inputRatio)
            ' Results come from _result after the final step, which receives the nested reference
            ' values.
            _inputRatio = _result.InputRatio
            _capacityRatio = _result.CapacityRatio
            _COP = _result.COP

            Return True
        End If
    End Function
#End Region

#Region "ロジック"

    Private Sub CalculationPreparation_G1fanb()
        '負荷補正前吸込比
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            ' Ratio of wet-bulb offsets above 4 °C. Example: inside 16 and default 19 give 12/15 =
            ' 0.8.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        '負荷補正前能力(kW)
        _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        '負荷補正前高圧飽和温度(℃)
        _preHighPressureSaturationTemperature = ((_resultBase1.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _forCalcCapacityRatio) + 35  '(FE33)

        '負荷補正前高圧(MPa)
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        '負荷補正前低圧飽和温度(℃)
        _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - ((19 - _resultBase1.LowPressureSaturationTemperature) * _preCapacityRatioQi)

        '負荷補正前低圧(MPa)
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)

        '負荷補正前室外入力(kW)
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio

        '負荷補正前圧縮入力(kW)
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

        '負荷補正前高圧(MPa)
        _preHighPressure_Ratio2point1 = _parent.DefaultCompression * (_preLowPressure + 0.1D) - 0.1D

    End Sub
#End Region

End Class
