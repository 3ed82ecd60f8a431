' Represents the infinite line through two points in the form a*x + b*y + c = 0 and intersects it
' with another such line. The constructor fixes the coefficients from the two points; the points
' themselves are kept only to be read back.
Option Explicit On
Option Strict On

''' <summary>無限線を定義します。</summary>
Public Structure SdoInfinityLine
  ''' <summary>計算用a要素</summary>
  Public a As Double

  ''' <summary>計算用b要素</summary>
  Public b As Double

  ''' <summary>計算用c要素</summary>
  Public c As Double

  ' 構成座標.
  Private _p1 As SdoPoint
  Private _p2 As SdoPoint

  ''' <summary>新しい無限点インスタンスを生成します。</summary>
  ''' <param name="p1">x1,y1を定義する点</param>
  ''' <param name="p2">x2,y2を定義する点</param>
  Public Sub New(ByVal p1 As SdoPoint, _
                 ByVal p2 As SdoPoint)
    _p1 = p1
    _p2 = p2
    a = p2.Y - p1.Y
    b = -(p2.X - p1.X)
    c = -b * p1.Y - a * p1.X
  End Sub

  ''' <summary>x1, y1を取得します。</summary>
  Public ReadOnly Property Point1() As SdoPoint
    Get
      Return _p1
    End Get
  End Property

  ''' <summary>x2, y2を取得します。</summary>
  Public ReadOnly Property Point2() As SdoPoint
    Get
      Return _p2
    End Get
  End Property

  ''' <summary>指定された線との交点を取得します。</summary>
  ''' <param name="lp1">線の一端を定義する座標</param>
  ''' <param name="lp2">線のもう一端を定義する座標</param>
  ''' <param name="intersectPoint">取得した交点格納パラメータ</param>
  ''' <returns>交点を求めることができれば真が返ります。</returns>
  Public Function GetIntersectPoint(ByRef lp1 As SdoPoint, _
                 ByRef lp2 As SdoPoint, _
                 ByRef intersectPoint As SdoPoint) As Boolean

    Return (GetIntersectPoint(New SdoInfinityLine(lp1, lp2), intersectPoint))
  End Function

  ''' <summary>指定された線との交点を取得します。</summary>
  ''' <param name="infinityLine">交差する線の無限線</param>
  ''' <param name="intersectPoint">取得した交点格納パラメータ</param>
  ''' <returns>交点を求めることができれば真が返ります。</returns>
  Public Function GetIntersectPoint(ByRef infinityLine As SdoInfinityLine, _
                                    ByRef intersectPoint As SdoPoint) As Boolean
    Dim result As Boolean = False
    Dim d As Double = a * infinityLine.b - infinityLine.a * b
    ' d is the determinant of the two coefficient pairs. When IdenticalPointValue treats it as
    ' zero, the lines are parallel or identical, and intersectPoint is left untouched.
    If Not (SdoPoint.IdenticalPointValue(d, 0)) Then
      ' This is Cramer's rule. For 2x - 2y = 0 and the line through (0,2) and (2,0), which is -2x
      ' - 2y + 4 = 0, d is -8 and the result is (1,1).
      intersectPoint.X = (b * infinityLine.c - infinityLine.b * c) / d
      intersectPoint.Y = (infinityLine.a * c - a * infinityLine.c) / d
      result = True
    End If
    Return (result)
  End Function
End Structure
