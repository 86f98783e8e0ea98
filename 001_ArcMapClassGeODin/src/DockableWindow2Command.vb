' Adds an ArcMap command that shows or hides one dockable window, found by a fixed identifier. COM
' registration puts the class in the ArcMap command category so that ArcMap can load it. ArcMap
' then calls OnCreate with its application hook, and the command looks the window up through the
' application's dockable window manager. The command is enabled only if that lookup found the
' window. Each OnClick flips the window's visibility, and Checked reads the visibility live, so
' the button state follows the window even when it is closed some other way.
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

''' <summary>
''' A sample command that will toggle a dockable window on or off, within ArcGIS.
''' </summary>
<ComClass(DockableWindow2Command.ClassId, DockableWindow2Command.InterfaceId, DockableWindow2Command.EventsId), _
ProgId("ArcMapClassGeODin.DockableWindow2Command")> _
Public NotInheritable Class DockableWindow2Command
	Inherits BaseCommand

#Region "COM GUIDs"
	''' <summary>
	''' These identities feed the ComClass attribute for the class, interface and events; changing
	''' them makes ArcMap see a different command.
	''' </summary>
	Public Const ClassId As String = "5b45bda6-d6b1-410a-8b5d-02cf39950778"
	Public Const InterfaceId As String = "2221bb53-9369-4c62-a1b9-2fe66b99e47f"
	Public Const EventsId As String = "5f62c2f6-41a9-43c8-8566-27c898865025"
#End Region

	''' <summary>
	''' Set from the hook in OnCreate; it stays Nothing when the hook is Nothing, which leaves the
	''' command disabled.
	''' </summary>
	Private m_application As IApplication
	''' <summary>
	''' Kept after the first successful lookup, so SetupDockableWindow asks the manager only while
	''' this is still Nothing.
	''' </summary>
	Private m_dockableWindow As IDockableWindow
	''' <summary>
	''' Passed unchanged as the UID value in SetupDockableWindow, so it must match the identifier of
	''' the window this command is meant to toggle.
	''' </summary>
	Private Const DockableWindowGuid As String = "{1b203ec9-cd06-4951-98d4-bf08ddfc4740}"

#Region "COM Registration Function(s)"
	<ComRegisterFunction(), ComVisibleAttribute(False)> _
	Public Shared Sub RegisterFunction(ByVal registerType As Type)
		ArcGISCategoryRegistration(registerType)
	End Sub
	<ComUnregisterFunction(), ComVisibleAttribute(False)> _
	Public Shared Sub UnregisterFunction(ByVal registerType As Type)
		ArcGISCategoryUnregistration(registerType)
	End Sub

	Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
		' The doubled braces escape to literal braces, so a type GUID g gives the key
		' HKEY_CLASSES_ROOT\CLSID\{g}.
		Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
		' Registering under the ArcMap command category is what makes the command appear in
		' ArcMap's customize lists.
		MxCommands.Register(regKey)

	End Sub
	Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
		Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
		MxCommands.Unregister(regKey)

	End Sub

#End Region

	''' <summary>
	''' Command that works in ArcMap
	''' </summary>
	Public Sub New()
		m_category = "DeveloperTemplate" 'localizable text
		m_caption = "Show/Hide Window" 'localizable text 
		m_message = "Command toggles dockable window visibility (VB.Net)" 'localizable text
		m_toolTip = "Toggle Dockable Window (VB.Net)" 'localizable text 
		m_name = "DeveloperTemplate_DockableWindow2Command" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

		Try
			' The image is an embedded resource named after the class, here
			' DockableWindow2Command.bmp; if it cannot be loaded, the exception is only traced and
			' the command has no image.
			Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
			m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
		Catch ex As Exception
			System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
		End Try
	End Sub

	Public Overrides Sub OnCreate(ByVal hook As Object)
		If hook IsNot Nothing Then
			m_application = CType(hook, IApplication)
		End If
		If Not (m_application Is Nothing) Then
			SetupDockableWindow()
			' A failed lookup leaves m_dockableWindow as Nothing, which disables the command so
			' OnClick never has a window to toggle.
			m_enabled = Not m_dockableWindow Is Nothing
		Else
			m_enabled = False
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
		' Re-reading IsVisible after Show stores the state the window actually reached rather than
		' the requested one.
		m_checked = m_dockableWindow.IsVisible()
	End Sub

	Public Overrides ReadOnly Property Checked() As Boolean
		Get
			' AndAlso short-circuits, so IsVisible is never called on Nothing before the window
			' has been looked up.
			Return (Not m_dockableWindow Is Nothing) AndAlso m_dockableWindow.IsVisible()
		End Get
	End Property

	Private Sub SetupDockableWindow()
		If m_dockableWindow Is Nothing Then
			' The application object is cast straight to the manager interface, so an application
			' that does not implement it throws here rather than returning Nothing.
			Dim dockableWindowManager As IDockableWindowManager = CType(m_application, IDockableWindowManager)
			If Not (dockableWindowManager Is Nothing) Then
				Dim windowId As UID = New UID()
				windowId.Value = DockableWindowGuid
				m_dockableWindow = dockableWindowManager.GetDockableWindow(windowId)
			End If
		End If
	End Sub

End Class
