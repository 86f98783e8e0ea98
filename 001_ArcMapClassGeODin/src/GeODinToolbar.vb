' Defines the GeODin toolbar, which ArcMap builds from a fixed list of command ProgIDs. The class
' is exposed to COM under the GUIDs below, and the register and unregister hooks add or remove its
' CLSID in the ArcMap command bar category so ArcMap can find it. ArcMap reads ItemCount, then
' calls GetItemInfo for each position to learn which command sits there and whether it begins a
' new group.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs

<ComClass(GeODinToolbar.ClassId, GeODinToolbar.InterfaceId, GeODinToolbar.EventsId), _
 ProgId("ArcMapClassGeODin.GeODinToolbar")> _
Public NotInheritable Class GeODinToolbar
    Inherits BaseCommandBar
    Implements ESRI.ArcGIS.SystemUI.IToolBarDef

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Called during COM registration; the category entry is what makes the toolbar available in
    ''' ArcMap.
    ''' </summary>
    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Doubled braces are literal braces in String.Format, giving a key such as
        ' HKEY_CLASSES_ROOT\CLSID\{guid}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)

    End Sub

#End Region
#End Region

#Region "COM GUIDs"
    ''' <summary>
    ''' ClassId becomes the COM CLSID that the registration functions write under.
    ''' </summary>
    Public Const ClassId As String = "1F7D282C-96E5-471E-948C-AF3B99C3412C"
    Public Const InterfaceId As String = "F55657C3-7549-4F32-AA6F-9EE165560ABD"
    Public Const EventsId As String = "B113C7CF-50AA-437A-B6AB-ADAD74D9D1A1"
#End Region

    ''' <summary>
    ''' Ordered toolbar items: Key is the ProgID of the command or menu, and Value tells whether the
    ''' item begins a new group, shown with a separator before it.
    ''' </summary>
    Private mItemLst As List(Of KeyValuePair(Of String, Boolean))

    Sub New()
        mItemLst = New List(Of KeyValuePair(Of String, Boolean))
        mItemLst.Clear()
        ' List order is toolbar order; positions 1 and 6 begin new groups, so the application
        ' command and the help menu each get a separator in front.
        mItemLst.Add(New KeyValuePair(Of String, Boolean)("ArcMapClassGeODin.GeODinCommand", False))
        mItemLst.Add(New KeyValuePair(Of String, Boolean)("ArcMapClassGeODin.GeODinCommandApp", True))
        mItemLst.Add(New KeyValuePair(Of String, Boolean)("ArcMapClassGeODin.cboComTools", False))
        mItemLst.Add(New KeyValuePair(Of String, Boolean)("ArcMapClassGeODin.cmdComToolLayout", False))
        mItemLst.Add(New KeyValuePair(Of String, Boolean)("ArcMapClassGeODin.cmdComToolSelection", False))
        mItemLst.Add(New KeyValuePair(Of String, Boolean)("ArcMapClassGeODin.cmdComToolHotlink", False))
        mItemLst.Add(New KeyValuePair(Of String, Boolean)("ArcMapClassGeODin.mnuXtnHelp", True))
        ' Die Toolbar \ Menü Leiste besteht aus vielen wichtigen aber potenziell verwirrenden werkzeuge wie der Pfeil und der Stift zum auswählen von layern
        '   das zum zoome and pannen, etc..... 
    End Sub

    Public ReadOnly Property Caption() As String Implements  _
        ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            Return "GeODin Toolbar"
        End Get
    End Property

    ''' <summary>
    ''' Name is the internal identifier, while Caption is the title shown to the user.
    ''' </summary>
    Public ReadOnly Property Name() As String Implements  _
        ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            Return "GeODinToolbar"
        End Get
    End Property

    ''' <summary>
    ''' pos is zero-based and must be below ItemCount; a larger value makes the list indexer throw.
    ''' Example: pos 2 yields ArcMapClassGeODin.cboComTools with Group False.
    ''' </summary>
    Public Sub GetItemInfo(ByVal pos As Integer, _
                           ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements  _
                    ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo

        itemDef.ID = mItemLst.Item(pos).Key
        itemDef.Group = mItemLst.Item(pos).Value
    End Sub

    Public ReadOnly Property ItemCount() As Integer Implements  _
                            ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            ' Seven, as filled in the constructor.
            Return mItemLst.Count
        End Get
    End Property
End Class
