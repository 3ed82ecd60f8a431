Imports System.Drawing
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Belsara
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Belsara.ProgramTests.DocumentTests
Imports Talvato.SpgGlobalModule
Imports Xunit

Namespace MainWindowTests

    ''' <summary>
    ''' A system drawn by hand as a user draws it: units placed from the equipment tree and the
    ''' page's mouse, tubes drawn with Edit ▸ Input line, header joint auto tubing from the popup
    ''' and a comment from the tree's comment node.
    ''' </summary>
    <Collection("Program")>
    Public Class DrawingByHandTests

        Private ReadOnly _host As ProgramHost = ProgramHost.Instance

        ''' <summary>The first tree node, depth first, whose Tag passes the test.</summary>
        Private Function FindNode(ByVal nodes As TreeNodeCollection, ByVal test As Func(Of Object, Boolean)) As TreeNode
            For Each node As TreeNode In nodes
                If node.Tag IsNot Nothing AndAlso test(node.Tag) Then Return node
                Dim found As TreeNode = FindNode(node.Nodes, test)
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function

        Private Sub ClickNode(ByVal test As Func(Of Object, Boolean))
            Dim node As TreeNode = FindNode(_host.MainWindow.equipmentTreeView.Nodes, test)
            Assert.NotNull(node)
            _host.CallMainWindow("equipmentTreeView_NodeMouseClick", _host.MainWindow.equipmentTreeView, New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 1, 0, 0))
        End Sub

        Private Shared Sub Mouse(ByVal page As SdoPage, ByVal method As String, ByVal button As MouseButtons, ByVal x As Double, ByVal y As Double)
            Dim p As Point = page.ScreenGraphics.GetDevicePoint(New SdoPoint(x, y))
            Dim args As New MouseEventArgs(button, 1, p.X, p.Y, 0)
            GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(page.WindowClient, New Object() {args})
        End Sub

        ''' <summary>A left click on the page at world (x, y), after moving there.</summary>
        Private Shared Sub Click(ByVal page As SdoPage, ByVal x As Double, ByVal y As Double)
            Mouse(page, "OnMouseMove", MouseButtons.None, x, y)
            Mouse(page, "OnMouseDown", MouseButtons.Left, x, y)
            Mouse(page, "OnMouseUp", MouseButtons.Left, x, y)
        End Sub

        ''' <summary>Places one unit from the tree node of its master at (x, y).</summary>
        Private Sub PlaceFromTree(ByVal page As SdoPage, ByVal master As Object, ByVal x As Double, ByVal y As Double)
            ClickNode(Function(tag) tag Is master)
            Click(page, x, y)
        End Sub

        ''' <summary>
        ''' A new document whose system has PA-P280UX at (x, y) and the given number of PL-P56K
        ''' at (300, 300), (500, 300) and on, all placed from the tree.
        ''' </summary>
        Private Function NewSystemFromTree(ByVal x As Double, ByVal y As Double, ByVal indoorUnits As Integer) As TubingSystem
            Dim ts As TubingSystem = _host.NewDocument().TubingSystems.ItemAt(0)
            PlaceFromTree(ts.SdoPage, FixedDatas.OutdoorUnits(1), x, y)
            For i As Integer = 0 To indoorUnits - 1
                PlaceFromTree(ts.SdoPage, FixedDatas.IndoorUnits(5), 300 + i * 200, 300)
            Next
            Return ts
        End Function

        ''' <summary>
        ''' PA-P280UX and two PL-P56K placed from the tree; with Edit ▸ Input line, the main tube
        ''' drawn from the outdoor unit's connection point to the first indoor unit's, and a bent
        ''' tube from the main tube's middle to the second indoor unit: three sized tubes joined
        ''' to the units through a branch.
        ''' </summary>
        <Fact>
        Public Sub TubesDrawnByHandJoinTheUnitsPlacedFromTheTree()
            Dim ts As TubingSystem = NewSystemFromTree(300, 700, 2)
            Dim page As SdoPage = ts.SdoPage

            _host.MainWindow.editInputLineMenuItem.PerformClick()
            Click(page, 300, 700)
            Click(page, 300, 300)
            Click(page, 300, 500)
            Click(page, 500, 500)
            Click(page, 500, 300)

            Assert.Equal(3, ts.Tubes.Count)
            Assert.Equal(1, ts.Branches.Count)
            Assert.IsType(Of Tube)(ts.OutdoorUnits.ItemAt(0).OutItems(0))
            For Each iu As IndoorUnit In ts.IndoorUnits
                Assert.IsType(Of Tube)(Assert.Single(iu.InItems))
            Next
            For Each t As Tube In ts.Tubes
                Assert.NotNull(t.Master)
            Next
        End Sub

        ''' <summary>
        ''' PA-P280UX, three PL-P56K and a header joint placed from the tree; the popup's header
        ''' joint auto tubing, with the joint and the indoor units selected, tubes each indoor
        ''' unit from an outlet of the joint.
        ''' </summary>
        <Fact>
        Public Sub HeaderJointAutoTubingTubesTheSelectedIndoorUnitsThroughTheJoint()
            Dim ts As TubingSystem = NewSystemFromTree(500, 900, 3)
            Dim page As SdoPage = ts.SdoPage
            ClickNode(Function(tag) TypeOf tag Is ShapeTagItem AndAlso DirectCast(tag, ShapeTagItem).ItemType = ObjectTypeKeys.ヘッダー)
            Click(page, 500, 600)
            Assert.Equal(1, ts.HeaderJoints.Count)
            Dim hj As HeaderJoint = ts.HeaderJoints.ItemAt(0)

            page.Selection.Add(hj.Shape)
            For Each iu As IndoorUnit In ts.IndoorUnits
                page.Selection.Add(iu.Shape)
            Next
            _host.MainWindow.popupAutoHeaderJointTubingMenuItem.PerformClick()

            Assert.Equal(3, hj.OutItems.Count)
            For Each iu As IndoorUnit In ts.IndoorUnits
                Dim t As Tube = Assert.IsType(Of Tube)(Assert.Single(iu.InItems))
                Assert.Same(hj, Assert.Single(t.InItems))
            Next
        End Sub

        ''' <summary>
        ''' The tree's comment node, then a click on the page: TextProperty opens and, on OK, its
        ''' text stands there as a comment of the system.
        ''' </summary>
        <Fact>
        Public Sub CommentNodeAndAClickPlaceACommentOfTheSystem()
            Dim ts As TubingSystem = NewSystemFromTree(300, 700, 0)
            ClickNode(Function(tag) TypeOf tag Is InputModeTypes AndAlso CType(tag, InputModeTypes) = InputModeTypes.テキスト)
            Dim answer As New Timer With {.Interval = 50}
            AddHandler answer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms
                        If TypeOf f Is DialogObjects.TextProperty AndAlso f.Visible Then
                            answer.Stop()
                            f.Controls.Find("commentTextBox", True)(0).Text = "note"
                            DirectCast(f.Controls.Find("okButton", True)(0), Button).PerformClick()
                            Return
                        End If
                    Next
                End Sub
            answer.Start()
            Try
                Click(ts.SdoPage, 900, 900)
            Finally
                answer.Dispose()
                _host.MainWindow.SdoWrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal
            End Try

            Dim comment As Comment = ts.Comments.Cast(Of Comment).Single(Function(c) c.Shape.Text = "note")
            Assert.Equal(900, comment.Shape.Pin.X, 0)
        End Sub

    End Class

End Namespace
