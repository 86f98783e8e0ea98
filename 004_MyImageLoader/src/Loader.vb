Public Class Loader
    Inherits System.Windows.Forms.Form
    'This class displays a tree of the local file system(my computer) of a 
    'Windows CE Pocket DeviceIt can also select the file to be displayed by an image 
    'viewer or text viewer
    'Also shows how to deal with events another page. 
    '
    'NOTE: This solution is not the most elegant one
    'See my other Blog entry Using VB events in winforms which suggests
    'a better way 
    'One thing to watch out for is that when you open a new form
    'any event handlers will be redefined when the new page is openned
    'This means any calling events handlers on the calling form will-
    'NOT WORK
    'In these case if you need to use events the best way is to 
    'reset the events on the calling form to nothing and add the
    'handlers in the OnShow event for that form
    'Etc MyOpeningForm.AddOnShow 

    Private Shared m_FileFullPath As String
    ''' <summary>
    ''' These fields are shared, so the folder, root and menu texts carry over to later Loader
    ''' forms.
    ''' </summary>
    Private Shared m_Path As String = ""
    Private Shared m_RootNode As String = "\"
    Private Shared m_FileList As ArrayList
    Public Shared m_LoadText As String = "xxx"
    Public Shared m_CloseText As String = "xxx"

    Public m_LoadBitmap As Boolean = False
    Public m_LoadFoto As Boolean = False
    Public Event SetFileName(ByVal AString As String)
    Public Event LoadFoto(ByVal AString As String)
    Public Event LoadBitmap(ByVal AString As String)

    Private Sub Loader_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mnuLoad.Text = m_LoadText
        mnuClose.Text = m_CloseText
        mnuLoad.Enabled = False 'active wenn ein file gelesen wird
        m_FileList = New ArrayList
        ' ".bmp" is only selected if SetItems has already filled the list.
        cmbFileTyp.SelectedItem = ".bmp"
        ' Create the root node.
        Dim rootNode As New TreeNode(MyRootNode)
        TreeView1.Nodes.Add(rootNode)
        FillTreeView(rootNode)
        ' Expands the root node.
        TreeView1.Nodes(0).Expand()
    End Sub
    'bei einfügen eines Eintrags muss liste für propertygrid aktualisiert werden
    Public Sub SetItems()
        ' With both modes set, ".bmp" is listed twice.
        cmbFileTyp.Items.Clear()
        If m_LoadFoto = True Then
            cmbFileTyp.Items.Add(".bmp")
            cmbFileTyp.Items.Add(".jpg")
            cmbFileTyp.Items.Add(".tif")
            cmbFileTyp.Items.Add("*.*")
        End If
        If m_LoadBitmap = True Then
            cmbFileTyp.Items.Add(".bmp")
        End If
    End Sub
    Public Shared Property MyPfad() As String
        Get
            Return m_Path
        End Get
        Set(ByVal Value As String)
            m_Path = Value
        End Set
    End Property

    Public Shared Property MyFile() As String
        Get
            Return m_FileFullPath
        End Get
        Set(ByVal Value As String)
            m_FileFullPath = Value
        End Set
    End Property

    Public Shared Property itemLoadText() As String
        Get
            Return m_LoadText
        End Get
        Set(ByVal Value As String)
            m_LoadText = Value
        End Set
    End Property

    Public Shared Property itemCloseText() As String
        Get
            Return m_CloseText
        End Get
        Set(ByVal Value As String)
            m_CloseText = Value
        End Set
    End Property

    Public Shared Property MyRootNode() As String
        Get
            Return m_RootNode
        End Get
        Set(ByVal Value As String)
            m_RootNode = Value
        End Set
    End Property


    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        ' Each unread folder node holds one "*" placeholder child, so only a node that still has
        ' it is filled when it is first expanded.
        If e.Node.Nodes(0).Text = "*" Then
            TreeView1.BeginUpdate()

            e.Node.Nodes.Clear()
            FillTreeView(e.Node)
            TreeView1.EndUpdate()
        End If
    End Sub

    Private Sub FillTreeView(ByVal dirNode As TreeNode)

        ' Access errors and other IO errors are caught here and shown to the user.
        Try

            ' Only a root node whose text is "\" is read as is; any other root text goes through
            ' the cut below.
            If dirNode.FullPath = "\" Then
                ' Get all Sub Directories under the root directory.
                Dim rootInfo As New IO.DirectoryInfo(dirNode.FullPath)
                ' Iterate through the subdirectories and for each, create a new 
                ' TreeNode and add the Sub Directories until all nodes have their
                ' Sub Directories added.
                Dim dir As IO.DirectoryInfo
                For Each dir In rootInfo.GetDirectories

                    Dim dirnode2 As New TreeNode(dir.Name)
                    dirNode.Nodes.Add(dirnode2)
                    ' The placeholder gives the node an expand sign without reading the subfolder
                    ' yet; the first expand swaps it for the real subfolders.
                    dirnode2.Nodes.Add("*")

                Next dir
            Else
                ' FullPath joins the root text "\" and the folder names with "\", so a child of
                ' the root reads "\\Windows"; cutting at the first "\" leaves "\Windows".
                Dim rootInfo1 As New IO.DirectoryInfo(dirNode.FullPath.Substring(dirNode.FullPath.IndexOf("\") + 1))
                Dim dir As IO.DirectoryInfo
                For Each dir In rootInfo1.GetDirectories

                    Dim dirnode2 As New TreeNode(dir.Name)
                    dirNode.Nodes.Add(dirnode2)
                    dirnode2.Nodes.Add("*")

                Next dir

            End If
        Catch ex As UnauthorizedAccessException
            MessageBox.Show(ex.ToString)
        Catch ex As IO.IOException
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If TreeView1.SelectedNode.FullPath = "\" Then
            MyPfad = TreeView1.SelectedNode.FullPath
            'Aber ohne  "\\" geht das File nicht zu Lesen
            MyPfad = MyPfad
        Else
            'Aber ohne  \\
            MyPfad = TreeView1.SelectedNode.FullPath.Substring(TreeView1.SelectedNode.FullPath.IndexOf("\") + 1)
            ' A trailing "\" is added, so "\Windows" becomes "\Windows\"; the root stays "\".
            MyPfad = MyPfad & "\"
        End If
        GetFiles()
        SetControls()
    End Sub

    Private Sub SetControls()
        Try
            If lstFiles.Items.Count > 0 Then
                ' Selecting the first entry raises SelectedValueChanged, which sets MyFile to that
                ' file's full path.
                lstFiles.SelectedIndex = 0
                mnuLoad.Enabled = True
            Else
                mnuLoad.Enabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub GetFiles()
        lstFiles.Items.Clear()
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Try
            Dim di As New IO.DirectoryInfo(MyPfad)
            Dim aryFi As IO.FileInfo() = di.GetFiles()
            Dim fi As IO.FileInfo
            ' lstFiles and m_FileList are filled in step, so a list index is also the index of
            ' that file's full path.
            m_FileList.Clear()
            For Each fi In aryFi
                ' The name is compared in lower case, so ".bmp" also matches "A.BMP". No name ends in
                ' "*.*", so with that filter only the next branch adds each file, once.
                If fi.Name.ToLower().EndsWith(CStr(cmbFileTyp.SelectedItem)) Then
                    lstFiles.Items.Add(fi.Name)
                    m_FileList.Add(fi.FullName)
                End If
                If cmbFileTyp.SelectedItem = "*.*" Then
                    lstFiles.Items.Add(fi.Name)
                    m_FileList.Add(fi.FullName)
                End If
            Next
        Catch ex As UnauthorizedAccessException
            MessageBox.Show(ex.Message)
        Catch ex As IO.IOException
            MessageBox.Show(ex.Message)
        Catch ex As Exception

        End Try
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
#Region "Events"
    Private Sub lstFiles_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstFiles.SelectedValueChanged
        ' Skips an index that has no matching full path.
        If lstFiles.SelectedIndex < 0 OrElse lstFiles.SelectedIndex >= m_FileList.Count Then
            Return
        End If
        Dim s As String = m_FileList.Item(lstFiles.SelectedIndex)
        MyFile = s
    End Sub
    Private Sub mnuLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLoad.Click
        'load selected file
        'Store selected path for next time use
        Try
            If lstFiles.SelectedItem IsNot Nothing Then
                Dim s As String = m_FileList.Item(lstFiles.SelectedIndex)
                MyFile = s
            End If
            ' MyFile is shared, so with nothing selected it still holds the file last chosen in
            ' any Loader.
            RaiseEvent SetFileName(MyFile)
            If m_LoadFoto = True Then
                RaiseEvent LoadFoto(MyFile)
            End If
            If m_LoadBitmap = True Then
                RaiseEvent LoadBitmap(MyFile)
                ' Only bitmap mode closes the form; photo mode keeps it open for further loads.
                mnuClose_Click(Nothing, EventArgs.Empty)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub mnuClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        mnuLoad.Enabled = False
        ' Both modes are cleared on close, so the caller must set one again before reuse.
        m_LoadFoto = False
        m_LoadBitmap = False
        ' close the form(and set bitmap control to visible
        Me.Close()
    End Sub


    Private Sub cmbFileTyp_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbFileTyp.SelectedValueChanged
        GetFiles()
        SetControls()
    End Sub
#End Region
End Class
