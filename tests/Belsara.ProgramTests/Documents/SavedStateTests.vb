Imports System.IO
Imports Belsara.DocumentObjects
Imports Xunit

Namespace DocumentTests

    ''' <summary>
    ''' A document just saved, and the same file just opened, read as saved (no "*" in the title,
    ''' no question on Close, Open, New or Exit).
    ''' </summary>
    <Collection("Program")>
    Public Class SavedStateTests

        Private ReadOnly _host As ProgramHost = ProgramHost.Instance

        <Fact>
        Public Sub OpenedDocumentWithTwoUnlinkedSystemsReadsAsSaved()
            Dim doc As Document = _host.NewSampleDocument()
            ' The toolbox numbers each indoor unit it places by the count at that point.
            For Each ts As TubingSystem In doc.TubingSystems
                For Each iu As IndoorUnit In ts.IndoorUnits
                    iu.Order = iu.IndexOf + 1
                Next
            Next
            Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "Belsara.ProgramTests." & Guid.NewGuid().ToString("N") & Document.DefaultFileExtension)
            Try
                doc.FilePath = path
                Assert.True(doc.Save())
                Assert.True(doc.Saved)
                ' Neither system is linked, so neither carries a link number.
                For Each ts As TubingSystem In doc.TubingSystems
                    Assert.Equal(0, ts.LinkSystemNumber)
                Next

                Dim opened As Document = _host.OpenDocument(path)

                Assert.NotSame(doc, opened)
                Assert.Equal(2, opened.TubingSystems.Count)
                Assert.True(opened.Saved)
            Finally
                If File.Exists(path) Then File.Delete(path)
            End Try
        End Sub

    End Class

End Namespace
