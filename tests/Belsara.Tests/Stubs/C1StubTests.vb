Imports Xunit

Namespace Stubs

    ''' <summary>The grid and PDF stand-ins, driven the way the dialogs and printing drive them.</summary>
    Public Class C1StubTests

        <Fact>
        Public Sub GridHoldsDataStylesAndMergesSetThroughDialogCalls()
            Dim grid As New C1.Win.C1FlexGrid.C1FlexGrid
            grid.ColumnInfo = "Count=4;Fixed=1" & vbCrLf & "1:Width=80;Caption=Name" & vbCrLf & "2:DataType=System.Int32;EditMask=&&&;TextAlign=RightCenter"
            grid.StyleInfo = "Normal:WordWrap=True" & vbCrLf & "InformationCellStyle:BackColor=Info"
            grid.Rows.Count = 4
            grid.AllowMerging = C1.Win.C1FlexGrid.AllowMergingEnum.Custom
            Dim changed As New List(Of String)
            AddHandler grid.CellChanged, Sub(s, e) changed.Add(e.Row & "," & e.Col)

            grid(1, 1) = "unit"
            Assert.True(grid.SetData(2, 2, "42"))
            Assert.False(grid.SetData(3, 2, "x"))
            Dim head As C1.Win.C1FlexGrid.CellRange = grid.GetCellRange(0, 1, 0, 3)
            head.Data = "caption"
            grid.MergedRanges.Add(head)
            Dim locked As C1.Win.C1FlexGrid.CellRange = grid.GetCellRange(3, 1)
            locked.Style = grid.Styles("InformationCellStyle")
            grid.GetCellRange(2, 3).StyleNew.BackColor = Drawing.Color.LightCyan
            grid.GetCellRange(2, 3).StyleNew.Border.Direction = C1.Win.C1FlexGrid.BorderDirEnum.None

            Assert.Equal(4, grid.Cols.Count)
            Assert.Equal(80, grid.Cols(1).Width)
            Assert.Equal("unit", grid.GetData(1, 1))
            Assert.Equal(42, grid(2, 2))
            Assert.Null(grid.GetData(3, 2))
            Assert.Equal("caption", grid.GetCellRange(0, 3).Data)
            Assert.Equal(head.c2, grid.GetMergedRange(0, 2).c2)
            Assert.Equal("InformationCellStyle", grid.GetCellRange(3, 1).Style.Name)
            Dim own As C1.Win.C1FlexGrid.CellStyle = grid.GetCellRange(2, 3).Style
            Assert.Equal(Drawing.Color.LightCyan.ToArgb(), own.BackColor.ToArgb())
            Assert.Equal(C1.Win.C1FlexGrid.BorderDirEnum.None, own.Border.Direction)
            Assert.Equal({"1,1", "2,2", "0,1", "0,2", "0,3"}, changed)

            grid.Clear(C1.Win.C1FlexGrid.ClearFlags.All)
            Assert.Null(grid.GetData(1, 1))
            Assert.Null(grid.GetCellRange(3, 1).Style)
            Assert.Equal(0, grid.MergedRanges.Count)
        End Sub

        <Fact>
        Public Sub GridEditorStoresTypedValueUnlessBeforeEditCancels()
            Dim grid As New C1.Win.C1FlexGrid.C1FlexGrid
            grid.ColumnInfo = "Count=3;Fixed=1" & vbCrLf & "2:DataType=System.Int32;EditMask=&&&"
            grid.Rows.Count = 3
            Dim edited As New List(Of Integer)
            AddHandler grid.BeforeEdit, Sub(s, e) e.Cancel = (e.Col = 1)
            AddHandler grid.AfterEdit, Sub(s, e) edited.Add(e.Row * 10 + e.Col)

            grid.StartEditing(1, 1, "a")
            Assert.Null(grid.Editor)
            grid.StartEditing(1, 2, "1234")
            Assert.Equal(3, CType(grid.Editor, Windows.Forms.TextBox).MaxLength)
            grid.Editor.Text = "123"
            grid.FinishEditing(True)
            grid.Rows(2).AllowEditing = False
            grid.StartEditing(2, 2, "5")

            Assert.Null(grid.Editor)
            Assert.Equal(123, grid(1, 2))
            Assert.Equal({12}, edited)
        End Sub

        <Fact>
        Public Sub PdfDocumentSavesTwoDrawnPages()
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "c1pdfstub" & Guid.NewGuid().ToString("N") & ".pdf")
            Dim pdf As New C1.C1Pdf.C1PdfDocument(Drawing.Printing.PaperKind.A4)
            pdf.FontType = C1.C1Pdf.FontTypeEnum.Embedded
            pdf.Pages.Clear()
            For Each size As Drawing.SizeF In {New Drawing.SizeF(595.44F, 841.68F), New Drawing.SizeF(841.68F, 595.44F)}
                Using page As New Drawing.Bitmap(CInt(size.Width), CInt(size.Height)), g As Drawing.Graphics = Drawing.Graphics.FromImage(page)
                    g.Clear(Drawing.Color.White)
                    g.FillRectangle(Drawing.Brushes.Black, 10, 10, 200, 100)
                    pdf.NewPage()
                    pdf.PageSize = size
                    pdf.DrawImage(page, pdf.PageRectangle)
                End Using
            Next
            pdf.Save(path)
            pdf.Dispose()

            Try
                Assert.Equal("%PDF", Text.Encoding.ASCII.GetString(IO.File.ReadAllBytes(path), 0, 4))
                Using doc As PdfSharp.Pdf.PdfDocument = PdfSharp.Pdf.IO.PdfReader.Open(path, PdfSharp.Pdf.IO.PdfDocumentOpenMode.Import)
                    Assert.Equal(2, doc.PageCount)
                    Assert.Equal(841.68, doc.Pages(1).Width.Point, 1)
                    Assert.Equal(595.44, doc.Pages(1).Height.Point, 1)
                    For Each p As PdfSharp.Pdf.PdfPage In doc.Pages
                        Assert.Equal(1, p.Resources.Elements.GetDictionary("/XObject").Elements.Count)
                    Next
                End Using
            Finally
                If Environment.GetEnvironmentVariable("H3KEEP") Is Nothing Then IO.File.Delete(path)
            End Try
        End Sub

    End Class

End Namespace
