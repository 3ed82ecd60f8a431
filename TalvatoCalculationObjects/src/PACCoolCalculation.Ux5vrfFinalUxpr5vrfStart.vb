' Computes the cooling capacity ratio, input ratio and COP for the Uxpr5vrf mode in stages that
' share class fields. Calculation_Uxpr5vrf sets the capped capacity-ratio factor, gives
' _resultBase1, _resultBase2 and _result one result entry per outdoor unit, and fills _resultBase1
' with rated values at the default temperatures. If every condition equals the defaults it returns
' those values at once. Otherwise it may run a nested calculation at 19 °C WB to get limiting
' ratios, derives the representative _pre* values from _resultBase1, runs the 35 °C outdoor step,
' and returns either _resultBase2 or the final step's _result. CalculationFinal_Ux5vrf reads the
' _pre* fields and both base results, so they must be filled before it runs.
Imports Talvato.CalculationObjects.PACCalculation
Imports Talvato.CalculationObjects.PACCalculation.PACCalculationModeKeys
Imports System.Math
Imports Talvato.CalculationObjects.PACCalculationResult


Partial Public Class PACCoolCalculation
    Inherits Talvato.CalculationObjects.PACCalculationBase

#Region " フィールド定義 "

    '計算結果に対するフィールド
    '冷房　基本（運転台数によらず１台時点）
    '冷房　基本２（指定台数・容量合算時点）
    '冷房　最終（外気温度合わせ後）

    'フローチャートにて中間で求める値フィールド定義

    'フローチャートで算出 能力比補正前能力比

    'フローチャートで算出 能力比Qi （内気温度補正後）
    'フローチャートで算出 代表能力   equation05.13
    '代表高圧飽和温度 equation05.14
    '代表低圧飽和温度  equation05.15
    '代表高圧 equation05.16
    '代表低圧 equation05.17
    '代表外部入力 equation05.18
    '代表圧縮機入力 equation05.19
    '代表高圧 Ratio2point1 外気温度35度の代表高圧 equation05.20
#End Region

#Region " Fiveを除く新計算式 "
#Region " Flowchart "
#End Region

#Region " 結果出力 "

