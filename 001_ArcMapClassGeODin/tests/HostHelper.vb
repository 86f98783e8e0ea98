Imports ArcMapClassGeODin
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem

''' <summary>What the ArcMap host does before the tests act: start the extension and enable it.</summary>
Friend Module HostHelper
    Public Function StartHost() As MxApplication
        Dim app As New MxApplication
        Dim ext As New GeODinExtension
        app.Extensions.Add(ext)
        ext.Startup(app)
        ext.State = esriExtensionState.esriESEnabled
        Return app
    End Function

    ''' <summary>A geology program folder with its (empty) database registration geodin.ini.</summary>
    Public Function ProgramFolder() As String
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "geodin" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "geodin.ini"), "[Systemdatabases]" & vbCrLf)
        Return folder
    End Function

    ''' <summary>Runs an action that shows a modal form of type T, closes the form once it shows,
    ''' and returns the texts of its controls.</summary>
    Public Function CloseWhenShown(Of T As Form)(ByVal action As Action) As String
        Dim texts As String = Nothing
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim shown As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If shown Is Nothing Then Return
                                   timer.Stop()
                                   texts = String.Join(vbLf, shown.Controls.Cast(Of Control)().Select(Function(c) c.Text))
                                   shown.Close()
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
        Return texts
    End Function
End Module
