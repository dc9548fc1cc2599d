' An untyped list that can be shown as a tree node through IDisplayAsNode. Its click and
' right-click handlers are empty, so subclasses override them to add behaviour.
Imports System.Collections
Public Class KtmElementCollection
    Inherits ArrayList
    Implements IDisplayAsNode
    Protected propIcon As String
    Public Property Checked() As Boolean Implements IDisplayAsNode.Checked
        Get
            Return False
        End Get
        Set(ByVal value As Boolean)

        End Set
    End Property
    Public Overridable Sub Click() Implements IDisplayAsNode.Click

    End Sub
    Public Overridable Function CreateTreeNode() As Windows.Forms.TreeNode Implements IDisplayAsNode.CreateTreeNode
        ' The node text is ToString, which is the runtime type's full name unless overridden.
        Return New Windows.Forms.TreeNode(Me.ToString)
    End Function
    Public Property Icon() As String Implements IDisplayAsNode.Icon
        Get
            Return propIcon
        End Get
        Set(ByVal value As String)
            propIcon = value
        End Set
    End Property
    Public Overridable Sub RightClick(ByVal Menu As System.Windows.Forms.ContextMenuStrip) Implements IDisplayAsNode.RightClick

    End Sub
End Class
