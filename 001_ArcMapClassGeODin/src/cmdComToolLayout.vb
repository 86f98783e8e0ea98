' Implements an ArcMap button that chooses a GeODin layout file (.glo) for the tool currently
' selected in the shared tool combo, and shows on its face whether that tool reports an
' exclamation state. The button is enabled when the selected tool's Type includes the GloRequired
' flag. Its tooltip comes from a resource string keyed by the tool's GloExclamation code. OnClick
' opens a catalog dialog filtered to layout files, stores the chosen path in the tool's Layout,
' and then ChangeCmdBitmap swaps the face between the default and exclamation bitmaps. The last
' constructed instance is kept in a shared field and returned by GetCmdComToolLayout.
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Drawing

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF


''' <summary>
''' Exposed to COM under these GUIDs and the ProgId, which ChangeCmdBitmap also uses to find the
''' command on the command bars.
''' </summary>
<ComClass(cmdComToolLayout.ClassId, cmdComToolLayout.InterfaceId, cmdComToolLayout.EventsId)> _
<ProgId("ArcMapClassGeODin.cmdComToolLayout")> _
Public NotInheritable Class cmdComToolLayout
    Inherits BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "b025b660-70da-44f3-a1de-05e49686e0ec"
    Public Const InterfaceId As String = "03c87e3e-bbf7-494d-adbc-350903300fe4"
    Public Const EventsId As String = "645f48ec-23ee-4008-8397-0d2e8e759534"
#End Region

