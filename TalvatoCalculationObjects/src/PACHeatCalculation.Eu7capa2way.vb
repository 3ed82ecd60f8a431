' Computes the heating capacity, input and COP for the eu7-capacity 2-way condition in several
' steps that share instance fields. CalculationST_Eu7capa2way fills _resultBase1 from the default
' outside wet-bulb and inside dry-bulb temperatures and the pressures of the whole outdoor-unit
' set. CalculationPreparation_Eu7capa2way_Base2 scales those pressures and enthalpies by
' _forCalcCapacityRatio into the _pre* fields, reading Base1's outside enthalpy and fan input.
' CalculationPreparation_Eu7capa2way_Final rescales Qi and the high-pressure side to the actual
' inside temperature and sets _preHighPressure. CalculationOutsideTemperature6_Eu7capa2way uses
' those fields to fill _resultBase2, compares its input ratio with the parent's PiRatio, and caps
' capacity and input against Base1.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region " comutational result object for eu7-capacity-2way / hp2way "

#End Region

#Region " working variables for computation 6 "

    'step6
#End Region

#Region " step 6/9 bases result calculation execution "

    ' <summary>
    ' condition C/D:
    ' Eu7-Capacity / Capacity table / 2way
    ' computation for reference base-1 (actual outside temp. / actual inside temp.)
    ' </summary>
    Private Sub CalculationST_Eu7capa2way()
        ' Builds Base1 from the default temperatures at a capacity ratio of 1, so the rated
        ' capacity is used unscaled for compressor input and COP; later steps read its
        ' OutsideTemperatureEnthalpy, FanInput and OutsideInput.
        With Me._resultBase1

            'outside temperature wet bulb temperature
            .AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.HeatWB)
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._defaultOutsideTemperature.HeatWB)

            ' Local running total of the per-unit wind quantities, kept apart from the result so
            ' the total can be truncated once at the end.
            Dim sumOutdoorUnitWindQuantity As Decimal '外気流通量
            sumOutdoorUnitWindQuantity = 0

            .OutsideVolumeWindQuantity = 0
            For Each result In .OutdoorUnitResults
                result.VolumeWindQuantity = Formula_CapacityWindQuantity(result.OutdoorUnit.HeatFanRPM, result.OutdoorUnit.HeatFanCount, result.OutdoorUnit.HorsePower, Me._parent.CalculationMode)

                sumOutdoorUnitWindQuantity += result.VolumeWindQuantity
            Next

            ' Truncates the total to 12 decimal places toward zero, for example 3.1234567890123456
            ' becomes 3.123456789012.
            .OutsideVolumeWindQuantity = Math.Truncate(sumOutdoorUnitWindQuantity * 1000000000000D) / 1000000000000D  '外気風量（空気密度補正前）

            If .AirRatioCapacity <> 0 Then
                ' Mass flow is volume divided by the air ratio capacity, truncated to 12 places
                ' the same way; when the ratio is 0 the property keeps whatever it held before.
                .OutsideMassQuantity = Math.Truncate((sumOutdoorUnitWindQuantity / .AirRatioCapacity) * 1000000000000D) / 1000000000000D
            End If

            Dim hps As Decimal = Formula_HighPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.HeatHighPressure)
            ' The factor 1 makes this equal to hps itself; Base2's preparation uses the same shape
            ' with _forCalcCapacityRatio in place of 1.
            .HighPressureSaturationTemperature = ((hps - Me._defaultInsideTemperature.HeatDB) * 1 + Me._defaultInsideTemperature.HeatDB)

            ' low_pressure_saturation_temperature
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.HeatLowPressure)
            Dim tmpLowPressureSaturationEnthalpy As Decimal = 0
            Dim tmpOutsideTemperatureWBT As Decimal = .LowPressureSaturationTemperature

            ' Cubic in the saturation temperature, evaluated in Double and stored into a Decimal.
            tmpLowPressureSaturationEnthalpy = _
                0.000295465097800582 * (CDbl(tmpOutsideTemperatureWBT) ^ 3) _
                + 0.02372061 * (CDbl(tmpOutsideTemperatureWBT) ^ 2) _
                + 1.733412246 * CDbl(tmpOutsideTemperatureWBT) _
                + 9.41350948

            ' Subtracting DeltaE_Revision from the outside enthalpy gives back this polynomial
            ' enthalpy, so the pass mainly turns it back into a temperature through the inverse
            ' formula.
            .LowPressureSaturationEnthalpy = tmpLowPressureSaturationEnthalpy
            'deltae revision 
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy

            ' low_pressure_saturation_enthalpy
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            ' low_pressure_saturation_temperature 
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' Second identical pass, starting from the temperature the inverse formula produced,
            ' so enthalpy and temperature are brought closer to agreement.
            tmpOutsideTemperatureWBT = .LowPressureSaturationTemperature

            tmpLowPressureSaturationEnthalpy = _
                0.000295465097800582 * (CDbl(tmpOutsideTemperatureWBT) ^ 3) _
                + 0.02372061 * (CDbl(tmpOutsideTemperatureWBT) ^ 2) _
                + 1.733412246 * CDbl(tmpOutsideTemperatureWBT) _
                + 9.41350948

            .LowPressureSaturationEnthalpy = tmpLowPressureSaturationEnthalpy
            'deltae revision 
            .DeltaE_Revision = .OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy

            ' low_pressure_saturation_enthalpy
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .DeltaE_Revision

            ' low_pressure_saturation_temperature 
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' DeltaTc is the condensing lift over the inside dry-bulb and DeltaTe the evaporating
            ' drop below the outside wet-bulb.
            .DeltaTc = .HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB
            .DeltaTe = Me._defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' With DeltaTe at 0 the ratio is not computed and keeps its previous value.
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            'Base1の四工程無しの部分で追加(20210201)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' Both pressures are offset by 0.1 before dividing, e.g. 2.9 and 0.7 give 3.0 / 0.8 =
            ' 3.75; this ratio is replaced further down using Base1's own HighPressure.
            .CompressionRatio = (Me._parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) / (.LowPressure + 0.1D)

            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            'SRQ 104 20211117 上記で計算を行った後に行わないとインスタンス変数の値が上書きされる（計算結果が変わる)処理があり、処理順を移動
            '" Base1 四工程無しでLowPressureの再計算時に使用する計算式
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            ' From here the low side is driven by LowPressure through the forward formulas rather
            ' than by the enthalpy passes above.
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' " Base1 四工程無しでLowPressureの再計算時に使用する計算式終わり

            .HighPressureSaturationTemperature = .DeltaTc + Me._defaultInsideTemperature.HeatDB
            ' DeltaTc plus the inside dry-bulb equals the saturation temperature set earlier, so
            ' HighPressure is derived from that value.
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            .DeltaTc = .HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB
            .DeltaTe = Me._defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' WB minus DeltaTe gives back the same low saturation temperature; enthalpy and
            ' LowPressure are then recomputed from it.
            .LowPressureSaturationTemperature = Me._defaultOutsideTemperature.HeatWB - .DeltaTe 'P[AC260,]

            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' Final compression ratio for Base1, now using the recomputed HighPressure rather than
            ' the parent's raw high pressure.
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' The COP found here fixes the compressor input on the rated capacity; the Base1 COP
            ' divides rated capacity by compressor plus fan input.
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)

            '" 圧縮機入力
            .CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * 1) / (.CompCOP + 1)

            '" ファン入力
            .FanInput = 0
            ' Fan input is summed per outdoor unit from its heating fan speed, fan count and
            ' horsepower, after FanInput was reset to 0.
            For Each result In .OutdoorUnitResults
                result.FanInput = Formula_FanInput(result.OutdoorUnit.HeatFanRPM, result.OutdoorUnit.HeatFanCount, result.OutdoorUnit.HorsePower, Me._parent.CalculationMode)

                .FanInput += result.FanInput
            Next


            '" 室外入力(kW)
            .OutsideInput = .CompInput + .FanInput

            '　"COP(kW)"
            .COP = Me._parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput

        End With
    End Sub

    ''' <summary>
    ''' Condition C/D:
    ''' eu7-capacity condition 2way
    ''' preparation for reference base-2 calculation (actual outside temp. / actual inside temp.)
    ''' </summary>
    Private Sub CalculationPreparation_Eu7capa2way_Base2()

        '能力比Qi(Base1と同一)

        'baseに計算結果を格納するので以下の変数に実験変数の値を格納する
        Me._preCapacityRatioQi = 1                   'cell "N,"

        ' Qi is forced to 1 here, so the pre-capacity is the rated capacity times
        ' _forCalcCapacityRatio.
        Me._preCapacity = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * Me._preCapacityRatioQi * Me._forCalcCapacityRatio   'cell "AC,"

        Dim highPressureSaturationTemperature As Decimal = Formula_HighPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.HeatHighPressure)
        ' Scales the lift above the inside dry-bulb by the ratio, e.g. hps 45, inside 20, ratio
        ' 0.8 gives 25 × 0.8 + 20 = 40.
        Me._preHighPressureSaturationTemperature = (highPressureSaturationTemperature - Me.DefaultInsideTemperature.HeatDB) * Me._forCalcCapacityRatio + Me.DefaultInsideTemperature.HeatDB   'cell "AD,"
        ' The Base2 starting low pressure is the outdoor-unit set's heating low pressure, taken
        ' without scaling.
        Me._preLowPressure = Me._parent.WholeOutdoorUnits.HeatLowPressure

        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._preLowPressure)
        Dim tmpLowPressureSaturationEnthalpy As Decimal = 0
        Dim tmpOutsideTemperatureWBT As Decimal = Me._preLowPressureSaturationTemperature

        ' Same cubic enthalpy fit as in Base1, applied to the saturation temperature at that low
        ' pressure.
        tmpLowPressureSaturationEnthalpy = 0.000295465097800582 * (CDbl(tmpOutsideTemperatureWBT) ^ 3) _
            + 0.02372061 * (CDbl(tmpOutsideTemperatureWBT) ^ 2) _
            + 1.733412246 * CDbl(tmpOutsideTemperatureWBT) _
            + 9.41350948
        Me._preLowPressureSaturationEnthalpy = tmpLowPressureSaturationEnthalpy

        ' The enthalpy gap to Base1's outside enthalpy is scaled by the ratio, e.g. 30 − 20 = 10 ×
        ' 0.5 = 5, so the low-side enthalpy becomes 30 − 5 = 25, closer to the outside value.
        Me._preDeltaE = (Me._resultBase1.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._forCalcCapacityRatio 'cell "AE,"
        Me._preLowPressureSaturationEnthalpy = Me._resultBase1.OutsideTemperatureEnthalpy - Me._preDeltaE

        'リロードの都度、アップデートする必要がある。
        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(Me._preLowPressureSaturationEnthalpy)

        ' After the inverse formula, the enthalpy is recomputed from the new temperature; the
        ' lines below set the Base2 target input as _ratedCalcInput × PiRatio minus Base1's fan
        ' input for the compressor share.
        tmpOutsideTemperatureWBT = Me._preLowPressureSaturationTemperature

        tmpLowPressureSaturationEnthalpy = 0.000295465097800582 * (CDbl(tmpOutsideTemperatureWBT) ^ 3) _
            + 0.02372061 * (CDbl(tmpOutsideTemperatureWBT) ^ 2) _
            + 1.733412246 * CDbl(tmpOutsideTemperatureWBT) _
            + 9.41350948
        Me._preLowPressureSaturationEnthalpy = tmpLowPressureSaturationEnthalpy

        '[室外入力(kW) Base2]
        Me._preOutsideInput = Me._ratedCalcInput * Me._parent.PiRatio
        '[圧縮機入力{Base2}]
        Me._preCompInput = Me._preOutsideInput - Me._resultBase1.FanInput

    End Sub

    ''' <summary>
    ''' condition C/D:
    ''' Eu7-Capacity / Capacity table / 2way
    ''' computation 6 for condition and calculated input ratio larger than Pi ratio (corrected actual outside temp. / actual inside temp.)
    ''' </summary>
    Private Sub CalculationOutsideTemperature6_Eu7capa2way()

        ' Fills Base2 using Qi, _preLowPressureSaturationEnthalpy,
        ' _preHighPressureSaturationTemperature, _preHighPressure and _preCompInput, and reads
        ' Base1's OutsideInput for the caps near the end.
        With Me._resultBase2

            'outside temperature wet bulb temperature
            .AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.HeatWB) 'cell "U,"
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._defaultOutsideTemperature.HeatWB)  'cell "Y,"

            ' Unlike Base1, the wind total is accumulated directly in the result and is not
            ' truncated.
            .OutsideVolumeWindQuantity = 0
            For Each result In .OutdoorUnitResults
                result.VolumeWindQuantity = Formula_CapacityWindQuantity(result.OutdoorUnit.HeatFanRPM, result.OutdoorUnit.HeatFanCount, result.OutdoorUnit.HorsePower, Me._parent.CalculationMode)

                .OutsideVolumeWindQuantity += result.VolumeWindQuantity
            Next

            If .AirRatioCapacity <> 0 Then
                ' With AirRatioCapacity at 0 the mass quantity keeps its previous value.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity   'cell "W,"
            End If

            'BASE1のみと混在
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._preCapacityRatioQi
            'SigmaΔE_ΔE - ΔE_Revision
            .SigmaDeltaE = .DeltaE_Revision                             'UIは無し
            'P.I.比（修正前）に応じた低圧力飽和エンタルピーを算出
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - .SigmaDeltaE
            ' Keeps the enthalpy as it stands after the Qi-scaled gap, because the property itself
            ' is overwritten twice below.
            .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy         'UIは無し

            ' P.I.比1に応じた低圧力飽和温度を、P.I.比（修正前）に応じた低圧力飽和エンタルピーから算出
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' ΔTc=高圧力飽和温度-P.I.比1に応じた室内温度(℃)
            .DeltaTc = _preHighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB

            ' This first DeltaTc, before the max-Hz scaling, is saved for CAPA_R_calc.
            _saveResult2DeltaTc = .DeltaTc
            .DeltaTe = Me._defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            If .DeltaTe <> 0 Then
                ' This ratio is used again below to rebuild DeltaTe after DeltaTc is rescaled.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            'Base1の四工程無しの部分で追加(20210201)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' " 圧縮比(-)
            If (.LowPressure + 0.1D) <> 0 Then
                ' Uses _preHighPressure, which among these methods only Final sets; the ratio is
                ' replaced before CompCOP reads it.
                .CompressionRatio = (_preHighPressure + 0.1D) / (.LowPressure + 0.1D) 'base-2のP工程無しの間に入る
            End If

            ' " 冷媒比能力(-)
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            ' " 基準計算用の関数をP工程無しの部分専用(Base1 PI、Base2 PI、Base2 P無)に修正対応した結果を再設定
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            ' The low side is reset from LowPressure through the forward formulas, as in Base1.
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' " 運転周波数指標[レート周波数]
            Dim capacityRatio As Decimal = Me._preCapacityRatioQi
            If capacityRatio > Me._preCapacityRatioQi Then
                .CapacityRatioRatedHz = Me._preCapacityRatioQi
            Else
                ' Since capacityRatio is taken from Qi, the rated-frequency index equals Qi.
                .CapacityRatioRatedHz = capacityRatio
            End If

            ' " 運転周波数指標[レート周波数]×余力制御率が"能力比その1Qi"より小さい場合
            ' " 運転周波数指標[最大周波数]=運転周波数指標[レート周波数]×余力制御率
            If .CapacityRatioRatedHz * Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy < Me._preCapacityRatioQi Then
                ' Takes the smaller of rated index × surplus factor and Qi, e.g. Qi 1 and surplus
                ' 1.2 give 1.2, which is not below 1, so 1 is used.
                Me._resultBase2.CapacityRatioMaxHz = .CapacityRatioRatedHz * Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
            Else
                ' それ以外の場合
                ' 運転周波数指標[最大周波数] ＝ Qi
                Me._resultBase2.CapacityRatioMaxHz = Me._preCapacityRatioQi
            End If

            ' The max-Hz index is then scaled by the ratio, e.g. 1 × 0.8 = 0.8.
            Me._resultBase2.CapacityRatioMaxHz = Me._resultBase2.CapacityRatioMaxHz * Me._forCalcCapacityRatio

            ' " "高圧力飽和温度"
            ' " 運転周波数指標[最大周波数]を能力比その1Qiで割った値にΔTcを掛けて室内温度(℃)を足す
            If _preCapacityRatioQi <> 0 Then
                ' Scales the condensing lift by max-Hz over Qi, e.g. DeltaTc 25 with 0.8 / 1 gives
                ' 20 above the inside dry-bulb; with Qi 0 the temperature is left unchanged.
                .HighPressureSaturationTemperature = .DeltaTc * (.CapacityRatioMaxHz / _preCapacityRatioQi) + Me._defaultInsideTemperature.HeatDB
            End If

            ' " "高圧力"
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            .DeltaTc = .HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB
            .DeltaTe = Me._defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' " 運転周波数指標[最大周波数]が運転周波数指標[レート周波数]より大きく、ΔTc÷ΔTe≠0 の場合
            ' " ΔTe = ΔTc ÷ (ΔTc÷ΔTe)
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0 Then
                ' Rebuilds DeltaTe from the new DeltaTc using the earlier Tc/Te proportion, e.g.
                ' 20 / 2.5 = 8.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            ' The low saturation temperature, its enthalpy and LowPressure all follow from the
            ' adjusted DeltaTe.
            .LowPressureSaturationTemperature = Me._defaultOutsideTemperature.HeatWB - .DeltaTe

            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            If .LowPressure + 0.1D <> 0 Then
                ' This is the compression ratio the COP below uses, from Base2's own high and low
                ' pressures.
                .CompressionRatio = (Me._resultBase2.HighPressure + 0.1D) / (Me._resultBase2.LowPressure + 0.1D)
            End If

            ' The first COP gives a compressor input at max-Hz capacity, used only to test against
            ' the PI ratio.
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)

            If .CompCOP + 1 <> 0 Then
                '圧縮機入力
                .CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1)
            End If

            'Base 1 と Base2 で共通なので順番注意

            '" ファン入力
            .FanInput = 0
            ' Fan input is recomputed per unit for Base2 with the same inputs as in Base1.
            For Each result In .OutdoorUnitResults
                result.FanInput = Formula_FanInput(result.OutdoorUnit.HeatFanRPM, result.OutdoorUnit.HeatFanCount, result.OutdoorUnit.HorsePower, Me._parent.CalculationMode)

                .FanInput += result.FanInput
            Next

            ' Trial outdoor input at max-Hz capacity, compared with the rated input below.
            .OutsideInput = .CompInput + .FanInput      '台数分を足した結果を計算後入れる "室外入力(kW)"

            If (_ratedCalcInput <> 0) Then
                ' With _ratedCalcInput at 0 the InputRatio keeps its previous value.
                .InputRatio = .OutsideInput / _ratedCalcInput    ' 　"P.I.比1"
            End If

            ' " P.I.比1 > P.I.比
            If .InputRatio > Me._parent.PiRatio Then

                ' When the trial input ratio exceeds PiRatio, the capacity limit is handled by
                ' CAPA_R_calc, given the saved first DeltaTc and the prepared compressor input;
                ' otherwise the capacity ratio is the max-Hz index.
                Call CAPA_R_calc( _
                                    _defaultInsideTemperature.HeatDB _
                                    , _defaultOutsideTemperature.HeatWB _
                                    , .DeltaTc _
                                    , .DeltaTe _
                                    , _saveResult2DeltaTc _
                                    , .HighPressureSaturationTemperature _
                                    , .LowPressureSaturationEnthalpy _
                                    , _preCompInput _
                                    , _parent.WholeOutdoorUnits.HeatRatedCapacity _
                                    , .CapacityRatio _
                                    , .CompressionRatio _
                                    , _parent.CalculationMode _
                                    )

            Else
                ' "　　P.I.比1 <= P.I.比 の場合、能力比1 = 運転周波数指標[最大周波数]
                .CapacityRatio = .CapacityRatioMaxHz '「最大能力比（余力：なしのみ）
            End If

            ' 	"能力比調整1"
            .CapacityRatio_Correct1 = .CapacityRatio

            ' "基準値_能力率＜1の場合
            If _forCalcCapacityRatio < 1 Then
                ' When the ratio is below 1, a capacity ratio above 1 is capped at 1; exactly 1
                ' passes through unchanged.
                If .CapacityRatio > 1 Then
                    .CapacityRatio_Correct1 = 1
                Else
                    Dim tempCapacityRatio As Decimal
                    ' Floor from Qi × ratio, e.g. 1 × 0.8 = 0.8: a capacity ratio of 0.6 is raised
                    ' to 0.8, while 0.9 is kept.
                    tempCapacityRatio = _preCapacityRatioQi * _forCalcCapacityRatio
                    ' " 能力比が1未満かつ運転周波数指標[最高周波数]×基準値_能力率未満の場合
                    If .CapacityRatio < 1 AndAlso .CapacityRatio < tempCapacityRatio Then
                        ' The raised value itself never exceeds 1.
                        If 1 < tempCapacityRatio Then
                            .CapacityRatio_Correct1 = 1
                        Else
                            .CapacityRatio_Correct1 = tempCapacityRatio

                        End If
                    End If
                End If
            End If

            ' " "圧縮比基準値"
            Dim CompressionRatio As Decimal = Me._parent.DefaultCompression
            ' A DefaultCompression of 0 falls back to 1.9, and lower compression ratios are raised
            ' to that floor before the COP is recomputed.
            If CompressionRatio = 0 Then CompressionRatio = 1.9D
            ' " "圧縮比基準値"未満の場合は基準値に設定
            If .CompressionRatio < CompressionRatio Then .CompressionRatio = CompressionRatio

            ' " "圧縮機COP"
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)

            ' " "圧縮機入力"
            If .CompCOP + 1 <> 0 Then
                ' Compressor input now uses the adjusted capacity ratio instead of the max-Hz
                ' index.
                .CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio_Correct1) / (.CompCOP + 1)
            End If

            ' " "室外入力(kW)"
            .OutsideInput = .CompInput + .FanInput

            '      " 室外入力 基準値_能力率＜1の場合
            .OutsideInput_Collect1 = .OutsideInput
            ' Follows the same cases as the capacity adjustment: the cap at 1 maps to Base1's
            ' input, and the floor maps to an input rebuilt from Qi × ratio plus fan input.
            If _forCalcCapacityRatio < 1 Then
                If .CapacityRatio > 1 Then
                    .OutsideInput_Collect1 = _resultBase1.OutsideInput
                Else
                    Dim tempCapacityRatioForInput As Decimal = _preCapacityRatioQi * _forCalcCapacityRatio
                    If .CapacityRatio < 1 AndAlso .CapacityRatio < tempCapacityRatioForInput Then
                        If 1 < tempCapacityRatioForInput Then
                            .OutsideInput_Collect1 = _resultBase1.OutsideInput
                        ElseIf .CompCOP + 1 <> 0 Then
                            ' Division applies before the addition, so this is (ratio × rated
                            ' capacity) / (CompCOP + 1), then plus FanInput.
                            .OutsideInput_Collect1 = (tempCapacityRatioForInput * _parent.WholeOutdoorUnits.HeatRatedCapacity) / (.CompCOP + 1) + .FanInput
                        End If
                    End If
                End If
            End If

            ' " j.P.I判定後の室外入力(kW)
            .OutsideInput_Collect2 = .OutsideInput_Collect1

            ' The outdoor input is never allowed above Base1's outdoor input.
            If .OutsideInput_Collect1 > _resultBase1.OutsideInput Then 'j.P.Iⅱ
                .OutsideInput_Collect2 = _resultBase1.OutsideInput
            End If

            If _ratedCalcInput <> 0 Then
                ' The input ratio is recomputed from the capped input; when _ratedCalcInput is 0
                ' it keeps the earlier value.
                .InputRatio = .OutsideInput_Collect2 / _ratedCalcInput
            End If

            If .InputRatio * _ratedCalcInput <> 0 Then

                ' The divisor equals the capped outdoor input, so COP is the adjusted capacity
                ' over that input.
                .COP = (.CapacityRatio_Correct1 * _parent.WholeOutdoorUnits.HeatRatedCapacity) / (.InputRatio * _ratedCalcInput)

            End If

        End With
    End Sub

    ''' <summary>
    ''' Condition C/D:
    ''' eu7-capacity / capacity-ratio table / 2way
    ''' converging the previous values
    ''' </summary>
    Private Sub CalculationPreparation_Eu7capa2way_Final()

        '詳細条件の能力比を設定
        If Me._defaultInsideTemperature.HeatDB - 47 <> 0 Then
            ' Qi scales with the inside dry-bulb's distance from 47, e.g. default 20 and actual 15
            ' give −32 / −27 ≈ 1.185; if the default is 47 the old Qi stays.
            Me._preCapacityRatioQi = (Me._parent.InsideTemperature.HeatDB - 47) / (Me._defaultInsideTemperature.HeatDB - 47)
        End If

        'cell "AC,"
        Dim tmpPreCapacity As Decimal = Me._preCapacity
        ' The old pre-capacity is kept to form new over old, which scales the condensing lift by
        ' the same factor as Qi; this needs the Base2 preparation to have set _preCapacity first.
        Me._preCapacity = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * Me._preCapacityRatioQi * Me._forCalcCapacityRatio

        'cell "AD,"
        ' SRQ No.51 説明欄の内容に不一致があった場合、式を修正
        Dim highPressureSaturationTemperature As Decimal = (Me._preHighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB) * (Me._preCapacity / tmpPreCapacity) + Me._parent.InsideTemperature.HeatDB

        'cell "AF,N27,"
        Me._preHighPressure = Formula_HighPressure(highPressureSaturationTemperature)       'H27にセットされる。
        ' Computation 6 reads both this temperature and _preHighPressure, so it depends on this
        ' step having run.
        Me._preHighPressureSaturationTemperature = highPressureSaturationTemperature         'H23にセットされるがH23はP.I.のH22に代入される可能性有り。

    End Sub

#End Region


End Class
