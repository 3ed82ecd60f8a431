' Converts strings to numbers, booleans, dates and colors, and converts between byte arrays and
' hex text. The string parsers return a default value instead of throwing when the text is
' Nothing, blank or unparsable. Overloads that take a provider parse in that culture with
' NumberStyles.Any or DateTimeStyles.None; the single-argument forms pass Nothing and fall back to
' TryParse with the current culture. The color helpers read either a packed ARGB integer or an
' integer whose low byte is red, and ToHSL packs hue, saturation and lightness into one integer.
Imports System.Globalization
Imports System.Text
Imports System.Runtime.InteropServices

Namespace Utilitys

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>Convert value class</summary>
	''' <remarks></remarks>
	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	Public Class ConvertValue

		Public Sub New()

			MyBase.New()

		End Sub

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>バイト値に変換します。
		''' </summary>
		''' <param name="s">変換する文字列</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Overloads Function ToByte(ByVal s As String) As Byte

			Dim val As Byte = 0

			' Length is used as a Boolean, so whitespace-only text skips parsing and returns 0;
			' out-of-range text such as "300" fails TryParse and also gives 0.
			If Not s Is Nothing AndAlso s.Trim.Length Then Byte.TryParse(s, val)
			Return val

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>短整数値に変換します。
		''' </summary>
		''' <param name="s">変換する文字列</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Overloads Function ToShort(ByVal s As String) As Short

			Dim val As Short = 0

			If Not s Is Nothing AndAlso s.Trim.Length Then Int16.TryParse(s, val)
			Return val

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>整数値に変換します。
		''' </summary>
		''' <param name="s">変換する文字列</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Overloads Function ToInt(ByVal s As String) As Integer

			Dim val As Integer = 0

			If Not s Is Nothing AndAlso s.Trim.Length Then Int32.TryParse(s, val)
			Return val

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>符号無し整数値に変換します。
		''' </summary>
		''' <param name="s">変換する文字列</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Overloads Function ToUInt(ByVal s As String) As UInteger

			Dim val As UInteger = 0

			' Negative text such as "-1" does not fit an unsigned value, so TryParse fails and 0
			' is returned.
			If Not s Is Nothing AndAlso s.Trim.Length Then UInt32.TryParse(s, val)
			Return val

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>Decimal値に変換します。
		''' </summary>
		''' <param name="s">変換する文字列</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Overloads Function ToDecimal(ByVal s As String) As [Decimal]

			Return ToDecimal(s, Nothing)

		End Function
		Public Shared Overloads Function ToDecimal(ByVal s As String, ByVal provider As IFormatProvider) As [Decimal]

			Dim val As Decimal = 0

			If Not s Is Nothing AndAlso s.Trim.Length Then
				If provider Is Nothing Then
					' Without a provider, TryParse uses the current culture and its default number
					' styles; with a provider, NumberStyles.Any also accepts currency symbols,
					' parentheses and exponents.
					[Decimal].TryParse(s, val)
				Else
					[Decimal].TryParse(s, NumberStyles.Any, provider, val)
				End If
			End If
			Return val

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>単精度浮動小数点数に変換します。
		''' </summary>
		''' <param name="s">変換する文字列</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Overloads Function ToSingle(ByVal s As String) As Single

			Return ToSingle(s, Nothing)

		End Function
		Public Shared Overloads Function ToSingle(ByVal s As String, ByVal provider As IFormatProvider) As Single

			Dim val As Single = 0

			If Not s Is Nothing AndAlso s.Trim.Length Then
				If provider Is Nothing Then
					[Single].TryParse(s, val)
				Else
					[Single].TryParse(s, NumberStyles.Any, provider, val)
				End If
			End If
			Return val

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>倍精度浮動小数点数に変換します。
		''' </summary>
		''' <param name="s">変換する文字列</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Overloads Function ToDouble(ByVal s As String) As Double

			Return ToDouble(s, Nothing)

		End Function
		Public Shared Overloads Function ToDouble(ByVal s As String, ByVal provider As IFormatProvider) As Double

			Dim val As Double = 0

			If Not s Is Nothing AndAlso s.Trim.Length Then
				If provider Is Nothing Then
					[Double].TryParse(s, val)
				Else
					[Double].TryParse(s, NumberStyles.Any, provider, val)
				End If
			End If
			Return val

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>論理値に変換します。
		''' </summary>
		''' <param name="s">変換する文字列</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Overloads Function ToBool(ByVal s As String) As Boolean

			Dim val As Boolean = False

			' Only text that Boolean.TryParse accepts, "True" or "False" in any case, can give
			' True; anything else gives False.
			If Not s Is Nothing AndAlso s.Trim.Length Then Boolean.TryParse(s, val)
			Return val

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>Date値に変換します。
		''' </summary>
		''' <param name="s">変換する文字列</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Overloads Function ToDate(ByVal s As String) As DateTime

			Return ToDate(s, Nothing)

		End Function
		Public Shared Overloads Function ToDate(ByVal s As String, ByVal provider As IFormatProvider) As DateTime

			' Nothing gives DateTime's default value, DateTime.MinValue, which is also what blank
			' or unparsable text returns.
			Dim val As DateTime = Nothing

			If Not s Is Nothing AndAlso s.Trim.Length Then
				If provider Is Nothing Then
					DateTime.TryParse(s, val)
				Else
					DateTime.TryParse(s, provider, DateTimeStyles.None, val)
				End If
			End If
			Return val

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		Public Shared Function ToHexText(ByVal values As Byte()) As String

			' Each byte becomes exactly two uppercase hex digits, so {10, 255} gives "0AFF".
			Dim text As New StringBuilder(values.Length * 2)
			Dim i As Integer

			For i = 0 To values.Length - 1
				text.Append(values(i).ToString("X02"))
			Next

			Return text.ToString

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		Public Shared Function ToBytes(ByVal hexText As String) As Byte()

			Dim ret As Byte() = New Byte() {}
			Dim i, j As Integer

			' The text is read as consecutive two-digit hex pairs: "0AFF" gives {10, 255}, and
			' text shorter than two characters gives an empty array.
			If hexText.Length < 2 Then Return ret
			ReDim ret(hexText.Length \ 2 - 1)
			j = 0
			For i = 0 To hexText.Length - 1 Step 2
				ret(j) = Convert.ToByte(hexText.Substring(i, 2), 16)
				j += 1
			Next
			Return ret

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		Public Shared Function ToColor(ByVal s As String) As Color

			Dim col As Color = Color.Empty

			If Not s Is Nothing AndAlso s.Trim.Length Then
				Dim num As Integer = ToInt(s)

				' The text is parsed as a signed packed ARGB value, so "-16777216" (FF000000) is
				' opaque black; 0 or unparsable text gives Color.Empty, and a value with no alpha
				' bits is fully transparent.
				If Not num = 0 Then col = Color.FromArgb(num)
			End If
			Return col

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		Public Shared Function ToColor(ByVal colorInt As Integer) As Color

			Dim col As Color = Color.Empty

			' A non-zero integer counts as True here and is converted as packed ARGB; 0 gives
			' Color.Empty.
			If colorInt Then col = Color.FromArgb(colorInt)
			Return col

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		Public Shared Function VB6ToColor(ByVal s As String) As Color

			Dim col As Color = Color.Empty

			If Not s Is Nothing AndAlso s.Trim.Length Then
				Dim num As Integer = ToInt(s)

				If 0 <= num Then
					' The value is read as 00BBGGRR: the last two hex digits become red and the
					' first two become blue, so 255 ("0000FF") gives opaque red.
					Dim code As String = num.ToString("X06")
					Dim r As Integer
					Dim g As Integer
					Dim b As Integer

					' 16777215 (FFFFFF) is turned into black, 0 also gives black, and negative
					' values never reach here, so they give Color.Empty.
					If code = "FFFFFF" Then code = "000000"
					r = Convert.ToInt32(code.Substring(0, 2), 16)
					g = Convert.ToInt32(code.Substring(2, 2), 16)
					b = Convert.ToInt32(code.Substring(4, 2), 16)
					col = Color.FromArgb(b, g, r)
				End If
			End If
			Return col

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		Public Shared Function ToString(ByVal values As Array, ByVal separator As String) As String

			Dim ret As String = ""
			Dim i As Integer

			For i = 0 To values.Length - 1
				' Each element is prefixed with the separator, and the first separator is then cut
				' off: {1, 2, 3} with "," builds ",1,2,3" and returns "1,2,3"; an empty array
				' returns an empty string.
				ret = ret & separator & values.GetValue(i).ToString
			Next
			If ret.Length Then ret = ret.Substring(separator.Length)
			Return ret

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		Public Shared Function ToIntArray(ByVal text As String, ByVal separator As String) As Integer()

			Dim vals() As String
			Dim ret() As Integer = New Integer() {}

			' Empty pieces are dropped before conversion and unparsable pieces become 0, so
			' "1,,x,3" gives {1, 0, 3}.
			vals = text.Split(New String() {separator}, StringSplitOptions.RemoveEmptyEntries)
			If vals.Length Then
				Dim val As String
				Dim i As Integer

				ReDim ret(vals.Length - 1)
				i = 0
				For Each val In vals
					ret(i) = ToInt(val)
					i += 1
				Next
			End If
			Return ret

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		Public Shared Function ToHSL(ByVal color As Color) As Integer

			Dim r As Integer
			Dim g As Integer
			Dim b As Integer
			Dim h As Integer
			Dim l As Integer
			Dim s As Integer
			Dim max As Integer
			Dim min As Integer
			Dim val As Integer

			r = color.R
			g = color.G
			b = color.B
			h = 0
			s = 0
			l = 0
			val = 0
			max = 0
			min = 0
			max = Math.Max(r, g)
			max = Math.Max(max, b)
			min = Math.Min(r, g)
			min = Math.Min(min, b)
			' Lightness is the midpoint of the largest and smallest channel; gray colors have a
			' zero range and keep hue and saturation at 0.
			l = (max + min) \ 2
			val = max - min
			If Not val = 0 Then
				' Saturation divides the channel range by their sum in the darker half and by 510
				' minus the sum in the lighter half, scaled to 0 to 255.
				If (max + min) <= 255 Then
					s = (val * 255) \ (max + min)
				Else
					s = (val * 255) \ (510 - (max + min))
				End If
				' Hue starts as a channel difference offset by 0, 2 or 4 times the range for a
				' red, green or blue maximum, then is scaled to degrees, wrapped into 0 to 359 and
				' rescaled to 0 to 255; pure green (0, 255, 0) gives 510, then 120 degrees, then
				' 85.
				If r = max Then
					h = (g - b)
				ElseIf g = max Then
					h = 2 * val + (b - r)
				ElseIf b = max Then
					h = 4 * val + (r - g)
				End If
				h = (h * 60) \ val
				If h < 0 Then h += 360
				h = (h * 256) \ 360
			End If
			h = h And &HFF
			s = s And &HFF
			l = l And &HFF
			' The result packs lightness in bits 16 to 23, saturation in bits 8 to 15 and hue in
			' bits 0 to 7; pure red gives 127, 255 and 0, which is 8388352.
			val = l * 65536 + s * 256 + h
			Return val

		End Function

	End Class

End Namespace
