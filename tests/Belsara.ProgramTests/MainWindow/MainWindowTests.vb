Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Belsara
Imports Belsara.DocumentObjects
Imports Belsara.ProgramTests.DocumentTests
Imports Xunit

Namespace MainWindowTests

    ''' <summary>
    ''' Tests in the "Program" collection never run in parallel with each other. These tests all
    ''' drive the one ProgramHost.Instance, with its single main window and active document.
    ''' </summary>
    <Collection("Program")>
    Public Class MainWindowTests

        ''' <summary>
        ''' Finds a public or non-public instance method by name through reflection. This reaches
        ''' event handlers and private helpers; an overloaded name makes GetMethod throw
        ''' AmbiguousMatchException.
        ''' </summary>
        Private Shared Function CallMember(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
            Dim m As MethodInfo = target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public)
            Try
                Return m.Invoke(target, args)
            Catch ex As TargetInvocationException
                ' Invoke wraps whatever the called method throws in TargetInvocationException.
                ' Rethrowing the inner exception makes the test fail with the method's own
                ' exception type and message.
                Throw ex.InnerException
            End Try
        End Function

        ''' <summary>
        ''' Returns the captions of the main window's system tab pages in tab order, for comparison
        ''' with the systems' Text values.
        ''' </summary>
        Private Shared Function SystemTabTexts(ByVal window As Belsara.MainWindow) As List(Of String)
            Dim texts As New List(Of String)
            For Each page As C1.Win.C1Command.C1DockingTabPage In window.systemC1DockingTab.TabPages
                texts.Add(page.Text)
            Next
            Return texts
        End Function

        ''' <summary>
        ''' Main → Root.Run with a document on the command line: the main window opens that
        ''' document and shows its systems.
        ''' </summary>
        <Fact>
        Public Sub StartOpensTheDocumentGivenOnTheCommandLine()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim doc As Document = host.NewDocument()
            doc.TubingSystems.ItemAt(0).Text = "SystemA"
            ' A fresh GUID name under a shared temp subfolder keeps runs from opening each other's
            ' files. Path.Combine does not create the folder, hence the next line.
            Dim filePath As String = Path.Combine(Path.GetTempPath(), "Belsara.ProgramTests", Guid.NewGuid().ToString("N") & Document.DefaultFileExtension)
            Directory.CreateDirectory(Path.GetDirectoryName(filePath))
            ' SaveDocument is reached by reflection with the path and True, and must report
            ' success before the program is started on that file.
            Assert.True(CBool(CallMember(doc, "SaveDocument", filePath, True)))

            Dim shownTabs As List(Of String) = Nothing
            Dim shownPath As String = Nothing
            Dim failure As Exception = Nothing
            Dim program As New Thread(
                Sub()
                    Try
                        ' The file path is passed as the whole argument array, as Main would pass
                        ' the command line.
                        Dim root As New Root(New String() {filePath})
                        ' A Windows Forms timer raises Tick through the message loop of the thread
                        ' that runs it, here root.Run. So the handler reads the window on the
                        ' thread that made it.
                        Dim poll As New System.Windows.Forms.Timer With {.Interval = 200}
                        Dim waited As Integer = 0
                        AddHandler poll.Tick,
                            Sub()
                                ' waited counts 200 ms ticks. The cap of 150 gives the document
                                ' about 30 seconds to load; after that the window is closed
                                ' anyway, shownPath stays Nothing and the path assertion fails.
                                waited += 1
                                ' With no main window yet there is nothing to read or close, so
                                ' this wait has no cap.
                                If root.MainWindow Is Nothing Then Return
                                If root.ActiveDocument Is Nothing AndAlso waited < 150 Then Return
                                ' Stopping first keeps a further tick from running the closing
                                ' steps again while Close is in progress.
                                poll.Stop()
                                If root.ActiveDocument IsNot Nothing Then
                                    shownPath = root.ActiveDocument.FilePath
                                    ' Tab captions are read here, on the program thread, rather
                                    ' than after the thread ends.
                                    shownTabs = SystemTabTexts(root.MainWindow)
                                End If
                                ' No save prompt on the way out.
                                root.Documents.ActiveItem = Nothing
                                root.MainWindow.Close()
                            End Sub
                        poll.Start()
                        root.Run()
                    Catch ex As Exception
                        ' An unhandled exception on this thread would bring down the test process
                        ' instead of failing the test. It is kept here and rethrown on the test
                        ' thread after the wait.
                        failure = ex
                    End Try
                End Sub)
            ' Windows Forms needs a single-threaded apartment, and the apartment must be set
            ' before Start.
            program.SetApartmentState(ApartmentState.STA)
            ' As a background thread it cannot hold the test process open if the program never
            ' ends.
            program.IsBackground = True
            program.Start()
            ' The host's window lives on this thread, so its messages are pumped while waiting.
            Dim deadline As DateTime = DateTime.Now.AddMinutes(1)
            ' The loop ends either when the thread stops or after one minute; the assertion after
            ' it tells the two apart.
            While program.IsAlive AndAlso DateTime.Now < deadline
                Application.DoEvents()
                Thread.Sleep(20)
            End While
            Assert.False(program.IsAlive, "the program did not end")
            ' The program thread's exception becomes the InnerException, so its own message and
            ' trace stay visible.
            If failure IsNot Nothing Then Throw New Exception("the program failed", failure)

            Assert.Equal(filePath, shownPath)
            ' A new document holds one system, renamed SystemA above, so exactly one tab with that
            ' caption is expected.
            Assert.Equal(New String() {"SystemA"}, shownTabs.ToArray())
        End Sub

        ''' <summary>
        ''' Edit ▸ System ▸ Copy: a second system with the copied settings, its own page, tab and
        ''' unique name, made active.
        ''' </summary>
        <Fact>
        Public Sub SystemCopyAddsAnActiveSystemWithItsTab()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim doc As Document = host.NewDocument()
            Dim source As TubingSystem = doc.TubingSystems.ItemAt(0)
            ' A value to look for on the copy, to show the setting is carried over.
            source.CanvasBlockCount = 12

            ' The menu handler is called directly with a Nothing sender, as a click would call it,
            ' without showing any menu.
            CallMember(host.MainWindow, "editSystemCopyMenuItem_Click", Nothing, EventArgs.Empty)

            Assert.Equal(2, doc.TubingSystems.Count)
            Dim copy As TubingSystem = doc.TubingSystems.ItemAt(1)
            Assert.NotEqual(source.Text, copy.Text)
            Assert.Equal(12, copy.CanvasBlockCount)
            Assert.NotNull(copy.SdoPage)
            ' The copy must own a separate page object, not share the source's.
            Assert.NotSame(source.SdoPage, copy.SdoPage)
            Assert.Same(copy, doc.ActiveSystem)
            Assert.Same(copy, host.MainWindow.SdoWrapper.ActiveSystem)
            ' Tabs follow system order: the source first, then the copy.
            Assert.Equal(New String() {source.Text, copy.Text}, SystemTabTexts(host.MainWindow).ToArray())
        End Sub

        ''' <summary>
        ''' The drawing's popup menu in refrigerant tubing mode offers branch selection, enabled
        ''' once the system has a branch.
        ''' </summary>
        <Fact>
        Public Sub PopupOffersBranchSelectionInRefrigerantTubingMode()
            Dim host As ProgramHost = ProgramHost.Instance
            host.NewSampleDocument()
            ' PerformClick switches to refrigerant tubing mode through the menu item's own Click
            ' handler.
            host.MainWindow.viewRefrigerantTubingMenuItem.PerformClick()

            ' This refresh sets the popup item's Available and Enabled values that are checked
            ' next.
            CallMember(host.MainWindow, "RefreshEditMenuEnabled")

            Assert.True(host.MainWindow.popupSelectBranchMenuItem.Available)
            Assert.True(host.MainWindow.popupSelectBranchMenuItem.Enabled)
        End Sub

        ''' <summary>
        ''' Edit ▸ Delete with a tube's length label selected without its tube is refused as a
        ''' whole: the indoor unit selected with it stays in the system.
        ''' </summary>
        <Fact>
        Public Sub DeleteRefusedForATubeLabelKeepsTheSelectedUnit()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim ts As TubingSystem = host.NewDocument().TubingSystems.ItemAt(0)
            host.BuildSampleSystem(ts)
            host.AfterEdit()
            Dim label As Comment = Nothing
            For Each c As Comment In ts.Comments
                ' Keeps the last tube-length text comment found on layer 102; that comment becomes
                ' the label selected without its tube.
                If c.Status = CommentStatusKeys.Tube_LengthText AndAlso c.Shape.LayerKey = 102 Then label = c
            Next
            Dim iu As IndoorUnit = ts.IndoorUnits.ItemAt(0)
            ' Delete walks the selection backwards, so the unit comes before the label.
            ts.SdoPage.Selection.Add(label.Shape)
            ts.SdoPage.Selection.Add(iu.Shape)

            CallMember(host.MainWindow, "editDeleteMenuItem_Click", Nothing, EventArgs.Empty)

            ' Both the shape on the page and the unit in the collection must survive the refused
            ' delete.
            Assert.True(ts.SdoPage.Shapes.Contains(iu.Shape))
            Assert.True(ts.IndoorUnits.Contains(iu.Key))
        End Sub

        ''' <summary>
        ''' Edit ▸ System ▸ Copy makes the new page's background again; its margin stays that of
        ''' a new page.
        ''' </summary>
        <Fact>
        Public Sub SystemCopyKeepsThePageMargin()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim source As TubingSystem = host.NewDocument().TubingSystems.ItemAt(0)
            ' The margin is captured before copying, so the copy's page is compared with the
            ' margin of a new page.
            Dim margin As Drawing.Point = source.SdoPage.PaperMarginPixel

            CallMember(host.MainWindow, "editSystemCopyMenuItem_Click", Nothing, EventArgs.Empty)
            Dim copy As TubingSystem = host.ActiveDocument.TubingSystems.ItemAt(1)
            Assert.Equal(margin, copy.SdoPage.PaperMarginPixel)
        End Sub

        ''' <summary>
        ''' Reads the wrapper's non-public _pictBox property, the picture box the diameter editor is
        ''' shown in. DirectCast fails if the value is not a PictureBox.
        ''' </summary>
        Private Shared Function PipeEditor(ByVal wrapper As SPGDSSdoWrapper) As PictureBox
            Return DirectCast(GetType(SPGDSSdoWrapper).GetProperty("_pictBox", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(wrapper), PictureBox)
        End Function

        ''' <summary>
        ''' The diameter editor of a vertical tube near the paper's right edge opens to the left,
        ''' within the paper; the editor's picture is released when a size is chosen and when the
        ''' editor opens again.
        ''' </summary>
        <Fact>
        Public Sub DiameterEditorStaysOnThePaperAndReleasesItsPictures()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim ts As TubingSystem = host.NewDocument().TubingSystems.ItemAt(0)
            ' x lies 30 units inside the paper's right edge, leaving too little room on the right
            ' for the editor.
            Dim x As Double = ts.SdoPage.PaperSize.Width - 30
            host.AddOutdoorUnit(ts, 1, x, 700)
            host.AddIndoorUnit(ts, 5, x, 300)
            ' A vertical tube at x, from the outdoor unit at y 700 to the indoor unit at 300.
            Dim t As Tube = host.AddTube(ts, x, 700, x, 300)
            host.AfterEdit()
            Dim wrapper As SPGDSSdoWrapper = host.MainWindow.SdoWrapper
            Try
                wrapper.EditTubingDiameter(DirectCast(t.Shape, DrawingObjects.SdoShape))
                Dim editor As PictureBox = PipeEditor(wrapper)
                ' The editor's top-right corner is turned from screen pixels into page coordinates
                ' so it can be compared with the paper width.
                Dim right As Double = ts.SdoPage.ScreenGraphics.GetWorldPoint(New Drawing.Point(editor.Right, editor.Top)).X
                Assert.True(right <= ts.SdoPage.PaperSize.Width, "editor ends at " & right)

                Dim shown As Drawing.Image = editor.Image
                Dim gas As ComboBox = editor.Controls.OfType(Of ComboBox)().First()
                ' Moves to the next size, wrapping at the end: with 3 items, index 2 becomes 0.
                gas.SelectedIndex = (gas.SelectedIndex + 1) Mod gas.Items.Count
                ' Reading Width of a disposed GDI+ image throws ArgumentException, so this shows
                ' the earlier picture was released.
                Assert.Throws(Of ArgumentException)(Function() shown.Width)
                shown = editor.Image
                wrapper.EditTubingDiameter(DirectCast(t.Shape, DrawingObjects.SdoShape))
                Assert.Throws(Of ArgumentException)(Function() shown.Width)
            Finally
                ' Leaves normal mode and a fresh document so later tests in the collection start
                ' outside the editor.
                wrapper.SdoWrapperActionMode = SPGDSSdoWrapper.SdoWrapperActionModeKeys.Normal
                host.NewDocument()
            End Try
        End Sub

    End Class

End Namespace
