''' <summary>
''' 測定イベント情報
''' </summary>
''' <remarks></remarks>
Public Class SdoMeasuringEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Four points for the handler, filled in constructor order X1, X2, Y1, Y2; as public fields
    ''' they can be read or replaced after construction.
    ''' </summary>
    Public locationX1 As SdoPoint = Nothing
    Public locationX2 As SdoPoint = Nothing
    Public locationY1 As SdoPoint = Nothing
    Public locationY2 As SdoPoint = Nothing

    ''' <summary>
    ''' 測定イベント情報を作成します。
    ''' </summary>
    ''' <param name="locationX1"></param>
    ''' <param name="locationX2"></param>
    ''' <param name="locationY1"></param>
    ''' <param name="locationY2"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal locationX1 As SdoPoint, ByVal locationX2 As SdoPoint, _
                   ByVal locationY1 As SdoPoint, ByVal locationY2 As SdoPoint)
        MyBase.New()
        ' Me. is needed because the parameters share the field names and would otherwise be
        ' assigned to themselves.
        Me.locationX1 = locationX1
        Me.locationX2 = locationX2
        Me.locationY1 = locationY1
        Me.locationY2 = locationY2
    End Sub

End Class
