''' <summary>
''' Public fields for one outdoor unit's airflow, fan input, fan speed and unit; OutdoorUnit starts
''' as Nothing.
''' </summary>
Public Class PACResultOutdoorUnit

    Public VolumeWindQuantity As Decimal = 0

    Public FanInput As Decimal = 0

    Public FanRPM As Decimal = 0

    Public WindQuantity As Decimal = 0

    Public OutdoorUnit As PACOutdoorUnit = Nothing
End Class
