''' <summary>
''' The public helpers: GZippedXml, JALTALORCommon and PathUtil.
''' </summary>
Public Class HelperTests
    ''' <summary>
    ''' The paths below use the running platform's separator, so the PathUtil results hold on any
    ''' system.
    ''' </summary>
    Private Shared ReadOnly Sep As String = Path.DirectorySeparatorChar

    <Fact>
    Public Sub GZippedXmlSaveAndSaveXmlLoadAgain()
        ' Over 4096 bytes, so the file is read in more than one pass.
        Dim big As New XDocument(New XElement("project", Enumerable.Range(1, 300).Select(Function(i) New XElement("item", New XAttribute("n", i)))))
        Dim gz As New GZippedXml(Fpr.Write(big.ToString()))
        gz.doc.Root.Add(New XElement("added"))
        Dim copy As New FileInfo(gz.FileName.FullName & ".copy")
        ' Saving to another file leaves the loaded one as it was, and the reloaded copy must
        ' include the added element.
        gz.Save(copy)
        Dim reloaded As New GZippedXml(copy)
        Assert.True(XNode.DeepEquals(gz.doc, reloaded.doc))

        ' A shorter document written over a longer .xml leaves no bytes of the old one behind.
        reloaded.SaveXml()
        reloaded.doc = New XDocument(New XElement("short"))
        reloaded.SaveXml()
        ' Clearing doc first proves that LoadXml takes the document from the file.
        reloaded.doc = Nothing
        reloaded.LoadXml()
        Assert.Equal("<short />", reloaded.doc.ToString())
    End Sub

    <Fact>
    Public Sub GetAttrIfExistGivesValueOrDefault()
        Dim xml As New Xml.XmlDocument()
        xml.LoadXml("<field left=""5""/>")
        Assert.Equal("5", JALTALORCommon.GetAttrIfExist(xml.DocumentElement, "left"))
        Assert.Equal("", JALTALORCommon.GetAttrIfExist(xml.DocumentElement, "top"))
        ' A missing attribute gives an empty string, or "0" when the third argument is True.
        Assert.Equal("0", JALTALORCommon.GetAttrIfExist(xml.DocumentElement, "top", True))
    End Sub

    <Fact>
    Public Sub AppLogWritesCallerAndPutsNewestStatusOnTop()
        ' GetTempFileName creates an empty file, so the log holds only the lines these calls add.
        JALTALORCommon.MainLogFile = Path.GetTempFileName()
        Dim status As New TextBox()
        JALTALORCommon.StatusTextBox = status
        JALTALORCommon.AppLog("first")
        JALTALORCommon.AppLog("second")
        ' The status box is shared, so clearing it keeps later tests from writing into this one.
        JALTALORCommon.StatusTextBox = Nothing

        Dim lines As String() = File.ReadAllLines(JALTALORCommon.MainLogFile)
        Assert.Equal(2, lines.Length)
        Assert.StartsWith(Now.ToShortDateString & " ", lines(0))
        Assert.EndsWith(", HelperTests.AppLogWritesCallerAndPutsNewestStatusOnTop, first", lines(0))
        Dim shown As String() = status.Text.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
        ' The part before " - " varies with time, so only the rest is compared, with the newest
        ' entry first.
        Assert.Equal({" - second", " - first"}, shown.Select(Function(line) line.Substring(line.IndexOf(" - "))))
    End Sub

    <Fact>
    Public Sub AppDebugLogWritesOnlyWithFullLoggingAndNamesOriginalCaller()
        JALTALORCommon.MainLogFile = Path.GetTempFileName()
        JALTALORCommon.FullLogging = False
        JALTALORCommon.AppDebugLog("hidden")
        JALTALORCommon.FullLogging = True
        JALTALORCommon.AppDebugLog("shown")
        ' FullLogging is shared as well, so it is set back.
        JALTALORCommon.FullLogging = False
        Dim line As String = File.ReadAllLines(JALTALORCommon.MainLogFile).Single()
        ' The caller named is the test itself rather than the logging helper, and the message gets
        ' a "Debug: " prefix.
        Assert.EndsWith(", HelperTests.AppDebugLogWritesOnlyWithFullLoggingAndNamesOriginalCaller, Debug: shown", line)
    End Sub

    <Fact>
    Public Sub RelativePathToClimbsToCommonRootThenDescends()
        Dim toPath As String = Sep & String.Join(Sep, "A", "b", "D", "e.txt")
        ' From a/B/c/x to A/b/D/e.txt, the common root a/b matches with case ignored, c and x each
        ' add "..", and then D and e.txt follow.
        Assert.Equal(String.Join(Sep, "..", "..", "D", "e.txt"), PathUtil.RelativePathTo(Sep & String.Join(Sep, "a", "B", "c", "x"), toPath))
        ' A trailing separator adds no "..".
        Assert.Equal(String.Join(Sep, "..", "D", "e.txt"), PathUtil.RelativePathTo(Sep & String.Join(Sep, "a", "b", "c") & Sep, toPath))
    End Sub

    <Fact>
    Public Sub RelativePathToEdgeCases()
        Assert.Equal("", PathUtil.RelativePathTo(Sep & "a" & Sep & "b", Sep & "A" & Sep & "B"))
        ' The first segments differ, so the target comes back whole even though both paths end in
        ' z.
        Assert.Equal("y" & Sep & "z", PathUtil.RelativePathTo("x" & Sep & "z", "y" & Sep & "z"))
        Assert.Equal("fromDirectory", Assert.Throws(Of ArgumentNullException)(Function() PathUtil.RelativePathTo(Nothing, "a")).ParamName)
        Assert.Equal("toPath", Assert.Throws(Of ArgumentNullException)(Function() PathUtil.RelativePathTo("a", Nothing)).ParamName)
    End Sub
End Class
