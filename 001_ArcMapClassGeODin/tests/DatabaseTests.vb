Imports ArcMapClassGeODin
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports MySqlConnector
Imports Xunit

''' <summary>The geology database on the local MariaDB server that .ci/run starts.</summary>
Public Class DatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' Used both as the registration name and as the database node's text and key.
    ''' </summary>
    Private Const Demo As String = "geodin test"

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test starts with the demo registered and
    ''' Dispose removes it afterwards.
    ''' </summary>
    Public Sub New()
        RegisterDatabase(Demo, True)
    End Sub

    ''' <summary>Takes back the registrations the tests made in the user's registry.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        UnregisterDatabase(Demo)
        UnregisterDatabase("geodin login")
    End Sub

    ''' <summary>Runs SQL on the demo database directly, with its values as parameters.</summary>
    Private Shared Function Rows(ByVal sql As String, ParamArray values As Object()) As List(Of Object())
        ' Each call opens its own connection. Values bind as @p0, @p1 and so on in order:
        ' Rows(sql, "RHEIN1", 99) binds @p0 = "RHEIN1" and @p1 = 99.
        Using connection As New MySqlConnection("Server=127.0.0.1;Port=3306;Database=geodin;User ID=" & DbUser & ";Password=" & DbPassword)
            connection.Open()
            Dim command As New MySqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim result As New List(Of Object())
            Using reader = command.ExecuteReader()
                While reader.Read()
                    ' The array has one slot per column, and GetValues fills it in select order,
                    ' so row(1) is the second selected column.
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    result.Add(row)
                End While
            End Using
            ' A statement with no result set, such as INSERT or DELETE, gives an empty list.
            Return result
        End Using
    End Function

    ''' <summary>Opens the project node of the demo database and returns it.</summary>
    Private Shared Function OpenProject(ByVal window As GeODinDockableWindow, ByVal prjID As String) As TreeNode
        ' The project node is found by its key under the database node and expanded before
        ' returning, so callers can read its children.
        Dim project As TreeNode = DatabaseNode(window, Demo).Nodes(prjID)
        project.Expand()
        Return project
    End Function

    <Fact>
    Public Sub RegisteredDatabaseIsAddedFromTheMenuAndRemoved()
        Dim window As GeODinDockableWindow = UseDatabase(Demo)
        Dim node As TreeNode = DatabaseNode(window, Demo)
        ' While the database is in the tree, its entry in the add-database menu is hidden. After
        ' removal the entry is shown again.
        Assert.False(window.ConMenDatabaseAdd.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = Demo).Available)

        window.TVwDatabases.SelectedNode = node
        Answering(AddressOf window.TSItemDatabaseCnnRm.PerformClick)
        Assert.Null(window.TVwDatabases.Nodes("dbsTNodeRoot").Nodes(node.Name))
        Assert.True(window.ConMenDatabaseAdd.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = Demo).Available)
    End Sub

    <Fact>
    Public Sub DataLinkFileIsAddedAndAsksForTheLogin()
        Dim window As GeODinDockableWindow = UseDatabase(Demo)
        Dim link As String = IO.Path.Combine(ProgramFolder(), "Demo link.udl")
        ' The data link file holds the header lines and then the connection string. The database
        ' appears in the list under the file name plus " (udl)".
        IO.File.WriteAllLines(link, {"[oledb]", "; Everything after this line is an OLE DB initstring", DbServer})

        GeODinModule.gGeODin.Databases.AddFromFile(link)
        window.TVwDatabases_Refresh()
        Dim db As GeODinDatabase = GeODinModule.gGeODin.Databases.First(Function(d) d.Name = "Demo link (udl)")
        ' Expanding the node brings up the login dialog, which is answered with the server's
        ' credentials. The first text shown is the provider message, yet the state still has
        ' DbsOpen set.
        Dim texts As List(Of String) = Answering(AddressOf DatabaseNode(window, db.Name).Expand, Nothing, Sub(dialog) Login(dialog, DbUser, DbPassword))
        Assert.StartsWith("The provider is not known", texts(0))
        Assert.True((db.State And GeODinDatabase.EnumState.DbsOpen) <> 0)
    End Sub

    Private Shared Sub Login(ByVal dialog As Form, ByVal user As String, ByVal password As String)
        Dim login As GeODinDatabaseLogin = CType(dialog, GeODinDatabaseLogin)
        login.txtUsr.Text = user
        login.txtPwd.Text = password
        login.OK_Button.PerformClick()
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        RegisterDatabase("geodin login", False)
        UseDatabase("geodin login", Sub(dialog) Login(dialog, DbUser, "wrong"))
        Dim texts As List(Of String) = LastTexts
        Dim db As GeODinDatabase = GeODinModule.gGeODin.Databases.First(Function(d) d.Name = "geodin login")
        Assert.Contains(texts, Function(t) t.Contains("could not be opened"))
        ' State is a set of flags: the failure flag must be set and the open flag clear.
        Assert.True((db.State And GeODinDatabase.EnumState.DbsFailure) <> 0)
        Assert.False((db.State And GeODinDatabase.EnumState.DbsOpen) <> 0)
    End Sub

    <Fact>
    Public Sub OpenedDatabaseListsItsProjects()
        Dim window As GeODinDockableWindow = UseDatabase(Demo)
        Dim projects = DatabaseNode(window, Demo).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToList()
        ' The projects are listed in this order, with the user queries group last.
        Assert.Equal({"Eifel mapping", "Rhine valley survey", "User queries"}, projects)
    End Sub

    <Fact>
    Public Sub OpenedProjectShowsItsTypes()
        Dim project As TreeNode = OpenProject(UseDatabase(Demo), "RHEIN1")
        ' Under a project, Nodes(0) holds the location types and Nodes(1) the measurement types.
        Dim locations = project.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToList()
        Dim measurements = project.Nodes(1).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text)
        Assert.Equal({"All location types", "Boreholes", "Groundwater wells"}, locations)
        Assert.Contains("Samples", measurements)
        Assert.Contains("Layer descriptions", measurements)
        Assert.DoesNotContain("Outcrops", locations)
    End Sub

    ''' <summary>Adds the layer of the project's boreholes and returns its feature class.</summary>
    Private Shared Function AddBoreholes(ByVal window As GeODinDockableWindow) As FeatureClass
        Dim boreholes As TreeNode = OpenProject(window, "RHEIN1").Nodes(0).Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Boreholes")
        window.TVwDatabases.SelectedNode = boreholes
        Answering(AddressOf window.TSItemQueryLyr.PerformClick)
        ' The first layer of the focus map is taken as the one just added. Its name joins the type
        ' and the project text.
        Dim layer As IFeatureLayer = CType(GeODinModule.gGeODin.Application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.Layers.Next
        Assert.Equal("Boreholes (Rhine valley survey)", layer.Name)
        Return CType(layer.FeatureClass, FeatureClass)
    End Function

    <Fact>
    Public Sub QueryBecomesALayerOfItsRows()
        Dim features As FeatureClass = AddBoreholes(UseDatabase(Demo))
        ' Both sides are ordered by LOCID, so rows and features line up by index and their
        ' coordinates are compared exactly.
        Dim expected = Rows("SELECT LOCID, XCOORD, YCOORD FROM GEODIN_LOC_LOCREG WHERE PRJ_ID = @p0 AND LOCTYPE = @p1 ORDER BY LOCID", "RHEIN1", "BOREHOLE")

        Dim locid As Integer = features.FindField("LOCID")
        Dim actual = features.Rows.OrderBy(Function(f) CInt(f.Value(locid))).ToList()
        Assert.Equal(expected.Count, actual.Count)
        For i As Integer = 0 To expected.Count - 1
            Dim point = CType(actual(i).Shape, ESRI.ArcGIS.Geometry.IPoint)
            Assert.Equal(CDbl(expected(i)(1)), point.X)
            Assert.Equal(CDbl(expected(i)(2)), point.Y)
        Next
    End Sub

    <Fact>
    Public Sub LayerUpdateReadsNewRowsAndProjectCloses()
        Dim window As GeODinDockableWindow = UseDatabase(Demo)
        Dim features As FeatureClass = AddBoreholes(window)
        Dim before As Integer = features.Rows.Count
        ' Inserts one borehole with LOCID 99. The Finally deletes it even when the assert fails,
        ' so other tests do not see it.
        Rows("INSERT INTO GEODIN_LOC_LOCREG VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9)",
             "RHEIN1", 99, "RHEIN10099LOC001", "B99", "Test borehole", 2577000.0, 5621000.0, 60.0, 40.0, "BOREHOLE")
        Try
            Answering(AddressOf window.TSItemQueryLyrUpdate.PerformClick)
            Dim layer As IFeatureLayer = CType(GeODinModule.gGeODin.Application.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument).FocusMap.Layers.Next
            ' After the layer update, the class must hold exactly one row more.
            Assert.Equal(before + 1, CType(layer.FeatureClass, FeatureClass).Rows.Count)
        Finally
            Rows("DELETE FROM GEODIN_LOC_LOCREG WHERE PRJ_ID = @p0 AND LOCID = @p1", "RHEIN1", 99)
        End Try

        Dim project As TreeNode = DatabaseNode(window, Demo).Nodes("RHEIN1")
        window.TVwDatabases.SelectedNode = project
        ' Closing collapses the project node and clears its PrjOpen flag. The update item then
        ' opens it again, expanded.
        window.TSItemProjectClose.PerformClick()
        Assert.False(project.IsExpanded)
        Assert.False((CType(project.Tag, GeODinProject).State And GeODinProject.StateEnum.PrjOpen) <> 0)
        window.TSItemProjectUpdate.PerformClick()
        Assert.True(project.IsExpanded)
    End Sub

    <Fact>
    Public Sub UserQueryIsMadeEditedRenamedAndRemoved()
        Dim window As GeODinDockableWindow = UseDatabase(Demo)
        Dim group As TreeNode = OpenProject(window, "RHEIN1").Nodes(2)
        window.TVwDatabases.SelectedNode = group
        ' The user queries have no layers yet, so their bulk layer update is disabled; the
        ' location types' one is not.
        window.ConMenQuery.Show(window, Point.Empty)
        Assert.False(window.TSItemQueryLyrUpdateAll.Enabled)
        window.TVwDatabases.SelectedNode = group.Parent.Nodes(0)
        window.ConMenQuery.Show(window, Point.Empty)
        Assert.True(window.TSItemQueryLyrUpdateAll.Enabled)
        window.ConMenQuery.Close()
        window.TVwDatabases.SelectedNode = group
        ' The new query becomes the selected node, and its tag is the query object.
        window.TSItemQueryNew.PerformClick()
        Dim query As GeODinQuery = CType(window.TVwDatabases.SelectedNode.Tag, GeODinQuery)
        Assert.Equal(GeODinQuery.EnumDesc.XtnQuery, query.QryDesc)

        Dim sql As String = "SELECT PRJ_ID, LOCID, INVID, XCOORD AS SQL_X1, YCOORD AS SQL_Y1, ZCOORDB AS SQL_Z1 FROM GEODIN_LOC_LOCREG WHERE LOCTYPE = 'WELL'"
        ' The builder dialog gets the SQL and is accepted, and the query must keep the text
        ' unchanged.
        Answering(AddressOf window.TSItemQueryEdt.PerformClick,
                  Sub(builder)
                      CType(builder, GeODinSqlQueryBuilder).CtrQueryBuilder.SQL = sql
                      CType(builder, GeODinSqlQueryBuilder).FrmBtnAccept.PerformClick()
                  End Sub)
        Assert.Equal(sql, query.SQL)

        ' A label edit to "Wells" renames the query itself.
        Raise(window.TVwDatabases, "OnAfterLabelEdit", New NodeLabelEditEventArgs(window.TVwDatabases.SelectedNode, "Wells"))
        Assert.Equal("Wells", query.Name)

        Answering(AddressOf window.TSItemQueryRm.PerformClick)
        Assert.DoesNotContain(query, query.Database.Queries)

        window.TVwDatabases.SelectedNode = group
        window.TSItemQueryNew.PerformClick()
        window.TVwDatabases.SelectedNode = group
        ' Removing all queries under the group empties it and leaves no extension query in the
        ' database.
        Answering(AddressOf window.TSItemQueryRmAll.PerformClick)
        Assert.Empty(group.Nodes)
        Assert.DoesNotContain(query.Database.Queries, Function(q) q.QryDesc = GeODinQuery.EnumDesc.XtnQuery)
    End Sub

    <Fact>
    Public Sub PropertyPagesShowAndApply()
        Dim window As GeODinDockableWindow = UseDatabase(Demo)
        Dim node As TreeNode = DatabaseNode(window, Demo)
        Dim db As GeODinDatabase = CType(node.Tag, GeODinDatabase)
        window.TVwDatabases.SelectedNode = node
        window.TSItemDatabaseProps.PerformClick()
        Dim settings = CType(GeODinModule.gGeODin.FrmProp.PropGrid.SelectedObject, GeODinDatabase.Settings)
        Assert.Equal(Demo, settings.Name)

        ' The spatial reference dialog's choice goes into the grid, which (under Mono) reports
        ' the new value as the old one too; Apply is enabled and applies it.
        Dim grid As PropertyGrid = GeODinModule.gGeODin.FrmProp.PropGrid
        ' Walks up to the root grid item and then searches its categories' children for the
        ' "Spatial Reference" row.
        Dim root As GridItem = grid.SelectedGridItem
        While root.Parent IsNot Nothing
            root = root.Parent
        End While
        Dim item As GridItem = root.GridItems.Cast(Of GridItem)().SelectMany(Function(c) c.GridItems.Cast(Of GridItem)()).First(Function(i) i.Label = "Spatial Reference")
        Dim reference = ESRI.ArcGIS.CatalogUI.SpatialReferenceDialogClass.Systems(2)
        settings.SpatialReference = reference
        Raise(grid, "OnPropertyValueChanged", New PropertyValueChangedEventArgs(item, reference))
        Assert.True(GeODinModule.gGeODin.FrmProp.BtnApply.Enabled)
        GeODinModule.gGeODin.FrmProp.BtnApply.PerformClick()
        ' The applied reference equals the chosen one but is a separate object. A layer added
        ' afterwards carries its name.
        Assert.True(CType(db.SpatialReference, ESRI.ArcGIS.esriSystem.IClone).IsEqual(reference))
        Assert.NotSame(reference, db.SpatialReference)
        Assert.Equal(reference.Name, AddBoreholes(window).SpatialReference.Name)
    End Sub
End Class
