Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports System.Diagnostics

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Windows.Forms

''' <summary>
''' COM-visible ArcMap command that opens the version and licence dialog. The three GUIDs below are
''' the registered identity, so changing them breaks existing registrations and toolbar placements.
''' </summary>
<ComClass(cmdXtnInfo.ClassId, cmdXtnInfo.InterfaceId, cmdXtnInfo.EventsId), _
 ProgId("ArcMapClassGeODin.cmdXtnInfo")> _
Public NotInheritable Class cmdXtnInfo
  Inherits BaseCommand

#Region "COM GUIDs"
  Public Const ClassId As String = "3048bfc2-8c27-4582-b26b-0e1fafa7f5e1"
  Public Const InterfaceId As String = "d76cb651-c13d-4bbc-a1da-9067c8faa0f4"
  Public Const EventsId As String = "71494f1a-15d4-46f1-abcd-914ef7bb9f4d"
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
    ' Doubled braces are literal, giving a key like
    ' HKEY_CLASSES_ROOT\CLSID\{3048bfc2-8c27-4582-b26b-0e1fafa7f5e1}.
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Register(regKey)
  End Sub

  Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
    Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
    MxCommands.Unregister(regKey)
  End Sub

#End Region


  Private mApplication As IApplication
  Private mGdExtension As GeODinExtension

  Public Sub New()
    ' Caption, message and tooltip come from the extension's resource terms, so the extension must
    ' be obtainable when the command is constructed.
    mGdExtension = GeODinExtension.GetGeODinExtension
    Me.m_category = "GeODin" 'localizable text 
    Me.m_caption = mGdExtension.GetResTerm("cmdXtnInfo_Caption") 'localizable text 
    Me.m_message = mGdExtension.GetResTerm("cmdXtnInfo_Message") 'localizable text
    Me.m_toolTip = mGdExtension.GetResTerm("cmdXtnInfo_ToolTip") 'localizable text 
    Me.m_name = "GeODin_cmdXtnInfo" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

    Try
      ' The embedded resource is named after the class, here "cmdXtnInfo.bmp". If it is not found
      ' the error is only traced and the command has no image.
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
        ' Enabled only when hosted in ArcMap.
        m_enabled = True
      Else
        m_enabled = False
      End If

    End If
  End Sub

  Public Overrides Sub OnClick()
    Dim myFrmXtnInfo As New frmXtnInfo
    With myFrmXtnInfo
      ' Trim strips leading and trailing periods, so a caption "Info..." becomes "Info".
      .Text = Caption.Trim("."c)
      .StartPosition = FormStartPosition.CenterParent
      ' Modal: the call blocks until the dialog is closed.
      .ShowDialog()
      .Dispose()
    End With
  End Sub

End Class
