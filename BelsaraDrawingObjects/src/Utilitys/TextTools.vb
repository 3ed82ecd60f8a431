' Shared string helpers that count substrings, turn text into a file name Windows accepts, loosely
' test numeric text, increment the trailing number in a name and build letter labels from an
' index. The methods are independent of each other and keep no state.
Namespace Utilitys

	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	''' <summary>Text tools class</summary>
	''' <remarks></remarks>
	'-----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
	Public Class TextTools

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>指定した部分文字列が、文字列に出現する回数を取得します。
		''' </summary>
		''' <param name="text">評価する文字列</param>
		''' <param name="find">検索する部分文字列</param>
		''' <returns>回数</returns>
		''' <remarks></remarks>
		Public Shared Function GetSubstringCount(ByVal text As String, ByVal find As String) As Integer

			Dim cnt As Integer = 0
			Dim pos As Integer = 0

			' Matches are counted without overlap because each search resumes after the previous
			' match: "aaaa" with "aa" gives 2, and an empty find gives 0.
			While pos < text.Length AndAlso find.Length > 0
				Dim p As Integer = text.IndexOf(find, pos)

				If p < 0 Then Exit While
				cnt += 1
				pos = p + find.Length
			End While

			Return cnt

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>ファイル名に使用できない文字を全角文字に変換します。
		''' </summary>
		''' <param name="text">評価するテキスト</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function GetValidateFileName(ByVal text As String) As String

			Dim s As String = text
			Dim c As Char

			' Reserved characters are swapped for full-width lookalikes first, so they survive the
			' final pass, which strips whatever GetInvalidFileNameChars still reports, such as
			' other control characters.
			s = s.Replace("\"c, "￥"c)
			s = s.Replace(ControlChars.Tab, " "c)
			s = s.Replace("/"c, "／"c)
			s = s.Replace(":"c, "："c)
			s = s.Replace("*"c, "＊"c)
			s = s.Replace("?"c, "？"c)
			s = s.Replace(""""c, "″"c)
			s = s.Replace("<"c, "＜"c)
			s = s.Replace(">"c, "＞"c)
			s = s.Replace("|"c, "｜"c)
			s = s.Replace(Environment.NewLine, "")
			For Each c In IO.Path.GetInvalidFileNameChars()
				s = s.Replace(c.ToString, "")
			Next
			Return s

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>数値形式の文字列がどうか返します。 おそらくちゃんとした方法ではないけど...
		''' </summary>
		''' <param name="text">評価する文字列</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function IsNumberText(ByVal text As String) As Boolean

			Dim c As Char
			Dim numberOk As Boolean = True
			Dim [catch] As Boolean = False
			Dim s As String = text.Trim

			' Only digits and + - . , are allowed, in any order and number, and at least one digit
			' is required: "1-2,,3" passes, while "+" and an empty string fail.
			For Each c In s
				If "0"c <= c AndAlso c <= "9"c Then  '数値ならおっけー
					[catch] = True
				ElseIf c = "+"c OrElse c = "-"c OrElse c = "."c OrElse c = ","c Then
					' + - や . , があってもOk
				Else
					'数値形式でない文字があったら終了
					numberOk = False
					Exit For
				End If
			Next

			' 一文字以上の数値がないとNg
			If numberOk AndAlso Not [catch] Then
				numberOk = False
			End If

			Return numberOk
		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------
		Public Shared Function NumberIncrement(ByVal text As String) As String

			Dim val As String = ""
			Dim head As Integer = -1
			Dim tail As Integer = -1
			Dim crcNum As String
			Dim c1 As String

			If text.Length <> 0 Then
				' Scans from the end for the last run of digits, ASCII or full-width, and stops at
				' the first non-digit in front of that run.
				For j As Integer = text.Length - 1 To 0 Step -1
					c1 = text.Substring(j, 1)
					If "0" <= c1 AndAlso c1 <= "9" OrElse "０" <= c1 AndAlso c1 <= "９" Then
						head = j
						If tail < 0 Then tail = j
					ElseIf head >= 0 Then
						Exit For
					End If
				Next
			End If
			' Text without any digit gets "2" appended, so "abc" gives "abc2" and an empty string
			' gives "2".
			If head < 0 Then
				val = text & "2"
			Else
				crcNum = text.Substring(head, tail - head + 1)

				Dim k As Integer
				' Adds one with carry and keeps each digit's width: "file9" gives "file10", "a19b"
				' gives "a20b", and a full-width nine becomes a full-width ten.
				For k = crcNum.Length - 1 To 0 Step -1
					c1 = crcNum.Substring(k, 1)
					If c1 = "9" Then
						crcNum = crcNum.Remove(k, 1)
						crcNum = crcNum.Insert(k, "0")
					ElseIf c1 = "９" Then
						crcNum = crcNum.Remove(k, 1)
						crcNum = crcNum.Insert(k, "０")
					Else
						Dim sgl1 As Char()
						sgl1 = crcNum.ToCharArray(k, 1)
						sgl1(0) = ChrW(AscW(sgl1(0)) + 1)
						crcNum = crcNum.Remove(k, 1)
						crcNum = crcNum.Insert(k, sgl1(0).ToString)
						Exit For
					End If
				Next
				' k below 0 means every digit carried, so a leading 1 is added in the same width
				' as the first digit.
				If k < 0 Then
					c1 = crcNum.Substring(0, 1)
					If "0" <= c1 AndAlso c1 <= "9" Then
						crcNum = "1" & crcNum
					Else
						crcNum = "１" & crcNum
					End If
				End If
				val = text.Substring(0, head) & crcNum & text.Substring(tail + 1)
			End If
			Return val

		End Function

		'---------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
		''' <summary>指定数値に応じたアルファベットを返す</summary>
		''' <param name="index">対象となる整数</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function GetAlphabetNumber(ByVal index As Integer) As String

			Dim s As String = ""
			Dim length As Integer = 26   ' 26個/周

			' Converts a zero-based index to spreadsheet-style column letters: 0 gives "A", 25
			' gives "Z", 26 gives "AA" and 701 gives "ZZ"; negative indices give an empty string.
			index += 1
			Do While index > 0
				s = Chr(65 + ((index - 1) Mod length)) & s
				index = (index - 1) \ length
			Loop

			Return s

		End Function

	End Class

End Namespace
