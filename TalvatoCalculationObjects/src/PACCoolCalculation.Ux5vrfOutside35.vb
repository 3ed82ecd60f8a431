' Computes the cooling result at the default 35 °C outdoor dry-bulb point into _resultBase2, using
' saturation temperatures, pressures, capacity and compressor input held in the _pre* fields and
' the already-filled _resultBase1 (its DeltaTe and OutsideInput are divisors). A first pass runs
' steps (1) to (11): airflow, temperature differences, pressures, compression ratio, COP and
' inputs. It then floors the high pressure, runs the flowchart corrections on the saturation
' temperatures, and rebuilds pressures and compression ratio from them. From there it derives the
' capacity ratio, rescales per-unit airflow and fan RPM, recomputes the inputs and ends with COP.
' The two parameters cap the capacity and input ratios when the indoor-to-outdoor capacity ratio
' exceeds 100 and indoor wet bulb is low.
Imports Talvato.Common

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "Field"

#End Region


#Region "メソッド"

#Region "計算"

#Region "室外温度計算35"
    ''' <summary>
    ''' 室外温度計算35
    ''' </summary>
    ''' <param name="calcSubCapaRaito">30Capa比</param>
    ''' <param name="calcSubInputRaito">30Input比</param>
    ''' <remarks></remarks>
    Private Sub CalculationOutsideTemperature35_Ux5vrf(ByVal calcSubCapaRaito As Decimal,
                                                       ByVal calcSubInputRaito As Decimal)
        '----------------------------------------------------------------------
        '室外35℃
        '-------------------------------------------------------------------------------
        Dim temp0110 As Decimal 'DeltaTc(35)
        ' Holds the step (4) high-pressure saturation temperature so that later corrections can
        ' compare against it after the field has been overwritten.
        Dim temp0113 As Decimal 'HighPressureSaturationTemperature

        '--------------------------------------------------
        '※計算2 室外機モデル選定+能力算出

        '(1)室外35℃ 空気比容積力計算
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB) '初期値 in VB()

        '(2)室外35℃ 室外側風量計算
        _resultBase2.OutsideVolumeWindQuantity = 0

        '各室外機の風量(m3/min)を使って、全体の室外側風量を求める
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            '体積風量
            outdoorUnitResult.VolumeWindQuantity _
                = Formula_VolumeWindQuantity(outdoorUnitResult.OutdoorUnit.CoolFanRPM,
                                                 outdoorUnitResult.OutdoorUnit.CoolFanCount,
                                                 outdoorUnitResult.OutdoorUnit.HorsePower,
                                                 _parent.CalculationMode)
            ' Total outside airflow is the sum over every outdoor unit. With no units it stays 0,
            ' and the mass below then becomes 0.
            _resultBase2.OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity

        Next
        '空気質量
        If _resultBase2.AirRatioCapacity <> 0 Then
            ' Mass flow is volume divided by specific volume, e.g. 200 / 0.8 = 250. When the
            ' specific volume is 0, the previous OutsideMassQuantity is kept.
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _
                                                _resultBase2.AirRatioCapacity 'AirRatioCapacity
        End If

        '(3)室外35℃ 各利用温度幅計算  
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB 'VB(1)
        ' Snapshot of the first-pass DeltaTc, restored later if the flowchart corrections leave
        ' the saturation temperature unchanged.
        temp0110 = _resultBase2.DeltaTc

        ' The evaporating-side difference is indoor wet bulb minus the pre-computed low saturation
        ' temperature, e.g. 19 - 9 = 10.
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature 'VB(1)
        If _resultBase2.DeltaTe <> 0 Then
            ' The ratio, e.g. 15 / 10 = 1.5, is kept fixed through the corrections below and used
            ' to derive DeltaTe from each new DeltaTc.
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If

        '(4)室外35℃ 各温度計算
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc 'VB(1)
        ' Since DeltaTc was taken from the pre high saturation temperature minus the same CoolDB,
        ' this value equals _preHighPressureSaturationTemperature.
        temp0113 = _resultBase2.HighPressureSaturationTemperature

        '(5)室外35℃ 各圧力計算
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)


        '(6)室外35℃ 圧縮比計算 
        If _preLowPressure + 0.1D <> 0 Then
            ' Example: high 3.0 and low 0.9 give (3.1) / (1.0) = 3.1. When _preLowPressure is
            ' -0.1, the ratio is not set here.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / _
                                            (_preLowPressure + 0.1D) '初期VB(2)
        End If

        '(7)室外35℃ 圧縮機COP計算
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode) 'VB(1)

        '(8)室外35℃ 圧縮機入力計算
        If _resultBase2.CompCOP <> 0 Then
            ' Compressor input is the pre-computed capacity over COP, so capacity is unchanged in
            ' this first pass and only efficiency moves it.
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP 'VB(1)
        End If

        '(9)室外35℃ ファン入力計算
        _resultBase2.FanInput = 0
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' This first pass uses each unit's catalogue cool fan RPM. The recalculation further
            ' down uses the fan RPM derived from the rescaled airflow instead.
            outdoorUnitResult.FanInput _
                = Formula_FanInput(outdoorUnitResult.OutdoorUnit.CoolFanRPM,
                                   outdoorUnitResult.OutdoorUnit.CoolFanCount,
                                   outdoorUnitResult.OutdoorUnit.HorsePower,
                                   _parent.CalculationMode)
            _resultBase2.FanInput += outdoorUnitResult.FanInput
        Next
        '(10)室外35℃ 室外側入力計算
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        '(11)室外35℃ 入力比計算
        If _resultBase1.OutsideInput <> 0 Then
            ' The input ratio is relative to the base result's outside input and is left unchanged
            ' when that is 0.
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If
        ' Floors the high pressure at _preHighPressure_Ratio2point1. SaveHighPressure keeps the
        ' floored value for the test before the airflow rescale.
        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        _resultBase2.SaveHighPressure = _resultBase2.HighPressure
        If _parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> 0 Then
            ' Compression ratio recomputed with the possibly floored high pressure over the same
            ' pre low pressure.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / _
                                            (_preLowPressure + 0.1D) 'VB(2)
        End If
        '(1)～(11)の再計算
        If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            ' Only for a non-default indoor wet bulb is the saturation temperature re-derived from
            ' the floored pressure. Otherwise the step (4) value stands.
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure) 'VB(1)
        End If
        Dim DeltaTc = _parent.OutsideTemperature.CoolDB + _resultBase2.DeltaTc
        ' Preop marks the saturation temperature before corrections, so later steps can tell
        ' whether any correction moved it.
        Dim Preop As Decimal = _resultBase2.HighPressureSaturationTemperature

        If _resultBase2.DeltaTc <> 0 And _resultBase2.DeltaTe <> 0 Then
            ' Kept to detect whether the under-130% correction actually changed the compression
            ' ratio.
            Dim beforeCallRevisionCompPointUnder130Percent As Decimal = _resultBase2.CompressionRatio
            ' The correction runs only when the first-pass compressor input exceeds _preCompInput.
            ' It is passed the step (4) saturation temperature (temp0113), not the re-derived one.
            If _resultBase2.CompInput > _preCompInput Then
                _resultBase2.CompressionRatio _
                    = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _
                                                                  _parent.InsideTemperature.CoolWB, _
                                                                  _resultBase2.DeltaTc, _
                                                                  _resultBase2.DeltaTe, _
                                                                  _resultBase1.DeltaTe, _
                                                                  temp0113, _
                                                                  _preLowPressureSaturationTemperature, _
                                                                  _preCompInput, _
                                                                  (_parent.WholeOutdoorUnits.CoolRatedCapacity _
                                                                    * _forCalcCapacityRatio))
            End If
            If beforeCallRevisionCompPointUnder130Percent <> _resultBase2.CompressionRatio Then
                ' The high saturation temperature is re-solved from the corrected compression
                ' ratio only when that ratio changed.
                _resultBase2.HighPressureSaturationTemperature _
                    = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _
                                                                  _parent.InsideTemperature.CoolWB, _
                                                                  _resultBase2.DeltaTc, _
                                                                  _resultBase2.DeltaTe, _
                                                                  _resultBase2.HighPressureSaturationTemperature, _
                                                                  Me._preLowPressureSaturationTemperature, _
                                                                  _resultBase2.CompressionRatio)
            End If
        End If
        If _resultBase2.HighPressureSaturationTemperature <> Preop Then
            ' DeltaTc follows a moved saturation temperature. Otherwise it keeps its step (3)
            ' value.
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If
        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then   '(3)に行く
            ' Keeps the step (3) ratio fixed, e.g. DeltaTc 16 with ratio 1.5 gives DeltaTe 10.667.
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        ' The low saturation temperature is rebuilt from indoor wet bulb minus the new DeltaTe,
        ' e.g. 19 - 10.667 = 8.333.
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe 'VB(1)
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature) 'VB(1)
        ' pre holds the high pressure before the F2WAY correction. It is the value passed to both
        ' F2WAY flowcharts and tested against MaxPressure below.
        Dim pre As Decimal = _resultBase2.HighPressure
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature) 'VB(1)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / _
                                        (_resultBase2.LowPressure + 0.1D)  'VB(1)
        ' The F2WAY flowchart may replace the saturation temperature using the uncorrected
        ' pressure pre.
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(pre, _resultBase2.HighPressureSaturationTemperature) 'VB
        If _resultBase2.HighPressureSaturationTemperature <> Preop Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            ' When the net effect of all corrections leaves the saturation temperature at Preop,
            ' DeltaTc returns to the first-pass value, discarding the change made above.
            _resultBase2.DeltaTc = temp0110
        End If
        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe 'VB(1)
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature) 'VB(1)
        ' Pressures and compression ratio are rebuilt from the F2WAY-adjusted temperatures before
        ' the low side is corrected.
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature) 'VB(1)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / _
                                        (_resultBase2.LowPressure + 0.1D) 'VB(1)
        ' Low-side correction uses pre and the step (4) saturation temperature as references.
        _resultBase2.LowPressureSaturationTemperature _
            = Flowchart_LowPressureSaturationTemperature_F2WAY(pre, _
                                                               _resultBase2.HighPressureSaturationTemperature, _
                                                               _resultBase2.LowPressureSaturationTemperature, _
                                                               temp0113)
        ' Only the low side changed, so the high pressure from the previous rebuild is reused in
        ' the ratio.
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature) 'VB(1)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / _
                                        (_resultBase2.LowPressure + 0.1D) 'VB(1)
        ' DeltaTe and its ratio now come from the corrected low side rather than from the fixed
        ' step (3) ratio. A zero DeltaTe yields ratio 0.
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature '初期VB(1)
        _resultBase2.DeltaTcDivideDeltaTe = If(_resultBase2.DeltaTe = 0, 0, _resultBase2.DeltaTc / _
                                               _resultBase2.DeltaTe)
        ' At or above MaxPressure the compression ratio is corrected again, this time with the
        ' current saturation temperatures.
        If pre >= _parent.MaxPressure Then
            _resultBase2.CompressionRatio _
                = Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _
                                                              _parent.InsideTemperature.CoolWB, _
                                                              _resultBase2.DeltaTc, _
                                                              _resultBase2.DeltaTe, _
                                                              _resultBase1.DeltaTe, _
                                                              _resultBase2.HighPressureSaturationTemperature, _
                                                              _resultBase2.LowPressureSaturationTemperature, _
                                                              _preCompInput, _
                                                              (_parent.WholeOutdoorUnits.CoolRatedCapacity _
                                                                * _forCalcCapacityRatio))
        End If
        ' Only strictly above MaxPressure is the high saturation temperature re-solved. At exactly
        ' MaxPressure, only the ratio changes.
        If pre > _parent.MaxPressure Then
            Dim tt As Decimal = _resultBase2.HighPressureSaturationTemperature
            _resultBase2.HighPressureSaturationTemperature _
                = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _
                                                              _parent.InsideTemperature.CoolWB, _
                                                              _resultBase2.DeltaTc, _
                                                              _resultBase2.DeltaTe, _
                                                              _resultBase2.HighPressureSaturationTemperature, _
                                                              _resultBase2.LowPressureSaturationTemperature, _
                                                              _resultBase2.CompressionRatio)
            If _resultBase2.HighPressureSaturationTemperature <> tt _
            Then _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _
                                        _defaultOutsideTemperature.CoolDB
        End If
        ' A zero ratio forces DeltaTe to 0, which makes the capacity ratio below 0.
        If _resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        Else
            _resultBase2.DeltaTe = 0
        End If
        '(12)室外35℃ 能力比計算
        If _forCalcCapacityRatio <= 1.0D Then
            ' When _forCalcCapacityRatio is at most 1, the ratio is guarded against a zero base
            ' DeltaTe and otherwise keeps its earlier value. Example: 9 / 10 × 0.95 = 0.855.
            If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
                _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe) _
                                           * _forCalcCapacityRatio
            End If
        ElseIf _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
            ' Above 1 with indoor wet bulb at or above default, the factor is still applied.
            _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe) _
                                       * _forCalcCapacityRatio
        Else
            ' Above 1 with a colder indoor wet bulb, the factor is not applied.
            _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe
        End If
        ' This value is kept apart from any cap below, because the final COP multiplies by it.
        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio
        ' Example: 0.9 × 120 / 100 = 1.08. It is also reused by the input-ratio cap further down.
        Dim scaledCapacityRatio As Decimal = (_beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100

        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB Then
            ' The cap applies only when a positive 30Capa ratio is given. Example: scaled 1.08
            ' with limit 1.0 gives 1.0, while scaled 0.95 gives 0.95.
            If (calcSubCapaRaito > 0) Then
                If scaledCapacityRatio >= calcSubCapaRaito Then
                    _resultBase2.CapacityRatio = calcSubCapaRaito
                Else
                    _resultBase2.CapacityRatio = scaledCapacityRatio
                End If
            End If
        End If
        '(13)室外35℃ Δt
        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB '初期計算VB
        ' The mass before any change is the divisor that shares the total among units in the
        ' rescale loop.
        Dim preOMQ = _resultBase2.OutsideMassQuantity
        ' The mass is touched only when the saved high pressure sits at or below the floor applied
        ' after step (11).
        If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideMassQuantity _
                                                * (_resultBase2.DeltaTc / _resultBase2.DeltaTc) 'VB(1)
        End If
        '(2)～(11)stepbackloop
        '再計算(2)
        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity _
                                               * _resultBase2.AirRatioCapacity
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' Each unit's airflow is its first-pass volume scaled by the ratio of new to old total
            ' mass. With the mass unchanged, a unit's airflow equals its VolumeWindQuantity.
            outdoorUnitResult.WindQuantity = (outdoorUnitResult.VolumeWindQuantity _
                                           * _resultBase2.OutsideMassQuantity) / preOMQ
            ' Fan RPM is solved back from the unit's new airflow. The recalculated fan input below
            ' uses it.
            outdoorUnitResult.FanRPM = Formula_FanRPM(outdoorUnitResult.WindQuantity,
                                                      outdoorUnitResult.OutdoorUnit.CoolFanCount,
                                                      outdoorUnitResult.OutdoorUnit.HorsePower,
                                                      _parent.CalculationMode)
        Next
        '再計算(7)
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)

        '再計算(8)
        If _resultBase2.CompCOP <> 0 Then
            ' Compressor input now comes from rated capacity times the possibly capped capacity
            ' ratio, instead of _preCapacity as in the first pass.
            _resultBase2.CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity _
                                   * _resultBase2.CapacityRatio) / _resultBase2.CompCOP
        End If

        '再計算(9)
        _resultBase2.FanInput = 0
        For Each outdoorUnitResult As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            outdoorUnitResult.FanInput _
                = Formula_FanInput(outdoorUnitResult.FanRPM,
                                   outdoorUnitResult.OutdoorUnit.CoolFanCount,
                                   outdoorUnitResult.OutdoorUnit.HorsePower,
                                   _parent.CalculationMode)
            _resultBase2.FanInput += outdoorUnitResult.FanInput
        Next

        '再計算(10)
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        '再計算(11)
        If _resultBase1.OutsideInput <> 0 Then
            ' Input ratio is refreshed from the recomputed inputs against the base result's
            ' outside input.
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If
        '再計算(11.5)
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 Then
            ' Unlike the capacity cap, this condition compares indoor wet bulb with the fixed
            ' value 19.
            Dim calSubInputRatio As Decimal = _resultBase2.InputRatio

            ' When the capacity was at or above its limit, the input ratio is forced to the
            ' 30Input limit.
            If scaledCapacityRatio >= calcSubCapaRaito Then calSubInputRatio = calcSubInputRaito

            ' Otherwise the input ratio becomes the smaller of its own value and the limit, e.g.
            ' 1.05 against limit 1.0 gives 1.0.
            If calSubInputRatio <= calcSubInputRaito Then
                _resultBase2.InputRatio = calSubInputRatio
            Else
                _resultBase2.InputRatio = calcSubInputRaito
            End If
        End If
        '(12)室外35℃ COP計算
        If (_resultBase1.OutsideInput * _resultBase2.InputRatio <> 0) Then
            ' COP is rated capacity times the uncapped capacity ratio over base input times the
            ' input ratio. Without an input cap, the denominator equals this result's
            ' OutsideInput.
            _resultBase2.COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity _
                             * _beforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * _resultBase2.InputRatio)  '補正前能力比をかける
        End If

    End Sub

#End Region '室外温度計算35

#End Region

#End Region

End Class
