Imports System.IO
Imports System.Windows.Forms

Public Class Form1
    Public TheProject As KtmProject
    Private Sub Form1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim sArray As String()
            sArray = DirectCast(e.Data.GetData(DataFormats.FileDrop), String())
            For Each sFile As String In sArray
                Dim sInfo As New IO.FileInfo(sFile)
                ' Comparing the lowercased extension also accepts .FPR or .Fpr.
                If sInfo.Extension.ToLower = ".fpr" Then
                    ' When one drop holds several .fpr files, each one replaces the previous
                    ' project, so the last one stays loaded and listed.
                    TheProject = New KtmProject(sInfo)
                    Dim q As String = "Loaded the following:" & vbCrLf
                    For Each vf As KtmValidationForm In TheProject.ValidationForms
                        q &= vf.ToString & vbCrLf
                    Next
                    TextBox1.Text = q
                End If
            Next
        End If
    End Sub
    Private Sub Form1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Any error jumps to the end of the handler, where the text box shows its message.
        On Error GoTo nope
        If TheProject IsNot Nothing Then
            Dim r As String = ""
            ' Cuts the last four characters of the name, which is the ".fpr" extension here. It
            ' then inserts the UTC time in the sortable "u" pattern, with spaces and colons turned
            ' into underscores because Windows file names cannot contain colons.
            Dim backupFile As String = TheProject.FileName.DirectoryName & "\" & TheProject.FileName.Name.Substring(0, TheProject.FileName.Name.Length - 4) & "_" & Now.ToUniversalTime.ToString("u").Replace(" ", "_").Replace(":", "_") & TheProject.FileName.Extension
            r &= "Saved Backup to: " & backupFile & vbCrLf & vbCrLf

            ' The backup is written before any fix is applied, so it holds the project as it was
            ' loaded.
            TheProject.Save(New IO.FileInfo(backupFile))

            For Each vf As KtmValidationForm In TheProject.ValidationForms
                r &= vf.ToString & "(" & vf.FixNegativeCoords() & " fixes applied)" & vbCrLf
            Next
            TheProject.Save()
            r &= vbCrLf & "Saved " & TheProject.FileName.FullName & vbCrLf & vbCrLf
            TextBox1.Text = r
        End If
        Exit Sub
nope:
        TextBox1.Text = "Error: " & Err.Description
    End Sub

    Private Sub TextBox1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragDrop
        Form1_DragDrop(sender, e)
    End Sub

    Private Sub TextBox1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TextBox1.DragEnter
        Form1_DragEnter(sender, e)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub
End Class
