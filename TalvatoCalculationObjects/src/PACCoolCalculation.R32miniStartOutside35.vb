' Computes the cooling capacity ratio, input ratio and COP for the R32mini case through three
' result sets: _resultBase1, read after the high-pressure step CalculationST_Oce7b2Way;
' _resultBase2 at the default outside temperature; and _result for other outside temperatures.
' Calculation_R32mini scales the indoor/outdoor capacity ratio, creates the per-unit results and
' returns early when every condition matches the defaults. CalculationPreparation_R32mini then
' fills the shared _pre fields from _resultBase1, and CalculationOutsideTemperature35_R32mini
' consumes them, so the calls must run in that order. When the ratio exceeds 100 and the inside
' wet bulb is below default, a separate calculation at wet bulb 19 supplies capacity and input
' ratio ceilings.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "R32mini 計算"
    ''' <summary>
    ''' Returns True with _inputRatio, _capacityRatio and _COP set from whichever result set the
    ''' conditions stop at, and returns False only if the auxiliary wet-bulb-19 calculation throws.
    ''' </summary>
    Private Function Calculation_R32mini() As Boolean

        '台数合計で能力比が130%を超えていたら130%を上限とする。
        '130％を超えている場合は、能力比の移行の勾配を半分にする
        Me._forCalcCapacityRatio = Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits
        If Me._forCalcCapacityRatio > 130 Then
            Me._forCalcCapacityRatio = 130
        End If
        ' Above 100 the ratio climbs at a quarter of its input slope: 120 gives 0.25*120+75 = 105,
        ' and 150, capped to 130, gives 107.5, so the factor is 1.05 or 1.075 after the division
        ' by 100; 90 stays 90 and becomes 0.9.
        If Me._forCalcCapacityRatio > 100 Then
            Me._forCalcCapacityRatio = 0.25 * CType(Me._forCalcCapacityRatio, System.Double) + 75
        End If
        Me._forCalcCapacityRatio /= 100

        '結果オブジェクト作成
        For Each outdoor As Talvato.CalculationObjects.PACOutdoorUnit In Me._parent.OutdoorUnits
            Dim outdoorResult As Talvato.CalculationObjects.PACResultOutdoorUnit
            outdoorResult = New Talvato.CalculationObjects.PACResultOutdoorUnit()
            outdoorResult.OutdoorUnit = outdoor
            Me._resultBase1.OutdoorUnitResults.Add(outdoorResult)
            outdoorResult = New Talvato.CalculationObjects.PACResultOutdoorUnit()
            outdoorResult.OutdoorUnit = outdoor
            Me._resultBase2.OutdoorUnitResults.Add(outdoorResult)
            outdoorResult = New Talvato.CalculationObjects.PACResultOutdoorUnit()
            outdoorResult.OutdoorUnit = outdoor
            Me._result.OutdoorUnitResults.Add(outdoorResult)
        Next

        'Qi補正ここだけ
        If Not Me._defaultInsideTemperature.CoolWB - 4 = 0 Then
            Me._preCapacityRatioQi = (Me._parent.InsideTemperature.CoolWB - 4) / (Me._defaultInsideTemperature.CoolWB - 4)
        End If

        ' A zero DefaultCompression falls back to 1.6 for the high-pressure step;
        ' CalculationPreparation_R32mini later replaces this field with a pressure derived from
        ' DefaultCompression.
        If (Not Me._parent.DefaultCompression = 0) Then
            Me._preHighPressure_Ratio2point1 = Me._parent.DefaultCompression
        Else
            Me._preHighPressure_Ratio2point1 = 1.6
        End If

        '始めに高圧側計算をすませる。
        Me.CalculationST_Oce7b2Way()

        '能力100%車の場合はそれで終わり
        If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 AndAlso _
           Me._parent.OutsideTemperature.CoolDB = Me._defaultOutsideTemperature.CoolDB AndAlso _
           Me._parent.InsideTemperature.CoolWB = Me._defaultInsideTemperature.CoolWB Then
            Me._inputRatio = 1
            Me._capacityRatio = 1
            Me._COP = Me._resultBase1.COP

            Return True
        End If
        Dim calcSubCapaRaito As Decimal = 0
        Dim calcSubInputRaito As Decimal = 0
        ' The auxiliary run sets its own inside wet bulb to 19 and its heat ratio to 0; if
        ' StartCalculation returns False both ceilings stay 0, which also switches off the
        ' capacity cap in the 35 degree step.
        If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso Me._parent.InsideTemperature.CoolWB < Me._defaultInsideTemperature.CoolWB Then
            Dim tmpCalculation As PACCalculation = New PACCalculation(Me._parent)
            tmpCalculation.InsideTemperature.CoolWB = 19
            tmpCalculation.CalculationMode = Me._parent.CalculationMode
            tmpCalculation.HeatCapacityRatioIndoorAndOutdoorUnits = 0
            Try
                If tmpCalculation.StartCalculation() Then
                    calcSubCapaRaito = tmpCalculation.Cool.BeforeRevisionCapacityRatio
                    calcSubInputRaito = tmpCalculation.Cool._inputRatio
                End If
            Catch ex As Exception
                Return False
            End Try
        End If
        ' Must follow CalculationST_Oce7b2Way and precede the 35 degree step, which reads every
        ' _pre field set here.
        Me.CalculationPreparation_R32mini()
        ' 外気温度 35℃の条件
        Me.CalculationOutsideTemperature35_R32mini(calcSubCapaRaito, calcSubInputRaito)

        '35℃の条件なら終わり
        If Me._parent.OutsideTemperature.CoolDB = Me._defaultOutsideTemperature.CoolDB Then
            Me._inputRatio = Me._resultBase2.InputRatio
            Me._capacityRatio = Me._resultBase2.CapacityRatio
            Me._COP = Me._resultBase2.COP
            Return True
        End If

        '外気温度25-45の計算
        Me.CalculationFinal_R32mini(calcSubCapaRaito, calcSubInputRaito)
        Me._inputRatio = Me._result.InputRatio
        Me._capacityRatio = Me._result.CapacityRatio
        Me._COP = Me._result.COP

        Return True

    End Function

    'R32mini先にやらなければいけない事

    Private Sub CalculationPreparation_R32mini()
        '１６. Qi補正	(共通)
        If Not Me._defaultInsideTemperature.CoolWB - 4 = 0 Then
            ' Recomputed here so this routine stands alone with the same Qi rule as the caller.
            Me._preCapacityRatioQi = (Me._parent.InsideTemperature.CoolWB - 4) / (Me._defaultInsideTemperature.CoolWB - 4)
        End If
        '１７. 能力補正	（追加）
        Me._preCapacity = Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._preCapacityRatioQi * Me._forCalcCapacityRatio
        '１８. 吐出温度補正２	（追加）
        Me._preHighPressureSaturationTemperature = (Me._resultBase1.HighPressureSaturationTemperature - 35) * Me._preCapacityRatioQi * Me._forCalcCapacityRatio + 35
        '１９．圧力補正１			（追加)
        Me._preHighPressure = Me.Formula_HighPressure(Me._preHighPressureSaturationTemperature)

        '２０．蒸発温度補正２	（追加）
        Me._preLowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - (19 - Me._resultBase1.LowPressureSaturationTemperature) * Me._preCapacityRatioQi

        '２１．圧力補正２	（追加）
        Me._preLowPressure = Me.Formula_LowPressure(Me._preLowPressureSaturationTemperature)

        '２２．外気側消費電力（補正中）
        Me._preOutsideInput = Me._resultBase1.OutsideInput * Me._parent.PiRatio

        '２８.圧縮機消費電力（補正中）
        Me._preCompInput = Me._preOutsideInput - Me._resultBase1.FanInput
        '２９. 2.0Mpa時の圧縮比（補正中）	（再計算）
        Me._preHighPressure_Ratio2point1 = Me._parent.DefaultCompression * (Me._preLowPressure + 0.1D) - 0.1D
    End Sub

    ' 外気温度 35℃の条件
    Private Sub CalculationOutsideTemperature35_R32mini(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)

        '１．室外温度換算係数	（追加）
        '２．容量比－デフロスト時間	（追加）
        '３．消費電力比－デフロスト時間	（共通）
        Me._resultBase2.AirRatioCapacity = Me.Formula_AirRateCapacity(Me._defaultOutsideTemperature.CoolDB)

        '４．外気風量	（共通）
        Me._resultBase2.OutsideVolumeWindQuantity = 0
        Dim result As PACResultOutdoorUnit
        ' Per-unit air volumes are kept on each result because the fan flow loop near the end
        ' scales each one by the change in total mass flow.
        For Each result In Me._resultBase2.OutdoorUnitResults
            result.VolumeWindQuantity = Me.Formula_VolumeWindQuantity(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            Me._resultBase2.OutsideVolumeWindQuantity += result.VolumeWindQuantity
        Next

        ' Mass flow is volume divided by the air ratio; with a zero ratio it keeps its previous
        ' value.
        If Not Me._resultBase2.AirRatioCapacity = 0 Then
            Me._resultBase2.OutsideMassQuantity = Me._resultBase2.OutsideVolumeWindQuantity / Me._resultBase2.AirRatioCapacity
        End If

        '５．冷媒質量流量補正 ★★★★

        '１０. 高圧飽和温度	（追加）
        '１１．凝縮温度差補正	（追加）
        '１２．凝縮温度差補正２	（追加）
        '１３．蒸発温度差	（追加）
        '１４．温度比１	（追加）★
        '１５．蒸発温度	（追加）
        '１６．高圧側		（追加）
        '１７．低圧側		（追加）
        '１８．圧縮比			（追加）
        Me._resultBase2.DeltaTc = Me._preHighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
        ' DeltaTc is saved so it can be restored if the F2WAY adjustment leaves the condensing
        ' temperature unchanged; e.g. 53.9 against 35 gives 18.9, and with DeltaTe 14.4 the stored
        ' ratio is 1.3125.
        Dim localPreDeltaTc As Decimal = Me._resultBase2.DeltaTc
        Me._resultBase2.DeltaTe = Me._parent.InsideTemperature.CoolWB - Me._preLowPressureSaturationTemperature
        If Not Me._resultBase2.DeltaTe = 0 Then
            Me._resultBase2.DeltaTcDivideDeltaTe = Me._resultBase2.DeltaTc / Me._resultBase2.DeltaTe
        End If
        ' This equals _preHighPressureSaturationTemperature; the local copy keeps that starting
        ' value for the compression-ratio and low-side flowchart calls after later overwrites.
        Me._resultBase2.HighPressureSaturationTemperature = Me._defaultOutsideTemperature.CoolDB + Me._resultBase2.DeltaTc
        Dim localHighPressureSaturationTemperature As Decimal = Me._resultBase2.HighPressureSaturationTemperature
        Me._resultBase2.HighPressure = Me.Formula_HighPressure(Me._resultBase2.HighPressureSaturationTemperature)

        '１９．圧縮機消費電力	（追加’５’比）
        If Not Me._preLowPressure + 0.1D = 0 Then
            ' This first compression ratio uses the corrected low pressure, not one derived from
            ' _resultBase2.
            Me._resultBase2.CompressionRatio = (Me._resultBase2.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
        End If
        '２０. 圧縮機軸動力COP			（追加)
        Me._resultBase2.CompCOP = Me.Formula_CompCOP(Me._resultBase2.CompressionRatio, Me._parent.CalculationMode)
        '２１． 圧縮機消費電力	（補正中）
        If Not Me._resultBase2.CompCOP = 0 Then
            ' Compressor input is the corrected capacity divided by the COP derived from the
            ' compression ratio above.
            Me._resultBase2.CompInput = Me._preCapacity / Me._resultBase2.CompCOP
        End If
        '２２．室外機風機消費電力  （追加）
        Me._resultBase2.FanInput = 0
        For Each result In Me._resultBase2.OutdoorUnitResults
            result.FanInput = Me.Formula_FanInput(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            Me._resultBase2.FanInput += result.FanInput
        Next
        '２３．外気側消費電力	（補正中）
        Me._resultBase2.OutsideInput = Me._resultBase2.CompInput + Me._resultBase2.FanInput
        '２４．消費電力比	（補正中）（計算）
        If Not Me._resultBase1.OutsideInput = 0 Then
            Me._resultBase2.InputRatio = Me._resultBase2.OutsideInput / Me._resultBase1.OutsideInput
        End If
        ' High pressure is not allowed below the floor from CalculationPreparation_R32mini, and
        ' SaveHighPressure keeps that floored value for the mass-flow check near the end.
        If Me._resultBase2.HighPressure < Me._preHighPressure_Ratio2point1 Then
            Me._resultBase2.HighPressure = Me._preHighPressure_Ratio2point1
        End If
        Me._resultBase2.SaveHighPressure = Me._resultBase2.HighPressure

        '２５．圧縮比	（補正中）（計算）
        ' 追加 -------------------
        If Not Me._parent.WholeOutdoorUnits.CoolLowPressure + 0.1D = 0 Then
            Me._resultBase2.CompressionRatio = (Me._resultBase2.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
        End If
        ' ------------------------

        '２６．高圧飽和温度	（補正中）
        If Not Me._parent.InsideTemperature.CoolWB = Me._defaultInsideTemperature.CoolWB Then
            Me._resultBase2.HighPressureSaturationTemperature = _
                Me.Formula_HighPressureSaturationTemperature(Me._resultBase2.HighPressure)
        End If
        '２７．凝縮温度差補正	（補正中）
        Dim preDeltaTc As Decimal
        preDeltaTc = Me._parent.OutsideTemperature.CoolDB + Me._resultBase2.DeltaTc
        '２８．凝縮温度差補正２	（補正中）	
        Dim preHighPressureSaturationTemperature As Decimal = Me._resultBase2.HighPressureSaturationTemperature
        '２９．温度比２	（補正中）（計算）
        If Not Me._resultBase2.DeltaTc = 0 And Not Me._resultBase2.DeltaTe = 0 Then
            ' Only when the compressor draws more than the corrected compressor input is the ratio
            ' re-solved against a capacity of rated times the ratio factor; the condensing
            ' temperature is re-solved only if that actually changed the ratio.
            Dim saveCompRatio As Decimal = Me._resultBase2.CompressionRatio
            If Me._resultBase2.CompInput > _preCompInput Then
                Me._resultBase2.CompressionRatio = Me.Calculation_CompressionRatioUnder130Percent( _
                            Me._defaultOutsideTemperature.CoolDB _
                            , Me._parent.InsideTemperature.CoolWB _
                            , Me._resultBase2.DeltaTc _
                            , Me._resultBase2.DeltaTe _
                            , Me._resultBase1.DeltaTe _
                            , localHighPressureSaturationTemperature _
                            , Me._preLowPressureSaturationTemperature _
                            , Me._preCompInput _
                            , Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio)
            End If
            If Not saveCompRatio = Me._resultBase2.CompressionRatio Then
                Me._resultBase2.HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature( _
                Me._defaultOutsideTemperature.CoolDB _
                , Me._parent.InsideTemperature.CoolWB _
                , Me._resultBase2.DeltaTc _
                , Me._resultBase2.DeltaTe _
                , Me._resultBase2.HighPressureSaturationTemperature _
                , Me._preLowPressureSaturationTemperature _
                , Me._resultBase2.CompressionRatio)
            End If
        End If
        If Not Me._resultBase2.HighPressureSaturationTemperature = preHighPressureSaturationTemperature Then
            Me._resultBase2.DeltaTc = Me._resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
        End If

        ' DeltaTe follows DeltaTc through the fixed ratio stored earlier, so with ratio 1.3125 a
        ' DeltaTc of 21 gives a DeltaTe of 16.
        If Not Me._resultBase2.DeltaTcDivideDeltaTe = 0 Then
            Me._resultBase2.DeltaTe = Me._resultBase2.DeltaTc / Me._resultBase2.DeltaTcDivideDeltaTe
        End If

        '３０.	蒸発温度	（補正中）
        Me._resultBase2.LowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - Me._resultBase2.DeltaTe
        '３１．高圧側	（補正中）（計算）
        Me._resultBase2.HighPressure = Me.Formula_HighPressure(Me._resultBase2.HighPressureSaturationTemperature)
        ' ----------------------------------
        'MaxReset
        Dim saveHighPressure As Decimal = Me._resultBase2.HighPressure

        '３２．低圧側	（補正中）（計算）
        Me._resultBase2.LowPressure = Me.Formula_LowPressure(Me._resultBase2.LowPressureSaturationTemperature)
        '３３．圧縮比	（補正中）（計算）
        Me._resultBase2.CompressionRatio = (Me._resultBase2.HighPressure + 0.1D) / (Me._resultBase2.LowPressure + 0.1D)


        '３２．高圧飽和温度	（補正中）
        Me._resultBase2.HighPressureSaturationTemperature = _
            Me.Flowchart_HighPressureSaturationTemperature_F2WAY(saveHighPressure, Me._resultBase2.HighPressureSaturationTemperature)

        '３３．凝縮温度差補正	（補正中）
        If Not Me._resultBase2.HighPressureSaturationTemperature = preHighPressureSaturationTemperature Then
            Me._resultBase2.DeltaTc = Me._resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
        Else
            Me._resultBase2.DeltaTc = localPreDeltaTc
        End If
        If Not Me._resultBase2.DeltaTcDivideDeltaTe = 0 Then
            Me._resultBase2.DeltaTe = Me._resultBase2.DeltaTc / Me._resultBase2.DeltaTcDivideDeltaTe
        End If

        '３４．蒸発温度	（補正中）
        Me._resultBase2.LowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - Me._resultBase2.DeltaTe

        '３５．高圧側	（補正中）（計算）
        Me._resultBase2.HighPressure = Me.Formula_HighPressure(Me._resultBase2.HighPressureSaturationTemperature)
        '３６．低圧側	（補正中）（計算）
        Me._resultBase2.LowPressure = Me.Formula_LowPressure(Me._resultBase2.LowPressureSaturationTemperature)
        '３７．圧縮比	（補正中）（計算）
        Me._resultBase2.CompressionRatio = (Me._resultBase2.HighPressure + 0.1D) / (Me._resultBase2.LowPressure + 0.1D)

        '３８．蒸発温度	（補正中）
        Me._resultBase2.LowPressureSaturationTemperature =
            Me.Flowchart_LowPressureSaturationTemperature_F2WAY(saveHighPressure, Me._resultBase2.HighPressureSaturationTemperature, _
                                             Me._resultBase2.LowPressureSaturationTemperature, localHighPressureSaturationTemperature)

        '３９．低圧側	（補正中）（計算）
        Me._resultBase2.LowPressure = Me.Formula_LowPressure(Me._resultBase2.LowPressureSaturationTemperature)
        '４０．圧縮比	（補正中）（計算）
        Me._resultBase2.CompressionRatio = (Me._resultBase2.HighPressure + 0.1D) / (Me._resultBase2.LowPressure + 0.1D)
        '４１．蒸発温度差	 (補正中）
        Me._resultBase2.DeltaTe = Me._parent.InsideTemperature.CoolWB - Me._resultBase2.LowPressureSaturationTemperature
        '４２．温度比２	（補正中）（計算）

        Me._resultBase2.DeltaTcDivideDeltaTe = If(Me._resultBase2.DeltaTe = 0, 0, Me._resultBase2.DeltaTc / Me._resultBase2.DeltaTe)

        'Calculation_CompressionRatioUnder130PercentR32mini =>追加
        If saveHighPressure >= Me._parent.MaxPressure Then
            Me._resultBase2.CompressionRatio = Me.Calculation_CompressionRatioUnder130Percent( _
                        Me._defaultOutsideTemperature.CoolDB _
                        , Me._parent.InsideTemperature.CoolWB _
                        , Me._resultBase2.DeltaTc _
                        , Me._resultBase2.DeltaTe _
                        , Me._resultBase1.DeltaTe _
                        , Me._resultBase2.HighPressureSaturationTemperature _
                        , Me._resultBase2.LowPressureSaturationTemperature _
                        , Me._preCompInput _
                        , Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio)
        End If


        ' ----------------------------------
        '１７．能力比	（補正中）（計算）（１）W64（１）D64 20100910
        If Me._parent.MaxPressure < saveHighPressure Then
            Dim highPressureSaturationTemperatureWK As Decimal = Me._resultBase2.HighPressureSaturationTemperature
            Me._resultBase2.HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature( _
                Me._defaultOutsideTemperature.CoolDB _
                , Me._parent.InsideTemperature.CoolWB _
                , Me._resultBase2.DeltaTc _
                , Me._resultBase2.DeltaTe _
                , Me._resultBase2.HighPressureSaturationTemperature _
                , Me._resultBase2.LowPressureSaturationTemperature _
                , Me._resultBase2.CompressionRatio)
            If Not Me._resultBase2.HighPressureSaturationTemperature = highPressureSaturationTemperatureWK Then
                Me._resultBase2.DeltaTc = Me._resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
            End If
        End If

        If Not Me._resultBase2.DeltaTcDivideDeltaTe = 0 Then
            Me._resultBase2.DeltaTe = Me._resultBase2.DeltaTc / Me._resultBase2.DeltaTcDivideDeltaTe
        Else
            Me._resultBase2.DeltaTe = 0
        End If

        ' The capacity ratio is the evaporating difference relative to the base one; factors above
        ' 1 scale it only when the inside wet bulb is at or above default, e.g. DeltaTe 15 against
        ' 14.4 with 1.05 gives about 1.094.
        If Me._forCalcCapacityRatio <= 1 Then
            If Not Me._resultBase1.DeltaTe * Me._forCalcCapacityRatio = 0 Then
                Me._resultBase2.CapacityRatio = (Me._resultBase2.DeltaTe / Me._resultBase1.DeltaTe) * Me._forCalcCapacityRatio
            End If
        Else
            If Me._parent.InsideTemperature.CoolWB >= Me._defaultInsideTemperature.CoolWB Then
                Me._resultBase2.CapacityRatio = (Me._resultBase2.DeltaTe / Me._resultBase1.DeltaTe) * Me._forCalcCapacityRatio
            Else
                Me._resultBase2.CapacityRatio = Me._resultBase2.DeltaTe / Me._resultBase1.DeltaTe
            End If
        End If
        ' The uncapped ratio is kept for BeforeRevisionCapacityRatio and for the COP numerator;
        ' saveCapacityRatio converts it to the unit total, e.g. 0.95 at 120% gives 1.14.
        Me._beforeRevisionCapacityRatio = Me._resultBase2.CapacityRatio
        Dim saveCapacityRatio As Decimal = (Me._beforeRevisionCapacityRatio * Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100
        ' The auxiliary wet-bulb-19 capacity ratio acts as a ceiling, and only when that run
        ' produced a positive value.
        If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _
            Me._parent.InsideTemperature.CoolWB < Me._defaultInsideTemperature.CoolWB AndAlso _
            calcSubCapaRaito > 0 Then
            If saveCapacityRatio >= calcSubCapaRaito Then
                Me._resultBase2.CapacityRatio = calcSubCapaRaito
            Else
                Me._resultBase2.CapacityRatio = saveCapacityRatio
            End If
        End If

        '吐出補正

        'Limit　外気温度でレンジを15℃にする。
        If Me._parent.OutsideTemperature.CoolDB > 46 Then
            Dim capacityRatio As Decimal

            capacityRatio = Me._resultBase2.CapacityRatio * 0.93D * (1 - ((Me._parent.OutsideTemperature.CoolDB - 46) / 6) * 0.623655913978495D)
            Me._resultBase2.CapacityRatio = capacityRatio
        ElseIf Me._parent.OutsideTemperature.CoolDB > 40 Then
            Dim capacityRatio As Decimal
            capacityRatio = Me._resultBase2.CapacityRatio * (1 - ((Me._parent.OutsideTemperature.CoolDB - 40) / 6) * 0.025D)
            Me._resultBase2.CapacityRatio = capacityRatio
        End If

        ''念のため
        Me._resultBase2.DeltaT = Me._resultBase2.HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
        '       冷媒質量流量	（補正中）
        Dim saveOutsideMassQuantity As Decimal = Me._resultBase2.OutsideMassQuantity
        If Me._resultBase2.SaveHighPressure <= Me._preHighPressure_Ratio2point1 Then
            Me._resultBase2.OutsideMassQuantity = Me._resultBase2.OutsideMassQuantity * (Me._resultBase2.DeltaTc / Me._resultBase2.DeltaTc)
        End If
        '６７．外気風量	（補正中）
        Me._resultBase2.OutsideVolumeWindQuantity = Me._resultBase2.OutsideMassQuantity * Me._resultBase2.AirRatioCapacity
        '★★アスペクト比
        '        (1)アスペクト比算出時の外気風量	
        'Rev1.2	   ファン風量	（補正中）
        ' 	        (計算）'' = 外気風量 / ファン台数
        '★★アスペクト比
        '        (2)ファン風量	
        For Each result In Me._resultBase2.OutdoorUnitResults
            ' Each unit's flow is scaled by total new over old mass flow, so an unchanged mass
            ' flow leaves WindQuantity equal to VolumeWindQuantity, and fan speed is derived from
            ' that flow.
            result.WindQuantity = result.VolumeWindQuantity * Me._resultBase2.OutsideMassQuantity / saveOutsideMassQuantity
            result.FanRPM = Me.Formula_FanRPM(result.WindQuantity, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
        Next

        '２．圧縮機軸動力COP	（補正中）（計算）
        Me._resultBase2.CompCOP = Me.Formula_CompCOP(Me._resultBase2.CompressionRatio, Me._parent.CalculationMode)

        '１９．圧縮機消費電力	（補正中）（計算）（１）W58
        '２５．圧縮機消費電力	（補正中）（計算）（２）W82
        If Not Me._resultBase2.CompCOP = 0 Then
            ' Compressor input now uses the limited and capped capacity ratio, not the corrected
            ' capacity used earlier.
            Me._resultBase2.CompInput = _
                Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._resultBase2.CapacityRatio / Me._resultBase2.CompCOP
        End If
        ''-------24.12.16
        '１７． 室外機風機消費電力　	（補正中）
        Me._resultBase2.FanInput = 0
        For Each result In Me._resultBase2.OutdoorUnitResults

            ' Fan input is recomputed from the adjusted fan speed rather than the rated one.
            result.FanInput = Me.Formula_FanInput(result.FanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
            Me._resultBase2.FanInput += result.FanInput
        Next

        '２３．外気側消費電力	（補正中）
        Me._resultBase2.OutsideInput = Me._resultBase2.CompInput + Me._resultBase2.FanInput

        '２４．消費電力比	（補正中）
        If Not Me._resultBase1.OutsideInput = 0 Then
            Me._resultBase2.InputRatio = (Me._resultBase2.OutsideInput / _
                                          Me._resultBase1.OutsideInput)
        End If


        ' The input ratio never ends above the auxiliary input ratio: if capacity reached the
        ' auxiliary capacity ratio it becomes exactly that value, otherwise the smaller of the two
        ' is kept.
        If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _
            Me._parent.InsideTemperature.CoolWB < 19 Then
            Dim saveRatio As Decimal = Me._resultBase2.InputRatio
            If saveCapacityRatio >= calcSubCapaRaito Then
                saveRatio = calcSubInputRaito
            End If
            If saveRatio <= calcSubInputRaito Then
                Me._resultBase2.InputRatio = saveRatio
            Else
                Me._resultBase2.InputRatio = calcSubInputRaito
            End If
        End If

        '２５．COP	（補正中）
        If Not (Me._resultBase1.OutsideInput * Me._resultBase2.InputRatio) = 0 Then
            '２６．能力比	（補正中）
            '２７．COP	（最終値）
            Me._resultBase2.COP = (Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._beforeRevisionCapacityRatio) / _
                                  (Me._resultBase1.OutsideInput * Me._resultBase2.InputRatio)
        End If

    End Sub

#End Region

End Class
