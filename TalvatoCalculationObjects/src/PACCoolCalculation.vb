' Computes the cooling capacity ratio, input ratio and COP for the parent PACCalculation's outdoor
' units, picking a routine by the parent's calculation mode. For modes with no dedicated routine,
' Calculation_OLD scales the indoor/outdoor capacity ratio and runs CalculationST, which fills
' _resultBase1 at the default temperatures. It stops there when the conditions match the defaults.
' Otherwise CalculationPreparation derives the pre* values from _resultBase1 for the actual indoor
' wet-bulb and capacity ratio, and later stages fill _resultBase2 or _result. The chosen result's
' ratios and COP are then copied into _inputRatio, _capacityRatio and _COP.
Partial Public Class PACCoolCalculation
    Inherits PACCalculationBase

#Region "メンバー - 計算"

    ''' <summary>
    ''' Reset to 0 by Clear together with the base state.
    ''' </summary>
    Private _totalFanInput As Decimal = 0

#End Region

#Region "メンバー - 計算結果 - 通常用"

    ''' <summary>
    ''' Holds the standard-condition result (default outdoor dry-bulb and indoor wet-bulb), filled
    ''' by CalculationST and read both by CalculationPreparation and by the all-default shortcut in
    ''' Calculation_OLD.
    ''' </summary>
    Private _resultBase1 As PACCalculationCoolResultBase1 = Nothing
    ''' <summary>
    ''' Supplies the answer when the capacity ratio is exactly 100% and the outdoor dry-bulb equals
    ''' the default.
    ''' </summary>
    Private _resultBase2 As PACCalculationCoolResultBase2 = Nothing
    ''' <summary>
    ''' Supplies the answer in every other non-default case, after CalculationFinal.
    ''' </summary>
    Private _result As PACCalculationCoolResultBase2 = Nothing

#End Region

#Region "メンバー - 計算結果 - 2口用"

    Private _beforeRevisionCapacityRatio As Decimal = 0

    ''' <summary>
    ''' Indoor wet-bulb factor (WB - 4) / (default WB - 4); for example, WB 22 against a default of
    ''' 19 gives 18 / 15 = 1.2. It stays 0 if the default WB is 4.
    ''' </summary>
    Private _preCapacityRatioQi As Decimal = 0
    Private _preCapacity As Decimal = 0
    Private _preHighPressureSaturationTemperature As Decimal = 0
    Private _preLowPressureSaturationTemperature As Decimal = 0
    Private _preHighPressure As Decimal = 0
    Private _preLowPressure As Decimal = 0
    Private _preOutsideInput As Decimal = 0
    Private _preCompInput As Decimal = 0
    Private _preHighPressure_Ratio2point1 As Decimal = 0

    Private _nowCapacityST_DeltaTe1 As Decimal = 0
    Private _nowCapacityST_DeltaTe5 As Decimal = 0

    Private _inputRaitoForA2W6N3Way As Decimal = 0

#End Region

#Region "メンバー - 計算結果 - 2口 < SPECIAL >"

    ''' <summary>
    ''' Created by the constructor along with the three standard result objects.
    ''' </summary>
    Private _resultBase3 As PACCalculationCoolResultBase2 = Nothing

    Private _nowCapaSTpreCapacityRatioQi As Decimal = 0
    Private _nowCapaSTpreCapacity As Decimal = 0
    Private _nowCapaSTpreHighPressureSaturationTemperature As Decimal = 0
    Private _nowCapaSTpreLowPressureSaturationTemperature As Decimal = 0
    Private _nowCapaSTpreHighPressure As Decimal = 0
    Private _nowCapaSTpreLowPressure As Decimal = 0
    Private _nowCapaSTpreOutsideInput As Decimal = 0
    Private _nowCapaSTpreCompInput As Decimal = 0
    Private _nowCapaSTpreHighPressure_Ratio2point1 As Decimal = 0

#End Region

#Region "メンバー - 計算結果 - 大風量 (一応)"

