' Estimates cooling capacity ratio, input ratio and COP for a set of outdoor units at the
' requested indoor wet-bulb, outdoor dry-bulb and indoor/outdoor capacity percentage.
' Calculation_R32UL6mini drives the run: it scales the capacity percentage into
' _forCalcCapacityRatio and adds one row per outdoor unit to each of three result sets
' (_resultBase1, _resultBase2, _result). CalculationST_R32UL6mini then fills _resultBase1 as a
' reference at default temperatures from the rated pressures, and
' CalculationPreparation_R32UL6mini derives the predicted _pre* fields from that reference.
' CalculationFinal_Mz1bvrf reads those fields and _resultBase2, iterates pressures, temperature
' differences and compression ratio into _result, and normalises capacity and input against
' _resultBase1. Because these steps pass values through shared fields, their order matters, and
' the driver returns early with reference or _resultBase2 values when the conditions equal the
' defaults.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "変数定義"
#End Region

#Region "Private関数"
    ''' <summary>R32UL6mini</summary>
    Private Overloads Sub CalculationFinal_Mz1bvrf(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)
        ' All writes go to _result. Reads come from _resultBase1, _resultBase2 and the _pre*
        ' fields, so those must already be filled. Where a division guard below is false, the
        ' property keeps its previous value, which is zero for a newly created result.
        With _result

            'SA25／CREDO／MVRF RDT,エリア３用 最終稼働計算の項目の流用について(第２版) 20170314 No.64
            Dim firstHighPressureSaturationTemperature As Decimal
            Dim preDeltaTc As Decimal
            Dim preHighPressureSaturationTemperature As Decimal
            Dim preHighPressure As Decimal
            Dim preOutsideMassQuantity As Decimal
            '計算シートに按分計算の時に使用する能力比表示 615765.067_アウトドアユニットの能力が高すぎる問題18930 ADD START 20190428
            Dim uncorrCapacityRatio1 As Decimal

            '空気比容積計算（新項目）
            .AirRatioCapacity = Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)
            '外気風量計算 0.0000	=SUM(HP54:HP59)
            .OutsideVolumeWindQuantity = 0
            ' Sums each unit's air volume at its rated cool fan speed. Each row keeps its own
            ' VolumeWindQuantity because the later per-unit loop rescales it by the corrected
            ' total mass.
            For Each out_unit In .OutdoorUnitResults
                '外気風量計算S40 =FLOOR(HQ54*(0.00000012*HR54^2+0.0000259333333333333*HR54+1.00023333333333),0.1)
                out_unit.VolumeWindQuantity = Formula_VolumeWindQuantity(out_unit.OutdoorUnit.CoolFanRPM, out_unit.OutdoorUnit.CoolFanCount, out_unit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                '外気風量計算集計 =SUM(HS54:HS59)
                .OutsideVolumeWindQuantity = .OutsideVolumeWindQuantity + out_unit.VolumeWindQuantity
            Next

            ' With a zero AirRatioCapacity, OutsideMassQuantity is not set, and a zero mass then
            ' also skips the DeltaTc step just below.
            If .AirRatioCapacity <> 0 Then
                '外気質量計算 0.0000	 =CU40/CW39
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If

            ' DeltaTc is the predicted condensing rise divided by the mass-flow ratio to the
            ' reference. The predicted temperature comes from Preparation as (reference saturation
            ' temp − 35) × Qi ratio × capacity ratio + 35. Example: predicted 45 with default
            ' outdoor 35 gives a rise of 10, and a mass of 90% of reference gives DeltaTc = 10 /
            ' 0.9 ≈ 11.11.
            If .OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then
                '温度差Tc計算 0.0000 	=(($CW$56-$DS$39)/($CU40/'初回～②段目計算'!$CU40))
                .DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)
            End If

            '温度差Te計算  0.0000 	=CZ32-DR56
            .DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
            ' When DeltaTe is zero the Tc/Te ratio is left as it was. The later steps that divide
            ' by DeltaTcDivideDeltaTe test it for zero first.
            If .DeltaTe <> 0 Then
                '温度差Tc/Te計算 =EB40/EA40
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            '高圧圧力相当温度計算 0.0000	=BX39+EB40
            .HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + .DeltaTc
            ' Keeps this first, unclamped saturation temperature for
            ' Flowchart_LowPressureSaturationTemperature_F2WAY near the end, after the value on
            ' _result has been replaced several times.
            firstHighPressureSaturationTemperature = .HighPressureSaturationTemperature

            '高圧計算 0.0000 	=EXP((A1_Pge*DE40^5+B1_Pge*DE40^4+C1_Pge*DE40^3+D1_Pge*DE40^2+E1_Pge*DE40+F1_Pge)/(A2_Pge*DE40^4+B2_Pge*DE40^3+C2_Pge*DE40^2+D2_Pge*DE40+1))
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            '圧縮機圧力比
            If _preLowPressure + 0.1D <> 0 Then
                ' Adds 0.1 to both pressures before dividing. Example: high 2.9 and predicted low
                ' 0.9 give 3.0 / 1.0 = 3.0.
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If

            '理論COP計算 0.0000	=IF(OR($BP$15 = 2-2-1,$BP$15 = 2-2-7), IF(DF40<1.8,19.8173270615149*DF40^3-62.2154739006778*DF40^2+84.4329727540685*DF40-34.8075043709782,11.738*DF40^3-128.66*DF40^2+432.57*DF40-373.46),11.738*DF40^3-128.66*DF40^2+432.57*DF40-373.46)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力計算 自動計算0.0000 =DU56/EE46
            If .CompCOP <> 0 Then
                ' First-pass compressor input is based on _preCapacity (rated capacity × Qi ratio
                ' × scaled capacity ratio). It is compared with _preCompInput below, and it is
                ' replaced later by an input based on the final capacity ratio.
                .CompInput = _preCapacity / .CompCOP
            End If

            '送風機入力計算  自動計算0.0000	=0
            .FanInput = 0

            ' First-pass fan input at rated cool fan RPM. The second loop overwrites each row's
            ' FanInput using the corrected FanRPM.
            For Each out_unit In .OutdoorUnitResults
                '送風機入力計算   自動計算0.0000=IF(BP39="2-3-4",FLOOR(HN54#REF!*(0.00000000000489624+0.0000396069439093382*AA407+0.965905272829492),0.01),FLOOR(HN54#REF!*(0.0000000000163986+0.0000394477795274075*AA407+0.966816659818184),0.01))
                out_unit.FanInput = Formula_FanInput(out_unit.OutdoorUnit.CoolFanRPM, out_unit.OutdoorUnit.CoolFanCount, out_unit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                '送風機入力計算				=SUM(HW54:HW59)
                .FanInput = .FanInput + out_unit.FanInput
            Next

            '外部入力計算  自動計算0.0000=ED56+EE56
            .OutsideInput = .CompInput + .FanInput
            '入力比計算		=EM56/ED56
            If _resultBase1.OutsideInput <> 0 Then
                '		=EM40/ED40
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            '高圧(Revise) =EF44
            If .HighPressure < _preHighPressure_Ratio2point1 Then
                ' High pressure is floored at _preHighPressure_Ratio2point1, which Preparation
                ' sets to DefaultCompression × (predicted low + 0.1) − 0.1. Example: 1.6 and 0.9
                ' give a floor of 1.5. SaveHighPressure keeps the floored value and later decides
                ' whether the mass-flow correction applies.
                .HighPressure = _preHighPressure_Ratio2point1
            End If

            '高圧保存用
            .SaveHighPressure = .HighPressure

            '圧縮機圧力比
            If _preLowPressure + 0.1D <> 0 Then
                ' Recomputed after the floor, so a clamped pressure gives exactly
                ' DefaultCompression here, for example (1.5 + 0.1) / (0.9 + 0.1) = 1.6.
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If


            '高圧飽和温度(Cal)
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(.HighPressure)
            ' preDeltaTc holds an absolute temperature (outdoor DB + DeltaTc), which is the
            ' unclamped saturation temperature. It is passed to
            ' Calculation_CompressionRatioUnder130Percent.
            preDeltaTc = _parent.OutsideTemperature.CoolDB + .DeltaTc
            ' Baseline for the change tests below: DeltaTc is rederived only when a later step
            ' moves the saturation temperature away from this value.
            preHighPressureSaturationTemperature = .HighPressureSaturationTemperature

            '温度差Tc/Te計算  0.0000
            If .DeltaTc <> 0 And .DeltaTe <> 0 Then
                ' Snapshot of the ratio taken so the saturation temperature is recomputed only if
                ' Calculation_CompressionRatioUnder130Percent, called only when CompInput exceeds
                ' _preCompInput, actually changed it.
                Dim iCompressionRatio As Decimal
                iCompressionRatio = .CompressionRatio
                '----------------------------------------------------------------------
                If .CompInput > _preCompInput Then
                    '圧縮機圧力比計算	 =IFERROR(IF(BK46>ED46,BE46,IF(BN41=2,IF(AND(BK44-BK46>2,BK44-BK46<EB39+8),'初回～②段目計算'!BK46,DS45),'初回～②段目計算'!BK46)),'初回～②段目計算'!BK46)
                    .CompressionRatio = Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB,
                                                                                    _parent.InsideTemperature.CoolWB,
                                                                                    .DeltaTc,
                                                                                    .DeltaTe,
                                                                                    _resultBase1.DeltaTe,
                                                                                    preDeltaTc,
                                                                                    _preLowPressureSaturationTemperature,
                                                                                    _preCompInput,
                                                                                    _parent.WholeOutdoorUnits.CoolRatedCapacity() * _forCalcCapacityRatio)
                    '----------------------------------------------------------------------------------------------------
                End If

                '高圧飽和温度	(改めて計算)
                If .CompressionRatio <> iCompressionRatio Then
                    '①=EE44
                    .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _
                                                                                                     _parent.InsideTemperature.CoolWB, _
                                                                                                     .DeltaTc, _
                                                                                                     .DeltaTe, _
                                                                                                     .HighPressureSaturationTemperature, _
                                                                                                     _preLowPressureSaturationTemperature, _
                                                                                                     .CompressionRatio)
                End If
            End If


            ' DeltaTc then follows the new saturation temperature directly, replacing the
            ' mass-flow-scaled value.
            If .HighPressureSaturationTemperature <> preHighPressureSaturationTemperature Then
                '温度差Tc計算  0.0000	=(($CW$56-$DS$39)/($CU40/'初回～②段目計算'!$CU40))
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If


            ' The Tc/Te ratio from the first pass is held fixed while DeltaTc moves, so DeltaTe
            ' follows. Example: DeltaTc 12 with ratio 1.5 gives DeltaTe 8. The following F2WAY
            ' steps repeat the same pattern and finally recompute the ratio from the new DeltaTc
            ' and DeltaTe.
            If .DeltaTcDivideDeltaTe <> 0 Then
                '温度差Tc/Te計算		=EB40/EA40
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If

            '低圧圧力相当温度
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe

            '高圧計算
            preHighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            '圧縮機圧力比計算(2point)コードの場合	=EC44
            .HighPressure = preHighPressure
            '低圧計算					=0.39/EXP((A1_Ps_20*EH53^3+B1_Ps_20*EH53^2+C1_Ps_20*EH53+D1_Ps_20)/(A2_Ps_20*EH53^3+B2_Ps_20*EH53^2+C2_Ps_20*EH53+1))
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮機圧力比計算  =(EG53+0.1)/(EH53+0.1)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            '高圧飽和温度2		=EE53
            .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(preHighPressure, .HighPressureSaturationTemperature)

            '温度差Tcが変わった場合
            If .HighPressureSaturationTemperature <> preHighPressureSaturationTemperature Then
                '温度差Tc計算				=EM53-CW54
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If

            '温度差Tc/Te
            If .DeltaTcDivideDeltaTe <> 0 Then
                '温度差Te計算					=EC53/ED53
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            '低圧飽和温度2計算 Range("  EI53 ").Value = '=CZ32-ED53
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe

            '高圧計算             =EXP((A1_Pge*EG54^5+B1_Pge*EG54^4+C1_Pge*EG54^3+D1_Pge*EG54^2+E1_Pge*EG54+F1_Pge)/(A2_Pge*EG54^4+B2_Pge*EG54^3+C2_Pge*EG54^2+D2_Pge*EG54+1))
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            '低圧計算             =0.39/EXP((A1_Ps_20*EH54^3+B1_Ps_20*EH54^2+C1_Ps_20*EH54+D1_Ps_20)/(A2_Ps_20*EH54^3+B2_Ps_20*EH54^2+C2_Ps_20*EH54+1))
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮機圧力比計算         =(EG54+0.1)/(EH54+0.1)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            '低圧飽和温度2計算			=EI53-2*((EI53-EJ53)/(EF53-EG53))*(EH54-EI53)
            .LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(preHighPressure, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, firstHighPressureSaturationTemperature)
            '低圧計算             =0.39/EXP((A1_Ps_20*EH54^3+B1_Ps_20*EH54^2+C1_Ps_20*EH54+D1_Ps_20)/(A2_Ps_20*EH54^3+B2_Ps_20*EH54^2+C2_Ps_20*EH54+1))
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮機圧力比計算         =(EG54+0.1)/(EH54+0.1)
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            '温度差Te計算					=CZ32-EI54
            .DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature
            '温度差Tc/Te計算			=IF(EI54=CZ32,0,EJ54/EK54)
            .DeltaTcDivideDeltaTe = If(.DeltaTe = 0, 0, .DeltaTc / .DeltaTe)

            '2系統か判定
            If preHighPressure >= _parent.MaxPressure Then
                '圧縮機圧力比再計算
                .CompressionRatio = Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB,
                                                                                _parent.InsideTemperature.CoolWB,
                                                                                .DeltaTc,
                                                                                .DeltaTe,
                                                                                _resultBase1.DeltaTe,
                                                                                .HighPressureSaturationTemperature,
                                                                                .LowPressureSaturationTemperature,
                                                                                _preCompInput,
                                                                                _parent.WholeOutdoorUnits.CoolRatedCapacity() * _forCalcCapacityRatio)
                '--------------------------------------------------------------------------------------------------
            End If

            ' Same MaxPressure test as the block above, on the pressure taken before the F2WAY
            ' correction. When it holds, the saturation temperature is rebuilt from the
            ' compression ratio recomputed above, and the old value is saved first so DeltaTc
            ' changes only if the result differs.
            If preHighPressure >= _parent.MaxPressure Then
                '高圧飽和温度(Cal) =IF(OR($BP$15="2-1-1",$BP$15="2-1-7"),VLOOKUP(EA53 & "_" & INT(EF54*100) & "_" & INT(EG54*100) ,'Test_Calc-Spec'!$ZI$5:$ZN$20154,COLUMN()-644,0),EE54)
                preHighPressureSaturationTemperature = .HighPressureSaturationTemperature
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _
                                                                                                 _parent.InsideTemperature.CoolWB, _
                                                                                                 .DeltaTc, _
                                                                                                 .DeltaTe, _
                                                                                                  .HighPressureSaturationTemperature, _
                                                                                                  .LowPressureSaturationTemperature, _
                                                                                                  .CompressionRatio)
                '温度差Tc計算  0.0000	=(($CW$56-$DS$39)/($CU40/'初回～②段目計算'!$CU40))
                If .HighPressureSaturationTemperature <> preHighPressureSaturationTemperature Then
                    .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
                End If
            End If


            ' Final DeltaTe uses the ratio recomputed from DeltaTc and DeltaTe, which is zero when
            ' DeltaTe was zero. A zero ratio forces DeltaTe to 0, which gives a zero capacity
            ' ratio below.
            If .DeltaTcDivideDeltaTe <> 0 Then
                '温度差Tc/Te計算					=EB40/EA40
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                '温度差Te計算						=0
                .DeltaTe = 0
            End If


            '********************************
            '*  能力比(RM1,Pc)
            '********************************

            '能力比(PC)
            If _forCalcCapacityRatio <= 1 Then
                '	                     =IF([@['Ck Sheet'!PC] <= 1,
                If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
                    ' Capacity ratio is this DeltaTe relative to the reference DeltaTe, times the
                    ' scaled capacity ratio. Example: 7.2 / 8 = 0.9, and 0.9 × 0.8 = 0.72. A zero
                    ' product leaves CapacityRatio unchanged.
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                End If
            Else
                ' Above 1.0 the scaled ratio is applied only when indoor WB is at or above its
                ' default. Otherwise only the DeltaTe ratio is used, and the calcSubCapaRaito
                ' limit below can then cap it.
                If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                Else
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe)
                End If
            End If


            '次の計算で使用するため
            '表の数字に加工する前の能力比を保持
            _beforeRevisionCapacityRatio = .CapacityRatio

            '    (IF([@[Ql/Qr[%]]]>100, IF([@[Ql/Qr[%]]]<KS_ConstantData!$AG$22,
            '=IF((VLOOKUP(AH30,KS_ConstantData!$AE$14:$AH$22,2,1) > 100) * (VLOOKUP(AH30,KS_ConstantData!$AE$14:$AH$22,2,1) < KS_ConstantData!$AG$22),
            uncorrCapacityRatio1 = (_beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100
            ' uncorrCapacityRatio1 multiplies the pre-correction ratio by the raw percentage, for
            ' example 0.9 × 120 / 100 = 1.08. Above 100%, below 19 °C WB and with a positive
            ' calcSubCapaRaito, the capacity ratio becomes the smaller of the two. Example: 1.08
            ' against 1.02 gives 1.02, and 0.98 stays 0.98. A calcSubCapaRaito of 0 leaves the
            ' ratio as it is.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _
                _parent.InsideTemperature.CoolWB < 19 AndAlso calcSubCapaRaito > 0 Then
                If uncorrCapacityRatio1 >= calcSubCapaRaito Then
                    .CapacityRatio = calcSubCapaRaito			'(実能力比(In Case Correction,RM1))

                Else
                    .CapacityRatio = uncorrCapacityRatio1       '(実能力比(In Case Correction,RM1))
                End If

            End If

            '実際OD外気温度が高いと、定格から能力が低くなると、本体は記述している、少し補正必要である
            Dim preCapacityRatio As Decimal
            ' Outdoor derating applied after _beforeRevisionCapacityRatio was captured, so the COP
            ' below does not include it. From 40 to 46 °C the loss is 0.19 per 6 K, so 43 °C gives
            ' a factor of 0.905. Above 46 °C the factor is 0.93 times a further 0.34 loss per 6 K,
            ' so 49 °C gives 0.93 × 0.83 = 0.7719.
            If _parent.OutsideTemperature.CoolDB > 46 Then
                preCapacityRatio = (.CapacityRatio * 0.93D) * (1 - ((_parent.OutsideTemperature.CoolDB - 46) / 6 * 0.34D))
                .CapacityRatio = preCapacityRatio
            ElseIf _parent.OutsideTemperature.CoolDB > 40 Then
                preCapacityRatio = .CapacityRatio * (1 - ((_parent.OutsideTemperature.CoolDB - 40) / 6 * 0.19D))
                .CapacityRatio = preCapacityRatio
            End If
            '--------------------------------------------------------------------
            '温度差T計算  0.0000	=EU57-CW54
            .DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB

            ' Holds the mass before correction so each unit's airflow can be scaled by the same
            ' factor. When the saved high pressure is at or below the floor, mass comes from
            ' _resultBase2 scaled inversely by DeltaT. Example: 100 × 10 / 12.5 = 80.
            preOutsideMassQuantity = .OutsideMassQuantity

            '外気質量計算-80% 高圧<Ratio2を飽和温度に換算した値
            If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then
                ' 0.0000=IF(FF4=1.6,FI39*CU40/CV41,CU40)
                .OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / .DeltaT)
            End If

            '外気風量計算　=CU40*CW39
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity

            Dim fanCount As Integer = 1
            ' Each unit's airflow is scaled by corrected mass over previous mass. Example: 50 × 80
            ' / 100 = 40. The fan RPM is then derived from that airflow.
            For Each out_unit In .OutdoorUnitResults
                '風量      =HP55*CU40/TempOutsideMassQuantity
                out_unit.WindQuantity = (out_unit.VolumeWindQuantity * .OutsideMassQuantity) / preOutsideMassQuantity

                '送風機回転数
                out_unit.FanRPM = Formula_FanRPM(out_unit.WindQuantity, out_unit.OutdoorUnit.CoolFanCount, out_unit.OutdoorUnit.HorsePower, _parent.CalculationMode)

                fanCount += 1
            Next

            '理論COP計算 0.0000	=IF($BP$15=2-3-4,PC40*CU40+PD40,PC40*CU40+PD40)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '圧縮機入力計算 自動計算0.0000 =DU56/EE46
            If .CompCOP <> 0 Then
                '	           AP60       AI44        AO60(40󵫗L)
                .CompInput = (_parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio) / .CompCOP
            End If

            '送風機入力計算
            .FanInput = 0
            ' Fan input is recomputed from the corrected FanRPM. The compressor input just above
            ' already uses rated capacity × final (derated) capacity ratio.
            For Each out_unit In .OutdoorUnitResults
                '送風機入力計算   自動計算0.0000=IF(BP39="2-3-4",FLOOR(HN54#REF!*(0.00000000000489624+0.0000396069439093382*AA407+0.965905272829492),0.01),FLOOR(HN54#REF!*(0.0000000000163986+0.0000394477795274075*AA407+0.966816659818184),0.01))
                out_unit.FanInput = Formula_FanInput(out_unit.FanRPM, out_unit.OutdoorUnit.CoolFanCount, out_unit.OutdoorUnit.HorsePower, _parent.CalculationMode)
                '送風機入力計算				=SUM(HW54:HW59)
                .FanInput = .FanInput + out_unit.FanInput
            Next

            '外部入力計算  自動計算0.0000=ED56+EE56
            .OutsideInput = .CompInput + .FanInput
            '入力比計算			 			=EM56/ED56
            If _resultBase1.OutsideInput <> 0 Then
                '								=EM40/ED40
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If

            '『原因がわからず、改良の前に我社式を復活させる』2025/06/10 後N-78761mini_ADD STR
            '2.1 = =IF(H13<60%,Z12,IF(H13<$BP$42,($BP$43-$BP$42)/($BP$44-$BP$42)*(Z12-1)+1,1))
            '計算シートに按分計算の時に使用する能力比表示 615765.067_アウトドアユニットの能力が高すぎる問題18930 ADD START 20190428
            '入力割合を結果シートに上書きしてしまっているため
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _
            _parent.InsideTemperature.CoolWB < 19 Then
                ' Input ratio limit under the same percentage and WB conditions as the capacity
                ' limit, but without the calcSubCapaRaito > 0 test. If the capacity ratio was
                ' capped (uncorrCapacityRatio1 ≥ calcSubCapaRaito), the input ratio becomes
                ' calcSubInputRaito. Otherwise it is min(InputRatio, calcSubInputRaito), for
                ' example min(1.1, 1.05) = 1.05.
                Dim uncorrCapacityRatio2 As Decimal
                uncorrCapacityRatio2 = .InputRatio
                If uncorrCapacityRatio1 >= calcSubCapaRaito Then
                    uncorrCapacityRatio2 = calcSubInputRaito
                End If
                '--------------------------------------------------------------------
                If uncorrCapacityRatio2 <= calcSubInputRaito Then
                    '入力比を確定
                    .InputRatio = uncorrCapacityRatio2
                Else
                    '入力比を確定
                    .InputRatio = calcSubInputRaito
                End If
                '**************************************************************************
            End If
            '『原因がわからず、改良の前に我社式を復活させる』2025/06/10 ADD END


            ''*********************************************************
            'COP						=IF(EM46=0,0,DF20287/EM46)
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                ' COP uses the capacity ratio before the limit and the derating, divided by the
                ' absolute input (reference input × final input ratio). Example: 5.0 × 0.9 / (1.5
                ' × 0.8) = 4.5 / 1.2 = 3.75.
                .COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * .InputRatio)
            End If
        End With
    End Sub

    ''' <summary>R32UL6mino計算</summary>
    ''' <returns>計算成否</returns>
    Private Function Calculation_R32UL6mini() As Boolean
        '********************************
        '*  能力比(RM1,Pc)
        '********************************
        '能力比(PC)
        '=IF($C$3="Heat",(IF([@[Qi]]<4,0,[@[Qi]])),IF([@[Qi]]>100,[@[RM1,Pc]],[@[Qi]]))
        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits

        '能力比(PC)
        '            =IF([@['Ck Sheet'!PC] <= 1,
        '            [@['Ck Sheet'!PC]],
        '            IF([@[Qi]]>100,
        '            IF(E12*0.5+75<130,
        '            [@[Qi]]/100,
        '            1.3),
        '            [@[Qi]]/100))

        If _forCalcCapacityRatio > 130 Then
            ' The capacity percentage is capped at 130 before scaling.
            _forCalcCapacityRatio = 130
        End If

        If _forCalcCapacityRatio > 100 Then
            ' Percentages above 100 are compressed to 0.25x + 75, so 120 becomes 105 and the cap
            ' of 130 becomes 107.5. At exactly 100 both forms give 100.
            _forCalcCapacityRatio = 0.25 * _forCalcCapacityRatio + 75
        End If

        ' Converts to a fraction: 80 becomes 0.8 and 107.5 becomes 1.075.
        _forCalcCapacityRatio /= 100


        '計算結果を生成する
        For Each out_unit In _parent.OutdoorUnits

            ' Three new rows are added per outdoor unit, one for each result set, and all three
            ' point at the same OutdoorUnit. Because each set has its own row objects, per-unit
            ' values written for one set stay separate from the other sets.
            Dim row As New PACResultOutdoorUnit()
            row.OutdoorUnit = out_unit
            _resultBase1.OutdoorUnitResults.Add(row)


            row = New PACResultOutdoorUnit()
            row.OutdoorUnit = out_unit
            _resultBase2.OutdoorUnitResults.Add(row)


            row = New PACResultOutdoorUnit()
            row.OutdoorUnit = out_unit
            _result.OutdoorUnitResults.Add(row)

        Next


        'Range("BY40")
        '=IFERROR($CV$19-4,0)
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            'Range("BY41")
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If


        'Range("BZ40")
        '計算結果を採用
        If _parent.DefaultCompression <> 0 Then
            ' Initial pressure floor is DefaultCompression when nonzero, else 1.6.
            ' CalculationPreparation_R32UL6mini later overwrites it with a pressure derived from
            ' DefaultCompression and the predicted low pressure.
            _preHighPressure_Ratio2point1 = _parent.DefaultCompression
        Else
            _preHighPressure_Ratio2point1 = 1.6D
        End If

        ' Fills _resultBase1. This must run before the rated-point shortcut, which returns its
        ' COP, and before every later stage, which normalise against it.
        Call CalculationST_R32UL6mini()


        ' Rated point: at 100% with both temperatures equal to their defaults, the ratios are 1
        ' and the COP is the reference COP, so no further stages run.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 AndAlso _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB AndAlso _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then
            _inputRatio = 1
            _capacityRatio = 1
            _COP = _resultBase1.COP
            Return True

        End If
        Dim insideCapacityRatio As Decimal = 0
        Dim insideInputRatio As Decimal = 0
        ' For loads above 100% with indoor WB below default, a separate PACCalculation is run with
        ' indoor WB set to 19 and heat ratio set to 0. Its pre-correction capacity ratio and input
        ' ratio are read back. Any exception makes this method return False, and a False from
        ' StartCalculation leaves both values at 0.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB Then
            '19℃時の負荷と24℃時の負荷が乖離することへの対応
            '  19℃の時にRM1、Pcを取得
            Dim insideCalc As New PACCalculation(_parent)
            insideCalc.InsideTemperature.CoolWB = 19
            insideCalc.CalculationMode = _parent.CalculationMode
            insideCalc.HeatCapacityRatioIndoorAndOutdoorUnits = 0

            Try
                If insideCalc.StartCalculation() Then
                    insideCapacityRatio = insideCalc.Cool.BeforeRevisionCapacityRatio
                    insideInputRatio = insideCalc.Cool._inputRatio
                End If
            Catch ex As Exception
                Return False
            End Try
        End If

        ' Preparation must follow ST because it reads _resultBase1. Zeros are passed on when the
        ' 19 °C sub-calculation did not run or failed quietly.
        Call CalculationPreparation_R32UL6mini()
        Call CalculationOutsideTemperature35_R32UL6mini(insideCapacityRatio, insideInputRatio)
        ' At the default outdoor temperature the results come from _resultBase2 and the final
        ' stage is skipped.
        If _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB Then
            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            Return True
        End If
        Call CalculationFinal_R32UL6mini(insideCapacityRatio, insideInputRatio)
        '===============================================================================
        'Range("BY9")
        '=IF($C$3="Heat",IF(Q15<130,IF(H13<60,IF($BP$4="U83TC(-)",BX15,Q15),IF($BP$4="U51T(-)",BX15,Q15)),IF($BP$4="U83TC(-)",BX15,100)),CZ67)*Q25/Q26*100
        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP

        Return True
    End Function

    ''' <summary>R32UL6mini基礎計算</summary>
    Private Sub CalculationST_R32UL6mini()
        ' Reference state at default outdoor DB and default indoor WB, built from the whole set's
        ' rated high and low pressures.
        With _resultBase1

            '空気比容積計算（新項目）
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)

            '外気風量計算 0.0000	=SUM(HP54:HP59)
            .OutsideVolumeWindQuantity = 0
            Dim outsideVolumeWindQuantity As New Dictionary(Of Integer, Decimal)
            Dim fanCount As Integer = 1

            '	デフォルト外気温度でデフォルト室内温度の１系統運転
            For Each out_unit In _parent.OutdoorUnits
                '外気風量計算S40 =FLOOR(HQ54*(0.00000012*HR54^2+0.0000259333333333333*HR54+1.00023333333333),0.1)
                Dim volumeWindQuantity As Decimal = Formula_VolumeWindQuantity(out_unit.CoolFanRPM, out_unit.CoolFanCount, out_unit.HorsePower, _parent.CalculationMode)
                ' Keys are 1-based positions in OutdoorUnits order, so each Add gets a new key.
                outsideVolumeWindQuantity.Add(fanCount, volumeWindQuantity)
                '外気風量計算集計 =SUM(HS54:HS59)
                .OutsideVolumeWindQuantity += volumeWindQuantity
                fanCount += 1
            Next

            For i As Integer = 1 To 4
                If Not outsideVolumeWindQuantity.ContainsKey(i) Then
                End If
            Next

            ' A zero AirRatioCapacity leaves OutsideMassQuantity unset.
            If .AirRatioCapacity <> 0 Then
                '外気質量計算 0.0000	 =CU40/CW39
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If


            '高圧評価用
            Dim highPressureSaturationTemperature3 As Decimal
            highPressureSaturationTemperature3 = _defaultOutsideTemperature.CoolDB + .DeltaTc


            '高圧圧力相当温度計算 0.0000	=D39+EB40
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)

            '温度差Tc計算					=CR39-$CW$39
            .DeltaTc = .HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

            '低圧圧力相当温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)

            '温度差Te計算					=$CV$19-CZ39
            .DeltaTe = _defaultInsideTemperature.CoolWB - .LowPressureSaturationTemperature

            ' DeltaTcDivideDeltaTe stays unset when DeltaTe is zero.
            If .DeltaTe <> 0 Then
                '温度差Tc/Te計算 =EB40/EA40
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If


            '高圧圧力相当温度計算 0.0000	=D39+EB40
            .HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + .DeltaTc
            ' Adding DeltaTc back to the default outdoor temperature returns the saturation
            ' temperature of the rated high pressure. Example: a saturation temperature of 45 with
            ' default 35 gives DeltaTc 10 and then 45 again. This value feeds the high pressure
            ' below.
            highPressureSaturationTemperature3 = _defaultOutsideTemperature.CoolDB + .DeltaTc

            '理論COP計算 0.0000	=IF(OR($BP$15 = 2-2-1,$BP$15 = 2-2-7), IF(DF40<1.8,19.8173270615149*DF40^3-62.2154739006778*DF40^2+84.4329727540685*DF40-34.8075043709782,11.738*DF40^3-128.66*DF40^2+432.57*DF40-373.46),11.738*DF40^3-128.66*DF40^2+432.57*DF40-373.46)
            '蒸発器温度0.0000	=IF($BP$15 = 2-2-1,40.5,IF(OR($BP$15 = 2-2-1,$BP$15 = 2-2-7),-3.20608836548688*CZ39^4+0.455447919743024*CZ39^3-22.5314785145433*CZ39^2+38.4161922840068*CZ39+44.4226050473582,IF(CZ39<19,16,22.3713*CZ39-424.93)))
            '圧縮機色圧力比0.0000=(DA40+0.1)/(DC40+0.1)

            '高圧計算 0.0000 	=EXP((A1_Pge*DE40^5+B1_Pge*DE40^4+C1_Pge*DE40^3+D1_Pge*DE40^2+E1_Pge*DE40+F1_Pge)/(A2_Pge*DE40^4+B2_Pge*DE40^3+C2_Pge*DE40^2+D2_Pge*DE40+1))
            .HighPressure = Formula_HighPressure(highPressureSaturationTemperature3)
            '=IF($BP$15 = 2-3-4,10.6891547452369*DE40^3-41.4406357091496*DE40^2+71.0812243826698*DE40-29.8767914980171,IF((100-$CV$12)/100>0.15,800*($CV$12-62)^3,15.616*$CV$12^2-221.34*$CV$12+1354.1))
            .CompressionRatio = (.HighPressure + 0.1D) / (Formula_LowPressure(.LowPressureSaturationTemperature) + 0.1D)

            '理論COP計算 0.0000	=IF($BP$15=2-3-4,PC40*CU40+PD40,PC40*CU40+PD40)
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力計算 自動計算0.0000 =DU56/EE46
            If .CompCOP <> 0 Then
                ' Compressor input is rated capacity over theoretical COP, for example 5.0 / 4.0 =
                ' 1.25.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / .CompCOP
            End If

            '送風機入力計算  自動計算0.0000	=0
            .FanInput = 0

            Dim fanInput As New Dictionary(Of Integer, Decimal)
            fanCount = 1

            For Each out_unit In _parent.OutdoorUnits
                '送風機入力計算   自動計算0.0000=IF(BP39="2-3-4",FLOOR(HN54#REF!*(0.00000000000489624+0.0000396069439093382*AA407+0.965905272829492),0.01),FLOOR(HN54#REF!*(0.0000000000163986+0.0000394477795274075*AA407+0.966816659818184),0.01))
                Dim fanInputChild As Decimal = Formula_FanInput(out_unit.CoolFanRPM, out_unit.CoolFanCount, out_unit.HorsePower, _parent.CalculationMode)
                fanInput.Add(fanCount, fanInputChild)
                '送風機入力計算				=SUM(HW54:HW59)
                .FanInput += fanInputChild
                fanCount += 1
            Next

            For i As Integer = 1 To 4
                If Not fanInput.ContainsKey(i) Then
                End If
            Next

            '外部入力計算  自動計算0.0000=ED56+EE56
            .OutsideInput = .CompInput + .FanInput

            'COP						=IF(EM46=0,0,DF20287/EM46)
            If .OutsideInput <> 0 Then
                ' Reference COP is rated capacity over compressor plus fan input, for example 5.0
                ' / (1.25 + 0.1) ≈ 3.70. The later stages express their input and COP relative to
                ' this reference.
                .COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / .OutsideInput
            End If

        End With
    End Sub

    ''' <summary>事前計算</summary>
    Private Sub CalculationPreparation_R32UL6mini()

        'Range("BY40")
        '=IFERROR($CV$19-4,0)
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then
            'Range("BY41")
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If


        'Range("BZ58")
        _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        'Range("BZ59")
        '=('初回～②段目計算'!CV56-35)*$BY$25*DZ48+35	
        '=(T10 - CZ55) * $BY$25 * DZ48 + 35
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _forCalcCapacityRatio + 35

        '高圧
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        'Range("BZ60")
        '=$CV$7-('初回～②段目計算'!DE56-19)*DZ48	
        _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - (19 - _resultBase1.LowPressureSaturationTemperature) * _preCapacityRatioQi


        '低圧
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)

        'Range("BZ50")
        '=('初回～②段目計算'!CW56)*$BY$25*DZ48+($CW$6-$BY$25*$DU$8)
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio


        'Range("BZ57")
        '=BVV56/$CV$26
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

        '高圧(2Point)
        '=MAX(BZ54*'初回～②段目計算'!PQ14,DZ62-0.1)
        '圧縮機色圧力比0.0000=(DA40+0.1)/(DC40+0.1)
        _preHighPressure_Ratio2point1 = _parent.DefaultCompression * (_preLowPressure + 0.1D) - 0.1D
    End Sub


#End Region

End Class
