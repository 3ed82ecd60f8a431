' Works out the cooling capacity ratio, input ratio and COP for a VRF-only system at the given
' indoor and outdoor temperatures, scaling each from a rated baseline. Calculation_Ux6vrf runs the
' steps in order. It sets _forCalcCapacityRatio, gives every outdoor unit an entry in
' _resultBase1, _resultBase2 and _result, and fills _resultBase1 at the default temperatures
' through CalculationST_Ux6vrf. It may run a sub calculation at an indoor wet bulb of 19, then
' fills the _pre* fields through CalculationPreparation_Ux6vrf before the 35-degree and final
' steps. The order matters, because each step reads the result set and _pre* fields written by the
' step before it. CalculationFinal_Uxkr5vrf is a final step that reads the same _resultBase1,
' _resultBase2 and _pre* state and writes _result.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase
    ''' <summary>
    ''' 計算最終処理（VRFのみと室内冷房能力比率 100%以下）
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculationFinal_Uxkr5vrf(calcSubCapaRaito As Decimal, calcSubInputRaito As Decimal)
        ' The air value at the actual outdoor dry bulb turns the summed fan volume into a mass
        ' quantity here, and the final volume is later rebuilt by multiplying back by the same
        ' value; when it is zero, the mass quantity keeps whatever value the result already held.
        Me._result.AirRatioCapacity = Me.Formula_AirRateCapacity(Me._parent.OutsideTemperature.CoolDB)
        Me._result.OutsideVolumeWindQuantity = Decimal.Zero
        For Each o As PACResultOutdoorUnit In Me._result.OutdoorUnitResults
            ' Each unit's volume comes from its rated cool fan RPM, so these per-unit values can
            ' later be rescaled in proportion to the corrected mass quantity.
            o.VolumeWindQuantity = Me.Formula_VolumeWindQuantity(o.OutdoorUnit.CoolFanRPM, o.OutdoorUnit.CoolFanCount, o.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            Me._result.OutsideVolumeWindQuantity += o.VolumeWindQuantity
        Next
        If Me._result.AirRatioCapacity <> Decimal.Zero Then
            Me._result.OutsideMassQuantity = Me._result.OutsideVolumeWindQuantity / Me._result.AirRatioCapacity
        End If
        ' DeltaTc shrinks as airflow grows relative to the rated airflow, e.g. preHPST 47, default
        ' DB 35, mass ratio 1.2 gives 12 / 1.2 = 10; if either mass is zero, DeltaTc keeps its
        ' prior value.
        If Me._result.OutsideMassQuantity <> Decimal.Zero And Me._resultBase1.OutsideMassQuantity <> Decimal.Zero Then
            Me._result.DeltaTc = (Me._preHighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB) / (Me._result.OutsideMassQuantity / Me._resultBase1.OutsideMassQuantity)
        End If
        Me._result.DeltaTe = Me._parent.InsideTemperature.CoolWB - Me._preLowPressureSaturationTemperature
        If Me._result.DeltaTe <> Decimal.Zero Then
            ' DeltaTc/DeltaTe is kept so that later steps can rescale DeltaTe whenever DeltaTc
            ' moves, holding this proportion fixed.
            Me._result.DeltaTcDivideDeltaTe = Me._result.DeltaTc / Me._result.DeltaTe
        End If
        '室内外温度からの高圧は、高圧飽和温度からの算出と比較して検算して選択する
        Me._result.HighPressureSaturationTemperature = (Me._parent.OutsideTemperature.CoolDB + Me._result.DeltaTc)
        ' First-pass condensing temperature, held for the low-side F2WAY adjustment further down.
        Dim highTemp As Decimal = Me._result.HighPressureSaturationTemperature
        Me._result.HighPressure = Me.Formula_HighPressure(Me._result.HighPressureSaturationTemperature)
        ' Both pressures get the same 0.1 offset before dividing; the guard only stops a zero
        ' denominator, and otherwise the ratio keeps its earlier value.
        If Me._preLowPressure + 0.1D <> Decimal.Zero Then
            Me._result.CompressionRatio = (Me._result.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
        End If
        Me._result.CompCOP = Me.Formula_CompCOP(Me._result.CompressionRatio, Me._parent.CalculationMode)
        If Me._result.CompCOP <> Decimal.Zero Then
            ' This first estimate uses the prepared capacity (rated capacity times Qi and the
            ' capacity ratio) rather than the rated capacity.
            Me._result.CompInput = Me._preCapacity / Me._result.CompCOP
        End If
        'ファン
        Me._result.FanInput = Decimal.Zero
        For Each o As PACResultOutdoorUnit In Me._result.OutdoorUnitResults
            o.FanInput = Me.Formula_FanInput(o.OutdoorUnit.CoolFanRPM, o.OutdoorUnit.CoolFanCount, o.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            Me._result.FanInput += o.FanInput
        Next
        Me._result.OutsideInput = Me._result.CompInput + Me._result.FanInput
        ' The input ratio is relative to the rated baseline input of _resultBase1.
        If Me._resultBase1.OutsideInput <> Decimal.Zero Then
            Me._result.InputRatio = Me._result.OutsideInput / Me._resultBase1.OutsideInput
        End If
        '室内冷房能力比率 100%以下 室外20℃のCOPの検算が必要な場合(高圧がP=高圧力*1.68－0.1)
        If Me._result.HighPressure < Me._preHighPressure_Ratio2point1 Then
            Me._result.HighPressure = Me._preHighPressure_Ratio2point1
        End If
        '制御値を保存する
        Me._result.SaveHighPressure = Me._result.HighPressure
        If Me._preLowPressure + 0.1D <> Decimal.Zero Then
            Me._result.CompressionRatio = (Me._result.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
        End If
        '室外2機分の凝縮を行う際に必要な高圧飽和温度
        Me._result.HighPressureSaturationTemperature = Me.Formula_HighPressureSaturationTemperature(Me._result.HighPressure)
        'calc
        Dim calcOutSideTemp As Decimal = Me._parent.OutsideTemperature.CoolDB + Me._result.DeltaTc
        ' Snapshot used by the following blocks to detect whether any adjustment moved the
        ' condensing temperature.
        Dim calcHighPressureSaturationTemperature As Decimal = Me._result.HighPressureSaturationTemperature
        If Me._result.DeltaTc <> Decimal.Zero And Me._result.DeltaTe <> Decimal.Zero Then
            Dim keepHighPressureRatio As Decimal = Me._result.CompressionRatio
            ' Only when compressor input exceeds the prepared compressor input is the ratio
            ' re-solved, against the rated capacity scaled by _forCalcCapacityRatio.
            If Me._result.CompInput > Me._preCompInput Then
                Me._result.CompressionRatio = CDec(Me.Calculation_CompressionRatioUnder130Percent(Me._parent.OutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB,
                            Me._result.DeltaTc, Me._result.DeltaTe, Me._resultBase1.DeltaTe,
                            calcOutSideTemp,
                            Me._preLowPressureSaturationTemperature,
                            Me._preCompInput, Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio))
            End If
            ' The flowchart recomputes the condensing temperature only when the re-solve actually
            ' changed the ratio.
            If Me._result.CompressionRatio <> keepHighPressureRatio Then
                Me._result.HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature(Me._parent.OutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB,
                                                                                                    Me._result.DeltaTc, Me._result.DeltaTe, Me._result.HighPressureSaturationTemperature,
                                                                                                    Me._preLowPressureSaturationTemperature, Me._result.CompressionRatio)
            End If
        End If
        If Me._result.HighPressureSaturationTemperature <> calcHighPressureSaturationTemperature Then
            ' DeltaTc tracks a moved condensing temperature so that outdoor DB plus DeltaTc still
            ' equals it.
            Me._result.DeltaTc = Me._result.HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB
        End If
        If Me._result.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            ' Keeps DeltaTc/DeltaTe fixed, e.g. DeltaTc 12 with a kept ratio of 1.5 gives DeltaTe
            ' 8, and the evaporating temperature is then wet bulb minus 8.
            Me._result.DeltaTe = Me._result.DeltaTc / Me._result.DeltaTcDivideDeltaTe
        End If
        Me._result.LowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - Me._result.DeltaTe
        Me._result.HighPressure = Me.Formula_HighPressure(Me._result.HighPressureSaturationTemperature)
        ' Pressure before the F2WAY adjustments, used by both F2WAY calls and by the MaxPressure
        ' tests.
        Dim baseHighPressure As Decimal = Me._result.HighPressure
        Me._result.LowPressure = Me.Formula_LowPressure(Me._result.LowPressureSaturationTemperature)
        Me._result.CompressionRatio = (Me._result.HighPressure + 0.1D) / (Me._result.LowPressure + 0.1D)
        '室内機電力比率を掛け合わせた時の高圧飽和温度を求める
        Me._result.HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature_F2WAY(baseHighPressure, Me._result.HighPressureSaturationTemperature)
        ' Compared with the snapshot taken before any adjustment, not with the value just before
        ' F2WAY.
        If Me._result.HighPressureSaturationTemperature <> calcHighPressureSaturationTemperature Then
            Me._result.DeltaTc = Me._result.HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB
        End If
        If Me._result.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            Me._result.DeltaTe = Me._result.DeltaTc / Me._result.DeltaTcDivideDeltaTe
        End If
        Me._result.LowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - Me._result.DeltaTe
        Me._result.HighPressure = Me.Formula_HighPressure(Me._result.HighPressureSaturationTemperature)
        Me._result.LowPressure = Me.Formula_LowPressure(Me._result.LowPressureSaturationTemperature)
        Me._result.CompressionRatio = (Me._result.HighPressure + 0.1D) / (Me._result.LowPressure + 0.1D)
        '室内機電力比率を掛け合わせた時の低圧飽和温度を求める
        Me._result.LowPressureSaturationTemperature = Me.Flowchart_LowPressureSaturationTemperature_F2WAY(baseHighPressure, Me._result.HighPressureSaturationTemperature,
                                                                                                          Me._result.LowPressureSaturationTemperature, highTemp)
        ' With the F2WAY-adjusted low side, low pressure and ratio are rederived, and DeltaTe
        ' comes straight from wet bulb; the DeltaTc/DeltaTe proportion is then refreshed, set to
        ' zero when DeltaTe is zero.
        Me._result.LowPressure = Me.Formula_LowPressure(Me._result.LowPressureSaturationTemperature)
        Me._result.CompressionRatio = (Me._result.HighPressure + 0.1D) / (Me._result.LowPressure + 0.1D)
        Me._result.DeltaTe = Me._parent.InsideTemperature.CoolWB - Me._result.LowPressureSaturationTemperature
        Me._result.DeltaTcDivideDeltaTe = If(Me._result.DeltaTe = Decimal.Zero, Decimal.Zero, Me._result.DeltaTc / Me._result.DeltaTe)
        '室内機電力比率を掛け合わせた時の圧縮比を求める
        If baseHighPressure >= Me._parent.MaxPressure Then
            '最大圧力に到達している場合
            Me._result.CompressionRatio = CDec(Me.Calculation_CompressionRatioUnder130Percent(Me._parent.OutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB,
                                                                                                Me._result.DeltaTc, Me._result.DeltaTe, Me._resultBase1.DeltaTe,
                                                                                                Me._result.HighPressureSaturationTemperature, Me._result.LowPressureSaturationTemperature,
                                                                                                Me._preCompInput, Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio))
        End If
        ' Both this block and the one above it run only when the pre-F2WAY pressure reached
        ' MaxPressure; the ratio re-solved above drives the flowchart here, and DeltaTc follows if
        ' the temperature moves.
        If baseHighPressure >= Me._parent.MaxPressure Then  '最高許容圧力を超えているばあい
            Dim preHighPressureSaturationTemperature As Decimal = Me._result.HighPressureSaturationTemperature
            Me._result.HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature(Me._parent.OutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB,
                                                                        Me._result.DeltaTc, Me._result.DeltaTe, Me._result.HighPressureSaturationTemperature,
                                                                        Me._result.LowPressureSaturationTemperature, Me._result.CompressionRatio)
            If Me._result.HighPressureSaturationTemperature <> preHighPressureSaturationTemperature Then
                Me._result.DeltaTc = Me._result.HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB
            End If
        End If
        ' DeltaTe is rescaled once more from the final DeltaTc, and is zero if the proportion is
        ' zero.
        If Me._result.DeltaTcDivideDeltaTe <> Decimal.Zero Then
            Me._result.DeltaTe = Me._result.DeltaTc / Me._result.DeltaTcDivideDeltaTe
        Else
            Me._result.DeltaTe = Decimal.Zero
        End If
        '容量比計算
        If Me._forCalcCapacityRatio <= 1D Then  ' もともと80%時とかデフォルト温度よりも低い場合-----------
            ' Capacity ratio is the DeltaTe ratio to the rated DeltaTe times the capacity factor,
            ' e.g. 8 / 10 × 0.8 = 0.64; the guard leaves it unchanged when the product is zero.
            If (Me._resultBase1.DeltaTe * Me._forCalcCapacityRatio) <> Decimal.Zero Then
                Me._result.CapacityRatio = (Me._result.DeltaTe / Me._resultBase1.DeltaTe) * Me._forCalcCapacityRatio
            End If
        Else
            ' Above 100%, the capacity factor is applied only when indoor wet bulb is at or above
            ' the default; otherwise the bare DeltaTe ratio is used.
            If Me._parent.InsideTemperature.CoolWB >= Me._defaultInsideTemperature.CoolWB Then
                Me._result.CapacityRatio = (Me._result.DeltaTe / Me._resultBase1.DeltaTe) * Me._forCalcCapacityRatio
            Else
                Me._result.CapacityRatio = (Me._result.DeltaTe / Me._resultBase1.DeltaTe)
            End If
        End If
        ' Kept before the caps and derating below, and used as the capacity in the COP at the end.
        Me._beforeRevisionCapacityRatio = Me._result.CapacityRatio
        '100%での値
        Dim tempcapacityRatio As Decimal = Me._beforeRevisionCapacityRatio * Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100D
        ' tempcapacityRatio scales by the indoor ratio percent, e.g. 0.9 × 120 / 100 = 1.08; with
        ' a positive sub-calculation result, the capacity ratio is capped at that sub value.
        If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D AndAlso Me._parent.InsideTemperature.CoolWB < 19D AndAlso calcSubCapaRaito > Decimal.Zero Then
            If tempcapacityRatio >= calcSubCapaRaito Then
                Me._result.CapacityRatio = calcSubCapaRaito
            Else
                Me._result.CapacityRatio = tempcapacityRatio
            End If
        End If
        Dim outdoorHorsePower As Decimal = 0D
        For Each calcOutdoorUnit As PACOutdoorUnit In Me._parent.OutdoorUnits
            outdoorHorsePower += calcOutdoorUnit.HorsePower
        Next
        If outdoorHorsePower <> 8D Then
            If Me._parent.OutsideTemperature.CoolDB >= 43D Then
                ' Hot-weather derating is quadratic above 43, e.g. DB 45 gives 1 − 0.006 × 4 =
                ' 0.976, computed in Double and converted back to Decimal.
                Dim returnValue As Decimal = CDec(Me._result.CapacityRatio * (1.0 - 0.006 * ((Me._parent.OutsideTemperature.CoolDB - 43D) ^ 2)))
                Me._result.CapacityRatio = returnValue
            End If
        End If
        Me._result.DeltaT = Me._result.HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB
        ' Mass quantity before correction, the base for rescaling each unit's airflow below.
        Dim tempOutsideMassQuantity As Decimal = Me._result.OutsideMassQuantity
        '高圧上限の補正をかける
        If Me._result.SaveHighPressure <= Me._preHighPressure_Ratio2point1 Then   '制御値で判定する
            ' Applies when the saved pressure is at or under the 1.68-ratio floor: mass scales
            ' inversely with DeltaT, e.g. base mass 10, base DeltaT 12, DeltaT 15 gives 8.
            Me._result.OutsideMassQuantity = Me._resultBase2.OutsideMassQuantity * (Me._resultBase2.DeltaT / Me._result.DeltaT)
        End If
        Me._result.OutsideVolumeWindQuantity = Me._result.OutsideMassQuantity * Me._result.AirRatioCapacity
        Dim header As Integer = 1
        For Each o As PACResultOutdoorUnit In Me._result.OutdoorUnitResults
            ' Each unit keeps its share of the first-pass volume, scaled by corrected mass over
            ' uncorrected mass; its fan RPM is then derived back from that airflow.
            o.WindQuantity = (o.VolumeWindQuantity * Me._result.OutsideMassQuantity) / tempOutsideMassQuantity
            o.FanRPM = Me.Formula_FanRPM(o.WindQuantity, o.OutdoorUnit.CoolFanCount, o.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            header += 1
        Next
        Me._result.CompCOP = Me.Formula_CompCOP(Me._result.CompressionRatio, Me._parent.CalculationMode)
        If Me._result.CompCOP <> Decimal.Zero Then
            ' Compressor input now uses the rated capacity times the capped and derated capacity
            ' ratio.
            Me._result.CompInput = Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._result.CapacityRatio / Me._result.CompCOP
        End If
        'ファン
        Me._result.FanInput = Decimal.Zero
        For Each o As PACResultOutdoorUnit In Me._result.OutdoorUnitResults
            ' Fan input now uses the recomputed RPM instead of the rated RPM used in the first
            ' pass.
            o.FanInput = Me.Formula_FanInput(o.FanRPM, o.OutdoorUnit.CoolFanCount, o.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            Me._result.FanInput += o.FanInput
        Next
        Me._result.OutsideInput = Me._result.CompInput + Me._result.FanInput
        If Me._resultBase1.OutsideInput <> Decimal.Zero Then
            Me._result.InputRatio = Me._result.OutsideInput / Me._resultBase1.OutsideInput
        End If
        '100%での値
        If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D AndAlso Me._parent.InsideTemperature.CoolWB < 19D Then
            ' If capacity reached the sub-calculation cap, the sub input ratio is taken; otherwise
            ' the smaller of the current and sub input ratios is used.
            Dim inputRatio2 As Decimal = Me._result.InputRatio
            If tempcapacityRatio >= calcSubCapaRaito Then
                inputRatio2 = calcSubInputRaito
            End If
            If inputRatio2 <= calcSubInputRaito Then
                Me._result.InputRatio = inputRatio2
            Else
                Me._result.InputRatio = calcSubInputRaito
            End If

        End If
        If Me._resultBase1.OutsideInput * Me._result.InputRatio <> Decimal.Zero Then
            ' COP divides the pre-revision capacity by the revised input, both expressed against
            ' the rated baseline.
            Me._result.COP = (Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._beforeRevisionCapacityRatio) / (Me._resultBase1.OutsideInput * Me._result.InputRatio)
        End If
    End Sub
    ''' <summary>
    ''' VRFのみのとき
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Calculation_Ux6vrf() As Boolean
        '①計算能力比率=室内冷房能力比率[%]/100
        Me._forCalcCapacityRatio = Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits
        ' Indoor ratios above 130 are clamped to 130 before scaling.
        If Me._forCalcCapacityRatio > 130D Then
            'おかしいので130に戻す
            Me._forCalcCapacityRatio = 130D
        End If
        If Me._forCalcCapacityRatio > 100D Then
            ' Above 100, only a quarter of the excess counts, e.g. 120 becomes 105 and 130 becomes
            ' 107.5, which is 1.075 after the division below.
            Me._forCalcCapacityRatio = CDec((0.25 * CDbl(Me._forCalcCapacityRatio)) + 75.0)
        End If
        Me._forCalcCapacityRatio /= 100D
        'VRFのとき
        For Each calcOutdoorUnit As PACOutdoorUnit In Me._parent.OutdoorUnits
            ' Each outdoor unit gets its own entry in all three result sets, in the same order, so
            ' every later step can loop over the sets in parallel.
            Dim r1 As New PACResultOutdoorUnit()
            r1.OutdoorUnit = calcOutdoorUnit
            Me._resultBase1.OutdoorUnitResults.Add(r1)
            Dim r2 As New PACResultOutdoorUnit()
            r2.OutdoorUnit = calcOutdoorUnit
            Me._resultBase2.OutdoorUnitResults.Add(r2)
            Dim r As New PACResultOutdoorUnit()
            r.OutdoorUnit = calcOutdoorUnit
            Me._result.OutdoorUnitResults.Add(r)
        Next
        If Me._defaultInsideTemperature.CoolWB - 4D <> Decimal.Zero Then
            ' Qi is the ratio of wet bulb above 4 to the default wet bulb above 4, e.g. 23 against
            ' 27 gives 19 / 23 ≈ 0.826; it stays unchanged if the default is 4.
            Me._preCapacityRatioQi = (Me._parent.InsideTemperature.CoolWB - 4D) / (Me._defaultInsideTemperature.CoolWB - 4D)
        End If
        '②運転②（前処理）：圧力比1.6未満の処理
        Me.CalculationST_Ux6vrf()
        ' At exactly 100% and both default temperatures, the rated baseline is the answer and the
        ' later steps are skipped.
        If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100D AndAlso Me._parent.OutsideTemperature.CoolDB = Me._defaultOutsideTemperature.CoolDB AndAlso Me._parent.InsideTemperature.CoolWB = Me._defaultInsideTemperature.CoolWB Then
            '基準運転条件（室外=35℃/室内=27℃ VRFのみ100%)時は、条件のみで処理を抜ける
            Me._inputRatio = 1D
            Me._capacityRatio = 1D
            Me._COP = Me._resultBase1.COP
            Return True
        End If
        Dim calcSubCapaRaito As Decimal = 0D
        Dim calcSubInputRaito As Decimal = 0D
        If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D AndAlso Me._parent.InsideTemperature.CoolWB < Me._defaultInsideTemperature.CoolWB Then
            ' The sub calculation reruns with indoor wet bulb forced to 19 and heat ratio zero;
            ' its pre-revision capacity ratio and input ratio become the caps used in the final
            ' step.
            Dim calcSub As New PACCalculation(Me._parent)
            calcSub.InsideTemperature.CoolWB = 19D
            calcSub.CalculationMode = PACCalculation.PACCalculationModeKeys.Ux6vrf
            calcSub.HeatCapacityRatioIndoorAndOutdoorUnits = Decimal.Zero
            Try
                If calcSub.StartCalculation() Then
                    calcSubCapaRaito = calcSub.Cool.BeforeRevisionCapacityRatio
                    calcSubInputRaito = calcSub.Cool._inputRatio
                End If
            Catch ex As Exception
                ' Any exception in the sub calculation makes the whole calculation report failure.
                Return False
            End Try
        End If
        '③運転③（基本情報+前処理）：圧力比1.6未満の計算で計算した結果を利用する
        Me.CalculationPreparation_Ux6vrf()
        '④運転④（基本情報+前処理）：圧力比1.6末満の計算で計算した結果を利用する35℃時の計算を行う
        Me.CalculationOutsideTemperature35_Ux6vrf(calcSubCapaRaito, calcSubInputRaito)
        ' At the default outdoor temperature, the _resultBase2 values filled by the 35-degree step
        ' are returned without running the final step.
        If Me._parent.OutsideTemperature.CoolDB = Me._defaultOutsideTemperature.CoolDB Then
            Me._inputRatio = Me._resultBase2.InputRatio
            Me._capacityRatio = Me._resultBase2.CapacityRatio
            Me._COP = Me._resultBase2.COP
            Return True
        End If
        '⑥計算最終処理
        Me.CalculationFinal_Ux6vrf(calcSubCapaRaito, calcSubInputRaito)
        ' The ratios and COP published on the instance come from _result only when the final step
        ' has run.
        Me._inputRatio = Me._result.InputRatio
        Me._capacityRatio = Me._result.CapacityRatio
        Me._COP = Me._result.COP
        Return True
    End Function
    ''' <summary>
    ''' VRFのときの
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculationST_Ux6vrf()
        ' The baseline is worked at the default temperatures and the rated pressures of the whole
        ' outdoor unit set.
        Me._resultBase1.AirRatioCapacity = Me.Formula_AirRateCapacity(Me._defaultOutsideTemperature.CoolDB)
        Me._resultBase1.OutsideVolumeWindQuantity = Decimal.Zero
        Dim tempVolumeWindQuantity As New Dictionary(Of Integer, Decimal)
        Dim indexCalcVolumeWindQuantity As Integer = 1
        For Each o As PACOutdoorUnit In Me._parent.OutdoorUnits
            Dim volumeWindQuantity As Decimal = Me.Formula_VolumeWindQuantity(o.CoolFanRPM, o.CoolFanCount, o.HorsePower, Me._parent.CalculationMode)
            tempVolumeWindQuantity.Add(indexCalcVolumeWindQuantity, volumeWindQuantity)
            Me._resultBase1.OutsideVolumeWindQuantity += volumeWindQuantity
            indexCalcVolumeWindQuantity += 1
        Next
        For index As Integer = 1 To 4
            If tempVolumeWindQuantity.ContainsKey(index) Then
                'ツールチップ用データ
            End If
        Next
        Dim test2 As Double = CType(Me._resultBase1.OutsideMassQuantity, Double)
        If Me._resultBase1.AirRatioCapacity <> Decimal.Zero Then
            ' Mass quantity stays unchanged if the air value is zero.
            Me._resultBase1.OutsideMassQuantity = Me._resultBase1.OutsideVolumeWindQuantity / Me._resultBase1.AirRatioCapacity
        End If
        '定格基準運転
        Dim eerOutside As Decimal = Me._defaultOutsideTemperature.CoolDB + Me._resultBase1.DeltaTc
        ' Condensing temperature comes from the rated high pressure, so DeltaTc is its rise over
        ' the default outdoor DB.
        Me._resultBase1.HighPressureSaturationTemperature = Me.Formula_HighPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.CoolHighPressure)
        Me._resultBase1.DeltaTc = Me._resultBase1.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
        Me._resultBase1.LowPressureSaturationTemperature = Me.Formula_LowPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.CoolLowPressure)
        ' Evaporating temperature comes from the rated low pressure, and DeltaTe is the default
        ' wet bulb minus it.
        Me._resultBase1.DeltaTe = Me._defaultInsideTemperature.CoolWB - Me._resultBase1.LowPressureSaturationTemperature
        If Me._resultBase1.DeltaTe <> Decimal.Zero Then
            Me._resultBase1.DeltaTcDivideDeltaTe = Me._resultBase1.DeltaTc / Me._resultBase1.DeltaTe
        End If
        Me._resultBase1.HighPressureSaturationTemperature = (Me._defaultOutsideTemperature.CoolDB + Me._resultBase1.DeltaTc)
        eerOutside = Me._defaultOutsideTemperature.CoolDB + Me._resultBase1.DeltaTc
        Me._resultBase1.HighPressure = Me.Formula_HighPressure(eerOutside)
        ' Compression ratio uses the same 0.1 offset on both pressures as the other steps.
        Me._resultBase1.CompressionRatio = (Me._resultBase1.HighPressure + 0.1D) / (Me.Formula_LowPressure(Me._resultBase1.LowPressureSaturationTemperature) + 0.1D)
        Me._resultBase1.CompCOP = Me.Formula_CompCOP(Me._resultBase1.CompressionRatio, Me._parent.CalculationMode)
        If Me._resultBase1.CompCOP <> Decimal.Zero Then
            ' Rated capacity divided by compressor COP gives the baseline compressor input.
            Me._resultBase1.CompInput = Me._parent.WholeOutdoorUnits.CoolRatedCapacity / Me._resultBase1.CompCOP
        End If
        'ファン
        Me._resultBase1.FanInput = Decimal.Zero
        Dim tempFanInput As New Dictionary(Of Integer, Decimal)
        Dim indexFanInput As Integer = 1
        For Each o As PACOutdoorUnit In Me._parent.OutdoorUnits
            Dim fanInput As Decimal = Me.Formula_FanInput(o.CoolFanRPM, o.CoolFanCount, o.HorsePower, Me._parent.CalculationMode)
            tempFanInput.Add(indexFanInput, fanInput)
            Me._resultBase1.FanInput += fanInput
            indexFanInput += 1
        Next
        For index As Integer = 1 To 4
            If tempFanInput.ContainsKey(index) Then
                'ツールチップ用データ
            End If
        Next
        Me._resultBase1.OutsideInput = Me._resultBase1.CompInput + Me._resultBase1.FanInput
        If Me._resultBase1.OutsideInput <> Decimal.Zero Then
            ' Baseline COP is rated capacity over compressor plus fan input; later steps divide by
            ' this OutsideInput to get input ratios.
            Me._resultBase1.COP = Me._parent.WholeOutdoorUnits.CoolRatedCapacity / Me._resultBase1.OutsideInput
        End If
    End Sub
    ''' <summary>
    ''' VRFのときの運転②の前処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculationPreparation_Ux6vrf()
        ' Qi is recomputed from the current indoor wet bulb, as it is in Calculation_Ux6vrf.
        If Me._defaultInsideTemperature.CoolWB - 4D <> Decimal.Zero Then
            Me._preCapacityRatioQi = (Me._parent.InsideTemperature.CoolWB - 4D) / (Me._defaultInsideTemperature.CoolWB - 4D)
        End If
        Me._preCapacity = Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._preCapacityRatioQi * Me._forCalcCapacityRatio
        ' Condensing temperature is scaled about 35, e.g. rated 50, Qi 1, ratio 0.8 gives 15 × 0.8
        ' + 35 = 47.
        Me._preHighPressureSaturationTemperature = (Me._resultBase1.HighPressureSaturationTemperature - 35D) * Me._preCapacityRatioQi * Me._forCalcCapacityRatio + 35D
        Me._preHighPressure = Me.Formula_HighPressure(Me._preHighPressureSaturationTemperature)
        ' The rated gap between 19 and the evaporating temperature is scaled by Qi and subtracted
        ' from the actual wet bulb.
        Me._preLowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - (19D - Me._resultBase1.LowPressureSaturationTemperature) * Me._preCapacityRatioQi
        Me._preLowPressure = Me.Formula_LowPressure(Me._preLowPressureSaturationTemperature)
        Me._preOutsideInput = Me._resultBase1.OutsideInput * Me._parent.PiRatio
        ' The prepared compressor input is the PiRatio-scaled outside input less the rated fan
        ' input.
        Me._preCompInput = Me._preOutsideInput - Me._resultBase1.FanInput
        ' This is the high pressure giving a compression ratio of exactly 1.68 against
        ' _preLowPressure, e.g. 0.9 gives 1.68 × 1.0 − 0.1 = 1.58.
        Me._preHighPressure_Ratio2point1 = 1.68D * (Me._preLowPressure + 0.1D) - 0.1D
    End Sub


End Class
