Imports System.Xml
Imports Belsara.DrawingObjects
Imports Xunit

Namespace DrawingLibrary

    ''' <summary>The library's XML reading and unique naming, as pages and layers use them.</summary>
    Public Class DrawingUtilityTests

        <Fact>
        Public Sub PageXmlWithCommentsLoads()
            ' A fresh root owns the page; the Using block disposes it, and with it every page and
            ' shape made below, at the end of the test.
            Using root As New SdoRoot
                Dim page As SdoPage = root.Pages.Add()
                page.Layers.Add("注記")
                page.Shapes.AddLine(0, 0, 100, 50)

                Dim doc As XmlDocument = Utilitys.XmlTools.CreateXmlDocument()
                Dim elem As XmlElement = doc.CreateElement("Page")
                doc.AppendChild(elem)
                page.AppendXml(elem)
                ' A file annotated by hand: comments beside the page's and the layers' children.
                elem.PrependChild(doc.CreateComment("page"))
                elem("Layers").PrependChild(doc.CreateComment("layers"))

                Dim loaded As SdoPage = root.Pages.Add()
                ' The comment nodes added above now come first among the children, so loading must
                ' pass over non-element nodes to give the same layer count, the named layer and
                ' the single line.
                loaded.LoadXml(elem, Globalization.CultureInfo.InvariantCulture)
                Assert.Equal(page.Layers.Count, loaded.Layers.Count)
                Assert.NotNull(loaded.Layers.ItemOfText("注記"))
                Assert.Equal(1, loaded.Shapes.Count)
            End Using
        End Sub

        <Fact>
        Public Sub UniqueLayerTextKeepsFullWidthDigits()
            Using root As New SdoRoot
                Dim page As SdoPage = root.Pages.Add()
                page.Layers.Add("図面１")
                page.Layers.Add("図面１９")
                ' With 図面１ taken, the trailing full-width 1 becomes full-width 2, not ASCII 2.
                Assert.Equal("図面２", page.Layers.GetUniqueText("図面１"))
                ' 図面１９ becomes 図面２０: the carry runs across both digits and the result stays
                ' full-width.
                Assert.Equal("図面２０", page.Layers.GetUniqueText("図面１９"))
            End Using
        End Sub

    End Class

End Namespace
