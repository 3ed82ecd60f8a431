' Stores an axis-aligned rectangle by two corners and keeps X1 <= X2 and Y1 <= Y2 through
' Optimize, which the point and coordinate constructors call. InitMaxMin and AddMaxMin together
' build a bounding box over several regions. The remaining members derive the center and sets of
' points from the corners: the four corners, the four edge midpoints, all eight around, or those
' eight plus the center.
Option Explicit On
Option Strict On

''' <summary>四角形の領域を定義します。</summary>
<Serializable()> _
Public Structure SdoRectRegion
  ''' <summary>座標1のX値</summary>
  Public X1 As Double
  ''' <summary>座標1のY値</summary>
  Public Y1 As Double
  ''' <summary>座標2のX値</summary>
  Public X2 As Double
  ''' <summary>座標2のY値</summary>
  Public Y2 As Double

  ''' <summary>最小点、最大値を両方設定して新しい領域インスタンスを生成します</summary>
  ''' <param name="p1">座標1</param>
  ''' <param name="p2">座標2</param>
  Public Sub New(ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)
    X1 = p1.X
    Y1 = p1.Y
    X2 = p2.X
    Y2 = p2.Y
    ' Normalising here lets the corners be passed in any order, so (5,1) and (2,4) give X1 2, Y1
    ' 1, X2 5, Y2 4.
    Optimize()
  End Sub

  ''' <summary>座標1、座標2を指定して新しい領域インスタンスを生成します。</summary>
  ''' <param name="x1">座標1のX値</param>
  ''' <param name="y1">座標1のY値</param>
  ''' <param name="x2">座標2のX値</param>
  ''' <param name="y2">座標2のY値</param>
  Public Sub New(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
    Me.X1 = x1
    Me.Y1 = y1
    Me.X2 = x2
    Me.Y2 = y2
    Optimize()
  End Sub

  ''' <summary>
  ''' 新しい領域インスタンスを生成します
  ''' </summary>
  ''' <param name="sourceRectRegion">複製元の領域情報</param>
  Public Sub New(ByVal sourceRectRegion As SdoRectRegion)
    ' The values are copied as they are, without Optimize, so an unnormalised source stays
    ' unnormalised.
    X1 = sourceRectRegion.X1
    Y1 = sourceRectRegion.Y1
    X2 = sourceRectRegion.X2
    Y2 = sourceRectRegion.Y2
  End Sub

  ''' <summary>最小最大値を再設定して自身を返します</summary>
  Public Function Optimize() As SdoRectRegion
    Dim tmp As Double
    If (X1 > X2) Then
      tmp = X1
      X1 = X2
      X2 = tmp
    End If
    If (Y1 > Y2) Then
      tmp = Y1
      Y1 = Y2
      Y2 = tmp
    End If

    ' Because this is a structure, the return value is a copy; the instance itself has already
    ' been normalised.
    Return (Me)
  End Function

  ''' <summary>
  ''' 領域情報を初期化します
  ''' </summary>
  Public Sub InitMaxMin()
    ' The extremes are inverted so that the first AddMaxMin call takes the source's values on
    ' every side.
    X1 = Double.MaxValue
    Y1 = Double.MaxValue
    X2 = Double.MinValue
    Y2 = Double.MinValue
  End Sub

  ''' <summary>
  ''' 指定された領域に広がるように設定します
  ''' </summary>
  Public Sub AddMaxMin(ByRef sourceRectRegion As SdoRectRegion)
    ' Only X1 and Y1 are compared as minimums and X2 and Y2 as maximums, so sources should be
    ' normalised. After InitMaxMin, adding (0,0,2,2) and then (1,-1,3,1) gives (0,-1,3,2).
    If (sourceRectRegion.X1 < X1) Then
      X1 = sourceRectRegion.X1
    End If
    If (sourceRectRegion.Y1 < Y1) Then
      Y1 = sourceRectRegion.Y1
    End If
    If (sourceRectRegion.X2 > X2) Then
      X2 = sourceRectRegion.X2
    End If
    If (sourceRectRegion.Y2 > Y2) Then
      Y2 = sourceRectRegion.Y2
    End If
  End Sub

  ''' <summary>中央の座標を取得します。</summary>
  Public ReadOnly Property Center() As SdoPoint
    Get
      Dim p As New SdoPoint(((X1 + X2) / 2D), ((Y1 + Y2) / 2.0#))
      Return p
    End Get
  End Property

  Public Overrides Function ToString() As String
    ' The values are formatted with the current culture's number format.
    Return (X1.ToString & ", " & Y1.ToString & ", " & X2.ToString & ", " & Y2.ToString)
  End Function

  ''' <summary>座標情報1を返します。</summary>
  Public Function ToPoint1() As SdoPoint
    Dim p As New SdoPoint(X1, Y1)
    Return (p)
  End Function

  ''' <summary>
  ''' 座標情報2を返します。
  ''' </summary>
  Public Function ToPoint2() As SdoPoint
    Dim p As New SdoPoint(X2, Y2)
    Return (p)
  End Function

  ''' <summary>
  ''' 指定されたX値が範囲内の場合に真
  ''' </summary>
  ''' <param name="x">X値</param>
  ''' <returns>範囲内の場合に真</returns>
  Public Function InPointX(ByVal x As Double) As Boolean
    ' Both ends are inclusive, and a NaN x fails both comparisons and gives False.
    If Not (x >= X1) OrElse Not (x <= X2) Then
      Return (False)
    Else
      Return (True)
    End If
  End Function

  ''' <summary>
  ''' 指定されたY値が範囲内の場合に真
  ''' </summary>
  ''' <param name="y">Y値</param>
  ''' <returns>範囲内の場合に真</returns>
  Public Function InPointY(ByVal y As Double) As Boolean
    If Not (y >= Y1) OrElse Not (y <= Y2) Then
      Return (False)
    Else
      Return (True)
    End If
  End Function

  ''' <summary>四隅4点の座標郡を取得します。</summary>
  Public Function GetTipPoints() As SdoPoints
    Dim result As New SdoPoints(4)
    ' The corners go (X1,Y1), (X2,Y1), (X2,Y2), (X1,Y2), so each pair of consecutive points is
    ' joined by a rectangle edge.
    result.Add(X1, Y1)
    result.Add(X2, Y1)
    result.Add(X2, Y2)
    result.Add(X1, Y2)
    Return (result)
  End Function

  ''' <summary>各中央4点の座標郡を取得します。</summary>
  Public Function GetMiddlePoints() As SdoPoints
    Dim result As New SdoPoints(4)

    Dim centerX As Double = ((X1 + X2) / 2D)
    Dim centerY As Double = ((Y1 + Y2) / 2D)

    ' The edge midpoints follow the same order as GetTipPoints' corners: the Y1 edge, the X2 edge,
    ' the Y2 edge, then the X1 edge.
    result.Add(centerX, Y1)
    result.Add(X2, centerY)
    result.Add(centerX, Y2)
    result.Add(X1, centerY)

    Return (result)
  End Function

  ''' <summary>領域の中央座標を返します。</summary>
  Public Function GetCenterPoint() As SdoPoint
    ' The Single literal 2.0 is widened to Double, so the result equals Center.
    Return (New SdoPoint(((X1 + X2) / 2.0!), ((Y1 + Y2) / 2.0!)))
  End Function

  ''' <summary>四隅中央8点の座標郡を取得します。</summary>
  Public Function GetAroundPoints() As SdoPoints
    Dim result As New SdoPoints(8)

    Dim centerX As Double = ((X1 + X2) / 2D)
    Dim centerY As Double = ((Y1 + Y2) / 2D)

    ' Corners and edge midpoints alternate around the rectangle, starting at (X1,Y1).
    result.Add(X1, Y1)
    result.Add(centerX, Y1)
    result.Add(X2, Y1)

    result.Add(X2, centerY)
    result.Add(X2, Y2)
    result.Add(centerX, Y2)

    result.Add(X1, Y2)
    result.Add(X1, centerY)

    Return (result)
  End Function

  ''' <summary>周囲8点 + 中央の座標郡を取得します。</summary>
  Public Function GetAllPoints() As SdoPoints
    Dim result As New SdoPoints(9)

    Dim centerX As Double = ((X1 + X2) / 2D)
    Dim centerY As Double = ((Y1 + Y2) / 2D)

    result.Add(X1, Y1)
    result.Add(centerX, Y1)
    result.Add(X2, Y1)

    result.Add(X2, centerY)
    result.Add(X2, Y2)
    result.Add(centerX, Y2)

    result.Add(X1, Y2)
    result.Add(X1, centerY)

    ' The center is appended last, at index 8, after the eight points laid out as in
    ' GetAroundPoints.
    result.Add(centerX, centerY)

    Return (result)
  End Function
End Structure
