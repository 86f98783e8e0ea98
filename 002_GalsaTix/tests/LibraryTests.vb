Imports System.IO
Imports Xunit

' Photos, sketches and RFID tags reaching the drilling through the libraries, from the
' program's own forms.
Public Class LibraryTests

    ''' <summary>
    ''' Text of the overwrite prompt that a sketch save shows when the target name already exists,
    ''' so the sketch test can expect one copy of it per save into an existing file.
    ''' </summary>
    Private Const Overwrite As String = "Eine Datei mit dem angegebenen Namen ist bereits vorhanden. Möchten sie die Datei ersetzen?"

    ''' <summary>
    ''' This is the Grafik folder of drilling B1 in project P1 under the program's temporary data
    ''' root, and each test here creates that drilling through OpenNewDrilling first.
    ''' </summary>
    Private Shared Function Graphics(ByVal p As Program) As String
        Return Path.Combine(p.Root, "P1", "B1", "Grafik")
    End Function

    <Fact>
    Public Sub ImportPhoto_CopiedIntoTheGraphicsFolder()
        ' A unique temporary folder keeps runs apart, and the content "jpg" lets the final check
        ' prove the file was copied rather than created.
        Dim photos As String = Path.Combine(Path.GetTempPath(), "photos" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(photos)
        File.WriteAllText(Path.Combine(photos, "aufschluss.jpg"), "jpg")
        Dim p As New Program("P1")
        ' btnFrmPrev leads back from the general data form to the drilling form, which holds the
        ' documents menu.
        p.OpenNewDrilling("B1").btnFrmPrev.PerformClick()
        Dim drill As FrmDrill = Program.OpenForm(Of FrmDrill)()
        drill.mnuDokumente_Import.PerformClick()
        Dim loader As MyImageLoader.Loader = Program.OpenForm(Of MyImageLoader.Loader)()
        ' With the folder selected and the type ".jpg" chosen, aufschluss.jpg is the file the load
        ' menu takes.
        SelectFolder(loader.TreeView1, photos)
        loader.cmbFileTyp.SelectedItem = ".jpg"
        loader.mnuLoad.PerformClick()
        ' The import copies the photo into the open drilling's Grafik folder under the same name
        ' and with the same content.
        Assert.Equal("jpg", File.ReadAllText(Path.Combine(Graphics(p), "aufschluss.jpg")))
        p.Quit()
    End Sub

    <Fact>
    Public Sub Sketches_NewSavedInTheGraphicsFolderThenEditedThroughTheLoader()
        Dim p As New Program("P1")
        Dim gen As FrmGenerals = p.OpenNewDrilling("B1")
        gen.mnuNew.PerformClick()
        Dim paint As MyPaint.Paint = Program.OpenForm(Of MyPaint.Paint)()
        ' This draws a horizontal stroke in the default black from x 10 to 100 at y 10, which the
        ' check at pixel (50, 10) reads back.
        Drag(paint.drawWindow, 10, 10, 100, 10)
        ' The first save creates skizze.bmp without a prompt, and the second one finds the file,
        ' so exactly one overwrite prompt is recorded.
        paint.SaveBimap("skizze")
        ' The Yes is queued before the save because the prompt is modal, and Program's timer
        ' answers it while SaveBimap waits.
        p.Answer(DialogResult.Yes)
        paint.SaveBimap("skizze")
        Assert.Equal({Overwrite}, p.Messages)
        Dim file As String = Path.Combine(Graphics(p), "skizze.bmp")
        ' Using disposes the bitmap and releases the file before Paint writes into it again.
        Using b As New Bitmap(file)
            Assert.Equal(Color.Black.ToArgb(), b.GetPixel(50, 10).ToArgb())
        End Using
        paint.Close()

        ' The loader's root is the drilling folder, written with "\" as on the device, without its
        ' leading "\": it is read from "/", where the README starts the program.
        clsGlobals.RootFolder = p.Root.Replace("/", "\")
        ' The working directory is switched to "/" so the root-relative folder resolves there, and
        ' Finally restores it so later tests are not affected.
        Dim working As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = "/"
        Try
            gen.mnuLoad.PerformClick()
            Dim loader As MyImageLoader.Loader = Program.OpenForm(Of MyImageLoader.Loader)()
            ' Expanding the root node fills in its children, which is why it comes before the
            ' Grafik folder can be picked.
            Dim root As TreeNode = loader.TreeView1.Nodes(0)
            root.Expand()
            loader.TreeView1.SelectedNode = root.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "Grafik")
            loader.mnuLoad.PerformClick()
            paint = Program.OpenForm(Of MyPaint.Paint)()
            ' Red is picked through the colour panel's click, and a second stroke at y 30 tells
            ' the edit apart from the saved sketch.
            Raise(paint.pRed, "OnClick", EventArgs.Empty)
            Drag(paint.drawWindow, 10, 30, 100, 30)
            ' cmuItemSave writes back into the loaded file without a prompt, because the message
            ' count grows only at the next SaveBimap.
            paint.cmuItemSave.PerformClick()
            Using b As New Bitmap(file)
                ' Both the old black stroke and the new red one are present, which proves the
                ' loaded sketch was edited rather than replaced.
                Assert.Equal(Color.Black.ToArgb(), b.GetPixel(50, 10).ToArgb())
                Assert.Equal(Color.Red.ToArgb(), b.GetPixel(50, 30).ToArgb())
            End Using
            p.Answer(DialogResult.Yes)
            paint.SaveBimap("skizze")
            ' Messages accumulates over the whole test, so the second prompt makes two entries.
            Assert.Equal({Overwrite, Overwrite}, p.Messages)
        Finally
            Environment.CurrentDirectory = working
        End Try
        p.Quit()
    End Sub

    <Fact>
    Public Sub Rfid_TagReadIntoDrillingAndSampleId()
        ' The settings file is read whole so that Finally can restore it exactly.
        Dim syvar As String = Path.Combine(Program.SysFolder, "SYVAR.xml")
        Dim settings As String = File.ReadAllText(syvar)
        ' The test remembers whether /Windows existed, so that it deletes only a folder it made
        ' itself.
        Dim made As Boolean = Not Directory.Exists("/Windows")
        Directory.CreateDirectory("/Windows")
        ' The scanner library beside the assembly folder is placed as /Windows/ScanAPI.dll,
        ' replacing any copy left by an earlier run.
        File.Copy(Path.Combine(Path.GetDirectoryName(Program.SysFolder), "libScanAPI.so"), "/Windows/ScanAPI.dll", True)
        ' RFID is switched on by text replacement; if the file lacks "<RFID>No</RFID>", the
        ' settings stay unchanged.
        File.WriteAllText(syvar, settings.Replace("<RFID>No</RFID>", "<RFID>Yes</RFID>"))
        ' SCANAPI_TAG carries the tag value that the test expects back in both ID fields and in
        ' B1.xml.
        Environment.SetEnvironmentVariable("SCANAPI_TAG", "E200341201")
        Try
            Dim p As New Program("P1")
            Dim gen As FrmGenerals = p.OpenNewDrilling("B1")
            ' Pump waits at most about 10 seconds for the button to become enabled, then the
            ' assertions run regardless.
            Program.Pump(Function() gen.btnOpen.Enabled)
            gen.btnOpen.PerformClick()
            Assert.True(gen.btnScan.Enabled)
            gen.btnScan.PerformClick()
            ' If no tag arrives within Pump's limit, txtID stays empty and the equality check
            ' fails.
            Program.Pump(Function() gen.txtID.Text <> "")
            Assert.Equal("E200341201", gen.txtID.Text)

            ' From the general data form the test moves through the layer form to the sample form
            ' and adds a sample there.
            gen.btnFrmNext.PerformClick()
            Program.OpenForm(Of FrmLayer)().btnFrmNext.PerformClick()
            Dim sample As FrmSample = Program.OpenForm(Of FrmSample)()
            sample.btnSampleAdd.PerformClick()
            Program.Pump(Function() sample.btnOpen.Enabled)
            sample.btnOpen.PerformClick()
            sample.btnScan.PerformClick()
            Program.Pump(Function() sample.txtID.Text <> "")
            Assert.Equal("E200341201", sample.txtID.Text)
            ' The sample's scanned ID also ends up in the drilling file B1.xml.
            Assert.Contains("<ID>E200341201</ID>", File.ReadAllText(Path.Combine(p.Root, "P1", "B1", "B1.xml")))
            p.Quit()
        Finally
            ' Settings, library and the folder (only if it was created) are restored even when an
            ' assertion fails.
            File.WriteAllText(syvar, settings)
            File.Delete("/Windows/ScanAPI.dll")
            If made Then Directory.Delete("/Windows")
        End Try
    End Sub
End Class
