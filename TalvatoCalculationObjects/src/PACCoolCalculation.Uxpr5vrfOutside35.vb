' Works out the second-stage cooling result (_resultBase2) for the 35 °C outside-air case,
' starting from values an earlier step left in the _pre* fields and in the first-stage result
' _resultBase1, both of which must be filled before this runs. It first sums the outdoor fan
' airflow and derives ΔTc, ΔTe, high pressure, compression ratio, compressor COP and input from
' the intermediate saturation temperatures. It then raises high pressure to a floor and passes the
' saturation temperatures through several flowchart corrections, each time rebuilding ΔTc, ΔTe,
' the pressures and the compression ratio. Through these passes the ΔTc/ΔTe ratio found early on
' is held fixed. The corrected ΔTe, set against _resultBase1.DeltaTe, gives the capacity ratio,
' which is capped by the learned subtotal ratios and derated above 43 °C before fan speed, inputs,
' input ratio and COP are worked out.
Option Strict On
Option Explicit On

Imports System.Math

Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "メンバー"
    ''' <summary>
    ''' Used both as the divide guard in every zero test and as the starting value for the airflow
    ''' and fan-input totals.
    ''' </summary>
    Private Const _ZERO As Decimal = 0D

#End Region

#Region "冷房処理"
#Region "外気温度条件35度"
    ''' <summary>
    ''' 冷房処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalculationOutsideTemperature35_Uxpr5vrf(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)

        '=============================================================
        '二次結果の処理
        '=============================================================
        '空気比容積(m3/kg(DA))(データシート)
        _resultBase2.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
        '外気比容積(m3/min)
        _resultBase2.OutsideVolumeWindQuantity = _ZERO
        ' Each unit's airflow is kept on the unit result so that it can be scaled by the corrected
        ' mass flow further down.
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            '外気風量(m3/min)
            result.VolumeWindQuantity = Formula_VolumeWindQuantity(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
            ' The total airflow divided by the specific volume gives the outside-air mass flow.
            _resultBase2.OutsideVolumeWindQuantity += result.VolumeWindQuantity
        Next result

        '外気質量流量(kg/min)
        If (_resultBase2.AirRatioCapacity <> _ZERO) Then _resultBase2.OutsideMassQuantity = _resultBase2.OutsideVolumeWindQuantity / _resultBase2.AirRatioCapacity
        '不足1.中間温度からΔTc求める(=高圧飽和温度-外気温度)
        _resultBase2.DeltaTc = _preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB

        ' Holds the first ΔTc so that it can be restored when the F2WAY correction leaves the high
        ' saturation temperature at its usual value.
        Dim wDeltaTcSave As Decimal
        wDeltaTcSave = _resultBase2.DeltaTc

        '中間温度からΔTe求める(=室内入口WB-低圧飽和温度)
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature '前の処理でΔTc_ΔTe < 0にならない
        ' This ΔTc/ΔTe ratio is kept fixed from here on: each later ΔTe is rebuilt as corrected
        ' ΔTc divided by it. For example, ΔTc 12 and ΔTe 10 give 1.2, so a corrected ΔTc of 13.2
        ' yields ΔTe 11.
        If (_resultBase2.DeltaTe <> _ZERO) Then _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        '不足2.ΔTc求める(=外気温度+ΔTc)
        _resultBase2.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase2.DeltaTc

        ' The unclamped high saturation temperature. It is passed as the baseline to the 130%
        ' block and to the low-pressure F2WAY flowchart.
        Dim wCompCOPBaseHighPressureSaturationTemperature As Decimal
        wCompCOPBaseHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature

        '不足3.高圧P(=高圧飽和圧力)
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        '不足5.圧縮比 = (高圧P+0.1)/(低圧P+0.1)
        If (_preLowPressure + 0.1D <> _ZERO) Then _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
        '不足6.COP:データシート３０頁
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        '不足7.圧縮機入力 = 能力/COP
        If (_resultBase2.CompCOP <> _ZERO) Then _resultBase2.CompInput = _preCapacity / _resultBase2.CompCOP
        'ファン入力(kW)
        _resultBase2.FanInput = _ZERO
        ' Fan input here uses the catalogue fan RPM; it is worked out again with the adjusted RPM
        ' once the mass flow has been corrected.
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            'ファン入力(kW)
            result.FanInput = Formula_FanInput(result.OutdoorUnit.CoolFanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput = _resultBase2.FanInput + result.FanInput
        Next result

        '外気入力(kW)
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        '外気入力比 = 外気入力/前回かかれた外気入力 
        If (_resultBase1.OutsideInput <> _ZERO) Then _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput

        '不足3.高圧がPHHか調べる⇒PHHより小さい場合はPHHとする
        '不足4.high2.1Capacityに入る前に、圧縮比の基準の圧力を作る
        If (_resultBase2.HighPressure < _preHighPressure_Ratio2point1) Then
            ' High pressure is never allowed below _preHighPressure_Ratio2point1, so the
            ' compression ratio worked out next uses at least that pressure.
            _resultBase2.HighPressure = _preHighPressure_Ratio2point1
        End If
        ' The clamped pressure is kept; later it decides whether the mass-flow step treats the
        ' case as being at the floor pressure.
        _resultBase2.SaveHighPressure = _resultBase2.HighPressure
        '不足5.圧縮比 = (高圧P+0.1)/(低圧P+0.1)
        If (_parent.WholeOutdoorUnits.CoolLowPressure + 0.1D <> _ZERO) Then _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_preLowPressure + 0.1D)

        '='''''''''''''''''''''
        '入口WBが19℃以下でない時はHighCapacity計算する
        '内部でHighPer_CompressionRatioCapacity実行、その後処理実行する
        If _parent.InsideTemperature.CoolWB <> _defaultInsideTemperature.CoolWB Then
            '不足2.5通常の高圧飽和温度=Func(に高圧)
            _resultBase2.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_resultBase2.HighPressure)
        End If
        '予備作業:名称変更圧縮機COP_高圧飽和温度_通常
        Dim wCompCOPBaseHighPressureSaturationTemperatureUsual As Decimal
        wCompCOPBaseHighPressureSaturationTemperatureUsual = _parent.OutsideTemperature.CoolDB + _resultBase2.DeltaTc
        '不足2.5.5通常の高圧飽和温度
        wCompCOPBaseHighPressureSaturationTemperatureUsual = _resultBase2.HighPressureSaturationTemperature

        '''''''''''''''''''''
        '不足3.5 ΔTc<>0 and ΔTe<>0の時再計算する
        '圧縮比１３０％を超えた時の計算
        If (Not (_resultBase2.DeltaTc = _ZERO) And Not (_resultBase2.DeltaTe = _ZERO)) Then
            ' The ratio is saved so that the flowchart correction runs only when the 130% block
            ' actually changed it.
            Dim wSavePressureRatio As Decimal
            wSavePressureRatio = _resultBase2.CompressionRatio

            'ET科１３０％計算ブロック
            '高段
            If _resultBase2.CompInput > _preCompInput Then
                ' Only entered when the newly computed compressor input is above the earlier one.
                ' The capacity argument is the rated cooling capacity scaled by
                ' _forCalcCapacityRatio.
                _resultBase2.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _
                                                                                         _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe, wCompCOPBaseHighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _preCompInput, _
                                                                                         _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
            End If

            If wSavePressureRatio <> _resultBase2.CompressionRatio Then
                ' The high saturation temperature is taken again from the flowchart, using the
                ' changed compression ratio together with ΔTc and ΔTe.
                _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            End If
        End If
        '高圧飽和が補正されてしまってるならば_DeltaTc求め直し
        If _resultBase2.HighPressureSaturationTemperature <> wCompCOPBaseHighPressureSaturationTemperatureUsual Then
            ' ΔTc is measured against the default outside dry bulb, so that a corrected high
            ' temperature feeds straight into the new ΔTe.
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        End If
        '補正_ΔTe求め直し()Max0.88
        If (_resultBase2.DeltaTcDivideDeltaTe <> _ZERO) Then _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        '低圧飽和温度(℃)
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        '高圧P=Func（高圧飽和温度）
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        ' High pressure from the corrected saturation temperature, taken before the F2WAY step. It
        ' drives both F2WAY flowcharts and the max-pressure checks below.
        Dim wSaveHighPressure As Decimal
        wSaveHighPressure = _resultBase2.HighPressure
        '低圧P
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        '圧縮比 = (高圧P+0.1)/(低圧P+0.1)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        '****************************************
        '処理追加
        '****************************************
        '高圧飽和温度(℃)
        '高段
        _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature_F2WAY(wSaveHighPressure, _resultBase2.HighPressureSaturationTemperature)
        ' When F2WAY leaves the temperature equal to the usual value, ΔTc goes back to the first
        ' one saved instead of being derived again.
        If _resultBase2.HighPressureSaturationTemperature <> wCompCOPBaseHighPressureSaturationTemperatureUsual Then
            '高圧飽和が補正されてしまってるならば_DeltaTc求め直し
            _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        Else
            '退避した値に戻す
            _resultBase2.DeltaTc = wDeltaTcSave
        End If
        '補正_ΔTe求め直し()Max0.88
        If (_resultBase2.DeltaTcDivideDeltaTe <> _ZERO) Then _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        '低圧飽和温度(℃)
        _resultBase2.LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - _resultBase2.DeltaTe
        '高圧P=Func（高圧飽和温度）
        _resultBase2.HighPressure = Formula_HighPressure(_resultBase2.HighPressureSaturationTemperature)
        '低圧P
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        '圧縮比 = (高圧P+0.1)/(低圧P+0.1)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        '低圧飽和温度(℃)
        '高段
        _resultBase2.LowPressureSaturationTemperature = Flowchart_LowPressureSaturationTemperature_F2WAY(wSaveHighPressure, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, wCompCOPBaseHighPressureSaturationTemperature)
        '低圧P
        _resultBase2.LowPressure = Formula_LowPressure(_resultBase2.LowPressureSaturationTemperature)
        '圧縮比 = (高圧P+0.1)/(低圧P+0.1)
        _resultBase2.CompressionRatio = (_resultBase2.HighPressure + 0.1D) / (_resultBase2.LowPressure + 0.1D)
        'ΔTe(℃)
        _resultBase2.DeltaTe = _parent.InsideTemperature.CoolWB - _resultBase2.LowPressureSaturationTemperature
        'ΔTc/ΔTe
        If (_resultBase2.DeltaTe = _ZERO) Then
            ' A zero ΔTe gives a zero ratio, and the ΔTe rebuild below then sets ΔTe to zero.
            _resultBase2.DeltaTcDivideDeltaTe = _ZERO
        Else
            _resultBase2.DeltaTcDivideDeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTe
        End If
        '最大圧力以上の時
        If (wSaveHighPressure >= _parent.MaxPressure) Then
            ' At or above the maximum pressure the compression ratio is redone from the current
            ' corrected temperatures. Only a pressure strictly above the maximum goes on to the
            ' flowchart correction that follows.
            _resultBase2.CompressionRatio = CDec(Calculation_CompressionRatioUnder130Percent(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _
                                                                                     _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase1.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _preCompInput, _
                                                                                     _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
        End If
        If (wSaveHighPressure > _parent.MaxPressure) Then
            '図表の高圧飽和温度取得
            Dim wHighPressureSaturationTemperature As Decimal
            ' Keeps the temperature as it was before the chart correction, so that ΔTc is rebuilt
            ' only if the chart moved it.
            wHighPressureSaturationTemperature = _resultBase2.HighPressureSaturationTemperature

            'ET科１３０％計算ブロック
            _resultBase2.HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_defaultOutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, _resultBase2.DeltaTc, _resultBase2.DeltaTe, _resultBase2.HighPressureSaturationTemperature, _resultBase2.LowPressureSaturationTemperature, _resultBase2.CompressionRatio)
            '補正前高圧飽和温度と図表の高圧飽和温度を比較、違っていればΔTcを求め直す
            If (_resultBase2.HighPressureSaturationTemperature <> wHighPressureSaturationTemperature) Then
                _resultBase2.DeltaTc = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            End If
        End If
        'ΔTe求め直し
        If (_resultBase2.DeltaTcDivideDeltaTe <> _ZERO) Then
            ' ΔTe is derived from ΔTc again through the fixed ratio.
            _resultBase2.DeltaTe = _resultBase2.DeltaTc / _resultBase2.DeltaTcDivideDeltaTe
        Else
            ' With a zero ratio ΔTe is zero, and each capacity-ratio branch below then yields
            ' zero.
            _resultBase2.DeltaTe = _ZERO
        End If

        ' At most 100% the scaled ratio is used, behind a zero guard. Above 100% the scaling is
        ' applied only when the inlet WB is at or above the default; otherwise the plain ΔTe ratio
        ' is used. Example: ΔTe 10 against 12.5 with a factor of 0.8 gives 0.64.
        If (_forCalcCapacityRatio <= 1D) Then
            If (_resultBase1.DeltaTe * _forCalcCapacityRatio <> _ZERO) Then _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
        ElseIf (_parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB) Then
            _resultBase2.CapacityRatio = (_resultBase2.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
        Else
            _resultBase2.CapacityRatio = _resultBase2.DeltaTe / _resultBase1.DeltaTe
        End If

        ' The ratio before the learned cap and the high-temperature derating. It feeds
        ' wWarikomiSave and the final COP.
        _beforeRevisionCapacityRatio = _resultBase2.CapacityRatio

        '*************************************************************************************************************
        '前PACを参考に　理由・・・TPCの値を擬似的にUDMIで作って見ると値が違っていた、差の結論
        '*************************************************************************************************************
        Dim wWarikomiSave As Decimal
        ' Capacity ratio scaled by the indoor/outdoor capacity ratio in percent: 0.95 × 120 / 100
        ' = 1.14.
        wWarikomiSave = (_beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits) / 100D
        If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D) Then
            If (_parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB) Then
                ' With no learned subtotal ratio (zero or less) the capacity ratio is left as
                ' computed.
                If (calcSubCapaRaito > _ZERO) Then
                    '学習機能で溜められた　室内入口WB20℃の時に溜められた小計能力比
                    If (wWarikomiSave >= calcSubCapaRaito) Then
                        ' The smaller of the two is used. For example, a scaled 1.14 against a
                        ' learned 1.05 gives 1.05, and a learned 1.20 gives 1.14.
                        _resultBase2.CapacityRatio = calcSubCapaRaito
                    Else
                        _resultBase2.CapacityRatio = wWarikomiSave
                    End If

                End If
            End If
        End If

        '高温時(43℃以上時)の補正
        Dim wCapacity As Decimal
        ' Tested against the actual outside dry bulb, not the 35 °C default used elsewhere in this
        ' method.
        If _parent.OutsideTemperature.CoolDB >= 43D Then
            ' Derating factor 1 − 0.006 × (DB − 43)². At 45 °C that is 1 − 0.006 × 4 = 0.976, so a
            ' ratio of 0.9 becomes 0.8784.
            wCapacity = CDec(_resultBase2.CapacityRatio * (1 - 0.006 * Pow(CDbl(_parent.OutsideTemperature.CoolDB - 43D), 2)))
            _resultBase2.CapacityRatio = wCapacity
        End If

        'ΔT(℃) =  高圧飽和温度 - 外気温度
        _resultBase2.DeltaT = _resultBase2.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        '外気質量流量(kg/min)
        Dim wSaveOutsideMassQuantity As Decimal = _resultBase2.OutsideMassQuantity
        '高圧がPHHの時は、後ろのPHH処理につなげる(流量は変えない)
        If (_resultBase2.SaveHighPressure <= _preHighPressure_Ratio2point1) Then
            _resultBase2.OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaTc / _resultBase2.DeltaTc)
        End If
        '外気風量(m3/min)
        _resultBase2.OutsideVolumeWindQuantity = _resultBase2.OutsideMassQuantity * _resultBase2.AirRatioCapacity
        ' Each unit's airflow is scaled by the new mass flow over the saved one, and the fan RPM
        ' is then derived back from that airflow.
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            '風量(m3/min)
            result.WindQuantity = result.VolumeWindQuantity * _resultBase2.OutsideMassQuantity / wSaveOutsideMassQuantity
            'ファン回転数
            result.FanRPM = Formula_FanRPM(result.WindQuantity, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
        Next result
        '圧縮機COP:データシート３０頁
        _resultBase2.CompCOP = Formula_CompCOP(_resultBase2.CompressionRatio, _parent.CalculationMode)
        '圧縮機入力(kW)
        If (_resultBase2.CompCOP <> _ZERO) Then _resultBase2.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * _resultBase2.CapacityRatio / _resultBase2.CompCOP
        'ファン入力(kW)
        _resultBase2.FanInput = _ZERO
        ' Fan input is computed again from the adjusted RPM, and the new total replaces the
        ' earlier one.
        For Each result As PACResultOutdoorUnit In _resultBase2.OutdoorUnitResults
            'ファン入力(kW)
            result.FanInput = Formula_FanInput(result.FanRPM, result.OutdoorUnit.CoolFanCount, result.OutdoorUnit.HorsePower, _parent.CalculationMode)
            _resultBase2.FanInput = _resultBase2.FanInput + result.FanInput
        Next result
        '外気入力(kW)
        _resultBase2.OutsideInput = _resultBase2.CompInput + _resultBase2.FanInput
        '外気入力比 = 外気入力/前回かかれた外気入力 
        If (_resultBase1.OutsideInput <> _ZERO) Then _resultBase2.InputRatio = _resultBase2.OutsideInput / _resultBase1.OutsideInput

        '室内外能力比が100%を超え、室内入口WBが19℃より低い時は入力比を小計入力比で制限する
        If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100D AndAlso _parent.InsideTemperature.CoolWB < 19D) Then


            ' Applies only when the indoor/outdoor ratio is above 100% and the inlet WB is below
            ' 19 °C. The input ratio ends up no larger than the learned subtotal input ratio.
            Dim wInputRatio As Decimal

            wInputRatio = _resultBase2.InputRatio
            '小計能力比以上あればInput比は小計input比とする
            If (wWarikomiSave >= calcSubCapaRaito) Then
                ' When the scaled capacity reached the learned capacity ratio, the learned input
                ' ratio is used outright.
                wInputRatio = calcSubInputRaito
            End If
            ' For example, with a computed ratio of 1.08 and a learned one of 1.02, 1.02 is kept.
            ' With a computed ratio of 0.98, 0.98 stays.
            If (wInputRatio <= calcSubInputRaito) Then
                _resultBase2.InputRatio = wInputRatio
            Else
                _resultBase2.InputRatio = calcSubInputRaito
            End If
        End If

        'COP
        If (_resultBase1.OutsideInput * _resultBase2.InputRatio <> _ZERO) Then
            ' COP uses the uncapped capacity ratio against the limited input. For example, 28 kW ×
            ' 0.9 = 25.2 divided by (8 × 0.95 = 7.6) gives about 3.32.
            _resultBase2.COP = (_parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio) / (_resultBase1.OutsideInput * _resultBase2.InputRatio)
        End If
    End Sub
#End Region

#End Region

End Class
