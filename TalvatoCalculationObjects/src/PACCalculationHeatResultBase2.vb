''' <summary>
''' 計算結果（暖房）用の基底クラス
''' </summary>
''' <remarks></remarks>
Public Class PACCalculationHeatResultBase2
    Inherits PACCalculationHeatResultBase1

    ''' <summary>入力比</summary>
    ''' <remarks></remarks>
    Protected _inputRatio As Decimal = 0

    ''' <summary>能力比</summary>
    ''' <remarks></remarks>
    Protected _capacityRatio As Decimal = 0

    ''' <summary>定格指数・定格能力比</summary>
    ''' <remarks></remarks>
    Protected _capacityRatioRatedHz As Decimal = 0

    ''' <summary>高速指数・定格能力比</summary>
    ''' <remarks></remarks>
    Protected _capacityRatioMaxHz As Decimal = 0

    ''' <summary>圧縮機単位吸込容積当り冷凍能力（比エンタルピー差）</summary>
    ''' <remarks></remarks>
    Protected _sigmaDeltaE As Decimal = 0

    ''' <summary>
    ''' Backup slot for a ΔTc value used by BackUpDeltaTc_A2W. This class neither copies the
    ''' inherited DeltaTc into it nor restores from it, so it holds only what a caller stores.
    ''' </summary>
    Protected _backUpDeltaTc_A2W As Decimal = 0

#Region "能力比・入力比補正"
    ''' <summary>
    ''' Every field in this region is Private, defaults to zero and has a plain get/set pair. A
    ''' result that never ran a given correction reads 0 here rather than the uncorrected ratio.
    ''' </summary>
    Private _CapacityRatio_Correct1 As Decimal = 0
    Public Property CapacityRatio_Correct1() As Decimal 'fml高圧圧力ΔＰ補正後能力比
        Get
            Return _CapacityRatio_Correct1
        End Get
        Set(ByVal value As Decimal)
            _CapacityRatio_Correct1 = value
        End Set
    End Property
    Private _CapacityRatio_Correct2 As Decimal = 0
    Public Property CapacityRatio_Correct2() As Decimal 'fml送風量補正後能力比
        Get
            Return _CapacityRatio_Correct2
        End Get
        Set(ByVal value As Decimal)
            _CapacityRatio_Correct2 = value
        End Set
    End Property
    ''' <summary>
    ''' OutsideInput_Collect1, OutsideInput_Collect2 and OutsideInput_Collect_Calc are separate from
    ''' the inherited OutsideInput and from each other; writing one changes none of the rest.
    ''' </summary>
    Private _OutsideInput_Collect1 As Decimal = 0
    Public Property OutsideInput_Collect1() As Decimal 'fml入力比Correct後能力比
        Get
            Return _OutsideInput_Collect1
        End Get
        Set(ByVal value As Decimal)
            _OutsideInput_Collect1 = value
        End Set
    End Property
    Private _OutsideInput_Collect2 As Decimal = 0
    Public Property OutsideInput_Collect2() As Decimal 'fml入力比Correct後の入力比
        Get
            Return _OutsideInput_Collect2
        End Get
        Set(ByVal value As Decimal)
            _OutsideInput_Collect2 = value
        End Set
    End Property
    ''' <summary>
    ''' Stored as given. Nothing in this class multiplies InputRatio by this factor, so the
    ''' corrected value must be computed and stored elsewhere.
    ''' </summary>
    Private _InputRatio_Correct As Decimal = 0
    Public Property InputRatio_Correct() As Decimal 'fml入力比補正係数
        Get
            Return _InputRatio_Correct
        End Get
        Set(ByVal value As Decimal)
            _InputRatio_Correct = value
        End Set
    End Property

    ''' <summary>
    ''' Third ΔTc store alongside the inherited DeltaTc and BackUpDeltaTc_A2W. None of the three is
    ''' synchronised with the others.
    ''' </summary>
    Private _FirstDeltaTc As Decimal = 0 '初期のΔTc
    Public Property FirstDeltaTc() As Decimal
        Get
            Return _FirstDeltaTc
        End Get
        Set(ByVal value As Decimal)
            _FirstDeltaTc = value
        End Set
    End Property

    ''' <summary>
    ''' CapacityDifference1 and CapacityDifference2 are stored values and are not computed from the
    ''' capacity ratios here. They stay zero until set.
    ''' </summary>
    Private _CapacityDifference1 As Decimal = 0
    Public Property CapacityDifference1() As Decimal
        Get
            Return _CapacityDifference1
        End Get
        Set(ByVal value As Decimal)
            _CapacityDifference1 = value
        End Set
    End Property
    Private _CapacityDifference2 As Decimal = 0
    Public Property CapacityDifference2() As Decimal
        Get
            Return _CapacityDifference2
        End Get
        Set(ByVal value As Decimal)
            _CapacityDifference2 = value
        End Set
    End Property

    Private _OutsideInput_Collect_Calc As Decimal = 0
    Public Property OutsideInput_Collect_Calc() As Decimal
        Get
            Return _OutsideInput_Collect_Calc
        End Get
        Set(ByVal value As Decimal)
            _OutsideInput_Collect_Calc = value
        End Set
    End Property
#End Region

    ''' <summary>入力比</summary>
    ''' <remarks></remarks>
    Public Property InputRatio() As Decimal
        Get
            Return _inputRatio
        End Get
        Set(ByVal value As Decimal)
            _inputRatio = value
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

    ''' <summary>定格指数・定格能力比</summary>
    ''' <remarks></remarks>
    Public Property CapacityRatioRatedHz() As Decimal
        Get
            ' Kept apart from CapacityRatio. Setting the rated or max figure does not recompute
            ' the plain ratio, and the reverse holds too.
            Return _capacityRatioRatedHz
        End Get
        Set(ByVal value As Decimal)
            _capacityRatioRatedHz = value
        End Set
    End Property

    ''' <summary>高速指数・定格能力比</summary>
    ''' <remarks></remarks>
    Public Property CapacityRatioMaxHz() As Decimal
        Get
            Return _capacityRatioMaxHz
        End Get
        Set(ByVal value As Decimal)
            _capacityRatioMaxHz = value
        End Set
    End Property

    ''' <summary>圧縮機単位吸込容積当り冷凍能力（比エンタルピー差）</summary>
    ''' <remarks></remarks>
    Public Property SigmaDeltaE() As Decimal
        Get
            Return _sigmaDeltaE
        End Get
        Set(ByVal value As Decimal)
            _sigmaDeltaE = value
        End Set
    End Property

    ''' <summary>
    ''' Setter and getter only move the value. No save or restore of DeltaTc happens inside this
    ''' property.
    ''' </summary>
    Public Property BackUpDeltaTc_A2W() As Decimal 'DeltaTcの退避(A2W)
        Get
            Return _backUpDeltaTc_A2W
        End Get
        Set(ByVal value As Decimal)
            _backUpDeltaTc_A2W = value
        End Set
    End Property

End Class
