Imports System.Reflection
Imports ArcMapClassGeODin
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports Microsoft.Win32

''' <summary>What the ArcMap host and the user do around the tests.</summary>
Friend Module HostHelper
    ''' <summary>The database user and password, as set for the test runs.</summary>
    Public ReadOnly DbUser As String = If(Environment.GetEnvironmentVariable("GEODIN_DB_USER"), "geodin")
    Public ReadOnly DbPassword As String = If(Environment.GetEnvironmentVariable("GEODIN_DB_PASSWORD"), "geodin")
    Public Const DbServer As String = "Provider=MySqlConnector;Server=127.0.0.1;Port=3306;Database=geodin"

    ''' <summary>Starts the extension and enables it, as the host does.</summary>
    Public Function StartHost() As MxApplication
        ' The extension starts in the thread's language; the tests' texts are English.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        Dim app As New MxApplication
        Dim ext As New GeODinExtension
        app.Extensions.Add(ext)
        ext.Startup(app)
        ext.State = esriExtensionState.esriESEnabled
        Return app
    End Function

    ''' <summary>Registers the demo database under the name (Mono keeps registry names in lower
    ''' case), with the test credentials in the connection string or without them.</summary>
    Public Sub RegisterDatabase(ByVal name As String, ByVal withCredentials As Boolean)
        Registry.SetValue("HKEY_CURRENT_USER\" & DatabaseKey & name, "ADOConnection",
                          DbServer & If(withCredentials, ";Persist Security Info=True;User ID=" & DbUser & ";Password=" & DbPassword, ""))
    End Sub

    ''' <summary>Takes back a registration that RegisterDatabase made.</summary>
    Public Sub UnregisterDatabase(ByVal name As String)
        Registry.CurrentUser.DeleteSubKeyTree(DatabaseKey & name, False)
    End Sub

    Private Const DatabaseKey As String = "Software\GeODin-System\Database\"

    ''' <summary>Puts a registry value back as it was before a test (Nothing: there was none).</summary>
    Public Sub RestoreValue(ByVal key As String, ByVal name As String, ByVal value As Object)
        If value IsNot Nothing Then
            Registry.SetValue(key, name, value)
        Else
            Using opened As RegistryKey = Registry.CurrentUser.OpenSubKey(key.Substring("HKEY_CURRENT_USER\".Length), True)
                If opened IsNot Nothing Then opened.DeleteValue(name, False)
            End Using
        End If
    End Sub

    ''' <summary>Starts the host, opens the explorer and uses the registered database from the add
    ''' menu; returns the explorer window.</summary>
    Public Function UseDatabase(ByVal name As String, ParamArray answers As Action(Of Form)()) As GeODinDockableWindow
        Dim app As MxApplication = StartHost()
        Dim explorer As New GeODinCommand
        explorer.OnCreate(app)
        explorer.OnClick()
        Dim window As GeODinDockableWindow = GeODinModule.gGeODin.DockWin
        window.ConMenDatabaseAdd.Show(window, Point.Empty)
        Dim item As ToolStripItem = window.ConMenDatabaseAdd.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = name)
        Answering(AddressOf item.PerformClick, answers)
        Return window
    End Function

    ''' <summary>The database's node in the explorer tree.</summary>
    Public Function DatabaseNode(ByVal window As GeODinDockableWindow, ByVal name As String) As TreeNode
        Dim db As GeODinDatabase = GeODinModule.gGeODin.Databases.First(Function(d) d.Name = name)
        Return window.TVwDatabases.Nodes("dbsTNodeRoot").Nodes(db.GUID)
    End Function

    ''' <summary>A geology program folder with its (empty) database registration geodin.ini.</summary>
    Public Function ProgramFolder() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "geodin" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "geodin.ini"), "[Systemdatabases]" & vbCrLf)
        Return folder
    End Function

    ''' <summary>The texts of the forms that the last Answering answered.</summary>
    Public LastTexts As List(Of String)

    ''' <summary>Runs an action that shows modal forms and answers each in turn: with the next
    ''' given answer, or else (or for Nothing) with OK. Returns the forms' texts (a message box's message).</summary>
    Public Function Answering(ByVal action As Action, ParamArray answers As Action(Of Form)()) As List(Of String)
        Dim texts As New List(Of String)
        Dim queue As New Queue(Of Action(Of Form))(answers)
        Dim answered As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim shown As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso Not answered.Contains(f))
                                   If shown Is Nothing Then Return
                                   answered.Add(shown)
                                   Dim message As FieldInfo = shown.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                   texts.Add(If(message IsNot Nothing, CStr(message.GetValue(shown)), String.Join(vbLf, shown.Controls.Cast(Of Control)().Select(Function(c) c.Text))))
                                   Dim answer As Action(Of Form) = If(queue.Count > 0, queue.Dequeue(), Nothing)
                                   If answer Is Nothing Then shown.DialogResult = DialogResult.OK Else answer(shown)
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        LastTexts = texts
        Return texts
    End Function
End Module
