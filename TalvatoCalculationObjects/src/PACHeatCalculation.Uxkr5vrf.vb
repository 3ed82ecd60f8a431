' Computes heating-mode performance for a system of several outdoor units in three stages that
' share state through inherited fields. A rated pass fills _resultBase1. A preparation step fills
' the _pre* fields from _resultBase1 and the parent's inputs. An outside-temperature pass fills
' _resultBase2 and reads both earlier stages: rated mass flow, enthalpy, refrigerant ratio, fan
' and outside input, and the prepared capacity ratio, high pressure, low enthalpy and compressor
' input. Each pass sums per-unit air volume and fan input over the outdoor unit results. It then
' moves back and forth between saturation temperature, enthalpy and pressure to settle the
' compression ratio, compressor COP, input and COP. The final preparation refills the same _pre*
' fields, scaled by the actual indoor dry-bulb temperature instead of the default one.
Partial Public Class PACHeatCalculation

    Inherits Global.Talvato.CalculationObjects.PACCalculationBase

#Region "Variables(privaate, protected)"
#End Region

#Region "前提クラス変数"
#End Region

#Region "Procedures"

#Region "approach"

#Region "calculation1"

#Region "functions 1"
#End Region

#Region "sub routines 1"
    ''' <summary>処理方式N：計算基準表S-VRFマルチ形1(Uxkr5vrf)</summary>
    ''' <remarks>薄青色(Unlocked-Blue) (セルの数式：計算値オーバーライド)</remarks>
    Private Sub CalculationST_Uxkr5vrf()
        'Preparation
        Me._resultBase1.AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.HeatWB) '(O-6)
        ' Enthalpy at the default outside wet-bulb temperature; every ΔE and low-side enthalpy
        ' later in this pass is measured against it.
        Me._resultBase1.OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._defaultOutsideTemperature.HeatWB) '(O-8)

        'maybe 200V-50Hz Calculation
        Me._resultBase1.OutsideVolumeWindQuantity = 0D '(B-5)
        '(B-5) = (B-10)(ward)+ (o-10)(backward)
        For Each resOutdoorUnit In Me._resultBase1.OutdoorUnitResults
            'Data Set (currently only used data:o-4,5 j-4,5 k-4,5 l-4,5 m-4,5 n-4,5 o-4,5 p-4,5)
            '(o-10)
            resOutdoorUnit.VolumeWindQuantity = Formula_CapacityWindQuantity(resOutdoorUnit.OutdoorUnit.HeatFanRPM,
                                                                                  resOutdoorUnit.OutdoorUnit.HeatFanCount,
                                                                                  resOutdoorUnit.OutdoorUnit.HorsePower,
                                                                                  Me._parent.CalculationMode) '(O-x)

            '(B-5)　=　(B-10) + (o-10)
            Me._resultBase1.OutsideVolumeWindQuantity += resOutdoorUnit.VolumeWindQuantity '(B-5) = (B-10) + (o-10) + ... (o-17)
        Next
        ' Mass flow is volume flow divided by air specific volume, e.g. 200 / 0.8 = 250. When the
        ' specific volume is zero, OutsideMassQuantity keeps whatever value it already had.
        If Me._resultBase1.AirRatioCapacity <> 0 Then
            Me._resultBase1.OutsideMassQuantity = Me._resultBase1.OutsideVolumeWindQuantity / Me._resultBase1.AirRatioCapacity '(B-7) = (B-5) รท (o-6)
        End If

        'Preparation
        Me._resultBase1.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.HeatHighPressure) '(B-8)
        ' First estimate of low-side saturation temperature, taken from the system's heating low
        ' pressure; it is replaced several times below.
        Me._resultBase1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.HeatLowPressure) '(B-9)

        '低圧飽和温度エンタルピーの計算
        Dim pLowPressureSaturationEnthalpy1 As Decimal = 0D
        Dim pLowerTemp As Decimal = Me._resultBase1.LowPressureSaturationTemperature '低圧飽和温度
        ' Cubic fit from low saturation temperature to enthalpy; at 0 the result is just the
        ' constant term. The same inline polynomial appears in four more places in this file, so a
        ' coefficient change has to be made in every copy to keep them in step.
        pLowPressureSaturationEnthalpy1 = 0.000295465 * pLowerTemp ^ 3 + 0.02372061 * pLowerTemp ^ 2 + 1.733412246 * pLowerTemp + 9.41350948
        Me._resultBase1.LowPressureSaturationEnthalpy = pLowPressureSaturationEnthalpy1

        'ΔE修正値ラベルの計算（table100.lbl_DeltaE_Revision.Textに該当）
        '=N6(Me._resultBase1.OutsideTemperatureEnthalpy-(N7-0)Me._resultBase1.LowPressureSaturationEnthalpy)
        Me._resultBase1.DeltaE_Revision = Me._resultBase1.OutsideTemperatureEnthalpy - Me._resultBase1.LowPressureSaturationEnthalpy

        '低圧湿度エンタルピーの計算（O-8 - N9）
        Me._resultBase1.LowPressureSaturationEnthalpy = Me._resultBase1.OutsideTemperatureEnthalpy - Me._resultBase1.DeltaE_Revision

        ' DeltaE_Revision was just set to outside enthalpy minus low enthalpy, so subtracting it
        ' back yields that same enthalpy; the temperature is then re-derived through the inverse
        ' helper instead of keeping the pressure-based value set above.
        Me._resultBase1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(Me._resultBase1.LowPressureSaturationEnthalpy) 'LPSE=>LPST(B-9)

        '低圧飽和温度エンタルピーの計算
        Dim tempLow As Decimal = 0D
        ' Recomputes the enthalpy with the cubic from the helper-inverted temperature, so the
        ' stored temperature and enthalpy pair reflect one more round trip through both
        ' conversions.
        Dim pLowerTemp2 As Decimal = Me._resultBase1.LowPressureSaturationTemperature
        tempLow = 0.000295465 * pLowerTemp2 ^ 3 + 0.02372061 * pLowerTemp2 ^ 2 + 1.733412246 * pLowerTemp2 + 9.41350948
        Me._resultBase1.LowPressureSaturationEnthalpy = tempLow


        'ΔE修正値ラベルの計算（table100.lbl_DeltaE_Revision.Textに該当）
        Me._resultBase1.DeltaE_Revision = Me._resultBase1.OutsideTemperatureEnthalpy - Me._resultBase1.LowPressureSaturationEnthalpy

        '低圧湿度エンタルピーの再計算（table100.OutsideTemperatureEnthalpyに該当）
        Me._resultBase1.LowPressureSaturationEnthalpy = Me._resultBase1.OutsideTemperatureEnthalpy - Me._resultBase1.DeltaE_Revision
        ' Temperature re-inverted from the recomputed enthalpy; ΔTe below is taken from this
        ' value.
        Me._resultBase1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(Me._resultBase1.LowPressureSaturationEnthalpy) 'LPSE=>LPST(B-9)

        ' ΔTc is the gap between high-side saturation temperature and default indoor dry bulb; ΔTe
        ' is the gap between outside wet bulb and low-side saturation temperature.
        Me._resultBase1.DeltaTc = Me._resultBase1.HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB '(B-10)
        Me._resultBase1.DeltaTe = Me._defaultOutsideTemperature.HeatWB - Me._resultBase1.LowPressureSaturationTemperature '(B-11)
        ' The ΔTc/ΔTe ratio is only written when ΔTe is non-zero; otherwise the previous ratio
        ' stays.
        If Me._resultBase1.DeltaTe <> 0 Then
            Me._resultBase1.DeltaTcDivideDeltaTe = Me._resultBase1.DeltaTc / Me._resultBase1.DeltaTe '(B-12)=(B-10)÷(B-11)
        End If
        Me._resultBase1.LowPressure = Formula_LowPressure(Me._resultBase1.LowPressureSaturationTemperature) '(B-14)
        ' Compression ratio on pressures offset by 0.1 on both sides; this first value uses the
        ' input high pressure and is replaced further down once HighPressure is derived.
        Me._resultBase1.CompressionRatio = (Me._parent.WholeOutdoorUnits.HeatHighPressure + 0.1D) _
                                         / (Me._resultBase1.LowPressure + 0.1D) '(B-15) = ({{HeatHighPressure}}+0.1)÷B-14

        ' Refrigerant specific volume at the derived low pressure; the outside-temperature pass
        ' passes this rated value to Capa_calc_miniVRF.
        Me._resultBase1.RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(Me._resultBase1.LowPressure) '(B-24)
        ' Low saturation temperature is re-derived from the pressure, and its enthalpy now comes
        ' from the helper rather than the inline cubic.
        Me._resultBase1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._resultBase1.LowPressure) '(LPST)=Low pressure value from condition
        Me._resultBase1.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(Me._resultBase1.LowPressureSaturationTemperature) '(B-25)
        ' Rebuilding the temperature as ΔTc plus indoor dry bulb gives the value that ΔTc was
        ' taken from; HighPressure derived from it feeds the final compression ratio.
        Me._resultBase1.HighPressureSaturationTemperature = Me._resultBase1.DeltaTc + Me._defaultInsideTemperature.HeatDB '(B-8)
        Me._resultBase1.HighPressure = Formula_HighPressure(Me._resultBase1.HighPressureSaturationTemperature) '(B-13)

        ' ΔTe is recomputed from the latest low saturation temperature and converted back into
        ' that temperature, so the enthalpy and pressure below stay consistent with ΔTe.
        Me._resultBase1.DeltaTc = Me._resultBase1.HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB '(B-10)
        Me._resultBase1.DeltaTe = Me._defaultOutsideTemperature.HeatWB - Me._resultBase1.LowPressureSaturationTemperature '(B-11)
        'Exception when 200V-50Hz (Works because we are dividing)
        'Return to original DTe on final value
        Me._resultBase1.LowPressureSaturationTemperature = Me._defaultOutsideTemperature.HeatWB - Me._resultBase1.DeltaTe '(B-9)
        Me._resultBase1.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(Me._resultBase1.LowPressureSaturationTemperature) '(B-19)

        ' Low pressure re-derived from the rebuilt temperature so that numerator and denominator
        ' of the ratio both come from derived pressures.
        Me._resultBase1.LowPressure = Formula_LowPressure(Me._resultBase1.LowPressureSaturationTemperature) '(B-14)

        ' Final compression ratio, e.g. HighPressure 2.9 and LowPressure 0.6 give 3.0 / 0.7 ≈
        ' 4.29.
        Me._resultBase1.CompressionRatio = (Me._resultBase1.HighPressure + 0.1D) _
                                         / (Me._resultBase1.LowPressure + 0.1D) '(B-15) = B-13+0.1)÷(B-14+0.1)

        ' Compressor COP depends on compression ratio and calculation mode. CompInput divides
        ' rated capacity by COP + 1, e.g. 28 / (3 + 1) = 7.
        Me._resultBase1.CompCOP = Formula_CompCOP(Me._resultBase1.CompressionRatio, Me._parent.CalculationMode) '(B-16)
        Me._resultBase1.CompInput = (Me._parent.WholeOutdoorUnits.HeatRatedCapacity * 1.0D) / (Me._resultBase1.CompCOP + 1) '(B-17)

        ' The total is reset before summing so a repeated call does not accumulate; each unit's
        ' own fan input is also stored on its result object.
        Me._resultBase1.FanInput = 0D '(B-18)
        For Each resOutdoorUnit In Me._resultBase1.OutdoorUnitResults
            resOutdoorUnit.FanInput = Formula_FanInput(resOutdoorUnit.OutdoorUnit.HeatFanRPM,
                                                                               resOutdoorUnit.OutdoorUnit.HeatFanCount,
                                                                               resOutdoorUnit.OutdoorUnit.HorsePower,
                                                                               Me._parent.CalculationMode) '(O-x)
            Me._resultBase1.FanInput += resOutdoorUnit.FanInput '(B-18) = (B-18)+(O-12)...(O-19)
        Next

        ' Outside input is compressor plus fan input; COP is rated capacity over that, e.g. 28 /
        ' (7 + 1) = 3.5.
        Me._resultBase1.OutsideInput = Me._resultBase1.CompInput + Me._resultBase1.FanInput '(B-19)
        Me._resultBase1.COP = Me._parent.WholeOutdoorUnits.HeatRatedCapacity / Me._resultBase1.OutsideInput '(B-20)

    End Sub
