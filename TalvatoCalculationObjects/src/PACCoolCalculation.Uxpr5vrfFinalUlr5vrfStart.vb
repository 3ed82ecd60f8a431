Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "Field"
#End Region

#Region "ULr5vrf対応"

    ''' <summary>
    ''' (※冷房　U_Ulr5vrfcmb_x.xlsのシート「最終計算」)
    ''' </summary>
    Private Sub CalculationFinal_Uxpr5vrf(calcSubCapaRaito As Decimal, calcSubInputRaito As Decimal)
        ' Works on _result in place and recomputes none of the _pre* fields, _resultBase1 or
        ' _resultBase2, so they must already hold their values. The first block is a trial pass at
        ' the current outdoor temperature; its DeltaTcDivideDeltaTe, CompInput and per-unit
        ' VolumeWindQuantity values are reused by the correction passes that follow.
        With Me._result
            '■風量(冷房時)
            '-------------------------------------------------------------------------
            ' 外気比容量[kJ/(kg･K)]
            '-------------------------------------------------------------------------
            ' y4=Formula_AirRateCapacity(x5)
            .AirRatioCapacity = Formula_AirRateCapacity(Me._parent.OutsideTemperature.CoolDB)
            ' 外気風量[m3/min]
            .OutsideVolumeWindQuantity = 0D
            ' Each unit's air volume uses its configured cooling fan speed and count; the per-unit
            ' values stay on the result because each one is rescaled individually in the later
            ' fan-speed step.
            For Each outdoorUnitResult In .OutdoorUnitResults
                'y5=Formula_VolumeWindQuantity( ODU:D5,ODU:D17,ODU:D24 ,C3 )
                outdoorUnitResult.VolumeWindQuantity = Formula_VolumeWindQuantity(outdoorUnitResult.OutdoorUnit.CoolFanRPM, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                '本来は、室内水量の比率考慮して → この考慮は、ここでは不要
                .OutsideVolumeWindQuantity += outdoorUnitResult.VolumeWindQuantity
            Next
            '-------------------------------------------------------------------------
            ' 外気質量流量[kg/min]
            '-------------------------------------------------------------------------
            ' y11=sxx_div(y10, y4)                                -> y10=COOL結果ODU:D59=Form(ODU:)
            If .AirRatioCapacity <> 0D Then
                ' Mass flow is volume divided by specific volume; if AirRatioCapacity is zero the
                ' previous OutsideMassQuantity is kept instead of dividing.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' ΔTc[deg]
            '-------------------------------------------------------------------------
            ' y13=    y20=x9     y11=結果COOL:D11
            '                          y12=結果COOL:D12
            If .OutsideMassQuantity <> 0D And Me._resultBase1.OutsideMassQuantity <> 0D Then
                ' Scales the prepared condensing-temperature rise over the default outdoor
                ' temperature inversely with the mass-flow ratio to the base point. Example:
                ' prepared 47.6 °C with default 35 °C gives 12.6; with mass flow 10 % above the
                ' base it becomes 12.6 / 1.1 ≈ 11.45. Skipped, leaving DeltaTc as it was, when
                ' either mass flow is zero.
                .DeltaTc = (Me._preHighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / Me._resultBase1.OutsideMassQuantity)
            End If
            ' ΔTe[deg]
            '-------------------------------------------------------------------------
            .DeltaTe = Me._parent.InsideTemperature.CoolWB - Me._preLowPressureSaturationTemperature
            ' ΔTc/ΔTe
            '-------------------------------------------------------------------------
            If (.DeltaTe <> 0) Then
                ' y16=y13/y14
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            ' 凝縮温度[℃]
            '-------------------------------------------------------------------------
            ' 不具合再現[108]凝縮温度修正ができない
            ' y6=x5+y13
            .HighPressureSaturationTemperature = Me._parent.OutsideTemperature.CoolDB + .DeltaTc
            'SetUp予備pre_211(中途計算用)
            Dim preHighPressureSaturationTemperature211 As Decimal = .HighPressureSaturationTemperature
            ' 凝縮圧力[MPaA]
            '-------------------------------------------------------------------------
            ' y7=Formula_HighPressure(y6)
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' 圧縮比
            '-------------------------------------------------------------------------
            ' y18=(y7+0.1)/(H35+0.1)
            If (Me._preLowPressure + 0.1D) <> 0D Then
                ' Both pressures get a 0.1 offset before dividing; example: high 2.7 and prepared
                ' low 0.9 give 2.8 / 1.0 = 2.8. This trial ratio uses the prepared low pressure,
                ' not one derived from DeltaTe.
                .CompressionRatio = (.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
            End If
            ' 圧縮機効率[-]
            '-------------------------------------------------------------------------
            ' y19=Formula_CompCOP(y18)
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)
            ' 圧縮機入力[kW]
            '-------------------------------------------------------------------------
            ' y20=y2/y19
            If .CompCOP <> 0D Then
                ' Trial compressor input is the prepared target capacity divided by efficiency;
                ' this CompInput is later compared with _preCompInput to decide whether the
                ' compression ratio must be corrected.
                .CompInput = Me._preCapacity / .CompCOP
            End If
            ' ファン入力[kW]
            '-------------------------------------------------------------------------
            '本来は、室内水量の比率考慮して → この考慮は、ここでは不要
            .FanInput = 0D
            ' Fan input here uses the configured fan speeds; it is recomputed from rescaled fan
            ' speeds near the end.
            For Each outdoorUnitResult In .OutdoorUnitResults
                'y
                outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.OutdoorUnit.CoolFanRPM, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .FanInput += outdoorUnitResult.FanInput
            Next
            ' 対象入力[kW]
            '-------------------------------------------------------------------------
            ' y21=y20+y17
            .OutsideInput = .CompInput + .FanInput
            ' 入力比
            '-------------------------------------------------------------------------
            ' y22=y21/D52
            If Me._resultBase1.OutsideInput <> 0D Then
                ' This trial InputRatio is overwritten at the end; when the base input is zero it
                ' keeps its prior value.
                .InputRatio = .OutsideInput / Me._resultBase1.OutsideInput
            End If

            ' 2.予備 1項に戻る
            ' y7=x_high

            If (.HighPressure < Me._preHighPressure_Ratio2point1) Then
                ' _preHighPressure_Ratio2point1 is 2.1 × (prepared low pressure + 0.1) − 0.1, so
                ' flooring the high pressure here keeps the following compression ratio at 2.1 or
                ' more. Example: prepared low 0.9 gives a floor of 2.0; a trial high of 1.8 is
                ' raised to 2.0, giving (2.0 + 0.1) / (0.9 + 0.1) = 2.1.
                .HighPressure = Me._preHighPressure_Ratio2point1
            End If
            ' SaveHighPressure keeps this floored value; the mass-flow correction near the end
            ' only runs when it is at or below the floor, that is, when the floor was applied or
            ' met exactly.
            .SaveHighPressure = .HighPressure

            ' 2.3.と同じ

            ' 圧縮比
            '-------------------------------------------------------------------------
            ' y18=(y7+0.1)/(H35+0.1)
            If (Me._preLowPressure + 0.1D) <> 0D Then
                ' Recomputed because the high pressure may just have been raised to the floor.
                .CompressionRatio = (.HighPressure + 0.1D) / (Me._preLowPressure + 0.1D)
            End If
            ' 凝縮温度[℃]
            '-------------------------------------------------------------------------
            ' 凝縮温度修正が実行できる
            ' A.y7は2.9の中の11(2.1)に飛んで採用された最終値が入る
            ' y6=Formula_HighPressureSaturationTemperature(A.y7)
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(.HighPressure)
            ' x10 is the unfloored condensing temperature from the trial pass and is passed to the
            ' compression-ratio correction, while the field now holds the temperature matching the
            ' possibly floored pressure.
            Dim x10 As Decimal = Me._parent.OutsideTemperature.CoolDB + .DeltaTc 'x10=x5+y13
            ' Snapshot used to detect whether the later flowcharts changed the condensing
            ' temperature; DeltaTc is only rebuilt when the temperature differs from this value.
            Dim preHighPressureSaturationTemperature211_Temp As Decimal = .HighPressureSaturationTemperature

            'x14は円形文字で該当なし
            If (.DeltaTc <> 0 And .DeltaTe <> 0) Then
                ' Stored to detect whether the correction below replaced the compression ratio.
                Dim compressionRatioStore As Decimal = .CompressionRatio
                ' The correction only runs when the trial compressor input exceeds the prepared
                ' compressor input; its capacity argument is rated capacity times
                ' _forCalcCapacityRatio.
                If (.CompInput > Me._preCompInput) Then
                    .CompressionRatio = Calculation_CompressionRatioUnder130Percent(Me._parent.OutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, Me._resultBase1.DeltaTe, x10, Me._preLowPressureSaturationTemperature, Me._preCompInput, Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio)
                End If
                ' The condensing temperature is searched again only when the ratio actually
                ' changed; otherwise the temperature from the floored pressure stands.
                If (compressionRatioStore <> .CompressionRatio) Then
                    'A2=F2WAY のロジックを流用する
                    ' 凝縮温度
                    'aa=Flowchart_HighPressureSaturationTemperature(@L55,@O49,@L57,@L58,@L46,@O51,@L33)

                    .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(Me._parent.OutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, Me._preLowPressureSaturationTemperature, .CompressionRatio)
                End If
            End If
            ' DeltaTc follows the condensing temperature only if a flowchart moved it; otherwise
            ' the trial-pass DeltaTc is kept, even when flooring raised the pressure.
            If (.HighPressureSaturationTemperature <> preHighPressureSaturationTemperature211_Temp) Then
                .DeltaTc = .HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB
            End If

            ' 蒸発温度[℃] ※F2WAY と共通で必要
            '-------------------------------------------------------------------------
            ' y14=y13/y16
            If (.DeltaTcDivideDeltaTe <> 0) Then
                ' DeltaTe is rebuilt from DeltaTc with the trial ratio DeltaTcDivideDeltaTe held
                ' fixed, so both temperature differences move together; example: DeltaTc 12 with
                ' ratio 1.5 gives DeltaTe 8. If the ratio is zero DeltaTe keeps its current value.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            ' y9=x8-y14
            .LowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - .DeltaTe
            ' 凝縮圧力[MPaA]
            '-------------------------------------------------------------------------
            ' y7=Formula_HighPressure(y6)
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' x12 freezes this condensing pressure. It is the reference passed to both F2WAY
            ' flowcharts and the value compared with MaxPressure later, even though HighPressure
            ' itself is recomputed after those flowcharts.
            Dim x12 As Decimal = .HighPressure
            ' 蒸発圧力[MPaA]
            '-------------------------------------------------------------------------
            ' y8=Formula_LowPressure(y9)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' 圧縮比
            '-------------------------------------------------------------------------
            ' y18=(y7+0.1)/(y8+0.1)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            ' 凝縮温度　※再び 凝縮温度を探す
            'y6=Flowchart_HighPressureSaturationTemperature_F2WAY(y7,c6,H49,H50,y6,H35)
            .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(x12, .HighPressureSaturationTemperature)
            ' Compared with the post-floor snapshot, not with the value before this flowchart, so
            ' DeltaTc is rebuilt whenever the temperature differs from that snapshot.
            If (.HighPressureSaturationTemperature <> preHighPressureSaturationTemperature211_Temp) Then
                .DeltaTc = .HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB
            End If
            ' 蒸発温度[℃]
            '-------------------------------------------------------------------------
            ' y14=y13/y16
            If (.DeltaTcDivideDeltaTe <> 0) Then
                ' Same fixed-ratio rebuild of DeltaTe, now from the F2WAY-adjusted DeltaTc.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            ' A2=F2WAY のロジックを流用する
            ' y9=x8-y14
            .LowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - .DeltaTe

            '// この中でF2Wayにて凝縮温度を修正する


            ' 凝縮圧力[MPaA]
            '-------------------------------------------------------------------------
            ' y7=Formula_HighPressure(y6)
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' 蒸発圧力[MPaA]-------------------------
            ' y8=Formula_LowPressure(y9)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' 圧縮比
            '-------------------------------------------------------------------------
            ' y18=(y7+0.1)/(y8+0.1)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            '// この中でF2Way蒸発温度を修正する
            ' 蒸発温度[℃]
            '-------------------------------------------------------------------------
            ' y9=Flowchart_LowPressureSaturationTemperature_F2WAY(y7,y6,y9,y13,H35)
            .LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(x12, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, preHighPressureSaturationTemperature211)

            ' 蒸発圧力[MPaA]
            '-------------------------------------------------------------------------
            ' y8=Formula_LowPressure(y9)
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            ' 圧縮比
            '-------------------------------------------------------------------------
            ' y18=(y7+0.1)/(y8+0.1)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            ' ΔTe[deg]
            '-------------------------------------------------------------------------
            ' y15=x8-y9
            .DeltaTe = Me._parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature
            ' ΔTc/ΔTe
            '-------------------------------------------------------------------------
            ' y16=IF(y15=0,0,y13/y15)
            .DeltaTcDivideDeltaTe = If(.DeltaTe = 0, 0D, .DeltaTc / .DeltaTe)
            'y7=x_high
            If (x12 >= Me._parent.MaxPressure) Then
                ' 圧縮比
                '-------------------------------------------------------------------------
                ' y18=Calculation_CompressionRatioUnder130Percent(x5,x8,y13,y14,C40,y6,y9,H35,x2*0.966)
                .CompressionRatio = Calculation_CompressionRatioUnder130Percent(Me._parent.OutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, Me._resultBase1.DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, Me._preCompInput, Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._forCalcCapacityRatio)

            End If

            'y7=x_high
            If (x12 >= Me._parent.MaxPressure) Then
                ' 凝縮温度
                '-------------------------------------------------------------------------
                ' y6=Flowchart_HighPressureSaturationTemperature(x5,x8,y13,y14,y6,y9,y18)
                Dim x6 As Decimal = .HighPressureSaturationTemperature
                ' Runs only when the frozen pressure x12 reaches MaxPressure; the compression
                ' ratio it receives was just replaced by
                ' Calculation_CompressionRatioUnder130Percent in the preceding block under the
                ' same condition.
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(Me._parent.OutsideTemperature.CoolDB, Me._parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, .CompressionRatio)
                ' x6 holds the temperature from before this flowchart, so DeltaTc changes here
                ' only if this flowchart itself moved the temperature.
                If (.HighPressureSaturationTemperature <> x6) Then
                    ' ΔTc[deg]
                    '-------------------------------------------------------------------------
                    .DeltaTc = .HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB
                End If
            End If
            ' ΔTe[deg]
            ' y14=y13/y16
            If (.DeltaTcDivideDeltaTe <> 0) Then
                ' DeltaTcDivideDeltaTe was just recomputed from the F2WAY evaporating temperature,
                ' so this reproduces that DeltaTe unless the MaxPressure step changed DeltaTc. A
                ' zero ratio forces DeltaTe to 0.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                .DeltaTe = 0D
            End If
            ' 容量比[-]
            '-------------------------------------------------------------------------
            ' y17=Formula_CapacityRatio(y14,C17)
            If Me._forCalcCapacityRatio <= 1D Then
                ' Capacity ratio is DeltaTe relative to the base-point DeltaTe, times the clamped
                ' load ratio. At or below 1 the product is guarded against zero; example: DeltaTe
                ' 9, base 10 and load 0.8 give 0.72.
                If (Me._resultBase1.DeltaTe * Me._forCalcCapacityRatio) <> 0D Then
                    .CapacityRatio = (.DeltaTe / Me._resultBase1.DeltaTe) * Me._forCalcCapacityRatio
                End If
            Else
                ' Above 1 the load factor is applied only when the indoor wet-bulb is at or above
                ' its default; below that, the plain DeltaTe ratio is used.
                If (Me._parent.InsideTemperature.CoolWB >= Me._defaultInsideTemperature.CoolWB) Then
                    .CapacityRatio = (.DeltaTe / Me._resultBase1.DeltaTe) * Me._forCalcCapacityRatio
                Else
                    .CapacityRatio = (.DeltaTe / Me._resultBase1.DeltaTe)
                End If
            End If
            ' 不具合（変更無し確認）
            Me._beforeRevisionCapacityRatio = .CapacityRatio

            ' 補正（第3項目の前に行う）
            '---------------------------------------------------------------------------------------------------------
            ' ■インバーター冷房用室内ユニット比率の設定 (5馬力表対象室内ユニット比率と合計馬力2以下の対象ユニット)
            '---------------------------------------------------------------------------------------------------------
            Dim x_up1 As Decimal
            ' Unrevised ratio scaled by the raw indoor/outdoor capacity percentage; example: 0.9 ×
            ' 120 / 100 = 1.08. x_up1 is compared with calcSubCapaRaito both here and in the
            ' input-ratio step.
            x_up1 = (Me._beforeRevisionCapacityRatio * Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100D
            ' 追加：    OR    （(E17 > 100) AND (C8 < 19) AND (C49=0)
            ' C49=x20=Calc_InputRatioMode=Ulr5vrf(13)
            If Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D AndAlso Me._parent.InsideTemperature.CoolWB < 19D AndAlso calcSubCapaRaito > 0D Then
                'y17=IF(y15>y49,y49,y15)
                If x_up1 >= calcSubCapaRaito Then
                    ' Capacity ratio becomes the smaller of x_up1 and calcSubCapaRaito. This
                    ' applies only above 100 % load, below 19 °C wet-bulb and with a positive
                    ' calcSubCapaRaito, and it overrides the DeltaTe-based ratio.
                    .CapacityRatio = calcSubCapaRaito
                Else
                    .CapacityRatio = x_up1
                End If
            End If

            ' 補正（第3項目の前に行う）
            '---------------------------------------------------------------------------------------------------------
            ' ■外気温度が43℃を超える場合の処理
            '---------------------------------------------------------------------------------------------------------
            ' A=補正後容量
            ' 追加：  Ｃ38 >=43 ならば、補正を行う
            If (Me._parent.OutsideTemperature.CoolDB >= 43D) Then
                Dim x_up2 As Decimal
                ' Derating at or above 43 °C outdoor: ratio × (1 − 0.006 × (DB − 43)²), computed
                ' in Double and converted back to Decimal. Example at 45 °C: 1 − 0.006 × 4 =
                ' 0.976, so 1.0 becomes 0.976; at exactly 43 °C the factor is 1.
                x_up2 = CDec(Convert.ToDouble(.CapacityRatio) * (1.0 - 0.006 * Math.Pow(Convert.ToDouble(Me._parent.OutsideTemperature.CoolDB - 43D), 2.0)))
                .CapacityRatio = x_up2
            End If


            ' ΔT[deg]
            '-------------------------------------------------------------------------
            ' y23=y6-x5
            .DeltaT = .HighPressureSaturationTemperature - Me._parent.OutsideTemperature.CoolDB

            ' 不具合：【R410A】冷房３日標準負荷点での自動校正結果が違う
            Dim preOutsideMassQuantity As Decimal = .OutsideMassQuantity
            ' 外気質量流量[kg/min]
            '-------------------------------------------------------------------------
            ' y24=sxx_small_chk(Input_Pt_LowestHigh_PressureSignForHighestPressure,M25,y23,y24)
            If (.SaveHighPressure <= Me._preHighPressure_Ratio2point1) Then
                ' y11=y12*(y24/y23)
                .OutsideMassQuantity = Me._resultBase2.OutsideMassQuantity * (Me._resultBase2.DeltaT / .DeltaT)
            End If

            ' 外気風量[m3/min]　５項目
            '-------------------------------------------------------------------------
            ' y10=y11*y4
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity
            '室内水量の比率を考慮して
            Dim incrementIndex As Integer = 1
            ' OutsideMassQuantity was replaced by base2 mass × base2 DeltaT / DeltaT only when the
            ' high pressure was floored; example: base 100 kg/min, base DeltaT 12 and DeltaT 15
            ' give 80. Each unit's air flow is its trial volume scaled by the same new-to-old mass
            ' ratio, so unit shares stay proportional, and the factor is 1 when no correction ran.
            ' A zero trial mass flow would make the Decimal division throw.
            For Each outdoorUnitResult In .OutdoorUnitResults
                ' 風量[m3/min]
                outdoorUnitResult.WindQuantity = outdoorUnitResult.VolumeWindQuantity * .OutsideMassQuantity / preOutsideMassQuantity

                ' ファン回転数[rpm]
                ' y50=Formula_FanRPM(y47,ODU:D17,ODU:D24,$C$3)
                outdoorUnitResult.FanRPM = Formula_FanRPM(outdoorUnitResult.WindQuantity, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)

                incrementIndex += 1
            Next

            ' 圧縮機効率[-]
            '-------------------------------------------------------------------------
            ' y23=Formula_CompINPUT(y20)
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)

            ' 圧縮機入力[kW]
            '-------------------------------------------------------------------------
            ' y24=y2/y23
            If .CompCOP <> 0D Then
                ' Final compressor input uses rated capacity times the corrected CapacityRatio
                ' (after the substitute cap and the 43 °C derating), whereas the trial pass used
                ' _preCapacity.
                .CompInput = Me._parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio / .CompCOP
            End If

            ' ファン入力[kW]
            '-------------------------------------------------------------------------
            .FanInput = 0D
            ' Fan input is now computed from the rescaled FanRPM instead of the configured speed.
            For Each outdoorUnitResult In .OutdoorUnitResults
                ' y
                outdoorUnitResult.FanInput = Formula_FanInput(outdoorUnitResult.FanRPM, outdoorUnitResult.OutdoorUnit.CoolFanCount, outdoorUnitResult.OutdoorUnit.HorsePower, Me._parent.CalculationMode)
                .FanInput += outdoorUnitResult.FanInput
            Next
            ' 対象入力[kW]
            '-------------------------------------------------------------------------
            ' y25=IF(C52=$C$18,0,(y22+y21))
            ' 復活：
            ' y22=y11+y18=圧縮機入力[kW]+ファン入力[kW]
            ' y21=y20+y17 ⇒ y24+y21+イレギュラー（$C$18）  2009/10/27
            'y25=y24+y21+IF(OR(C36<>...,Input_Pt_4WayPressureOverRange),0,y21)
            .OutsideInput = .CompInput + .FanInput

            ' 入力比
            '-------------------------------------------------------------------------
            ' y26=y25/D52
            If Me._resultBase1.OutsideInput <> 0D Then
                ' InputRatio is measured against the base-point input; it is left unchanged if the
                ' base input is zero.
                .InputRatio = .OutsideInput / Me._resultBase1.OutsideInput
            End If
            '5馬力表対象室内ユニット比率(合計馬力03以上かつ台数04以下)と合計馬力2以下かつ台数04以下の特殊ユニット比率を比較して、外気温度35℃の×÷さかさま＾２乗しない比率のほうを比較して、小さいほうを採用する。
            If (Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D AndAlso Me._parent.InsideTemperature.CoolWB < 19D) Then
                ' Above 100 % load and below 19 °C wet-bulb: if x_up1 reached calcSubCapaRaito,
                ' InputRatio becomes calcSubInputRaito; otherwise it becomes the smaller of its
                ' own value and calcSubInputRaito. Example: own 0.95 with substitute 0.9 gives
                ' 0.9; own 0.85 stays 0.85.
                Dim x_inputRatio As Decimal
                x_inputRatio = .InputRatio
                If x_up1 >= calcSubCapaRaito Then
                    x_inputRatio = calcSubInputRaito
                End If
                If x_inputRatio <= calcSubInputRaito Then
                    .InputRatio = x_inputRatio
                Else
                    .InputRatio = calcSubInputRaito
                End If
            End If
            'COP[－]
            '-------------------------------------------------------------------------
            ' y27=IF($D$30=0, 0, (E2 * (y18/E17))/($D$30 * y25)*(43-ODU:D54*0.06))
            '←ELSE        例外処理追加済み

            If (Me._resultBase1.OutsideInput * .InputRatio) <> 0D Then
                ' COP uses the unrevised capacity ratio and base input × InputRatio, which equals
                ' OutsideInput unless InputRatio was replaced. Example: rated 28 kW, unrevised
                ' 0.9, base input 7.5 and InputRatio 0.95 give 25.2 / 7.125 ≈ 3.54.
                .COP = (Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._beforeRevisionCapacityRatio) / (Me._resultBase1.OutsideInput * .InputRatio)
            End If

        End With
    End Sub

    ''' <summary>
    ''' (※冷房　U_Ulr5vrfcmb_x.xls / シート：【ユーザーシート】)
    ''' </summary>
    Private Function Calculation_Ulr5vrf() As Boolean
        ' 対象容量比
        '-------------------------------------------------------------------------
        Me._forCalcCapacityRatio = Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits
        ' Load ratio is capped at 130 %, compressed above 100 % as 0.25 × ratio + 75, and finally
        ' turned into a fraction. Example: 120 → 105 → 1.05; 150 → 130 → 107.5 → 1.075; 80 stays
        ' 80 → 0.8. The mapping is continuous at 100, since 0.25 × 100 + 75 = 100.
        If (Me._forCalcCapacityRatio > 130D) Then
            ' MIN(C16,130)                
            Me._forCalcCapacityRatio = 130D
        End If
        If (Me._forCalcCapacityRatio > 100D) Then
            ' MAX(C16,0.25*C16+75)
            Me._forCalcCapacityRatio = 0.25 * Me._forCalcCapacityRatio + 75
        End If
        Me._forCalcCapacityRatio /= 100D

        ' 計算結果
        '-------------------------------------------------------------------------
        For Each outdoorUnit In Me._parent.OutdoorUnits
            ' Three separate result objects per outdoor unit, in the same order in _resultBase1,
            ' _resultBase2 and _result, all pointing to the same unit; the later steps iterate
            ' these lists, so they must be filled before any calculation runs.
            Dim addOutdoorUnitInfo As PACResultOutdoorUnit
            addOutdoorUnitInfo = New PACResultOutdoorUnit
            addOutdoorUnitInfo.OutdoorUnit = outdoorUnit
            Me._resultBase1.OutdoorUnitResults.Add(addOutdoorUnitInfo)

            addOutdoorUnitInfo = New PACResultOutdoorUnit
            addOutdoorUnitInfo.OutdoorUnit = outdoorUnit
            Me._resultBase2.OutdoorUnitResults.Add(addOutdoorUnitInfo)

            addOutdoorUnitInfo = New PACResultOutdoorUnit
            addOutdoorUnitInfo.OutdoorUnit = outdoorUnit
            Me._result.OutdoorUnitResults.Add(addOutdoorUnitInfo)
        Next

        ' 室内水量比
        '-------------------------------------------------------------------------
        If (Me._defaultInsideTemperature.CoolWB - 4D) <> 0D Then
            ' Indoor water ratio relative to 4 °C; example: 16 °C wet-bulb with a default of 19
            ' gives (16 − 4) / (19 − 4) = 0.8. CalculationPreparation_Ulr5vrf computes it again
            ' with the same formula.
            Me._preCapacityRatioQi = (Me._parent.InsideTemperature.CoolWB - 4D) / (Me._defaultInsideTemperature.CoolWB - 4D)
        End If

        ' ★【5.2 ST(例表)の計算】
        CalculationST_Ulr5vrf()

        ' 計算した結果を保持
        '----------------------------------------------------------------------------------
        If (Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100D) AndAlso (Me._parent.OutsideTemperature.CoolDB = Me._defaultOutsideTemperature.CoolDB) AndAlso Me._parent.InsideTemperature.CoolWB = Me._defaultInsideTemperature.CoolWB Then
            ' At exactly 100 % load and both default temperatures the base point is the answer:
            ' both ratios are 1 and the base COP is used, skipping all later steps.
            Me._inputRatio = 1D
            Me._capacityRatio = 1D
            Me._COP = Me._resultBase1.COP

            ' ★ 計算終了
            Return True
        End If


        '///2009_0608_機能追加：機能
        'もし、Input_Pt_5horsepower_CapacityRatio > 100 かつ 室内温度 < 19
        'ならば、中間計算を行い、 修正前容量比、 容量比、COPを求める。
        'その後に、原始入力に、①入力比と、②COP と ③容量比k数値的補正を行った数値を入れる。

        '                        '///2009_0610：中間計算時点で、5馬力表比率と中間計算が異なる
        Dim tempCapacityRatio As Decimal = 0D
        ' Both stay 0 unless the nested calculation succeeds; they are then passed on as the
        ' substitute capacity and input ratios.
        Dim tempInputRatio As Decimal = 0D
        ' The nested run happens only above 100 % load with the indoor wet-bulb below its default.
        If (Me._parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D) AndAlso (Me._parent.InsideTemperature.CoolWB < Me._defaultInsideTemperature.CoolWB) Then


            ' The copy of _parent is recalculated at 19 °C wet-bulb in this mode with
            ' HeatCapacityRatioIndoorAndOutdoorUnits zeroed; its unrevised capacity ratio and
            ' input ratio are taken only when StartCalculation returns True.
            Dim middleParent As New PACCalculation(Me._parent)
            middleParent.InsideTemperature.CoolWB = 19D
            middleParent.CalculationMode = PACCalculation.PACCalculationModeKeys.Ulr5vrf
            ' ■インバーター冷房用室内ユニット比率の設定 (5馬力表対象室内ユニット比率と合計馬力2以下の対象ユニット)
            middleParent.HeatCapacityRatioIndoorAndOutdoorUnits = 0D
            ' Any exception in the nested run makes this method return False before preparation,
            ' so this call sets none of _inputRatio, _capacityRatio and _COP.
            Try

                ' ★ここが中間計算
                If middleParent.StartCalculation Then

                    tempCapacityRatio = middleParent.Cool.BeforeRevisionCapacityRatio
                    tempInputRatio = middleParent.Cool._inputRatio
                End If
            Catch ex As Exception
                ' 例外がスローされた場合の処理
                ' ★ 計算終了
                Return False
            End Try

        End If

        ' ★【5.3 計算準備】
        CalculationPreparation_Ulr5vrf()

        ' 35℃計算
        CalculationOutsideTemperature35_Ulr5vrf(tempCapacityRatio, tempInputRatio)


        ' 計算した結果を保持
        '----------------------------------------------------------------------------------
        If (Me._parent.OutsideTemperature.CoolDB = Me._defaultOutsideTemperature.CoolDB) Then
            ' At the default outdoor temperature the _resultBase2 values filled by the
            ' CalculationOutsideTemperature35_Ulr5vrf step are final.
            Me._inputRatio = Me._resultBase2.InputRatio
            Me._capacityRatio = Me._resultBase2.CapacityRatio
            Me._COP = Me._resultBase2.COP

            ' ★ 計算終了
            Return True
        End If

        ' 通常計算
        '----------------------------------------------------------------------------------
        ' ★【5.4 35℃計算】
        CalculationFinal_Ulr5vrf(tempCapacityRatio, tempInputRatio)

        ' 計算した結果を保持
        Me._inputRatio = Me._result.InputRatio
        ' Otherwise the _result values from the final step are used.
        Me._capacityRatio = Me._result.CapacityRatio
        Me._COP = Me._result.COP

        ' ★ 計算終了
        Return True
    End Function

    ''' <summary>
    ''' (※冷房　U_Ulr5vrfcmb_x.xls / シート：【ユーザーシート】)
    ''' </summary>
    Private Sub CalculationST_Ulr5vrf()
        ' Fills _resultBase1 for the default outdoor and indoor temperatures from the rated high
        ' and low pressures of the whole outdoor-unit set; the later steps use its mass flow,
        ' temperatures, fan and total input and COP as the reference point.
        With Me._resultBase1
            ' 風量
            Dim volumeWindQuantities As New Dictionary(Of Integer, Decimal)
            ' Keys run 1, 2, ... in outdoor-unit order; because the counter increments, Add never
            ' meets a duplicate key.
            Dim counter As Integer = 1

            ' 外気比容量[kJ/(kg･K)]
            '-------------------------------------------------------------------------
            .AirRatioCapacity = Formula_AirRateCapacity(Me._defaultOutsideTemperature.CoolDB)
            ' 外気風量[m3/min]
            '-------------------------------------------------------------------------
            .OutsideVolumeWindQuantity = 0D
            For Each outdoorUnit In Me._parent.OutdoorUnits
                ' 風量[m3/min]
                Dim outsideVolumeWindQuantity As Decimal = Formula_VolumeWindQuantity(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, Me._parent.CalculationMode)
                volumeWindQuantities.Add(counter, outsideVolumeWindQuantity)
                .OutsideVolumeWindQuantity += outsideVolumeWindQuantity
                counter += 1
            Next
            For i As Integer = 1 To 4
                volumeWindQuantities.ContainsKey(i)
            Next
            ' 外気質量流量[kg/min]
            '-------------------------------------------------------------------------
            If .AirRatioCapacity <> 0 Then
                ' Mass flow keeps its earlier value when the specific volume is zero.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            ' 凝縮温度[℃]
            '-------------------------------------------------------------------------
            Dim highPressureSaturationTemperature As Decimal = Me._defaultOutsideTemperature.CoolDB + .DeltaTc
            ' Condensing temperature comes from the rated high pressure, and DeltaTc follows as
            ' its rise over the default outdoor temperature.
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.CoolHighPressure)
            ' ΔTc[deg]
            '-------------------------------------------------------------------------
            .DeltaTc = .HighPressureSaturationTemperature - Me._defaultOutsideTemperature.CoolDB
            ' 蒸発温度[℃]
            '-------------------------------------------------------------------------
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(Me._parent.WholeOutdoorUnits.CoolLowPressure)
            ' ΔTe[deg]
            '-------------------------------------------------------------------------
            .DeltaTe = Me._defaultInsideTemperature.CoolWB - .LowPressureSaturationTemperature
            ' ΔTc/ΔTe
            '-------------------------------------------------------------------------
            If .DeltaTe <> 0 Then
                ' Left at its prior value when DeltaTe is zero. Example: condensing 47, default
                ' outdoor 35, evaporating 9 and default wet-bulb 19 give DeltaTc 12, DeltaTe 10
                ' and a ratio of 1.2.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            ' 凝縮温度[℃] ※2回目
            '-------------------------------------------------------------------------
            .HighPressureSaturationTemperature = Me._defaultOutsideTemperature.CoolDB + .DeltaTc

            ' 凝縮温度(特殊)[℃]
            '-------------------------------------------------------------------------
            highPressureSaturationTemperature = Me._defaultOutsideTemperature.CoolDB + .DeltaTc    ' (冷暖房共通ST.) NOT 100 % EQUAL

            ' 凝縮圧力[MPaA]
            '-------------------------------------------------------------------------
            .HighPressure = Formula_HighPressure(highPressureSaturationTemperature)             ' (冷暖房共通ST.) NOT 100 % EQUAL
            ' 圧縮比[-]
            '-------------------------------------------------------------------------
            ' y21 = (H6+0.1D) / (H12+0.1D)
            .CompressionRatio = (.HighPressure + 0.1D) / (Formula_LowPressure(.LowPressureSaturationTemperature) + 0.1D)

            ' 圧縮機効率[-]
            '-------------------------------------------------------------------------
            ' y22=Formula_CompCOP(y21)
            .CompCOP = Formula_CompCOP(.CompressionRatio, Me._parent.CalculationMode)     ' (冷暖房共通ST.) EQUAL
            ' 圧縮機入力[kW]
            '-------------------------------------------------------------------------
            ' y23=y2/y22
            If .CompCOP <> 0D Then
                ' Full rated capacity over compressor efficiency; example: 28 kW at CompCOP 4
                ' gives 7 kW.
                .CompInput = Me._parent.WholeOutdoorUnits.CoolRatedCapacity / .CompCOP
            End If
            ' ファン入力[kW]
            '-------------------------------------------------------------------------
            .FanInput = 0D

            Dim fanInputs As New Dictionary(Of Integer, Decimal)
            counter = 1
            ' Fan input per unit comes from the configured cooling fan speed and is summed into
            ' FanInput.
            For Each outdoorUnit In Me._parent.OutdoorUnits
                ' ファン入力[kW]
                '-------------------------------------------------------------------------
                Dim fanInput As Decimal = Formula_FanInput(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, Me._parent.CalculationMode)
                fanInputs.Add(counter, fanInput)
                .FanInput += fanInput
                counter += 1
            Next
            For i As Integer = 1 To 4
                fanInputs.ContainsKey(i)
            Next
            ' 対象入力[kW]
            '-------------------------------------------------------------------------
            .OutsideInput = .CompInput + .FanInput
            ' COP[-]
            '-------------------------------------------------------------------------
            ' y26=IF(y24=0, 0, E2/y24)
            If .OutsideInput <> 0D Then
                ' COP is rated capacity divided by compressor plus fan input; example: 28 / (7 +
                ' 0.5) ≈ 3.73. It keeps its prior value if the total input is zero.
                .COP = Me._parent.WholeOutdoorUnits.CoolRatedCapacity / .OutsideInput
            End If
        End With
    End Sub

    ''' <summary>
    ''' (※冷房　U_Ulr5vrfcmb_x.xls / シート：【ユーザーシート】)
    ''' </summary>
    Private Sub CalculationPreparation_Ulr5vrf()
        ' 室内水量比
        '-------------------------------------------------------------------------
        If (Me._defaultInsideTemperature.CoolWB - 4D) <> 0D Then
            ' Qi scales the prepared targets that follow: target capacity = rated × Qi × load
            ' ratio; condensing temperature = 35 + (base condensing − 35) × Qi × load ratio, so
            ' base 50, Qi 0.8 and load 1.05 give 47.6; evaporating temperature = wet-bulb − (19 −
            ' base evaporating) × Qi, so wet-bulb 16, base 9 and Qi 0.8 give 8; compressor input =
            ' base total input × PiRatio − base fan input. These _pre* values and the 2.1
            ' compression-ratio floor feed the later steps.
            Me._preCapacityRatioQi = (Me._parent.InsideTemperature.CoolWB - 4D) / (Me._defaultInsideTemperature.CoolWB - 4D)
        End If
        ' 対象容量[kW]
        '-------------------------------------------------------------------------
        Me._preCapacity = Me._parent.WholeOutdoorUnits.CoolRatedCapacity * Me._preCapacityRatioQi * Me._forCalcCapacityRatio
        ' 凝縮温度[℃]
        '-------------------------------------------------------------------------
        Me._preHighPressureSaturationTemperature = 35D + ((Me._resultBase1.HighPressureSaturationTemperature - 35D) * Me._preCapacityRatioQi * Me._forCalcCapacityRatio)
        ' 凝縮圧力[MPaA]
        '-------------------------------------------------------------------------
        Me._preHighPressure = Formula_HighPressure(Me._preHighPressureSaturationTemperature)
        ' 蒸発温度[℃]
        '-------------------------------------------------------------------------
        Me._preLowPressureSaturationTemperature = Me._parent.InsideTemperature.CoolWB - ((19D - Me._resultBase1.LowPressureSaturationTemperature) * Me._preCapacityRatioQi)
        ' 蒸発圧力[MPaA]
        '-------------------------------------------------------------------------
        Me._preLowPressure = Formula_LowPressure(Me._preLowPressureSaturationTemperature)
        ' 対象入力[kW]
        '-------------------------------------------------------------------------
        Me._preOutsideInput = Me._resultBase1.OutsideInput * Me._parent.PiRatio
        ' 圧縮機入力[kW]
        '-------------------------------------------------------------------------
        Me._preCompInput = Me._preOutsideInput - Me._resultBase1.FanInput

        '2. 予備
        ' y7=H45          'このときの凝縮圧力は上記で求めた数値

        Me._preHighPressure_Ratio2point1 = 2.1D * (Me._preLowPressure + 0.1D) - 0.1D
    End Sub

#End Region
End Class
