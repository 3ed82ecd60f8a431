Imports Talvato

Friend Module Localize

#Region "Temperature"

    ''' <summary>
    ''' Converts a temperature
    ''' </summary>
    ''' <param name="temp">Temperature in C</param>
    ''' <returns>Temperature in C</returns>
    Function GetTemperature(ByVal temp As Double) As Double
        Return (temp)
    End Function

    ''' <summary>
    ''' Converts a temperature
    ''' </summary>
    ''' <param name="temp">Temperature</param>
    ''' <returns>Temperature</returns>
    Function ConvTemperatureF(ByVal temp As Double) As Double
        Return (temp)
    End Function
#End Region

#Region "Heat Capacity"

    ''' <summary>
    ''' Converts Kilowatt
    ''' </summary>
    ''' <param name="value">Kilowatt</param>
    ''' <returns>Kilowatt</returns>
    Function ConvertKiloWatt(ByVal value As Double) As Double
        Return (value)
    End Function

    ''' <summary>
    ''' Converts Kilowatt to Kilocalories per hour
    ''' </summary>
    ''' <param name="value">Kilowatt</param>
    ''' <returns>Kilocalories per hour</returns>
    Function ConvertKiloCalorie(ByVal value As Double) As Double
        ' 1 kW is about 860 kcal/h, so 2.5 kW gives 2150.
        Return (value * 860)
    End Function

#End Region

#Region "Length"
    ''' <summary>
    ''' Converts a length
    ''' </summary>
    ''' <param name="value">Length</param>
    ''' <returns>Length</returns>
    Function ConvertFeet(ByVal value As Double) As Double
        Return (value)
    End Function
    ''' <summary>
    ''' Converts a length
    ''' </summary>
    ''' <param name="value">Length</param>
    ''' <returns>Length</returns>
    Function GetMeter(ByVal value As Double) As Double
        Return (value)
    End Function
#End Region

    Public Class c
    End Class

#Region "Tubing Dimension String"

    Function GetTubingSizeText(ByVal size As Double) As String
        Dim strBack As String = ""
        ' The pattern always asks for two decimal places; ConvertFormat supplies the format
        ' string actually used.
        strBack = size.ToString(ConvertFormat("0.00"))
        Return (strBack)

    End Function

#End Region '"Tubing Dimension String"
End Module
