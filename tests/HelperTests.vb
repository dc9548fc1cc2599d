''' <summary>
''' The public helpers: GZippedXml, JALTALORCommon and PathUtil.
''' </summary>
Public Class HelperTests
    Private Shared ReadOnly Sep As String = Path.DirectorySeparatorChar

    <Fact>
    Public Sub GZippedXmlSaveAndSaveXmlLoadAgain()
        ' Over 4096 bytes, so the file is read in more than one pass.
        Dim big As New XDocument(New XElement("project", Enumerable.Range(1, 300).Select(Function(i) New XElement("item", New XAttribute("n", i)))))
        Dim gz As New GZippedXml(Fpr.Write(big.ToString()))
        gz.doc.Root.Add(New XElement("added"))
        Dim copy As New FileInfo(gz.FileName.FullName & ".copy")
        gz.Save(copy)
        Dim reloaded As New GZippedXml(copy)
        Assert.True(XNode.DeepEquals(gz.doc, reloaded.doc))

        ' A shorter document written over a longer .xml leaves no bytes of the old one behind.
        reloaded.SaveXml()
        reloaded.doc = New XDocument(New XElement("short"))
        reloaded.SaveXml()
        reloaded.doc = Nothing
        reloaded.LoadXml()
        Assert.Equal("<short />", reloaded.doc.ToString())
    End Sub
End Class
