' Opens another gzipped XML file type through GZippedXml and shows it as a tree node with no
' children. Its only menu item writes the decompressed XML next to the file and opens Explorer
' with that .xml selected; Click does nothing.
Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Windows.Forms

Public Class KtmXdc
    Inherits GZippedXml
    Implements IDisplayAsNode
    Public Sub New(ByVal TheFile As IO.FileInfo)
        MyBase.New(TheFile)
    End Sub
    Private Sub clickExplore(ByVal sender As Object, ByVal e As System.EventArgs)
        ' SaveXml runs first so that the .xml file exists when Explorer is asked to select it, and
        ' it replaces any older copy.
        SaveXml()
        Process.Start(Environment.ExpandEnvironmentVariables("%systemroot%\explorer.exe"), "/n,/select,""" & FileName.FullName & ".xml""")
    End Sub
    Public Property Checked() As Boolean Implements IDisplayAsNode.Checked
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
    Public Sub Click() Implements IDisplayAsNode.Click

    End Sub
    Public Function CreateTreeNode() As Windows.Forms.TreeNode Implements IDisplayAsNode.CreateTreeNode
        Dim ParentNode As New Windows.Forms.TreeNode(FileName.Name)
        ' Uses the same ktm image key as the project nodes, because the Icon setter ignores
        ' assignments.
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
        Menu.Items.Clear()
        Dim mnuItem As New ToolStripMenuItem
        AddHandler mnuItem.Click, AddressOf clickExplore
        mnuItem.Text = "Explore Xml"
        Menu.Items.Add(mnuItem)
    End Sub
End Class
