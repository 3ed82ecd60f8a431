Imports System.Drawing.Drawing2D

''' <summary>
''' DXF出力時にレイヤーの Tag に置く作業データ
''' </summary>
Public Class DirectDXFLayerDatas

  Public LineStyle As DashStyle = DashStyle.Solid
  Public Color As Color = Color.Empty
  ''' <summary>
  ''' True when a shape on the layer is exported.
  ''' </summary>
  Public ShapeStatus As Boolean = False
  Public DXFName As String = ""

End Class
