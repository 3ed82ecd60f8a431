Imports Belsara.DocumentObjects
Imports Xunit

Namespace DocumentTests

    <Collection("Program")>
    Public Class DocumentTests

        <Fact>
        Public Sub NewDocumentHoldsOneSystemWithItsPage()
            Dim host As ProgramHost = ProgramHost.Instance
            Dim doc As Document = host.NewDocument()
            Assert.Equal(1, doc.TubingSystems.Count)
            Assert.NotNull(doc.TubingSystems.ItemAt(0).SdoPage)
        End Sub

    End Class

End Namespace
