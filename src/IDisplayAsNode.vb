''' <summary>
''' Contract for items shown as checkable, iconed tree nodes with click and context-menu handling.
''' </summary>
Public Interface IDisplayAsNode

    Property [Checked]() As Boolean
    Property Icon() As String

    Sub RightClick(ByVal Menu As ContextMenuStrip)

    Sub [Click]()

    Function CreateTreeNode() As TreeNode
End Interface
