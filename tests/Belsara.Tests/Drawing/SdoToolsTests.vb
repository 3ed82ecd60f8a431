Imports System.Drawing
Imports Belsara.DrawingObjects
Imports Xunit

Namespace DrawingLibrary

    ''' <summary>The geometry rules in SdoTools that drawing, hit-testing, snapping and export rest on.</summary>
    Public Class SdoToolsTests

        ''' <summary>
        ''' Compares each coordinate to 6 decimal places, so float error from trigonometry does not
        ''' fail the tests.
        ''' </summary>
        Private Shared Sub Near(expected As SdoPoint, actual As SdoPoint)
            Assert.Equal(expected.X, actual.X, 6)
            Assert.Equal(expected.Y, actual.Y, 6)
        End Sub

        <Fact>
        Public Sub PointsAndSegments()
            ' Rotation is counter-clockwise about the centre; angles are radians, Y grows upward.
            Near(New SdoPoint(10, 20), SdoTools.GetRotationPoint(New SdoPoint(20, 10), New SdoPoint(10, 10), Math.PI / 2))
            ' The direction straight up from (0,0) to (0,5) is +π/2; the reversed segment gives
            ' −π/2, so angles are signed rather than folded into 0 to 2π.
            Assert.Equal(Math.PI / 2, SdoTools.GetLineAngle(New SdoPoint(0, 0), New SdoPoint(0, 5)), 9)
            Assert.Equal(-Math.PI / 2, SdoTools.GetLineAngle(New SdoPoint(0, 5), New SdoPoint(0, 0)), 9)
            ' The segment of length 10 is lengthened by 3 past its second point, giving (13, 0).
            Near(New SdoPoint(13, 0), SdoTools.GetLineExtend(New SdoPoint(0, 0), New SdoPoint(10, 0), 3))
            ' CCW gives 1 for a left turn, −1 for a right turn and 0 when the three points are
            ' collinear.
            Assert.Equal(1, SdoTools.CCW(New SdoPoint(0, 0), New SdoPoint(1, 0), New SdoPoint(1, 1)))
            Assert.Equal(-1, SdoTools.CCW(New SdoPoint(0, 0), New SdoPoint(1, 0), New SdoPoint(1, -1)))
            Assert.Equal(0, SdoTools.CCW(New SdoPoint(0, 0), New SdoPoint(1, 0), New SdoPoint(2, 0)))

            ' The nearest point is the foot of the perpendicular, clamped to the segment.
            Near(New SdoPoint(4, 0), SdoTools.GetPointNearDistanceLine(4, 3, New SdoPoint(0, 0), New SdoPoint(10, 0)))
            ' The perpendicular foot of (14, 3) would be (14, 0), past the end, so it is clamped
            ' to (10, 0).
            Near(New SdoPoint(10, 0), SdoTools.GetPointNearDistanceLine(14, 3, New SdoPoint(0, 0), New SdoPoint(10, 0)))
            ' Distance is measured to the clamped point (10, 0): √(4² + 3²) = 5, not the
            ' perpendicular 3.
            Assert.Equal(5, SdoTools.GetDistanceLineAndPoint(New SdoPoint(0, 0), New SdoPoint(10, 0), New SdoPoint(14, 3)), 9)
            Assert.True(SdoTools.PointOnLine(New SdoPoint(5, 5), New SdoPoint(0, 0), New SdoPoint(10, 10)))
            ' (11, 11) lies on the infinite line but past the segment's end, so it does not count.
            Assert.False(SdoTools.PointOnLine(New SdoPoint(11, 11), New SdoPoint(0, 0), New SdoPoint(10, 10)))

            ' Segment crossings: a crossing, a miss beyond one end, parallel lines, a touching end.
            Dim crossing As SdoPoint
            Assert.True(SdoTools.GetLineIntersectPoint(New SdoPoint(0, 0), New SdoPoint(10, 10), New SdoPoint(0, 10), New SdoPoint(10, 0), crossing))
            Near(New SdoPoint(5, 5), crossing)
            ' These lines would meet at (5, 5), but that is past the end (4, 4) of the first
            ' segment.
            Assert.False(SdoTools.GetLineIntersectPoint(New SdoPoint(0, 0), New SdoPoint(4, 4), New SdoPoint(0, 10), New SdoPoint(10, 0), crossing))
            ' Parallel segments report no crossing.
            Assert.False(SdoTools.GetLineIntersectPoint(New SdoPoint(0, 0), New SdoPoint(10, 0), New SdoPoint(0, 1), New SdoPoint(10, 1), crossing))
            ' Contact includes a shared endpoint, an overlap along the same line, but not a
            ' collinear gap of 1.
            Assert.True(SdoTools.LineContactLine(New SdoPoint(0, 0), New SdoPoint(10, 0), New SdoPoint(10, 0), New SdoPoint(10, 5)))
            Assert.True(SdoTools.LineContactLine(New SdoPoint(0, 0), New SdoPoint(10, 0), New SdoPoint(5, 0), New SdoPoint(15, 0)))
            Assert.False(SdoTools.LineContactLine(New SdoPoint(0, 0), New SdoPoint(10, 0), New SdoPoint(11, 0), New SdoPoint(15, 0)))
        End Sub

        <Fact>
        Public Sub RectanglesAndPolygons()
            Dim rect As New SdoRectRegion(0, 0, 10, 10)
            ' Bounds are inclusive: the corner (10, 0) is inside, while x 10.01 is outside.
            Assert.True(SdoTools.PointInRect(rect, 10, 0))
            Assert.False(SdoTools.PointInRect(rect, New SdoPoint(10.01, 5)))
            ' A segment crossing the box with both ends outside still hits it.
            Assert.True(SdoTools.LineInRect(rect, New SdoPoint(-5, 5), New SdoPoint(15, 5)))
            ' The same horizontal run at y 11 passes above the box.
            Assert.False(SdoTools.LineInRect(rect, New SdoPoint(-5, 11), New SdoPoint(15, 11)))
            ' Boxes touching only at the corner (10, 10) count as contact; a gap of 1 at x 11 does
            ' not.
            Assert.True(SdoTools.ContactFillShape(rect, New SdoRectRegion(10, 10, 20, 20)))
            Assert.False(SdoTools.ContactFillShape(rect, New SdoRectRegion(11, 0, 20, 10)))

            ' An L-shaped (concave) polygon, counter-clockwise.
            Dim l As New SdoPoints
            l.Add(0, 0) : l.Add(20, 0) : l.Add(20, 10) : l.Add(10, 10) : l.Add(10, 20) : l.Add(0, 20)
            ' (5, 15) lies in the upper arm of the L; (15, 15) lies in the cut-out notch.
            Assert.True(SdoTools.PointInPolygon(l, 5, 15))
            Assert.False(SdoTools.PointInPolygon(l, 15, 15))
            ' The L is 20×10 plus 10×10 = 300; the area is signed, positive for this
            ' counter-clockwise order and −300 when the order is reversed.
            Assert.Equal(300, SdoTools.GetPolygonArea(l), 9)
            Dim clockwise As New SdoPoints
            For i As Integer = l.Count - 1 To 0 Step -1
                clockwise.Add(l.Item(i))
            Next
            Assert.Equal(-300, SdoTools.GetPolygonArea(clockwise), 9)

            Dim how As Integer
            ' The returned code, case by case: a box wholly inside gives 1, a box straddling the
            ' notch corner gives 2, a box enclosing the whole polygon gives 3, and a box wholly in
            ' the notch gives False with 0.
            Assert.True(SdoTools.RectInPolygon(l, New SdoRectRegion(1, 1, 4, 4), how))
            Assert.Equal(1, how)
            Assert.True(SdoTools.RectInPolygon(l, New SdoRectRegion(5, 5, 15, 15), how))
            Assert.Equal(2, how)
            Assert.True(SdoTools.RectInPolygon(l, New SdoRectRegion(-1, -1, 30, 30), how))
            Assert.Equal(3, how)
            Assert.False(SdoTools.RectInPolygon(l, New SdoRectRegion(12, 12, 18, 18), how))
            Assert.Equal(0, how)
        End Sub

        <Fact>
        Public Sub CirclesArcsAndCorners()
            Dim center As SdoPoint
            Dim radius As Double
            ' Three points on the unit circle give centre (0, 0) and radius 1; three collinear
            ' points give False.
            Assert.True(SdoTools.GetCircleData(New SdoPoint(1, 0), New SdoPoint(0, 1), New SdoPoint(-1, 0), center, radius))
            Near(New SdoPoint(0, 0), center)
            Assert.Equal(1, radius, 9)
            Assert.False(SdoTools.GetCircleData(New SdoPoint(0, 0), New SdoPoint(1, 1), New SdoPoint(2, 2), center, radius))
            ' Radius 2 at angle π/2 from the origin is (0, 2).
            Near(New SdoPoint(0, 2), SdoTools.GetCircleOnPoint(New SdoPoint(0, 0), 2, Math.PI / 2))

            ' Every circle point lies on the circle; the count honours the minimum and the
            ' longest side.
            Dim circle As SdoPoints = SdoTools.CreateCirclePoints(New SdoPoint(5, 5), 100, 8, 10)
            ' Circumference 2π×100 ≈ 628.3, and sides of at most 10 need at least 63 points.
            Assert.True(circle.Count >= 63)
            For i As Integer = 0 To circle.Count - 1
                Assert.Equal(100, SdoTools.GetPointDistance(New SdoPoint(5, 5), circle.Item(i)), 6)
                ' The Mod wraps the last index to 0, so the closing side from the last point back
                ' to the first is checked too.
                Assert.True(SdoTools.GetPointDistance(circle.Item(i), circle.Item((i + 1) Mod circle.Count)) <= 10.0001)
            Next
            ' Radius 1 gives a circumference of about 6.3, shorter than one side of 10, so the
            ' minimum of 8 points sets the count.
            Assert.Equal(8, SdoTools.CreateCirclePoints(New SdoPoint(0, 0), 1, 8, 10).Count)

            ' Arcs run counter-clockwise from start to end, across angle zero when needed.
            Dim arc As SdoPoints = SdoTools.CreateArcPoints(New SdoPoint(0, 0), 10, New SdoPoint(0, -10), New SdoPoint(0, 10), 16, 0)
            ' The arc runs counter-clockwise from −π/2 to π/2 through angle 0, so its middle point
            ' is near (10, 0).
            Near(New SdoPoint(0, -10), arc.Item(0))
            Near(New SdoPoint(0, 10), arc.Item(arc.Count - 1))
            Assert.True(arc.Item(arc.Count \ 2).X > 9.9)
            ' With 4 points, radii 20 and 10, the points fall at quarter turns: (20, 0), then (0,
            ' 10).
            Dim ellipse As SdoPoints = SdoTools.CreateEllipsePoints(New SdoPoint(0, 0), 20, 10, 4, 0)
            Near(New SdoPoint(20, 0), ellipse.Item(0))
            Near(New SdoPoint(0, 10), ellipse.Item(1))

            ' A right-angle corner rounded with radius 2 starts and ends tangent 2 from the vertex.
            Dim corner As New SdoPoints
            corner.Add(0, 0) : corner.Add(10, 0) : corner.Add(10, 10)
            Dim rounded As New SdoPoints
            ' At the corner (10, 0) with radius 2, the tangent points lie 2 from the vertex, at
            ' (8, 0) and (10, 2), about the centre (8, 2); the outer ends (0,0) and (10,10) are
            ' kept.
            SdoTools.CreateCornerCirclePoints(corner, 2, 8, 1, rounded)
            Near(New SdoPoint(0, 0), rounded.Item(0))
            Near(New SdoPoint(8, 0), rounded.Item(1))
            Near(New SdoPoint(10, 2), rounded.Item(rounded.Count - 2))
            Near(New SdoPoint(10, 10), rounded.Item(rounded.Count - 1))
            For i As Integer = 1 To rounded.Count - 2
                Assert.Equal(2, SdoTools.GetPointDistance(New SdoPoint(8, 2), rounded.Item(i)), 6)
            Next
        End Sub

        <Fact>
        Public Sub SplinesOutlinesAndGray()
            ' The Bezier segment for p1-p2 starts at p1 and ends at p2.
            Dim cvt As SdoPoint4 = SdoTools.GetBezierCvt(New SdoPoint(0, 0), New SdoPoint(0, 0), New SdoPoint(10, 10), New SdoPoint(20, 0))
            ' Parameter 0 gives p1 and parameter 1 gives p2.
            Near(New SdoPoint(0, 0), SdoTools.GetBezierData(cvt, 0))
            Near(New SdoPoint(10, 10), SdoTools.GetBezierData(cvt, 1))

            ' The outline of a thick segment stays half the width from it, with round ends.
            Dim outline As SdoPoints = SdoTools.GetRegionOfLine(New SdoPoint(0, 0), New SdoPoint(10, 0), 4, 8, 1)
            Near(outline.Item(0), outline.Item(outline.Count - 1))
            For i As Integer = 0 To outline.Count - 1
                Assert.Equal(2, SdoTools.GetDistanceLineAndPoint(New SdoPoint(0, 0), New SdoPoint(10, 0), outline.Item(i)), 6)
            Next
            Assert.True(SdoTools.PointInPolygon(outline, 11.5, 0))

            ' A closed square gives an outer ring and an inner hole.
            Dim square As New SdoPoints
            square.Add(0, 0) : square.Add(10, 0) : square.Add(10, 10) : square.Add(0, 10)
            ' Width 2 offsets the square by 1 each side: the outer ring is 12×12 = 144 and the one
            ' hole is 8×8 = 64; Math.Abs drops the sign that ring order gives.
            Dim region As SdoRegion = SdoTools.GetRegionOfLines(square, True, 2, 8, 1)
            Assert.Equal(1, region.ChildPointCount)
            Assert.Equal(144, Math.Abs(SdoTools.GetPolygonArea(region.Points)), 6)
            Assert.Equal(64, Math.Abs(SdoTools.GetPolygonArea(region.ChildPoints(0))), 6)

            ' Alpha 128 is kept; pure red 255 maps to an equal gray of 76, about 0.3 of 255.
            Dim gray As Color = SdoTools.ConvGrayScaleColor(Color.FromArgb(128, 255, 0, 0))
            Assert.Equal(128, CInt(gray.A))
            Assert.Equal(gray.R, gray.G)
            Assert.Equal(gray.G, gray.B)
            Assert.Equal(76, CInt(gray.R))
            ' An empty color stays empty instead of turning into a gray.
            Assert.True(SdoTools.ConvGrayScaleColor(Color.Empty).IsEmpty)
        End Sub

    End Class

End Namespace
