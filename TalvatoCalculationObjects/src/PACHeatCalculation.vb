''' <summary>暖房計算クラス</summary>
Partial Public Class PACHeatCalculation
    Inherits PACCalculationBase

#Region " Private 変数 "

    Private _totalFanInput As Decimal = 0
    ''' <summary>
    ''' Holds the rated-condition cycle. CalculationST or CalculationST_byExcel fills it,
    ''' Calculation_OLD returns its COP on the fully rated early exit, and CalculationPreparation
    ''' reads its enthalpy, high-pressure saturation temperature, OutsideInput and FanInput.
    ''' </summary>
    Private _resultBase1 As PACCalculationHeatResultBase1 = Nothing
    ''' <summary>
    ''' Calculation_OLD takes InputRatio, CapacityRatio and COP from this container when capacity is
    ''' 100 and the outside wet bulb is at its rated value but the inside dry bulb is not.
    ''' </summary>
    Private _resultBase2 As PACCalculationHeatResultBase2 = Nothing
    ''' <summary>
    ''' Holds the final figures that Calculation_OLD returns on its last path, after
    ''' CalculationFinal has run.
    ''' </summary>
    Private _result As PACCalculationHeatResultBase2 = Nothing

    Private _beforeRevisionCapacityRatio As Decimal = Decimal.Zero

    ''' <summary>
    ''' These pre-values are set by CalculationPreparation from the rated cycle in _resultBase1.
    ''' They keep the last call's values between calculations, because nothing in this class resets
    ''' them.
    ''' </summary>
    Private _preCapacityRatioQi As Decimal = Decimal.Zero
    Private _preCapacity As Decimal = Decimal.Zero
    Private _preHighPressureSaturationTemperature As Decimal = Decimal.Zero
    Private _preLowPressureSaturationTemperature As Decimal = Decimal.Zero
    Private _preLowPressureSaturationEnthalpy As Decimal = Decimal.Zero
    Private _preDeltaE As Decimal = Decimal.Zero
    Private _preHighPressure As Decimal = Decimal.Zero
    Private _preLowPressure As Decimal = Decimal.Zero
    Private _preOutsideInput As Decimal = Decimal.Zero
    Private _preCompInput As Decimal = Decimal.Zero
    Private _toRatedCapacitySurplusEnergy As Decimal = Decimal.Zero

    Private _resultBase3 As PACCalculationHeatResultBase2 = Nothing
    Private _nowCapaSTpreCapacityRatioQi As Decimal = Decimal.Zero
    Private _nowCapaSTpreCapacity As Decimal = Decimal.Zero
    Private _nowCapaSTpreHighPressureSaturationTemperature As Decimal = Decimal.Zero
    Private _nowCapaSTpreLowPressureSaturationTemperature As Decimal = Decimal.Zero
    Private _nowCapaSTpreLowPressureSaturationEnthalpy As Decimal = Decimal.Zero
    Private _nowCapaSTpreDeltaE As Decimal = Decimal.Zero
    Private _nowCapaSTpreHighPressure As Decimal = Decimal.Zero
    Private _nowCapaSTpreLowPressure As Decimal = Decimal.Zero
    Private _nowCapaSTpreOutsideInput As Decimal = Decimal.Zero
    Private _nowCapaSTpreCompInput As Decimal = Decimal.Zero

    Private _ratedCalcInput As Decimal = Decimal.Zero
    Private _saveResult2DeltaTc As Decimal = Decimal.Zero

#End Region

#Region " コンストラクタ "

    ''' <summary>コンストラクタ</summary>
    ''' <param name="parent">親オブジェクト</param>
    Public Sub New(ByVal parent As PACCalculation)
        ' The base constructor runs first, so _parent is set before any calculation is dispatched.
        MyBase.New(parent)

        ' The result containers are created once per instance. Calculation_OLD later appends one
        ' row per outdoor unit to them without any null check.
        Me._resultBase1 = New PACCalculationHeatResultBase1
        Me._resultBase2 = New PACCalculationHeatResultBase2
        Me._result = New PACCalculationHeatResultBase2
        Me._resultBase3 = New PACCalculationHeatResultBase2
    End Sub

#End Region

#Region " Calculation "

    ''' <summary>
    ''' Chooses the routine for _parent.CalculationMode. Several modes share a routine: Eu7b2way and
    ''' Eu7b3way both use Calculation_Oce7b2way, and Eu7capa3way uses Calculation_Eu7capa2way. Where
    ''' a branch differs, the difference is the DefaultCompression value it writes first. Modes that
    ''' write nothing, such as Eu7b2way, keep whatever DefaultCompression the parent already holds.
    ''' Any mode not listed, NorF2way included, falls to Calculation_OLD.
    ''' </summary>
    Public Overrides Function Calculation() As Boolean
        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.Oce7capa2way : Return Calculation_Oce7capa2way()
            Case PACCalculation.PACCalculationModeKeys.Oce7b2way : Return Calculation_Oce7b2way()
            Case PACCalculation.PACCalculationModeKeys.A2W6N3Way : Return Calculation_A2W6N3Way()
            Case PACCalculation.PACCalculationModeKeys.Mini2fanb : Return Calculation_Mini2fanb()
            Case PACCalculation.PACCalculationModeKeys.Eu7b2way : Return Calculation_Oce7b2way()
            Case PACCalculation.PACCalculationModeKeys.Eu7capa2way : Return Calculation_Eu7capa2way()
            Case PACCalculation.PACCalculationModeKeys.KanF2way : Return Calculation_KanF2way()
            Case PACCalculation.PACCalculationModeKeys.G1fanb
                ' DefaultCompression is written on the parent before the routine runs, so it is
                ' already in place during that call. It stays on _parent after the call returns.
                _parent.DefaultCompression = 1.6D
                Return Calculation_G1fanb()
            Case PACCalculation.PACCalculationModeKeys.Eu7b3way
                _parent.DefaultCompression = 2.1D
                Return Calculation_Oce7b2way()
            Case PACCalculation.PACCalculationModeKeys.Eu7capa3way
                _parent.DefaultCompression = 2.1D
                Return Calculation_Eu7capa2way()
            Case PACCalculation.PACCalculationModeKeys.R32mini
                _parent.DefaultCompression = 1.4D
                Return Calculation_R32mini()
            Case PACCalculation.PACCalculationModeKeys.Ux5vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Ux5vrf()
            Case PACCalculation.PACCalculationModeKeys.Uxpr5vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Uxpr5vrf()
            Case PACCalculation.PACCalculationModeKeys.Ulr5vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Ulr5vrf()
            Case PACCalculation.PACCalculationModeKeys.Uxpr5yvrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Uxpr5yvrf()
            Case PACCalculation.PACCalculationModeKeys.Uxkr5vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Uxkr5vrf()
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Ux6vrf()
            Case PACCalculation.PACCalculationModeKeys.R32UL6mini
                _parent.DefaultCompression = 1.4D
                Return Calculation_R32UL6mini()
            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Mz1bvrf()
            Case PACCalculation.PACCalculationModeKeys.Uxp6vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Uxp6vrf()
            Case Else : Return Calculation_OLD()
        End Select
    End Function

    ''' <summary>
    ''' Only the base state is cleared here. The OutdoorUnitResults lists that Calculation_OLD
    ''' appends to, and the pre-value fields, are not touched by this override.
    ''' </summary>
    Public Overrides Sub Clear()
        MyBase.Clear()
    End Sub

