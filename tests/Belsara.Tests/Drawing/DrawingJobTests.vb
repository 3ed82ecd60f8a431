Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports System.Xml
Imports Belsara.DrawingObjects
Imports Xunit

Namespace DrawingLibrary

    ''' <summary>
    ''' The drawing library's jobs, driven the way the program drives them: a root with a page,
    ''' shapes added in code, saved and loaded as XML, edited and undone, copied and pasted with
    ''' the mouse, zoomed, and exported to DXF.
    ''' </summary>
    Public Class DrawingJobTests

        ''' <summary>
        ''' Creates a page with no owner panel. Tests that only add shapes in code, save, load or
        ''' export use it, while every test that sends mouse events builds its page with
        ''' NewWindowPage.
        ''' </summary>
        Private Shared Function NewPage(root As SdoRoot) As SdoPage
            Return root.Pages.Add()
        End Function

        ''' <summary>A page shown in a panel, as SdoWrapperBase.AddSdoPage hosts it.</summary>
        Friend Shared Function NewWindowPage(root As SdoRoot) As SdoPage
            Dim page As SdoPage = root.Pages.Add()
            Dim panel As New Panel With {.Size = New Size(640, 480)}
            ' The page is given its 640 × 480 panel before Activate is called, and both happen
            ' before the page is returned. Mouse relies on the page's ScreenGraphics and
            ' WindowClient, and only pages built here are passed to it.
            page.OwnerContainer = panel
            page.Activate()
            Return page
        End Function

        ''' <summary>
        ''' Maps the world point to a device pixel through the page's ScreenGraphics. It then finds
        ''' the protected Control method named by method (OnMouseMove, OnMouseDown or OnMouseUp) by
        ''' reflection and invokes it on WindowClient, so the page's own mouse handlers run as for
        ''' real input. The args carry one click and no wheel delta. A misspelt name makes GetMethod
        ''' return Nothing, and the Invoke call then throws.
        ''' </summary>
        Friend Shared Sub Mouse(page As SdoPage, method As String, button As MouseButtons, world As SdoPoint)
            Dim p As Point = page.ScreenGraphics.GetDevicePoint(world)
            Dim args As New MouseEventArgs(button, 1, p.X, p.Y, 0)
            GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(page.WindowClient, New Object() {args})
        End Sub

        ''' <summary>
        ''' A move with no button comes first, then the left press and release at the same world
        ''' point. This is the order in which a real click reaches a control.
        ''' </summary>
        Friend Shared Sub Click(page As SdoPage, world As SdoPoint)
            Mouse(page, "OnMouseMove", MouseButtons.None, world)
            Mouse(page, "OnMouseDown", MouseButtons.Left, world)
            Mouse(page, "OnMouseUp", MouseButtons.Left, world)
        End Sub

        ''' <summary>
        ''' Round trip through XML: every kind of shape added in code, plus the page's grid and
        ''' paper settings, must come back from a second page in the same root. Each shape is looked
        ''' up there by its original key.
        ''' </summary>
        <Fact>
        Public Sub ShapesSavedToXmlLoadBackEqual()
            Using root As New SdoRoot
                Dim page As SdoPage = NewPage(root)
                page.Shapes.AddLine(0, 0, 100, 50)
                page.Shapes.AddRectangle(10, 10, 60, 40).Angle = 30
                page.Shapes.AddCircle(200, 200, 25)
                page.Shapes.AddArc(300, 300, 350, 300, 300, 350, 50)
                page.Shapes.AddEllipse(0, 100, 80, 140)
                Dim polyline As SdoPolylineShape = page.Shapes.AddPolyline()
                polyline.Vertexes.Add(0, 0)
                polyline.Vertexes.Add(40, 0)
                polyline.Vertexes.Add(40, 40)
                polyline.FunctionPoints.Add(New SdoFunctionPoint(SdoFunctionPointTypes.LocationPoint, New SdoPoint(40, 40), 0, True, "end", Nothing))
                ' Refresh is called after the vertexes and the function point are set, and before
                ' the page is written out.
                polyline.Refresh()
                page.Shapes.AddText(5, 5, "label")
                page.GridVisible = True
                page.PaperKey = SdoPaperKeys.A3

                Dim doc As XmlDocument = Utilitys.XmlTools.CreateXmlDocument()
                Dim elem As XmlElement = doc.CreateElement("Page")
                doc.AppendChild(elem)
                ' AppendXml writes the whole page into the empty "Page" element. LoadXml then
                ' reads the same element with the invariant culture, so the way numbers are
                ' written and read does not depend on the machine's culture settings.
                page.AppendXml(elem)

                Dim loaded As SdoPage = NewPage(root)
                loaded.LoadXml(elem, Globalization.CultureInfo.InvariantCulture)

                Assert.Equal(SdoPaperKeys.A3, loaded.PaperKey)
                Assert.True(loaded.GridVisible)
                Assert.Equal(page.Shapes.Count, loaded.Shapes.Count)
                For Each shape As SdoShape In page.Shapes
                    Dim copy As SdoShape = loaded.Shapes(shape.Key)
                    Assert.Equal(shape.ShapeType, copy.ShapeType)
                    ' The shape type is passed as the failure message, so a failing Compare names
                    ' the kind of shape that did not survive.
                    Assert.True(shape.Compare(copy), shape.ShapeType.ToString())
                    Assert.Equal(shape.WorkDatas.Count, copy.WorkDatas.Count)
                Next
                Dim point As SdoFunctionPoint = loaded.Shapes(polyline.Key).FunctionPoints.Item(0)
                Assert.Equal(SdoFunctionPointTypes.LocationPoint, point.Type)
                Assert.True(point.PageLink)
                Assert.Equal("end", point.Note)
            End Using
        End Sub

        ''' <summary>
        ''' A connect point that was cleared and added again by coordinates must save only the new
        ''' values. The loaded point has X 100 and an empty note, and none of the "old" point
        ''' remains.
        ''' </summary>
        <Fact>
        Public Sub FunctionPointReplacedByCoordinatesSavesWithoutOldNote()
            Using root As New SdoRoot
                Dim page As SdoPage = NewPage(root)
                Dim line As SdoLineShape = page.Shapes.AddLine(0, 0, 100, 0)
                line.FunctionPoints.Clear()
                line.FunctionPoints.Add(New SdoFunctionPoint(SdoFunctionPointTypes.ConnectPoint, New SdoPoint(0, 0), 0, False, "old", Nothing))
                ' Connect points are re-placed as the program does: clear, then add by coordinates.
                line.FunctionPoints.Clear()
                line.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, 100, 0, 0, False, "")

                Dim doc As XmlDocument = Utilitys.XmlTools.CreateXmlDocument()
                Dim elem As XmlElement = doc.CreateElement("Page")
                doc.AppendChild(elem)
                page.AppendXml(elem)
                Dim loaded As SdoPage = NewPage(root)
                loaded.LoadXml(elem, Globalization.CultureInfo.InvariantCulture)

                Dim point As SdoFunctionPoint = loaded.Shapes(line.Key).FunctionPoints.Item(0)
                Assert.Equal(100, point.Location.X, 6)
                Assert.Equal("", point.Note)
            End Using
        End Sub

        <Fact>
        Public Sub DeletedShapeComesBackOnUndoAndGoesAgainOnRedo()
            Using root As New SdoRoot
                Dim page As SdoPage = NewPage(root)
                Dim line As SdoLineShape = page.Shapes.AddLine(0, 0, 100, 50)
                Dim key As SdoShapeKeys = line.Key
                ' Delete acts on the selection, so the line is selected first. Its key is kept
                ' because the tests look the shape up again after Undo and Redo.
                line.Select()

                page.Delete()
                Assert.False(page.Shapes.Contains(key))
                Assert.True(page.CanUndo())

                page.Undo()
                Assert.True(page.Shapes.Contains(key))
                ' After Undo the shape is back under the same key with its second vertex at (100,
                ' 50). Redo then removes it again.
                Assert.Equal(New SdoPoint(100, 50), page.Shapes(key).Vertexes(1))
                Assert.True(page.CanRedo())

                page.Redo()
                Assert.False(page.Shapes.Contains(key))
            End Using
        End Sub

        ''' <summary>
        ''' Resizing by dragging a handle, worked through: the rectangle spans (0, 0) to (100, 50),
        ''' and its corner handle at (100, 50) is dragged to (120, 60). That gives width 120 and
        ''' height 60, and the pin stays at (0, 0).
        ''' </summary>
        <Fact>
        Public Sub HandleDragResizesAndUndoRestores()
            Using root As New SdoRoot
                Dim page As SdoPage = NewWindowPage(root)
                Dim rect As SdoRectangleShape = page.Shapes.AddRectangle(0, 0, 100, 50)
                rect.Select()
                ' The page is drawn once, with the rectangle selected, before any mouse event
                ' arrives.
                page.Draw()
                Dim corner As New SdoPoint(100, 50)

                ' Drag the right-top handle 20 units right and 10 up.
                Mouse(page, "OnMouseMove", MouseButtons.None, corner)
                Mouse(page, "OnMouseDown", MouseButtons.Left, corner)
                Dim target As New SdoPoint(120, 60)
                Mouse(page, "OnMouseMove", MouseButtons.Left, target)
                Mouse(page, "OnMouseUp", MouseButtons.Left, target)

                Assert.Equal(120, rect.Width, 0)
                Assert.Equal(60, rect.Height, 0)
                Assert.True(rect.Pin.Identical(0, 0))

                page.Undo()
                ' After Undo the shape is fetched by its key again rather than through rect. Its
                ' size must be back to 100 × 50.
                Dim restored As SdoShape = page.Shapes(rect.Key)
                Assert.Equal(100, restored.Width, 6)
                Assert.Equal(50, restored.Height, 6)
            End Using
        End Sub

        ''' <summary>
        ''' Copy puts one shape on root.ClipboardPage. Paste does not place it yet: it switches the
        ''' page to the 貼り付け action mode, and the next click sets where the copy goes.
        ''' </summary>
        <Fact>
        Public Sub CopiedSelectionPastesWhereClicked()
            Using root As New SdoRoot
                Dim page As SdoPage = NewWindowPage(root)
                Dim circle As SdoCircleShape = page.Shapes.AddCircle(50, 50, 10)
                circle.Select()
                Assert.True(page.CanCopy())

                page.Copy()
                Assert.Equal(1, root.ClipboardPage.Shapes.Count)
                page.Paste()
                Assert.Equal(SdoActionModes.貼り付け, page.ActionMode)
                Click(page, New SdoPoint(150, 80))

                Assert.Equal(2, page.Shapes.Count)
                Dim pasted As SdoShape = page.Shapes.Last()
                Assert.Equal(SdoShapeTypes.円, pasted.ShapeType)
                ' The click at (150, 80) becomes the pasted circle's center, and its radius of 10
                ' is kept from the original at (50, 50).
                Assert.Equal(150, pasted.Center.X, 0)
                Assert.Equal(80, pasted.Center.Y, 0)
                Assert.Equal(10, pasted.Radius, 6)
            End Using
        End Sub

        <Fact>
        Public Sub ZoomChangesTheVisibleWorldArea()
            Using root As New SdoRoot
                Dim page As SdoPage = NewWindowPage(root)
                Dim zoomed As Integer = 0
                AddHandler page.ZoomChanged, Sub(s, e) zoomed += 1
                ' Zoom 100 is set first as the baseline. Going to 200 halves the visible world
                ' width: if width100 is 640 world units, it becomes 320. ViewAreaOptimized must
                ' span that same width.
                page.SetZoom(100, New Point(0, 0))
                Dim width100 As Double = page.ScreenGraphics.ViewWorldWidth

                page.SetZoom(200, page.ScreenGraphics.ViewDeviceCenter)
                Assert.Equal(200, page.Zoom, 6)
                Assert.Equal(width100 / 2, page.ScreenGraphics.ViewWorldWidth, 6)
                Dim area As SdoRectRegion = page.ScreenGraphics.ViewAreaOptimized
                Assert.Equal(page.ScreenGraphics.ViewWorldWidth, area.X2 - area.X1, 6)

                ' ZoomOut(2) divides the zoom by 2, which brings it from 200 back to 100. The
                ' handler counts the ZoomChanged events, and at least two are required: one for
                ' the step to 200 and one for the step back.
                page.ZoomOut(2)
                Assert.Equal(100, page.Zoom, 6)
                Assert.True(zoomed >= 2)

                ' Area zoom: two clicks span the rectangle that then fills the view.
                page.OperationMode = SdoOperationModes.AreaZoom
                Assert.Same(SdoConstants.AreaZoomCursor, page.WindowClient.Cursor)
                Dim view As SdoRectRegion = page.ScreenGraphics.ViewAreaOptimized
                ' The two corners span an 80 × 60 world rectangle inside the current view. Its
                ' middle is corner1 plus (40, 30), and that point must lie inside the new view.
                ' Afterwards the page must have switched back from AreaZoom to the Shape operation
                ' mode.
                Dim corner1 As New SdoPoint(view.X1 + 100, view.Y1 + 100)
                Dim corner2 As New SdoPoint(view.X1 + 180, view.Y1 + 160)
                Click(page, corner1)
                Click(page, corner2)
                Assert.True(page.Zoom > 100)
                Dim zoomedArea As SdoRectRegion = page.ScreenGraphics.ViewAreaOptimized
                Assert.True(SdoTools.PointInRect(zoomedArea, corner1.X + 40, corner1.Y + 30))
                Assert.Equal(SdoOperationModes.Shape, page.OperationMode)
            End Using
        End Sub

        ''' <summary>
        ''' SdoGraphics is created at 800 × 600 and then reallocated at 400 × 300, with the same 200
        ''' × 150 world view set again. World (200, -150) then lands on device (400, 300), which is
        ''' 2 pixels per world unit with the y axis running down the screen. A device point taken to
        ''' world coordinates and back must return unchanged.
        ''' </summary>
        <Fact>
        Public Sub SameViewAfterReallocationScalesToTheNewPixelSize()
            Using g As New SdoGraphics(New Size(800, 600))
                g.ViewWorldSize = New SdoSize(200, 150)
                g.Allocate(New Size(400, 300))
                g.ViewWorldSize = New SdoSize(200, 150)
                ' The far corner of the view lands on the far corner of the smaller bitmap.
                Assert.Equal(New Point(400, 300), g.GetDevicePoint(200, -150))
                Assert.Equal(New Point(400, 300), g.GetDevicePoint(g.GetWorldPoint(400, 300)))
            End Using
        End Sub

        <Fact>
        Public Sub PageExportedToDxfReadsBackItsEntities()
            ' Each test file gets a Guid in its name under the temp folder, so parallel runs do
            ' not collide. The Finally block removes the file even when an assert fails.
            Dim exportFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "h2_export_" & Guid.NewGuid().ToString("N") & ".dxf")
            Try
                Using root As New SdoRoot
                    Dim page As SdoPage = NewPage(root)
                    ' Layer 5 is created before the shapes that are put on it.
                    page.Layers.Add(5, "Tubing")
                    page.Shapes.AddLine(0, 0, 100, 0, 5).LineColor = Color.Red
                    page.Shapes.AddCircle(50, 50, 20, 5)
                    page.Shapes.AddText(10, 10, "ABC", 5)
                    ExportToDxf(page, exportFile)

                    Dim text As String = IO.File.ReadAllText(exportFile)
                    ' Carriage returns are stripped so that a LINE or CIRCLE entity is found at
                    ' the start of a line, whichever line endings the writer uses.
                    Assert.Contains(vbLf & "LINE", text.Replace(vbCr, ""))
                    Assert.Contains(vbLf & "CIRCLE", text.Replace(vbCr, ""))

                    ' The exported file is read back with the same DXF reader used for import. The
                    ' radius of 20 must survive to 3 decimals.
                    Dim readBack As New DirectDXFStream
                    readBack.LoadFile(exportFile)
                    Dim loaded As SdoPage = NewPage(root)
                    Dim loader As New DirectDXFforPage(loaded)
                    loader.Load(readBack)
                    readBack.Dispose()

                    Dim types As New List(Of SdoShapeTypes)
                    For Each shape As SdoShape In loaded.Shapes
                        types.Add(shape.ShapeType)
                    Next
                    Assert.Contains(SdoShapeTypes.線分, types)
                    Assert.Contains(SdoShapeTypes.円, types)
                    Assert.Contains(SdoShapeTypes.テキスト, types)
                    Dim circle As SdoShape = loaded.Shapes.GetTopMostDrawShape(SdoShapeTypes.円)
                    Assert.Equal(20, circle.Radius, 3)
                End Using
            Finally
                If IO.File.Exists(exportFile) Then IO.File.Delete(exportFile)
            End Try
        End Sub

        <Fact>
        Public Sub HorizontalTextOfTwoLinesExportsWithTheHorizontalStyle()
            Dim exportFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "mtext_style_" & Guid.NewGuid().ToString("N") & ".dxf")
            Try
                Using root As New SdoRoot
                    Dim page As SdoPage = NewPage(root)
                    page.Shapes.AddText(10, 10, "A" & vbCrLf & "B")
                    ExportToDxf(page, exportFile)

                    ' The group 7 pair after the MTEXT entity names its text style.
                    Dim lines As String() = IO.File.ReadAllLines(exportFile).Select(Function(l) l.Trim()).ToArray()
                    ' Lines after MTEXT come in code and value pairs, so i moves two lines at a
                    ' time over code lines until it reaches group code 7. The style name is then
                    ' on the next line.
                    Dim start As Integer = Array.IndexOf(lines, "MTEXT")
                    Dim i As Integer = start + 1
                    While lines(i) <> "7"
                        i += 2
                    End While
                    Assert.StartsWith("APPEND_STYLE_HORIZONTAL", lines(i + 1))
                End Using
            Finally
                If IO.File.Exists(exportFile) Then IO.File.Delete(exportFile)
            End Try
        End Sub

        <Fact>
        Public Sub JwwDrawingLoadsItsLineAndCircle()
            Dim jwwFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "h2_import_" & Guid.NewGuid().ToString("N") & ".jww")
            Try
                ' WriteJww produces one line from (10, 20) to (110, 70) and one circle at (50, 50)
                ' with radius 25. The stream must count exactly one of each before they are loaded
                ' onto a page.
                WriteJww(jwwFile)
                Using root As New SdoRoot
                    Dim stream As New DirectJWWStream
                    Assert.True(stream.LoadFile(jwwFile))
                    Assert.Equal(1, stream.Items.DrawData.DataSet.LineDataCount)
                    Assert.Equal(1, stream.Items.DrawData.DataSet.CircleArcDataCount)

                    Dim page As SdoPage = NewPage(root)
                    Dim loader As New DirectJWWforPage(page)
                    Assert.True(loader.Load(New Panel, stream))

                    ' The drawing is moved so its lower-left corner (10, 20) lands on the origin.
                    Dim line As SdoShape = page.Shapes.GetTopMostDrawShape(SdoShapeTypes.線分)
                    ' Both points are shifted by (-10, -20): the line becomes (0, 0) to (100, 50),
                    ' and the circle center becomes (40, 30).
                    Near(New SdoPoint(0, 0), line.Vertexes(0))
                    Near(New SdoPoint(100, 50), line.Vertexes(1))
                    Dim circle As SdoShape = page.Shapes.GetTopMostDrawShape(SdoShapeTypes.円)
                    Near(New SdoPoint(40, 30), circle.Center)
                    Assert.Equal(25, circle.Radius, 6)
                End Using
            Finally
                If IO.File.Exists(jwwFile) Then IO.File.Delete(jwwFile)
            End Try
        End Sub

        <Fact>
        Public Sub DxfBlocksLoadWithTheirInsertsStyleRotationAndScale()
            ' Group code and value pairs; B1 holds BYBLOCK, BYLAYER and TEXT entities, B3 a scaled
            ' insert of B2, and the last MTEXT ends in a backslash.
            Dim pairs As String = "0|SECTION|2|TABLES|0|TABLE|2|LTYPE|0|LTYPE|2|DASHED|73|2|49|0.5|49|-0.25|0|ENDTAB|" &
                "0|TABLE|2|LAYER|0|LAYER|2|0|62|7|6|CONTINUOUS|0|ENDTAB|0|ENDSEC|0|SECTION|2|BLOCKS|" &
                "0|BLOCK|8|0|2|B1|10|0|20|0|0|LINE|8|0|6|BYBLOCK|62|0|10|0|20|0|11|10|21|0|" &
                "0|CIRCLE|8|Tubing|10|0|20|0|40|1|0|TEXT|8|0|10|5|20|0|40|2.5|1|T|0|ENDBLK|" &
                "0|BLOCK|8|0|2|B2|10|0|20|0|0|CIRCLE|8|0|10|0|20|0|40|1|0|ENDBLK|" &
                "0|BLOCK|8|0|2|B3|10|0|20|0|0|INSERT|8|0|2|B2|10|10|20|0|41|2|42|2|0|ENDBLK|0|ENDSEC|" &
                "0|SECTION|2|ENTITIES|0|INSERT|8|0|6|DASHED|62|1|2|B1|10|100|20|0|50|90|" &
                "0|INSERT|8|0|2|B3|10|0|20|100|41|3|42|3|0|MTEXT|8|0|10|0|20|0|40|2.5|71|1|72|1|1|abc\|0|ENDSEC|0|EOF"
            Dim dxfFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "mc_blocks_" & Guid.NewGuid().ToString("N") & ".dxf")
            Try
                ' Each "|" becomes a line break, which gives the line-per-value layout a DXF file
                ' uses. A trailing line break follows EOF.
                IO.File.WriteAllText(dxfFile, pairs.Replace("|", vbCrLf) & vbCrLf)
                Using root As New SdoRoot
                    Dim page As SdoPage = NewPage(root)
                    ' The Tubing layer exists before the load, for B1's circle on that layer.
                    page.Layers.Add(5, "Tubing")
                    Dim stream As New DirectDXFStream
                    Dim progress As New List(Of Integer)
                    AddHandler stream.Progress, Sub(s, e) progress.Add(e.Value)
                    stream.LoadFile(dxfFile)
                    ' The highest Progress value reported during the load must lie between 0 and
                    ' 100.
                    Assert.InRange(progress.Max(), 0, 100)
                    Dim loader As New DirectDXFforPage(page)
                    loader.Load(stream)

                    Dim line As SdoShape = page.Shapes.GetTopMostDrawShape(SdoShapeTypes.線分)
                    Assert.Equal(Drawing2D.DashStyle.Dash, line.LineStyle)
                    Assert.Equal(stream.GetColor(DirectDXFConstants.DXFColorIndexEnum.Color_Red), line.LineColor)
                    ' The stream is disposed only after GetColor has produced the expected red.
                    stream.Dispose()
                    Dim texts As New Dictionary(Of String, SdoShape)
                    ' Shapes are indexed by text and by radius rounded to 6 places. Dictionary.Add
                    ' throws on a repeated key, so two texts or circles sharing a key would fail
                    ' here.
                    Dim circles As New Dictionary(Of Double, SdoShape)
                    For Each shape As SdoShape In page.Shapes
                        If shape.ShapeType = SdoShapeTypes.テキスト Then texts.Add(DirectCast(shape, SdoTextShape).Text, shape)
                        If shape.ShapeType = SdoShapeTypes.円 Then circles.Add(Math.Round(shape.Radius, 6), shape)
                    Next
                    ' The TEXT turns with its insert, and the nested insert point is scaled by B3 only.
                    Assert.Equal(90, texts("T").Angle, 6)
                    Near(New SdoPoint(30, 100), circles(6).Center)
                    ' B1's circle of radius 1 at B1's origin lands on the insert point (100, 0).
                    Near(New SdoPoint(100, 0), circles(1).Center)
                    Assert.True(texts.ContainsKey("abc\"))
                End Using
            Finally
                If IO.File.Exists(dxfFile) Then IO.File.Delete(dxfFile)
            End Try
        End Sub

        <Fact>
        Public Sub JwwTextsLoseControlMarksAndBadFilesAreRefused()
            Dim jwwFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "mc_texts_" & Guid.NewGuid().ToString("N") & ".jww")
            Dim otherFile As String = IO.Path.ChangeExtension(jwwFile, ".bin")
            Try
                ' Two texts are written: "A^m" loads as "A", while "B^" keeps its caret.
                WriteJww(jwwFile, {"A^m", "B^"})
                Using root As New SdoRoot
                    Dim stream As New DirectJWWStream
                    Dim progress As New List(Of Integer)
                    AddHandler stream.Progress, Sub(s, e) progress.Add(e.Value)
                    Assert.True(stream.LoadFile(jwwFile))
                    Assert.InRange(progress.Max(), 0, 100)
                    Dim page As SdoPage = NewPage(root)
                    Assert.True(New DirectJWWforPage(page).Load(New Panel, stream))
                    Dim texts As New List(Of String)
                    For Each shape As SdoShape In page.Shapes
                        If shape.ShapeType = SdoShapeTypes.テキスト Then texts.Add(DirectCast(shape, SdoTextShape).Text)
                    Next
                    Assert.Equal({"A", "B^"}, texts)

                    ' The same reader then gets a blank file, and a drawing whose list holds an unknown class.
                    IO.File.WriteAllBytes(otherFile, New Byte(19999) {})
                    Assert.False(stream.LoadFile(otherFile))
                    WriteJww(jwwFile, listClass:="CDataUnknown")
                    Assert.False(stream.LoadFile(jwwFile))
                End Using
            Finally
                If IO.File.Exists(jwwFile) Then IO.File.Delete(jwwFile)
                If IO.File.Exists(otherFile) Then IO.File.Delete(otherFile)
            End Try
        End Sub

        <Fact>
        Public Sub MirroredShapeAndLeaderSizeSurviveSaveAndLoad()
            Using root As New SdoRoot
                Dim page As SdoPage = NewPage(root)
                Dim mirrored As SdoRectangleShape = page.Shapes.AddRectangle(0, 0, 100, 50)
                ' Both rectangles are turned 30° and then mirrored, one about its pin's x and one
                ' about its pin's y. In both cases the angle becomes 360 − 30 = 330.
                mirrored.Angle = 30
                mirrored.ReverseHorizon(mirrored.Pin.X)
                mirrored.Refresh()
                Dim flipped As SdoRectangleShape = page.Shapes.AddRectangle(200, 0, 300, 50)
                flipped.Angle = 30
                flipped.ReverseVertical(flipped.Pin.Y)
                flipped.Refresh()
                Dim text As SdoTextShape = page.Shapes.AddText(5, 5, "label")
                text.TextDrawerLineSize = 12.5F
                Assert.Equal(330, mirrored.Angle, 6)
                Assert.Equal(330, flipped.Angle, 6)

                Dim doc As XmlDocument = Utilitys.XmlTools.CreateXmlDocument()
                Dim elem As XmlElement = doc.CreateElement("Page")
                doc.AppendChild(elem)
                page.AppendXml(elem)
                Dim loaded As SdoPage = NewPage(root)
                loaded.LoadXml(elem, Globalization.CultureInfo.InvariantCulture)

                ' Each work data point of the mirrored shapes must match after the round trip to 6
                ' places. The text's leader size of 12.5 must come back exactly.
                For Each shape As SdoShape In {mirrored, flipped}
                    Dim copy As SdoShape = loaded.Shapes(shape.Key)
                    For i As Integer = 0 To shape.WorkDatas.Count - 1
                        Near(shape.WorkDatas(i), copy.WorkDatas(i))
                    Next
                Next
                Assert.Equal(12.5F, DirectCast(loaded.Shapes(text.Key), SdoTextShape).TextDrawerLineSize)
            End Using
        End Sub

        <Fact>
        Public Sub ClickInsideOutlineWithRepeatedVertexCreatesRegion()
            Using root As New SdoRoot
                Dim page As SdoPage = NewWindowPage(root)
                page.Layers.Add(5, "Walls")
                Dim outline As SdoPolylineShape = page.Shapes.AddPolyline(5)
                outline.Vertexes.Add(0, 0)
                outline.Vertexes.Add(100, 0)
                ' The vertex (100, 0) appears twice in a row. A click inside the closed outline
                ' must still yield a region bounded by (0, 0) and (100, 80).
                outline.Vertexes.Add(100, 0)
                outline.Vertexes.Add(100, 80)
                outline.Vertexes.Add(0, 80)
                outline.Closed = True
                outline.Refresh()
                ' The search for an outline is restricted to layer 5, where the polyline lies.
                page.ActiveRegionFindLayerKeys = {5}
                page.ActionMode = SdoActionModes.領域

                Click(page, New SdoPoint(40, 30))

                Dim region As SdoShape = page.Shapes.GetTopMostDrawShape(SdoShapeTypes.領域)
                Assert.NotNull(region)
                Dim area As SdoRectRegion = region.RectRegion
                Near(New SdoPoint(0, 0), New SdoPoint(area.X1, area.Y1))
                Near(New SdoPoint(100, 80), New SdoPoint(area.X2, area.Y2))
            End Using
        End Sub

        <Fact>
        Public Sub DraggedSelectionMovesChildOfSelectedGroupOnce()
            Using root As New SdoRoot
                Dim page As SdoPage = NewWindowPage(root)
                Dim child As SdoRectangleShape = page.Shapes.AddRectangle(0, 0, 20, 20)
                ' The group holds child and a second rectangle. SelectAll then takes in the group
                ' and the separate rectangle from (200, 0) to (260, 40).
                page.Shapes.AddGroup(New SdoShapeCollection From {child, page.Shapes.AddRectangle(30, 0, 50, 20)})
                child.ParentAsync = True
                Dim other As SdoRectangleShape = page.Shapes.AddRectangle(200, 0, 260, 40)
                page.SelectAll()
                Dim childPin As SdoPoint = child.Pin
                Dim otherPin As SdoPoint = other.Pin

                ' Dragged by its left edge, off the handles; the group's child moves with the group, once.
                Dim grip As New SdoPoint(200, 10)
                Mouse(page, "OnMouseMove", MouseButtons.None, grip)
                Mouse(page, "OnMouseDown", MouseButtons.Left, grip)
                Dim target As New SdoPoint(250, 50)
                Mouse(page, "OnMouseMove", MouseButtons.Left, target)
                Mouse(page, "OnMouseUp", MouseButtons.Left, target)

                Dim dx As Double = other.Pin.X - otherPin.X
                Assert.True(dx > 0)
                ' child must move by exactly the same dx and dy as other. A second move through
                ' its group would double its shift.
                Assert.Equal(dx, child.Pin.X - childPin.X, 6)
                Assert.Equal(other.Pin.Y - otherPin.Y, child.Pin.Y - childPin.Y, 6)
            End Using
        End Sub

        ''' <summary>The page appended to the DXF template and saved as exportFile.</summary>
        Private Shared Sub ExportToDxf(page As SdoPage, exportFile As String)
            Dim stream As New DirectDXFStream
            ' The template is found by walking up from the test output folder. Append adds the
            ' page to the loaded template, and SaveFile must report success for the same path.
            stream.LoadFile(FindRepoFile("Belsara/src/MasterData/ACLT2000.dxf"))
            Call New DirectDXFforPage(page).Append(stream, exportFile)
            Assert.True(stream.SaveFile(exportFile))
            stream.Dispose()
        End Sub

        Private Shared Sub Near(expected As SdoPoint, actual As SdoPoint)
            ' Each coordinate is compared to 6 decimal places.
            Assert.Equal(expected.X, actual.X, 6)
            Assert.Equal(expected.Y, actual.Y, 6)
        End Sub

        ''' <summary>
        ''' A version 3.51 JWW file in the field order DirectJWWStream reads: an all-default header
        ''' with scale 1, then one line (CDataSen), one full circle (CDataEnko), one text (CDataMoji) per
        ''' entry of mojis, and no lists, or with listClass one list holding one element of that class.
        ''' </summary>
        Private Shared Sub WriteJww(path As String, Optional mojis As String() = Nothing, Optional listClass As String = Nothing)
            Using w As New IO.BinaryWriter(IO.File.Create(path))
                ' ints writes n zero Int32 values, dbls writes n zero doubles, and texts writes n
                ' zero bytes. repeat runs body n times. The runs below must match the reader's
                ' field order count for count; shifting one field shifts every later read.
                Dim ints = Sub(n As Integer)
                               For k As Integer = 1 To n : w.Write(0I) : Next
                           End Sub
                Dim dbls = Sub(n As Integer)
                               For k As Integer = 1 To n : w.Write(0.0R) : Next
                           End Sub
                Dim texts = Sub(n As Integer)
                                For k As Integer = 1 To n : w.Write(CByte(0)) : Next
                            End Sub
                Dim repeat = Sub(n As Integer, body As Action)
                                 For k As Integer = 1 To n : body() : Next
                             End Sub
                ' The file starts with the ASCII signature "JwwData." followed by the version 351
                ' as an Int32.
                w.Write(System.Text.Encoding.ASCII.GetBytes("JwwData."))
                w.Write(351I)
                texts(1)
                ints(2)
                repeat(16, Sub()
                               ints(2) : w.Write(1.0R) : ints(1) : ints(32)
                           End Sub)
                ints(14) : ints(5) : ints(1) : ints(1)
                dbls(3) : ints(2) : dbls(5)
                texts(256) : texts(16)
                dbls(2) : ints(1) : dbls(1)
                dbls(2) : ints(1) : dbls(6)
                repeat(8, Sub()
                              dbls(3) : ints(1)
                          End Sub)
                dbls(3) : ints(1) : dbls(3) : ints(1)
                dbls(10) : dbls(1)
                ints(20)
                repeat(10, Sub()
                               ints(2) : dbls(1)
                           End Sub)
                ints(32) : ints(25) : ints(16)
                ints(16) : dbls(9) : ints(2)
                repeat(10, Sub()
                               dbls(3) : ints(1)
                           End Sub)
                dbls(3) : ints(2) : dbls(2) : ints(1)
                dbls(3) : dbls(3)

                ' Writes the class record that comes before each element: a -1 short, a 0 short,
                ' the name's length as a short, its ASCII bytes, a zero Int32, a 1 byte and five
                ' zero shorts.
                Dim prefix = Sub(className As String)
                                 w.Write(CShort(-1)) : w.Write(CShort(0))
                                 w.Write(CShort(className.Length)) : w.Write(System.Text.Encoding.ASCII.GetBytes(className))
                                 w.Write(0I) : w.Write(CByte(1))
                                 For k As Integer = 1 To 5 : w.Write(CShort(0)) : Next
                             End Sub
                If mojis Is Nothing Then mojis = New String() {}
                ' The element count is the line plus the circle plus one text per entry in mojis,
                ' so with no mojis it is 2.
                w.Write(CShort(2 + mojis.Length))
                prefix("CDataSen")
                w.Write(10.0R) : w.Write(20.0R) : w.Write(110.0R) : w.Write(70.0R)
                prefix("CDataEnko")
                ' After the center (50, 50) and radius 25, the circle's span runs from 0 to 2π,
                ' which makes it a full circle.
                w.Write(50.0R) : w.Write(50.0R) : w.Write(25.0R) : w.Write(0.0R) : w.Write(2 * Math.PI) : w.Write(0.0R) : w.Write(1.0R) : w.Write(1I)
                For Each moji As String In mojis
                    prefix("CDataMoji")
                    dbls(4) : ints(1) : w.Write(3.0R) : w.Write(3.0R) : dbls(2) : texts(1)
                    ' The text's length is written as one byte, and CByte throws an
                    ' OverflowException for a text longer than 255 characters.
                    w.Write(CByte(moji.Length)) : w.Write(System.Text.Encoding.ASCII.GetBytes(moji))
                Next
                If listClass Is Nothing Then
                    w.Write(CShort(0))
                Else
                    ' With listClass set, the list count is 1, and a CDataList record follows. Its
                    ' single element is written by prefix under the given class name.
                    w.Write(CShort(1)) : ints(1) : w.Write(CShort(9)) : w.Write(System.Text.Encoding.ASCII.GetBytes("CDataList"))
                    w.Write(New Byte(14) {}) : ints(3) : texts(1)
                    w.Write(CShort(1))
                    prefix(listClass)
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Checks each ancestor of the test's base directory, nearest first, for the relative path
        ''' and returns the first file that exists. When the walk passes the root, it throws
        ''' FileNotFoundException with the relative path as its message.
        ''' </summary>
        Friend Shared Function FindRepoFile(relative As String) As String
            Dim dir As New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
            While dir IsNot Nothing
                Dim candidate As String = IO.Path.Combine(dir.FullName, relative)
                If IO.File.Exists(candidate) Then Return candidate
                dir = dir.Parent
            End While
            Throw New IO.FileNotFoundException(relative)
        End Function

    End Class

End Namespace
