''' <summary>
''' The rated data of one outdoor unit, as the calculation reads it. PACCalculation also uses
''' one instance as the whole of its units (sums and horsepower-weighted averages).
''' </summary>
Public Class PACOutdoorUnit

    ''' <summary>馬力。The per-horsepower tables match the sum exactly.</summary>
    Public Property HorsePower As Decimal
    ''' <summary>定格冷房能力 (kW)</summary>
    Public Property CoolRatedCapacity As Decimal
    ''' <summary>定格暖房能力 (kW)</summary>
    Public Property HeatRatedCapacity As Decimal
    ''' <summary>冷房高圧 (MPa)</summary>
    Public Property CoolHighPressure As Decimal
    ''' <summary>冷房低圧 (MPa)</summary>
    Public Property CoolLowPressure As Decimal
    ''' <summary>暖房高圧 (MPa)</summary>
    Public Property HeatHighPressure As Decimal
    ''' <summary>暖房低圧 (MPa)</summary>
    Public Property HeatLowPressure As Decimal
    Public Property CoolFanCount As Integer
    Public Property HeatFanCount As Integer
    Public Property CoolFanRPM As Decimal
    Public Property HeatFanRPM As Decimal
    ''' <summary>定格能力余剰電力</summary>
    Public Property ToRatedCapacitySurplusEnergy As Decimal
    ''' <summary>定格Pi (冷房), in percent: 130 means 1.30.</summary>
    Public Property PiRatio As Decimal = 130
    ''' <summary>定格Pi (暖房), in percent; 0 when the unit has none and the cooling value applies.</summary>
    Public Property PiRatioH As Decimal
    ''' <summary>最高圧力 (MPa); 0 when not given.</summary>
    Public Property MaxPressure As Decimal
    Public Property RatedCirculation As Decimal
    Public Property MaxCirculation As Decimal

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A copy with the same values, for a second calculation that must not change this unit.
    ''' </summary>
    Public Sub New(ByVal source As PACOutdoorUnit)
        HorsePower = source.HorsePower
        CoolRatedCapacity = source.CoolRatedCapacity
        HeatRatedCapacity = source.HeatRatedCapacity
        CoolHighPressure = source.CoolHighPressure
        CoolLowPressure = source.CoolLowPressure
        HeatHighPressure = source.HeatHighPressure
        HeatLowPressure = source.HeatLowPressure
        CoolFanCount = source.CoolFanCount
        HeatFanCount = source.HeatFanCount
        CoolFanRPM = source.CoolFanRPM
        HeatFanRPM = source.HeatFanRPM
        ToRatedCapacitySurplusEnergy = source.ToRatedCapacitySurplusEnergy
        PiRatio = source.PiRatio
        PiRatioH = source.PiRatioH
        MaxPressure = source.MaxPressure
        RatedCirculation = source.RatedCirculation
        MaxCirculation = source.MaxCirculation
    End Sub
End Class
