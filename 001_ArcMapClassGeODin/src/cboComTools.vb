' A toolbar combo box for ArcMap that lists the GeODin tools and lets the user pick one. It
' registers itself in the ArcMap command category through the COM registration hooks. It keeps the
' last constructed instance in a shared field so other commands reach it via GetCboComTools, and
' fills its list lazily the first time a GeODin object can be obtained. Entries are stored by the
' cookie the combo hook returns, and SelectedTool and OnSelChange map the hook's current selection
' back to a tool through that dictionary. Enabled is read by ArcMap and re-evaluates the
' connection state on every call.
Option Strict Off

Imports System.Runtime.InteropServices

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI

Imports CodeAlerts
Imports Extensions
Imports GeODinExtensionModule

Imports gdBasic = geodin.Basic
Imports gdComTool = geodin.ComTool

<ComClass(cboComTools.ClassId, cboComTools.InterfaceId, cboComTools.EventsId), _
 ProgId("ArcMapClassGeODin.cboComTools")> _
Public NotInheritable Class cboComTools
    Inherits BaseCommand
    Implements IComboBox

    #Region "ArcGIS Component Category Registration"
        #Region "Component Category Registration"
	
	<ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registration 
        ArcGISCategoryRegistration(registerType)

        'En.: Add any COM registration code after the ArcGISCategoryRegistration() call

    End Sub
	
	<ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Unregistration 
        ArcGISCategoryUnregistration(registerType)

        'En.: Add any COM unregistration code after the ArcGISCategoryUnregistration() call

    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces yield literal braces, so the key reads HKEY_CLASSES_ROOT\CLSID\{guid}
        ' for this class.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

        #End Region
    #End Region

    ''' <summary>
    ''' These GUIDs fix the COM identity of the class; changing them registers it as a different
    ''' component.
    ''' </summary>
    Public Const ClassId As String = "261c3561-9c45-40d5-81c2-a137fd9ce2ef"
    Public Const InterfaceId As String = "ad7caa18-0bee-4c5c-a7aa-1fbfe54bd924"
    Public Const EventsId As String = "4fe7b2b2-9c14-4b47-8d66-dd54c48599a3"

    ''' <summary>
    ''' Overwritten by every constructor call, so it refers to the most recently created combo box.
    ''' </summary>
    Private Shared sCboComTools As cboComTools

    Private m_Application As IApplication
    Private m_MxDocument As IMxDocument
    Private m_CboHook As IComboBoxHook
    Private m_CboList As Dictionary(Of Integer, GeODinObject.ComToolBase)
    Private m_CmdLayout As cmdComToolLayout

    Private mGDOApp As GeODinObject
    Private mGDOXtn As GeODinExtension
    Private mToolsEnabled As Boolean


    '-- Begin Standard Code von ArcObjects --------------------------------------
    Public Sub New()
        m_category = "GeODin"  'localizable text 
        m_caption = "Tools" 'localizable text 
        m_message = "Select a GeODin Tool" 'localizable text 
        m_toolTip = "Select a GeODin Tool" 'localizable text 
        m_name = "GeODin_cboComTools" 'unique id, non-localizable (e.g. "MyCategory_MyCommand") 

        Try
            'Menubitmap gesetzt
            m_bitmap = New Bitmap(My.Resources.cboComTools_16)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

        'singleton instance
        sCboComTools = Me

        m_CboList = New Dictionary(Of Integer, GeODinObject.ComToolBase)

        mToolsEnabled = False
    End Sub

    'overrides the OnCreate event on the base class (BaseCommand)
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If (hook Is Nothing) Then Return

        ' OnCreate expects the hook to be an IComboBoxHook wrapping an IApplication, since the
        ' results are used without checks.
        m_CboHook = TryCast(hook, IComboBoxHook)
        m_Application = TryCast(m_CboHook.Hook, IApplication)
        m_MxDocument = TryCast(m_Application.Document, IMxDocument)

        ' do the linkage to GeODinExtension
        mGDOXtn = GeODinExtension.GetGeODinExtension()

        ' Prüfen ob GeODin Tools bereit stehen
        mToolsEnabled = TypeOf m_CboHook.Hook Is IMxApplication AndAlso ExistsGdObject()

        ' Tools are enabled only inside ArcMap and once a GeODin object exists; the first
        ' successful lookup also fills the list.
        m_enabled = mToolsEnabled

    End Sub

    '-- Ende Standard Code von ArcObjects ----------------------------------------

    Public Overrides Sub OnClick()

    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If TypeOf m_CboHook.Hook Is IMxApplication AndAlso ExistsGdObject() Then
                ' Re-evaluated on every read: the tools stay active only while GeODin is connected
                ' and offers selectable layers, and the result is cached for ToolsEnabled.
                mToolsEnabled = mGDOApp.ComState = GeODinObject.enumComState.Connected AndAlso mGDOApp.SelectableGeODinLayers IsNot Nothing
            Else
                mToolsEnabled = False
            End If

            Return mToolsEnabled
        End Get
    End Property

    ' Sicherstellen, daß ein GeODinObject existiert
    Private Function ExistsGdObject() As Boolean
        ' The list is filled only on the first successful lookup; later calls reuse mGDOApp and
        ' add nothing.
        If mGDOApp Is Nothing Then
            mGDOApp = GeODinObject.GetGeODinObject
            If mGDOApp IsNot Nothing Then
                For Each lComTool As GeODinObject.ComToolBase In mGDOApp.Tools
                    AddItem(lComTool.Text, lComTool)
                Next
            End If

        End If
        Return mGDOApp IsNot Nothing
    End Function
    Public ReadOnly Property ToolsEnabled() As Boolean
        Get
            Return mToolsEnabled
        End Get
    End Property

    Public ReadOnly Property SelectedTool() As GeODinObject.ComToolBase
        Get
            ' -1 is the hook's value for no selection.
            If m_CboHook.Selected = -1 Then
                Return Nothing
            Else
                Return m_CboList(m_CboHook.Selected)
            End If
        End Get
    End Property

    Public Shared Function GetCboComTools() As cboComTools
        Return sCboComTools
    End Function

    Friend Sub AddItem(ByVal aText As String, ByVal Item As GeODinObject.ComToolBase)
        ' The cookie returned by Add becomes the dictionary key, so a repeated cookie makes
        ' Dictionary.Add throw an ArgumentException.
        Dim i As Integer = m_CboHook.Add(aText)

        m_CboList.Add(i, Item)
    End Sub

    Friend Sub ClearAll()
        m_CboHook.Clear()
    End Sub

    Public ReadOnly Property DropDownHeight() As Integer Implements ESRI.ArcGIS.SystemUI.IComboBox.DropDownHeight
        Get
            ' Shows one row per tool, up to 13 rows: 5 tools give 5 rows and 20 tools give 13. The
            ' tool count is read from mGDOApp, so this relies on a GeODin object having been
            ' found.
            Dim lDefault As Integer = 13
            Dim lCnt As Integer = mGDOApp.Tools.Count

            Return IIf(lCnt < lDefault, lCnt, lDefault)
        End Get
    End Property

    Public ReadOnly Property DropDownWidth() As String Implements ESRI.ArcGIS.SystemUI.IComboBox.DropDownWidth
        Get
            ' The width is given as sample text whose rendered length sets the drop-down width.
            Return "WWWWWWWWWWWWWWWWWWWW"
        End Get
    End Property

    Public ReadOnly Property Editable() As Boolean Implements ESRI.ArcGIS.SystemUI.IComboBox.Editable
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property HintText() As String Implements ESRI.ArcGIS.SystemUI.IComboBox.HintText
        Get
            ' Without the extension the English fallback is shown; otherwise the localised
            ' resource text is returned.
            If mGDOXtn Is Nothing Then
                Return "Choose a GeODin Tool."
            Else
                Return mGDOXtn.GetResTerm("comToolText_0000") 'Bitte GeODin Tool auswählen.
            End If
        End Get
    End Property

    ''' <summary>
    ''' No-op members required by IComboBox; the list is read-only, so edit text, Enter and focus
    ''' need no handling.
    ''' </summary>
    Public Sub OnEditChange(ByVal editString As String) Implements ESRI.ArcGIS.SystemUI.IComboBox.OnEditChange
    End Sub

    Public Sub OnEnter() Implements ESRI.ArcGIS.SystemUI.IComboBox.OnEnter
    End Sub

    Public Sub OnFocus(ByVal [set] As Boolean) Implements ESRI.ArcGIS.SystemUI.IComboBox.OnFocus
    End Sub

    Public Sub OnSelChange(ByVal cookie As Integer) Implements ESRI.ArcGIS.SystemUI.IComboBox.OnSelChange
        ' The layout command is fetched lazily and may still be Nothing; its bitmap is refreshed
        ' on every change, before the availability check below.
        If m_CmdLayout Is Nothing Then
            m_CmdLayout = cmdComToolLayout.GetCmdComToolLayout
        End If
        If m_CmdLayout IsNot Nothing Then
            m_CmdLayout.ChangeCmdBitmap()
        End If

        If m_CboHook.Selected <> -1 Then
            Dim lComTool As GeODinObject.ComToolBase = m_CboList(m_CboHook.Selected)
            If Not lComTool.IsAvailable Then
                ' The resource message is formatted with a line break, the tool text and the
                ' version from ComLicInf. The selection is then reset to -1 so an unavailable tool
                ' never stays selected.
                MsgBox(String.Format(gGeODin.GetResTerm("comToolMsg_0030001"), vbCrLf, lComTool.Text, mGDOApp.ComLicInf.Version), MsgBoxStyle.Exclamation, gGeODin.GetResTitle("", lComTool.Text))
                m_CboHook.Select(-1)
            End If
        End If
    End Sub

    Public ReadOnly Property ShowCaption() As Boolean Implements ESRI.ArcGIS.SystemUI.IComboBox.ShowCaption
        Get
            ' Display the text along with the icon on the toolbar logic
            Return False
        End Get
    End Property

    Public ReadOnly Property Width() As String Implements ESRI.ArcGIS.SystemUI.IComboBox.Width
        Get
            ' Sample text setting the width of the combo box on the toolbar.
            Return "WWWWWWWWWWWWWX"
        End Get
    End Property
End Class
