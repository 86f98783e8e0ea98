' Stand-in for the ArcMap host's object model (ESRI.ArcGIS): the Framework, ArcMapUI and SystemUI
' parts that the plug-in 001 calls. Plain classes instead of COM coclasses; no vendor code.
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Framework
    Public Interface IApplication
        ReadOnly Property Document As IDocument
        ReadOnly Property Templates As ITemplates
        Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension
        Function IsDialogVisible(ByVal dialogID As Integer) As Boolean
        Function ShowDialog(ByVal dialogID As Integer, ByRef param As Object) As Object
    End Interface

    Public Interface ITemplates
    End Interface

    Public Interface IDocument
        ReadOnly Property CommandBars As ICommandBars
    End Interface

    Public Interface ICommandBars
        Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem
    End Interface

    Public Interface ICommandItem
        Property FaceID As Object
    End Interface

    Public Interface IDocumentDirty2
        Sub SetDirty()
    End Interface

    Public Interface IDockableWindowManager
        Function GetDockableWindow(ByVal dockWindowID As UID) As IDockableWindow
    End Interface

    Public Interface IDockableWindow
        Sub Show(ByVal Show As Boolean)
        Function IsVisible() As Boolean
    End Interface


    Public Interface IDockableWindowDef
        ReadOnly Property Caption As String
        ReadOnly Property ChildHWND As Integer
        ReadOnly Property Name As String
        Sub OnCreate(ByVal hook As Object)
        Sub OnDestroy()
        ReadOnly Property UserData As Object
    End Interface

    Public Interface IDockableWindowImageDef
        ReadOnly Property Bitmap As Integer
    End Interface

    Public Interface IMouseCursor
        Sub SetCursor(ByVal cursor As Object)
    End Interface

    Public Class MouseCursorClass
        Implements IMouseCursor
        ''' <summary>
        ''' Does nothing here, whereas the host sets the mouse pointer to the given cursor.
        ''' </summary>
        Public Sub SetCursor(ByVal cursor As Object) Implements IMouseCursor.SetCursor
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.ArcMapUI
    Public Interface IMxApplication
    End Interface

    Public Interface IMxApplication2
        ReadOnly Property SelectionEnvironment As ISelectionEnvironment
    End Interface

    Public Interface IMxDocument
        ReadOnly Property ActiveView As IActiveView
        ReadOnly Property FocusMap As IMap
        ReadOnly Property Maps As IMaps
        Sub UpdateContents()
        ReadOnly Property CurrentContentsView As IContentsView
    End Interface

    Public Interface IContentsView
        Property SelectedItem As Object
    End Interface


    Public Enum esriMxDlgIDs
        esriMxDlgAddData
    End Enum
End Namespace

Namespace ESRI.ArcGIS.SystemUI
    Public Interface IComboBox
        ReadOnly Property DropDownHeight As Integer
        ReadOnly Property DropDownWidth As String
        ReadOnly Property Editable As Boolean
        ReadOnly Property HintText As String
        Sub OnEditChange(ByVal editString As String)
        Sub OnEnter()
        Sub OnFocus(ByVal [set] As Boolean)
        Sub OnSelChange(ByVal cookie As Integer)
        ReadOnly Property ShowCaption As Boolean
        ReadOnly Property Width As String
    End Interface

    Public Interface IComboBoxHook
        ReadOnly Property Hook As Object
        Function Add(ByVal item As String, Optional ByVal tag As Object = Nothing) As Integer
        Sub Clear()
        ReadOnly Property Selected As Integer
        Sub [Select](ByVal cookie As Integer)
    End Interface

    Public Interface IItemDef
        Property ID As String
        Property Group As Boolean
    End Interface

    Public Interface IToolBarDef
        ReadOnly Property Caption As String
        ReadOnly Property Name As String
        ReadOnly Property ItemCount As Integer
        Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef)
    End Interface
End Namespace
