''' <summary>
''' 接続点ヒットイベントの引数
''' </summary>
Public Class SdoConnectPointHitEventArgs
    Inherits EventArgs

    ''' <summary>
    ''' Handlers can read these fields but never assign them.
    ''' </summary>
    Public ReadOnly Shape As SdoShape
    Public ReadOnly ConnecterIndex As Int32
    Public ReadOnly Location As SdoPoint

End Class
