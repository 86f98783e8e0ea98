' A folder-picker form that fills a TreeView with directories lazily, starting from the current
' drive's root "\". Each listed folder gets a "*" placeholder child so it shows an expand sign,
' and expanding it swaps the placeholder for its real subfolders. Selecting a node stores its path
' in the shared MyBackupPath. The menu item then raises GetPath with that path and closes the
' form.
Imports System.IO


Public Class frmPath
    ''' <summary>
    ''' Shared, so the chosen path can be read after the form has closed, without keeping the
    ''' instance.
    ''' </summary>
    Private Shared m_Path As String = "" ' Rückgabewert
    Public Event GetPath(ByVal AString As String)
    Public Shared Property MyBackupPath() As String
        Get
            Return frmPath.m_Path
        End Get
        Set(ByVal Value As String)
            frmPath.m_Path = Value
        End Set
    End Property
    ' Das Form Load Event. Hier wird der Treeview gefüllt
    Private Sub frmPath_Load(ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stays disabled until a node is selected, so GetPath is not raised while the path is
        ' still empty.
        mnuGetPath.Enabled = False
        Dim dirRoot As New TreeNode("\")

        TreeView1.Nodes.Add(dirRoot)
        FillTreeView(dirRoot)
        TreeView1.Nodes(0).Expand()
    End Sub

    ' Rückgabe über MyBackupPath
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGetPath.Click
        RaiseEvent GetPath(MyBackupPath)
        Close()
    End Sub

    ' Das BeforeExpand Event. Hier wird als erstes
    ' ein Platzhalter entfernt und der nächste zugehörende
    ' Pfad nachgeladen
    Private Sub TreeView1_BeforeExpand(ByVal sender As System.Object, _
        ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
        Handles TreeView1.BeforeExpand

        ' Sichtbarkeit deaktivieren, da neue Einträge hinzugefügt werden
        If e.Node.Nodes(0).Text = "*" Then
            ' Only nodes still holding the "*" placeholder are loaded, so a node that was already
            ' expanded keeps its children; repainting is paused while the placeholder is replaced.
            TreeView1.BeginUpdate()
            e.Node.Nodes.Clear()
            FillTreeView(e.Node)
            TreeView1.EndUpdate()
        End If
    End Sub

    Private Sub FillTreeView(ByVal dirNode As TreeNode)
        Try
            ' The root node's FullPath is "\" itself and is used unchanged.
            If dirNode.FullPath = "\" Then
                Dim DirInfo As New DirectoryInfo(dirNode.FullPath)
                For Each dir As DirectoryInfo In DirInfo.GetDirectories()
                    Dim node As New TreeNode(dir.Name)
                    dirNode.Nodes.Add(node)
                    ' Dummy child so the node can be expanded before its folders are read.
                    node.Nodes.Add("*")
                Next
            Else
                ' Alle Verzeichnisse des markierten Pfades auflisten
                Dim DirInfo As New DirectoryInfo(dirNode.FullPath.Substring(dirNode.FullPath.IndexOf("\") + 1))
                For Each dir As DirectoryInfo In DirInfo.GetDirectories()
                    Dim node As New TreeNode(dir.Name)
                    dirNode.Nodes.Add(node)
                    node.Nodes.Add("*")
                Next
            End If
        Catch ex As System.UnauthorizedAccessException
            ' Nodes added before the denied folder stay in the tree.
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.TreeViewEventArgs) _
    Handles TreeView1.AfterSelect
        mnuGetPath.Enabled = True
        If TreeView1.SelectedNode.FullPath = "\" Then
            MyBackupPath = TreeView1.SelectedNode.FullPath
        Else
            ' FullPath joins node texts with "\": root "\" plus "Windows" gives "\\Windows", and
            ' cutting after the first "\" leaves "\Windows"; FillTreeView trims the same way.
            MyBackupPath = TreeView1.SelectedNode.FullPath.Substring(TreeView1.SelectedNode.FullPath.IndexOf("\") + 1)
        End If
    End Sub

    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Close()
    End Sub
End Class
