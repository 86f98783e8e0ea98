' Prepares a support request that carries licence details from ArcGIS, GeODin and the extension.
' The constructor reads localized command texts from the shared GeODin extension, and OnClick
' reads the recipient, subject and prompt from the same source. A plain click hands a mailto link
' to the system's default mail handler. Holding Shift while clicking shows the same details in a
' message box instead.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports System.Diagnostics

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI


<ComClass(cmdXtnSupport.ClassId, cmdXtnSupport.InterfaceId, cmdXtnSupport.EventsId), _
 ProgId("ArcMapClassGeODin.cmdXtnSupport")> _
Public NotInheritable Class cmdXtnSupport
  Inherits BaseCommand

#Region "COM GUIDs"
  Public Const ClassId As String = "32a945fa-e8ef-4d87-9975-9aa875dc9ea5"
  Public Const InterfaceId As String = "0edd54d1-080c-46a3-96f9-2067e021f92c"
  Public Const EventsId As String = "89431a26-ce04-41d5-b198-a5a0df34d923"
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


  ''' <summary>
  ''' Windows virtual-key codes; only SHIFT is used in this class.
  ''' </summary>
  Enum enumVirtualKey As Long
    LBUTTON = &H1
    RBUTTON = &H2
    CANCEL = &H3
    MBUTTON = &H4 '   ' NOT contiguous with L & RBUTTON
    SHIFT = &H10
    CONTROL = &H11
    MENU = &H12
  End Enum

  ''' <summary>
  ''' Win32 call whose result has its high bit set while the given key is down at the moment of the
  ''' call.
  ''' </summary>
  Declare Function GetAsyncKeyState Lib "user32.dll" _
                                     (ByVal vKey As Integer) As Short


  Private mApplication As IApplication
  Private mGdExtension As GeODinExtension

  Public Sub New()
    mGdExtension = GeODinExtension.GetGeODinExtension
    Me.m_category = "GeODin" 'localizable text 

    Me.m_caption = mGdExtension.GetResTerm("cmdXtnSupport_Caption") 'localizable text 
    Me.m_message = mGdExtension.GetResTerm("cmdXtnSupport_Message") 'localizable text
    Me.m_toolTip = mGdExtension.GetResTerm("cmdXtnSupport_ToolTip") 'localizable text 
    Me.m_name = "GeODin_cmdXtnSupport" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

    Try
      Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
      Me.m_bitmap = New System.Drawing.Bitmap(Me.GetType(), bitmapResourceName)
    Catch ex As Exception
      System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
    End Try
  End Sub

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
  End Sub

  Public Overrides Sub OnClick()
    Dim isShiftPressing As Boolean
    Try
      ' &H8000S is the Short high bit, so the test is true only while Shift is held; any failure
      ' of the call counts as not pressed.
      isShiftPressing = ((GetAsyncKeyState(enumVirtualKey.SHIFT) And &H8000S) <> 0)
    Catch ex As Exception
      isShiftPressing = False
    End Try

    Dim oMailTo As String = mGdExtension.GetResTerm("cmdXtnSupport_MailTo")
    Dim oSubject As String = mGdExtension.GetResTerm("cmdXtnSupport_Subject")
    ' The body becomes a template in which the three licence texts are joined by a literal {0},
    ' for example A{0}B{0}C, so each branch can choose its own line separator later.
    Dim oBody As String = _
        String.Format("{1}{0}{2}{0}{3}", _
                        "{0}", _
                        AGS.ArcGisModul.GetArcGisLicenceInfo(), _
                        GeODinObject.GetLicenceInfo(), _
                        GeODinExtension.GetLicenceInfo())

    If isShiftPressing Then
      ' Fills the separators with real line breaks for display; the prompt resource receives line
      ' break, tab, recipient, subject and body as placeholders 0 to 4.
      oBody = String.Format(oBody, vbCrLf)
      MsgBox(String.Format(mGdExtension.GetResTerm("cmdXtnSupport_Prompt"), _
                           vbCrLf, _
                           vbTab, _
                           oMailTo, _
                           oSubject, _
                           oBody), MsgBoxStyle.OkOnly, Caption)
    Else
      ' For the link the separator is the URL-encoded CR LF, giving A%0D%0AB%0D%0AC, and question
      ' marks are encoded so they stay plain text inside the link.
      oBody = String.Format(oBody, "%0D%0A").Replace("?", "%3F")
      ' Spaces are encoded after the whole link is built, so they are replaced in recipient and
      ' subject as well as body; for example A B becomes A%20B.
      Dim oMailLink = String.Format("mailto:{0}?subject={1}&body={2}", _
                                          oMailTo, _
                                          oSubject, _
                                          oBody).Replace(" ", "%20")
      ' Starting a mailto URI opens the default mail program with the message filled in.
      System.Diagnostics.Process.Start(oMailLink)
    End If

  End Sub

End Class
