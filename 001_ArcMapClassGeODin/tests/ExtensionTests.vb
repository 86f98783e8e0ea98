Imports ArcMapClassGeODin
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports Xunit

Public Class ExtensionTests
    ''' <summary>The host creates the extension and starts it: it finds itself, the property
    ''' window and the connection object are made.</summary>
    <Fact>
    Public Sub HostStartsTheExtension()
        Dim app As New MxApplication
        Dim ext As New GeODinExtension
        app.Extensions.Add(ext)
        ext.Startup(app)
        ext.State = esriExtensionState.esriESEnabled

        Assert.Same(ext, GeODinModule.gGeODin)
        Assert.Same(ext, app.FindExtensionByCLSID(GeODinBase.Item.ExtensionUID))
        Assert.NotNull(GeODinModule.gGeODin.FrmProp)
        Assert.NotNull(GeODinModule.gGeODin.App)
        Assert.Equal(esriExtensionState.esriESEnabled, ext.State)
    End Sub
End Class
