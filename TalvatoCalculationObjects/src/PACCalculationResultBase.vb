' Holds the values shared by cooling and heating calculation results: airflow, condenser and
' evaporator saturation temperatures and their differences, compression ratio, compressor and fan
' inputs, COP, and a list of per-outdoor-unit results. The class is MustInherit, and the cooling
' and heating result base classes each extend it with their own pressures and ratios. Apart from
' the outdoor-unit list, each value is a Decimal behind a plain get/set property. Each value
' starts at zero and has no validation, so the object is a passive record: readers see 0 for
' anything the filling code has not written yet. System.ComponentModel is imported only for the
' Description attribute on AirRatioCapacity.
Imports System.ComponentModel

Public MustInherit Class PACCalculationResultBase
    ''' <summary>
    ''' Field initializers run before the rest of the constructor body, so this New List replaces
    ''' the Nothing initializer. As a result, OutdoorUnitResults is never Nothing after
    ''' construction.
    ''' </summary>
    Public Sub New()
        _outdoorUnitResults = New List(Of PACResultOutdoorUnit)
    End Sub

    Protected _outdoorUnitResults As List(Of PACResultOutdoorUnit) = Nothing

    ''' <summary>
    ''' Read-only only for the reference. Callers cannot swap the list, but they can add, remove or
    ''' clear entries, and every caller sees the same instance.
    ''' </summary>
    Public ReadOnly Property OutdoorUnitResults() As List(Of PACResultOutdoorUnit)
        Get
            Return _outdoorUnitResults
        End Get
    End Property
    ''' <summary>空気容積比</summary>
    ''' <remarks></remarks>
    Protected _airRatioCapacity As Decimal = 0

    ''' <summary>室外機総風量</summary>
    ''' <remarks></remarks>
    Protected _outsideVolumeWindQuantity As Decimal = 0

    ''' <summary>外気の質量流量</summary>
    ''' <remarks></remarks>
    Protected _outsideMassQuantity As Decimal = 0

    ''' <summary>（凝縮器）飽和温度</summary>
    ''' <remarks></remarks>
    Protected _highPressureSaturationTemperature As Decimal = 0

    ''' <summary>（蒸発器）飽和温度</summary>
    ''' <remarks></remarks>
    Protected _lowPressureSaturationTemperature As Decimal = 0

    ''' <summary>凝縮器温度差</summary>
    ''' <remarks></remarks>
    Protected _deltaTc As Decimal = 0

    ''' <summary>蒸発器温度差</summary>
    ''' <remarks></remarks>
    Protected _deltaTe As Decimal = 0

    ''' <summary>凝縮器温度差/蒸発器温度差</summary>
    ''' <remarks></remarks>
    Protected _deltaTcDivideDeltaTe As Decimal = 0

    ''' <summary>圧縮機圧縮比</summary>
    ''' <remarks></remarks>
    Protected _compressionRatio As Decimal = 0

    ''' <summary>圧縮器COP（比エンタルピ)）</summary>
    ''' <remarks></remarks>
    Protected _compCOP As Decimal = 0

    ''' <summary>圧縮機入力（kW）</summary>
    ''' <remarks></remarks>
    Protected _compInput As Decimal = 0

    ''' <summary>室外ファン入力（ｋW）</summary>
    ''' <remarks></remarks>
    Protected _fanInput As Decimal = 0

    ''' <summary>
    ''' OutsideInput and COP have no summary. Like the rest, they are stored as given and are not
    ''' derived here from CompInput, FanInput or any capacity value.
    ''' </summary>
    Protected _outsideInput As Decimal = 0

    Protected _cop As Decimal = 0

    ''' <summary>空気容積比</summary>
    ''' <remarks></remarks>
    <Description("空気比容積")> _
    Public Property AirRatioCapacity() As Decimal
        Get
            ' The Description attribute on AirRatioCapacity is the only attribute in this class.
            ' Tools that read attributes through System.ComponentModel see that text, not the
            ' summary.
            Return _airRatioCapacity
        End Get
        Set(ByVal value As Decimal)
            _airRatioCapacity = value
        End Set
    End Property

    ''' <summary>室外機総風量</summary>
    ''' <remarks></remarks>
    Public Property OutsideVolumeWindQuantity() As Decimal
        Get
            Return _outsideVolumeWindQuantity
        End Get
        Set(ByVal value As Decimal)
            _outsideVolumeWindQuantity = value
        End Set
    End Property

    ''' <summary>外気の質量流量</summary>
    ''' <remarks></remarks>
    Public Property OutsideMassQuantity() As Decimal
        Get
            Return _outsideMassQuantity
        End Get
        Set(ByVal value As Decimal)
            _outsideMassQuantity = value
        End Set
    End Property

    ''' <summary>（凝縮器）飽和温度</summary>
    ''' <remarks></remarks>
    Public Property HighPressureSaturationTemperature() As Decimal
        Get
            Return _highPressureSaturationTemperature
        End Get
        Set(ByVal value As Decimal)
            _highPressureSaturationTemperature = value
        End Set
    End Property

    ''' <summary>（蒸発器）飽和温度</summary>
    ''' <remarks></remarks>
    Public Property LowPressureSaturationTemperature() As Decimal
        Get
            Return _lowPressureSaturationTemperature
        End Get
        Set(ByVal value As Decimal)
            _lowPressureSaturationTemperature = value
        End Set
    End Property

    ''' <summary>凝縮器温度差</summary>
    ''' <remarks></remarks>
    Public Property DeltaTc() As Decimal
        Get
            Return _deltaTc
        End Get
        Set(ByVal value As Decimal)
            _deltaTc = value
        End Set
    End Property

    ''' <summary>蒸発器温度差</summary>
    ''' <remarks></remarks>
    Public Property DeltaTe() As Decimal
        Get
            Return _deltaTe
        End Get
        Set(ByVal value As Decimal)
            _deltaTe = value
        End Set
    End Property

    ''' <summary>凝縮器温度差/蒸発器温度差</summary>
    ''' <remarks></remarks>
    Public Property DeltaTcDivideDeltaTe() As Decimal
        Get
            Return _deltaTcDivideDeltaTe
        End Get
        Set(ByVal value As Decimal)
            ' Stored, not computed from DeltaTc and DeltaTe, so it can go stale when only those
            ' two change. Because no division happens here, a zero DeltaTe causes no error in this
            ' class.
            _deltaTcDivideDeltaTe = value
        End Set
    End Property

    ''' <summary>圧縮機圧縮比</summary>
    ''' <remarks></remarks>
    Public Property CompressionRatio() As Decimal
        Get
            Return _compressionRatio
        End Get
        Set(ByVal value As Decimal)
            _compressionRatio = value
        End Set
    End Property

    ''' <summary>圧縮器COP（比エンタルピ)）</summary>
    ''' <remarks></remarks>
    Public Property CompCOP() As Decimal
        Get
            Return _compCOP
        End Get
        Set(ByVal value As Decimal)
            _compCOP = value
        End Set
    End Property

    ''' <summary>圧縮機入力（kW）</summary>
    ''' <remarks></remarks>
    Public Property CompInput() As Decimal
        Get
            Return _compInput
        End Get
        Set(ByVal value As Decimal)
            _compInput = value
        End Set
    End Property

    ''' <summary>室外ファン入力（ｋW）</summary>
    ''' <remarks></remarks>
    Public Property FanInput() As Decimal
        Get
            Return _fanInput
        End Get
        Set(ByVal value As Decimal)
            _fanInput = value
        End Set
    End Property

    Public Property OutsideInput() As Decimal
        Get
            Return _outsideInput
        End Get
        Set(ByVal value As Decimal)
            _outsideInput = value
        End Set
    End Property

    Public Property COP() As Decimal
        Get
            Return _cop
        End Get
        Set(ByVal value As Decimal)
            _cop = value
        End Set
    End Property

    ''' <summary>
    ''' Recalculated temperatures live beside the originals. After a recalculation result is stored,
    ''' HighPressureSaturationTemperature still returns the first value.
    ''' </summary>
    Private _HighPressureSaturationTemperature_Recalculation As Decimal = Decimal.Zero

    Public Property HighPressureSaturationTemperature_Recalculation() As Decimal
        Get
            Return _HighPressureSaturationTemperature_Recalculation
        End Get
        Set(ByVal value As Decimal)
            _HighPressureSaturationTemperature_Recalculation = value
        End Set
    End Property
    ''' <summary>
    ''' The same split applies to the evaporator side; LowPressureSaturationTemperature is not
    ''' updated by this property.
    ''' </summary>
    Private _LowPressureSaturationTemperature_Recalculation As Decimal = Decimal.Zero

    Public Property LowPressureSaturationTemperature_Recalculation() As Decimal
        Get
            Return _LowPressureSaturationTemperature_Recalculation
        End Get
        Set(ByVal value As Decimal)
            _LowPressureSaturationTemperature_Recalculation = value
        End Set
    End Property
End Class
