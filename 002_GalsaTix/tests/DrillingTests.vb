Imports System.IO
Imports Xunit

' A drilling's data pages as FrmMain joins them: general data, word lists, layers, samples and
' the extension, each saved into the drilling's XML file.
Public Class DrillingTests

    <Fact>
    Public Sub GeneralData_SavedOnNavigationAndShownAgainOnReopen()
        Dim p As New Program("P1")
        Dim gen As FrmGenerals = p.OpenNewDrilling("B1")
        gen.txtKurzbezeichnung.Text = "RKS1"
        gen.txtOrt.Text = "Bonn"
        gen.txtXKoord.Text = "2577123,45"
        gen.txtYKoord.Text = "5620456,78"
        gen.txtBemerkung.Text = "Aue"
        gen.btnFrmPrev.PerformClick()
        Assert.Empty(p.Messages)
        Dim xml As String = File.ReadAllText(Path.Combine(p.Root, "P1", "B1", "B1.xml"))
        Assert.Contains("2577123,45", xml)

        Program.OpenForm(Of FrmDrill)().btnFrmNext.PerformClick()
        gen = Program.OpenForm(Of FrmGenerals)()
        Assert.Equal("RKS1", gen.txtKurzbezeichnung.Text)
        Assert.Equal("2577123,45", gen.txtXKoord.Text)
        Assert.Equal("5620456,78", gen.txtYKoord.Text)
        Assert.Equal("Bonn", gen.txtOrt.Text)
        Assert.Equal("Aue", gen.txtBemerkung.Text)
        p.Quit()
    End Sub

    <Fact>
    Public Sub GeneralWordLists_PickNewValueOfferedAgainAndKill()
        Dim p As New Program("P1")
        Dim gen As FrmGenerals = p.OpenNewDrilling("B1")
        Dim place As String = "Ort" & Guid.NewGuid().ToString("N").Substring(0, 6)
        gen.txtOrt.Text = place
        gen.btnFrmPrev.PerformClick()
        Assert.Contains(place, File.ReadAllText(Path.Combine(Program.SysFolder, "Ort.xml")))

        Program.OpenForm(Of FrmDrill)().btnFrmNext.PerformClick()
        gen = Program.OpenForm(Of FrmGenerals)()
        gen.txtOrt.Text = String.Empty
        gen.btnWbOrt.PerformClick()
        Dim search As FrmSearch = Program.OpenForm(Of FrmSearch)()
        Assert.Contains(place, search.lstSearch.Items.Cast(Of String)())
        search.lstSearch.SelectedItem = place
        search.btnAdd.PerformClick()
        Assert.Equal(place, gen.txtOrt.Text)
        Assert.False(search.Visible)

        gen.btnWbOrt.PerformClick()
        search.lstSearch.SelectedItem = place
        search.btnKill.PerformClick()
        search.MenuItem3.PerformClick()
        Assert.False(search.BA(1))
        Assert.DoesNotContain(place, File.ReadAllText(Path.Combine(Program.SysFolder, "Ort.xml")))
        p.Quit()
    End Sub
End Class
