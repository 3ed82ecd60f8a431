Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Belsara
Imports Belsara.DialogObjects
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Belsara.FixedDataObjects
Imports Belsara.ProgramTests.DocumentTests
Imports Belsara.TextExportObjects
Imports Talvato.SpgGlobalModule
Imports Xunit

Namespace DialogTests

    ''' <summary>
    ''' The dialogs' jobs through the program as ProgramHost sets it up: text export and import,
    ''' DXF export, a property dialog opened by the drawing wrapper, and the table edit.
    ''' </summary>
    <Collection("Program")>
    Public Class DialogTests

        ''' <summary>
        ''' Every test works on this one shared host. Each test replaces the host's current
        ''' document, and the Program collection keeps xUnit from running these tests in parallel
        ''' with others of that collection.
        ''' </summary>
        Private ReadOnly _host As ProgramHost = ProgramHost.Instance

#Region "Jobs"

        <Fact>
        Public Sub TextExportFilesImportIntoAnotherDocument()
            ' Each call makes a fresh folder, so files left by earlier runs cannot satisfy the
            ' checks below.
            Dim folder As String = NewFolder()
            Dim source As Document = NewDocumentWithUnits()
            Dim ts As TubingSystem = source.ActiveSystem
            ts.Text = "North"
            ts.Elevation = 12.5
            ts.Temperature.DB.Summer = 31
            ts.OutdoorUnits.ItemAt(0).DrawingNumber = "OU-1"
            Dim iu As IndoorUnit = ts.IndoorUnits.ItemAt(0)
            iu.RoomName = "Office"
            iu.DrawingNumber = "IU-1"
            iu.RemoteControllerCount = 2
            iu.Timer = True
            iu.Temperature.DB.Winter = 21
            ' The exporters are given only the host, so they write the host's current document,
            ' which here is source.
            Assert.True(New TextExportTubingSystems(_host, Path.Combine(folder, "s.csv")).Export())
            Assert.True(New TextExportOutdoorUnits(_host, Path.Combine(folder, "o.csv")).Export())
            Assert.True(New TextExportIndoorUnits(_host, Path.Combine(folder, "i.csv")).Export())

            ' Making target replaces the host's current document. The dialog below, built from the
            ' host alone, therefore imports into target, and the asserts read target rather than
            ' source.
            Dim target As Document = NewDocumentWithUnits()
            Using dialog As New TextImportDialog(_host)
                ' The import methods are private and are called by name through reflection.
                ' Renaming one fails only when the test runs, not when it compiles.
                Assert.True(CallImport(dialog, "ImportSystem", Path.Combine(folder, "s.csv")))
                Assert.True(CallImport(dialog, "ImportOutdoorUnit", Path.Combine(folder, "o.csv")))
                Assert.True(CallImport(dialog, "ImportIndoorUnit", Path.Combine(folder, "i.csv")))
            End Using

            Dim imported As TubingSystem = target.ActiveSystem
            Assert.Equal("North", imported.Text)
            Assert.Equal(12.5, imported.Elevation)
            Assert.Equal(31.0, imported.Temperature.DB.Summer)
            ' Only the dry bulb changed, so the humidity is worked out from it and the wet bulb.
            Assert.Equal(New CalcTemperature().GetRH(31, imported.Temperature.WB.Summer), imported.Temperature.RH.Summer)
            Assert.Equal("OU-1", imported.OutdoorUnits.ItemAt(0).DrawingNumber)
            Dim importedIu As IndoorUnit = imported.IndoorUnits.ItemAt(0)
            Assert.Equal("Office", importedIu.RoomName)
            Assert.Equal("IU-1", importedIu.DrawingNumber)
            Assert.Equal(2, importedIu.RemoteControllerCount)
            Assert.True(importedIu.Timer)
            Assert.Equal(21.0, importedIu.Temperature.DB.Winter)
        End Sub

        <Fact>
        Public Sub DxfExportWritesTheSystemsEntities()
            Dim folder As String = NewFolder()
            Dim doc As Document = NewDocumentWithUnits()
            ' The unit labels (model, room name, drawing number) are made by the information refresh.
            doc.ActiveSystem.RefreshInformationLayer()
            ' A cleanless piping kit drawn on a horizontal tube is exported from its part file too.
            _host.MainWindow.SdoWrapper.SpgAddSdoImageShape(doc.ActiveSystem.SdoPage.Shapes, New SdoPoint(500, 300), "cleanless_pipingkit_left", ObjectTypeKeys.洗浄レス配管キット, ReservedLayerKeys.TubeAccessories)
            ' The dialog is never shown. The test sets its controls directly and calls the export
            ' itself.
            Using dialog As New DXFExportDialog(_host)
                Dim tree As TreeView = DirectCast(Control(dialog, "exportItemTreeView"), TreeView)
                ' Checks the first child of the tree's first node, so exactly one item is selected
                ' and exactly one .dxf file is expected.
                tree.Nodes(0).Nodes(0).Checked = True
                DirectCast(Control(dialog, "exportFolderTextBox"), TextBox).Text = folder
                ' PerformDXFExport is private, so reflection calls it without going through the
                ' dialog's buttons. A wrong name leaves export as Nothing and fails at Invoke.
                Dim export As MethodInfo = GetType(DXFExportDialog).GetMethod("PerformDXFExport", BindingFlags.Instance Or BindingFlags.NonPublic)
                Assert.True(CBool(export.Invoke(dialog, Nothing)))
            End Using

            Dim files As String() = Directory.GetFiles(folder, "*.dxf")
            Assert.Single(files)
            Dim dxf As New DirectDXFStream
            dxf.LoadFile(files(0))
            Dim lines As Integer = 0
            Dim texts As New List(Of String)
            ' DirectDXFStream walks its entities through a cursor, so SelectedIndex must be set
            ' before Name or GetValueData reads an entity. Group code 1 is the DXF text value of a
            ' TEXT entity.
            For index As Integer = 0 To dxf.Items.Count - 1
                dxf.Items.SelectedIndex = index
                If dxf.Items.Name = "LINE" Then lines += 1
                If dxf.Items.Name = "TEXT" Then texts.Add(dxf.Items.GetValueData(1))
            Next
            ' Each unit's placeholder is replaced by the four lines of its part file.
            Assert.True(lines >= 12, "LINE entities: " & lines)
            ' The outdoor unit's model must show up in some TEXT entity, written there by the
            ' information refresh above. Three placeholders (outdoor unit, indoor unit, piping
            ' kit) times four lines each gives the 12 lines checked above.
            Dim model As String = doc.ActiveSystem.OutdoorUnits.ItemAt(0).Master.ModelName
            Assert.True(texts.Exists(Function(t) t.Contains(model)), model & " not in the TEXT entities: " & String.Join("|", texts))
        End Sub

        <Fact>
        Public Sub DxfExportWritesOneFilePerSystemWhenTheirNamesMatch()
            Dim folder As String = NewFolder()
            ' The sample document has at least two systems. The second is renamed to the first's
            ' name, so both exports would want the same file name.
            Dim doc As Document = _host.NewSampleDocument()
            doc.TubingSystems.ItemAt(1).Text = doc.TubingSystems.ItemAt(0).Text
            Using dialog As New DXFExportDialog(_host)
                Dim tree As TreeView = DirectCast(Control(dialog, "exportItemTreeView"), TreeView)
                tree.Nodes(0).Nodes(0).Checked = True
                ' The first item of each of the first two top nodes is checked. Two .dxf files
                ' then show that the equal names did not make one export overwrite the other.
                tree.Nodes(1).Nodes(0).Checked = True
                DirectCast(Control(dialog, "exportFolderTextBox"), TextBox).Text = folder
                Dim export As MethodInfo = GetType(DXFExportDialog).GetMethod("PerformDXFExport", BindingFlags.Instance Or BindingFlags.NonPublic)
                Assert.True(CBool(export.Invoke(dialog, Nothing)))
            End Using
            Assert.Equal(2, Directory.GetFiles(folder, "*.dxf").Length)
        End Sub

        <Fact>
        Public Sub OutdoorUnitPropertyOkWritesIntoTheUnit()
            Dim doc As Document = NewDocumentWithUnits()
            Dim ou As OutdoorUnit = doc.ActiveSystem.OutdoorUnits.ItemAt(0)
            ' A nonzero water flow makes it visible when clearing the text box later writes 0.
            ou.WaterFlow = 5
            ' The answer must be queued before ShowProperty, because ShowProperty shows the dialog
            ' modally and does not return until the dialog closes.
            WhenShown(Of OutdoorUnitProperty)(
                Sub(dialog)
                    DirectCast(Control(dialog, "drawingNumberTextBox"), TextBox).Text = "OU-9"
                    ' An empty water flow box is written back as 0.0, as the last assert checks.
                    DirectCast(Control(dialog, "waterFlowTextBox"), TextBox).Text = ""
                    DirectCast(Control(dialog, "okButton"), Button).PerformClick()
                End Sub)
            _host.MainWindow.SdoWrapper.ShowProperty(ou.Shape)
            Assert.Equal("OU-9", ou.DrawingNumber)
            Assert.Equal(0.0, ou.WaterFlow)
        End Sub

        ''' <summary>A group number such as "*1" beside a group control wire is a text with no comment behind it.</summary>
        <Fact>
        Public Sub TextPropertyOkKeepsATextWithoutAComment()
            Dim doc As Document = NewDocumentWithUnits()
            Dim page As SdoPage = doc.ActiveSystem.SdoPage
            ' A bare text on the group control wire layer, with nothing behind it for the property
            ' dialog to edit.
            Dim text As SdoTextShape = page.Shapes.AddText(500, 500, "*1", ReservedLayerKeys.GroupControlWire)
            Dim height As Double = text.TextFontHeight
            Dim color As Drawing.Color = text.TextColor
            ' ShowProperty without an argument acts on the page selection, so the text must be
            ' selected first.
            page.Selection.Add(text)
            WhenShown(Of TextProperty)(Sub(dialog) DirectCast(Control(dialog, "okButton"), Button).PerformClick())
            Assert.True(_host.MainWindow.SdoWrapper.ShowProperty())
            ' Pressing OK with nothing changed must leave the font height and color as they were
            ' before the dialog.
            Assert.Equal(height, text.TextFontHeight)
            Assert.Equal(color, text.TextColor)
        End Sub

        <Fact>
        Public Sub TableEditOkWritesTheSystemNameBack()
            Dim doc As Document = NewDocumentWithUnits()
            WhenShown(Of tableEditDialog)(
                Sub(dialog)
                    Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(Control(dialog, "systemC1FlexGrid"), C1.Win.C1FlexGrid.C1FlexGrid)
                    ' Rows.Fixed counts the header rows, so it is also the index of the first data
                    ' row. With one fixed row this is row 1. Column 1 holds the system name that
                    ' OK writes back.
                    grid(grid.Rows.Fixed, 1) = "Edited"
                    DirectCast(Control(dialog, "okButton"), Button).PerformClick()
                End Sub)
            _host.Dialogs.ShowTableEdit()
            Assert.Equal("Edited", doc.ActiveSystem.Text)
        End Sub

        ''' <summary>
        ''' The actual capacity dialog shows the equivalent length of the sample system on 10 m tubes
        ''' (20.0) in an outdoor unit's equivalent-length cell (the ninth column, merged over its two
        ''' rows), not the outdoor units' rated capacity total (28.0), in the new layout (A) and in
        ''' the calculation DLL layout (D).
        ''' </summary>
        <Fact>
        Public Sub ActualCapacityShowsTheOutdoorUnitsEquivalentLength()
            Dim ts As TubingSystem = _host.NewSampleSystemOn10mTubes()
            Dim division As FixedOutdoorUnitDivision = ts.OutdoorUnitDivision
            ' The division's pattern and layout are shared fixed data, so they are saved here and
            ' restored in Finally for the other tests.
            Dim pattern As CalcPatternKeys = division.CalcPatternKey
            Dim layout As ActualCapacityLayoutKeys = division.ActualCapacityLayoutKey
            division.ActualCapacityLayoutKey = ActualCapacityLayoutKeys.新レイアウト
            Try
                ' The first pass keeps the division's own calculation pattern. The second switches
                ' it to the calculation DLL. Both use the new layout set above.
                For Each dll As Boolean In New Boolean() {False, True}
                    division.CalcPatternKey = If(dll, CalcPatternKeys.能力計算DLL, pattern)
                    ' The expected text is worked out from the same system's calculation under the
                    ' pattern just set, so each pass compares against its own figure.
                    Dim expected As String = ProgramHost.EquivalentLengthText(ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing))
                    Using dialog As New actualCapacity_Dialog(_host)
                        Dim grid As C1.Win.C1FlexGrid.C1FlexGrid = DirectCast(Control(dialog, "actualCapacityOfIndoorUnitC1FlexGrid"), C1.Win.C1FlexGrid.C1FlexGrid)
                        Dim row As Integer = 0
                        ' Scans down column 1 for the outdoor unit's model to find its row. Column
                        ' 8, zero-based, is the ninth column holding the equivalent length.
                        While row < grid.Rows.Count AndAlso CStr(grid(row, 1)) <> "PA-P280UX"
                            row += 1
                        End While
                        Assert.True(row < grid.Rows.Count)
                        Assert.Equal(expected, CStr(grid(row, 8)))
                    End Using
                Next
            Finally
                division.CalcPatternKey = pattern
                division.ActualCapacityLayoutKey = layout
                ' A fresh document drops the sample system built at the start, so later tests
                ' start from a clean state.
                _host.NewDocument()
            End Try
        End Sub

