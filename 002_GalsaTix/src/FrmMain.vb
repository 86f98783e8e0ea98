''' <summary>
''' Start form and loading screen. It creates the program's classes and forms, joins them through
''' their Init methods while the word lists load, then shows the project list. Closing it (the
''' project list's "Beenden") ends the program.
''' </summary>
Public Class FrmMain
    ''' <summary>
    ''' Set up in FrmMain_Shown and passed to most classes and forms as the shared program state.
    ''' </summary>
    Private m_globals As clsGlobals
    Private m_xmlressources As clsXmlRessources
    Private m_Bohrung As clsBohrung
    ''' <summary>
    ''' WithEvents so the three handlers below show loading progress on this form.
    ''' </summary>
    Private WithEvents m_Events As clsEvents
    Private m_gps As clsGPS
    ''' <summary>
    ''' Friend so code outside the form can reach the project list once loading is done.
    ''' </summary>
    Friend m_Projekt As FrmProjekt

    ''' <summary>
    ''' Handled on Shown instead of Load, so the form is on screen while the slow setup runs on the
    ''' UI thread.
    ''' </summary>
    Private Sub FrmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        m_globals = New clsGlobals
        m_xmlressources = New clsXmlRessources(m_globals)
        ' The word lists have to be read first: the caption and the start label come from m_M_Row.
        m_xmlressources.readXmltoDS()
        Me.Text = CStr(m_xmlressources.m_M_Row("Caption"))
        lblStart.Text = CStr(m_xmlressources.m_M_Row("lblStart"))
        ' Paints the new texts at once; without it the blocking work below would leave the window
        ' unpainted.
        Me.Refresh()

        m_Bohrung = New clsBohrung(m_globals)
        m_Events = New clsEvents
        m_gps = New clsGPS
        m_gps.initClass(m_globals)
        Dim input As New FrmInput(m_globals)
        ' Run after input, m_Bohrung and the resources exist, since initClass receives all three.
        m_globals.initClass(input, m_Bohrung, m_xmlressources)

        ' Every form is built before any InitFrm call, because the forms point at each other
        ' (generals to layer, layer to generals) and a reference handed over earlier would still
        ' be Nothing.
        Dim search As New FrmSearch(m_globals, m_xmlressources)
        Dim settings As New FrmGpsSettings
        m_Projekt = New FrmProjekt(m_globals, input)
        Dim drill As New FrmDrill(m_globals, m_Bohrung)
        Dim generals As New FrmGenerals(m_Bohrung, m_globals, m_Events, m_gps, m_xmlressources)
        Dim layer As New FrmLayer(m_Bohrung, m_globals, m_Events)
        Dim sample As New FrmSample(m_Bohrung, m_globals, m_Events)
        Dim extension As New FrmExtension(m_Bohrung, m_globals, m_Events)

        m_Bohrung.InitClass(drill, m_xmlressources)
        m_Projekt.InitFrm(Me, drill, settings, m_xmlressources)
        settings.InitForm(m_Projekt, m_globals, m_xmlressources, m_gps)
        drill.InitFrm(generals, m_Projekt, m_xmlressources)
        generals.InitFrm(layer, drill, search)
        layer.InitFrm(sample, generals, search, m_xmlressources)
        sample.InitFrm(layer, extension, search, m_xmlressources)
        extension.InitFrm(sample, drill, search, m_xmlressources)

        m_Projekt.Activated_Form("", 0)
        m_Projekt.Show()
        ' Hidden, not closed: closing this form ends the program.
        Me.Hide()
    End Sub

    Private Sub m_Events_OnProgessMain() Handles m_Events.OnProgessMain
        ' The bar stops at Maximum, so extra progress events cannot push Value out of range.
        If ProgressBar1.Value < ProgressBar1.Maximum Then ProgressBar1.Value += 1
        ' DoEvents lets the bar and the label repaint while the UI thread is busy.
        Application.DoEvents()
    End Sub

    Private Sub m_Events_ChangedText(ByVal AString As String) Handles m_Events.ChangedText
        lblLoad.Text = AString
        Application.DoEvents()
    End Sub

    Private Sub m_Events_LoadSuccesString(ByVal AString As String) Handles m_Events.LoadSuccesString
        lblLoad.Text = AString
        Application.DoEvents()
    End Sub
End Class
