' String helpers for making file names out of arbitrary text, loosely testing for numeric text,
' and incrementing the last run of digits in a name.
Option Strict On
Option Explicit On

Namespace Utilitys
    Module TextTools

        ''' <summary>
        ''' ファイル名に使用できる文字列に変換する
        ''' </summary>
        ''' <param name="text">変換元文字列</param>
        ''' <returns>ファイル名用文字列</returns>
        Public Function GetValidateFileName(ByVal text As String) As String

            ' Reserved characters are mapped to full-width look-alikes so their meaning survives;
            ' for example, "a:b?" becomes "a：b？". Tabs become spaces, newlines are removed, and
            ' any character still invalid in a file name is then stripped.
            text = text.Replace("\"c, "￥"c)
            text = text.Replace(vbTab, " ")
            text = text.Replace("/"c, "／"c)
            text = text.Replace(":"c, "："c)
            text = text.Replace("*"c, "＊"c)
            text = text.Replace("?"c, "？"c)
            text = text.Replace(""""c, "″"c)
            text = text.Replace("<"c, "＜"c)
            text = text.Replace(">"c, "＞"c)
            text = text.Replace("|"c, "｜"c)
            text = text.Replace(System.Environment.NewLine, "")


            For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
                text = text.Replace(c.ToString, "")
            Next

            Return text

        End Function

        ''' <summary>
        ''' 数値文字列かどうか
        ''' </summary>
        ''' <param name="text">チェック文字列</param>
        ''' <returns>数値の場合トルー</returns>
        Public Function IsNumberText(ByVal text As String) As Boolean
            ' A character-class check, not a parse: digits, '+', '-', '.' and ',' are allowed in
            ' any order, and at least one digit is required, so "1-2.,3" is True, while "+-" and
            ' "" are False.
            Dim ret As Boolean = True
            Dim containsNumber As Boolean = False
            For Each c As Char In text.Trim
                If (c >= "0"c) AndAlso (c <= "9"c) Then
                    containsNumber = True

                ElseIf (c = "+"c) OrElse (c = "-"c) Then

                ElseIf (c = "."c) OrElse (c = ","c) Then

                Else
                    ret = False
                    Exit For

                End If
            Next
            If (ret = True) AndAlso (containsNumber = False) Then
                ret = False
            End If
            Return ret
        End Function

        ''' <summary>
        ''' Increments the last run of ASCII or full-width digits with carry, keeping the digits'
        ''' style; "file9" becomes "file10", "a09b" becomes "a10b", and text with no digits gets "2"
        ''' appended, so "" becomes "2".
        ''' </summary>
        Public Function NumberIncrement(ByVal text As String) As String
            Dim ret As String = ""
            Dim spos As Integer = -1
            Dim epos As Integer = -1

            If text.Length <> 0 Then
                '最後の数字部分を検出する
                For i As Integer = text.Length - 1 To 0 Step -1
                    Dim t As String = text.Substring(i, 1)
                    If ((t >= "0") AndAlso (t <= "9")) OrElse
                       ((t >= "０") AndAlso (t <= "９")) Then
                        spos = i
                        If epos < 0 Then epos = i
                    Else
                        If spos >= 0 Then
                            Exit For
                        End If
                    End If
                Next

            End If

            If spos < 0 Then
                ' 数字が見つからない場合、末尾に数字を追加する
                ret = text & "2"
            Else
                '見つかった場合、その部分を1インクリメントする
                Dim temp As String = text.Substring(spos, epos - spos + 1)

                Dim i As Integer
                For i = temp.Length - 1 To 0 Step -1
                    Dim t As String = temp.Substring(i, 1)
                    ' A 9 wraps to 0 in the same width and the carry moves one place left.
                    If t = "9" Then
                        temp = temp.Remove(i, 1)
                        temp = temp.Insert(i, "0")
                    ElseIf t = "９" Then
                        temp = temp.Remove(i, 1)
                        temp = temp.Insert(i, "０")
                    Else
                        ' Any other digit is raised by one code point, which turns '3' into '4'
                        ' and '３' into '４', and ends the carry.
                        Dim c() As Char = temp.ToCharArray(i, 1)
                        c(0) = ChrW(AscW(c(0)) + 1)
                        temp = temp.Remove(i, 1)
                        temp = temp.Insert(i, c(0).ToString)
                        Exit For
                    End If
                Next
                ' Every digit was a nine, so a leading 1 is added in the style of the first digit;
                ' "99" becomes "100", and "９" becomes "１０".
                If i < 0 Then
                    Dim t As String = temp.Substring(0, 1)
                    If (t >= "0") AndAlso (t <= "9") Then
                        temp = "1" & temp
                    Else
                        temp = "１" & temp
                    End If
                End If

                ret = text.Substring(0, spos) & temp & text.Substring(epos + 1)

            End If

            Return ret
        End Function

    End Module
End Namespace
