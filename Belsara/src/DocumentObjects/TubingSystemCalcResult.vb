' Holds the calculated totals for one tubing system, with separate cooling and heating values. The
' constructor sets the elevation and measure-coefficient fields inherited from CalcResult from the
' system passed in. Most totals are two-slot Decimal arrays reached through indexed properties
' that use the CoolHeatKeys value directly as the array position. Calculation code elsewhere fills
' these totals through the setters and reads them back by mode; nothing in this class computes
' them.
Namespace DocumentObjects
    Friend Class TubingSystemCalcResult : Inherits CalcResult
        Private _ts As TubingSystem
        Sub New(ts As TubingSystem)
            MyBase.New()
            ' Within this class the system reference is only read here in the constructor, to fill
            ' the inherited fields below.
            _ts = ts
            ' These inherited fields are set once from the system passed in; nothing in this class
            ' changes them afterwards.
            _elevation = _ts.Elevation
            _lengthCoef = _ts.MeasureCoefficient
        End Sub
        ''' <summary>
        ''' 系統冷房エアコン室外機能力(建物全体 +・-　無し)
        ''' </summary>
        Protected _capaEstimationByFrostDefrost As Decimal = Nothing
        ''' <summary>
        ''' The backing field starts at 0D, because assigning Nothing to a Decimal gives its default
        ''' value.
        ''' </summary>
        Public Property CapaEstimationByFrostDefrost As Decimal
            Get
                Return _capaEstimationByFrostDefrost
            End Get
            Set(value As Decimal)
                _capaEstimationByFrostDefrost = value
            End Set
        End Property
        ''' <summary>
        ''' 冷暖別定格能力の合計値　（室外機）
        ''' </summary>
        Protected _outdoorRatedCapacityTotal() As Decimal = {0D, 0D}
        ''' <summary>
        ''' Default property, so indexing an instance directly as result(key) reads or writes the
        ''' outdoor rated total. The key's integer value is the array index, so only keys with
        ''' values 0 and 1 fit the two-element array; any other value throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Default Public Property OutdoorUnitRatedCacityTotal(reiDan As Talvato.SpgGlobalModule.CoolHeatKeys) As Decimal
            Get
                Return _outdoorRatedCapacityTotal(reiDan)
            End Get
            Set(value As Decimal)
                _outdoorRatedCapacityTotal(reiDan) = value
            End Set
        End Property
        ''' <summary>
        ''' 冷暖別定格能力の合計値　（室内機）
        ''' </summary>
        Protected _indoorRatedCapacityTotal() As Decimal = {0D, 0D}
        ''' <summary>
        ''' The indoor rated total uses the same two-slot indexing by mode as the outdoor one, but
        ''' it is not the default property.
        ''' </summary>
        Public Property IndoorUnitRatedCacityTotal(reiDan As Talvato.SpgGlobalModule.CoolHeatKeys) As Decimal
            Get
                Return _indoorRatedCapacityTotal(reiDan)
            End Get
            Set(value As Decimal)
                _indoorRatedCapacityTotal(reiDan) = value
            End Set
        End Property
        ''' <summary>
        ''' The outdoor and indoor estimation totals are reached through
        ''' OutdoorUnitEstimationCacityTotal and IndoorUnitEstimationCacityTotal further down, and
        ''' both start at zero for each mode.
        ''' </summary>
        Protected _outdoorEstimationCapacityTotal() As Decimal = {0D, 0D}
        Protected _indoorEstimationCapacityTotal() As Decimal = {0D, 0D}
        ''' <summary>
        ''' 暖房時の実負荷能力の計算結果　（室外機）
        ''' </summary>
        Protected _outdoorActualCapacityTotal() As Decimal = {0D, 0D}
        ''' <summary>
        ''' Stores one value per CoolHeatKeys slot, the same way as the other totals, so callers
        ''' pick the mode through the index.
        ''' </summary>
        Public Property OutdoorUnitActualCacityTotal(reiDan As Talvato.SpgGlobalModule.CoolHeatKeys) As Decimal
            Get
                Return _outdoorActualCapacityTotal(reiDan)
            End Get
            Set(ByVal Value As Decimal)
                _outdoorActualCapacityTotal(reiDan) = Value
            End Set
        End Property
        ''' <summary>
        ''' 暖房時の実負荷能力の計算結果　（室内機）
        ''' </summary>
        Protected _indoorActualCapacityTotal() As Decimal = {0D, 0D}
        Public Property IndoorUnitActualCacityTotal(reiDan As Talvato.SpgGlobalModule.CoolHeatKeys) As Decimal
            Get
                Return _indoorActualCapacityTotal(reiDan)
            End Get
            Set(ByVal Value As Decimal)
                _indoorActualCapacityTotal(reiDan) = Value
            End Set
        End Property
        Public Property OutdoorUnitEstimationCacityTotal(reiDan As Talvato.SpgGlobalModule.CoolHeatKeys) As Decimal
            Get
                Return _outdoorEstimationCapacityTotal(reiDan)
            End Get
            Set(ByVal Value As Decimal)
                _outdoorEstimationCapacityTotal(reiDan) = Value
            End Set
        End Property
        Public Property IndoorUnitEstimationCacityTotal(reiDan As Talvato.SpgGlobalModule.CoolHeatKeys) As Decimal
            Get
                Return _indoorEstimationCapacityTotal(reiDan)
            End Get
            Set(ByVal Value As Decimal)
                _indoorEstimationCapacityTotal(reiDan) = Value
            End Set
        End Property
        ''' <summary>
        ''' 冷暖別能力比例の合計値
        ''' </summary>
        Protected _capacityRatio() As Decimal = {0D, 0D}
        ''' <summary>
        ''' The summed capacity ratio is kept separately for each mode, indexed the same way as the
        ''' capacity totals.
        ''' </summary>
        Public Property CapacityRatio(reiDan As Talvato.SpgGlobalModule.CoolHeatKeys) As Decimal
            Get
                Return _capacityRatio(reiDan)
            End Get
            Set(ByVal Value As Decimal)
                _capacityRatio(reiDan) = Value
            End Set
        End Property
        ''' <summary>
        ''' GHPの冷却運転時能力比例値
        ''' 暖房側と冷房側のでの運転モードごとでの能力比例比が必要となる。
        ''' </summary>
        Protected _ghpCapacityRatio As Decimal = Nothing
        ''' <summary>
        ''' Unlike CapacityRatio, this is one value shared by both modes, and it starts at 0D.
        ''' </summary>
        Public Property GHP_CapacityRatio As Decimal
            Get
                Return _ghpCapacityRatio
            End Get
            Set(value As Decimal)
                _ghpCapacityRatio = value
            End Set
        End Property
        ''' <summary>
        ''' This is a public field, not a property, so callers index it directly with the mode value
        ''' and can also replace the whole array. It starts at zero in both slots.
        ''' </summary>
        Public OutdoorTemporaryCapacity() As Decimal = {0D, 0D}
    End Class
End Namespace
