' A catalog browse filter displays whatever the ArcGIS basic-types filter displays, plus files
' with a .glo extension. It lets the user choose only .glo files. The wrapped basic filter is
' created once in the constructor, and display checks consult it before falling back to the
' extension test.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System.IO

Public Class GxFilterFileGeODinLayouts
    Implements IGxObjectFilter

    Dim mBasicFilter As IGxObjectFilter

    Public Sub New()
        mBasicFilter = New GxFilterBasicTypesClass
    End Sub

    Public Function CanChooseObject(ByVal [object] As ESRI.ArcGIS.Catalog.IGxObject, ByRef result As ESRI.ArcGIS.Catalog.esriDoubleClickResult) As Boolean _
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter.CanChooseObject
        Dim blnCanChoose As Boolean = False

        ' Only catalog file objects are tested, and ToLower makes the extension check
        ' case-insensitive, so "Plan.GLO" qualifies. Every other object is refused, and result is
        ' left untouched.
        If TypeOf ([object]) Is IGxFile Then
            Dim fiFile As New FileInfo([object].Name)
            blnCanChoose = fiFile.Extension.ToLower = ".glo"
        End If
        Return blnCanChoose
    End Function

    Public Function CanDisplayObject(ByVal [object] As ESRI.ArcGIS.Catalog.IGxObject) As Boolean _
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter.CanDisplayObject

        Dim blnCanDisplayObject As Boolean = False
        Try

            ' Anything the basic filter accepts is shown at once, skipping the extension test.
            If mBasicFilter.CanDisplayObject([object]) Then
                blnCanDisplayObject = True
                GoTo Done
            End If

            'whether file is glo

            If TypeOf ([object]) Is IGxFile Then
                Dim fiFile As New FileInfo([object].Name)
                blnCanDisplayObject = fiFile.Extension.ToLower = ".glo"
            End If

        Catch ex As Exception
            ' Any exception is shown in a message box, and the object is then hidden because the
            ' flag keeps its last value, normally False.
            MsgBox("IGxObjectFilter_CanDisplayObject - " & Err.Description)
        End Try

Done:
        Return blnCanDisplayObject
    End Function

    Public Function CanSaveObject(ByVal Location As ESRI.ArcGIS.Catalog.IGxObject, ByVal newObjectName As String, ByRef objectAlreadyExists As Boolean) As Boolean _
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter.CanSaveObject

    End Function

    Public ReadOnly Property Description() As String _
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter.Description
        Get
            Return "GeODin Layouts (*.glo)"
        End Get
    End Property

    Public ReadOnly Property Name() As String _
        Implements ESRI.ArcGIS.Catalog.IGxObjectFilter.Name 'needs to be unique
        Get
            Return "GeODin Layout"
        End Get

    End Property

End Class
