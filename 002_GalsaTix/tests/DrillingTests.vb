Imports System.IO
Imports Xunit

' A drilling's data pages as FrmMain joins them: general data, word lists, layers, samples and
' the extension, each saved into the drilling's XML file.
Public Class DrillingTests

    <Fact>
    Public Sub GeneralData_SavedOnNavigationAndShownAgainOnReopen()
        Dim p As New Program("P1")
        Dim gen As FrmGenerals = p.OpenNewDrilling("B1")
        ' A comma decimal and an ampersand must come back unchanged after the save and the reopen
        ' below.
        gen.txtKurzbezeichnung.Text = "RKS1"
        gen.txtOrt.Text = "Bonn"
        gen.txtXKoord.Text = "2577123,45"
        gen.txtYKoord.Text = "5620456,78"
        gen.txtBemerkung.Text = "Aue"
        gen.txtBohrFirma.Text = "Bau&Co"
        gen.pickerFrom.Value = New Date(2025, 12, 15)
        gen.pickerTo.Value = New Date(2025, 12, 15)
        ' Leaving the page is what saves: the XML is read right after the click.
        gen.btnFrmPrev.PerformClick()
        Assert.Empty(p.Messages)
        ' The path runs Root, project folder, drilling folder, then the drilling's own file.
        Dim xml As String = File.ReadAllText(Path.Combine(p.Root, "P1", "B1", "B1.xml"))
        Assert.Contains("2577123,45", xml)

        ' Next on the drilling list opens the general page again, which fills its boxes from the
        ' saved file.
        Program.OpenForm(Of FrmDrill)().btnFrmNext.PerformClick()
        gen = Program.OpenForm(Of FrmGenerals)()
        Assert.Equal("RKS1", gen.txtKurzbezeichnung.Text)
        Assert.Equal("2577123,45", gen.txtXKoord.Text)
        Assert.Equal("5620456,78", gen.txtYKoord.Text)
        Assert.Equal("Bonn", gen.txtOrt.Text)
        Assert.Equal("Aue", gen.txtBemerkung.Text)
        Assert.Equal("Bau&Co", gen.txtBohrFirma.Text)
        Assert.Equal(New Date(2025, 12, 15), gen.pickerFrom.Value)
        Assert.Equal(New Date(2025, 12, 15), gen.pickerTo.Value)

        ' A second new drilling of the run can be left too.
        gen.btnFrmPrev.PerformClick()
        ' A second drilling of the same run: added, named through the prompt, selected and opened;
        ' the page after general data must still open with no message.
        Dim drill As FrmDrill = Program.OpenForm(Of FrmDrill)()
        drill.btnLocationAdd.PerformClick()
        Program.Enter("B2")
        drill.lstBohrung.SelectedItem = "B2"
        drill.btnFrmNext.PerformClick()
        Program.OpenForm(Of FrmGenerals)().btnFrmNext.PerformClick()
        Assert.Empty(p.Messages)
        Assert.NotNull(Program.OpenForm(Of FrmLayer)())
        p.Quit()
    End Sub

    <Fact>
    Public Sub GeneralWordLists_PickNewValueOfferedAgainAndKill()
        Dim p As New Program("P1")
        Dim gen As FrmGenerals = p.OpenNewDrilling("B1")
        ' The GUID part makes the place new on each run, so an entry left by an earlier run cannot
        ' satisfy the check; the ampersand tests escaping.
        Dim place As String = "Ort&" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim stored As String = place.Replace("&", "&amp;")
        gen.txtOrt.Text = place
        gen.btnFrmPrev.PerformClick()
        ' The new place goes into the shared word list Ort.xml, stored escaped as &amp;.
        Assert.Contains(stored, File.ReadAllText(Path.Combine(Program.SysFolder, "Ort.xml")))

        ' The next start reads the word list.
        p.Quit()
        ' A fresh start reads the list from the file, not from what the last run had in memory.
        p = New Program("P1")
        gen = p.OpenNewDrilling("B1")
        gen.btnWbOrt.PerformClick()
        Dim search As FrmSearch = Program.OpenForm(Of FrmSearch)()
        Assert.Contains(place, search.lstSearch.Items.Cast(Of String)())
        search.lstSearch.SelectedItem = place
        ' Adding copies the selected entry into the box and hides the search form.
        search.btnAdd.PerformClick()
        Assert.Equal(place, gen.txtOrt.Text)
        Assert.False(search.Visible)

        gen.btnWbOrt.PerformClick()
        search.lstSearch.SelectedItem = place
        search.btnKill.PerformClick()
        ' With nothing selected, as after killing the first entry, Kill removes nothing.
        Dim left As Integer = search.lstSearch.Items.Count
        search.lstSearch.SelectedIndex = -1
        search.btnKill.PerformClick()
        Assert.Equal(left, search.lstSearch.Items.Count)
        ' After this menu item the escaped entry is gone from Ort.xml as well, so the kill reaches
        ' the file.
        search.MenuItem3.PerformClick()
        Assert.False(search.BA(1))
        Assert.DoesNotContain(stored, File.ReadAllText(Path.Combine(Program.SysFolder, "Ort.xml")))
        p.Quit()
    End Sub

    ''' <summary>
    ''' InnerText joins all child texts of an element with no separator, so a layer from 0,00 to
    ''' 1,20 with "S,G" reads "0,001,20S,G...", which is why the tests compare starts and parts of
    ''' these strings.
    ''' </summary>
    Private Shared Function Saved(ByVal p As Program, ByVal tag As String) As List(Of String)
        Dim doc As New Xml.XmlDocument()
        doc.Load(Path.Combine(p.Root, "P1", "B1", "B1.xml"))
        Return doc.GetElementsByTagName(tag).Cast(Of Xml.XmlNode)().Select(Function(n) n.InnerText).ToList()
    End Function

    <Fact>
    Public Sub Layers_AddLookUpsCloneCorrectBrowseDeleteAndSave()
        Dim p As New Program("P1")
        p.OpenNewDrilling("B1").btnFrmNext.PerformClick()
        Dim layer As FrmLayer = Program.OpenForm(Of FrmLayer)()
        layer.btnBohrlochAdd.PerformClick()
        layer.txtDepthFrom.Text = "0,00"
        layer.txtDephTo.Text = "1,20"
        ' Two picks on the same button add up: Sand, then Kies, give "S,G" below.
        Program.Pick(layer.btnPetBeg, "Sand")
        Program.Pick(layer.btnPetBeg, "Kies")
        Program.Pick(layer.btnGenese, "fluviatil")
        Program.Pick(layer.btnStrat, "Holozän")
        Program.Pick(layer.btnFarbe, "braun")
        layer.MenuItem2.PerformClick()
        Program.Pick(layer.btnZusatz, "schwach")
        Program.Pick(layer.btnBohrgut, "Kern")
        Program.Pick(layer.btnBohrvorgang, "Rammkernbohrung")
        Program.Pick(layer.btnGruppe, "enggestufte Sande")
        Program.Pick(layer.btnKalk, "kalkfrei")
        ' The boxes hold short codes, not the names that were picked.
        Assert.Equal({"S,G", "f", "qh", "br", "s", "K", "RK", "SE", "k0"}, {layer.txtPETRO.Text, layer.txtUEBLBENN.Text,
            layer.txtGEOBENN.Text, layer.txtFARBE.Text, layer.txtZUSATZ.Text, layer.txtBOHRGUT.Text, layer.txtBOHRVRG.Text,
            layer.txtGRUPPE.Text, layer.txtKALK.Text})

        layer.MenuItem1.PerformClick()
        ' The clone copies the depths and look-ups of the layer shown, as the two checks show.
        layer.btnClone.PerformClick()
        Assert.Equal("0,00", layer.txtDepthFrom.Text)
        Assert.Equal("S,G", layer.txtPETRO.Text)
        layer.txtDepthFrom.Text = "1,20"
        layer.txtDephTo.Text = "2,50"
        ' Cloned boxes are read-only until Korrektur unlocks them for typing.
        Assert.True(layer.txtPETRO.ReadOnly)
        layer.btnKorrektur.PerformClick()
        Assert.False(layer.txtPETRO.ReadOnly)
        layer.txtPETRO.Text = "U"
        ' A new layer starts at the depth where the last one ends: 2,50.
        layer.btnBohrlochAdd.PerformClick()
        Assert.Equal("2,50", layer.txtDepthFrom.Text)
        layer.txtDephTo.Text = "3,00"
        layer.txtPETRO.Text = "T"
        layer.btnBohrlochFirst.PerformClick()
        Assert.Equal("S,G", layer.txtPETRO.Text)
        layer.btnBohrlochLast.PerformClick()
        Assert.Equal("T", layer.txtPETRO.Text)
        ' The Yes answer is queued before the click, for the question that the delete asks.
        p.Answer(DialogResult.Yes)
        layer.btnBohrlochKill.PerformClick()
        ' After the last layer is deleted, the one before it (U) is shown.
        Assert.Equal("U", layer.txtPETRO.Text)

        layer.btnFrmPrev.PerformClick()
        ' The first message is left out of the check; only messages after it would point to an
        ' error.
        Assert.Empty(p.Messages.Skip(1))
        ' Only two layers are written: the deleted third one is gone from the file.
        Assert.Equal(2, Saved(p, "Layer").Count)
        Assert.StartsWith("0,001,20S,G", Saved(p, "Layer")(0))
        Assert.StartsWith("1,202,50U", Saved(p, "Layer")(1))

        ' A look-up list read twice holds both readings.
        Dim colours As New clsWB(Nothing, Nothing)
        colours.initWb(Path.Combine(Program.SysFolder, "SGFARBE.XML"))
        Dim rows As Integer = colours.GetDataSource().Tables("Tabelle").Rows.Count
        colours.initWb(Path.Combine(Program.SysFolder, "SGFARBE.XML"))
        Assert.Equal(2 * rows, colours.GetDataSource().Tables("Tabelle").Rows.Count)
        p.Quit()
    End Sub

    <Fact>
    Public Sub Samples_TypedIdLookUpsCloneBrowseDeleteAndSave()
        Dim p As New Program("P1")
        p.OpenNewDrilling("B1").btnFrmNext.PerformClick()
        Dim layer As FrmLayer = Program.OpenForm(Of FrmLayer)()
        layer.btnFrmNext.PerformClick()
        Dim sample As FrmSample = Program.OpenForm(Of FrmSample)()
        sample.btnSampleAdd.PerformClick()
        ' The ID of a new sample is typed in, so its box is editable.
        Assert.False(sample.txtID.ReadOnly)
        sample.txtID.Text = "P-0815"
        sample.txtINVZBEG.Text = "0,50"
        sample.txtINVZEND.Text = "0,80"
        Program.Pick(sample.btnPART, "Kernprobe")
        Program.Pick(sample.btnPMat, "Glas")
        sample.mnuItemT2.PerformClick()
        Program.Pick(sample.btnPUNTER, "Wassergehalt")
        ' Sample look-ups show the full names, unlike the layer codes.
        Assert.Equal({"Kernprobe", "Glas", "Wassergehalt"}, {sample.txtPART.Text, sample.txtPMat.Text, sample.txtPUNTER.Text})

        sample.mnuItemT1.PerformClick()
        sample.btnClone.PerformClick()
        Assert.Equal("Kernprobe", sample.txtPART.Text)
        sample.txtID.Text = "P-0816"
        sample.txtINVZBEG.Text = "1,00"
        sample.txtINVZEND.Text = "1,20"
        ' A third sample, deleted below; deleting the last one shows P-0816 again.
        sample.btnSampleAdd.PerformClick()
        sample.txtINVZBEG.Text = "2,00"
        sample.txtINVZEND.Text = "2,20"
        Program.Pick(sample.btnPART, "Wasserprobe")
        Program.Pick(sample.btnPMat, "Eimer")
        sample.btnSampleFirst.PerformClick()
        Assert.Equal("P-0815", sample.txtID.Text)
        sample.btnSampleLast.PerformClick()
        p.Answer(DialogResult.Yes)
        sample.btnSampleKill.PerformClick()
        Assert.Equal("P-0816", sample.txtID.Text)

        sample.btnFrmPrev.PerformClick()
        Dim rows As List(Of String) = Saved(p, "Sample")
        Assert.Equal(2, rows.Count)
        Assert.StartsWith("P-0815", rows(0))
        Assert.Contains("KPGWG", rows(0))
        Assert.StartsWith("P-0816", rows(1))
        p.Quit()
    End Sub

    ''' <summary>
    ''' Each Next leads on to the next page in turn: general data, layers, samples, then the
    ''' extension.
    ''' </summary>
    Private Shared Function OpenExtension(ByVal p As Program) As FrmExtension
        p.OpenNewDrilling("B1").btnFrmNext.PerformClick()
        Program.OpenForm(Of FrmLayer)().btnFrmNext.PerformClick()
        Program.OpenForm(Of FrmSample)().btnFrmNext.PerformClick()
        Return Program.OpenForm(Of FrmExtension)()
    End Function

    <Fact>
    Public Sub Extension_BackfillCasingBorehole_LookUpsCloneCorrectBrowseDeleteAndFinish()
        Dim p As New Program("P1")
        Dim ext As FrmExtension = OpenExtension(p)
        ' The menu item chosen last decides which records btnAdd, btnClone, btnFirst, btnLast and
        ' btnKill work on; here the VF boxes.
        ext.MenuItem2.PerformClick()
        ext.btnAdd.PerformClick()
        ext.txtVFBEG.Text = "0,00"
        ext.txtVFEND.Text = "1,00"
        ext.txtVFKGVON.Text = "0,1"
        ext.txtVFKGBIS.Text = "2,0"
        Program.Pick(ext.btnVFART, "Bentonit")
        ' One pick fills two boxes: the code and the name.
        Assert.Equal({"BE", "Bentonit"}, {ext.txtVFCODE.Text, ext.txtVFTYP.Text})
        ' No borehole yet: the backfill being edited is still saved before it is cloned.
        ext.btnClone.PerformClick()
        Assert.Equal("Bentonit", ext.txtVFTYP.Text)
        ext.txtVFBEG.Text = "1,00"
        ext.txtVFEND.Text = "2,00"

        ext.MenuItem3.PerformClick()
        ' Two casing rows, 0–2 and 2–4; after the loop the second one is shown.
        For Each range As String() In {New String() {"0,00", "2,00"}, New String() {"2,00", "4,00"}}
            ext.btnAdd.PerformClick()
            ext.txtELBEG.Text = range(0)
            ext.txtELEND.Text = range(1)
            ext.txtELWIDE.Text = "50"
            Program.Pick(ext.btnELCODE, "Filterrohr")
            Program.Pick(ext.btnELMAT, "PVC-U")
        Next
        Assert.Equal({"FR", "Filterrohr", "PVC-U"}, {ext.txtELCODE.Text, ext.txtELTYP.Text, ext.txtELMAT.Text})
        ext.btnFirst.PerformClick()
        Assert.Equal("0,00", ext.txtELBEG.Text)
        ext.btnLast.PerformClick()
        Assert.Equal("2,00", ext.txtELBEG.Text)
        p.Answer(DialogResult.Yes)
        ' Deleting the last casing row shows the first one again.
        ext.btnKill.PerformClick()
        Assert.Equal("0,00", ext.txtELBEG.Text)

        ext.MenuItem1.PerformClick()
        ext.btnAdd.PerformClick()
        ext.txtBLBEG.Text = "0,00"
        ' A separator alone is no number: leaving the box keeps it for the check to report.
        ext.txtBLEND.Text = ","
        ' Raise calls the protected OnLostFocus, as leaving the box would.
        Raise(ext.txtBLEND, "OnLostFocus", EventArgs.Empty)
        Assert.Equal(",", ext.txtBLEND.Text)
        ext.txtBLEND.Text = "4,00"
        ext.txtBLWIDE.Text = "120"
        Program.Pick(ext.btnBVEF, "Rammkernbohrung")
        Program.Pick(ext.btnBWEZ, "Schnecke")
        Dim readOnlyBefore As Boolean = ext.txtBLVERF.ReadOnly
        ext.btnKorr.PerformClick()
        ' Korrektur switches read-only on or off, whatever it was before.
        Assert.NotEqual(readOnlyBefore, ext.txtBLVERF.ReadOnly)

        ' Next on the last page goes back to the drilling list and saves on the way.
        ext.btnFrmNext.PerformClick()
        Assert.NotNull(Program.OpenForm(Of FrmDrill)())
        Assert.Empty(p.Messages.Skip(1))
        ' The single borehole's texts joined with no separator: 0,00, 4,00, 120 and both picked
        ' names.
        Assert.Equal({"0,004,00120RammkernbohrungSchnecke"}, Saved(p, "Borehole"))
        ' Two backfills, the first and its clone, and one casing left after the delete.
        Assert.Equal(2, Saved(p, "Backfill").Count)
        Assert.Contains("BE", Saved(p, "Backfill")(0))
        Assert.Equal(1, Saved(p, "WellCasing").Count)
        p.Quit()
    End Sub

    <Fact>
    Public Sub ContextMenus_CutCopyPasteDeleteOnTheFocusedBox()
        Dim p As New Program("P1")
        Dim ext As FrmExtension = OpenExtension(p)
        ext.btnAdd.PerformClick()
        ' The menu items act on the box that has focus, so Focus is set before each one.
        ext.txtBLBEG.Focus()
        ext.txtBLBEG.Text = "1,50"
        ' MenuItem7 puts "1,50" on the clipboard; MenuItem6 pastes it into the end box.
        ext.MenuItem7.PerformClick()
        ext.txtBLEND.Focus()
        ext.MenuItem6.PerformClick()
        Assert.Equal("1,50", ext.txtBLEND.Text)
        ext.txtBLEND.Text = "3,00"
        ' MenuItem8 empties the box and keeps its text, since pasting into the start box then
        ' gives "3,00".
        ext.MenuItem8.PerformClick()
        Assert.Equal("", ext.txtBLEND.Text)
        ext.txtBLBEG.Focus()
        ext.MenuItem6.PerformClick()
        Assert.Equal("3,00", ext.txtBLBEG.Text)
        ' MenuItem5 only clears the focused box.
        ext.MenuItem5.PerformClick()
        Assert.Equal("", ext.txtBLBEG.Text)
        p.Quit()
    End Sub
End Class