#End Region

#End Region

#Region "calculation2"
#Region "function"
#End Region

#Region "sub routines 2"
    ''' <summary>処理方式N：計算準備</summary>
    ''' <remarks></remarks>
    Private Sub CalculationPreparation_Uxkr5vrf_Base2()
        ' With the ratio fixed at 1, preCapacity is rated capacity times _forCalcCapacityRatio and
        ' the prepared high saturation temperature equals the rated pass's value.
        Me._preCapacityRatioQi = 1.0D '(B-86)
        Me._preCapacity = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * Me._preCapacityRatioQi * Me._forCalcCapacityRatio '(B-89)
        Me._preHighPressureSaturationTemperature = (Me._resultBase1.HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB) * Me._preCapacityRatioQi + Me._defaultInsideTemperature.HeatDB '(B-95)=(B-8-31)
        Me._preHighPressure = Formula_HighPressure(Me._preHighPressureSaturationTemperature) '(B-91)

        ' The prepared low side starts from the input heating low pressure, then goes to
        ' temperature and to enthalpy through the cubic.
        Me._preLowPressure = Me._parent.WholeOutdoorUnits.HeatLowPressure '(B-92)
        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._preLowPressure) '(B-93)

        '低圧飽和温度エンタルピーの計算（LPSE）
        Dim preLowPressureSaturationEnthalpy As Decimal = 0D
        Dim preLowerTemp2 As Decimal = Me._preLowPressureSaturationTemperature '低圧飽和温度
        preLowPressureSaturationEnthalpy = 0.000295465 * preLowerTemp2 ^ 3 + 0.02372061 * preLowerTemp2 ^ 2 + 1.733412246 * preLowerTemp2 + 9.41350948
        'Formulated Ents above for preLowPressureSaturationEnthalpy
        Me._preLowPressureSaturationEnthalpy = preLowPressureSaturationEnthalpy '(B-100)
        ' The enthalpy gap to outside air is scaled by _forCalcCapacityRatio, e.g. outside 20, low
        ' 10 and ratio 0.8 give ΔE 8 and a low enthalpy of 12. Temperature is then inverted and
        ' the enthalpy recomputed from it.
        Me._preDeltaE = (Me._resultBase1.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._forCalcCapacityRatio  '(B-97)
        Me._preLowPressureSaturationEnthalpy = Me._resultBase1.OutsideTemperatureEnthalpy - Me._preDeltaE '(B-100)
        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(Me._preLowPressureSaturationEnthalpy) '(B-94)

        '低圧飽和温度エンタルピーの再計算（LPSE）
        preLowerTemp2 = Me._preLowPressureSaturationTemperature
        preLowPressureSaturationEnthalpy = 0.000295465 * preLowerTemp2 ^ 3 + 0.02372061 * preLowerTemp2 ^ 2 + 1.733412246 * preLowerTemp2 + 9.41350948
        Me._preLowPressureSaturationEnthalpy = preLowPressureSaturationEnthalpy '(B-100)

        ' Prepared outside input is the rated input scaled by PiRatioH, e.g. 8 × 1.2 = 9.6.
        ' Removing the rated fan input, 9.6 − 1 = 8.6, gives the compressor input passed to
        ' CAPA_R_calc.
        Me._preOutsideInput = Me._resultBase1.OutsideInput * Me._parent.PiRatioH '(B-112)
        Me._preCompInput = Me._preOutsideInput - Me._resultBase1.FanInput '(B-113)
    End Sub

    ''' <summary>処理方式I（マルチ）：6℃</summary>
    ''' <remarks></remarks>
    Private Sub CalculationOutsideTemperature6_Uxkr5vrf()
        '外気温度(DB/WB) 6.0℃/5.0℃
        Me._resultBase2.AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.HeatWB) '(O-6)=ObjectData({{空気比容積<BR>:mWB}}=5℃)
        ' Same air-side preparation as the rated pass, now stored in _resultBase2 and taken at the
        ' same default wet bulb.
        Me._resultBase2.OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(Me._defaultOutsideTemperature.HeatWB) '(O-8)=外気温度エンタルピー[kJ/kg]

        ' Reset before summing so repeated calls do not accumulate.
        Me._resultBase2.OutsideVolumeWindQuantity = 0 '(B-99)
        '(B-99) = (B-107)(ward)+ (O-10)(backward)
        For Each resOutdoorUnit In Me._resultBase2.OutdoorUnitResults
            'Data Set (currently only used data:O-4,5 J-4,5 K-4,5 L-4,5 M-4,5 N-4,5 O-4,5 P-4,5)
            '(O-10)　:= (O-4)x(J-T-4)4 x 60 x (K-L-M+N) x (O-5^3) x L^2 x (5.65 ÷1000° ^ 2 ÷ 2.8 ^3)
            resOutdoorUnit.VolumeWindQuantity = Formula_CapacityWindQuantity(resOutdoorUnit.OutdoorUnit.HeatFanRPM,
                                                                                   resOutdoorUnit.OutdoorUnit.HeatFanCount,
                                                                                   resOutdoorUnit.OutdoorUnit.HorsePower,
                                                                                   Me._parent.CalculationMode) '(O-x)

            '(B-99)　=　(B-107) + (O-10)
            Me._resultBase2.OutsideVolumeWindQuantity += resOutdoorUnit.VolumeWindQuantity '(B-99) = (B-107) + (O-10) + ... (O-17)
        Next
        If Me._resultBase2.AirRatioCapacity <> 0 Then
            Me._resultBase2.OutsideMassQuantity = Me._resultBase2.OutsideVolumeWindQuantity / Me._resultBase2.AirRatioCapacity '(B-101) = (B-99) รท (O-6)
        End If

        ' ΔE uses the prepared low enthalpy rather than this pass's own and is scaled by the
        ' prepared capacity ratio.
        Me._resultBase2.DeltaE_Revision = (Me._resultBase2.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) _
                                        * Me._preCapacityRatioQi '(B-104)
        '教示　ある鑑賞で　（B-104）＝（O-8）ー（0-100）（次鑑賞）　（sheet1-に記載）

        Dim totalVolumeCapacity As Decimal = 0D
        ' Air volume and specific volume are summed again independently of the loop above, giving
        ' this pass's mass flow. SigmaDeltaE scales ΔE by rated mass flow over that, e.g. 8 × 250
        ' / 200 = 10. With zero specific volume, SigmaDeltaE keeps its previous value.
        Dim capacityBase6 As Decimal = Formula_AirRateCapacity(Me._defaultOutsideTemperature.HeatWB) '(O-6)=ObjectData({{空気比容積<BR>:mWB}}=5℃)
        For Each resOutdoorUnit In Me._resultBase2.OutdoorUnitResults
            totalVolumeCapacity += Formula_CapacityWindQuantity(resOutdoorUnit.OutdoorUnit.HeatFanRPM,
                                                                                   resOutdoorUnit.OutdoorUnit.HeatFanCount,
                                                                                   resOutdoorUnit.OutdoorUnit.HorsePower,
                                                                                   Me._parent.CalculationMode)
        Next
        If capacityBase6 <> 0 Then
            totalVolumeCapacity = totalVolumeCapacity / capacityBase6
            '(B-103)　＝　（N-104）ｘ（B-101）　÷　（O-113/O-6)  (Single Fan,200V-50,Hz,V-4,5くらい)
            Me._resultBase2.SigmaDeltaE = Me._resultBase2.DeltaE_Revision * Me._resultBase1.OutsideMassQuantity / totalVolumeCapacity
        Else
            totalVolumeCapacity = 0.0D
        End If

        ' The low-side enthalpy copy kept in SaveLowPressureSaturationEnthalpy is what the
        ' capacity test below compares with the rated pass, after the live value has been
        ' overwritten.
        Me._resultBase2.LowPressureSaturationEnthalpy = Me._resultBase2.OutsideTemperatureEnthalpy - Me._resultBase2.SigmaDeltaE '(B-105)
        Me._resultBase2.SaveLowPressureSaturationEnthalpy = Me._resultBase2.LowPressureSaturationEnthalpy '(B-117)
        Me._resultBase2.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(Me._resultBase2.LowPressureSaturationEnthalpy) '(B-106)

        ' ΔTc comes from the prepared high saturation temperature; the ΔTc/ΔTe ratio kept here is
        ' used later to rebuild ΔTe.
        Me._resultBase2.DeltaTc = Me._preHighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB '(B-107)
        Me._resultBase2.DeltaTe = Me._defaultOutsideTemperature.HeatWB - Me._resultBase2.LowPressureSaturationTemperature '(B-108)
        If Me._resultBase2.DeltaTe <> 0 Then
            Me._resultBase2.DeltaTcDivideDeltaTe = Me._resultBase2.DeltaTc / Me._resultBase2.DeltaTe '(B-109) = (B-107)÷(B-108)
        End If

        Me._resultBase2.LowPressure = Formula_LowPressure(Me._resultBase2.LowPressureSaturationTemperature) '(B-110)
        ' Compression ratio is only written when the offset low pressure is non-zero; otherwise
        ' the previous value stays.
        If (Me._resultBase2.LowPressure + 0.1D) <> 0 Then
            Me._resultBase2.CompressionRatio = (Me._preHighPressure + 0.1D) _
                                             / (Me._resultBase2.LowPressure + 0.1D) '(B-111) = (B-91)+0.1)÷(B-110+0.1)
        End If

        ' Low temperature and enthalpy are re-derived from the pressure through the helpers,
        ' replacing the enthalpy-based values.
        Me._resultBase2.RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(Me._resultBase2.LowPressure) '(B-120)
        Me._resultBase2.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._resultBase2.LowPressure) '(B-121)
        Me._resultBase2.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(Me._resultBase2.LowPressureSaturationTemperature) '(B-122)

        Dim tempCapacityRatioMaxHz As Decimal = 0D
        tempCapacityRatioMaxHz = 0D
        ' When this pass's saved low enthalpy is below the rated pass's, the capacity ratio comes
        ' from Capa_calc_miniVRF scaled by the prepared ratio. Otherwise it is the prepared ratio
        ' itself.
        If Me._resultBase2.SaveLowPressureSaturationEnthalpy < Me._resultBase1.LowPressureSaturationEnthalpy Then '(B-123)=(B-117) < ST
            tempCapacityRatioMaxHz = Capa_calc_miniVRF(Me._resultBase2.OutsideTemperatureEnthalpy,
                                                     Me._resultBase2.SaveLowPressureSaturationEnthalpy,
                                                     Me._resultBase2.SigmaDeltaE,
                                                     Me._resultBase1.RefrigerantRatioCapacity) * Me._preCapacityRatioQi
        Else
            tempCapacityRatioMaxHz = Me._preCapacityRatioQi
        End If

        ' The rated-frequency ratio is the smaller of that result and the prepared ratio.
        If tempCapacityRatioMaxHz > Me._preCapacityRatioQi Then '(B-129)=(B-126)>B-8-77
            Me._resultBase2.CapacityRatioRatedHz = Me._preCapacityRatioQi
        Else
            Me._resultBase2.CapacityRatioRatedHz = tempCapacityRatioMaxHz
        End If

        ' The max-frequency ratio is the smaller of rated ratio × ToRatedCapacitySurplusEnergy and
        ' the prepared ratio, then scaled by _forCalcCapacityRatio. E.g. 0.9 × 1.2 = 1.08 is
        ' capped to 1, and × 0.8 gives 0.8.
        If Me._resultBase2.CapacityRatioRatedHz * Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy < Me._preCapacityRatioQi Then '(B-130) <B-8-77
            Me._resultBase2.CapacityRatioMaxHz = Me._resultBase2.CapacityRatioRatedHz * Me._parent.WholeOutdoorUnits.ToRatedCapacitySurplusEnergy
        Else
            Me._resultBase2.CapacityRatioMaxHz = Me._preCapacityRatioQi '(B-130)=B-8-77
        End If
        Me._resultBase2.CapacityRatioMaxHz = Me._resultBase2.CapacityRatioMaxHz * Me._forCalcCapacityRatio '(B-130)
        ' The high saturation temperature scales ΔTc by max ratio over prepared ratio, e.g. 30 ×
        ' 0.8 / 1 + 20 = 44; with a zero prepared ratio it is left unchanged.
        If Me._preCapacityRatioQi <> 0 Then
            Me._resultBase2.HighPressureSaturationTemperature = Me._resultBase2.DeltaTc * (Me._resultBase2.CapacityRatioMaxHz / Me._preCapacityRatioQi) + Me._defaultInsideTemperature.HeatDB '(B-95)
        End If
        Me._resultBase2.HighPressure = Formula_HighPressure(Me._resultBase2.HighPressureSaturationTemperature) '(B-91)

        ' ΔTc and ΔTe are taken from the new temperatures first, so they are set even when the
        ' branch below is skipped.
        Me._resultBase2.DeltaTc = Me._resultBase2.HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB '(B-107)
        Me._resultBase2.DeltaTe = Me._defaultOutsideTemperature.HeatWB - Me._resultBase2.LowPressureSaturationTemperature '(B-108)
        ' When the max ratio exceeds the rated ratio and a non-zero ratio exists, ΔTe is rebuilt
        ' so ΔTc/ΔTe keeps its earlier value, e.g. 30 / 3 = 10.
        If Me._resultBase2.CapacityRatioMaxHz > Me._resultBase2.CapacityRatioRatedHz AndAlso
           Me._resultBase2.DeltaTcDivideDeltaTe <> 0 Then
            Me._resultBase2.DeltaTe = Me._resultBase2.DeltaTc / Me._resultBase2.DeltaTcDivideDeltaTe '(B-108)
        End If
        ' Low temperature, enthalpy and pressure follow ΔTe, so the compression ratio reflects any
        ' rescaling just done.
        Me._resultBase2.LowPressureSaturationTemperature = Me._defaultOutsideTemperature.HeatWB - Me._resultBase2.DeltaTe '(B-106)
        Me._resultBase2.LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(Me._resultBase2.LowPressureSaturationTemperature) '(B-105)
        Me._resultBase2.LowPressure = Formula_LowPressure(Me._resultBase2.LowPressureSaturationTemperature) '(B-110)
        If (Me._resultBase2.LowPressure + 0.1D) <> 0 Then
            Me._resultBase2.CompressionRatio = (Me._resultBase2.HighPressure + 0.1D) _
                                             / (Me._resultBase2.LowPressure + 0.1D) '(B-111)
        End If

        ' Compressor input here is scaled by the max-frequency capacity ratio; the zero check
        ' covers a COP of −1.
        Me._resultBase2.CompCOP = Formula_CompCOP(Me._resultBase2.CompressionRatio, Me._parent.CalculationMode) '(B-112)
        If Me._resultBase2.CompCOP + 1.0D <> 0 Then
            Me._resultBase2.CompInput = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * Me._resultBase2.CapacityRatioMaxHz / (Me._resultBase2.CompCOP + 1.0D) '(B-113)
        End If
        Me._resultBase2.FanInput = 0D '(B-114)
        For Each resOutdoorUnit In Me._resultBase2.OutdoorUnitResults
            resOutdoorUnit.FanInput = Formula_FanInput(resOutdoorUnit.OutdoorUnit.HeatFanRPM,
                                                                               resOutdoorUnit.OutdoorUnit.HeatFanCount,
                                                                               resOutdoorUnit.OutdoorUnit.HorsePower,
                                                                               Me._parent.CalculationMode) '(O-x)
            Me._resultBase2.FanInput += resOutdoorUnit.FanInput '(B-114) = (B-114)+(O-12)...(O-19)
        Next
        Me._resultBase2.OutsideInput = Me._resultBase2.CompInput + Me._resultBase2.FanInput '(B-115)
        ' Input ratio compares this pass's total input with the rated pass; it stays unchanged
        ' when the rated input is zero.
        If Me._resultBase1.OutsideInput <> 0 Then
            Me._resultBase2.InputRatio = Me._resultBase2.OutsideInput / Me._resultBase1.OutsideInput '(B-116)
        End If

        ' Above PiRatioH the capacity ratio is worked out by CAPA_R_calc from the prepared
        ' compressor input; otherwise it takes the max-frequency ratio.
        If Me._resultBase2.InputRatio > Me._parent.PiRatioH Then '(B-116)
            'Calc actions
            '@@@@　注意点　@@@@@@
            'ここは外気側のタブから記載されていると推測されますが、実際の数値の使用にあたっては、処理コマンドの前に準備したデータを使う必要があります。
            'データの準備前（の値を使わないように気を付けてください）
            Call CAPA_R_calc(Me._defaultInsideTemperature.HeatDB, Me._defaultOutsideTemperature.HeatWB, Me._resultBase2.DeltaTc, Me._resultBase2.DeltaTe, Me._resultBase1.DeltaTc, Me._resultBase2.HighPressureSaturationTemperature, Me._resultBase2.LowPressureSaturationEnthalpy, Me._preCompInput, Me._parent.WholeOutdoorUnits.HeatRatedCapacity, Me._resultBase2.CapacityRatio, Me._resultBase2.CompressionRatio, Me._parent.CalculationMode)
        Else
            Me._resultBase2.CapacityRatio = Me._resultBase2.CapacityRatioMaxHz '(B-117)=(B-130)
        End If
        ' Compression ratio has a floor of 21 × 0.1 = 2.1 before COP is recomputed, e.g. 1.8
        ' becomes 2.1.
        If Me._resultBase2.CompressionRatio < 21 * 0.1D Then '(B-111)
            Me._resultBase2.CompressionRatio = 21 * 0.1D '(B-111)
        End If

        ' Compressor input is recomputed with the final capacity ratio instead of the
        ' max-frequency one, and outside input and input ratio follow it.
        Me._resultBase2.CompCOP = Formula_CompCOP(Me._resultBase2.CompressionRatio, Me._parent.CalculationMode) '(B-112)
        If (Me._resultBase2.CompCOP + 1.0D) <> 0 Then
            Me._resultBase2.CompInput = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * Me._resultBase2.CapacityRatio / (Me._resultBase2.CompCOP + 1.0D) '(B-118)
        End If
        Me._resultBase2.OutsideInput = Me._resultBase2.CompInput + Me._resultBase2.FanInput '(B-119)
        If Me._resultBase1.OutsideInput <> 0 Then
            Me._resultBase2.InputRatio = Me._resultBase2.OutsideInput / Me._resultBase1.OutsideInput '(B-120) = (B-119)÷(O-147)
        End If

        ' The denominator equals this pass's OutsideInput whenever the rated input is non-zero, so
        ' COP is delivered capacity over outside input.
        If Me._resultBase2.InputRatio * Me._resultBase1.OutsideInput <> 0 Then
            Me._resultBase2.COP = (Me._resultBase2.CapacityRatio * Me._parent.WholeOutdoorUnits.HeatRatedCapacity) _
                                / (Me._resultBase2.InputRatio * Me._resultBase1.OutsideInput) '(B-121)=(B-117)×(B-8-31)÷(B-120)×(O-147)
        End If

        'CORRECT1
        Dim correctedTemp As Decimal = Me._parent.OriginalOutTemp.HeatWB
        ' Correction bands on the original outdoor wet bulb. At 6 or above, and from −15 up to −8,
        ' the ratio is kept. From 3 up to 6 it drops linearly against the default wet bulb. From
        ' −8 up to 3 it rises from −8, e.g. −2 gives 1 + 0.08 × 6 / 9 ≈ 1.053 times prepared ×
        ' calc ratio. Below −15 a slope is added.
        If correctedTemp >= 6D Then
            Me._resultBase2.CapacityRatio_Correct1 = Me._resultBase2.CapacityRatio '(B-123)
        ElseIf correctedTemp >= 3D Then
            Me._resultBase2.CapacityRatio_Correct1 = Me._preCapacityRatioQi * Me._forCalcCapacityRatio _
            * (1.0D - 0.08D * (correctedTemp - Me._defaultOutsideTemperature.HeatWB) / 3.0D)
        ElseIf correctedTemp >= -8D Then
            Me._resultBase2.CapacityRatio_Correct1 = Me._preCapacityRatioQi * Me._forCalcCapacityRatio _
            * (1.0D + 0.08D * (correctedTemp - (-8D)) / 9.0D)
        ElseIf correctedTemp >= -15D Then
            Me._resultBase2.CapacityRatio_Correct1 = Me._resultBase2.CapacityRatio
        Else
            Dim powerConsumption As Decimal = 0D
            ' Scale factor for the low-temperature slope is _forCalcCapacityRatio capped at 1.
            If Me._forCalcCapacityRatio < 1.0D Then
                powerConsumption = Me._forCalcCapacityRatio
            Else
                powerConsumption = 1.0D
            End If

            ' The flag stays true only when every outdoor unit has HorsePower 10, which also holds
            ' for an empty list. Such systems get slope 0.026, others 0.01, e.g. wet bulb −20 and
            ' factor 0.8 give 0.026 × −5 × 0.8 = −0.104.
            Dim chk10Hor As Boolean = True
            For Each outdoorUnit In Me._parent.OutdoorUnits
                If outdoorUnit.HorsePower <> 10 Then
                    chk10Hor = False
                    Exit For
                End If
            Next
            If chk10Hor Then
                Me._resultBase2.CapacityRatio_Correct1 = Me._resultBase2.CapacityRatio + 0.026D * (Me._parent.OriginalOutTemp.HeatWB + 15.0D) * powerConsumption '(B-125)
            Else
                Me._resultBase2.CapacityRatio_Correct1 = Me._resultBase2.CapacityRatio + 0.01D * (Me._parent.OriginalOutTemp.HeatWB + 15.0D) * powerConsumption '(B-125)
            End If
        End If

        ' Capacity change from the correction, in capacity units; a positive change is enlarged by
        ' 1.1 and zero or negative is multiplied by 0.9.
        Me._resultBase2.CapacityDifference1 = (Me._resultBase2.CapacityRatio_Correct1 - Me._resultBase2.CapacityRatio) * Me._parent.WholeOutdoorUnits.HeatRatedCapacity '(B-126)
        If Me._resultBase2.CapacityDifference1 > 0 Then
            Me._resultBase2.CapacityDifference2 = Me._resultBase2.CapacityDifference1 * 1.1D '(B-127)
        Else
            Me._resultBase2.CapacityDifference2 = Me._resultBase2.CapacityDifference1 * 0.9D '(B-8-137)
        End If

        ' Extra input is the capacity change divided by COP, e.g. 8 + 1.1 / 2.2 = 8.5.
        Dim outputTemp1 As Decimal = Me._resultBase2.OutsideInput + Me._resultBase2.CapacityDifference2 / Me._resultBase2.COP '(B-128)
        ' Below wet bulb 3 the corrected input is multiplied by 1.05 when every unit (or none) has
        ' HorsePower 12, otherwise by 1.17.
        If Me._parent.OriginalOutTemp.HeatWB < 3D Then
            Dim chk12Hor As Boolean = True
            For Each outdoorUnit In Me._parent.OutdoorUnits
                If outdoorUnit.HorsePower <> 12 Then
                    chk12Hor = False
                    Exit For
                End If
            Next
            If chk12Hor Then
                Me._resultBase2.OutsideInput_Collect_Calc = outputTemp1 * 1.05D '(B-129)
            Else
                Me._resultBase2.OutsideInput_Collect_Calc = outputTemp1 * 1.17D '(B-129)
            End If
        Else
            Me._resultBase2.OutsideInput_Collect_Calc = outputTemp1 '(B-129)
        End If

        '(B-134) 　外気温度入力補正6.0℃/5.0℃
        Dim outputTemp2 As Decimal = Me._resultBase1.OutsideInput * Me._parent.PiRatioH '(B-130)
        ' Corrected input is the smaller of the calculated value and rated input × PiRatioH; the
        ' ratio below expresses it against the rated input.
        If Me._resultBase2.OutsideInput_Collect_Calc > outputTemp2 Then
            Me._resultBase2.OutsideInput_Collect1 = outputTemp2 '(B-134)
        Else
            Me._resultBase2.OutsideInput_Collect1 = Me._resultBase2.OutsideInput_Collect_Calc '(B-134)
        End If

        If Me._resultBase1.OutsideInput <> 0 Then
            Me._resultBase2.OutsideInput_Collect2 = Me._resultBase2.OutsideInput_Collect1 / Me._resultBase1.OutsideInput '(B-135) = B-134÷O-147
        End If

        ' Input trimmed by the cap is turned back into capacity via COP. Since Collect1 never
        ' exceeds Collect_Calc, this never raises the ratio, e.g. (1.0 × 28 − 0.5 × 2) / 28 ≈
        ' 0.964.
        Me._resultBase2.CapacityRatio_Correct2 = ((Me._resultBase2.CapacityRatio_Correct1 * Me._parent.WholeOutdoorUnits.HeatRatedCapacity) _
                                                  + ((Me._resultBase2.OutsideInput_Collect1 - Me._resultBase2.OutsideInput_Collect_Calc) * Me._resultBase2.COP)) _
                                                  / Me._parent.WholeOutdoorUnits.HeatRatedCapacity  '(B-136)
    End Sub

    ''' <summary>処理方式N：計算準備（最終）</summary>
    ''' <remarks></remarks>
    Private Sub CalculationPreparation_Uxkr5vrf_Final()
        ' Capacity ratio from actual against default indoor dry bulb, each offset by 47, e.g. (22
        ' − 47) / (20 − 47) ≈ 0.926. When the default is 47, the previous ratio is kept.
        If (Me._defaultInsideTemperature.HeatDB - 47) <> 0 Then
            Me._preCapacityRatioQi = (Me._parent.InsideTemperature.HeatDB - 47) / (Me._defaultInsideTemperature.HeatDB - 47) '(B-86)
        End If
        'Upper formula
        Me._preCapacity = Me._parent.WholeOutdoorUnits.HeatRatedCapacity * Me._preCapacityRatioQi * Me._forCalcCapacityRatio '(B-89)
        ' Rated ΔTc is scaled by that ratio and added to the actual indoor dry bulb instead of the
        ' default.
        Me._preHighPressureSaturationTemperature = (Me._resultBase1.HighPressureSaturationTemperature - Me._defaultInsideTemperature.HeatDB) * Me._preCapacityRatioQi + Me._parent.InsideTemperature.HeatDB '(B-95)=(B-8-31)
        Me._preHighPressure = Formula_HighPressure(Me._preHighPressureSaturationTemperature) '(B-91)

        ' The low side is prepared exactly as in the Base2 preparation, so both leave the _pre*
        ' low-side fields in the same form.
        Me._preLowPressure = Me._parent.WholeOutdoorUnits.HeatLowPressure '(B-92)
        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._preLowPressure) '(B-93)

        '低圧飽和温度エンタルピーの計算（LPSE）
        Dim preLowPressureSaturationEnthalpy As Decimal = 0D
        Dim preLowerTemp2 As Decimal = Me._preLowPressureSaturationTemperature '低圧飽和温度
        preLowPressureSaturationEnthalpy = 0.000295465 * preLowerTemp2 ^ 3 + 0.02372061 * preLowerTemp2 ^ 2 + 1.733412246 * preLowerTemp2 + 9.41350948
        'Formulated Ents above for preLowPressureSaturationEnthalpy
        Me._preLowPressureSaturationEnthalpy = preLowPressureSaturationEnthalpy '(B-100)
        Me._preDeltaE = (Me._resultBase1.OutsideTemperatureEnthalpy - Me._preLowPressureSaturationEnthalpy) * Me._forCalcCapacityRatio  '(B-97)
        Me._preLowPressureSaturationEnthalpy = Me._resultBase1.OutsideTemperatureEnthalpy - Me._preDeltaE '(B-100)
        Me._preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(Me._preLowPressureSaturationEnthalpy) '(B-94)

        '低圧飽和温度エンタルピーの再計算（LPSE）
        preLowerTemp2 = Me._preLowPressureSaturationTemperature
        preLowPressureSaturationEnthalpy = 0.000295465 * preLowerTemp2 ^ 3 + 0.02372061 * preLowerTemp2 ^ 2 + 1.733412246 * preLowerTemp2 + 9.41350948
        Me._preLowPressureSaturationEnthalpy = preLowPressureSaturationEnthalpy '(B-100)

        ' The prepared outside and compressor inputs are recomputed the same way; they do not
        ' depend on the indoor temperature ratio.
        Me._preOutsideInput = Me._resultBase1.OutsideInput * Me._parent.PiRatioH '(B-112)
        Me._preCompInput = Me._preOutsideInput - Me._resultBase1.FanInput '(B-113)
    End Sub
#End Region

#End Region


#End Region

#End Region

End Class
