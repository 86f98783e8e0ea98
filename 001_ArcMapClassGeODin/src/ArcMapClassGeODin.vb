Imports System.Drawing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework

#Region "ArcMapClassGeODin Namespace"

#Region "GeODinCommand"
''' 
''' The <seealso cref="GeODinCommand"/> is a class for handling the general GeODin command tasks
''' 
''' 
''' <remarks>Derived from the <seealso cref="ESRI.ArcGIS.ADF.BaseClasses.BaseCommand">BaseCommand</seealso> MapCommand
'''  Class
''' </remarks>
''' 
<ComClass(GeODinCommand.ClassId, GeODinCommand.InterfaceId, GeODinCommand.EventsId), _
 ProgId("ArcMapClassGeODin.GeODinCommand")> _
Partial Public NotInheritable Class GeODinCommand
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces yield literal braces, e.g.
        ' "HKEY_CLASSES_ROOT\CLSID\{8e5780c4-2b05-4f85-9443-a46207ec2f92}".
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Registers the class in the ArcMap command category so it can be placed on a toolbar;
        ' runs during COM registration of the assembly.
        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region

    ''' <summary>
    ''' These three values must stay identical to the Guid and ComClass attributes; changing
    ''' them breaks existing registrations and saved toolbar layouts.
    ''' </summary>
    Public Const ClassId As String = "8e5780c4-2b05-4f85-9443-a46207ec2f92"
    Public Const InterfaceId As String = "629ee573-fd85-4d59-9c88-6fbd28b001d2"
    Public Const EventsId As String = "b6868c87-02d2-4d54-b96b-618da8d87d51"

#Region "Constructor"
    Public Sub New()
        'Get the Geodin xtention
        mGdExtension = GeODinExtension.GetGeODinExtension()

        m_category = My.Resources.GeODinBaseTerms.xtnTitle_Template
        m_caption = My.Resources.GeODinBaseTerms.cmdXtnExplorer_Caption
        m_message = My.Resources.GeODinBaseTerms.cmdXtnExplorer_Message
        m_toolTip = My.Resources.GeODinBaseTerms.cmdXtnExplorer_ToolTip
        ' The name must be unique among the application's commands.
        m_name = "GeODin_cmdXtnExplorer"
        'Try to get Bitmap from MapToolClass
        Try
            ' New Bitmap makes a copy, so MakeTransparent below changes only this copy and not
            ' the resource image.
            m_bitmap = New Bitmap(My.Resources.cmdXtnExplorer_16)
            ' Without an argument, the colour of the bottom-left pixel becomes transparent.
            m_bitmap.MakeTransparent()

        Catch ex As Exception
            ' On failure the command is still created, only without an icon.
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub
#End Region

#Region "Public Properties"

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            '* The GeODinCommand is enabled if it 
            '* has a pointer to the MapDocument
            If (Not mExtConfig Is Nothing) Then
                ' Only the esriESEnabled state turns the button on; an unavailable or disabled
                ' extension falls through to hiding the window below.
                If mExtConfig.State = esriExtensionState.esriESEnabled Then
                    Return True

                End If
            End If

            'If GeODinExtension is not activated
            'fall back the cmd button to the pressed state
            If (Not gGeODin Is Nothing) Then
                If (Not gGeODin.DockWin Is Nothing) Then
                    ' Enabled is polled by the framework whenever it refreshes the button, so
                    ' while the extension is not enabled this hides the explorer window as a
                    ' side effect of every poll.
                    gGeODin.IDockableWindow.Show(False)
                End If
            End If
            Return False

        End Get
    End Property

#End Region

#Region "Public Overridden Methods"
    '''
    ''' Occurs when this command is created
    ''' 
    ''' <param name="hook">Instance of the application</param>
    ''' <remarks></remarks>
    ''' 
    Public Overrides Sub OnCreate(ByVal hook As Object)

        'Get the Applicatio
        mApplication = CType(hook, IApplication)

        'Set ExtensionConfig for this command
        mExtConfig = CType(mApplication.FindExtensionByCLSID(GeODinBase.Item.ExtensionUID), IExtensionConfig)

        ' m_enabled keeps its default when hook is Nothing; otherwise the command is only
        ' usable inside ArcMap.
        If Not hook Is Nothing Then
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Occurs when this command is clicked.
    ''' </summary>
    ''' 
    Public Overrides Sub OnClick()

        'If GeODin was deactivated (by using the shortcut,
        'the user clicks on the ToolButton to enable GeODin
        'If GeODin is not activated, call the Show method
        'with a True-Paramater to activate the explorer win
        gGeODin.IDockableWindow.Show(True)
    End Sub
#End Region
#Region "Private Declarations"
    ''' <summary>
    ''' GeODin application extension.
    ''' </summary>
    ''' <remarks></remarks>
    Private mApplication As IApplication
    Private mGdExtension As GeODinExtension
    Private mExtConfig As IExtensionConfig
#End Region
End Class
#End Region

