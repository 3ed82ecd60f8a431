' Computes the cooling results for the second outside-temperature condition of a 2-way outdoor
' unit and writes them into _resultBase2. It starts from values held in fields from the preceding
' condition (the _pre* fields and _resultBase1) and derives airflow, ΔTc/ΔTe, pressures,
' compression ratio and inputs. It then corrects the high and low saturation temperatures in
' several passes, using the flowchart helpers and the MaxPressure limit. Finally it sets the
' capacity ratio, applying corrections for the indoor/outdoor capacity ratio and for outside
' temperatures above 43, and from it derives fan speed, inputs, input ratio and COP. The ratios
' are only meaningful when _resultBase1 already holds DeltaTe and OutsideInput.
Option Strict On

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "外気２温度条件時(Oce7BA35S2等2way)"

    ''' <summary>
    ''' 外気２温度条件時(Oce7BA35S2等2way)の計算処理を行います
    ''' </summary>
    ''' <param name="calcSubCapaRaito">調整要素B(RAS-5HKXEのDC200Vインバータの時に使用)</param>
    ''' <param name="calcSubInputRaito">入力比(RAS-5HKXEのDC200Vインバータの時に使用)</param>
    ''' <remarks></remarks>
    Private Sub CalculationOutsideTemperature35_Oce7b2Way(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)

        ' Snapshot of the first ΔTc, restored later if the flowchart pass leaves the high
        ' saturation temperature unchanged.
        Dim comp_comp_beforeDeltaTc As Decimal
        ' High saturation temperature from the first ΔTc; it is passed to the 130%
        ' compression-ratio routine and to the low-pressure flowchart.
        Dim comp_comp_PreHighPressureSaturationTemperature As Decimal
        Dim comp_comp_AfterHighPressureSaturationTemperature As Decimal
        ' High pressure taken before the F2WAY flowchart; it drives the MaxPressure checks and
        ' both F2WAY flowcharts.
        Dim comp_comp_beforeHighPressure As Decimal
        Dim comp_comp_InputRatio As Decimal
        ' Holds the high saturation temperature before the max-pressure flowchart, so that ΔTc is
        ' only recomputed when that flowchart changes it.
        Dim comp_maxMaxPressureSaturationTemperature As Decimal

        ' 37行目～145行目
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.CoolDB)
        ' Reset to zero before the per-unit sum, so that values from an earlier call are not
        ' carried over.
        _resultBase2.OutsideVolumeWindQuantity = Decimal.Zero
        For Each oUnit As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            ' Each unit's air volume comes from its catalogue cooling fan speed, fan count and
            ' horsepower; the loop adds these up into the total.
            oUnit.VolumeWindQuantity = Formula_VolumeWindQuantity(oUnit.OutdoorUnit.CoolFanRPM, oUnit.OutdoorUnit.CoolFanCount, oUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.OutsideVolumeWindQuantity += oUnit.VolumeWindQuantity
        Next
        ' Mass flow is volume divided by air ratio capacity, for example 100 / 1.25 = 80; when the
        ' divisor is zero the previous OutsideMassQuantity is kept.
        If _resultBase2.AirRatioCapacity <> Decimal.Zero Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        End If
        ' 146行目～162行目
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
        comp_comp_beforeDeltaTc = _resultBase2.DeltaTc
        _resultBase2.DeltaTe = Me._parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
        If _resultBase2.DeltaTe <> Decimal.Zero Then
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If
        _resultBase2.HighPressureSaturationTemperature = Me._defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc
        comp_comp_PreHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)

        ' 163行目～188行目
        If _preLowPressure + 0.1D <> Decimal.Zero Then
            ' Adds 0.1 to both pressures before dividing, for example (2.9 + 0.1) / (0.9 + 0.1) =
            ' 3.0; the guard only prevents a division by zero.
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> Decimal.Zero Then
            _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
        End If

        _resultBase2.FanInput = Decimal.Zero
        For Each oUnit As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            oUnit.FanInput = Formula_FanInput(oUnit.OutdoorUnit.CoolFanRPM, oUnit.OutdoorUnit.CoolFanCount, oUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += oUnit.FanInput
        Next
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        ' 189行目～195行目
        If _resultBase1.OutsideInput <> Decimal.Zero Then
            ' Input ratio is relative to the first condition's total outdoor input; it is left
            ' unchanged when that input is zero.
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        ' 196行目～202行目
        If _resultBase2.HighPressure < _preHighPressure_Ratio2point1 Then
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If
        _resultBase2.SaveHighPressure = _resultBase2.HighPressure

        ' 203行目～～215行目
        If _parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> Decimal.Zero Then
            _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        End If
        ' The saturation temperature is rebuilt from the clamped pressure only when indoor WB
        ' differs from its default; otherwise it keeps the value derived from ΔTc.
        If Me._parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
        End If

        ' 216行目以降　最高高圧飽和温度－室外温度　最高高圧飽和温度/室外温度-低圧飽和温度　最高圧縮比があれば
        ' 216行目～245行目
        comp_comp_AfterHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature
        ' Both differences must be non-zero before the compression ratio can be corrected; the
        ' saturation temperature captured just above is the reference for the later "changed"
        ' tests.
        If _resultBase2.DeltaTc <> Decimal.Zero And _resultBase2.DeltaTe <> Decimal.Zero Then
            Dim beforeCompressionRatio As Decimal = _resultBase2.CompressionRatio

            ' The ratio is recalculated only when compressor input exceeds the previous
            ' condition's, with the rated capacity scaled by _forCalcCapacityRatio as the limit.
            If _resultBase2.CompInput > _preCompInput Then
                _resultBase2.CompressionRatio = CDec(Me.Calculation_CompressionRatioUnder130Percent(Me._defaultOutsideTemperature.CoolDB,
                                                                                                    Me._parent.InsideTemperature.CoolWB,
                                                                                                    _resultBase2.DeltaTc,
                                                                                                    _resultBase2.DeltaTe,
                                                                                                    _resultBase1.DeltaTe,
                                                                                                    comp_comp_PreHighPressureSaturationTemperature,
                                                                                                    _preLowPressureSaturationTemperature,
                                                                                                    _preCompInput,
                                                                                                    Me._parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
            End If

            'ヘッダー圧力・黒管圧力計算用のフローチャート  130行目～138行目
            If beforeCompressionRatio <> _resultBase2.CompressionRatio Then
                ' Runs only when the step above actually changed the compression ratio.
                _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(Me._defaultOutsideTemperature.CoolDB,
                                                                                                             Me._parent.InsideTemperature.CoolWB,
                                                                                                             _resultBase2.DeltaTc,
                                                                                                             _resultBase2.DeltaTe,
                                                                                                             _resultBase2.HighPressureSaturationTemperature,
                                                                                                             _preLowPressureSaturationTemperature,
                                                                                                             _resultBase2.CompressionRatio)
            End If
        End If

        ' 「高圧飽和温度」が前回の値と変わったときは「ΔTc」を計算
        If _resultBase2.HighPressureSaturationTemperature <> comp_comp_AfterHighPressureSaturationTemperature Then
            ' ΔTc follows the saturation temperature only when it moved; otherwise it keeps its
            ' earlier value.
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
        End If

        ' 「ΔTc/ΔTe」が0の場合、低圧飽和温度を計算するときの「ΔTe」は「ΔTc」からの計算とする
        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            ' For example, ΔTc 16.5 with a stored ratio of 1.5 gives ΔTe = 11, and the low
            ' saturation temperature is then indoor WB minus 11.
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If

        ' 「外気１～３」または「高圧飽和温度」が前回の値と変わったときは「低圧飽和温度」を計算
        _resultBase2.LowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

        ' 「外気１～３」または「高圧飽和温度」が前回の値と変わったときは高圧と低圧を計算
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        ' Captured before the F2WAY high-temperature flowchart; every later comparison with
        ' MaxPressure uses this value, not the final high pressure.
        comp_comp_beforeHighPressure = _resultBase2.HighPressure
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        ' 「圧縮比」を計算
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' 「高圧飽和温度」「低圧飽和温度」の再計算  246行目～276行目
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(comp_comp_beforeHighPressure, _resultBase2.HighPressureSaturationTemperature)
        ' 「高圧飽和温度」が前回の値と変わったときは「ΔTc」を計算
        If _resultBase2.HighPressureSaturationTemperature <> comp_comp_AfterHighPressureSaturationTemperature Then
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
        Else
            _resultBase2.DeltaTc = comp_comp_beforeDeltaTc
        End If

        ' 「ΔTc/ΔTe」が0の場合、低圧飽和温度を計算するときの「ΔTe」は「ΔTc」からの計算とする
        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        End If

        ' 「外気１～３」または「高圧飽和温度」が前回の値と変わったときは「低圧飽和温度」を計算
        _resultBase2.LowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe

        ' 「外気１～３」または「高圧飽和温度」が前回の値と変わったときは高圧と低圧を計算
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)

        ' 「圧縮比」を計算
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)

        ' 「低圧飽和温度」の再計算   286行目～　ht2WayのF341-1に相当する
        _resultBase2.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(comp_comp_beforeHighPressure,
                                                                                                         _resultBase2.HighPressureSaturationTemperature,
                                                                                                         _resultBase2.LowPressureSaturationTemperature,
                                                                                                         comp_comp_PreHighPressureSaturationTemperature)

        ' 「外気１～３」または「低圧飽和温度」が前回の値と変わったときは「低圧」「圧縮比」，「ΔTe」「ΔTc/ΔTe」を計算
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        ' The low pressure from the corrected low saturation temperature gives a new compression
        ' ratio; ΔTe and ΔTc/ΔTe are then rederived from indoor WB.
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        _resultBase2.DeltaTe = Me._parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature
        If _resultBase2.DeltaTe = Decimal.Zero Then
            _resultBase2.DeltaTcDivideDeltaTe = Decimal.Zero
        Else
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If

        ' 「高圧」が設定値の範囲外となる場合は、圧縮比の条件により全てが決められるかを判定する   399行目～413行目
        If comp_comp_beforeHighPressure >= _parent.MaxPressure Then
            ' Runs when the pre-flowchart high pressure is at or above MaxPressure; at exactly
            ' MaxPressure the high-temperature flowchart below is skipped, because that test is
            ' strictly greater.
            _resultBase2.CompressionRatio = CDec(Me.Calculation_CompressionRatioUnder130Percent(Me._defaultOutsideTemperature.CoolDB,
                                                                                                Me._parent.InsideTemperature.CoolWB,
                                                                                                _resultBase2.DeltaTc,
                                                                                                _resultBase2.DeltaTe,
                                                                                                _resultBase1.DeltaTe,
                                                                                                _resultBase2.HighPressureSaturationTemperature,
                                                                                                _resultBase2.LowPressureSaturationTemperature,
                                                                                                _preCompInput,
                                                                                                Me._parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
        End If

        'ht2WayのF473の1の右より
        If comp_comp_beforeHighPressure > _parent.MaxPressure Then

            ' Keeps the current saturation temperature so that ΔTc is recomputed only if the
            ' flowchart returns a different one.
            comp_maxMaxPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature
            _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(Me._defaultOutsideTemperature.CoolDB,
                                                                                                         Me._parent.InsideTemperature.CoolWB,
                                                                                                         _resultBase2.DeltaTc,
                                                                                                         _resultBase2.DeltaTe,
                                                                                                         _resultBase2.HighPressureSaturationTemperature,
                                                                                                         _resultBase2.LowPressureSaturationTemperature,
                                                                                                         _resultBase2.CompressionRatio)

            If _resultBase2.HighPressureSaturationTemperature <> comp_maxMaxPressureSaturationTemperature Then
                _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
            End If

        End If

        ' 「ΔTc/ΔTe」が0の場合、低圧飽和温度を計算するときの「ΔTe」は「ΔTc」からの計算とする
        If _resultBase2.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            ' The final ΔTe is rebuilt from the final ΔTc through the stored ratio; a zero ratio
            ' forces ΔTe to zero.
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        Else
            _resultBase2.DeltaTe = Decimal.Zero
        End If

        ' 「能力比」の計算   414行目～427行目
        If _forCalcCapacityRatio <= Decimal.One Then
            ' For a capacity ratio ≤ 1, the capacity ratio is ΔTe scaled against the first
            ' condition's ΔTe; for example 9 / 10 × 0.8 = 0.72. It is left unchanged when the
            ' divisor is zero.
            If _resultBase1.DeltaTe * _forCalcCapacityRatio <> Decimal.Zero Then
                _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
            End If
        ElseIf Me._parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
            ' Above 1, the factor is applied only when indoor WB is at or above its default; below
            ' the default, only the ΔTe ratio is used.
            _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe * _forCalcCapacityRatio
        Else
            _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe
        End If
        ' 「能力比」の調整
        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio
        ' The unrevised ratio is scaled by the indoor/outdoor capacity percentage, for example 0.9
        ' × 120 / 100 = 1.08.
        Dim tempCapaTw As Decimal = _beforeRevisionCapacityRatio * Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100
        ' When the capacity percentage exceeds 100, indoor WB is below its default and a positive
        ' limit is given, the result is capped; for example 1.08 against a limit of 1.0 becomes
        ' 1.0.
        If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso Me._parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB AndAlso calcSubCapaRaito > Decimal.Zero Then
            If tempCapaTw >= calcSubCapaRaito Then
                _resultBase2.CapacityRatio = calcSubCapaRaito
            Else
                _resultBase2.CapacityRatio = tempCapaTw

            End If
        End If

        ' 外気46度以上の処理  550行目～558行目
        If Me._parent.OutsideTemperature.CoolDB > 46 Then
            ' Above 46 °C the ratio drops by 0.19 for every 6 degrees; at 49 °C the factor is 1 −
            ' 3/6 × 0.19 = 0.905.
            Dim comp_capaRatio As Decimal = _resultBase2.CapacityRatio
            _resultBase2.CapacityRatio = comp_capaRatio * (1 - (Me._parent.OutsideTemperature.CoolDB - 46) / 6 * 0.19D)

            ' 外気43度以上の処理  ht600のi18～k21　kに相当
        ElseIf Me._parent.OutsideTemperature.CoolDB > 43 Then
            ' Between 43 and 46 °C inclusive, the drop is 0.01 for every 3 degrees; at 45 °C the
            ' factor is 1 − 2/3 × 0.01 ≈ 0.9933.
            Dim comp_comp_i25 As Decimal = _resultBase2.CapacityRatio
            _resultBase2.CapacityRatio = comp_comp_i25 * (1 - (Me._parent.OutsideTemperature.CoolDB - 43) / 3 * 0.01D)

        End If
        ' 「ΔT」の計算
        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB

        ' 「風量」「往風量」の計算   560行目～575行目
        Dim comp_after_PreOutsideMassQuantity As Decimal = _resultBase2.OutsideMassQuantity
        ' The mass flow before adjustment is kept so that each unit's air volume can be scaled by
        ' the ratio of the new mass flow to the old.
        If _resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaTc / _resultBase2.DeltaTc)
        End If
        ' Total volume is rebuilt from mass flow; each unit's fan speed is then derived back from
        ' its scaled air volume.
        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity
        For Each oUnit As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            oUnit.WindQuantity = oUnit.VolumeWindQuantity * _resultBase2.OutsideMassQuantity / comp_after_PreOutsideMassQuantity

            oUnit.FanRPM = Formula_FanRPM(oUnit.WindQuantity, oUnit.OutdoorUnit.CoolFanCount, oUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next

        ' 「圧縮機入力」の計算   578～619行目
        '圧縮機COPを最初と同じ計算方法に戻す
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        If _resultBase2.CompCOP <> Decimal.Zero Then
            _resultBase2.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio / _resultBase2.CompCOP
        End If

        'ファン入力を計算
        _resultBase2.FanInput = Decimal.Zero
        ' Fan input is recomputed from the new fan speeds; the total is reset to zero just before
        ' this loop.
        For Each oUnit As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            oUnit.FanInput = Formula_FanInput(oUnit.FanRPM, oUnit.OutdoorUnit.CoolFanCount, oUnit.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput += oUnit.FanInput
        Next

        ' 室外機計入力の合計を計算
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput

        ' 「入力比」の計算  621行目～626行目
        If _resultBase1.OutsideInput <> Decimal.Zero Then
            ' Same ratio as before, now based on the final outdoor input; it is left unchanged
            ' when the first condition's input is zero.
            _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput
        End If

        ' （RAS5HKXE等4wayインバータでも使用）  630行目～640行目
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < 19 Then
            ' Applies when the capacity percentage exceeds 100 and indoor WB is below 19. The
            ' input ratio is forced to calcSubInputRaito when the capacity was at or above its
            ' limit, and is never allowed above calcSubInputRaito.
            comp_comp_InputRatio = _resultBase2.InputRatio
            If tempCapaTw >= calcSubCapaRaito Then
                comp_comp_InputRatio = calcSubInputRaito
            End If
            '能力比 = 外気温度３５度時の能力比より計算
            If comp_comp_InputRatio <= calcSubInputRaito Then
                _resultBase2.InputRatio = comp_comp_InputRatio
            Else
                _resultBase2.InputRatio = calcSubInputRaito
            End If
        End If

        ' 「COP」の計算  642行目～
        If _resultBase1.OutsideInput * _resultBase2.InputRatio <> Decimal.Zero Then
            ' COP uses _beforeRevisionCapacityRatio, so neither the capacity cap nor the
            ' high-temperature reductions affect it; it is left unchanged when the denominator is
            ' zero.
            _resultBase2.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If

    End Sub

#End Region

End Class
