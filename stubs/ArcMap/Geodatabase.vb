' Stand-in for the ArcMap host's object model (ESRI.ArcGIS): the Geodatabase and DataSourcesGDB
' parts that the plug-in 001 calls. Feature classes live in memory inside a workspace whose path
' is a folder. Plain classes instead of COM coclasses; no vendor code.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase
    ''' <summary>
    ''' Imitates the ArcObjects geodatabase model in memory. A Workspace, named by a folder path,
    ''' holds FeatureClass objects by name. Rows enter through the FeatureCursor that Insert
    ''' returns: InsertFeature copies a Feature buffer into the class and gives it the class's next
    ''' object id, counting from 1.
    ''' </summary>
    Public Enum esriFieldType
        esriFieldTypeInteger = 1
        esriFieldTypeDouble = 3
        esriFieldTypeString = 4
        esriFieldTypeDate = 5
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
    End Enum

    Public Enum esriDatasetType
        esriDTFeatureClass = 5
    End Enum

    Public Enum esriFeatureType
        esriFTSimple = 1
    End Enum

    Public Interface IWorkspace
        ReadOnly Property PathName As String
    End Interface

    Public Interface IWorkspace2
        ReadOnly Property NameExists(ByVal Type As esriDatasetType, ByVal Name As String) As Boolean
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenFeatureClass(ByVal Name As String) As IFeatureClass
        Function CreateFeatureClass(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal FeatureType As esriFeatureType, ByVal ShapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass
    End Interface

    Public Interface IFeatureDataset
        Function CreateFeatureClass(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal FeatureType As esriFeatureType, ByVal ShapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass
    End Interface

    Public Interface IScratchWorkspaceFactory2
        Function CreateNewScratchWorkspace() As IWorkspace
    End Interface

    Public Interface IWorkspaceFactory2
        Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
    End Interface

    Public Interface IClass
        ReadOnly Property Fields As IFields
        Sub AddField(ByVal Field As IField)
        Sub DeleteField(ByVal Field As IField)
        Function FindField(ByVal Name As String) As Integer
    End Interface

    Public Interface IFeatureClass
        Inherits IClass
        ReadOnly Property ShapeFieldName As String
        ReadOnly Property OIDFieldName As String
        Function CreateFeatureBuffer() As IFeatureBuffer
        Function Insert(ByVal useBuffering As Boolean) As IFeatureCursor
    End Interface

    Public Interface ICursor
    End Interface

    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
        Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object
        Sub Flush()
    End Interface

    Public Interface IFeatureBuffer
        Property Value(ByVal Index As Integer) As Object
        Property Shape As IGeometry
        ReadOnly Property Fields As IFields
    End Interface

    Public Interface IFeature
        Property Value(ByVal Index As Integer) As Object
        Property Shape As IGeometry
        ReadOnly Property Fields As IFields
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(ByVal Index As Integer) As IField
        Function FindField(ByVal Name As String) As Integer
    End Interface

    Public Interface IFieldsEdit
        Sub AddField(ByVal Field As IField)
    End Interface

    Public Interface IField
        ReadOnly Property Name As String
        ReadOnly Property Type As esriFieldType
        ReadOnly Property GeometryDef As IGeometryDef
    End Interface

    Public Interface IFieldEdit
        WriteOnly Property Name As String
        WriteOnly Property Type As esriFieldType
        WriteOnly Property GeometryDef As IGeometryDef
        WriteOnly Property AliasName As String
        WriteOnly Property Length As Integer
    End Interface

    Public Interface IEnumFieldError
    End Interface

    Public Interface IFieldChecker
        WriteOnly Property ValidateWorkspace As IWorkspace
        Sub Validate(ByVal Fields As IFields, ByRef [Error] As IEnumFieldError, ByRef FixedFields As IFields)
    End Interface

    Public Interface IGeometryDef
        ReadOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IGeometryDefEdit
        WriteOnly Property GeometryType As esriGeometryType
        WriteOnly Property GridCount As Integer
        WriteOnly Property GridSize(ByVal Index As Integer) As Double
        WriteOnly Property HasZ As Boolean
        WriteOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IObjectClassDescription
        ReadOnly Property RequiredFields As IFields
    End Interface

    Public Interface IDataset
        Function CanDelete() As Boolean
        Sub Delete()
    End Interface

    Public Interface IQueryFilter
    End Interface

    Public Interface ITable
        Sub DeleteSearchedRows(ByVal QueryFilter As IQueryFilter)
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface ISelectionSet
        ReadOnly Property Count As Integer
        Sub Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor)
        Sub Add(ByVal OID As Integer)
    End Interface

    ''' <summary>The selected rows of a feature class, by object id.</summary>
    Public Class SelectionSet
        Implements ISelectionSet

        Private ReadOnly mClass As FeatureClass
        Friend ReadOnly OIDs As New List(Of Integer)

        Friend Sub New(ByVal aClass As FeatureClass)
            mClass = aClass
        End Sub

        Public ReadOnly Property Count As Integer Implements ISelectionSet.Count
            Get
                Return OIDs.Count
            End Get
        End Property

        ''' <summary>
        ''' The query filter and the recycling flag are ignored, so every selected row is returned;
        ''' ArcObjects applies the filter to the selection.
        ''' </summary>
        Public Sub Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor) Implements ISelectionSet.Search
            Dim lOID As Integer = mClass.FindField(mClass.OIDFieldName)
            Cursor = New FeatureCursor(mClass, mClass.Rows.Where(Function(r) OIDs.Contains(CInt(r.Value(lOID)))))
        End Sub

        Public Sub Add(ByVal OID As Integer) Implements ISelectionSet.Add
            If Not OIDs.Contains(OID) Then OIDs.Add(OID)
        End Sub
    End Class

    Public Class FieldClass
        Implements IField, IFieldEdit

        Private mName As String
        Private mType As esriFieldType
        Private mGeometryDef As IGeometryDef

        Public ReadOnly Property Name As String Implements IField.Name
            Get
                Return mName
            End Get
        End Property

        Public ReadOnly Property Type As esriFieldType Implements IField.Type
            Get
                Return mType
            End Get
        End Property

        Public ReadOnly Property GeometryDef As IGeometryDef Implements IField.GeometryDef
            Get
                Return mGeometryDef
            End Get
        End Property

        Private WriteOnly Property Name_2 As String Implements IFieldEdit.Name
            Set(ByVal value As String)
                mName = value
            End Set
        End Property

        Private WriteOnly Property Type_2 As esriFieldType Implements IFieldEdit.Type
            Set(ByVal value As esriFieldType)
                mType = value
            End Set
        End Property

        Private WriteOnly Property GeometryDef_2 As IGeometryDef Implements IFieldEdit.GeometryDef
            Set(ByVal value As IGeometryDef)
                mGeometryDef = value
            End Set
        End Property

        ''' <summary>
        ''' The alias and length given here are dropped, while ArcObjects keeps both on the field.
        ''' </summary>
        Public WriteOnly Property AliasName As String Implements IFieldEdit.AliasName
            Set(ByVal value As String)
            End Set
        End Property

        Public WriteOnly Property Length As Integer Implements IFieldEdit.Length
            Set(ByVal value As Integer)
            End Set
        End Property
    End Class

    Public Class Fields
        Implements IFields, IFieldsEdit

        Friend ReadOnly List As New List(Of IField)

        Public ReadOnly Property FieldCount As Integer Implements IFields.FieldCount
            Get
                Return List.Count
            End Get
        End Property

        Public ReadOnly Property Field(ByVal Index As Integer) As IField Implements IFields.Field
            Get
                Return List(Index)
            End Get
        End Property

        Public Function FindField(ByVal Name As String) As Integer Implements IFields.FindField
            Return List.FindIndex(Function(f) String.Equals(f.Name, Name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Sub AddField(ByVal Field As IField) Implements IFieldsEdit.AddField
            List.Add(Field)
        End Sub
    End Class

    Public Class GeometryDefClass
        Implements IGeometryDef, IGeometryDefEdit

        Private mSpatialReference As ISpatialReference

        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeometryDef.SpatialReference
            Get
                Return mSpatialReference
            End Get
        End Property

        Private WriteOnly Property SpatialReference_2 As ISpatialReference Implements IGeometryDefEdit.SpatialReference
            Set(ByVal value As ISpatialReference)
                mSpatialReference = value
            End Set
        End Property

        ''' <summary>
        ''' The geometry type, grid and Z settings are dropped here, while ArcObjects stores them on
        ''' the geometry definition.
        ''' </summary>
        Public WriteOnly Property GeometryType As esriGeometryType Implements IGeometryDefEdit.GeometryType
            Set(ByVal value As esriGeometryType)
            End Set
        End Property

        Public WriteOnly Property GridCount As Integer Implements IGeometryDefEdit.GridCount
            Set(ByVal value As Integer)
            End Set
        End Property

        Public WriteOnly Property GridSize(ByVal Index As Integer) As Double Implements IGeometryDefEdit.GridSize
            Set(ByVal value As Double)
            End Set
        End Property

        Public WriteOnly Property HasZ As Boolean Implements IGeometryDefEdit.HasZ
            Set(ByVal value As Boolean)
            End Set
        End Property
    End Class

    ''' <summary>Accepts every field as it is.</summary>
    Public Class FieldChecker
        Implements IFieldChecker

        Public WriteOnly Property ValidateWorkspace As IWorkspace Implements IFieldChecker.ValidateWorkspace
            Set(ByVal value As IWorkspace)
            End Set
        End Property

        ''' <summary>
        ''' ArcObjects renames or reports fields that break the workspace's rules; this stub hands
        ''' back the input fields unchanged, with no error.
        ''' </summary>
        Public Sub Validate(ByVal Fields As IFields, ByRef [Error] As IEnumFieldError, ByRef FixedFields As IFields) Implements IFieldChecker.Validate
            [Error] = Nothing
            FixedFields = Fields
        End Sub
    End Class

    ''' <summary>A feature class's required fields: OBJECTID and SHAPE.</summary>
    Public Class FeatureClassDescription
        Implements IObjectClassDescription

        Public ReadOnly Property RequiredFields As IFields Implements IObjectClassDescription.RequiredFields
            Get
                Dim lFields As New Fields
                Dim lOID As New FieldClass, lShape As New FieldClass
                With CType(lOID, IFieldEdit)
                    .Name = "OBJECTID"
                    .Type = esriFieldType.esriFieldTypeOID
                End With
                With CType(lShape, IFieldEdit)
                    .Name = "SHAPE"
                    .Type = esriFieldType.esriFieldTypeGeometry
                    .GeometryDef = New GeometryDefClass
                End With
                lFields.AddField(lOID)
                lFields.AddField(lShape)
                Return lFields
            End Get
        End Property
    End Class

    ''' <summary>A row of a feature class: its values by field index and its shape.</summary>
    Public Class Feature
        Implements IFeature, IFeatureBuffer

        Friend ReadOnly mClass As FeatureClass
        Friend ReadOnly mValues As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal aClass As FeatureClass)
            mClass = aClass
        End Sub

        Public Property Value(ByVal Index As Integer) As Object Implements IFeature.Value, IFeatureBuffer.Value
            Get
                Dim lValue As Object = Nothing
                If mValues.TryGetValue(mClass.mFields.Field(Index).Name, lValue) Then Return lValue
                Return DBNull.Value
            End Get
            Set(ByVal value As Object)
                mValues(mClass.mFields.Field(Index).Name) = value
            End Set
        End Property

        Public Property Shape As IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape

        Public ReadOnly Property Fields As IFields Implements IFeature.Fields, IFeatureBuffer.Fields
            Get
                Return mClass.mFields
            End Get
        End Property
    End Class

    ''' <summary>A cursor over a list of features; inserting adds rows to the class.</summary>
    Public Class FeatureCursor
        Implements IFeatureCursor, ICursor

        Private ReadOnly mClass As FeatureClass
        Private ReadOnly mRows As IEnumerator(Of Feature)

        Friend Sub New(ByVal aClass As FeatureClass, ByVal aRows As IEnumerable(Of Feature))
            mClass = aClass
            mRows = aRows.ToList().GetEnumerator()
        End Sub

        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            If mRows.MoveNext() Then Return mRows.Current
            Return Nothing
        End Function

        Public Function InsertFeature(ByVal buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            Return mClass.AddRow(CType(buffer, Feature))
        End Function

        ''' <summary>
        ''' InsertFeature already adds each row to the class, so nothing is buffered and Flush does
        ''' nothing; in ArcObjects, Flush writes buffered inserts.
        ''' </summary>
        Public Sub Flush() Implements IFeatureCursor.Flush
        End Sub
    End Class

    Public Class FeatureClass
        Implements IFeatureClass, IDataset, ITable, IGeoDataset

        Friend ReadOnly mWorkspace As Workspace
        Friend ReadOnly mName As String
        Friend ReadOnly mFields As New Fields
        Public ReadOnly Rows As New List(Of Feature)
        Private ReadOnly mShapeFieldName As String
        Private mNextOID As Integer = 1

        Friend Sub New(ByVal aWorkspace As Workspace, ByVal aName As String, ByVal aFields As IFields, ByVal aShapeFieldName As String)
            mWorkspace = aWorkspace
            mName = aName
            mShapeFieldName = aShapeFieldName
            For i As Integer = 0 To aFields.FieldCount - 1
                mFields.AddField(aFields.Field(i))
            Next
        End Sub

        Friend Function AddRow(ByVal aRow As Feature) As Integer
            Dim lRow As New Feature(Me)
            For Each lPair In aRow.mValues
                lRow.mValues(lPair.Key) = lPair.Value
            Next
            lRow.Shape = aRow.Shape
            lRow.mValues(OIDFieldName) = mNextOID
            Rows.Add(lRow)
            mNextOID += 1
            Return mNextOID - 1
        End Function

        Public ReadOnly Property Fields As IFields Implements IClass.Fields
            Get
                Return mFields
            End Get
        End Property

        Public Sub AddField(ByVal Field As IField) Implements IClass.AddField
            mFields.AddField(Field)
        End Sub

        Public Sub DeleteField(ByVal Field As IField) Implements IClass.DeleteField
            mFields.List.Remove(Field)
        End Sub

        Public Function FindField(ByVal Name As String) As Integer Implements IClass.FindField
            Return mFields.FindField(Name)
        End Function

        Public ReadOnly Property ShapeFieldName As String Implements IFeatureClass.ShapeFieldName
            Get
                Return mShapeFieldName
            End Get
        End Property

        Public ReadOnly Property OIDFieldName As String Implements IFeatureClass.OIDFieldName
            Get
                Dim i As Integer = mFields.List.FindIndex(Function(f) f.Type = esriFieldType.esriFieldTypeOID)
                Return If(i < 0, "", mFields.Field(i).Name)
            End Get
        End Property

        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Return New Feature(Me)
        End Function

        ''' <summary>
        ''' The useBuffering flag is ignored, and inserted rows land in the class at once.
        ''' </summary>
        Public Function Insert(ByVal useBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return New FeatureCursor(Me, New Feature() {})
        End Function

        Public Function CanDelete() As Boolean Implements IDataset.CanDelete
            Return True
        End Function

        Public Sub Delete() Implements IDataset.Delete
            mWorkspace.mClasses.Remove(mName)
        End Sub

        ''' <summary>
        ''' The query filter is ignored and every row is removed, whereas ArcObjects removes only
        ''' the rows that match the filter.
        ''' </summary>
        Public Sub DeleteSearchedRows(ByVal QueryFilter As IQueryFilter) Implements ITable.DeleteSearchedRows
            Rows.Clear()
        End Sub

        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Dim i As Integer = FindField(mShapeFieldName)
                If i < 0 OrElse mFields.Field(i).GeometryDef Is Nothing Then Return Nothing
                Return mFields.Field(i).GeometryDef.SpatialReference
            End Get
        End Property
    End Class

    ''' <summary>A workspace in a folder; its feature classes are kept in memory.</summary>
    Public Class Workspace
        Implements IWorkspace, IWorkspace2, IFeatureWorkspace

        Private ReadOnly mPath As String
        Friend ReadOnly mClasses As New Dictionary(Of String, FeatureClass)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal aPath As String)
            mPath = aPath
        End Sub

        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
            Get
                Return mPath
            End Get
        End Property

        ''' <summary>
        ''' The dataset type is ignored, so any stored feature class name counts; ArcObjects checks
        ''' the name for the given type only.
        ''' </summary>
        Public ReadOnly Property NameExists(ByVal Type As esriDatasetType, ByVal Name As String) As Boolean Implements IWorkspace2.NameExists
            Get
                Return mClasses.ContainsKey(Name)
            End Get
        End Property

        Public Function OpenFeatureClass(ByVal Name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            If Not mClasses.ContainsKey(Name) Then Throw New System.Runtime.InteropServices.COMException("Feature class not found: " & Name)
            Return mClasses(Name)
        End Function

        ''' <summary>
        ''' An existing class with the same name is replaced without error, whereas ArcObjects
        ''' raises an error when the name is already taken.
        ''' </summary>
        Public Function CreateFeatureClass(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal FeatureType As esriFeatureType, ByVal ShapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            Dim lClass As New FeatureClass(Me, Name, Fields, ShapeFieldName)
            mClasses(Name) = lClass
            Return lClass
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesGDB
    ''' <summary>Makes a new scratch workspace in a new folder under the temporary folder.</summary>
    Public Class FileGDBScratchWorkspaceFactoryClass
        Implements Geodatabase.IScratchWorkspaceFactory2

        Public Function CreateNewScratchWorkspace() As Geodatabase.IWorkspace Implements Geodatabase.IScratchWorkspaceFactory2.CreateNewScratchWorkspace
            Dim lPath As String = IO.Path.Combine(IO.Path.GetTempPath(), "scratch" & Guid.NewGuid().ToString("N").Substring(0, 8) & ".gdb")
            IO.Directory.CreateDirectory(lPath)
            Return New Geodatabase.Workspace(lPath)
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesGDB
    ''' <summary>Opens a file geodatabase: a folder that must exist.</summary>
    <Runtime.InteropServices.ProgId("esriDataSourcesGDB.FileGDBWorkspaceFactory")>
    Public Class FileGDBWorkspaceFactoryClass
        Implements Geodatabase.IWorkspaceFactory2

        ''' <summary>
        ''' Any existing folder opens, whether or not it holds geodatabase data, unlike ArcObjects,
        ''' which fails on a folder that is not a file geodatabase.
        ''' </summary>
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As Geodatabase.IWorkspace Implements Geodatabase.IWorkspaceFactory2.OpenFromFile
            If Not IO.Directory.Exists(fileName) Then Throw New IO.DirectoryNotFoundException("No file geodatabase at " & fileName)
            Return New Geodatabase.Workspace(fileName)
        End Function
    End Class
End Namespace
