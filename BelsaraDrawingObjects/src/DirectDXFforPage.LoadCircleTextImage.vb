Imports System.Collections.Generic
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions
Imports Belsara.DrawingObjects.Utilitys

Partial Public Class DirectDXFforPage

    ''' <summary>
    ''' オブジェクト情報(円)をLoadする
    ''' </summary>
    ''' <param name="items">読み込まれたオブジェクト群</param>
    ''' <param name="layerObj">配置するレイヤのオブジェクト</param>
    ''' <param name="lineStyle">対象となる線のスタイル</param>
    ''' <param name="color">対象となる色</param>
    ''' <param name="blockMode">ブロックを読み込み中かを示すフラグ</param>
    Protected Sub LoadObjectCircle(ByVal items As DirectDXFStreamItems, ByVal layerObj As SdoLayer, ByVal lineStyle As DashStyle, ByVal color As Color, _
                                   ByVal blockMode As Boolean, ByVal blockBaseX As Double, ByVal blockBaseY As Double, _
                                   ByVal insertBaseX As Double, ByVal insertBaseY As Double, ByVal insertScaleX As Double, ByVal insertScaleY As Double, ByVal insertAngle As Double)
        ' The centre comes from groups 10 and 20 and the radius from group 40; Val turns an empty
        ' or non-numeric value into 0.
        Dim x As Double = Val(items.GetValueData(10, 0))
        Dim y As Double = Val(items.GetValueData(20, 0))
        Dim radius As Double = Val(items.GetValueData(40, 0))
        If blockMode Then
            x = blockBaseX + x * insertScaleX
            y = blockBaseY + y * insertScaleY
            ' The radius follows the X scale only. With insertScaleX 2 and insertScaleY 3, a
            ' radius of 4 becomes 8, and the shape stays a circle rather than becoming an ellipse.
            radius = radius * insertScaleX
            ' Rotation moves only the centre, because a circle has no angle of its own.
            If insertAngle <> 0 Then
                Dim p As SdoPoint = SdoTools.GetRotationPoint(New SdoPoint(x, y), New SdoPoint(blockBaseX, blockBaseY), insertAngle)
                x = p.X
                y = p.Y
            End If
            x = insertBaseX + x
            y = insertBaseY + y
        End If

        Dim shape As SdoShape = _shapes.AddCircle(x, y, radius, layerObj.Key)
        shape.LineStyle = lineStyle
        shape.LineColor = color
        shape.Refresh()
        _loadDataRangeRect.AddMaxMin(shape.RectRegion)
    End Sub

    ''' <summary>
    ''' オブジェクト情報(テキスト)をLoadする
    ''' </summary>
    ''' <param name="items">読み込まれたオブジェクト群</param>
    ''' <param name="layerObj">配置するレイヤのオブジェクト</param>
    ''' <param name="lineStyle">対象となる線のスタイル</param>
    ''' <param name="color">対象となる色</param>
    ''' <param name="blockMode">ブロックを読み込み中かを示すフラグ</param>
    Protected Sub LoadObjectText(ByVal items As DirectDXFStreamItems, ByVal layerObj As SdoLayer, ByVal lineStyle As DashStyle, ByVal color As Color, _
                                 ByVal blockMode As Boolean, ByVal blockBaseX As Double, ByVal blockBaseY As Double, _
                                 ByVal insertBaseX As Double, ByVal insertBaseY As Double, ByVal insertScaleX As Double, ByVal insertScaleY As Double, ByVal insertAngle As Double)
        ' The escapes are replaced in a fixed order: the named %% codes first, then %%%, then
        ' numeric %%nnn codes, then \U+ code points.
        Dim text As String = items.GetValueData(1, 0)
        text = text.Replace("%%c", "φ")
        text = text.Replace("%%d", "°")
        text = text.Replace("%%p", "±")

        Dim overline As Boolean = False
        ' A %%o marker is removed from the text wherever it appears.
        If InStr(text, "%%o") <> 0 Then
            text = text.Replace("%%o", "")
            overline = True
        Else
            overline = False
        End If

        ' %%u markers are removed and nothing else is set for them.
        text = text.Replace("%%u", "")
        ' This runs before the numeric scan, so "%%%123" becomes "%123" and is not read as a %%nnn
        ' code.
        text = text.Replace("%%%", "%")

        Dim loc As Integer = 0
        Dim searchStart As Integer = 1
        ' The loop replaces each %% that is followed by three digits and steps past any other %%,
        ' so it ends once InStr finds no further match from searchStart.
        Do
            loc = InStr(searchStart, text, "%%")

            If loc = 0 Then
                Exit Do
            End If

            ' Mid$ returns an empty string past the end, and "" >= "0" is False, so a %% with
            ' fewer than three characters after it fails this test.
            If Mid$(text, loc + 2 + 0, 1) >= "0" AndAlso Mid$(text, loc + 2 + 0, 1) <= "9" AndAlso _
               Mid$(text, loc + 2 + 1, 1) >= "0" AndAlso Mid$(text, loc + 2 + 1, 1) <= "9" AndAlso _
               Mid$(text, loc + 2 + 2, 1) >= "0" AndAlso Mid$(text, loc + 2 + 2, 1) <= "9" Then
                ' Example: for "ab%%123c", loc is 3, Left$ keeps "ab", Mid$(text, 5, 3) is "123",
                ' which becomes one Chr character, and Mid$(text, 8) appends "c". searchStart is
                ' left unchanged, so the next search starts from the same place.
                text = Left$(text, loc - 1) & Chr(ConvertValue.ToInt(Mid$(text, loc + 2, 3))) & Mid$(text, loc + 5)
            Else
                ' That %% stays in the text, and the next search begins just after it.
                searchStart = loc + 2
            End If
        Loop

        ' This code point is mapped to φ before the general \U+ conversion, so it never reaches
        ' ChrW.
        text = text.Replace("\U+2205", "φ")

        ' Each pass converts the first remaining \U+ escape, so the loop ends once none is left.
        Do
            loc = InStr(text, "\U+")

            If loc = 0 Then
                Exit Do
            End If

            Try
                ' The escape takes four characters after "\U+". For loc 2, Mid$(text, 5, 4) is
                ' parsed as hex and Mid$(text, 9) is the rest of the text.
                text = Left$(text, loc - 1) & ChrW(CInt("&H" & Mid$(text, loc + 3, 4))) & Mid$(text, loc + 7)
            Catch ex As Exception
                ' If those four characters are not valid hex, the whole text becomes empty, and
                ' InStr then returns 0 and ends the loop.
                text = ""
            End Try
        Loop

        ' Group 50 is read in degrees, normalized by RepairDegrees and kept in radians, so the
        ' block angle can be added to it later.
        Dim angle As Double = SdoMath.Radians(SdoMath.RepairDegrees(Val(items.GetValueData(50, 0))))
        Dim x As Double = 0
        Dim y As Double = 0
        ' The shape is created at (0, 0). Its real position is set through Pin once the
        ' orientation is known.
        Dim shape As SdoShape = _shapes.AddText(x, y, text, layerObj.Key)
        Dim tShape As SdoTextShape = CType(shape, SdoTextShape)
        ' Group 40 gives the height, and group 41 scales it when present. Example: 2.5 × 0.7 =
        ' 1.75 rounds away from zero to 1.8.
        Dim fontHeight As Double = Val(items.GetValueData(40, 0))
        If items.IsValueGroupCode(41) Then
            fontHeight = Math.Round(fontHeight * Val(items.GetValueData(41, 0)), 1, MidpointRounding.AwayFromZero)
        End If
        tShape.TextFontHeight = fontHeight
        ' Text shapes get an empty line color. The DXF color goes to TextColor.
        shape.LineColor = Color.Empty
        ' Any non-zero group 51 value makes the text italic.
        If Val(items.GetValueData(51, 0)) <> 0 Then
            tShape.TextFontItalic = True
        End If
        shape.Angle = SdoMath.Degrees(angle)
        tShape.TextColor = color
        ' Group 7 names the style. Bit 4 of its stored group 70 flags selects vertical text. For a
        ' style that is not in the table, the orientation stays as AddText set it.
        Dim styleName As String = items.GetValueData(7, 0)
        If _loadDataTextStyles.ContainsKey(styleName) Then
            Dim flags As Byte = _loadDataTextStyles(styleName)
            If (flags And 4) = 4 Then
                tShape.TextOrientation = SdoTextOrientationTypes.Vertical
            Else
                tShape.TextOrientation = SdoTextOrientationTypes.Horizontal
            End If
        End If
        ' Both branches compute the position the same way. They differ in how groups 72 and 73 are
        ' mapped and in the pin type.
        If tShape.TextOrientation = SdoTextOrientationTypes.Horizontal Then
            x = Val(items.GetValueData(10, 0))
            y = Val(items.GetValueData(20, 0))
            If blockMode Then
                x = blockBaseX + x * insertScaleX
                y = blockBaseY + y * insertScaleY
                If insertAngle <> 0 Then
                    Dim p As SdoPoint = SdoTools.GetRotationPoint(New SdoPoint(x, y), New SdoPoint(blockBaseX, blockBaseY), insertAngle)
                    x = p.X
                    y = p.Y
                    angle = SdoMath.RepairRadians(angle + insertAngle)
                End If
                x = insertBaseX + x
                y = insertBaseY + y
            End If

            tShape.Pin = New SdoPoint(x, y)
            ' Group 72 values 1 and 4 centre the text, 2 aligns it right, and any other value
            ' aligns it left.
            Select Case Val(items.GetValueData(72, 0))
                Case 1
                    tShape.TextHAligin = SdoTextHAlignTypes.中央揃え
                Case 2
                    tShape.TextHAligin = SdoTextHAlignTypes.右揃え
                Case 4
                    tShape.TextHAligin = SdoTextHAlignTypes.中央揃え
                Case Else
                    tShape.TextHAligin = SdoTextHAlignTypes.左揃え
            End Select
            ' Group 73 value 2 gives the middle, 3 the top, and any other value the bottom.
            Select Case Val(items.GetValueData(73, 0))
                Case 2
                    tShape.TextVAligin = SdoTextVAlignTypes.中央揃え
                Case 3
                    tShape.TextVAligin = SdoTextVAlignTypes.上詰め
                Case Else
                    tShape.TextVAligin = SdoTextVAlignTypes.下詰め
            End Select
            ' The pin is the bottom-left corner, whatever alignment was chosen above.
            shape.PinType = SdoShapePinTypes.LeftBottom
        Else
            ' In vertical text, group 72 sets the vertical alignment: 1 gives the centre, 2 the
            ' bottom, and any other value the top. The pin is the top centre.
            x = Val(items.GetValueData(10, 0))
            y = Val(items.GetValueData(20, 0))
            If blockMode Then
                x = blockBaseX + x * insertScaleX
                y = blockBaseY + y * insertScaleY
                If insertAngle <> 0 Then
                    Dim p As SdoPoint = SdoTools.GetRotationPoint(New SdoPoint(x, y), New SdoPoint(blockBaseX, blockBaseY), insertAngle)
                    x = p.X
                    y = p.Y
                    angle = SdoMath.RepairRadians(angle + insertAngle)
                End If
                x = insertBaseX + x
                y = insertBaseY + y
            End If

            tShape.Pin = New SdoPoint(x, y)
            Select Case Val(items.GetValueData(72, 0))
                Case 1
                    tShape.TextVAligin = SdoTextVAlignTypes.中央揃え
                Case 2
                    tShape.TextVAligin = SdoTextVAlignTypes.下詰め
                Case Else
                    tShape.TextVAligin = SdoTextVAlignTypes.上詰め
            End Select
            shape.PinType = SdoShapePinTypes.CenterTop
        End If
        ' The angle is assigned again here because block mode may have added insertAngle to it
        ' after the first assignment.
        shape.Angle = SdoMath.Degrees(angle)
        shape.Refresh()
        _loadDataRangeRect.AddMaxMin(shape.RectRegion)
    End Sub

    ''' <summary>
    ''' オブジェクト情報(MText)をLoadする
    ''' </summary>
    ''' <param name="items">読み込まれたオブジェクト群</param>
    ''' <param name="layerObj">配置するレイヤのオブジェクト</param>
    ''' <param name="lineStyle">対象となる線のスタイル</param>
    ''' <param name="color">対象となる色</param>
    ''' <param name="blockMode">ブロックを読み込み中かを示すフラグ</param>
    Protected Sub LoadObjectMText(ByVal items As DirectDXFStreamItems, ByVal layerObj As SdoLayer, ByVal lineStyle As DashStyle, ByVal color As Color, _
                                  ByVal blockMode As Boolean, ByVal blockBaseX As Double, ByVal blockBaseY As Double, _
                                  ByVal insertBaseX As Double, ByVal insertBaseY As Double, ByVal insertScaleX As Double, ByVal insertScaleY As Double, ByVal insertAngle As Double)
        ' The text is the group 3 chunks in order, followed by group 1. Example: chunks "ab" and
        ' "cd" and group 1 "ef" give "abcdef". The loop stops at the first chunk read as empty, so
        ' it relies on an absent occurrence returning an empty string. An empty first chunk skips
        ' the loop.
        Dim text As String = items.GetValueData(3, 0)
        Dim loopText As String = text
        Dim loopCount As Integer = 1
        Do While loopText.Length > 0
            loopText = items.GetValueData(3, loopCount)
            text = text & loopText
            loopCount += 1
        Loop
        text = text & items.GetValueData(1, 0)

        ' The text is passed ByRef and comes back with its formatting codes removed. The result
        ' says whether an underline code was found.
        Dim underLine As Boolean = RestoreMultiText(text)

        Dim x As Double = Val(items.GetValueData(10, 0))
        Dim y As Double = Val(items.GetValueData(20, 0))
        Dim angle As Double = SdoMath.Radians(SdoMath.RepairDegrees(Val(items.GetValueData(50, 0))))
        If blockMode Then
            x = blockBaseX + x * insertScaleX
            y = blockBaseY + y * insertScaleY
            If insertAngle <> 0 Then
                Dim p As SdoPoint = SdoTools.GetRotationPoint(New SdoPoint(x, y), New SdoPoint(blockBaseX, blockBaseY), insertAngle)
                x = p.X
                y = p.Y
                angle = SdoMath.RepairRadians(angle + insertAngle)
            End If
            x = insertBaseX + x
            y = insertBaseY + y
        End If
        ' Unlike TEXT, the shape is created directly at the transformed insertion point.
        Dim shape As SdoShape = _shapes.AddText(x, y, text, layerObj.Key)

        Dim tShape As SdoTextShape = CType(shape, SdoTextShape)
        ' The group 40 height is multiplied by 1.5 and rounded to a whole number. Example: 2.5
        ' gives 3.75, which becomes 4.
        Dim fontHeight As Double = items.GetValueData(40, 0)
        fontHeight = Math.Round(fontHeight * 3 / 2, 0, MidpointRounding.AwayFromZero)
        tShape.TextFontHeight = fontHeight
        shape.Angle = SdoMath.Degrees(angle)
        tShape.TextColor = color
        tShape.TextFontUnderLine = underLine

        ' Group 72 values 1 and 2 give horizontal text. Any other value makes the text vertical
        ' and reverses its line order through ExchangeMultiText.
        Select Case ConvertValue.ToInt(items.GetValueData(72, 0))
            Case 1, 2
                tShape.TextOrientation = SdoTextOrientationTypes.Horizontal
            Case Else
                tShape.TextOrientation = SdoTextOrientationTypes.Vertical
                tShape.Text = ExchangeMultiText(tShape.Text)
        End Select
        ' Group 71 picks the pin from a 3 × 3 grid: 1–3 are the top row, 4–6 the middle and 7–9
        ' the bottom, each running left, centre, right. Horizontal text also sets the horizontal
        ' alignment for the centre and right columns. Vertical text sets the vertical alignment
        ' for the middle and bottom rows. Any value outside 1–9 keeps the pin that AddText set.
        Select Case ConvertValue.ToInt(items.GetValueData(71, 0))
            Case 1
                If tShape.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                    tShape.PinType = SdoShapePinTypes.LeftTop
                Else
                    tShape.PinType = SdoShapePinTypes.LeftTop
                End If
            Case 2
                If tShape.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                    tShape.PinType = SdoShapePinTypes.CenterTop
                    tShape.TextHAligin = SdoTextHAlignTypes.中央揃え
                Else
                    tShape.PinType = SdoShapePinTypes.CenterTop
                End If
            Case 3
                If tShape.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                    tShape.PinType = SdoShapePinTypes.RightTop
                    tShape.TextHAligin = SdoTextHAlignTypes.右揃え
                Else
                    tShape.PinType = SdoShapePinTypes.RightTop
                End If
            Case 4
                If tShape.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                    tShape.PinType = SdoShapePinTypes.LeftMiddle
                Else
                    tShape.PinType = SdoShapePinTypes.LeftMiddle
                    tShape.TextVAligin = SdoTextVAlignTypes.中央揃え
                End If
            Case 5
                If tShape.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                    tShape.PinType = SdoShapePinTypes.CenterMiddle
                    tShape.TextHAligin = SdoTextHAlignTypes.中央揃え
                Else
                    tShape.PinType = SdoShapePinTypes.CenterMiddle
                    tShape.TextVAligin = SdoTextVAlignTypes.中央揃え
                End If
            Case 6
                If tShape.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                    tShape.PinType = SdoShapePinTypes.RightMiddle
                    tShape.TextHAligin = SdoTextHAlignTypes.右揃え
                Else
                    tShape.PinType = SdoShapePinTypes.RightMiddle
                    tShape.TextVAligin = SdoTextVAlignTypes.中央揃え
                End If
            Case 7
                If tShape.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                    tShape.PinType = SdoShapePinTypes.LeftBottom
                Else
                    tShape.PinType = SdoShapePinTypes.LeftBottom
                    tShape.TextVAligin = SdoTextVAlignTypes.下詰め
                End If
            Case 8
                If tShape.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                    tShape.PinType = SdoShapePinTypes.CenterBottom
                    tShape.TextHAligin = SdoTextHAlignTypes.中央揃え
                Else
                    tShape.PinType = SdoShapePinTypes.CenterBottom
                    tShape.TextVAligin = SdoTextVAlignTypes.下詰め
                End If
            Case 9
                If tShape.TextOrientation = SdoTextOrientationTypes.Horizontal Then
                    tShape.PinType = SdoShapePinTypes.RightBottom
                    tShape.TextHAligin = SdoTextHAlignTypes.右揃え
                Else
                    tShape.PinType = SdoShapePinTypes.RightBottom
                    tShape.TextVAligin = SdoTextVAlignTypes.下詰め
                End If
        End Select

        shape.Refresh()
        _loadDataRangeRect.AddMaxMin(shape.RectRegion)
    End Sub

    ''' <summary>
    ''' The argument is replaced in place. The underline flag is tested after the escapes are
    ''' stripped, because RemoveSpecialCharacter leaves "\L" in the text.
    ''' </summary>
    Protected Function RestoreMultiText(ByRef multiTexts As String) As Boolean
        multiTexts = RemoveSpecialCharacter(multiTexts)

        ' Only an upper-case "\L" sets the flag. "\l" markers are removed only when the flag is
        ' set. Example: "\Labc\l" becomes "abc" and the function returns True.
        Dim underLine As Boolean = multiTexts.IndexOf("\L") >= 0
        If underLine Then
            multiTexts = multiTexts.Replace("\L", "")
            multiTexts = multiTexts.Replace("\l", "")
        End If

        Return underLine
    End Function

    ''' <summary>
    ''' The string is rebuilt one position at a time. CheckSpecialCharacter takes i ByRef and moves
    ''' it forward over consumed escape characters, so Next continues after them.
    ''' </summary>
    Protected Function RemoveSpecialCharacter(multiTexts As String) As String
        Dim removeStr As String = ""
        For i As Integer = 0 To multiTexts.Length - 1
            removeStr = removeStr & CheckSpecialCharacter(multiTexts, i)
        Next
        Return removeStr
    End Function

    ''' <summary>
    ''' This returns what replaces the character at position: an empty string for a dropped code, a
    ''' substitute, or the character itself. It moves position to the last character it consumed.
    ''' </summary>
    Protected Function CheckSpecialCharacter(multiTexts As String, ByRef position As Integer) As String

        Dim isSpecialCharacter As Boolean = False
        Dim specialCharacter As String = ""
        ' Mid$ is 1-based, so Mid$(…, position + 2, 1) is the character right after the backslash.
        ' A backslash at the very end gives an empty string and falls into Case Else.
        If multiTexts.Substring(position, 1) = "\" Then
            isSpecialCharacter = True
            Select Case Mid$(multiTexts, position + 2, 1)
                Case "O", "o", "~", "S", "s"
                    ' The code letter is skipped, and the backslash is dropped too, because
                    ' specialCharacter stays empty.
                    position += 1
                Case "\"
                    specialCharacter = "\"
                    position += 1
                Case "{"
                    specialCharacter = "{"
                    position += 1
                Case "}"
                    specialCharacter = "}"
                    position += 1
                Case "C", "c", "F", "f", "H", "h", "T", "t", "Q", "q", "W", "w", "A", "a"
                    ' ';'まで検索
                    Dim endMark As Integer = multiTexts.IndexOf(";", position)
                    ' A code such as "\H2.5;" is dropped through its semicolon. If another
                    ' backslash comes first, as in "\Habc\P;", or there is no semicolon at all,
                    ' only the backslash is kept and scanning goes on with the next character.
                    Dim backSlash As Integer = multiTexts.IndexOf("\", position + 1)
                    If endMark < 0 OrElse (backSlash >= 0 AndAlso endMark > backSlash) Then
                        ' 不正な書式は取り込まない
                        isSpecialCharacter = False
                    Else
                        ' Position moves to the semicolon, so the For loop resumes after it.
                        position = endMark
                    End If
                Case "P", "p"
                    ' 段落マーク
                    specialCharacter = vbCrLf
                    ' A paragraph code becomes a line break. ExchangeMultiText later splits on
                    ' these line breaks.
                    position += 1
                ' Unknown codes, including \L, \l and \U, keep their backslash and their letter,
                ' so later steps can still find them.
                Case Else
                    ' 不正な書式は取り込まない
                    isSpecialCharacter = False
            End Select
        ElseIf multiTexts.Substring(position, 1) = "{" OrElse multiTexts.Substring(position, 1) = "}" Then
            ' Unescaped braces are dropped. The characters between them are kept.
            isSpecialCharacter = True
        ElseIf multiTexts.Substring(position, 1) = "^" Then
            ' Only the caret is dropped; the character after it stays.
            isSpecialCharacter = True
        End If

        If Not isSpecialCharacter Then
            specialCharacter = multiTexts.Substring(position, 1)
        End If

        Return specialCharacter
    End Function

    ''' <summary>
    ''' The ByRef argument is only read, and the cleaned text is returned. The upper-case forms of
    ''' the code are removed first, then the lower-case forms. Each is tried from the braced form
    ''' with a semicolon down to the bare backslash form without one.
    ''' </summary>
    Protected Function ReplaceBrankMultiTextValue(ByRef multiTexts As String, formatString As String, Optional formatStringHeightMagnification As String = "") As String

        Dim multiText As String = multiTexts
        ' 項目置換書式
        ' "{\"格式文字列＊";"を削除
        Dim exchangeFmt As String = multiText
        ' With RegexOptions.Singleline, the greedy .* also spans line breaks. A match therefore
        ' runs from the code to the last terminator that can follow it anywhere in the string.
        multiText = Regex.Replace(exchangeFmt, "{\\" & formatString.ToUpper() & "\d*.*" & formatStringHeightMagnification & ";", "", RegexOptions.Singleline)
        exchangeFmt = multiText
        multiText = Regex.Replace(exchangeFmt, "{\\" & formatString.ToUpper() & "\d*" & formatStringHeightMagnification & ";", "", RegexOptions.Singleline)
        exchangeFmt = multiText
        multiText = Regex.Replace(exchangeFmt, "\\" & formatString.ToUpper() & "\d*.*" & formatStringHeightMagnification & ";", "", RegexOptions.Singleline)
        exchangeFmt = multiText
        multiText = Regex.Replace(exchangeFmt, "\\" & formatString.ToUpper() & "\d*" & formatStringHeightMagnification & ";", "", RegexOptions.Singleline)
        ' These patterns have no semicolon. With an empty formatStringHeightMagnification, the .*
        ' form removes everything from the code to the end of the text.
        multiText = Regex.Replace(multiText, "\\" & formatString.ToUpper() & "\d*.*" & formatStringHeightMagnification, "", RegexOptions.Singleline)
        multiText = Regex.Replace(multiText, "\\" & formatString.ToUpper() & "\d*" & formatStringHeightMagnification, "", RegexOptions.Singleline)

        exchangeFmt = multiText
        multiText = Regex.Replace(exchangeFmt, "{\\" & formatString.ToLower() & "\d*.*" & formatStringHeightMagnification & ";", "", RegexOptions.Singleline)
        exchangeFmt = multiText
        multiText = Regex.Replace(exchangeFmt, "{\\" & formatString.ToLower() & "\d*" & formatStringHeightMagnification & ";", "", RegexOptions.Singleline)
        exchangeFmt = multiText
        multiText = Regex.Replace(exchangeFmt, "\\" & formatString.ToLower() & "\d*.*" & formatStringHeightMagnification & ";", "", RegexOptions.Singleline)
        exchangeFmt = multiText
        multiText = Regex.Replace(exchangeFmt, "\\" & formatString.ToLower() & "\d*" & formatStringHeightMagnification & ";", "", RegexOptions.Singleline)
        multiText = Regex.Replace(multiText, "\\" & formatString.ToLower() & "\d*.*" & formatStringHeightMagnification, "", RegexOptions.Singleline)
        multiText = Regex.Replace(multiText, "\\" & formatString.ToLower() & "\d*" & formatStringHeightMagnification, "", RegexOptions.Singleline)

        Return multiText
    End Function

    ''' <summary>
    ''' \D* matches any run of non-digits, including semicolons. Example: "\Farial;ab" loses
    ''' "\Farial;", and "ab" is left.
    ''' </summary>
    Protected Function ReplaceBrankMultiTextString(ByRef multiTexts As String, formatString As String) As String

        Dim multiText As String = multiTexts
        ' 文字列書式
        ' "{\"格式文字列＊";"を削除
        multiText = Regex.Replace(multiText, "{\\" & formatString.ToUpper() & "\D*;", "", RegexOptions.Singleline)
        ' "\"格式文字列＊";"を削除
        multiText = Regex.Replace(multiText, "\\" & formatString.ToUpper() & "\D*;", "", RegexOptions.Singleline)
        ' "\"格式文字列＊を削除
        multiText = Regex.Replace(multiText, "\\" & formatString.ToUpper() & "\D*", "", RegexOptions.Singleline)

        '{\"格式文字列＊";"を削除
        multiText = Regex.Replace(multiText, "{\\" & formatString.ToLower() & "\D*;", "", RegexOptions.Singleline)
        ' "\"格式文字列＊";"を削除
        multiText = Regex.Replace(multiText, "\\" & formatString.ToLower() & "\D*;", "", RegexOptions.Singleline)
        ' "\"格式文字列＊を削除
        multiText = Regex.Replace(multiText, "\\" & formatString.ToLower() & "\D*", "", RegexOptions.Singleline)

        Return multiText
    End Function

    ''' <summary>
    ''' This reverses the order of the lines and keeps the text within each line. Example: "a", "b",
    ''' "c" separated by vbCrLf become "c", "b", "a". Text with no line break comes back unchanged.
    ''' </summary>
    Protected Function ExchangeMultiText(ByRef multiTexts As String) As String
        Dim exchangeText As String = multiTexts
        ' Split always returns at least one element, so taking the last index is valid even for an
        ' empty string.
        Dim dim1items As String() = Split(exchangeText, vbCrLf)
        exchangeText = dim1items(dim1items.Length - 1)
        For i As Integer = dim1items.Length - 2 To 0 Step -1
            exchangeText = exchangeText & vbCrLf & dim1items(i)
        Next
        Return exchangeText
    End Function

    ''' <summary>
    ''' オブジェクト情報(画像)をLoadする
    ''' </summary>
    ''' <param name="directDXFStream">DirectDXFStreamオブジェクト</param>
    ''' <param name="layerObj">配置するレイヤのオブジェクト</param>
    ''' <param name="lineStyle">対象となる線のスタイル</param>
    ''' <param name="color">対象となる色</param>
    ''' <param name="blockMode">ブロックを読み込み中かを示すフラグ</param>
    Protected Sub LoadObjectImage(ByVal directDXFStream As DirectDXFStream, ByVal layerObj As SdoLayer, ByVal lineStyle As DashStyle, ByVal color As Color, _
                                  ByVal blockMode As Boolean, ByVal blockBaseX As Double, ByVal blockBaseY As Double, _
                                  ByVal insertBaseX As Double, ByVal insertBaseY As Double, ByVal insertScaleX As Double, ByVal insertScaleY As Double, ByVal insertAngle As Double)

        ' The position comes from groups 10 and 20. The width is the length of the (11, 21) vector
        ' times group 13, and the height is the length of the (12, 22) vector times group 23.
        ' Example: (1, 0) with group 13 at 640 gives a width of 640.
        Dim items As DirectDXFStreamItems = directDXFStream.Items
        Dim x As Double = Val(items.GetValueData(10, 0))
        Dim y As Double = Val(items.GetValueData(20, 0))
        Dim imagePoint As New SdoPoint(x, y)
        Dim scaleX As Double = Val(items.GetValueData(13, 0))
        Dim scaleY As Double = Val(items.GetValueData(23, 0))
        Dim rectX As Double = Val(items.GetValueData(11, 0))
        Dim rectY As Double = Val(items.GetValueData(21, 0))
        Dim width As Double = Math.Sqrt(rectX * rectX + rectY * rectY) * scaleX
        Dim rectX2 As Double = Val(items.GetValueData(12, 0))
        Dim rectY2 As Double = Val(items.GetValueData(22, 0))
        Dim height As Double = Math.Sqrt(rectX2 * rectX2 + rectY2 * rectY2) * scaleY
        Dim imageSize As New SdoSize(width, height)
        ' The angle is the direction of the (11, 21) vector in degrees. Example: (0, 1) gives 90.
        Dim angle As Double = SdoMath.RepairDegrees(SdoMath.Degrees(Math.Atan2(rectY, rectX)))
        ' Group 340 is read as a hexadecimal handle and compared with the group 5 handle of each
        ' IMAGEDEF item.
        Dim referenceId As Integer = CInt("&H" & items.GetValueData(340, 0))
        ' The search runs from the first IMAGEDEF and stops at the first item with another name.
        ' If nothing matches, imageDefName stays empty. The search moves SelectedIndex, but the
        ' colors and line style were already resolved by LoadObject.
        Dim imageDefIndex As Integer = items.FindName("IMAGEDEF", 0)
        Dim imageDefName As String = ""
        For i As Integer = imageDefIndex To items.Count - 1
            items.SelectedIndex = i
            If items.Name <> "IMAGEDEF" Then Exit For
            If CInt("&H" & items.GetValueData(5, 0)) = referenceId Then
                imageDefName = items.GetValueData(1, 0)
                Exit For
            End If
        Next
        ' An empty name gives an empty path, and CreateImageData then uses a placeholder.
        Dim imagePath As String = GetImagePath(directDXFStream.LoadFileName, imageDefName)
        Dim loadImage As Image = CreateImageData(imagePath)

        Dim shape As SdoShape = _shapes.AddImage(imagePoint, imageSize, loadImage, layerObj.Key)
        shape.Angle = angle
        shape.Refresh()
        _loadDataRangeRect.AddMaxMin(shape.RectRegion)

    End Sub

    ''' <summary>
    ''' A path that exists is used as given. Otherwise the name is combined with the DXF file's
    ''' folder, and if that file does not exist either, the result is empty. Path.Combine returns
    ''' filePath unchanged when filePath is rooted.
    ''' </summary>
    Protected Function GetImagePath(ByVal dxfFilePath As String, ByVal filePath As String) As String
        Dim imagePath As String = filePath
        If filePath.Length > 0 AndAlso Not File.Exists(imagePath) Then
            ' 指定されたファイルがない場合は、DXFファイルのパス上の画像を探して見る
            imagePath = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(dxfFilePath), filePath)
            If Not File.Exists(imagePath) Then
                ' ファイルが無い
                imagePath = ""
            End If

        End If

        Return imagePath
    End Function

    Protected Function CreateImageData(ByVal imagePath As String) As System.Drawing.Image
        Dim restoreFlg As Boolean = False
        Dim imageData As Image = Nothing
        If imagePath.Length > 0 Then
            Try
                ' The loaded bitmap is copied and then disposed, so the returned image does not
                ' keep the file open.
                Dim bmpTemp As New Drawing.Bitmap(imagePath)
                imageData = New Bitmap(CType(bmpTemp, Image))
                bmpTemp.Dispose()
                restoreFlg = True
            Catch ex As Exception
            End Try
        End If
        ' An empty path or any load failure gives a 16×16 black bitmap instead, so AddImage always
        ' receives an image.
        If Not restoreFlg Then
            imageData = New Drawing.Bitmap(16, 16)
            Dim g As Graphics = Graphics.FromImage(imageData)
            g.Clear(Color.Black)
            g.Dispose()
        End If

        Return imageData
    End Function

End Class
