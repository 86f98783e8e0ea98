''' <summary>
''' Represents one project of a database connection as a node of the database tree. It holds the
''' project's identity, a two-bit state and an optional spatial reference that falls back to the
''' database's reference when none is set. Equality, hashing and the = and &lt;&gt; operators go by
''' the ID alone, which lets Collection.update merge a re-read project into the existing entry
''' instead of adding a second one. Expanding the node calls setState(PrjOpen), which raises
''' PrjUnknown, asks the database to re-read this project, then reads the location and measurement
''' GTypes and adds one GeODinQuery per type to the database's shared Queries list unless an equal
''' one exists. GetNode builds the project node with three class child nodes, and the nested
''' Settings class exposes the project to the property dialog, writing spatial reference changes
''' straight through to the project.
''' </summary>
Public Class GeODinProject
    Implements System.IEquatable(Of GeODinProject), IGeODinTreeNode

    ''' <summary>
    ''' Values are combined as bit flags in _State; PrjUnknown and PrjOpen can be set together, and
    ''' 0 means neither.
    ''' </summary>
    Public Enum StateEnum
        '*** bit flags
        PrjUnknown = 2
        PrjOpen = 4
    End Enum 'StateEnum As Integer

#Region "Members"
    Private _ID As String
    Private _NAME As String
    Private _ALIAS As String
    Private _USER As String
    Private _DATE As Date
    Private _PATH As String
    ''' <summary>
    ''' Bit combination of StateEnum; PrjOpen is only ever raised by setState, and update replaces
    ''' only the PrjUnknown bit.
    ''' </summary>
    Private _State As StateEnum

    ''' <summary>
    ''' Owning connection; it supplies the fallback spatial reference, the re-read of project rows
    ''' and GTypes, and the shared Queries list this project adds to.
    ''' </summary>
    Private _Database As GeODinDatabase

    Private _SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
    ''' <summary>
    ''' Kept in step with _SpatialReference by the property setter: True exactly when an own
    ''' reference is stored, so the getter knows whether to fall back to the database.
    ''' </summary>
    Private _HasSpatialReference As Boolean       ' has its own ESRI.SpatialReference

#End Region

#Region "Constructor"
    Sub New(ByRef aDatabase As GeODinDatabase, _
            ByVal aID As String, _
            ByVal aName As String, _
            ByVal aAlias As String, _
            ByVal aUser As String, _
            Optional ByVal aOption As StateEnum = Nothing)
        _ID = aID
        _NAME = aName
        _ALIAS = aAlias
        _USER = aUser
        _DATE = Nothing
        _PATH = ""
        ' Only the PrjUnknown bit of aOption is kept, so a project never starts out open, e.g.
        ' aOption = PrjUnknown Or PrjOpen (6) gives 6 And 2 = 2; the default Nothing gives 0.
        _State = aOption And StateEnum.PrjUnknown

        _Database = aDatabase
    End Sub
#End Region

