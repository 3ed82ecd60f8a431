' Runs the final heating-mode pass for the Uxp6vrf calculation.
' CalculationPreparation_Uxp6vrf_Final derives the _pre* fields from _resultBase1 and the parent's
' conditions, scaling them by the inside-temperature ratio Qi. CalculationFinal_Uxp6vrf reads
' those fields together with _resultBase1 and _resultBase2 and fills _result: airflow, evaporator
' enthalpy drop, low pressure, capacity ratios at rated and max Hz, pressures, compressor COP and
' input, a low-temperature capacity correction, and COP. Its results are current only after the
' preparation routine has run. RecalcInputAndCop redoes input and COP from the ratio already on
' _result, and the LPcalc helpers find a low-side value by stepping enthalpy in 0.01 increments.
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region "フィールド"

#End Region

#Region "内部計算に関するメソッド"

    ''' <summary>
    ''' Uxp6vrf用前処理を行う
    ''' </summary>
    Private Sub CalculationPreparation_Uxp6vrf_Final()
        ' Qi is (inside DB − 47) now divided by the same quantity at the default, so default 20
        ' and current 21 give −26/−27 ≈ 0.963. When the default DB equals 47, the division is
        ' skipped and _preCapacityRatioQi keeps whatever value it already held.
        If _defaultInsideTemperature.HeatDB - 47 <> 0 Then
            _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47) / (_defaultInsideTemperature.HeatDB - 47)
        End If
        ' The pre-capacity scales the rated heating capacity by both Qi and _forCalcCapacityRatio,
        ' so a zero value in either gives zero.
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
        ' This takes base1's condensing lift above the default inside DB, scales it by Qi and
        ' re-anchors it on the current inside DB. With equal temperatures (Qi = 1), base1's value
        ' comes back unchanged.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi + _parent.InsideTemperature.HeatDB
        '高圧Pc　エラー（ワークシート通り）
        If _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            ' Equal inside temperatures leave the scaled saturation temperature at base1's value,
            ' so the units' stored heating high pressure is used as is instead of the formula.
            _preHighPressure = _parent.WholeOutdoorUnits.HeatHighPressure
        Else
            _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)
        End If
        ' Low pressure is taken from the units without scaling; only the enthalpy derived from it
        ' is adjusted below.
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure
        '低圧飽和温度Te
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)
        '低圧飽和エンタルピE
        Dim ftE_x As Decimal = 0
        Dim E_x As Decimal = _preLowPressureSaturationTemperature
        ' This cubic turns the saturation temperature into enthalpy, giving 9.41350948 at 0 and
        ' about 29.415 at 10. The ^ operator works in Double, and the result is stored back as
        ' Decimal.
        ftE_x = 0.000295465 * E_x ^ 3 + 0.02372061 * E_x ^ 2 + 1.733412246 * E_x + 9.41350948
        _preLowPressureSaturationEnthalpy = ftE_x
        '能力比記憶分がRate=1でない場合に計算 20191210
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        ' Temperature is taken back from the adjusted enthalpy, and the same cubic is then
        ' re-evaluated at it, so the stored enthalpy is the cubic's value for the stored
        ' temperature.
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)
        E_x = _preLowPressureSaturationTemperature
        ftE_x = 0.000295465 * E_x ^ 3 + 0.02372061 * E_x ^ 2 + 1.733412246 * E_x + 9.41350948
        _preLowPressureSaturationEnthalpy = ftE_x
        '室外入力
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatioH
        'コンプ入力
        _preCompInput = _preOutsideInput - _resultBase1.FanInput
    End Sub

    ''' <summary>
    ''' Uxp6vrf用後処理を行う
    ''' </summary>
    Private Sub CalculationFinal_Uxp6vrf()
        Dim outsideEnthalpy As Decimal
        ' Every intermediate is written to the console, tab-separated and in calculation order;
        ' these writes feed nothing back into the results.
        Console.WriteLine("----------最終計算開始----------")
        With Me._result
            '*******計算過程３の外気温*********************************************************************
            '空気比容積６１*******************************************************************************
            .AirRatioCapacity = Formula_AirRateCapacity(Me._parent.OutsideTemperature.HeatWB)
            Console.WriteLine("空気比容積" & vbTab & CStr(.AirRatioCapacity))
            '外気温エンタルピ６２**************************************************************************
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._parent.OutsideTemperature.HeatWB)
            Console.WriteLine("外気温エンタルピ" & vbTab & CStr(.OutsideTemperatureEnthalpy) & vbCrLf)
            '室外風量６３*********************************************************************************
            .OutsideVolumeWindQuantity = 0
            ' Each unit's airflow is stored on its own result and added to the total, which is
            ' reset to 0 just before so a rerun does not accumulate.
            For Each outdoorUnitResult As PACResultOutdoorUnit In Me._result.OutdoorUnitResults
                'of1の加算
                outdoorUnitResult.VolumeWindQuantity = Me.Formula_CapacityWindQuantity(outdoorUnitResult.OutdoorUnit.HeatFanRPM _
                                                            , outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                'of3(of1の総和)
                .OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity
            Next
            Console.WriteLine("室外風量(総和)" & vbTab & CStr(.OutsideVolumeWindQuantity))
            '室外風量KG６４*******************************************************************************
            If .AirRatioCapacity <> 0 Then .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            Console.WriteLine("室外風量(" & "kg/min)" & vbTab & CStr(.OutsideMassQuantity))
            'ΔE（エバ）７１　補正**************************************************************************
            .DeltaE_Revision = (Me._resultBase2.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * Me._preCapacityRatioQi
            Console.WriteLine("ΔE(エバ)" & vbTab & CStr(.DeltaE_Revision))
            'ΣΔＥ　エラー　ワークシート違い７4
            Dim outsideVolumeWindQuantityOf4 As Decimal = 0
            ' This recomputes the same total airflow and the same specific volume from the same
            ' WB, so outsideVolumeWindQuantityOf4 ends up equal to this run's mass flow without
            ' touching the per-unit results.
            Dim airRateCapacity_0deg As Decimal = Formula_AirRateCapacity(Me._parent.OutsideTemperature.HeatWB)   'G20
            For Each outdoorUnitResult As PACResultOutdoorUnit In Me._result.OutdoorUnitResults
                outsideVolumeWindQuantityOf4 += Formula_CapacityWindQuantity(outdoorUnitResult.OutdoorUnit.HeatFanRPM _
                                                            , outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            Next
            If airRateCapacity_0deg <> 0 Then
                outsideVolumeWindQuantityOf4 = outsideVolumeWindQuantityOf4 / airRateCapacity_0deg
                ' ΣΔE scales ΔE by base1's mass flow over this run's, so ΔE 8 with 50 kg/min then
                ' and 40 now gives 10: less air means a larger drop. A zero specific volume leaves
                ' ΣΔE at its previous value.
                .SigmaDeltaE = (.DeltaE_Revision * _resultBase1.OutsideMassQuantity) / outsideVolumeWindQuantityOf4
            Else
                outsideVolumeWindQuantityOf4 = 0
            End If
            Console.WriteLine("ΣΔE" & vbTab & CStr(.SigmaDeltaE))
            '低圧飽和Ｅ７2*****************************************************************************************
            '外気温度h0
            outsideEnthalpy = Formula_LowPressureSaturationEnthalpy(Me._parent.OutsideTemperature.HeatWB)
            If outsideEnthalpy <> 0 Then
                .LowPressureSaturationEnthalpy = outsideEnthalpy - .SigmaDeltaE
                '低圧飽和Ｅ（セーブ）*****************************************************************************************
                .SaveLowPressureSaturationEnthalpy = .LowPressureSaturationEnthalpy
            End If
            Console.WriteLine("低圧飽和E" & vbTab & CStr(.LowPressureSaturationEnthalpy))
            '低圧飽和温度Ｔe7	'Tk=0
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)
            Console.WriteLine("低圧飽和温度" & vbTab & CStr(.LowPressureSaturationTemperature))
            'ΔTc(コンデ) =76-72
            .DeltaTc = (Me._preHighPressureSaturationTemperature) - Me._parent.InsideTemperature.HeatDB   '76   最大能力HzのΔTc
            Console.WriteLine("ΔTc(コンデ)" & vbTab & CStr(.DeltaTc))
            'ΔTe(エバ） =74-72
            .DeltaTe = (Me._parent.OutsideTemperature.HeatWB) - .LowPressureSaturationTemperature
            Console.WriteLine("ΔTe(エバ)" & vbTab & CStr(.DeltaTe))
            'ΔTc/ΔTe
            If .DeltaTe <> 0 Then .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            Console.WriteLine("dTc/dTe" & vbTab & CStr(.DeltaTcDivideDeltaTe))
            '低圧（2回目）LP
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            Console.WriteLine("低圧" & vbTab & CStr(.LowPressure))
            '圧縮比７8
            If .LowPressure + 0.1D <> 0 Then .CompressionRatio = (Me._preHighPressure + 0.1D) / (.LowPressure + 0.1D)
            Console.WriteLine("圧縮比" & vbTab & CStr(.CompressionRatio))
            '冷媒比容積７９
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)
            Console.WriteLine("冷媒比容積" & vbTab & CStr(.RefrigerantRatioCapacity) & vbCrLf & vbCrLf)

            '低圧圧力（2回目）PL2
            If Me._parent.OutsideTemperature.HeatWB < 6 Then
                .LowPressure = LPcalc_miniVRF(.OutsideTemperatureEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, Me._resultBase2.RefrigerantRatioCapacity)
            End If
            Console.WriteLine("低圧圧力(補正)" & vbTab & CStr(.LowPressure))
            '低圧飽和温度Te7（2回目）Te2
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            Console.WriteLine("低圧飽和温度" & vbTab & CStr(.LowPressureSaturationTemperature))
            '低圧飽和Ｅ（2回目）Elp2
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            Console.WriteLine("低圧飽和E" & vbTab & CStr(.LowPressureSaturationEnthalpy))
            '能力比（定格Hz）TK 7習熟
            Dim maxCapacityRatioRateHz As Decimal = 0

            ' The rated-Hz ratio is recomputed only when this run's saved low-pressure
            ' enthalpy is below the base2 one, and either way it is capped at Qi. outsideEnthalpy here is
            ' the outside-WB enthalpy from the ΣΔE step.
            If Me._resultBase2.SaveLowPressureSaturationEnthalpy > .SaveLowPressureSaturationEnthalpy Then
                maxCapacityRatioRateHz = Capa_calc_miniVRF(outsideEnthalpy, .SaveLowPressureSaturationEnthalpy, .SigmaDeltaE, Me._resultBase2.RefrigerantRatioCapacity) * Me._preCapacityRatioQi
            Else
                maxCapacityRatioRateHz = Me._preCapacityRatioQi
            End If
            If maxCapacityRatioRateHz > Me._preCapacityRatioQi Then
                .CapacityRatioRatedHz = Me._preCapacityRatioQi
            Else
                .CapacityRatioRatedHz = maxCapacityRatioRateHz
            End If
            Console.WriteLine("能力比(定格Hz)" & vbTab & CStr(.CapacityRatioRatedHz))
            ' Resetting to 0 means a zero _forCalcCapacityRatio gives zero surplus, which makes
            ' the max-Hz product below zero and so below any positive Qi.
            Me._toRatedCapacitySurplusEnergy = 0
            If Me._forCalcCapacityRatio <> 0 Then
                Me._toRatedCapacitySurplusEnergy = Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy / Me._forCalcCapacityRatio
                Me._toRatedCapacitySurplusEnergy = Flowchart_ToRatedCapacitySurplusEnergy(Me._toRatedCapacitySurplusEnergy)
            End If
            '能力比（最大Hz)TM7
            If .CapacityRatioRatedHz * Me._toRatedCapacitySurplusEnergy < Me._preCapacityRatioQi Then
                .CapacityRatioMaxHz = .CapacityRatioRatedHz * Me._toRatedCapacitySurplusEnergy
            Else
                .CapacityRatioMaxHz = Me._preCapacityRatioQi
            End If
            Console.WriteLine("能力比(MaxHz)" & vbTab & CStr(.CapacityRatioMaxHz))

            'New Calculation for CapacityRatioMaxHz
            .CapacityRatioMaxHz = .CapacityRatioMaxHz * Me._forCalcCapacityRatio
            Console.WriteLine("能力比(MaxHz)" & vbTab & CStr(.CapacityRatioMaxHz))

            '高圧飽和温度TC
            If Me._preCapacityRatioQi <> 0 Then .HighPressureSaturationTemperature = (.DeltaTc * (.CapacityRatioMaxHz / Me._preCapacityRatioQi)) + Me._parent.InsideTemperature.HeatDB
            Console.WriteLine("高圧飽和温度" & vbTab & CStr(.HighPressureSaturationTemperature))
            '高圧PC
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            Console.WriteLine("高圧" & vbTab & CStr(.HighPressure))
            'ΔTc(コンデ) 13v
            .DeltaTc = .HighPressureSaturationTemperature - Me._parent.InsideTemperature.HeatDB
            Console.WriteLine("ΔTc(コンデ)" & vbTab & CStr(.DeltaTc))
            'ΔTe(エバ）13w
            .DeltaTe = (Me._parent.OutsideTemperature.HeatWB) - .LowPressureSaturationTemperature
            Console.WriteLine("ΔTe(エバ)" & vbTab & CStr(.DeltaTe) & vbCrLf)
            'ΔTe補正
            If .CapacityRatioMaxHz > .CapacityRatioRatedHz AndAlso .DeltaTcDivideDeltaTe <> 0 Then .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Console.WriteLine("ΔTe(エバ)(補正)" & vbTab & CStr(.DeltaTe))
            '低圧飽和温度Te 13u
            .LowPressureSaturationTemperature = (Me._parent.OutsideTemperature.HeatWB) - .DeltaTe
            Console.WriteLine("低圧飽和温度(補正)" & vbTab & CStr(.LowPressureSaturationTemperature))
            '低圧飽和ＥLE efuc
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)
            Console.WriteLine("低圧飽和E(補正)" & vbTab & CStr(.LowPressureSaturationEnthalpy))
            '低圧LP
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            Console.WriteLine("低圧(補正)" & vbTab & CStr(.LowPressure) & vbCrLf)
            '圧縮比
            If .LowPressure + 0.1D <> 0 Then .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            Console.WriteLine("圧縮比" & vbTab & CStr(.CompressionRatio))

            'コンプCOP
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            Console.WriteLine("コンプCOP" & vbTab & CStr(.CompCOP))
            'コンプ入力CI 最大HzCI
            If .CompCOP + 1 <> 0 Then .CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatioMaxHz) / (.CompCOP + 1)
            Console.WriteLine("コンプ入力" & vbTab & CStr(.CompInput))
            'ファン入力
            .FanInput = 0
            ' Per-unit fan input is stored on each unit result and summed into a total that was
            ' reset to 0 just before.
            For Each outdoorUnitResult As PACResultOutdoorUnit In Me._result.OutdoorUnitResults
                outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.OutdoorUnit.HeatFanRPM _
                                                            , outdoorUnitResult.OutdoorUnit.HeatFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .FanInput += outdoorUnitResult.FanInput
            Next
            Console.WriteLine("ファン入力" & vbTab & CStr(.FanInput))
            '室外入力CJ　ファン入力 + コンプ入力
            .OutsideInput = .CompInput + .FanInput
            Console.WriteLine("室外入力" & vbTab & CStr(.OutsideInput))
            '入力比88（最大HZ）
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            Console.WriteLine("入力比" & vbTab & CStr(.InputRatio))
            'コンプ入力
            Dim compInput As Decimal = Me._preCompInput
            ' When the input ratio exceeds PiRatioH, CAPA_R_calc gets this pass's temperatures,
            ' base1's ΔTc and the PiRatioH-limited compInput. This branch does not assign
            ' CapacityRatio in the code shown. Otherwise the capacity ratio is simply the max-Hz
            ' ratio.
            If .InputRatio > Me._parent.PiRatioH Then
                Call CAPA_R_calc(Me._parent.InsideTemperature.HeatDB _
                                          , Me._parent.OutsideTemperature.HeatWB _
                                          , .DeltaTc, .DeltaTe _
                                          , Me._resultBase1.DeltaTc _
                                          , .HighPressureSaturationTemperature _
                                          , .LowPressureSaturationEnthalpy _
                                          , compInput _
                                          , Me._parent.WholeOutdoorUnits.HeatRatedCapacity _
                                          , .CapacityRatio _
                                          , .CompressionRatio _
                                          , Me._parent.CalculationMode)
            Else
                .CapacityRatio = .CapacityRatioMaxHz
            End If
            Console.WriteLine("能力比(補正)" & vbTab & CStr(.CapacityRatio))
            '圧縮比(補正)
            Dim compressionRatio_Correct2 As Decimal = Me._parent.CompressionRatio
            If .CompressionRatio < compressionRatio_Correct2 Then
                .CompressionRatio = compressionRatio_Correct2
            End If
            Console.WriteLine("圧縮比(補正)" & vbTab & CStr(.CompressionRatio))
            'ｺﾝﾌﾟCOP 121
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)  'ｺﾝﾌﾟ COP (CR, Hz) 
            Console.WriteLine("コンプCOP" & vbTab & CStr(.CompCOP))
            'コンプ入力
            If .CompCOP + 1 <> 0 Then .CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1)
            Console.WriteLine("コンプ入力" & vbTab & CStr(.CompInput))
            '室外入力113 ファン + コンプ
            .OutsideInput = .CompInput + .FanInput
            Console.WriteLine("室外入力" & vbTab & CStr(.OutsideInput))
            '入力比114
            If Me._resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / Me._resultBase1.OutsideInput
            End If
            Console.WriteLine("入力比" & vbTab & CStr(.InputRatio) & vbCrLf)
            '能力比補正1 (CapacityRatio_Correct1)--------------------------------------------------------------
            Dim wkTempWB = Me._parent.OriginalOutTemp.HeatWB
            'Uxp6vrf、Uxp6vrfF、Uxp6vrfFⅡの8HPを除く20220707
            If Me._parent.HeatCapacityRatioIndoorAndOutdoorUnits <> 100 Then
                _result.CapacityRatio_Correct1 = .CapacityRatio
            ElseIf wkTempWB < -2.5D Then
                'Hz補正なし
                _result.CapacityRatio_Correct1 = .CapacityRatio
            ElseIf wkTempWB > 4 Then
                'Hz補正なし
                _result.CapacityRatio_Correct1 = .CapacityRatio
            ElseIf wkTempWB < 0 Then
                Dim coefficient As Double = GetUxp6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(Me._parent.OutdoorUnits)
                ' The coefficient comes back as Decimal, is held as Double, and the product is
                ' converted back to Decimal.
                _result.CapacityRatio_Correct1 = CType(.CapacityRatio * (coefficient + (1 - coefficient) / 2), Decimal)
            ElseIf wkTempWB > 2 Then
                Dim coefficient As Double = GetUxp6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(Me._parent.OutdoorUnits)
                _result.CapacityRatio_Correct1 = CType(.CapacityRatio * (coefficient + (1 - coefficient) / 2), Decimal)
            Else
                'Hz補正
                Dim coefficient As Double = GetUxp6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(Me._parent.OutdoorUnits)
                _result.CapacityRatio_Correct1 = CType(.CapacityRatio * coefficient, Decimal)
            End If
            Console.WriteLine("能力比補正1(最大暖房低温補正)" & vbTab & CStr(_result.CapacityRatio_Correct1))
            'COP
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                ' COP divides the corrected capacity by InputRatio × base1's outside input, which
                ' equals this pass's OutsideInput whenever base1's input is nonzero.
                .COP = (_result.CapacityRatio_Correct1 * Me._parent.WholeOutdoorUnits.HeatRatedCapacity) / (.InputRatio * _resultBase1.OutsideInput)
            End If
            Console.WriteLine("COP" & vbTab & CStr(.COP))
        End With

    End Sub

    ''' <summary>
    ''' This returns 1 whatever list is passed, so every correction band above leaves CapacityRatio
    ''' unchanged.
    ''' </summary>
    Private Function GetUxp6vrfHeatinglowTemperatureCapacityCorrectionCoefficient(outdoorUnits As List(Of PACOutdoorUnit)) As Decimal
        Return 1
    End Function

