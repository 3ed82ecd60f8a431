' Computes the cooling results for the 35℃ outdoor condition into _resultBase2, starting from the
' pre-computed saturation temperatures, pressures, capacity and compressor input in the _pre
' fields, and from the 20℃ results already held in _resultBase1. Outdoor-unit airflow is summed
' first, then ⊿Tc and ⊿Te give the high pressure, the compression ratio, the COP and the input.
' The high pressure is then held at a floor, and the compression ratio and saturation temperatures
' are reworked through the flowchart routines, with ⊿Te re-derived each time so that the ⊿Tc/⊿Te
' ratio is kept. The capacity ratio, any cap from the caller's ratios, the 43℃ derating, fan
' speeds and the final COP are computed last, so _resultBase1 and the _pre fields must be filled
' before this runs.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "35℃の計算"
    ''' <summary>
    ''' 35℃の計算を行う
    ''' </summary>
    ''' <param name="calcSubCapaRaito">冷房能力合計比率</param>
    ''' <param name="calcSubInputRaito">冷房入力合計比率</param>
    ''' <remarks></remarks>
    Private Sub CalculationOutsideTemperature35_Uxpr5yvrf(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)

        ' 外気温度条件 空気比熱
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)

        ' 風量算定 外気風量
        _resultBase2.OutsideVolumeWindQuantity = 0D

        ' OutsideVolumeWindQuantity was zeroed just above, so after this loop it holds the sum of
        ' every outdoor unit's airflow.
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults

            ' 外気側風量
            result.VolumeWindQuantity = Formula_VolumeWindQuantity(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.OutsideVolumeWindQuantity += result.VolumeWindQuantity

        Next

        ' 風量算定 風量(質量)
        If _resultBase2.AirRatioCapacity <> 0 Then
            ' Converts the summed volume to a mass flow. For example, 300 divided by an
            ' AirRatioCapacity of 1.2 gives 250. If AirRatioCapacity is 0, the previous
            ' OutsideMassQuantity is left as it was.
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        End If

        'P.103・104 INPUT-P-56参照
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        ' Kept so that ⊿Tc can be restored further down when the flowchart step leaves the
        ' condensing saturation temperature unchanged.
        Dim saveDeltaTc = _resultBase2.DeltaTc

        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature

        If _resultBase2.DeltaTe <> 0 Then
            ' This ratio is the one kept through the later steps. Each time ⊿Tc changes, ⊿Te is
            ' re-derived as ⊿Tc divided by this ratio.
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If


        '凝縮飽和温度　外気DB＋⊿Tc
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc
        ' This first-pass saturation temperature is passed to the compression-ratio check and to
        ' the low-pressure F2WAY flowchart further down.
        Dim saveHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature

        '高圧[MpaG] 数式⑨
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)

        '圧縮比　（高圧＋0.1)/(低圧＋0.1)　高低圧：絶対圧力[MPa](小数点第3位四捨五入)
        If (_preLowPressure + 0.1D) <> 0 Then
            ' Pressures are gauge values, so adding 0.1 gives absolute pressures. For example, a
            ' high pressure of 2.0 and a low pressure of 0.8 give 2.1 / 0.9 ≈ 2.333.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        ' 冷房COP
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)


        '圧縮機入力
        If _resultBase2.CompCOP <> 0 Then
            ' The first-pass compressor input divides the pre-computed capacity by the COP, so 10
            ' / 4 gives 2.5. If the COP is 0, CompInput keeps its previous value.
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
        End If

        ' ファン入力
        _resultBase2.FanInput = 0D
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults

            ' 外気側ファン入力(1f)
            result.FanInput = Formula_FanInput(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
            ' These first-pass fan inputs use each unit's rated CoolFanRPM. The second pass
            ' further down uses the recomputed FanRPM instead.
            _resultBase2.FanInput += result.FanInput
        Next

        ' 外気側入力(1f)
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        ' 20℃計算との対比
        If _resultBase1.OutsideInput <> 0 Then
            ' The input ratio is this pass's total outside input over the 20℃ total. It is left
            ' unchanged when the 20℃ input is 0.
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        'P.103-104 INPUT-P-57【注】20℃計算における高圧圧力よりも35℃時点外圧力のほうが低くならないようにする。（43℃対応版　13.8.29)
        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
            ' SaveHighPressure takes this floored value. It is later compared with the same floor
            ' to decide the mass-flow step.
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If

        '保存用
        _resultBase2.SaveHighPressure = _resultBase2.HighPressure

        ' 圧縮比
        If (_parent.WholeOutdoorUnits.CoolLowPressure + 0.1D) <> 0 Then
            ' Recomputed with the floored high pressure, so a raised pressure raises the ratio.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        ' 凝縮飽和温度
        If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            ' The saturation temperature is re-derived from pressure only when the indoor WB
            ' differs from the default. Otherwise the ⊿Tc-based value stays.
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
        End If

        ' Snapshot taken before the data check. It is compared afterwards to tell whether the
        ' flowchart steps changed the saturation temperature.
        Dim highPressureSaturationTemperature As Decimal = _resultBase2.HighPressureSaturationTemperature

        ' データチェック
        If _resultBase2.DeltaTc <> 0 And _resultBase2.DeltaTe <> 0 Then

            Dim saveCompressionRatio As Decimal = _resultBase2.CompressionRatio

            ' The ratio is reworked only when this pass's compressor input exceeds the
            ' pre-computed input. The target capacity passed in is the rated capacity times
            ' _forCalcCapacityRatio.
            If _resultBase2.CompInput > _preCompInput Then
                _resultBase2.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _
                                                 _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _
                                                 _resultBase1.DeltaTe, saveHighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _
                                                 _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
            End If

            ' The saturation temperature is rerun through the flowchart only when the check above
            ' actually changed the compression ratio.
            If saveCompressionRatio <> _resultBase2.CompressionRatio Then
                _resultBase2.HighPressureSaturationTemperature = _
                        Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _
                                 _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _
                                 _preLowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            End If
        End If

        ' 凝縮飽和温度が変わっていたら⊿Tcを再算出する
        If _resultBase2.HighPressureSaturationTemperature <> highPressureSaturationTemperature Then
            ' ⊿Tc follows the new saturation temperature, measured from the default outdoor DB.
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If

        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            ' Keeps the ⊿Tc/⊿Te ratio from the first pass. For example, a ratio of 1.5 and a new
            ' ⊿Tc of 12 give a ⊿Te of 8.
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If


        '⊿Te=内気WB-蒸発飽和温度
        ' 蒸発飽和温度
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

        '高圧
        If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            ' As above, pressure is re-derived only for a non-default indoor WB.
            _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        End If

        ' This high pressure, taken before the F2WAY flowchart, is the one tested against
        ' MaxPressure below and passed to both F2WAY routines.
        Dim highPressure As Decimal = _resultBase2.HighPressure

        '低圧
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        '圧縮比
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        '高圧
        '凝縮飽和温度
        _resultBase2.HighPressureSaturationTemperature = _
            Flowchart_HighPressureSaturationTemperature_F2WAY(highPressure, _resultBase2.HighPressureSaturationTemperature)

        ' 凝縮飽和温度が変わっていたらⅠP.103-104 INPUT-P60・61参照
        '⊿Tc、⊿Te、蒸発飽和温度、低圧
        ' ⊿Tc
        If _resultBase2.HighPressureSaturationTemperature <> highPressureSaturationTemperature Then
            ' The saturation temperature changed, so ⊿Tc is re-derived from the default outdoor
            ' DB.
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            ' Otherwise ⊿Tc goes back to its first-pass value, which discards any change made by
            ' the earlier data check.
            _resultBase2.DeltaTc _
                = saveDeltaTc
        End If

        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            ' ⊿Te is re-derived again from the new ⊿Tc so that the stored ratio still holds.
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If


        ' 蒸発飽和温度
        _resultBase2.LowPressureSaturationTemperature = _
            _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

        '高圧 '内気DB
        If _parent.InsideTemperature.CoolDB <> _defaultInsideTemperature.CoolDB Then
            ' This guard tests the indoor DB, while the earlier high-pressure recalculations test
            ' the indoor WB.
            _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        End If

        ' 低圧
        _resultBase2.LowPressure = _
            Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        ' 圧縮比
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)


        '蒸発飽和温度
        _resultBase2.LowPressureSaturationTemperature = _
            Flowchart_LowPressureSaturationTemperature_F2WAY(highPressure, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, saveHighPressureSaturationTemperature)

        '低圧
        _resultBase2.LowPressure = _
            Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        '圧縮比
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)


        'P.103・104 INPUT-P-62参照
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature

        ' The ratio is reset to 0 when ⊿Te is 0, instead of dividing by zero. With a 0 ratio, the
        ' ⊿Te step below sets ⊿Te to 0.
        If _resultBase2.DeltaTe = 0 Then
            _resultBase2.DeltaTcDivideDeltaTe = 0
        Else
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If

        ' データチェック
        If highPressure >= _parent.MaxPressure Then
            ' 高圧が上限値以上の場合は圧縮比は130%以下となる
            _resultBase2.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _
                                             _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _
                                             _resultBase1.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _
                                             _resultBase2.LowPressureSaturationTemperature, _preCompInput, _
                                             _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
        End If


        ' A Decimal starts at 0. It is only read inside the block below, after it has been set.
        Dim saveHighPressureSaturationTemperature2 As Decimal

        ' The test here is strictly greater than, while the check above uses greater-or-equal. At
        ' exactly MaxPressure the compression ratio is reworked but the saturation temperature is
        ' not.
        If highPressure > _parent.MaxPressure Then
            ' 凝縮飽和温度
            saveHighPressureSaturationTemperature2 = _resultBase2.HighPressureSaturationTemperature
            _resultBase2.HighPressureSaturationTemperature = _
                Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _
                         _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _
                         _resultBase2.LowPressureSaturationTemperature, _resultBase2.CompressionRatio)

            ' 凝縮飽和温度が変わっていたら⊿Tcを再算出する
            If _resultBase2.HighPressureSaturationTemperature <> saveHighPressureSaturationTemperature2 Then
                _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            End If
        End If

        ' ⊿Te
        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        Else
            ' A zero ratio forces ⊿Te to 0, which then gives a capacity ratio of 0 when the
            ' capacity ratio is computed from ⊿Te.
            _resultBase2.DeltaTe = 0
        End If


        '冷房能力比、冷房COP
        '冷房能力比
        '⊿Te、蒸発飽和温度
        If _forCalcCapacityRatio <= 1D Then
            ' At ratios up to 1, the capacity ratio scales ⊿Te against the 20℃ ⊿Te. It keeps its
            ' previous value if the product is 0.
            If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
                '数式㉕
                _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
            End If
        Else
            ' Above a ratio of 1, the ⊿Te scaling is multiplied by _forCalcCapacityRatio only when
            ' the indoor WB is at or above the default.
            If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                _resultBase2.CapacityRatio = _
                     _resultBase2.DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
            Else
                _resultBase2.CapacityRatio = _
                     _resultBase2.DeltaTe / _resultBase1.DeltaTe
            End If
        End If

        '冷房能力比　改定前
        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio

        ' Scales by the indoor/outdoor capacity percentage. For example, 0.9 at 120 gives 1.08. It
        ' is computed once here and reused in the input-ratio cap.
        Dim scaledCapacityRatio As Decimal = _beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100

        'INPUT-P-54参照
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB AndAlso calcSubCapaRaito > 0D Then
            ' The capacity ratio becomes the smaller of scaledCapacityRatio and calcSubCapaRaito.
            If scaledCapacityRatio >= calcSubCapaRaito Then
                ' The caller's capacity ratio is used because it is the smaller of the two.
                _resultBase2.CapacityRatio = calcSubCapaRaito
            Else
                _resultBase2.CapacityRatio = scaledCapacityRatio
            End If
        End If

        '43度対応　追記　外気43度以上時キャパ算出値0.6％ずつ反映　標準と同じロジック　170120
        ' INPUT-P-56　参照　※６
        If _parent.OutsideTemperature.CoolDB >= 43D Then
            ' Derates by 0.6% times the square of the degrees above 43. At 45℃, (2)^2 = 4 and
            ' 0.006 × 4 = 0.024, so the ratio is multiplied by 0.976. The arithmetic runs in
            ' Double before CDec.
            Dim calcRateAirConditionFortyThree As Decimal = CDec(_resultBase2.CapacityRatio * (1 - 0.006 * ((_parent.OutsideTemperature.CoolDB - 43D) ^ 2)))
            _resultBase2.CapacityRatio = calcRateAirConditionFortyThree
        End If

        ' 当初の⊿Tc
        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        ' 数式⑩
        ' 質量風量
        Dim outsideMassQuantity As Decimal = _resultBase2.OutsideMassQuantity

        ' P.103 INPUT-P-57
        If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            ' 2.1MPa以下の場合
            _resultBase2.OutsideMassQuantity _
                = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaTc / _resultBase2.DeltaTc)
        End If

        ' 風量算定 風量(運転容量)
        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity

        ' outsideMassQuantity was saved before the 2.1 MPa step, so each unit's airflow is scaled
        ' by the same factor that step applied to the total mass flow. FanRPM then follows from
        ' that airflow.
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults

            'P.103 INPUT-P-57
            ' 風量算定 風量(運転容量)
            '数式的に※２
            result.WindQuantity = result.VolumeWindQuantity * _resultBase2.OutsideMassQuantity / outsideMassQuantity

            'P.102 INPUT-P-55 2項目
            ' 外気側ファン回転数
            result.FanRPM = Formula_FanRPM(result.WindQuantity, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)

        Next

        ' 冷房COP
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)


        ' 圧縮機入力（冷房標準)
        If _resultBase2.CompCOP <> 0 Then
            ' The second-pass compressor input uses the rated capacity times the final capacity
            ' ratio, in place of the pre-computed capacity.
            _resultBase2.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio / _resultBase2.CompCOP
        End If

        ' ファン入力
        _resultBase2.FanInput = 0D
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults

            ' 外気側ファン入力(2f)
            result.FanInput = Formula_FanInput(result.FanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
            ' These fan inputs use the recomputed FanRPM, so they follow the scaled airflow.
            _resultBase2.FanInput += result.FanInput
        Next

        ' 外気側入力(1f)
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        ' 20℃計算との対比
        If _resultBase1.OutsideInput <> 0 Then
            ' This input ratio may be capped just below when the capacity percentage exceeds 100
            ' and the indoor WB is below 19.
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        'INPUT-P-54参照
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 Then
            Dim riseRateAuthorityInput As Decimal = _resultBase2.InputRatio
            ' When the scaled capacity ratio reached the caller's capacity ratio, the caller's
            ' input ratio is taken directly.
            If scaledCapacityRatio >= calcSubCapaRaito Then
                riseRateAuthorityInput = calcSubInputRaito
            End If

            ' Otherwise the smaller of the two input ratios is kept. For example, 1.1 against a
            ' calcSubInputRaito of 1.05 gives 1.05.
            If riseRateAuthorityInput <= calcSubInputRaito Then
                _resultBase2.InputRatio = riseRateAuthorityInput
            Else
                _resultBase2.InputRatio = calcSubInputRaito
            End If
        End If

        ' COP
        If _resultBase1.OutsideInput * _resultBase2.InputRatio <> 0 Then
            ' The COP uses the capacity ratio from before the cap and the 43℃ derating. Its
            ' denominator rebuilds this pass's input as the 20℃ input times the possibly capped
            ' input ratio.
            _resultBase2.COP _
                = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If


    End Sub
    ' 35℃の計算
#End Region

End Class
