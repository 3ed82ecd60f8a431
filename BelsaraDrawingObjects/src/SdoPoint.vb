' Represents a serializable two-dimensional point with Double coordinates. It can be constructed
' from values, from an integer Point, from "x,y" text or from XML attributes. Equality uses a
' per-axis tolerance of 0.0001, and rounding goes to 4 decimals, which is what SdoLine builds on.
' Optimize, RoundPoint and Offset modify the instance in place, and LoadXml and AppendXml read and
' write matching X and Y attributes.
Option Strict On

<Serializable()> _
Public Structure SdoPoint
    Public X As Double
    Public Y As Double
    Public Sub New(ByVal x As Double, ByVal y As Double)
        Me.X = x
        Me.Y = y
    End Sub
    Public Sub New(ByVal p As SdoPoint)
        Me.X = p.X
        Me.Y = p.Y
    End Sub
    Public Sub New(ByVal p As Point)
        Me.X = p.X
        Me.Y = p.Y
    End Sub
    Public Sub New(ByVal parent As System.Xml.XmlElement, ByVal provider As IFormatProvider)
        LoadXml(parent, provider)
    End Sub
    Public Sub New(ByVal text As String)
        ' Empty text leaves X and Y at zero. A trailing comma is appended so that values(1) always
        ' exists; "5" splits into {"5", ""}.
        If text.Length <> 0 Then
            Dim values() As String = Split(text & ",", ",")
            Me.X = Utilitys.ConvertValue.ToDouble(values(0))
            Me.Y = Utilitys.ConvertValue.ToDouble(values(1))
        End If
    End Sub
    Public Function ToPoint() As Point
        ' CInt rounds half to even, so 2.5 becomes 2, and it overflows for values outside the
        ' Integer range.
        Return New Point(CInt(Me.X), CInt(Me.Y))
    End Function
    ''' <summary>
    ''' The argument is passed ByRef but never modified.
    ''' </summary>
    Public Function Identical(ByRef p As SdoPoint) As Boolean
        Return Identical(p.X, p.Y)
    End Function
    Public Function Identical(ByVal x As Double, ByVal y As Double) As Boolean
        Dim result As Boolean = False
        If IdenticalPointValue(Me.X, x) AndAlso IdenticalPointValue(Me.Y, y) Then
            result = True
        End If
        Return result
    End Function
    Public Shared Function IdenticalPointValue(ByVal pv1 As Double, ByVal pv2 As Double) As Boolean
        ' The comparison is strict, so 1.00005 and 1.0 are identical, while 1.0002 and 1.0 are
        ' not.
        Return Math.Abs(pv1 - pv2) < SdoConstants.EqualPointPermitRange
    End Function
    Public Shared Function GetRoundPoint(ByRef p As SdoPoint) As SdoPoint
        Return New SdoPoint(GetRoundPointValue(p.X), GetRoundPointValue(p.Y))
    End Function
    Public Function GetRoundPoint() As SdoPoint
        Return New SdoPoint(GetRoundPointValue(Me.X), GetRoundPointValue(Me.Y))
    End Function
    Public Shared Function GetRoundPointValue(ByVal pValue As Double) As Double
        ' Rounds to 4 decimals with midpoints rounded away from zero; for example, -1.23456
        ' becomes -1.2346.
        Return Math.Round(pValue, SdoConstants.EqualPointPermitCount, MidpointRounding.AwayFromZero)
    End Function
    ''' <summary>
    ''' Swaps each axis independently so that Me holds the minimum and maxP the maximum. For
    ''' example, Me (5, 1) and maxP (2, 3) become (2, 1) and (5, 3).
    ''' </summary>
    Public Sub Optimize(ByRef maxP As SdoPoint)
        If Me.X > maxP.X Then
            Dim tempX As Double = Me.X
            Me.X = maxP.X
            maxP.X = tempX
        End If
        If Me.Y > maxP.Y Then
            Dim tempY As Double = Me.Y
            Me.Y = maxP.Y
            maxP.Y = tempY
        End If
    End Sub
    Public Sub RoundPoint()
        Me.X = GetRoundPointValue(Me.X)
        Me.Y = GetRoundPointValue(Me.Y)
    End Sub
    Public Sub Offset(ByRef dp As SdoPoint)
        Me.X += dp.X
        Me.Y += dp.Y
    End Sub
    Public Sub Offset(ByVal dx As Double, ByVal dy As Double)
        Me.X += dx
        Me.Y += dy
    End Sub
    Public Overrides Function ToString() As String
        ' Uses the current culture's number format, so the keys SdoLine builds from this text
        ' depend on that culture.
        Return Me.X.ToString() & ", " & Me.Y.ToString()
    End Function
    Public Sub LoadXml(ByVal parent As System.Xml.XmlElement, ByVal provider As IFormatProvider)
        ' Reads the same attribute names that AppendXml writes, so a saved point loads back
        ' through this method.
        Me.X = Utilitys.XmlTools.GetAttributeValueDouble(parent, "X", provider)
        Me.Y = Utilitys.XmlTools.GetAttributeValueDouble(parent, "Y", provider)
    End Sub
    Public Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        Utilitys.XmlTools.AppendAttribute(parent, "X", Me.X)
        Utilitys.XmlTools.AppendAttribute(parent, "Y", Me.Y)
    End Sub
End Structure
