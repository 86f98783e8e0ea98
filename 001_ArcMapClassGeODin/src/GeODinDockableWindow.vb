' Provides the ArcMap dockable window that lists GeODin databases in a tree under one root node,
' with their projects, query groups and queries below them, and drives each node's context menu.
' The constructor and OnCreate build the image list, context menus and tree in a fixed order.
' After that, the state flags of each database, project or query decide which icon it shows, which
' menu items are available, and whether its node stays in the tree. Clicks are sorted into single
' and double clicks by a timer. Those actions, and expansion and property display, are passed to
' the node's Tag through IGeODinTreeNode. Shared COM register functions put the class into the
' ArcMap dockable-window category.
#Region "Imports"
Imports ESRI.ArcGIS.ADF ' 26.08.2011   Class CATIDs 
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
#End Region
#Region "Forms"
<System.Runtime.InteropServices.ProgId("ArcMapClassGeODin.GeODinDockableWindow")> _
<Global.Microsoft.VisualBasic.ComClass("0dddcd61-3690-4517-a197-7511b3d61ac5", "0df51258-4820-4331-a356-8954d88d2640", "f7ae1526-c7af-4ad7-8778-9decd13d13a9")> _
Public Partial Class GeODinDockableWindow
    Inherits UserControl
    Implements ESRI.ArcGIS.Framework.IDockableWindowDef
    Implements ESRI.ArcGIS.Framework.IDockableWindowImageDef

#Region "Public sub-classes in namespace"
    ''' <summary>
    ''' Orders the tree nodes by their Tag objects, so every sibling list keeps a fixed layout
    ''' whatever the insertion order. The tree uses it once OnCreate assigns it as
    ''' TreeViewNodeSorter.
    ''' </summary>
    Public Class NodeSorter
        Implements IComparer

        ''' <summary>
        ''' Rules in order: a node without a Tag goes after any node with one. Tags of the same type
        ''' are compared by their value or text. A database-image Tag goes first, and the XtnQuery
        ''' group goes last. Any other pair of types falls through to the default result 0, so those
        ''' nodes count as equal.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim tx As TreeNode = CType(x, TreeNode)
            Dim ty As TreeNode = CType(y, TreeNode)

            ' "Or" evaluates both sides. If x has no Tag the result is 1, otherwise -1, so when
            ' both Tags are Nothing the result is still 1.
            If tx.Tag Is Nothing Or ty.Tag Is Nothing Then
                Return IIf(tx.Tag Is Nothing, 1, -1)
            ElseIf tx.Tag.GetType Is ty.Tag.GetType Then
                ' Group nodes carry a GeODinQuery.EnumDesc, so sibling groups sort by their
                ' numeric value. For example, values 4 and 8 give 4 - 8 = -4, which puts the first
                ' group ahead.
                If TypeOf tx.Tag Is GeODinQuery.EnumDesc Then
                    Return CInt(tx.Tag) - CInt(ty.Tag)
                ElseIf TypeOf tx.Tag Is GeODinQuery Then
                    ' A LocGType query with an empty Desc is pinned to the top of its group, ahead
                    ' of the text order used for all other queries.
                    If CType(tx.Tag, GeODinQuery).QryDesc = GeODinQuery.EnumDesc.LocGType _
                        AndAlso CType(tx.Tag, GeODinQuery).Desc = "" Then
                        Return -1
                    ElseIf CType(ty.Tag, GeODinQuery).QryDesc = GeODinQuery.EnumDesc.LocGType _
                        AndAlso CType(ty.Tag, GeODinQuery).Desc = "" Then
                        Return 1
                    Else
                        Return String.Compare(tx.Text, ty.Text)
                    End If
                Else
                    Return String.Compare(tx.Text, ty.Text)
                End If
            ElseIf TypeOf tx.Tag Is ImgGeODin_16 AndAlso CType(tx.Tag, ImgGeODin_16) = ImgGeODin_16.Database Then
                Return -1
            ElseIf TypeOf ty.Tag Is ImgGeODin_16 AndAlso CType(ty.Tag, ImgGeODin_16) = ImgGeODin_16.Database Then
                Return 1
            ElseIf TypeOf tx.Tag Is GeODinQuery.EnumDesc AndAlso CType(tx.Tag, GeODinQuery.EnumDesc) = GeODinQuery.EnumDesc.XtnQuery Then
                Return 1
            ElseIf TypeOf ty.Tag Is GeODinQuery.EnumDesc AndAlso CType(ty.Tag, GeODinQuery.EnumDesc) = GeODinQuery.EnumDesc.XtnQuery Then
                Return -1
            End If
        End Function
    End Class
