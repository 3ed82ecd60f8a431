''' <summary>
''' 接続点ヒットイベントの引数
''' </summary>
Public Class SdoConnectPointHitEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' The fields are ReadOnly and set only in the constructor, so every handler sees the values
    ''' fixed when the event was raised.
    ''' </summary>
    Public ReadOnly Shape As SdoShape
    Public ReadOnly ConnecterIndex As Int32
    Public ReadOnly Location As SdoPoint

    Public Sub New(ByVal shape As SdoShape, ByVal connecterIndex As Int32, ByVal location As SdoPoint)
        Me.Shape = shape
        Me.ConnecterIndex = connecterIndex
        Me.Location = location
    End Sub

End Class
