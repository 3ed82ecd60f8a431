' Writes the page's shapes into the DXF item list held by a DirectDXFAddDatas, and adds text
' styles to its STYLE table. AddEntities finds the ENDSEC of the ENTITIES section and stores that
' position in EntitiesIndex. It then passes each shape to a writer for its type. Each writer
' places its records at EntitiesIndex and then advances it, so records stay in shape order ahead
' of ENDSEC. The same DirectDXFAddDatas carries HandleNumber, which each record uses up when
' HandleEnable is set, and the AutoCADR13J switch that adds subclass markers (group 100).
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class DirectDXFforPage

#Region "Shared Member Variables"


#End Region

#Region "Protected Methods"

    '''-------------------------------------------------------------------------------
    ''' <summary>
    '''     文字スタイルの追加
    ''' </summary>
    ''' <param name="directDXFAddDatas"></param>
    ''' <param name="appendStyleName"></param>
    ''' <param name="standardFlagValue"></param>
    ''' <returns></returns>
    '''-------------------------------------------------------------------------------
    Protected Function AddStyleOfText(ByRef directDXFAddDatas As DirectDXFAddDatas, _
                                      ByVal appendStyleName As String, _
                                      ByVal standardFlagValue As DirectDXFConstants.DirextDXFTextStyleType) As String

        ' Adds a STYLE record at the end of the STYLE table under a name not yet used there, and
        ' returns that name. If SetItemsSelectedIndex finds no TABLE/STYLE entry, the result stays
        ' an empty string and nothing is written.
        Dim pStyleIndex As Integer
        Dim nameIndex As Integer
        Dim originalIndex As Integer
        Dim nameList As Dictionary(Of String, Integer)
        Dim originalName As String

        AddStyleOfText = ""
        With directDXFAddDatas
            ' A negative result means there is no STYLE table, and the whole body is skipped.
            pStyleIndex = SetItemsSelectedIndex(.DirectDXF.Items, "TABLE", "STYLE")
            nameIndex = 0
            If pStyleIndex >= 0 Then
                originalName = ""
                originalIndex = pStyleIndex
                nameList = New Dictionary(Of String, Integer)
                ' Collects the upper-cased group 2 names of existing STYLE records, keeping the
                ' first position of each name. The scan stops at ENDTAB, whose index then becomes
                ' the insertion point.
                For nameIndex = pStyleIndex + 1 To .DirectDXF.Items.Count - 1
                    .DirectDXF.Items.SelectedIndex = nameIndex
                    Select Case .DirectDXF.Items.Name
                        Case "ENDTAB"
                            pStyleIndex = nameIndex
                            Exit For
                        Case "STYLE"
                            originalName = UCase(.DirectDXF.Items.GetValueData(2, 0))
                            If Not nameList.ContainsKey(originalName) Then
                                nameList.Add(originalName, nameIndex)
                            End If
                    End Select
                Next

                ' Names are compared upper-cased, so uniqueness ignores case. Suffixes start at 2:
                ' if "STD" and "std2" exist, the loop tries "STD2" and returns "STD3".
                originalName = appendStyleName
                AddStyleOfText = originalName
                nameIndex = 2
                While nameList.ContainsKey(UCase(AddStyleOfText))
                    AddStyleOfText = originalName & CStr(nameIndex)
                    nameIndex = nameIndex + 1
                End While
                ' The placeholder value is never read; the entry only makes nameList.Count include
                ' the new style for the table's count below.
                Call nameList.Add(UCase(AddStyleOfText), 0)

                ' Add
                .DirectDXF.Items.SelectedIndex = pStyleIndex
                ' The new record goes at the ENDTAB position found above, so it is the last style
                ' in the table.
                Call .DirectDXF.Items.Add("STYLE", pStyleIndex)

                ' The handle is written in hexadecimal (HandleNumber 255 gives "FF") and then
                ' incremented, so each record gets its own handle.
                If .HandleEnable Then
                    ' Add Handle
                    Call .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If

                If .AutoCADR13J Then
                    Call .DirectDXF.Items.ValueAdd(100, "AcDbSymbolTableRecord")
                    Call .DirectDXF.Items.ValueAdd(100, "AcDbTextStyleTableRecord")
                End If

                ' DXF style groups: 2 name, 70 flags, 40 fixed height (0 means not fixed), 41
                ' width factor, 50 oblique angle, 71 generation flags, 42 last height used, 3 font
                ' file, 4 big font file.
                Call .DirectDXF.Items.ValueAdd(2, AddStyleOfText)
                Call .DirectDXF.Items.ValueAdd(70, CStr(standardFlagValue))
                Call .DirectDXF.Items.ValueAdd(40, "0.0")
                Call .DirectDXF.Items.ValueAdd(41, "1.0")
                Call .DirectDXF.Items.ValueAdd(50, "0.0")
                Call .DirectDXF.Items.ValueAdd(71, "     0")
                Call .DirectDXF.Items.ValueAdd(42, "0.0")
                Call .DirectDXF.Items.ValueAdd(3, "TXT")
                Call .DirectDXF.Items.ValueAdd(4, "BIGFONT")

                ' Returns to the TABLE record and rewrites its group 70, the entry count,
                ' right-aligned in six characters: 3 names give "     3" and 12 give "    12".
                .DirectDXF.Items.SelectedIndex = originalIndex
                Call .DirectDXF.Items.SetValueData(70, 0, Right(Space(5) & nameList.Count, 6))
            End If
        End With

    End Function

    '''-------------------------------------------------------------------------------
    ''' <summary>
    '''     図形の出力
    ''' </summary>
    ''' <param name="directDXFAddDatas"></param>
    ''' <param name="dirextDXFStyleType"></param>
    '''-------------------------------------------------------------------------------
    Protected Sub AddEntities(ByRef directDXFAddDatas As DirectDXFAddDatas, _
                              ByVal dirextDXFStyleType As DirextDXFTextStyleName)

        Dim number As Integer
        Dim imageInfo As Dictionary(Of String, Boolean)
        Dim embedInfo As Dictionary(Of String, Boolean)
        Dim lineColor As System.Drawing.Color
        Dim lineType As System.Drawing.Drawing2D.DashStyle
        Dim lineWidth As Boolean
        Dim shape As SdoShape

        With directDXFAddDatas
            ' A negative result means there is no ENTITIES section, and then no shape is written.
            .EntitiesIndex = SetItemsSelectedIndex(.DirectDXF.Items, "SECTION", "ENTITIES")
            If .EntitiesIndex >= 0 Then
                ' ENDSECのインデックスを取得
                For number = .EntitiesIndex + 1 To .DirectDXF.Items.Count - 1
                    .DirectDXF.Items.SelectedIndex = number
                    If .DirectDXF.Items.Name = "ENDSEC" Then
                        ' EntitiesIndex becomes the ENDSEC position where the writers place
                        ' records. If no ENDSEC follows, it keeps the index returned for the
                        ' section header.
                        .EntitiesIndex = number
                        Exit For
                    End If
                Next

                ' Both dictionaries are created once per call and passed to every AddEntitiesImage
                ' call, so entries added there carry over between the images of this page.
                imageInfo = New Dictionary(Of String, Boolean)
                embedInfo = New Dictionary(Of String, Boolean)
                For Each shape In _shapes
                    lineType = System.Drawing.Drawing2D.DashStyle.Solid
                    lineColor = Color.Empty
                    lineWidth = False

                    ' Shape types not listed here produce no output. The two types in the second
                    ' case share the rectangle writer, and the three types in the polyline case
                    ' share AddEntitiesPolyLine.
                    Select Case shape.ShapeType
                        Case SdoShapeTypes.線分
                            Call AddEntitiesLine(directDXFAddDatas, shape)
                        Case SdoShapeTypes.長方形, SdoShapeTypes.楕円
                            Call AddEntitiesRectangle(directDXFAddDatas, shape)
                        Case SdoShapeTypes.円
                            Call AddEntitiesCircle(directDXFAddDatas, shape)
                        Case SdoShapeTypes.円弧
                            Call AddEntitiesArc(directDXFAddDatas, shape)
                        Case SdoShapeTypes.スプライン, SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン
                            Call AddEntitiesPolyLine(directDXFAddDatas, shape)
                        Case SdoShapeTypes.領域
                            Call AddEntitiesRegion(directDXFAddDatas, shape)
                        Case SdoShapeTypes.テキスト
                            ' Only text shapes receive the style-name argument.
                            Call AddEntitiesText(directDXFAddDatas, shape, dirextDXFStyleType)
                        Case SdoShapeTypes.イメージ
                            Call AddEntitiesImage(directDXFAddDatas, shape, imageInfo, embedInfo)
                    End Select
                Next
            End If
        End With

    End Sub

    '''-------------------------------------------------------------------------------
    ''' <summary>
    '''     Line図形の出力
    ''' </summary>
    ''' <param name="directDXFAddDatas"></param>
    ''' <param name="shape"></param>
    '''-------------------------------------------------------------------------------
    Protected Sub AddEntitiesLine(ByRef directDXFAddDatas As DirectDXFAddDatas, _
                                  ByRef shape As SdoShape)

        ' Writes one LINE record at EntitiesIndex with DXF groups 8 layer, 6 linetype, 62 color
        ' number, 10/20/30 start point and 11/21/31 end point.
        With directDXFAddDatas
            .DirectDXF.Items.SelectedIndex = .EntitiesIndex
            Call .DirectDXF.Items.Add("LINE", .EntitiesIndex)

            If .HandleEnable Then
                ' Add Handle
                Call .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If

            If .AutoCADR13J Then
                Call .DirectDXF.Items.ValueAdd(100, "AcDbEntity")
            End If

            ' Layer.Tag must hold a DirectDXFLayerDatas. DirectCast throws InvalidCastException
            ' for any other type, and a Nothing tag fails when DXFName is read.
            Call .DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            Call .DirectDXF.Items.ValueAdd(6, ConvLineType(shape.LineStyle))
            ' GetNearColorIndex supplies the color number, which is right-aligned in six
            ' characters, so 7 becomes "     7".
            Call .DirectDXF.Items.ValueAdd(62, Right(Space(6) & CStr(.DirectDXF.GetNearColorIndex(shape.LineColor)), 6))

            If .AutoCADR13J Then
                Call .DirectDXF.Items.ValueAdd(100, "AcDbLine")
            End If

            ' Only the first two WorkDatas points are read, so the shape needs at least two.
            ' Coordinates are formatted with the class's _cultureInfo rather than the current
            ' culture, and Z is fixed at 0.0.
            Call .DirectDXF.Items.ValueAdd(10, shape.WorkDatas.Item(0).X.ToString(_cultureInfo))
            Call .DirectDXF.Items.ValueAdd(20, shape.WorkDatas.Item(0).Y.ToString(_cultureInfo))
            Call .DirectDXF.Items.ValueAdd(30, "0.0")
            Call .DirectDXF.Items.ValueAdd(11, shape.WorkDatas.Item(1).X.ToString(_cultureInfo))
            Call .DirectDXF.Items.ValueAdd(21, shape.WorkDatas.Item(1).Y.ToString(_cultureInfo))
            Call .DirectDXF.Items.ValueAdd(31, "0.0")

            ' Advancing the index makes the next record follow this one, still ahead of ENDSEC.
            .EntitiesIndex += 1
        End With

    End Sub

    '''-------------------------------------------------------------------------------
    ''' <summary>
    '''     円弧図形の出力
    ''' </summary>
    ''' <param name="directDXFAddDatas"></param>
    ''' <param name="shape"></param>
    '''-------------------------------------------------------------------------------
    Protected Sub AddEntitiesArc(ByRef directDXFAddDatas As DirectDXFAddDatas, _
                                 ByRef shape As SdoShape)

        ' Writes one ARC record with the same layer, linetype and color groups as a line, followed
        ' by center, radius and angles.
        With directDXFAddDatas
            .DirectDXF.Items.SelectedIndex = .EntitiesIndex
            Call .DirectDXF.Items.Add("ARC", .EntitiesIndex)

            If .HandleEnable Then
                ' Add Handle
                Call .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If

            If .AutoCADR13J Then
                Call .DirectDXF.Items.ValueAdd(100, "AcDbEntity")
            End If

            Call .DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            Call .DirectDXF.Items.ValueAdd(6, ConvLineType(shape.LineStyle))
            Call .DirectDXF.Items.ValueAdd(62, Right(Space(6) & CStr(.DirectDXF.GetNearColorIndex(shape.LineColor)), 6))

            If .AutoCADR13J Then
                ' An ARC carries both the AcDbCircle and AcDbArc markers: center and radius belong
                ' to the circle part, and the angles follow the second marker.
                Call .DirectDXF.Items.ValueAdd(100, "AcDbCircle")
            End If

            Call .DirectDXF.Items.ValueAdd(10, shape.Center.X.ToString(_cultureInfo))
            Call .DirectDXF.Items.ValueAdd(20, shape.Center.Y.ToString(_cultureInfo))
            Call .DirectDXF.Items.ValueAdd(30, "0.0")
            Call .DirectDXF.Items.ValueAdd(40, shape.Radius.ToString(_cultureInfo))

            If .AutoCADR13J Then
                Call .DirectDXF.Items.ValueAdd(100, "AcDbArc")
            End If

            ' Groups 50 and 51 hold the start and end angles in degrees; the stored angles pass
            ' through SdoMath.Degrees before formatting.
            Call .DirectDXF.Items.ValueAdd(50, SdoMath.Degrees(shape.ArcStartAngle).ToString(_cultureInfo))
            Call .DirectDXF.Items.ValueAdd(51, SdoMath.Degrees(shape.ArcEndAngle).ToString(_cultureInfo))

            ' One record was written, so the index moves by one.
            .EntitiesIndex += 1
        End With

    End Sub

    '''-------------------------------------------------------------------------------
    ''' <summary>
    '''     矩形図形の出力
    ''' </summary>
    ''' <param name="directDXFAddDatas"></param>
    ''' <param name="shape"></param>
    '''-------------------------------------------------------------------------------
    Protected Sub AddEntitiesRectangle(ByRef directDXFAddDatas As DirectDXFAddDatas, _
                                       ByRef shape As SdoShape)

        Dim number As Integer
        Dim lineType As DashStyle
        Dim lineColor As Color
        Dim isClosed As Boolean

        With directDXFAddDatas
            ' Writes a POLYLINE header, one VERTEX per WorkDatas point and a closing SEQEND, each
            ' with the same layer, linetype and color. A four-point shape yields six records, so
            ' EntitiesIndex, and HandleNumber when handles are on, both advance by six.
            lineType = shape.LineStyle
            lineColor = shape.LineColor
            isClosed = True

            .DirectDXF.Items.SelectedIndex = .EntitiesIndex
            Call .DirectDXF.Items.Add("POLYLINE", .EntitiesIndex)

            If .HandleEnable Then
                ' Add Handle
                Call .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If

            If .AutoCADR13J Then
                Call .DirectDXF.Items.ValueAdd(100, "AcDbEntity")
            End If
            Call .DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            Call .DirectDXF.Items.ValueAdd(6, ConvLineType(lineType))
            Call .DirectDXF.Items.ValueAdd(62, Right(Space(6) & CStr(.DirectDXF.GetNearColorIndex(lineColor)), 6))

            If .AutoCADR13J Then
                Call .DirectDXF.Items.ValueAdd(100, "AcDb2dPolyline")
            End If

            ' 66=1 says vertex records follow. The header's 10/20/30 point is a zero placeholder,
            ' and 70=1 marks the polyline closed, since isClosed is always True here.
            Call .DirectDXF.Items.ValueAdd(66, "1")
            Call .DirectDXF.Items.ValueAdd(10, "0.0")
            Call .DirectDXF.Items.ValueAdd(20, "0.0")
            Call .DirectDXF.Items.ValueAdd(30, "0.0")
            Call .DirectDXF.Items.ValueAdd(70, If(isClosed, CStr(1), CStr(0)))
            ' The index moves past the header so the first VERTEX follows it.
            .EntitiesIndex += 1

            ' An empty WorkDatas still writes the header and SEQEND, with no vertices between
            ' them.
            For number = 0 To shape.WorkDatas.Count - 1
                .DirectDXF.Items.SelectedIndex = .EntitiesIndex
                Call .DirectDXF.Items.Add("VERTEX", .EntitiesIndex)

                If .HandleEnable Then
                    ' Add Handle
                    Call .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                    .HandleNumber += 1
                End If

                If .AutoCADR13J Then
                    Call .DirectDXF.Items.ValueAdd(100, "AcDbEntity")
                End If
                ' Each vertex repeats the header's layer, linetype and color, and each uses its
                ' own handle.
                Call .DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                Call .DirectDXF.Items.ValueAdd(6, ConvLineType(lineType))
                Call .DirectDXF.Items.ValueAdd(62, Right(Space(6) & CStr(.DirectDXF.GetNearColorIndex(lineColor)), 6))

                If .AutoCADR13J Then
                    Call .DirectDXF.Items.ValueAdd(100, "AcDbVertex")
                    Call .DirectDXF.Items.ValueAdd(100, "AcDb2dVertex")
                End If

                Call .DirectDXF.Items.ValueAdd(10, shape.WorkDatas.Item(number).X.ToString(_cultureInfo))
                Call .DirectDXF.Items.ValueAdd(20, shape.WorkDatas.Item(number).Y.ToString(_cultureInfo))
                Call .DirectDXF.Items.ValueAdd(30, "0.0")
                .EntitiesIndex += 1
            Next

            ' SEQEND closes the vertex sequence that 66=1 opened in the header.
            .DirectDXF.Items.SelectedIndex = .EntitiesIndex
            Call .DirectDXF.Items.Add("SEQEND", .EntitiesIndex)
            If .HandleEnable Then
                ' Add Handle
                Call .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If

            If .AutoCADR13J Then
                Call .DirectDXF.Items.ValueAdd(100, "AcDbEntity")
            End If
            Call .DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            Call .DirectDXF.Items.ValueAdd(6, ConvLineType(lineType))
            Call .DirectDXF.Items.ValueAdd(62, Right(Space(6) & CStr(.DirectDXF.GetNearColorIndex(lineColor)), 6))

            ' Moves past SEQEND so the next shape's records follow this polyline.
            .EntitiesIndex += 1
        End With

    End Sub

    '''-------------------------------------------------------------------------------
    ''' <summary>
    '''     円図形の出力
    ''' </summary>
    ''' <param name="directDXFAddDatas"></param>
    ''' <param name="shape"></param>
    '''-------------------------------------------------------------------------------
    Protected Sub AddEntitiesCircle(ByRef directDXFAddDatas As DirectDXFAddDatas, _
                                    ByRef shape As SdoShape)

        ' Writes one CIRCLE record from shape.Center at Z 0.0, with the radius in group 40, using
        ' the same header groups as the line and arc writers.
        With directDXFAddDatas
            .DirectDXF.Items.SelectedIndex = .EntitiesIndex
            Call .DirectDXF.Items.Add("CIRCLE", .EntitiesIndex)

            If .HandleEnable Then
                ' Add Handle
                Call .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If

            If .AutoCADR13J Then
                Call .DirectDXF.Items.ValueAdd(100, "AcDbEntity")
            End If

            Call .DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            Call .DirectDXF.Items.ValueAdd(6, ConvLineType(shape.LineStyle))
            Call .DirectDXF.Items.ValueAdd(62, Right(Space(6) & CStr(.DirectDXF.GetNearColorIndex(shape.LineColor)), 6))

            If .AutoCADR13J Then
                Call .DirectDXF.Items.ValueAdd(100, "AcDbCircle")
            End If

            Call .DirectDXF.Items.ValueAdd(10, shape.Center.X.ToString(_cultureInfo))
            Call .DirectDXF.Items.ValueAdd(20, shape.Center.Y.ToString(_cultureInfo))
            Call .DirectDXF.Items.ValueAdd(30, "0.0")
            Call .DirectDXF.Items.ValueAdd(40, shape.Radius.ToString(_cultureInfo))

            ' One record was written, so the index moves by one.
            .EntitiesIndex += 1
        End With

    End Sub

#End Region

End Class
