' Stand-in for the ArcMap host's object model (ESRI.ArcGIS): the Catalog and CatalogUI parts that
' the plug-in 001 calls. The catalog dialog is a file dialog whose choice the object filter must
' accept. Plain classes instead of COM coclasses; no vendor code.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Catalog
    Public Enum esriDoubleClickResult
        esriDCRDefault = 0
        esriDCRChooseAndDismiss = 1
    End Enum

    Public Interface IGxObject
        ReadOnly Property Name As String
        ReadOnly Property FullName As String
    End Interface

    Public Interface IGxFile
        Inherits IGxObject
    End Interface

    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
    End Interface

    Public Interface IGxObjectFilter
        Function CanChooseObject(ByVal [object] As IGxObject, ByRef result As esriDoubleClickResult) As Boolean
        Function CanDisplayObject(ByVal [object] As IGxObject) As Boolean
        Function CanSaveObject(ByVal Location As IGxObject, ByVal newObjectName As String, ByRef objectAlreadyExists As Boolean) As Boolean
        ReadOnly Property Description As String
        ReadOnly Property Name As String
    End Interface

    Public Interface IGxFileFilter
        Function FindFileType(ByVal extension As String) As Integer
        Sub DeleteFileType(ByVal Index As Integer)
        Function AddFileType(ByVal extension As String, ByVal description As String, ByVal imagePath As String) As Integer
    End Interface

    Public Interface IGxCatalog
        ReadOnly Property FileFilter As IGxFileFilter
    End Interface

    ''' <summary>A file, as the catalog shows it.</summary>
    Public Class GxFile
        Implements IGxFile, IEnumGxObject

        Private ReadOnly mPath As String
        Private mRead As Boolean

        Public Sub New(ByVal aPath As String)
            mPath = aPath
        End Sub

        Public ReadOnly Property Name As String Implements IGxObject.Name
            Get
                Return IO.Path.GetFileName(mPath)
            End Get
        End Property

        Public ReadOnly Property FullName As String Implements IGxObject.FullName
            Get
                Return mPath
            End Get
        End Property

        ''' <summary>A one-item list holding this file.</summary>
        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            ' The file serves as its own one-item list: the first call returns it and every later
            ' call returns Nothing, and unlike the catalog's enumerators it has no Reset to read
            ' it again.
            If mRead Then Return Nothing
            mRead = True
            Return Me
        End Function
    End Class

    ''' <summary>The file types the catalog knows, by extension and description.</summary>
    Public Class GxCatalog
        Implements IGxCatalog, IGxFileFilter

        Friend ReadOnly Types As New List(Of KeyValuePair(Of String, String))

        Public ReadOnly Property FileFilter As IGxFileFilter Implements IGxCatalog.FileFilter
            Get
                Return Me
            End Get
        End Property

        Public Function FindFileType(ByVal extension As String) As Integer Implements IGxFileFilter.FindFileType
            Return Types.FindIndex(Function(t) String.Equals(t.Key, extension, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Sub DeleteFileType(ByVal Index As Integer) Implements IGxFileFilter.DeleteFileType
            Types.RemoveAt(Index)
        End Sub

        ''' <summary>
        ''' imagePath is ignored here, unlike the catalog, which uses it as the icon of the type;
        ''' the returned index is the entry's position in Types.
        ''' </summary>
        Public Function AddFileType(ByVal extension As String, ByVal description As String, ByVal imagePath As String) As Integer Implements IGxFileFilter.AddFileType
            Types.Add(New KeyValuePair(Of String, String)(extension, description))
            Return Types.Count - 1
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.CatalogUI
    Public Interface IGxDialog
        Property AllowMultiSelect As Boolean
        Property RememberLocation As Boolean
        Property Title As String
        Property ObjectFilter As Catalog.IGxObjectFilter
        ReadOnly Property InternalCatalog As Catalog.IGxCatalog
        Function DoModalOpen(ByVal parentWindow As Integer, ByRef Selection As Catalog.IEnumGxObject) As Boolean
    End Interface

    Public Interface IGxObjectFilterCollection
        Sub AddFilter(ByVal filter As Catalog.IGxObjectFilter, ByVal bDefault As Boolean)
    End Interface

    ''' <summary>A file dialog; the chosen file must pass the object filter.</summary>
    Public Class GxDialog
        Implements IGxDialog, IGxObjectFilterCollection

        Private ReadOnly mCatalog As New Catalog.GxCatalog

        Public Property AllowMultiSelect As Boolean Implements IGxDialog.AllowMultiSelect
        Public Property RememberLocation As Boolean Implements IGxDialog.RememberLocation
        Public Property Title As String Implements IGxDialog.Title
        Public Property ObjectFilter As Catalog.IGxObjectFilter Implements IGxDialog.ObjectFilter

        Public ReadOnly Property InternalCatalog As Catalog.IGxCatalog Implements IGxDialog.InternalCatalog
            Get
                Return mCatalog
            End Get
        End Property

        ''' <summary>
        ''' Replaces the one filter and ignores bDefault, unlike the host, where each call adds a
        ''' filter the user can pick in the dialog.
        ''' </summary>
        Public Sub AddFilter(ByVal filter As Catalog.IGxObjectFilter, ByVal bDefault As Boolean) Implements IGxObjectFilterCollection.AddFilter
            ObjectFilter = filter
        End Sub

        Public Function DoModalOpen(ByVal parentWindow As Integer, ByRef Selection As Catalog.IEnumGxObject) As Boolean Implements IGxDialog.DoModalOpen
            Using lDlg As New OpenFileDialog
                lDlg.Title = Title
                For Each lType In mCatalog.Types
                    ' Each type adds a part such as "Text (*.txt)|*.txt", joined by "|";
                    ' AllowMultiSelect, RememberLocation and parentWindow are ignored.
                    lDlg.Filter &= String.Format("{0}{1} (*.{2})|*.{2}", If(lDlg.Filter = "", "", "|"), lType.Value, lType.Key)
                Next
                lDlg.Filter &= If(lDlg.Filter = "", "", "|") & "*.*|*.*"
                If lDlg.ShowDialog() <> DialogResult.OK Then Return False
                Dim lFile As New Catalog.GxFile(lDlg.FileName)
                ' A file the filter rejects makes the call return False as if cancelled, and
                ' CanDisplayObject is never asked, whereas the host's dialog lists only the
                ' objects the filter displays.
                If ObjectFilter IsNot Nothing AndAlso Not ObjectFilter.CanChooseObject(lFile, Catalog.esriDoubleClickResult.esriDCRDefault) Then Return False
                Selection = lFile
                Return True
            End Using
        End Function
    End Class

    Public Class GxDialogClass
        Inherits GxDialog
    End Class

    ''' <summary>Shows folders and files; every file passes.</summary>
    Public Class GxFilterBasicTypesClass
        Implements Catalog.IGxObjectFilter

        Public Function CanChooseObject(ByVal [object] As Catalog.IGxObject, ByRef result As Catalog.esriDoubleClickResult) As Boolean Implements Catalog.IGxObjectFilter.CanChooseObject
            Return True
        End Function

        Public Function CanDisplayObject(ByVal [object] As Catalog.IGxObject) As Boolean Implements Catalog.IGxObjectFilter.CanDisplayObject
            ' Only existing folders pass here, whereas the host's basic-types filter also displays
            ' files.
            Return IO.Directory.Exists([object].FullName)
        End Function

        Public Function CanSaveObject(ByVal Location As Catalog.IGxObject, ByVal newObjectName As String, ByRef objectAlreadyExists As Boolean) As Boolean Implements Catalog.IGxObjectFilter.CanSaveObject
            Return False
        End Function

        Public ReadOnly Property Description As String Implements Catalog.IGxObjectFilter.Description
            Get
                Return "Basic types"
            End Get
        End Property

        Public ReadOnly Property Name As String Implements Catalog.IGxObjectFilter.Name
            Get
                Return "Basic types"
            End Get
        End Property
    End Class

    ''' <summary>The filter for file geodatabases; here it shows what the basic filter shows.</summary>
    Public Class GxFilterFileGeodatabasesClass
        Inherits GxFilterBasicTypesClass
    End Class

    Public Interface ISpatialReferenceDialog2
        Function DoModalEdit(ByVal spatialReference As ISpatialReference, ByVal isNewSR As Boolean, ByVal noModifyXY As Boolean, ByVal noModifyZ As Boolean, ByVal noModifyM As Boolean, ByVal showXYTolerances As Boolean, ByVal showZTolerances As Boolean, ByVal showMTolerances As Boolean, ByVal hWnd As Integer) As ISpatialReference
    End Interface

    ''' <summary>The spatial reference dialog: offers a few real coordinate systems by name and
    ''' code, the given one chosen, and hands back the one the user chose (Cancel: Nothing).</summary>
    Public Class SpatialReferenceDialogClass
        Implements ISpatialReferenceDialog2

        Public Shared ReadOnly Systems As CoordinateSystem() = {
            New GeographicCoordinateSystemClass("WGS 84", 4326),
            New ProjectedCoordinateSystemClass("ETRS89 / UTM zone 32N", 25832, New GeographicCoordinateSystemClass("ETRS89", 4258)),
            New ProjectedCoordinateSystemClass("DHDN / 3-degree Gauss-Kruger zone 2", 31466, New GeographicCoordinateSystemClass("DHDN", 4314))}

        ''' <summary>
        ''' Ignores every flag and hWnd and offers only the entries of Systems, unlike the host's
        ''' dialog, which can show or lock tolerances and edit any coordinate system.
        ''' </summary>
        Public Function DoModalEdit(ByVal spatialReference As ISpatialReference, ByVal isNewSR As Boolean, ByVal noModifyXY As Boolean, ByVal noModifyZ As Boolean, ByVal noModifyM As Boolean, ByVal showXYTolerances As Boolean, ByVal showZTolerances As Boolean, ByVal showMTolerances As Boolean, ByVal hWnd As Integer) As ISpatialReference Implements ISpatialReferenceDialog2.DoModalEdit
            Using lDialog As New Form With {.Text = "Spatial Reference Properties", .ClientSize = New Size(360, 180), .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent}
                Dim lList As New ListBox With {.Dock = DockStyle.Fill}
                lList.Items.AddRange(Systems.Select(Function(s) String.Format("{0} ({1})", s.Name, s.Code)).ToArray())
                lList.SelectedIndex = Array.FindIndex(Systems, Function(s) s.Name = spatialReference.Name)
                Dim lOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Right}
                Dim lCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Right}
                Dim lButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 28}
                lButtons.Controls.AddRange(New Control() {lOK, lCancel})
                lDialog.Controls.AddRange(New Control() {lList, lButtons})
                lDialog.AcceptButton = lOK
                lDialog.CancelButton = lCancel
                If lDialog.ShowDialog() <> DialogResult.OK OrElse lList.SelectedIndex < 0 Then Return Nothing
                Return CType(Systems(lList.SelectedIndex).Clone(), ISpatialReference)
            End Using
        End Function
    End Class
End Namespace