#End Region

#Region " Calculation_OLD(旧計算)"

    ''' <summary>
    ''' Every path through this function returns True. For NorF2way the outside wet bulb on the
    ''' parent is first converted in place, so all later comparisons against the rated wet bulb use
    ''' the converted value. The function then limits the capacity ratio, builds the result rows and
    ''' computes the rated cycle. It finishes through one of three exits, taking its figures from
    ''' _resultBase1, _resultBase2 or _result.
    ''' </summary>
    Private Function Calculation_OLD() As Boolean

        ' "一般在外"ならば
        If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
            ' 暖房在外換算 
            _parent.OutsideTemperature.HeatWB = Flowchart_HeatWB(_parent.OutsideTemperature.HeatWB)
        End If

        ' 対象能力比取得
        _forCalcCapacityRatio = _parent.HeatCapacityRatioIndoorAndOutdoorUnits

        ' 対象能力比が130%を超える場合は強制的に130％に置き換える
        If _forCalcCapacityRatio > 130 Then _forCalcCapacityRatio = 130

        ' Above 100 the ratio only rises a quarter as fast, and it meets the plain value at 100.
        ' For example, 120 becomes 0.25*120+75 = 105, and the 130 cap becomes 107.5.
        If _forCalcCapacityRatio > 100 Then
            _forCalcCapacityRatio = 0.25 * _forCalcCapacityRatio + 75
        End If

        ' The percentage becomes a fraction, so 107.5 becomes 1.075 and 80 becomes 0.8.
        ' CalculationPreparation multiplies by this fraction.
        _forCalcCapacityRatio /= 100

        ' Each container gets its own result row per outdoor unit, in the order of
        ' _parent.OutdoorUnits. The rated-cycle routines then loop over _resultBase1's rows to set
        ' each unit's air volume and fan input.
        For Each OutdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            Dim R1 As New PACResultOutdoorUnit : R1.OutdoorUnit = OutdoorUnit : _resultBase1.OutdoorUnitResults.Add(R1)
            Dim R2 As New PACResultOutdoorUnit : R2.OutdoorUnit = OutdoorUnit : _resultBase2.OutdoorUnitResults.Add(R2)
            Dim R3 As New PACResultOutdoorUnit : R3.OutdoorUnit = OutdoorUnit : _result.OutdoorUnitResults.Add(R3)
        Next

        ' NorF2way uses the routine that follows the spreadsheet chain. Every other mode that
        ' reaches this point uses CalculationST.
        Select Case _parent.CalculationMode
            Case PACCalculation.PACCalculationModeKeys.NorF2way : CalculationST_byExcel()
            Case Else : CalculationST()
        End Select

        ' 100%ならば
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB And _parent.InsideTemperature.HeatDB = _defaultInsideTemperature.HeatDB Then
            ' This exit checks the raw ratio from the parent, not the capped value. At rated
            ' capacity, rated outside wet bulb and rated inside dry bulb, both ratios are 1 and
            ' the COP is the rated one.
            _inputRatio = 1
            _capacityRatio = 1
            _COP = _resultBase1.COP
            Calculation_OLD = True
            Exit Function
        End If

        ' 負荷補正時の計算に使う係数計算
        CalculationPreparation()
        ' 各補正後の基本サイクル計算
        CalculationOutsideTemperature6()

        ' 能力100%且つ屋外設計条件ならば
        If _parent.HeatCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.HeatWB = _defaultOutsideTemperature.HeatWB Then
            ' The inside dry bulb is not checked here, so this exit also covers a non-rated room
            ' temperature at rated capacity and rated outside wet bulb.
            _inputRatio = _resultBase2.InputRatio
            _capacityRatio = _resultBase2.CapacityRatio
            _COP = _resultBase2.COP
            Calculation_OLD = True
            Exit Function
        End If

        ' 屋外設計以外の条件ならば
        CalculationFinal()

        ' This is reached when the capacity ratio is not 100 or the outside wet bulb differs from
        ' its rated value.
        _inputRatio = _result.InputRatio
        _capacityRatio = _result.CapacityRatio
        _COP = _result.COP
        Calculation_OLD = True
    End Function

#Region " CalculationST_byExcel "

    ''' <summary>
    ''' Builds the rated cycle in _resultBase1 by going back and forth between pressure, saturation
    ''' temperature and enthalpy. It then derives compressor and fan input and the rated COP. The
    ''' steps depend on each other in order: each saturation value is overwritten by the next
    ''' conversion.
    ''' </summary>
    Private Sub CalculationST_byExcel()

        ' 計算に使用するアクティブのベースを定義
        With _resultBase1

            ' 定格条件、外気乾湿球温度、かつ定格暖房能力を使用して空気密度を取得し、定格空気質量流量を求める
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            ' 定格条件、外気乾湿球温度、かつ定格暖房能力を使用してエンタルピーを取得
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

            ' 熱交風量を初期化
            .OutsideVolumeWindQuantity = 0

            ' Each unit's air volume comes from its heating fan speed, fan count and horsepower.
            ' It is stored on the unit's row and also added to the total.
            For Each oResult As PACResultOutdoorUnit In .OutdoorUnitResults

                ' 能力変更全て反映された、熱交換器温度により能力が変わる流量を取得
                oResult.VolumeWindQuantity = Formula_CapacityWindQuantity(oResult.OutdoorUnit.HeatFanRPM, oResult.OutdoorUnit.HeatFanCount, oResult.OutdoorUnit.HorsePower, _parent.CalculationMode)

                ' 室外機風量
                .OutsideVolumeWindQuantity += oResult.VolumeWindQuantity

            Next

            ' With a zero air ratio capacity the mass flow is not assigned, so OutsideMassQuantity
            ' keeps whatever value it already held.
            If .AirRatioCapacity <> 0 Then

                ' 熱交換器質量流量
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity

            End If

            ' 低圧飽和エンタルピーを取得
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure))

            ' （外気温度）-（低圧飽和エンタルピー）
            Dim S_cap As Decimal = ((.OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy) * 100) / 100

            ' 低圧飽和エンタルピーx-S_deltaE
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - S_cap

            ' 低圧飽和温度x
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' 低圧飽和エンタルピー(x'Y') = x
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' 熱交差温度（暖房）_交換熱量 = (外気温度エンタルピー-x)*1
            Dim WCapa_ As Decimal = (.OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy) * 1

            ' デルタE(補正後）
            Dim SDeltaE_Rev_ As Decimal = WCapa_ * .OutsideMassQuantity / .OutsideMassQuantity

            ' 低圧飽和エンタルピーx
            .LowPressureSaturationEnthalpy = .OutsideTemperatureEnthalpy - SDeltaE_Rev_

            ' 低圧飽和温度x 
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' 高圧飽和温度高圧飽和温度上昇値(△Tc) = 高圧飽和温度-室内側温度
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)
            ' The high-pressure saturation temperature is rebuilt further down as DeltaTc*1.0 plus
            ' the rated dry bulb. DeltaTc is then recomputed from that, so it comes out at this
            ' same value.
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            ' (定格条件）-(低圧飽和温度)
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' (凝縮温度上昇値(△Tc)/蒸発温度上昇値(△Te)
            .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe

            ' 定格での高圧飽和温度において低圧を求める
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 圧縮比を求める
            .CompressionRatio = (_parent.WholeOutdoorUnits.HeatHighPressure + 0.1) / (.LowPressure + 0.1)

            ' 蒸発器能力比及び熱量(r)を求める
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(.LowPressure)

            ' 低圧飽和温度をper要項より算出した低圧から求める
            ' （必須かどうかは不明だが、改造kW計算にて必要なため残している）
            .LowPressure = .LowPressure
            ' This overwrites the saturation temperature found from enthalpy with the one found
            ' from the low pressure. The DeltaE step below then sets DeltaE_Revision to DeltaTe
            ' and subtracts it from the rated wet bulb, which returns the same temperature. For
            ' example, a wet bulb of 6 and a saturation temperature of -2 give a DeltaTe of 8, and
            ' 6-8 is -2 again.
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)

            ' 低圧飽和エンタルピーを求める
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' 高圧飽和温度(奇数）
            .HighPressureSaturationTemperature = (.DeltaTc * 1.0) + _defaultInsideTemperature.HeatDB

            ' 高圧圧力を求める（飽和温度から計算で算出）
            .HighPressure = Formula_HighPressure(.HighPressureSaturationTemperature)

            ' 凝縮温度上昇値(△Tc)を求める
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            ' 蒸発温度上昇値(△Te)を求める
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' デルタEの補正
            ' 極力「デルタTe」が「負の数出」にならないための調整
            ' デルタTeをデルタEに使用するように変更
            .DeltaE_Revision = .DeltaTe

            ' 低圧飽和温度を補正
            .LowPressureSaturationTemperature = _defaultOutsideTemperature.HeatWB - .DeltaE_Revision

            ' 低圧飽和エンタルピーを求める
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' 低圧圧力を求める(補正後）
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 圧縮比を求める
            .CompressionRatio = (.HighPressure + 0.1) / (.LowPressure + 0.1)

            ' 圧縮機COPを求める
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力
            .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * 1) / (.CompCOP + 1)

            ' ファン入力
            .FanInput = 0
            ' CompInput, just above, is the rated capacity over CompCOP+1, so 28 with a CompCOP of
            ' 3 gives 7. Each unit's fan input is stored on its row and added to the total.
            ' OutsideInput is then the compressor input plus that total, and COP is the rated
            ' capacity over OutsideInput.
            For Each oResult As PACResultOutdoorUnit In .OutdoorUnitResults
                oResult.FanInput = Formula_FanInput(oResult.OutdoorUnit.HeatFanRPM, oResult.OutdoorUnit.HeatFanCount, oResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += oResult.FanInput
            Next

            '  在外入力=　コンプ入力_在外+ファン入力
            .OutsideInput = .CompInput + .FanInput

            ' COP=定格AC/室外入力　（定格COP算出）
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput

        End With

    End Sub

#End Region


#Region " CalculationST "

    ''' <summary>
    ''' Builds the rated cycle in _resultBase1 from the parent's rated high and low pressures. It
    ''' then derives DeltaTc, DeltaTe, compression ratio, compressor and fan input, and the rated
    ''' COP. Later values depend on the order of the conversions.
    ''' </summary>
    Private Sub CalculationST()

        ' 計算に使用するアクティブのベースを定義
        With _resultBase1

            ' 定格条件、外気乾湿球温度、かつ定格暖房能力を使用して空気密度を取得し、定格空気質量流量を求める
            .AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.HeatWB)

            ' 定格条件、外気乾湿球温度、かつ定格暖房能力を使用してエンタルピーを取得
            .OutsideTemperatureEnthalpy = Formula_OutsideTemperatureEnthalpy(_defaultOutsideTemperature.HeatWB)

            ' 熱交風量を初期化
            .OutsideVolumeWindQuantity = 0

            ' Each unit's air volume comes from its heating fan speed, fan count and horsepower,
            ' is kept on its row and is added to the total.
            For Each oResult As PACResultOutdoorUnit In .OutdoorUnitResults

                ' 能力変更全て反映された、熱交換器温度により能力が変わる流量を取得
                oResult.VolumeWindQuantity = Formula_CapacityWindQuantity(oResult.OutdoorUnit.HeatFanRPM, oResult.OutdoorUnit.HeatFanCount, oResult.OutdoorUnit.HorsePower, _parent.CalculationMode)

                ' 室外機風量
                .OutsideVolumeWindQuantity += oResult.VolumeWindQuantity

            Next

            ' With a zero air ratio capacity, OutsideMassQuantity keeps its prior value instead of
            ' dividing by zero.
            If .AirRatioCapacity <> 0 Then

                ' 熱交換器質量流量
                .OutsideMassQuantity = .OutsideVolumeWindQuantity / .AirRatioCapacity

            End If

            ' 高圧飽和温度
            .HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatHighPressure)

            ' 低圧飽和温度
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.HeatLowPressure)

            ' 低圧飽和エンタルピーを求める
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' デルタEを求める 'W(1,2-1)
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy)

            ' 低圧飽和温度を取得
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' 飽和エンタルピーを'(2,2)
            .LowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(.LowPressureSaturationTemperature)

            ' '飽和エンタルピーから飽和温度を'(2,2)
            .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(.LowPressureSaturationEnthalpy)

            ' '実デルタE(1,2-2,2)
            .DeltaE_Revision = (.OutsideTemperatureEnthalpy - .LowPressureSaturationEnthalpy)

            ' 定格での高圧飽和温度において低圧を求める
            .LowPressure = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 低圧飽和温度をper要項より算出した低圧から求める
            ' （必須かどうかは不明だが、改造kW計算にて必要なため残している）
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
                ' Only NorF2way re-derives the saturation temperature from the computed low
                ' pressure. Other modes keep the temperature from the enthalpy round trip.
                .LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(.LowPressure)
            End If

            ' デルタTc(1,2-1)
            .DeltaTc = .HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB

            ' デルタTe(1,2-1)
            .DeltaTe = _defaultOutsideTemperature.HeatWB - .LowPressureSaturationTemperature

            ' Te/Tc
            If .DeltaTe <> 0 Then
                ' If DeltaTe is zero, the ratio is not assigned and keeps its earlier value.
                .DeltaTcDivideDeltaTe = .DeltaTc / .DeltaTe
            End If

            ' 低圧力を求める
            Dim LowPressure_1 As Decimal = Formula_LowPressure(.LowPressureSaturationTemperature)

            ' 高圧力を求める
            Dim HighPressure_1 As Decimal = _parent.WholeOutdoorUnits.HeatHighPressure
            ' In other modes the parent's rated high pressure is used as it is. NorF2way rebuilds
            ' the pressure from the saturation temperature instead.
            If _parent.CalculationMode = PACCalculation.PACCalculationModeKeys.NorF2way Then
                ' Both pressures get 0.1 added before the compression ratio is taken. For example,
                ' 2.5 and 0.7 give 2.6/0.8 = 3.25.
                HighPressure_1 = Formula_HighPressure(.HighPressureSaturationTemperature)
            End If

            ' 圧縮比
            .CompressionRatio = (HighPressure_1 + 0.1D) / (LowPressure_1 + 0.1D)

            ' 能力比と熱量（R)を求める 
            .RefrigerantRatioCapacity = Formula_RefrigerantRatioCapacity(LowPressure_1)

            ' 圧縮機COPを求める
            .CompCOP = Formula_CompCOP(.CompressionRatio, _parent.CalculationMode)

            '圧縮機入力
            .CompInput = (_parent.WholeOutdoorUnits.HeatRatedCapacity * 1) / (.CompCOP + 1)

            ' ファン入力
            .FanInput = 0
            ' Fan input is recomputed per unit and stored on each row. The total feeds
            ' OutsideInput, and through it the rated COP.
            For Each oResult As PACResultOutdoorUnit In .OutdoorUnitResults
                oResult.FanInput = Formula_FanInput(oResult.OutdoorUnit.HeatFanRPM, oResult.OutdoorUnit.HeatFanCount, oResult.OutdoorUnit.HorsePower, _parent.CalculationMode)
                .FanInput += oResult.FanInput
            Next

            '  在外入力 = コンプ入力_在外 + ファン入力   '(3,6)
            .OutsideInput = .CompInput + .FanInput

            ' COP=定格AC/室外入力　（定格COP算出）
            .COP = _parent.WholeOutdoorUnits.HeatRatedCapacity / .OutsideInput

        End With

    End Sub

