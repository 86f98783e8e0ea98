Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices

''' <summary>
''' Menu listing the help, support and info commands. The ProgId and the three GUIDs below are what
''' COM registration writes for this class.
''' </summary>
<ComClass(GeODinMnuHelp.ClassId, GeODinMnuHelp.InterfaceId, GeODinMnuHelp.EventsId), _
 ProgId("ArcMapClassGeODin.mnuXtnHelp")> Public NotInheritable Class GeODinMnuHelp
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseMenu

#Region "COM-GUIDs"
    ''' <summary>
    ''' These ids go to the ComClass attribute. Changing them registers the menu as a different COM
    ''' class.
    ''' </summary>
    Public Const ClassId As String = "e0a30dfe-eb45-4e95-8827-e03d73addea5"
    Public Const InterfaceId As String = "201c22da-a27c-4f9a-9de8-18a323998502"
    Public Const EventsId As String = "1b7ac279-e82a-4cea-bbb7-d167f3267b16"
#End Region

#Region "Automatisch generierter Component Category Registration Code"

    ''' <summary>
    ''' Erforderliche Methode für die ArcGIS Component Category Registrierung – lassen Sie sich den Code nicht selbst einfallen!
    ''' Verwenden Sie den Code-Editor, um den Code zu ändern.
    ''' </summary>
    <ComVisible(False), ComRegisterFunction()> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Registrieren Sie die Funktion für die Kategorie "ArcGIS Command Bars".
        ArcGISCategoryRegistration(registerType)
    End Sub

    ''' <summary>
    ''' Erforderliche Methode für die ArcGIS Component Category unregistration – lassen Sie sich den Code nicht selbst einfallen!
    ''' Verwenden Sie den Code-Editor, um den Code zu ändern.
    ''' </summary>
    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Entfernen Sie die Registrierung der Funktion für die Kategorie "ArcGIS Command Bars".
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces escape literal braces, giving "HKEY_CLASSES_ROOT\CLSID\{guid}".
        ' MxCommandBars files that key under the command bar category, so ArcMap lists this menu.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)

    End Sub

#End Region

    Private mGdExtension As GeODinExtension

    Public Sub New()
        MyBase.New()
        ' Fetched here because Caption reads its localized text from the extension.
        mGdExtension = GeODinExtension.GetGeODinExtension

        ' Elemente dem Menü hinzufügen.
        AddItem("ArcMapClassGeODin.cmdXtnHelp")
        ' Items appear in the order added. BeginGroup puts a separator before the next item, so
        ' Info stands in its own group.
        AddItem("ArcMapClassGeODin.cmdXtnSupport")
        BeginGroup()
        AddItem("ArcMapClassGeODin.cmdXtnInfo")


    End Sub


    Public Overrides ReadOnly Property Caption() As String
        Get
            ' Die Kopfzeile anpassen.
            Return mGdExtension.GetResTerm("mnuXtnHelp_Caption")


        End Get
    End Property
    Public Overrides ReadOnly Property Name() As String
        Get
            ' Fixed identifier, unlike Caption, which comes from resources and can differ per
            ' language.
            Return "GeODin_mnuXtnHelp"


        End Get
    End Property



End Class
