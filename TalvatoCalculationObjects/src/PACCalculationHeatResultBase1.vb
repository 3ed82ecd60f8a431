''' <summary>
''' 計算結果（暖房）用の基底クラス
''' </summary>
''' <remarks></remarks>
Public Class PACCalculationHeatResultBase1
    Inherits PACCalculationResultBase

    ''' <summary>室外熱交出口エンタルピ</summary>
    ''' <remarks></remarks>
    Protected _outsideTemperatureEnthalpy As Decimal = 0

    ''' <summary>蒸発器飽和エンタルピー（ch,x)</summary>
    ''' <remarks></remarks>
    Protected _lowPressureSaturationEnthalpy As Decimal = 0

    ''' <summary>圧力差補正（粗補正）による入力ΔE</summary>
    ''' <remarks></remarks>
    Protected _deltaE_Revision As Decimal = 0

    ''' <summary>能力比</summary>
    ''' <remarks></remarks>
    Protected _refrigerantRatioCapacity As Decimal = 0

    ''' <summary>
    ''' Second copy of the evaporator saturation enthalpy kept beside _lowPressureSaturationEnthalpy
    ''' and exposed through SaveLowPressureSaturationEnthalpy. Neither property updates the other.
    ''' </summary>
    Protected _saveLowPressureSaturationEnthalpy As Decimal = 0

    ''' <summary>高圧圧力</summary>
    ''' <remarks></remarks>
    Protected _highPressure As Decimal = 0
    ''' <summary>
    ''' HighPressure and LowPressure are declared here and not in PACCalculationResultBase. Cooling
    ''' results get their own versions from the cooling hierarchy, so code holding only the common
    ''' base type must cast to read either pressure.
    ''' </summary>
    Public Property HighPressure() As Decimal
        Get
            Return _highPressure
        End Get
        Set(ByVal Value As Decimal)
            _highPressure = Value
        End Set
    End Property
    ''' <summary>低圧圧力</summary>
    ''' <remarks></remarks>
    Protected _lowPressure As Decimal = 0
    ''' <summary>
    ''' No range check, so a zero or negative pressure is stored as given.
    ''' </summary>
    Public Property LowPressure() As Decimal
        Get
            Return _lowPressure
        End Get
        Set(ByVal Value As Decimal)
            _lowPressure = Value
        End Set
    End Property

    ''' <summary>室外熱交出口エンタルピ</summary>
    ''' <remarks></remarks>
    Public Property OutsideTemperatureEnthalpy() As Decimal
        Get
            Return _outsideTemperatureEnthalpy
        End Get
        Set(ByVal value As Decimal)
            _outsideTemperatureEnthalpy = value
        End Set
    End Property

    ''' <summary>蒸発器飽和エンタルピー（ch,x)</summary>
    ''' <remarks></remarks>
    Public Property LowPressureSaturationEnthalpy() As Decimal
        Get
            Return _lowPressureSaturationEnthalpy
        End Get
        Set(ByVal value As Decimal)
            _lowPressureSaturationEnthalpy = value
        End Set
    End Property

    Public Property SaveLowPressureSaturationEnthalpy() As Decimal
        Get
            Return _saveLowPressureSaturationEnthalpy
        End Get
        Set(ByVal value As Decimal)
            _saveLowPressureSaturationEnthalpy = value
        End Set
    End Property

    ''' <summary>圧力差補正（粗補正）による入力ΔE</summary>
    ''' <remarks></remarks>
    Public Property DeltaE_Revision() As Decimal
        Get
            Return _deltaE_Revision
        End Get
        Set(ByVal value As Decimal)
            _deltaE_Revision = value
        End Set
    End Property

    ''' <summary>能力比</summary>
    ''' <remarks></remarks>
    Public Property RefrigerantRatioCapacity() As Decimal
        Get
            ' Its summary matches CapacityRatio in PACCalculationHeatResultBase2, but the two are
            ' separate fields, and setting one leaves the other unchanged.
            Return _refrigerantRatioCapacity
        End Get
        Set(ByVal value As Decimal)
            _refrigerantRatioCapacity = value
        End Set
    End Property


End Class
