Imports System.IO
Imports Xunit

' Start, quit, info, projects, data root, backup and drillings, through the forms as FrmMain
' joins them.
Public Class ProjectTests

    <Fact>
    Public Sub Start_LoadsWordListsWithProgressThenListsProjects()
        ' The projects are created as P2 then P1 but are expected listed as P1, P2, so the list is
        ' sorted.
        Dim p As New Program("P2", "P1")
        ' After start-up the label shows the success text, the progress bar is full and the main
        ' form is hidden behind the project form.
        Assert.Equal("Alle Wörterbücher wurden erfolgreich geladen", p.Main.lblLoad.Text)
        Assert.Equal(p.Main.ProgressBar1.Maximum, p.Main.ProgressBar1.Value)
        Assert.False(p.Main.Visible)
        Assert.Equal({"P1", "P2"}, p.Main.m_Projekt.lstProjekt.Items.Cast(Of String)())
        p.Quit()
    End Sub

    <Fact>
    Public Sub InfoAndQuit_QuitAsksAndEndsOnYesOnly()
        Dim p As New Program()
        p.Main.m_Projekt.mnuInfo.PerformClick()
        ' No answer is queued, so Program's timer closes the info box with OK; Pump waits until
        ' that has happened.
        Program.Pump(Function() p.Messages.Count = 1)
        Assert.Equal("FieldManager: Erfassung von Bohrungsdaten im Gelände", p.Messages(0))
        ' Answers are queued before each click because the quit question is modal, and only Yes
        ' disposes the main form.
        p.Answer(DialogResult.No)
        p.Main.m_Projekt.mnuClose.PerformClick()
        Assert.Equal("Wollen Sie das Programm beenden?", p.Messages(1))
        Assert.False(p.Main.IsDisposed)
        p.Answer(DialogResult.Yes)
        p.Main.m_Projekt.mnuClose.PerformClick()
        Assert.True(p.Main.IsDisposed)
        p.Quit()
    End Sub

    <Fact>
    Public Sub Projects_NewDeleteAfterAskingAndOpen()
        Dim p As New Program("P1", "P2")
        Dim prj As FrmProjekt = p.Main.m_Projekt
        ' btnPrjAdd asks for the name through FrmInput, and Enter types and confirms it.
        prj.btnPrjAdd.PerformClick()
        Program.Enter("P3")
        Assert.True(Directory.Exists(Path.Combine(p.Root, "P3")))
        Assert.Contains("P3", prj.lstProjekt.Items.Cast(Of String)())

        prj.lstProjekt.SelectedItem = "P1"
        ' Answering No to the delete question leaves the project folder in place.
        p.Answer(DialogResult.No)
        prj.btnPrjKill.PerformClick()
        Assert.True(Directory.Exists(Path.Combine(p.Root, "P1")))
        p.Answer(DialogResult.Yes)
        prj.btnPrjKill.PerformClick()
        Assert.False(Directory.Exists(Path.Combine(p.Root, "P1")))
        Assert.Equal({"P2", "P3"}, prj.lstProjekt.Items.Cast(Of String)())

        prj.lstProjekt.SelectedItem = "P2"
        ' Opening a project hides the project form, sets clsGlobals.ProjektFolder to the bare name
        ' and shows FrmDrill.
        prj.btnFrmNext.PerformClick()
        Assert.False(prj.Visible)
        Assert.Equal("P2", clsGlobals.ProjektFolder)
        Assert.NotNull(Program.OpenForm(Of FrmDrill)())
        p.Quit()
    End Sub

    <Fact>
    Public Sub DataRootChangeAndBackup_ThroughThePathDialog()
        Dim p As New Program("P1")
        ' A file inside P1 lets the backup check prove that contents are copied.
        File.WriteAllText(Path.Combine(p.Root, "P1", "x.txt"), "x")
        Dim target As String = Path.Combine(Path.GetTempPath(), "target" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(target)
        Dim prj As FrmProjekt = p.Main.m_Projekt

        prj.mnuBackup.PerformClick()
        SelectFolder(prj.m_NewPath.TreeView1, target)
        prj.m_NewPath.mnuGetPath.PerformClick()
        ' The backup lands under target/Backup followed by the full root path, for example
        ' "/tmp/targetA" and "/tmp/galsatixB" give "/tmp/targetA/Backup//tmp/galsatixB/P1/x.txt".
        Assert.True(File.Exists(target & "/Backup/" & p.Root & "/P1/x.txt"))

        prj.mnuDirChange.PerformClick()
        SelectFolder(prj.m_NewPath.TreeView1, target)
        prj.m_NewPath.mnuGetPath.PerformClick()
        ' The new root is the chosen folder plus GeODinPrj in backslash form; it is created,
        ' written to SYROOT.xml, and it starts with no projects.
        Dim newRoot As String = target.Replace("/", "\") & "\GeODinPrj"
        Assert.Equal(newRoot, clsGlobals.RootFolder)
        Assert.True(Directory.Exists(Path.Combine(target, "GeODinPrj")))
        Assert.Contains(newRoot, File.ReadAllText(Path.Combine(Program.SysFolder, "SYROOT.xml")))
        Assert.Empty(prj.lstProjekt.Items)
        prj.btnPrjAdd.PerformClick()
        Program.Enter("P5")
        Assert.True(Directory.Exists(Path.Combine(target, "GeODinPrj", "P5")))
        p.Quit()
    End Sub

    <Fact>
    Public Sub Drillings_NewRenameTheSelectedDuplicateDelete()
        Dim p As New Program("P1")
        ' With no drilling name given, FrmDrill is opened directly from the project form.
        p.Main.m_Projekt.btnFrmNext.PerformClick()
        Dim drill As FrmDrill = Program.OpenForm(Of FrmDrill)()
        Dim folder As String = Path.Combine(p.Root, "P1")
        ' Each new drilling gets its own folder holding <name>.xml and a Grafik folder.
        For Each name As String In {"B1", "B7"}
            drill.btnLocationAdd.PerformClick()
            Program.Enter(name)
        Next
        Assert.True(File.Exists(Path.Combine(folder, "B7", "B7.xml")))
        Assert.True(Directory.Exists(Path.Combine(folder, "B7", "Grafik")))

        drill.lstBohrung.SelectedItem = "B7"
        drill.mnuIRename.PerformClick()
        ' Renaming to the existing B1 is refused with one message, and the input form is shown
        ' again for another name.
        Program.Enter("B1")
        Assert.Single(p.Messages)
        ' A move the file system refuses (a file holds the name) is reported and not carried on.
        File.WriteAllText(Path.Combine(folder, "B8"), "")
        Program.Enter("B8")
        Assert.Equal(2, p.Messages.Count)
        ' B9 succeeds, so the folder and its xml file both carry the new name.
        Program.Enter("B9")
        Assert.True(Directory.Exists(Path.Combine(folder, "B1")))
        Assert.False(Directory.Exists(Path.Combine(folder, "B7")))
        Assert.True(File.Exists(Path.Combine(folder, "B9", "B9.xml")))

        drill.lstBohrung.SelectedItem = "B1"
        ' Duplicating B1 as B2 copies the drilling and renames its file to B2.xml.
        drill.mnuIClone.PerformClick()
        Program.Enter("B2")
        Assert.True(File.Exists(Path.Combine(folder, "B2", "B2.xml")))

        drill.lstBohrung.SelectedItem = "B2"
        p.Answer(DialogResult.Yes)
        drill.btnLocationDel.PerformClick()
        Assert.False(Directory.Exists(Path.Combine(folder, "B2")))
        Assert.Equal({"B1", "B9"}, drill.lstBohrung.Items.Cast(Of String)())
        p.Quit()
    End Sub

    <Fact>
    Public Sub MissingSettingsFile_ShowsTheMessage()
        Dim p As New Program()
        Dim syvar As String = Path.Combine(Program.SysFolder, "SYVAR.xml")
        ' SYVAR.xml is moved aside so that a fresh clsGlobals cannot read it, and Finally puts it
        ' back even on failure.
        File.Move(syvar, syvar & ".bak")
        Try
            ' Constructing clsGlobals alone raises the message, which Program's timer records.
            Dim globals As New clsGlobals()
            Program.Pump(Function() p.Messages.Count > 0)
            Assert.Equal("Fehler beim Lesen der Ressourcen", p.Messages(0))
        Finally
            File.Move(syvar & ".bak", syvar)
        End Try
        p.Quit()
    End Sub
End Class