#End Region

#Region "Import rules"

        ''' <summary>
        ''' A row is applied only when it has the columns, a system number in range and, for units,
        ''' the model name of the unit at its place.
        ''' </summary>
        <Theory>
        <InlineData("short row", False)>
        <InlineData("system out of range", False)>
        <InlineData("other model", False)>
        <InlineData("matching row", True)>
        Public Sub OutdoorImportRowIsAppliedOnlyWhenItMatches(ByVal rowCase As String, ByVal applied As Boolean)
            Dim doc As Document = NewDocumentWithUnits()
            Dim ou As OutdoorUnit = doc.ActiveSystem.OutdoorUnits.ItemAt(0)
            ou.DrawingNumber = "before"
            Dim model As String = ou.Master.ModelName
            Dim row As String
            Select Case rowCase
                ' Four fields against the header's six, so the row is too short to apply.
                Case "short row" : row = "[01],after," & model & ",10"
                ' The new document has a single system, so system [02] is out of range.
                Case "system out of range" : row = "[02],after," & model & ",10,False,0"
                ' Appending X makes the model name differ from the unit at that place.
                Case "other model" : row = "[01],after," & model & "X,10,False,0"
                Case Else : row = "[01],after," & model & ",10,False,0"
            End Select
            Dim file As String = Path.Combine(NewFolder(), "o.csv")
            ' A header line followed by the single data row under test.
            IO.File.WriteAllLines(file, {"系統番号,図番,品番,馬力,ボールバルブ,水量", row}, Text.Encoding.Default)
            Using dialog As New TextImportDialog(_host)
                Assert.True(CallImport(dialog, "ImportOutdoorUnit", file))
            End Using
            ' The drawing number changes from "before" to "after" only in the matching case.
            Assert.Equal(If(applied, "after", "before"), ou.DrawingNumber)
        End Sub