#End Region
#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Called by COM registration of the assembly. It puts the class into the ArcMap dockable
    ''' window category, so ArcMap offers it as a dockable window.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    ''' <summary>
    ''' The reverse of RegisterFunction; it takes the class out of the same category when the
    ''' assembly is unregistered.
    ''' </summary>
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces in the format string are literal braces, so a class GUID g gives the
        ' key "HKEY_CLASSES_ROOT\CLSID\{g}" that the category registration expects.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        CATIDs.MxDockableWindows.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        CATIDs.MxDockableWindows.Unregister(regKey)
    End Sub
#End Region
#Region "Imagelsit"
    ' ------------------------------------------------------------------
    ' 10.03.2013
    Private Function makeImageList() As ImageList

        ' ImageList
        Dim aImageList As New ImageList
        ' Every image is added in ImgGeODin_16 order starting at CommonNew. The menus and tree
        ' then set ImageIndex straight to an enum value, so that index has to match the position
        ' the image gets here.
        aImageList.ColorDepth = ColorDepth.Depth24Bit
        aImageList.ImageSize = New Size(16, 16)
        ' Each key is the enum name, and the image is read from the resource named after it with
        ' "_16" appended. For example, the member Database would load the resource "Database_16".
        For img As ImgGeODin_16 = ImgGeODin_16.CommonNew To CType(27, ImgGeODin_16)
            aImageList.Images.Add(img.ToString, _
                                 CType(My.Resources.ResourceManager.GetObject(String.Concat(img.ToString, "_16")), System.Drawing.Bitmap))
        Next

        Return aImageList

    End Function
#End Region
#Region "Globals"
    ''' <summary>
    ''' Shared, so every instance of the window and the shared click handler reach the same
    ''' extension; it is set in the constructor.
    ''' </summary>
    Private Shared mExtension As GeODinExtension
    ''' <summary>
    ''' The property dockable window. AfterSelect checks its visibility to decide whether to refresh
    ''' the property display.
    ''' </summary>
    Private Shared frmProperty As ESRI.ArcGIS.Framework.IDockableWindow
    Private mBitmap As System.Drawing.Bitmap

    Private dbsTImgList As ImageList
    ''' <summary>
    ''' Key of the tree's root node. Every lookup of the database list under the root goes through
    ''' TVwDatabases.Nodes with this key.
    ''' </summary>
    Private Shared dbsTNodeRoot As String = "dbsTNodeRoot"

    ''' <summary>
    ''' Area around the first left click inside which a second click counts as a double click; it is
    ''' set in TVwDatabases_MouseDown.
    ''' </summary>
    Private doubleClickRectangle As New Rectangle()
    ''' <summary>
    ''' Windows Forms timer left at its default 100 ms interval, which matches the step
    ''' doubleClickTimer_Tick adds to milliseconds on each tick.
    ''' </summary>
    Private WithEvents doubleClickTimer As New Timer()
    ''' <summary>
    ''' Cleared by expand or collapse, so a click that toggled a node fires neither OnClick nor
    ''' OnDoubleClick when the timer ends.
    ''' </summary>
    Private isClickEvent As Boolean = True
    ''' <summary>
    ''' True while no click is pending. The first left click clears it and starts the timer, and the
    ''' timer sets it back.
    ''' </summary>
    Private isFirstClick As Boolean = True
    Private isDoubleClick As Boolean = False
    ''' <summary>
    ''' Time counted since the first click, in 100 ms steps, compared with the system double-click
    ''' time.
    ''' </summary>
    Private milliseconds As Integer = 0
#End Region
#Region "Func"
#Region "private"
    ' ------------------------------------------------------------------
    ' 07.03.2013
    Private Sub ConMenProject_Initialize()

        ' The image list must already exist. OnCreate builds dbsTImgList before calling any of the
        ' menu initializers, so the ImageIndex values below point into it.
        Me.ConMenProject.ImageList = dbsTImgList
        Me.ConMenProject.Items.Item("TSItemProjectLyrUpdate").ImageIndex = ImgGeODin_16.CommonUpdate
        Me.ConMenProject.Items.Item("TSItemProjectOpen").ImageIndex = ImgGeODin_16.ProjectOpen
        Me.ConMenProject.Items.Item("TSItemProjectClose").ImageIndex = ImgGeODin_16.ProjectClose
        Me.ConMenProject.Items.Item("TSItemProjectUpdate").ImageIndex = ImgGeODin_16.CommonReload
        Me.ConMenProject.Items.Item("TSItemProjectRemove").ImageIndex = ImgGeODin_16.CommonRemove2
        Me.ConMenProject.Items.Item("TSItemProjectComSelLoc").ImageIndex = ImgGeODin_16.ProjectPosition

    End Sub

    ' ------------------------------------------------------------------
    ' 14.01.2013
    Private Sub ConMenQuery_Initialize()

        Me.ConMenQuery.ImageList = dbsTImgList

        Me.ConMenQuery.Items.Item("TSItemQueryLyrUpdate").ImageIndex = ImgGeODin_16.CommonUpdate
        Me.ConMenQuery.Items.Item("TSItemQueryLyrUpdateAll").ImageIndex = ImgGeODin_16.CommonUpdate
        Me.ConMenQuery.Items.Item("TSItemQueryNew").ImageIndex = ImgGeODin_16.QueryNew
        Me.ConMenQuery.Items.Item("TSItemQueryRename").ImageIndex = ImgGeODin_16.CommonRename
        Me.ConMenQuery.Items.Item("TSItemQueryEdt").ImageIndex = ImgGeODin_16.QueryEdit
        Me.ConMenQuery.Items.Item("TSItemQueryLyr").ImageIndex = ImgGeODin_16.QueryAddLayer
        Me.ConMenQuery.Items.Item("TSItemQueryRm").ImageIndex = ImgGeODin_16.CommonRemove2
        Me.ConMenQuery.Items.Item("TSItemQueryRmAll").ImageIndex = ImgGeODin_16.CommonRemove2
        Me.ConMenQuery.Items.Item("TSItemQueryUpdAll").ImageIndex = ImgGeODin_16.CommonReload

    End Sub
    ' ------------------------------------------------------------------
    ' 14.01.2013
    Private Sub ConMenDatabase_Initialize()

        Me.ConMenDatabase.ImageList = dbsTImgList

        Me.ConMenDatabase.Items.Item("TSItemDatabaseLyrUpdate").ImageIndex = ImgGeODin_16.CommonUpdate
        Me.ConMenDatabase.Items.Item("TSItemDatabaseOpen").ImageIndex = ImgGeODin_16.DatabaseOpen
        Me.ConMenDatabase.Items.Item("TSItemDatabaseClose").ImageIndex = ImgGeODin_16.DatabaseClosed
        Me.ConMenDatabase.Items.Item("TSItemDatabaseCnnEdit").ImageIndex = ImgGeODin_16.CommonNew
        Me.ConMenDatabase.Items.Item("TSItemDatabaseCnnRename").ImageIndex = ImgGeODin_16.CommonRename
        Me.ConMenDatabase.Items.Item("TSItemDatabaseCnnRm").ImageIndex = ImgGeODin_16.CommonRemove2

    End Sub
    ' ------------------------------------------------------------------
    ' 14.01.2013
    Private Sub ConMenDatabaseRoot_Initialize()

        Me.ConMenDatabaseRoot.ImageList = dbsTImgList

        Me.ConMenDatabaseRoot.Items.Item("TSItemDatabaseRootLyrUpdate").ImageIndex = ImgGeODin_16.CommonUpdate
        Me.ConMenDatabaseRoot.Items.Item("TSItemDatabaseRootRmAll").ImageIndex = ImgGeODin_16.CommonRemove2

    End Sub
    ' ------------------------------------------------------------------
    ' 15.08.2010
    ' 21.02.2011 
    ' 27.08.2013: GDB13
    Private Sub ConMenDatabaseAdd_Initialize(ByVal Databases As GeODinDatabase.Collection)
        ' ConMenDatabases: Eigenschaften festlegen
        ConMenDatabaseAdd.ImageList = dbsTImgList
        ' Only the two fixed items are set up here. The rest of the menu gets one item per
        ' database through ConMenDatabaseAdd_AddItem.
        ConMenDatabaseAdd.Items("TSItemDatabaseAdd").ImageIndex = ImgGeODin_16.DatabaseAdd
        ConMenDatabaseAdd.Items("TSItemDatabaseNew").ImageIndex = ImgGeODin_16.CommonNew

        ' Tag von "ConMenDatabaseAdd" auf das Objekt setzen
        ' um via dieses Element Zugriff auf die Prozeduren aus dem Formular zu haben.
        ConMenDatabaseAdd.Tag = Me

        ' Every known database gets a menu entry. Entries for databases already shown in the tree
        ' are hidden later by TVwDatabases_AddNode.
        For Each DatabaseItem As GeODinDatabase In Databases
            ConMenDatabaseAdd_AddItem(DatabaseItem)
        Next
    End Sub
    ' ------------------------------------------------------------------
    ' 14.08.2013
    ' 16.08.2013: ConMenDatabases ersetzt durch ConMenDatabasesAdd
    Friend Sub ConMenDatabaseAdd_RemoveItem(ByRef Database As GeODinDatabase)
        ' Menu items are keyed by database GUID, so the entry can be found without knowing its
        ' text.
        If ConMenDatabaseAdd.Items.ContainsKey(Database.GUID) Then
            ConMenDatabaseAdd.Items.RemoveByKey(Database.GUID)
        End If
    End Sub
    ' ------------------------------------------------------------------
    ' 17.08.2013
    Friend Sub ConMenDatabaseAdd_AddItem(ByRef Database As GeODinDatabase, Optional ByVal Visible As Boolean = True)
        ' An existing entry is only shown or hidden, so calling this repeatedly for the same
        ' database never creates duplicates.
        If ConMenDatabaseAdd.Items.ContainsKey(Database.GUID) Then
            ConMenDatabaseAdd.Items(Database.GUID).Visible = Visible
        Else
            Dim ConMenDbsItem As ToolStripItem
            ' Every dynamic item shares the shared handler TSMenDatabaseAdd_Click. The handler
            ' finds its database again through the item's Tag.
            ConMenDbsItem = ConMenDatabaseAdd.Items.Add(Database.Name, Nothing, AddressOf TSMenDatabaseAdd_Click)
            ConMenDbsItem.Name = Database.GUID
            ConMenDbsItem.Tag = Database
            ConMenDbsItem.Visible = Visible

            ConMenDbsItem.ImageIndex = ImgGeODin_16.Database
        End If
    End Sub
    ' ------------------------------------------------------------------
    ' 16.08.2013: Trenner nur bei sichtbaren Datenbank-Einträgen einblenden
    Private Sub ConMenDatabaseAdd_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ConMenDatabaseAdd.Opening
        ' The separator is shown only when at least one database item is available. Fixed items
        ' have no GeODinDatabase Tag, so they never count.
        Dim Sender2 As ContextMenuStrip = sender
        Sender2.SuspendLayout()
        Sender2.Items("TSItemDatabaseSep").Visible = False
        For Each TSMenDatabases As ToolStripItem In Sender2.Items
            If TypeOf TSMenDatabases.Tag Is GeODinDatabase And TSMenDatabases.Available Then
                Sender2.Items("TSItemDatabaseSep").Visible = True
                Exit For
            End If
        Next
        ' 16.07.2013: Help finktion anpassen
        '             Reagieren auf Bsp. F1 - Kontext-Hilfe
        HelpProvider1.SetHelpNavigator(Me.ConMenDatabaseAdd, HelpNavigator.TopicId)
        ' F1 while this menu is open is routed to a topic id in the help file whose namespace is
        ' set in OnCreate.
        HelpProvider1.SetHelpKeyword(Me.ConMenDatabaseAdd, "200")
        Sender2.ResumeLayout()
    End Sub
    ' ------------------------------------------------------------------
    ' 14.01.2008: Dialog zum öffnen einer Datenbank über Toolstripitem 
    ' 17.01.2012: 
    Private Sub TSMenDatabaseNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemDatabaseNew.Click
        Dim aDatabase As GeODinDatabase = Nothing
        Dim aDBConnection As String
        ' An empty result means the dialog was cancelled or failed, and then nothing is created.
        aDBConnection = promptADOConnection()
        If aDBConnection <> String.Empty Then
            Dim afilepath As String = ""
            ' A database made from a connection string has no file path and is marked as
            ' user-defined (USR). ConMenDatabase_Opening allows renaming only for that source.
            aDatabase = New GeODinDatabase(afilepath, aDBConnection, GeODinDatabase.EnumDbSource.USR)
            If Not aDatabase Is Nothing Then
                mExtension.Databases.Add(aDatabase)

                ' The Used state and Validate must both be set before the refresh.
                ' TVwDatabases_Refresh drops every database without the Used or Failure bits from
                ' the tree.
                aDatabase.setState(GeODinDatabase.EnumState.DbsUsed)
                aDatabase.Validate()
                TVwDatabases_Refresh()
            End If
        End If
    End Sub
    ' ------------------------------------------------------------------
    '
    '
    Private Sub TSItemDatabaseAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemDatabaseAdd.Click
        Dim aODlg As New OpenFileDialog
        ' The title is built from TVwDatabases.SelectedNode, so a node must be selected when this
        ' item is clicked.
        Dim aTemplate As ESRI.ArcGIS.Framework.ITemplates = GeODinModule.gGeODin.Application.Templates
        ' Eigenschaften festlegen
        aODlg.Title = String.Format("{0} - {1}", _
                                    Me.TVwDatabases.SelectedNode.Text, _
                                    Me.TSItemDatabaseAdd.Text _
                                    )
        aODlg.RestoreDirectory = True
        aODlg.Filter = GeODinModule.gGeODin.GetResTerm("dlgOpenFile_DBFilter")
        aODlg.FilterIndex = 1
        ' Dialog anzeigen
        If aODlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The count is taken before adding, so the tree is rebuilt only when at least one file
            ' actually grew the collection. For example, adding three files of which none was
            ' added leaves the count unchanged and skips the refresh.
            Dim dbscount As Integer = GeODinModule.gGeODin.Databases.Count

            For Each dbsitem As String In aODlg.FileNames
                GeODinModule.gGeODin.Databases.AddFromFile(dbsitem, GeODinDatabase.EnumState.DbsUsed)
            Next

            If dbscount <> GeODinModule.gGeODin.Databases.Count Then
                TVwDatabases_Refresh()
            End If
        End If
    End Sub
    ' ------------------------------------------------------------------
    ' 14.08.2013
    Public Shared Sub TSMenDatabaseAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Shared because it is attached with AddressOf to items created at runtime. It reaches the
        ' window instance through the menu's Tag, which ConMenDatabaseAdd_Initialize sets to the
        ' form.
        Dim aDbsItem As ToolStripItem = CType(sender, ToolStripItem)
        If TypeOf aDbsItem.Tag Is GeODinDatabase Then
            Dim aDatabase As GeODinDatabase = CType(aDbsItem.Tag, GeODinDatabase)
            ' Sets the Used, Failure and Open flags together and then runs Validate.
            ' TVwDatabases_UpdateNode then picks the icon from whichever flags are left, checking
            ' Failure first, then Open.
            aDatabase.setState(GeODinDatabase.EnumState.DbsUsed Or _
                               GeODinDatabase.EnumState.DbsFailure Or _
                               GeODinDatabase.EnumState.DbsOpen)
            aDatabase.Validate()

            Dim GeODinDockWin As GeODinDockableWindow = CType(aDbsItem.GetCurrentParent.Tag, GeODinDockableWindow)
            ' TVwDatabases_AddNode also hides this menu entry, so the same database cannot be
            ' picked twice while its node is shown.
            GeODinDockWin.TVwDatabases_AddNode(CType(aDbsItem.Tag, GeODinDatabase))

            ' Datenbank-Knoten im Layers-Treeview auswählen
            Dim aRootNode As TreeNode = GeODinDockWin.TVwDatabases.Nodes(dbsTNodeRoot)
            aRootNode.Expand()

            For Each NodeItem As TreeNode In aRootNode.Nodes
            Next

            GeODinDockWin.TVwDatabases.Select()
            ' The database node is keyed by its GUID under the root. Selecting it and expanding it
            ' shows the projects that UpdateNode inserted for an open database.
            GeODinDockWin.TVwDatabases.SelectedNode = aRootNode.Nodes(aDatabase.GUID)
            GeODinDockWin.TVwDatabases.SelectedNode.Expand()
        End If
    End Sub
    ' ------------------------------------------------------------------
    ' 04.01.2011: Übernahme Programmcode von clsCConnections.mGetADOConnection()
    ' 07.01.2011: GeODin - ADO / Oracle Connection zur Datenbank öffnen
    Private Function promptADOConnection(Optional ByVal aConnString As String = "") As String
        Dim aADOConn As ADODB.Connection
        ' Uses the OLE DB Data Link dialog. Setting hWnd makes the dockable window its owner.
        Dim aLocator As MSDASC.DataLinks = New MSDASC.DataLinksClass
        Dim RetVal As String = ""
        Try
            aLocator.hWnd = Me.Handle.ToInt32
            If aConnString = String.Empty Then
                ' PromptNew returns Nothing when the user cancels, and RetVal then stays empty.
                aADOConn = aLocator.PromptNew
                If Not aADOConn Is Nothing Then RetVal = aADOConn.ConnectionString
            Else
                ' To edit an existing string, it is loaded into a fresh ADO connection object.
                ' PromptEdit returns True only when the user confirms.
                aADOConn = New ADODB.ConnectionClass
                aADOConn.ConnectionString = aConnString
                If aLocator.PromptEdit(aADOConn) Then RetVal = aADOConn.ConnectionString
            End If
        Catch ex As Exception
            ' Any COM error is shown to the user, and the function still returns whatever RetVal
            ' holds, which is empty unless the prompt had already succeeded.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "GeODin - promptADOConnection")
        End Try
        Return RetVal
    End Function
    ' ------------------------------------------------------------------
    ' 19.02.2011 
    Private Sub ConMenDatabase_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ConMenDatabase.Opening
        ' The menu targets the node under the mouse. TVwDatabases_MouseDown has already selected
        ' that node on the right click, so this and the SelectedNode-based handlers agree.
        Dim aTreeNode As TreeNode = TVwDatabases.GetNodeAt(TVwDatabases.PointToClient(MousePosition))
        ConMenDatabase.Name = aTreeNode.Name
        ConMenDatabase.Tag = aTreeNode.Tag

        Dim Database As GeODinDatabase = CType(ConMenDatabase.Tag, GeODinDatabase)
        TSItemDatabaseLyrUpdate.Available = True
        TSItemDatabaseLyrSeparator.Available = TSItemDatabaseLyrUpdate.Available

        ' Set first for all cases; the Open branch below turns it off again.
        TSItemDatabaseCnnRename.Enabled = Database.Source = GeODinDatabase.EnumDbSource.USR
        ' The flags are tested in the order Open, Used, Failure, so a database with both Used and
        ' Open set shows the open-state menu.
        If (Database.State And GeODinDatabase.EnumState.DbsOpen) Then
            ' OPEN
            TSItemDatabaseLyrUpdate.Enabled = Database.Queries.findQryWihtFClasses().Count > 0
            ' An open database offers Close instead of Open, and its connection cannot be edited
            ' or renamed while open.
            TSItemDatabaseOpen.Available = False : TSItemDatabaseOpen.Enabled = TSItemDatabaseOpen.Available
            TSItemDatabaseClose.Available = Not TSItemDatabaseOpen.Available : TSItemDatabaseClose.Enabled = TSItemDatabaseClose.Available
            TSItemDatabaseCnnEdit.Enabled = False
            TSItemDatabaseCnnRename.Enabled = False

        ElseIf (Database.State And GeODinDatabase.EnumState.DbsUsed) Then
            ' USED
            TSItemDatabaseLyrUpdate.Enabled = Database.Queries.findQryWihtFClasses().Count > 0
            TSItemDatabaseOpen.Available = True : TSItemDatabaseOpen.Enabled = TSItemDatabaseOpen.Available
            TSItemDatabaseClose.Available = Not TSItemDatabaseOpen.Available

            TSItemDatabaseCnnEdit.Enabled = True

        ElseIf (Database.State And GeODinDatabase.EnumState.DbsFailure) Then
            ' FAILED
            TSItemDatabaseLyrUpdate.Enabled = False
            TSItemDatabaseOpen.Available = True : TSItemDatabaseOpen.Enabled = False
            TSItemDatabaseClose.Available = Not TSItemDatabaseOpen.Available : TSItemDatabaseClose.Enabled = TSItemDatabaseClose.Available

            TSItemDatabaseCnnEdit.Enabled = True

        Else
            ' ?
            TSItemDatabaseLyrUpdate.Enabled = False
            TSItemDatabaseCnnEdit.Available = False
            TSItemDatabaseOpen.Available = False
            TSItemDatabaseClose.Available = False

        End If
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemDatabaseCnnRm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemDatabaseCnnRm.Click
        Dim pMxDoc As IMxDocument = CType(GeODinModule.gGeODin.Application.Document, IMxDocument)
        Dim aDatabase As GeODinDatabase
        Dim aQuery As GeODinQuery
        Dim aQryList As List(Of GeODinQuery)
        Dim aButtons As MessageBoxButtons
        Dim aCaption As String
        Dim aMessage As String = ""
        aCaption = TSItemDatabaseCnnRm.Text
        aButtons = MessageBoxButtons.OKCancel
        Dim aResult As System.Windows.Forms.DialogResult
        Try
            aDatabase = CType(TVwDatabases.SelectedNode.Tag, GeODinDatabase)
            ' Lists only queries whose state has the atMXD bit, so the warning names just the
            ' queries that affect the map document.
            aQryList = aDatabase.Queries.FindAll(Function(qry As GeODinQuery) (qry.State And GeODinQuery.EnumState.atMXD))
            ' The resource templates receive a line break as {0} and the text so far as {1}. Each
            ' Format wraps the earlier message, so the final text builds up from the database
            ' line, the query list and the layer note.
            aMessage = String.Format(GeODinModule.gGeODin.GetResTerm("dlgMessRemove_DBCnn"), vbCrLf, aMessage, aDatabase.Name)
            If aQryList.Count > 0 Then
                aMessage = String.Format(GeODinModule.gGeODin.GetResTerm(CStr(IIf(aQryList.Count = 1, "dlgMessRemove_Query_1", "dlgMessRemove_Query_N"))), vbCrLf, aMessage)
                For Each aQuery In aQryList
                    aMessage = String.Format("{1}{0} •  »{2}«", vbCrLf, aMessage, aQuery.Name)
                Next
                aMessage = String.Format(GeODinModule.gGeODin.GetResTerm("dlgMessRemove_Layers"), vbCrLf, aMessage)
            End If
            aResult = MessageBox.Show(Me, aMessage, aCaption, aButtons, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If aResult = System.Windows.Forms.DialogResult.OK Then
                ' After the Used and Failure bits are cleared, UpdateNode shows the node in
                ' whatever state is left. When no Used, Open or Failure bit remains, it removes
                ' the node and brings the database back into the add menu.
                aDatabase.resetState(GeODinDatabase.EnumState.DbsUsedFailure)
                TVwDatabases_UpdateNode(aDatabase)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemDatabaseCnnValidate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemDatabaseCnnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemDatabaseCnnEdit.Click
        Dim aDatabase As GeODinDatabase
        Dim aConnString As String = ""
        Try
            aDatabase = CType(TVwDatabases.SelectedNode.Tag, GeODinDatabase)
            ' Opens the Data Link dialog preloaded with the current string; an empty result means
            ' cancel or failure, and the database is left untouched.
            aConnString = promptADOConnection(aDatabase.ADOConnection)
            If aConnString <> "" Then
                ' The new string only takes effect after Validate, which runs before the node is
                ' redrawn so the icon reflects the new state.
                aDatabase.ADOConnection = aConnString
                aDatabase.Validate()
                TVwDatabases_UpdateNode(aDatabase)
            End If
        Catch ex As Exception
            GeODinModule.gGeODin.Log.Critical("Unerwarteter Fehler in TSItemDatabaseCnnEdit_Click", ex.Message, ex.StackTrace)
        Finally
            ' The map is refreshed only when a new connection string was returned, even if
            ' Validate or the node update threw first.
            If aConnString <> "" Then
                CType(GeODinModule.gGeODin.Application.Document, IMxDocument).UpdateContents()
                CType(GeODinModule.gGeODin.Application.Document, IMxDocument).ActiveView.Refresh()
            End If
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemDatabaseCnnRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemDatabaseCnnRename.Click
        Try
            Dim aDatabase As GeODinDatabase = CType(TVwDatabases.SelectedNode.Tag, GeODinDatabase)
            ' LabelEdit is turned on only for this edit; TVwDatabases_AfterLabelEdit turns it off
            ' again when the edit ends.
            TVwDatabases.LabelEdit = True
            TVwDatabases.SelectedNode.BeginEdit()
        Catch ex As Exception
            TVwDatabases.LabelEdit = False
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemDatabaseOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemDatabaseOpen.Click
        Dim aDatabase As GeODinDatabase = CType(ConMenDatabase.Tag, GeODinDatabase)
        ' The Open flag may not survive Validate. The node is expanded only if the flag is still
        ' set afterwards, so a failing database stays collapsed.
        aDatabase.setState(GeODinDatabase.EnumState.DbsOpen)
        aDatabase.Validate()
        TVwDatabases_UpdateNode(aDatabase)
        If (aDatabase.State And GeODinDatabase.EnumState.DbsOpen) Then
            Dim aDbsNode As TreeNode
            Dim aRootNode As TreeNode = TVwDatabases.Nodes(dbsTNodeRoot)
            aDbsNode = aRootNode.Nodes(aDatabase.GUID)
            aDbsNode.Expand()
        End If
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemDatabaseClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemDatabaseClose.Click
        Dim aDatabase As GeODinDatabase = CType(ConMenDatabase.Tag, GeODinDatabase)
        ' Clearing only the Open bit leaves Used set, so UpdateNode shows the database as closed
        ' rather than removing it.
        aDatabase.resetState(GeODinDatabase.EnumState.DbsOpen)
        TVwDatabases_UpdateNode(aDatabase)
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemDatabaseLyrUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemDatabaseLyrUpdate.Click
        Dim pMxDoc As IMxDocument
        Dim aDatabase As GeODinDatabase
        Try
            aDatabase = CType(TVwDatabases.SelectedNode.Tag, GeODinDatabase)
            ' Only queries that have feature classes are refreshed; the document contents are then
            ' redrawn once for all of them.
            For Each aQuery As GeODinQuery In aDatabase.Queries.findQryWihtFClasses()
                aQuery.FClassUpdate(False)
            Next
            pMxDoc = CType(GeODinModule.gGeODin.Application.Document, IMxDocument)
            pMxDoc.UpdateContents()
        Catch ex As Exception
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub ConMenDatabaseRoot_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ConMenDatabaseRoot.Opening
        ' Each item is enabled only when there is something to act on: any feature classes for the
        ' update, any used database for the removal.
        ConMenDatabaseRoot.Items.Item("TSItemDatabaseRootLyrUpdate").Enabled = GeODinModule.gGeODin.Databases.CountFClasses > 0
        ConMenDatabaseRoot.Items.Item("TSItemDatabaseRootRmAll").Enabled = (GeODinModule.gGeODin.Databases.FindAll(Function(db As GeODinDatabase) (db.State And GeODinDatabase.EnumState.DbsUsed)).Count > 0)
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemDatabaseRootLyrUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemDatabaseRootLyrUpdate.Click
        GeODinModule.gGeODin.Databases.RefreschFClasses()
        Dim pMxDoc As IMxDocument = CType(GeODinModule.gGeODin.Application.Document, IMxDocument)
        pMxDoc.UpdateContents()
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemDatabaseRootRmAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemDatabaseRootRmAll.Click
        Dim pMxDoc As IMxDocument = CType(GeODinModule.gGeODin.Application.Document, IMxDocument)
        Dim aDatabase As GeODinDatabase
        Dim aDbsList As List(Of GeODinDatabase)
        Dim aButtons As MessageBoxButtons
        Dim aCaption As String
        Dim aMessage As String = ""
        aCaption = TSItemDatabaseRootRmAll.Text
        aButtons = MessageBoxButtons.OKCancel
        Dim aResult As System.Windows.Forms.DialogResult
        Dim aDatabases As GeODinDatabase.Collection
        Try
            ' TVwDatabases.Tag holds the database collection assigned in the constructor.
            aDatabases = CType(TVwDatabases.Tag, GeODinDatabase.Collection)
            aDbsList = aDatabases.FindAll(Function(db As GeODinDatabase) (db.State And GeODinDatabase.EnumState.DbsUsed))
            ' The first Format passes an empty string as {0}, so no line break comes before the
            ' heading. Each database is then appended as a bulleted line.
            aMessage = String.Format(GeODinModule.gGeODin.GetResTerm(CStr(IIf(aDbsList.Count = 1, "dlgMessRemove_DBCnn_1", "dlgMessRemove_DBCnn_N"))), "", aMessage)
            For Each aDatabase In aDbsList
                aMessage = String.Format("{1}{0} •  »{2}«", vbCrLf, aMessage, aDatabase.Name)
            Next
            aMessage = String.Format(GeODinModule.gGeODin.GetResTerm("dlgMessRemove_Queries"), vbCrLf, aMessage)
            aMessage = String.Format(GeODinModule.gGeODin.GetResTerm("dlgMessRemove_Layers"), vbCrLf, aMessage)
            aResult = MessageBox.Show(Me, aMessage, aCaption, aButtons, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If aResult = System.Windows.Forms.DialogResult.OK Then
                For Each aDatabase In aDbsList
                    ' Each database loses its Used bit. UpdateNode then shows the node in whatever
                    ' state is left, removing it when no Used, Open or Failure bit remains.
                    aDatabase.resetState(GeODinDatabase.EnumState.DbsUsed)
                    TVwDatabases_UpdateNode(aDatabase)
                Next
                pMxDoc.UpdateContents()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub ConMenProject_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ConMenProject.Opening
        ConMenProject.Name = TVwDatabases.SelectedNode.Name
        ConMenProject.Tag = TVwDatabases.SelectedNode.Tag
        ' The Tag is cast to GeODinProject with no check, so this menu must only be attached to
        ' project nodes.
        Dim aProject As GeODinProject = CType(TVwDatabases.SelectedNode.Tag, GeODinProject)
        If (aProject.State And GeODinProject.StateEnum.PrjOpen) Then
            ' The update item appears only when the open project has queries with feature classes;
            ' the separator follows the item.
            TSItemProjectLyrUpdate.Available = aProject.Database.Queries.findQryWihtFClasses(aProject.ID).Count > 0
            TSItemProjectLyrSeparator.Available = TSItemProjectLyrUpdate.Available
            TSItemProjectOpen.Available = False
            TSItemProjectClose.Available = True
            TSItemProjectUpdate.Available = True
            TSItemProjectUpdate.Enabled = False
        Else
            TSItemProjectLyrUpdate.Available = False
            TSItemProjectLyrSeparator.Available = TSItemProjectLyrUpdate.Available
            TSItemProjectOpen.Available = True
            TSItemProjectClose.Available = False
            TSItemProjectUpdate.Available = False
        End If
        ' Selecting locations in the application is enabled only while its COM state is Connected
        ' and the bit with value 2 of the project state is clear.
        TSItemProjectComSelLoc.Enabled = (GeODinModule.gGeODin.App.ComState = GeODinObject.enumComState.Connected) And Not CBool(aProject.State And 2)
        ' Removal is enabled only for projects carrying the PrjUnknown flag.
        TSItemProjectRemove.Enabled = (aProject.State And GeODinProject.StateEnum.PrjUnknown)
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemProjectOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemProjectOpen.Click
        ' Only expands the node. The node's OnBeforeExpand, called from TVwDatabases_BeforeExpand,
        ' decides whether the expansion happens.
        TVwDatabases.SelectedNode.Expand()
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemProjectUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemProjectUpdate.Click
        Dim aProject As GeODinProject
        Try
            aProject = CType(TVwDatabases.SelectedNode.Tag, GeODinProject)
            ' Sets the Open flag first so that TVwDatabases_UpdatePrjNode takes its open branch
            ' and rebuilds the project's subtree and queries.
            aProject.setState(GeODinProject.StateEnum.PrjOpen)
            Me.TVwDatabases_UpdatePrjNode()
        Catch ex As Exception
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemProjectClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemProjectClose.Click
        Dim aProject As GeODinProject
        Try
            aProject = CType(TVwDatabases.SelectedNode.Tag, GeODinProject)
            ' With the Open flag cleared, UpdatePrjNode only swaps the icon and collapses the
            ' node; the child nodes are left as they are.
            aProject.resetState(GeODinProject.StateEnum.PrjOpen)
            Me.TVwDatabases_UpdatePrjNode()
        Catch ex As Exception
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemProjectRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemProjectRemove.Click
        Try
            Dim aProject As GeODinProject = CType(TVwDatabases.SelectedNode.Tag, GeODinProject)
        Catch ex As Exception
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemProjectLyrUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemProjectLyrUpdate.Click
        Dim pMxDoc As IMxDocument
        Dim aProject As GeODinProject
        Try
            aProject = CType(TVwDatabases.SelectedNode.Tag, GeODinProject)
            ' Limited to the selected project's ID, so queries of other projects in the same
            ' database are not refreshed.
            For Each aQuery As GeODinQuery In aProject.Database.Queries.findQryWihtFClasses(aProject.ID)
                aQuery.FClassUpdate(False)
            Next
            pMxDoc = CType(GeODinModule.gGeODin.Application.Document, IMxDocument)
            pMxDoc.UpdateContents()
        Catch ex As Exception
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemProjectComSelLoc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemProjectComSelLoc.Click
        ' TryCast yields Nothing for tags without IGeODinTreeNode, and then the click does
        ' nothing.
        Dim aTreeNodeItf As IGeODinTreeNode = TryCast(TVwDatabases.SelectedNode.Tag, IGeODinTreeNode)
        If Not aTreeNodeItf Is Nothing Then
            aTreeNodeItf.OnAppSelectLocation()
        End If
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub ConMenQuery_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ConMenQuery.Opening
        ConMenQuery.Name = TVwDatabases.SelectedNode.Name
        ConMenQuery.Tag = TVwDatabases.SelectedNode.Tag
        ' Every item is hidden first. The branches below show only what the selected node's kind
        ' allows, so nothing remains visible from an earlier opening.
        TSItemQueryLyrUpdate.Available = False
        TSItemQueryLyrUpdateAll.Available = False
        TSItemQueryLyrSeparator.Available = True
        TSItemQueryNew.Available = False
        TSItemQueryEdt.Available = False
        TSItemQueryLyr.Available = False
        TSItemQueryRename.Available = False
        TSItemQueryRm.Available = False
        TSItemQueryRmAll.Available = False
        TSItemQueryUpdAll.Available = False
        ' A group node carries a GeODinQuery.EnumDesc. Its parent, either a database or a project,
        ' supplies the database and project ID that the query lookups need.
        If TypeOf TVwDatabases.SelectedNode.Tag Is GeODinQuery.EnumDesc Then
            Dim aDatabase As GeODinDatabase
            Dim aProject As GeODinProject
            Dim aPrjID As String
            If TypeOf TVwDatabases.SelectedNode.Parent.Tag Is GeODinDatabase Then
                aDatabase = CType(TVwDatabases.SelectedNode.Parent.Tag, GeODinDatabase)
                aPrjID = aDatabase.PrjID
            ElseIf TypeOf TVwDatabases.SelectedNode.Parent.Tag Is GeODinProject Then
                aProject = CType(TVwDatabases.SelectedNode.Parent.Tag, GeODinProject)
                aDatabase = aProject.Database
                aPrjID = aProject.ID
            Else
                aDatabase = Nothing
                aPrjID = ""
            End If
            TSItemQueryLyrUpdateAll.Available = True
            TSItemQueryLyrUpdateAll.Enabled = True
            ' Groups with the values 64 or 68 offer creating and removing queries, and their layer
            ' update counts only XtnQuery queries. Every other group offers a reload instead.
            Select Case CInt(TVwDatabases.SelectedNode.Tag)
                Case 64, 68
                    TSItemQueryLyrUpdateAll.Enabled = aDatabase.Queries.findQryWihtFClasses(aPrjID, GeODinQuery.EnumDesc.XtnQuery).Count > 0
                    TSItemQueryNew.Available = True
                    TSItemQueryRmAll.Available = True
                    TSItemQueryUpdAll.Available = False
                Case 65, 67
                    TSItemQueryUpdAll.Available = True
                Case Else
                    TSItemQueryUpdAll.Available = True
            End Select
        ElseIf TypeOf TVwDatabases.SelectedNode.Tag Is GeODinQuery Then
            Dim aQuery As GeODinQuery = CType(TVwDatabases.SelectedNode.Tag, GeODinQuery)
            TSItemQueryLyrUpdate.Available = True
            TSItemQueryEdt.Available = True
            TSItemQueryLyr.Available = True
            TSItemQueryRename.Available = True
            TSItemQueryRm.Available = True
            ' XtnQuery queries can be edited, renamed and removed. LocGType and MesGType queries
            ' can only be added as layers or updated. In both cases the layer update needs the
            ' FClassExists flag.
            Select Case aQuery.QryDesc
                Case GeODinQuery.EnumDesc.XtnQuery
                    TSItemQueryLyrUpdate.Enabled = (aQuery.State And GeODinQuery.EnumState.FClassExists) <> 0
                    TSItemQueryEdt.Enabled = True
                    TSItemQueryLyr.Enabled = True
                    TSItemQueryRename.Enabled = True
                    TSItemQueryRm.Enabled = True
                Case GeODinQuery.EnumDesc.LocGType, GeODinQuery.EnumDesc.MesGType
                    TSItemQueryLyrUpdate.Enabled = (aQuery.State And GeODinQuery.EnumState.FClassExists) <> 0
                    TSItemQueryEdt.Enabled = False
                    TSItemQueryLyr.Enabled = True
                    TSItemQueryRename.Enabled = False
                    TSItemQueryRm.Enabled = False
            End Select
        End If
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemQueryNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemQueryNew.Click
        Dim aDatabase As GeODinDatabase
        Dim aProject As GeODinProject
        Dim aPrjID, aPrjName As String
        ' Same parent lookup as in ConMenQuery_Opening. A database parent gives the database's own
        ' PrjID and no project name.
        If TypeOf TVwDatabases.SelectedNode.Parent.Tag Is GeODinDatabase Then
            aDatabase = CType(TVwDatabases.SelectedNode.Parent.Tag, GeODinDatabase)
            aPrjID = aDatabase.PrjID
            aPrjName = ""
        ElseIf TypeOf TVwDatabases.SelectedNode.Parent.Tag Is GeODinProject Then
            aProject = CType(TVwDatabases.SelectedNode.Parent.Tag, GeODinProject)
            aDatabase = aProject.Database
            aPrjID = aProject.ID
            aPrjName = aProject.Name
        Else
            aDatabase = Nothing
            aPrjID = ""
            aPrjName = ""
        End If
        Dim aQuery As New GeODinQuery(aDatabase, aPrjID, aPrjName, GeODinQuery.EnumDesc.XtnQuery)
        ' Rebuilds only the group of the selected node. The new query is then selected by its
        ' GUID; if no child has that key, SelectedNode becomes Nothing.
        Me.TVwDatabases_UpdateQryTree(TVwDatabases.SelectedNode.Parent, CType(TVwDatabases.SelectedNode.Tag, GeODinQuery.EnumDesc))
        TVwDatabases.SelectedNode.Expand()
        TVwDatabases.SelectedNode = TVwDatabases.SelectedNode.Nodes(aQuery.GUID)
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemQueryEdt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemQueryEdt.Click
        Dim pMxDoc As IMxDocument = CType(GeODinModule.gGeODin.Application.Document, IMxDocument)
        Try
            Dim aQuery As GeODinQuery
            Dim aQryBuilder As GeODinSqlQueryBuilder
            Dim aResult As System.Windows.Forms.DialogResult
            ' The builder dialog is placed at the active map view's rectangle rather than centred,
            ' and receives the query through its Tag.
            Dim aRect As Rectangle = GeODinModule.gGeODin.GetActiveViewRectangle()
            aQuery = CType(TVwDatabases.SelectedNode.Tag, GeODinQuery)
            aQryBuilder = New GeODinSqlQueryBuilder
            aQryBuilder.StartPosition = FormStartPosition.Manual
            aQryBuilder.Left = aRect.Left
            aQryBuilder.Top = aRect.Top
            CType(aQryBuilder, Form).Text = String.Concat(TSItemQueryEdt.Text, " - ", aQuery.Name)
            aQryBuilder.Tag = TVwDatabases.SelectedNode.Tag
            aResult = aQryBuilder.ShowDialog()
            If aResult = System.Windows.Forms.DialogResult.OK Then
                ' Only an OK result redraws the map display, since only then can the query have
                ' changed.
                pMxDoc.ActiveView.ScreenDisplay.Invalidate(Nothing, True, 0)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemQueryLyr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemQueryLyr.Click
        Dim aQuery As GeODinQuery
        Try
            aQuery = CType(TVwDatabases.SelectedNode.Tag, GeODinQuery)
            ' Adding the query as a layer is the same action as double-clicking its node, so both
            ' paths go through OnDoubleClick.
            aQuery.OnDoubleClick(TVwDatabases.SelectedNode)
        Catch ex As Exception
            GeODinModule.gGeODin.Log.Critical("TSItemQueryLyr_Click ....", ex.Message, ex.StackTrace)
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemQueryRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemQueryRename.Click
        Try
            Dim aQuery As GeODinQuery = CType(TVwDatabases.SelectedNode.Tag, GeODinQuery)
            ' Only XtnQuery queries may be renamed; other queries leave LabelEdit off.
            If aQuery.QryDesc = GeODinQuery.EnumDesc.XtnQuery Then
                TVwDatabases.LabelEdit = True
                TVwDatabases.SelectedNode.BeginEdit()
            End If
        Catch ex As Exception
            TVwDatabases.LabelEdit = False
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemQueryRm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemQueryRm.Click
        Dim pMxDoc As IMxDocument = CType(GeODinModule.gGeODin.Application.Document, IMxDocument)
        Dim aLyrRefList As List(Of GeODinQuery.MapLyrReference)
        Dim aQuery As GeODinQuery
        Dim aButtons As MessageBoxButtons
        Dim aCaption As String
        Dim aMessage As String = ""
        aCaption = TSItemQueryRm.Text
        aButtons = MessageBoxButtons.OKCancel
        Dim aResult As System.Windows.Forms.DialogResult
        Dim aLyrRef As GeODinQuery.MapLyrReference
        Try
            aQuery = CType(TVwDatabases.SelectedNode.Tag, GeODinQuery)
            aLyrRefList = aQuery.MapLyrRefCollection
            aMessage = String.Format(GeODinModule.gGeODin.GetResTerm("dlgMessRemove_Query"), vbCrLf, aMessage, aQuery.Name)
            If aLyrRefList.Count > 0 Then
                aMessage = String.Format(GeODinModule.gGeODin.GetResTerm(CStr(IIf(aLyrRefList.Count = 1, "dlgMessRemove_Layer_1", "dlgMessRemove_Layer_N"))), vbCrLf, aMessage)
                For Each aLyrRef In aQuery.MapLyrRefCollection
                    ' Each affected layer is listed as its map name and layer name, so the user
                    ' sees what the removal will take off the map.
                    aMessage = String.Format("{1}{0} •  {2}  »{3}«", vbCrLf, aMessage, aLyrRef.Map.Name, aLyrRef.Layer.Name)
                Next
            End If
            aResult = MessageBox.Show(Me, aMessage, aCaption, aButtons, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If aResult = System.Windows.Forms.DialogResult.OK Then
                ' The query is removed before its node, and the document contents are refreshed
                ' once at the end.
                aQuery.Remove()
                TVwDatabases.SelectedNode.Remove()
                pMxDoc.UpdateContents()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemQueryRmAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemQueryRmAll.Click
        Dim aPrjID As String
        Dim aQryDesc As GeODinQuery.EnumDesc
        Dim pMxDoc As IMxDocument = CType(GeODinModule.gGeODin.Application.Document, IMxDocument)
        Dim aDatabase As GeODinDatabase
        Dim aProject As GeODinProject
        Dim aPrjName As String
        Dim aQuery As GeODinQuery
        Dim aQryList As List(Of GeODinQuery)
        Dim aButtons As MessageBoxButtons
        Dim aCaption As String
        Dim aMessage As String = ""
        aCaption = TSItemQueryRmAll.Text
        aButtons = MessageBoxButtons.OKCancel
        Dim aResult As System.Windows.Forms.DialogResult
        Try
            aQryDesc = CType(TVwDatabases.SelectedNode.Tag, GeODinQuery.EnumDesc)
            If TypeOf TVwDatabases.SelectedNode.Parent.Tag Is GeODinDatabase Then
                aDatabase = CType(TVwDatabases.SelectedNode.Parent.Tag, GeODinDatabase)
                aPrjID = aDatabase.PrjID
                aPrjName = ""
            ElseIf TypeOf TVwDatabases.SelectedNode.Parent.Tag Is GeODinProject Then
                aProject = CType(TVwDatabases.SelectedNode.Parent.Tag, GeODinProject)
                aDatabase = aProject.Database
                aPrjID = aProject.ID
                aPrjName = aProject.Name
            Else
                aDatabase = Nothing
                aPrjID = ""
                aPrjName = ""
            End If
            ' Matches queries of this project in the group, as TVwDatabases_UpdateQryTree lists them.
            aQryList = aDatabase.Queries.FindAll(Function(qry As GeODinQuery) qry.PrjID = aPrjID And (qry.QryDesc And aQryDesc))
            ' The first Format passes an empty string as {0}, so the heading has no leading line
            ' break; each query is then appended on its own line.
            aMessage = String.Format(GeODinModule.gGeODin.GetResTerm(CStr(IIf(aQryList.Count = 1, "dlgMessRemove_Query_1", "dlgMessRemove_Query_N"))), "", aMessage)
            For Each aQuery In aQryList
                aMessage = String.Format("{1}{0} •  »{2}«", vbCrLf, aMessage, aQuery.Name)
            Next
            aMessage = String.Format(GeODinModule.gGeODin.GetResTerm("dlgMessRemove_Layers"), vbCrLf, aMessage)
            aResult = MessageBox.Show(Me, aMessage, aCaption, aButtons, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2)
            If aResult = System.Windows.Forms.DialogResult.OK Then
                For Each aQuery In aQryList
                    aQuery.Remove()
                Next
                ' The whole group is emptied at once instead of removing nodes one by one, since
                ' every listed query is now gone.
                TVwDatabases.SelectedNode.Nodes.Clear()
                pMxDoc.UpdateContents()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemQueryUpdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemQueryUpdAll.Click
        Dim aDatabase As GeODinDatabase
        Dim aProject As GeODinProject
        Dim aPrjID, aPrjName As String
        Dim aQryDesc As GeODinQuery.EnumDesc = CType(TVwDatabases.SelectedNode.Tag, GeODinQuery.EnumDesc)
        If TypeOf TVwDatabases.SelectedNode.Parent.Tag Is GeODinDatabase Then
            aDatabase = CType(TVwDatabases.SelectedNode.Parent.Tag, GeODinDatabase)
            aPrjID = aDatabase.PrjID
            aPrjName = ""
        ElseIf TypeOf TVwDatabases.SelectedNode.Parent.Tag Is GeODinProject Then
            aProject = CType(TVwDatabases.SelectedNode.Parent.Tag, GeODinProject)
            aDatabase = aProject.Database
            aPrjID = aProject.ID
            aPrjName = aProject.Name
        Else
            aDatabase = Nothing
            aPrjID = ""
            aPrjName = ""
        End If
        ' Rebuilds only the selected group from the database's queries, so its children match what
        ' is currently stored.
        Me.TVwDatabases_UpdateQryTree(TVwDatabases.SelectedNode.Parent, CType(TVwDatabases.SelectedNode.Tag, GeODinQuery.EnumDesc))
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemQueryLyrUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemQueryLyrUpdate.Click
        Dim pMxDoc As IMxDocument
        Dim aQuery As GeODinQuery = CType(TVwDatabases.SelectedNode.Tag, GeODinQuery)
        aQuery.FClassUpdate(False)
        pMxDoc = CType(GeODinModule.gGeODin.Application.Document, IMxDocument)
        pMxDoc.UpdateContents()
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemQueryLyrUpdateAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemQueryLyrUpdateAll.Click
        Dim pMxDoc As IMxDocument
        Dim aDatabase As GeODinDatabase
        Dim aProject As GeODinProject
        Dim aPrjID As String
        ' The group's EnumDesc limits the refresh to queries of that kind within the parent's
        ' project.
        Dim aQryDesc As GeODinQuery.EnumDesc = CType(TVwDatabases.SelectedNode.Tag, GeODinQuery.EnumDesc)
        If TypeOf TVwDatabases.SelectedNode.Parent.Tag Is GeODinDatabase Then
            aDatabase = CType(TVwDatabases.SelectedNode.Parent.Tag, GeODinDatabase)
            aPrjID = aDatabase.PrjID
        ElseIf TypeOf TVwDatabases.SelectedNode.Parent.Tag Is GeODinProject Then
            aProject = CType(TVwDatabases.SelectedNode.Parent.Tag, GeODinProject)
            aDatabase = aProject.Database
            aPrjID = aProject.ID
        Else
            aDatabase = Nothing
            aPrjID = ""
        End If
        ' With neither a database nor a project as parent, nothing is updated.
        If Not aDatabase Is Nothing Then
            For Each aQuery As GeODinQuery In aDatabase.Queries.findQryWihtFClasses(aPrjID, aQryDesc)
                aQuery.FClassUpdate(False)
            Next
            pMxDoc = CType(GeODinModule.gGeODin.Application.Document, IMxDocument)
            pMxDoc.UpdateContents()
        End If
    End Sub
#End Region
#End Region
#Region "Form"
#Region "public"
    ' ------------------------------------------------------------------
    ' 18.02.2011: Dockable Window aktivieren
    Public Sub New()
        ' The UI culture is set before InitializeComponent, so localized form resources load in
        ' the extension's culture.
        MyBase.New()
        ' Internationalisation in Extension verlagert
        Threading.Thread.CurrentThread.CurrentUICulture = GeODinModule.gGeODin.CurrentCulture
        InitializeComponent()

        ' GeODin-Extension
        GeODinDockableWindow.mExtension = GeODinExtension.GetGeODinExtension

        ' Icon für DockableWindow
        mBitmap = New System.Drawing.Bitmap(My.Resources.cmdXtnExplorer_16)

        ' Stored in a shared field so TVwDatabases_AfterSelect can check whether the property
        ' window is visible.
        GeODinDockableWindow.frmProperty = GeODinFrmProperty.GetDockableWindow(GeODinModule.gGeODin.Application)

        ' Eingeschaltete Panels bestimmen !!!
        Me.panTools.Visible = False
        ' Only the database panel is shown; all three fill the control, so toggling Visible
        ' switches between them.
        Me.panDatabase.Visible = True
        Me.panSystem.Visible = False

        Me.panTools.Dock = DockStyle.Fill
        Me.panDatabase.Dock = DockStyle.Fill
        Me.panSystem.Dock = DockStyle.Fill

        ' The tree's Tag holds the database collection; TSItemDatabaseRootRmAll_Click reads it
        ' back from there.
        Me.TVwDatabases.Tag = GeODinModule.gGeODin.Databases

        ' Registers this instance with the module, then hooks MouseDown by hand because the
        ' handler has no Handles clause.
        GeODinModule.gGeODin.DockWin = Me
        AddHandler TVwDatabases.MouseDown, AddressOf TVwDatabases_MouseDown
    End Sub
    ' ------------------------------------------------------------------
    ' 18.02.2011: 
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.Framework.IDockableWindowDef.Caption
        Get
            ' The caption comes from the extension's resources, so it follows the culture set in
            ' the constructor.
            Return mExtension.GetResTerm("ocxXtnExplorer_Caption")
        End Get
    End Property
    ' ------------------------------------------------------------------
    ' 18.02.2011:
    Public ReadOnly Property ChildHWND() As Integer Implements ESRI.ArcGIS.Framework.IDockableWindowDef.ChildHWND
        Get
            ' The window handle is handed to ArcMap as a 32-bit integer, which is the type the
            ' interface declares.
            Return Me.Handle.ToInt32
        End Get
    End Property
    ' ------------------------------------------------------------------
    ' 18.02.2011:
    Public ReadOnly Property Name1() As String Implements ESRI.ArcGIS.Framework.IDockableWindowDef.Name
        Get
            Return Me.Name
        End Get
    End Property
    ' ------------------------------------------------------------------
    ' 18.02.2011
    Public Sub OnCreate(ByVal hook As System.Object) Implements ESRI.ArcGIS.Framework.IDockableWindowDef.OnCreate
        ' ImageList - ImageIndex - Zuweisung
        dbsTImgList = makeImageList()
        ' The order matters: the image list must exist before any menu or the tree uses it. The
        ' add menu must be filled and tagged before the tree's refresh calls
        ' ConMenDatabaseAdd_AddItem for each database.
        ConMenDatabaseRoot_Initialize()
        ConMenDatabaseAdd_Initialize(GeODinModule.gGeODin.Databases)
        ConMenDatabase_Initialize()
        ConMenProject_Initialize()
        ConMenQuery_Initialize()

        Call TVwDatabases_Initialize()
        ' The sorter is set after the tree is filled; from then on every node list is kept in
        ' NodeSorter order.
        Me.TVwDatabases.TreeViewNodeSorter = New NodeSorter
        ' The help file namespace comes from the module, so the F1 topics set elsewhere resolve
        ' against it.
        Me.HelpProvider1.HelpNamespace = GeODinModule.gGeODin.GetResHelp
    End Sub
    ' ------------------------------------------------------------------
    ' 10.02.2011
    Public Sub OnDestroy() Implements ESRI.ArcGIS.Framework.IDockableWindowDef.OnDestroy

    End Sub
    ' ------------------------------------------------------------------
    ' 18.0.2011
    Public ReadOnly Property UserData() As Object Implements ESRI.ArcGIS.Framework.IDockableWindowDef.UserData
        Get
            Return Nothing
        End Get
    End Property
#End Region
#End Region
#Region "IDockableWindowImageDef"
#Region "properties"
    ' ------------------------------------------------------------------
    ' 04.02.2012
    Public ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.Framework.IDockableWindowImageDef.Bitmap

        Get
            ' A fresh bitmap is built on each call. MakeTransparent without a color uses the
            ' bottom-left pixel as the transparent color.
            Dim Bmp As New System.Drawing.Bitmap(My.Resources.cmdXtnExplorer_16)
            Bmp.MakeTransparent()
            Return Bmp.GetHbitmap.ToInt32
        End Get
    End Property
#End Region
#End Region
#Region "TVwDatabases"
#Region "Func"
#Region "public"
    ' ------------------------------------------------------------------
    ' 18.02.2011
    ' 20.08.2013
    ' GeODin-System-Datenbank als Groups und Items anzeigen
    Private Sub TVwDatabases_Initialize()
        ' Clearing the tree and re-adding the root makes this safe to call again. The node from
        ' GetNode must carry the key dbsTNodeRoot, because every later lookup uses it.
        TVwDatabases.ImageList = dbsTImgList

        TVwDatabases.Nodes.Clear()

        Dim aRootNode As TreeNode = GeODinModule.gGeODin.GetNode()
        TVwDatabases.Nodes.Add(aRootNode)

        TVwDatabases_Refresh()
        TVwDatabases.Nodes(dbsTNodeRoot).Expand()
    End Sub
    ' ------------------------------------------------------------------
    ' 20.08.2010
    Public Sub TVwDatabases_Refresh()
        TVwDatabases.SuspendLayout()
        For Each Database As GeODinDatabase In GeODinModule.gGeODin.Databases
            ' A database with the Used or Failure bit is shown or updated; any other is dropped,
            ' which also returns it to the add menu.
            If (Database.State And GeODinDatabase.EnumState.DbsUsedFailure) Then
                ' Datenbank verwendet oder verwendet - Fehler
                Call TVwDatabases_UpdateNode(Database)
            Else
                ' Datenbank nicht verwendet
                Call TVwDatabases_DropNode(Database)
            End If
        Next
        TVwDatabases.ResumeLayout()
    End Sub
    ' ------------------------------------------------------------------
    ' 18.02.2011
    ' 24.08.2013
    Friend Sub TVwDatabases_UpdateNode(ByVal Database As GeODinDatabase)
        Dim aPrjNode As TreeNode
        Dim aDbsLyrGrpNode As TreeNode

        Dim aImg As ImgGeODin_16 = ImgGeODin_16.Database

        ' Root - Item
        aDbsLyrGrpNode = TVwDatabases.Nodes(dbsTNodeRoot)
        ' The node is created on first use, so the same method serves both adding and updating.
        If Not aDbsLyrGrpNode.Nodes.ContainsKey(Database.GUID) Then
            aDbsLyrGrpNode.Nodes.Add(Database.GetNode)
        End If
        aPrjNode = aDbsLyrGrpNode.Nodes(Database.GUID)

        ' Failure is tested before Open and Used, so a failing database always shows the failure
        ' icon and stays collapsed even if other bits are set.
        If (Database.State And GeODinDatabase.EnumState.DbsFailure) Then

            aPrjNode.ImageIndex = ImgGeODin_16.DatabaseFailure  ' Datenbank nicht erreichbar
            aPrjNode.SelectedImageIndex = aPrjNode.ImageIndex
            aPrjNode.Collapse()

        ElseIf (Database.State And GeODinDatabase.EnumState.DbsOpen) Then
            ' Offene Datenbank im RootKnoten der GeODin-System-Datenbank anzeigen
            aPrjNode.ImageIndex = ImgGeODin_16.DatabaseOpen     ' Datenbank geöffnet
            aPrjNode.SelectedImageIndex = aPrjNode.ImageIndex

            For Each Project As GeODinProject In Database.Projects
                If Not aPrjNode.Nodes.ContainsKey(Project.ID) Then
                    ' Projects are inserted at Count - 1, keeping the user-query node that
                    ' GeODinDatabase.GetNode makes at the end.
                    aPrjNode.Nodes.Insert(aPrjNode.Nodes.Count - 1, Project.GetNode)
                End If
            Next

            ' For an open database, its own query groups are rebuilt after the project nodes are
            ' in place.
            TVwDatabases_UpdateQryTree(aPrjNode)

        ElseIf (Database.State And GeODinDatabase.EnumState.DbsUsed) Then
            ' Geschlossene Datenbank im RootKnoten der GeODin-System-Datenbank anzeigen
            aPrjNode.ImageIndex = ImgGeODin_16.DatabaseClosed   ' Datenbank nur referenziert
            aPrjNode.SelectedImageIndex = aPrjNode.ImageIndex
            aPrjNode.Collapse()

        Else
            ' Datenbank bei der Verwendung freigegeben
            ' Datenbankeintrag im ConMenDatabaseAdd einschalten
            Call ConMenDatabaseAdd_AddItem(Database)

            ' 29.10.2015
            aPrjNode.Nodes.Clear()
            ' With no Used, Open or Failure bit left, the node is removed and its children are
            ' cleared first; the menu entry made visible above lets the user add the database
            ' again.
            aPrjNode.Remove()

        End If
    End Sub
    ' ------------------------------------------------------------------
    ' 20.08.2013
    Friend Sub TVwDatabases_RemoveNode(ByVal Database As GeODinDatabase)
        Dim aPrjNode As TreeNode
        aPrjNode = TVwDatabases.Nodes(dbsTNodeRoot)
        ' A database with no node is ignored.
        If aPrjNode.Nodes.ContainsKey(Database.GUID) Then
            aPrjNode.Nodes(Database.GUID).Remove()
        End If
    End Sub
    ' ------------------------------------------------------------------
    ' 19.02.2011
    ''' <summary>
    ''' Shows the project of the node (by default the selected one) as it now is: an open project
    ''' gets its query tree again and is expanded, a closed one is collapsed.
    ''' </summary>
    Friend Sub TVwDatabases_UpdatePrjNode(Optional ByRef aNode As TreeNode = Nothing)
        ' Because aNode is ByRef, a caller passing Nothing gets the selected node back in its
        ' variable.
        If aNode Is Nothing Then aNode = TVwDatabases.SelectedNode
        Dim aProject As GeODinProject = CType(aNode.Tag, GeODinProject)
        If aProject.State And GeODinProject.StateEnum.PrjOpen Then
            ' PrjUnknown overrides the open or closed icon with the exclamation icon in both
            ' branches.
            aNode.ImageIndex = IIf(aProject.State And GeODinProject.StateEnum.PrjUnknown, ImgGeODin_16.ProjectExclamation, ImgGeODin_16.ProjectOpen)
            ' The project rebuilds its own children first; UpdateQryTree then refills the query
            ' groups below them.
            aProject.UpdateSubTree(aNode)
            TVwDatabases_UpdateQryTree(aNode)
            aNode.Expand()
        Else
            aNode.ImageIndex = IIf(aProject.State And GeODinProject.StateEnum.PrjUnknown, ImgGeODin_16.ProjectExclamation, ImgGeODin_16.ProjectClose)
            aNode.Collapse()
        End If
        aNode.SelectedImageIndex = aNode.ImageIndex
    End Sub
    ' ------------------------------------------------------------------
    ' 
    Friend Sub TVwDatabases_UpdateQryTree(ByRef aNode As TreeNode _
                                       , Optional ByVal aQryDesc As GeODinQuery.EnumDesc = GeODinQuery.EnumDesc.None)

        Dim aTreeNodeItf As IGeODinTreeNode      ' Interface für die Nodeobjekte

        Dim aQrySubTrees As IList(Of GeODinQuery.EnumDesc)
        Dim aQrysubTree As GeODinQuery.EnumDesc
        Dim aQryList As List(Of GeODinQuery)

        ' Works only for tags implementing IGeODinTreeNode that expose query subtrees; any other
        ' node is left unchanged.
        If TypeOf (aNode.Tag) Is IGeODinTreeNode Then
            aTreeNodeItf = CType(aNode.Tag, IGeODinTreeNode)
            If Not aTreeNodeItf.QrySubTrees Is Nothing Then
                ' The default None rebuilds every subtree. Any other value picks the first subtree
                ' sharing a bit with it, and none is rebuilt when there is no such subtree.
                If aQryDesc = GeODinQuery.EnumDesc.None Then
                    aQrySubTrees = aTreeNodeItf.QrySubTrees
                Else
                    aQrySubTrees = New List(Of GeODinQuery.EnumDesc)
                    aQrysubTree = aTreeNodeItf.QrySubTrees.FirstOrDefault(Function(cls As GeODinQuery.EnumDesc) cls And aQryDesc)
                    If aQrysubTree <> GeODinQuery.EnumDesc.None Then aQrySubTrees.Add(aQrysubTree)
                End If
                For Each qrysubtree2 As GeODinQuery.EnumDesc In aQrySubTrees
                    ' Group nodes are found by the key "<PrjID>::<numeric group value>", for
                    ' example "A::4" for project ID "A" and group value 4. The group node must
                    ' already exist, or this lookup returns Nothing.
                    aNode.Nodes(String.Concat(aTreeNodeItf.PrjID, "::", CStr(qrysubtree2))).Nodes.Clear()

                    ' A query belongs to the group when its project ID matches and its QryDesc
                    ' shares at least one bit with the group value; TSItemQueryRmAll_Click uses
                    ' the same test.
                    aQryList = aTreeNodeItf.Database.Queries.FindAll( _
                        Function(qry As GeODinQuery) ((qry.PrjID = aTreeNodeItf.PrjID) And (qry.QryDesc And qrysubtree2)) _
                        )
                    For Each qry As IGeODinTreeNode In aQryList
                        aNode.Nodes(String.Concat(aTreeNodeItf.PrjID, "::", CStr(qrysubtree2))).Nodes.Add(qry.GetNode)
                    Next
                Next
            End If
        End If

    End Sub
    Friend Sub TVwDatabases_UpdateQryTree_01(ByRef aNode As TreeNode _
                                       , Optional ByVal aQryDesc As GeODinQuery.EnumDesc = GeODinQuery.EnumDesc.None)

        Dim aDatabase As GeODinDatabase                 ' Datenbank
        Dim aProject As GeODinProject                   ' Project
        Dim aPrjID As String                            ' Project Id

        Dim aLstQryTreesQrytype As New List(Of GeODinQuery.EnumDesc)

        ' aNode Type
        If TypeOf aNode.Tag Is GeODinDatabase Then      ' Ist GeODinDatabase im Node
            aDatabase = CType(aNode.Tag, GeODinDatabase)
            aPrjID = aDatabase.PrjID
        ElseIf TypeOf aNode.Tag Is GeODinProject Then   ' Ist GeODin-Project im Node
            aProject = CType(aNode.Tag, GeODinProject)
            aDatabase = aProject.Database
            aPrjID = aProject.ID
        Else
            aDatabase = Nothing
            aPrjID = ""
        End If
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TVwDatabases_AddNode(ByVal Database As GeODinDatabase)
        Dim aPrjNode As TreeNode

        With TVwDatabases
            aPrjNode = .Nodes(dbsTNodeRoot)
            ' The GUID check makes a second add of the same database a no-op in the tree; the Used
            ' state is set before UpdateNode so it is drawn as a used database.
            If Not aPrjNode.Nodes.ContainsKey(Database.GUID) Then
                Database.setState(GeODinDatabase.EnumState.DbsUsed)
                aPrjNode.Nodes.Add(Database.GetNode)
                Call TVwDatabases_UpdateNode(Database)
            End If
        End With
        ' Always hides the add-menu entry, even when the node already existed, since the database
        ' is now shown in the tree.
        Call ConMenDatabaseAdd_AddItem(Database, False)
    End Sub
    ' ------------------------------------------------------------------
    ' 16.08.2013: vorabelende Datenbank entfernen
    Private Sub TVwDatabases_DropNode(ByVal Database As GeODinDatabase)
        ' Used is cleared first, then the menu entry is shown again, and then the node is removed,
        ' so the database moves from the tree back into the add menu.
        Database.resetState(GeODinDatabase.EnumState.DbsUsed)
        Call ConMenDatabaseAdd_AddItem(Database)
        Call TVwDatabases_RemoveNode(Database)
    End Sub
#End Region
#End Region
#Region "private"
    ' ------------------------------------------------------------------
    ' 18.02.2011
    Private Sub TVwDatabases_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TVwDatabases.AfterLabelEdit
        ' The label is Nothing when the user cancels the edit; that ends editing without renaming.
        If Not e.Label Is Nothing Then
            Try
                Dim aname As String = "¿?"
                If TypeOf e.Node.Tag Is GeODinQuery Then
                    Dim aQry As GeODinQuery = e.Node.Tag
                    aQry.Name = e.Label
                    aname = aQry.Name
                ElseIf TypeOf e.Node.Tag Is GeODinDatabase Then
                    ' Duplicate database names are refused with a message. aname then keeps its
                    ' placeholder, which sends the edit back to the user below.
                    If mExtension.Databases.Exists(Function(qdb As GeODinDatabase) qdb.Name = e.Label) Then
                        MsgBox(String.Format(mExtension.GetResTerm("ocxXtnExplorer_e001"), vbCrLf, e.Label), MsgBoxStyle.Exclamation, Caption)
                    Else
                        Dim aDatabase As GeODinDatabase = e.Node.Tag
                        aDatabase.Name = e.Label
                        aname = aDatabase.Name
                    End If
                End If

                ' The edit is accepted only when the stored name equals the typed text. Otherwise
                ' the edit is cancelled and restarted, so the user stays in the label until a name
                ' is taken or the edit is abandoned.
                If aname = e.Label Then
                    e.Node.EndEdit(False)
                    TVwDatabases.LabelEdit = False
                Else
                    e.CancelEdit = True
                    e.Node.BeginEdit()
                End If

            Catch ex As Exception
                ' On any error the edit is dropped and label editing turned off, so a later click
                ' does not start an edit unasked.
                e.CancelEdit = True
                TVwDatabases.LabelEdit = False
            End Try
        Else
            e.CancelEdit = True
            TVwDatabases.LabelEdit = False
        End If
    End Sub
    ' ------------------------------------------------------------------
    '
    ' 20.01.11
    '
    Private Sub TVwDatabases_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TVwDatabases.DragDrop
        ' Only file drops are handled; each file goes through AddFromFile, and the tree is rebuilt
        ' only when the collection grew, as in TSItemDatabaseAdd_Click.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim dbscount As Integer = GeODinModule.gGeODin.Databases.Count

            For Each dbsitem As String In CType(e.Data.GetData(DataFormats.FileDrop), String())
                GeODinModule.gGeODin.Databases.AddFromFile(dbsitem, GeODinDatabase.EnumState.DbsUsed)
            Next

            If dbscount <> GeODinModule.gGeODin.Databases.Count Then
                TVwDatabases_Refresh()
            End If
        End If
    End Sub
    ' ------------------------------------------------------------------
    ' 20.01.2011
    Private Sub TVwDatabases_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TVwDatabases.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Without an effect other than None, the DragDrop event would not be raised for the
            ' dropped files.
            e.Effect = DragDropEffects.Link
        End If
    End Sub
    Private Sub TVwDatabases_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TVwDatabases.BeforeCollapse
        ' A click that collapses a node must not also fire the node's click action when the timer
        ' ends.
        isClickEvent = False
    End Sub
    ' ------------------------------------------------------------------
    '
    ' 28.02.2011
    '
    Private Sub TVwDatabases_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TVwDatabases.BeforeExpand
        isClickEvent = False
        Dim aTreeNodeItf As IGeODinTreeNode = TryCast(e.Node.Tag, IGeODinTreeNode)
        ' The node's OnBeforeExpand decides: a return of 0 lets the expansion go ahead, and any
        ' other value cancels it.
        If Not aTreeNodeItf Is Nothing Then e.Cancel = Not (0 = aTreeNodeItf.OnBeforeExpand(e.Node))
    End Sub
    ''' <summary>
    ''' Selects the node under the mouse, also for a right click, so the context menus act on it.
    ''' A left click starts the wait that doubleClickTimer_Tick ends; a second left click inside
    ''' the double-click area before then makes it a double click.
    ''' </summary>
    Private Sub TVwDatabases_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim aNode As TreeNode = TVwDatabases.GetNodeAt(e.Location)
        If aNode Is Nothing Then Return
        ' The node is selected for every button, so a right click makes the context menu act on
        ' the node under the mouse.
        TVwDatabases.SelectedNode = aNode
        If e.Button <> MouseButtons.Left Then Return
        If isFirstClick Then
            isFirstClick = False
            ' The rectangle is centred on the first click. For example, with a 4 by 4 double-click
            ' size and a click at (100, 50), it spans (98, 48) with width and height 4.
            doubleClickRectangle = New Rectangle(e.X - SystemInformation.DoubleClickSize.Width \ 2, e.Y - SystemInformation.DoubleClickSize.Height \ 2, _
                                                 SystemInformation.DoubleClickSize.Width, SystemInformation.DoubleClickSize.Height)
            doubleClickTimer.Start()
        ElseIf doubleClickRectangle.Contains(e.Location) Then
            isDoubleClick = True
        End If
    End Sub
    ' ------------------------------------------------------------------
    ' 11.04.2013
    Public Sub doubleClickTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles doubleClickTimer.Tick
        ' Each tick adds the default interval of 100 ms. With a double-click time of 500 ms, the
        ' fifth tick reaches 500 and ends the wait.
        milliseconds += 100
        If milliseconds >= SystemInformation.DoubleClickTime Then
            doubleClickTimer.[Stop]()
            Dim aTreeNodeItf As IGeODinTreeNode = TryCast(Me.TVwDatabases.SelectedNode.Tag, IGeODinTreeNode)
            ' Nothing fires if an expand or collapse happened in between or the selected tag has
            ' no IGeODinTreeNode; a second click inside the rectangle chooses OnDoubleClick over
            ' OnClick.
            If (isClickEvent And isDoubleClick) And Not aTreeNodeItf Is Nothing Then
                aTreeNodeItf.OnDoubleClick(Me.TVwDatabases.SelectedNode)
            ElseIf (isClickEvent) And Not aTreeNodeItf Is Nothing Then
                aTreeNodeItf.OnClick(Me.TVwDatabases.SelectedNode)
            End If
            ' All click state is reset together, so the next left click starts a fresh cycle.
            isFirstClick = True
            isClickEvent = True
            isDoubleClick = False
            milliseconds = 0
        End If
    End Sub

