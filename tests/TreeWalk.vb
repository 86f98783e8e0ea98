' Linked into each VB test project: walks a folder tree of the path and file dialogs down to a
' folder, expanding each node as a person does, and selects it.
Friend Module TreeWalk
    Public Sub SelectFolder(ByVal tree As TreeView, ByVal folder As String)
        Dim node As TreeNode = tree.Nodes(0)
        For Each part As String In folder.Trim("/"c).Split("/"c)
            node.Expand()
            node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = part)
        Next
        tree.SelectedNode = node
    End Sub
End Module
