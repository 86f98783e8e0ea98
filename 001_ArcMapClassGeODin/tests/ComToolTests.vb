Imports ArcMapClassGeODin
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports Xunit

''' <summary>The geology program's stand-in answers a licence without the module the plug-in
''' needs: every connection ends at the plug-in's refusal.</summary>
Public Class ComToolTests
    <Fact>
    Public Sub ConnectionIsRefusedByTheLicence()
        Dim app As MxApplication = StartHost()
        Dim connect As New GeODinCommandApp
        connect.OnCreate(app)
        ' The texts collected while the connect command ran. Single asserts that exactly one was
        ' shown.
        Dim texts As List(Of String) = Answering(AddressOf connect.OnClick)

        Assert.StartsWith("GeODin-Modul - ArcGIS Extension is not licenced!", texts.Single())
        Assert.Contains("Build: S0011226", texts.Single())
        ' After the refusal, the connection state is still Available.
        Assert.Equal(GeODinObject.enumComState.Available, GeODinModule.gGeODin.App.ComState)
        Dim face As Bitmap = CType(CType(app.MxDocument.CommandBars, CommandBars).Items("ArcMapClassGeODin.GeODinCommandApp").FaceID, Bitmap)
        ' The face is compared by its top-left pixel with the broken-connection image, the face
        ' the command gets in the document's command bars.
        Assert.Equal(ArcMapClassGeODin.My.Resources.GeODinXtnStandardConnectionBroken.GetPixel(0, 0), face.GetPixel(0, 0))
        Assert.Equal("GeODin (Build S0011226)", GeODinObject.GetLicenceInfo())
    End Sub

    <Fact>
    Public Sub LicenceTextIsParsed()
        ' Lines are joined with CRLF. Lines starting with "- " become Level entries in order,
        ' without the prefix.
        Dim licence As New GeODinObject.LicenceInfo(String.Join(vbCrLf, "Build: X1234567", "Dongle: 4711", "- Image Server", "- Database"))
        Assert.Equal("X1234567", licence.Build)
        Assert.Equal("4711", licence.Dongle)
        Assert.Equal({"Image Server", "Database"}, licence.Level)
        ' BuildEG is expected to be true for "G2310712", false for "X1234599", and to throw for
        ' the short "1234".
        Assert.True(licence.BuildEG("G2310712"))
        Assert.False(licence.BuildEG("X1234599"))
        Assert.Throws(Of ArgumentException)(Function() licence.BuildEG("1234"))
    End Sub

    <Fact>
    Public Sub ToolsNeedTheConnection()
        Dim app As MxApplication = StartHost()
        Dim tools As New cboComTools
        ' The tools combo gets the test hook and the other commands get the application, as the
        ' Host gives them.
        tools.OnCreate(New ComboHook(app))
        Dim layout As New cmdComToolLayout
        Dim selection As New cmdComToolSelection
        Dim hotlink As New cmdComToolHotlink
        Dim connect As New GeODinCommandApp
        For Each command As ESRI.ArcGIS.ADF.BaseClasses.BaseCommand In {layout, selection, hotlink, connect}
            command.OnCreate(app)
        Next
        ' After the refused connection, the combo and all three tool commands report disabled.
        Answering(AddressOf connect.OnClick)

        Assert.False(tools.Enabled)
        Assert.False(layout.Enabled)
        Assert.False(selection.Enabled)
        Assert.False(hotlink.Enabled)
    End Sub

    ''' <summary>The host's side of the tools combo box.</summary>
    Private Class ComboHook
        Implements ESRI.ArcGIS.SystemUI.IComboBoxHook

        ''' <summary>
        ''' Holds the added strings. Add returns the new index, 0 for the first entry.
        ''' </summary>
        Private ReadOnly mItems As New List(Of String)
        Private ReadOnly mHook As Object

        Public Sub New(ByVal hook As Object)
            mHook = hook
        End Sub

        Public ReadOnly Property Hook As Object Implements ESRI.ArcGIS.SystemUI.IComboBoxHook.Hook
            Get
                Return mHook
            End Get
        End Property

        Public Function Add(ByVal item As String, Optional ByVal tag As Object = Nothing) As Integer Implements ESRI.ArcGIS.SystemUI.IComboBoxHook.Add
            mItems.Add(item)
            Return mItems.Count - 1
        End Function

        Public Sub Clear() Implements ESRI.ArcGIS.SystemUI.IComboBoxHook.Clear
            mItems.Clear()
        End Sub

        ''' <summary>
        ''' Selected is always -1 and Select ignores its cookie, so the combo never has a selection.
        ''' </summary>
        Public ReadOnly Property Selected As Integer = -1 Implements ESRI.ArcGIS.SystemUI.IComboBoxHook.Selected

        Public Sub [Select](ByVal cookie As Integer) Implements ESRI.ArcGIS.SystemUI.IComboBoxHook.Select
        End Sub
    End Class
End Class