#Region "GeODinCommandApp"
''' <summary>
''' The <seealso cref="GeODinCommandApp"/> is a control class for handling functionality that is similar 
''' to the ArcMapBaseFrame (map context)
''' 
''' 
''' <remarks>Derived from the <seealso cref="ESRI.ArcGIS.ADF.BaseClasses.BaseCommand"/> buttoncommand
''' class</remarks>
''' </summary>
''' 
<ComClass(GeODinCommandApp.ClassId, GeODinCommandApp.InterfaceId, GeODinCommandApp.EventsId), _
 ProgId("ArcMapClassGeODin.GeODinCommandApp")> _
Public NotInheritable Class GeODinCommandApp
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand
#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

    End Sub

    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region

    ''' <summary>
    ''' These three values must stay identical to the Guid and ComClass attributes of this
    ''' class.
    ''' </summary>
    Public Const ClassId As String = "2bcba4ef-245e-4ee7-b857-d050627ee8da"
    Public Const InterfaceId As String = "56ffa3ba-971b-4051-a579-d5cf526eba03"
    Public Const EventsId As String = "06ba67ba-1ea8-4107-a75b-5b352b081880"

#Region "Constructor"
    Public Sub New()

        'Connection Icons
        m_ImgAppOn = My.Resources.GeODinXtnStandardConnection
        m_ImgAppOff = My.Resources.GeODinXtnStandardConnectionBroken

        ' Unlike GeODinCommand, these texts are fixed and not taken from the localized
        ' resources.
        m_category = "GeODin"
        m_caption = "GeODin Application"
        m_message = "Opens GeODin"
        m_toolTip = "GeODin Application"
        m_name = "cmdGeODinApp"
        Try
            ' The button starts with the disconnected icon; ChangeCmdBitmap switches it after
            ' each click.
            m_bitmap = m_ImgAppOff

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")

        End Try

    End Sub
#End Region

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' <summary>
    ''' Enables/Disables the Button
    ''' </summary>
    ''' 
    ''' <value>Is the Button enabled</value>
    ''' 
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            '* The GeODinCommand is enabled if it 
            '* has a pointer to the MapDocument
            If (Not m_ExtConfig Is Nothing) Then
                ' Unlike GeODinCommand, this check has no side effect on the explorer window.
                If m_ExtConfig.State = esriExtensionState.esriESEnabled Then
                    Return m_enabled
                End If
            End If
            Return False
        End Get
    End Property

    ''' -----------------------------------------------------------------------------
    ''' 
    ''' <summary>
    ''' Occurs when this command is created
    ''' </summary>
    ''' 
    ''' <param name="hook">Instance of the application</param>
    ''' 
    ''' <remarks></remarks>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            ' CType throws if the hook does not implement IApplication.
            m_application = CType(hook, IApplication)

            'Set ExtensionConfig for this command
            m_ExtConfig = CType(m_application.FindExtensionByCLSID(GeODinBase.Item.ExtensionUID), IExtensionConfig)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                ' Only ArcMap, identified by IMxApplication, enables the command.
                m_enabled = True

            Else
                m_enabled = False
            End If

        End If
    End Sub


    ''' 
    ''' Occurs when this command is clicked.
    ''' 
    ''' 
    Public Overrides Sub OnClick()
        'At this point, GeODin is connected and active.

        'Establish the COM-Connection to GeODin.
        If gGeODin.App.ComState = GeODinObject.enumComState.Connected Then
            ' The button toggles: a click while connected resets the link, and any other state
            ' starts a new connection attempt.
            gGeODin.App.ComObjectReset()
        Else
            gGeODin.App.ComObjectInitialize()
        End If
        ' Must run after the state change above so the icon shows the new ComState and not the
        ' old one.
        ChangeCmdBitmap()

        'If there is any critical Error, disable the ToolButton
        m_enabled = Not (gGeODin.App.ComState = GeODinObject.enumComState.NotAvailable)
    End Sub

    Private Sub ChangeCmdBitmap()
        Dim commandBars As ICommandBars
        Dim uid As UID
        Dim commandItem As ICommandItem
        Dim newCmdImage As Bitmap

        'Retrieve the commandbars collection
        commandBars = m_application.Document.CommandBars
        uid = New UIDClass
        uid.Value = "ArcMapClassGeODin.GeODinCommandApp"
        ' The UID value must equal this class's ProgId attribute, otherwise Find does not
        ' locate this button's item.
        commandItem = commandBars.Find(uid, False, False)

        'Set New Image
        If gGeODin.App.ComState = GeODinObject.enumComState.Connected Then
            newCmdImage = m_ImgAppOn
        Else
            newCmdImage = m_ImgAppOff
        End If
        ' FaceID takes an OLE picture, so the Bitmap is converted; the same two cached bitmaps
        ' are reused on every click.
        commandItem.FaceID = ESRI.ArcGIS.ADF.COMSupport.OLE.GetIPictureDispFromBitmap(newCmdImage)


    End Sub
#Region "Override"
    Public Overrides ReadOnly Property HelpFile() As String
        Get
            ' The help file must contain the topic with the context ID below.
            Return "ArcMapClassGeODin.de.chm"
        End Get
    End Property
    Public Overrides ReadOnly Property HelpContextID() As Integer
        Get
            Return 1003
        End Get
    End Property
#End Region
#Region "Members"

    Dim m_application As IApplication
    Dim m_ExtConfig As IExtensionConfig
    Dim m_ImgAppOn As Bitmap
    Dim m_ImgAppOff As Bitmap

#End Region

End Class
#End Region

#End Region
