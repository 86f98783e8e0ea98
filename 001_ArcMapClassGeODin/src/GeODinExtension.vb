' Implements an ArcMap extension that keeps per-user settings in the registry, holds a scratch or
' file geodatabase workspace, and stores a collection of databases inside the map document.
' Startup receives the host application, takes the document's dirty flag, creates the property set
' that backs document persistence and builds the database collection. Load and Save then stream
' that property set, followed by one record per used database. The nested Settings class copies
' live values into a property grid through Refresh and writes edits back through Apply, which may
' replace the workspace and mark the document dirty. The extension also serves as the root node of
' the database tree, and the shared fields gGeODin and sGeODinExtension point at the most recently
' constructed instance.
Option Explicit On

Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Globalization
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Win32

Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports System.IO
Imports ESRI.ArcGIS.Carto

<Guid("ac660986-ea87-491d-a777-5a5aa3000ad4"), ClassInterface(ClassInterfaceType.None), ProgId("ArcMapClassGeODin.GeODinExtension")> _
Partial Public Class GeODinExtension
    Implements IGeODinTreeNode
    Implements IExtension
    Implements IExtensionConfig
    Implements IPersistStream

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs when the assembly is registered for COM and is passed this class's type.
    ''' ComVisible(False) keeps the method itself off the COM interface.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As System.Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    ''' <summary>
    ''' Runs on COM unregistration and removes the category entry that RegisterFunction added.
    ''' </summary>
    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As System.Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As System.Type)
        ' The tripled braces give literal braces around the GUID, so a type GUID of
        ' ac660986-ea87-491d-a777-5a5aa3000ad4 yields
        ' HKEY_CLASSES_ROOT\CLSID\{ac660986-ea87-491d-a777-5a5aa3000ad4}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Adds the class to the ArcMap extension just-in-time category under that CLSID key, so
        ' the host can find it as an extension.
        ESRI.ArcGIS.ADF.CATIDs.MxExtensionJIT.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As System.Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxExtensionJIT.Unregister(regKey)
    End Sub
