Namespace My
    ' The compiler supplies MyApplication and its Sub Main for MyType WindowsForms; this names the
    ' form it shows.
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.KTMValidationControlFinder.Form1
        End Sub
    End Class
End Namespace
