' Writes the leader lines of text shapes and raster images into the in-memory DXF item list held
' by DirectDXFAddDatas. Each entity is inserted at EntitiesIndex, which is then advanced so later
' entities follow in write order. Every record shares one header pattern: an optional hex handle
' drawn from HandleNumber, AcDb subclass markers when AutoCADR13J is set, and layer, line type and
' colour taken from the shape. Image export also reserves two further handles and hands them, with
' the saved file name, to AddObjects. It registers the RASTERVARIABLES class once per classes
' dictionary through AddClasses and AddClassesRasterVariables.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Globalization

Partial Public Class DirectDXFforPage

    ''' <summary>
    ''' Emits the leader as a POLYLINE/VERTEX/SEQEND group, then its tip. An open arrow becomes
    ''' separate LINE entities and a filled arrow a second, closed polyline; any other tip type adds
    ''' nothing beyond the leader.
    ''' </summary>
    Protected Sub AddEntitiesTextOfTextDrawerLine(ByRef directDXFAddDatas As DirectDXFAddDatas, ByRef shape As SdoShape)
        ' The assignment converts the SdoShape to SdoTextShape, so passing any other kind of shape
        ' fails at run time.
        Dim textShape As SdoTextShape = shape

        ' An empty leader colour means no leader, so nothing is written and EntitiesIndex and
        ' HandleNumber stay unchanged.
        If textShape.TextDrawerLineColor = System.Drawing.Color.Empty Then
            Exit Sub
        End If

        Dim dashStyle = textShape.TextDrawerLineStyle
        Dim color = textShape.TextDrawerLineColor
        ' closed stays False for the leader itself, so its polyline is open (code 70 = 0); it is
        ' set again only for the filled tip.
        Dim closed = False
        Dim i As Integer
        ' Each record is inserted at EntitiesIndex and filled by the ValueAdd calls that follow.
        ' EntitiesIndex is then advanced by one so the next record lands after it; the same
        ' pattern repeats for every record below.
        directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
        directDXFAddDatas.DirectDXF.Items.Add("POLYLINE", directDXFAddDatas.EntitiesIndex)
        If directDXFAddDatas.HandleEnable Then
            ' When handles are on, every record takes the current HandleNumber as hex and bumps
            ' it, so handles stay unique and ascending in write order, e.g. 255 is written as FF.
            directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
            directDXFAddDatas.HandleNumber += 1
        End If
        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
        End If
        ' Layer.Tag must hold a DirectDXFLayerDatas, since DirectCast throws on any other type.
        directDXFAddDatas.DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
        directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(dashStyle))
        ' The colour index is right-aligned in six characters, e.g. nearest index 5 becomes five
        ' spaces then 5; a longer value keeps only its last six characters.
        directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(color), 6))
        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDb2dPolyline")
        End If
        ' 66 = 1 announces that VERTEX records and a SEQEND follow. The header's own point is
        ' written as the origin, while the real coordinates go on the vertices.
        directDXFAddDatas.DirectDXF.Items.ValueAdd(66, "1")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(10, "0.0")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(20, "0.0")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(70, If(closed, 1, 0))
        directDXFAddDatas.EntitiesIndex += 1
        ' One VERTEX is written per leader point; with no points the POLYLINE is followed directly
        ' by its SEQEND.
        For i = 0 To textShape.TextDrawerLinePoints.Count - 1
            directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
            directDXFAddDatas.DirectDXF.Items.Add("VERTEX", directDXFAddDatas.EntitiesIndex)
            If directDXFAddDatas.HandleEnable Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
                directDXFAddDatas.HandleNumber += 1
            End If
            If directDXFAddDatas.AutoCADR13J Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
            End If
            directDXFAddDatas.DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(dashStyle))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(color), 6))
            If directDXFAddDatas.AutoCADR13J Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbVertex")
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDb2dVertex")
            End If
            ' Coordinates are formatted with the shared _cultureInfo rather than the thread
            ' culture.
            directDXFAddDatas.DirectDXF.Items.ValueAdd(10, textShape.TextDrawerLinePoints.Item(i).X.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(20, textShape.TextDrawerLinePoints.Item(i).Y.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")
            directDXFAddDatas.EntitiesIndex += 1
        Next i
        directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
        ' SEQEND closes the vertex list and carries the same layer, line type and colour as its
        ' polyline.
        directDXFAddDatas.DirectDXF.Items.Add("SEQEND", directDXFAddDatas.EntitiesIndex)
        If directDXFAddDatas.HandleEnable Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
            directDXFAddDatas.HandleNumber += 1
        End If
        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
        End If
        directDXFAddDatas.DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
        directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(dashStyle))
        directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(color), 6))
        directDXFAddDatas.EntitiesIndex += 1

        Dim arrowClosedPoints As SdoPoints
        Dim arrowOpenedPoints As SdoPoints
        Dim j As Integer
        Dim k As Integer
        Select Case textShape.TextDrawerLineTipType
            Case SdoTextDrawerLineTipTypes.OpenArrow
                ' Open arrow: a LINE runs from point 0 to each later point, e.g. three arrow
                ' points give two lines, both starting at point 0; fewer than two points give
                ' none.
                arrowOpenedPoints = textShape.GetTextDrawerLineArrowPoints(textShape.TextDrawerLinePoints, textShape.TextDrawerLineSize, textShape.TextDrawerLineAngle)
                For k = 1 To arrowOpenedPoints.Count - 1
                    directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
                    directDXFAddDatas.DirectDXF.Items.Add("LINE", directDXFAddDatas.EntitiesIndex)
                    If directDXFAddDatas.HandleEnable Then
                        directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
                        directDXFAddDatas.HandleNumber += 1
                    End If
                    If directDXFAddDatas.AutoCADR13J Then
                        directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
                    End If
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(dashStyle))
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(color), 6))
                    If directDXFAddDatas.AutoCADR13J Then
                        directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbLine")
                    End If
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(10, arrowOpenedPoints.Item(0).X.ToString(_cultureInfo))
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(20, arrowOpenedPoints.Item(0).Y.ToString(_cultureInfo))
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(11, arrowOpenedPoints.Item(k).X.ToString(_cultureInfo))
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(21, arrowOpenedPoints.Item(k).Y.ToString(_cultureInfo))
                    directDXFAddDatas.DirectDXF.Items.ValueAdd(31, "0.0")
                    directDXFAddDatas.EntitiesIndex += 1
                Next
                ' Returning here means the closed polyline below is never written for an open
                ' arrow.
                Exit Sub
            ' Only FillArrow falls through to the polyline below; every other tip type ends the
            ' method.
            Case SdoTextDrawerLineTipTypes.FillArrow
                'Out of switch
            Case Else
                Exit Sub
        End Select
        'We add the line arrow tip segment lines
        directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
        directDXFAddDatas.DirectDXF.Items.Add("POLYLINE", directDXFAddDatas.EntitiesIndex)
        If directDXFAddDatas.HandleEnable Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
            directDXFAddDatas.HandleNumber += 1
        End If
        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
        End If
        directDXFAddDatas.DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
        directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(dashStyle))
        directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(color), 6))
        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDb2dPolyline")
        End If
        directDXFAddDatas.DirectDXF.Items.ValueAdd(66, "1")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(10, "0.0")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(20, "0.0")
        directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")
        ' This is reached only for FillArrow, so closed is True and code 70 is 1, joining the last
        ' arrow vertex back to the first.
        closed = textShape.TextDrawerLineTipType = SdoTextDrawerLineTipTypes.FillArrow
        directDXFAddDatas.DirectDXF.Items.ValueAdd(70, If(closed, 1, 0))
        directDXFAddDatas.EntitiesIndex += 1
        ' The arrow points are computed again from the leader points, size and angle, and each
        ' becomes a vertex in order.
        arrowClosedPoints = textShape.GetTextDrawerLineArrowPoints(textShape.TextDrawerLinePoints, textShape.TextDrawerLineSize, textShape.TextDrawerLineAngle)
        For j = 0 To arrowClosedPoints.Count - 1
            directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
            directDXFAddDatas.DirectDXF.Items.Add("VERTEX", directDXFAddDatas.EntitiesIndex)
            If directDXFAddDatas.HandleEnable Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
                directDXFAddDatas.HandleNumber += 1
            End If
            If directDXFAddDatas.AutoCADR13J Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
            End If
            directDXFAddDatas.DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
            directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(dashStyle))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(color), 6))
            If directDXFAddDatas.AutoCADR13J Then
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbVertex")
                directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDb2dVertex")
            End If
            directDXFAddDatas.DirectDXF.Items.ValueAdd(10, arrowClosedPoints.Item(j).X.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(20, arrowClosedPoints.Item(j).Y.ToString(_cultureInfo))
            directDXFAddDatas.DirectDXF.Items.ValueAdd(30, "0.0")
            directDXFAddDatas.EntitiesIndex += 1
        Next j
        directDXFAddDatas.DirectDXF.Items.SelectedIndex = directDXFAddDatas.EntitiesIndex
        directDXFAddDatas.DirectDXF.Items.Add("SEQEND", directDXFAddDatas.EntitiesIndex)
        If directDXFAddDatas.HandleEnable Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(5, Hex(directDXFAddDatas.HandleNumber))
            directDXFAddDatas.HandleNumber += 1
        End If
        If directDXFAddDatas.AutoCADR13J Then
            directDXFAddDatas.DirectDXF.Items.ValueAdd(100, "AcDbEntity")
        End If
        directDXFAddDatas.DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
        directDXFAddDatas.DirectDXF.Items.ValueAdd(6, ConvLineType(dashStyle))
        directDXFAddDatas.DirectDXF.Items.ValueAdd(62, Right(Space(6) & directDXFAddDatas.DirectDXF.GetNearColorIndex(color), 6))
        directDXFAddDatas.EntitiesIndex += 1
    End Sub

    ''' <summary>
    ''' Writes one IMAGE entity whose position, pixel vectors and size come from the shape and its
    ''' bitmap. It then registers the raster class if needed and leaves the image's related objects
    ''' to AddObjects.
    ''' </summary>
    Protected Sub AddEntitiesImage(ByRef directDXFAddDatas As DirectDXFAddDatas, ByRef shape As SdoShape, ByRef classesRasterVariablesDic As Dictionary(Of String, Boolean), ByRef objectRasterVariablesDic As Dictionary(Of String, Boolean))
        Const rasterVariables As String = "RASTERVARIABLES"

        With directDXFAddDatas
            Dim imageShape As SdoImageShape = shape

            ' The image is saved before anything is written, and the returned file name is passed
            ' on to AddObjects.
            Dim imageFileName As String = SaveImageFile(imageShape)

            ' U and V are the drawing-space length of one pixel along the image's width and
            ' height, turned by the shape angle. For example, angle 0 and a shape width of 200
            ' over a 100-pixel bitmap give U = (2, 0), and V points along +Y scaled by height per
            ' pixel, its X part only floating-point near zero.
            Dim xScaleFactor As Double = shape.Width / imageShape.Image.Width
            Dim ux As Double = Math.Cos(SdoMath.Radians(shape.Angle)) * xScaleFactor
            Dim uy As Double = Math.Sin(SdoMath.Radians(shape.Angle)) * xScaleFactor
            Dim yScaleFactor As Double = shape.Height / imageShape.Image.Height
            Dim vx As Double = Math.Cos(SdoMath.Radians(shape.Angle + 90)) * yScaleFactor
            Dim vy As Double = Math.Sin(SdoMath.Radians(shape.Angle + 90)) * yScaleFactor

            .DirectDXF.Items.SelectedIndex = .EntitiesIndex
            .DirectDXF.Items.Add("IMAGE", .EntitiesIndex)
            If .HandleEnable Then
                .DirectDXF.Items.ValueAdd(5, Hex(.HandleNumber))
                .HandleNumber += 1
            End If
            ' Layer and code 92 are written only with AutoCADR13J; without it the IMAGE carries no
            ' layer code.
            If .AutoCADR13J Then
                .DirectDXF.Items.ValueAdd(100, "AcDbEntity")
                .DirectDXF.Items.ValueAdd(8, DirectCast(shape.Layer.Tag, DirectDXFLayerDatas).DXFName)
                .DirectDXF.Items.ValueAdd(92, "0")
            End If

            If .AutoCADR13J Then
                .DirectDXF.Items.ValueAdd(100, "AcDbRasterImage")
                .DirectDXF.Items.ValueAdd(90, "0")
            End If
            ' The insertion point is the shape's first work point, whereas codes 13/23 give the
            ' bitmap size in pixels, not drawing units.
            .DirectDXF.Items.ValueAdd(10, shape.WorkDatas.Item(0).X.ToString(_cultureInfo))
            .DirectDXF.Items.ValueAdd(20, shape.WorkDatas.Item(0).Y.ToString(_cultureInfo))
            .DirectDXF.Items.ValueAdd(30, "0.0")
            .DirectDXF.Items.ValueAdd(11, ux.ToString(_cultureInfo))
            .DirectDXF.Items.ValueAdd(21, uy.ToString(_cultureInfo))
            .DirectDXF.Items.ValueAdd(31, "0.0")
            .DirectDXF.Items.ValueAdd(12, vx.ToString(_cultureInfo))
            .DirectDXF.Items.ValueAdd(22, vy.ToString(_cultureInfo))
            .DirectDXF.Items.ValueAdd(32, "0.0")
            .DirectDXF.Items.ValueAdd(13, imageShape.Image.Size.Width.ToString(_cultureInfo))
            .DirectDXF.Items.ValueAdd(23, imageShape.Image.Size.Height.ToString(_cultureInfo))

            ' The handle reserved here under code 340 and the next one under code 360 are passed
            ' to AddObjects so the objects written there can use them. With handles off, neither
            ' code is written and the initial strings are passed instead.
            Dim handle As String = "&HFF"
            If .HandleEnable Then
                handle = Hex(.HandleNumber)
                .DirectDXF.Items.ValueAdd(340, handle)
                .HandleNumber += 1
            End If
            .DirectDXF.Items.ValueAdd(70, "15") 'Image display properties
            .DirectDXF.Items.ValueAdd(280, "0") 'Clipping state: Off
            .DirectDXF.Items.ValueAdd(281, "50") 'Brightness
            .DirectDXF.Items.ValueAdd(282, "50") 'Contrast
            .DirectDXF.Items.ValueAdd(283, "0") 'Fade

            Dim handleb As String = "&HFF"
            If .HandleEnable Then
                handleb = Hex(.HandleNumber)
                .DirectDXF.Items.ValueAdd(360, handleb)
                .HandleNumber += 1
            End If
            .DirectDXF.Items.ValueAdd(71, "1") 'Clipping boundary type: Rectangular
            .DirectDXF.Items.ValueAdd(91, "2") 'Number of clipping boundary corners
            ' The rectangular clip uses pixel-centre coordinates, with corners at (-0.5, -0.5) and
            ' (width - 0.5, height - 0.5). For example, a 100 x 50 bitmap gives (99.5, 49.5), so
            ' the whole image is shown.
            .DirectDXF.Items.ValueAdd(14, "-0.5")
            .DirectDXF.Items.ValueAdd(24, "-0.5")
            .DirectDXF.Items.ValueAdd(14, (imageShape.Image.Size.Width - 0.5).ToString(_cultureInfo))
            .DirectDXF.Items.ValueAdd(24, (imageShape.Image.Size.Height - 0.5).ToString(_cultureInfo))
            ' EntitiesIndex advances before the class and objects are added, so the next entity
            ' goes right after this IMAGE.
            .EntitiesIndex += 1

            ' The dictionary makes AddClasses run once per dictionary for RASTERVARIABLES. The key
            ' is recorded even when AddClasses finds no CLASSES section, so it is not tried again.
            If Not classesRasterVariablesDic.ContainsKey(rasterVariables) Then
                AddClasses(directDXFAddDatas.DirectDXF)
                classesRasterVariablesDic.Add(rasterVariables, True)
            End If

            ' Called for every image after the IMAGE entity, with objectRasterVariablesDic handed
            ' through unchanged.
            AddObjects(directDXFAddDatas, shape, imageFileName, handle, handleb, objectRasterVariablesDic)
        End With
    End Sub

    ''' <summary>
    ''' Add the RASTERVARIABLES class to the CLASSES section of the DXF file
    ''' </summary>
    Protected Sub AddClasses(ByRef directDXFStream As DirectDXFStream)
        Const SECTION As String = "SECTION"
        Const ENDSEC As String = "ENDSEC"
        Const SectionName As String = "CLASSES"

        With directDXFStream
            'We look for the CLASSES section
            Dim classesIndex As Integer = SetItemsSelectedIndex(.Items, SECTION, SectionName)

            ' The result of SetItemsSelectedIndex is used as an item index, and only values above
            ' 0 count as found, so with no CLASSES section nothing is inserted.
            If classesIndex > 0 Then
                'We look for the "ENDSEC"
                Dim i As Integer
                ' Scans forward from the section header for its ENDSEC, moving Items.SelectedIndex
                ' as it goes, and the class is then inserted at that index. If no ENDSEC follows,
                ' classesIndex keeps the section header's index.
                For i = classesIndex + 1 To .Items.Count - 1
                    .Items.SelectedIndex = i
                    If .Items.Name = ENDSEC Then
                        'We have found the index
                        classesIndex = i
                        Exit For
                    End If
                Next i
                AddClassesRasterVariables(directDXFStream, classesIndex)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Add the values of RASTERVARIABLES class of DXF file
    ''' </summary>
    ''' <param name="classesIndex">Index of the place in the CLASSES section of the DXF file</param>
    Protected Sub AddClassesRasterVariables(ByRef directDXFStream As DirectDXFStream, ByRef classesIndex As Integer)
        Const rasterVariables As String = "RASTERVARIABLES"

        With directDXFStream
            ' The group codes follow the DXF CLASS record layout: 1 is the record name, 2 the C++
            ' class name and 3 the application name, followed by flag values.
            .Items.Add("CLASS", classesIndex)
            .Items.ValueAdd(1, rasterVariables)
            .Items.ValueAdd(2, "AcDbRasterVariables")
            .Items.ValueAdd(3, "ISM")
            .Items.ValueAdd(90, "255")
            .Items.ValueAdd(91, "2")
            .Items.ValueAdd(280, "0")
            .Items.ValueAdd(281, "0")
            ' classesIndex is ByRef, so the caller's index moves past the new CLASS and a further
            ' insert at it would follow this one.
            classesIndex += 1
        End With
    End Sub
End Class
