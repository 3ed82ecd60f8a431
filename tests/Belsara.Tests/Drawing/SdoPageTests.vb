Imports System.Drawing
Imports System.Windows.Forms
Imports Belsara.DrawingObjects
Imports Xunit

Namespace DrawingLibrary

    ''' <summary>
    ''' The page's own jobs: activation, undo of stacking and of location points, and the
    ''' paste drag that lays out copies, driven through the page's mouse handlers.
    ''' </summary>
    Public Class SdoPageTests

        <Fact>
        Public Sub PageWithoutWindowBecomesActive()
            Using root As New SdoRoot
                Dim first As SdoPage = root.Pages.Add()
                ' This page comes from Pages.Add without a window, yet activation still sets it as
                ' the collection's ActiveItem.
                first.Activate()
                Assert.Same(first, root.Pages.ActiveItem)
                Dim second As SdoPage = root.Pages.Add()
                ' A later activation replaces the earlier page as ActiveItem.
                second.Activate()
                Assert.Same(second, root.Pages.ActiveItem)
            End Using
        End Sub

        <Fact>
        Public Sub UndoAndRedoOfAnEditRestoreItsStackingOrder()
            Using root As New SdoRoot
                Dim page As SdoPage = root.Pages.Add()
                Dim bottom As SdoShape = page.Shapes.AddLine(0, 0, 100, 0)
                page.Shapes.AddLine(0, 10, 100, 10)
                page.Shapes.AddLine(0, 20, 100, 20)
                ' The undo record is taken before ZOrder, while the shape is still first of the
                ' three; recorded after the move, it would capture the new position and Undo could
                ' not send the shape back to the bottom.
                page.UndoBuffers.Add().AddShape(SdoUndoActionTypes.Edit, bottom.Key, False)
                ' ZOrder(0) leaves the shape last in Shapes, as the next assert checks.
                bottom.ZOrder(0)
                Assert.Same(bottom, page.Shapes.Last())

                page.Undo()
                Assert.Same(bottom, page.Shapes.First())
                ' Redo puts the edit back, so the shape is last again.
                page.Redo()
                Assert.Same(bottom, page.Shapes.Last())
            End Using
        End Sub

        <Fact>
        Public Sub MovedLocationPointComesBackOnUndo()
            Using root As New SdoRoot
                Dim page As SdoPage = DrawingJobTests.NewWindowPage(root)
                Dim polyline As SdoPolylineShape = page.Shapes.AddPolyline()
                polyline.Vertexes.Add(0, 0)
                polyline.Vertexes.Add(200, 0)
                ' One location point at X 40 on the 200-long polyline; the click below should move
                ' it.
                polyline.FunctionPoints.Add(SdoFunctionPointTypes.LocationPoint, 40, 0, 0, False, "")
                polyline.Refresh()
                polyline.Select()
                page.SetActionMode(SdoActionModes.所在ポイント, Nothing)

                Dim target As New SdoPoint(150, 0)
                ' In location-point mode the click at (150, 0) relocates the point; the test
                ' checks only that X is no longer 40.
                DrawingJobTests.Click(page, target)
                Dim moved As SdoFunctionPoint = polyline.FunctionPoints.Item(polyline.FunctionPointFirstIndex(SdoFunctionPointTypes.LocationPoint))
                Assert.NotEqual(40, moved.Location.X, 6)

                page.Undo()
                ' Reads the shape back by key rather than through the polyline variable, so the
                ' check holds whether Undo restores the same object or a new one.
                Dim restored As SdoShape = page.Shapes(polyline.Key)
                Dim index As Integer = restored.FunctionPointFirstIndex(SdoFunctionPointTypes.LocationPoint)
                ' A negative index would mean Undo left the shape with no location point.
                Assert.True(index >= 0)
                Assert.Equal(40, restored.FunctionPoints.Item(index).Location.X, 6)
            End Using
        End Sub

        <Fact>
        Public Sub PasteDragOfAVerticalLineLaysOutCopiesWhenZoomedOut()
            Using root As New SdoRoot
                Dim page As SdoPage = DrawingJobTests.NewWindowPage(root)
                page.Shapes.AddLine(0, 0, 0, 100).Select()
                page.Copy()
                ' Zoom is set before pasting, so the drag below runs at that zoom.
                page.SetZoom(20)
                page.Paste()

                Dim start As New SdoPoint(100, 100)
                Dim drop As New SdoPoint(400, 100)
                ' A move with no button first puts the cursor at start; then press, drag to drop
                ' and release, as a real drag would.
                DrawingJobTests.Mouse(page, "OnMouseMove", MouseButtons.None, start)
                DrawingJobTests.Mouse(page, "OnMouseDown", MouseButtons.Left, start)
                DrawingJobTests.Mouse(page, "OnMouseMove", MouseButtons.Left, drop)
                DrawingJobTests.Mouse(page, "OnMouseUp", MouseButtons.Left, drop)

                ' The original line plus one pasted copy would give 2, so more than 2 means the
                ' drag laid out extra copies.
                Assert.True(page.Shapes.Count > 2)
            End Using
        End Sub

    End Class

End Namespace
