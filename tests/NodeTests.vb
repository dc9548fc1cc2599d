''' <summary>
''' The tree node classes as a host program calls them: it sets the shared details pane and
''' property grid, and clicks the items its context menu gets from RightClick.
''' </summary>
Public Class NodeTests
    Private Const DictXml As String = "<project name=""Proj""><dict name=""Dict1"" impfile=""/data/one.txt"" txtpath=""lists/one.txt"" imprel=""old\one.txt""/><dict name=""Dict2"" impfile=""/data/two.txt"" txtpath=""two.txt""/><dict name=""Dict3""/><dtbase name=""Db1"" impfile=""/data/db.txt""/></project>"

    Public Sub New()
        ' Explorer is the stand-in in stubs/, as the README says to set it.
        Environment.SetEnvironmentVariable("systemroot", Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs")))
        KtmProject.DetailsPane = New SplitContainer().Panel2
        KtmProject.PropertyDisplay = New PropertyGrid()
    End Sub

    Private Shared Function Details() As String
        Return KtmProject.DetailsPane.Controls(KtmProject.DetailsPane.Controls.Count - 1).Text
    End Function

    Private Shared Sub ClickMenu(ByVal node As IDisplayAsNode, ByVal text As String)
        Dim menu As New ContextMenuStrip()
        node.RightClick(menu)
        menu.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = text).PerformClick()
    End Sub

    <Fact>
    Public Sub ProjectNodeShowsXmlExtractsAndSavesBack()
        Dim inv As FileInfo = Fpr.Write(DictXml)
        Dim project As New KtmProject(inv)
        Dim node As TreeNode = project.CreateTreeNode()
        Assert.Equal({project.Dictionaries, project.Databases}, node.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Tag))

        project.Click()
        Assert.Equal(XDocument.Parse(DictXml).ToString(), Details())
        Assert.Same(project, KtmProject.PropertyDisplay.SelectedObject)

        ClickMenu(project, "Extract and view xml")
        Dim xml As String = inv.FullName & ".xml"
        Dim edited As XDocument = XDocument.Load(xml)
        edited.Root.SetAttributeValue("name", "Edited")
        edited.Save(xml)
        ClickMenu(project, "Save xml back to fpr")
        Assert.Equal("Edited", New KtmProject(inv).doc.Root.Attribute("name").Value)
    End Sub

    <Fact>
    Public Sub DictionariesNodeListsNamesAndImportPaths()
        Dim project As New KtmProject(Fpr.Write(DictXml))
        project.Dictionaries.Click()
        Assert.Equal("Dict1: " & New FileInfo("/data/one.txt").FullName & vbCrLf & "Dict2: " & New FileInfo("/data/two.txt").FullName & vbCrLf & "Dict3: " & vbCrLf, Details())
        Assert.IsType(Of KtmDatabase)(project.Databases.Single())
        project.Databases.Click()
        Assert.Equal("Db1: " & New FileInfo("/data/db.txt").FullName & vbCrLf, Details())
    End Sub

    <Fact>
    Public Sub RemapPointsImportsAtKtmAndSaves()
        Dim inv As FileInfo = Fpr.Write(DictXml)
        ClickMenu(New KtmProject(inv).Dictionaries, "Remap No Rel Hardcoded to C:\KTM")
        Dim dicts As KtmDictionary() = New KtmProject(inv).Dictionaries.ToArray()
        ' Here C: is no drive, so the path lies below the working directory, with "/" for "\".
        Assert.EndsWith("C:/KTM/lists/one.txt", dicts(0).Import.FullName.Replace("\", "/"))
        Assert.EndsWith("C:/KTM/two.txt", dicts(1).Import.FullName.Replace("\", "/"))
        ' imprel goes from C:\KTM to the file, naming its subfolder once.
        Assert.EndsWith("KTM\lists/one.txt", dicts(0).ImportRelative)
        Assert.Null(dicts(1).ImportRelative)
        Assert.Null(dicts(2).Import)
    End Sub

    <Fact>
    Public Sub XdcNodeWritesXmlBesideFile()
        Dim xdc As New KtmXdc(Fpr.Write("<xdc><doc id=""1""/></xdc>", "forms.xdc"))
        ClickMenu(xdc, "Explore Xml")
        Assert.True(XNode.DeepEquals(xdc.doc, XDocument.Load(xdc.FileName.FullName & ".xml")))
    End Sub
End Class