#End Region

    ' Properties, die in PropertySets verwendet werden / bzw. in CPropertyUI.ICPropertySet eingeblendet werden...
    Class PropName : End Class

    ' Eigenschaftenfenster (Extension-Settings)...
    Class Settings
        Implements Fg.CPropertyUI.ICPropertySet

        ' Ansichte spezivizieren
        Private ObjLanguage As String = "en"
        ''' <summary>
        ''' Shown under Current User. The exclusive type converter makes the grid offer a closed
        ''' drop-down of the codes in PropCultuerTypeConverter instead of free text.
        ''' </summary>
        <CategoryAttribute("Current User")> _
        <DescriptionAttribute("Language of GeODin-Extension user interface")> _
        <TypeConverter(GetType(PropCultuerTypeConverter))> _
        Property Language() As String
            Get
                Return ObjLanguage
            End Get
            Set(ByVal value As String)
                ObjLanguage = value
            End Set
        End Property


        ''' <summary>
        ''' Refresh loads the connection timeout from App.ComTimeOut, and Apply writes it back there
        ''' and to the registry.
        ''' </summary>
        Private ObjTimeOut As Integer
        <CategoryAttribute("Current User")> _
        <DescriptionAttribute("TimeOut for GeODin Connecting")>  _
           <DisplayName("TimeOut")> _
        Public Property TimeOut() As Integer
            Get
                Return ObjTimeOut
            End Get
            Set(ByVal value As Integer)
                ObjTimeOut = value
            End Set
        End Property

        ' Modulbezogen spezivizieren
        Private ObjWsTyp As GeODinExtension.EnumWorkspaceType
        ''' <summary>
        ''' Workspace type chosen in the grid. Changing it in OnPropertyValueChanged also rewrites
        ''' ObjWsPath to match the new type.
        ''' </summary>
        <CategoryAttribute("MxDocument")> _
        <DescriptionAttribute("Typ of temporary GeODin-Extension Workspace")>   _
           <DisplayName("ArcGIS Workspace")> _
        Public Property MxdWsTyp() As GeODinExtension.EnumWorkspaceType
            Get
                Return ObjWsTyp
            End Get
            Set(ByVal value As GeODinExtension.EnumWorkspaceType)
                ObjWsTyp = value
            End Set
        End Property

        ''' <summary>
        ''' Has no public setter, so the grid shows the path read-only. Only Refresh and
        ''' OnPropertyValueChanged change it.
        ''' </summary>
        Private ObjWsPath As String
        <CategoryAttribute("MxDocument")> _
        <DescriptionAttribute("Full Path of temporary GeODin-Extension Workspace")> _
            <DisplayName("ArcGIS Workspace Path")> _
        Public ReadOnly Property MxdWsPath() As String
            Get
                Return ObjWsPath
            End Get
        End Property

        ''' <summary>
        ''' The FolderNameEditor attribute opens a folder-browser dialog, while the StringConverter
        ''' keeps the value editable as plain text.
        ''' </summary>
        Private ObjFullAF As String
        <CategoryAttribute("MxDocument")> _
        <DescriptionAttribute("Full Path of GeODin Application Folder")> _
        <TypeConverter(GetType(System.ComponentModel.StringConverter))> _
        <EditorAttribute(GetType(System.Windows.Forms.Design.FolderNameEditor), GetType(System.Drawing.Design.UITypeEditor))> _
           <DisplayName("GeODin-AF")> _
        Public Property MxdFullAF() As String
            Get
                Return ObjFullAF
            End Get
            Set(ByVal value As String)
                ObjFullAF = value
            End Set
        End Property

        ' Direkt aus GeODinObject (Parent) spezivizieren
        <CategoryAttribute("GeODin")> _
        <DescriptionAttribute("State of GeODin-Software")> _
        Public ReadOnly Property State() As String
            Get
                ' Reads the live state of App. This and the other properties in the same category
                ' are therefore only usable once Startup has created App.
                With _ObjTag.App
                    Return .ComState.ToString
                End With
            End Get
        End Property

        <CategoryAttribute("GeODin")> _
        <DescriptionAttribute("Current Build of GeODin-Software")> _
        Public ReadOnly Property Build() As String
            Get
                Return _ObjTag.App.RegBuild
            End Get
        End Property

        <CategoryAttribute("GeODin")> _
        <DescriptionAttribute("Current Application Folder of running GeODin-Software")> _
        Public ReadOnly Property RootDir() As String
            Get
                Return _ObjTag.App.RegRootDir
            End Get
        End Property

        <CategoryAttribute("GeODin")> _
        <DescriptionAttribute("Current Licence Info of running GeODin-Software")> _
        Public ReadOnly Property Licence() As GeODinObject.LicenceInfo
            Get
                Return _ObjTag.App.ComLicInf
            End Get
        End Property

        ' Unwichtige CPropertyUI.ICPropertySet - Eigenschaften
        <Browsable(False)> Property SpatialReference() As ISpatialReference Implements Fg.CPropertyUI.ICPropertySet.SpatialReference
            Get
                ' Always returns Nothing and the setter discards its value. HasSpatialReference is
                ' only stored, not used here.
                Return Nothing
            End Get
            Set(ByVal value As ISpatialReference)

            End Set
        End Property
        Private _HasSpatialReference As Boolean
        <Browsable(False)> Property HasSpatialReference() As Boolean Implements Fg.CPropertyUI.ICPropertySet.HasSpatialReference
            Get
                Return _HasSpatialReference
            End Get
            Set(ByVal value As Boolean)
                _HasSpatialReference = value
            End Set
        End Property

        ' Implementierung von CPropertyUI.ICPropertySet 
        Private _ObjTag As GeODinExtension
        ''' <summary>
        ''' Keeps the extension whose values are edited and loads them at once. A new Settings
        ''' instance therefore shows live values with IsChanged False.
        ''' </summary>
        Sub New(ByRef aFromObjcet As GeODinExtension)
            _ObjTag = aFromObjcet
            Refresh()
        End Sub

        ''' <summary>
        ''' Unlike the other interface members this one is browsable, so the grid displays whether
        ''' unapplied edits exist.
        ''' </summary>
        <Browsable(True)> ReadOnly Property IsChanged() As Boolean Implements Fg.CPropertyUI.ICPropertySet.IsChanged
            Get
                Return _IsChanged
            End Get
        End Property
        Private _IsChanged As Boolean

        <Browsable(False)> ReadOnly Property ObjTag() As Object Implements Fg.CPropertyUI.ICPropertySet.ObjTag
            Get
                Return _ObjTag
            End Get
        End Property

        <Browsable(False)> ReadOnly Property ObjTitle() As String Implements Fg.CPropertyUI.ICPropertySet.ObjTitle
            Get
                ' The title is the resource term xtnPropTitle placed into the dlgTitle_Template
                ' pattern by GetResTitle.
                Return gGeODin.GetResTitle("xtnPropTitle")
            End Get
        End Property

        <Browsable(False)> ReadOnly Property HlpKeyword() As String Implements Fg.CPropertyUI.ICPropertySet.HlpKeyword
            Get
                Return ""
            End Get
        End Property

        Public Sub Refresh() Implements Fg.CPropertyUI.ICPropertySet.Refresh
            ' Only the two-letter code is kept, so a current culture of de-DE shows as de.
            ObjLanguage = _ObjTag.CurrentCulture.TwoLetterISOLanguageName
            ObjTimeOut = _ObjTag.App.ComTimeOut

            ObjWsTyp = _ObjTag._aoWorkspaceType
            ObjWsPath = _ObjTag._aoWorkspacePath

            ' Application folder as last set by a loaded document or by Apply.
            ObjFullAF = _ObjTag._GeODinAF

            ' All fields now mirror the extension, so nothing is pending.
            _IsChanged = False
        End Sub


        Public Sub Apply() Implements Fg.CPropertyUI.ICPropertySet.Apply

            ' Compares two-letter codes, so choosing de while the culture is de-AT changes
            ' nothing. A real change creates a neutral culture such as de and stores its code
            ' under the Language value, which LoadSettings reads at the next Startup.
            If ObjLanguage <> _ObjTag.CurrentCulture.TwoLetterISOLanguageName Then
                _ObjTag._CurrentCulture = New CultureInfo(ObjLanguage)
                Registry.SetValue("HKEY_CURRENT_USER\Software\GeODin-System\Extension\ArcGeODin", "Language", _ObjTag._CurrentCulture.TwoLetterISOLanguageName)

            End If

            ' A timeout change goes live on App at once and is stored under TimeOut. LoadSettings
            ' treats that value name as one to ignore.
            If ObjTimeOut <> _ObjTag.App.ComTimeOut Then
                _ObjTag.App.ComTimeOut = ObjTimeOut
                Registry.SetValue("HKEY_CURRENT_USER\Software\GeODin-System\Extension\ArcGeODin", "TimeOut", ObjTimeOut)
            End If

            ' A change of type, or of path compared case-insensitively, replaces the workspace. Or
            ' evaluates both sides, so both ObjWsPath and the stored path must be non-Nothing
            ' here.
            If (ObjWsTyp <> _ObjTag._aoWorkspaceType) Or ObjWsPath.ToLower <> _ObjTag._aoWorkspacePath.ToLower Then
                ' Property 
                _ObjTag._aoWorkspaceType = ObjWsTyp
                ' Both values must be assigned before ReplaceWorkspace, because OpenWorkspace
                ' reads _aoWorkspaceType and _aoWorkspacePath.
                _ObjTag._aoWorkspacePath = ObjWsPath

                ' MxDocument.PropSet
                _ObjTag.SetDirty()

                ' In-Memory-Klasses aktualisieren
                _ObjTag.ReplaceWorkspace()

                ' OpenWorkspace overwrites the stored path with the PathName of what it opened.
                ' For a scratch type the placeholder text becomes the real temporary path, and the
                ' grid field takes that value.
                ObjWsPath = _ObjTag._aoWorkspacePath
            End If

            ' The comparison ignores case, so C:\AF and c:\af count as the same folder and cause
            ' no write.
            If ObjFullAF.ToLower() <> _ObjTag._GeODinAF.ToLower Then
                ' The configuration reads the folder's geodin.ini first; the document value follows
                ' only a folder it could read, so a refused folder leaves both as they were.
                _ObjTag.INI.GeODinAFolder = ObjFullAF
                _ObjTag._GeODinAF = ObjFullAF

                ' Marks the map document dirty so the new folder reaches the RootDir property on
                ' the next Save.
                _ObjTag.SetDirty()
            End If

            ' Cleared only after every write-back has run, so an exception partway through leaves
            ' the pending flag set.
            _IsChanged = False

        End Sub

        ''' <summary>
        ''' The grid calls this after each edit. Only the workspace-type row needs extra work,
        ''' because the path shown beside it depends on the chosen type.
        ''' </summary>
        Public Sub OnPropertyValueChanged(ByVal s As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Implements Fg.CPropertyUI.ICPropertySet.OnPropertyValueChanged
            Dim AWsPath As String
            ' An exception anywhere in the branch skips the final assignment and is swallowed, so
            ' the flag keeps its earlier value.
            Try

                ' The label is the DisplayName, so the MxdWsTyp row arrives as ArcGIS Workspace.
                Dim ls As String = e.ChangedItem.Label
                Select Case ls
                    Case "ArcGIS Workspace"
                        Select Case e.ChangedItem.Value
                            Case GeODinExtension.EnumWorkspaceType.FileGDB ' --> Pfad generieren + GeoDatabase erzeugen und Pfad anzeigen
                                ' For FileGDB the shown path is whatever Execute returns for the
                                ' current path.
                                AWsPath = Execute(ObjWsPath)
                            Case GeODinExtension.EnumWorkspaceType.ScratchGDB ' --> Text (Klartext) anzeigen 
                                ' The placeholder is display text only. Apply hands it to
                                ' OpenWorkspace, whose scratch branch ignores the path and then
                                ' replaces it with the real one.
                                AWsPath = "<temp WorkspacePath>"
                            Case Else
                                ' Any other type shows an empty path.
                                AWsPath = ""
                        End Select
                        _IsChanged = _IsChanged Or ObjWsPath <> AWsPath
                        ObjWsPath = AWsPath
                End Select

                ' Generell Flag setzen, dass Wert geändert wurde. Mono's grid hands the new value
                ' as OldValue too, so every edit counts; Apply compares with the live values.
                _IsChanged = True

            Catch ex As Exception

            End Try
        End Sub


    End Class

    ' TypeConverter damit in Eigenschaften-Fenster-Objektauswahl eine Collection aufgeklappt wird.
    Class PropCultuerTypeConverter
        Inherits System.ComponentModel.StringConverter

        ''' <summary>
        ''' Language codes offered in the drop-down. Apply turns the chosen code into a neutral
        ''' CultureInfo.
        ''' </summary>
        Dim _Cultures() As String = {"en", "de"}

        ''' <summary>
        ''' Returning True here and in GetStandardValuesExclusive makes the grid show a fixed list
        ''' instead of a free text box.
        ''' </summary>
        Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Return New StandardValuesCollection(_Cultures)
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

    End Class

#Region "Extension Class Definition"
    ''' <summary>
    ''' The host constructs this through COM before Startup. It prepares everything that does not
    ''' need the application object. Log is a field initializer, so it already exists when the
    ''' registry step below logs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Registry-Settings erstellen falls noch nicht vorhanden...
        With Microsoft.Win32.Registry.CurrentUser
            Dim ls As String = "Software\GeODin-System\Extension\ArcGeODin"
            Dim lkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(ls)
            ' Creates the per-user settings key on first use, so the later OpenSubKey in
            ' LoadSettings normally finds it.
            If lkey Is Nothing Then ' Key existiert nicht...
                Log.Information("SaveSettings:: RegistryKey " & ls & " wird erstellt!")
                lkey = Registry.CurrentUser.CreateSubKey(ls)
            End If
            ' The key only needs to exist here, so it is closed at once.
            lkey.Close()
        End With

        ' Resources and culture must be set before GetResHelp below, which looks up sysHelpFile
        ' through GetResTerm.
        _ResourceManager = New System.Resources.ResourceManager("ArcMapClassGeODin.GeODinBaseTerms", GetType(GeODinBase).Assembly)
        _CurrentCulture = System.Threading.Thread.CurrentThread.CurrentCulture
        ' Starts on a scratch workspace. The temp-folder path is only a default; OpenWorkspace
        ' replaces it with the real scratch path once a workspace opens.
        _aoWorkspaceType = EnumWorkspaceType.ScratchGDB
        _aoWorkspacePath = IO.Path.Combine(IO.Path.GetTempPath, "GeODinXtn")
        _aoWorkspace = Nothing
        Hlp.HelpNamespace = GetResHelp()

        ' aoWorkspaceName bereitstellen
        Dim lWS As ESRI.ArcGIS.Geodatabase.IScratchWorkspaceFactory2 = New ESRI.ArcGIS.DataSourcesGDB.FileGDBScratchWorkspaceFactoryClass
        ' A separate scratch geodatabase is kept in mTempFGDB, and its PathName is kept in
        ' TempPath.
        mTempFGDB = lWS.CreateNewScratchWorkspace()

        'Temporären Filegdb-Pfad setzen
        TempPath = mTempFGDB.PathName

        ' Die aktuellen Settings lesen...
        INI = GeODinConfiguration.getGeODinConfiguration

        ' gGeODin is the reference used by Settings, the tree node code and the shared event
        ' handlers to reach this instance.
        gGeODin = Me

        ' Sich selber veruchen über die GeODinExtension.GetGeODinExtension zu finden...
        sGeODinExtension = Me

    End Sub

    ''' <summary>
    ''' Set only by the constructor, so it holds the latest instance created and is Nothing before
    ''' any exists.
    ''' </summary>
    Private Shared sGeODinExtension As GeODinExtension
    Friend Shared Function GetGeODinExtension() As GeODinExtension
        Return sGeODinExtension
    End Function


    ' Friend lang, da in IGeODinTreeNode verlangt 
    Friend _aoApplication As IApplication

    ''' <summary>
    ''' Filled in Startup from the application's document. SetDirty goes through _DocDirty2, so it
    ''' works only after Startup.
    ''' </summary>
    Private _DocEvents As MxDocument
    Private _DocDirty2 As IDocumentDirty2
    ''' <summary>
    ''' _Persist is the same object as _PropSet seen through IPersistStream, so the document stream
    ''' carries the property set's contents.
    ''' </summary>
    Friend _Persist As IPersistStream ' wieder private lassen!!!
    Private _PropSet As IPropertySet ' wieder private lassen!!!

    ' Für temporäre speicherung der Workspaces (Server müssen noch dazugefügt werden)
    Friend _aoWorkspaceType As EnumWorkspaceType
    Private _Language As String = "en"
    Friend _aoWorkspacePath As String = ""
    Private _aoWorkspace As ESRI.ArcGIS.Geodatabase.IWorkspace
    ''' <summary>
    ''' Starts empty rather than Nothing, which keeps the ToLower comparison in Settings.Apply valid
    ''' before any document sets it.
    ''' </summary>
    Friend _GeODinAF As String = ""

    ''' <summary>
    ''' Created in Startup and Nothing until then. The State setter checks this before validating.
    ''' </summary>
    Friend _Databases As GeODinDatabase.Collection
    Friend INI As GeODinConfiguration
    Public Shared Function GetLicenceInfo() As String
        ' Builds text such as "Description (Build 1.2.3)" from the assembly info and GetVersion.
        Return String.Format("{0} (Build {1})", My.Application.Info.Description, GetVersion())
    End Function


    Public Shared Function GetVersion() As String
        Dim lv As String = My.Application.Info.Version.ToString
        lv = IIf(lv.EndsWith(".0"), lv.Substring(0, lv.LastIndexOf(".")), lv)
        Return lv
    End Function

    'Version ermitteln für Persistance in der MapDocument 
    Public ReadOnly Property Version() As Integer
        Get
            ' Returns the Version property, which Startup sets to 2 and a loaded document may
            ' replace. It throws if called before Startup has created _PropSet.
            Return _PropSet.GetProperty("Version")
        End Get
    End Property

    Public ReadOnly Property CurrentCulture() As System.Globalization.CultureInfo
        Get
            Return _CurrentCulture
        End Get
    End Property
    ''' <summary>
    ''' Culture for all resource lookups. The constructor sets it from the thread, LoadSettings from
    ''' the registry and Settings.Apply from the grid.
    ''' </summary>
    Friend _CurrentCulture As Globalization.CultureInfo

    Public ReadOnly Property RootDir() As String
        Get
            Return _GeODinAF
        End Get
    End Property


    Public ReadOnly Property IDockableWindow() As IDockableWindow
        Get
            ' CType of Nothing gives Nothing, so before Startup the property returns Nothing
            ' instead of a window.
            Dim lDockableWindowManager As IDockableWindowManager = CType(_aoApplication, IDockableWindowManager)
            If lDockableWindowManager IsNot Nothing Then
                ' Looks up the dock window by the UID kept on GeODinBase.Item.
                Return lDockableWindowManager.GetDockableWindow(GeODinBase.Item.DockWindowUID)
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property Databases() As GeODinDatabase.Collection
        Get
            Return _Databases
        End Get
    End Property

    Public ReadOnly Property Application() As IApplication
        Get
            Return _aoApplication
        End Get
    End Property

    ''' <summary>
    ''' Liest die aktuelle Mapdocument um den Workspace (temp.local) in Beschlag zu nehmen
    ''' </summary>
    Public ReadOnly Property Workspace() As IWorkspace
        Get
            ' Workspace öffnen wenn noch nicht vorhanden...
            If _aoWorkspace Is Nothing Then
                ' OpenWorkspace logs and absorbs its own failures, so on error this property
                ' returns Nothing.
                Try
                    OpenWorkspace()
                Catch ex As System.Exception
                    gGeODin.Log.Critical("xxx")

                End Try

            End If
            Return _aoWorkspace
        End Get
    End Property

    '-----------------------------------------------------------------------------------------------------------------------------
    '--- Gebrauchsfertige Routienen für interne Nutzung und Bereitstellung --- am 29.01.2013
    '--- Holen der aoApplication (Guggugs-Version um die aoApplication zu öffnen, wenn sie noch nicht existiert...)
    Friend Shared Function GetApplication() As IApplication
        ' The host hands its application to Startup, which keeps it in _aoApplication.
        Return sGeODinExtension._aoApplication
    End Function

#End Region

#Region "Extension Internal Implementation"
    ''' <summary>
    ''' Applies values under the per-user key. Language or sCulture sets _CurrentCulture, Build is
    ''' skipped, and every other name is only logged.
    ''' </summary>
    Private Sub LoadSettings()
        Dim lKey As String

        Dim lKeynames As String() = {}

        With Microsoft.Win32.Registry.CurrentUser
            Dim lsc As String = "Software\GeODin-System\Extension\ArcGeODin"
            Dim lKeys As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(lsc)
            If lKeys Is Nothing Then ' Key existiert nicht...
                Log.Warning("LoadSettings:: RegistryKey " & lsc & " nicht gefunden!")
            Else
                Log.Information("LoadSettings:: RegistryKey " & lsc & " wird geladen...")
                lKeynames = lKeys.GetValueNames()

                Dim lObj As Object
                For Each lKey In lKeys.GetValueNames
                    lObj = lKeys.GetValue(lKey)

                    'Mit Schlüsselwort abgleich
                    Select Case lKey.ToUpper
                        ' Names are compared upper-cased, so language, LANGUAGE and SCULTURE all
                        ' match. An empty value keeps the current culture.
                        Case "sCulture".ToUpper, "Language".ToUpper
                            Log.Information("LoadSettings:: RegistryKey " & lKey & " = " & CType(lObj, String))
                            If CType(lObj, String) <> "" Then
                                _CurrentCulture = New CultureInfo(CType(lObj, String))
                            End If

                        Case "Build".ToUpper
                            ' Spielt hier keine Rolle

                        Case Else ' Sonstige Keys
                            Log.Information("LoadSettings:: RegistryKey " & lKey & " wird ignoriert!")

                    End Select
                Next

                ' The key is closed only on the branch where it was opened.
                lKeys.Close()

            End If
        End With

    End Sub

    ' Settings Speichern
    Private Sub SaveSettings()
        ' Writes Language and a fixed TimeOut of 100 for the per-user key. Any exception is
        ' swallowed, and the opened key is closed in Finally whether or not a write failed.
        Dim lKeys As Microsoft.Win32.RegistryKey
        Dim lKeyNames As String() = {}
        Try
            With Microsoft.Win32.Registry.CurrentUser
                Dim lsc As String = "Software\GeODin-System\Extension\ArcGeODin"
                lKeys = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(lsc, True)
                If lKeys Is Nothing Then ' Key existiert nicht...
                    Log.Information("SaveSettings:: RegistryKey " & lsc & " wird erstellt!")
                    lKeys = Registry.CurrentUser.CreateSubKey(lsc)
                End If

                Registry.SetValue("Software\GeODin-System\Extension\ArcGeODin", "Language", _CurrentCulture.TwoLetterISOLanguageName)
                Registry.SetValue("Software\GeODin-System\Extension\ArcGeODin", "TimeOut", 100)
            End With

        Catch ex As System.Exception
            'doch nichts....

        Finally
            If ((Not lKeys Is Nothing)) Then
                lKeys.Close()
            End If
        End Try
    End Sub

    Private Sub RegisterBuild()
        Dim lKeys As Microsoft.Win32.RegistryKey
        Try
            With Microsoft.Win32.Registry.CurrentUser
                Dim lsc As String = "Software\GeODin-System\Extension\ArcGeODin"
                lKeys = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(lsc, True)
                If lKeys Is Nothing Then ' Key existiert nicht...
                    Log.Information("SaveSettings:: RegistryKey " & lsc & " wird erstellt!")
                    lKeys = Registry.CurrentUser.CreateSubKey(lsc)
                End If

                Registry.SetValue("HKEY_CURRENT_USER\Software\GeODin-System\Extension\ArcGeODin", "Build", My.Application.Info.Version.Build)
            End With

        Catch ex As System.Exception
            'doch nichts....

        Finally
            If ((Not lKeys Is Nothing)) Then
                lKeys.Close()
            End If
        End Try
    End Sub

#End Region

#Region "MapDocument Persistance, Workspace & class Functionality"

    ''' <summary>
    ''' Marks the map document changed so the host saves it and calls Save. It relies on _DocDirty2,
    ''' which only exists after Startup.
    ''' </summary>
    Public Sub SetDirty()
        _DocDirty2.SetDirty()
    End Sub

#End Region

#Region "Language Management"
    ''' <summary>
    ''' Resolves the name for _CurrentCulture. ResourceManager falls back to the neutral resources
    ''' when that culture has no entry.
    ''' </summary>
    Public Function GetResTerm(ByRef Name As String) As String
        Return _ResourceManager.GetString(Name, _CurrentCulture)
    End Function
    Private _ResourceManager As System.Resources.ResourceManager
#End Region

#Region "Hilfsfunktionen zur geziehlten Vergabe von Formular oder Fensterübersch"
    ''' <summary>
    ''' Fills the {0} of the dlgTitle_Template resource with Wert when given, otherwise with the
    ''' resource term for Name. IIf evaluates GetResTerm(Name) in both cases.
    ''' </summary>
    Public Function GetResTitle(Optional ByRef Name As String = "", Optional Wert As String = "") As String
        Return String.Format(GetResTerm("dlgTitle_Template"), IIf(Wert <> "", Wert, GetResTerm(Name)))
    End Function
    Public Function GetResHelp() As String
        Dim lDirInfo As FileInfo = New FileInfo(Assembly.GetExecutingAssembly().Location)
        Dim lBinDir As String = lDirInfo.DirectoryName
        ' Walks up from the assembly folder to the nearest ancestor named bin, in any case;
        ' C:\x\bin\Release\a.dll gives C:\x\bin. Without such a folder the assembly folder is used.
        While lBinDir IsNot Nothing AndAlso Path.GetFileName(lBinDir).ToLower <> "bin".ToLower
            lBinDir = Path.GetDirectoryName(lBinDir)
        End While
        If lBinDir Is Nothing Then lBinDir = lDirInfo.DirectoryName
        ' GetFullPath resolves any relative parts of the sysHelpFile term against the folder found
        ' above.
        Return Path.GetFullPath(Path.Combine(lBinDir, GetResTerm("sysHelpFile")))
    End Function
#End Region

#Region "Workspace behaviour"
    ' Aktuellen Workspace (temp.local) in Beschlag nehmen...
    Public Function GetWorkspace() As IWorkspace
        ' Wenn noch nicht passiert, dann actuellen Workspace öffnen...
        If _aoWorkspace Is Nothing Then OpenWorkspace()

        ' Workspace Rückgabe
        Return _aoWorkspace
    End Function

    ''' <summary>
    ''' Opens only when no workspace is held. To get a new one, callers first call CloseWorkspace,
    ''' as ReplaceWorkspace, OnCloseDoc and Load do.
    ''' </summary>
    Private Sub OpenWorkspace()
        ' #### Workspace öffnen ####
        If _aoWorkspace Is Nothing Then
            Try
                Select Case _aoWorkspaceType

                    ' Each call creates a fresh scratch geodatabase, so every reopen yields a
                    ' different path.
                    Case EnumWorkspaceType.ScratchGDB
                        Dim lWorkspaceFac As ESRI.ArcGIS.Geodatabase.IScratchWorkspaceFactory2 = New ESRI.ArcGIS.DataSourcesGDB.FileGDBScratchWorkspaceFactoryClass
                        _aoWorkspace = lWorkspaceFac.CreateNewScratchWorkspace


                    Case EnumWorkspaceType.FileGDB


                        ' GeoDatabase sicherstellen...
                        Dim lpath As String = Path.GetDirectoryName(_aoWorkspacePath)
                        Dim lfame As String = Path.GetFileName(_aoWorkspacePath)
                        ' The file geodatabase factory is created from its ProgID. It opens an
                        ' existing geodatabase at _aoWorkspacePath and does not create one.
                        Dim lGUType As System.Type = GeODinObject.TypeFromProgID("esriDataSourcesGDB.FileGDBWorkspaceFactory")
                        Dim lGU As IWorkspaceFactory2 = CType(Activator.CreateInstance(lGUType), IWorkspaceFactory2)

                        _aoWorkspace = lGU.OpenFromFile(_aoWorkspacePath, 0)
                End Select

                ' Afterwards the stored path matches what was actually opened. If the type matched
                ' neither case, _aoWorkspace is still Nothing, this line throws, and the catch
                ' logs it like an open failure.
                _aoWorkspacePath = _aoWorkspace.PathName
                Log.Information(String.Format("Using Workspace  {0}", _aoWorkspacePath))

            Catch ex As Exception
                ' Failures are logged with message and stack trace and are not rethrown, so
                ' _aoWorkspace stays Nothing for callers to see.
                Log.Critical("GeODinExtension.Workspace", _
                             String.Format("{0,-15} {1}", "Fehlermeldung:", ex.Message), _
                             String.Format("{0,-15} {1}", "Fehlerort:", ex.StackTrace))
            End Try
        Else
            Log.Information("GeODinExtension.OpenWorkspace:: Workspace existiert bereits/ist bereits geöffnet")
        End If
    End Sub

    ''' <summary>
    ''' Only drops the reference; nothing is deleted. The next OpenWorkspace therefore opens anew.
    ''' </summary>
    Private Sub CloseWorkspace()
        ' Workspace schließen

        _aoWorkspace = Nothing
    End Sub

    ''' <summary>
    ''' Order matters. OpenWorkspace does nothing while a workspace is held, so it is closed first,
    ''' and feature classes are reconnected only once the new workspace exists.
    ''' </summary>
    Private Sub ReplaceWorkspace()
        ' Workspace schließen
        CloseWorkspace()

        ' Workspace wieder Öffnen
        OpenWorkspace()

        'vorhandene FClasses neu verbinden
        Databases.ReplaceFClasses()

    End Sub

#End Region

#Region "GeODinExtension Event handler"

    ''' <summary>
    ''' On document close with the extension enabled, drops the in-memory classes and returns to a
    ''' fresh scratch workspace, whose path OpenWorkspace writes back.
    ''' </summary>
    Private Sub OnCloseDoc()
        ' Wenn Extension angewählt, dann....
        If State = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled Then

            ' In-Memory-Klasses...
            Databases.FClassesDrop()

            ' WorkSpace Kapseln...
            CloseWorkspace()

            ' temporären Workspace (temp.local) öffnen....
            _aoWorkspaceType = EnumWorkspaceType.ScratchGDB
            OpenWorkspace() ' Trägt auch Name in _aoWorkspacePath ein...

        End If
    End Sub


    ''' <summary>
    ''' Compress runs in any state, while validation and the tree refresh run only when the
    ''' extension is enabled.
    ''' </summary>
    Private Sub OnOpenDoc()
        ' Nicht genutzte Datenquellen aus dem Document entfernen
        gGeODin.Databases.Compress()

        ' Wenn Extension angewählt, dann....
        If State = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled Then
            gGeODin.Databases.Validate()

            ' Skips the refresh while no dock window exists.
            If DockWin IsNot Nothing Then gGeODin.DockWin.TVwDatabases_Refresh()
        End If
    End Sub

    Private Function OnBeforeCloseDoc() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Logs the map name and draw phase. The view is cast to IMap, so the handler expects a view
    ''' that implements it.
    ''' </summary>
    Public Shared Sub OnViewRefreshed(ByVal aView As IActiveView, ByVal aPhase As ESRI.ArcGIS.Carto.esriViewDrawPhase, ByVal aData As Object, ByVal aEnvelope As ESRI.ArcGIS.Geometry.IEnvelope)
        Dim lMap As IMap = CType(aView, IMap)
        gGeODin.Log.Information("Running GeODinExtension.OnViewRefreshed()...", lMap.Name, aPhase.ToString)
    End Sub

    ''' <summary>
    ''' Logs the added item, then reads the focus map of the application's document.
    ''' </summary>
    Public Shared Sub OnItemAdded(ByVal aItem As Object)
        gGeODin.Log.Information("Running GeODinExtension.OnItemAdded()...", aItem.ToString)

        Dim lmxd As IMxDocument = gGeODin.Application.Document
        Dim lmp As IMap = lmxd.FocusMap

    End Sub

#End Region

#Region "GeODinExtension Interface Implementation"

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.esriSystem.IExtension.Name
        Get
            Return "GeODinExtension"
        End Get
    End Property

    ''' <summary>
    ''' Drops the host references so the document and application are no longer held. Other fields
    ''' keep their values.
    ''' </summary>
    Public Sub Shutdown() Implements ESRI.ArcGIS.esriSystem.IExtension.Shutdown
        _DocEvents = Nothing
        _aoApplication = Nothing
    End Sub

    ''' <summary>
    ''' The host calls this with its application object. Everything inside the If runs only when
    ''' that object is an ArcMap application; otherwise only the build is recorded.
    ''' </summary>
    Public Sub Startup(ByRef initializationData As Object) Implements ESRI.ArcGIS.esriSystem.IExtension.Startup
        Log.Information("Extension startup")

        'Build Datum registrieren
        RegisterBuild()

        Dim lAoApplication As IApplication
        'objekt als MxApplication proben...
        ' if it is a valid reference, then get the utilities that we need to do our work..."
        If TypeOf (initializationData) Is IMxApplication Then
            'in dem mit startup übergebenen Object sind die ganzen guten Sachen drinn.... > MxApplikation

            'als kompatibles Format wird IApplication genötigt, also ist lAo nur der Zwischenspeicher...
            lAoApplication = CType(initializationData, IApplication)

            'jetzt kopiere ich alle guten drinen Sachen zu den Private Varienblen...
            _aoApplication = lAoApplication


            'Document-Events unterfüttern....
            _DocEvents = CType(_aoApplication.Document, MxDocument)
            ' IDocumentDirty2 from the same document is what SetDirty uses.
            _DocDirty2 = CType(_aoApplication.Document, IDocumentDirty2)

            ' ####Für Persistance in der MapDocument
            _PropSet = New ESRI.ArcGIS.esriSystem.PropertySetClass
            ' Defaults written before any Load, which replaces them with the stored values.
            _PropSet.SetProperty("Version", 2)
            ' With DBsUsed at 0, a new document loads no stored database records. _Databases,
            ' created below, must exist before Load calls DropAll on it.
            _PropSet.SetProperty("DBsUsed", 0)

            ' IPersistStream - Objekt erzeugen
            _Persist = CType(_PropSet, IPersistStream)

            SinkEvents()

            ' #### Datenbanken definireren
            _Databases = New GeODinDatabase.Collection

            ' Dauerhafte Einstellungen lesen...
            LoadSettings()

            ' Propertygrid
            GeODinFrmProperty.GetDockableWindow(_aoApplication)

            'GeODin (Erweiterungen...)
            App = New GeODinObject
        End If

    End Sub

    ''' <summary>
    ''' The {0} markers become line breaks through String.Format with vbNewLine.
    ''' </summary>
    Public ReadOnly Property Description() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.Description
        Get
            'Adding the versionnumber from AssemblyInfo into description
            Dim lDes As String = ""
            lDes = lDes & MyClass.GetLicenceInfo & "{0}{0}"
            lDes = lDes & "Copyright ©2012 Drametix Consult GmbH{0}{0}"
            lDes = lDes & "Provides tools for access to GeODin database and{0}functions of GeODin"
            Return String.Format(lDes, vbNewLine, My.Application.Info.Version.ToString)
        End Get
    End Property

    Public ReadOnly Property ProductName() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.ProductName
        Get
            Return "GeODin Extension"
        End Get
    End Property

#End Region

#Region "IEXtension Config Interface"

    ' State = wenn extension aktiviert oder nicht in Bezug auf Document unabhängig
    Private _EnableState As ESRI.ArcGIS.esriSystem.esriExtensionState
    ''' <summary>
    ''' A repeat of the current non-zero state returns early. While the field is still zero, any
    ''' value passes through.
    ''' </summary>
    Public Property State() As ESRI.ArcGIS.esriSystem.esriExtensionState Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.State
        Get
            Return _EnableState
        End Get

        ' set
        Set(ByVal value As ESRI.ArcGIS.esriSystem.esriExtensionState)
            ' Vorallem alle Veränderungen...
            If _EnableState <> 0 And value = _EnableState Then
                Exit Property
            End If

            Select Case value
                ' Enabling throws a COMException while the extension is unavailable. Otherwise
                ' StateCheck grants it, and once Databases exists the databases are validated as
                ' on a fresh activation.
                Case ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled : If _EnableState = ESRI.ArcGIS.esriSystem.esriExtensionState.esriESUnavailable Then
                        'setting esriESEnabled but the extensions is unavailabe
                        Throw New System.Runtime.InteropServices.COMException("Cannot enable extension")
                    End If
                    ' If the extension is requesting enable, then we want to check whether or not to enable them.
                    Dim ls As ESRI.ArcGIS.esriSystem.esriExtensionState = StateCheck(True)
                    _EnableState = ls
                    If _EnableState = esriExtensionState.esriESEnabled And Not Databases Is Nothing Then
                        ' Neue Aktivierung
                        Databases.Validate()
                    End If

                ' Disabling takes its state from StateCheck. Any other requested value falls
                ' through the Select and leaves the state unchanged.
                Case ESRI.ArcGIS.esriSystem.esriExtensionState.esriESDisabled : Dim le As ESRI.ArcGIS.esriSystem.esriExtensionState = StateCheck(False)
                    If _EnableState <> le Then _EnableState = le
            End Select
        End Set
    End Property
    ''' <summary>
    ''' Grants every request: True gives enabled and False gives disabled.
    ''' </summary>
    Private Function StateCheck(ByVal requestEnable As Boolean) As ESRI.ArcGIS.esriSystem.esriExtensionState

        ' requestEnable = True --> Aktivieren
        If requestEnable Then

            ' Aktivierung zulassen
            Return ESRI.ArcGIS.esriSystem.esriExtensionState.esriESEnabled
            ' requestEnable = False --> Deaktivieren
        Else

            ' Deaktivierung zulassen
            Return ESRI.ArcGIS.esriSystem.esriExtensionState.esriESDisabled
        End If

    End Function


#End Region

#Region "IPersistStream"
    ' Strukturanpassung und erweiterung ist hier nötig bei Inderungen der Extension-Rootnode
    ' es sind Version-abhängigekeiten bei der Persistance

    Public Sub GetSizeMax(ByRef pcbSize As ESRI.ArcGIS.esriSystem._ULARGE_INTEGER) Implements ESRI.ArcGIS.esriSystem.IPersistStream.GetSizeMax
        ' Size, dirty state and the property-set part of the stream are all handled by the
        ' property set behind _Persist.
        _Persist.GetSizeMax(pcbSize)
    End Sub

    Public Sub GetClassID(ByRef pClassID As System.Guid) Implements ESRI.ArcGIS.esriSystem.IPersistStream.GetClassID
        ' The class ID is the Guid attribute on this class, the same one registered under CLSID.
        pClassID = Me.GetType.GUID
    End Sub

    ''' <summary>
    ''' Gives the same result as GetClassID, outside the interface.
    ''' </summary>
    Public Sub GetClassID1(ByRef pClassID As System.Guid)
        pClassID = Me.GetType.GUID
    End Sub

    ' Alle Properties aus dem Document zurücksetzen
    Public Sub Load(ByVal pstm As ESRI.ArcGIS.esriSystem.IStream) Implements IPersistStream.Load
        '2013.01.25 löscht alle DB-Objekte
        _Databases.DropAll()

        ' Default-Properties aus Document laden
        _Persist.Load(pstm)

        ' Properties auswerten
        Dim count As Integer 'Variable für Anzahl der Datenbanken aus dem Document

        Dim namePropSet As String()
        Dim valuePropSet As Object()

        ' Walks every stored name. Each read sits in its own Try, so a value that cannot be
        ' converted is skipped and the rest still load.
        _PropSet.GetAllProperties(namePropSet, valuePropSet)
        For i = 0 To namePropSet.Length - 1
            Try
                Dim loN As String = namePropSet(i)
                Select Case loN

                    Case "WSType"
                        ' Workspace
                        _aoWorkspaceType = CType(_PropSet.GetProperty("WSType"), EnumWorkspaceType)

                    Case "WSName"
                        ' Workspace
                        _aoWorkspacePath = CType(_PropSet.GetProperty("WSName"), String)

                    Case "RootDir"
                        ' GeODin-Application Folder
                        _GeODinAF = CType(_PropSet.GetProperty("RootDir"), String)
                        ' The loaded folder is also handed to INI as its application folder.
                        INI.GeODinAFolder = _GeODinAF

                    ' Number of database records that follow the property set in the stream.
                    Case "DBsUsed"
                        'Anzahl der Datenbanken aus dem Document
                        count = CType(_PropSet.GetProperty("DBsUsed"), Integer)
                End Select

            Catch ex As Exception
                ' bislang unbekannte Einstellung!
            End Try
        Next i

        ' Workspace öffnen; the one held since the last document closed is let go first.
        CloseWorkspace()
        ' Reopens with the type and path just loaded. A stored FileGDB path is opened from disk,
        ' while a scratch type gets a new scratch workspace.
        OpenWorkspace()

        ' Datenbanken aus der INI
        For Each lsObj As KeyValuePair(Of String, String) In INI.Databases
            ' Databases listed in the configuration are added first, with source INI, and the
            ' document's own records follow.
            Databases.Add(New GeODinDatabase(lsObj.Key, lsObj.Value, GeODinDatabase.EnumDbSource.INI))
        Next

        ' Aus dem gespeicherten Document holen
        For i = 1 To count
            ' Reads exactly DBsUsed records, in the order Save wrote them. Each
            ' GeODinDatabase.Load consumes its own part of the stream.
            _Databases.Add(GeODinDatabase.Load(pstm))
        Next
    End Sub

    ''' <summary>
    ''' Forwards to the property set.
    ''' </summary>
    Public Sub IsDirty() Implements IPersistStream.IsDirty
        _Persist.IsDirty()
    End Sub

    ' Save all properties to the mapdocument
    Public Overloads Sub Save(ByVal pstm As ESRI.ArcGIS.esriSystem.IStream, ByVal fClearDirty As Integer) Implements IPersistStream.Save

        ' DBsUsed must equal the number of records the loop below writes, because Load reads back
        ' exactly that many.
        _PropSet.SetProperty("DBsUsed", _Databases.CountUsed)

        ' Properties hinzufügen
        _PropSet.SetProperty("WSType", _aoWorkspaceType)
        ' Saves the path OpenWorkspace last wrote; for a scratch workspace that is the current
        ' session's temporary path.
        _PropSet.SetProperty("WSName", _aoWorkspacePath)
        _PropSet.SetProperty("RootDir", _GeODinAF)

        ' Default-Properties im Document speichern
        _Persist.Save(pstm, fClearDirty)

        ' Datenbanken speichern...
        For Each lDb As GeODinDatabase In _Databases
            ' speichern, wenn vom Document genutzt..sonst löschen: => KNOT-25
            If (lDb.State And GeODinDatabase.EnumState.DbsUsed) <> 0 Then lDb.Save(pstm, fClearDirty)

        Next
    End Sub
#End Region

    ''' <summary>
    ''' As the tree's root, the extension has no project, database or query subtrees, so these
    ''' return an empty string or Nothing.
    ''' </summary>
    Public ReadOnly Property PrjID() As String Implements IGeODinTreeNode.PrjID
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Property Database() As GeODinDatabase Implements IGeODinTreeNode.Database
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property QrySubTrees() As IList(Of GeODinQuery.EnumDesc) Implements IGeODinTreeNode.QrySubTrees
        Get
            Return Nothing
        End Get
    End Property

    ' All custom GeODin-TreeNodes supplied in the contex menue will open the Properties-DockingCollectionWindow 
    Public Sub ShowFrmProperty() Implements IGeODinTreeNode.ShowFrmProperty
        ' A new Settings instance reads current values in its constructor, so the panel opens in
        ' step with the extension.
        gGeODin.FrmProp.ShowPropSet(New Settings(gGeODin))

    End Sub


    Public Sub OnAppSelectLocation() Implements IGeODinTreeNode.OnAppSelectLocation
        Return
    End Sub

    ''' <summary>
    ''' Ermittelt den Knoten für das Treeview
    ''' </summary>
    ''' <returns>Knoten als TreeNode</returns>
    Public Function GetNode() As System.Windows.Forms.TreeNode Implements IGeODinTreeNode.GetNode
        ' Builds the root node with one child for adding a database. Name holds the resource key,
        ' Tag holds the image enum value, and the context menus come from DockWin, which must
        ' exist.
        Dim lImgl As Integer

        ' Zu Datenbank hinzufügen....
        lImgl = ImgGeODin_16.DatabaseAdd
        Dim AddTree As TreeNode = New TreeNode(gGeODin.GetResTerm("dbsTNodeAdd"), lImgl, lImgl)
        AddTree.Name = "dbsTNodeAdd"
        AddTree.Tag = ImgGeODin_16.DatabaseAdd
        AddTree.ContextMenuStrip = gGeODin.DockWin.ConMenDatabaseAdd

        ' Datenbank Root-Knoten (immer vorhanden)
        lImgl = ImgGeODin_16.Databases
        Dim RootTree As TreeNode = New TreeNode(gGeODin.GetResTerm("dbsTNodeRoot"), lImgl, lImgl)
        RootTree.Name = "dbsTNodeRoot"
        RootTree.Tag = ImgGeODin_16.Databases
        RootTree.ContextMenuStrip = gGeODin.DockWin.ConMenDatabaseRoot
        RootTree.Nodes.Add(AddTree)

        ' zurückgeben
        Return RootTree
    End Function

    ''' <summary>
    ''' Returns 0 without changing the node.
    ''' </summary>
    Public Function OnExpand(ByRef Node As System.Windows.Forms.TreeNode) As Integer Implements IGeODinTreeNode.OnBeforeExpand
        Return 0
    End Function

    Public Sub OnClick(ByRef Node As System.Windows.Forms.TreeNode) Implements IGeODinTreeNode.OnClick
        ' Die RootNode kann kein Event haben...
    End Sub

    Public Sub OnDoubleClick(ByRef Node As System.Windows.Forms.TreeNode) Implements IGeODinTreeNode.OnDoubleClick
        ' Die RootNode kann kein Event haben...

    End Sub

    ''' <summary>
    ''' Created as a field initializer, so it exists before the constructor body logs.
    ''' </summary>
    Friend Log As New Logging()

    ''' <summary>
    ''' Fills the rectangle through GetWindowRect on the handle of the active view's screen display.
    ''' </summary>
    Public Function GetActiveViewRectangle() As System.Drawing.Rectangle
        Dim lMxDoc As IMxDocument = CType(_aoApplication.Document, IMxDocument)
        Dim lRect As System.Drawing.Rectangle
        GetWindowRect(lMxDoc.ActiveView.ScreenDisplay.hWnd, lRect)
        Return lRect
    End Function

    ''' <summary>
    ''' The constructor sets HelpNamespace to the path from GetResHelp.
    ''' </summary>
    Public WithEvents Hlp As New System.Windows.Forms.HelpProvider
End Class
