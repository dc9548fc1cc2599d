Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window as the program starts it: drops and the button's click are raised as Windows
''' Forms raises them, through the controls' On... methods.
''' </summary>
Public Class FormTests
    ''' <summary>
    ''' InvXml has a named class and an unnamed one; the Invoice tab holds a field, a map element
    ''' with no coordinates and a zero-size group with a field inside.
    ''' </summary>
    Private Const InvXml As String = "<project name=""Proj""><class name=""Invoice""><valform><tab><field left=""-5"" top=""3"" width=""2"" height=""50""/><mappings><map x=""1""/></mappings><group left=""0"" top=""0"" width=""0"" height=""0""><field left=""30"" top=""-1"" width=""40"" height=""8""/></group></tab></valform></class><class><valform><tab><field left=""5"" top=""5"" width=""50"" height=""50""/></tab></valform></class></project>"
    ''' <summary>
    ''' This is the text box after a load: one line per class, each ending in vbCrLf, and the class
    ''' with no name attribute is shown as "Base Validation Form".
    ''' </summary>
    Private Const Listed As String = "Loaded the following:" & vbCrLf & "Invoice Validation Form" & vbCrLf & "Base Validation Form" & vbCrLf

    ''' <summary>
    ''' This finds the protected On... method on Control, and Invoke dispatches to any override on
    ''' the target, so the form's handlers run as they would for real input.
    ''' </summary>
    Private Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, New Object() {e})
    End Sub

    ''' <summary>
    ''' Key state and position are zero and Copy is allowed; Effect starts at None, so a test can
    ''' see whether OnDragEnter sets it.
    ''' </summary>
    Private Shared Function Drop(ByVal ParamArray files As String()) As DragEventArgs
        Return New DragEventArgs(New DataObject(DataFormats.FileDrop, files), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.None)
    End Function

    <Fact>
    Public Sub StartShowsInstructionButtonAndIcon()
        ' MyApplication is not public, so it is found by name and built through its non-public
        ' constructor; OnCreateMainForm then makes the main form as startup does.
        Dim appType As Type = GetType(Form1).Assembly.GetType("KTMValidationControlFinder.My.MyApplication")
        Dim app As Object = Activator.CreateInstance(appType, True)
        appType.GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Dim main As Form = appType.GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app)
        Assert.IsType(Of Form1)(main)
        Assert.StartsWith("Drop .fpr project files here", main.Controls("TextBox1").Text)
        Assert.Equal("Fix Validation Coordinates", main.Controls("Button1").Text)
        Assert.NotEqual(New Form().Icon.Size, main.Icon.Size)
    End Sub

    <Fact>
    Public Sub DropOnFormLoadsLastFprAndSkipsOtherFiles()
        Dim first As FileInfo = Fpr.Write("<project name=""A""><class name=""First""><valform/></class></project>")
        ' The uppercase extension still counts, and this is the last .fpr in the drop, so it is
        ' the project the form keeps.
        Dim last As FileInfo = Fpr.Write(InvXml, "inv.FPR")
        Dim notes As String = Path.Combine(last.DirectoryName, "notes.txt")
        File.WriteAllText(notes, "not a project")
        Using f As New Form1()
            ' The text file comes last, yet the loaded project is the last .fpr, not the last
            ' file.
            Dim e As DragEventArgs = Drop(first.FullName, last.FullName, notes)
            Raise(f, "OnDragEnter", e)
            Assert.Equal(DragDropEffects.Copy, e.Effect)
            Raise(f, "OnDragDrop", e)
            Assert.Equal(last.FullName, f.TheProject.FileName.FullName)
            Assert.Equal(Listed, f.Controls("TextBox1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub DropOnTextBoxPassesToForm()
        Dim inv As FileInfo = Fpr.Write(InvXml)
        Dim notes As String = Path.Combine(inv.DirectoryName, "notes.txt")
        File.WriteAllText(notes, "not a project")
        Using f As New Form1()
            Dim tb As Control = f.Controls("TextBox1")
            Dim before As String = tb.Text
            Raise(tb, "OnDragDrop", Drop(notes))
            Assert.Null(f.TheProject)
            Assert.Equal(before, tb.Text)
            Raise(tb, "OnDragDrop", Drop(inv.FullName))
            Assert.Equal(Listed, tb.Text)
        End Using
    End Sub

    <Fact>
    Public Sub FixWritesBackupFixesCoordinatesAndSaves()
        Dim inv As FileInfo = Fpr.Write(InvXml)
        Using f As New Form1()
            Raise(f, "OnDragDrop", Drop(inv.FullName))
            Raise(f.Controls("Button1"), "OnClick", EventArgs.Empty)
            Dim report As String = f.Controls("TextBox1").Text
            ' There are eight fixes: left and width of the first field, all four values of the
            ' group, and top and height of the nested field; the unnamed class's field is
            ' unchanged.
            Assert.Contains("Invoice Validation Form(8 fixes applied)", report)
            Assert.Contains("Base Validation Form(0 fixes applied)", report)
        End Using

        ' The backup sits beside the project, named from its base name with a suffix ending in Z,
        ' and holds the XML as it was before the fix.
        Dim backup As FileInfo = inv.Directory.GetFiles("inv_*Z.fpr").Single()
        Assert.True(XNode.DeepEquals(XDocument.Parse(InvXml), New KtmProject(backup).doc))
        Dim saved As New KtmProject(inv)
        Dim tab As XElement = saved.doc.Descendants("tab").First()
        Dim coords = From el In tab.Descendants() Where el.Attribute("left") IsNot Nothing
                     Select String.Join(",", el.Attribute("left").Value, el.Attribute("top").Value, el.Attribute("width").Value, el.Attribute("height").Value)
        ' Expected values: -5,3,2,50 becomes 20,3,20,50, the group 0,0,0,0 becomes 20,20,20,20,
        ' and 30,-1,40,8 becomes 30,20,40,20.
        Assert.Equal({"20,3,20,50", "20,20,20,20", "30,20,40,20"}, coords.ToArray())
        Assert.Equal("<map x=""1"" />", tab.Descendants("map").Single().ToString())

        ' A save that fails is reported in the text box.
        Using f As New Form1()
            Raise(f, "OnDragDrop", Drop(inv.FullName))
            ' Deleting the folder after the load makes the save fail, and the form must report
            ' that rather than throw.
            inv.Directory.Delete(True)
            Raise(f.Controls("Button1"), "OnClick", EventArgs.Empty)
            Assert.StartsWith("Error: ", f.Controls("TextBox1").Text)
        End Using
    End Sub

    <Fact>
    Public Sub FixWithNoProjectChangesNothing()
        Using f As New Form1()
            Dim before As String = f.Controls("TextBox1").Text
            Raise(f.Controls("Button1"), "OnClick", EventArgs.Empty)
            Assert.Equal(before, f.Controls("TextBox1").Text)
        End Using
    End Sub
End Class
