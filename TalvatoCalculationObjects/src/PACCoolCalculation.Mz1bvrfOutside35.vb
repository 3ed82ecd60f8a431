' Fills _resultBase2 with a cooling result for the Mz1bvrf case by chaining inherited air-flow,
' pressure, compression-ratio, capacity and input formulas, and updates each outdoor unit's result
' along the way. It reads _resultBase1, the _pre* fields and the parent's temperatures and unit
' totals, so these must be set before it runs. Saturation temperatures, ⊿Tc and ⊿Te are refined
' over several passes: a first estimate, a floor on high pressure, flowchart corrections for
' compressor input and the four-way effect, and a recheck against the parent's MaxPressure. The
' final ⊿Te gives the capacity ratio, which is then limited by the unit-count ratios passed in and
' derated above 40 °C outside. Fan speeds, compressor and fan inputs, the input ratio and COP are
' then recomputed.
Partial Public Class PACCoolCalculation
  Inherits PACCalculationBase

#Region " Mz1bvrf の計算関連処理 "

  ''' <summary>
  '''  Mz1bvrf の外気温度３５℃条件の計算をおこないます。
  ''' </summary>
  ''' <param name="calcSubCapaRaito">室外機台数で計算にて、算出した容量比</param>
  ''' <param name="calcSubInputRaito">室外機台数で計算にて、算出した消費電力比</param>
  ''' <remarks>
  ''' [計算部品]の外気温度３５℃条件計算より
  ''' </remarks>
  Private Sub CalculationOutsideTemperature35_Mz1bvrf(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)
    Dim deltaTc As Decimal
    Dim highPressureSaturationTemperature As Decimal
    Dim checkHighPressureSaturationTemperature As Decimal
    Dim highPressureSaturationTemperature4way As Decimal

    ' “空気比熱容量”
    _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.CoolDB)

    ' “外気体積風量”
    _resultBase2.OutsideVolumeWindQuantity = 0D
    ' Each unit keeps its own VolumeWindQuantity because the fan-speed loop further down rescales
    ' it unit by unit. Only the sum goes into the outside total.
    For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
      ' “体積風量”
      result.VolumeWindQuantity = _
          Formula_VolumeWindQuantity(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _
                                     Me._parent.CalculationMode)
      _resultBase2.OutsideVolumeWindQuantity += result.VolumeWindQuantity
    Next

    ' When AirRatioCapacity is zero, OutsideMassQuantity keeps whatever value it already had.
    If _resultBase2.AirRatioCapacity <> 0D Then
      ' “外気質量風量”
      _resultBase2.OutsideMassQuantity = _
           _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
    End If

    ' “高圧飽相当温度”
    ' “⊿Tc”
    _resultBase2.DeltaTc = _
        Me._preHighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
    ' Holds the first ⊿Tc. If none of the later flowcharts change the saturation temperature, this
    ' value is put back.
    deltaTc = _resultBase2.DeltaTc

    ' “⊿Te”
    _resultBase2.DeltaTe = _
        Me._parent.InsideTemperature.CoolWB - Me._preLowPressureSaturationTemperature
    ' When ⊿Te is zero, DeltaTcDivideDeltaTe is not updated. Every later step that rescales ⊿Te
    ' from this ratio is then skipped while the ratio is zero.
    If _resultBase2.DeltaTe <> 0D Then
      ' “⊿Tc/Te”
      _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
    End If
    ' “① 基準条件以外”
    ' “高圧飽相当温度(P1)”
    _resultBase2.HighPressureSaturationTemperature = _
         Me._defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc
    ' Because ⊿Tc was just taken as the pre temperature minus CoolDB, this sum equals
    ' _preHighPressureSaturationTemperature; for example 50 − 35 = 15, then 35 + 15 = 50. The
    ' local keeps that first estimate for the flowchart calls below.
    highPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature

    ' “高圧”
    _resultBase2.HighPressure = _
        Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)

    ' “圧縮率”
    If Me._preLowPressure + 0.1D <> 0D Then
      ' 0.1 is added to both pressures before dividing. The guard only skips the division when the
      ' low pressure is exactly −0.1, and then the earlier CompressionRatio is left in place.
      _resultBase2.CompressionRatio = _
           (_resultBase2.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
    End If

    ' “圧縮機COP”
    _resultBase2.CompCOP = _
        Formula_CompCOP(_resultBase2.CompressionRatio, _
                        Me._parent.CalculationMode)

    ' “圧縮機入力”
    If _resultBase2.CompCOP <> 0D Then
      ' This first compressor input uses _preCapacity. It is only used to decide whether the
      ' compression ratio must be recomputed.
      _resultBase2.CompInput = Me._preCapacity / _resultBase2.CompCOP
    End If

    ' “ファン入力”
    _resultBase2.FanInput = 0D
    For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
      ' “ファン入力”
      result.FanInput = _
          Formula_FanInput(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _
                           Me._parent.CalculationMode)
      _resultBase2.FanInput += result.FanInput
    Next

    ' “外気側入力”
    _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

    ' “入力比”
    ' 基準条件(基準1の計算結果)を代入します。
    If _resultBase1.OutsideInput <> 0D Then
      ' The input ratio is relative to the base result. Later, after the capacity ratio is known,
      ' it is overwritten.
      _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
    End If

    ' “② 基準条件の時”
    ' “高圧飽相当温度(P1)”
    If _resultBase2.HighPressure < Me._preHighPressure_Ratio2point1 Then
      ' Puts a floor under the high pressure: it is never lower than
      ' _preHighPressure_Ratio2point1.
      _resultBase2.HighPressure = Me._preHighPressure_Ratio2point1
    End If
    ' Keeps the high pressure after the floor. The air-flow step near the end compares it against
    ' the same floor.
    _resultBase2.SaveHighPressure = _resultBase2.HighPressure

    ' “圧縮率”
    If Me._parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> 0D Then
      _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
    End If

    ' “③ 全てにおいて ”
    ' “高圧飽相当温度(P1)”
    _resultBase2.HighPressureSaturationTemperature = _
        Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
    ' Baseline used to tell whether the flowcharts below changed the saturation temperature.
    checkHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature

    ' “ Flowchart【高圧飽相当温度】 ”
    If _resultBase2.DeltaTc <> 0D And _resultBase2.DeltaTe <> 0D Then
      ' 高圧飽和温度を再計算する必要が、あるなしのチェックで使用します。
      Dim compressionRatioBackup As Decimal

      ' The saturation temperature is recomputed only when the ratio actually changes. That
      ' happens only when the compressor input exceeds _preCompInput.
      compressionRatioBackup = _resultBase2.CompressionRatio
      ' 入力値が大きい場合は、再計算します。
      If _resultBase2.CompInput > Me._preCompInput Then
        _resultBase2.CompressionRatio = _
           Calculation_CompressionRatioUnder130Percent(Me._defaultOutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _
                                                       _resultBase2.DeltaTe, _resultBase1.DeltaTe, highPressureSaturationTemperature, Me._preLowPressureSaturationTemperature, Me._preCompInput, _
                                                       Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio)
      End If
      If compressionRatioBackup <> _resultBase2.CompressionRatio Then
        ' 圧縮比が異なっていれば、高圧飽和温度を再計算します。
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(Me._defaultOutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB, _
                                                                                                     _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, Me._preLowPressureSaturationTemperature, _resultBase2.CompressionRatio)
      End If
    End If

    ' ⊿Tc is derived again only if a flowchart moved the temperature; otherwise the earlier ⊿Tc
    ' stands.
    If _resultBase2.HighPressureSaturationTemperature <> checkHighPressureSaturationTemperature Then
      ' “⊿Tc(P1)”
      _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
    End If

    ' “⊿Te(P1)”
    If _resultBase2.DeltaTcDivideDeltaTe <> 0D Then
      _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
    End If
    ' ⊿Te is scaled to keep the ⊿Tc/⊿Te ratio found earlier. For example, with a ratio of 1.5 and
    ' a new ⊿Tc of 18, ⊿Te is 12; at an indoor WB of 19 the low saturation temperature is 7.
    _resultBase2.LowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

    ' “高圧(P3)”
    If Me._parent.InsideTemperature.CoolWB <> Me._defaultInsideTemperature.CoolWB Then
      ' At the default indoor WB, the floored high pressure is kept instead of being derived from
      ' the temperature.
      _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
    End If
    ' Captures the high pressure at this stage. Both four-way flowcharts and both MaxPressure
    ' checks use this value, not any pressure recomputed later.
    Dim highPressure As Decimal = _resultBase2.HighPressure
    ' “低圧(P2)”
    _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

    ' “圧縮比”
    _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

    ' “4wayの影響による、高圧飽相当温度(Tc)”
    _resultBase2.HighPressureSaturationTemperature = _
        Flowchart_HighPressureSaturationTemperature_F2WAY(highPressure, _resultBase2.HighPressureSaturationTemperature)

    If _resultBase2.HighPressureSaturationTemperature <> checkHighPressureSaturationTemperature Then
      ' “⊿Tc”
      _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
    Else
      ' No change in temperature, so the first ⊿Tc is restored.
      _resultBase2.DeltaTc = deltaTc
    End If
    ' “⊿Te”
    If _resultBase2.DeltaTcDivideDeltaTe <> 0D Then
      _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
    End If

    ' “低圧飽和温度(Te)↓”
    _resultBase2.LowPressureSaturationTemperature = _
        Me._parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

    ' “高圧(Pc)”
    If Me._parent.InsideTemperature.CoolWB <> Me._defaultInsideTemperature.CoolWB Then
      _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
    End If

    ' “低圧(Pe)”
    _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

    ' “圧縮比”
    _resultBase2.CompressionRatio = _
         (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

    ' “4wayの影響による、低圧飽和温度(Te)”
    _resultBase2.LowPressureSaturationTemperature = _
        Flowchart_LowPressureSaturationTemperature_F2WAY(highPressure, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _
                                                         highPressureSaturationTemperature)
    ' “低圧”
    _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
    ' “圧縮比”
    _resultBase2.CompressionRatio = Decimal.Divide((_resultBase2.HighPressure + 0.1D), (_resultBase2.LowPressure + 0.1D))

    ' “⊿Te”
    _resultBase2.DeltaTe = _
        Me._parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature
    ' “⊿Tc / Te”
    _resultBase2.DeltaTcDivideDeltaTe = If(_resultBase2.DeltaTe = 0D, 0D, _resultBase2.DeltaTc / _resultBase2.DeltaTe)

    ' CB95部品の前に移動しました。
    ' “容量比”
    ' W0132暫定対応
    ' If W0043に伴い↓↓↓
    ' 「テーブル.S2」シートの「HP飽和温度(48度以上)時最大圧力選択」以上の場合のみ実行
    If highPressure >= Me._parent.MaxPressure Then
      ' “圧縮比が１３０％のときの値は？”
      _resultBase2.CompressionRatio = _
          Calculation_CompressionRatioUnder130Percent(Me._defaultOutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _
                                                      _resultBase2.DeltaTe, _resultBase1.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, Me._preCompInput, _
                                                      Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio)
    End If

    If highPressure > Me._parent.MaxPressure Then
      ' The temperature is stored before the flowchart so a change can be detected. At exact
      ' equality with MaxPressure, the compression ratio above is recomputed but this block is
      ' skipped.
      highPressureSaturationTemperature4way = _resultBase2.HighPressureSaturationTemperature

      _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(Me._defaultOutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _
                                                      _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _resultBase2.CompressionRatio)

      If _resultBase2.HighPressureSaturationTemperature <> highPressureSaturationTemperature4way Then
        _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
      End If
    End If
    ' A zero ratio forces ⊿Te to zero, which then makes the capacity ratio below zero.
    If _resultBase2.DeltaTcDivideDeltaTe <> 0D Then
      _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
    Else
      _resultBase2.DeltaTe = 0D
    End If

    ' W0027問題点対応 冷房容量比計算(室内温度条件補正)追加↓↓↓
    ' “容量比”
    ' 処理内容：以下の「if・else if・～・else if・else」文にて、容量比を計算する。
    '　　　　　具体的な計算について ⇒「テーブル.S2」シートにて記載しています、確認お願いたします。
    If Me._forCalcCapacityRatio <= 1D Then
      ' if文の意味⇒「forCalcCapacityRatio」が1以下の値の時は、以下の通り。
      If _resultBase1.DeltaTe * Me._forCalcCapacityRatio <> 0D Then
        ' “Ｍ＿CUBE計算値 * 室内温度条件補正値 / 基準1用 ⊿Te”
        _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe * Me._forCalcCapacityRatio
      End If
    Else
      ' Only for a factor above 1: the factor is applied when indoor WB is at or above the
      ' default, and the plain ⊿Te ratio is used when it is below.
      If Me._parent.InsideTemperature.CoolWB >= Me._defaultInsideTemperature.CoolWB Then
        ' elseif文の意味⇒室内WBが基準値以上の時は、以下の通り。
        ' “Ｍ＿CUBE計算値 * 室内温度条件補正値 / 基準1用 ⊿Te”
        _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe * Me._forCalcCapacityRatio
      Else
        ' else文の意味⇒「forCalcCapacityRatio」が1よりも大きい値の時は、以下の通り。
        _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe
      End If
    End If

    ' Stores the ratio before the indoor/outdoor and outside-temperature corrections. The COP at
    ' the end uses this value, not the corrected one.
    Me._beforeRevisionCapacityRatio = _resultBase2.CapacityRatio

    ' “暫定容量比（補正後）”
    ' 新コード（追加）↓↓↓
    Dim tmpCapaRatio2 As Decimal = Me._beforeRevisionCapacityRatio * Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100
    ' Inside this block the capacity ratio becomes the smaller of the two ratios. For example, 0.9
    ' × 120 / 100 = 1.08 against a unit-count ratio of 1.0 gives 1.0. Outside it, the ratio from
    ' the ⊿Te step stands.
    If (Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso Me._parent.InsideTemperature.CoolWB < Me._defaultInsideTemperature.CoolWB AndAlso calcSubCapaRaito > 0) Then
      ' Ｍ：単独台数による容量比と、室外機台数にて計算した容量比を比較します。
      If (tmpCapaRatio2 >= calcSubCapaRaito) Then
        ' 容量比は、室外機台数にて計算した容量比をセットします。
        _resultBase2.CapacityRatio = calcSubCapaRaito
      Else
        ' 容量比は、単独台数にて計算した容量比をセットします。
        _resultBase2.CapacityRatio = tmpCapaRatio2
      End If
    End If

    ' ↑↑↑新コード（追加）
    If Me._parent.OutsideTemperature.CoolDB > 46 Then
      ' Above 46 °C the derate is 0.93 × (1 − (DB − 46) / 6 × 0.34). At 49 °C that is 0.93 × 0.83
      ' ≈ 0.772.
      Dim tmpCapacityRatio As Decimal = _resultBase2.CapacityRatio * 0.93 * (1.0 - ((Me._parent.OutsideTemperature.CoolDB - 46D) / 6D) * 0.34)
      _resultBase2.CapacityRatio = tmpCapacityRatio
    ElseIf Me._parent.OutsideTemperature.CoolDB > 40D Then
      ' Between 40 °C and 46 °C the derate is 1 − (DB − 40) / 6 × 0.19. At 43 °C the factor is
      ' 0.905, and at exactly 46 °C it is 0.81.
      Dim tmpCapacityRatio As Decimal = _resultBase2.CapacityRatio * (1.0 - ((Me._parent.OutsideTemperature.CoolDB - 40D) / 6) * 0.19)
      _resultBase2.CapacityRatio = tmpCapacityRatio
    End If


    ' “⊿T”
    _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB

    ' The mass flow before any rescale. It serves as the denominator that scales each unit's
    ' volume flow in the loop below.
    Dim outsideMassQuantity As Decimal = _resultBase2.OutsideMassQuantity

    If _resultBase2.SaveHighPressure <= Me._preHighPressure_Ratio2point1 Then
      ' “外気質量風量”
      _resultBase2.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaTc / _resultBase2.DeltaTc)
    End If

    ' “外気体積風量”
    _resultBase2.OutsideVolumeWindQuantity = _
         _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity

    ' Each unit's air flow is scaled by the same ratio of new to old mass flow, then turned back
    ' into a fan speed. When the mass flow is unchanged, WindQuantity equals VolumeWindQuantity.
    For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
      ' “風量”
      result.WindQuantity = _
           result.VolumeWindQuantity * _resultBase2.OutsideMassQuantity / outsideMassQuantity
      ' “ファン回転数”
      result.FanRPM = _
          Formula_FanRPM(result.WindQuantity, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _
                         Me._parent.CalculationMode)
    Next

    ' “圧縮機COP”
    _resultBase2.CompCOP = _
        Formula_CompCOP(_resultBase2.CompressionRatio, _
                        Me._parent.CalculationMode)

    ' “圧縮機入力”
    If _resultBase2.CompCOP <> 0D Then
      ' Unlike the first pass, the compressor input now uses the rated capacity times the
      ' corrected capacity ratio.
      _resultBase2.CompInput = Me._parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio / _resultBase2.CompCOP
    End If

    ' “ファン入力”
    _resultBase2.FanInput = 0D
    ' The fan inputs are recomputed from the rescaled FanRPM rather than from the rated
    ' CoolFanRPM.
    For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
      ' “ファン入力”
      result.FanInput = _
          Formula_FanInput(result.FanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _
                           Me._parent.CalculationMode)
      _resultBase2.FanInput += result.FanInput
    Next

    ' “外気側入力”
    _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

    ' “入力比”
    If _resultBase1.OutsideInput <> 0D Then
      ' The input ratio is again taken relative to the base result, now with the corrected inputs.
      _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
    End If

    ' W0027問題点対応 冷房消費電力計算(室内温度条件補正)追加↓↓↓
    If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso Me._parent.InsideTemperature.CoolWB < 19 Then
      ' This condition uses a fixed indoor WB of 19, while the capacity correction compares
      ' against the default indoor WB.
      Dim tmpInputRatio As Decimal = _resultBase2.InputRatio

      ' If the capacity step chose the unit-count ratio, the input ratio follows it and becomes
      ' the unit-count input ratio.
      If (tmpCapaRatio2 >= calcSubCapaRaito) Then
        tmpInputRatio = calcSubInputRaito
      End If

      ' The result is the smaller of the current input ratio and calcSubInputRaito.
      If tmpInputRatio <= calcSubInputRaito Then
        _resultBase2.InputRatio = tmpInputRatio
      Else
        _resultBase2.InputRatio = calcSubInputRaito
      End If
    End If

    ' “COP”
    If _resultBase1.OutsideInput * _resultBase2.InputRatio <> 0D Then
      ' The denominator rebuilds the total input from the base input times the corrected input
      ' ratio. The numerator uses the capacity ratio saved before corrections. When the
      ' denominator is zero, COP is left unchanged.
      _resultBase2.COP = Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._beforeRevisionCapacityRatio _
                          / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
    End If
  End Sub

#End Region

End Class
