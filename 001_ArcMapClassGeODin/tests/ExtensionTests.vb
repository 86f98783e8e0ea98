Imports ArcMapClassGeODin
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Tests that start the extension in a host object and check what it builds and restores: the
''' global instance, commands tied to its state, the explorer window, the settings grid and the
''' settings saved with a document. Each test calls StartHost for a fresh MxApplication with a new
''' extension that has been started and enabled. GeODinModule.gGeODin is module-wide, so each test
''' reads the extension that its own StartHost made last. The settings test changes user registry
''' values under SettingsKey, and its Finally block puts them back so later runs start from the
''' earlier state.
''' </summary>
Public Class ExtensionTests
    ''' <summary>
    ''' The registry key where Language and TimeOut are kept; the settings test reads it before and
    ''' after Apply.
    ''' </summary>
    Private Const SettingsKey As String = "HKEY_CURRENT_USER\Software\GeODin-System\Extension\ArcGeODin"

    ''' <summary>The host creates the extension and starts it: it finds itself, the property
    ''' window and the connection object are made.</summary>
    <Fact>
    Public Sub HostStartsTheExtension()
        ' StartHost switches the thread to en-US first, so the English texts asserted below hold
        ' whatever the machine's language.
        Dim app As MxApplication = StartHost()

        ' Startup must have stored the instance the host holds as the global one, not a copy.
        Assert.Same(app.Extensions(0), GeODinModule.gGeODin)
        ' A lookup by class id reaches the same object only if ExtensionUID matches the one the
        ' extension was added under.
        Assert.Same(GeODinModule.gGeODin, app.FindExtensionByCLSID(GeODinBase.Item.ExtensionUID))
        Assert.NotNull(GeODinModule.gGeODin.FrmProp)
        Assert.NotNull(GeODinModule.gGeODin.App)

        ' Installed in a folder with no "bin" above it, the extension is made all the same.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "xtn" & Guid.NewGuid().ToString("N"))
        ' A GUID in the folder name keeps repeated or parallel runs from sharing a folder.
        IO.Directory.CreateDirectory(folder)
        ' Every file of the test's base directory is copied, so the extension's assembly and its
        ' references can all be resolved from the new folder.
        For Each file As String In IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory)
            IO.File.Copy(file, IO.Path.Combine(folder, IO.Path.GetFileName(file)))
        Next
        ' A separate domain based in the copied folder makes the constructor resolve paths from
        ' there; unloading it before the delete releases the assemblies it loaded from the folder.
        Dim domain As AppDomain = AppDomain.CreateDomain("installed", Nothing, New AppDomainSetup With {.ApplicationBase = folder})
        ' CreateExtension is Shared, so the callback takes no test instance into the other domain.
        domain.DoCallBack(AddressOf CreateExtension)
        AppDomain.Unload(domain)
        IO.Directory.Delete(folder, True)
    End Sub

    ''' <summary>
    ''' Only constructs: the test passes if the constructor does not throw.
    ''' </summary>
    Private Shared Sub CreateExtension()
        Dim ext As New GeODinExtension
    End Sub

    <Fact>
    Public Sub CommandsFollowTheExtensionState()
        Dim app As MxApplication = StartHost()
        Dim explorer As New GeODinCommand
        explorer.OnCreate(app)
        Assert.True(explorer.Enabled)

        ' Enabled is read again after the state change with no new OnCreate, so the command must
        ' look up the state on each read.
        GeODinModule.gGeODin.State = esriExtensionState.esriESDisabled
        Assert.False(explorer.Enabled)
    End Sub

    <Fact>
    Public Sub ExplorerOpensWithTheDatabaseTreeAndCloses()
        Dim app As MxApplication = StartHost()
        Dim explorer As New GeODinCommand
        explorer.OnCreate(app)
        explorer.OnClick()

        Assert.True(GeODinModule.gGeODin.IDockableWindow.IsVisible())
        ' Nodes are found by key, so the keys "dbsTNodeRoot" and "dbsTNodeAdd" must stay as they
        ' are.
        Dim root As TreeNode = GeODinModule.gGeODin.DockWin.TVwDatabases.Nodes("dbsTNodeRoot")
        Assert.True(root.IsExpanded)
        Assert.Equal("Add database", root.Nodes("dbsTNodeAdd").Text)

        ' After the explorer has shown the window, one click of the toggle command hides it.
        Dim toggle As New GeODinDockableWindowCommand
        toggle.OnCreate(app)
        toggle.OnClick()
        Assert.False(GeODinModule.gGeODin.IDockableWindow.IsVisible())
    End Sub

    <Fact>
    Public Sub PropertyWindowAppliesTheSettings()
        Dim app As MxApplication = StartHost()
        GeODinModule.gGeODin.ShowFrmProperty()
        ' The grid edits this Settings object directly; nothing reaches the extension until Apply.
        Dim settings = CType(GeODinModule.gGeODin.FrmProp.PropGrid.SelectedObject, GeODinExtension.Settings)
        ' Whichever language runs, the other one is picked so the change can be seen: with "en"
        ' current, "de" is set and the German term is expected.
        Dim other As String = If(GeODinModule.gGeODin.CurrentCulture.TwoLetterISOLanguageName = "de", "en", "de")
        ' Nothing here means the value did not exist, and RestoreValue then deletes it instead of
        ' writing it.
        Dim language As Object = Registry.GetValue(SettingsKey, "Language", Nothing)
        Dim timeOut As Object = Registry.GetValue(SettingsKey, "TimeOut", Nothing)
        Try
            settings.Language = other
            settings.TimeOut = 250
            Dim folder As String = ProgramFolder()
            settings.MxdFullAF = folder
            ' One Apply has to reach the culture, the registry, the resource texts, the COM
            ' time-out, the root folder and the document's dirty flag, all checked below.
            settings.Apply()

            Assert.Equal(other, GeODinModule.gGeODin.CurrentCulture.Name)
            Assert.Equal(other, Registry.GetValue(SettingsKey, "Language", Nothing))
            Assert.Equal(If(other = "de", "Datenbank hinzufügen", "Add database"), GeODinModule.gGeODin.GetResTerm("dbsTNodeAdd"))
            Assert.Equal(250, GeODinModule.gGeODin.App.ComTimeOut)
            Assert.Equal(folder, GeODinModule.gGeODin.RootDir)
            Assert.True(app.MxDocument.IsDirty)
        Finally
            ' The next extension started in this run or a later one reads these values.
            RestoreValue(SettingsKey, "Language", language)
            RestoreValue(SettingsKey, "TimeOut", timeOut)
        End Try
    End Sub

    <Fact>
    Public Sub InfoBoxShowsTheBuild()
        Dim app As MxApplication = StartHost()
        Dim info As New cmdXtnInfo
        info.OnCreate(app)

        ' Answering runs OnClick, closes the modal info box with OK and returns the shown texts;
        ' item 0 is that box's message.
        Dim texts As String = Answering(AddressOf info.OnClick)(0)
        Assert.Contains(GeODinExtension.GetLicenceInfo(), texts)
        Assert.Contains("GeODin Extension for ArcMap", texts)
    End Sub

    <Fact>
    Public Sub DocumentKeepsTheSettings()
        Dim app As MxApplication = StartHost()
        Dim ext As GeODinExtension = GeODinModule.gGeODin
        Dim folder As String = ProgramFolder()
        ' The underscore fields are set directly so that Save has known values to write.
        ext._GeODinAF = folder
        ext._aoWorkspaceType = GeODinExtension.EnumWorkspaceType.FileGDB
        Dim gdb As String = IO.Directory.CreateDirectory(IO.Path.Combine(folder, "map.gdb")).FullName
        ext._aoWorkspacePath = gdb
        Dim file As New IO.MemoryStream
        ' The memory stream stands for the map document's stream that Save writes to.
        ext.Save(New DocumentStream(file), 1)

        ' Clearing the values after saving proves that Load brings them back and does not keep
        ' what was in memory.
        ext._GeODinAF = ""
        ext._aoWorkspaceType = GeODinExtension.EnumWorkspaceType.ScratchGDB
        ' This geodin.ini is written after Save, so the "Demo (2)" entry can only come from Load
        ' reading the ini in the restored folder.
        IO.File.WriteAllText(IO.Path.Combine(folder, "geodin.ini"), String.Join(vbCrLf, "[Systemdatabases]", "DB=Demo (2)", "", "[Demo (2)]", "ADOConnection=Provider=MySqlConnector;Database=geodin"))
        ' Rewound so Load reads from the start of what Save wrote.
        file.Position = 0
        ' The host closes the last document before it loads the next one.
        app.MxDocument.Close()
        ext.Load(New DocumentStream(file))

        Assert.Equal(folder, ext.RootDir)
        Assert.Equal(GeODinExtension.EnumWorkspaceType.FileGDB, ext._aoWorkspaceType)
        ' Load must open a workspace at the saved path, not just keep the path string.
        Assert.Equal(gdb, ext.Workspace.PathName)
        Assert.Contains(ext.Databases, Function(d) d.Name = "Demo (2)")
    End Sub
End Class