#Region "Properties"

    Public ReadOnly Property ID() As String
        Get
            Return _ID
        End Get
    End Property

    Public ReadOnly Property Name() As String
        Get
            Return _NAME
        End Get
    End Property

    Public ReadOnly Property State() As StateEnum
        Get
            Return _State
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh list on each read, so a caller can change it without affecting later reads.
    ''' </summary>
    Public ReadOnly Property QryDescList() As List(Of GeODinQuery.EnumDesc)
        Get
            QryDescList = New List(Of GeODinQuery.EnumDesc)
            QryDescList.Add(GeODinQuery.EnumDesc.LocQuery)
            QryDescList.Add(GeODinQuery.EnumDesc.MesQuery)
            QryDescList.Add(GeODinQuery.EnumDesc.XtnQuery)
        End Get
    End Property

    Public Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference
        Get
            ' Without an own reference the database's reference is returned, so a project inherits
            ' its connection's coordinate system.
            If _HasSpatialReference Then Return _SpatialReference
            Return _Database.SpatialReference
        End Get
        Set(ByVal aESRISpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference)
            ' A new value is stored when it clears an existing reference or when the comparison
            ' with the stored one returns False; otherwise the stored object is kept.
            If (aESRISpatialReference Is Nothing AndAlso Not _SpatialReference Is Nothing) _
                OrElse Not Fg.ArcObjectsLib.CompareSpatialReferences(aESRISpatialReference, _SpatialReference) Then
                _SpatialReference = aESRISpatialReference
            End If
            ' Setting Nothing leaves the flag False, which switches the getter back to the
            ' database's reference.
            _HasSpatialReference = Not _SpatialReference Is Nothing
        End Set
    End Property
#End Region

#Region "Public functions"
    ''' <summary>
    ''' Identity is the project ID only; name, user, state and database are not compared.
    ''' </summary>
    Overloads Function Equals(ByVal other As GeODinProject) As Boolean Implements IEquatable(Of GeODinProject).Equals
        If _ID = other._ID Then Return True
        Return False
    End Function

    Overrides Function Equals(ByVal obj As Object) As Boolean
        ' MyBase.Equals(Nothing) is Object's reference comparison, so a Nothing argument gives
        ' False.
        If obj Is Nothing Then
            Return MyBase.Equals(obj)
        Else
            If TypeOf (obj) Is GeODinProject Then Return Equals(CType(obj, GeODinProject))
        End If
        ' Reached only for a non-null argument of another type, which throws instead of returning
        ' False.
        Throw New InvalidCastException("The 'obj' argument is not a GeODinProject object.")
    End Function 'Equals

    Overrides Function GetHashCode() As Integer
        ' Hashes the same ID that Equals compares, so equal projects hash alike in dictionaries
        ' and sets.
        Return _ID.GetHashCode
    End Function 'GetHashCode

    Shared Operator =(ByVal Porject1 As GeODinProject, ByVal Porject2 As GeODinProject) As Boolean
        ' Both operators delegate to Equals, so they compare by ID, not by reference.
        Return Porject1.Equals(Porject2)
    End Operator

    Shared Operator <>(ByVal Porject1 As GeODinProject, ByVal Porject2 As GeODinProject) As Boolean
        Return Not Porject1.Equals(Porject2)
    End Operator

    Public Sub setState(ByVal aState As StateEnum)
        Dim NewPrjState As StateEnum = aState
        ' PrjUnknown cannot be requested by the caller; it is managed here and in update.
        NewPrjState = NewPrjState And Not StateEnum.PrjUnknown

        ' The flag is raised before the re-read; if the re-read passes this project to update, the
        ' incoming PrjUnknown bit replaces it, otherwise it stays set and OnBeforeExpand shows the
        ' exclamation image.
        _State = State Or StateEnum.PrjUnknown
        _Database.ReadDBProjects(_ID)

        ' The Integer result of the And is non-zero exactly when PrjOpen was requested.
        If NewPrjState And StateEnum.PrjOpen Then
            Dim qryClass As GeODinQuery.EnumDesc
            ' Only location and measurement GTypes are read here; each key/value pair becomes one
            ' query, with the key as Desc and the value passed alongside.
            For Each qryClass In New GeODinQuery.EnumDesc() {GeODinQuery.EnumDesc.LocGType, _
                                                GeODinQuery.EnumDesc.MesGType}
                For Each kvp As KeyValuePair(Of String, String) In _
                        _Database.ReadDbGTypes(_ID, qryClass)

                    ' The match on project, descriptor and Desc keeps repeated opens, and the
                    ' later UpdateSubTree call, from adding a duplicate query.
                    If Not _Database.Queries.Exists( _
                                        Function(qry As GeODinQuery) _
                                            (qry.PrjID = Me._ID) _
                                            And (qry.QryDesc = qryClass) _
                                            And (qry.Desc = kvp.Key)) Then
                        ' create GeODinQuery
                        _Database.Queries.Add(New GeODinQuery(_Database, _ID, qryClass, kvp.Key, kvp.Value))

                    End If
                Next
            Next

        End If

        ' The requested bits are ORed in after the queries exist, and bits already set are kept,
        ' e.g. State 2 plus PrjOpen gives 6.
        _State = State Or NewPrjState

    End Sub

    ''' <summary>
    ''' Re-reads the project like setState and then clears the requested bits; PrjUnknown is masked
    ''' out first, so it cannot be cleared here, and no queries are removed.
    ''' </summary>
    Public Sub resetState(ByVal aState As StateEnum)
        Dim NewPrjState As StateEnum = aState
        NewPrjState = NewPrjState And Not StateEnum.PrjUnknown

        _State = State Or StateEnum.PrjUnknown
        _Database.ReadDBProjects(_ID)

        ' e.g. _State 6 and aState PrjOpen: 6 And Not 4 leaves 2.
        _State = _State And Not NewPrjState
    End Sub

    ''' <summary>
    ''' Merges a freshly read copy: ID, name, user, date and path are copied, while the alias,
    ''' database and spatial reference stay as they are.
    ''' </summary>
    Public Sub update(ByRef updPrj As GeODinProject)
        _ID = updPrj._ID
        _NAME = updPrj._NAME
        _USER = updPrj._USER
        _DATE = updPrj._DATE
        _PATH = updPrj._PATH
        ' The own PrjOpen bit survives a re-read while PrjUnknown is taken from the copy, e.g. own
        ' 4 and incoming 2 give 6, own 6 and incoming 0 give 4.
        _State = (_State And Not StateEnum.PrjUnknown) Or (updPrj._State And StateEnum.PrjUnknown)
    End Sub
