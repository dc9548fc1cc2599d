Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The main window as the program starts it.
''' </summary>
Public Class FormTests
    <Fact>
    Public Sub StartShowsInstructionButtonAndIcon()
        Dim appType As Type = GetType(Form1).Assembly.GetType("KTMValidationControlFinder.My.MyApplication")
        Dim app As Object = Activator.CreateInstance(appType, True)
        appType.GetMethod("OnCreateMainForm", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(app, Nothing)
        Dim main As Form = appType.GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(app)
        Assert.IsType(Of Form1)(main)
        Assert.StartsWith("Drop .fpr project files here", main.Controls("TextBox1").Text)
        Assert.Equal("Fix Validation Coordinates", main.Controls("Button1").Text)
        Assert.NotEqual(New Form().Icon.Size, main.Icon.Size)
    End Sub
End Class
