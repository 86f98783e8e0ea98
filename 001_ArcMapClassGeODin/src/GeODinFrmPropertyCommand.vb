' An ArcMap button command that toggles a second dockable window, identified by its own GUID, and
' otherwise works like the dockable-window command above. OnCreate takes the application from the
' hook, finds the window through the dockable window manager and enables the button only when the
' window exists. OnClick shows a hidden window or hides a visible one, and Checked mirrors the
' window's visibility. The caption and tooltip are the same generic toggle texts, so only m_name
' tells the two commands apart.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports System.Drawing
Imports System.Diagnostics
<ComClass(GeODinFrmPropertyCommand.ClassId, GeODinFrmPropertyCommand.InterfaceId, GeODinFrmPropertyCommand.EventsId), _
 ProgId("ArcMapClassGeODin.GeODinFrmPropertyCommand")> _
Public NotInheritable Class GeODinFrmPropertyCommand
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "059dcabc-ac25-4936-9f00-df2693427f31"
    Public Const InterfaceId As String = "2a66f078-2a9a-4333-ae07-c4a1fd0b7943"
    Public Const EventsId As String = "f86f09a3-dcfb-417b-bb89-4ef7d490b6f0"
#End Region

    Private m_application As IApplication
    Private m_dockableWindow As IDockableWindow
    ''' <summary>
    ''' Only this GUID and m_name differ from the other toggle command; the GUID must match the
    ''' registration of the window this command controls.
    ''' </summary>
    Private Const DockableWindowGuid As String = _
      "{6303e05e-f3eb-4e03-a5ac-b9bdcff9e38f}"

#Region "COM Registration Function(s)"
    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Formats the CLSID key with literal braces around the type's GUID, then
        ' MxCommands.Register adds it to the ArcMap commands category; UnregisterFunction removes
        ' the same key.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Public Sub New()
        MyBase.m_category = "DeveloperTemplate"  'localizable text 
        MyBase.m_caption = "Show/Hide Window"    'localizable text 
        MyBase.m_message = "Command toggles dockable window visibility (VB.Net)" 'localizable text 
        MyBase.m_toolTip = "Toggle Dockable Window (VB.Net)"  'localizable text 
        MyBase.m_name = "DeveloperTemplate_GeODinFrmPropertyCommand"  'unique id, non-localizable
        Try
            ' Resolves to the embedded resource "GeODinFrmPropertyCommand.bmp"; a missing or
            ' unreadable bitmap is only traced and leaves m_bitmap unset.
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' A hook that is Nothing leaves m_application empty, which takes the disabled branch
        ' below.
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)
        End If

        'Disable if it is not ArcMap
        If m_application IsNot Nothing Then
            SetupDockableWindow()
            ' Enabled only if the window lookup succeeded.
            MyBase.m_enabled = Not (m_dockableWindow Is Nothing)
        Else
            MyBase.m_enabled = False
        End If

    End Sub

    Public Overrides Sub OnClick()
        If m_dockableWindow Is Nothing Then
            Return
        End If

        ' Toggle: a visible window is hidden and a hidden one is shown.
        If m_dockableWindow.IsVisible() Then
            m_dockableWindow.Show(False)
        Else
            m_dockableWindow.Show(True)
        End If

        ' Records the state the window actually reached after Show.
        MyBase.m_checked = m_dockableWindow.IsVisible()
    End Sub

    Public Overrides ReadOnly Property Checked() As Boolean
        Get
            ' A missing window counts as unchecked, and a present one reports its current
            ' visibility each time the property is read.
            If m_dockableWindow Is Nothing OrElse Not m_dockableWindow.IsVisible() Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Private Sub SetupDockableWindow()
        ' The window is looked up only while m_dockableWindow is still Nothing; after that the
        ' cached reference is reused.
        If m_dockableWindow Is Nothing Then
            Dim manager As IDockableWindowManager = CType(m_application, IDockableWindowManager)
            If manager IsNot Nothing Then
                Dim windowID As UID = New UIDClass
                windowID.Value = DockableWindowGuid
                m_dockableWindow = manager.GetDockableWindow(windowID)
            End If
        End If
    End Sub

End Class
