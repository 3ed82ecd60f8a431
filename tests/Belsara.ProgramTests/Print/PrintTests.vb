Imports System.Drawing.Printing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Belsara
Imports Belsara.DialogObjects
Imports Belsara.DocumentObjects
Imports Belsara.DrawingObjects
Imports Belsara.PrintObjects
Imports Belsara.ProgramTests.DocumentTests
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

        <Fact>
        Public Sub SystemDiagramPrintsItsPage()
            Dim doc As Document = TwoSystemDocument()
            Dim item As SystemDiaglamPrintItem = doc.SystemDiagramPrintItems.Add
            item.Text = "all"
            For Each ts As TubingSystem In doc.TubingSystems
                item.Details.Add(New PrintItemDetail(ts, InputModeTypes.冷媒配管, New SdoPoint(0, 0)))
            Next
            Assert.Equal(1, PreviewPages(New PrintSystemDiagram(ProgramHost.Instance, item)))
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
            TwoSystemDocument()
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
                End Using
            End Using
            File.Delete(pdfPath)
        End Sub

    End Class

End Namespace
