Option Explicit On

Namespace Utilitys
  Module ConvertValue

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToInt(ByVal s As String) As Integer
      Dim ret As Integer = 0
      If (s Is Nothing) OrElse (s.Trim.Length = 0) Then
      Else
        ' TryParse writes 0 on failure, so "12x" gives 0, just as blank input does.
        Integer.TryParse(s, ret)
      End If
      Return ret
    End Function

    ''' <summary>
    ''' Negative or out-of-range text also gives 0; for example, "-1" returns 0.
    ''' </summary>
    Public Function ToUInt(ByVal s As String) As UInteger
      Dim ret As UInteger = 0
      If (s Is Nothing) OrElse (s.Trim.Length = 0) Then
      Else
        UInteger.TryParse(s, ret)
      End If
      Return ret
    End Function

    Public Function ToDecimal(ByVal s As String) As Decimal
      Dim ret As Decimal
      ret = 0
      If (s Is Nothing) OrElse (s.Trim.Length = 0) Then
      Else
        Decimal.TryParse(s, ret)
      End If
      Return ret
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToDouble(ByVal s As String) As Double
      Dim ret As Double = 0
      If (s Is Nothing) OrElse (s.Trim.Length = 0) Then
      Else
        Double.TryParse(s, ret)
      End If
      Return ret
    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function ToBool(ByVal s As String) As Boolean
      Dim ret As Boolean = False
      If (s Is Nothing) OrElse (s.Trim.Length = 0) Then
      Else
        Boolean.TryParse(s, ret)
      End If
      Return ret
    End Function

    ''' <summary>
    ''' Blank input gives an empty string, but non-numeric input is formatted as zero; "abc" with
    ''' "0.00" gives "0.00".
    ''' </summary>
    Public Function Format(ByVal s As String, ByVal formatStr As String) As String
      Dim ret As String = ""
      If (s Is Nothing) OrElse (s.Trim.Length = 0) Then
      Else
        ret = ToDecimal(s).ToString(formatStr)
      End If
      Return ret
    End Function

    ''' <summary>
    ''' Prefixes every element with the separator and then strips the first one; {1, 2} with ","
    ''' builds ",1,2" and returns "1,2", and an empty array returns "".
    ''' </summary>
    Public Function ToString(ByVal values As Array, ByVal separator As String) As String
      Dim ret As String = ""
      For i As Integer = 0 To values.Length - 1
        ret = ret & separator & values.GetValue(i).ToString
      Next
      If ret.Length > 0 Then
        ret = ret.Substring(separator.Length)
      End If
      Return ret
    End Function

    Public Function ToIntArray(ByVal [text] As String, ByVal separator As String) As Integer()
      Dim ret() As Integer = {}

      ' Empty pieces are dropped before conversion and non-numeric pieces become 0, so "1,,x,3"
      ' gives {1, 0, 3}; empty text gives an empty array.
      Dim parce() As String = [text].Split({separator}, StringSplitOptions.RemoveEmptyEntries)

      If parce.Length <> 0 Then
        ReDim ret(0 To parce.Length - 1)
        Dim i As Integer = 0
        For Each w As String In parce
          ret(i) = ToInt(w)
          i += 1
        Next

      End If

      Return ret
    End Function

  End Module

End Namespace
