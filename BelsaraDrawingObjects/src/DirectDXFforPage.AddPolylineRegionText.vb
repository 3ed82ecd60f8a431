' Writes DXF entity records for page shapes into a shared item list: open or closed polylines,
' closed regions, and text. Every writer sets the list's SelectedIndex to EntitiesIndex, adds a
' named record there, appends group-code/value pairs, then advances EntitiesIndex, so successive
' calls land in order. Handles come from HandleNumber only when HandleEnable is set, and AcDb
' subclass markers are added only when AutoCADR13J is set. A polyline is a POLYLINE header, one
' VERTEX per WorkDatas point and a closing SEQEND. Text with line breaks becomes MTEXT, whose
' content is escaped by ProcessesMultiText; other text goes to a separate single-line writer.
Imports System.Globalization

Partial Public Class DirectDXFforPage

    '-------------------------------------------------------------------------------
    '   指定されたレイヤデータ(LayerObj)を　ＤＸＦファイル用テキストに変換
    '   Voids the add entities polygon line(ByRef directDXFAddDatas As DirectDXFAddDatas, ByRef shape As SdoShape)
    '  Added by 自動 to explain 21/01/09
    '---------------------------------------------------------------------------
    Protected Sub AddEntitiesPolyLine(ByRef directDXFAddDatas As DirectDXFAddDatas, ByRef shape As SdoShape)
        ' Emits one POLYLINE header, one VERTEX per point and one SEQEND. Each of the three record
        ' kinds repeats the shape's layer, line type and color.
        Dim lineStyle As System.Drawing.Drawing2D.DashStyle
        Dim lineColor As System.Drawing.Color

        lineStyle = shape.LineStyle
        lineColor = shape.LineColor

        ' Drives group 70 of the header: 1 marks the polyline closed and 0 leaves it open, so a
        ' closed shape's last vertex is joined back to its first without repeating the first
        ' point.
        Dim isRegion As Boolean = shape.Closed

        '     データセット
        directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
        '--------------------------------------
        '      始点
        '--------------------------------------
        directDXFAddDatas.DirectDXF.Items.Add("POLYLINE", directDXFAddDatas.EntitiesIndex)

        ' Each record takes the current handle as hex and then bumps the counter, e.g.
        ' HandleNumber 255 writes "FF" and leaves 256. A polyline with n points uses n+2 handles.
        If directDXFAddDatas.HandleEnable Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
            directDXFAddDatas.HandleNumber += 1
        End If

        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
        End If

        ' The layer name comes from the DirectDXFLayerDatas stored in the shape's Layer.Tag. The
        ' cast throws if Tag holds another type.
        directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
        directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(lineStyle))
        ' The color index is right-aligned in a six-character field: index 7 becomes "     7".
        directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(lineColor), 6))

        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDb2dPolyline")
        End If
        ' Group 66 = 1 says vertex records follow. The header's 10/20/30 point is the DXF dummy
        ' point and is always zero; the real coordinates are on the vertices.
        directDXFAddDatas.DirectDXF.Items.ValueAdd(66, "1")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(10, "0.0")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(20, "0.0")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(70, If(isRegion, 1, 0))

        ' Moves past the header so the first VERTEX is inserted after it, not in front of it.
        directDXFAddDatas.EntitiesIndex += 1
        '---------------------
        '       通常の印形
        '---------------------
        For i As Int32 = 0 To shape.WorkDatas.Count - 1

            directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
            directDXFAddDatas.DirectDXF.Items.Add("VERTEX", directDXFAddDatas.EntitiesIndex)

            If directDXFAddDatas.HandleEnable Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
                directDXFAddDatas.HandleNumber += 1
            End If
            If directDXFAddDatas.AutoCADR13J Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
            End If
            directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)

            directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(lineStyle))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(lineColor), 6))

            If directDXFAddDatas.AutoCADR13J Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbVertex")
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDb2dVertex")
            End If
            ' Coordinates are formatted with the class's _cultureInfo, not the thread culture, so
            ' the decimal separator does not change with the user's locale; Z is always written as
            ' 0.
            directDXFAddDatas.DirectDXF.Items.ValueAdd(10, shape.WorkDatas.Item(i).X.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(20, shape.WorkDatas.Item(i).Y.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")

            directDXFAddDatas.EntitiesIndex += 1

        Next

        '--------------------
        '      終了
        '--------------------
        directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
        ' SEQEND ends the vertex run. It takes its own handle, layer, line type and color like the
        ' other records.
        directDXFAddDatas.DirectDXF.Items.Add("SEQEND", directDXFAddDatas.EntitiesIndex)

        If directDXFAddDatas.HandleEnable Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
            directDXFAddDatas.HandleNumber += 1
        End If

        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
        End If
        directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)

        directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(lineStyle))
        directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(lineColor), 6))

        ' Leaves EntitiesIndex just past SEQEND, ready for the next entity writer.
        directDXFAddDatas.EntitiesIndex += 1
    End Sub

    '-------------------------------------------------------------------------------
    '   指定されたレイヤデータ(LayerObj)を　ＤＸＦファイル用テキストに変換
    '   Voids the add entities region(ByRef directDXFAddDatas As DirectDXFAddDatas, ByRef shape As SdoShape)
    '  Added by 自動 to explain 21/01/09
    '---------------------------------------------------------------------------
    Protected Sub AddEntitiesRegion(ByRef directDXFAddDatas As DirectDXFAddDatas, ByRef shape As SdoShape)
        ' Same record sequence as AddEntitiesPolyLine, but the closed flag is forced on. A region
        ' is therefore always written as a closed POLYLINE, whatever shape.Closed says.
        Dim lineStyle As System.Drawing.Drawing2D.DashStyle
        Dim lineColor As System.Drawing.Color

        lineStyle = shape.LineStyle
        lineColor = shape.LineColor

        ' Fixed True makes group 70 below always 1, e.g. a three-point shape gives a triangle
        ' rather than an open two-segment line.
        Dim isRegion As Boolean = True

        '     データセット
        directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
        '--------------------------------------
        '      始点
        '--------------------------------------
        directDXFAddDatas.DirectDXF.Items.Add("POLYLINE", directDXFAddDatas.EntitiesIndex)

        If directDXFAddDatas.HandleEnable Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
            directDXFAddDatas.HandleNumber += 1
        End If

        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
        End If

        directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
        directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(lineStyle))
        directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(lineColor), 6))

        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDb2dPolyline")
        End If
        directDXFAddDatas.DirectDXF.Items.ValueAdd(66, "1")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(10, "0.0")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(20, "0.0")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")
        ' Unlike AddEntitiesPolyLine, this is never 0.
        directDXFAddDatas.DirectDXF.Items.ValueAdd(70, If(isRegion, 1, 0))

        directDXFAddDatas.EntitiesIndex += 1
        '---------------------
        '       通常の印形
        '---------------------
        For i As Int32 = 0 To shape.WorkDatas.Count - 1

            directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
            directDXFAddDatas.DirectDXF.Items.Add("VERTEX", directDXFAddDatas.EntitiesIndex)

            If directDXFAddDatas.HandleEnable Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
                directDXFAddDatas.HandleNumber += 1
            End If
            If directDXFAddDatas.AutoCADR13J Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
            End If
            directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)


            directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(lineStyle))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(lineColor), 6))

            If directDXFAddDatas.AutoCADR13J Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbVertex")
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDb2dVertex")
            End If


            directDXFAddDatas.DirectDXF.Items.ValueAdd(10, shape.WorkDatas.Item(i).X.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(20, shape.WorkDatas.Item(i).Y.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")

            directDXFAddDatas.EntitiesIndex += 1

        Next

        '--------------------
        '      終了
        '--------------------
        directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
        directDXFAddDatas.DirectDXF.Items.Add("SEQEND", directDXFAddDatas.EntitiesIndex)

        If directDXFAddDatas.HandleEnable Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
            directDXFAddDatas.HandleNumber += 1
        End If

        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
        End If
        directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)


        directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(lineStyle))
        directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(lineColor), 6))

        directDXFAddDatas.EntitiesIndex += 1

    End Sub

    '-----------------------------------------------------------------------
    '       文章の要素をＤＸＦ出力
    '-----------------------------------------------------------------------
    '  Added by 自動 to explain 21/01/09
    '---------------------------------------------------------------------------
    Protected Sub AddEntitiesText(ByRef directDXFAddDatas As DirectDXFAddDatas, ByRef shape As SdoShape, ByVal dirextDXFStyleType As DirextDXFTextStyleName)
        ' The shape must be an SdoTextShape or the cast throws. Only a CRLF pair picks the MTEXT
        ' path: "A" & vbCrLf & "B" goes to MTEXT, and text with a lone line feed goes to the
        ' single-line writer.
        Dim strText = CType(shape, SdoTextShape).Text

        If strText.IndexOf(vbCrLf) >= 0 Then
            AddEntitiesTextOfMText(directDXFAddDatas, shape, dirextDXFStyleType)
        Else
            AddEntitiesTextOfText(directDXFAddDatas, shape, dirextDXFStyleType)
        End If

        ' ラインの追加
        AddEntitiesTextOfOutFrame(directDXFAddDatas, shape)
        ' Runs after the frame writer, which runs after whichever text writer was chosen, so the
        ' file holds text, frame and drawer-line records in that order.
        AddEntitiesTextOfTextDrawerLine(directDXFAddDatas, shape)
    End Sub
    '-----------------------------------------------------------------------
    '       文章の要素をＤＸＦ出力(MText)
    '-----------------------------------------------------------------------
    '  Added by 自動 to explain 21/01/09
    '---------------------------------------------------------------------------
    Protected Sub AddEntitiesTextOfMText(ByRef directDXFAddDatas As DirectDXFAddDatas, ByRef shape As SdoShape, ByVal dirextDXFStyleType As DirextDXFTextStyleName)
        ' Writes one MTEXT record. The anchor point and attachment code (group 71) come from the
        ' orientation, the alignment and the pin row or column. The anchor is then rotated with
        ' the shape.
        Dim textSize As Double
        Dim cTextObj As SdoTextShape = CType(shape, SdoTextShape)
        Dim strText As String


        '             データセットとテキスト部品の始点
        '--------------------------------------
        directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
        ' No line type (group 6) is written here. The color comes from TextColor, not LineColor.
        directDXFAddDatas.DirectDXF.Items.Add("MTEXT", directDXFAddDatas.EntitiesIndex)
        If directDXFAddDatas.HandleEnable Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
            directDXFAddDatas.HandleNumber += 1
        End If
        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
        End If

        directDXFAddDatas.DirectDXF.Items.ValueAdd(8, CType(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)

        directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(cTextObj.TextColor), 6))

        '-------------------------
        '     AutoCAD R13J
        '-------------------------
        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbMText")
        End If
        '-------------------------------------
        Dim PinPoint As New SdoPoint
        ' iNum and iType hold the MTEXT attachment point, 1 to 9, read row by row from top-left to
        ' bottom-right.
        Dim iNum As Int32
        Dim iType As Int32
        Dim iType2 As Integer
        Dim iSpline As Integer
        ' 方向
        If cTextObj.TextOrientation = SdoTextOrientationTypes.Horizontal Then
            ' Horizontal text starts from the box's left-bottom corner. The horizontal alignment
            ' picks the column and shifts X by 0, W/2 or W. The pin's row picks the row and shifts
            ' Y by H, H/2 or 0. Example: center-aligned with a LeftMiddle pin moves the anchor to
            ' (X+W/2, Y+H/2) with code 5.
            PinPoint = shape.GetLeftBottomPoint()
            ' Code 1 remains if the alignment or the pin type matches no case; the anchor then
            ' stays at the unshifted corner.
            iNum = 1
            ' ボックス内の上下左右の文字の座標
            Select Case cTextObj.TextHAligin
                Case SdoTextHAlignTypes.左揃え
                    Select Case cTextObj.PinType
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                            PinPoint.Y = PinPoint.Y + cTextObj.Height
                            iNum = 1
                        Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                            PinPoint.Y = PinPoint.Y + (cTextObj.Height / 2)
                            iNum = 4
                        Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                            iNum = 7
                    End Select
                Case SdoTextHAlignTypes.中央揃え
                    PinPoint.X = PinPoint.X + (cTextObj.Width / 2)
                    Select Case cTextObj.PinType
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                            PinPoint.Y = PinPoint.Y + cTextObj.Height
                            iNum = 2
                        Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                            PinPoint.Y = PinPoint.Y + (cTextObj.Height / 2)
                            iNum = 5
                        Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                            iNum = 8
                    End Select
                Case SdoTextHAlignTypes.右揃え
                    PinPoint.X = PinPoint.X + cTextObj.Width
                    Select Case cTextObj.PinType
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.CenterTop, SdoShapePinTypes.RightTop
                            PinPoint.Y = PinPoint.Y + cTextObj.Height
                            iNum = 3
                        Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.RightMiddle
                            PinPoint.Y = PinPoint.Y + (cTextObj.Height / 2)
                            iNum = 6
                        Case SdoShapePinTypes.LeftBottom, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightBottom
                            iNum = 9
                    End Select
            End Select

            ' Rotates the anchor about shape.Pin by the shape's angle, converted to radians, so
            ' the anchor follows the rotated box.
            PinPoint = SdoTools.GetRotationPoint(PinPoint, shape.Pin, SdoMath.Radians(shape.Angle))

            '                      座標
            '------------------------------------------------------
            directDXFAddDatas.DirectDXF.Items.ValueAdd(10, PinPoint.X.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(20, PinPoint.Y.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")
            '文字位置を指定する
            directDXFAddDatas.DirectDXF.Items.ValueAdd(71, iNum.ToString(_cultureInfo))
            ' Group 72 = 1 is left-to-right drawing.
            iSpline = 1
            '描画方向
            directDXFAddDatas.DirectDXF.Items.ValueAdd(72, iSpline.ToString(_cultureInfo))
        Else
            ' Vertical text swaps roles with the horizontal case. The vertical alignment picks the
            ' row and shifts Y. The pin's column picks the column and shifts X. Example: 中央揃え with
            ' a RightTop pin gives (X+W, Y+H/2) and code 6.
            PinPoint = shape.GetLeftBottomPoint()
            iType = 1
            Select Case cTextObj.TextVAligin
                Case SdoTextVAlignTypes.上詰め
                    PinPoint.Y = PinPoint.Y + cTextObj.Height
                    Select Case cTextObj.PinType
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                            iType = 1
                        Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                            PinPoint.X = PinPoint.X + (cTextObj.Width / 2)
                            iType = 2
                        Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                            PinPoint.X = PinPoint.X + cTextObj.Width
                            iType = 3
                    End Select
                Case SdoTextVAlignTypes.中央揃え
                    PinPoint.Y = PinPoint.Y + (cTextObj.Height / 2)
                    Select Case cTextObj.PinType
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                            iType = 4
                        Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                            PinPoint.X = PinPoint.X + (cTextObj.Width / 2)
                            iType = 5
                        Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                            PinPoint.X = PinPoint.X + cTextObj.Width
                            iType = 6
                    End Select
                Case SdoTextVAlignTypes.下詰め
                    Select Case cTextObj.PinType
                        Case SdoShapePinTypes.LeftTop, SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.LeftBottom
                            iType = 7
                        Case SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterMiddle, SdoShapePinTypes.CenterBottom
                            PinPoint.X = PinPoint.X + (cTextObj.Width / 2)
                            iType = 8
                        Case SdoShapePinTypes.RightTop, SdoShapePinTypes.RightMiddle, SdoShapePinTypes.RightBottom
                            PinPoint.X = PinPoint.X + cTextObj.Width
                            iType = 9
                    End Select
            End Select

            ' Same rotation about the pin as the horizontal case.
            PinPoint = SdoTools.GetRotationPoint(PinPoint, shape.Pin, SdoMath.Radians(shape.Angle))

            ' Spline Item
            '--------------------------------------
            directDXFAddDatas.DirectDXF.Items.ValueAdd(10, PinPoint.X.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(20, PinPoint.Y.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")
            directDXFAddDatas.DirectDXF.Items.ValueAdd(71, iType.ToString(_cultureInfo))

            ' 描画方向
            iType2 = 3
            ' Group 72 = 3 is top-to-bottom drawing, used for vertical text.
            directDXFAddDatas.DirectDXF.Items.ValueAdd(72, iType2.ToString(_cultureInfo))
            '-----------------------------------
        End If
        ' Font Size
        textSize = cTextObj.TextFontHeight
        ' Group 40 is the character height taken from TextFontHeight. Group 41 (reference width)
        ' is written as 0.
        directDXFAddDatas.DirectDXF.Items.ValueAdd(40, textSize.ToString(_cultureInfo))
        directDXFAddDatas.DirectDXF.Items.ValueAdd(41, "0")

        strText = ProcessesMultiText(cTextObj)
        ' MTEXT content longer than 250 characters is split. Full 250-character pieces go out as
        ' group 3 and the remainder as the final group 1. Example: 600 characters give two group-3
        ' pieces of 250 and a group 1 of 100. Exactly 250 characters give a single group 1.
        While strText.Length > 250
            directDXFAddDatas.DirectDXF.Items.ValueAdd(3, strText.Substring(0, 250))
            strText = strText.Substring(250)
        End While
        directDXFAddDatas.DirectDXF.Items.ValueAdd(1, strText)

        ' The style name matches the orientation, so vertical text points at the vertical style.
        directDXFAddDatas.DirectDXF.Items.ValueAdd(7, If(cTextObj.TextOrientation = SdoTextOrientationTypes.Horizontal, dirextDXFStyleType.HorizontalName, dirextDXFStyleType.VerticalName))
        ' Group 50 is the rotation, passed in degrees as stored on the shape. Group 44 sets a 0.9
        ' line-spacing factor.
        directDXFAddDatas.DirectDXF.Items.ValueAdd(50, shape.Angle.ToString(_cultureInfo))
        directDXFAddDatas.DirectDXF.Items.ValueAdd(44, "0.9")

    End Sub

    '-------------------------------------------------------------------------------
    '   テキストの中身のフィードバック
    '   Function the processes multi text(ByVal textshapeObj As SdoTextShape) As String
    '  Added by 自動 to explain 21/01/09
    '---------------------------------------------------------------------------
    Protected Function ProcessesMultiText(ByVal textshapeObj As SdoTextShape) As String
        ' Turns raw text into MTEXT content: escapes the MTEXT control characters, applies the
        ' vertical-text exchange, converts line breaks and prefixes underlining.
        Dim strText = textshapeObj.Text

        ' Backslashes must be doubled before the braces are escaped. In the other order, the
        ' backslash added for "{" would be doubled to "\\{" and the brace would stop being
        ' literal. Example: "a{b" becomes "a\{b".
        strText = strText.Replace("\", "\\")
        strText = strText.Replace("{", "\{")
        strText = strText.Replace("}", "\}")

        If textshapeObj.TextOrientation = SdoTextOrientationTypes.Vertical Then
            ' The exchange runs on already-escaped text but before CRLF becomes \P, so it still
            ' sees the real line breaks.
            strText = ExchangeMultiText(strText)
        End If

        ' Runs after backslash escaping so the inserted paragraph code is not doubled: "A" &
        ' vbCrLf & "B" becomes "A\PB".
        strText = strText.Replace(vbCrLf, "\P")

        ' A leading \L turns underlining on for the whole content.
        If textshapeObj.TextFontUnderLine = True Then strText = "\L" & strText

        Return strText

    End Function

End Class
