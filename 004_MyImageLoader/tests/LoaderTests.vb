Imports System.IO
Imports Xunit

' The Loader as 002_GalsaTix uses it: mode set, SetItems, shown, a folder chosen, a type chosen,
' the load menu clicked. Needs a display and MONO_IOMAP=all (the tree's root is "\").
Public Class LoaderTests
    ''' <summary>
    ''' xUnit makes a new instance for each test, so every test gets its own folder.
    ''' </summary>
    Private ReadOnly m_Dir As String

    Public Sub New()
        m_Dir = Path.Combine(Path.GetTempPath(), "loader" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(m_Dir)
        ' One .jpg, one .bmp and one .txt let the type filters be told apart.
        For Each name As String In {"a.jpg", "b.bmp", "c.txt"}
            File.WriteAllText(Path.Combine(m_Dir, name), "x")
        Next
    End Sub

    <Fact>
    Public Sub PhotoMode_ListsChosenTypeAndRaisesLoadFoto()
        Dim frm As New Loader()
        frm.m_LoadFoto = True
        frm.SetItems()
        Dim got As String = Nothing
        AddHandler frm.LoadFoto, Sub(f) got = f
        frm.Show()
        ' D.JPG is added after Show but before the folder is chosen, and it is still listed, so
        ' the type match ignores case.
        File.WriteAllText(Path.Combine(m_Dir, "D.JPG"), "x")
        SelectFolder(frm.TreeView1, m_Dir)
        frm.cmbFileTyp.SelectedItem = ".jpg"
        ' Ordinal sorting puts "D.JPG" (code 68) before "a.jpg" (code 97), which makes the
        ' expected order fixed.
        Assert.Equal({"D.JPG", "a.jpg"}, frm.lstFiles.Items.Cast(Of String)().OrderBy(Function(n) n, StringComparer.Ordinal))
        frm.lstFiles.SelectedItem = "a.jpg"
        frm.mnuLoad.PerformClick()
        Assert.Equal(Path.Combine(m_Dir, "a.jpg"), got)
        ' In photo mode the loader stays open after raising LoadFoto.
        Assert.False(frm.IsDisposed)
        frm.Close()
    End Sub

    <Fact>
    Public Sub BitmapMode_FirstLoadListsFolderAndLoadBitmapCloses()
        ' MyPfad, with its trailing "/", is the folder listed when the form loads, and in bitmap
        ' mode only b.bmp is expected.
        Loader.MyPfad = m_Dir & "/"
        Dim frm As New Loader()
        frm.m_LoadBitmap = True
        frm.SetItems()
        Dim listed As String() = Nothing
        Dim got As String = Nothing
        ' The Load handler captures the list as it stands when Load fires, before any folder is
        ' selected.
        AddHandler frm.Load, Sub() listed = frm.lstFiles.Items.Cast(Of String)().ToArray()
        AddHandler frm.LoadBitmap, Sub(f) got = f
        frm.Show()
        Assert.Equal({"b.bmp"}, listed)
        SelectFolder(frm.TreeView1, m_Dir)
        ' In bitmap mode the load raises LoadBitmap with the full path of b.bmp and then closes
        ' the form.
        frm.mnuLoad.PerformClick()
        Assert.Equal(Path.Combine(m_Dir, "b.bmp"), got)
        Assert.True(frm.IsDisposed)
    End Sub

    <Fact>
    Public Sub ChangingType_ToNoMatchingFile_DisablesLoad()
        Dim frm As New Loader()
        frm.m_LoadFoto = True
        frm.SetItems()
        frm.Show()
        SelectFolder(frm.TreeView1, m_Dir)
        Assert.True(frm.mnuLoad.Enabled)
        ' Choosing .tif matches none of the files, so the list is emptied and loading is disabled.
        frm.cmbFileTyp.SelectedItem = ".tif"
        Assert.Empty(frm.lstFiles.Items)
        Assert.False(frm.mnuLoad.Enabled)
        frm.Close()
    End Sub
End Class