#End Region

#Region "GeODin overrides"
    Public ReadOnly Property PrjID() As String Implements IGeODinTreeNode.PrjID
        Get
            Return _ID
        End Get
    End Property
    Public ReadOnly Property Database() As GeODinDatabase Implements IGeODinTreeNode.Database
        Get
            Return _Database
        End Get
    End Property

    ''' <summary>
    ''' The same three class descriptors that GetNode adds as child nodes.
    ''' </summary>
    Public ReadOnly Property QrySubTrees() As System.Collections.Generic.IList(Of GeODinQuery.EnumDesc) Implements IGeODinTreeNode.QrySubTrees
        Get
            Return Array.AsReadOnly(New GeODinQuery.EnumDesc() {GeODinQuery.EnumDesc.LocClass, _
                                        GeODinQuery.EnumDesc.MesClass, GeODinQuery.EnumDesc.XtnClass})
        End Get
    End Property

    ' +++++++++ Property Dialog / Page ++++++++++++++++++++++++++++++
    Public Class Settings
        Implements ArcMapClassGeODin.Fg.CPropertyUI.ICPropertySet

        ''' <summary>
        ''' The project being edited; every getter and the SpatialReference setter go straight to
        ''' it.
        ''' </summary>
        Private _ObjTag As GeODinProject
        Private _IsChanged As Boolean
        ''' <summary>
        ''' Stored only in this wrapper; setting it does not change the project's own flag.
        ''' </summary>
        Private _HasSpatialReference As Boolean

#Region " Database Property Page "

        <System.ComponentModel.Category("Database")> _
        <System.ComponentModel.DisplayName("Name")> _
        <System.ComponentModel.Description("Database Connection Name")> _
        Public ReadOnly Property Name() As String
            Get
                Return _ObjTag.Database.Name
            End Get
        End Property

        <System.ComponentModel.Category("Database")> _
        <System.ComponentModel.DisplayName("User")> _
        <System.ComponentModel.Description("Database User")> _
        Public ReadOnly Property DbUsr() As String
            Get
                Return _ObjTag.Database.DbUsr
            End Get
        End Property
