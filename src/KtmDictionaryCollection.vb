Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Tree node grouping a project's dictionaries or databases. The owning project is kept so a remap
''' can save it.
''' </summary>
Public Class KtmDictionaryCollection
    Inherits Collection(Of KtmDictionary)
    Implements IDisplayAsNode
    Protected Project As KtmProject
    Public Sub New(ByVal proj As KtmProject)
        Project = proj
    End Sub
    Public Property Checked() As Boolean Implements IDisplayAsNode.Checked
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
    Public Sub Click() Implements IDisplayAsNode.Click
        ' Nothing is shown until a host sets the shared DetailsPane. PropertyDisplay is used too,
        ' so it has to be set along with it.
        If KtmProject.DetailsPane IsNot Nothing Then
            KtmProject.PropertyDisplay.SelectedObject = Me
            Dim tb As New TextBox
            For Each d As KtmDictionary In Me
                Dim s As String = ""
                If d.Import IsNot Nothing Then
                    s = d.Import.FullName
                End If
                ' A dictionary without an import file is listed with an empty path.
                tb.Text &= d.Name & ": " & s & vbCrLf
            Next
            tb.Dock = DockStyle.Fill
            tb.Multiline = True
            tb.ScrollBars = ScrollBars.Vertical
            KtmProject.DetailsPane.Controls.Add(tb)
        End If
    End Sub
    Public Function CreateTreeNode() As Windows.Forms.TreeNode Implements IDisplayAsNode.CreateTreeNode
        Dim ParentNode As New Windows.Forms.TreeNode("Databases/Dictionaries")
        ParentNode.ImageKey = Icon
        ParentNode.SelectedImageKey = Icon
        ParentNode.Checked = False
        ParentNode.Tag = Me
        Return ParentNode
    End Function
    Public Property Icon() As String Implements IDisplayAsNode.Icon
        Get
            Return "ktm"
        End Get
        Set(ByVal value As String)

        End Set
    End Property
    Public Sub RightClick(ByVal Menu As ContextMenuStrip) Implements IDisplayAsNode.RightClick
        ' Any items already on the shared menu are replaced.
        Menu.Items.Clear()
        Dim mnuItem As New ToolStripMenuItem
        AddHandler mnuItem.Click, AddressOf clickRemap
        mnuItem.Text = "Remap No Rel Hardcoded to C:\KTM"
        Menu.Items.Add(mnuItem)
    End Sub
    ''' <summary>
    ''' Points the impfile of every entry that has an import file at C:\KTM\ joined with its txtpath,
    ''' writes whether each target exists to debug output, and then saves the project.
    ''' </summary>
    Private Sub clickRemap(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim dir As String = "C:\KTM\"
        For Each d As KtmDictionary In Me
            ' An entry without an import file, listed by Click with an empty path, is left as it is.
            If d.Import Is Nothing Then Continue For
            Dim RelativeTail As String = d.txtpath
            Dim q As New FileInfo(dir & RelativeTail)
            Dim bEx As String = ""
            ' A missing target is only reported, and the entry is remapped anyway.
            If Not q.Exists Then
                bEx = "(Not found!) "
            Else
                bEx = "(EXISTS) "
            End If
            Debug.Print(bEx & "Dict remapped from " & d.Import.FullName & " to " & q.FullName)
            d.Import = q
            ' A missing imprel attribute reads as Nothing, so only elements that have one get it
            ' rewritten, relative from C:\KTM so that a txtpath with subfolders is not repeated.
            If d.ImportRelative IsNot Nothing Then
                Dim relToKtmDir As String = PathUtil.RelativePathTo(dir.TrimEnd("\"c), q.Directory.Root.FullName)
                Dim tailFromKtmDir As String = PathUtil.RelativePathTo(q.Directory.Root.FullName, dir.TrimEnd("\"c))
                d.ImportRelative = relToKtmDir & tailFromKtmDir & "\" & RelativeTail
            End If
        Next
        ' This saves over the loaded file with no backup.
        Project.Save()
    End Sub
End Class