#End Region

#Region " CalculationPreparation "

    ' 各補正後の計算に必用なパラメータ計算
    Private Sub CalculationPreparation()
        ' 能力比Qi計算
        If _defaultInsideTemperature.HeatDB - 47 <> 0 Then
            ' Qi scales the room temperature against 47. For example, a rated dry bulb of 20 and
            ' an inside dry bulb of 22 give (22-47)/(20-47) ≈ 0.926, so a warmer room gives a
            ' lower ratio. If the rated dry bulb is 47, Qi is not assigned and keeps its previous
            ' value, which is zero on a fresh instance, and that makes _preCapacity zero. Qi also
            ' scales the rated condensing lift: a rated saturation temperature of 45 gives a lift
            ' of 25, which becomes 23.15 and then 45.15 once 22 is added back.
            _preCapacityRatioQi = (_parent.InsideTemperature.HeatDB - 47) / (_defaultInsideTemperature.HeatDB - 47)
        End If

        ' 能力補正計算
        _preCapacity = _parent.WholeOutdoorUnits.HeatRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio

        ' 高圧飽和温度補正
        _preHighPressureSaturationTemperature = ((_resultBase1.HighPressureSaturationTemperature - _defaultInsideTemperature.HeatDB) * _preCapacityRatioQi) + _parent.InsideTemperature.HeatDB

        ' 高圧計算
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        ' 低圧保存(定格より保存）
        _preLowPressure = _parent.WholeOutdoorUnits.HeatLowPressure

        ' 低圧飽和温度計算
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_preLowPressure)

        ' 低圧飽和エンタルピー計算
        _preLowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(_preLowPressureSaturationTemperature)

        ' デルタ計算（熱量異常防止処理含む）
        _preDeltaE = (_resultBase1.OutsideTemperatureEnthalpy - _preLowPressureSaturationEnthalpy) * _forCalcCapacityRatio

        '無条件に処理
        _preLowPressureSaturationEnthalpy = _resultBase1.OutsideTemperatureEnthalpy - _preDeltaE
        ' DeltaE is the rated gap between the outside-air enthalpy and the low-pressure saturation
        ' enthalpy, scaled by the capacity fraction. A gap of 10 at 1.075 becomes 10.75, which
        ' moves the low-side enthalpy further below the outside enthalpy.
        _preLowPressureSaturationTemperature = Formula_LowPressureSaturationTemperatureFromEnthalpy(_preLowPressureSaturationEnthalpy)
        ' The enthalpy is converted to a temperature and back, so it matches the saturation value
        ' for that temperature. Outside input then scales the rated OutsideInput by PiRatio, and
        ' compressor input is that figure minus the rated FanInput, so fan power stays at its
        ' rated value.
        _preLowPressureSaturationEnthalpy = Formula_LowPressureSaturationEnthalpy(_preLowPressureSaturationTemperature)


        ' 在外入力
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio


        ' 圧縮機入力
        _preCompInput = (_preOutsideInput - _resultBase1.FanInput)

    End Sub

#End Region

#End Region

End Class
