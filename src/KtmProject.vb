' Loads a gzipped project file through GZippedXml and wraps its parts. The dict and dtbase
' children of the root project element fill the two dictionary collections, and every valform
' element at any depth becomes a KtmValidationForm. All wrappers point into the one XDocument, so
' edits made through them are written when Save runs. As a tree node it shows Dictionaries and
' Databases as children, and its menu extracts the XML to a side file and loads it back.
Imports System.IO
Imports System.IO.Compression
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.Serialization
Imports System.Windows.Forms

Public Class KtmProject
    Inherits GZippedXml
    Implements IDisplayAsNode
    Public Dictionaries As KtmDictionaryCollection
    Public Databases As KtmDictionaryCollection
    Public ValidationForms As List(Of KtmValidationForm)
    ''' <summary>
    ''' Shared so that every node's Click reaches the same details panel and property grid; Click
    ''' does nothing while DetailsPane is Nothing.
    ''' </summary>
    Public Shared DetailsPane As Windows.Forms.SplitterPanel
    Public Shared PropertyDisplay As Windows.Forms.PropertyGrid
    Public Sub New(ByVal Project As IO.FileInfo)
        MyBase.New(Project)
        Dictionaries = New KtmDictionaryCollection(Me)
        Databases = New KtmDictionaryCollection(Me)
        ValidationForms = New List(Of KtmValidationForm)

        ' The root element must be named project; otherwise Element returns Nothing and this line
        ' throws.
        Dim q = From ke As XElement In doc.Element("project").Elements("dict")
        For Each ke As XElement In q
            Dictionaries.Add(New KtmDictionary(Me, ke))
        Next
        Dim q2 = From ke As XElement In doc.Element("project").Elements("dtbase")
        For Each ke As XElement In q2
            Databases.Add(New KtmDatabase(Me, ke))
        Next
        ' Descendants searches the whole tree, unlike the direct-children queries above.
        Dim q3 = From ke As XElement In doc.Descendants("valform")
        For Each ke As XElement In q3
            ValidationForms.Add(New KtmValidationForm(Me, ke))
        Next
    End Sub

    Private Sub clickExplore(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Opens an Explorer window with the project file selected, then writes the decompressed
        ' XML beside it under the full name plus .xml.
        Process.Start(Environment.ExpandEnvironmentVariables("%systemroot%\explorer.exe"), "/n,/select,""" & FileName.FullName & """")
        SaveXml()
    End Sub
    Private Sub clickSave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Replaces doc with the edited side file before compressing it over the project file. The
        ' wrappers built in New still hold elements of the previous document.
        LoadXml()
        Save()
    End Sub
    Public Property Checked() As Boolean Implements IDisplayAsNode.Checked
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
    Public Sub Click() Implements IDisplayAsNode.Click
        If DetailsPane IsNot Nothing Then
            PropertyDisplay.SelectedObject = Me
            Dim tb As New TextBox
            tb.Text = ToString()
            tb.Dock = DockStyle.Fill
            tb.Multiline = True
            tb.ScrollBars = ScrollBars.Vertical
            DetailsPane.Controls.Add(tb)
        End If
    End Sub
    ''' <summary>
    ''' The project's XML text, shown by Click.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return doc.ToString()
    End Function
    Public Function CreateTreeNode() As Windows.Forms.TreeNode Implements IDisplayAsNode.CreateTreeNode
        Dim ParentNode As New Windows.Forms.TreeNode(FileName.Name)
        ParentNode.ImageKey = Icon
        ParentNode.SelectedImageKey = Icon
        ParentNode.Checked = False
        ParentNode.Tag = Me
        Dim LeafNode As Windows.Forms.TreeNode = Dictionaries.CreateTreeNode
        ParentNode.Nodes.Add(LeafNode)
        LeafNode = Databases.CreateTreeNode
        ParentNode.Nodes.Add(LeafNode)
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
        mnuItem.Text = "Extract and view xml"
        Menu.Items.Add(mnuItem)
        Dim mnuItem2 As New ToolStripMenuItem
        AddHandler mnuItem2.Click, AddressOf clickSave
        mnuItem2.Text = "Save xml back to fpr"
        Menu.Items.Add(mnuItem2)
    End Sub
End Class
