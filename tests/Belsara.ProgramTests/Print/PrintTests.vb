Imports System.Drawing.Printing
Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms
Imports Belsara
Imports Belsara.DialogObjects
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Belsara.PrintObjects
Imports Belsara.ProgramTests.DocumentTests
Imports Belsara.TextExportObjects
Imports Talvato.SpgGlobalModule
Imports Xunit

Namespace PrintTests

    ''' <summary>
    ''' The reports of File ▸ Print, each printed through its own PrintPage path to a preview
    ''' controller (the way the print dialog's Preview and PDF buttons drive them), for a new
    ''' document with two tubing systems. Needs an installed printer (CUPS PDF printer).
    ''' </summary>
    <Collection("Program")>
    Public Class PrintTests

        ''' <summary>
        ''' The active document (a new one, File ▸ New, if none is open) with systems added until it
        ''' holds two.
        ''' </summary>
        Private Shared Function TwoSystemDocument() As Document
            Dim host As ProgramHost = ProgramHost.Instance
            Dim doc As Document = If(host.ActiveDocument, host.NewDocument())
            While doc.TubingSystems.Count < 2
                doc.TubingSystems.Add(doc.TubingSystems.GetUniqueText(host.TextManager.GetText(27200)))
                GetType(MainWindow).GetMethod("RefreshSystemTabAndSdoPages", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public) _
                    .Invoke(host.MainWindow, New Object() {False})
            End While
            Assert.Equal(2, doc.TubingSystems.Count)
            Return doc
        End Function

        ''' <summary>Prints the report as printDialog's Preview does and returns its pages.</summary>
        Private Shared Function PreviewPages(ByVal report As PrintDocumentBase) As Integer
            Dim controller As New PreviewPrintController
            report.PrintDocument.PrintController = controller
            report.OutputMode = PrintDocumentBase.OutputModes.Preview
            report.Print()
            Return controller.GetPreviewPageInfo().Length
        End Function

        <Fact>
        Public Sub CoverSheetPrintsOnePage()
            TwoSystemDocument()
            Assert.Equal(1, PreviewPages(New PrintCoverSheet(ProgramHost.Instance)))
        End Sub

        <Fact>
        Public Sub EquipmentListPrintsItsPage()
            TwoSystemDocument()
            Assert.Equal(1, PreviewPages(New PrintEquipmentList(ProgramHost.Instance)))
        End Sub

        ''' <summary>
        ''' Units placed from a division of the toolbox, whose model is not chosen yet (no Master),
        ''' are listed without a model name; the calculation table, its text export and the actual
        ''' capacity dialog leave them out, as the calculation does.
        ''' </summary>
        <Fact>
        Public Sub EquipmentListListsUnitsWithoutAModel()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim ts As TubingSystem = host.NewDocument().ActiveSystem
            host.AddOutdoorUnit(ts, 1, 300, 700).Master = Nothing
            host.AddIndoorUnit(ts, 5, 300, 300).Master = Nothing
            Dim csv As String = Path.Combine(Path.GetTempPath(), "Belsara.ProgramTests." & Guid.NewGuid().ToString("N") & ".csv")
            Try
                Assert.Equal(1, PreviewPages(New PrintEquipmentList(host)))
                Assert.Equal(1, PreviewPages(New PrintCalculationTable(host)))
                Assert.True(New TextExportActualCapacity(host, csv).Export())
                ' Tools ▸ Actual capacity fills its grids for the active system when it is made.
                Call New actualCapacity_Dialog(host).Dispose()
            Finally
                File.Delete(csv)
                host.NewDocument()
            End Try
        End Sub

        ''' <summary>
        ''' The actual capacity text export of a system whose division is calculated by the
        ''' calculation DLL and cancels the actual capacity labels the outdoor unit's rows with the
        ''' same cooling and heating texts as the indoor units' rows.
        ''' </summary>
        <Fact>
        Public Sub ActualCapacityExportLabelsCancelledOutdoorRowsAsIndoorRows()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim doc As Document = host.NewDocument()
            host.BuildSampleSystem(doc.ActiveSystem)
            host.AfterEdit()
            Dim division As FixedDataObjects.FixedOutdoorUnitDivision = doc.ActiveSystem.OutdoorUnitDivision
            Dim csv As String = Path.Combine(Path.GetTempPath(), "Belsara.ProgramTests." & Guid.NewGuid().ToString("N") & ".csv")
            Dim pattern As CalcPatternKeys = division.CalcPatternKey
            division.CalcPatternKey = CalcPatternKeys.能力計算DLL
            division.ActualCapacityCancel = True
            Try
                Assert.True(New TextExportActualCapacity(host, csv).Export())
                Dim rows As String() = File.ReadAllLines(csv, Text.Encoding.Default)
                ' The second row of a unit names its model; the first holds the cooling label.
                Dim outdoor As Integer = Array.FindIndex(rows, Function(r) r.Split(","c).ElementAtOrDefault(1) = "PA-P280UX")
                Dim indoor As Integer = Array.FindIndex(rows, Function(r) r.Split(","c).ElementAtOrDefault(1) = "PL-P56K")
                Assert.True(outdoor > 0 AndAlso indoor > 0)
                For i As Integer = -1 To 0
                    Assert.Equal(rows(indoor + i).Split(","c)(2), rows(outdoor + i).Split(","c)(2))
                Next
            Finally
                division.CalcPatternKey = pattern
                division.ActualCapacityCancel = False
                File.Delete(csv)
                host.NewDocument()
            End Try
        End Sub

        ''' <summary>
        ''' The actual capacity text export of the sample system on 10 m tubes writes the system's
        ''' equivalent length (20.0) in an outdoor unit's equivalent-length column, not the outdoor
        ''' units' rated capacity total (28.0): in the new layout (A) on the outdoor unit's row, and
        ''' in the calculation DLL layout (D) on the outdoor unit's row and, with a set outdoor unit
        ''' (here of the same model), on the set unit's row above it.
        ''' </summary>
        <Fact>
        Public Sub ActualCapacityExportWritesTheOutdoorUnitsEquivalentLength()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim ts As TubingSystem = host.NewSampleSystemOn10mTubes()
            Dim division As FixedDataObjects.FixedOutdoorUnitDivision = ts.OutdoorUnitDivision
            Dim csv As String = Path.Combine(Path.GetTempPath(), "Belsara.ProgramTests." & Guid.NewGuid().ToString("N") & ".csv")
            Dim pattern As CalcPatternKeys = division.CalcPatternKey
            Dim layout As ActualCapacityLayoutKeys = division.ActualCapacityLayoutKey
            division.ActualCapacityLayoutKey = ActualCapacityLayoutKeys.新レイアウト
            Try
                For i As Integer = 0 To 2
                    division.CalcPatternKey = If(i = 0, pattern, CalcPatternKeys.能力計算DLL)
                    ts.SetOutdoorUnit = If(i = 2, ts.OutdoorUnits.ItemAt(0).Master, Nothing)
                    Dim expected As String = ProgramHost.EquivalentLengthText(ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing))
                    Assert.True(New TextExportActualCapacity(host, csv).Export())
                    Dim rows As String() = File.ReadAllLines(csv, Text.Encoding.Default)
                    ' The first row naming the model (the set unit's, where there is one) is the
                    ' second row of that unit; the equivalent length is on its first row.
                    Dim outdoor As Integer = Array.FindIndex(rows, Function(r) r.Split(","c).ElementAtOrDefault(1) = "PA-P280UX")
                    Dim column As Integer = If(i = 0, CInt(TextExportActualCapacity.AActualCapacityColumnKeys.配管相当長による能力補正_相当長), CInt(TextExportActualCapacity.DActualCapacityColumnKeys.配管相当長による能力補正_相当長))
                    Assert.True(outdoor > 0)
                    Assert.Equal(expected, rows(outdoor - 1).Split(","c)(column - 1))
                Next
            Finally
                division.CalcPatternKey = pattern
                division.ActualCapacityLayoutKey = layout
                File.Delete(csv)
                host.NewDocument()
            End Try
        End Sub

        ''' <summary>
        ''' Under a 40 mm top margin the thirty indoor units of one outdoor unit still fit the page
        ''' down to its bottom margin.
        ''' </summary>
        <Fact>
        Public Sub EquipmentListFillsThePageDownToTheBottomMargin()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim ts As TubingSystem = host.NewDocument().ActiveSystem
            host.AddOutdoorUnit(ts, 1, 300, 700)
            For i As Integer = 1 To 30
                host.AddIndoorUnit(ts, 5, 30 * i, 300)
            Next
            host.AfterEdit()
            Dim report As New PrintEquipmentList(host)
            report.Margins = New Margins(10, 10, 40, 10)
            Try
                Assert.Equal(1, PreviewPages(report))
            Finally
                ' An empty document for the tests that print the active one.
                host.NewDocument()
            End Try
        End Sub

        ''' <summary>
        ''' The diagram of the sample systems (PA-P280UX with two PL-P56K) prints on one page and
        ''' draws the units' model labels.
        ''' </summary>
        <Fact>
        Public Sub SystemDiagramPrintsItsPage()
            Dim doc As Document = ProgramHost.Instance.NewSampleDocument()
            Dim item As SystemDiaglamPrintItem = doc.SystemDiagramPrintItems.Add
            item.Text = "all"
            For Each ts As TubingSystem In doc.TubingSystems
                item.Details.Add(New PrintItemDetail(ts, InputModeTypes.冷媒配管, New SdoPoint(0, 0)))
            Next
            Try
                Dim report As New PrintSystemDiagram(ProgramHost.Instance, item)
                Assert.Equal(1, PreviewPages(report))
                Dim printed As PrintingSdoWrapper = DirectCast(GetType(PrintSystemDiagram).GetField("_sdoWrapper", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(report), PrintingSdoWrapper)
                Dim texts As New List(Of String)
                For Each page As SdoPage In printed.Pages
                    For Each shape As SdoShape In page.Shapes
                        If TypeOf shape Is SdoTextShape AndAlso page.Layers(shape.LayerKey).Visible Then texts.Add(CType(shape, SdoTextShape).Text)
                    Next
                Next
                Assert.True(texts.Exists(Function(t) t.Contains("P56K")), "P56K not among the drawn texts: " & String.Join("|", texts))
            Finally
                doc.SystemDiagramPrintItems.Remove(item)
            End Try
        End Sub

        ''' <summary>
        ''' The power wiring diagram, after automatic power wiring, prints its wire-width table on one
        ''' page for a gas system (GH-P450T1 fed by a switch: the unit's own widths), an E形 system
        ''' wired 3-wire (PA-P140E: its [Wire Capacity] row) and one wired 2-wire (PA-P80E: the outdoor
        ''' and indoor units' own widths).
        ''' </summary>
        <Fact>
        Public Sub PowerWiringDiagramPrintsTheWireWidthTable()
            Dim host As ProgramHost = ProgramHost.Instance
            For Each units As Integer() In New Integer()() {
                    New Integer() {21, 14, PowerSupplyWiringTypeKeys.None},
                    New Integer() {32, 5, PowerSupplyWiringTypeKeys.電源配線3線式},
                    New Integer() {31, 5, PowerSupplyWiringTypeKeys.電源配線2線式}}
                Dim doc As Document = host.NewDocument()
                Dim ts As TubingSystem = doc.ActiveSystem
                host.AddOutdoorUnit(ts, units(0), 300, 700)
                host.AddIndoorUnit(ts, units(1), 300, 300)
                ts.PowerSupplyWiringType = CType(units(2), PowerSupplyWiringTypeKeys)
                ts.AutoPowerSupplyWiring()
                host.AfterEdit()
                Assert.True(ts.PowerSwitches.Count > 0)

                Dim item As SystemDiaglamPrintItem = doc.SystemDiagramPrintItems.Add
                item.Details.Add(New PrintItemDetail(ts, InputModeTypes.電源配線, New SdoPoint(0, 0)))
                Assert.Equal(1, PreviewPages(New PrintSystemDiagram(host, item)))
            Next
        End Sub

        <Fact>
        Public Sub TotalTablePrintsItsPage()
            TwoSystemDocument()
            Assert.Equal(1, PreviewPages(New PrintTotalTable(ProgramHost.Instance)))
        End Sub

        <Fact>
        Public Sub TotalTableDetailsPrintsItsPage()
            TwoSystemDocument()
            Assert.Equal(1, PreviewPages(New PrintTotalTableDetails(ProgramHost.Instance)))
        End Sub

        ''' <summary>
        ''' On a short page (80 mm margins) the lists of both total tables for the sample systems
        ''' stop at the bottom margin and go on, for the same systems, over more than two pages; a
        ''' second run after Reset (the preview draws it again) prints the same pages.
        ''' </summary>
        <Fact>
        Public Sub TotalTablesContinueTheirListsOnTheNextPages()
            Dim host As ProgramHost = ProgramHost.Instance
            host.NewSampleDocument()
            Try
                For Each report As PrintDocumentBase In New PrintDocumentBase() {New PrintTotalTable(host), New PrintTotalTableDetails(host)}
                    report.Margins = New Margins(80, 80, 80, 80)
                    Dim pages As Integer = PreviewPages(report)
                    Assert.True(pages > 2, report.ToString)
                    report.Reset()
                    Assert.Equal(pages, PreviewPages(report))
                Next
            Finally
                host.NewDocument()
            End Try
        End Sub

        <Fact>
        Public Sub ControllerTablePrintsItsPage()
            TwoSystemDocument()
            Assert.Equal(1, PreviewPages(New PrintControllerTable(ProgramHost.Instance)))
        End Sub

        <Fact>
        Public Sub CalculationTablePrintsItsPage()
            TwoSystemDocument()
            Assert.Equal(1, PreviewPages(New PrintCalculationTable(ProgramHost.Instance)))
        End Sub

        ''' <summary>
        ''' A new document whose system prints in the hybrid GHP layout (E) of the calculation
        ''' table: GH-P450T1 (master 21) and one indoor unit (master 14) on a 10 m tube, with the
        ''' unit's division put in the hybrid group, off the new layout, and its master text starting
        ''' with one character and "-E"; restore puts both masters back.
        ''' </summary>
        Private Shared Function HybridSystem(ByRef restore As Action) As TubingSystem
            Dim host As ProgramHost = ProgramHost.Instance
            Dim ts As TubingSystem = host.NewDocument().ActiveSystem
            Dim master As FixedDataObjects.FixedOutdoorUnit = FixedDataObjects.FixedDatas.OutdoorUnits(21)
            Dim group As OutdoorUnitGroupKeys = master.Division.GroupKey
            Dim layout As ActualCapacityLayoutKeys = master.Division.ActualCapacityLayoutKey
            Dim text As String = master.Text
            master.Division.GroupKey = OutdoorUnitGroupKeys.GHP_EP_ハイブリッドシステム
            master.Division.ActualCapacityLayoutKey = ActualCapacityLayoutKeys.旧レイアウト
            master.Text = "G-E450"
            restore = Sub()
                          master.Division.GroupKey = group
                          master.Division.ActualCapacityLayoutKey = layout
                          master.Text = text
                          host.NewDocument()
                      End Sub
            host.AddOutdoorUnit(ts, 21, 300, 700)
            host.AddIndoorUnit(ts, 14, 300, 300)
            Dim tube As Tube = host.AddTube(ts, 300, 700, 300, 300)
            host.AfterEdit()
            tube.Length = 10
            Return ts
        End Function

        Private Shared Function Field(ByVal report As PrintCalculationTable, ByVal name As String) As Object
            Return GetType(PrintCalculationTable).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(report)
        End Function

        Private Shared Sub SetField(ByVal report As PrintCalculationTable, ByVal name As String, ByVal value As Object)
            GetType(PrintCalculationTable).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(report, value)
        End Sub

        ''' <summary>
        ''' Draws the block of ts in the given layout (the letter that ends its Details method) on g
        ''' with its top at y, as a page of the report does (in the draw area and row heights of the
        ''' report's last page), and returns how far it took the table down.
        ''' </summary>
        Private Shared Function DetailsBlock(ByVal report As PrintCalculationTable, ByVal layout As String, ByVal ts As TubingSystem, ByVal g As Drawing.Graphics, ByVal y As Single) As Single
            SetField(report, "_currentY", y)
            SetField(report, "_currentTableTopLine", y)
            Dim area As Drawing.Rectangle = Drawing.Rectangle.Round(CType(Field(report, "_drawArea"), Drawing.RectangleF))
            Dim e As New PrintPageEventArgs(g, area, area, report.PrintDocument.DefaultPageSettings)
            GetType(PrintCalculationTable).GetMethod("SetActualCapacityOfIndoorAndOutdoorUnitsDetails_" & layout, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(report, New Object() {e, ts})
            Return CSng(Field(report, "_currentY")) - y
        End Function

        ''' <summary>
        ''' The GHP (C) and hybrid (E) layouts print a system's set outdoor unit once: where a page
        ''' has room for the set unit's row but not for the first outdoor unit's under it, the block
        ''' goes whole to the next page, so its rows over the two pages take the height of one
        ''' page's. The hybrid system prints in the C layout when its master text does not start
        ''' with one character and "-E".
        ''' </summary>
        <Theory>
        <InlineData("C", "GH-P450")>
        <InlineData("E", "G-E450")>
        Public Sub CalculationTablePrintsTheSetOutdoorUnitOnce(ByVal layout As String, ByVal masterText As String)
            Dim restore As Action = Nothing
            Dim ts As TubingSystem = HybridSystem(restore)
            Try
                ts.OutdoorUnits.ItemAt(0).Master.Text = masterText
                ts.SetOutdoorUnit = FixedDataObjects.FixedDatas.OutdoorUnits(22)
                Dim report As New PrintCalculationTable(ProgramHost.Instance)
                Assert.Equal(1, PreviewPages(report))
                Dim area As Drawing.RectangleF = CType(Field(report, "_drawArea"), Drawing.RectangleF)
                Dim rowHeight As Single = CSng(Field(report, "_normalFontHeight"))
                Using page As New Drawing.Bitmap(CInt(area.Right) + 1, CInt(area.Bottom) + 1), g As Drawing.Graphics = Drawing.Graphics.FromImage(page)
                    Dim onePage As Single = DetailsBlock(report, layout, ts, g, area.Top)
                    SetField(report, "_OutdoorIndex", 0)
                    SetField(report, "_IndoorIndex", 0)
                    Dim pageEnd As Single = DetailsBlock(report, layout, ts, g, area.Bottom - rowHeight * 9.5F)
                    Dim nextPage As Single = DetailsBlock(report, layout, ts, g, area.Top)
                    Assert.Equal(onePage, pageEnd + nextPage, 3)
                End Using
            Finally
                restore()
            End Try
        End Sub

        ''' <summary>
        ''' Previews the calculation table of the active document (one page), draws a block of it with
        ''' draw (given the report, the graphics of a page bitmap and the report's draw area) and asserts
        ''' that the cell of the layout's equivalent-length column (the letter of its column keys) in the
        ''' row whose top lies lines lines and spaces top spaces under the draw area's top has the pixels
        ''' of expected drawn where the column centres its text.
        ''' </summary>
        Private Shared Sub AssertEquivalentLengthCell(ByVal layout As String, ByVal lines As Integer, ByVal spaces As Integer, ByVal expected As String, ByVal draw As Action(Of PrintCalculationTable, Drawing.Graphics, Drawing.RectangleF))
            Dim report As New PrintCalculationTable(ProgramHost.Instance)
            Assert.Equal(1, PreviewPages(report))
            Dim area As Drawing.RectangleF = CType(Field(report, "_drawArea"), Drawing.RectangleF)
            Dim h As Single = CSng(Field(report, "_normalFontHeight"))
            Dim space As Single = CSng(Field(report, "_normalFontTopSpace"))
            Dim font As Drawing.Font = CType(GetType(PrintDocumentBase).GetField("_normalFont", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(report), Drawing.Font)
            Dim keyType As Type = GetType(PrintCalculationTable).GetNestedType(layout & "ColKeys", BindingFlags.NonPublic)
            Dim col As Object = CType(Field(report, "_cols" & layout), IDictionary)(System.Enum.Parse(keyType, "配管相当長_相当長"))
            Dim left As Single = CSng(col.GetType().GetField("Left").GetValue(col))
            Dim right As Single = CSng(col.GetType().GetField("Right").GetValue(col))
            Dim center As Single = CSng(col.GetType().GetField("Center").GetValue(col))
            Dim rowTop As Single = area.Top + h * lines + space * spaces
            Using printed As New Drawing.Bitmap(CInt(area.Right) + 1, CInt(area.Bottom) + 1), g As Drawing.Graphics = Drawing.Graphics.FromImage(printed),
                  drawn As New Drawing.Bitmap(printed.Width, printed.Height), g2 As Drawing.Graphics = Drawing.Graphics.FromImage(drawn)
                draw(report, g, area)
                g2.DrawString(expected, font, Drawing.Brushes.Black, center - g2.MeasureString(expected, font).Width / 2, rowTop + space)
                For x As Integer = CInt(left) + 2 To CInt(right) - 2
                    For y As Integer = CInt(rowTop) + 2 To CInt(rowTop + h * 2)
                        Assert.Equal(drawn.GetPixel(x, y), printed.GetPixel(x, y))
                    Next
                Next
            End Using
        End Sub

        ''' <summary>
        ''' The hybrid layout's equivalent-length column shows an indoor unit's equivalent length
        ''' (10 m × 1.2 = 12.0), not its real length: the cell's pixels are those of the equivalent
        ''' length drawn where the column centres its text.
        ''' </summary>
        <Fact>
        Public Sub HybridCalculationTablePrintsTheIndoorUnitsEquivalentLength()
            Dim restore As Action = Nothing
            Dim ts As TubingSystem = HybridSystem(restore)
            Try
                ts.MeasureCoefficient = 1.2
                Dim calc As CalculationActualCapacity = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, ts.Calculation(CalculatingExceptionMode.ハイブリッド, EnergyTypes.PAC, Nothing))
                Dim result As IndoorUnitCalcResult = calc.IndoorUnitCalcResult(ts.IndoorUnits.ItemAt(0).Key)
                Assert.NotEqual(result.Length(CoolHeatKeys.冷房), result.EquivLength(CoolHeatKeys.冷房))
                Dim expected As String = result.EquivLength(CoolHeatKeys.冷房).ToString(ConvertFormat("0.0"))
                ' The indoor unit's row lies under the outdoor unit's row (two lines and two top
                ' spaces) and the separator's top space.
                AssertEquivalentLengthCell("E", 2, 3, expected, Sub(report, g, area) DetailsBlock(report, "E", ts, g, area.Top))
            Finally
                restore()
            End Try
        End Sub

        ''' <summary>
        ''' The calculation DLL layout (D) prints the equivalent length of the sample system on 10 m
        ''' tubes (20.0) in an outdoor unit's equivalent-length column, not the outdoor units' rated
        ''' capacity total (28.0): the cooling cell's pixels are those of the equivalent length drawn
        ''' where the column centres its text.
        ''' </summary>
        <Fact>
        Public Sub CalculationDllTablePrintsTheOutdoorUnitsEquivalentLength()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim ts As TubingSystem = host.NewSampleSystemOn10mTubes()
            Dim division As FixedDataObjects.FixedOutdoorUnitDivision = ts.OutdoorUnitDivision
            Dim pattern As CalcPatternKeys = division.CalcPatternKey
            division.CalcPatternKey = CalcPatternKeys.能力計算DLL
            Try
                Dim calc As CalculationActualCapacity = ts.Calculation(CalculatingExceptionMode.None, EnergyTypes.All, Nothing)
                Dim expected As String = ProgramHost.EquivalentLengthText(calc)

                AssertEquivalentLengthCell("D", 0, 0, expected,
                    Sub(report, g, area)
                        Dim page As Drawing.Rectangle = Drawing.Rectangle.Round(area)
                        SetField(report, "_currentY", area.Top)
                        GetType(PrintCalculationTable).GetMethod("SetOutdoorUnit_能力計算DLL", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(report,
                            New Object() {New PrintPageEventArgs(g, page, page, report.PrintDocument.DefaultPageSettings), calc, ts, ts.OutdoorUnits.ItemAt(0), True, False})
                    End Sub)
            Finally
                division.CalcPatternKey = pattern
                host.NewDocument()
            End Try
        End Sub

        <Fact>
        Public Sub ErrorListPrintsItsPage()
            TwoSystemDocument()
            Assert.Equal(1, PreviewPages(New PrintErrorList(ProgramHost.Instance)))
        End Sub

        ''' <summary>
        ''' The print dialog's PDF button path (select all, then OnPrintButton_Click with PDF) writes
        ''' one PDF page for each page of each checked report: here one page a report and one a
        ''' system diagram print item (three diagram kinds for each of the two systems).
        ''' </summary>
        <Fact>
        Public Sub PdfButtonWritesThePagesOfEveryCheckedReport()
            ' With no saved print item the dialog makes one for each diagram kind of each system.
            TwoSystemDocument().SystemDiagramPrintItems.Clear()
            Dim pdfPath As String = Path.Combine(Path.GetTempPath(), "Belsara.ProgramTests." & Guid.NewGuid().ToString("N") & ".pdf")
            Using dialog As New DialogObjects.printDialog(ProgramHost.Instance)
                dialog.Show()
                Application.DoEvents()
                dialog.selectAllPrintItemButton.PerformClick()
                Dim reports As Integer = 0
                For Each tn As TreeNode In dialog.printItemTreeView.Nodes
                    reports += If(tn.Tag Is Nothing, tn.Nodes.Count, 1)
                Next
                GetType(DialogObjects.printDialog).GetMethod("OnPrintButton_Click", BindingFlags.Instance Or BindingFlags.NonPublic) _
                    .Invoke(dialog, New Object() {PrintDocumentBase.OutputModes.PDF, pdfPath})
                dialog.Close()

                Assert.True(reports >= 11)
                Using pdf As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(pdfPath, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                    Assert.Equal(reports, pdf.PageCount)
                    ' Every report is landscape, and the PDF page takes the printed page's size.
                    Assert.True(pdf.Pages(0).MediaBox.Width > pdf.Pages(0).MediaBox.Height)
                End Using
            End Using
            File.Delete(pdfPath)
        End Sub

        ''' <summary>
        ''' The system diagram measures each table block before drawing it and moves a block that
        ''' would run past the bottom to the next page, where it is drawn even if it is taller than
        ''' the page; a second run starts again from the first block; blocks whose section is switched
        ''' off in the options (Option_Dialog) are left out.
        ''' </summary>
        <Fact>
        Public Sub SystemDiagramBreaksPagesBetweenBlocksAndFollowsTheSectionOptions()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim doc As Document = TwoSystemDocument()
            Dim item As SystemDiaglamPrintItem = doc.SystemDiagramPrintItems.Add
            item.Text = "short page"
            For Each ts As TubingSystem In doc.TubingSystems
                For Each mode As InputModeTypes In New InputModeTypes() {InputModeTypes.冷媒配管, InputModeTypes.操作配線, InputModeTypes.電源配線}
                    item.Details.Add(New PrintItemDetail(ts, mode, New SdoPoint(0, 0)))
                Next
            Next
            ' 80 mm on every side leaves a strip of about 50 mm: not even the first table block fits
            ' under the title.
            Dim shortPage As New Margins(80, 80, 80, 80)

            Dim report As New PrintSystemDiagram(host, item)
            report.Margins = shortPage
            Dim pages As Integer = PreviewPages(report)
            Assert.True(pages > 2, pages.ToString)
            report.Reset()
            Assert.Equal(pages, PreviewPages(report))

            For key As SystemDiagramSectionKeys = SystemDiagramSectionKeys.First To SystemDiagramSectionKeys.Last
                host.AppConfig.PrintSystemDiagramSection(key) = False
            Next
            Try
                Dim sectionsOff As New PrintSystemDiagram(host, item)
                sectionsOff.Margins = shortPage
                Assert.True(PreviewPages(sectionsOff) < pages)
            Finally
                For key As SystemDiagramSectionKeys = SystemDiagramSectionKeys.First To SystemDiagramSectionKeys.Last
                    host.AppConfig.PrintSystemDiagramSection(key) = True
                Next
                doc.SystemDiagramPrintItems.Remove(item)
            End Try
        End Sub

        ''' <summary>
        ''' The error list moves an error that does not fit whole to the next page and goes on from
        ''' there, and a second run (the preview draws it again) prints the same pages; with no
        ''' error it prints the one "error not found." page.
        ''' </summary>
        <Fact>
        Public Sub ErrorListRunsOverAsManyPagesAsItsErrorsNeed()
            Dim doc As Document = TwoSystemDocument()
            Dim errors As ErrorListItems = doc.TubingSystems.ItemAt(1).ErrorLists
            Try
                For i As Integer = 1 To 150
                    errors.Add(ErrorListTypeKeys.室外機接続台数, "error " & i.ToString & vbCrLf & "second line")
                Next
                Dim report As New PrintErrorList(ProgramHost.Instance)
                Dim pages As Integer = PreviewPages(report)
                Assert.True(pages >= 3)
                Assert.Equal(pages, PreviewPages(report))
            Finally
                errors.Clear()
            End Try
            For Each ts As TubingSystem In doc.TubingSystems
                ts.ErrorLists.Clear()
            Next
            Assert.Equal(1, PreviewPages(New PrintErrorList(ProgramHost.Instance)))
        End Sub

    End Class

End Namespace
