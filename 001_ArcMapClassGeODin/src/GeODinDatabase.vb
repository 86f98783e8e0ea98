' Holds one GeODin database connection together with its connection string, state bits, projects,
' queries and generic types, and a nested Collection that loads connections from the current
' user's registry and manages the whole set. setState and resetState add or clear the DbsUsed and
' DbsOpen bits: marking a database used gives it a numeric extension ID through SetXtnID, and
' opening runs ConnectionInitialize. ConnectionInitialize parses the connection string, decides
' whether to ask for a login, test-opens the connection, checks for the GeODin system tables, and
' reads generic types and projects. Queries go through createDBCommand, which reopens the one
' shared connection when needed, using SQL templates from getDbSql. Save and Load write and read a
' property set followed by one record per query, and Settings shows selected values in a property
' grid.
Imports Microsoft.Win32
Public Class GeODinDatabase
    Implements IGeODinTreeNode

#Region "define Enumerations and Types"
    ''' <summary>
    ''' Bit flags, combined with Or and cleared with And Not on _State. The combined members add the
    ''' used bit to another bit, so DbsUsedFailure is 8 + 1 = 9 and DbsUsedInit is 8 + 2 = 10.
    ''' </summary>
    Public Enum EnumState As Int32
        Unknown = 0
        DbsFailure = 1                                         ' Bit 0 gesetzt
        DbsInit = 2                                            ' Bit 1 gesetzt
        DbsOpen = 4                                            ' Bit 2 gesetzt
        DbsUsed = 8
        DbsUsedFailure = DbsUsed + DbsFailure
        DbsUsedInit = DbsUsed + DbsInit
    End Enum
    ''' <summary>
    ''' Set by ConnectionInitialize from the connection string's provider. MySqlConnector
    ''' connections, and unknown providers the user agrees to use, both end up as Unknown.
    ''' </summary>
    Public Enum EnumDbTyp
        Unknown = 0
        MsAccess = 1
        MsSdf = 2
        MSDAORA = 3
        SQLOLEDB = 4
    End Enum
    ''' <summary>
    ''' Only USR connections accept a new Name and get a numbered name when theirs is already taken.
    ''' Registry entries are created as REG.
    ''' </summary>
    Public Enum EnumDbSource As Int32
        USR = 0
        REG = 1
        INI = 2
    End Enum

    ''' <summary>
    ''' Keys for getDbSql; the String overload parses these member names. Unknown and SYS_LOCTYPES
    ''' have no template there and reach the Case Else, which logs and throws.
    ''' </summary>
    Public Enum EnumDbSql
        Unknown = 0
        Cnt_LocGType                                           ' Counter für Query »Location GType« aus »GEODIN_LOC_LOCREG« 
        Cnt_MesGType                                           ' Counter für Query »Mess GType« aus »GEODIN_LOC_*REG« 
        Cnt_MesGType_LOCREG                                    ' Counter für Query »LocReg MesGType« 
        Cnt_MesGType_FILREG                                    ' Counter für Query »FilReg MesGType« 
        Cnt_MesGType_PRBREG                                    ' Counter für Query »PrbReg MesGType« 
        Qry_LocGType_LOCREG                                    ' ReadDb Query »Location GType« aus »GEODIN_LOC_LOCREG« 
        Qry_LocGType_LOCREG_New                                    ' ReadDb Query »Location GType« aus »GEODIN_LOC_LOCREG« 
        Qry_MesGType_LOCREG                                    ' ReadDb Query »LocReg MesGType« 
        Qry_MesGType_FILREG                                    ' ReadDb Query »FilReg MesGType« 
        Qry_MesGType_PRBREG                                    ' ReadDb Query »PrbReg MesGType« 
        SYS_LOCTYPES
        SYS_LOCTYPES_Cnt
        SYS_INVTYPES
    End Enum
    ''' <summary>
    ''' Each value puts a distinct multiple of 256 above the EnumFieldType bits in the low byte. For
    ''' example, CoordX1 = 256 * 46 + 2 + 4 = 11782, so "value And FieldTypeDouble" gives 4. PrjID =
    ''' 256 * 78 + 8 = 19976 carries only the string bit. These are the keys of FieldNames, whose
    ''' values are the column aliases that the getDbSql templates produce.
    ''' </summary>
    Public Enum EnumFieldName
        PrjID = 256 * 78 + EnumFieldType.FieldTypeString                                'PRJ_ID   19976
        LocID = 256 * 76 + EnumFieldType.FieldTypeInteger                               'LOCID    19458
        InvID = 256 * 74 + EnumFieldType.FieldTypeString                                'INVID    18952
        CoordX1 = 256 * 46 + EnumFieldType.FieldTypeInteger + EnumFieldType.FieldTypeDouble   'SQL_X1   11782
        CoordY1 = 256 * 44 + EnumFieldType.FieldTypeInteger + EnumFieldType.FieldTypeDouble   'SQL_Y1   11270
        CoordZ1 = 256 * 42 + EnumFieldType.FieldTypeInteger + EnumFieldType.FieldTypeDouble   'SQL_Z1   10758
    End Enum

    ''' <summary>
    ''' Single-bit flags that can be added together. FiledType is 254, covering bits 1 to 7, so it
    ''' masks every type flag and leaves bit 0 out. Coord = 8192 + 2 + 4 = 8198.
    ''' </summary>
    Public Enum EnumFieldType                                                  'Für die Verwaltung von Fields von Relationssets sind die drei unteren Bits der Typen Integer von Inetresse:
        FiledType = 256 - 2                                     ' 1111 1110
        FieldTypeInteger = 2                                    ' 0000 0010
        FieldTypeDouble = 4                                     ' 0000 0100
        FieldTypeString = 8                                     ' 0000 1000
        FieldTypeDate = 16                                      ' 0001 0000   '== Datum/Zeit: Sonderfall, in Abfrage-Field-Typ 237 als Flag behandeln
        FieldTypeBlob = 32                                      ' 0010 0000
        FieldTypeGUID = 64                                      ' 0100 0000
        Coord = 8192 + FieldTypeInteger + FieldTypeDouble 'Relate-Typen fange erst oberhalb 2^13 an zu nummerieren - ab da sind die unteren Bits für die Typen der Varianttypes nicht mehr relevant.
    End Enum

    ''' <summary>
    ''' Property-grid adapter for one database. Its read-only properties read straight through to
    ''' the owning GeODinDatabase. Only SpatialReference can be edited; it is held as a copy and
    ''' written back only by Apply.
    ''' </summary>
    Public Class Settings
        Implements ArcMapClassGeODin.Fg.CPropertyUI.ICPropertySet
        Private _ObjTag As GeODinDatabase
        Private _IsChanged As Boolean
        ''' <summary>
        ''' Refresh runs at once so the grid starts with a copy of the database's reference and
        ''' IsChanged False.
        ''' </summary>
        Public Sub New(ByRef aFromObjcet As GeODinDatabase)
            _ObjTag = aFromObjcet
            Refresh()
        End Sub

        <System.ComponentModel.Browsable(True)>
        Public ReadOnly Property IsChanged As Boolean Implements Fg.CPropertyUI.ICPropertySet.IsChanged
            Get
                Return _IsChanged
            End Get
        End Property

        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property ObjTag As Object Implements Fg.CPropertyUI.ICPropertySet.ObjTag
            Get
                Return _ObjTag
            End Get
        End Property

        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property ObjTitle As System.String Implements Fg.CPropertyUI.ICPropertySet.ObjTitle
            Get
                Return GeODinModule.gGeODin.GetResTitle("dbsPropTitle", "")
            End Get
        End Property

        <System.ComponentModel.Browsable(False)>
        Public ReadOnly Property HlpKeyword As System.String Implements Fg.CPropertyUI.ICPropertySet.HlpKeyword
            Get
                Return 4000
            End Get
        End Property

        <System.ComponentModel.Description("Database Connection Name")> _
        <System.ComponentModel.DisplayName("Name")> _
        <System.ComponentModel.Category("Database")> _
        Public ReadOnly Property Name() As String
            Get
                Return _ObjTag.Name
            End Get
        End Property

        <System.ComponentModel.Description("Database Connection String")> _
        <System.ComponentModel.DisplayName("Connection")> _
        <System.ComponentModel.Category("Database")> _
        Public ReadOnly Property ADOConnection() As String
            Get
                Return _ObjTag.ADOConnection
            End Get
        End Property

        <System.ComponentModel.DisplayName("User")> _
        <System.ComponentModel.Description("Database User")> _
        <System.ComponentModel.Category("Database")> _
        Public ReadOnly Property DbUsr() As String
            Get
                ' Reads the private field directly, which the nested class may do, so the grid
                ' shows the user as last parsed by ConnectionInitialize or entered in the login
                ' dialog.
                Return _ObjTag._DbUsr
            End Get
        End Property

        <System.ComponentModel.Description("Project ID")> _
        <System.ComponentModel.DisplayName("Project ID")> _
        <System.ComponentModel.Category("GeODin")> _
        Public ReadOnly Property PrjID() As String
            Get
                Return _ObjTag.PrjID
            End Get
        End Property

        <System.ComponentModel.Description("Database ID")> _
        <System.ComponentModel.Category("Extension")> _
        <System.ComponentModel.DisplayName("ID")> _
        Public ReadOnly Property DbID() As String
            Get
                ' Formats the extension ID as at least three hex digits: IDs 0 to 4095 show as
                ' "000" to "FFF", and an unassigned ID of -1 shows as "FFFFFFFF".
                Return _ObjTag.XtnID.ToString("X3")
            End Get
        End Property

        <System.ComponentModel.Description("Database Typ")> _
        <System.ComponentModel.DisplayName("Typ")> _
        <System.ComponentModel.Category("Extension")> _
        Public ReadOnly Property DbTyp As String
            Get
                Return _ObjTag._DbTyp
            End Get
        End Property

        Private _SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
        <System.ComponentModel.Editor(GetType(FgSpatialReferenceEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        <System.ComponentModel.Category("Extension")> _
        <System.ComponentModel.TypeConverter(GetType(FgSpatialReferenceConverter))> _
        <System.ComponentModel.DisplayName("Spatial Reference")> _
        <System.ComponentModel.Description("Default ESRI Spatial Reference for Queries")> _
        Public Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference Implements Fg.CPropertyUI.ICPropertySet.SpatialReference
            Get
                Return _SpatialReference
            End Get
            Set(ByVal value As ESRI.ArcGIS.Geometry.ISpatialReference)
                _SpatialReference = value
            End Set
        End Property

        Private _HasSpatialReference As Boolean
        <System.ComponentModel.Browsable(False)> _
        Public Property HasSpatialReference As Boolean Implements Fg.CPropertyUI.ICPropertySet.HasSpatialReference
            Get
                Return _HasSpatialReference
            End Get
            Set(ByVal value As Boolean)
                _HasSpatialReference = value
            End Set
        End Property

        Public Sub Refresh() Implements Fg.CPropertyUI.ICPropertySet.Refresh
            ' Clones the database's reference, so edits made in the grid leave the database alone
            ' until Apply. Reading _ObjTag.SpatialReference also builds the database's default
            ' reference on first use.
            SpatialReference = ArcMapClassGeODin.Fg.ArcObjectsLib.CloneMe(_ObjTag.SpatialReference)
            HasSpatialReference = True
            _IsChanged = False
        End Sub

        Public Sub Apply() Implements Fg.CPropertyUI.ICPropertySet.Apply
            ' Goes through the database's SpatialReference setter, which clones the value again,
            ' updates dependent feature classes and may throw. If it throws, _IsChanged keeps its
            ' value because the next line is not reached.
            _ObjTag.SpatialReference = SpatialReference
            _IsChanged = False
        End Sub

        Public Sub OnPropertyValueChanged(ByVal s As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Implements Fg.CPropertyUI.ICPropertySet.OnPropertyValueChanged
            Dim newValue As Boolean
            Try
                Select Case True
                    Case e.ChangedItem.Label = "Spatial Reference"
                        ' Spatial references are compared by content; other values with <>. Mono's
                        ' grid hands the new value as OldValue too, so the edit is compared with the
                        ' database's value, of which the page holds a copy until Apply.
                        newValue = Not ArcMapClassGeODin.Fg.ArcObjectsLib.CompareSpatialReferences(_ObjTag.SpatialReference, e.ChangedItem.Value)
                    Case Else
                        ' A late-bound comparison of the two objects, used for every property
                        ' except the spatial reference.
                        newValue = (e.OldValue <> e.ChangedItem.Value)
                End Select
                ' Or keeps an earlier change flagged even if a later edit changes a value back;
                ' only Refresh and Apply reset the flag. Any exception in this handler is
                ' swallowed and the flag stays as it was.
                _IsChanged = _IsChanged Or newValue
            Catch ex As Exception

            End Try
        End Sub

    End Class

    ''' <summary>
    ''' List of all known databases. The constructor fills it from the registry, and AddFromFile
    ''' appends entries chosen by the user.
    ''' </summary>
    Public Class Collection
        Inherits System.Collections.Generic.List(Of GeODinDatabase)

        Public Sub New()
            InsertRegSubKeys()
        End Sub

#Region "class Properties"
        ''' <summary>
        ''' Counts entries whose DbsUsed bit is set. The And result, 8 or 0, is converted to Boolean
        ''' by the If.
        ''' </summary>
        Public ReadOnly Property CountUsed() As Integer
            Get
                CountUsed = 0
                With Me
                    For Each qdb As GeODinDatabase In Me
                        If (qdb.State And EnumState.DbsUsed) Then CountUsed += 1
                    Next
                End With
            End Get
        End Property

        Public ReadOnly Property CountFClasses() As Integer
            Get
                CountFClasses = 0
                ' FindAll keeps only databases in use, then the loop adds up each one's queries
                ' that have feature classes.
                For Each qdb In Me.FindAll(Function(db) db.State And GeODinDatabase.EnumState.DbsUsed)
                    CountFClasses += qdb.Queries.findQryWihtFClasses.Count()
                Next
            End Get
        End Property
#End Region

#Region "class Methods"
        ''' <summary>
        ''' Each subkey of HKCU\Software\GeODin-System\Database names one connection. The subkey
        ''' name becomes the database name. Its first value whose name matches "ADOConnection",
        ''' ignoring case, gives the connection string. Subkeys without such a value add nothing. A
        ''' missing parent key only logs a warning, leaving the list empty.
        ''' </summary>
        Private Sub InsertRegSubKeys()

            Dim dbs As GeODinDatabase.Collection = Me
            Dim gDbtRegKey As String = "Software\GeODin-System\Database"
            Dim gRegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(gDbtRegKey)
            Dim db As GeODinDatabase

            If gRegKey Is Nothing Then
                gGeODin.Log.Warning("insertRegSubKeys:: RegistryKey " & gDbtRegKey & " nicht gefunden!")
            Else
                gGeODin.Log.Information("insertRegSubKeys:: RegistryKey " & gDbtRegKey & " wird geladen...")
                For Each CnStrKey As String In gRegKey.GetSubKeyNames
                    Dim CnStrRegKey As Microsoft.Win32.RegistryKey = gRegKey.OpenSubKey(CnStrKey)
                    For Each CnStrVal As String In CnStrRegKey.GetValueNames
                        If (CnStrVal.ToUpper = "ADOConnection".ToUpper) Then
                            ' Source REG skips the constructor's renaming of duplicates, so the
                            ' registry subkey name is kept as it is.
                            db = New GeODinDatabase( _
                                                CnStrKey _
                                                , CnStrRegKey.GetValue(CnStrVal) _
                                                , GeODinDatabase.EnumDbSource.REG _
                                                )
                            Add(db)
                            ' Stops at the first matching value, so each subkey adds at most one
                            ' database.
                            Exit For
                        End If
                    Next
                    ' Each subkey is closed after its values are read, and the parent key is
                    ' closed after the loop.
                    CnStrRegKey.Close()
                Next
                gRegKey.Close()
            End If

            ' Logs every entry in the list after loading, with its newly generated GUID.
            For Each db In dbs
                gGeODin.Log.Information("updateTView:: " & db.GUID & " - " & db.Name)
            Next

        End Sub

        ''' <summary>
        ''' resetState(DbsUsed) also clears DbsOpen, disposes the connection, drops feature classes
        ''' and sets the ID back to -1. The tree is refreshed once after all entries, and only when
        ''' the dock window exists.
        ''' </summary>
        Friend Sub DropAll()
            For Each db In Me
                db.resetState(EnumState.DbsUsed)
            Next
            If (gGeODin.DockWin IsNot Nothing) Then
                gGeODin.DockWin.TVwDatabases_Refresh()
            End If
        End Sub

        ''' <summary>
        ''' Compares every pair once, i from the second-to-last entry down and j from the last entry
        ''' down to i + 1. Removing index j only shifts entries above j, which have already been
        ''' visited. For two entries with the same connection string, Compare decides which one is
        ''' cleared from the UI and removed. Example: with [A used, B unused], Compare(A, B) returns
        ''' ObjB_DuplicateFavorit and B is removed.
        ''' </summary>
        Friend Sub Compress()
            ' List.Remove drops only the first Nothing entry, if any.
            Remove(Nothing)
            For i As Integer = Count - 2 To 0 Step -1
                For j As Integer = Count - 1 To i + 1 Step -1
                    Dim Ergebnis As GeODinDatabaseComparison = GeODinDatabase.Compare(Me(i), Me(j))
                    Select Case Ergebnis
                        Case GeODinDatabaseComparison.Different           ' Datenbank unterschiedlich - Vergleich PAssert!
                        Case GeODinDatabaseComparison.SameObjects         ' Datenbank ist dieselbe und wird aus der Liste gelöscht (dabei sollte es sich eigetnlich nicht eintreten!)
                            Me.RemoveAt(j)
                        ' Compare returns this when entry i is not in use, so entry i is removed
                        ' and j stays.
                        Case GeODinDatabaseComparison.ObjA_DuplicateFavorit ' Löschen friBh (A) - belasse j
                            Me(i).Clear()
                            Me.RemoveAt(i)
                        ' Reached when j is the unused one, or when both entries are in use;
                        ' either way the later entry j is removed.
                        Case GeODinDatabaseComparison.ObjB_DuplicateFavorit, _
                             GeODinDatabaseComparison.Duplicates          ' Löschen spät (B) - Verschiebung MUSS berücksichtigt werden! / Duplikate
                            Me(j).Clear()
                            Me.RemoveAt(j)
                        Case Else                               ' Vergleich Passé!
                    End Select
                Next
            Next

        End Sub

        ''' <summary>
        ''' Builds a connection from a file chosen by the user, based on its extension. .mdb, .accdb
        ''' and .sdf get the matching OLE DB provider with Data Source set to the file. .udl becomes
        ''' "File Name=...", which NewConnection resolves later. Any other extension is logged and
        ''' reported in a message box, and nothing is added.
        ''' </summary>
        Friend Sub AddFromFile( _
            ByVal aFileName As String _
            , Optional ByVal aDbState As EnumState = EnumState.DbsUsed _
            )

            Dim UserMsg As String
            Dim DbConnection As System.Data.Common.DbConnectionStringBuilder
            Dim DbName As String
            Dim DbADOConnection As String
            Dim qDb As GeODinDatabase = Nothing
            ' The extension is lowercased, so "Site.MDB" matches the ".mdb" case.
            ' GetFileNameWithoutExtension then gives the name "Site".
            Select Case System.IO.Path.GetExtension(aFileName).ToLower

                Case ".mdb".ToLower
                    DbConnection = New System.Data.Common.DbConnectionStringBuilder()
                    DbConnection("Provider") = "Microsoft.Jet.OLEDB.4.0"
                    DbConnection("Data Source") = aFileName
                    DbName = System.IO.Path.GetFileNameWithoutExtension(aFileName)
                    DbADOConnection = DbConnection.ConnectionString
                    qDb = New GeODinDatabase(DbName, DbADOConnection, EnumDbSource.USR)

                Case ".accdb".ToLower
                    DbConnection = New System.Data.Common.DbConnectionStringBuilder()
                    DbConnection("Provider") = "Microsoft.ACE.OLEDB.12.0"
                    DbConnection("Data Source") = aFileName
                    DbName = System.IO.Path.GetFileNameWithoutExtension(aFileName)
                    DbADOConnection = DbConnection.ConnectionString
                    qDb = New GeODinDatabase(DbName, DbADOConnection, EnumDbSource.USR)

                Case ".sdf".ToLower
                    DbConnection = New System.Data.Common.DbConnectionStringBuilder()
                    DbConnection("Provider") = "Microsoft.SQLSERVER.CE.OLEDB.3.5"
                    DbConnection("Data Source") = aFileName
                    DbName = System.IO.Path.GetFileNameWithoutExtension(aFileName)
                    DbADOConnection = DbConnection.ConnectionString
                    qDb = New GeODinDatabase(DbName, DbADOConnection, EnumDbSource.USR)

                Case ".udl".ToLower
                    ' A data link file is marked in its name; "Site.udl" becomes "Site (udl)".
                    DbName = String.Format("{0} (udl)", System.IO.Path.GetFileNameWithoutExtension(aFileName))
                    DbADOConnection = String.Format("File Name={0}", aFileName)
                    qDb = New GeODinDatabase(DbName, DbADOConnection, EnumDbSource.USR)

                Case Else
                    UserMsg = String.Format(gGeODin.GetResTerm("errMsg_DdbCnn_FileType"), vbCrLf, System.IO.Path.GetExtension(aFileName))
                    gGeODin.Log.Warning(UserMsg, aFileName)
                    MsgBox(UserMsg, vbExclamation, gGeODin.GetResTitle("dbsTNodeAdd", ""))

            End Select

            ' qDb stays Nothing for an unsupported extension, so nothing is added. Otherwise the
            ' entry is added to the list before setState and Validate run on it.
            If Not (qDb Is Nothing) Then
                Me.Add(qDb)
                ' With the default DbsUsed this marks the document dirty and assigns an extension
                ' ID. A state that includes DbsOpen would also connect at once.
                qDb.setState(aDbState)
                qDb.Validate()
            End If

        End Sub

        ''' <summary>
        ''' For each database in use, reconnects through ConnectionInitialize and checks its saved
        ''' queries. The ArcMap table of contents is updated once, after all databases.
        ''' </summary>
        Friend Sub Validate()
            With gGeODin.Application
                Dim xDoc2 As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
                For Each qDb As GeODinDatabase In Me.FindAll(Function(db) db.State And EnumState.DbsUsed)
                    qDb.ConnectionInitialize()
                    qDb.Validate()
                Next
                xDoc2.UpdateContents()
            End With
        End Sub

        Friend Sub FClassesDrop()
            For Each db In Me
                ' Runs on every database, including unused ones, while ReplaceFClasses and
                ' RefreschFClasses only run on databases in use.
                db.Queries.FClassesDrop()
            Next
        End Sub

        Friend Sub ReplaceFClasses()
            For Each qDb In Me.FindAll(Function(db) db.State And EnumState.DbsUsed)
                qDb.Queries.ReplaceFClasses()
            Next
        End Sub

        Friend Sub RefreschFClasses()
            For Each qDb In Me.FindAll(Function(db) db.State And EnumState.DbsUsed)
                For Each qry In qDb.Queries.findQryWihtFClasses()
                    ' Updates each query's feature class, passing False, for every query with
                    ' feature classes in a database in use.
                    qry.FClassUpdate(False)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Returns the first query with a matching GUID, searching databases in list order. It
        ''' returns Nothing when no query matches or the list is empty.
        ''' </summary>
        Friend Function FindQuery(ByVal aGUID As String) As GeODinQuery

            FindQuery = Nothing
            With Me
                Dim foundQry As GeODinQuery
                For Each db As GeODinDatabase In Me
                    foundQry = db.Queries.Find(Function(qry) qry.GUID = aGUID)
                    If Not (foundQry Is Nothing) Then Exit For
                Next
                FindQuery = foundQry
            End With
        End Function
#End Region

    End Class

#End Region

#Region "class Properties"
    ''' <summary>
    ''' Filled by ReadDBProjects through Projects.update, and by Load for projects found in saved
    ''' queries.
    ''' </summary>
    Public Projects As GeODinProject.Collection = New GeODinProject.Collection()
    Public Queries As GeODinQuery.Collection = New GeODinQuery.Collection()
    ''' <summary>
    ''' Filled once per instance by InitializeFielNames. Dictionary.Add throws on a repeated key, so
    ''' that method must not run twice on the same object.
    ''' </summary>
    Friend FieldNames As New Dictionary(Of EnumFieldName, String)

    ''' <summary>
    ''' Newly generated by the parameterless-argument constructor, restored from the stream by Load.
    ''' GetNode uses it as the tree node key.
    ''' </summary>
    Private _GUID As String
    Private _Name As String
    Private _DbID As Integer
    ''' <summary>
    ''' Holds an EnumDbSource value. The Source property returns it as String.
    ''' </summary>
    Private _Source As Int32
    Private _State As EnumState
    Private _ADOConnection As String
    ''' <summary>
    ''' The single connection shared by all commands. ConnectionInitialize creates it through
    ''' NewConnection and leaves it closed, createDBCommand reopens it, and ConnectionDispose
    ''' disposes it and sets it to Nothing.
    ''' </summary>
    Private _DbCnn As System.Data.IDbConnection
    Private _DbUsr As String
    Private _DbPwd As String
    Private _DbTyp As EnumDbTyp
    Private _DbObjectMask As String
    Private _DbSchemaMask As String
    ''' <summary>
    ''' Merged by readDBGenTypes. An entry that IndexOf finds is overwritten in place instead of
    ''' added again, so re-reading does not duplicate types.
    ''' </summary>
    Private _GenTypes As List(Of GeODinGenType) = New List(Of GeODinGenType)
    Private _DS As System.Data.DataSet


    Public ReadOnly Property GUID() As String
        Get
            GUID = _GUID
        End Get
    End Property

    Public Property Name() As String
        Set(ByVal value As String)
            ' Values are ignored unless the database came from the user (USR), so registry names
            ' stay fixed.
            If (Me.Source = GeODinDatabase.EnumDbSource.USR) Then _Name = value
        End Set
        Get
            Name = _Name
        End Get
    End Property

    Public ReadOnly Property Source() As String
        Get
            Source = _Source
        End Get
    End Property

    Public Property DbUsr() As String
        Get
            DbUsr = _DbUsr
        End Get
        Set(ByVal value As String)
            _DbUsr = value
        End Set
    End Property

    Public Property DbPwd() As String
        Get
            DbPwd = _DbPwd
        End Get
        Set(ByVal value As String)
            _DbPwd = value
        End Set
    End Property

    Public ReadOnly Property DbTyp() As EnumDbTyp
        Get
            DbTyp = _DbTyp
        End Get
    End Property

    Friend ReadOnly Property AppName As String
        Get
            AppName = _Name
        End Get
    End Property

    ''' <summary>
    ''' For Access databases an empty user becomes a single space; other database types return the
    ''' stored value unchanged.
    ''' </summary>
    Friend ReadOnly Property AppUsr As String
        Get
            If (_DbTyp = EnumDbTyp.MsAccess) Then
                AppUsr = IIf(_DbUsr = "", " ", _DbUsr)
            Else
                AppUsr = _DbUsr
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same rule as AppUsr: an Access database with an empty password gives a single space.
    ''' </summary>
    Friend ReadOnly Property AppPwd As String
        Get
            If (_DbTyp = EnumDbTyp.MsAccess) Then
                AppPwd = IIf(_DbPwd = "", " ", _DbPwd)
            Else
                AppPwd = _DbPwd
            End If
        End Get
    End Property


    ''' <summary>
    ''' 0 to 4095 while the database is in use; -1 when it is not in use, or when SetXtnID found no
    ''' free number.
    ''' </summary>
    Public ReadOnly Property XtnID() As Integer
        Get
            Return _DbID
        End Get
    End Property

    Public ReadOnly Property State() As EnumState
        Get
            Return _State
        End Get
    End Property

    Public Property ADOConnection() As String
        Get
            Return _ADOConnection
        End Get
        Set(ByVal value As String)
            ' Disposing the connection also clears DbsOpen, so the next open builds a connection
            ' from the new string.
            _ADOConnection = value
            ConnectionDispose()
        End Set
    End Property

    Public ReadOnly Property ObjectMask() As String
        Get
            Return _DbObjectMask
        End Get
    End Property

    Public ReadOnly Property SchemaMask() As String
        Get
            Return _DbSchemaMask
        End Get
    End Property

    Private _SpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
    ''' <summary>
    ''' The getter builds a default on first read: an unknown coordinate system with high precision,
    ''' its domain taken from the horizon and default XY and Z resolutions. The default is kept in
    ''' the field, so later reads return the same object.
    ''' </summary>
    Public Property SpatialReference() As ESRI.ArcGIS.Geometry.ISpatialReference
        Get
            If (_SpatialReference Is Nothing) Then

                _SpatialReference = New ESRI.ArcGIS.Geometry.UnknownCoordinateSystemClass
                Dim pCP As ESRI.ArcGIS.Geometry.IControlPrecision2 = _SpatialReference
                pCP.IsHighPrecision = True

                Dim pSRR As ESRI.ArcGIS.Geometry.ISpatialReferenceResolution = _SpatialReference
                pSRR.ConstructFromHorizon()
                pSRR.SetDefaultXYResolution()
                pSRR.SetDefaultZResolution()

            End If
            Return _SpatialReference
        End Get

        Set(ByVal value As ESRI.ArcGIS.Geometry.ISpatialReference)
            With gGeODin.Application
                Dim xDoc2 As ESRI.ArcGIS.ArcMapUI.IMxDocument = CType(.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)

                Dim _sSpatialReference As ESRI.ArcGIS.Geometry.ISpatialReference
                Dim _FCRefreshList As List(Of GeODinQuery)

                _FCRefreshList = New List(Of GeODinQuery)

                ' A Nothing value clears a reference that was set. Otherwise an unchanged
                ' reference, compared by content, leaves everything as it is and nothing is
                ' refreshed.
                If (value Is Nothing And Not _SpatialReference Is Nothing) Then
                    ' Lösche Spatial Reference
                ElseIf ArcMapClassGeODin.Fg.ArcObjectsLib.CompareSpatialReferences(value, _SpatialReference) Then
                    'nichts ändern
                    Exit Property
                End If

                ' Sideffects abhandeln:

                _sSpatialReference = _SpatialReference
                ' The new clone is stored before the queries are touched, and the old reference is
                ' kept in _sSpatialReference so either Catch can put it back.
                _SpatialReference = ArcMapClassGeODin.Fg.ArcObjectsLib.CloneMe(value)

                Try

                    ' Only queries with feature classes and no spatial reference of their own are
                    ' affected by the database's reference.
                    _FCRefreshList = Queries.findQryWihtFClasses.FindAll(Function(aQry) Not aQry.HasSpatialReference)

                    ' Every affected query is checked before any is updated, so one query that
                    ' cannot change aborts with nothing altered.
                    For Each qry As GeODinQuery In _FCRefreshList
                        If (Not qry.SpatialReferenceCanUpdate) Then Throw New ApplicationException(String.Format("Spatial Reference of Database {0} could not be altered", Me.Name))
                    Next

                    For Each qry As GeODinQuery In _FCRefreshList
                        qry.SpatialReferenceUpdate()
                    Next

                Catch adoEx As ApplicationException
                    ' The old reference is restored and the exception passed on, so the Settings
                    ' page's Apply does not clear its changed flag.
                    _SpatialReference = _sSpatialReference
                    Throw adoEx
                Catch ex As Exception
                    _SpatialReference = _sSpatialReference
                    Throw ex
                End Try

                ' The map view is redrawn only when at least one feature class was updated.
                If (_FCRefreshList.Count() > 0) Then
                    xDoc2.ActiveView.Refresh()
                End If

            End With

        End Set

    End Property

    Public Sub SetDirty()
        gGeODin.SetDirty()
    End Sub
#End Region

#Region "class Methods"
    ''' <summary>
    ''' Used by Load, which sets GUID, name, connection string and spatial reference itself. No GUID
    ''' is generated and no name check is made here.
    ''' </summary>
    Public Sub New()
        InitializeFielNames()
    End Sub

    ''' <summary>
    ''' Each new instance gets a new GUID. A non-String ADOConnection argument leaves the connection
    ''' string unset.
    ''' </summary>
    Public Sub New( _
        ByRef Name As String, _
        ByRef ADOConnection As Object, _
        ByRef Source As EnumDbSource _
        )

        _GUID = System.Guid.NewGuid.ToString
        _Name = Name
        _Source = Source
        If (TypeOf (ADOConnection) Is String) Then
            _ADOConnection = ADOConnection
        End If

        '' Name
        _Name = IIf(_Name <> "", _Name, getNameFromADOConnection())
        _Name = IIf(_Name <> "", _Name, "New Connection")

        ' Avoid Multiples:
        Dim c As Integer
        Dim n As String
        Dim qExt As GeODinExtension = GeODinExtension.GetGeODinExtension()
        ' Only user-added connections are renamed, and only when the extension instance exists.
        ' Example: if "Site" is taken, the loop tries "Site (2)", then "Site (3)", until no
        ' database in the extension has that name.
        If (qExt IsNot Nothing) AndAlso (_Source = EnumDbSource.USR) Then
            n = _Name
            c = 1
            While qExt.Databases.Exists(Function(qdb As GeODinDatabase) (qdb.Name = _Name))
                c += 1
                _Name = String.Format("{0} ({1})", n, c)
            End While
        End If

        ' Both masks start as "%", the SQL LIKE pattern that matches any text.
        _DbObjectMask = "%"
        _DbSchemaMask = "%"

        InitializeFielNames()

    End Sub

    Private Sub InitializeFielNames()
        FieldNames.Add(EnumFieldName.PrjID, "PRJ_ID")
        FieldNames.Add(EnumFieldName.LocID, "LOCID")
        FieldNames.Add(EnumFieldName.InvID, "INVID")
        FieldNames.Add(EnumFieldName.CoordX1, "SQL_X1")
        FieldNames.Add(EnumFieldName.CoordY1, "SQL_Y1")
        FieldNames.Add(EnumFieldName.CoordZ1, "SQL_Z1")
    End Sub

    ''' <summary>
    ''' Gives a database in use an ID from 0 to 4095 that no other database has. It first tries the
    ''' highest ID + 1, where unassigned -1 entries count as -1: IDs {-1, 0, 3} give 4. Above 4095,
    ''' it tries the lowest ID - 1, where -1 entries count as 4096: {5, 4095} give 4. If that is
    ''' below 0, it scans 1 to 4094 for the first free ID. Any state without DbsUsed sets -1.
    ''' </summary>
    Private Sub SetXtnID(ByVal aState As EnumState)
        Dim dbID As Int32
        Const cMIN As Integer = 0 'und auch größer
        Const cMAX As Integer = 4095 'und auch kleiner
        Const cUNK As Integer = cMIN - 1  'Unknown
        dbID = cUNK
        If (aState And EnumState.DbsUsed) Then      ' DB wird in Benutzung genommen:
            If (dbID = cUNK) Then
                dbID = gGeODin.Databases.Max(Function(db) IIf(db.XtnID = cUNK, cMIN - 1, db.XtnID)) + 1
                dbID = IIf(dbID > cMAX, cUNK, dbID)
            End If
            If (dbID = cUNK) Then
                dbID = gGeODin.Databases.Min(Function(db) IIf(db.XtnID = cUNK, cMAX + 1, db.XtnID)) - 1
                dbID = IIf(dbID < cMIN, cUNK, dbID)
            End If
            If (dbID = cUNK) Then
                For i As Integer = cMIN + 1 To cMAX - 1
                    If (gGeODin.Databases.FindIndex(Function(db) db.XtnID = i) = -1) Then
                        dbID = i
                        Exit For
                    End If
                Next
            End If
            ' Reached only when all three ways failed. _DbID is then stored as -1.
            If dbID = cUNK Then Debug.Print("vbs!!!")
        Else
            dbID = cUNK
        End If
        _DbID = dbID
    End Sub

    ''' <summary>
    ''' Removes the database only from the dock window's tree and its add-database menu; state and
    ''' connection stay unchanged. Compress calls it before removing the entry from the list.
    ''' </summary>
    Friend Sub Clear()
        With gGeODin
            If (Not .DockWin Is Nothing) Then
                .DockWin.TVwDatabases_RemoveNode(Me)
                .DockWin.ConMenDatabaseAdd_RemoveItem(Me)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Only adds bits, in a fixed order: used, then open, then failure. DbsUsed does its work only
    ''' on the first change from unused, so repeated calls neither mark the document dirty nor
    ''' assign a new ID. DbsOpen runs ConnectionInitialize, which sets the used bit itself and
    ''' reports its own failures through the failure bit. DbsFailure disposes the connection and
    ''' sets the bit.
    ''' </summary>
    Public Sub setState(ByVal aState As EnumState)

        Dim stmp As EnumState
        stmp = aState
        stmp = stmp And Not EnumState.Unknown

        If (stmp And EnumState.DbsUsed) AndAlso ((Me._State And EnumState.DbsUsed) = 0) Then
            SetDirty()
            SetXtnID(EnumState.DbsUsed)
            _State = _State Or EnumState.DbsUsed
        End If
        If (stmp And EnumState.DbsOpen) Then ConnectionInitialize()
        If (stmp And EnumState.DbsFailure) Then
            ConnectionDispose()
            _State = _State Or EnumState.DbsFailure
        End If

    End Sub

    ''' <summary>
    ''' Opens first. The used bit clears failure and assigns a new ID on every call. The failure bit
    ''' clears open and used. Finally all requested bits are added. Example: DbsUsedFailure (9)
    ''' clears failure, assigns an ID, clears open and used, then sets used and failure again.
    ''' </summary>
    Public Sub setState_01(ByVal aState As EnumState)

        Dim stmp As EnumState

        stmp = aState
        stmp = stmp And Not EnumState.Unknown

        If (stmp And EnumState.DbsOpen) Then
            ConnectionInitialize()
        End If

        If (stmp And EnumState.DbsUsed) Then
            _State = _State And Not EnumState.DbsFailure
            SetDirty()
            SetXtnID(EnumState.DbsUsed)
        End If

        If (stmp And EnumState.DbsFailure) Then
            _State = _State And Not EnumState.DbsOpen
            _State = _State And Not EnumState.DbsUsed
        End If

        _State = _State Or stmp

    End Sub

    ''' <summary>
    ''' Clearing DbsUsed also clears DbsOpen: feature classes are dropped and the ID is reset,
    ''' because "Not DbsUsed" is -9 and -9 And 8 is 0, which takes SetXtnID's -1 branch. Clearing
    ''' DbsOpen disposes the connection. The requested bits are removed from _State last.
    ''' </summary>
    Public Sub resetState(ByVal aState As EnumState)

        Dim stmp As EnumState

        stmp = aState
        stmp = stmp And Not EnumState.Unknown

        If (stmp And EnumState.DbsUsed) Then
            SetDirty()
            stmp = stmp Or EnumState.DbsOpen
            Queries.FClassesDrop()
            SetXtnID(Not EnumState.DbsUsed)
        End If

        If (stmp And EnumState.DbsOpen) Then
            ConnectionDispose()
        End If

        _State = _State And Not stmp

    End Sub

    ''' <summary>
    ''' Returns the file name without extension of the first key named "data source", ignoring case.
    ''' "Provider=...;Data Source=C:\data\Site.mdb" gives "Site". When no such key exists the loop
    ''' ends and the function returns Nothing.
    ''' </summary>
    Private Function getNameFromADOConnection()

        Dim OleDbConnectionStringBuilder As New System.Data.Common.DbConnectionStringBuilder
        OleDbConnectionStringBuilder.ConnectionString = _ADOConnection

        For Each Key As String In OleDbConnectionStringBuilder.Keys

            Select Case Key.ToLower

                Case "data source"
                    Dim __Name = System.IO.Path.GetFileNameWithoutExtension(OleDbConnectionStringBuilder(Key))
                    Return __Name

                Case Else

            End Select

        Next

    End Function

    Private Function getSchemaMaskFromADOConnection()

        Dim OleDbConnectionStringBuilder As New System.Data.Common.DbConnectionStringBuilder
        OleDbConnectionStringBuilder.ConnectionString = _ADOConnection

        For Each Key As String In OleDbConnectionStringBuilder.Keys
            Select Case Key.ToLower
                Case "user id"
                    Dim __Name = System.IO.Path.GetFileNameWithoutExtension(OleDbConnectionStringBuilder(Key))
                    Exit For
                Case Else
            End Select
        Next

    End Function

    ''' <summary>
    ''' Case-insensitive comparison of the whole strings, so the same settings written with
    ''' different spacing or key order count as different. Both connection strings must be set,
    ''' because ToLower is called on each.
    ''' </summary>
    Friend Shared Function ADOConnectionEquals(ByRef ObjA As GeODinDatabase, ByRef ObjB As GeODinDatabase) As Boolean
        With ObjA
            ADOConnectionEquals = True
            ADOConnectionEquals = (._ADOConnection.ToLower = ObjB._ADOConnection.ToLower)
        End With

    End Function

    ''' <summary>
    ''' Same reference gives SameObjects. Equal connection strings give ObjA_DuplicateFavorit when A
    ''' is not in use; otherwise ObjB_DuplicateFavorit when B is not in use; otherwise Duplicates.
    ''' Every other case stays Different. Compress uses the result to choose which entry to remove.
    ''' </summary>
    Friend Shared Function Compare(ByRef ObjA As GeODinDatabase, ByRef ObjB As GeODinDatabase) As GeODinDatabaseComparison
        With ObjA

            Compare = GeODinDatabaseComparison.Different
            If (Object.Equals(ObjA, ObjB)) Then
                Compare = GeODinDatabaseComparison.SameObjects
            ElseIf (GeODinDatabase.ADOConnectionEquals(ObjA, ObjB)) Then
                If (.State And GeODinDatabase.EnumState.DbsUsed) = 0 Then
                    Compare = GeODinDatabaseComparison.ObjA_DuplicateFavorit
                ElseIf (ObjB.State And GeODinDatabase.EnumState.DbsUsed) = 0 Then
                    Compare = GeODinDatabaseComparison.ObjB_DuplicateFavorit
                Else
                    Compare = GeODinDatabaseComparison.Duplicates
                End If
            End If

        End With

    End Function

    ''' <summary>
    ''' Works on the queries saved with the document: with the failure bit set their feature classes
    ''' are hidden, otherwise each query validates itself. Any exception is swallowed, so one
    ''' failing query ends the loop for the queries after it.
    ''' </summary>
    Friend Sub Validate()

        Try

            If (Me.State And EnumState.DbsFailure) Then

                '' DB nicht online
                For Each qry In Me.Queries.atMXD_SaveLoad
                    Call qry.FClassHide()
                Next

            Else

                '' MXD-Definition Logik abhandeln!
                ' Info-Anreicherungen:
                For Each qry In Me.Queries.atMXD_SaveLoad
                    qry.validate()
                Next

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Writes the database's property set, then one record per saved query, in that order. QCnt
    ''' tells Load how many query records to read after the set. The user and password are not
    ''' stored in the set.
    ''' </summary>
    Public Sub [Save](ByVal pstm As ESRI.ArcGIS.esriSystem.IStream, ByVal fClearDirty As Integer)

        Dim qPersist As ESRI.ArcGIS.esriSystem.IPersistStream
        Dim qProps As ESRI.ArcGIS.esriSystem.IPropertySet2
        Dim qQrys As List(Of GeODinQuery) = Me.Queries.atMXD_SaveLoad

        qProps = New ESRI.ArcGIS.esriSystem.PropertySetClass
        qProps.SetProperty("GUID", _GUID)
        qProps.SetProperty("DbID", _DbID)
        qProps.SetProperty("Name", _Name)
        qProps.SetProperty("CStr", _ADOConnection)
        ' Writes the field and not the property, so a reference that was never read or set is
        ' stored as Nothing and is not built here.
        qProps.SetProperty("SRef", _SpatialReference)
        qProps.SetProperty("QCnt", qQrys.Count)

        qPersist = qProps
        qPersist.Save(pstm, fClearDirty)

        For Each qry In qQrys
            qry.Save(pstm, fClearDirty)
        Next

    End Sub

    ''' <summary>
    ''' Reads the property set and then exactly QCnt query records from the same stream, the order
    ''' Save writes them. An error while reading queries is swallowed and keeps those already read.
    ''' A saved reference that is not an ISpatialReference becomes Nothing, and the getter's default
    ''' applies later.
    ''' </summary>
    Public Shared Function Load(ByVal pstm As ESRI.ArcGIS.esriSystem.IStream) As GeODinDatabase

        Dim qPersist As ESRI.ArcGIS.esriSystem.IPersistStream
        Dim qProps As ESRI.ArcGIS.esriSystem.IPropertySet2 = New ESRI.ArcGIS.esriSystem.PropertySetClass
        qPersist = qProps
        qPersist.Load(pstm)

        '' Datenbank-Session definieren
        Dim qCntQry As Integer
        Dim qDb As GeODinDatabase = New GeODinDatabase

        qDb._GUID = qProps.GetProperty("GUID")
        qDb._DbID = qProps.GetProperty("DbID")
        qDb._Name = qProps.GetProperty("Name")
        qDb._ADOConnection = qProps.GetProperty("CStr")
        qDb._SpatialReference = TryCast(qProps.GetProperty("SRef"), ESRI.ArcGIS.Geometry.ISpatialReference)

        ' Queries-Liste der Datenbank-Session aufbauen
        Try
            qCntQry = qProps.GetProperty("QCnt")
            For i As Integer = 1 To qCntQry
                qDb.Queries.Add(New GeODinQuery(qDb, pstm))
            Next
        Catch ex As Exception
        End Try

        'Add Project from Query to current Database Session
        For Each qry As GeODinQuery In qDb.Queries.DistinctProjects
            ' A query's database PrjID is always "DBDEF", so every project found in the queries
            ' other than that level is added, with state PrjUnknown.
            If (qry.PrjID <> qry.Database.PrjID) Then
                qDb.Projects.Add(New GeODinProject(qDb, qry.PrjID, qry.PrjName, "", "", GeODinProject.StateEnum.PrjUnknown))
            End If
        Next

        ' The new instance is not yet in use, so this marks the document dirty and runs SetXtnID
        ' for it.
        qDb.setState(EnumState.DbsUsed)

        Return qDb
    End Function

    ''' <summary>
    ''' A connection for the connection string: MariaDB through MySqlConnector when the provider
    ''' is "MySqlConnector", otherwise OLE DB, which this runtime does not have. "File Name"
    ''' names a data link file, whose last line is the connection string; the other keys are
    ''' added to it.
    ''' </summary>
    Friend Shared Function NewConnection(ByVal aConnectionString As String) As System.Data.IDbConnection
        Dim lBuilder As New System.Data.Common.DbConnectionStringBuilder With {.ConnectionString = aConnectionString}
        If lBuilder.ContainsKey("File Name") Then
            ' A data link file is read as text. Its last line is parsed as the base string, and
            ' the original keys other than "File Name" are copied over it, replacing values with
            ' the same key.
            Dim lLink As New System.Data.Common.DbConnectionStringBuilder With {.ConnectionString = System.IO.File.ReadAllLines(CStr(lBuilder("File Name"))).Last()}
            lBuilder.Remove("File Name")
            For Each lKey As String In lBuilder.Keys
                lLink(lKey) = lBuilder(lKey)
            Next
            lBuilder = lLink
        End If
        If lBuilder.ContainsKey("Provider") AndAlso CStr(lBuilder("Provider")) = "MySqlConnector" Then
            ' The Provider key is only a marker for choosing the class, so it is removed and only
            ' the remaining keys reach MySqlConnection.
            lBuilder.Remove("Provider")
            Return New MySqlConnector.MySqlConnection(lBuilder.ConnectionString)
        End If
        ' The Mono.Runtime type exists only on Mono, so this check stops there before OLE DB is
        ' used.
        If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New NotSupportedException("OLE DB is not available on this runtime.")
        Return New System.Data.OleDb.OleDbConnection(lBuilder.ConnectionString)
    End Function

    ''' <summary>
    ''' Clears DbsOpen even when no connection exists, so the bit never outlives the connection.
    ''' </summary>
    Private Sub ConnectionDispose()
        If (Not _DbCnn Is Nothing) Then
            _DbCnn.Dispose()
            _DbCnn = Nothing
        End If
        _State = _State And Not EnumState.DbsOpen
    End Sub

    ''' <summary>
    ''' Never throws: every failure ends in the outer Catch, which disposes the connection, so
    ''' callers learn the result only from the DbsOpen and DbsFailure bits. The provider sets the
    ''' database type and whether to show the login dialog. The connection is then opened once and
    ''' closed again, and the GeODin tables are checked. DbsOpen is set only when all of these steps
    ''' succeed.
    ''' </summary>
    Private Sub ConnectionInitialize()

        Dim atGeoDinProvider As String
        ' Default key names for credentials that the string does not contain. If the string has
        ' such a key, the loop replaces the name with the one used in the string, so the login
        ' values later replace that entry instead of adding a second one.
        Dim atDbUsrUsr As String = "user id"
        Dim atDbUsrPwd As String = "password"
        ' Placeholders that stay in place when the string has no such key. They appear in none of
        ' the yes/no lists below, so the provider's default for the login is kept.
        Dim atDbUsrPwi As String = "¿"
        Dim atDbUsrInt As String = "¿"
        Dim sDbUsrPwd As Boolean

        Try

            '' Alles dicht machen:
            _State = _State Or EnumState.DbsUsed
            ' Failure is cleared before retrying and DbsUsed is set directly, without SetXtnID.
            ' Any earlier connection is disposed first.
            _State = _State And Not EnumState.DbsFailure
            ConnectionDispose()

            '' Prüfen, ob passender Provider!
            Dim cb As New System.Data.Common.DbConnectionStringBuilder()
            cb.ConnectionString = _ADOConnection
            For Each Key As String In cb.Keys
                Select Case Key.ToLower
                    Case "provider"
                        atGeoDinProvider = cb(Key)
                    Case "user id"
                        atDbUsrUsr = Key
                        _DbUsr = cb(Key)
                    Case "password", "pwd"
                        atDbUsrPwd = Key
                        _DbPwd = cb(Key)
                    Case "persist security info"
                        atDbUsrPwi = cb(Key)
                    Case "integrated security", "trusted_connection"
                        atDbUsrInt = cb(Key)
                End Select
            Next

            '' Provider-Abhängige Variable (Secure Password)
            Select Case True
                ' Access and SQL Server Compact show the login only when "Persist Security Info"
                ' is no or false; for example "Persist Security Info=False" finds "false" in the
                ' list and shows the login dialog.
                Case atGeoDinProvider Like "Microsoft.Jet.OLEDB*" Or atGeoDinProvider Like "Microsoft.ACE.OLEDB*"
                    _DbTyp = EnumDbTyp.MsAccess
                    sDbUsrPwd = False
                    sDbUsrPwd = IIf("|no|false|".IndexOf(atDbUsrPwi.ToLower) = -1, sDbUsrPwd, True)
                Case atGeoDinProvider Like "Microsoft.SQLSERVER.CE.OLEDB*"
                    _DbTyp = EnumDbTyp.MsSdf
                    sDbUsrPwd = False
                    sDbUsrPwd = IIf("|no|false|".IndexOf(atDbUsrPwi.ToLower) = -1, sDbUsrPwd, True)
                ' Server providers ask for a login by default. "Persist Security Info" set to yes
                ' or true, or integrated security set to yes, true or sspi, skips the dialog; for
                ' example "Integrated Security=SSPI" opens without asking.
                Case atGeoDinProvider Like "MSDAORA*"
                    _DbTyp = EnumDbTyp.MSDAORA
                    sDbUsrPwd = True
                    sDbUsrPwd = IIf("|yes|true|".IndexOf(atDbUsrPwi.ToLower) = -1, sDbUsrPwd, False)
                    sDbUsrPwd = IIf("|yes|true|sspi|".IndexOf(atDbUsrInt.ToLower) = -1, sDbUsrPwd, False)
                Case atGeoDinProvider = "MySqlConnector"
                    ' MariaDB: a server like SQL Server, asking for a login unless the string
                    ' keeps its credentials.
                    _DbTyp = EnumDbTyp.Unknown
                    sDbUsrPwd = True
                    sDbUsrPwd = IIf("|yes|true|".IndexOf(atDbUsrPwi.ToLower) = -1, sDbUsrPwd, False)
                Case atGeoDinProvider Like "SQLOLEDB*"
                    _DbTyp = EnumDbTyp.SQLOLEDB
                    sDbUsrPwd = True
                    sDbUsrPwd = IIf("|yes|true|".IndexOf(atDbUsrPwi.ToLower) = -1, sDbUsrPwd, False)
                    sDbUsrPwd = IIf("|yes|true|sspi|".IndexOf(atDbUsrInt.ToLower) = -1, sDbUsrPwd, False)
                ' A string with no Provider key also lands here, since the empty provider matches
                ' none of the cases. OK continues with server-style login rules; Cancel sets the
                ' failure bit and throws, and the outer Catch handles it.
                Case Else
                    Dim UserMsgPrv As String = String.Format(gGeODin.GetResTerm("dlgMsg_DbCnn_ProviderUnknown"), vbCrLf, atGeoDinProvider)
                    Dim UserMsgQst As String = String.Format(gGeODin.GetResTerm("dlgMsg_DbCnn_ProviderQuestion"), vbCrLf, _Name)
                    gGeODin.Log.Warning(UserMsgPrv)
                    Select Case MessageBox.Show( _
                            UserMsgPrv & UserMsgQst _
                            , gGeODin.GetResTitle("dlgTitel_DbCnn_Open", "") _
                            , MessageBoxButtons.OKCancel _
                            , MessageBoxIcon.Question _
                            )
                        Case Windows.Forms.DialogResult.OK
                            _DbTyp = EnumDbTyp.Unknown
                            sDbUsrPwd = True
                            sDbUsrPwd = IIf("|yes|true|".IndexOf(atDbUsrPwi.ToLower) = -1, sDbUsrPwd, False)
                            sDbUsrPwd = IIf("|yes|true|sspi|".IndexOf(atDbUsrInt.ToLower) = -1, sDbUsrPwd, False)
                        Case Windows.Forms.DialogResult.Cancel
                            Dim UserMsg As String = String.Format(gGeODin.GetResTerm("dlgMsg_DbCnn_ProviderCanceled"), vbCrLf, _Name, atGeoDinProvider)
                            gGeODin.Log.Warning(UserMsg)
                            _State = _State Or EnumState.DbsFailure
                            Throw New ApplicationException(UserMsg)
                    End Select
            End Select

            '' Login (PW & User)
            If (sDbUsrPwd) Then
                ' The dialog gets this database as its Tag. After it closes, _DbUsr and _DbPwd are
                ' written into the builder under the key names found or defaulted above.
                With New GeODinDatabaseLogin
                    .Tag = Me
                    .ShowDialog()
                    ' Anything but OK is logged, shown to the user and thrown, so the connection
                    ' is not tried.
                    If (Not .DialogResult = Windows.Forms.DialogResult.OK) Then
                        Dim strUsrMsgOp As String = String.Format(gGeODin.GetResTerm("dlgMsg_DbCnn_ErrorOnOpen"), vbCrLf, Me.Name)
                        Dim strUsrMsgCa As String = String.Format(gGeODin.GetResTerm("dlgMsg_DbCnn_LoginCanceled"), vbCrLf, Me.Name)
                        gGeODin.Log.Exlamation(strUsrMsgOp, strUsrMsgCa)
                        MsgBox(strUsrMsgOp & strUsrMsgCa _
                            , MsgBoxStyle.Exclamation _
                            , gGeODin.GetResTitle("dlgTitel_DbCnn_Open", "") _
                            )
                        Throw New ApplicationException(strUsrMsgCa)
                    End If
                    cb.Add(atDbUsrUsr, _DbUsr)
                    cb.Add(atDbUsrPwd, _DbPwd)
                End With
            End If

            '' First Open connection
            Try
                ' A test open: the connection is closed again right away but kept in _DbCnn, so
                ' createDBCommand can reopen it for the table check and the reads below.
                _DbCnn = NewConnection(cb.ConnectionString)
                _DbCnn.Open()
                _DbCnn.Close()
            Catch ex As Exception
                Dim strUsrMsgOp As String = String.Format(gGeODin.GetResTerm("dlgMsg_DbCnn_ErrorOnOpen"), vbCrLf, Me.Name)
                gGeODin.Log.Exlamation(strUsrMsgOp, ex.Message)
                MsgBox(strUsrMsgOp & vbCrLf & ex.Message _
                    , MsgBoxStyle.Exclamation _
                    , gGeODin.GetResTitle("dlgTitel_DbCnn_Open", "") _
                    )
                _State = _State Or EnumState.DbsFailure
                Throw ex
            End Try

            '' Prüfen, ob GeODin-Datenbank:
            If (DbTblExists("GEODIN_SYS_LOCTYPES") And DbTblExists("GEODIN_SYS_INVTYPES")) Then
                readDBGenTypes(GeODinGenTypeEnum.LocType)
                readDBGenTypes(GeODinGenTypeEnum.InvType)
                ' Projects are read last, after the location and inventory types.
                ReadDBProjects()            'Projekt-Table ist zwingend!
            Else
                Dim strUsrMsg As String
                strUsrMsg = String.Format(gGeODin.GetResTerm("dlgMsg_DbCnn_NoGeODin"), vbCrLf, _Name)
                gGeODin.Log.Exlamation(strUsrMsg)
                _State = _State Or EnumState.DbsFailure
                Throw New ApplicationException(strUsrMsg)
            End If

            ' Reached only after the connection, the table check and the reads succeeded.
            _State = _State Or EnumState.DbsOpen

        Catch ex As Exception

            ' Disposes whatever connection was created and clears DbsOpen. The failure bit keeps
            ' whatever the failing path set.
            ConnectionDispose()

        End Try

    End Sub

    ''' <summary>
    ''' Reduces _State to at most the used bit, reuses an existing connection or creates one from
    ''' the stored string, and then reads types and projects. Success sets open and clears failure;
    ''' a failed read sets failure instead. Only a failure to open the connection is shown in a
    ''' message box.
    ''' </summary>
    Private Sub ConnectionInitialize_01()

        _State = _State And EnumState.DbsUsed

        If _DbCnn Is Nothing Then
            _DbCnn = NewConnection(_ADOConnection)
        End If

        Try

            ConnectionOpen()

            ' Wenn Connection mit definierten Provider Konstrukten:
            Try

                readDBGenTypes(GeODinGenTypeEnum.LocType)
                readDBGenTypes(GeODinGenTypeEnum.InvType)
                ReadDBProjects()            'Projekt-Table ist zwingend!

                _State = _State Or EnumState.DbsOpen
                _State = _State And Not EnumState.DbsFailure

            Catch ex As Exception

                _State = _State And Not EnumState.DbsOpen
                _State = _State Or EnumState.DbsFailure

            End Try

            ConnectionClose()

        Catch ex As Exception

            _State = _State And Not EnumState.DbsOpen
            gGeODin.Log.Warning(ex.Message)
            MsgBox(ex.Message _
                , MsgBoxStyle.Exclamation _
                , gGeODin.GetResTitle("dlgTitel_DbCnn_Open", "") _
                )

        End Try

    End Sub

    Private Sub ConnectionOpen()
        If (_DbCnn.State = ConnectionState.Closed) Then _DbCnn.Open()
    End Sub

    Private Sub ConnectionClose()
        If Not (_DbCnn Is Nothing) Then _DbCnn.Close()
    End Sub

    ''' <summary>
    ''' Opens the shared connection when it is closed and leaves it open for the caller.
    ''' ConnectionInitialize must have created it first; after ConnectionDispose the field is
    ''' Nothing and this call fails.
    ''' </summary>
    Friend Function createDBCommand(Optional ByVal CommandText As String = "") As System.Data.IDbCommand

        If (_DbCnn.State = System.Data.ConnectionState.Closed) Then _DbCnn.Open()
        createDBCommand = _DbCnn.CreateCommand()
        If (CommandText <> String.Empty) Then
            createDBCommand.CommandText = CommandText
        End If

    End Function

    ''' <summary>
    ''' "WHERE 0=9" can match no row, so the query only checks that the table can be read. Any error
    ''' gives False; a failed execution is logged as a missing table, and a failure to create the
    ''' command is logged as critical.
    ''' </summary>
    Private Function DbTblExists( _
        ByVal aTblName As String _
        ) As Boolean

        Dim cmd As System.Data.IDbCommand
        Dim dr As System.Data.IDataReader

        DbTblExists = False

        Try
            cmd = createDBCommand(String.Format("SELECT * FROM {0} WHERE 0=9", aTblName))
            Try
                dr = cmd.ExecuteReader()
                dr.Dispose()
                gGeODin.Log.Information(String.Format(gGeODin.GetResTerm("dbTblExists_LogInformation"), Me.Name, aTblName))
                DbTblExists = True
            Catch exCmd As Exception
                gGeODin.Log.Exlamation(String.Format(gGeODin.GetResTerm("dbTblEixsts_LogExlamation"), Me.Name, aTblName))
            End Try
            cmd.Dispose()
        Catch ex As Exception
            gGeODin.Log.Critical(String.Format("GeODinDatabase.DbTblExists(""{0}"")", aTblName), ex.Message, ex.StackTrace)
        End Try

    End Function

    Private Sub readDBGenTypes(ByVal aKind As GeODinGenTypeEnum)

        Dim cmd As System.Data.IDbCommand
        Dim r As System.Data.IDataReader
        Dim sSQL As String

        Select Case aKind

            Case GeODinGenTypeEnum.LocType
                ' Both type tables are read into the same three aliases, qDESC, qNAME and qOPT, so
                ' one loop can build GeODinGenType objects from either.
                sSQL = "select GEN_DESC as qDESC, GEN_NAME as qNAME, GEN_OPT as qOPT from GEODIN_SYS_LOCTYPES"

            Case GeODinGenTypeEnum.InvType
                sSQL = "select INV_TYPE as qDESC, INV_NAME as qNAME, INV_OPT as qOPT from GEODIN_SYS_INVTYPES"

            Case Else
                ' The impossible condition returns no rows for any other kind, so the list stays
                ' as it is.
                sSQL = "select GEN_DESC as qDESC, GEN_NAME as qNAME, GEN_OPT as qOPT from GEODIN_SYS_LOCTYPES where 0=9"

        End Select

        Try
            cmd = createDBCommand(sSQL)
            r = cmd.ExecuteReader()
            While (r.Read)

                Dim Gt As GeODinGenType
                Dim idx As Long

                Gt = New GeODinGenType( _
                        aKind _
                        , r.Item("qDESC") _
                        , r.Item("qNAME") _
                        , CLng(r.Item("qOPT")) _
                        )

                ' A type already in the list is overwritten in place, so calling the method again
                ' updates entries instead of duplicating them.
                idx = _GenTypes.IndexOf(Gt)
                If idx = -1 Then
                    _GenTypes.Add(Gt)
                Else
                    _GenTypes.Item(idx).overwrite(Gt)
                End If

            End While
        Catch ex As Exception
            '' Datenbank ist kein GeODin-Projekt - Table unbenannt oder
        Finally
            ' A failure to create the command or read the data is swallowed, so a database without
            ' these tables gets no types.
            If (Not r Is Nothing) Then r.Dispose()
            If (Not cmd Is Nothing) Then cmd.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Reads project rows whose PRJ_ID matches the LIKE pattern, by default "%" for all projects.
    ''' Single quotes are doubled, so A'B becomes 'A''B'. NULL aliases and users become "". The
    ''' three nested Try blocks log separately whether creating the command, running it, or reading
    ''' the rows failed.
    ''' </summary>
    Friend Sub ReadDBProjects(Optional ByVal aPrjID As String = "%")

        Dim cmd As System.Data.IDbCommand
        Dim r As System.Data.IDataReader
        Dim sSQL As String

        Try

            sSQL = String.Format( _
                    "SELECT * FROM LOCPRMGR WHERE PRJ_ID LIKE '{0}'" _
                    , Replace(aPrjID, "'", "''") _
                )
            cmd = createDBCommand(sSQL)

            Try

                r = cmd.ExecuteReader()

                Try
                    While (r.Read)
                        ' Projects.update receives every row, so repeated reads go through that
                        ' collection's own handling of known projects.
                        Me.Projects.update( _
                            Me _
                            , r.Item("PRJ_ID") _
                            , r.Item("PRJ_NAME") _
                            , IIf(IsDBNull(r.Item("PRJ_ALIAS")), "", r.Item("PRJ_ALIAS")) _
                            , IIf(IsDBNull(r.Item("PRJ_USER")), "", r.Item("PRJ_USER")) _
                            )
                    End While
                Catch ex As Exception
                    gGeODin.Log.Critical( _
                                    "GeODinDatabase.ReadDBProjects:: Projekt-Liste konnte nicht erstellt werden!" _
                                    , sSQL _
                                    , ex.Message _
                                    , ex.StackTrace _
                                    )
                Finally
                    r.Dispose()
                End Try

            Catch ex As Exception
                gGeODin.Log.Warning( _
                                "GeODinDatabase.ReadDBProjects:: SQL-Abfrage konnte nicht ausgeführt werden!" _
                                , sSQL _
                                , ex.Message _
                                , ex.StackTrace _
                                )
            Finally
                cmd.Dispose()
            End Try

        Catch ex As Exception
            gGeODin.Log.Critical( _
                            "GeODinDatabase.ReadDBProjects:: DB-Kommando konnte nicht erstellt werden!" _
                            , ex.Message _
                            , ex.StackTrace _
                            )
        End Try


    End Sub

    Friend Sub ReadDBQueries( _
            ByVal aPrjID As String _
            , Optional ByVal aDescString As String = "%" _
            )

        Dim cmd As System.Data.IDbCommand
        Dim r As System.Data.IDataReader
        Dim sSQL As String

        Try

            '' Spezial-SQL je nach Projekt-Level
            If aPrjID = PrjID Then
                sSQL = "SELECT '' AS PRJ_NAME" _
                            & ", GEODIN_SYS_PRJDEFS.PRJ_ID" _
                            & ", GEODIN_SYS_PRJDEFS.OBJ_DESC" _
                            & ", GEODIN_SYS_PRJDEFS.OBJ_ID" _
                            & ", GEODIN_SYS_PRJDEFS.OBJ_NAME" _
                            & ", GEODIN_SYS_PRJDEFS.OBJ_OWNER" _
                    & " FROM GEODIN_SYS_PRJDEFS" _
                    & " WHERE ( GEODIN_SYS_PRJDEFS.PRJ_ID = '{0}' )" _
                        & " AND ( GEODIN_SYS_PRJDEFS.OBJ_DESC LIKE '{1}' )" _
                    & " ORDER BY GEODIN_SYS_PRJDEFS.PRJ_ID DESC" _
                        & " , GEODIN_SYS_PRJDEFS.OBJ_DESC" _
                        & ", GEODIN_SYS_PRJDEFS.OBJ_ID" _
                        & ", GEODIN_SYS_PRJDEFS.OBJ_NAME DESC"
            Else
                sSQL = "SELECT LOCPRMGR.PRJ_NAME" _
                            & ", GEODIN_SYS_PRJDEFS.PRJ_ID" _
                            & ", GEODIN_SYS_PRJDEFS.OBJ_DESC" _
                            & ", GEODIN_SYS_PRJDEFS.OBJ_ID" _
                            & ", GEODIN_SYS_PRJDEFS.OBJ_NAME" _
                            & ", GEODIN_SYS_PRJDEFS.OBJ_OWNER" _
                    & " FROM GEODIN_SYS_PRJDEFS" _
                    & " LEFT JOIN LOCPRMGR ON GEODIN_SYS_PRJDEFS.PRJ_ID = LOCPRMGR.PRJ_ID" _
                    & " WHERE ( GEODIN_SYS_PRJDEFS.PRJ_ID = '{0}' )" _
                        & " AND ( GEODIN_SYS_PRJDEFS.OBJ_DESC LIKE '{1}' )" _
                    & " ORDER BY GEODIN_SYS_PRJDEFS.PRJ_ID DESC" _
                        & " , GEODIN_SYS_PRJDEFS.OBJ_DESC" _
                        & ", GEODIN_SYS_PRJDEFS.OBJ_ID" _
                        & ", GEODIN_SYS_PRJDEFS.OBJ_NAME DESC"
            End If

            '' Standard-SQL anpassen:
            sSQL = String.Format( _
                    sSQL _
                    , Replace(aPrjID, "'", "''") _
                    , Replace(aDescString.ToUpper, "'", "''") _
                )

            '' Command ausführen:
            cmd = createDBCommand(sSQL)

            '' Datenbank abfragen und Auswerten:
            Try

                r = cmd.ExecuteReader()

                Try
                    While (r.Read)
                        ' A NULL project name or owner is passed as "".
                        Me.Queries.update( _
                            Me _
                            , r.Item("PRJ_ID") _
                            , IIf(IsDBNull(r.Item("PRJ_NAME")), "", r.Item("PRJ_NAME")) _
                            , r.Item("OBJ_DESC") _
                            , r.Item("OBJ_ID") _
                            , r.Item("OBJ_NAME") _
                            , IIf(IsDBNull(r.Item("OBJ_OWNER")), "", r.Item("OBJ_OWNER")) _
                            )
                    End While
                Catch ex As Exception
                    gGeODin.Log.Critical( _
                                    String.Format("GeODinDatabase.ReadDBQueries:: {0}-Liste konnte nicht erstellt werden!", aDescString) _
                                    , sSQL _
                                    , ex.Message _
                                    , ex.StackTrace _
                                    )
                Finally
                    r.Dispose()
                End Try

            Catch ex As Exception
                gGeODin.Log.Warning( _
                                "GeODinDatabase.ReadDBQueries:: SQL-Abfrage konnte nicht ausgeführt werden!" _
                                , sSQL _
                                , ex.Message _
                                , ex.StackTrace _
                                )
            Finally
                cmd.Dispose()
            End Try

        Catch ex As Exception
            gGeODin.Log.Critical( _
                    "GeODinDatabase.ReadDBQueries:: DB-Kommando konnte nicht erstellt werden!" _
                    , ex.Message _
                    , ex.StackTrace _
                    )
        End Try

    End Sub

    ''' <summary>
    ''' Picks the reader by query kind: location types, or inventory types for measurement types.
    ''' Any other kind is logged as critical and throws ApplicationException.
    ''' </summary>
    Friend Function ReadDbGTypes( _
        ByVal aPrjID As String _
        , ByVal aQryDesc As GeODinQuery.EnumDesc _
        ) As List(Of KeyValuePair(Of String, String))

        ReadDbGTypes = New List(Of KeyValuePair(Of String, String))
        Select Case aQryDesc

            Case GeODinQuery.EnumDesc.LocGType

                ReadDbGTypes = ReadDbGTypesLoc(aPrjID)


            Case GeODinQuery.EnumDesc.MesGType

                ReadDbGTypes = ReadDbInvTypes(aPrjID)


            Case Else

                ReadDbGTypes = Nothing
                Dim s As String = String.Format( _
                        "Function GeODinDatabase.ReadDbGTypes does not support GeODinQuery.Desc »{0}«!" _
                        , aQryDesc.ToString _
                        )
                gGeODin.Log.Critical(s)
                Throw New ApplicationException(s)

        End Select

    End Function

    ''' <summary>
    ''' Checks the three register tables in turn. At database level a table only needs to exist; for
    ''' a project, a count query must run and return rows. Each table with hits adds its code with
    ''' "-MPoint", for example ("FIL", "FIL-MPoint"), and a failed query counts as no hits.
    ''' </summary>
    Private Function ReadDbGTypesMes_01(ByVal aPrjID As String) As List(Of KeyValuePair(Of String, String))

        Dim _MesGType As New List(Of KeyValuePair(Of String, String))
        Dim _Tb As String
        Dim _Tn As String
        Dim sSQL As String
        Dim hits As Long

        For Each _Tp As String In New String() {"BRG", "FIL", "PRB"}

            Select Case _Tp

                Case "BRG"
                    _Tb = "GEODIN_LOC_LOCREG"
                    _Tn = _Tp & "-MPoint"

                Case "FIL"
                    _Tb = "GEODIN_LOC_FILREG"
                    _Tn = _Tp & "-MPoint"


                Case "PRB"
                    _Tb = "GEODIN_LOC_PRBREG"
                    _Tn = _Tp & "-MPoint"

            End Select

            If (PrjID = aPrjID) Then
                hits = If(DbTblExists(_Tb), 1, -1)
            Else
                sSQL = "SELECT Count(*) AS qCnt FROM {0} WHERE ({0}.PRJ_ID)=""{1}"") AND ({0}.INVID<>"""")"""
                sSQL = String.Format(sSQL, _Tb, Replace(aPrjID, """", """"""))
                Try
                    Dim cmd = createDBCommand(sSQL)
                    hits = CInt(cmd.ExecuteScalar)
                Catch ex As Exception
                    hits = -1
                End Try
            End If

            If hits > 0 Then _MesGType.Add(New KeyValuePair(Of String, String)(_Tp, _Tn))

        Next

        Return _MesGType

    End Function

    ''' <summary>
    ''' Reads all inventory types first, then runs one union count per type over the location,
    ''' filter and sample registers. Only the first row is read, which is the register with the
    ''' highest count because of the ORDER BY. For example, counts LOCREG 0, FILREG 5 and PRBREG 2
    ''' add ("BH@FILREG", name) for a type code BH. A type is skipped when its highest count is 0.
    ''' Errors are not caught here and reach the caller.
    ''' </summary>
    Private Function ReadDbInvTypes(ByVal aPrjID As String) As List(Of KeyValuePair(Of String, String))

        Dim _MesGType As New List(Of KeyValuePair(Of String, String))

        ' -------------------------------------------------
        ' Aufbau Tempory Class der existierenden InvTypen:
        ' -------------------------------------------------
        Dim _MesGTypeTmp As New List(Of KeyValuePair(Of String, String))
        Dim sSQL As String
        Dim sTpl As String
        Dim sFLT As String
        Dim cmd As System.Data.IDbCommand
        Dim r As System.Data.IDataReader

        sSQL = getDbSql(EnumDbSql.SYS_INVTYPES)

        ' The reader is closed by Using before the count commands run on the same connection.
        Using tmpCmd = createDBCommand(sSQL)
            Using tmpR = tmpCmd.ExecuteReader()
                While tmpR.Read()
                    _MesGTypeTmp.Add( _
                        New KeyValuePair(Of String, String)(tmpR.Item("qDESC"), tmpR.Item("qNAME")))
                End While

            End Using
        End Using

        '' --------------------------------------------
        '' Hypothese: Query-SQL setzt auf GEODIN_LOC_LOCREG auf!
        '' --------------------------------------------
        sTpl = getDbSql(EnumDbSql.Cnt_MesGType)
        ' {0} takes the project filter, which ends in " AND " so it can go before the template's
        ' own condition. At database level it is empty and every row counts.
        sFLT = IIf(PrjID = aPrjID, "", String.Format("(GEODIN_LOC_LOCREG.PRJ_ID = '{0}') AND ", Replace(aPrjID, "'", "''")))

        For Each iT In _MesGTypeTmp

            ' GeodinSQL aktualisieren
            sSQL = String.Format(sTpl, sFLT, Replace(iT.Key, "'", "''"), Replace(iT.Value, "'", "''"))

            ' Command definieren und Datenbank abfragen
            cmd = createDBCommand(sSQL)

            Try

                r = cmd.ExecuteReader()
                r.Read()

                If (r.Item("qCNT") > 0) Then
                    _MesGType.Add( _
                        New KeyValuePair(Of String, String) _
                        (r.Item("qDESC"), r.Item("qNAME")) _
                        )
                End If

            Finally

                If (Not r Is Nothing) Then r.Dispose()
                If (Not cmd Is Nothing) Then cmd.Dispose()

            End Try

        Next

        Return _MesGType

    End Function

    ''' <summary>
    ''' Returns each location type used in GEODIN_LOC_LOCREG, because the inner join and GROUP BY
    ''' drop types without rows. For a project with results, an entry ("%", all-types label) is put
    ''' first, since "%" is the LIKE pattern matching every type. Any failure returns Nothing, not
    ''' an empty list, so callers must check for Nothing.
    ''' </summary>
    Private Function ReadDbGTypesLoc(ByVal aPrjID As String) As List(Of KeyValuePair(Of String, String))

        Dim cmd As System.Data.IDbCommand
        Dim r As System.Data.IDataReader
        Dim sSQL As String
        Dim sPAV As String
        Dim sFLT As String

        ReadDbGTypesLoc = New List(Of KeyValuePair(Of String, String))
        sPAV = GeODinQuery.EnumDesc.LocGType.ToString()

        Try

            sSQL = getDbSql(EnumDbSql.SYS_LOCTYPES_Cnt)
            sFLT = IIf(PrjID = aPrjID, "", String.Format("(GEODIN_LOC_LOCREG.PRJ_ID = '{0}') AND ", Replace(aPrjID, "'", "''")))
            sSQL = String.Format(sSQL, sFLT)

            cmd = createDBCommand(sSQL)
            Try

                r = cmd.ExecuteReader()

                Try

                    While (r.Read)
                        ReadDbGTypesLoc.Add( _
                            New KeyValuePair(Of String, String)(r.Item("qDESC"), r.Item("qNAME")) _
                            )
                    End While

                    If (PrjID <> aPrjID) And (ReadDbGTypesLoc.Count > 0) Then
                        ReadDbGTypesLoc.Insert(0, New KeyValuePair(Of String, String)("%", gGeODin.GetResTerm("dbsTNode" & sPAV & "All")))
                    End If

                Catch ex As Exception
                    ReadDbGTypesLoc = Nothing
                    gGeODin.Log.Critical( _
                            String.Format( _
                                    "GeODinDatabase.ReadGTypes:: {0}-Liste konnte nicht erstellt werden!" _
                                    , sPAV _
                                    ) _
                            , sSQL _
                            , ex.Message _
                            , ex.StackTrace _
                            )
                Finally
                    r.Dispose()
                End Try 'ReadQrys

            Catch ex As Exception
                ReadDbGTypesLoc = Nothing
                gGeODin.Log.Warning( _
                        "GeODinDatabase.ReadGTypes:: SQL-Abfrage konnte nicht ausgeführt werden!" _
                        , sSQL _
                        , ex.Message _
                        , ex.StackTrace _
                        )
            Finally
                cmd.Dispose()
            End Try 'Command ausführen

        Catch ex As Exception
            ReadDbGTypesLoc = Nothing
            gGeODin.Log.Critical( _
                    "GeODinDatabase.ReadGTypes:: DB-Kommando konnte nicht erstellt werden!" _
                    , ex.Message _
                    , ex.StackTrace _
                    )
        End Try 'sSQL

    End Function

    ''' <summary>
    ''' Enum.Parse is case-sensitive and throws for a name that is not a member of EnumDbSql.
    ''' </summary>
    Friend Function getDbSql(ByVal aSqlKey As String) As String

        Return getDbSql(CType(System.Enum.Parse(GetType(EnumDbSql), aSqlKey), EnumDbSql))

    End Function

    ''' <summary>
    ''' Returns an SQL template. {0} is the filter prefix, either empty or a project condition
    ''' ending in " AND "; {1} is a type code or LIKE pattern; {2} is the display name used by
    ''' Cnt_MesGType. The SQL_X1, SQL_Y1 and SQL_Z1 aliases match the names in FieldNames.
    ''' </summary>
    Friend Function getDbSql(ByVal aSqlKey As EnumDbSql) As String
        Dim str As String
        Select Case aSqlKey
            Case EnumDbSql.Cnt_LocGType
                str = "SELECT COUNT(*) AS SQL_CNT FROM GEODIN_LOC_LOCREG" _
                    & " WHERE {0}(GEODIN_LOC_LOCREG.LOCTYPE  LIKE '{1}')"
            Case EnumDbSql.Qry_LocGType_LOCREG
                str = "SELECT GEODIN_LOC_LOCREG.INVID" _
                        & ", GEODIN_LOC_LOCREG.LONGNAME" _
                        & ", GEODIN_LOC_LOCREG.XCOORD AS SQL_X1" _
                        & ", GEODIN_LOC_LOCREG.YCOORD AS SQL_Y1" _
                        & ", GEODIN_LOC_LOCREG.ZCOORDB AS SQL_Z1" _
                        & ", (GEODIN_LOC_LOCREG.ZCOORDB - GEODIN_LOC_LOCREG.ZCOORDE) AS SQL_Z2" _
                        & ", GEODIN_LOC_LOCREG.SHORTNAME" _
                        & ", GEODIN_LOC_LOCREG.ZCOORDB" _
                        & ", GEODIN_LOC_LOCREG.ZCOORDE" _
                        & ", GEODIN_LOC_LOCREG.PRJ_ID" _
                        & ", GEODIN_LOC_LOCREG.LOCID" _
                        & ", GEODIN_LOC_LOCREG.LOCTYPE" _
                    & " FROM GEODIN_LOC_LOCREG" _
                    & " WHERE {0}(GEODIN_LOC_LOCREG.LOCTYPE  LIKE '{1}')"
            Case EnumDbSql.Qry_LocGType_LOCREG_New
                str = "SELECT GEODIN_LOC_LOCREG.INVID" _
                        & ", GEODIN_LOC_LOCREG.LONGNAME" _
                        & ", GEODIN_LOC_LOCREG.XCOORD AS SQL_X1" _
                        & ", GEODIN_LOC_LOCREG.YCOORD AS SQL_Y1" _
                        & ", GEODIN_LOC_LOCREG.ZCOORDB AS SQL_Z1" _
                        & ", (GEODIN_LOC_LOCREG.ZCOORDB - GEODIN_LOC_LOCREG.ZCOORDE) AS SQL_Z2" _
                        & ", GEODIN_LOC_LOCREG.SHORTNAME" _
                        & ", GEODIN_LOC_LOCREG.ZCOORDB" _
                        & ", GEODIN_LOC_LOCREG.ZCOORDE" _
                        & ", GEODIN_LOC_LOCREG.PRJ_ID" _
                        & ", GEODIN_LOC_LOCREG.LOCID" _
                        & ", GEODIN_LOC_LOCREG.LOCTYPE" _
                    & " FROM GEODIN_LOC_LOCREG" _
                    & " WHERE {0}(0=0)"
            Case EnumDbSql.Cnt_MesGType
                ' The LIKE pattern has ten single-character wildcards, then the type code, then
                ' three more, so a two-character code matches only INVIDs 15 characters long that
                ' have the code at positions 11 and 12.
                str = "SELECT Count(*) AS qCNT, '{1}@LOCREG' AS qDESC, '{2}' AS qNAME FROM GEODIN_LOC_LOCREG WHERE {0}(GEODIN_LOC_LOCREG.INVID  LIKE '__________{1}___') UNION " _
                    & "SELECT Count(*) AS qCNT, '{1}@FILREG' AS qDESC, '{2}' AS qNAME FROM GEODIN_LOC_LOCREG INNER JOIN GEODIN_LOC_FILREG ON (GEODIN_LOC_LOCREG.PRJ_ID = GEODIN_LOC_FILREG.PRJ_ID) AND (GEODIN_LOC_LOCREG.LOCID = GEODIN_LOC_FILREG.LOCID) WHERE {0}(GEODIN_LOC_FILREG.INVID Like '__________{1}___') UNION " _
                    & "SELECT Count(*) AS qCNT, '{1}@PRBREG' AS qDESC, '{2}' AS qNAME FROM GEODIN_LOC_LOCREG INNER JOIN GEODIN_LOC_PRBREG ON (GEODIN_LOC_LOCREG.PRJ_ID = GEODIN_LOC_PRBREG.PRJ_ID) AND (GEODIN_LOC_LOCREG.LOCID = GEODIN_LOC_PRBREG.LOCID) WHERE {0}(GEODIN_LOC_PRBREG.INVID Like '__________{1}___') " _
                    & "ORDER BY qCNT DESC"
            Case EnumDbSql.Cnt_MesGType_LOCREG
                str = "SELECT COUNT(*) AS SQL_CNT FROM GEODIN_LOC_LOCREG" _
                    & " WHERE {0}(GEODIN_LOC_LOCREG.INVID  LIKE '__________{1}___')"
            Case EnumDbSql.Qry_MesGType_LOCREG
                str = "SELECT GEODIN_LOC_LOCREG.INVID" _
                        & ", GEODIN_LOC_LOCREG.LONGNAME" _
                        & ", GEODIN_LOC_LOCREG.XCOORD AS SQL_X1" _
                        & ", GEODIN_LOC_LOCREG.YCOORD AS SQL_Y1" _
                        & ", GEODIN_LOC_LOCREG.ZCOORDB AS SQL_Z1" _
                        & ", (GEODIN_LOC_LOCREG.ZCOORDB - GEODIN_LOC_LOCREG.ZCOORDE) AS SQL_Z2" _
                        & ", GEODIN_LOC_LOCREG.SHORTNAME" _
                        & ", GEODIN_LOC_LOCREG.ZCOORDB" _
                        & ", GEODIN_LOC_LOCREG.ZCOORDE" _
                        & ", GEODIN_LOC_LOCREG.PRJ_ID" _
                        & ", GEODIN_LOC_LOCREG.LOCID" _
                    & " FROM GEODIN_LOC_LOCREG" _
                    & " WHERE {0}(GEODIN_LOC_LOCREG.INVID  LIKE '__________{1}___')"
            Case EnumDbSql.Cnt_MesGType_FILREG
                str = "SELECT COUNT(*) AS SQL_CNT FROM GEODIN_LOC_LOCREG" _
                    & " INNER JOIN GEODIN_LOC_FILREG ON" _
                        & " (GEODIN_LOC_LOCREG.LOCID = GEODIN_LOC_FILREG.LOCID)" _
                            & " AND (GEODIN_LOC_LOCREG.PRJ_ID = GEODIN_LOC_FILREG.PRJ_ID)" _
                  & " WHERE {0}(GEODIN_LOC_FILREG.INVID  LIKE '__________{1}___')"
            Case EnumDbSql.Qry_MesGType_FILREG
                str = "SELECT GEODIN_LOC_FILREG.INVID" _
                        & ", GEODIN_LOC_LOCREG.SHORTNAME" _
                        & ", GEODIN_LOC_LOCREG.XCOORD AS SQL_X1" _
                        & ", GEODIN_LOC_LOCREG.YCOORD AS SQL_Y1" _
                        & ", (GEODIN_LOC_LOCREG.ZCOORDB - GEODIN_LOC_FILREG.INVZBEG) AS SQL_Z1" _
                        & ", (GEODIN_LOC_LOCREG.ZCOORDB - GEODIN_LOC_FILREG.INVZEND) AS SQL_Z2" _
                        & ", GEODIN_LOC_FILREG.INVNAME" _
                        & ", GEODIN_LOC_FILREG.INVZBEG" _
                        & ", GEODIN_LOC_FILREG.INVZEND" _
                        & ", GEODIN_LOC_FILREG.PRJ_ID" _
                        & ", GEODIN_LOC_FILREG.LOCID" _
                    & " FROM GEODIN_LOC_LOCREG" _
                      & " INNER JOIN GEODIN_LOC_FILREG ON" _
                            & " (GEODIN_LOC_LOCREG.LOCID = GEODIN_LOC_FILREG.LOCID)" _
                            & " AND (GEODIN_LOC_LOCREG.PRJ_ID = GEODIN_LOC_FILREG.PRJ_ID)" _
                  & " WHERE {0}(GEODIN_LOC_FILREG.INVID  LIKE '__________{1}___')"
            Case EnumDbSql.Cnt_MesGType_PRBREG
                str = "SELECT COUNT(*) AS SQL_CNT FROM GEODIN_LOC_LOCREG" _
                    & " INNER JOIN GEODIN_LOC_PRBREG ON" _
                        & " (GEODIN_LOC_LOCREG.LOCID = GEODIN_LOC_PRBREG.LOCID)" _
                            & " AND (GEODIN_LOC_LOCREG.PRJ_ID = GEODIN_LOC_PRBREG.PRJ_ID)" _
                  & " WHERE {0}(GEODIN_LOC_PRBREG.INVID  LIKE '__________{1}___')"
            Case EnumDbSql.Qry_MesGType_PRBREG
                str = "SELECT GEODIN_LOC_PRBREG.INVID" _
                        & ", GEODIN_LOC_LOCREG.SHORTNAME" _
                        & ", GEODIN_LOC_LOCREG.XCOORD AS SQL_X1" _
                        & ", GEODIN_LOC_LOCREG.YCOORD AS SQL_Y1" _
                        & ", (GEODIN_LOC_LOCREG.ZCOORDB - GEODIN_LOC_PRBREG.INVZBEG) AS SQL_Z1" _
                        & ", (GEODIN_LOC_LOCREG.ZCOORDB - GEODIN_LOC_PRBREG.INVZEND) AS SQL_Z2" _
                        & ", GEODIN_LOC_PRBREG.INVNAME" _
                        & ", GEODIN_LOC_PRBREG.INVZBEG" _
                        & ", GEODIN_LOC_PRBREG.INVZEND" _
                        & ", GEODIN_LOC_PRBREG.PRJ_ID" _
                        & ", GEODIN_LOC_PRBREG.LOCID" _
                    & " FROM GEODIN_LOC_LOCREG" _
                      & " INNER JOIN GEODIN_LOC_PRBREG ON" _
                            & " (GEODIN_LOC_LOCREG.LOCID = GEODIN_LOC_PRBREG.LOCID)" _
                            & " AND (GEODIN_LOC_LOCREG.PRJ_ID = GEODIN_LOC_PRBREG.PRJ_ID)" _
                  & " WHERE {0}(GEODIN_LOC_PRBREG.INVID  LIKE '__________{1}___')"
            Case EnumDbSql.SYS_LOCTYPES_Cnt
                str = "SELECT COUNT(*) AS qCNT, GEODIN_SYS_LOCTYPES.GEN_DESC AS qDESC, GEODIN_SYS_LOCTYPES.GEN_NAME AS qNAME FROM GEODIN_LOC_LOCREG" _
                    & " INNER JOIN GEODIN_SYS_LOCTYPES ON GEODIN_LOC_LOCREG.LOCTYPE = GEODIN_SYS_LOCTYPES.GEN_DESC" _
                    & " WHERE {0}(0=0) GROUP BY GEODIN_SYS_LOCTYPES.GEN_DESC, GEODIN_SYS_LOCTYPES.GEN_NAME"
            Case EnumDbSql.SYS_INVTYPES
                str = "SELECT INV_TYPE AS qDESC, INV_NAME AS qNAME, INV_OPT AS qOPT FROM GEODIN_SYS_INVTYPES ORDER BY INV_NAME"
            Case Else
                Dim s As String = String.Format("GeODinDatabase.getDbSql() - SQL-Statement »{0}« is not defined!", aSqlKey)
                gGeODin.Log.Critical(s)
                Throw New ApplicationException(s)
        End Select

        Select Case Me.DbTyp
            Case EnumDbTyp.MsAccess

            Case EnumDbTyp.MsSdf

            Case EnumDbTyp.MSDAORA

            Case EnumDbTyp.SQLOLEDB

        End Select

        Return str

    End Function
#End Region

#Region "IGeODinTreeNode (Implementations)"
    ''' <summary>
    ''' The constant project ID of the database level. ReadDBQueries, ReadDbInvTypes and
    ''' ReadDbGTypesLoc compare a requested project ID with it to leave out the project filter, and
    ''' Load compares with it to find real projects.
    ''' </summary>
    Public ReadOnly Property PrjID() As String Implements IGeODinTreeNode.PrjID
        Get
            Return "DBDEF"
        End Get
    End Property

    Public ReadOnly Property Database() As GeODinDatabase Implements IGeODinTreeNode.Database
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property QrySubTrees() As System.Collections.Generic.IList(Of GeODinQuery.EnumDesc) Implements IGeODinTreeNode.QrySubTrees
        Get
            ' The database node offers one query subtree, XtnClass.
            Return Array.AsReadOnly( _
                New GeODinQuery.EnumDesc() _
                                    { _
                                        GeODinQuery.EnumDesc.XtnClass _
                                    } _
                                    )
        End Get
    End Property

    Public Sub ShowFrmProperty() Implements IGeODinTreeNode.ShowFrmProperty
        ' Each call shows a new Settings object, which copies the current spatial reference when
        ' it is created.
        gGeODin.FrmProp.ShowPropSet(New Settings(Me))
    End Sub

    Public Sub OnAppSelectLocation() Implements IGeODinTreeNode.OnAppSelectLocation

    End Sub

    ''' <summary>
    ''' Builds the database node keyed by GUID, showing the exclamation icon while the failure bit
    ''' is set. It adds one child per query kind, keyed "DBDEF::" plus the kind's number and tagged
    ''' with the kind, so handlers can tell the child nodes from the database node.
    ''' </summary>
    Public Function GetNode() As System.Windows.Forms.TreeNode Implements IGeODinTreeNode.GetNode
        Dim SubKey As String
        Dim ResTerm As String
        Dim IconIndex As Integer = ImgGeODin_16.Database
        IconIndex = IIf(Me.State And EnumState.DbsFailure, ImgGeODin_16.DatabaseExclamation, IconIndex)
        Dim mNode As New System.Windows.Forms.TreeNode( _
                Name _
                , IconIndex _
                , IconIndex _
                )
        mNode.Name = GUID
        mNode.Tag = Me
        mNode.ContextMenuStrip = gGeODin.DockWin.ConMenDatabase
        For Each LocTyp As GeODinQuery.EnumDesc In New GeODinQuery.EnumDesc() {GeODinQuery.EnumDesc.XtnClass}
            ResTerm = gGeODin.GetResTerm("dbsTNode" & LocTyp.ToString)
            SubKey = PrjID & "::" & CInt(LocTyp)
            Select Case LocTyp
                Case GeODinQuery.EnumDesc.LocClass
                    IconIndex = ImgGeODin_16.PrjLoc                                     'LOCCLASS
                Case GeODinQuery.EnumDesc.MesClass
                    IconIndex = ImgGeODin_16.PrjMes                                     'MESCLASS
                Case GeODinQuery.EnumDesc.XtnClass
                    IconIndex = ImgGeODin_16.PrjXtn                                     'XTNCLASS
            End Select
            mNode.Nodes.Add(SubKey, ResTerm, IconIndex, IconIndex)
            mNode.Nodes.Item(SubKey).Tag = LocTyp
            mNode.Nodes.Item(SubKey).ContextMenuStrip = gGeODin.DockWin.ConMenQuery
        Next
        Return mNode
    End Function

    ''' <summary>
    ''' Tries to open a database that is not open, validates its queries and redraws its node. It
    ''' returns 0 when the database is open afterwards, and 1 when opening failed, since
    ''' ConnectionInitialize reports failure only through the bits.
    ''' </summary>
    Public Function OnBeforeExpand(ByRef Node As System.Windows.Forms.TreeNode) As Integer Implements IGeODinTreeNode.OnBeforeExpand
        If (Me.State And EnumState.DbsOpen) = 0 Then
            setState(EnumState.DbsOpen)
            Validate()
            gGeODin.DockWin.TVwDatabases_UpdateNode(Me)

        End If
        Return If((State And GeODinDatabase.EnumState.DbsOpen) <> 0, 0, 1)
    End Function

    Public Sub OnClick(ByRef Node As System.Windows.Forms.TreeNode) Implements IGeODinTreeNode.OnClick

    End Sub

    Public Sub OnDoubleClick(ByRef Node As System.Windows.Forms.TreeNode) Implements IGeODinTreeNode.OnDoubleClick

    End Sub
#End Region

End Class
