' Represents a segment defined by two points. Its emptiness and equality checks rely on the
' tolerance comparison in SdoPoint, and its string keys are built from endpoints rounded to 4
' decimals.
Option Strict On

Public Structure SdoLine
    Public P1, P2 As SdoPoint
    Public Sub New(ByVal p1 As SdoPoint, ByVal p2 As SdoPoint)
        Me.P1 = p1
        Me.P2 = p2
    End Sub
    Public Function IsEmpty() As Boolean
        ' A segment is empty when its endpoints lie within the point tolerance of each other.
        Return P1.Identical(P2)
    End Function
    Public Shared Function IsEmpty(ByVal p1 As SdoPoint, ByVal p2 As SdoPoint) As Boolean
        Return p1.Identical(p2)
    End Function
    Public Shared Function IsEmpty(ByVal line As SdoLine) As Boolean
        Return line.P1.Identical(line.P2)
    End Function
    ''' <summary>
    ''' The comparison ignores direction: the two empty branches fall through to Return True, so a
    ''' line and its reverse count as identical.
    ''' </summary>
    Public Function Identical(ByVal line As SdoLine) As Boolean
        If P1.Identical(line.P1) AndAlso P2.Identical(line.P2) Then
        ElseIf P1.Identical(line.P2) AndAlso P2.Identical(line.P1) Then
        Else
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' For P1 = (1.23456, 0) and P2 = (2, 3), this key is "1.2346, 0, 2, 3"; GetKey2 of the
    ''' reversed line returns the same text.
    ''' </summary>
    Public Function GetKey1() As String
        Return SdoPoint.GetRoundPoint(P1).ToString & ", " & SdoPoint.GetRoundPoint(P2).ToString
    End Function
    Public Function GetKey2() As String
        Return SdoPoint.GetRoundPoint(P2).ToString & ", " & SdoPoint.GetRoundPoint(P1).ToString
    End Function
End Structure
