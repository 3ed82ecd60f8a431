' Computes the cooling operating point of the outdoor units at the default outside dry-bulb
' temperature for the 2way pattern, writing every result into _resultBase2. It starts from the
' previous pattern's saturation temperatures, pressures, capacity and input held in the _pre
' fields. It then re-derives the high and low saturation temperatures, pressures and compression
' ratio several times through the Formula_ and Flowchart_ helpers, keeping the ratio of condensing
' to evaporating temperature difference fixed between passes. _resultBase1 supplies the reference
' outdoor input for the input ratio and COP. The method also writes shared fields (_preCompInput,
' _nowCapacityST_DeltaTe1/5, _beforeRevisionCapacityRatio) that its own later steps read, so the
' order of steps matters.
Imports Talvato.CalculationObjects.Formula

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase


#Region "外気温度35℃の計算"

    ''' <summary>
    ''' Runs as one fixed sequence: fan airflow and air mass, a first pass from the previous
    ''' pattern's state, a compressor-input limit check, two 2way-specific re-determinations of high
    ''' and low saturation temperature, a MaxPressure check, and finally capacity ratio, fan speed,
    ''' inputs and COP. Each stage overwrites the same _resultBase2 fields, so the last assignment
    ''' of each field is the value reported.
    ''' </summary>
    Private Sub CalculationOutsideTemperature35_Oce7capa2way()

        ' 空気比容量
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
        ' 外気風量
        _resultBase2.OutsideVolumeWindQuantity = 0

        ' Condensing temperature difference from the first pass, restored later when the 2way
        ' high-side step leaves the saturation temperature unchanged.
        Dim wDeltaTc As Decimal
        ' First-pass high saturation temperature (the previous pattern's value), passed to the
        ' first back-calculation and to the 2way low-side step.
        Dim wHighPressureSaturationTemperature As Decimal
        ' Snapshot of the high saturation temperature after the clamp and inverse step; later
        ' stages compare against it to decide whether DeltaTc must be recomputed.
        Dim wNowHighPressureSaturationTemperature As Decimal
        ' High pressure from the first re-derived saturation temperature; the 2way flowchart steps
        ' and both MaxPressure checks use this fixed value rather than later pressures.
        Dim torihajimeHPMax As Decimal

        ' Total outside airflow is the sum of each unit's airflow at its maximum cooling fan
        ' speed; an empty unit list leaves it at zero.
        For Each resultOutdoorUnit As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults

            ' 風量
            resultOutdoorUnit.VolumeWindQuantity = Formula_VolumeWindQuantity(resultOutdoorUnit.OutdoorUnit.CoolFanRPM,
                                                                              resultOutdoorUnit.OutdoorUnit.CoolFanCount,
                                                                              resultOutdoorUnit.OutdoorUnit.HorsePower,
                                                                              _parent.CalculationMode)

            ' 外気風量
            _resultBase2.OutsideVolumeWindQuantity += resultOutdoorUnit.VolumeWindQuantity
        Next

        ' 外気質量
        If (_resultBase2.AirRatioCapacity <> 0) Then
            ' Air mass is volume divided by specific volume; when AirRatioCapacity is zero the
            ' mass keeps whatever value it already had.
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        End If

        ' 凝縮温度差
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        wDeltaTc = _resultBase2.DeltaTc

        ' 蒸発温度差
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
        ' _nowCapacityST_DeltaTe1 is refreshed only at the default inside wet-bulb, so at other
        ' wet-bulbs the back-calculation below uses the value left by an earlier run at the
        ' default condition.
        If _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
            _nowCapacityST_DeltaTe1 = _resultBase2.DeltaTe
        End If

        ' The ratio DeltaTc/DeltaTe fixed here is reused to rebuild DeltaTe whenever DeltaTc
        ' changes; with DeltaTe zero it keeps its prior value.
        If (_resultBase2.DeltaTe <> 0) Then
            ' 凝縮温度差÷蒸発温度差
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If

        ' 高圧飽和温度
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc

        ' CoolDB + DeltaTc equals _preHighPressureSaturationTemperature, so the first pass starts
        ' from the previous pattern's condensing temperature.
        wHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature

        ' 高圧[MPaG]
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)

        ' 圧縮比
        If (_preLowPressure + 0.1D) <> 0 Then
            ' Adding 0.1 to each gauge pressure (MPaG) gives an approximate absolute pressure, so
            ' the ratio is absolute over absolute; e.g. 2.7 and 0.9 MPaG give 2.8 / 1.0 = 2.8.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        ' 圧縮機COP
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)

        ' 圧縮機入力
        If (_resultBase2.CompCOP <> 0) Then
            ' First-pass compressor input assumes the previous pattern's capacity at the COP of
            ' this compression ratio.
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
        End If

        ' Fan入力
        _resultBase2.FanInput = 0
        ' Fan input here is at each unit's maximum cooling fan speed; the final pass further down
        ' uses the reduced FanRPM instead.
        For Each resultOutdoorUnit As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' 入力[W]
            resultOutdoorUnit.FanInput = Formula_FanInput(resultOutdoorUnit.OutdoorUnit.CoolFanRPM,
                                                          resultOutdoorUnit.OutdoorUnit.CoolFanCount,
                                                          resultOutdoorUnit.OutdoorUnit.HorsePower,
                                                          _parent.CalculationMode)

            ' Fan入力
            _resultBase2.FanInput += resultOutdoorUnit.FanInput
        Next

        ' Overwrites the shared _preCompInput with the previous pattern's outdoor input minus this
        ' fan input, i.e. the input left for the compressor; the limit check and both
        ' back-calculations below read this value.
        _preCompInput = _preOutsideInput - _resultBase2.FanInput

        ' 室外機入力
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        ' 入力比
        If (_resultBase1.OutsideInput <> 0) Then
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        ' 2019/12/25 Lp受渡し時のHPMaxの取扱い　フロー変更
        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
            ' The high pressure is held at or above _preHighPressure_Ratio2point1, and
            ' SaveHighPressure keeps this clamped value for the air-mass check near the end.
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If

        _resultBase2.SaveHighPressure = _resultBase2.HighPressure

        ' 圧縮比
        If (_parent.WholeOutdoorUnits.CoolLowPressure + 0.1D) <> 0 Then
            ' Recomputed with the clamped high pressure against the previous pattern's low
            ' pressure.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If

        '2017/6/16 曖昧箇所調査項目（余裕率対応）
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits < 100 OrElse
                    _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then

            ' 高圧飽和温度[℃]
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)       '2017/6/22 ダミー関数

        End If
        Dim wHighPressureSaturationTemperature0 As Decimal
        wHighPressureSaturationTemperature0 = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc

        ' When the capacity ratio is at least 100 and the inside wet-bulb is the default, this is
        ' still the previous pattern's temperature; otherwise it was derived back from the clamped
        ' high pressure.
        wNowHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature


        '2022/05/10 2way/4way以外ならば5)~7)を行う(4wayはThigh要素を含まないため)
        If _resultBase2.DeltaTc <> 0 And _resultBase2.DeltaTe <> 0 Then

            '6314 ここに CompressionRatioを退避
            Dim wCompressionRatio As Decimal

            ' Saved so the flowchart high-temperature step runs only when the back-calculation
            ' actually changed the ratio.
            wCompressionRatio = _resultBase2.CompressionRatio

            'フローチャート「22.圧縮機入力W"とCapa(i)おける圧縮比の逆算」
            If _resultBase2.CompInput > _preCompInput Then
                ' Only when the first-pass compressor input exceeds the input left after the fans
                ' is the compression ratio back-calculated from that available input and the rated
                ' capacity scaled by _forCalcCapacityRatio.
                _resultBase2.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB,
                                                                             _parent.InsideTemperature.CoolWB,
                                                                             _resultBase2.DeltaTc,
                                                                             _resultBase2.DeltaTe,
                                                                             _nowCapacityST_DeltaTe1,
                                                                             wHighPressureSaturationTemperature,
                                                                             _preLowPressureSaturationTemperature,
                                                                             _preCompInput,
                                                                             _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
            End If

            '= Terget AAP Cool ２．冷却フロー【室外機冷却フロー】計算シート Row 540 '====560
            If wCompressionRatio <> _resultBase2.CompressionRatio Then
                'フローチャート「23.高圧飽和温度[℃]の決定」
                _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(
                                                            _defaultOutsideTemperature.CoolDB,
                                                            _parent.InsideTemperature.CoolWB,
                                                            _resultBase2.DeltaTc,
                                                            _resultBase2.DeltaTe,
                                                            _resultBase2.HighPressureSaturationTemperature,
                                                            _preLowPressureSaturationTemperature,
                                                            _resultBase2.CompressionRatio)
            End If
        End If

        '2019/12/25 Lp受渡し時のHPMaxの取扱い　フロー変更
        If wNowHighPressureSaturationTemperature <> _resultBase2.HighPressureSaturationTemperature Then

            ' 凝縮温度差[℃]
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If

        ' 蒸発温度差[℃]
        If (_resultBase2.DeltaTcDivideDeltaTe <> 0) Then
            ' Keeps DeltaTc/DeltaTe constant: e.g. with a ratio of 0.5, a new DeltaTc of 8 gives
            ' DeltaTe 16 and a low saturation temperature of CoolWB − 16.
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If

        ' 低圧飽和温度[℃]
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

        ' 高圧[MPaG]
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)

        ' Captured before the 2way flowchart steps change the saturation temperature, and used as
        ' their reference and for the MaxPressure comparisons below.
        torihajimeHPMax = _resultBase2.HighPressure

        ' 低圧[MPaG]
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        ' 圧縮比
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' GI1056 '2Wayでは3)~4)を再実行
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(torihajimeHPMax, _resultBase2.HighPressureSaturationTemperature)

        ' If the 2way step leaves the high saturation temperature equal to the snapshot, DeltaTc
        ' falls back to the first-pass value in wDeltaTc instead of being rebuilt from the
        ' temperature.
        If _resultBase2.HighPressureSaturationTemperature <> wNowHighPressureSaturationTemperature Then
            ' 凝縮温度差[℃]
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        Else
            _resultBase2.DeltaTc = wDeltaTc
        End If

        ' A zero ratio leaves DeltaTe as it was.
        If (_resultBase2.DeltaTcDivideDeltaTe <> 0) Then
            ' 蒸発温度差[℃]
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe

        End If
        '２．冷却フロー【室外機冷却フロー】計算シートGG1134
        ' 低圧飽和温度[℃]
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

        ' 高圧[MPaG]
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)

        ' 低圧[MPaG]
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        ' 圧縮比
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)


        ' GJ1134  2wayで4)の処理がループしていることへの対応
        '　フローチャート「25.低圧飽和温度[℃]の決定(2way用）」
        _resultBase2.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(torihajimeHPMax, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, wHighPressureSaturationTemperature)

        ' 低圧[MPaG]
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        ' 圧縮比
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' 蒸発温度差[℃]
        '２．冷却フロー【室外機冷却フロー】計算シートGJ1134
        '2022/04/22 再実行分の式の修正
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature

        '２．冷却フロー【室外機冷却フロー】計算シートGJ1134
        ' 凝縮温度差÷蒸発温度差
        If (_resultBase2.DeltaTe = 0) Then
            ' After the 2way low-side step, DeltaTe is taken directly from the wet-bulb and the
            ' new low saturation temperature, and the ratio is refreshed from it so the steps
            ' below use the updated ratio; a zero DeltaTe sets the ratio to zero.
            _resultBase2.DeltaTcDivideDeltaTe = 0
        Else
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If


        ' At or above MaxPressure the compression ratio is back-calculated again, this time with
        ' _resultBase1.DeltaTe as reference and the current saturation temperatures.
        If torihajimeHPMax >= _parent.MaxPressure Then
            'フローチャート「22.圧縮機入力W”とCap(i)における圧縮比の逆算」
            _resultBase2.CompressionRatio =
                CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB,
                                                   _parent.InsideTemperature.CoolWB,
                                                   _resultBase2.DeltaTc,
                                                   _resultBase2.DeltaTe,
                                                   _resultBase1.DeltaTe,                   ' <= 『前パターン』列から読込み
                                                   _resultBase2.HighPressureSaturationTemperature,
                                                   _resultBase2.LowPressureSaturationTemperature,
                                                   _preCompInput,            ' <= 『前パターン』列から読込み
                                                   _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
        End If

        ' Strictly above MaxPressure the high saturation temperature is also re-determined from
        ' that ratio; at exact equality only the ratio changes.
        If torihajimeHPMax > _parent.MaxPressure Then
            '[t]High-Press_Saturation##
            'フローチャート「27. 高圧飽和温度 Tc(o)の決定」
            Dim wTHigh1167 As Decimal

            wTHigh1167 = _resultBase2.HighPressureSaturationTemperature
            _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB,
                                                                                                         _parent.InsideTemperature.CoolWB,
                                                                                                         _resultBase2.DeltaTc,
                                                                                                         _resultBase2.DeltaTe,
                                                                                                         _resultBase2.HighPressureSaturationTemperature,
                                                                                                         _resultBase2.LowPressureSaturationTemperature,
                                                                                                         _resultBase2.CompressionRatio)
            ' DeltaTc follows only if the flowchart actually changed the temperature.
            If wTHigh1167 <> _resultBase2.HighPressureSaturationTemperature Then
                'フローチャート「23. 高圧飽和温度 Tc(o)の決定」
                '２．冷却フロー【室外機冷却フロー】計算シートGK1134
                '　　凝縮温度差[℃]
                _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            End If
        End If
        ' OCLo5 '凝縮温度差÷蒸発温度差１≦
        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            ' DeltaTc は GK1134で計算済み
            ' 蒸発温度差[℃]
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe

        Else
            ' A zero ratio zeroes DeltaTe; at the default wet-bulb this also zeroes
            ' _nowCapacityST_DeltaTe5, so the capacity ratio below is not assigned and keeps its
            ' earlier value.
            _resultBase2.DeltaTe = 0
        End If


        If _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
            ' At the default wet-bulb DeltaTe5 equals DeltaTe, so the capacity ratio below reduces
            ' to _forCalcCapacityRatio.
            _nowCapacityST_DeltaTe5 = _resultBase2.DeltaTe
        End If


        ' 能力比
        If (_forCalcCapacityRatio <= 1) AndAlso (_nowCapacityST_DeltaTe5 * _forCalcCapacityRatio) <> 0 Then
            ' Capacity scales with the evaporating temperature difference relative to the
            ' default-condition value: e.g. DeltaTe 12, _nowCapacityST_DeltaTe5 15 and factor 0.8
            ' give 12 / 15 × 0.8 = 0.64. Skipped when the factor exceeds 1 or the product is zero,
            ' leaving the previous value.
            _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _nowCapacityST_DeltaTe5) * _forCalcCapacityRatio
        End If

        ' The unrevised ratio is kept for the COP numerator at the end.
        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio

        ' 余裕率対応後の能力比
        Dim revisedCapacityRatio As Decimal = _beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100D

        ' 温度差[℃]
        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        ' 外気質量
        Dim wOutsideMassQuantity As Decimal = _resultBase2.OutsideMassQuantity
        ' SaveHighPressure was clamped to at least _preHighPressure_Ratio2point1, so this branch
        ' is entered only when the two are equal.
        If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaTc / _resultBase2.DeltaTc)
        End If
        ' 外気風量
        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity


        ' Each unit's airflow is scaled by the new-to-saved air mass ratio, so with the mass
        ' unchanged it equals the maximum-speed airflow; the fan speed derived from it is capped
        ' at the unit's maximum cooling fan speed.
        For Each resultOutdoorUnit As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults

            ' GE1053
            ' 様式697     風量[m3/min]
            resultOutdoorUnit.WindQuantity = resultOutdoorUnit.VolumeWindQuantity * _resultBase2.OutsideMassQuantity / wOutsideMassQuantity

            ' 様式697     ファン回転数[rpm]
            resultOutdoorUnit.FanRPM = Formula_FanRPM(resultOutdoorUnit.WindQuantity,
                                                      resultOutdoorUnit.OutdoorUnit.CoolFanCount,
                                                      resultOutdoorUnit.OutdoorUnit.HorsePower,
                                                      _parent.CalculationMode)

            ' 最大ファン回転数を超えている?
            If resultOutdoorUnit.FanRPM > resultOutdoorUnit.OutdoorUnit.CoolFanRPM Then
                '最大ファン回転数とする。
                resultOutdoorUnit.FanRPM = resultOutdoorUnit.OutdoorUnit.CoolFanRPM
            End If

        Next

        ' 圧縮機COP
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)

        ' 圧縮機入力
        If (_resultBase2.CompCOP <> 0) Then
            ' Final compressor input is the rated capacity times the unrevised capacity ratio, at
            ' the COP of the last compression ratio.
            _resultBase2.CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio) / _resultBase2.CompCOP
        End If

        ' ファン入力
        _resultBase2.FanInput = 0
        ' Fan input now uses the capped FanRPM rather than the maximum speed used in the first
        ' pass.
        For Each resultOutdoorUnit As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' 入力[W]
            resultOutdoorUnit.FanInput = Formula_FanInput(resultOutdoorUnit.FanRPM,
                                                          resultOutdoorUnit.OutdoorUnit.CoolFanCount,
                                                          resultOutdoorUnit.OutdoorUnit.HorsePower,
                                                          _parent.CalculationMode)

            ' Fan入力
            _resultBase2.FanInput += resultOutdoorUnit.FanInput
        Next


        ' 室外機入力
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        ' 入力比
        If (_resultBase1.OutsideInput <> 0) Then
            ' Ratio to the _resultBase1 outdoor input; when that input is zero the ratio keeps its
            ' earlier value.
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        'COP
        If (_resultBase1.OutsideInput * _resultBase2.InputRatio) <> 0 Then
            ' Because InputRatio was just derived from the same _resultBase1 input, the
            ' denominator equals _resultBase2.OutsideInput, so COP is rated capacity × unrevised
            ' capacity ratio over this pattern's outdoor input; e.g. 28000 × 0.64 / 7000 = 2.56.
            _resultBase2.COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If

    End Sub

#End Region

End Class
