' Runs the tool chosen in the GeODin tools combo box on the top-most GeODin layer that has
' selected features. ArcMap polls Enabled, which allows the button only when the combo exists,
' tools are enabled, the chosen tool carries the selection flag and its exclamation count is not
' positive. OnCreate must run first: it stores the application and fetches the shared combo and
' GeODin object that OnClick uses. OnClick makes the found layer the selected item in the table of
' contents before passing it to the tool.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports System.Diagnostics

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto

<ComClass(cmdComToolSelection.ClassId, cmdComToolSelection.InterfaceId, cmdComToolSelection.EventsId), _
 ProgId("ArcMapClassGeODin.cmdComToolSelection")> _
Public NotInheritable Class cmdComToolSelection
  Inherits BaseCommand

#Region "COM GUIDs"
  Public Const ClassId As String = "f7420a09-60b8-456f-9e18-89d7f14fd282"
  Public Const InterfaceId As String = "0584e2f6-52cd-4582-b445-8daa5eaead86"
  Public Const EventsId As String = "72abab37-30c1-463b-a90c-6e8e714e1b76"
#End Region

#Region "Component Category Registration"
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
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Register(regKey)
  End Sub

  Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Unregister(regKey)
  End Sub

#End Region


  Private mApplication As IApplication
  Private mCboTools As cboComTools

  Private mGdObject As GeODinObject

  Public Sub New()
    Me.m_category = "GeODin" 'localizable text 
    Me.m_caption = "Selection Tool" 'localizable text 
    Me.m_message = "Exceute GeODin Selection Tool" 'localizable text
    Me.m_toolTip = "Exceute GeODin Selection Tool" 'localizable text 
    Me.m_name = "GeODin_cmdComToolSelection" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

    Try
      Me.m_bitmap = New System.Drawing.Bitmap(My.Resources.cmdComToolSelection_16)
    Catch ex As Exception
      System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
    End Try
  End Sub

  Public Overrides ReadOnly Property Enabled() As Boolean
    Get
      ' The combo may not exist yet when the command is created, so it is fetched again on each
      ' poll until it is found.
      If mCboTools Is Nothing Then mCboTools = cboComTools.GetCboComTools
      If mCboTools Is Nothing Then Return False
      If Not mCboTools.ToolsEnabled Then Return False

      Dim oComTool As GeODinObject.ComToolBase = mCboTools.SelectedTool
      If oComTool Is Nothing Then Return False
      ' Type is a bit field: a type that includes the ToolSelection bit gives a nonzero And and
      ' passes, while any other type gives 0 and disables the button.
      If (oComTool.Type And enumComToolType.ToolSelection) = 0 Then Return False
      ' Any positive exclamation count blocks execution.
      If oComTool.GloExclamation > 0 Then Return False

      Return True
    End Get
  End Property


  Public Overrides Sub OnCreate(ByVal hook As Object)
    If Not hook Is Nothing Then
      mApplication = CType(hook, IApplication)

      ' Windows and toolbars may seek whether a command is enabled by adding them to the 
      ' containers Applications property (under IComponents) that is reponsible on
      ' ArcMap level for IEnableCommandStatus calls for hooked commands
      If TypeOf hook Is IMxApplication Then
        m_enabled = True
      Else
        m_enabled = False
      End If

    End If

    mCboTools = cboComTools.GetCboComTools
    ' Both are shared instances returned by their static getters, not created here.
    mGdObject = GeODinObject.GetGeODinObject
  End Sub

  Public Overrides Sub OnClick()
    Dim oMxDocument As IMxDocument = CType(mApplication.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)

    ' Searches only the focus map, the data frame active in the document.
    Dim iLayer As IFeatureLayer = _
              mGdObject.GetTopMostGeODinLayerWithSelection(oMxDocument.FocusMap)

    If iLayer Is Nothing Then
      ' Message and title come from the localized GeODin resources, with the command caption
      ' passed for the title.
      MsgBox(GeODinModule.gGeODin.GetResTerm("comToolMsg_0020001"), MsgBoxStyle.Exclamation, GeODinModule.gGeODin.GetResTitle("", Caption))
      Exit Sub
    End If

    oMxDocument.CurrentContentsView.SelectedItem = iLayer

    ' SelectedTool is not checked here; the click relies on Enabled having confirmed that a
    ' selection tool is chosen.
    mCboTools.SelectedTool.Execute(iLayer)

  End Sub

End Class