#End Region

#Region "オーバーライド"

    ''' <summary>
    ''' Rebuilds compressor input, outside input, input ratio and COP from the CapacityRatio,
    ''' CompCOP and FanInput already on _result, then copies the ratio values and COP into the
    ''' shared fields.
    ''' </summary>
    Public Overrides Function RecalcInputAndCop() As Boolean


        With Me._result
            'コンプ入力
            If .CompCOP + 1 <> 0 Then .CompInput =
                        (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (.CompCOP + 1)
            '室外入力
            .OutsideInput = .CompInput + .FanInput
            '入力比88
            If _resultBase1.OutsideInput <> 0 Then .InputRatio = .OutsideInput / _resultBase1.OutsideInput

            ' The listed modes cap InputRatio at 1.3 only after OutsideInput is set, so CompInput
            ' and OutsideInput stay uncapped while COP uses the capped ratio; 1.5 becomes 1.3. Any
            ' other mode, Uxp6vrf included, keeps the uncapped ratio.
            Select Case _parent.CalculationMode
                Case PACCalculation.PACCalculationModeKeys.MiniVRF,
                     PACCalculation.PACCalculationModeKeys.Ren6N3way,
                     PACCalculation.PACCalculationModeKeys.NorF2way,
                     PACCalculation.PACCalculationModeKeys.A2W6N3Way,
                     PACCalculation.PACCalculationModeKeys.KanF2way
                    ' _CompInputに入力比による制限をかけるのを止める
                    If .InputRatio > 1.3D Then .InputRatio = 1.3D

            End Select

            'COP
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                ' COP is rated capacity × CapacityRatio over base1's input × InputRatio, and it
                ' keeps its previous value when that product is zero.
                .COP = (_parent.WholeOutdoorUnits.HeatRatedCapacity * .CapacityRatio) / (_resultBase1.OutsideInput * .InputRatio)
            End If
        End With

        ' Copying into the fields here is what makes the recalculated values visible outside
        ' _result.
        Me._inputRatio = Me._result.InputRatio
        Me._capacityRatio = Me._result.CapacityRatio
        Me._cop = Me._result.COP

    End Function

    ''' <summary>
    ''' Each pass raises Elp by 0.01. LPcount is the share of the original Std_Elp − Elp gap still
    ''' left, falling from near 1, and LowPcount is Std_Vr/Sig_Vr. With Elp 9 and Std_Elp 10, the
    ''' first pass gives 0.99. The search stops once LPcount ≤ LowPcount and returns the last _Tsat.
    ''' </summary>
    Public Function LPcalc(ByVal Elp As Decimal, ByVal Std_Elp As Decimal, ByVal Std_Vr As Decimal) As Decimal
        '部分荷重計算のCM7セル

        Dim Diff As Decimal = Std_Elp - Elp
        Dim LPcount As Decimal = 100.0R        '初期値に大きい数値

        Dim LowPcount As Decimal = 1
        Dim _Tk As Decimal, _Sig_Vr As Decimal, _Tsat As Decimal
        Dim cnt As Integer = 0
        ' The test runs before each pass, and the starting values 100 and 1 guarantee at least one
        ' pass.
        Do Until LPcount <= LowPcount

            ' Adding the Double literal 0.01 makes this expression Double, and it is stored back
            ' as Decimal.
            LPcount = (Std_Elp - (Elp + 0.01)) / Diff
            Elp = Elp + 0.01

            ' Elp goes to Tk by one cubic, Tk to _Tsat by another, and _Tsat to Sig_Vr by a
            ' sixth-order polynomial.
            _Tk = 0.000004212 * Elp ^ 3 - 0.004427395 * Elp ^ 2 + 0.678701684 * Elp - 6.07886029
            _Tsat = 0.00000139984196792812 * _Tk ^ 3 + 0.000301811 * _Tk ^ 2 + 0.025363933 * _Tk + 0.69469404
            _Sig_Vr = 17.50001185 * _Tsat ^ 6 - 44.8901791 * _Tsat ^ 5 + 46.8853003 * _Tsat ^ 4 - 25.9104529 * _Tsat ^ 3 + 8.34195462 * _Tsat ^ 2 - 1.673695256 * _Tsat + 0.234621551

            LowPcount = 1 / (_Sig_Vr / Std_Vr)

            cnt = cnt + 1
            ' After 50000 passes, with Elp raised by 500, LPcount is forced to 0 so the Until test
            ' can end the loop.
            If cnt > 50000 Then
                LPcount = 0
            End If
        Loop
        Return _Tsat
    End Function


    ''' <summary>
    ''' Same search as LPcalc, but the gap is measured from Eair and divided by ratioE, which the
    ''' final pass supplies as ΣΔE. The conversion to specific volume depends on the mode, and the
    ''' returned Elp2 is stored there as LowPressure.
    ''' </summary>
    Public Function LPcalc_miniVRF(ByVal Eair As Decimal, ByVal Elp As Decimal, ByVal ratioE As Decimal, ByVal Std_Vr As Decimal) As Decimal
        '部分荷重計算のCM7セル

        Dim LPcount As Decimal = 100.0R        '初期値に大きい数値

        Dim LowPcount As Decimal = 1
        Dim cnt As Integer = 0
        Dim Tk As Decimal, Sig_Vr As Decimal, Elp2 As Decimal

        Do Until LPcount <= LowPcount

            LPcount = (Eair - (Elp + 0.01)) / ratioE
            Elp = Elp + 0.01
            Tk = 0.000004212 * Elp ^ 3 - 0.004427395 * Elp ^ 2 + 0.678701684 * Elp - 6.07886029

            ' The R32 modes go through Formula_LowPressure and Formula_RefrigerantRatioCapacity.
            ' Ux6vrf and Uxp6vrf share a cubic and a different sextic. Every other mode uses
            ' LPcalc's pair, so Elp2 there matches LPcalc's _Tsat for the same Tk.
            Select Case _parent.CalculationMode
                Case PACCalculation.PACCalculationModeKeys.R32mini,
                     PACCalculation.PACCalculationModeKeys.R32UL6mini
                    Elp2 = Formula_LowPressure(Tk)
                    Sig_Vr = Formula_RefrigerantRatioCapacity(Elp2)
                Case PACCalculation.PACCalculationModeKeys.Ux6vrf
                    Elp2 = 0.00000139984196792812 * Tk ^ 3 + 0.000301811 * Tk ^ 2 + 0.025363933 * Tk + 0.69469404
                    Sig_Vr = 0.8704028 * Elp2 ^ 6 - 4.2694847 * Elp2 ^ 5 + 8.4134266 * Elp2 ^ 4 - 8.5614406 * Elp2 ^ 3 + 4.8444686 * Elp2 ^ 2 - 1.558261048 * Elp2 + 0.295279542
                Case PACCalculation.PACCalculationModeKeys.Uxp6vrf
                    ' The leading coefficient is the same value used in the other branches,
                    ' written as a quotient.
                    Elp2 = 1.3998419679281198 / 1000000 * Tk ^ 3 + 0.000301811 * Tk ^ 2 + 0.025363933 * Tk + 0.69469404
                    Sig_Vr = 0.8704028 * Elp2 ^ 6 - 4.2694847 * Elp2 ^ 5 + 8.4134266 * Elp2 ^ 4 - 8.5614406 * Elp2 ^ 3 + 4.8444686 * Elp2 ^ 2 - 1.558261048 * Elp2 + 0.295279542
                Case Else
                    Elp2 = 0.00000139984196792812 * Tk ^ 3 + 0.000301811 * Tk ^ 2 + 0.025363933 * Tk + 0.69469404
                    Sig_Vr = 17.50001185 * Elp2 ^ 6 - 44.8901791 * Elp2 ^ 5 + 46.8853003 * Elp2 ^ 4 - 25.9104529 * Elp2 ^ 3 + 8.34195462 * Elp2 ^ 2 - 1.673695256 * Elp2 + 0.234621551
            End Select

            ' The stop test compares the remaining gap share with Std_Vr/Sig_Vr, exactly as in
            ' LPcalc.
            LowPcount = 1 / (Sig_Vr / Std_Vr)

            cnt = cnt + 1
            If cnt > 50000 Then
                LPcount = 0
            End If
        Loop

        Return Elp2      '2回目低圧
    End Function

#End Region

End Class
