' Handles the page's zoom, its scrolling view position and its drawing. Every view change is
' written to both _screenGraphics and _windowGraphics so the two stay aligned. The Left and Top
' setters keep the paper within its margins on each anchored side. World Y grows upward while
' device Y grows downward, which is why view tops add the height where lefts subtract the width.
' SetZoom runs in a fixed order: filter the value, take the world point under the focus, rescale,
' move the view back over that point, update the scroll bars, redraw, then raise ZoomChanged. Draw
' paints the paper, the shapes, the grid, the link points and the selection in layers, and only
' the screen pass repaints the window picture box.
Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports Belsara.DrawingObjects.IO


Partial Public Class SdoPage
    Inherits BaseCollections.DataCountKeyObjectItemBase(Of SdoPages, SdoPage)


#Region " Fields "

#End Region


#Region " View "

    ''' <summary>
    ''' Each anchored side is clamped in device pixels and then turned back into world units. With a
    ''' Right anchor, a 1000 px paper, a 20 px margin and an 800 px view give a largest left of 1000
    ''' + 20 - 800 = 220 px. The Left check runs second, so when the paper is narrower than the
    ''' view, the -margin lower bound wins. The value is written only when it changes.
    ''' </summary>
    Protected WriteOnly Property ScreenViewWorldLeft As Double
        Set(value As Double)
            Dim maxLeft As Integer
            If (_paperAnchor And AnchorStyles.Right) <> 0 Then
                maxLeft = Me(_screenGraphics).Width + _paperMarginPixel.X - _screenGraphics.ViewDeviceWidth
                If _screenGraphics.GetDeviceWidth(value) > maxLeft Then
                    value = _screenGraphics.GetWorldWidth(maxLeft)
                End If
            End If
            Dim minLeft As Integer
            If (_paperAnchor And AnchorStyles.Left) <> 0 Then
                minLeft = 0 - _paperMarginPixel.X
                If _screenGraphics.GetDeviceWidth(value) < minLeft Then
                    value = _screenGraphics.GetWorldWidth(minLeft)
                End If
            End If
            If value <> _screenGraphics.ViewWorldLeft Then
                _screenGraphics.ViewWorldLeft = value
                _windowGraphics.ViewWorldLeft = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' This mirrors the left setter on the vertical axis. With a Bottom anchor, the top may not
    ''' drop below viewHeight - margin pixels. With a Top anchor, it may not rise above the paper
    ''' height plus the margin. The Top check runs last, so it wins when the two bounds conflict.
    ''' </summary>
    Protected WriteOnly Property ScreenViewWorldTop As Double
        Set(value As Double)
            If (_paperAnchor And AnchorStyles.Bottom) <> 0 Then
                Dim minTop As Integer = 0 - _paperMarginPixel.Y + _screenGraphics.ViewDeviceHeight
                If _screenGraphics.GetDeviceHeight(value) < minTop Then
                    value = _screenGraphics.GetWorldHeight(minTop)
                End If
            End If
            If (_paperAnchor And AnchorStyles.Top) <> 0 Then
                Dim maxTop As Integer = _paperMarginPixel.Y + Me(_screenGraphics).Height
                If _screenGraphics.GetDeviceHeight(value) > maxTop Then
                    value = _screenGraphics.GetWorldHeight(maxTop)
                End If
            End If
            If value <> _screenGraphics.ViewWorldTop Then
                _screenGraphics.ViewWorldTop = value
                _windowGraphics.ViewWorldTop = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Width and height are not clamped. Set them before left and top so that those clamps convert
    ''' pixels using the new scale.
    ''' </summary>
    Protected WriteOnly Property ScreenViewWorldWidth As Double
        Set(value As Double)
            _screenGraphics.ViewWorldWidth = value
            _windowGraphics.ViewWorldWidth = value
        End Set
    End Property

    Protected WriteOnly Property ScreenViewWorldHeight As Double
        Set(value As Double)
            _screenGraphics.ViewWorldHeight = value
            _windowGraphics.ViewWorldHeight = value
        End Set
    End Property

    ''' <summary>
    ''' At exactly 100 the world size equals the device size, with no division. Otherwise, an
    ''' 800x600 view at zoom 200 gives a world width of 800 / 2 = 400, and a height of 400 * 600 /
    ''' 800 = 300, which keeps the device aspect ratio.
    ''' </summary>
    Protected Sub RefreshViewScale(ByVal zoom As Double)
        If _ownerContainer IsNot Nothing Then
            Dim deviceWidth As Integer = _screenGraphics.ViewDeviceWidth
            Dim deviceHeight As Integer = _screenGraphics.ViewDeviceHeight
            If zoom = 100.0 Then
                ScreenViewWorldWidth = deviceWidth
                ScreenViewWorldHeight = deviceHeight
            Else
                ScreenViewWorldWidth = deviceWidth / (zoom / 100.0)
                ScreenViewWorldHeight = _screenGraphics.ViewWorldWidth * deviceHeight / deviceWidth
            End If
        End If
    End Sub

    ''' <summary>
    ''' Places the view so that oldFocusWorldLocation sits under focusDeviceLocation at the current
    ''' scale. For example, world point (500, 300), device focus (200, 150) and 0.5 world units per
    ''' pixel give left 500 - 100 = 400 and top 300 + 75 = 375. The top adds because world Y runs
    ''' upward. At paper scale 1 and zoom 100, the pixel point is used directly.
    ''' </summary>
    Protected Sub RefreshViewLocation(ByVal oldFocusWorldLocation As SdoPoint, ByVal focusDeviceLocation As Point)
        If _ownerContainer IsNot Nothing Then
            If _paperScale = 1.0 AndAlso _zoom = 100.0 Then
                Dim pixelPoint As Point = _screenGraphics.GetPixelPoint(oldFocusWorldLocation)
                ScreenViewWorldLeft = pixelPoint.X - focusDeviceLocation.X
                ScreenViewWorldTop = pixelPoint.Y + focusDeviceLocation.Y
            Else
                Dim deviceWidth As Integer = _screenGraphics.ViewDeviceWidth
                Dim deviceHeight As Integer = _screenGraphics.ViewDeviceHeight
                Dim worldWidth As Double = _screenGraphics.ViewWorldWidth
                Dim worldHeight As Double = _screenGraphics.ViewWorldHeight
                ScreenViewWorldLeft = oldFocusWorldLocation.X - focusDeviceLocation.X * worldWidth / deviceWidth
                ScreenViewWorldTop = oldFocusWorldLocation.Y + focusDeviceLocation.Y * worldHeight / deviceHeight
            End If
        End If
    End Sub

