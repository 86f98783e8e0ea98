' Toggles the visibility of one ArcMap dockable window, found by a fixed GUID, from a toolbar
' button. OnCreate stores the application hook and looks the window up once through the
' application's dockable window manager. The command stays disabled when the hook or the window is
' missing. OnClick flips visibility, and Checked reads the window's current visibility, so the
' button shows as pressed while the window is open. The shared register functions add or remove
' the class in the ArcMap commands category when the assembly is COM-registered.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem

Imports System.Runtime.InteropServices
Imports System.Diagnostics

''' <summary>
''' Command that works in ArcMap/Map/PageLayout
''' </summary>
<ComClass(DockableWindow1Command.ClassId, DockableWindow1Command.InterfaceId, DockableWindow1Command.EventsId), _
 ProgId("ArcMapClassGeODin.DockableWindow1Command")> _
Public NotInheritable Class DockableWindow1Command
  Inherits BaseCommand

#Region "COM GUIDs"
  Public Const ClassId As String = "0494e2aa-f589-41e5-bf63-dd589772458c"
  Public Const InterfaceId As String = "aa65d9c9-c457-46df-ad74-2e2dea554d92"
  Public Const EventsId As String = "9f9c7624-e2fd-431c-a659-bcf54de1819e"
#End Region

#Region "COM Registration previously generated from template wizard "

  <ComRegisterFunction(), ComVisible(False)> _
  Shared Sub RegisterFunction(ByVal registerType As Type)
    ' Required for ArcGIS Component Category Registrar support
    ArcGISCategoryRegistration(registerType)
  End Sub

  <ComUnregisterFunction(), ComVisible(False)> _
  Shared Sub UnregisterFunction(ByVal registerType As Type)
    ' Required for ArcGIS Component Category Registrar support
    ArcGISCategoryUnregistration(registerType)
  End Sub

  Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
    ' The tripled braces escape to literal braces, so the key reads HKEY_CLASSES_ROOT\CLSID\{guid}
    ' with the type's GUID between them.
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Register(regKey)
  End Sub

  Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Unregister(regKey)
  End Sub

#End Region

  Private m_application As IApplication
  ''' <summary>
  ''' Identifies the dockable window to look up; when GetDockableWindow returns nothing for it,
  ''' OnCreate leaves the command disabled.
  ''' </summary>
  Private Const DockableWindowGuid As String = "{b48d526d-d780-45a0-8c6a-18d20a584e41}"
  Private m_dockableWindow As IDockableWindow

  Public Sub New()
    m_category = "DeveloperTemplate" 'localizable text 
    m_caption = "Show/Hide Window" 'localizable text 
    m_message = "Command toggles dockable window visibility (VB.Net)" 'localizable text
    m_toolTip = "Toggle Dockable Window (VB.Net)" 'localizable text 
    m_name = "DeveloperTemplate_DockableWindow1Command" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

    Try
      ' The bitmap is read from an embedded resource named after the class,
      ' DockableWindow1Command.bmp; if it cannot be loaded the error is only traced and the button
      ' has no image.
      Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
      m_bitmap = New System.Drawing.Bitmap(Me.GetType(), bitmapResourceName)
    Catch ex As Exception
      System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
    End Try
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
    If Not hook Is Nothing Then
      m_application = hook
    End If

    If Not m_application Is Nothing Then
      SetupDockableWindow()
      m_enabled = (Not m_dockableWindow Is Nothing)
    Else
      m_enabled = False
    End If

  End Sub

  Public Overrides Sub OnClick()
    ' Nothing happens when the window lookup in OnCreate found no window.
    If m_dockableWindow Is Nothing Then Return
    If m_dockableWindow.IsVisible = True Then
      m_dockableWindow.Show(False)
    Else
      m_dockableWindow.Show(True)
    End If

    ' Reads the state back after Show instead of assuming the toggle took effect.
    m_checked = m_dockableWindow.IsVisible
  End Sub

  Public Overrides ReadOnly Property Checked() As Boolean
    Get
      ' Computed from the window on each call, so the pressed state also follows when the window
      ' is closed some other way than this button.
      If (Not m_dockableWindow Is Nothing) Then
        If (m_dockableWindow.IsVisible = True) Then Return True

        Return False
      Else
        Return False
      End If
    End Get
  End Property

  Private Sub SetupDockableWindow()
    ' The window is looked up only once; later calls keep the cached reference.
    If m_dockableWindow Is Nothing Then
      Dim dockableWinMgr As IDockableWindowManager
      dockableWinMgr = CType(m_application, IDockableWindowManager)
      If dockableWinMgr Is Nothing Then Return

      Dim windowId As UID = New UIDClass()
      windowId.Value = DockableWindowGuid

      m_dockableWindow = dockableWinMgr.GetDockableWindow(windowId)
    End If
  End Sub


End Class
