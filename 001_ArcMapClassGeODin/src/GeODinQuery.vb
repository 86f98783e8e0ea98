' Models one GeODin query inside ArcMap: its identity (project, type, numeric ID, GUID), its SQL,
' its spatial reference and a workspace feature class that holds the query's rows as 3D points.
' The nested Collection holds a database's queries and runs bulk operations on them, Settings is
' the property-grid view of one query, and MapLyrReference pairs a map with a layer that shows the
' query. The bits in _State steer behaviour: atMXD gives the query a QryID in 0..4095 and lets
' changes mark the database dirty, and FClassExists marks a built feature class. The usual data
' path is FClassUpdate → FClassAlter → FClassCreate, which rebuilds the class from the SQL result
' schema and then inserts one point per row. CreateFLayer then adds a layer tagged by
' GetLayerExtension, and MapLyrRefCollection, GetQryFromFLayer and GetDbFromFLayer use that tag to
' find the query again. Save and the stream constructor persist the fields through a property set.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem

Partial Public Class GeODinQuery
    Implements IEquatable(Of GeODinQuery), IGeODinTreeNode

#Region "Members"
#Region "Subclasses for Collections etc..."
    ''' <summary>
    ''' Compares queries by project ID only, so DistinctProjects keeps one query per project: the
    ''' first one in list order, as Enumerable.Distinct does.
    ''' </summary>
    Private Class PrjEqualityComparer : Implements System.Collections.Generic.IEqualityComparer(Of GeODinQuery)
#Region "IEqualityComparer"
        Public Overloads Function Equals(ByVal x As GeODinQuery, ByVal y As GeODinQuery) As Boolean _
            Implements System.Collections.Generic.IEqualityComparer(Of GeODinQuery).Equals
            If x.PrjID = y.PrjID Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Hashes the project ID alone, matching Equals above, so queries of one project land in
        ''' the same bucket.
        ''' </summary>
        Public Overloads Function GetHashCode(ByVal obj As GeODinQuery) As Integer _
            Implements System.Collections.Generic.IEqualityComparer(Of GeODinQuery).GetHashCode
            Return obj.PrjID.GetHashCode
        End Function
#End Region
    End Class
    ''' <summary>
    ''' List of one database's queries; its filters test bits of each query's State, where a nonzero
    ''' And result counts as True.
    ''' </summary>
    Public Class Collection : Inherits System.Collections.Generic.List(Of GeODinQuery)
        ''' <summary>
        ''' Goes through atMXD, so each read filters the whole list anew.
        ''' </summary>
        Public ReadOnly Property AtMXDCount() As Long
            Get
                Return atMXD.Count
            End Get
        End Property
#Region "Linq Queries"
        ''' <summary>
        ''' Liefert die Queries die atMXD gespeichert sind
        ''' </summary>
        Public ReadOnly Property atMXD() As List(Of GeODinQuery)
            Get
                ' Keeps a query when State And atMXD is nonzero: State 10 (atMXD plus
                ' FClassExists) gives 2 and is kept, while State 8 gives 0 and is dropped.
                Return Me.FindAll(Function(qry) qry.State And EnumState.atMXD)
            End Get
        End Property

        ''' <summary>
        ''' Liefert die Queries die an SaveLoad relevant sind
        ''' </summary>
        Public ReadOnly Property atMXD_SaveLoad() As List(Of GeODinQuery)
            Get
                ' The mask is 2 Or 8 = 10, so either bit qualifies: State 8 gives 8 and is kept
                ' although the query is not atMXD.
                Dim saveLoadState As EnumState = EnumState.atMXD Or EnumState.FClassExists
                Return Me.FindAll(Function(qry) qry.State And saveLoadState)
            End Get
        End Property

        Public ReadOnly Property DistinctProjects() As IEnumerable(Of GeODinQuery)
            Get
                ' Equality here is the project ID only, through PrjEqualityComparer, not the
                ' query's own Equals.
                Return Me.Distinct(New PrjEqualityComparer)
            End Get
        End Property
#End Region
        ''' <summary>
        ''' Upsert for a query row read from the database listing. A temporary query is built so
        ''' List.IndexOf can match it through IEquatable Equals (project, type, ID). An existing
        ''' entry takes the new values through the Friend update and gets the FClassUpdate bit,
        ''' while its GUID, QryID, SQL and spatial reference stay. A new entry is added with QryID
        ''' -1 and no flags.
        ''' </summary>
        Public Sub update(ByRef aDatabase As GeODinDatabase, ByVal aPrjID As String, ByVal aPrjName As String, ByVal aDesc As String, ByVal aID As Long, ByVal aName As String, Optional ByVal aOwner As String = "")
            Dim UpdateQuery = New GeODinQuery(aDatabase, aPrjID, aPrjName, aDesc, aID, aName, aOwner)
            Dim IndexOf As Long = Me.IndexOf(UpdateQuery)
            If IndexOf = -1 Then
                Me.Add(UpdateQuery)
            Else
                Me(IndexOf).update(UpdateQuery)
            End If
        End Sub
#Region "Linq Queries für Select-Statments"
        ''' <summary>
        ''' Liefert den angeforderten Typ des Projecktes
        ''' </summary>
        ''' <param name="aPrjID">die gewünschte Projekt-ID</param>
        ''' <param name="aDesc">Der gewünschte Query-Typ</param>
        Public Function findQry(ByVal aPrjID As String, ByVal aDesc As EnumDesc) As List(Of GeODinQuery)
            ' Matches on project ID and exact query type; both tests run for every entry, since
            ' And does not short-circuit.
            Return Me.FindAll(Function(p As GeODinQuery) p._PrjID = aPrjID And p.QryDesc = aDesc)
        End Function


        ''' <summary>
        ''' Liefert alle Queries die atMXD sind und ein FClass besitzen
        ''' </summary>
        Public Function findQryWihtFClasses() As List(Of GeODinQuery)
            ' Tests only the FClassExists bit of State.
            Return Me.FindAll(Function(qry) qry._State And EnumState.FClassExists)
        End Function
        ''' <summary>
        ''' Alle Queries eines Projeckt die atMXD sind und ein FClass besitzen
        ''' </summary>
        Public Function findQryWihtFClasses(ByVal aPrjID As String) As List(Of GeODinQuery)
            ' A query is kept when its FClassExists bit is set and its project ID equals aPrjID.
            Return Me.FindAll(Function(qry) qry._State And EnumState.FClassExists And qry._PrjID = aPrjID)
        End Function
        ''' <summary>
        ''' Die Queries eines Projectes eines spezifischen Typs die atMXD sind und ein FClass besitzen 
        ''' </summary>
        Public Function findQryWihtFClasses(ByVal aPrjID As String, ByVal aDesc As EnumDesc) As List(Of GeODinQuery)
            ' The same test as above, with the exact query type added.
            Return Me.FindAll(Function(qry) qry._State And EnumState.FClassExists And qry._PrjID = aPrjID And qry._QryDesc = aDesc)
        End Function
#End Region

        ''' <summary>
        ''' Die nächste freie Xtension QryID zurückgeben
        ''' </summary>
        Public Function newXtnQeryID() As Integer
            ' Only XtnQuery entries contribute their ID; all other types map to 0, and an empty
            ' list yields 0 through DefaultIfEmpty. Example: XtnQuery IDs 3 and 7 plus a LocGType
            ' with ID 50 give a maximum of 7, so the result is 8; with no XtnQuery at all the
            ' result is 1.
            Return 1 + Me.Select(Function(qry) CInt(IIf(qry._QryDesc = EnumDesc.XtnQuery, qry._ID, 0))).DefaultIfEmpty(0).Max()
        End Function
        ''' <summary>
        ''' Entfernt alle Queries die atMXD definiert sind
        ''' </summary>
        Public Sub RemoveQryAtMXD()
            ' FindAll returns a separate list, so Remove can take entries out of the database's
            ' query list while this loop runs without disturbing the enumeration.
            For Each mxdQry In Me.FindAll(Function(qry As GeODinQuery) qry._State And EnumState.atMXD)
                mxdQry.Remove()
            Next
        End Sub

        ''' <summary>
        ''' Forgets every held feature class and clears each FClassExists bit; no dataset is deleted
        ''' and no layer is touched.
        ''' </summary>
        Public Sub FClassesDrop()
            For Each qry In Me
                qry.FClassDrop()
            Next
        End Sub
        ''' <summary>
        ''' Rebuilds the class of every query flagged FClassExists and points its layers at the new
        ''' class. Clearing _aoFClass first sends FClassUpdate down the create path (FClassAlter →
        ''' FClassCreate with no held class). That path deletes any dataset of the same name and
        ''' builds a fresh one, and SetDataSource then fires the change notification for each layer.
        ''' </summary>
        Public Sub ReplaceFClasses()
            Dim oFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
            For Each fcQry In Me.FindAll(Function(qry As GeODinQuery) qry._State And EnumState.FClassExists)
                oFClass = fcQry._aoFClass
                With fcQry
                    ._aoFClass = Nothing
                    .FClassUpdate()
                    For Each maplyr In .MapLyrRefCollection
                        ' If the rebuild failed before a class was created, _aoFClass is Nothing
                        ' here and SetDataSource only detaches the layer.
                        maplyr.SetDataSource(._aoFClass)
                    Next
                End With
                oFClass = Nothing
            Next
        End Sub

        ''' <summary>
        ''' Keeps each class's fields and only replaces its rows (FClassUpdate with False). A query
        ''' whose class reference is Nothing is still rebuilt in full, because FClassUpdate forces
        ''' the alter path then.
        ''' </summary>
        Public Sub RefreshFClasses()
            Dim qryList = Me.FindAll(Function(qry As GeODinQuery) qry._State And EnumState.FClassExists)
            For Each qry In qryList
                qry.FClassUpdate(False)
            Next
        End Sub
    End Class
    ''' <summary>
    ''' Settings Feature
    ''' </summary>
    Public Class Settings : Implements Fg.CPropertyUI.ICPropertySet
        Private _ObjTag As GeODinQuery
        Private _IsChanged As Boolean
