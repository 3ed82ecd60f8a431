''' <summary>
''' DXF出力中の作業データ
''' </summary>
Public Class DirectDXFAddDatas

  Public DirectDXF As DirectDXFStream
  Public HandleEnable As Boolean = False
  Public AutoCADR13J As Boolean = False
  ''' <summary>
  ''' The next entity handle, written in hexadecimal.
  ''' </summary>
  Public HandleNumber As Integer = 0
  Public LtypeIndex As Integer = -1
  Public EntitiesIndex As Integer = -1

  Public Sub New(ByVal directDXF As DirectDXFStream)
    Me.DirectDXF = directDXF
  End Sub

End Class
