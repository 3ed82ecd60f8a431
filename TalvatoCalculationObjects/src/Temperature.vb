''' <summary>
''' One set of air conditions: cooling and heating dry bulb and wet bulb, in °C. The
''' calculations change these values in place, so a caller that reuses a set after a run
''' should read it again.
''' </summary>
Public Class Temperature

    Public Property CoolDB As Decimal
    Public Property CoolWB As Decimal
    Public Property HeatDB As Decimal
    Public Property HeatWB As Decimal

    Public Sub New()
    End Sub

    Public Sub New(ByVal coolDB As Decimal, ByVal coolWB As Decimal, ByVal heatDB As Decimal, ByVal heatWB As Decimal)
        Me.CoolDB = coolDB
        Me.CoolWB = coolWB
        Me.HeatDB = heatDB
        Me.HeatWB = heatWB
    End Sub

    ''' <summary>
    ''' True while none of the four values has been given (all are 0).
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            Return CoolDB = 0 AndAlso CoolWB = 0 AndAlso HeatDB = 0 AndAlso HeatWB = 0
        End Get
    End Property
End Class
