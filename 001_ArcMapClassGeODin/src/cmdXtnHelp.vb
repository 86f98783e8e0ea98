' Opens the GeODin help file from an ArcMap toolbar command. The constructor gets the shared
' GeODin extension and looks up the localized caption, status message and tooltip by resource key.
' Those texts therefore depend on the extension being available when ArcMap creates the command.
' OnCreate enables the command only inside ArcMap, and OnClick shows the help file's table of
' contents.
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports System.Diagnostics

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Windows.Forms

<ComClass(cmdXtnHelp.ClassId, cmdXtnHelp.InterfaceId, cmdXtnHelp.EventsId), _
 ProgId("ArcMapClassGeODin.cmdXtnHelp")> _
Public NotInheritable Class cmdXtnHelp
  Inherits BaseCommand

#Region "COM GUIDs"
  Public Const ClassId As String = "88b056ed-d557-4409-b0b1-d9e67874070c"
  Public Const InterfaceId As String = "24222324-85a0-4486-a2f9-e2504d605a0a"
  Public Const EventsId As String = "8d9387be-8df8-47f1-853b-3a55640cd61f"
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
    ' Builds HKEY_CLASSES_ROOT\CLSID\{guid}; the doubled braces around the placeholder produce
    ' literal braces.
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
    mGdExtension = GeODinExtension.GetGeODinExtension
    Me.m_category = "GeODin" 'localizable text 
    Me.m_caption = mGdExtension.GetResTerm("cmdXtnHelp_Caption") 'localizable text 
    Me.m_message = mGdExtension.GetResTerm("cmdXtnHelp_Message") 'localizable text
    Me.m_toolTip = mGdExtension.GetResTerm("cmdXtnHelp_ToolTip") 'localizable text 
    Me.m_name = "GeODin_cmdXtnHelp" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

    Try
      ' An embedded resource named cmdXtnHelp.bmp is expected; if it cannot be loaded the error is
      ' only traced and the button has no image.
      Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
      Me.m_bitmap = New System.Drawing.Bitmap(Me.GetType(), bitmapResourceName)
    Catch ex As Exception
      System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
    End Try
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
    If Not hook Is Nothing Then
      mApplication = CType(hook, IApplication)

      ' Only an ArcMap application hook enables the command; any other hooking application leaves
      ' it disabled.
      If TypeOf hook Is IMxApplication Then
        m_enabled = True
      Else
        m_enabled = False
      End If

    End If
  End Sub

  Public Overrides Sub OnClick()
    Help.ShowHelp(Nothing, String.Format("file://{0}", GeODinModule.gGeODin.GetResHelp()), HelpNavigator.TableOfContents)
  End Sub

End Class
