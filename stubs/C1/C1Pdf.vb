' Stand-in for the ComponentOne PDF document (C1.C1Pdf), which no registry serves. Written from
' the program's own calls: pages of a given size in points, images drawn on them, saved as a
' PDF file. The file itself is written by PDFsharp; a bitmap is kept as it is, any other image
' (a Metafile) is first rendered to a bitmap at ImageResolution dots per inch, since PDFsharp
' takes no metafiles.

Namespace C1.C1Pdf

    Public Enum FontTypeEnum
        TrueType
        Embedded
    End Enum

    ''' <summary>One page: its size in points and the images drawn on it.</summary>
    Public Class PdfPage
        Friend ReadOnly Images As New List(Of KeyValuePair(Of Bitmap, RectangleF))

        Public Sub New(size As SizeF)
            Me.Size = size
        End Sub

        Public Property Size As SizeF
    End Class

    Public Class PdfPageCollection
        Inherits System.Collections.ObjectModel.Collection(Of PdfPage)
    End Class

    Public Class C1PdfDocument
        Implements IDisposable

        Private ReadOnly _pages As New PdfPageCollection
        Private ReadOnly _paperSize As SizeF
        Private _current As Integer = -1

        Public Sub New()
            Me.New(PaperKind.A4)
        End Sub

        ''' <summary>A document of one empty page of the given paper size.</summary>
        Public Sub New(paperKind As PaperKind)
            _paperSize = PaperSizeInPoints(paperKind)
            NewPage()
        End Sub

        Public Property FontType As FontTypeEnum
        Public Property ImageResolution As Integer = 150

        Public ReadOnly Property Pages As PdfPageCollection
            Get
                Return _pages
            End Get
        End Property

        Private ReadOnly Property CurrentPage As PdfPage
            Get
                If _pages.Count = 0 Then NewPage()
                Return _pages(Math.Min(Math.Max(_current, 0), _pages.Count - 1))
            End Get
        End Property

        ''' <summary>Adds a page the size of the last one (the paper size for the first) and makes it current.</summary>
        Public Sub NewPage()
            Dim size As SizeF = If(_pages.Count > 0, _pages(_pages.Count - 1).Size, _paperSize)
            _pages.Add(New PdfPage(size))
            _current = _pages.Count - 1
        End Sub

        ''' <summary>The size of the current page in points.</summary>
        Public Property PageSize As SizeF
            Get
                Return CurrentPage.Size
            End Get
            Set(value As SizeF)
                CurrentPage.Size = value
            End Set
        End Property

        ''' <summary>The whole current page in points.</summary>
        Public ReadOnly Property PageRectangle As RectangleF
            Get
                Return New RectangleF(PointF.Empty, PageSize)
            End Get
        End Property

        ''' <summary>Draws an image into a rectangle (in points) of the current page.</summary>
        Public Sub DrawImage(img As Image, rc As RectangleF)
            If TypeOf img Is Bitmap Then
                CurrentPage.Images.Add(New KeyValuePair(Of Bitmap, RectangleF)(New Bitmap(img), rc))
                Return
            End If
            Dim w As Integer = Math.Max(1, CInt(rc.Width / 72.0F * ImageResolution))
            Dim h As Integer = Math.Max(1, CInt(rc.Height / 72.0F * ImageResolution))
            Dim bmp As New Bitmap(w, h, PixelFormat.Format24bppRgb)
            bmp.SetResolution(ImageResolution, ImageResolution)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(img, New Rectangle(0, 0, w, h))
            End Using
            CurrentPage.Images.Add(New KeyValuePair(Of Bitmap, RectangleF)(bmp, rc))
        End Sub

        ''' <summary>Writes the pages to a PDF file.</summary>
        Public Sub Save(fileName As String)
            Using doc As New PdfDocument()
                For Each page As PdfPage In _pages
                    Dim p As PdfSharp.Pdf.PdfPage = doc.AddPage()
                    p.Width = XUnit.FromPoint(page.Size.Width)
                    p.Height = XUnit.FromPoint(page.Size.Height)
                    Using gfx As XGraphics = XGraphics.FromPdfPage(p)
                        For Each item As KeyValuePair(Of Bitmap, RectangleF) In page.Images
                            Using ms As New MemoryStream()
                                item.Key.Save(ms, ImageFormat.Png)
                                ms.Position = 0
                                Using xi As XImage = XImage.FromStream(ms)
                                    gfx.DrawImage(xi, item.Value.X, item.Value.Y, item.Value.Width, item.Value.Height)
                                End Using
                            End Using
                        Next
                    End Using
                Next
                doc.Save(fileName)
            End Using
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            For Each page As PdfPage In _pages
                For Each item As KeyValuePair(Of Bitmap, RectangleF) In page.Images
                    item.Key.Dispose()
                Next
                page.Images.Clear()
            Next
        End Sub

        ''' <summary>Paper sizes in points (1/72 inch), portrait.</summary>
        Private Shared Function PaperSizeInPoints(kind As PaperKind) As SizeF
            Select Case kind
                Case PaperKind.A3 : Return New SizeF(841.89F, 1190.55F)
                Case PaperKind.A5 : Return New SizeF(419.53F, 595.28F)
                Case PaperKind.B4 : Return New SizeF(708.66F, 1000.63F)
                Case PaperKind.B5 : Return New SizeF(498.9F, 708.66F)
                Case PaperKind.Letter : Return New SizeF(612.0F, 792.0F)
                Case PaperKind.Legal : Return New SizeF(612.0F, 1008.0F)
                Case Else : Return New SizeF(595.28F, 841.89F)
            End Select
        End Function
    End Class

End Namespace
