''' <summary>
''' 計算結果（冷房）用の基底クラス
''' </summary>
''' <remarks></remarks>
Public Class PACCalculationCoolResultBase2
    Inherits PACCalculationCoolResultBase1

    ''' <summary>入力比</summary>
    ''' <remarks></remarks>
    Protected _inputRatio As Decimal = 0

    ''' <summary>低圧圧力</summary>
    ''' <remarks></remarks>
    Protected _lowPressure As Decimal = 0

    ''' <summary>能力比</summary>
    ''' <remarks></remarks>
    Protected _capacityRatio As Decimal = 0

    ''' <summary>
    ''' Separate from the inherited _deltaTc, _deltaTe and _deltaT_ST; only the DeltaT property
    ''' reads or writes it.
    ''' </summary>
    Protected _deltaT As Decimal = 0

    ''' <summary>入力比(修正後)</summary>
    ''' <remarks></remarks>
    Protected _reviceInputRatio As Decimal = 0

    ''' <summary>
    ''' These five are Private, unlike the Protected fields above, so subclasses can reach them only
    ''' through their public properties. Like everything here they start at zero.
    ''' </summary>
    Private _InputRatio_Correct1 As Decimal = Decimal.Zero
    Private _InputRatio_Correct2 As Decimal = Decimal.Zero
    Private _InputRatio_Correct3 As Decimal = Decimal.Zero
    Private _CapacityRatio_HiTemp As Decimal = Decimal.Zero
    Private _CapacityRatio_Flow18 As Decimal = Decimal.Zero

    ''' <summary>入力比</summary>
    ''' <remarks></remarks>
    Public Property InputRatio() As Decimal
        Get
            Return _inputRatio
        End Get
        Set(ByVal value As Decimal)
            ' No range check: any Decimal, including zero or a negative value, is stored as given.
            _inputRatio = value
        End Set
    End Property

    ''' <summary>入力比(修正後)</summary>
    ''' <remarks></remarks>
    Public Property ReviceInputRatio() As Decimal
        Get
            Return _reviceInputRatio
        End Get
        Set(ByVal value As Decimal)
            _reviceInputRatio = value
        End Set
    End Property

    ''' <summary>
    ''' The three InputRatio_Correct values are independent stores. None is derived from InputRatio
    ''' or ReviceInputRatio, so setting one leaves the others and both ratios unchanged.
    ''' </summary>
    Public Property InputRatio_Correct1() As Decimal
        Get
            Return _InputRatio_Correct1
        End Get
        Set(ByVal value As Decimal)
            _InputRatio_Correct1 = value
        End Set
    End Property

    Public Property InputRatio_Correct2() As Decimal
        Get
            Return _InputRatio_Correct2
        End Get
        Set(ByVal value As Decimal)
            _InputRatio_Correct2 = value
        End Set
    End Property

    Public Property InputRatio_Correct3() As Decimal
        Get
            Return _InputRatio_Correct3
        End Get
        Set(ByVal value As Decimal)
            _InputRatio_Correct3 = value
        End Set
    End Property

    ''' <summary>低圧圧力</summary>
    ''' <remarks></remarks>
    Public Property LowPressure() As Decimal
        Get
            Return _lowPressure
        End Get
        Set(ByVal value As Decimal)
            _lowPressure = value
        End Set
    End Property

    ''' <summary>能力比</summary>
    ''' <remarks></remarks>
    Public Property CapacityRatio() As Decimal
        Get
            Return _capacityRatio
        End Get
        Set(ByVal value As Decimal)
            _capacityRatio = value
        End Set
    End Property

    ''' <summary>
    ''' CapacityRatio_HiTemp and CapacityRatio_Flow18 sit beside CapacityRatio but are not combined
    ''' with it. Reading CapacityRatio never reflects them, and an unset one reads 0 rather than the
    ''' base ratio.
    ''' </summary>
    Public Property CapacityRatio_HiTemp() As Decimal
        Get
            Return _CapacityRatio_HiTemp
        End Get
        Set(ByVal value As Decimal)
            _CapacityRatio_HiTemp = value
        End Set
    End Property

    Public Property CapacityRatio_Flow18() As Decimal
        Get
            Return _CapacityRatio_Flow18
        End Get
        Set(ByVal value As Decimal)
            _CapacityRatio_Flow18 = value
        End Set
    End Property

    Public Property DeltaT() As Decimal
        Get
            Return _deltaT
        End Get
        Set(ByVal value As Decimal)
            _deltaT = value
        End Set
    End Property

End Class