#Region "通常用"

    ''' <summary>
    ''' The constructor leaves these result objects as Nothing.
    ''' </summary>
    Private _resultST As PACCalculationCoolResultBase2 = Nothing
    Private _resultDB35 As PACCalculationCoolResultBase2 = Nothing
    Private _resultRate100 As PACCalculationCoolResultBase2 = Nothing
    Private _resultTempST As PACCalculationCoolResultBase2 = Nothing
    Private _resultFinal As PACCalculationCoolResultBase2 = Nothing

#End Region

#Region "2口用"


#Region "A2W6N3Way 用"


    Private _wb19CapacityRatio As Decimal = 0
    Private _wb19InputRatio As Decimal = 0
#End Region


#End Region

#End Region

#Region "初期化"

    ''' <summary>
    ''' Creates the result objects so that Calculation_OLD can append per-unit entries to
    ''' _resultBase1, _resultBase2 and _result directly.
    ''' </summary>
    Public Sub New(ByVal parent As PACCalculation)
        MyBase.New(parent)

        _resultBase1 = New PACCalculationCoolResultBase1()
        _resultBase2 = New PACCalculationCoolResultBase2()
        _result = New PACCalculationCoolResultBase2()

        _resultBase3 = New PACCalculationCoolResultBase2()

    End Sub

#End Region

#Region "計算"

    ''' <summary>
    ''' 計算を実行します。
    ''' </summary>
    Public Overrides Function Calculation() As Boolean

        ' Several modes share one routine: Eu7b2way, Eu7b3way and Asia7b2way reuse
        ' Calculation_Oce7b2way, and Eu7capa3way reuses Calculation_Eu7capa2way, differing only in
        ' the DefaultCompression set beforehand.
        Select Case _parent.CalculationMode

            ' マルチOCE
            Case PACCalculation.PACCalculationModeKeys.Oce7b2way
                Return Calculation_Oce7b2way()

                ' COA
            Case PACCalculation.PACCalculationModeKeys.Oce7capa2way
                Return Calculation_Oce7capa2way()

                ' A2W
            Case PACCalculation.PACCalculationModeKeys.A2W6N3Way
                Return Calculation_A2W6N3Way()

                ' MINIマルチ
            Case PACCalculation.PACCalculationModeKeys.Mini2fanb
                Return Calculation_Mini2fanb()

                ' 欧州マルチ
            Case PACCalculation.PACCalculationModeKeys.Eu7b2way
                Return Calculation_Oce7b2way()

                ' 欧州COA
            Case PACCalculation.PACCalculationModeKeys.Eu7capa2way
                Return Calculation_Eu7capa2way()

                ' マルチカナダ
            Case PACCalculation.PACCalculationModeKeys.KanF2way
                Return Calculation_KanF2way()

                ' ウルトラG1
            Case PACCalculation.PACCalculationModeKeys.G1fanb
                ' DefaultCompression is written to the parent before the routine runs. Modes
                ' without such a line keep whatever value the parent already holds.
                _parent.DefaultCompression = 1.6D
                Return Calculation_G1fanb()

                ' 欧州マルチ3Way
            Case PACCalculation.PACCalculationModeKeys.Eu7b3way
                _parent.DefaultCompression = 2.1D
                Return Calculation_Oce7b2way()

                ' 欧州COA3Way
            Case PACCalculation.PACCalculationModeKeys.Eu7capa3way
                _parent.DefaultCompression = 2.1D
                Return Calculation_Eu7capa2way()

                ' R32マルチ
            Case PACCalculation.PACCalculationModeKeys.R32mini
                _parent.DefaultCompression = 1.4D
                Return Calculation_R32mini()

            Case PACCalculation.PACCalculationModeKeys.Ux5vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Ux5vrf()

                ' 高静圧VRF
            Case PACCalculation.PACCalculationModeKeys.Uxpr5vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Uxpr5vrf()

                ' 低・静圧VRF
            Case PACCalculation.PACCalculationModeKeys.Ulr5vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Ulr5vrf()

                ' 高静圧VRF(Y)
            Case PACCalculation.PACCalculationModeKeys.Uxpr5yvrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Uxpr5yvrf()

                ' アジア3Way
            Case PACCalculation.PACCalculationModeKeys.Asia7b2way
                _parent.DefaultCompression = 2.1D
                Return Calculation_Oce7b2way()

                ' アジアCOA 2Way HE/SS
            Case PACCalculation.PACCalculationModeKeys.Asia7c2wayHE,
           PACCalculation.PACCalculationModeKeys.Asia7c2waySS
                _parent.DefaultCompression = 2.1D
                Return Calculation_Asia7c2way()

                ' 超高静圧VRF
            Case PACCalculation.PACCalculationModeKeys.Uxkr5vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Uxkr5vrf()

                ' 高COP VRF
            Case PACCalculation.PACCalculationModeKeys.Ux6vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Ux6vrf()

                ' ULR R32マルチ
            Case PACCalculation.PACCalculationModeKeys.R32UL6mini
                _parent.DefaultCompression = 1.4D
                Return Calculation_R32UL6mini()

                ' 低温対応VRF
            Case PACCalculation.PACCalculationModeKeys.Mz1bvrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Mz1bvrf()

                '高COP VRF2
            Case PACCalculation.PACCalculationModeKeys.Uxp6vrf
                _parent.DefaultCompression = 2.1D
                Return Calculation_Uxp6vrf()

                ' 共通
            Case Else
                ' Every mode not listed above falls through to the generic
                ' standard-plus-correction calculation.
                Return Calculation_OLD()

        End Select


    End Function

    ''' <summary>
    ''' 設定をクリアします。
    ''' </summary>
    Public Overrides Sub Clear()

        ' Besides the base state, only _totalFanInput is reset here; the result objects and the
        ' pre* fields keep their values.
        MyBase.Clear()
        _totalFanInput = 0

    End Sub

#Region "計算 - 旧"
    Private Function Calculation_OLD() As Boolean
        ' 容量比率 (室内ユニットと室外子ユニットの比率) の上限を 130% に修正
        _forCalcCapacityRatio = _parent.CoolCapacityRatioIndoorAndOutdoorUnits
        ' Clamp to 130, then compress values above 100. For example, 120% becomes 0.25*120+75 =
        ' 105, and 130% becomes 107.5. After division by 100 these are 1.05 and 1.075, while 100%
        ' and below simply become a plain ratio.
        If _forCalcCapacityRatio > 130 Then _forCalcCapacityRatio = 130

        ' 100% を超えるなら 0.25 の係数を適用する
        If _forCalcCapacityRatio > 100 Then _forCalcCapacityRatio = CType(0.25 * CType(_forCalcCapacityRatio, Double) + 75.0, Decimal)

        ' 室内子ユニットと室外子ユニットの比率を%から比に計算し直す
        _forCalcCapacityRatio /= 100

        ' 一旦ここで結果クラスに必要な室外ユニットの数だけ挿入
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits

            ' Each outdoor unit gets its own entry in all three result objects, in OutdoorUnits
            ' order. Entries are appended, so the lists grow on each call.
            Dim tmpUnitResultItemResultBase1 As PACResultOutdoorUnit = New PACResultOutdoorUnit()
            tmpUnitResultItemResultBase1.OutdoorUnit = outdoorUnit
            _resultBase1.OutdoorUnitResults.Add(tmpUnitResultItemResultBase1)

            Dim tmpUnitResultItemResultBase2 As PACResultOutdoorUnit = New PACResultOutdoorUnit()
            tmpUnitResultItemResultBase2.OutdoorUnit = outdoorUnit
            _resultBase2.OutdoorUnitResults.Add(tmpUnitResultItemResultBase2)

            Dim tmpUnitResultItemResult As PACResultOutdoorUnit = New PACResultOutdoorUnit()
            tmpUnitResultItemResult.OutdoorUnit = outdoorUnit
            _result.OutdoorUnitResults.Add(tmpUnitResultItemResult)

        Next

        ' Computed before CalculationST; CalculationPreparation recomputes the same value with the
        ' same guard.
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)
        ' Always runs first, because both the shortcut below and every later stage read
        ' _resultBase1.
        CalculationST()

        ' Compares the unscaled percentage and exact temperature equality. When all three match
        ' the defaults, the standard run is already the answer, so both ratios are 1 and the COP
        ' comes from _resultBase1.
        If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB And _parent.InsideTemperature.CoolWB = _defaultInsideTemperature.CoolWB Then

            _inputRatio = 1D
            _capacityRatio = 1D
            _COP = _resultBase1.COP

            Return True

        Else

            ' Must follow CalculationST, since it scales _resultBase1's saturation temperatures
            ' and outside input.
            CalculationPreparation()


            CalculationOutsideTemperature35()

            ' The indoor wet-bulb is not checked here, so a non-default wet-bulb still takes the
            ' outdoor-35 result when ratio and outdoor dry-bulb are default.
            If _parent.CoolCapacityRatioIndoorAndOutdoorUnits = 100 And _parent.OutsideTemperature.CoolDB = _defaultOutsideTemperature.CoolDB Then

                ' 室外35°計算結果を取得する
                _inputRatio = _resultBase2.InputRatio
                _capacityRatio = _resultBase2.CapacityRatio
                _COP = _resultBase2.COP

                Return True

            Else

                ' 最後の計算
                CalculationFinal()

                ' 最終計算結果を取得する
                _inputRatio = _result.InputRatio
                _capacityRatio = _result.CapacityRatio
                _COP = _result.COP

                Return True

            End If

        End If

    End Function
#End Region

#Region "計算 - 準備 - 標準外気温度"

    ''' <summary>
    ''' Builds the standard-condition result from the whole system's cool pressures at the default
    ''' temperatures. It sums airflow and fan input over every outdoor unit, then derives compressor
    ''' COP, compressor input, outside input and overall COP. Each division is skipped when its
    ''' divisor is zero, leaving the target field unchanged.
    ''' </summary>
    Private Sub CalculationST()

        ' 空気比容量
        _resultBase1.AirRatioCapacity = Formula_AirRateCapacity(_defaultOutsideTemperature.CoolDB)

        ' 室外風量
        _resultBase1.OutsideVolumeWindQuantity = 0
        ' Airflow is summed across all units using each unit's cool fan RPM, fan count and
        ' horsepower, and divided by the air specific volume below.
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            ' 室外風量
            _resultBase1.OutsideVolumeWindQuantity += CType(Formula_VolumeWindQuantity(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode), Decimal)
        Next

        ' 0割りが発生しない場合 : 室外風量を空気比容量で割ります
        If _resultBase1.AirRatioCapacity <> 0 Then
            ' 室外風量比容量
            _resultBase1.OutsideMassQuantity = _resultBase1.OutsideVolumeWindQuantity / _resultBase1.AirRatioCapacity
        End If

        ' ΔTc
        Dim wDeltaTc As Decimal = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc

        ' 室内ユニットと室外子ユニットの比率に合わせた高圧飽和温度
        _resultBase1.HighPressureSaturationTemperature = Formula_HighPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolHighPressure)

        ' 室内ユニットと室外子ユニットの比率に合わせた低圧飽和温度
        _resultBase1.LowPressureSaturationTemperature = Formula_LowPressureSaturationTemperature(_parent.WholeOutdoorUnits.CoolLowPressure)

        ' ΔTc is the condensing temperature's rise above the default outdoor dry-bulb, and ΔTe is
        ' the drop from the default indoor wet-bulb to the evaporating temperature. For example,
        ' Tc 45 over DB 35 gives ΔTc 10.
        _resultBase1.DeltaTc = _resultBase1.HighPressureSaturationTemperature - _defaultOutsideTemperature.CoolDB
        _resultBase1.DeltaTe = _defaultInsideTemperature.CoolWB - _resultBase1.LowPressureSaturationTemperature

        ' 0割りが発生しない場合 : ΔTc / ΔTe を求めます
        If _resultBase1.DeltaTe <> 0 Then _resultBase1.DeltaTcDivideDeltaTe = _resultBase1.DeltaTc / _resultBase1.DeltaTe

        ' Adding ΔTc back reproduces the saturation temperature. wDeltaTc is recomputed so that
        ' the high pressure uses the fresh ΔTc, not the value read before it was set. The
        ' compression ratio then adds 0.1 to both pressures, so high 2.9 and low 0.9 give 3.0 /
        ' 1.0 = 3.0.
        _resultBase1.HighPressureSaturationTemperature = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc
        wDeltaTc = _defaultOutsideTemperature.CoolDB + _resultBase1.DeltaTc

        ' 高圧圧力
        _resultBase1.HighPressure = Formula_HighPressure(wDeltaTc)

        ' 圧縮比
        _resultBase1.CompressionRatio = (_resultBase1.HighPressure + 0.1D) / (Formula_LowPressure(_resultBase1.LowPressureSaturationTemperature) + 0.1D)

        ' 圧縮機の理論COP
        _resultBase1.CompCOP = Formula_CompCOP(_resultBase1.CompressionRatio, _parent.CalculationMode)

        ' 圧縮機入力
        If _resultBase1.CompCOP <> 0 Then _resultBase1.CompInput = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.CompCOP

        ' Fan input is a per-unit sum like the airflow. The COP below is rated capacity over
        ' compressor plus fan input.
        _resultBase1.FanInput = 0
        For Each outdoorUnit As PACOutdoorUnit In _parent.OutdoorUnits
            ' 室外ファン入力
            _resultBase1.FanInput += Formula_FanInput(outdoorUnit.CoolFanRPM, outdoorUnit.CoolFanCount, outdoorUnit.HorsePower, _parent.CalculationMode)
        Next

        ' 室外機入力   ：圧縮部入力＋ファン入力
        _resultBase1.OutsideInput = _resultBase1.CompInput + _resultBase1.FanInput

        ' 成績係数   :定格容量[kW]/室外機入力[kW]
        If _resultBase1.OutsideInput <> 0 Then _resultBase1.COP = _parent.WholeOutdoorUnits.CoolRatedCapacity / _resultBase1.OutsideInput

    End Sub

#End Region

#Region "計算 - 準備 - 標準以外の気温"

    ''' <summary>
    ''' Scales the standard-condition results to the actual indoor wet-bulb and the compressed
    ''' capacity ratio. It uses the fixed reference values 35 and 19 rather than the default
    ''' temperatures.
    ''' </summary>
    Private Sub CalculationPreparation()

        '現在の能力（容量比と能力比を掛けているらしい。=> _forCalcCapacityRatio）
        If _defaultInsideTemperature.CoolWB - 4 <> 0 Then _preCapacityRatioQi = (_parent.InsideTemperature.CoolWB - 4) / (_defaultInsideTemperature.CoolWB - 4)

        ' For example, rated 28 kW with Qi 1.2 and ratio 1.05 gives 28 * 1.26 = 35.28.
        _preCapacity = _parent.WholeOutdoorUnits.CoolRatedCapacity * _preCapacityRatioQi * _forCalcCapacityRatio


        ' Only the rise above 35 is scaled. For example, Tc 45 with Qi 1.2 and ratio 1.05 gives 10
        ' * 1.26 + 35 = 47.6.
        _preHighPressureSaturationTemperature = (_resultBase1.HighPressureSaturationTemperature - 35) * _preCapacityRatioQi * _forCalcCapacityRatio + 35
        _preHighPressure = Formula_HighPressure(_preHighPressureSaturationTemperature)

        ' The evaporating margin below 19 is scaled by Qi alone and taken from the actual
        ' wet-bulb. For example, WB 22, Te 9 and Qi 1.2 give 22 - 12 = 10.
        _preLowPressureSaturationTemperature = _parent.InsideTemperature.CoolWB - (19 - _resultBase1.LowPressureSaturationTemperature) * _preCapacityRatioQi
        _preLowPressure = Formula_LowPressure(_preLowPressureSaturationTemperature)

        ' PiRatio scales the standard outside input. The standard fan input is then subtracted
        ' unchanged, so only the compressor share follows the ratio.
        _preOutsideInput = _resultBase1.OutsideInput * _parent.PiRatio
        _preCompInput = _preOutsideInput - _resultBase1.FanInput

        ' The high pressure at which (Ph + 0.1) / (Pl + 0.1) equals 2.1, solved for Ph. For
        ' example, a low pressure of 0.9 gives 2.1 * 1.0 - 0.1 = 2.0.
        _preHighPressure_Ratio2point1 = 2.1D * (_preLowPressure + 0.1D) - 0.1D

    End Sub

#End Region


#End Region

End Class
