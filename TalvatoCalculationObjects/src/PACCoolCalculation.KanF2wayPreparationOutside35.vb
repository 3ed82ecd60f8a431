' Computes cooling results for a 2WAY outdoor-unit group in two stages that share the class's
' fields. CalculationPreparation_KanF2way scales the rated result in _resultBase1 by an indoor
' wet-bulb capacity ratio and by _forCalcCapacityRatio, and stores the outcome in the _pre*
' fields. CalculationOutsideTemperature35_KanF2way reads those fields, with no recomputation, and
' fills _resultBase2: air flow, condenser and evaporator ΔT, then several passes that correct the
' compression ratio and the saturation temperatures, and finally capacity ratio, fan speeds,
' inputs, input ratio and COP. The preparation method must run first, because the second method
' reads every _pre* value as already prepared.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "Fields"

    ' --------------------------------
    ' 準備
    ' --------------------------------

    ' --------------------------------
    ' 04の時使うデータ
    ' --------------------------------
#End Region

#Region "2WAY用"
    ''' <summary>
    ''' Builds the prepared values from the rated result. The capacity ratio Qi is (WB−4)/(default
    ''' WB−4), so a current WB of 22 against a default of 19 gives 18/15 = 1.2. Capacity and the
    ''' high saturation temperature's offset from 35 are scaled by Qi × _forCalcCapacityRatio. The
    ''' evaporator gap (19 − rated Te) is scaled by Qi alone.
    ''' </summary>
    Private Sub CalculationPreparation_KanF2way()
        '能力比
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            ' This is skipped when the default WB is exactly 4, and _preCapacityRatioQi then keeps
            ' its earlier value. Example high side: rated 45, Qi 1.2 and ratio 1 give
            ' (45−35)×1.2+35 = 47. Low side: rated Te 9 gives 22 − 10×1.2 = 10.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        ' 能力
        _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        ' 高圧飽和温度
        _preHighPressureSaturationTemperature = _
            (_resultBase1.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _forCalcCapacityRatio + 35

        ' 高圧飽和圧力
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        ' 低圧飽和温度
        _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _
            (19 - _resultBase1.LowPressureSaturationTemperature) * _preCapacityRatioQi

        ' 低圧圧力
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)

        ' 室外入力
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio

        ' コンプ入力
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

        ' 高圧圧力(圧縮比2.1)
        _preHighPressure_Ratio2point1 = 2.1D * (_preLowPressure + 0.1D) - 0.1D
    End Sub
    ''' <summary>
    ''' Fills _resultBase2 through the local result and relies on the _pre* fields set by
    ''' CalculationPreparation_KanF2way. High pressure is floored at the 2.1-ratio pressure, and the
    ''' saturation temperatures then pass through up to three corrections. After each correction ΔTe
    ''' is re-derived from ΔTc through the ratio fixed early on, so the evaporator follows the
    ''' condenser.
    ''' </summary>
    Private Sub CalculationOutsideTemperature35_KanF2way()
        Dim result = _resultBase2

        '準備
        '------------------------------------------------------------------------------
        Dim isWriteConsole As Boolean = False
        ' Every Console block depends on the local isWriteConsole, which is set to False. They
        ' only trace intermediate values and never change the results.
        If isWriteConsole = True Then
            Console.WriteLine("能力比Qi" & vbTab & _preCapacityRatioQi)

            Console.WriteLine("準備：能力" & vbTab & _preCapacity)
            Console.WriteLine("準備：高圧飽和温度" & vbTab & _preHighPressureSaturationTemperature)
            Console.WriteLine("準備：高圧圧力" & vbTab & _preHighPressure)
            Console.WriteLine("準備：低圧飽和温度" & vbTab & _preLowPressureSaturationTemperature)
            Console.WriteLine("準備：低圧圧力" & vbTab & _preLowPressure)
            Console.WriteLine("準備：室外入力" & vbTab & _preOutsideInput)
            Console.WriteLine("準備：コンプ入力" & vbTab & _preCompInput)
            Console.WriteLine("準備：高圧(2.1)" & vbTab & _preHighPressure_Ratio2point1 & vbCrLf)
        End If

        ' 室外温度(乾球)
        Dim outsideTemperatureDryBulb = _defaultOutsideTemperature.CoolDB

        ' 室内温度(湿球)
        Dim insideTemperatureWetBulb = _parent.InsideTemperature.CoolWB

        ' Outside dry bulb comes from the default cooling temperatures, while indoor wet bulb
        ' comes from the parent's current conditions. Every later ΔT is measured against these two
        ' values.
        If isWriteConsole = True Then
            Console.WriteLine(vbCrLf & "**********Result2計算**********")
            Console.WriteLine("室内WB" & vbTab & insideTemperatureWetBulb)

            Console.WriteLine("温度ST時の能力比" & vbTab & _wb19CapacityRatio)
            Console.WriteLine("温度ST時の入力比" & vbTab & _wb19InputRatio & vbCrLf)
        End If

        '■ 空気比容積
        result.AirRatioCapacity = Formula_AirRateCapacity(outsideTemperatureDryBulb)
        If isWriteConsole Then Console.WriteLine("空気比容積" & vbTab & result.AirRatioCapacity)
        '■ 室外風量 (m3/min)
        result.OutsideVolumeWindQuantity = 0D

        ' The total is reset to zero before the loop, so calling again does not add to an earlier
        ' sum. Each unit's volume comes from its rated cooling fan RPM, fan count, horsepower and
        ' the calculation mode.
        For Each item In result.OutdoorUnitResults
            item.VolumeWindQuantity = Formula_VolumeWindQuantity(
                item.OutdoorUnit.CoolFanRPM, item.OutdoorUnit.CoolFanCount,
                item.OutdoorUnit.HorsePower, _parent.CalculationMode)
            result.OutsideVolumeWindQuantity += item.VolumeWindQuantity
        Next
        If isWriteConsole Then Console.WriteLine("室外風量(m3/min)" & vbTab & result.OutsideVolumeWindQuantity)

        '◯ 室外風量(kg/min)
        If result.AirRatioCapacity <> 0 Then
            ' Mass flow is volume divided by specific volume. When the specific volume is zero,
            ' OutsideMassQuantity keeps its previous value.
            result.OutsideMassQuantity = result.OutsideVolumeWindQuantity / result.AirRatioCapacity
        End If
        If isWriteConsole Then Console.WriteLine("室外風量(kg/min)" & vbTab & result.OutsideMassQuantity & vbCrLf)

        '■ ΔT(コンデ)
        result.DeltaT = _preHighPressureSaturationTemperature - outsideTemperatureDryBulb
        If isWriteConsole Then Console.WriteLine("ΔT(コンデ)" & vbTab & result.DeltaT)

        '◯ ΔT(エバ)
        result.DeltaTe = insideTemperatureWetBulb - _preLowPressureSaturationTemperature
        If isWriteConsole Then Console.WriteLine("ΔT(エバ)" & vbTab & result.DeltaTe)

        ' dtc/dte
        If result.DeltaTe <> 0 Then result.DeltaTcDivideDeltaTe = result.DeltaT / result.DeltaTe
        ' The condenser/evaporator ΔT ratio is taken once here from the prepared temperatures. The
        ' passes below reuse it to turn each corrected ΔTc back into a ΔTe. If ΔTe is zero, the
        ' ratio keeps its old value.
        If isWriteConsole Then Console.WriteLine("dtc/dte" & vbTab & result.DeltaTcDivideDeltaTe)

        '● ******************************************************************************
        '● 高圧飽和温度
        '● ******************************************************************************
        'Step 1
        '------------------------------------------------------------------------------

        '高圧飽和温度
        result.HighPressureSaturationTemperature = outsideTemperatureDryBulb + result.DeltaT
        If isWriteConsole = True Then
            Console.WriteLine("高圧飽和温度" & vbTab & result.HighPressureSaturationTemperature)
        End If
        ' 高値保持
        Dim highPressureSaturationTemperature_HoldMax = result.HighPressureSaturationTemperature

        ' 高圧圧力
        result.HighPressure = Formula_HighPressure(result.HighPressureSaturationTemperature)
        ' The first saturation temperature equals the prepared one, since ΔT was derived from it.
        ' highPressureSaturationTemperature_HoldMax keeps it because the result field is
        ' overwritten later. It feeds the under-130% correction and is the divisor when Te is
        ' scaled at max pressure.
        If isWriteConsole = True Then
            Console.WriteLine("高圧圧力" & vbTab & result.HighPressure)
        End If
        '-----------------------------
        ' 2-1
        '-----------------------------
        ' 圧縮比
        If _preLowPressure + 0.1D <> 0 Then result.CompressionRatio = (result.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        ' Step 2-1 uses the prepared low pressure: H 2.9 and L 0.9 give (3.0)/(1.0) = 3.0. If
        ' L+0.1 is zero, the ratio keeps whatever result already held.
        If isWriteConsole Then Console.WriteLine("圧縮比" & vbTab & result.CompressionRatio)

        ' コンプCOP
        result.CompCOP = Formula_CompCOP(result.CompressionRatio, _parent.CalculationMode)
        If isWriteConsole Then Console.WriteLine("コンプCOP" & vbTab & result.CompCOP)

        ' コンプ入力
        If result.CompCOP <> 0 Then result.CompInput = _preCapacity / result.CompCOP
        ' This compressor input uses the prepared capacity, not the final capacity ratio. Further
        ' down it is compared with _preCompInput to decide whether the compression ratio is
        ' recalculated.
        If isWriteConsole Then Console.WriteLine("コンプ入力" & vbTab & result.CompInput)

        ' ファン入力
        result.FanInput = 0D
        ' Fan input uses the rated cooling fan RPM at this step. It is recomputed later from the
        ' adjusted RPMs.
        For Each item In result.OutdoorUnitResults
            item.FanInput = Formula_FanInput(
                    item.OutdoorUnit.CoolFanRPM, item.OutdoorUnit.CoolFanCount,
                    item.OutdoorUnit.HorsePower, _parent.CalculationMode)
            result.FanInput += item.FanInput
        Next

        If isWriteConsole Then Console.WriteLine("ファン入力(全体)" & vbTab & result.FanInput)

        '室外入力
        result.OutsideInput = result.CompInput + result.FanInput
        If isWriteConsole = True Then
            Console.WriteLine("室外入力" & vbTab & result.OutsideInput)
        End If

        ' 入力比
        If Not _resultBase1.OutsideInput = 0 Then result.InputRatio = result.OutsideInput / _resultBase1.OutsideInput
        ' The step 2-1 input ratio is taken against the rated outside input and skipped when that
        ' input is zero. The final branch near the end may overwrite it.
        If isWriteConsole Then Console.WriteLine("入力比" & vbTab & result.InputRatio & vbCrLf)

        '-----------------------------
        ' 2-2
        '-----------------------------
        '高圧圧力(圧縮比2.1補正)
        If result.HighPressure < _preHighPressure_Ratio2point1 Then
            ' High pressure is not allowed below the pressure that gives compression ratio 2.1
            ' with the prepared low pressure. With a prepared low pressure of 0.9 the floor is
            ' 2.0, so 1.8 becomes 2.0. SaveHighPressure keeps this floored value for the mass-flow
            ' check further down.
            result.HighPressure = _preHighPressure_Ratio2point1
        End If
        If isWriteConsole = True Then
            Console.WriteLine("高圧圧力(圧縮比2.1補正)" & vbTab & result.HighPressure)
        End If
        ' 高圧圧力保持
        result.SaveHighPressure = result.HighPressure

        '圧縮比 
        If _parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> 0 Then result.CompressionRatio = (result.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        If isWriteConsole Then Console.WriteLine("圧縮比ここまで" & vbTab & result.CompressionRatio)
        ' This records the ratio after the floor. The flowchart correction further down runs only
        ' if the under-130% recalculation changes it.
        Dim hc2point1_CompressionRatio = result.CompressionRatio

        '◯ 高圧飽和温度
        If Not insideTemperatureWetBulb = _defaultInsideTemperature.CoolWB Then
            ' At exactly the default WB, the saturation temperature stays at outside DB + ΔT, even
            ' if the floor raised the pressure.
            result.HighPressureSaturationTemperature = _
                Formula_HighPressureSaturationTemperature(result.HighPressure)
        End If
        If isWriteConsole = True Then
            Console.WriteLine("高圧飽和温度" & vbTab & result.HighPressureSaturationTemperature)
        End If
        ' 値保持
        Dim hc2point1_highPressureSaturationTemperature = result.HighPressureSaturationTemperature

        ' 圧縮比(補正)
        If result.DeltaT <> 0 And result.DeltaTe <> 0 Then
            ' The compression ratio is recalculated only when both ΔTs are nonzero and this step's
            ' compressor input exceeds the prepared compressor input. It uses the first held
            ' saturation temperature and the prepared Te, not the floored values.
            If result.CompInput > _preCompInput Then
                result.CompressionRatio = Calculation_CompressionRatioUnder130Percent(
                    outsideTemperatureDryBulb, insideTemperatureWetBulb, result.DeltaT, result.DeltaTe,
                    _resultBase1.DeltaTe, highPressureSaturationTemperature_HoldMax, _preLowPressureSaturationTemperature, _preCompInput,
                    _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
            End If
        End If
        If isWriteConsole Then Console.WriteLine("圧縮比(補正)" & vbTab & result.CompressionRatio)

        ' The saturation temperature is corrected only when the recalculation actually changed the
        ' ratio. Otherwise the value from the floor step stands.
        If Not hc2point1_CompressionRatio = result.CompressionRatio Then
            result.HighPressureSaturationTemperature = _
                Flowchart_HighPressureSaturationTemperature(outsideTemperatureDryBulb, insideTemperatureWetBulb,
                                                        result.DeltaT, result.DeltaTe, result.HighPressureSaturationTemperature,
                                                        _preLowPressureSaturationTemperature, result.CompressionRatio)
        End If
        If isWriteConsole = True Then
            Console.WriteLine("高圧飽和温度補正" & vbTab & result.HighPressureSaturationTemperature & vbCrLf)
        End If

        '値保持(くるくる対応の為)
        If Not result.HighPressureSaturationTemperature = hc2point1_highPressureSaturationTemperature Then
            ' ΔTc follows the saturation temperature only if a correction moved it away from the
            ' recorded value. Otherwise the chain starts again from the unmodified ΔT.
            result.DeltaTc = result.HighPressureSaturationTemperature - outsideTemperatureDryBulb
        Else
            result.DeltaTc = result.DeltaT
        End If
        If isWriteConsole = True Then
            Console.WriteLine("ΔTc(コンデ)" & vbTab & result.DeltaTc)
        End If

        '▲■
        If Not result.DeltaTcDivideDeltaTe = 0 Then
            ' ΔTe = ΔTc ÷ (ΔT/ΔTe), which keeps the ratio fixed. For example, ΔT 10 and ΔTe 8 give
            ' 1.25, so a corrected ΔTc of 12 gives ΔTe 9.6 and Te = WB − 9.6.
            result.DeltaTe = result.DeltaTc / result.DeltaTcDivideDeltaTe
        End If
        If isWriteConsole = True Then
            Console.WriteLine("ΔTe(エバ)" & vbTab & result.DeltaTe)
        End If

        '低圧飽和温度Te
        result.LowPressureSaturationTemperature = insideTemperatureWetBulb - result.DeltaTe
        If isWriteConsole = True Then
            Console.WriteLine("低圧飽和温度補正" & vbTab & result.LowPressureSaturationTemperature)
        End If

        '高圧圧力
        result.HighPressure = Formula_HighPressure(result.HighPressureSaturationTemperature)
        ' hc2point2_Prepare_HighPressure keeps this pressure. It is the input to the F2WAY
        ' correction and the value compared with _parent.MaxPressure in the later max-pressure
        ' branches.
        If isWriteConsole Then Console.WriteLine("高圧圧力" & vbTab & result.HighPressure)
        '高圧圧力保持
        Dim hc2point2_Prepare_HighPressure = result.HighPressure

        '低圧圧力
        result.LowPressure = Formula_LowPressure(result.LowPressureSaturationTemperature)
        If isWriteConsole Then Console.WriteLine("低圧圧力" & vbTab & result.LowPressure)


        '圧縮比(補正)2-4
        If result.LowPressure + 0.1D <> 0 Then
            ' Both pressures are now recomputed from the corrected temperatures, so this ratio no
            ' longer uses the prepared low pressure.
            result.CompressionRatio = (result.HighPressure + 0.1D) / (result.LowPressure + 0.1D)
        End If
        If isWriteConsole Then Console.WriteLine("圧縮比(補正)2" & vbTab & result.CompressionRatio)

        '※マスト
        '高圧飽和温度(補正)
        result.HighPressureSaturationTemperature = _
            Flowchart_HighPressureSaturationTemperature_F2WAY(
            hc2point2_Prepare_HighPressure,
            result.HighPressureSaturationTemperature)
        ' The F2WAY saturation-temperature correction just above runs on every call, with no
        ' condition, using the held pressure and the current temperature.
        If isWriteConsole = True Then
            Console.WriteLine("高圧飽和温度(補正)2" & vbTab & result.HighPressureSaturationTemperature & vbCrLf)
        End If

        '値保持(くるくる対応の為)
        If Not result.HighPressureSaturationTemperature = hc2point1_highPressureSaturationTemperature Then
            ' Unlike the first pass, the recorded temperature is updated here. The later ΔTc check
            ' then reacts only to changes made by the max-pressure correction.
            result.DeltaTc = result.HighPressureSaturationTemperature - outsideTemperatureDryBulb
            hc2point1_highPressureSaturationTemperature = result.HighPressureSaturationTemperature
        Else
            result.DeltaTc = result.DeltaT
        End If
        If isWriteConsole = True Then
            Console.WriteLine("ΔTc(コンデ)" & vbTab & result.DeltaTc)
        End If

        '▲■
        If Not result.DeltaTcDivideDeltaTe = 0 Then
            ' This is the same fixed-ratio step as before and keeps Te consistent with the
            ' F2WAY-corrected condenser side.
            result.DeltaTe = result.DeltaTc / result.DeltaTcDivideDeltaTe
        End If
        If isWriteConsole = True Then
            Console.WriteLine("ΔTe(エバ)" & vbTab & result.DeltaTe)
        End If

        '低圧飽和温度Te
        result.LowPressureSaturationTemperature = insideTemperatureWetBulb - result.DeltaTe
        If isWriteConsole = True Then
            Console.WriteLine("低圧飽和温度補正" & vbTab & result.LowPressureSaturationTemperature)
        End If

        '高圧圧力
        result.HighPressure = Formula_HighPressure(result.HighPressureSaturationTemperature)
        If isWriteConsole Then Console.WriteLine("高圧圧力" & vbTab & result.HighPressure)

        '低圧圧力
        result.LowPressure = Formula_LowPressure(result.LowPressureSaturationTemperature)
        If isWriteConsole Then Console.WriteLine("低圧圧力" & vbTab & result.LowPressure)

        ' 圧縮比(補正)
        If result.LowPressure + 0.1D <> 0 Then
            ' This ratio is overwritten again below when Te is scaled, and it always is
            ' overwritten once the held pressure reaches MaxPressure.
            result.CompressionRatio = (result.HighPressure + 0.1D) / (result.LowPressure + 0.1D)
        End If
        If isWriteConsole Then Console.WriteLine("圧縮比(補正)3" & vbTab & result.CompressionRatio & vbCrLf)

        '＊＊＊
        '＊＊＊
        If hc2point2_Prepare_HighPressure >= _parent.MaxPressure Then
            ' At or above max pressure, Te is scaled by the corrected saturation temperature over
            ' the first held one. For example, 55/60 × 10 ≈ 9.17, so a lower condensing
            ' temperature lowers Te in proportion.
            result.LowPressureSaturationTemperature = result.HighPressureSaturationTemperature / highPressureSaturationTemperature_HoldMax * result.LowPressureSaturationTemperature
        End If
        If isWriteConsole Then Console.WriteLine("低圧飽和温度補正2" & vbTab & result.LowPressureSaturationTemperature)

        ' 低圧圧力
        result.LowPressure = Formula_LowPressure(result.LowPressureSaturationTemperature)
        If isWriteConsole Then Console.WriteLine("低圧圧力2" & vbTab & result.LowPressure)

        ' 圧縮比(補正)(5)
        If result.LowPressure + 0.1D <> 0 Then
            ' The pressure and ratio are recomputed from the possibly scaled Te. Below max
            ' pressure, Te is unchanged and this repeats the previous ratio.
            result.CompressionRatio = (result.HighPressure + 0.1D) / (result.LowPressure + 0.1D)
        End If
        If isWriteConsole Then Console.WriteLine("圧縮比(補正)4" & vbTab & result.CompressionRatio)

        ' ΔTe(エバ)(6)
        result.DeltaTe = insideTemperatureWetBulb - result.LowPressureSaturationTemperature
        If isWriteConsole Then Console.WriteLine("ΔTe(エバ)" & vbTab & result.DeltaTe & vbCrLf)

        '  dtc/dte2(7)
        result.DeltaTcDivideDeltaTe = result.DeltaTc / result.DeltaTe
        If isWriteConsole Then Console.WriteLine("dtc/dte2" & vbTab & result.DeltaTcDivideDeltaTe)

        ' Below this point, ΔTe and the dtc/dte ratio come from the current Te rather than the
        ' early fixed ratio. At or above max pressure, the under-130% routine takes the current
        ' ΔTc, ΔTe and both current saturation temperatures instead of the held first values.
        If hc2point2_Prepare_HighPressure >= _parent.MaxPressure Then
            result.CompressionRatio = _
                Calculation_CompressionRatioUnder130Percent(outsideTemperatureDryBulb, insideTemperatureWetBulb, result.DeltaTc, result.DeltaTe, _resultBase1.DeltaTe, result.HighPressureSaturationTemperature, result.LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio)
        End If
        If isWriteConsole = True Then
            Console.WriteLine("圧縮比(補正)5" & vbTab & result.CompressionRatio)
        End If

        ' This test is strictly greater than, so a held pressure exactly equal to MaxPressure
        ' changes the ratio above but not the saturation temperature. The ΔT passed is still the
        ' one computed at the start.
        If hc2point2_Prepare_HighPressure > _parent.MaxPressure Then
            result.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(outsideTemperatureDryBulb, insideTemperatureWetBulb, result.DeltaT, result.DeltaTe, result.HighPressureSaturationTemperature, result.LowPressureSaturationTemperature, result.CompressionRatio)
        End If
        If isWriteConsole = True Then
            Console.WriteLine("高圧飽和温度(補正)3" & vbTab & result.HighPressureSaturationTemperature)
        End If

        '▲■
        If Not result.HighPressureSaturationTemperature = hc2point1_highPressureSaturationTemperature Then
            ' The comparison is with the value recorded in the second pass. When nothing changed,
            ' ΔTc stays as set there.
            result.DeltaTc = result.HighPressureSaturationTemperature - outsideTemperatureDryBulb
        End If
        If isWriteConsole = True Then
            Console.WriteLine("ΔTc(コンデ)4" & vbTab & result.DeltaTc)
        End If

        'ΔTe(エバ)5
        If Not result.DeltaTcDivideDeltaTe = 0 Then
            ' The ratio was just rebuilt from the current ΔTc and ΔTe, so ΔTe changes here only if
            ' ΔTc was just updated.
            result.DeltaTe = result.DeltaTc / result.DeltaTcDivideDeltaTe
        End If
        If isWriteConsole = True Then
            Console.WriteLine("ΔTe(エバ)5" & vbTab & result.DeltaTe & vbCrLf)
        End If

        ' 10-Kanの能力比算出 - ver3.03
        If _forCalcCapacityRatio > 1 Then
            ' The capacity ratio is ΔTe relative to the rated ΔTe. It is multiplied by
            ' _forCalcCapacityRatio in every case except ratio > 1 with WB below default. With ΔTe
            ' 9, rated 10 and factor 1.3, that gives 1.17 when WB ≥ default and 0.9 when WB <
            ' default.
            If insideTemperatureWetBulb >= _defaultInsideTemperature.CoolWB Then
                ' Case - A
                result.CapacityRatio = (result.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
            Else
                ' Case - B
                result.CapacityRatio = result.DeltaTe / _resultBase1.DeltaTe
            End If
        Else
            ' Case - B    
            result.CapacityRatio = (result.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
        End If
        If isWriteConsole = True Then
            Console.WriteLine("能力比" & vbTab & result.CapacityRatio)
        End If
        ' This keeps the capacity ratio before the capping below. The input-ratio branch tests
        ' this uncapped value.
        Dim hc2point2_Capacity As Decimal = result.CapacityRatio

        ' 容量100%以上補正
        ' 3.00以上対象 / 室内温度 >= ST以下
        If _forCalcCapacityRatio > 1 AndAlso insideTemperatureWetBulb < _defaultInsideTemperature.CoolWB Then
            ' The indoor/outdoor capacity percentage scales the ratio, and the result is capped at
            ' the standard-WB ratio. For example, 0.9 × 120/100 = 1.08, and against a cap of 1.05
            ' the result is 1.05.
            If result.CapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100 >= _wb19CapacityRatio Then
                result.CapacityRatio = _wb19CapacityRatio
            Else
                result.CapacityRatio = result.CapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100
            End If
            If isWriteConsole = True Then
                Console.WriteLine("能力比(容量100%以上補正)" & vbTab & result.CapacityRatio)
            End If
        End If

        ' ΔT(コンデ)
        result.DeltaT = result.HighPressureSaturationTemperature - outsideTemperatureDryBulb
        If isWriteConsole = True Then
            Console.WriteLine("ΔT(コンデ)" & vbTab & result.DeltaT)
        End If

        ' 室外風量(1)
        Dim before As Decimal = result.OutsideMassQuantity
        ' before holds the mass flow from the start of this method. It is the base for each unit's
        ' share in the loop below.
        If result.SaveHighPressure <= _preHighPressure_Ratio2point1 Then
            result.OutsideMassQuantity = result.OutsideMassQuantity * (result.DeltaT / result.DeltaT)
        End If
        If isWriteConsole Then Console.WriteLine("室外風量(kg/min)" & vbTab & result.OutsideMassQuantity)

        '室外風量(m3)
        result.OutsideVolumeWindQuantity = result.OutsideMassQuantity * result.AirRatioCapacity
        If isWriteConsole = True Then
            Console.WriteLine("室外風量(m3/min)" & vbTab & result.OutsideVolumeWindQuantity)
        End If

        '室外風量、ファン回転数
        Dim i As Integer = 0
        ' Each unit's air flow is its first volume scaled by new/old total mass. For example, 100
        ' m3/min with mass going from 200 to 220 gives 110. Fan RPM is then solved back from that
        ' flow.
        For Each item In result.OutdoorUnitResults
            item.WindQuantity = (item.VolumeWindQuantity * result.OutsideMassQuantity) / before
            If isWriteConsole Then Console.WriteLine("室外風量" & i & vbTab & item.WindQuantity)

            item.FanRPM = Formula_FanRPM(item.WindQuantity, item.OutdoorUnit.CoolFanCount, item.OutdoorUnit.HorsePower, _parent.CalculationMode)
            If isWriteConsole Then Console.WriteLine("ファン回転数" & i & vbTab & item.FanRPM)
        Next

        ' コンプCOP
        result.CompCOP = Formula_CompCOP(result.CompressionRatio, _parent.CalculationMode)
        ' Compressor input now uses rated capacity × final capacity ratio over the COP of the
        ' final compression ratio. This replaces the step 2-1 value that was based on the prepared
        ' capacity.
        If isWriteConsole = True Then
            Console.WriteLine(vbCrLf & "コンプCOP" & vbTab & result.CompCOP)
        End If

        ' コンプ入力
        If result.CompCOP <> 0 Then result.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * result.CapacityRatio / result.CompCOP
        If isWriteConsole = True Then
            Console.WriteLine("コンプ入力" & vbTab & result.CompInput)
        End If

        ' ファン入力
        result.FanInput = 0D

        ' Fan input is recomputed from the adjusted RPMs, not the rated ones used in step 2-1. The
        ' total is reset first.
        For Each item In result.OutdoorUnitResults
            item.FanInput = Formula_FanInput(item.FanRPM, item.OutdoorUnit.CoolFanCount, item.OutdoorUnit.HorsePower, _parent.CalculationMode)
            result.FanInput += item.FanInput
        Next

        If isWriteConsole Then Console.WriteLine("ファン入力" & vbTab & result.FanInput)

        ' 室外入力
        result.OutsideInput = result.CompInput + result.FanInput
        If isWriteConsole = True Then
            Console.WriteLine("室外入力" & vbTab & result.OutsideInput)
        End If

        ' ■入力比
        ' 3.00以上対象 / 室内温度 >= ST以下
        If _forCalcCapacityRatio > 1 AndAlso insideTemperatureWetBulb < _defaultInsideTemperature.CoolWB Then
            ' In this case the input ratio is capped at the standard-WB input ratio. When the
            ' uncapped capacity already reaches the capacity cap, it is set to that ratio
            ' directly. For example, 1.2 against a cap of 1.1 gives 1.1.
            Dim inputRatio = result.OutsideInput / _resultBase1.OutsideInput

            ' 室内機の容量が室内機の容量の総和の120%を超える場合

            '　《注意：ここのかっこ内の1②が囲炉裏容量の1②になっている》
            If hc2point2_Capacity * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100 >= _wb19CapacityRatio Then
                ' 容量100%以上補正
                inputRatio = _wb19InputRatio
            End If
            If inputRatio <= _wb19InputRatio Then
                result.InputRatio = inputRatio
            Else
                result.InputRatio = _wb19InputRatio
            End If
        ElseIf _resultBase1.OutsideInput <> 0 Then
            ' Otherwise the ratio is left unclamped. When the rated input is zero, the step 2-1
            ' value remains.
            result.InputRatio = result.OutsideInput / _resultBase1.OutsideInput
        End If
        ' COP divides rated capacity × capacity ratio by rated input × input ratio, so the capped
        ' ratio is used, not OutsideInput. For example, 28 × 1.05 / (8 × 1.1) ≈ 3.34.
        If isWriteConsole = True Then
            Console.WriteLine("入力比" & vbTab & result.InputRatio)
        End If

        '■ＣＯＰ
        If _resultBase1.OutsideInput * result.InputRatio <> 0 Then result.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * result.CapacityRatio / (_resultBase1.OutsideInput * result.InputRatio)
        If isWriteConsole = True Then
            Console.WriteLine("ＣＯＰ" & vbTab & result.COP & vbCrLf)
            Console.WriteLine("**********Base2計算終了**********" & vbCrLf & vbCrLf)
        End If
    End Sub
#End Region

End Class
