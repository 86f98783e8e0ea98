' An ArcMap button command that shows or hides one dockable window, found by a fixed GUID. ArcMap
' passes the application in as the hook to OnCreate. The command looks the window up once through
' the application's dockable window manager and enables itself only if the window was found. Each
' click flips the window's visibility. Checked reports the live visibility so the button's pressed
' state follows the window.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports System.Drawing
Imports System.Diagnostics

<ComClass(GeODinDockableWindowCommand.ClassId, GeODinDockableWindowCommand.InterfaceId, GeODinDockableWindowCommand.EventsId), _
 ProgId("ArcMapClassGeODin.GeODinDockableWindowCommand")> _
Public NotInheritable Class GeODinDockableWindowCommand
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "a81d3acb-9eea-4d0c-8962-008c01ca5eb7"
    Public Const InterfaceId As String = "8698a66e-26f2-4c55-8758-7e39e215cb54"
    Public Const EventsId As String = "61a45d84-725f-4d8e-8288-2b43fdf260b1"
#End Region

    Private m_application As IApplication
    Private m_dockableWindow As IDockableWindow
    ''' <summary>
    ''' Lookup key that SetupDockableWindow passes to GetDockableWindow; it must equal the ID the
    ''' dockable window itself is registered under.
    ''' </summary>
    Private Const DockableWindowGuid As String = _
      "{0dddcd61-3690-4517-a197-7511b3d61ac5}"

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
        ' The doubled braces in the format string give literal braces, so the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{guid}. MxCommands.Register files that CLSID under the ArcMap
        ' commands category so the command appears in ArcMap.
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
        MyBase.m_name = "DeveloperTemplate_GeODinDockableWindowCommand"  'unique id, non-localizable
        Try
            ' The resource name comes from the type name, giving
            ' "GeODinDockableWindowCommand.bmp"; if no such embedded bitmap exists, the catch only
            ' writes a trace line and the command has no image.
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' With a null hook m_application stays Nothing and the command ends up disabled.
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)
        End If

        'Disable if it is not ArcMap
        If m_application IsNot Nothing Then
            SetupDockableWindow()
            ' Stays disabled when no window with DockableWindowGuid is registered, so OnClick has
            ' no window to act on.
            MyBase.m_enabled = Not (m_dockableWindow Is Nothing)
        Else
            MyBase.m_enabled = False
        End If

    End Sub

    Public Overrides Sub OnClick()
        If m_dockableWindow Is Nothing Then
            Return
        End If

        If m_dockableWindow.IsVisible() Then
            m_dockableWindow.Show(False)
        Else
            m_dockableWindow.Show(True)
        End If

        ' The checked flag is read back from the window after Show rather than assumed from the
        ' requested state.
        MyBase.m_checked = m_dockableWindow.IsVisible()
    End Sub

    Public Overrides ReadOnly Property Checked() As Boolean
        Get
            ' IsVisible is queried on every read, so the result also follows visibility changes
            ' that were not made through this command.
            If m_dockableWindow Is Nothing OrElse Not m_dockableWindow.IsVisible() Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property

    Private Sub SetupDockableWindow()
        ' The guard keeps a window that was already found, so the manager lookup runs only while
        ' the window is still unknown.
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
