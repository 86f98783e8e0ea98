Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Partial Public Class GeODinExtension

    ''' <summary>Where the extension keeps the feature classes of its queries.</summary>
    Public Enum EnumWorkspaceType
        ScratchGDB
        FileGDB
    End Enum

    ''' <summary>The connection to the geology program, made in Startup.</summary>
    Friend App As GeODinObject
    ''' <summary>The explorer window; it sets itself here when the host creates it.</summary>
    Friend DockWin As GeODinDockableWindow
    ''' <summary>The property window; it sets itself here when the host creates it.</summary>
    Friend FrmProp As GeODinFrmProperty
    ''' <summary>The folder of the scratch workspace made in New, for temporary files.</summary>
    Friend TempPath As String
    Private mTempFGDB As IWorkspace

    ''' <summary>The screen rectangle of the window with that handle, here the map view's.</summary>
    Private Shared Function GetWindowRect(ByVal hWnd As Integer, ByRef lpRect As System.Drawing.Rectangle) As Boolean
        Dim lView As Control = Control.FromHandle(New IntPtr(hWnd))
        If lView Is Nothing Then Return False
        lpRect = lView.RectangleToScreen(lView.ClientRectangle)
        Return True
    End Function

    ''' <summary>
    ''' Attaches the document's open and close events to OnOpenDoc, OnBeforeCloseDoc and
    ''' OnCloseDoc, and the map view's events to OnViewRefreshed and OnItemAdded.
    ''' </summary>
    Private Sub SinkEvents()
        AddHandler _DocEvents.OpenDocument, AddressOf OnOpenDoc
        AddHandler _DocEvents.BeforeCloseDocument, AddressOf OnBeforeCloseDoc
        AddHandler _DocEvents.CloseDocument, AddressOf OnCloseDoc
        Dim lViewEvents As IActiveViewEvents_Event = CType(CType(_DocEvents, IMxDocument).FocusMap, IActiveViewEvents_Event)
        AddHandler lViewEvents.ViewRefreshed, AddressOf OnViewRefreshed
        AddHandler lViewEvents.ItemAdded, AddressOf OnItemAdded
    End Sub

    ''' <summary>
    ''' Lets the user name a file geodatabase for the workspace and creates it; returns the given
    ''' path when the dialog is cancelled.
    ''' </summary>
    Friend Shared Function Execute(ByVal aWsPath As String) As String
        Using lDialog As New SaveFileDialog With {.Title = "GeODin - FileGDB", .Filter = "File geodatabase (*.gdb)|*.gdb", .OverwritePrompt = False}
            If lDialog.ShowDialog() <> DialogResult.OK Then Return aWsPath
            IO.Directory.CreateDirectory(lDialog.FileName)
            Return lDialog.FileName
        End Using
    End Function

End Class
