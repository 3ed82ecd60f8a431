''' <summary>
''' PACの計算を実施する基礎クラス
''' </summary>
''' <remarks></remarks>
Public MustInherit Class PACCalculationBase

    ''' <summary>
    ''' Set only by the constructor, with no check for Nothing, so a null parent is stored as is and
    ''' any failure appears only where it is dereferenced.
    ''' </summary>
    Protected _parent As PACCalculation = Nothing

    '計算後の値は、ローカル変数を介さず、直接外側の変数にセットする。

    '計算途中で必要な変数定義

    ''' <summary>能力定格</summary>
    ''' <remarks></remarks>
    Protected _forCalcCapacityRatio As Decimal = 0
    ''' <summary>電流値再計算時の空気比容積</summary>
    ''' <remarks></remarks>
    Protected _airRatioCapacity As Decimal = 0

    ''' <summary>入力比</summary>
    ''' <remarks></remarks>
    Protected _inputRatio As Decimal = 0

    ''' <summary>能力比</summary>
    ''' <remarks></remarks>
    Protected _capacityRatio As Decimal = 0

    ''' <summary>
    ''' Like the other result fields it starts at zero. Nothing in this class computes it, so it
    ''' stays zero until a derived calculation or a caller of Result_COP assigns it.
    ''' </summary>
    Protected _COP As Decimal = 0

    ''' <summary>入力比(修正後)</summary>
    ''' <remarks></remarks>
    Protected _reviceInputRatio As Decimal = 0

    ''' <summary>デフォルト外気条件</summary>
    ''' <remarks></remarks>
    Protected _defaultOutsideTemperature As Temperature = Nothing

    ''' <summary>デフォルト内気条件</summary>
    ''' <remarks></remarks>
    Protected _defaultInsideTemperature As Temperature = Nothing

    ''' <summary>
    ''' These numbered capacity, input and outside-input values have no summary. Each has exactly
    ''' one matching Result_ property with the same suffix, and all start at zero, so a value that a
    ''' calculation never reaches reads back as 0.
    ''' </summary>
    Protected _capacityRatio_Revice1 As Decimal = 0
    Protected _capacityRatio_Revice2 As Decimal = 0
    Protected _inputRatio_Revice1 As Decimal = 0
    Protected _inputRatio_Revice2 As Decimal = 0
    Protected _inputRatio_Revice3 As Decimal = 0
    Protected _outsideInput As Decimal = 0
    Protected _outsideInput_Revice1 As Decimal = 0
    Protected _outsideInput_Revice2 As Decimal = 0

    ''' <summary>デフォルト外気条件</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property DefaultOutsideTemperature() As Temperature
        Get
            ' Never Nothing after construction, because the constructor always assigns it and this
            ' class has no setter; a derived class can still replace the Protected field.
            Return _defaultOutsideTemperature
        End Get
    End Property
    ''' <summary>デフォルト内機条件</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property DefaultInsideTemperature() As Temperature
        Get
            ' Same guarantee as the outdoor default; the empty Overridable Clear does not rebuild
            ' either default.
            Return _defaultInsideTemperature
        End Get
    End Property

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal parent As PACCalculation)
        _parent = parent
        ' The four arguments are fixed constants. Each new instance builds its own defaults, so a
        ' change made to one calculation's default conditions does not carry over to another
        ' instance.
        _defaultOutsideTemperature = New Temperature(35D, 24D, 7D, 6D)
        ' Indoor default built the same way, from its own four constants.
        _defaultInsideTemperature = New Temperature(27D, 19D, 20D, 14.5D)
    End Sub

    ''' <summary>
    ''' クリア
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Clear()
    End Sub

    ''' <summary>
    ''' 計算実行
    ''' </summary>
    ''' <returns>異常があれば、Falseを返す</returns>
    ''' <remarks></remarks>
    Public MustOverride Function Calculation() As Boolean
    ''' <summary>
    ''' 計算実行（入力比のみ再実施）
    ''' </summary>
    ''' <returns>異常があれば、Falseを返す</returns>
    ''' <remarks></remarks>
    Public MustOverride Function RecalcInputAndCop() As Boolean

    ''' <summary>入力比</summary>
    ''' <remarks></remarks>
    Public Property Result_InputRatio() As Decimal
        Get
            ' The Result_ properties are plain pass-throughs with no range check, so a caller can
            ' overwrite a calculated value. For example, setting Result_InputRatio to 0 makes
            ' every later read return 0.
            Return _inputRatio
        End Get
        Set(ByVal value As Decimal)
            _inputRatio = value
        End Set
    End Property

    ''' <summary>能力比</summary>
    ''' <remarks></remarks>
    Public Property Result_CapacityRatio() As Decimal
        Get
            Return _capacityRatio
        End Get

        Set(ByVal value As Decimal)
            _capacityRatio = value
        End Set
    End Property

    ''' <summary>COP</summary>
    ''' <remarks></remarks>
    Public Property Result_COP() As Decimal
        Get
            Return _COP
        End Get

        Set(ByVal value As Decimal)
            _COP = value
        End Set
    End Property

    ''' <summary>入力比(修正後)</summary>
    ''' <remarks></remarks>
    Public Property Result_ReviceInputRatio() As Decimal
        Get
            ' Kept apart from _inputRatio; setting either one leaves the other unchanged.
            Return _reviceInputRatio
        End Get
        Set(ByVal value As Decimal)
            _reviceInputRatio = value
        End Set
    End Property

    ''' <summary>
    ''' Mapping is one to one by suffix. For example, Result_CapacityRatio_Revice2 reads and writes
    ''' only _capacityRatio_Revice2 and never touches _capacityRatio or the Revice1 field.
    ''' </summary>
    Public Property Result_CapacityRatio_Revice1() As Decimal
        Get
            Return _capacityRatio_Revice1
        End Get
        Set(ByVal value As Decimal)
            _capacityRatio_Revice1 = value
        End Set
    End Property

    Public Property Result_CapacityRatio_Revice2() As Decimal
        Get
            Return _capacityRatio_Revice2
        End Get
        Set(ByVal value As Decimal)
            _capacityRatio_Revice2 = value
        End Set
    End Property

    Public Property Result_OutsideInput() As Decimal
        Get
            Return _outsideInput
        End Get
        Set(ByVal value As Decimal)
            _outsideInput = value
        End Set
    End Property

    Public Property Result_OutsideInput_Revice1() As Decimal
        Get
            Return _outsideInput_Revice1
        End Get
        Set(ByVal value As Decimal)
            _outsideInput_Revice1 = value
        End Set
    End Property

    Public Property Result_OutsideInput_Revice2() As Decimal
        Get
            Return _outsideInput_Revice2
        End Get
        Set(ByVal value As Decimal)
            _outsideInput_Revice2 = value
        End Set
    End Property

    Public Property Result_InputRatio_Revice1() As Decimal
        Get
            Return _inputRatio_Revice1
        End Get
        Set(ByVal value As Decimal)
            _inputRatio_Revice1 = value
        End Set
    End Property

    Public Property Result_InputRatio_Revice2() As Decimal
        Get
            Return _inputRatio_Revice2
        End Get
        Set(ByVal value As Decimal)
            _inputRatio_Revice2 = value
        End Set
    End Property

    Public Property Result_InputRatio_Revice3() As Decimal
        Get
            Return _inputRatio_Revice3
        End Get
        Set(ByVal value As Decimal)
            _inputRatio_Revice3 = value
        End Set
    End Property

End Class