#End Region
#Region " GeODin Project Property Page "

        <System.ComponentModel.Category("GeODin")> _
        <System.ComponentModel.DisplayName("Project ID")> _
        <System.ComponentModel.Description("Project ID")> _
        Public ReadOnly Property PrjID() As String
            Get
                Return _ObjTag.ID
            End Get
        End Property

        <System.ComponentModel.Category("GeODin")> _
        <System.ComponentModel.DisplayName("Project Name")> _
        <System.ComponentModel.Description("Project Name")> _
        Public ReadOnly Property PrjName() As String
            Get
                Return _ObjTag.Name
            End Get
        End Property
#End Region
#Region " GeODin Projection Page "

        <System.ComponentModel.Category("Extension")> _
        <System.ComponentModel.DisplayName("SpatialReference")> _
        <System.ComponentModel.Description("ESRI SpatialReference")> _
        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.TypeConverter(GetType(FgSpatialReferenceConverter))> _
        <System.ComponentModel.Editor(GetType(FgSpatialReferenceEditor), _
        GetType(System.Drawing.Design.UITypeEditor))> _
        Public Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference Implements ArcMapClassGeODin.Fg.CPropertyUI.ICPropertySet.SpatialReference ' 'The Projected Coordinate System or the Geographic Coordinate System will be used from the ESRI's SpatialReference
            Get
                Return _ObjTag.SpatialReference
            End Get
            Set(ByVal aESRISpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference)
                ' Goes through the project's setter, so the change takes effect at once rather
                ' than on Apply, and Nothing makes the project fall back to the database's
                ' reference.
                _ObjTag.SpatialReference = aESRISpatialReference ' SpatialReference
            End Set
        End Property

        <System.ComponentModel.Browsable(False)> _
        Public Property HasSpatialReference() As Boolean Implements ArcMapClassGeODin.Fg.CPropertyUI.ICPropertySet.HasSpatialReference ' The Projected Coordinate System or the Geographic Coordinate System will be used from the ESRI's SpatialReference
            Get

                Return _HasSpatialReference
            End Get
            Set(ByVal value As Boolean)
                _HasSpatialReference = value ' HasSpatialReference
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Wraps the project by reference and starts with IsChanged False.
        ''' </summary>
        Public Sub New(ByRef aFromObjcet As GeODinProject)
            _ObjTag = aFromObjcet   ' reference to anyone object
            Refresh()
        End Sub

        <System.ComponentModel.Browsable(True)> _
        Public ReadOnly Property IsChanged() As Boolean Implements ArcMapClassGeODin.Fg.CPropertyUI.ICPropertySet.IsChanged
            Get
                Return _IsChanged
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property ObjTag() As Object Implements ArcMapClassGeODin.Fg.CPropertyUI.ICPropertySet.ObjTag
            Get
                Return _ObjTag
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property ObjTitle() As String Implements ArcMapClassGeODin.Fg.CPropertyUI.ICPropertySet.ObjTitle
            Get
                Return GeODinModule.gGeODin.GetResTitle("prjPropTitle", "")
            End Get
        End Property

        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property HlpKeyword() As String Implements ArcMapClassGeODin.Fg.CPropertyUI.ICPropertySet.HlpKeyword
            Get
                Return ""
            End Get
        End Property

        Public Sub Refresh() Implements ArcMapClassGeODin.Fg.CPropertyUI.ICPropertySet.Refresh
            ' Refresh and Apply only clear IsChanged; the SpatialReference setter has already
            ' written to the project by then.
            _IsChanged = False
        End Sub

        Public Sub Apply() Implements ArcMapClassGeODin.Fg.CPropertyUI.ICPropertySet.Apply
            _IsChanged = False
        End Sub

        Public Sub OnPropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Implements ArcMapClassGeODin.Fg.CPropertyUI.ICPropertySet.OnPropertyValueChanged
        End Sub

    End Class

    Public Sub ShowFrmProperty() Implements IGeODinTreeNode.ShowFrmProperty
        ' A new Settings wrapper is built on each call, so its IsChanged and HasSpatialReference
        ' start from False.
        GeODinModule.gGeODin.FrmProp.ShowPropSet(New Settings(Me))
    End Sub

    Public Sub OnAppSelectLocation() Implements IGeODinTreeNode.OnAppSelectLocation
        GeODinModule.gGeODin.App.SelectLocation(_Database, _ID, -1)
    End Sub

    ''' <summary>Get a TreeNode of GeODin Project</summary>
    Public Function GetNode() As System.Windows.Forms.TreeNode Implements IGeODinTreeNode.GetNode
        ' The project node's key is the ID and its Tag is this object, so tree handlers can reach
        ' the project from the node.
        Dim ImgIndex As Integer = ImgGeODin_16.Project
        Dim aName As String = Name
        Dim aKey As String = ID
        Dim NewNode As New System.Windows.Forms.TreeNode(aName, ImgIndex, ImgIndex)
        NewNode.Name = aKey
        NewNode.Tag = Me
        ' build the right mouse clicking popup menu
        NewNode.ContextMenuStrip = GeODinModule.gGeODin.DockWin.ConMenProject

        For Each qryDesc As GeODinQuery.EnumDesc In New _
            GeODinQuery.EnumDesc() {GeODinQuery.EnumDesc.LocClass, _
                                    GeODinQuery.EnumDesc.MesClass, _
                                    GeODinQuery.EnumDesc.XtnClass}

            ' ToString gives the enum member name, e.g. LocClass looks up the resource term
            ' "dbsTNodeLocClass".
            Dim NodeTxt As String = GeODinModule.gGeODin.GetResTerm("dbsTNode" & qryDesc.ToString())
            ' CStr of an enum yields its numeric value, so child keys are the ID, "::" and the
            ' class number rather than the class name.
            aKey = ID & "::" & CStr(qryDesc)

            Select Case qryDesc
                Case GeODinQuery.EnumDesc.LocClass
                    ImgIndex = ImgGeODin_16.MapGeoServer
                Case GeODinQuery.EnumDesc.MesClass
                    ImgIndex = ImgGeODin_16.MapGeoserverBlue
                Case GeODinQuery.EnumDesc.XtnClass
                    ImgIndex = ImgGeODin_16.MapGeoserverRed
            End Select

            NewNode.Nodes.Add(aKey, NodeTxt, ImgIndex, ImgIndex)
            ' The child's Tag is the class descriptor, unlike the project node whose Tag is the
            ' project itself.
            NewNode.Nodes(aKey).Tag = qryDesc
            ' build the right mouse clicking popup menu
            NewNode.Nodes(aKey).ContextMenuStrip = GeODinModule.gGeODin.DockWin.ConMenQuery

        Next

        GetNode = NewNode
    End Function

    ''' <summary>
    ''' Returns 0 when the project is, or becomes, open and 1 when PrjOpen is still unset after the
    ''' attempt; an already open project is not re-read.
    ''' </summary>
    Public Function OnBeforeExpand(ByRef aNode As System.Windows.Forms.TreeNode) As Integer Implements IGeODinTreeNode.OnBeforeExpand
        If (State And StateEnum.PrjOpen) Then Return 0  ' nothing to do
        setState(StateEnum.PrjOpen)

        If State And StateEnum.PrjOpen Then   ' successfull
            ' A PrjUnknown bit left after the re-read switches the icon to the exclamation
            ' variant.
            aNode.ImageIndex = IIf(State And StateEnum.PrjUnknown, ImgGeODin_16.ProjectExclamation, ImgGeODin_16.ProjectOpen)
            aNode.SelectedImageIndex = aNode.ImageIndex

            ' Called without a descriptor, so all three classes are checked; queries that setState
            ' already created are found and not added again.
            UpdateSubTree(aNode)
            GeODinModule.gGeODin.DockWin.TVwDatabases_UpdateQryTree(aNode, GeODinQuery.EnumDesc.None)

            Return 0
        End If

        ' an error occur
        aNode.ImageIndex = IIf(State And StateEnum.PrjUnknown, ImgGeODin_16.ProjectExclamation, ImgGeODin_16.Project)
        aNode.SelectedImageIndex = aNode.ImageIndex
        Return 1
    End Function

    Public Sub OnClick(ByRef Node As System.Windows.Forms.TreeNode) Implements IGeODinTreeNode.OnClick
    End Sub

    Public Sub OnDoubleClick(ByRef Node As System.Windows.Forms.TreeNode) Implements IGeODinTreeNode.OnDoubleClick
    End Sub

    ''' <summary>
    ''' aQryDesc None selects all three classes; any other descriptor is first reduced with ClsMask
    ''' to its class bits.
    ''' </summary>
    Friend Sub UpdateSubTree(ByRef aNode As System.Windows.Forms.TreeNode, Optional ByVal aQryDesc As GeODinQuery.EnumDesc = GeODinQuery.EnumDesc.None)
        Dim PrjCls As New List(Of GeODinQuery.EnumDesc)
        If aQryDesc = GeODinQuery.EnumDesc.None Then
            PrjCls.Add(GeODinQuery.EnumDesc.LocClass)
            PrjCls.Add(GeODinQuery.EnumDesc.MesClass)
            PrjCls.Add(GeODinQuery.EnumDesc.XtnClass)
        Else
            PrjCls.Add(aQryDesc And GeODinQuery.EnumDesc.ClsMask)
        End If

        For Each qryClass As GeODinQuery.EnumDesc In New GeODinQuery.EnumDesc() _
                                            {GeODinQuery.EnumDesc.LocGType, _
                                            GeODinQuery.EnumDesc.MesGType}
            ' A GType is read only when at least one selected class shares a bit with it, so
            ' narrowing aQryDesc limits which GTypes are fetched from the database.
            If PrjCls.FindIndex(Function(cls As GeODinQuery.EnumDesc) (cls And qryClass) <> 0) > -1 Then
                For Each kvp As KeyValuePair(Of String, String) In _
                        _Database.ReadDbGTypes(_ID, qryClass)

                    ' Same duplicate check as setState, keyed on project, GType descriptor and
                    ' Desc.
                    If Not _Database.Queries.Exists( _
                                        Function(qry As GeODinQuery) _
                                            (qry.PrjID = Me._ID) _
                                            And (qry.QryDesc = qryClass) _
                                            And (qry.Desc = kvp.Key)) Then
                        ' create GeODinQuery
                        _Database.Queries.Add(New GeODinQuery(_Database, _ID, qryClass, kvp.Key, kvp.Value))

                    End If
                Next
            End If
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Project list of a database whose lookups rely on GeODinProject's ID equality.
    ''' </summary>
    Public Class Collection
        Inherits System.Collections.Generic.List(Of GeODinProject)
        Sub New()
        End Sub

        Public Sub update(ByRef aDatabase As GeODinDatabase, _
            ByVal aID As String, _
            ByVal aName As String, _
            ByVal aAlias As String, _
            ByVal aUser As String, _
            Optional ByVal aOption As StateEnum = Nothing)

            ' The temporary project is built only so it can be looked up by ID through IndexOf,
            ' which uses the IEquatable Equals.
            Dim aPrj As New GeODinProject(aDatabase, aID, aName, aAlias, aUser, aOption)
            Dim prjIndex As Long = IndexOf(aPrj)

            ' A new ID adds the temporary project itself, with only the PrjUnknown bit of aOption;
            ' a known ID keeps the existing object, so its open state, spatial reference and the
            ' tree nodes tagged with it stay valid.
            If prjIndex = -1L Then
                Me.Add(aPrj)
            Else
                Me(prjIndex).update(aPrj)
            End If

        End Sub

    End Class

End Class