#End Region
#End Region
#Region "TVwQuerys"
#Region "Private"
    ' ------------------------------------------------------------------
    '
    Private Sub TVwDatabases_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles TVwDatabases.HelpRequested
        ' 16.07.2013: Help function anpassen
        '             Reagieren auf Bsp. F1 - Kontext-Hilfe
        HelpProvider1.SetHelpNavigator(Me.TVwDatabases, HelpNavigator.TableOfContents)
        ' The default is the table of contents. The cases below switch to a topic id only for the
        ' node kinds they list.
        HelpProvider1.SetHelpKeyword(Me.TVwDatabases, "")

        ' Tags are matched by their full type name as a string, so these cases depend on the
        ' namespace ArcMapClassGeODin and the nested type name GeODinQuery+EnumDesc.
        Select Case Me.TVwDatabases.SelectedNode.Tag.GetType.ToString
            Case "ArcMapClassGeODin.ImgGeODin_16" ' img.ToString
                Select Case Me.TVwDatabases.SelectedNode.Tag
                    Case ImgGeODin_16.Databases
                    Case ImgGeODin_16.DatabaseAdd
                        HelpProvider1.SetHelpNavigator(Me.TVwDatabases, HelpNavigator.TopicId)
                        ' The topic id is given by the numeric expression shown and passed to the
                        ' help provider as the keyword.
                        HelpProvider1.SetHelpKeyword(Me.TVwDatabases, 2000 + 2)
                End Select
            Case "ArcMapClassGeODin.GeODinDatabase"
                HelpProvider1.SetHelpNavigator(Me.TVwDatabases, HelpNavigator.TopicId)
                HelpProvider1.SetHelpKeyword(Me.TVwDatabases, 2000 + 0)
            Case "ArcMapClassGeODin.GeODinQuery+EnumDesc"
                Select Case CType(Me.TVwDatabases.SelectedNode.Tag, GeODinQuery.EnumDesc)
                    Case GeODinQuery.EnumDesc.XtnQuery
                        HelpProvider1.SetHelpNavigator(Me.TVwDatabases, HelpNavigator.TopicId)
                        HelpProvider1.SetHelpKeyword(Me.TVwDatabases, 2000 * 2 + 0)
                End Select
            Case "ArcMapClassGeODin.GeODinQuery"
                Select Case CType(Me.TVwDatabases.SelectedNode.Tag, GeODinQuery).QryDesc
                    Case GeODinQuery.EnumDesc.XtnQuery
                        HelpProvider1.SetHelpNavigator(Me.TVwDatabases, HelpNavigator.TopicId)
                        HelpProvider1.SetHelpKeyword(Me.TVwDatabases, 2000 * 2 + 2)
                End Select
        End Select
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemProps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemProps.Click
        ' Shows the module's general property form, independent of the selected node.
        GeODinModule.gGeODin.ShowFrmProperty()
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemDatabaseProps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemDatabaseProps.Click
        ShowFrmProperty()
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TVwDatabases_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TVwDatabases.AfterSelect
        ' The property display follows the selection only while the property window is visible.
        If frmProperty.IsVisible() Then ShowFrmProperty()
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemQueryProps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemQueryProps.Click
        ShowFrmProperty()
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub ShowFrmProperty()
        Try
            ' A tag without IGeODinTreeNode makes the cast throw, and the catch below picks a
            ' fallback by the tag's type; a Tag of Nothing casts to Nothing and shows nothing.
            Dim itn As IGeODinTreeNode = CType(TVwDatabases.SelectedNode.Tag, IGeODinTreeNode)
            If Not itn Is Nothing Then
                Call itn.ShowFrmProperty()
            End If
        Catch ex As Exception
            ' Fallback: the root's ImgGeODin_16.Databases tag shows the module's property form,
            ' and every other tag clears the property set.
            Select Case TVwDatabases.SelectedNode.Tag.GetType.ToString
                Case "ArcMapClassGeODin.ImgGeODin_16" ' img.ToString
                    Select Case TVwDatabases.SelectedNode.Tag
                        Case ImgGeODin_16.Databases
                            GeODinModule.gGeODin.ShowFrmProperty()
                        Case Else
                            GeODinModule.gGeODin.FrmProp.ShowPropSet(Nothing)
                    End Select
                Case Else
                    GeODinModule.gGeODin.FrmProp.ShowPropSet(Nothing)
            End Select
        End Try
    End Sub
    ' ------------------------------------------------------------------
    '
    Private Sub TSItemProjectProps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSItemProjectProps.Click
        ShowFrmProperty()
    End Sub
#End Region
#End Region

#Region "Help"
#Region "public"
    ' ------------------------------------------------------------------
    '
    ' 16.07.2013: Help - Test - Button1_Click
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim response As DialogResult = _
            MessageBox.Show(Nothing, _
                            "Message with Help file and Help navigator with additional parameter.", _
                            "Help Caption", MessageBoxButtons.OK, _
                            MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, _
                            0, _
                            "mspaint.chm")
    End Sub

#End Region
#End Region

End Class
#End Region