#End Region

#Region "Helpers"

        ''' <summary>A new document whose system holds one outdoor and one indoor unit with their shapes.</summary>
        Private Function NewDocumentWithUnits() As Document
            ' The new document becomes the host's current one, which the exporters, importers and
            ' dialogs act on.
            Dim doc As Document = _host.NewDocument()
            Dim ts As TubingSystem = doc.ActiveSystem
            Dim ou As OutdoorUnit = ts.OutdoorUnits.Add()
            ' Takes the first entry of the fixed data and copies its division, so both units have
            ' a master with a model name and an image key.
            ou.Master = FixedDatas.OutdoorUnits.ItemAt(0)
            ou.MasterDivision = ou.Master.Division
            ' The outdoor unit is placed at (300, 300) and the indoor unit at (300, 700), so their
            ' shapes do not overlap.
            ou.Shape = AddUnitShape(ts, ou, New SdoPoint(300, 300), ou.Master.ImageKey)
            Dim iu As IndoorUnit = ts.IndoorUnits.Add()
            iu.Master = FixedDatas.IndoorUnits.ItemAt(0)
            iu.MasterDivision = iu.Master.Division
            iu.Shape = AddUnitShape(ts, iu, New SdoPoint(300, 700), iu.Master.ImageKey)
            Return doc
        End Function

        Private Function AddUnitShape(ByVal ts As TubingSystem, ByVal unit As Object, ByVal pin As SdoPoint, ByVal imageKey As String) As SdoImageShape
            Dim shape As SdoImageShape = ts.SdoPage.Shapes.AddImage(pin, _host.ImageManager.GetImage(imageKey), ReservedLayerKeys.Unit)
            ' The tag links the shape back to its unit. Refresh runs after the tag is set, so the
            ' shape is drawn for that unit.
            shape.Tag = unit
            shape.Refresh()
            Return shape
        End Function

        Private Shared Function NewFolder() As String
            ' The "N" format gives 32 hex digits with no hyphens, making a folder name unique per
            ' call under the temp folder.
            Dim folder As String = Path.Combine(Path.GetTempPath(), "Belsara.ProgramTests", Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(folder)
            Return folder
        End Function

        Private Shared Function CallImport(ByVal dialog As TextImportDialog, ByVal name As String, ByVal file As String) As Boolean
            ' A misspelled name makes GetMethod return Nothing and fail at Invoke. An exception
            ' thrown inside the import arrives wrapped in TargetInvocationException.
            Dim m As MethodInfo = GetType(TextImportDialog).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic)
            Return CBool(m.Invoke(dialog, New Object() {file}))
        End Function

        Private Shared Function Control(ByVal form As Form, ByVal name As String) As Control
            ' The search includes nested containers. A name that matches no control makes (0)
            ' throw IndexOutOfRangeException.
            Return form.Controls.Find(name, True)(0)
        End Function

        ''' <summary>Answers the next modal dialog of type T once it is shown.</summary>
        Private Shared Sub WhenShown(Of T As Form)(ByVal answer As Action(Of T))
            ' This is the Windows Forms timer. It ticks on the UI thread through the modal
            ' dialog's own message loop, so the answer runs while ShowDialog is blocking the test.
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    For Each f As Form In Application.OpenForms
                        ' The Visible check skips a form of type T that exists but is not yet
                        ' shown, so its controls are answered only once it is up.
                        If TypeOf f Is T AndAlso f.Visible Then
                            ' The timer is stopped and disposed before answering, so one call
                            ' answers exactly one dialog, even when the answer closes it.
                            timer.Stop()
                            timer.Dispose()
                            answer(DirectCast(f, T))
                            Return
                        End If
                    Next
                End Sub
            ' Nothing shows a dialog at this point; the caller must show it next. If no form of
            ' type T ever appears, the timer keeps ticking.
            timer.Start()
        End Sub

#End Region

    End Class

End Namespace
