' Computes cooling part-load performance (capacity ratio, input ratio and COP) for a set of
' outdoor units at the requested outdoor dry-bulb, indoor wet-bulb and load percentage, relative
' to a rated base case. Calculation_Oce7capa2way is the entry point. It creates one result row per
' outdoor unit in each of _resultBase1, _resultBase2 and _result, then fills _resultBase1 at the
' default temperatures with CalculationST_Oce7capa2way. It then derives the shared _pre* fields
' with CalculationPreparation_Oce7capa2way before the outdoor-temperature steps run. The order
' matters: preparation reads _resultBase1, and the final step reads both base results and the
' _pre* fields, so each stage must run after the one that fills its inputs.
Option Infer Off

Imports System.Math
Imports Talvato.Common

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "2WAY排出"

    ''' <summary>
    ''' 室外計算 3. Oce7?2way 排出
    ''' </summary>
    ''' <param name="calcSubCapaRaito"></param>
    ''' <param name="calcSubInputRaito"></param>
    Private Sub CalculationFinal_Oce7b2Way(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)
        ' Works from the prepared _pre* values and _resultBase1/_resultBase2 towards the actual
        ' outdoor temperature. It first scales the condensing rise by airflow, then holds the
        ' compression ratio at 2.1 or more, then refines the condensing and evaporating
        ' temperatures through several flowchart passes. From the result it derives the capacity
        ' ratio, applies an optional cap and an outdoor-temperature derating, rescales the fan
        ' airflow and recomputes inputs. The cap is taken from calcSubCapaRaito and
        ' calcSubInputRaito. _result is written in place throughout.
        With Me._result
            ' .4.2　空気流量比(AirRatioCapacity)
            .AirRatioCapacity = Me.Formula_AirRateCapacity(Me._parent.OutsideTemperature.CoolDB)
            ' .4.3　外気体積風量(OutsideVolumeWindQuantity)
            Me._result.OutsideVolumeWindQuantity = 0
            ' Uses each unit's rated cooling fan RPM. The per-unit VolumeWindQuantity stored here
            ' is later scaled by the mass-flow ratio to give WindQuantity.
            For Each data As PACResultOutdoorUnit In .OutdoorUnitResults
                ' .1　体積風量(VolumeWindQuantity)
                data.VolumeWindQuantity = Formula_VolumeWindQuantity(data.OutdoorUnit.CoolFanRPM, data.OutdoorUnit.CoolFanCount, data.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                ' .4.3　外気体積風量(OutsideVolumeWindQuantity)
                Me._result.OutsideVolumeWindQuantity += data.VolumeWindQuantity
            Next
            ' .4.5　外気質量流量(OutsideMassQuantity)
            If .AirRatioCapacity <> 0 Then
                ' If AirRatioCapacity is zero, OutsideMassQuantity keeps whatever value it already
                ' held.
                .OutsideMassQuantity = Me._result.OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' .4.8　凝縮温度上昇量(ΔTc)
            If .OutsideMassQuantity <> 0 And Me._resultBase1.OutsideMassQuantity <> 0 Then
                ' The pre-computed condensing rise above the default outdoor temperature shrinks
                ' as mass flow grows relative to base1. For example, preTc 45, default DB 35 and a
                ' mass ratio of 1.25 give (45 − 35) / 1.25 = 8.
                .DeltaTc = (Me._preHighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / Me._resultBase1.OutsideMassQuantity)
            End If
            ' .4.10　蒸発温度冷却量(Δte)
            .DeltaTe = Me._parent.InsideTemperature.CoolWB - Me._preLowPressureSaturationTemperature
            ' .4.11　ΔTC/ΔTe(ΔTcDivideDeltaTe)
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            ' 3.63　高圧圧力飽和温度(HighPressureChangeTemperature)
            .HighPressureSaturationTemperature = Me._parent.OutsideTemperature.CoolDB + .DeltaTc
            ' The condensing temperature before any clamping or flowchart adjustment is kept here
            ' for the later low-pressure flowchart call.
            Dim saveHighPressureSaturationTemperatureF2WAY As Decimal
            saveHighPressureSaturationTemperatureF2WAY = .HighPressureSaturationTemperature
            ' .4.14　圧縮比(Compression Ratio)
            .HighPressure = Me.Formula_HighPressure(.HighPressureSaturationTemperature)
            ' When the denominator would be zero, CompressionRatio is left at its previous value
            ' and is not divided.
            If (Me._preLowPressure + 0.1D) = 0 Then
            Else
                .CompressionRatio = (.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
            End If
            ' .4.15　圧縮機COP(Comp COP)
            .CompCOP = Me.Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            ' .4.16　圧縮機消費電力(Comp input)
            If .CompCOP <> 0 Then
                ' This first compressor input uses the prepared capacity (rated × Qi × load
                ' ratio). It is compared with _preCompInput below to decide whether the ratio is
                ' recomputed.
                .CompInput = Me._preCapacity / .CompCOP
            End If
            ' .4.18　室外ファン消費電力(FanKW)
            .FanInput = 0
            For Each data As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Fan input here is based on rated fan RPM. After the airflow has been rescaled,
                ' it is recomputed further down from the derived FanRPM.
                data.FanInput = Me.Formula_FanInput(data.OutdoorUnit.CoolFanRPM, data.OutdoorUnit.CoolFanCount, data.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .FanInput += data.FanInput
            Next data
            ' .4.20　室外機消費電力(OutsideInput)
            .OutsideInput = .CompInput + .FanInput
            ' .4.21　入カ比(InputRatio)
            If Me._resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / Me._resultBase1.OutsideInput
            End If

            Dim protectDeltaTc As Decimal
            Dim protectHighPressureSaturationTemperature As Decimal

            ' 2019/05/31 修正対応(3次修正)
            If .HighPressure < Me._preHighPressure_Ratio2point1 Then
                ' Raises high pressure to the level that gives a compression ratio of exactly 2.1
                ' against _preLowPressure. For example, _preLowPressure 0.8 gives 2.1 × 0.9 − 0.1
                ' = 1.79, and (1.79 + 0.1) / 0.9 = 2.1.
                .HighPressure = Me._preHighPressure_Ratio2point1
            End If
            ' SaveHighPressure keeps the possibly raised pressure. Later it decides whether the
            ' outside mass flow is rescaled from _resultBase2.
            .SaveHighPressure = .HighPressure

            If (Me._preLowPressure + 0.1D) = 0 Then
            Else
                .CompressionRatio = (.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
            End If
            ' 3.4　凝縮飽和温度（HighPressureSaturationTemperature)
            .HighPressureSaturationTemperature = Me.Formula_HighPressureSaturationTemperature(.HighPressure)

            ' protectDeltaTc holds the unclamped condensing temperature (DB plus the
            ' airflow-scaled rise). protectHighPressureSaturationTemperature holds the clamped one
            ' and is the reference for detecting later changes.
            protectDeltaTc = (Me._parent.OutsideTemperature.CoolDB + .DeltaTc)
            protectHighPressureSaturationTemperature = .HighPressureSaturationTemperature

            ' The flowchart correction only runs when both temperature differences are nonzero,
            ' because the following steps divide by their ratio.
            If .DeltaTc <> 0 And .DeltaTe <> 0 Then

                ' .4.10　流路図計算
                ' 3.3　圧縮比(CompressionRatio)
                Dim saveCompressionRatio As Decimal
                saveCompressionRatio = .CompressionRatio
                ' The compression ratio is recomputed only when this pass's compressor input
                ' exceeds _preCompInput. The condensing temperature is then re-derived only if
                ' that actually changed the ratio.
                If .CompInput > Me._preCompInput Then
                    .CompressionRatio = Calculation_CompressionRatioUnder130Percent( _
                        Me._parent.OutsideTemperature.CoolDB,
                        Me._parent.InsideTemperature.CoolWB,
                        .DeltaTc,
                        .DeltaTe, _
                        Me._resultBase1.DeltaTe, _
                        protectDeltaTc, _
                        Me._preLowPressureSaturationTemperature, _
                        Me._preCompInput, _
                        Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio)

                End If
                ' 3.4　凝縮飽和温度（HighPressureSaturationTemperature)
                If .CompressionRatio <> saveCompressionRatio Then
                    ' .4.?　流路図(Flowchart)
                    .HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature(
                        Me._parent.OutsideTemperature.CoolDB,
                        Me._parent.InsideTemperature.CoolWB,
                        .DeltaTc,
                        .DeltaTe,
                        .HighPressureSaturationTemperature,
                        Me._preLowPressureSaturationTemperature,
                        .CompressionRatio
                    )

                End If

            End If

            ' 3.5　温度変換（凝縮飽和温度(HighPressureChangeTemperature.Ratio2point1.F2WAY)）
            If .HighPressureSaturationTemperature <> protectHighPressureSaturationTemperature Then
                '3.45　凝縮温度上昇量(ΔTcF2WAY)
                .DeltaTc = .HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB
            End If
            ' 3.41　蒸発温度冷却量(ΔteF2WAY)
            If .DeltaTcDivideDeltaTe <> 0 Then
                ' Keeps DeltaTc/DeltaTe fixed at the ratio found above. For example, DeltaTc 9
                ' with a ratio of 0.9 gives DeltaTe 10, and the evaporating temperature becomes WB
                ' − 10.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            ' 3.51　高圧圧力(高圧圧力(Ratio2point1F2WAY))
            .LowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - .DeltaTe
            ' The high pressure at this point is captured in saveHighPressureF2WAY. It is passed
            ' to both F2WAY flowcharts and compared with MaxPressure later, so later pressure
            ' updates do not affect those checks.
            .HighPressure = Me.Formula_HighPressure(.HighPressureSaturationTemperature)
            Dim saveHighPressureF2WAY As Decimal
            saveHighPressureF2WAY = .HighPressure
            ' 3.51　低圧圧力(低圧圧力(Ratio2point1F2WAY))
            .LowPressure = Me.Formula_LowPressure(.LowPressureSaturationTemperature)
            ' 3.3　圧縮比(CompressionRatio.Ratio2point1.F2WAY)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            '-----------------------------------------------------------------------------------------------------------------------
            ' 3.7　流路図（5.3AFKJP02）（凝縮飽和温度(HighPressureChangeTemperature.Ratio2point1.F2WAY)）
            '-----------------------------------------------------------------------------------------------------------------------
            .HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature_F2WAY(saveHighPressureF2WAY, .HighPressureSaturationTemperature)

            ' 3.5　温度変換（凝縮飽和温度(HighPressureChangeTemperature.Ratio2point1.F2WAY)）
            If .HighPressureSaturationTemperature <> protectHighPressureSaturationTemperature Then
                ' Repeats the temperature-difference update, because the F2WAY flowchart may have
                ' moved the condensing temperature.
                .DeltaTc = .HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB
            End If

            ' 3.41　蒸発温度冷却量(ΔteF2WAY)
            If .DeltaTcDivideDeltaTe <> 0 Then
                ' DeltaTe again follows DeltaTc at the stored ratio, so the evaporating
                ' temperature and low pressure below stay consistent with the new condensing
                ' temperature.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            ' 3.43　蒸発温度(内外温度比初期.F2WAY)
            .LowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - .DeltaTe

            ' .4.8　凝縮温度上昇量(ΔTcF2WAY)
            '  .4.7.a　凝縮飽和温度(高圧圧力(Ratio2point1))
            .HighPressure = Me.Formula_HighPressure(.HighPressureSaturationTemperature)
            '  .4.7.b　蒸発飽和温度
            .LowPressure = Me.Formula_LowPressure(.LowPressureSaturationTemperature)
            ' .4.14　圧縮比(Compression Ratio)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            '-----------------------------------------------------------------------------------------------------------------------
            ' 3.7　流路図（5.3AFKJP02）（凝縮飽和温度(HighPressureChangeTemperature.Ratio2point1.F2WAY)）
            '-----------------------------------------------------------------------------------------------------------------------
            ' 3.5　温度変換（ΔTe(Ratio2point1）)
            .LowPressureSaturationTemperature = Me.Flowchart_LowPressureSaturationTemperature_F2WAY(saveHighPressureF2WAY, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, saveHighPressureSaturationTemperatureF2WAY)

            ' .4.8　凝縮温度上昇量(ΔTcF2WAY)
            '  .4.7.a　凝縮飽和温度(高圧圧力(Ratio2point1))
            .LowPressure = Me.Formula_LowPressure(.LowPressureSaturationTemperature)
            ' .4.14　圧縮比(Compression Ratio)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)


            ' 3.41　蒸発温度冷却量(ΔteF2WAY)
            .DeltaTe = Me._parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature

            ' 3.42　
            .DeltaTcDivideDeltaTe = If(.DeltaTe = 0, Decimal.Zero, .DeltaTc / .DeltaTe)
            ' 高圧異常時は圧縮比の再設定を行う
            If saveHighPressureF2WAY >= Me._parent.MaxPressure Then
                ' Only when the high pressure captured before the F2WAY flowcharts reached
                ' MaxPressure is the ratio recomputed, now from the refined condensing and
                ' evaporating temperatures. The block at the next condition uses this same test,
                ' so the new ratio always feeds that flowchart.
                .CompressionRatio = Calculation_CompressionRatioUnder130Percent( _
                            Me._parent.OutsideTemperature.CoolDB,
                            Me._parent.InsideTemperature.CoolWB,
                            .DeltaTc,
                            .DeltaTe, _
                            Me._resultBase1.DeltaTe, _
                            .HighPressureSaturationTemperature, _
                            .LowPressureSaturationTemperature, _
                            Me._preCompInput, _
                            Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio)

            End If

            ' 3.7　流路図（5.3AFKJP02）（凝縮飽和温度(HighPressureChangeTemperature.Ratio2point1.F2WAY)）
            ' 3.3　圧縮比(CompressionRatio.Ratio2point1.F2WAY)
            Dim saveHighPressureSaturationTemperature As Decimal
            ' Same condition as above. The condensing temperature from the flowchart replaces the
            ' current one, and DeltaTc is re-derived only if it differs.
            If saveHighPressureF2WAY >= Me._parent.MaxPressure Then
                ' 3.5　温度変換（ΔTe(Ratio2point1）)
                saveHighPressureSaturationTemperature = .HighPressureSaturationTemperature
                .HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature(
                    Me._parent.OutsideTemperature.CoolDB,
                    Me._parent.InsideTemperature.CoolWB,
                    .DeltaTc,
                    .DeltaTe,
                    .HighPressureSaturationTemperature,
                    .LowPressureSaturationTemperature,
                    .CompressionRatio
                )
                ' Comparing with the value saved just before the flowchart call avoids touching
                ' DeltaTc when the flowchart returned the temperature unchanged.
                If .HighPressureSaturationTemperature <> saveHighPressureSaturationTemperature Then
                    .DeltaTc = .HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB
                End If
            End If

            ' ΔteF2WAY = ΔTcF2WAY / 蒸発温度冷却量・凝縮温度上昇量
            If .DeltaTcDivideDeltaTe <> 0 Then
                ' A zero ratio sets DeltaTe to 0, which makes the capacity ratio below zero on the
                ' ≤1 path.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                .DeltaTe = 0
            End If

            ' .4.22　流路図（RatioCapaIIIニセ）（蒸発温度冷却量(Δte)）
            If Me._forCalcCapacityRatio <= 1 Then
                ' On this path a zero base DeltaTe or zero load ratio leaves CapacityRatio at its
                ' previous value. For example, DeltaTe 8, base DeltaTe 10 and load ratio 0.5 give
                ' 0.8 × 0.5 = 0.4.
                If Me._resultBase1.DeltaTe * Me._forCalcCapacityRatio <> 0 Then
                    .CapacityRatio = .DeltaTe / Me._resultBase1.DeltaTe * Me._forCalcCapacityRatio
                End If
            Else
                ' 内外温度比初期
                If Me._parent.InsideTemperature.CoolWB >= Me._defaultInsideTemperature.CoolWB Then
                    ' 内外温度比初期Base1.1より大きい場合
                    .CapacityRatio = .DeltaTe / Me._resultBase1.DeltaTe * Me._forCalcCapacityRatio
                Else
                    ' Below the default indoor wet-bulb, the load ratio is not applied when it
                    ' exceeds 1.
                    .CapacityRatio = .DeltaTe / Me._resultBase1.DeltaTe
                End If
            End If

            ' The ratio before the cap and derating is kept. It is the numerator of the final COP,
            ' so COP ignores those corrections.
            Me._beforeRevisionCapacityRatio = .CapacityRatio

            Dim tempValCapacity As Decimal
            ' Converts to a load-weighted ratio. For example, 1.0 at 120% gives 1.2, which is then
            ' compared with calcSubCapaRaito.
            tempValCapacity = (Me._beforeRevisionCapacityRatio * Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100

            If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso
                    Me._parent.InsideTemperature.CoolWB < 19 AndAlso calcSubCapaRaito > 0 Then
                ' Takes the smaller of the two values. For example, 1.2 against a cap of 1.1 gives
                ' 1.1.
                If tempValCapacity >= calcSubCapaRaito Then
                    .CapacityRatio = calcSubCapaRaito
                Else
                    .CapacityRatio = tempValCapacity
                End If
            End If


            Dim tempVal As Decimal
            ' 6. 流路図(Oce-21Hi/H)（ΔTIa/ΔTI) (その１ 外気温補正)
            If Me._parent.OutsideTemperature.CoolDB > 46 Then
                ' (1.0 - (TA - 46) / 6 * 0.19)
                tempVal = .CapacityRatio * (1 - (Me._parent.OutsideTemperature.CoolDB - 46) / 6 * 0.19D)
                ' Above 46 °C the derating grows by 0.19 per 6 degrees. For example, DB 49 gives 1
                ' − 3 / 6 × 0.19 = 0.905 times the ratio.
                .CapacityRatio = tempVal

            ElseIf Me._parent.OutsideTemperature.CoolDB > 43 Then
                ' (1.0 - (TA - 43) / 3 * 0.01)
                tempVal = .CapacityRatio * (1 - (Me._parent.OutsideTemperature.CoolDB - 43) / 3 * 0.01D)
                ' Between 43 and 46 °C the derating is small. For example, DB 45 gives 1 − 2 / 3 ×
                ' 0.01 ≈ 0.9933.
                .CapacityRatio = tempVal
            End If
            ' ①ソース「.44　負荷率(DeltaTeDivideDeltaTeIII)」用温度換算
            .DeltaT = .HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB

            ' ３．３ 空気流量の計算
            ' 外気質量流量計算
            Dim saveOutsideMassQuantity As Decimal
            ' The mass flow before rescaling is the denominator for each unit's airflow share
            ' below. If it is unchanged, WindQuantity equals VolumeWindQuantity.
            saveOutsideMassQuantity = .OutsideMassQuantity
            ' 3.4　凝縮飽和温度（HighPressureSaturationTemperature）<= 3.4a　凝縮飽和温度（Ratio2point1/2Way）
            If .SaveHighPressure <= Me._preHighPressure_Ratio2point1 Then
                ' Mass flow is inversely proportional to the condensing rise. For example, base2
                ' mass 100 with base2 ΔT 10 and current ΔT 8 gives 125. This only applies when the
                ' high pressure was at or below the ratio-2.1 level.
                .OutsideMassQuantity = _
                    Me._resultBase2.OutsideMassQuantity _
                        * (Me._resultBase2.DeltaT _
                            / .DeltaT)
            End If

            ' 外気体積風量計算
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity
            Dim RPMRevise As Integer
            RPMRevise = 1
            ' Each unit's airflow is scaled by the same mass-flow ratio, and its fan RPM is then
            ' solved from that airflow.
            For Each data As PACResultOutdoorUnit In .OutdoorUnitResults
                ' 台別風量計算(WindQuantity) ←台別体積風量×(外気質量流量÷外気質量流量)
                data.WindQuantity = (data.VolumeWindQuantity * .OutsideMassQuantity) / saveOutsideMassQuantity
                ' 3.15　台別ファン回転数（FanRPM)
                data.FanRPM = Me.Formula_FanRPM(data.WindQuantity, data.OutdoorUnit.CoolFanCount, data.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                RPMRevise = RPMRevise + 1
            Next

            ' .4.15　圧縮機COP(Comp COP)
            .CompCOP = Me.Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            ' .4.16　圧縮機消費電力(Comp input)
            If .CompCOP <> 0 Then
                'comp input＝圧縮機定格容量(CoolRatedCapacity)×能力比(CapacityRatio)÷圧縮機COP(Comp COP)
                .CompInput = (Me._parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio) / .CompCOP
            End If
            ' .4.18　室外ファン消費電力(FanKW)
            .FanInput = 0
            ' Fan input now uses the derived FanRPM rather than the rated RPM, so it reflects the
            ' rescaled airflow.
            For Each data As PACResultOutdoorUnit In .OutdoorUnitResults
                ' .4.17　台別ファン消費電力(FanInput)
                data.FanInput = Me.Formula_FanInput(data.FanRPM, data.OutdoorUnit.CoolFanCount, data.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .FanInput += data.FanInput
            Next data
            ' .4.20　室外機消費電力(OutsideInput)
            .OutsideInput = .CompInput + .FanInput

            ' .4.21　入カ比(InputRatio)
            If Me._resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / Me._resultBase1.OutsideInput
            End If

            ' The input-ratio cap uses the same load and wet-bulb conditions as the capacity cap,
            ' but it does not test calcSubCapaRaito > 0.
            If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso Me._parent.InsideTemperature.CoolWB < 19 Then
                Dim forSearchRatio As Decimal
                forSearchRatio = .InputRatio
                ' If the capacity was capped, the input ratio is forced to the cap value.
                ' Otherwise it becomes the smaller of the computed ratio and calcSubInputRaito.
                If tempValCapacity >= calcSubCapaRaito Then
                    forSearchRatio = calcSubInputRaito
                End If
                If forSearchRatio <= calcSubInputRaito Then
                    .InputRatio = forSearchRatio
                Else
                    .InputRatio = calcSubInputRaito
                End If
            End If

            ' COP divides the uncorrected capacity by base1 input scaled by the possibly capped
            ' input ratio. When that product is zero, COP keeps its previous value.
            If Me._resultBase1.OutsideInput * .InputRatio <> 0 Then
                .COP = (Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._beforeRevisionCapacityRatio) / (Me._resultBase1.OutsideInput * .InputRatio)
            End If

        End With
    End Sub


    ''' <summary>
    ''' Returns True on every path. The outputs are delivered through _inputRatio, _capacityRatio,
    ''' _COP and _reviceInputRatio.
    ''' </summary>
    Private Function Calculation_Oce7capa2way() As Boolean
        Dim result As Boolean

        ' Load above 100% sets all four outputs to zero and skips every calculation.
        If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 Then

            ' 負荷率100%超は計算しない
            ' 2次修正箇所
            Me._inputRatio = 0
            Me._capacityRatio = 0
            Me._COP = 0
            Me._reviceInputRatio = 0
            result = True

        Else

            ' Converts the percentage to a fraction. For example, 75 becomes 0.75, which every
            ' later scaling step uses.
            Me._forCalcCapacityRatio = Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits
            Me._forCalcCapacityRatio /= 100

            Dim resultOutdoorUnit As PACResultOutdoorUnit
            ' Three separate result rows are created per unit, one each for base1, base2 and the
            ' final result, so each stage writes its own per-unit values.
            For Each outdoorUnit As PACOutdoorUnit In Me._parent.OutdoorUnits
                resultOutdoorUnit = New PACResultOutdoorUnit
                resultOutdoorUnit.OutdoorUnit = outdoorUnit
                Me._resultBase1.OutdoorUnitResults.Add(resultOutdoorUnit)

                resultOutdoorUnit = New PACResultOutdoorUnit
                resultOutdoorUnit.OutdoorUnit = outdoorUnit
                Me._resultBase2.OutdoorUnitResults.Add(resultOutdoorUnit)

                resultOutdoorUnit = New PACResultOutdoorUnit
                resultOutdoorUnit.OutdoorUnit = outdoorUnit
                Me._result.OutdoorUnitResults.Add(resultOutdoorUnit)

            Next

            ' 冷房の場合もQiが使用されているため、先に取得
            If Me._defaultInsideTemperature.CoolWB - 4 <> 0 Then
                ' Qi is the indoor wet-bulb offset by 4, relative to the default. For example, WB
                ' 22 with default 19 gives 18 / 15 = 1.2. When the default is 4, the field keeps
                ' its prior value.
                Me._preCapacityRatioQi = (Me._parent.InsideTemperature.CoolWB - 4) / (Me._defaultInsideTemperature.CoolWB - 4)
            End If

            ' Base1 must be filled first, because the preparation and final steps read its
            ' pressures, temperatures and input.
            Me.CalculationST_Oce7capa2way()

            Dim saveInsideTemperature As Decimal

            ' At exactly 100% load and both default temperatures, the result is the base case
            ' itself, so both ratios are 1 and COP comes from base1.
            If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 _
                    And Me._parent.OutsideTemperature.CoolDB = Me._defaultOutsideTemperature.CoolDB _
                    And Me._parent.InsideTemperature.CoolWB = Me._defaultInsideTemperature.CoolWB Then

                Me._inputRatio = 1
                Me._capacityRatio = 1
                Me._reviceInputRatio = Me._inputRatio
                Me._COP = Me._resultBase1.COP
                result = True

            Else
                ' The parent's indoor wet-bulb is temporarily overwritten below, so it is saved
                ' here and always restored before the second pass.
                saveInsideTemperature = Me._parent.InsideTemperature.CoolWB
                ' 内気WBが温度比初期と異なる場合、温度比初期として1次計算を行う
                If saveInsideTemperature <> Me._defaultInsideTemperature.CoolWB Then
                    ' With a non-default wet-bulb, a first pass at the default wet-bulb runs so
                    ' that its results are present before the pass at the real wet-bulb.
                    Me._parent.InsideTemperature.CoolWB = Me._defaultInsideTemperature.CoolWB
                    Me.CalculationPreparation_Oce7capa2way()
                    Me.CalculationOutsideTemperature35_Oce7capa2way()
                End If

                ' Restoring the wet-bulb before recomputing the _pre* values makes the second pass
                ' use the requested condition.
                Me._parent.InsideTemperature.CoolWB = saveInsideTemperature
                Me.CalculationPreparation_Oce7capa2way()
                Me.CalculationOutsideTemperature35_Oce7capa2way()


                ' At the default outdoor temperature, base2 already holds the answer and the final
                ' routine is not needed.
                If Me._parent.OutsideTemperature.CoolDB = Me._defaultOutsideTemperature.CoolDB Then

                    Me._inputRatio = Me._resultBase2.InputRatio
                    Me._capacityRatio = Me._resultBase2.CapacityRatio
                    Me._COP = Me._resultBase2.COP
                    Me.CalcReviceInputRatio_Oce7capa2way()

                    result = True
                Else
                    Me.CalculationFinal_Oce7capa2way()

                    Me._inputRatio = Me._result.InputRatio
                    Me._capacityRatio = Me._result.CapacityRatio
                    Me._COP = Me._result.COP

                    Me.CalcReviceInputRatio_Oce7capa2way()

                    result = True
                End If

            End If

        End If

        ' result is True on every branch above.
        Return result

    End Function

    ''' <summary>
    ''' Converts _inputRatio into _reviceInputRatio with a cubic fit, then applies an
    ''' outdoor-temperature factor below the default dry-bulb. At exactly 100% load the input ratio
    ''' is copied unchanged.
    ''' </summary>
    Private Sub CalcReviceInputRatio_Oce7capa2way()

        If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 Then
            Me._reviceInputRatio = Me._inputRatio
            Exit Sub
        End If

        Dim resultTemp As Decimal
        resultTemp = 0
        ' The power terms are evaluated in Double and the sum is converted to Decimal on
        ' assignment. For example, an input ratio of 1 gives 0.11862 − 0.41402 + 1.38475 − 0.08917
        ' ≈ 1.0002.
        resultTemp = 0.1186219205 * (Me._inputRatio ^ 3) _
                        - 0.4140193152 * (Me._inputRatio ^ 2) _
                        + 1.3847539233D * Me._inputRatio _
                        - 0.0891683585

        ' At or above the default outdoor dry-bulb, the cubic result is used without a temperature
        ' factor.
        If Me._parent.OutsideTemperature.CoolDB >= Me._defaultOutsideTemperature.CoolDB Then
            Me._reviceInputRatio = resultTemp
            Exit Sub
        End If

        Dim result As Decimal
        result = 0
        ' Above 30 °C the factor is linear in DB. For example, at 30 it gives 0.0074130672 × 30 +
        ' 0.7405426496 ≈ 0.962935, matching the constant below, so the two branches meet at 30.
        If Me._parent.OutsideTemperature.CoolDB > 30 Then
            result = (0.0074130672D * Me._parent.OutsideTemperature.CoolDB _
                        + 0.7405426496D) _
                        * resultTemp
        Else
            result = 0.962934664228612D _
                        * resultTemp
        End If

        Me._reviceInputRatio = result

    End Sub

    ''' <summary>
    ''' Fills _resultBase1 at the default outdoor dry-bulb and indoor wet-bulb, using the whole
    ''' system's rated cooling high and low pressures, rated fan speeds and rated capacity. Its COP
    ''' is rated capacity over compressor plus fan input.
    ''' </summary>
    Private Sub CalculationST_Oce7capa2way()


        With Me._resultBase1

            ' .4.2　空気流量比(AirRatioCapacity)
            .AirRatioCapacity = Me.Formula_AirRateCapacity(Me._defaultOutsideTemperature.CoolDB)
            ' .4.3　外気体積風量(OutsideVolumeWindQuantity)
            .OutsideVolumeWindQuantity = 0
            Dim dictVolumeWindQuantityCapa2way As Dictionary(Of Integer, Decimal)
            dictVolumeWindQuantityCapa2way = New Dictionary(Of Integer, Decimal)

            Dim dataCount As Integer
            dataCount = 1
            For Each data As PACOutdoorUnit In Me._parent.OutdoorUnits
                ' .1　体積風量(VolumeWindQuantity)
                Dim tempVolumeWindQuantity As Decimal = Formula_VolumeWindQuantity(data.CoolFanRPM, data.CoolFanCount, data.HorsePower, Me._parent.CalculationMode)
                dictVolumeWindQuantityCapa2way.Add(dataCount, tempVolumeWindQuantity)
                ' .4.3　外気体積風量(OutsideVolumeWindQuantity)
                .OutsideVolumeWindQuantity += tempVolumeWindQuantity

                dataCount = dataCount + 1
            Next

            ' .4.5　外気質量流量(OutsideMassQuantity)
            If .AirRatioCapacity <> 0 Then
                ' When AirRatioCapacity is zero, base1 mass flow is left unset, and the zero check
                ' in the final step then skips the DeltaTc scaling.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' .4.7　凝縮飽和温度(HighPressureSaturationTemperature)
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.CoolHighPressure)
            ' .4.8　凝縮温度上昇量(ΔTc)
            .DeltaTc = .HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
            ' .4.9　蒸発飽和温度(LowPressureSaturationTemperature)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.CoolLowPressure)
            ' .4.10　蒸発温度冷却量(Δte)
            .DeltaTe = Me._defaultInsideTemperature.CoolWB - .LowPressureSaturationTemperature
            ' .4.11　ΔTC/ΔTe(ΔTcDivideDeltaTe)
            If .DeltaTe <> 0 Then
                ' This ratio is what the final step holds fixed when it moves DeltaTc and DeltaTe
                ' together.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            ' 3.63　高圧圧力飽和温度(HighPressureChangeTemperature)
            .HighPressureSaturationTemperature = Me._defaultOutsideTemperature.CoolDB + .DeltaTc
            Dim saveTc As Decimal
            ' Default DB plus DeltaTc returns the saturation temperature derived from the rated
            ' high pressure, so HighPressure is recomputed from that same temperature.
            saveTc = Me._defaultOutsideTemperature.CoolDB + .DeltaTc
            ' .4.14　圧縮比(Compression Ratio)
            .HighPressure = Me.Formula_HighPressure(saveTc)
            ' Low pressure is recomputed from the saturation temperature rather than taken from
            ' the rated value, so both sides use the same conversion functions.
            .CompressionRatio = (.HighPressure + 0.1D) / (Formula_LowPressure(.LowPressureSaturationTemperature) + 0.1D)
            ' .4.15　圧縮機COP(Comp COP)
            .CompCOP = Me.Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            ' .4.16　圧縮機消費電力(Comp input)
            If .CompCOP <> 0 Then
                ' Full rated capacity is used because base1 represents 100% load.
                .CompInput = Me._parent.WholeOutdoorUnits.CoolRatedCapacity / .CompCOP
            End If
            ' .4.18　室外ファン消費電力(FanKW)
            .FanInput = 0
            Dim dictFanInputCapa2way As Dictionary(Of Integer, Decimal)
            dictFanInputCapa2way = New Dictionary(Of Integer, Decimal)

            dataCount = 1
            For Each data As PACOutdoorUnit In Me._parent.OutdoorUnits
                ' .4.17　台別ファン消費電力(FanInput)
                Dim tempFanInput As Decimal
                tempFanInput = Me.Formula_FanInput(data.CoolFanRPM, data.CoolFanCount, data.HorsePower, Me._parent.CalculationMode)
                dictFanInputCapa2way.Add(dataCount, tempFanInput)

                ' .4.18　室外ファン消費電力(FanKW)
                .FanInput += tempFanInput
                dataCount = dataCount + 1
            Next

            ' .4.20　室外機消費電力(OutsideInput)
            .OutsideInput = .CompInput + .FanInput
            ' .4.22　COP
            If .OutsideInput <> 0 Then
                ' When the total input is zero, base1 COP keeps its previous value.
                .COP = Me._parent.WholeOutdoorUnits.CoolRatedCapacity / .OutsideInput
            End If
        End With

    End Sub

    ''' <summary>
    ''' Derives the _pre* fields from _resultBase1, Qi and the load fraction for the current indoor
    ''' wet-bulb. It must run after CalculationST_Oce7capa2way and before the outdoor-temperature
    ''' steps.
    ''' </summary>
    Private Sub CalculationPreparation_Oce7capa2way()
        ' 事前準備（内部）

        ' 冷房削り込みの計算

        Dim saveCapacityRatioQi As Decimal
        ' 3.3　Qi（CapacityRatioQi)
        If Me._defaultInsideTemperature.CoolWB - 4 <> 0 Then
            ' Recomputed for the current wet-bulb, because Calculation_Oce7capa2way may have
            ' changed it between calls.
            saveCapacityRatioQi = (Me._parent.InsideTemperature.CoolWB - 4) / (Me._defaultInsideTemperature.CoolWB - 4)
            Me._preCapacityRatioQi = saveCapacityRatioQi
        End If

        ' Expected capacity scales rated capacity by both Qi and load. For example, rated 28 with
        ' Qi 1.2 and load 0.5 gives 16.8.
        Me._preCapacity = Me._parent.WholeOutdoorUnits.CoolRatedCapacity _
            * Me._preCapacityRatioQi _
            * Me._forCalcCapacityRatio
        ' Scales base1's condensing temperature above 35 by Qi × load. For example, base1 45 with
        ' a factor of 0.5 gives 10 × 0.5 + 35 = 40.
        Me._preHighPressureSaturationTemperature = (Me._resultBase1.HighPressureSaturationTemperature - 35) _
            * Me._preCapacityRatioQi _
            * Me._forCalcCapacityRatio _
            + 35
        Me._preHighPressure = Me.Formula_HighPressure(Me._preHighPressureSaturationTemperature)
        ' The evaporating temperature sits below the wet-bulb by base1's gap from 19, scaled by Qi
        ' × load. For example, WB 19, base1 9 and a factor of 0.5 give 19 − 5 = 14.
        Me._preLowPressureSaturationTemperature = (Me._parent.InsideTemperature.CoolWB _
                - ((19 - Me._resultBase1.LowPressureSaturationTemperature) _
                * Me._preCapacityRatioQi _
                * Me._forCalcCapacityRatio))
        Me._preLowPressure = Formula_LowPressure(Me._preLowPressureSaturationTemperature)
        ' The line after this sets the high pressure that makes (HP + 0.1) / (_preLowPressure +
        ' 0.1) exactly 2.1. The final step uses it as a floor on high pressure.
        Me._preOutsideInput = Me._resultBase1.OutsideInput * Me._parent.PiRatio
        ' 2次修正
        Me._preHighPressure_Ratio2point1 = 2.1D * (Me._preLowPressure + 0.1D) - 0.1D
    End Sub

#End Region

End Class