#Region " 結果反映式 "

    'UX5+t5vrf-1304-v02.xlsm	計算書(5馬力)	計算書 M482

    '冷房用固有定数 モデルごとに異なる
    '比較可能 2017年4月17日
    Private Sub CalculationFinal_Ux5vrf(ByVal calcSubCapaRaito As Decimal, ByVal calcSubInputRaito As Decimal)

        ' Works on _result from the representative _pre* fields and from
        ' _resultBase1/_resultBase2, so it depends on CalculationPreparation_Uxpr5vrf and the base
        ' runs having filled them. It builds a first flowchart state, clamps high pressure,
        ' refines temperatures and pressures in several passes, then derives the capacity ratio,
        ' fan speeds, inputs and COP.
        With _result

            '空気比容積 空気の密度と比容積表を踏まえた空気比容積 
            .AirRatioCapacity = Me.Formula_AirRateCapacity(_parent.OutsideTemperature.CoolDB)
            ' The total is reset before the loop adds each unit's volume to it; otherwise a value
            ' left on _result would be summed into the new total.
            .OutsideVolumeWindQuantity = 0
            ' OutdoorUnitResults holds one entry per outdoor unit, added in Calculation_Uxpr5vrf,
            ' each tied to its PACOutdoorUnit.
            For Each oudResult As PACResultOutdoorUnit In .OutdoorUnitResults
                '室外機個別ごとの風圧比容積 
                oudResult.VolumeWindQuantity = _
                    Formula_VolumeWindQuantity(oudResult.OutdoorUnit.CoolFanRPM, oudResult.OutdoorUnit.CoolFanCount, _
                                               oudResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                '室外機個別ごとの風圧比容積をトータルの外気風圧容積に加算
                .OutsideVolumeWindQuantity += oudResult.VolumeWindQuantity
            Next

            '外気質量流量 
            If .AirRatioCapacity <> 0 Then
                ' Mass flow is volume flow divided by specific volume. When AirRatioCapacity is
                ' zero, OutsideMassQuantity keeps whatever value it already had.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            '代表能力時の高圧温度と 外気温度の差（℃）
            If .OutsideMassQuantity <> 0 And _resultBase1.OutsideMassQuantity <> 0 Then
                '外気質量流量をもとにΔTcを補正
                .DeltaTc = (_preHighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB) / (.OutsideMassQuantity / _resultBase1.OutsideMassQuantity)
            End If
            '低圧飽和温度と 内気温度の差 （℃）
            .DeltaTe = _parent.InsideTemperature.CoolWB - _preLowPressureSaturationTemperature
            ' If ΔTe is zero the ratio is left unchanged, which avoids a division by zero.
            If .DeltaTe <> 0 Then
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            '高圧（飽和温度） 外気温度+冷媒凝縮温度差
            .HighPressureSaturationTemperature = _parent.OutsideTemperature.CoolDB + .DeltaTc
            ' Keeps this first flowchart high-pressure saturation temperature before later steps
            ' overwrite it, because Flowchart_LowPressureSaturationTemperature_F2WAY needs it
            ' further down.
            Dim pressureSaturationTemperatureOfFlowChart As Decimal = .HighPressureSaturationTemperature
            '高圧
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            '圧縮機圧力比 絶対圧力ベースの圧縮機圧力比。
            If _preLowPressure + 0.1D <> 0 Then
                ' Adding 0.1D to both pressures gives the absolute-pressure basis named in the
                ' comment, e.g. high 2.0 and low 0.7 give 2.1 / 0.8 = 2.625. The guard skips the
                ' division when the low side would be zero.
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If
            'SCOP 現在の圧縮機圧力比から圧縮機COP（3次式）
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力 インバータの個数とプランジャーの個数に応じた容量から決めた条件から求めた圧縮機入力
            '能力比Qi*代表定格能力
            If .CompCOP <> 0 Then
                ' Compressor input is the representative capacity from
                ' CalculationPreparation_Uxpr5vrf divided by the compressor COP. When COP is zero
                ' the earlier value is kept.
                .CompInput = _preCapacity / .CompCOP
            End If
            '外気ファンシャフト駆動動力 外気ファンシャフト駆動動力
            .FanInput = 0
            ' At this stage fan input uses each unit's rated CoolFanRPM. It is computed again
            ' further down from the adjusted FanRPM.
            For Each oudResult As PACResultOutdoorUnit In .OutdoorUnitResults
                '外気ファンシャフト駆動動力
                oudResult.FanInput = _
                    Formula_FanInput(oudResult.OutdoorUnit.CoolFanRPM, oudResult.OutdoorUnit.CoolFanCount, _
                                     oudResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                '外気ファンシャフト駆動動力算出
                .FanInput += oudResult.FanInput
            Next

            '外部入力　equation06.11 圧縮機入力＋外気ファンシャフト駆動動力
            .OutsideInput = .CompInput + .FanInput
            '入力比
            If _resultBase1.OutsideInput <> 0 Then
                ' Input ratio is measured against the rated total input of _resultBase1.
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            '高圧　FiveとBigUの唯一の設計の違い注意（←？）
            If .HighPressure < _preHighPressure_Ratio2point1 Then
                ' High pressure is never allowed below the pressure that gives an absolute
                ' compression ratio of 2.1 at the representative low pressure. With
                ' _preLowPressure 0.7 the floor is 2.1 × 0.8 − 0.1 = 1.58.
                .HighPressure = _preHighPressure_Ratio2point1
            End If
            ' Stores the clamped value. It is compared with the same floor again later to decide
            ' whether the outdoor mass flow is rescaled.
            .SaveHighPressure = .HighPressure
            '圧縮機圧力比 絶対圧力ベースの圧縮機圧力比。
            If _preLowPressure + 0.1D <> 0 Then
                ' Recomputed with the clamped pressure, so when the floor applied this comes out
                ' as exactly 2.1.
                .CompressionRatio = (.HighPressure + 0.1D) / (_preLowPressure + 0.1D)
            End If
            '高圧（飽和温度）
            .HighPressureSaturationTemperature = Me.Formula_HighPressureSaturationTemperature(.HighPressure)
            '比較用
            Dim dt1 As Decimal
            ' dt1 is the unclamped condensing temperature (outdoor DB + ΔTc). dt2 is the
            ' temperature converted back from the possibly clamped pressure, and later steps
            ' compare against it to see whether the temperature moved.
            Dim dt2 As Decimal
            dt1 = _parent.OutsideTemperature.CoolDB + .DeltaTc
            dt2 = .HighPressureSaturationTemperature
            '代表能力において ΔTcごとComp入力が上底になる場合（データでは130%以上。条件は除外。）
            If .DeltaTc <> 0 And .DeltaTe <> 0 Then
                ' Remembers the ratio so the code can tell whether the capping call below changed
                ' it.
                Dim PreCompressionRatio As Decimal
                PreCompressionRatio = .CompressionRatio
                '圧縮機の平均入力が上限値になり130%を超える時 圧縮機圧力比が必要以上に大きくなっている可能性がある
                If .CompInput > _preCompInput Then
                    ' When compressor input exceeds the representative compressor input, the ratio
                    ' is recalculated with the capacity limited to rated capacity ×
                    ' _forCalcCapacityRatio.
                    .CompressionRatio = CDec(Me.Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe, dt1, _preLowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
                End If
                'もし、calcSubCompressionRatio が 入力された .CompressionRatio　が同じで無ければ
                If .CompressionRatio <> PreCompressionRatio Then

                    ' The saturation temperature is recalculated from the flowchart only when the
                    ' compression ratio actually changed.
                    .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, _preLowPressureSaturationTemperature, .CompressionRatio)

                End If
            End If

            '高圧（飽和温度）
            If .HighPressureSaturationTemperature <> dt2 Then
                ' ΔTc follows the saturation temperature only if it differs from dt2, so an
                ' unclamped, unchanged state keeps its first ΔTc.
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If

            '能力比を計算
            If .DeltaTcDivideDeltaTe <> 0 Then
                ' ΔTe is rescaled so the ΔTc/ΔTe ratio from the first pass stays fixed, e.g. ratio
                ' 2 and ΔTc 12 give ΔTe 6.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            '低圧（飽和温度）
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe

            '高圧 equation05.22
            Dim PreHigh As Decimal
            ' Holds the saturation temperature before the max-pressure flowchart call, so the code
            ' can detect whether that call changed it.
            Dim PreHighPressureSaturationTemperature As Decimal
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            ' PreHigh is the high pressure before the two F2WAY adjustments. Both F2WAY calls and
            ' the max-pressure checks use it.
            PreHigh = .HighPressure
            '低圧 equation05.23
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮機圧力比 equation05.27 | 絶対圧力ベースの圧縮機圧力比。
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            'calculationSheet[1].cells[HC].addressA1を追加
            .HighPressureSaturationTemperature = Me.Flowchart_HighPressureSaturationTemperature_F2WAY(PreHigh, .HighPressureSaturationTemperature)
            ' Second pass: the same ΔTc, ΔTe and pressure update is repeated on the F2WAY
            ' high-side result.
            If .HighPressureSaturationTemperature <> dt2 Then
                .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            End If
            '能力比を計算
            If .DeltaTcDivideDeltaTe <> 0 Then
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            End If
            '低圧（飽和温度）
            .LowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - .DeltaTe

            '高圧 equation05.22
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)
            '低圧 equation05.23
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)
            '圧縮機圧力比 equation05.27
            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)
            'calculationSheet[1].cells[HC].addressA1を追加
            .LowPressureSaturationTemperature = Me.Flowchart_LowPressureSaturationTemperature_F2WAY(PreHigh, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, pressureSaturationTemperatureOfFlowChart)
            ' The F2WAY step can change the low saturation temperature, so low pressure and then
            ' the compression ratio are taken from it again.
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            .CompressionRatio = (.HighPressure + 0.1D) / (.LowPressure + 0.1D)

            '低圧（飽和温度） equation05.22
            '内部温度（WB）-蒸発温度差（ΔTe）
            .DeltaTe = _parent.InsideTemperature.CoolWB - .LowPressureSaturationTemperature
            ' The ratio is now rebuilt from the final ΔTc and ΔTe and set to 0 when ΔTe is 0. The
            ' earlier guard instead left the previous value in place.
            .DeltaTcDivideDeltaTe = If(.DeltaTe = 0, 0, .DeltaTc / .DeltaTe)

            '代表能力において ΔTcごとComp入力が上底になる場合（データでは130%以上。条件は除外。）
            If PreHigh >= _parent.MaxPressure Then
                ' When the unadjusted high pressure reached the parent's MaxPressure, the
                ' compression ratio is capped again using the current saturation temperatures.
                .CompressionRatio = CDec(Me.Calculation_CompressionRatioUnder130Percent(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, _resultBase1.DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, _preCompInput, _parent.WholeOutdoorUnits.CoolRatedCapacity * _forCalcCapacityRatio))
            End If
            'フラグをかます
            If PreHigh >= _parent.MaxPressure Then
                ' Under the same condition, the saturation temperature is recomputed from the
                ' capped ratio, and ΔTc is updated only if it changed.
                PreHighPressureSaturationTemperature = .HighPressureSaturationTemperature
                .HighPressureSaturationTemperature = Flowchart_HighPressureSaturationTemperature(_parent.OutsideTemperature.CoolDB, _parent.InsideTemperature.CoolWB, .DeltaTc, .DeltaTe, .HighPressureSaturationTemperature, .LowPressureSaturationTemperature, .CompressionRatio)
                If .HighPressureSaturationTemperature <> PreHighPressureSaturationTemperature Then
                    .DeltaTc = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
                End If
            End If
            'UX推奨運転
            If .DeltaTcDivideDeltaTe <> 0 Then
                ' ΔTe again follows ΔTc through the stored ratio. A zero ratio forces ΔTe to 0,
                ' which makes the capacity ratio 0 below.
                .DeltaTe = .DeltaTc / .DeltaTcDivideDeltaTe
            Else
                .DeltaTe = 0
            End If

            '能力比 能力比　（室内機側能力が室外機の定格能力の130%を超える・以下を超える関係なく）
            '代表室内機運転台数100%以下が前を超える関係なく //必要か疑問？
            If _forCalcCapacityRatio <= 1 Then
                ' Up to 100 %, capacity ratio is ΔTe over the rated ΔTe, scaled by the factor,
                ' e.g. 9 / 10 × 0.8 = 0.72. The product guard skips the division when the rated
                ' ΔTe is zero.
                If _resultBase1.DeltaTe * _forCalcCapacityRatio <> 0 Then
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                End If
            Else
                ' Above 100 %, the factor is applied only when indoor WB is at or above the
                ' default. Colder indoor air uses the plain ΔTe ratio.
                If _parent.InsideTemperature.CoolWB >= _defaultInsideTemperature.CoolWB Then
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe) * _forCalcCapacityRatio
                Else
                    .CapacityRatio = (.DeltaTe / _resultBase1.DeltaTe)
                End If
            End If
            ' The unrevised ratio is kept for the COP at the end, which uses this value rather
            ' than the capped CapacityRatio.
            _beforeRevisionCapacityRatio = .CapacityRatio
            'UxPR変更
            Dim w_maxPreCapaRaitoQi As Decimal = _beforeRevisionCapacityRatio * _parent.CoolCapacityRatioIndoorAndOutdoorUnits / 100
            '比較合わせ込み
            If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _
                _parent.InsideTemperature.CoolWB < 19 AndAlso calcSubCapaRaito > 0) Then

                ' With indoor/outdoor ratio over 100 %, WB under 19 and a nested result present,
                ' the smaller of the two limits wins. For example, 0.9 × 120 / 100 = 1.08 against
                ' a nested 1.0 gives 1.0.
                If (w_maxPreCapaRaitoQi >= calcSubCapaRaito) Then
                    .CapacityRatio = calcSubCapaRaito
                Else
                    .CapacityRatio = w_maxPreCapaRaitoQi
                End If
            End If

            '能力比のみ得られたのち　ΔT 代表高圧飽和温度
            .DeltaT = .HighPressureSaturationTemperature - _parent.OutsideTemperature.CoolDB
            ' Mass flow before rescaling is kept so that each unit's wind quantity can be scaled
            ' by the same proportion.
            Dim preOutsideMassQuantity As Decimal
            preOutsideMassQuantity = .OutsideMassQuantity
            '高圧圧力か圧縮機入口圧力力比たり得ない時 冷媒凝縮器の外気質量流量 ΔTcによる室外周風量算出のための補正 
            If .SaveHighPressure <= _preHighPressure_Ratio2point1 Then
                ' When high pressure sat at the 2.1-ratio floor, mass flow is scaled inversely
                ' with ΔT from _resultBase2, e.g. 10 × 15 / 12 = 12.5.
                .OutsideMassQuantity = _resultBase2.OutsideMassQuantity * (_resultBase2.DeltaT / .DeltaT)
            End If
            '外気容積風量
            .OutsideVolumeWindQuantity = .OutsideMassQuantity * .AirRatioCapacity

            Dim i As Integer = 1
            '室内機と対応しない冷媒配管関連部品の運転状況に応じて変動するエリアで求める
            For Each oudResult As PACResultOutdoorUnit In .OutdoorUnitResults
                '室外機周波数で比例配分
                oudResult.WindQuantity = oudResult.VolumeWindQuantity * .OutsideMassQuantity / preOutsideMassQuantity

                'ファン回転数
                oudResult.FanRPM = Formula_FanRPM(oudResult.WindQuantity, _
                                                  oudResult.OutdoorUnit.CoolFanCount, _
                                                  oudResult.OutdoorUnit.HorsePower, _
                                                  _parent.CalculationMode)

                i += 1
            Next

            '室外機ごとの結果を反映させる 上位の機能を信用する
            '圧縮機入力 代表入力算出
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)
            '能力比　（室内機側能力はフローチャートどおり）
            If .CompCOP <> 0 Then
                ' Compressor input is recomputed from rated capacity × the possibly capped
                ' capacity ratio, using the COP of the final compression ratio.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity * .CapacityRatio / .CompCOP
            End If

            '外気ファンシャフト駆動動力
            .FanInput = 0
            For Each oudResult As PACResultOutdoorUnit In .OutdoorUnitResults
                ' Fan input now uses the FanRPM derived from the rescaled wind quantity instead of
                ' the rated RPM.
                oudResult.FanInput = Formula_FanInput(oudResult.FanRPM, oudResult.OutdoorUnit.CoolFanCount, oudResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += oudResult.FanInput
            Next

            ' Total input and input ratio are rebuilt from the new compressor and fan inputs,
            ' measured against the rated input of _resultBase1.
            .OutsideInput = .CompInput + .FanInput
            If _resultBase1.OutsideInput <> 0 Then
                .InputRatio = .OutsideInput / _resultBase1.OutsideInput
            End If
            '前補正
            'UX5vrf冷房(UX10vrfとは別)変更
            If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso _
                _parent.InsideTemperature.CoolWB < 19) Then
                ' The result is calcSubInputRaito whenever w_maxPreCapaRaitoQi ≥ calcSubCapaRaito,
                ' otherwise the smaller of InputRatio and calcSubInputRaito. Unlike the capacity
                ' cap, this branch does not test calcSubCapaRaito > 0.
                Dim WCurrCapaRaito As Decimal = .InputRatio
                If (w_maxPreCapaRaitoQi >= calcSubCapaRaito) Then
                    WCurrCapaRaito = calcSubInputRaito
                End If

                If WCurrCapaRaito <= calcSubInputRaito Then
                    .InputRatio = WCurrCapaRaito
                Else
                    .InputRatio = calcSubInputRaito
                End If
            End If

            'エネルギー消費効率指数
            If _resultBase1.OutsideInput * .InputRatio <> 0 Then
                ' COP = rated capacity × unrevised capacity ratio ÷ (rated input × input ratio),
                ' e.g. 14 × 0.9 / (4 × 0.8) = 3.9375. It is skipped when the denominator is zero.
                .COP = _parent.WholeOutdoorUnits.CoolRatedCapacity * _beforeRevisionCapacityRatio / (_resultBase1.OutsideInput * .InputRatio)
            End If

        End With

    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Returns True on every path except when the nested pre-calculation throws, and leaves its
    ''' outputs in _inputRatio, _capacityRatio and _COP.
    ''' </summary>
    Private Function Calculation_Uxpr5vrf() As Boolean
        '各台数分の仮結果格納場所をインスタンス　
        '優先台数機種設定
        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits
        ' The indoor/outdoor capacity percentage is capped at 130.
        If _forCalcCapacityRatio > 130 Then
            _forCalcCapacityRatio = 130
        End If
        'UxPR変更
        If _forCalcCapacityRatio > 100 Then
            ' Above 100 %, only a quarter of the excess counts: 100 stays 100 and 130 becomes
            ' 107.5.
            _forCalcCapacityRatio = 0.25 * _forCalcCapacityRatio + 75
        End If
        ' The value becomes a fraction here, e.g. 107.5 → 1.075, and every later formula
        ' multiplies by it in that form.
        _forCalcCapacityRatio /= 100
        ' Each outdoor unit gets a separate result object in each of the three result sets, in the
        ' order of _parent.OutdoorUnits.
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim resultInstanceBase1_1 As New PACResultOutdoorUnit
            With resultInstanceBase1_1
                .OutdoorUnit = outdoorUnit
            End With
            _resultBase1.OutdoorUnitResults.Add(resultInstanceBase1_1)
            Dim resultInstanceBase1_2 As New PACResultOutdoorUnit
            With resultInstanceBase1_2
                .OutdoorUnit = outdoorUnit
            End With
            _resultBase2.OutdoorUnitResults.Add(resultInstanceBase1_2)
            Dim resultInstance As New PACResultOutdoorUnit
            With resultInstance
                .OutdoorUnit = outdoorUnit
            End With
            _result.OutdoorUnitResults.Add(resultInstance)
        Next
        'ΔTcJの計算係数 
        If (_defaultInsideTemperature.CoolWB - 4) <> 0 Then
            ' Indoor correction factor measured from a 4 °C baseline, e.g. WB 16 with default 19
            ' gives 12 / 15 = 0.8.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If
        ' The rated baseline must exist first, because both the default-conditions shortcut and
        ' every later step read _resultBase1.
        CalculationST_Uxpr5vrf()
        'ΔTcJはフローチャートで求める
        'ここからフローチャート計算
        If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 AndAlso
            _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB AndAlso
            _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB) Then

            '室内機側条件がデフォルト値同一の場合はBase1の値を返す
            Me._inputRatio = 1
            ' At default capacity ratio and temperatures both ratios are exactly 1, and the COP is
            ' the rated one.
            Me._capacityRatio = 1
            Me._COP = _resultBase1.COP
            Return True
        Else
            '事前補正
            Dim preCalcCapaRaito As Decimal = 0
            ' Zero means no nested result. CalculationFinal_Ux5vrf applies its capacity cap only
            ' when this value is above 0.
            Dim preCalcInputRaito As Decimal = 0
            'UxPR変更
            If (_parent.CoolCapacityRatioIndoorAndOutdoorUnits > 100 AndAlso
                _parent.InsideTemperature.CoolWB < _defaultInsideTemperature.CoolWB) Then
                ' A nested calculation for the same parent at 19 °C WB, in this mode and with zero
                ' heating ratio, supplies the limiting capacity and input ratios. An exception
                ' aborts with False, and a False result leaves both values at 0.
                Dim precalc As New Talvato.CalculationObjects.PACCalculation(_parent)
                precalc.InsideTemperature.CoolWB = 19
                precalc.CalculationMode = PACCalculationModeKeys.Uxpr5vrf
                precalc.HeatCapacityRatioIndoorAndOutdoorUnits = 0
                Try
                    If (precalc.StartCalculation() = True) Then
                        preCalcCapaRaito = precalc.Cool.BeforeRevisionCapacityRatio
                        preCalcInputRaito = precalc.Cool._inputRatio
                    End If
                Catch ex As Exception
                    Return False
                End Try

            End If

            ' Preparation must come first, because it sets the _pre* fields the 35 °C step and the
            ' final step read.
            CalculationPreparation_Uxpr5vrf()
            CalculationOutsideTemperature35_Uxpr5vrf(preCalcCapaRaito, preCalcInputRaito)
            '最終　外気温度合わせ

            '外気温度条件=定格合わせ
            If (_parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB) Then
                'UxPR変更
                Me._inputRatio = _resultBase2.InputRatio
                ' When the outdoor temperature equals the default, the 35 °C step's _resultBase2
                ' already is the answer.
                Me._capacityRatio = _resultBase2.CapacityRatio
                Me._COP = _resultBase2.COP
                Return True
            Else
                ' Otherwise the final outdoor-temperature step runs with the nested ratios, and
                ' its _result gives the outputs.
                CalculationFinal_Uxpr5vrf(preCalcCapaRaito, preCalcInputRaito)
                Me._inputRatio = _result.InputRatio
                Me._capacityRatio = _result.CapacityRatio
                Me._COP = _result.COP
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Fills _resultBase1 at the default outdoor DB and indoor WB from the units' rated high and
    ''' low pressures. It derives rated ΔTc, ΔTe, compression ratio, compressor and fan input, and
    ''' COP, which later steps use as their reference.
    ''' </summary>
    Private Sub CalculationST_Uxpr5vrf()

        ''室外機は運転周波数に比例する
        With _resultBase1

            '空気比容積 空気の密度と比容積表を踏まえた空気比容積 
            .AirRatioCapacity = Me.Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)
            ' Reset so that the loop's sum covers only the current outdoor units.
            .OutsideVolumeWindQuantity = 0
            '室内機での運転台数はSTでは同一である為１を基点としてカウントする
            Dim atCountOfOutdoorUnit As New Dictionary(Of Integer, Decimal)
            Dim atCount As Integer = 1
            For Each oudResult As PACOutdoorUnit In _parent.OutdoorUnits
                '室外機個別ごとの風圧比容積 
                Dim volumeWindQuantity As Decimal = _
                    Formula_VolumeWindQuantity(oudResult.CoolFanRPM, oudResult.CoolFanCount, oudResult.HorsePower, _parent.CalculationMode)
                '室外機個別ごとの風圧比容積をトータルの外気風圧容積に加算
                atCountOfOutdoorUnit.Add(atCount, volumeWindQuantity)
                .OutsideVolumeWindQuantity += volumeWindQuantity
                atCount += 1
            Next

            '外気質量流量 
            If .AirRatioCapacity <> 0 Then
                ' Rated outdoor mass flow, later used as the reference for the ΔTc correction in
                ' the final step.
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity
            End If
            '冷媒凝縮温度差
            Dim dt1 As Decimal
            dt1 = _defaultOutsideTemperature.CoolDB + .DeltaTc
            '高圧 equation05.07
            .HighPressureSaturationTemperature = Me.Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)
            '高圧（飽和温度） equation05.05
            .DeltaTc = .HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
            '低圧（飽和温度） equation05.06
            .LowPressureSaturationTemperature = Me.Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)
            '低圧（低圧（飽和温度）） equation05.06
            .DeltaTe = _defaultInsideTemperature.CoolWB - .LowPressureSaturationTemperature

            If .DeltaTe <> 0 Then
                ' This rated ΔTc/ΔTe ratio is only stored on _resultBase1. The final step computes
                ' its own ratio.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If
            '内気温度（CoolWB）→外気温度（ °C ）に換算した圧縮機入口蒸発温度 
            '内気温度（CoolWB）-蒸発温度差（ΔTe）
            .HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + .DeltaTc
            '凝縮温度に基づいて定められる高圧換算温度（Ｔｃ'） 外気温度により一般式から求めたForm
            dt1 = _defaultOutsideTemperature.CoolDB + .DeltaTc
            '高圧
            .HighPressure = Me.Formula_HighPressure(dt1)

            '圧縮機圧力比 equation05.09　室内外機とも絶対圧力ベースの圧縮機圧力比
            .CompressionRatio = (.HighPressure + 0.1D) / (Me.Formula_LowPressure(.LowPressureSaturationTemperature) + 0.1D)
            '実行時  equation05.1
            .CompCOP = Me.Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '機種ごとの定格能力
            If .CompCOP <> 0 Then
                ' Compressor input is the whole rated capacity divided by the compressor COP at
                ' the rated compression ratio.
                .CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / .CompCOP
            End If

            '外気ファンシャフト駆動動力
            .FanInput = 0
            Dim atCountOfFanInput As New Dictionary(Of Integer, Decimal)
            atCount = 1
            For Each oudResult As PACOutdoorUnit In _parent.OutdoorUnits
                '外気ファンシャフト駆動動力
                Dim fanInput As Decimal = _
                Formula_FanInput(oudResult.CoolFanRPM, oudResult.CoolFanCount, _
                                 oudResult.HorsePower, _parent.CalculationMode)
                atCountOfFanInput.Add(atCount, fanInput)
                ' Fan input is summed at each unit's rated CoolFanRPM.
                .FanInput += fanInput
                atCount += 1
            Next

            '外部入力　equation05.12

            .OutsideInput = .CompInput + .FanInput
            'エネルギー消費効率指数
            If .OutsideInput <> 0 Then
                ' Rated COP, e.g. capacity 14 and input 4 give 3.5. This is the value returned
                ' directly under default conditions.
                .COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / .OutsideInput
            End If

        End With


    End Sub

    '======================================================================================
    ' Formula　をまとめて、計算の順序や手顺を表すロジック部分に注力する
    '======================================================================================

    ''' <summary>代表能力での計算を行います</summary>
    Private Sub CalculationPreparation_Uxpr5vrf()

        If (_defaultInsideTemperature.CoolWB - 4) <> 0 Then
            ' Recomputed with the same formula used in Calculation_Uxpr5vrf.
            _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        End If

        ' Representative values scaled by Qi and the capacity factor: capacity = rated × Qi ×
        ' factor. High saturation temperature scales its offset from 35, e.g. base 45, Qi 0.8,
        ' factor 1 → 43. Low saturation temperature is indoor WB minus (19 − rated low) × Qi.
        ' Compressor input is rated input × PiRatio minus rated fan input. The floor pressure
        ' gives an absolute compression ratio of 2.1.
        With _resultBase1
            '代表能力　蒸発器側となる　equation05.13
            _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio
            '代表高圧飽和温度（代表能力時）equation05.14
            _preHighPressureSaturationTemperature = (.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _forCalcCapacityRatio + 35
            '代表高圧（代表能力時）equation05.16
            _preHighPressure = Me.Formula_HighPressure(_preHighPressureSaturationTemperature)
            '代表低圧飽和温度（代表能力時）equation05.15
            _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - (19 - .LowPressureSaturationTemperature) * _preCapacityRatioQi
            '代表低圧（代表能力時）equation05.17
            _preLowPressure = Me.Formula_LowPressure(_preLowPressureSaturationTemperature)
            '代表外気入力 equation05.18
            _preOutsideInput = (.OutsideInput * _parent.PiRatio)
            '代表圧縮機入力 equation05.19
            _preCompInput = _preOutsideInput - .FanInput
            '代表高圧 Ratio2point1 外気温度35度の代表高圧（←「蒸発温度１９°ＣＷＢ」ポイント）
            _preHighPressure_Ratio2point1 = 2.1D * (_preLowPressure + 0.1D) - 0.1D

        End With

    End Sub

#End Region

End Class
