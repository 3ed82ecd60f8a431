' Describes an area as an outer point outline with ChildPointCount inner outlines whose areas are
' subtracted from it. Area, Clone and Offset use only the first ChildPointCount entries of
' ChildPoints.
Option Explicit On
Option Strict On

''' <summary>領域を定義します。</summary>
<Serializable()> _
Public Class SdoRegion
  ''' <summary>領域座標点です。</summary>
  Public Points As SdoPoints = Nothing
  ''' <summary>子領域の座標点郡です。</summary>
  Public ChildPoints() As SdoPoints = Nothing
  ''' <summary>子領域数です。</summary>
  Public ChildPointCount As Integer = 0

  ''' <summary>
  ''' 空の領域インスタンスを生成します
  ''' </summary>
  Public Sub New()
    Points = New SdoPoints
    ChildPoints = {}
    ChildPointCount = 0
  End Sub

  ''' <summary>
  ''' 新しい領域インスタンスを生成します
  ''' </summary>
  ''' <param name="points">領域座標点</param>
  ''' <param name="childPoints">子領域座標点郡</param>
  ''' <param name="childPointCount">子領域数</param>
  Public Sub New(ByVal points As SdoPoints, ByVal childPoints() As SdoPoints, ByVal childPointCount As Integer)
    Me.Points = points
    Me.ChildPoints = childPoints
    Me.ChildPointCount = childPointCount
  End Sub

  ''' <summary>エリアを取得します。</summary>
  ''' <remarks>子領域考慮分です。</remarks>
  Public ReadOnly Property Area() As Double
    Get
      ' Signs are dropped, so winding direction does not matter. An outer 10x10 square with a 4x5
      ' child gives 100 - 20 = 80, and a negative total is clamped to 0.
      Dim result As Double = Math.Abs(SdoTools.GetPolygonArea(Points))

      For c As Integer = 0 To ChildPointCount - 1
        result -= Math.Abs(SdoTools.GetPolygonArea(ChildPoints(c)))
      Next

      If (result < 0) Then
        result = 0
      End If

      Return (result)
    End Get
  End Property

  ''' <summary>複製インスタンスを生成します。</summary>
  Public Function Clone() As SdoRegion
    ' Array.Clone copies only the references, so each used child is cloned again below. Entries at
    ' or beyond ChildPointCount stay shared with this region.
    Dim result As New SdoRegion(Points.Clone(), DirectCast(ChildPoints.Clone(), SdoPoints()), ChildPointCount)
    For c As Integer = 0 To (result.ChildPointCount - 1)
      result.ChildPoints(c) = result.ChildPoints(c).Clone()
    Next
    Return (result)
  End Function

  ''' <summary>指定された距離で領域をオフセットします。</summary>
  ''' <param name="dp">オフセットする距離</param>
  ''' <remarks>子要素がある場合それもオフセットされます。</remarks>
  Public Overloads Sub Offset(ByRef dp As SdoPoint)
    ' The same offset is applied in place to the outline and to each used child outline.
    Points.Offset(dp)
    For i As Integer = 0 To ChildPointCount - 1
      ChildPoints(i).Offset(dp)
    Next
  End Sub

End Class
