Imports System.Reflection

' Linked into each VB test project: what a person does with the mouse, played on the controls.
Friend Module Ui
    ''' <summary>Walks a folder tree of the path and file dialogs down to a folder, expanding each
    ''' node, and selects it.</summary>
    Public Sub SelectFolder(ByVal tree As TreeView, ByVal folder As String)
        Dim node As TreeNode = tree.Nodes(0)
        For Each part As String In folder.Trim("/"c).Split("/"c)
            node.Expand()
            node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = part)
        Next
        tree.SelectedNode = node
    End Sub

    ''' <summary>Raises a control's event through its protected On… method, as input does.</summary>
    Public Sub Raise(ByVal target As Object, ByVal method As String, ByVal args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {args})
    End Sub

    ''' <summary>Presses the left button at one point, moves to another and lets go.</summary>
    Public Sub Drag(ByVal target As Control, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Raise(target, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, x1, y1, 0))
        Raise(target, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, (x1 + x2) \ 2, (y1 + y2) \ 2, 0))
        Raise(target, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, x2, y2, 0))
        Raise(target, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, x2, y2, 0))
    End Sub
End Module