#Region "Component Category Registration"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Doubled braces produce literal braces, giving HKEY_CLASSES_ROOT\CLSID\{guid} for the
        ' class GUID.
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(sKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(sKey)

    End Sub

#End Region
#End Region
    ''' <summary>
    ''' Set to the most recently constructed instance and returned by GetCmdComToolLayout; it is
    ''' Nothing until ArcMap creates the command.
    ''' </summary>
    Private Shared sCmdComToolLayout As cmdComToolLayout
    Private m_application As IApplication

    ''' <summary>
    ''' Both faces are loaded once per instance and reused by each ChangeCmdBitmap call.
    ''' </summary>
    Private m_BmpDefault As Bitmap = New Bitmap(My.Resources.cmdComToolLayout_16)
    Private m_BmpExclamation As Bitmap = New Bitmap(My.Resources.cmdComToolLayoutExclamation_16)

    Private m_CboTools As cboComTools

    Public Sub New()
        sCmdComToolLayout = Me

        m_category = "GeODin"
        m_caption = "GeODin Layout"
        m_message = "Select a GeODin Layout"
        m_toolTip = "Select a GeODin Layout"
        m_name = "GeODin_cmdComToolLayout"
        Try
            m_bitmap = m_BmpDefault
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    ''' <summary>
    ''' True only when the combo exists and allows tools, and the selected tool's Type has the
    ''' GloRequired bit set; GloExclamation is not checked here.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property Enabled() As Boolean
        Get
            If m_CboTools Is Nothing Then m_CboTools = cboComTools.GetCboComTools
            If m_CboTools Is Nothing Then Return False
            If Not m_CboTools.ToolsEnabled Then Return False

            If (m_CboTools.SelectedTool Is Nothing) OrElse
                ((m_CboTools.SelectedTool.Type And enumComToolType.GloRequired) = 0) Then
                Return False
            End If

            Return True
        End Get
    End Property
    ''' <summary>
    ''' The resource key is "cmdComToolLayout_" plus GloExclamation as four uppercase hex digits, so
    ''' 10 gives cmdComToolLayout_000A. The tool's Layout is inserted as {0}. Without a combo or a
    ''' selected tool, the fixed text is returned.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property Tooltip() As String
        Get
            If (Not m_CboTools Is Nothing) AndAlso (Not m_CboTools.SelectedTool Is Nothing) Then
                With m_CboTools.SelectedTool
                    Return String.Format(GeODinModule.gGeODin.GetResTerm("cmdComToolLayout_" & .GloExclamation.ToString("X4")), .Layout)
                End With
            End If

            Return "GeODin Layout"
        End Get
    End Property
    ''' <summary>
    ''' Enabled only inside ArcMap; the combo is fetched here and fetched again by Enabled if it is
    ''' still Nothing.
    ''' </summary>
    Public Overloads Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True

            Else
                m_enabled = False
            End If
        End If
        m_CboTools = cboComTools.GetCboComTools
    End Sub

    Public Overloads Overrides Sub OnClick()
        Dim pComDlg As IGxDialog = New GxDialog
        Dim pObjFilter As IGxObjectFilter = New GxFilterFileGeODinLayouts
        Dim pCatalog As IGxCatalog = pComDlg.InternalCatalog
        Dim pFileFilter As IGxFileFilter = pCatalog.FileFilter

        ' FindFileType returns -1 when no GLO type is registered. An existing GLO entry is
        ' deleted, so the type is always added again below with this command's filter name and
        ' icon.
        Dim iFileFilterIdxGLO As Integer = pFileFilter.FindFileType("GLO")
        If iFileFilterIdxGLO <> -1 Then
            pFileFilter.DeleteFileType(iFileFilterIdxGLO)
            iFileFilterIdxGLO = -1
        End If

        If iFileFilterIdxGLO < 0 Then
            ' AddFileType takes a bitmap file path, so the 16-pixel resource is first saved to the
            ' temp folder.
            Dim sBmp = System.IO.Path.Combine(System.IO.Path.GetTempPath, "GxFilterFileGeODinLayouts.bmp")
            Using pResBmp As Bitmap = My.Resources.cmdComToolLayout_16
                pResBmp.Save(sBmp)
            End Using
            pFileFilter.AddFileType("glo", pObjFilter.Name, sBmp)

        End If


        ' Only objects accepted by GxFilterFileGeODinLayouts are listed; a single file can be
        ' chosen, and the dialog reopens in the last folder used.
        pComDlg.ObjectFilter = pObjFilter
        pComDlg.RememberLocation = True
        pComDlg.AllowMultiSelect = False
        pComDlg.Title = "GeODin - Layout"

        Dim pEnumGx As IEnumGxObject
        ' DoModalOpen returns True only when the user confirms. The full path of the single chosen
        ' object then becomes the Layout of the combo's selected tool, which Enabled requires to
        ' exist.
        If pComDlg.DoModalOpen(0, pEnumGx) Then
            Dim pGxObject As IGxObject = pEnumGx.Next
            Dim pFileInfo As New System.IO.FileInfo(pGxObject.FullName)
            Dim strGeoDinStandardLayoutFile As String = pFileInfo.FullName

            'into GeoDinObject
            'since vers. 1.0006
            m_CboTools.SelectedTool.Layout = pGxObject.FullName

        End If
        ' Runs whether or not a file was chosen, so the face always matches the selected tool's
        ' current GloExclamation.
        ChangeCmdBitmap()

    End Sub

    'some functions
    Friend Shared Function GetCmdComToolLayout() As cmdComToolLayout
        Return sCmdComToolLayout
    End Function

    ''' <summary>
    ''' Finds this command on ArcMap's command bars by its ProgId. It shows the exclamation bitmap
    ''' when the selected tool's GloExclamation is above zero, and the default bitmap otherwise or
    ''' when there is no tool. m_application must already have been set by OnCreate.
    ''' </summary>
    Friend Sub ChangeCmdBitmap()

        Dim pUID As New UID
        Dim pCmdBars As ICommandBars = m_application.Document.CommandBars
        pUID.Value = "ArcMapClassGeODin.cmdComToolLayout"

        Dim pCmdItem As ICommandItem = pCmdBars.Find(pUID, False, False)
        Dim pBmp As Bitmap

        If (m_CboTools Is Nothing) OrElse (m_CboTools.SelectedTool Is Nothing) Then
            pBmp = m_BmpDefault
        Else
            pBmp = IIf(m_CboTools.SelectedTool.GloExclamation > 0, m_BmpExclamation, m_BmpDefault)
        End If

        ' Command items take an OLE picture, so the Bitmap is converted to IPictureDisp.
        pCmdItem.FaceID = COMSupport.OLE.GetIPictureDispFromBitmap(pBmp)
    End Sub

End Class
