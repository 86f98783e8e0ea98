Imports System.IO
Imports Xunit

' frmPath as a caller uses it: shown, folders expanded and one selected, then "Übernehmen" or
' "Schließen". Needs a display and MONO_IOMAP=all (the tree's root is "\").
Public Class frmPathTests

    <Fact>
    Public Sub Uebernehmen_RaisesGetPathWithSelectedFolderAndCloses()
        Dim dir As String = Path.Combine(Path.GetTempPath(), "mypath" & Guid.NewGuid().ToString("N"), "Daten")
        Directory.CreateDirectory(dir)
        Dim frm As New frmPath()
        Dim got As String = Nothing
        AddHandler frm.GetPath, Sub(p) got = p
        frm.Show()
        SelectFolder(frm.TreeView1, dir)
        Assert.True(frm.mnuGetPath.Enabled)
        frm.mnuGetPath.PerformClick()
        Assert.Equal(dir.Replace("/", "\"), got)
        Assert.Equal(got, frmPath.MyBackupPath)
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub Schliessen_ClosesWithoutRaising()
        Dim frm As New frmPath()
        Dim raised As Boolean = False
        AddHandler frm.GetPath, Sub(p) raised = True
        frm.Show()
        frm.TreeView1.SelectedNode = frm.TreeView1.Nodes(0)
        Assert.Equal("\", frmPath.MyBackupPath)
        frm.mnuClose.PerformClick()
        Assert.False(raised)
        Assert.True(frm.IsDisposed)
    End Sub
End Class