#End Region


#Region " Zoom "

    Public ReadOnly Property Zoom As Double
        Get
            Return _zoom
        End Get
    End Property

    Public Sub SetZoom(ByVal value As Double)
        ' Zooms about the device point at the current view centre, so the centre stays where it
        ' is.
        SetZoom(value, _screenGraphics.GetDevicePoint(_screenGraphics.ViewWorldCenter))
    End Sub

    Public Sub SetZoom(ByVal value As Double, ByVal focusDeviceLocation As Point)
        ' If the filtered value equals the current zoom, nothing below runs: no redraw and no
        ' event.
        value = ZoomLimitFilter(_zoom, value)
        If value <> _zoom Then
            ' The focus world point must be read before the rescale, because RefreshViewScale
            ' changes the mapping from device to world.
            Dim focusWorldLocation As SdoPoint = _screenGraphics.GetWorldPoint(focusDeviceLocation)
            _zoom = value
            RefreshViewScale(_zoom)
            RefreshViewLocation(focusWorldLocation, focusDeviceLocation)
            AdjustScrollBarPos()
            Draw()
            RaiseEvent ZoomChanged(Me, New EventArgs())
        End If
    End Sub

    ''' <summary>
    ''' Clamps the zoom to the range 0.01 to 3000. Any value whose rounded integer is 100, such as
    ''' 99.7, snaps to exactly 100.0, so the exact-100 paths in RefreshViewScale and
    ''' RefreshViewLocation are taken.
    ''' </summary>
    Protected Function ZoomLimitFilter(ByVal oldZoom As Double, ByVal newZoom As Double) As Double
        If newZoom < 0.01 Then
            newZoom = 0.01
        ElseIf newZoom > 3000.0 Then
            newZoom = 3000.0
        End If
        If CInt(SdoPoint.GetRoundPointValue(newZoom)) = 100 Then
            newZoom = 100.0
        End If
        Return newZoom
    End Function

    ''' <summary>
    ''' Fits the union of the paper rectangle (0,0 to PaperWorldSize) and the range of all shapes,
    ''' leaving the paper margin in pixels around it.
    ''' </summary>
    Public Sub ZoomAll()
        Dim worldSize As SdoSize = PaperWorldSize
        Dim viewRect As SdoRectRegion = New SdoRectRegion(0.0, 0.0, worldSize.Width, worldSize.Height)
        If _shapes.Count <> 0 Then
            Dim rangeRect As SdoRectRegion = _shapes.GetAllRangeRect()
            If viewRect.X1 > rangeRect.X1 Then
                viewRect.X1 = rangeRect.X1
            End If
            If viewRect.Y1 > rangeRect.Y1 Then
                viewRect.Y1 = rangeRect.Y1
            End If
            If viewRect.X2 < rangeRect.X2 Then
                viewRect.X2 = rangeRect.X2
            End If
            If viewRect.Y2 < rangeRect.Y2 Then
                viewRect.Y2 = rangeRect.Y2
            End If
        End If
        ZoomArea(viewRect, _paperMarginPixel)
    End Sub

    Public Sub ZoomArea(ByVal viewRect As SdoRectRegion)
        ZoomArea(viewRect, New Point(0, 0))
    End Sub

    ''' <summary>
    ''' Chooses the axis that limits the fit, sets the world size from it and centres the rectangle
    ''' on the other axis. For example, an 800x600 view with no margin and a 400x200 rectangle: 0.75
    ''' &gt;= 0.5, so the scale is 2, the world size is 400x300, left is X1, and the top is Y1 - 50
    ''' + 300 = Y2 + 50.
    ''' </summary>
    Protected Sub ZoomArea(ByVal viewRect As SdoRectRegion, ByVal pixelMargin As Point)
        viewRect.Optimize()
        Dim deviceWidth As Integer = _screenGraphics.ViewDeviceWidth
        Dim deviceHeight As Integer = _screenGraphics.ViewDeviceHeight
        Dim left As Double
        Dim top As Double
        Dim paperPixelSize As Size = PaperSize
        Dim rectSize As SdoSize = New SdoSize(viewRect.X2 - viewRect.X1, viewRect.Y2 - viewRect.Y1)
        ' A zero-width rectangle with a non-zero height makes the right side infinite, so the
        ' height branch is taken.
        If (deviceHeight - pixelMargin.Y * 2) / (deviceWidth - pixelMargin.X * 2) >= rectSize.Height / rectSize.Width Then
            Dim scale As Double = (deviceWidth - pixelMargin.X * 2) / rectSize.Width
            ScreenViewWorldWidth = deviceWidth / scale
            ScreenViewWorldHeight = _screenGraphics.ViewWorldWidth * deviceHeight / deviceWidth
        Else
            Dim scale As Double = (deviceHeight - pixelMargin.Y * 2) / rectSize.Height
            ScreenViewWorldHeight = deviceHeight / scale
            ScreenViewWorldWidth = _screenGraphics.ViewWorldHeight * deviceWidth / deviceHeight
        End If
        left = -((_screenGraphics.ViewWorldWidth - rectSize.Width) / 2.0) + viewRect.X1
        top = -((_screenGraphics.ViewWorldHeight - rectSize.Height) / 2.0) + viewRect.Y1
        ScreenViewWorldLeft = left
        ScreenViewWorldTop = _screenGraphics.ViewWorldHeight + top
        ' Resetting _zoom to 0 makes the clamped value below always differ from it, so SetZoom
        ' always runs. It then redraws, updates the scroll bars and raises ZoomChanged with the
        ' fitted zoom, here 800 * 100 / 400 = 200.
        _zoom = 0.0
        SetZoom(deviceWidth * 100 / _screenGraphics.ViewWorldWidth)
    End Sub

    Public Sub ZoomIn(Optional ByVal rate As Double = 0.0)
        ZoomIn(_screenGraphics.ViewDeviceCenter, rate)
    End Sub

    ''' <summary>
    ''' A rate of 0 means the root's MouseWheelZoomRate. At zoom 100 with a rate of 1.25, ZoomIn
    ''' gives 125 and ZoomOut gives 80.
    ''' </summary>
    Public Sub ZoomIn(ByVal focusLocationDevice As Point, Optional ByVal rate As Double = 0.0)
        If rate = 0.0 Then
            rate = _ownerCollection.Root.MouseWheelZoomRate
        End If
        SetZoom(_zoom * rate, focusLocationDevice)
    End Sub

    Public Sub ZoomOut(Optional ByVal rate As Double = 0.0)
        ZoomOut(_screenGraphics.ViewDeviceCenter, rate)
    End Sub

    Public Sub ZoomOut(ByVal focusLocationDevice As Point, Optional ByVal rate As Double = 0.0)
        If rate = 0.0 Then
            rate = _ownerCollection.Root.MouseWheelZoomRate
        End If
        SetZoom(_zoom / rate, focusLocationDevice)
    End Sub

#End Region


#Region " Methods "

    ''' <summary>
    ''' Copies _zoom directly instead of calling SetZoom, so there is no redraw, no scroll-bar
    ''' update and no ZoomChanged. Width and height, which are not clamped, are copied first, so
    ''' left and top are clamped using the imported scale.
    ''' </summary>
    Public Sub ImportViewLocation(ByVal sourceItem As SdoPage)
        With sourceItem
            _zoom = ._zoom
            ScreenViewWorldWidth = .ScreenGraphics.ViewWorldWidth
            ScreenViewWorldHeight = .ScreenGraphics.ViewWorldHeight
            ScreenViewWorldLeft = .ScreenGraphics.ViewWorldLeft
            ScreenViewWorldTop = .ScreenGraphics.ViewWorldTop
        End With
    End Sub

    ''' <summary>
    ''' Copies the page settings and the layers. The list of region-find layer keys is refilled
    ''' rather than shared with the source. Shapes and the zoom or view are not touched here.
    ''' ImportViewLocation handles the view.
    ''' </summary>
    Public Overrides Sub Import(ByVal sourceItem As SdoPage)
        _lineWidthDraw = sourceItem._lineWidthDraw
        _lineWidthEdgeDraw = sourceItem._lineWidthEdgeDraw
        _paper = sourceItem._paper
        _paperScale = sourceItem._paperScale
        _paperOrientation = sourceItem._paperOrientation
        _paperMarginPixel = sourceItem._paperMarginPixel
        _paperOriginalSize = sourceItem._paperOriginalSize
        _paperVisible = sourceItem._paperVisible
        _paperHeaderText = sourceItem._paperHeaderText
        _paperAnchor = sourceItem._paperAnchor
        _gridVisible = sourceItem._gridVisible
        _gridHorizonInterval = sourceItem._gridHorizonInterval
        _gridVerticalInterval = sourceItem._gridVerticalInterval
        _gridLineColor = sourceItem._gridLineColor
        _gridLineStyle = sourceItem._gridLineStyle
        _gridLineWidth = sourceItem._gridLineWidth
        _layers.Import(sourceItem._layers)
        _activeLayerKey = sourceItem._activeLayerKey
        _activeRegionFindLayerKeys.Clear()
        _activeRegionFindLayerKeys.AddRange(sourceItem._activeRegionFindLayerKeys)
    End Sub

    ''' <summary>
    ''' Scrolls as little as possible so that the rectangle, grown by the margin, fits inside the
    ''' view. The margin is converted with the width scale and used on both axes. For example, left
    ''' 0, width 400 and a region of 350 to 450 with a 10 unit margin give left = 460 - 400 = 60.
    ''' The second test wins when the region is larger than the view, so the left and top edges take
    ''' priority.
    ''' </summary>
    Public Function EnsureVisible(ByVal rectRegion As SdoRectRegion, ByVal pixelMargin As Integer) As Boolean
        Dim left As Double
        Dim margin As Double
        Dim region As SdoRectRegion
        Dim top As Double
        Dim moved As Boolean = False
        region = New SdoRectRegion(rectRegion)
        margin = _screenGraphics.GetWorldWidth(pixelMargin)
        region.X1 = region.X1 - margin
        region.Y1 = region.Y1 - margin
        region.X2 = region.X2 + margin
        region.Y2 = region.Y2 + margin
        left = _screenGraphics.ViewWorldLeft
        If left < region.X2 - _screenGraphics.ViewWorldWidth Then
            left = region.X2 - _screenGraphics.ViewWorldWidth
        End If
        If left > region.X1 Then
            left = region.X1
        End If
        top = _screenGraphics.ViewWorldTop
        If top > region.Y1 + _screenGraphics.ViewWorldHeight Then
            top = region.Y1 + _screenGraphics.ViewWorldHeight
        End If
        If top < region.Y2 Then
            top = region.Y2
        End If
        ' Writes the graphics directly, so the anchor clamps of the ScreenViewWorld setters do not
        ' apply here. It returns True only when the view moved, in which case the scroll bars and
        ' the drawing are refreshed.
        If _screenGraphics.ViewWorldLeft <> left OrElse _screenGraphics.ViewWorldTop <> top Then
            _screenGraphics.ViewWorldLeft = left
            _screenGraphics.ViewWorldTop = top
            _windowGraphics.ViewWorldLeft = left
            _windowGraphics.ViewWorldTop = top
            AdjustScrollBarPos()
            Draw()
            moved = True
        End If
        Return moved
    End Function

    ''' <summary>
    ''' Puts the rectangle's centre at the view centre. Left is the centre X minus half the width,
    ''' and top is the centre Y plus half the height, because world Y runs upward. Like
    ''' EnsureVisible, it skips the anchor clamps and returns whether the view moved.
    ''' </summary>
    Public Function CenterVisible(ByVal rectRegion As SdoRectRegion) As Boolean
        Dim center As SdoPoint
        Dim left As Double
        Dim top As Double
        Dim moved As Boolean = False
        center = rectRegion.Center
        left = center.X - _screenGraphics.ViewWorldWidth / 2.0
        top = center.Y + _screenGraphics.ViewWorldHeight / 2.0
        If _screenGraphics.ViewWorldLeft <> left OrElse _screenGraphics.ViewWorldTop <> top Then
            _screenGraphics.ViewWorldLeft = left
            _screenGraphics.ViewWorldTop = top
            _windowGraphics.ViewWorldLeft = left
            _windowGraphics.ViewWorldTop = top
            AdjustScrollBarPos()
            Draw()
            moved = True
        End If
        Return moved
    End Function

#End Region


#Region " Draw "

    ''' <summary>
    ''' Does nothing until _screenDrawArgs has been set.
    ''' </summary>
    Public Sub Draw()
        If _screenDrawArgs IsNot Nothing Then
            Draw(_screenDrawArgs)
        End If
    End Sub

    ''' <summary>
    ''' The layer order matters: paper face, background shapes, paper frame, header, grid, link
    ''' points under the shapes, shapes, link points over them, then function points. Only the
    ''' screen pass clears the background and adds the selection. Invalidate followed by Update
    ''' makes the window picture box repaint at once.
    ''' </summary>
    Public Sub Draw(ByVal d As SdoShapeDrawArgs)
        If d.Graphics Is _screenGraphics Then
            d.Graphics.Clear(EnvironmentColors.Background)
        End If
        ' Only the first starting-point shape is used to align the link points of other pages.
        Dim startingPointShapeKey As SdoShapeKeys = SdoShapeKeys.None
        If _shapes.StartingPointShapeKeys.Count <> 0 Then
            startingPointShapeKey = _shapes.StartingPointShapeKeys(0)
        End If
        If d.PaperDraw Then
            DrawPaperFace(d)
        End If
        _shapes.DrawBackground(d)
        If d.PaperDraw Then
            DrawPaperFrame(d)
        End If
        If d.PaperDraw AndAlso _paperHeaderText.Length <> 0 Then
            DrawPaperHeaderText(d)
        End If
        If d.GridDraw Then
            DrawGrid(d)
        End If
        If d.FunctionPointsDraw AndAlso _ownerCollection IsNot Nothing Then
            DrawOutPageLinkConnectPoint(d, startingPointShapeKey, True)
        End If
        _shapes.Draw(d)
        If d.FunctionPointsDraw AndAlso _ownerCollection IsNot Nothing Then
            DrawOutPageLinkConnectPoint(d, startingPointShapeKey, False)
        End If
        If d.FunctionPointsDraw Then
            _shapes.DrawFunctionPoints(d)
        End If
        If d.Graphics Is _screenGraphics Then
            If _selection.Count <> 0 Then
                _selection.Draw(_shapeSelectionDrawArgs)
            End If
            WindowClear()
            _windowPictureBox.Invalidate()
            _windowPictureBox.Update()
        End If
    End Sub

    ''' <summary>
    ''' In monochrome, the paper colour is converted to grey, as it is in the frame, header and
    ''' grid.
    ''' </summary>
    Protected Sub DrawPaperFace(ByVal d As SdoShapeDrawArgs)
        Dim brush As SolidBrush
        Dim worldSize As SdoSize = PaperWorldSize
        Dim topLeft As SdoPoint
        Dim bottomRight As SdoPoint
        Dim paperColor As Color
        If Not d.Monochrome Then
            paperColor = EnvironmentColors.Paper
        Else
            With EnvironmentColors
                paperColor = SdoTools.ConvGrayScaleColor(.Paper)
            End With
        End If
        brush = New SolidBrush(paperColor)
        topLeft = New SdoPoint(0.0, 0.0)
        bottomRight = New SdoPoint(worldSize.Width, worldSize.Height)
        d.Graphics.FillRectangle(brush, topLeft, bottomRight)
        brush.Dispose()
    End Sub

    Protected Sub DrawPaperFrame(ByVal d As SdoShapeDrawArgs)
        Dim pen As Pen
        Dim worldSize As SdoSize = PaperWorldSize
        Dim topLeft As SdoPoint
        Dim bottomRight As SdoPoint
        Dim borderColor As Color
        If Not d.Monochrome Then
            borderColor = EnvironmentColors.PaperBorder
        Else
            With EnvironmentColors
                borderColor = SdoTools.ConvGrayScaleColor(.PaperBorder)
            End With
        End If
        pen = New Pen(borderColor, 0.0F)
        topLeft = New SdoPoint(0.0, 0.0)
        bottomRight = New SdoPoint(worldSize.Width, worldSize.Height)
        d.Graphics.DrawRectangle(pen, topLeft, bottomRight)
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Finds the device position of the paper's top-left corner, world (0, height), and moves it up
    ''' by the text height less 1 so that the text sits just above the paper. For example, a device
    ''' Y of 40 and a text height of 18 give 23. The point is converted back to world units for
    ''' DrawString.
    ''' </summary>
    Protected Sub DrawPaperHeaderText(ByVal d As SdoShapeDrawArgs)
        Dim brush As SolidBrush
        Dim graphics As SdoGraphics = d.Graphics
        Dim location As Point
        Dim headerColor As Color
        If Not d.Monochrome Then
            headerColor = EnvironmentColors.PaperHeader
        Else
            With EnvironmentColors
                headerColor = SdoTools.ConvGrayScaleColor(.PaperHeader)
            End With
        End If
        brush = New SolidBrush(headerColor)
        location = graphics.GetDevicePoint(0.0, PaperWorldSize.Height)
        location.Y = location.Y - CInt(graphics.Device.MeasureString(_paperHeaderText, Root.PaperHeaderFont).Height) + 1
        graphics.DrawString(_paperHeaderText, Root.PaperHeaderFont, brush, graphics.GetWorldPoint(location))
        brush.Dispose()
    End Sub

    ''' <summary>
    ''' The grid is anchored at the centre of the first starting-point shape, or at the world origin
    ''' if there is none. Lines are drawn in device pixels, inset 1 px inside the paper's edges. A
    ''' positive interval is needed for the loops to end, which is why each axis is guarded.
    ''' </summary>
    Protected Sub DrawGrid(ByVal d As SdoShapeDrawArgs)
        Dim worldSize As SdoSize
        Dim origin As Point
        Dim pen As Pen
        Dim graphics As SdoGraphics = d.Graphics
        Dim lineColor As Color
        Dim gridOrigin As SdoPoint
        Dim penWidth As Single = CSng(_gridLineWidth)
        lineColor = If(d.Monochrome, SdoTools.ConvGrayScaleColor(_gridLineColor), _gridLineColor)
        pen = New Pen(lineColor, penWidth)
        pen.DashStyle = _gridLineStyle
        gridOrigin = New SdoPoint(0.0, 0.0)
        If _shapes.StartingPointShapeKeys.Count <> 0 Then
            gridOrigin = _shapes(_shapes.StartingPointShapeKeys(0)).Center
        End If
        worldSize = PaperWorldSize
        origin = graphics.GetDevicePoint(0.0, 0.0)
        If _gridHorizonInterval > 0.0 Then
            Dim index As Integer = 0
            ' Walks upward from the grid origin and stops past the paper top. The second loop
            ' walks downward from one step below the origin and stops below 0. For example, origin
            ' 25, interval 10 and height 100 give 25, 35 … 95, then 15 and 5.
            Do
                Dim y As Double = gridOrigin.Y + index * _gridHorizonInterval
                If y > 0.0 Then
                    If y > worldSize.Height Then
                        Exit Do
                    End If
                    Dim lineEnd As Point = graphics.GetDevicePoint(worldSize.Width, y)
                    graphics.Device.DrawLine(pen, origin.X + 1, lineEnd.Y, lineEnd.X - 1, lineEnd.Y)
                End If
                index += 1
            Loop
            index = -1
            Do
                Dim y As Double = gridOrigin.Y + index * _gridHorizonInterval
                If y < worldSize.Height Then
                    If y < 0.0 Then
                        Exit Do
                    End If
                    Dim lineEnd As Point = graphics.GetDevicePoint(worldSize.Width, y)
                    graphics.Device.DrawLine(pen, origin.X + 1, lineEnd.Y, lineEnd.X - 1, lineEnd.Y)
                End If
                index -= 1
            Loop
        End If
        If _gridVerticalInterval > 0.0 Then
            Dim index As Integer = 0
            Do
                Dim x As Double = gridOrigin.X + index * _gridVerticalInterval
                If x > 0.0 Then
                    If x > worldSize.Width Then
                        Exit Do
                    End If
                    Dim lineEnd As Point = graphics.GetDevicePoint(x, worldSize.Height)
                    ' Device Y grows downward, so origin.Y - 1 and lineEnd.Y + 1 both move one
                    ' pixel inward from the paper's bottom and top.
                    graphics.Device.DrawLine(pen, lineEnd.X, origin.Y - 1, lineEnd.X, lineEnd.Y + 1)
                End If
                index += 1
            Loop
            index = -1
            Do
                Dim x As Double = gridOrigin.X + index * _gridVerticalInterval
                If x < worldSize.Width Then
                    If x < 0.0 Then
                        Exit Do
                    End If
                    Dim lineEnd As Point = graphics.GetDevicePoint(x, worldSize.Height)
                    graphics.Device.DrawLine(pen, lineEnd.X, origin.Y - 1, lineEnd.X, lineEnd.Y + 1)
                End If
                index -= 1
            Loop
        End If
        pen.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the link connect points of every other page that has function-point shapes. When both
    ''' pages have starting-point shapes at different centres, the shared view is shifted by the
    ''' difference. For example, another page's start at X 110 and this page's at X 100 shift the
    ''' left by 10, so the two pages line up on their starting points.
    ''' </summary>
    Protected Sub DrawOutPageLinkConnectPoint(ByVal d As SdoShapeDrawArgs, ByVal startingPointShapeKey As SdoShapeKeys, ByVal shapeOnly As Boolean)
        Dim graphics As SdoGraphics = d.Graphics
        Dim viewLeft As Double = graphics.ViewWorldLeft
        Dim viewTop As Double = graphics.ViewWorldTop
        Dim shifted As Boolean
        Dim offsetX As Double
        Dim offsetY As Double
        Dim pageShapes As SdoShapes
        Dim startingShape As SdoShape
        For Each page As SdoPage In _ownerCollection
            If page IsNot Me AndAlso page.Shapes.FunctionPointShapeKeys.Count <> 0 Then
                pageShapes = page.Shapes
                shifted = False
                offsetX = 0.0
                offsetY = 0.0
                If startingPointShapeKey <> SdoShapeKeys.None AndAlso pageShapes.StartingPointShapeKeys.Count <> 0 Then
                    startingShape = pageShapes(pageShapes.StartingPointShapeKeys(0))
                    If Not startingShape.Center.Identical(_shapes(startingPointShapeKey).Center) Then
                        offsetX = startingShape.Center.X - _shapes(startingPointShapeKey).Center.X
                        offsetY = startingShape.Center.Y - _shapes(startingPointShapeKey).Center.Y
                        shifted = True
                    End If
                End If
                If shifted Then
                    graphics.ViewWorldLeft = viewLeft + offsetX
                    graphics.ViewWorldTop = viewTop + offsetY
                End If
                pageShapes.DrawPageLinkConnectPoints(d, shapeOnly)
                ' The view must be restored, because the same graphics object is used for the
                ' drawing that follows.
                If shifted Then
                    graphics.ViewWorldLeft = viewLeft
                    graphics.ViewWorldTop = viewTop
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Both overloads pass the page's current action shapes, paste pin and last mouse-move location
    ''' on to the full overload.
    ''' </summary>
    Public Sub DrawMovingPasteShapes()
        DrawMovingPasteShapes(_mouseActionDrawArgs, _activeActionShapes, True, _pasteShapesPin, _actionMouseMoveLocation)
    End Sub

    Public Sub DrawMovingPasteShapes(ByVal d As SdoMouseActionDrawArgs)
        DrawMovingPasteShapes(d, _activeActionShapes, True, _pasteShapesPin, _actionMouseMoveLocation)
    End Sub

#End Region

#Region "ZoomChanged"

#End Region

End Class