#Region "public Properties"
        <DisplayName("Name"), Category("Database"), Description("Database Connection Name")> _
        Public ReadOnly Property Name() As String
            Get
                Return Me._ObjTag.Database.Name
            End Get
        End Property
        <DisplayName("User"), Category("Database"), Description("Database User")> _
        Public ReadOnly Property DbUsr() As String
            Get
                Return Me._ObjTag.Database.DbUsr
            End Get
        End Property
        ''' <summary>
        ''' Shares its label with the editable Extension entry; OnPropertyValueChanged dispatches on
        ''' labels, and this read-only entry cannot be edited in the grid.
        ''' </summary>
        <DisplayName("Spatial Reference"), Category("Database"), Description("Default ESRI Spatial Reference for Queries")> _
        Public ReadOnly Property DbSpatialReference() As String
            Get
                ' Shows the database's own spatial reference, not the query's, which may differ.
                Return Me._ObjTag._Database.SpatialReference.Name
            End Get
        End Property
        <DisplayName("Project ID"), Category("GeODin"), Description("Project ID")> _
        Public ReadOnly Property PrjID() As String
            Get
                Return Me._ObjTag.PrjID
            End Get
        End Property
        <DisplayName("Project Name"), Category("GeODin"), Description("Project Name")> _
        Public ReadOnly Property PrjName() As String
            Get
                Return Me._ObjTag.PrjName
            End Get
        End Property
        <DisplayName("Query ID"), Category("Extension"), Description("internal Query ID"), Browsable(False)> _
        Public ReadOnly Property QryID() As String
            Get
                ' Shown as three hex digits: QryID 10 gives "00A" and 4095 gives "FFF", while the
                ' unset value -1 formats as "FFFFFFFF". Browsable(False) keeps it off the grid.
                Return Me._ObjTag.QryID.ToString("X3")
            End Get
        End Property
        <DisplayName("FClass Name"), Category("Extension"), Description("internal Query/FeatureClass Name")> _
        Public ReadOnly Property QryName() As String
            Get
                Return Me._ObjTag.QryName
            End Get
        End Property
        <DisplayName("Typ"), Category("Extension"), Description("internal Query Typ")> _
        Public ReadOnly Property DbTyp() As String
            Get
                ' The enum name of the query type, e.g. "XtnQuery" for 68.
                Return Me._ObjTag.QryDesc.ToString
            End Get
        End Property

        ''' <summary>
        ''' Page-local copy of the query's spatial reference; edits change only this object until
        ''' Apply.
        ''' </summary>
        Private _SpatialReference As ISpatialReference
        <Editor(GetType(FgSpatialReferenceEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(FgSpatialReferenceConverter))> _
        <DisplayName("Spatial Reference"), Category("Extension"), Description("ESRI Spatial Reference")> _
        Public Property SpatialReference() As ISpatialReference Implements Fg.CPropertyUI.ICPropertySet.SpatialReference
            Get
                Return _SpatialReference
            End Get
            Set(ByVal value As ISpatialReference)
                _SpatialReference = value
            End Set
        End Property
        ''' <summary>
        ''' Filled from the query by Refresh; Apply does not write it back.
        ''' </summary>
        Private _HasSpatialReference As Boolean
        <Browsable(False)> _
        Public Property HasSpatialReference() As Boolean Implements Fg.CPropertyUI.ICPropertySet.HasSpatialReference
            Get
                Return _HasSpatialReference
            End Get
            Set(ByVal value As Boolean)
                _HasSpatialReference = value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Loads the page values at once, so IsChanged starts as False.
        ''' </summary>
        Public Sub New(ByRef aFromObjcet As GeODinQuery)
            _ObjTag = aFromObjcet
            Me.Refresh()
        End Sub

#Region "Fg.CPropertyUI.ICPropertySet"
        <Browsable(True)> _
        ReadOnly Property IsChanged() As Boolean Implements Fg.CPropertyUI.ICPropertySet.IsChanged
            Get
                ' Sticky flag: once an edit counts as a change it stays True until Refresh or
                ' Apply resets it.
                Return _IsChanged
            End Get
        End Property
        <Browsable(False)> _
        ReadOnly Property ObjTag() As Object Implements Fg.CPropertyUI.ICPropertySet.ObjTag
            Get
                Return Me._ObjTag
            End Get
        End Property
        <Browsable(False)> _
        ReadOnly Property ObjTitle() As String Implements Fg.CPropertyUI.ICPropertySet.ObjTitle
            Get
                ' The title comes from the resource lookup under the key "qryPropTitle".
                Return gGeODin.GetResTitle("qryPropTitle", "")
            End Get
        End Property
        <Browsable(False)> ReadOnly Property HlpKeyword() As String Implements Fg.CPropertyUI.ICPropertySet.HlpKeyword
            Get
                Return ""
            End Get
        End Property

        Public Sub Refresh() Implements Fg.CPropertyUI.ICPropertySet.Refresh
            ' Cloned so grid edits cannot alter the query's spatial reference before Apply. When
            ' the query has none of its own, its getter returns the database default, and that
            ' default is what gets copied.
            SpatialReference = Fg.ArcObjectsLib.CloneMe(Me._ObjTag.SpatialReference)
            HasSpatialReference = Me._ObjTag.HasSpatialReference
            Me._IsChanged = False
        End Sub
        Public Sub Apply() Implements Fg.CPropertyUI.ICPropertySet.Apply
            ' Goes through the query's setter, which may rebuild the feature class and rethrows on
            ' failure; in that case the flag below is not reset and the edit stays pending.
            Me._ObjTag.SpatialReference = SpatialReference
            Me._IsChanged = False
        End Sub

        Public Sub OnPropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Implements Fg.CPropertyUI.ICPropertySet.OnPropertyValueChanged
            Try
                Dim ChangedVar As Boolean
                ' Dispatches on the display label, not on the property name.
                Select Case e.ChangedItem.Label
                    Case "Spatial Reference"
                        ' The editor returns a new object, so spatial references are compared by
                        ' content. Comparing references would report every edit as a change. Mono's
                        ' grid hands the new value as OldValue too, so the edit is compared with the
                        ' query's value, of which the page holds a copy until Apply.
                        ChangedVar = Not Fg.ArcObjectsLib.CompareSpatialReferences(Me._ObjTag.SpatialReference, e.ChangedItem.Value)
                    Case Else
                        ' Other properties compare the old and new values with <>; any exception
                        ' from the comparison ends in the empty Catch and leaves IsChanged as it
                        ' was.
                        ChangedVar = e.OldValue <> e.ChangedItem.Value
                End Select
                ' Or keeps an earlier change flagged even when a later edit restores the old
                ' value.
                Me._IsChanged = Me._IsChanged Or ChangedVar
            Catch ex As Exception
            End Try
        End Sub

#End Region
        Private Function CloneProperty(ByVal aClone As IClone) As IClone
            Return aClone.Clone
        End Function
    End Class

    ''' <summary>
    ''' Pairs one map with one layer that shows the query; MapLyrRefCollection builds these.
    ''' </summary>
    Public Class MapLyrReference
        Private _Map As IMap
        Private _Lyr As ILayer2

        Public ReadOnly Property Map() As IMap
            Get
                Return _Map
            End Get
        End Property
        Public ReadOnly Property Layer() As ILayer2
            Get
                Return _Lyr
            End Get
        End Property
        Public ReadOnly Property FeatureLayer() As IFeatureLayer2
            Get
                ' Returns the same layer object through IFeatureLayer2; the conversion throws at
                ' run time if the layer does not implement that interface.
                Return _Lyr
            End Get
        End Property
        Public ReadOnly Property Name() As String
            Get
                ' Used for log text. After DeleteLayer both references are Nothing and the
                ' placeholders appear, giving "<¿Map?>::<¿Layer?>".
                Return String.Format("{0}::{1}", If(_Map Is Nothing, "<¿Map?>", _Map.Name), If(_Lyr Is Nothing, "<¿Layer?>", _Lyr.Name))
            End Get
        End Property

        Public Sub New(ByRef aMap As IMap, ByRef aLayer As ILayer2)
            _Map = aMap
            _Lyr = aLayer
        End Sub

        Public Sub DeleteLayer()
            ' The name is captured before the references are cleared; otherwise the log line would
            ' show only the placeholders.
            Dim lyrName As String = Name
            Map.DeleteLayer(Layer)
            _Map = Nothing
            _Lyr = Nothing
            gGeODin.Log.Information(String.Format("{0} wurde gelöscht", lyrName))
        End Sub

        ''' <summary>
        ''' With a new class, the layer is switched and the map is told through
        ''' FireChangeFeatureClass, passing the old and new class. With Nothing, the layer is only
        ''' detached and no event fires. A layer that already has no class is left alone.
        ''' </summary>
        Public Sub SetDataSource(Optional ByRef newFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = Nothing)
            Dim fLayer As IFeatureLayer
            Dim mapAdmin As IMapAdmin2 = _Map
            fLayer = _Lyr
            Dim oldFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = fLayer.FeatureClass
            If Not newFeatureClass Is Nothing Then
                fLayer.FeatureClass = newFeatureClass
                mapAdmin.FireChangeFeatureClass(oldFeatureClass, newFeatureClass)
            ElseIf Not fLayer.FeatureClass Is Nothing Then
                fLayer.FeatureClass = newFeatureClass
            End If
        End Sub
    End Class
#End Region

#Region "Enums"
    ''' <summary>
    ''' Query types fall into three families: 16–24, 32–40 and 64–72. ClsMask 240 (hex F0) keeps
    ''' only the family bit: LocQuery 20 And 240 = 16 = LocClass, and XtnQuery 68 And 240 = 64 =
    ''' XtnClass. Unknown gives 1 And 240 = 0.
    ''' </summary>
    Public Enum EnumDesc As Integer
        None = 0
        LocClass = 16
        LocGType = 18
        LocQuery = 20
        LocGroup = 24
        MesClass = 32
        MesGType = 34
        MesQuery = 36
        MesGroup = 40
        XtnClass = 64
        XtnQuery = 68
        XtnGroup = 72
        ClsMask = 240
        Unknown = 1
    End Enum

    ''' <summary>
    ''' Bit flags combined with Or. toSet = 1 Or 2 Or 4 Or 8 = 15 is the mask SetState and
    ''' ResetState apply, so only these four bits can change; Initialize 0 is the empty set.
    ''' </summary>
    Public Enum EnumState As UInteger
        toSet = 15
        Initialize = 0
        atXtn = 1
        atMXD = 2
        FClassUpdate = 4
        FClassExists = 8
    End Enum
#End Region
#End Region

#Region "Equality Operators"
    ''' <summary>
    ''' Identity for lists and dictionaries is the project ID, the type and the numeric ID. GUID,
    ''' name and SQL are ignored, so two objects built for the same database query compare equal.
    ''' </summary>
    Public Overloads Function Equals(ByVal other As GeODinQuery) As Boolean _
        Implements IEquatable(Of GeODinQuery).Equals
        If Me._PrjID = other._PrjID And Me._QryDesc = other._QryDesc And Me._ID = other._ID Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Nothing falls through to Object.Equals, which returns False; any object that is not a
    ''' GeODinQuery throws InvalidCastException instead of returning False.
    ''' </summary>
    Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
        If (obj Is Nothing) Then
            Return MyBase.Equals(obj)
        End If

        If Not (TypeOf obj Is GeODinQuery) Then
            Throw New InvalidCastException("The 'obj' argument is not a GeODinQuery object.")
        Else
            Return Equals(CType(obj, GeODinQuery))
        End If
    End Function
    Public Overrides Function GetHashCode() As Integer
        ' Built from the same three fields as Equals, so equal queries hash alike.
        Return (Me._PrjID & "::" & Me._QryDesc & "::" & Me._ID.ToString).GetHashCode
    End Function
    ''' <summary>
    ''' Calls Equals on the left operand, so that operand must not be Nothing.
    ''' </summary>
    Public Shared Operator =(ByVal GenType1 As GeODinQuery, ByVal GenType2 As GeODinQuery) As Boolean
        Return GenType1.Equals(GenType2)
    End Operator
    Public Shared Operator <>(ByVal GenType1 As GeODinQuery, ByVal GenType2 As GeODinQuery) As Boolean
        Return Not (GenType1.Equals(GenType2))
    End Operator
#End Region

#Region "Constructors"
    ''' <summary>
    ''' Builds a query from a row of the database listing. The type arrives as text and goes through
    ''' convertStringToDesc, and CInt narrows aID, throwing OverflowException outside the Int32
    ''' range. State is Initialize and SetQryID stores -1. The object does not add itself to any
    ''' list; Collection.update does that.
    ''' </summary>
    Public Sub New(ByRef aDatabase As GeODinDatabase, ByVal aPrjID As String, ByVal aPrjName As String, ByVal aDesc As String, ByVal aID As Long, ByVal aName As String, Optional ByVal aOwner As String = "")
        Me._GUID = System.Guid.NewGuid().ToString
        _PrjID = aPrjID
        _PrjName = aPrjName
        _QryDesc = convertStringToDesc(aDesc)
        _ID = CInt(aID)
        _Name = aName
        _Desc = ""
        _Owner = aOwner
        _State = EnumState.Initialize
        _Database = aDatabase
        InitializeFieldNames(_Database.FieldNames)
        SetQryID(_State)
    End Sub

    ''' <summary>
    ''' Builds a new extension query. Its ID is the next free XtnQuery ID, and its default name is
    ''' the resource term, a space and that ID, e.g. the term followed by " 8". The new query adds
    ''' itself to the database's list.
    ''' </summary>
    Public Sub New(ByRef aDatabase As GeODinDatabase, ByVal aPrjID As String, ByVal aPrjName As String, ByVal aQryDesc As EnumDesc)
        Dim sqlPrjFilter As String
        Me._GUID = System.Guid.NewGuid().ToString
        _PrjID = aPrjID
        _PrjName = aPrjName
        _QryDesc = aQryDesc
        _ID = aDatabase.Queries.newXtnQeryID
        Me._Name = gGeODin.GetResTerm("qryPropertyDefaultName") & " " & _ID
        _Owner = ""
        _State = EnumState.Initialize
        _Database = aDatabase
        InitializeFieldNames(_Database.FieldNames)
        ' The filter is empty for the database's own project. For another project it becomes
        ' "(GEODIN_LOC_LOCREG.PRJ_ID = 'A''B') AND " for project ID A'B, where the doubled quote
        ' keeps the literal intact, and it fills {0} of the SQL template.
        sqlPrjFilter = IIf(_PrjID = _Database.PrjID, "", String.Format("(GEODIN_LOC_LOCREG.PRJ_ID = '{0}') AND ", Replace(aPrjID, "'", "''")))
        If _QryDesc = EnumDesc.XtnQuery Then
            ' Only XtnQuery gets atMXD and an SQL text here; other types are added with SQL
            ' Nothing. SetState runs before the Add below, so SetQryID picks the new QryID from
            ' the other queries only, and atMXD makes both SetDirty calls mark the database.
            SetState(EnumState.atMXD)
            _SQL = _Database.getDbSql(GeODinDatabase.EnumDbSql.Qry_LocGType_LOCREG_New)
            _SQL = String.Format(_SQL, sqlPrjFilter)
        End If
        _Database.Queries.Add(Me)
        SetDirty()
    End Sub

    ''' <summary>
    ''' Builds a query from a project and a type. The project name is looked up in
    ''' aDatabase.Projects; an ID that is not listed makes Find return Nothing, and .Name then
    ''' throws. State stays Initialize and QryID keeps -1, and the query is not added to any list.
    ''' </summary>
    Public Sub New(ByRef aDatabase As GeODinDatabase, ByVal aPrjID As String, ByVal aQryDesc As EnumDesc, ByVal aDesc As String, ByVal aName As String)
        Dim sql As String = Nothing
        Dim sqlPrjFilter As String
        Me._GUID = System.Guid.NewGuid().ToString
        _PrjID = aPrjID
        _PrjName = aDatabase.Projects.Find(Function(prj As GeODinProject) prj.ID = aPrjID).Name
        _QryDesc = aQryDesc
        _ID = aDatabase.Queries.newXtnQeryID
        _Desc = aDesc
        _Name = aName
        _Owner = ""
        _State = EnumState.Initialize
        _Database = aDatabase
        InitializeFieldNames(_Database.FieldNames)
        sqlPrjFilter = IIf(_PrjID = _Database.PrjID, "", String.Format("(GEODIN_LOC_LOCREG.PRJ_ID = '{0}') AND ", Replace(aPrjID, "'", "''")))
        Select Case _QryDesc
            Case EnumDesc.LocGType
                ' LocGType loads the template "Qry_LocGType_LOCREG". Its {1} is aDesc with quotes
                ' doubled, or "%" when aDesc is empty.
                sql = Database.getDbSql(String.Format("Qry_{0}_{1}", _QryDesc.ToString, "LOCREG"))
                sql = String.Format(sql, sqlPrjFilter, IIf(aDesc = "", "%", Replace(aDesc, "'", "''")))
            Case EnumDesc.MesGType
                ' For MesGType, aDesc must contain '@': the text after it picks the template and
                ' the text before it fills {1}. Example: "ABC@XYZ" loads "Qry_MesGType_XYZ" and
                ' fills in ABC; without '@' the index (1) throws. Types other than these two leave
                ' SQL as Nothing.
                sql = Database.getDbSql(String.Format("Qry_{0}_{1}", _QryDesc.ToString, aDesc.Split("@"c)(1)))
                sql = String.Format(sql, sqlPrjFilter, Replace(aDesc.Split("@"c)(0), "'", "''"))
        End Select
        _SQL = sql
    End Sub

    ''' <summary>
    ''' Restores a query from an ArcObjects stream written by Save. Names are matched one by one, so
    ''' missing or unknown names leave defaults (QryID -1). Each value is converted inside its own
    ''' Try, so a bad value leaves only that field unset.
    ''' </summary>
    Public Sub New(ByRef aDatabase As GeODinDatabase, ByVal pstm As ESRI.ArcGIS.esriSystem.IStream)
        Dim propNames As String()
        Dim persistStream As IPersistStream
        Dim propSet As IPropertySet2 = New PropertySetClass
        persistStream = CType(propSet, IPersistStream)
        persistStream.Load(pstm)
        Dim names As Object = Nothing
        Dim values As Object = Nothing
        propSet.GetAllProperties(names, values)
        propNames = CType(names, String())
        For i = 0 To propNames.Length - 1
            Try
                Select Case propNames(i)
                    Case "GUID"
                        Me._GUID = CStr(values(i))
                    Case "QryID"
                        Me._QryID = CInt(values(i))
                    Case "PrjID"
                        Me._PrjID = CStr(values(i))
                    Case "PrjName"
                        Me._PrjName = CStr(values(i))
                    Case "Type"
                        ' "Type" carries _Desc and "Desc" carries _QryDesc, the same crossed keys
                        ' Save writes; changing the keys on one side only would mix the type and
                        ' the description.
                        Me._Desc = CStr(values(i))
                    Case "Desc"
                        ' Save writes the enum name, e.g. "XtnQuery", which convertStringToDesc
                        ' maps back regardless of case.
                        Me._QryDesc = Me.convertStringToDesc(CStr(values(i)))
                    Case "ID"
                        Me._ID = CInt(CStr(values(i)))
                    Case "Name"
                        Me._Name = CStr(values(i))
                    Case "Owner"
                        Me._Owner = CStr(values(i))
                    Case "SQL"
                        Me._SQL = CStr(values(i))
                    Case "State"
                        Me._State = CType(values(i), EnumState)
                    Case "SRef"
                        ' Read by name with GetProperty and TryCast; a value that is not an
                        ' ISpatialReference leaves the field Nothing, and the getter then falls
                        ' back to the database.
                        _SpatialReference = TryCast(propSet.GetProperty("SRef"), ISpatialReference)
                End Select
            Catch ex As Exception
            End Try
        Next
        ' Database and field names are set after the loop, from the caller, and do not depend on
        ' the stream content.
        _Database = aDatabase
        InitializeFieldNames(_Database.FieldNames)
    End Sub
#End Region

#Region "Persistence"
    ''' <summary>
    ''' Writes the same keys the stream constructor reads. The Database reference, FieldNames and
    ''' the feature class are not stored; on load they come from the caller.
    ''' </summary>
    Public Sub Save(ByVal pstm As ESRI.ArcGIS.esriSystem.IStream, ByVal fClearDirty As Integer)
        Dim persistStream As IPersistStream
        Dim propSet As IPropertySet2 = New PropertySetClass
        propSet.SetProperty("GUID", Me._GUID)
        propSet.SetProperty("QryID", _QryID)
        propSet.SetProperty("PrjID", _PrjID)
        propSet.SetProperty("PrjName", _PrjName)
        propSet.SetProperty("Type", _Desc)
        propSet.SetProperty("Desc", _QryDesc.ToString)
        propSet.SetProperty("ID", _ID)
        propSet.SetProperty("Name", _Name)
        propSet.SetProperty("Owner", _Owner)
        propSet.SetProperty("SQL", _SQL)
        propSet.SetProperty("State", _State)
        propSet.SetProperty("SRef", _SpatialReference)
        persistStream = CType(propSet, IPersistStream)
        persistStream.Save(pstm, fClearDirty)
    End Sub

    ''' <summary>
    ''' Copies each role-to-column entry into this query's own dictionary, so later changes to the
    ''' database's dictionary do not reach it. Add throws on a duplicate key, so this must run only
    ''' once per object.
    ''' </summary>
    Private Sub InitializeFieldNames(ByRef aFieldNames As Dictionary(Of GeODinDatabase.EnumFieldName, String))
        For Each fieldName In aFieldNames
            FieldNames.Add(fieldName.Key, fieldName.Value)
        Next
    End Sub
#End Region

#Region " Properties - Queries"
    Private _GUID As String
    ''' <summary>
    ''' -1 means "no QryID"; SetQryID assigns 0..4095 only while the query is atMXD.
    ''' </summary>
    Private _QryID As Integer = -1

    Private _PrjID As String
    Private _PrjName As String
    Private _QryDesc As EnumDesc
    Private _ID As Integer
    Private _Desc As String
    Private _Name As String
    Private _Owner As String
    Private _SQL As String
    ''' <summary>
    ''' Maps a field role to its column name in the SQL result; FClassUpdate reads the coordinates
    ''' through it and SqlRequiredFieldChecker tests each entry.
    ''' </summary>
    Friend FieldNames As New Dictionary(Of GeODinDatabase.EnumFieldName, String)
#End Region

#Region "Properties - TreeView"
    ''' <summary>
    ''' Maps each SQL column name to its field name in the feature class after FieldChecker
    ''' validation. FClassUpdate copies values through it, so it must match the class built last.
    ''' </summary>
    Private _ValidatedFldNames As New Dictionary(Of String, String)

    Private _State As EnumState
    Private _Database As GeODinDatabase
    Public ReadOnly Property GUID() As String
        Get
            GUID = Me._GUID
        End Get
    End Property
    Public ReadOnly Property QryID() As Integer
        Get
            Return _QryID
        End Get
    End Property

    Public ReadOnly Property QryName() As String
        Get
            ' The class name is "an", the database's XtnID as three hex digits, and the GUID
            ' without hyphens (32 hex characters); XtnID 5 gives "an005" followed by the GUID
            ' digits. The name stays fixed for the object's life, so a leftover dataset can be
            ' found by name.
            Return "an" & Database.XtnID.ToString("X3") & Me.GUID.Replace("-", "")
        End Get
    End Property
    Public ReadOnly Property PrjName() As String
        Get
            Return _PrjName
        End Get
    End Property


    Public ReadOnly Property QryDesc() As EnumDesc
        Get
            Return _QryDesc
        End Get
    End Property
    Public ReadOnly Property ID() As String
        Get
            ' _ID is returned as a String through implicit conversion.
            Return _ID
        End Get
    End Property
    Public ReadOnly Property State() As EnumState
        Get
            Return Me._State
        End Get
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            ' Only an XtnQuery name can change; empty or equal values are ignored, and for every
            ' other type the setter does nothing.
            Select Case _QryDesc
                Case EnumDesc.XtnQuery
                    If value.Length > 0 And Me._Name <> value Then
                        Me._Name = value
                        SetDirty()
                    End If
                Case EnumDesc.LocQuery
                Case EnumDesc.MesQuery
            End Select
        End Set
    End Property
    Public ReadOnly Property Desc() As String
        Get
            Return _Desc
        End Get
    End Property
    ''' <summary>
    ''' Die SQL-NearbyTemplate zu jedem XtnQuery welches beim Speichern gespeichert wird
    ''' </summary>
    Public Property SQL() As String
        Get
            Return _SQL
        End Get
        Set(ByVal value As String)
            ' Only XtnQuery accepts new SQL. A changed text marks the database dirty for atMXD
            ' queries and rebuilds an existing feature class, since the result columns may differ.
            Select Case _QryDesc
                Case EnumDesc.XtnQuery
                    If value.Length > 0 And Me._SQL <> value Then
                        Me._SQL = value
                        SetDirty()
                        If Me._State And EnumState.FClassExists Then FClassUpdate()
                    End If
                Case EnumDesc.LocQuery
                Case EnumDesc.MesQuery
            End Select
        End Set
    End Property

    Private _SpatialReference As ISpatialReference
    Public Property SpatialReference() As ISpatialReference
        Get
            ' Without its own spatial reference the query uses the database's; HasSpatialReference
            ' tells the two cases apart.
            If _SpatialReference Is Nothing Then
                Return Me._Database.SpatialReference
            Else
                Return Me._SpatialReference
            End If
        End Get
        Set(ByVal value As ISpatialReference)
            Dim mxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = gGeODin.Application.Document
            ' Assigning Nothing while the query has its own reference clears that reference, so
            ' the database default applies again. A value equal in content to the current one ends
            ' the setter without work.
            If value Is Nothing AndAlso Not _SpatialReference Is Nothing Then
                'Nothing
            ElseIf Fg.ArcObjectsLib.CompareSpatialReferences(value, _SpatialReference) Then
                Exit Property
            End If
            Dim OldSpatialReference As ISpatialReference
            OldSpatialReference = Me._SpatialReference
            ' Stored as a clone, so later changes to the caller's object do not reach the query.
            Me._SpatialReference = Fg.ArcObjectsLib.CloneMe(value)
            Try
                ' Rebuilds the feature class in the new reference. On failure the old reference is
                ' restored before the exception goes on, so the query keeps the reference its
                ' existing class was built with.
                SpatialReferenceUpdate()
            Catch ex As Exception
                Me._SpatialReference = OldSpatialReference
                Throw ex
            End Try
            ' Redraws only when a class exists, since otherwise nothing on the map changed.
            If Not _aoFClass Is Nothing Then
                mxDoc.ActiveView.Refresh()
            End If
        End Set
    End Property
    Public ReadOnly Property HasSpatialReference() As Boolean
        Get
            Return Not (_SpatialReference Is Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Scans every map of the document on each read, skipping maps without layers; Layers(uid,
    ''' True) also walks into group layers. A layer is taken when one of its extensions is a
    ''' property set whose XtnID equals this extension's ID and whose GUID equals the query's;
    ''' extensions of other kinds throw and are skipped. The result lists layers map by map, in
    ''' document order.
    ''' </summary>
    Public ReadOnly Property MapLyrRefCollection() As List(Of MapLyrReference)
        Get
            Dim lyrMapRefList As New List(Of MapLyrReference)
            Dim geodinLyrUID As New UIDClass
            geodinLyrUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
            Dim mxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument = gGeODin.Application.Document
            For i = 0 To mxDoc.Maps.Count - 1
                If Not mxDoc.Maps(i).LayerCount > 0 Then Continue For
                Dim lyrEnum As IEnumLayer = mxDoc.Maps(i).Layers(geodinLyrUID, True)
                Dim MapLyr As ILayer2 = lyrEnum.Next
                While (Not MapLyr Is Nothing)
                    Dim lyrXtns = TryCast(MapLyr, ILayerExtensions)
                    Dim lyrXtnPropSet As IPropertySet2
                    For ii = 0 To lyrXtns.ExtensionCount - 1
                        Try
                            lyrXtnPropSet = lyrXtns.Extension(ii)
                            ' Both tags come from GetLayerExtension, attached when CreateFLayer
                            ' builds the layer.
                            If lyrXtnPropSet.GetProperty("XtnID") = Me.XtnID And lyrXtnPropSet.GetProperty("GUID") = Me.GUID Then
                                lyrMapRefList.Add(New MapLyrReference(mxDoc.Maps(i), MapLyr))
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                    MapLyr = lyrEnum.Next
                End While
            Next
            Return lyrMapRefList
        End Get
    End Property
    ''' <summary>
    ''' Text form of the extension's UID, written into every layer tag by GetLayerExtension and
    ''' compared by all the layer lookups.
    ''' </summary>
    Private ReadOnly Property XtnID() As String
        Get
            Dim xtnGUID = CType(GeODinBase.Item.ExtensionUID, IUID).Value.ToString
            Return xtnGUID
        End Get
    End Property
#End Region

#Region " Functions - Query"


    ''' <summary>
    ''' Takes the identity and listing fields of a freshly read row. GUID, QryID, SQL, spatial
    ''' reference and existing flags stay as they were, and the FClassUpdate bit is added.
    ''' </summary>
    Friend Sub update(ByRef aUpdateQuery As GeODinQuery)
        _PrjID = aUpdateQuery._PrjID
        _PrjName = aUpdateQuery._PrjName
        _QryDesc = aUpdateQuery._QryDesc
        _ID = aUpdateQuery._ID
        _Name = aUpdateQuery._Name
        _Owner = aUpdateQuery._Owner
        Me._State = Me._State Or EnumState.FClassUpdate
    End Sub
    ''' <summary>
    ''' Alle Objekte die zu dieser Query gehören werden gelöscht und die QueryDefinition aus der Datenbank entfernt (nur XtnQuery)
    ''' </summary>
    Public Sub Remove()
        ' Layers go first, while the class still exists, and then the class itself. XtnGroup and
        ' XtnQuery leave the list; every other type stays listed but loses atMXD, which also sets
        ' QryID to -1. Database.SetDirty is called directly because the query may no longer be
        ' atMXD, and the query's own SetDirty would then do nothing.
        RemoveFLayers()
        FClassDelete()
        If Me.QryDesc = EnumDesc.XtnGroup Or Me.QryDesc = EnumDesc.XtnQuery Then
            Database.Queries.Remove(Me)
        Else
            ' ResetState(atMXD) on an atMXD query calls FClassDelete a second time; if the first
            ' delete worked, that call only tries to open the name and finds nothing.
            ResetState(GeODinQuery.EnumState.atMXD)
        End If
        Database.SetDirty()
    End Sub
    ''' <summary>
    ''' Den neuen Status zurückgeben
    ''' </summary>
    ''' <param name="aState"></param>
    Public Sub SetState(ByVal aState As EnumState)
        ' Only the four flag bits pass the mask. When atMXD is newly set, a QryID is assigned and
        ' the bits are set before SetDirty, which needs atMXD to mark the database. Example: from
        ' State 0, SetState(atMXD) picks a QryID, sets State to 2 and marks the database; a second
        ' call only repeats the Or.
        Dim newState = aState And EnumState.toSet
        If (newState And EnumState.atMXD) AndAlso (_State And EnumState.atMXD) = 0 Then
            SetQryID(EnumState.atMXD)
            Me._State = Me._State Or newState
            SetDirty()
        End If
        Me._State = Me._State Or newState
    End Sub
    ''' <summary>
    ''' Den Status zurücknehmen
    ''' </summary>
    ''' <param name="aState"></param>
    Public Sub ResetState(ByVal aState As EnumState)
        ' When an atMXD query loses atMXD, its class is deleted and QryID returns to -1. SetDirty
        ' runs while the bit is still set, so the database is marked, and the bit is cleared only
        ' afterwards. Dropping FClassExists alone just clears that bit.
        Dim dropState = aState And EnumState.toSet
        If (dropState And EnumState.atMXD) AndAlso (_State And EnumState.atMXD) Then
            FClassDelete()
            ' Not atMXD has the atMXD bit clear, so SetQryID takes its else branch and stores -1.
            SetQryID(Not EnumState.atMXD)
            SetDirty()
        End If
        Me._State = Me._State And Not dropState
    End Sub
    ''' <summary>
    ''' Setzt das GDB-Flag wenn es sich um ein MXD-Objekt
    ''' </summary>
    Public Sub SetDirty()
        ' Changes to queries outside the MXD never mark the database dirty.
        If (Me._State And EnumState.atMXD) Then Me._Database.SetDirty()
    End Sub
    ''' <summary>
    ''' Die Kollectionsinterne ID-Schlüssel ermitteln (nie getunt etca...)
    ''' </summary>
    Private Sub SetQryID(ByVal aState As EnumState)
        ' Picks a QryID in 0..4095 for an atMXD state, otherwise -1. It tries one above the
        ' current maximum, then one below the current minimum, then the first free value in
        ' between.
        Const iMIN = 0
        Const iMAX = &HFFF
        Const NOT_SET = iMIN - 1

        Dim aID As Integer = NOT_SET
        If aState And EnumState.atMXD Then
            If aID = NOT_SET Then
                ' Unset IDs count as -1 and an empty list gives -1, so the first ID is 0; IDs {0,
                ' 1, 5} give 6. If 4095 is taken, the result 4096 is over the limit and the next
                ' step runs.
                aID = _Database.Queries.Select(Function(db) CInt(IIf(db.QryID = NOT_SET, iMIN - 1, db.QryID))).DefaultIfEmpty(iMIN - 1).Max() + 1
                If aID > iMAX Then aID = NOT_SET
            End If
            If aID = NOT_SET Then
                ' Unset IDs count as 4096 here. With 4095 taken, IDs {3, ..., 4095} give 2; if 0
                ' is also taken, the result -1 is below the limit. The list cannot be empty at
                ' this point, since the first step only fails when some query holds 4095.
                aID = _Database.Queries.Min(Function(db) IIf(db.QryID = NOT_SET, iMAX + 1, db.QryID)) - 1
                If aID < iMIN Then aID = NOT_SET
            End If
            If aID = NOT_SET Then
                ' Both 0 and 4095 are taken when this loop runs, so searching 1..4094 suffices; n
                ' copies i so the lambda sees this iteration's value. If every ID is in use, QryID
                ' stays -1.
                For i = iMIN + 1 To iMAX - 1
                    Dim n = i
                    If _Database.Queries.FindIndex(Function(db) db.QryID = n) = -1 Then
                        aID = i
                        Exit For
                    End If
                Next
            End If
        Else
            aID = NOT_SET
        End If
        _QryID = aID
    End Sub
#End Region

#Region " Query - FeatureClass helper"
    ''' <summary>
    ''' The feature class held for the query; Nothing while none is open, even if a dataset named
    ''' QryName exists in the workspace.
    ''' </summary>
    Private _aoFClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
    ''' <summary>
    ''' Set by FClassUpdate when it fails. SpatialReferenceUpdate reads it, because FClassUpdate
    ''' reports its errors itself and does not throw.
    ''' </summary>
    Private _FClassUpdateFailed As Boolean


    ''' <summary>
    ''' Überprüfen ob alle Query FeatureClasses erstellt werden können
    ''' </summary>
    Public Sub validate()
        '
        ' Überprüfen ob die tabelle gelöscht werden können 
        ' und die spalten der aktuellen schemainformation entsprechen
        '
        Try
            ' Rebuilds the class in full only for queries flagged FClassExists, then points each
            ' tagged layer at it; any exception ends the method silently.
            If State And EnumState.FClassExists Then Me.FClassUpdate()
            '
            ' FClasse zuweisen
            '
            If Not _aoFClass Is Nothing Then
                For Each MapLyrRef In Me.MapLyrRefCollection
                    MapLyrRef.SetDataSource(_aoFClass)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Query - FeatureClass"
    ''' <summary>
    ''' Konvert Task description
    ''' </summary>
    ''' <param name="aDescString"></param>
    Private Function convertStringToDesc(ByVal aDescString As String) As EnumDesc
        ' Matching ignores case through ToUpper. Only the eight Loc, Mes and Xtn group, type and
        ' query names are known, so "LocClass", "None" or any other text gives Unknown, and a
        ' Nothing argument throws on ToUpper.
        Select Case aDescString.ToUpper
            Case "LOCGROUP"
                Return EnumDesc.LocGroup
            Case "LOCGTYPE"
                Return EnumDesc.LocGType
            Case "LOCQUERY"
                Return EnumDesc.LocQuery
            Case "MESGROUP"
                Return EnumDesc.MesGroup
            Case "MESGTYPE"
                Return EnumDesc.MesGType
            Case "MESQUERY"
                Return EnumDesc.MesQuery
            Case "XTNGROUP"
                Return EnumDesc.XtnGroup
            Case "XTNQUERY"
                Return EnumDesc.XtnQuery
            Case Else
                Return EnumDesc.Unknown
        End Select
    End Function

#Region "Query - FeatureClass field checker"
    ''' <summary>
    ''' Überprüfen ob die Spalten einer Query erstellt werden können
    ''' </summary>
    Private Function SqlRequiredFieldType(ByVal aFieldDesc As GeODinDatabase.EnumFieldName, ByVal aSqlType As Object) As Boolean
        ' aSqlType is the column's DataType from the schema table. Its type code picks one
        ' field-type flag that must be set in the role value aFieldDesc, where a nonzero And
        ' result becomes True. Empty, DBNull and Boolean columns fall through to False.
        Select Case System.Type.GetTypeCode(aSqlType)
            Case TypeCode.Empty
            Case TypeCode.Object
                Return (aFieldDesc And GeODinDatabase.EnumFieldType.FieldTypeBlob)
            Case TypeCode.DBNull
            Case TypeCode.Boolean
            Case TypeCode.SByte, TypeCode.Byte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                Return (aFieldDesc And GeODinDatabase.EnumFieldType.FieldTypeInteger)
            Case TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                Return (aFieldDesc And GeODinDatabase.EnumFieldType.FieldTypeDouble)
            Case TypeCode.DateTime
                Return (aFieldDesc And GeODinDatabase.EnumFieldType.FieldTypeDate)
            Case TypeCode.Char, TypeCode.String
                Return (aFieldDesc And GeODinDatabase.EnumFieldType.FieldTypeString)
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Runs the SQL with SingleRow to read its schema, then checks each required role column for
    ''' presence and type. The messages chain: each resource term gets a line break as {0} and the
    ''' text so far as {1}. DialogResult.None marks a failure inside the loop; after any failure the
    ''' full text is shown and Retry is returned, otherwise the result is OK.
    ''' </summary>
    Friend Function SqlRequiredFieldChecker(ByVal aSql As String) As DialogResult
        Dim dt As DataTable
        Dim sErrName As String = Nothing
        SqlRequiredFieldChecker = DialogResult.OK

        Using dbCMD = _Database.createDBCommand(aSql)
            Using dbReader = dbCMD.ExecuteReader(CommandBehavior.SingleRow)
                dt = dbReader.GetSchemaTable
            End Using
        End Using

        For Each cfield In Me.FieldNames
            Dim fieldRow As DataRow
            Dim RowCount As Integer
            For Each fieldRow In dt.Rows
                RowCount = System.Type.GetTypeCode(fieldRow.Item("DataType"))
                ' Stops at the matching column. Without a match, fieldRow is left on the last row,
                ' and the test below then reports the column as missing.
                If cfield.Value = fieldRow("ColumnName") Then Exit For
            Next

            If cfield.Value <> fieldRow("ColumnName") Then
                sErrName = String.Format(gGeODin.GetResTerm("qryRequiredFieldChecker_ErrName"), vbCrLf, sErrName, cfield.Value)
                SqlRequiredFieldChecker = DialogResult.None
            ElseIf Not SqlRequiredFieldType(cfield.Key, fieldRow.Item("DataType")) Then
                sErrName = String.Format(gGeODin.GetResTerm("qryRequiredFieldChecker_ErrType"), vbCrLf, sErrName, cfield.Value, fieldRow.Item("DataType"))
                SqlRequiredFieldChecker = DialogResult.None
            Else
                sErrName = String.Format(gGeODin.GetResTerm("qryRequiredFieldChecker_Ok"), vbCrLf, sErrName, cfield.Value)
            End If

        Next
        If SqlRequiredFieldChecker <> DialogResult.OK Then
            sErrName = String.Format(gGeODin.GetResTerm("qryRequiredFieldChecker_Err"), vbCrLf, sErrName)
            MsgBox(sErrName, MsgBoxStyle.Critical, gGeODin.GetResTitle("qryDlgTitle_SqlError", ""))
            Return DialogResult.Retry
        End If
    End Function
#End Region
    ''' <summary>
    ''' Erstellt einen LayerExtension für einen geODinLayer
    ''' </summary>
    ''' <remarks>
    '''  mxdEnvironment = The MXD LayerExtension Version
    '''  exportClass = the class name used on all ESRI light object(version independedet)
    '''  LayerGUID = Unique GUID for the Location or Message-Info as FLayerID
    ''' </remarks>
    Private Function GetLayerExtension() As IPropertySet2
        ' Builds the tag stored with each layer: XtnID ties the layer to this extension, GUID to
        ' the query and DBID to the database. MapLyrRefCollection, GetQryFromFLayer and
        ' GetDbFromFLayer read these keys back.
        Dim xtnPropSet As IPropertySet2 = New PropertySet()
        xtnPropSet.SetProperty("XtnID", Me.XtnID)
        xtnPropSet.SetProperty("GUID", Me.GUID)
        xtnPropSet.SetProperty("DBID", Database.GUID)
        GetLayerExtension = xtnPropSet
    End Function


    ''' <summary>
    ''' Forgets the class without deleting it. The dataset stays in the workspace under QryName, and
    ''' the next FClassCreate without a held class deletes it by that name.
    ''' </summary>
    Public Sub FClassDrop()
        _aoFClass = Nothing
        ResetState(EnumState.FClassExists)
    End Sub
    ''' <summary>
    ''' True when the held class, or a dataset opened by QryName, can be deleted. When no such
    ''' dataset exists, OpenFeatureClass throws and the result is True, since nothing stands in the
    ''' way.
    ''' </summary>
    Public Function FClassCanCreate() As Boolean
        Dim aoWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = gGeODin.Workspace
        Dim aoDatasetXtn As ESRI.ArcGIS.Geodatabase.IDataset
        If Not _aoFClass Is Nothing Then
            aoDatasetXtn = _aoFClass
            Return aoDatasetXtn.CanDelete
        Else
            Try
                aoDatasetXtn = aoWorkspace.OpenFeatureClass(Me.QryName)
                Return aoDatasetXtn.CanDelete
            Catch ex As Exception
            End Try
        End If
        Return True
    End Function
    ''' <summary>
    ''' Löschen der FeatureClass und zurücksetzen der im GDB-Dokument gehaltenen IfeatureClass Reference
    ''' </summary>
    Public Sub FClassDelete()
        ' With a held class: it is deleted, the field mapping and FClassExists are cleared, and
        ' QryID returns to -1; a failed delete is logged and leaves the reference and flags as
        ' they were. Without one: a leftover dataset of the same name is deleted if the workspace
        ' allows it. When no such dataset exists, OpenFeatureClass throws into the bare Catch and
        ' nothing is logged.
        If Not _aoFClass Is Nothing Then
            Try
                Dim aoDataset As ESRI.ArcGIS.Geodatabase.IDataset = _aoFClass
                aoDataset.Delete()
                _aoFClass = Nothing
                _ValidatedFldNames.Clear()
                ResetState(EnumState.FClassExists)
                SetQryID(Not EnumState.atMXD)
            Catch ex As Exception
                gGeODin.Log.Critical(String.Format("GeODinQuery.DeleteFClass:: Unable to delete dataset {0}", Me.QryName), ex.Message, ex.StackTrace)
            End Try
        Else
            Try
                Dim aoWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = gGeODin.Workspace
                Try
                    Dim aoDataset As ESRI.ArcGIS.Geodatabase.IDataset = aoWorkspace.OpenFeatureClass(Me.QryName)
                    Try
                        If aoDataset.CanDelete Then
                            aoDataset.Delete()
                            gGeODin.Log.Warning(String.Format("GeODinQuery.DeleteFClass:: Dataset {0} was deleted", Me.QryName))
                        Else
                            gGeODin.Log.Critical(String.Format("GeODinQuery.DeleteFClass:: Dataset {0} exists, but can't be deleted", Me.QryName))
                        End If
                    Catch ex As Exception
                        gGeODin.Log.Critical(String.Format("GeODinQuery.DeleteFClass:: Error on deleting dataset {0}", Me.QryName), ex.Message, ex.StackTrace)
                    End Try
                Catch
                End Try
            Catch ex As Exception
                gGeODin.Log.Critical(String.Format("GeODinQuery.DeleteFClass:: Error on deleting dataset {0}", Me.QryName), ex.Message, ex.StackTrace)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Erstellen einer neuen Feature-Class aus der Struktue der aktuell validierten SQl-Field-Names
    ''' </summary>
    Public Sub FClassCreate()
        ' Without a held class, any leftover of the same name is deleted and a class is made with
        ' only the required fields and a Z-aware point SHAPE in the query's spatial reference.
        ' With a held class, all rows are deleted and every removable field is dropped, leaving an
        ' empty shell for FClassAlter to fill. Errors are logged and rethrown.
        If _aoFClass Is Nothing Then
            Try
                FClassDelete()
                _ValidatedFldNames.Clear()
                Dim aoWorkspace As IWorkspace = gGeODin.GetWorkspace()
                Dim aoGeometryDefEdit As IGeometryDefEdit
                Dim aoGeometryDef As New GeometryDefClass
                aoGeometryDefEdit = aoGeometryDef
                With aoGeometryDefEdit
                    .HasZ = True
                    .GeometryType = esriGeometryType.esriGeometryPoint
                    .SpatialReference = Me.SpatialReference
                    ' One spatial index grid, of size 1000.
                    .GridCount = 1
                    .GridSize(0) = 1000
                End With
                Dim aoShapeField As ESRI.ArcGIS.Geodatabase.IField
                Dim aoFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
                aoShapeField = New ESRI.ArcGIS.Geodatabase.FieldClass
                aoFieldEdit = aoShapeField
                aoFieldEdit.Name = "SHAPE"
                aoFieldEdit.Type = esriFieldType.esriFieldTypeGeometry
                aoFieldEdit.GeometryDef = aoGeometryDef
                ' No extra fields are passed, so the new class holds only the required fields.
                _aoFClass = funcCreateGDBFeatureClass(aoWorkspace, Nothing, Me.QryName, aoShapeField, Nothing, Nothing, Nothing, "")
                SetState(EnumState.FClassExists)
            Catch ex As Exception
                gGeODin.Log.Critical(String.Format("FeatureClass {0} der Query {1} konnte nicht erstellt werden", Me.QryName, Me.Name), ex.Message, ex.StackTrace)
                Throw ex
            End Try
        Else
            Try
                Dim aoTable As ESRI.ArcGIS.Geodatabase.ITable = _aoFClass
                ' A Nothing filter selects every row, so the class is emptied.
                aoTable.DeleteSearchedRows(Nothing)
                aoTable = Nothing
                Dim aoClass As ESRI.ArcGIS.Geodatabase.IClass = _aoFClass
                With aoClass.Fields
                    ' Walks down from the last index, so a removed field does not shift the
                    ' positions still to be visited.
                    For i = .FieldCount - 1 To 0 Step -1
                        Dim aoField = .Field(i)
                        Try
                            aoClass.DeleteField(aoField)
                        Catch ex As Runtime.InteropServices.COMException
                            ' Only this COM error code is accepted, and it is logged as a required
                            ' field that stays; any other error aborts the strip.
                            If ex.ErrorCode = -2147219877 Then
                                gGeODin.Log.Information(String.Format("GeODinQuery.CreateDClass:: Required Field {0} of FClass {1} was not deleted!", aoField.Name, Me.QryName))
                            Else
                                Throw ex
                            End If
                        End Try
                    Next
                End With
            Catch ex As Exception
                gGeODin.Log.Critical(String.Format("FeatureClass {0} der Query {1} konnte nicht geändert werden", Me.QryName, Me.Name), ex.Message, ex.StackTrace)
                Throw ex
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Gives the class the columns of the current SQL result. FClassCreate supplies an empty class
    ''' or an emptied shell, the schema is read by running the SQL, and each column becomes a field.
    ''' FieldChecker may rename names the workspace does not accept; the mapping then points each
    ''' column at its checked name, and the checked fields are added to the class.
    ''' </summary>
    Public Sub FClassAlter()
        FClassCreate()
        _ValidatedFldNames.Clear()

        Dim aoFields As ESRI.ArcGIS.Geodatabase.Fields = New ESRI.ArcGIS.Geodatabase.Fields
        Dim aoFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
        aoFieldsEdit = aoFields
        '
        ' Die Datenfelder der aktuellen SQL-Abfrage des Querys ermitteln 
        ' und Datenstruktur der Featureclass entsprechen angleichen (nach fieldName)
        '
        Using dbCMD = _Database.createDBCommand(_SQL)
            Using dbReader = dbCMD.ExecuteReader
                For Each row As DataRow In dbReader.GetSchemaTable.Rows

                    Dim aoFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
                    aoFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                    With aoFieldEdit
                        .Length = CType(row.Item("ColumnSize"), Integer)
                        .Name = CType(row("ColumnName"), String)
                        ' The alias replaces '.' with '_', so "LOC.NAME" gets the alias
                        ' "LOC_NAME", while the field name keeps the raw column name until
                        ' FieldChecker runs.
                        .AliasName = Microsoft.VisualBasic.Replace(CType(row.Item("ColumnName"), String), ".", "_")
                        ' Only five .NET types are mapped; any other type, e.g. Int64, Int16 or
                        ' Boolean, becomes an integer field.
                        Select Case row.Item("DataType").ToString
                            Case "System.Int32"
                                .Type = esriFieldType.esriFieldTypeInteger
                            Case "System.String"
                                .Type = esriFieldType.esriFieldTypeString
                            Case "System.Double"
                                .Type = esriFieldType.esriFieldTypeDouble
                            Case "System.Decimal"
                                .Type = esriFieldType.esriFieldTypeDouble
                            Case "System.DateTime"
                                .Type = esriFieldType.esriFieldTypeDate
                            Case Else
                                .Type = esriFieldType.esriFieldTypeInteger

                        End Select
                    End With
                    aoFieldsEdit.AddField(aoFieldEdit)
                    Dim aoField As ESRI.ArcGIS.Geodatabase.IField
                    aoField = aoFieldEdit
                    ' A column name that appears twice throws here, since Dictionary.Add rejects
                    ' duplicate keys.
                    _ValidatedFldNames.Add(CType(row.Item("ColumnName"), String), aoField.Name)
                Next
            End Using
        End Using
        '
        ' Aktuellstes FLD-Strukturibid setzen
        '
        Dim aoFieldChecker As ESRI.ArcGIS.Geodatabase.IFieldChecker = New ESRI.ArcGIS.Geodatabase.FieldChecker
        Dim aoEnumFieldError As ESRI.ArcGIS.Geodatabase.IEnumFieldError = Nothing
        Dim aoValidatedFields As ESRI.ArcGIS.Geodatabase.IFields = Nothing

        aoFieldChecker.ValidateWorkspace = gGeODin.GetWorkspace()
        aoFieldChecker.Validate(aoFields, aoEnumFieldError, aoValidatedFields)
        For iFld = 0 To aoFields.FieldCount - 1
            ' Relies on Validate returning the fields in the same order and count. The key is the
            ' raw column name set above, so each entry is overwritten with its checked name.
            _ValidatedFldNames(aoFields.Field(iFld).Name) = aoValidatedFields.Field(iFld).Name
        Next

        Dim aoClass As ESRI.ArcGIS.Geodatabase.IClass = _aoFClass
        Try
            For i = 0 To aoValidatedFields.FieldCount - 1
                ' A failed AddField is logged and rethrown, leaving the class with the fields
                ' added before it.
                aoClass.AddField(aoValidatedFields.Field(i))
            Next
        Catch ex As Exception
            gGeODin.Log.Critical(String.Format("Struktur der FeatureClass {0} (Query {1}) konnte nicht erstellt werden", Me.QryName, Me.Name), ex.Message, ex.StackTrace)
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Detaches all tagged layers and deletes the dataset, but keeps the layers, the state flags
    ''' and QryID, so a following FClassUpdate rebuilds the class and the layers can then be pointed
    ''' at it again. It throws before touching anything when the dataset cannot be deleted.
    ''' </summary>
    Public Sub FClassHide()
        If Not FClassCanCreate() Then Throw New ApplicationException(String.Format("GeODinQuery.FClassHide:: Unable to hide FClass {0} of Query {1}", Me.QryName, Me.Name))
        For Each layerRef In Me.MapLyrRefCollection
            layerRef.SetDataSource(Nothing)
        Next
        If Not _aoFClass Is Nothing Then
            Try
                Dim aoDataset As ESRI.ArcGIS.Geodatabase.IDataset = _aoFClass
                aoDataset.Delete()
                _aoFClass = Nothing
            Catch ex As Exception
                gGeODin.Log.Critical(String.Format("GeODinQuery.DeleteFClass:: Unable to delete dataset {0}", Me.QryName), ex.Message, ex.StackTrace)
            End Try
        Else
            Try
                Dim aoWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = gGeODin.Workspace
                Try
                    Dim aoDataset As ESRI.ArcGIS.Geodatabase.IDataset = aoWorkspace.OpenFeatureClass(Me.QryName)
                    Try
                        If aoDataset.CanDelete Then
                            aoDataset.Delete()
                            gGeODin.Log.Warning(String.Format("GeODinQuery.HideFClass:: Dataset {0} was deleted", Me.QryName))
                        Else
                            gGeODin.Log.Critical(String.Format("GeODinQuery.HideFClass:: Dataset {0} exists, but can't be deleted", Me.QryName))
                        End If
                    Catch ex As Exception
                        gGeODin.Log.Critical(String.Format("GeODinQuery.HideFClass:: Error on deleting dataset {0}", Me.QryName), ex.Message, ex.StackTrace)
                    End Try
                Catch
                End Try
            Catch ex As Exception

                gGeODin.Log.Critical(String.Format("GeODinQuery.HideFClass:: Error on deleting dataset {0}", Me.QryName), ex.Message, ex.StackTrace)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Aktualisieren der Featureclass records (nur Aktualisieren Deletes/Inserts)
    ''' </summary>
    ''' <param name="aOptionFClassAlter">Die aktuelle FeatureClass Feldstruktur muss der Schemainfo des Abfrage Models angeglichen werden -&gt; Alter FClass</param>
    Public Sub FClassUpdate(Optional ByVal aOptionFClassAlter As Boolean = True)
        ' Loads the SQL result into the class as 3D points: the class is first rebuilt (alter) or
        ' only emptied, then each row becomes one feature. aCounterMov counts rows whose point is
        ' left empty. Errors are caught here, shown to the user and reported through
        ' _FClassUpdateFailed, not through an exception.
        Dim aCounterAll As Long = 0
        Dim aCounterMov As Long = 0
        Dim aFc As ESRI.ArcGIS.Geodatabase.IFeatureCursor = Nothing
        _FClassUpdateFailed = False
        Try
            ' Without a held class there is nothing to empty, so the rebuild is forced.
            aOptionFClassAlter = aOptionFClassAlter Or _aoFClass Is Nothing
            If aOptionFClassAlter Then
                FClassAlter()
            Else
                Dim aoTable As ESRI.ArcGIS.Geodatabase.ITable = _aoFClass
                ' Keeps the fields and _ValidatedFldNames from the last rebuild, so the SQL result
                ' columns must be the same as then.
                aoTable.DeleteSearchedRows(Nothing)
            End If
            Using dbCMD = _Database.createDBCommand(_SQL)
                Using dbReader = dbCMD.ExecuteReader
                    Dim ix = _aoFClass.FindField(_aoFClass.ShapeFieldName)
                    ' The XY and Z domains of the shape field's spatial reference bound which
                    ' points are stored.
                    Dim aoSpatialRef = _aoFClass.Fields.Field(ix).GeometryDef.SpatialReference
                    Dim aoFeatureBuffer As ESRI.ArcGIS.Geodatabase.IFeatureBuffer
                    aoFeatureBuffer = _aoFClass.CreateFeatureBuffer
                    ' Insert(True) gives a buffered cursor; the Flush after the loop writes
                    ' whatever is still buffered.
                    aFc = _aoFClass.Insert(True)
                    Dim aoFeature As ESRI.ArcGIS.Geodatabase.IFeature = aoFeatureBuffer

                    Dim aNorth, aSouth, aWest, aEast As Double
                    Dim aBottom, aTop As Double
                    aoSpatialRef.GetDomain(aWest, aEast, aSouth, aNorth)
                    aoSpatialRef.GetZDomain(aBottom, aTop)
                    Dim aVal, aUnd As Double
                    ' The three coordinate columns named in FieldNames must be in the result;
                    ' GetOrdinal throws for a missing one, and the Catch below ends the update.
                    Dim xOrd = dbReader.GetOrdinal(FieldNames(GeODinDatabase.EnumFieldName.CoordX1))
                    Dim yOrd = dbReader.GetOrdinal(FieldNames(GeODinDatabase.EnumFieldName.CoordY1))
                    Dim zOrd = dbReader.GetOrdinal(FieldNames(GeODinDatabase.EnumFieldName.CoordZ1))
                    While dbReader.Read
                        aCounterAll += 1
                        Dim aoPoint = New ESRI.ArcGIS.Geometry.Point
                        Dim aoZAware As IZAware = aoPoint
                        aoZAware.ZAware = True
                        ' A row with a null X, Y or Z gets an empty shape but is still inserted
                        ' with its attributes.
                        If dbReader.IsDBNull(xOrd) Or dbReader.IsDBNull(yOrd) Or dbReader.IsDBNull(zOrd) Then
                            aCounterMov += 1
                            aoPoint.SetEmpty()
                        Else
                            aVal = dbReader.Item(FieldNames(GeODinDatabase.EnumFieldName.CoordX1))
                            aUnd = dbReader.Item(FieldNames(GeODinDatabase.EnumFieldName.CoordY1))
                            ' Points outside the domain are emptied as well: with an X domain of 0
                            ' to 1000, X = 1200 gives an empty point and raises aCounterMov by
                            ' one.
                            If aVal < aWest Or aEast < aVal Or aUnd < aSouth Or aNorth < aUnd Then
                                aCounterMov += 1
                                aoPoint.SetEmpty()
                            Else
                                aVal = dbReader.Item(FieldNames(GeODinDatabase.EnumFieldName.CoordZ1))
                                If aVal < aBottom Or aTop < aVal Then
                                    aCounterMov += 1
                                    aoPoint.SetEmpty()
                                Else
                                    aoPoint.X = dbReader.Item(FieldNames(GeODinDatabase.EnumFieldName.CoordX1))
                                    aoPoint.Y = dbReader.Item(FieldNames(GeODinDatabase.EnumFieldName.CoordY1))
                                    aoPoint.Z = dbReader.Item(FieldNames(GeODinDatabase.EnumFieldName.CoordZ1))
                                End If
                            End If
                        End If
                        aoFeature.Shape = aoPoint
                        ' One buffer serves every row. Each mapped field is assigned on every row,
                        ' nulls included, so no value carries over from the row before.
                        For Each fld As KeyValuePair(Of String, String) In _ValidatedFldNames
                            If IsDBNull(dbReader.Item(fld.Key)) Then
                                aoFeature.Value(aoFeature.Fields.FindField(fld.Value)) = DBNull.Value
                            Else
                                aoFeature.Value(aoFeature.Fields.FindField(fld.Value)) = dbReader.Item(fld.Key)
                            End If
                        Next
                        aFc.InsertFeature(aoFeatureBuffer)
                    End While
                    aFc.Flush()
                End Using
            End Using
            ' The warning appears only on the rebuild path, so RefreshFClasses, which does not
            ' rebuild, inserts rows silently. Three emptied points pick the plural message with
            ' the count 3.
            If aCounterMov > 0 And aOptionFClassAlter Then
                gGeODin.Log.Message = String.Format(gGeODin.GetResTerm(CStr(IIf(aCounterMov = 1, "dlgMsg_Qry_GeomError_1", "dlgMsg_Qry_GeomError_N"))), vbCrLf, aCounterMov)
                gGeODin.Log.Warning(gGeODin.Log.Message)
                MsgBox(gGeODin.Log.Message, MsgBoxStyle.Exclamation, gGeODin.GetResTitle("dlgTitel_Qry_GeomError", ""))
            End If
        Catch ex As Exception
            Dim pName = System.Reflection.MethodBase.GetCurrentMethod.Name
            _FClassUpdateFailed = True
            gGeODin.Log.Message = String.Format(gGeODin.GetResTerm("dlgMsg_Com_CriticalError"), vbCrLf, System.Reflection.MethodBase.GetCurrentMethod.Name)
            gGeODin.Log.Message = String.Format(gGeODin.GetResTerm("dlgMsg_Qry_CriticalError"), vbCrLf, gGeODin.Log.Message, Me.QryDesc.ToString, Me.Name)
            gGeODin.Log.Critical(gGeODin.Log.Message, ex.Message, ex.StackTrace)
            MsgBox(gGeODin.Log.Message, MsgBoxStyle.Critical, gGeODin.GetResTitle("dlgTitel_Com_CriticalError", ""))
        Finally
            ' Releases the insert cursor's COM object fully, also after an error.
            Release(aFc)
        End Try
    End Sub

#End Region

#Region "Query - SpatialReference"
    ''' <summary>
    ''' A spatial reference can change only when the existing class, if there is one, can be
    ''' deleted.
    ''' </summary>
    Public Function SpatialReferenceCanUpdate() As Boolean
        Return FClassCanCreate()
    End Function

    ''' <summary>
    ''' Without a class, only the check runs, and the new reference applies at the next creation.
    ''' With one, the class is deleted (FClassHide) and rebuilt in the new reference. Because
    ''' FClassUpdate does not throw, its failure flag is turned into an exception here, so the
    ''' SpatialReference setter can restore the old value.
    ''' </summary>
    Public Sub SpatialReferenceUpdate()
        If Not SpatialReferenceCanUpdate() Then Throw New ApplicationException(String.Format("Spatial Reference of Query {0} could not be altered", Me.Name))
        If Not _aoFClass Is Nothing Then
            FClassHide()
            FClassUpdate()
            If _FClassUpdateFailed Then Throw New ApplicationException(String.Format("Spatial Reference of Query {0} could not be altered", Me.Name))
            If TypeOf Me.SpatialReference Is IUnknownCoordinateSystem Then
                MsgBox("UnknownCoordinateSystem", MsgBoxStyle.Exclamation, gGeODin.GetResTitle("", "Add FeatureLayer"))
            End If
            Dim MapRefr As IMap = Nothing
            For Each maplyrref In Me.MapLyrRefCollection
                ' Each layer gets the new class and reference. The geo-transformation check runs
                ' whenever the map changes, and since the collection lists layers map by map, each
                ' map is checked once.
                maplyrref.FeatureLayer.FeatureClass = _aoFClass
                maplyrref.Layer.SpatialReference = Me.SpatialReference
                If (MapRefr Is Nothing) OrElse Not MapRefr Is maplyrref.Map Then
                    Fg.ArcObjectsLib.CheckGeoTransformation(maplyrref.Map, maplyrref.Layer)
                    MapRefr = maplyrref.Map
                End If
            Next
        End If
    End Sub
#End Region

#Region "Query - FLayer"
    Private Sub DlgHelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        ' Opens the contents page of the help file, as a file URL built from the path the
        ' resources give.
        System.Windows.Forms.Help.ShowHelp(Nothing, String.Format("file://{0}", gGeODin.GetResHelp()), HelpNavigator.TableOfContents)
    End Sub
    ''' <summary>
    ''' Erstellt eine FeatureClass anhand der Schemainformationen der Database.Sql-Abfrage
    ''' </summary>
    Public Sub AlterFClass_FST()
        ' The first call makes sure a class exists, creating one if none is held; the second, now
        ' with a held class, empties it and drops its removable fields.
        FClassCreate()
        FClassCreate()
        ' The stripped class is dropped so the class below is created with the query columns.
        Dim oOldDataset As ESRI.ArcGIS.Geodatabase.IDataset = _aoFClass
        oOldDataset.Delete()
        _aoFClass = Nothing
        Dim oField As ESRI.ArcGIS.Geodatabase.IField
        Dim oFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim oFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
        Dim oGeometryDef As ESRI.ArcGIS.Geodatabase.IGeometryDef
        Dim oGeometryDefEdit As ESRI.ArcGIS.Geodatabase.IGeometryDefEdit
        Dim oShapeField As ESRI.ArcGIS.Geodatabase.IField
        Dim oFieldEdit As ESRI.ArcGIS.Geodatabase.IFieldEdit
        Dim oWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
        Using dbCMD As IDbCommand = _Database.createDBCommand(_SQL)
            Using dbReader As IDataReader = dbCMD.ExecuteReader
                ' The mapping is rebuilt here, with each column mapped to its own name.
                _ValidatedFldNames.Clear()
                oWorkspace = gGeODin.GetWorkspace
                oGeometryDef = New ESRI.ArcGIS.Geodatabase.GeometryDefClass
                oGeometryDefEdit = oGeometryDef
                With oGeometryDefEdit
                    .HasZ = True
                    .GeometryType = esriGeometryType.esriGeometryPoint
                    .SpatialReference = Me.SpatialReference
                    .GridCount = 1
                    .GridSize(0) = 1000
                End With
                oShapeField = New ESRI.ArcGIS.Geodatabase.FieldClass
                oFieldEdit = oShapeField
                oFieldEdit.Name = "SHAPE"
                oFieldEdit.Type = esriFieldType.esriFieldTypeGeometry
                oFieldEdit.GeometryDef = oGeometryDef
                oFields = New ESRI.ArcGIS.Geodatabase.Fields
                oFieldsEdit = New ESRI.ArcGIS.Geodatabase.Fields
                oFieldsEdit = oFields
                For Each row As DataRow In dbReader.GetSchemaTable.Rows

                    oField = New ESRI.ArcGIS.Geodatabase.FieldClass
                    oFieldEdit = oField
                    With oFieldEdit
                        .Length = CType(row.Item("ColumnSize"), Integer)
                        .Name = CType(row.Item("ColumnName"), String)
                        .AliasName = Microsoft.VisualBasic.Replace(CType(row.Item("ColumnName"), String), ".", "_")
                        Select Case row.Item("DataType").ToString
                            Case "System.Int32"
                                .Type = esriFieldType.esriFieldTypeInteger
                            Case "System.String"
                                .Type = esriFieldType.esriFieldTypeString
                            Case "System.Double"
                                .Type = esriFieldType.esriFieldTypeDouble
                            Case "System.Decimal"
                                .Type = esriFieldType.esriFieldTypeDouble
                            Case "System.DateTime"
                                .Type = esriFieldType.esriFieldTypeDate
                            Case Else
                                .Type = esriFieldType.esriFieldTypeInteger

                        End Select
                    End With
                    oFieldsEdit.AddField(oField)
                    _ValidatedFldNames.Add(CType(row.Item("ColumnName"), String), CType(oField, ESRI.ArcGIS.Geodatabase.IField).Name)
                Next

                Try
                    ' funcCreateGDBFeatureClass adds these fields to the required ones; the
                    ' stripped class was deleted above, so its name check finds no dataset and a
                    ' new class is created.
                    _aoFClass = funcCreateGDBFeatureClass(oWorkspace, Nothing, Me.QryName, oShapeField, oFields, Nothing, Nothing, "")
                    SetState(EnumState.FClassExists)
                Catch ex As Exception
                    gGeODin.Log.Critical(String.Format("FeatureClass {0} der Query {1} konnte nicht erstellt werden", Me.QryName, Me.Name), ex.Message, ex.StackTrace)
                    Throw ex
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Erstellt einen FeatureLayer der FeatureClass und fügt ihn der aktuellen Karte hinzu
    ''' </summary>
    Public Sub CreateFLayer()
        ' Needs a built class: without one, the first access fails and the error is only logged.
        ' The layer takes the class's own spatial reference, the tag from GetLayerExtension and a
        ' name from the query and its database or project; it is added to the focus map and
        ' selected in the table of contents.
        Dim aoFeatureLayer As ESRI.ArcGIS.Carto.IFeatureLayer
        Dim aoLayer As ESRI.ArcGIS.Carto.ILayer
        Dim aoLayerExtensions As ESRI.ArcGIS.Carto.ILayerExtensions
        Dim aoMap As ESRI.ArcGIS.Carto.IMap
        Dim mxDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Try
            mxDoc = gGeODin.Application.Document
            aoMap = mxDoc.FocusMap
            ' SpatialReference festlegen
            Dim aoFieldIndex = _aoFClass.FindField(_aoFClass.ShapeFieldName)
            Dim aoSpatialReference = _aoFClass.Fields.Field(aoFieldIndex).GeometryDef.SpatialReference

            ' FeatureLayer erstellen
            aoFeatureLayer = New FeatureLayer
            aoFeatureLayer.FeatureClass = _aoFClass
            aoFeatureLayer.SpatialReference = aoSpatialReference

            aoLayer = aoFeatureLayer
            ' Query "Wells" in the own project of database "Main" becomes "Wells (Main)"; for
            ' another project the project name goes in the brackets.
            aoLayer.Name = String.Format("{0} ({1})", Me.Name, IIf(Me.PrjID = Me.Database.PrjID, Me.Database.Name, Me.PrjName))

            aoLayerExtensions = aoFeatureLayer
            aoLayerExtensions.AddExtension(GetLayerExtension)

            ' For an unknown coordinate system a warning replaces the transformation check, and
            ' the layer is still added.
            If TypeOf aoSpatialReference Is IUnknownCoordinateSystem Then
                MsgBox("UnknownCoordinateSystem", MsgBoxStyle.Exclamation, gGeODin.GetResTitle("", "Add FeatureLayer"))
            Else
                Fg.ArcObjectsLib.CheckGeoTransformation(aoMap, aoLayer)
            End If

            aoMap.AddLayer(aoLayer)
            mxDoc.UpdateContents()
            mxDoc.CurrentContentsView.SelectedItem = aoFeatureLayer
        Catch ex As Exception
            gGeODin.Log.Critical("Fehler beim erstellen des FLayers", ex.Message, ex.StackTrace)
        End Try
    End Sub
    Public Sub RemoveFLayers()
        ' The property is read once, before the loop, so deleting layers does not disturb the
        ' scan.
        For Each layerRef In Me.MapLyrRefCollection
            layerRef.DeleteLayer()
        Next
    End Sub

    ''' <summary>
    ''' Finds the database whose GUID matches the DBID tag of the first extension that carries this
    ''' extension's XtnID; extensions of other kinds throw and are skipped. Throws
    ''' ApplicationException when no database is found.
    ''' </summary>
    Public Shared Function GetDbFromFLayer(ByRef aFLayer As ESRI.ArcGIS.Carto.IFeatureLayer) As GeODinDatabase
        Dim layerXtnPropSet As IPropertySet2
        Dim db As GeODinDatabase = Nothing
        Dim layerXtns = CType(aFLayer, ILayerExtensions)
        For i = 0 To layerXtns.ExtensionCount - 1
            Try
                layerXtnPropSet = layerXtns.Extension(i)
                If layerXtnPropSet.GetProperty("XtnID") = CType(GeODinBase.Item.ExtensionUID, IUID).Value.ToString Then
                    Dim dbId As String = layerXtnPropSet.GetProperty("DBID")
                    db = gGeODin.Databases.Find(Function(d As GeODinDatabase) d.GUID = dbId)
                End If
            Catch ex As Exception
            End Try
            If Not db Is Nothing Then Exit For
        Next
        If db Is Nothing Then Throw New ApplicationException("Kein GeODinLayer")
        Return db
    End Function
    ''' <summary>
    ''' The same scan as GetDbFromFLayer, but the GUID tag is resolved to a query through
    ''' Databases.FindQuery.
    ''' </summary>
    Public Shared Function GetQryFromFLayer(ByRef aFLayer As ESRI.ArcGIS.Carto.IFeatureLayer) As GeODinQuery
        Dim layerXtnPropSet As IPropertySet2
        Dim qry As GeODinQuery = Nothing
        Dim lyrXtns = CType(aFLayer, ILayerExtensions)
        For i = 0 To lyrXtns.ExtensionCount - 1
            Try
                layerXtnPropSet = lyrXtns.Extension(i)
                If layerXtnPropSet.GetProperty("XtnID") = CType(GeODinBase.Item.ExtensionUID, IUID).Value.ToString Then
                    Dim qryGuid As String = layerXtnPropSet.GetProperty("GUID")
                    qry = gGeODin.Databases.FindQuery(qryGuid)
                End If
            Catch ex As Exception
            End Try
            If Not qry Is Nothing Then Exit For
        Next
        If qry Is Nothing Then Throw New ApplicationException("Kein GeODinLayer")
        Return qry
    End Function
#End Region

    ''' <summary>
    ''' Erstellen einer neuen Feature-Class aus der Struktue der aktuell validierten SQl-Field-Names
    ''' </summary>
    Private Function funcCreateGDBFeatureClass(ByVal pWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace, ByVal featureDataset As ESRI.ArcGIS.Geodatabase.IFeatureDataset, ByVal featureClassName As String, ByVal pShapeField As ESRI.ArcGIS.Geodatabase.IField, ByVal extrafields As ESRI.ArcGIS.Geodatabase.IFields, ByVal CLSID As ESRI.ArcGIS.esriSystem.UID, ByVal CLSEXT As ESRI.ArcGIS.esriSystem.UID, ByVal strConfigKeyword As String) As ESRI.ArcGIS.Geodatabase.IFeatureClass
        'Shape will autopopulate with the ShapeType and the shape field name you pass in.
        'If CLSID is nothin it defaults to "esriGeoDatabase.Feature" for CreateObject
        Dim pEnumFieldErr As ESRI.ArcGIS.Geodatabase.IEnumFieldError
        Dim pFeatClass As ESRI.ArcGIS.Geodatabase.IFeatureClass
        Dim pValidatedFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim pWorkspace2 As ESRI.ArcGIS.Geodatabase.IWorkspace2
        Dim pFeatWorkspace As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace
        Dim pFieldChecker As ESRI.ArcGIS.Geodatabase.IFieldChecker
        Dim pFields As ESRI.ArcGIS.Geodatabase.IFields
        Dim lngFieldAdd As Integer
        Dim pObjectClassDescription As ESRI.ArcGIS.Geodatabase.IObjectClassDescription
        Dim shapename As String
        Dim aoFieldsEdit As ESRI.ArcGIS.Geodatabase.IFieldsEdit
        Dim lngField As Integer
        Dim aoField As ESRI.ArcGIS.Geodatabase.IField

        ' Creates or reuses a feature class named featureClassName. An empty name returns Nothing,
        ' and a name already in the workspace returns that class unchanged, whatever its fields.
        pWorkspace2 = TryCast(pWorkspace, ESRI.ArcGIS.Geodatabase.IWorkspace2)
        If featureClassName = "" Then Exit Function
        pFeatWorkspace = pWorkspace
        If Not pWorkspace2 Is Nothing Then
            If pWorkspace2.NameExists(ESRI.ArcGIS.Geodatabase.esriDatasetType.esriDTFeatureClass, featureClassName) Then
                pFeatClass = pFeatWorkspace.OpenFeatureClass(featureClassName)
                funcCreateGDBFeatureClass = pFeatClass
                Exit Function
            End If 'workspace2.nameexists}
        End If 'if not workspace2}
        ' Without a CLSID, the ProgID "esriGeoDatabase.Feature" is used.
        If CLSID Is Nothing Then
            CLSID = New ESRI.ArcGIS.esriSystem.UID
            CLSID.Value = "esriGeoDatabase.Feature"
        End If
        pObjectClassDescription = New ESRI.ArcGIS.Geodatabase.FeatureClassDescription
        ' The required fields come from FeatureClassDescription. The geometry field among them
        ' takes the caller's geometry definition and name, and that name becomes the shape field
        ' name.
        pFields = pObjectClassDescription.RequiredFields
        shapename = ""
        For lngField = 0 To pFields.FieldCount - 1
            If pFields.Field(lngField).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry Then
                aoField = pFields.Field(lngField)
                aoFieldsEdit = pFields
                With CType(pFields.Field(lngField), ESRI.ArcGIS.Geodatabase.IFieldEdit)
                    .GeometryDef = pShapeField.GeometryDef
                    'GeoDef is based on the GeoDef Geoprocessing tools
                    'basically allows you to specify maniupulations for vertical and
                    'horizontal coord systems.
                    .Name = pShapeField.Name
                    'whatever prev name shape was set to
                End With 'fields.field}
                shapename = pFields.Field(lngField).Name
            End If
        Next
        If Not extrafields Is Nothing Then
            Dim aoFieldsEdit2 As ESRI.ArcGIS.Geodatabase.IFieldsEdit
            aoFieldsEdit2 = pFields
            For lngFieldAdd = 0 To extrafields.FieldCount - 1
                ' Object ID and geometry fields in extrafields are skipped, since the required
                ' fields already supply them.
                If Not (extrafields.Field(lngFieldAdd).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID Or _
                   extrafields.Field(lngFieldAdd).Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry) Then
                    aoFieldsEdit2.AddField(extrafields.Field(lngFieldAdd))
                End If 'field.type}
            Next 'ifieldadd}
        End If 'extrafields}
        pFieldChecker = New ESRI.ArcGIS.Geodatabase.FieldChecker
        pEnumFieldErr = Nothing
        pValidatedFields = Nothing
        pFieldChecker.ValidateWorkspace = pWorkspace
        ' The checked fields, which may have been renamed for the workspace, are the ones created.
        pFieldChecker.Validate(pFields, pEnumFieldErr, pValidatedFields)

        ' With a feature dataset the class is created inside it, otherwise at workspace level, in
        ' both cases as simple features.
        If featureDataset Is Nothing Then
            pFeatClass = pFeatWorkspace.CreateFeatureClass(featureClassName, pValidatedFields, CLSID, CLSEXT, esriFeatureType.esriFTSimple, shapename, strConfigKeyword)
        Else
            pFeatClass = featureDataset.CreateFeatureClass(featureClassName, pValidatedFields, CLSID, CLSEXT, esriFeatureType.esriFTSimple, shapename, strConfigKeyword)
        End If
        funcCreateGDBFeatureClass = pFeatClass
    End Function

    Public Sub Release(ByVal comObj As Object)
        ' Calls ReleaseComObject until the count reaches 0, so the runtime wrapper drops all its
        ' references at once; Nothing and non-COM objects are ignored. The object must not be used
        ' afterwards.
        If Not IsNothing(comObj) AndAlso System.Runtime.InteropServices.Marshal.IsComObject(comObj) Then
            Dim refCount As Integer = 0
            Do
                refCount = System.Runtime.InteropServices.Marshal.ReleaseComObject(comObj)
            Loop While refCount > 0
        End If
    End Sub
End Class
