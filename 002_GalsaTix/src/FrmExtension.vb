' Lets the user page through, add, clone, delete and edit three lists of records held by a
' clsBohrung (m_Borholes, m_Backfillings and m_Installations), each shown on its own panel.
' InitFrm must run first: it loads the five clsWB dictionaries and the resource texts, and
' InitData then resets the three record indices and shows panel 1. Every action that leaves the
' current record (paging, switching panel, adding, cloning) first runs CheckDataFromForm and then
' GetDataFromForm. Invalid input therefore blocks the action, while valid input is copied back
' into the record and written to XML if it changed. m_ActivePanel selects the list, index and text
' boxes each shared method works on, and setControls recomputes which controls are enabled after
' each of these actions.
Option Strict Off
Option Explicit On

Public Class FrmExtension
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Passed in by the caller and shared with it; InitFrm reports its loading progress through
    ''' ProgressTask, TextChanged and LoadSucces on this object.
    ''' </summary>
    Private WithEvents m_Events As clsEvents

    Private m_globals As clsGlobals

    ''' <summary>
    ''' Owns the three record lists this form edits; writeDataToXml on it persists every change made
    ''' here.
    ''' </summary>
    Private m_Bohrung As clsBohrung
    ''' <summary>
    ''' One number-input helper serves every numeric box, so its Decimale setting changes with each
    ''' LostFocus handler and must be set before each BuildFormatString call.
    ''' </summary>
    Private m_NumValue As clsNumValueInput
    Private m_xmlressources As clsXmlRessources
    ''' <summary>
    ''' Shared lookup form; each lookup button reconfigures it for one dictionary and one or two
    ''' target text boxes before showing it.
    ''' </summary>
    Private m_Search As FrmSearch
    ''' <summary>
    ''' Target of Navigate(6); receives Activated_Form before it is shown.
    ''' </summary>
    Private m_Next As FrmDrill
    ''' <summary>
    ''' Target of Navigate(5); its InitData runs before it is shown.
    ''' </summary>
    Private m_Prev As FrmSample

    ''' <summary>
    ''' One dictionary per lookup button, each loaded once from its XML file in InitFrm and reused
    ''' for every later search.
    ''' </summary>
    Private m_wbASBBLVER As clsWB
    Private m_wbASBBLWEZ As clsWB
    Private m_wbASBVERF As clsWB
    Private m_wbASBROEB As clsWB
    Private m_wbASBRTMAT As clsWB

    Private MsgCaption As String
    Private FrmCaption As String
    ''' <summary>
    ''' 1, 2 or 3, naming the visible panel and so the list, index and text boxes that the shared
    ''' methods use; it stays 0 until the first NavigatePanel call, and while it is 0 those methods
    ''' skip all three branches.
    ''' </summary>
    Private m_ActivePanel As Integer

    ''' <summary>
    ''' Zero-based positions of the shown record in each of the three lists; each list keeps its own
    ''' position, so switching panels returns to the record last shown there.
    ''' </summary>
    Private m_intBorhole As Integer
    Private m_intBackfilling As Integer
    Private m_intInstallation As Integer

    ''' <summary>
    ''' Correction mode toggled by btnKorr; while True the lookup-filled boxes of the active panel
    ''' can be typed into. setControls resets it to False after each action.
    ''' </summary>
    Private m_korr As Boolean = False

    ''' <summary>
    ''' Only stores the shared objects; the dictionaries, the resources and the neighbouring forms
    ''' come later through InitFrm.
    ''' </summary>
    Public Sub New(ByVal bohrung As clsBohrung, ByVal globals As clsGlobals, ByVal events As clsEvents)

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich
        InitializeComponent()

        ' Menu texts stay empty until InitFrm reads them from the resources.
        MenuItem1.Text = String.Empty
        MenuItem2.Text = String.Empty
        MenuItem3.Text = String.Empty
        m_Bohrung = bohrung
        m_globals = globals
        m_Events = events
    End Sub

    ''' <summary>
    ''' Must run before InitData or any event handler, because the handlers read m_xmlressources and
    ''' the dictionaries. With Option Strict Off, the three Form arguments are converted to
    ''' FrmSample, FrmDrill and FrmSearch at run time, and an argument of another type throws
    ''' InvalidCastException here.
    ''' </summary>
    Public Sub InitFrm(ByVal PrevForm As System.Windows.Forms.Form, ByVal NextForm As System.Windows.Forms.Form, ByVal searchForm As System.Windows.Forms.Form, ByVal xmlressources As clsXmlRessources)

        m_Prev = PrevForm
        m_Next = NextForm
        m_Search = searchForm
        m_xmlressources = xmlressources
        ' Created here, not in the constructor, so the KeyPress and LostFocus handlers depend on
        ' InitFrm having run.
        m_NumValue = New clsNumValueInput


        ' Each of the five dictionaries is built the same way: create it, load its XML from
        ' clsGlobals.SysFolder, then advance the caller's progress and report the file name, in
        ' this fixed order.
        m_wbASBBLVER = New clsWB(m_Events, m_globals)
        m_wbASBBLVER.initWb(clsGlobals.SysFolder & "ASBBLVER.XML")
        m_Events.ProgressTask()
        m_Events.TextChanged("ASBBLVER.XML")

        m_wbASBBLWEZ = New clsWB(m_Events, m_globals)
        m_wbASBBLWEZ.initWb(clsGlobals.SysFolder & "ASBBLWEZ.XML")
        m_Events.ProgressTask()
        m_Events.TextChanged("ASBBLWEZ.XML")

        m_wbASBVERF = New clsWB(m_Events, m_globals)
        m_wbASBVERF.initWb(clsGlobals.SysFolder & "ASBVERF.XML")
        m_Events.ProgressTask()
        m_Events.TextChanged("ASBVERF.XML")

        m_wbASBROEB = New clsWB(m_Events, m_globals)
        m_wbASBROEB.initWb(clsGlobals.SysFolder & "ASBROEB.XML")
        m_Events.ProgressTask()
        m_Events.TextChanged("ASBROEB.XML")

        m_wbASBRTMAT = New clsWB(m_Events, m_globals)
        m_wbASBRTMAT.initWb(clsGlobals.SysFolder & "ASBRTMAT.XML")
        m_Events.ProgressTask()
        m_Events.TextChanged("ASBRTMAT.XML")

        ' Reported only after all five loads return, so a load that throws skips this message and
        ' the rest of InitFrm.
        m_Events.LoadSucces("Alle Wörterbücher wurden erfolgreich geladen")
        ' Blocks the calling thread for five seconds before the form texts are filled in.
        System.Threading.Thread.Sleep(5000)

        ' FrmCaption and MsgCaption are kept in fields: FrmCaption becomes the window title and
        ' MsgCaption is the title of every message box on this form.
        FrmCaption = m_xmlressources.m_A_Row.Item("Caption")
        MsgCaption = m_xmlressources.m_C_Row.Item("MsgCaption")
        btnAdd.Text = m_xmlressources.m_A_Row.Item("btnAdd")
        btnKill.Text = m_xmlressources.m_A_Row.Item("btnkill")
        btnClone.Text = m_xmlressources.m_A_Row.Item("btnClone")
        btnKorr.Text = m_xmlressources.m_A_Row.Item("btnKorr")

        Me.Text = FrmCaption

        ' The three panels take the form's background colour so they blend into it.
        Panel1.BackColor = Me.BackColor
        Panel2.BackColor = Me.BackColor
        Panel3.BackColor = Me.BackColor

        ' Sets the plain menu texts; NavigatePanel later wraps the active panel's item in
        ' brackets.
        MenuItem1.Text = m_xmlressources.m_A_Row.Item("mnu1")
        MenuItem2.Text = m_xmlressources.m_A_Row.Item("mnu2")
        MenuItem3.Text = m_xmlressources.m_A_Row.Item("mnu3")

        lbl2.Text = m_xmlressources.m_A_Row.Item("lbl2")
        lbl3.Text = m_xmlressources.m_A_Row.Item("lbl3")
        lbl4.Text = m_xmlressources.m_A_Row.Item("lbl4")

        lbl5.Text = m_xmlressources.m_A_Row.Item("lbl5")
        lbl6.Text = m_xmlressources.m_A_Row.Item("lbl6")

        lbl7.Text = m_xmlressources.m_A_Row.Item("lbl7")
        lbl8.Text = m_xmlressources.m_A_Row.Item("lbl8")
        lbl9.Text = m_xmlressources.m_A_Row.Item("lbl9")
        lbl10.Text = m_xmlressources.m_A_Row.Item("lbl10")
        lbl11.Text = m_xmlressources.m_A_Row.Item("lbl11")
        lbl12.Text = m_xmlressources.m_A_Row.Item("lbl12")


        lbl13.Text = m_xmlressources.m_A_Row.Item("lbl13")
        lbl14.Text = m_xmlressources.m_A_Row.Item("lbl14")
        lbl15.Text = m_xmlressources.m_A_Row.Item("lbl15")
        lbl16.Text = m_xmlressources.m_A_Row.Item("lbl16")
        lbl17.Text = m_xmlressources.m_A_Row.Item("lbl17")
        lbl18.Text = m_xmlressources.m_A_Row.Item("lbl18")
        lbl19.Text = m_xmlressources.m_A_Row.Item("lbl19")
    End Sub

    ''' <summary>
    ''' Resets all three indices to 0, blanks every box on the panels and shows panel 1 with its
    ''' first record, so it can be called again for a new clsBohrung state.
    ''' </summary>
    Public Sub InitData()
        m_intBorhole = 0
        m_intBackfilling = 0
        m_intInstallation = 0

        ' Clears all three panels, so no text from a record shown earlier stays in a list that is
        ' now empty.
        clearControls(Panel1)
        clearControls(Panel2)
        clearControls(Panel3)

        ' On the first call m_ActivePanel is still 0 and FillControls fills nothing here;
        ' NavigatePanel(1) below fills panel 1 after it sets the panel.
        If m_Bohrung.m_Borholes.GetCount > 0 Then
            FillControls(m_intBorhole)
        End If

        ' With m_ActivePanel at 0, the validation inside NavigatePanel passes without checking any
        ' field, so the switch to panel 1 cannot be blocked on the first call.
        NavigatePanel(1)
    End Sub

    ''' <summary>
    ''' Builds the position text for lbl1, the resource text "record" followed by "index+1 / count".
    ''' For example, index 1 in a list of 4 gives "record 2 / 4". An empty list gives the lbl1
    ''' resource text, and with m_ActivePanel outside 1..3 no branch returns a value, so the result
    ''' is Nothing.
    ''' </summary>
    Private Function GetLblOneText() As Object

        If m_ActivePanel = 1 Then

            If m_Bohrung.m_Borholes.GetCount > 0 Then
                Return m_xmlressources.m_A_Row.Item("record") + " " + (m_intBorhole + 1).ToString + " / " + m_Bohrung.m_Borholes.GetCount.ToString
            Else
                Return m_xmlressources.m_A_Row.Item("lbl1")
            End If
        End If

        If m_ActivePanel = 2 Then
            If m_Bohrung.m_Backfillings.GetCount > 0 Then
                Return m_xmlressources.m_A_Row.Item("record") + " " + (m_intBackfilling + 1).ToString + " / " + m_Bohrung.m_Backfillings.GetCount.ToString
            Else
                Return m_xmlressources.m_A_Row.Item("lbl1")
            End If
        End If

        If m_ActivePanel = 3 Then
            If m_Bohrung.m_Installations.GetCount > 0 Then
                Return m_xmlressources.m_A_Row.Item("record") + " " + (m_intInstallation + 1).ToString + " / " + m_Bohrung.m_Installations.GetCount.ToString
            Else
                Return m_xmlressources.m_A_Row.Item("lbl1")
            End If
        End If
    End Function

    ''' <summary>
    ''' Adds an empty record to the active list and makes it current. If the list already has
    ''' records, the shown one is validated and saved first, and failed validation cancels the add.
    ''' For example, with 2 records the new one sits at index 2 and lbl1 shows 3 / 3.
    ''' </summary>
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        If m_ActivePanel = 1 Then
            ' An empty list has no shown record to save, so validation is skipped and the first
            ' record can always be added.
            If m_Bohrung.m_Borholes.GetCount > 0 Then
                If Not CheckDataFromForm() Then Exit Sub
                GetDataFromForm()
            End If
            clearControls(Panel1)
            ' The new record is added with no values; its boxes were just cleared and are filled
            ' by the user.
            Dim borid As New clsBorhole
            m_Bohrung.m_Borholes.AddBorhole(borid)
            m_intBorhole = m_Bohrung.m_Borholes.GetCount - 1
        End If

        If m_ActivePanel = 2 Then
            If m_Bohrung.m_Backfillings.GetCount > 0 Then
                If Not CheckDataFromForm() Then Exit Sub
                GetDataFromForm()
            End If
            clearControls(Panel2)
            Dim backid As New clsBackfilling
            m_Bohrung.m_Backfillings.AddBackfilling(backid)
            m_intBackfilling = m_Bohrung.m_Backfillings.GetCount - 1
        End If

        If m_ActivePanel = 3 Then
            If m_Bohrung.m_Installations.GetCount > 0 Then
                If Not CheckDataFromForm() Then Exit Sub
                GetDataFromForm()
            End If
            clearControls(Panel3)
            Dim instid As New clsInstallation
            m_Bohrung.m_Installations.AddInstallation(instid)
            m_intInstallation = m_Bohrung.m_Installations.GetCount - 1
        End If

        ' The label and control states are refreshed after the index changes, so
        ' First/Prev/Next/Last match the new last position.
        lbl1.Text = GetLblOneText()
        setControls()

        If m_ActivePanel = 1 Then
            txtBLBEG.Focus()
        ElseIf m_ActivePanel = 2 Then
            txtVFBEG.Focus()
        ElseIf m_ActivePanel = 3 Then
            txtELBEG.Focus()
        End If

        ' Re-enabled here because the lookup buttons disable InputPanel1 while the search form is
        ' open.
        InputPanel1.Enabled = True


        Exit Sub
    End Sub

    ''' <summary>
    ''' Asks for confirmation, deletes the current record of the active list and shows its
    ''' neighbour. When the list becomes empty, the panel is blanked and Msg6 is shown. The result
    ''' is written to XML even when the user answers No.
    ''' </summary>
    Private Sub btnKill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKill.Click
        Dim Buttons As Integer
        Dim Msg As String
        Dim DialogResult As System.Windows.Forms.DialogResult


        ' 4 is MessageBoxButtons.YesNo, cast below, so only Yes carries on with the delete.
        Buttons = 4      ' display YES and NO button.

        If m_ActivePanel = 1 Then

            ' The prompt uses the 1-based record number, e.g. index 0 shows as record 1.
            Msg = m_xmlressources.m_A_Row("Msg4") + " " + (m_intBorhole + 1).ToString + " " + m_xmlressources.m_A_Row("Msg5")
            DialogResult = MessageBox.Show(Msg, MsgCaption, CType(Buttons, MessageBoxButtons), MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

            If DialogResult = System.Windows.Forms.DialogResult.Yes Then

                If m_Bohrung.m_Borholes.GetCount > 0 Then
                    m_Bohrung.m_Borholes.DelBorhole(m_intBorhole)
                    ' The index moves back one unless it is already 0. Deleting index 2 of 3
                    ' leaves index 1. Deleting index 0 keeps 0, and whatever record now sits at
                    ' position 0 is shown.
                    If m_intBorhole > 0 Then
                        m_intBorhole -= 1
                    End If
                    FillControls(m_intBorhole)
                End If

                ' Checked after the deletion, so it fires when the last remaining record was
                ' removed and the panel must not keep its text.
                If m_Bohrung.m_Borholes.GetCount = 0 Then
                    clearControls(Panel1)
                    MessageBox.Show(m_xmlressources.m_A_Row("Msg6"), MsgCaption, 0, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If

            End If
        End If


        If m_ActivePanel = 2 Then

            Msg = m_xmlressources.m_A_Row("Msg4") + " " + (m_intBackfilling + 1).ToString + " " + m_xmlressources.m_A_Row("Msg5")
            DialogResult = MessageBox.Show(Msg, MsgCaption, CType(Buttons, MessageBoxButtons), MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

            If DialogResult = System.Windows.Forms.DialogResult.Yes Then
                If m_Bohrung.m_Backfillings.GetCount > 0 Then
                    m_Bohrung.m_Backfillings.DelBackfilling(m_intBackfilling)
                    If m_intBackfilling > 0 Then
                        m_intBackfilling -= 1
                    End If
                    FillControls(m_intBackfilling)
                End If

                If m_Bohrung.m_Backfillings.GetCount = 0 Then
                    clearControls(Panel2)
                    MessageBox.Show(m_xmlressources.m_A_Row("Msg6"), MsgCaption, 0, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If

            End If
        End If


        If m_ActivePanel = 3 Then

            Msg = m_xmlressources.m_A_Row("Msg4") + " " + (m_intInstallation + 1).ToString + " " + m_xmlressources.m_A_Row("Msg5")
            DialogResult = MessageBox.Show(Msg, MsgCaption, CType(Buttons, MessageBoxButtons), MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

            If DialogResult = System.Windows.Forms.DialogResult.Yes Then
                If m_Bohrung.m_Installations.GetCount > 0 Then
                    m_Bohrung.m_Installations.DelInstallation(m_intInstallation)
                    If m_intInstallation > 0 Then
                        m_intInstallation -= 1
                    End If
                    FillControls(m_intInstallation)
                End If

                If m_Bohrung.m_Installations.GetCount = 0 Then
                    clearControls(Panel3)
                    MessageBox.Show(m_xmlressources.m_A_Row("Msg6"), MsgCaption, 0, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                End If

            End If
        End If
        ' Runs for every outcome of the dialog; changes made by the delete are persisted
        ' immediately, not on the next navigation.
        m_Bohrung.writeDataToXml()

        lbl1.Text = GetLblOneText()
        setControls()

        Exit Sub
    End Sub

    ''' <summary>
    ''' Saves the shown record, then adds a copy of it as a new last record with its start and end
    ''' values set to "0,00". Failed validation cancels the clone, just as with add and navigation.
    ''' </summary>
    Private Sub btnClone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClone.Click
        Dim borhole As clsBorhole
        Dim borid As Integer
        Dim backfilling As clsBackfilling
        Dim backid As Integer
        Dim installation As clsInstallation
        Dim instid As Integer

        ' Validates and saves the current record only when the active list has records, so the
        ' copy below starts from the values just typed.
        If (m_ActivePanel = 1 And m_Bohrung.m_Borholes.GetCount > 0) Or (m_ActivePanel = 2 And m_Bohrung.m_Backfillings.GetCount > 0) _
            Or (m_ActivePanel = 3 And m_Bohrung.m_Installations.GetCount > 0) Then
            If Not CheckDataFromForm() Then Exit Sub
            GetDataFromForm()
        End If

        If m_ActivePanel = 1 Then
            clearControls(Panel1)
            borhole = New clsBorhole
            ' Refreshes the source's copy list from the record just saved; the loop then copies it
            ' value by value into the new record.
            m_Bohrung.m_Borholes.GetBorhole(m_intBorhole).MakeCopyFromBorhole()
            For borid = 0 To m_Bohrung.m_Borholes.GetBorhole(m_intBorhole).m_borholecopy.Count - 1
                borhole.m_borhole.Add(m_Bohrung.m_Borholes.GetBorhole(m_intBorhole).m_borholecopy.Item(borid))
            Next
            ' Positions 0 and 1 of a borhole are the values shown in txtBLBEG and txtBLEND (see
            ' FillControls), so the clone starts with both set to "0,00" and focus goes to
            ' txtBLBEG for new input.
            borhole.m_borhole(0) = "0,00"
            borhole.m_borhole(1) = "0,00"
            m_Bohrung.m_Borholes.AddBorhole(borhole)
            m_intBorhole = m_Bohrung.m_Borholes.GetCount - 1

            lbl1.Text = GetLblOneText()
            FillControls(m_intBorhole)
            txtBLBEG.Focus()
            txtBLBEG.SelectAll()

        End If


        ' Backfilling and installation records keep a code at position 0, so their start and end
        ' values are at positions 1 and 2, the ones reset below.
        If m_ActivePanel = 2 Then
            clearControls(Panel2)
            backfilling = New clsBackfilling
            m_Bohrung.m_Backfillings.GetBackfilling(m_intBackfilling).MakeCopyFromBackfilling()
            For backid = 0 To m_Bohrung.m_Backfillings.GetBackfilling(m_intBackfilling).m_backfillingcopy.Count - 1
                backfilling.m_backfilling.Add(m_Bohrung.m_Backfillings.GetBackfilling(m_intBackfilling).m_backfillingcopy.Item(backid))
            Next
            backfilling.m_backfilling(1) = "0,00"
            backfilling.m_backfilling(2) = "0,00"
            m_Bohrung.m_Backfillings.AddBackfilling(backfilling)
            m_intBackfilling = m_Bohrung.m_Backfillings.GetCount - 1

            lbl1.Text = GetLblOneText()
            FillControls(m_intBackfilling)
            txtVFBEG.Focus()
            txtVFBEG.SelectAll()

        End If


        ' The same clone steps for installations; positions 1 and 2 match txtELBEG and txtELEND in
        ' FillControls.
        If m_ActivePanel = 3 Then
            clearControls(Panel3)
            installation = New clsInstallation
            m_Bohrung.m_Installations.GetInstallation(m_intInstallation).MakeCopyFromInstallation()
            For instid = 0 To m_Bohrung.m_Installations.GetInstallation(m_intInstallation).m_Installationcopy.Count - 1
                installation.m_Installation.Add(m_Bohrung.m_Installations.GetInstallation(m_intInstallation).m_Installationcopy.Item(instid))
            Next
            installation.m_Installation(1) = "0,00"
            installation.m_Installation(2) = "0,00"
            m_Bohrung.m_Installations.AddInstallation(installation)
            m_intInstallation = m_Bohrung.m_Installations.GetCount - 1

            lbl1.Text = GetLblOneText()
            FillControls(m_intInstallation)
            txtELBEG.Focus()
            txtELBEG.SelectAll()


        End If

        InputPanel1.Enabled = True

        setControls()
    End Sub

    ''' <summary>
    ''' Flips correction mode and applies it to the active panel's lookup-filled boxes.
    ''' </summary>
    Private Sub btnKorr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKorr.Click
        If m_korr = False Then
            m_korr = True
        ElseIf m_korr = True Then
            m_korr = False
        End If

        enableKorrektur()
    End Sub

    ''' <summary>
    ''' Unlocks or locks only the boxes of the active panel: txtBLVERF and txtBLWERK on panel 1,
    ''' txtVFCODE on panel 2, txtELCODE and txtELMAT on panel 3. A red btnKorr marks that correction
    ''' mode is on.
    ''' </summary>
    Private Sub enableKorrektur()
        If m_korr = False Then
            If m_ActivePanel = 1 Then : txtBLVERF.ReadOnly = True : txtBLWERK.ReadOnly = True : End If
            If m_ActivePanel = 2 Then : txtVFCODE.ReadOnly = True : End If
            If m_ActivePanel = 3 Then : txtELCODE.ReadOnly = True : txtELMAT.ReadOnly = True : End If
            btnKorr.BackColor = SystemColors.Control
        End If

        If m_korr = True Then
            If m_ActivePanel = 1 Then : txtBLVERF.ReadOnly = False : txtBLWERK.ReadOnly = False : End If
            If m_ActivePanel = 2 Then : txtVFCODE.ReadOnly = False : End If
            If m_ActivePanel = 3 Then : txtELCODE.ReadOnly = False : txtELMAT.ReadOnly = False : End If
            btnKorr.BackColor = Color.Red
        End If

    End Sub

    ''' <summary>
    ''' Copies the record at Index of the active list into that panel's boxes, position by position,
    ''' and then lets the record take its copy via MakeCopyFrom…. GetDataFromForm writes back in the
    ''' same position order, so both methods must change together.
    ''' </summary>
    Private Sub FillControls(ByVal Index As Integer)
        Dim borholes As clsBorholes
        Dim backfillings As clsBackfillings
        Dim installations As clsInstallations

        If m_ActivePanel = 1 Then
            borholes = m_Bohrung.m_Borholes
            If borholes.GetCount > 0 Then
                ' Positions 0..4 map to txtBLBEG, txtBLEND, txtBLWIDE, txtBLVERF and txtBLWERK.
                txtBLBEG.Text = borholes.GetBorhole(Index).m_borhole.Item(0)
                txtBLEND.Text = borholes.GetBorhole(Index).m_borhole.Item(1)
                txtBLWIDE.Text = borholes.GetBorhole(Index).m_borhole.Item(2)
                txtBLVERF.Text = borholes.GetBorhole(Index).m_borhole.Item(3)
                txtBLWERK.Text = borholes.GetBorhole(Index).m_borhole.Item(4)

                ' The copy is taken each time a record is shown, and the IsBorholeDifferent call
                ' in GetDataFromForm is made against this state.
                borholes.GetBorhole(Index).MakeCopyFromBorhole()

            End If
            borholes = Nothing
        End If

        If m_ActivePanel = 2 Then
            backfillings = m_Bohrung.m_Backfillings
            If backfillings.GetCount > 0 Then
                ' Positions 0..5 map to txtVFCODE, txtVFBEG, txtVFEND, txtVFTYP, txtVFKGVON and
                ' txtVFKGBIS.
                txtVFCODE.Text = backfillings.GetBackfilling(Index).m_backfilling.Item(0)
                txtVFBEG.Text = backfillings.GetBackfilling(Index).m_backfilling.Item(1)
                txtVFEND.Text = backfillings.GetBackfilling(Index).m_backfilling.Item(2)
                txtVFTYP.Text = backfillings.GetBackfilling(Index).m_backfilling.Item(3)
                txtVFKGVON.Text = backfillings.GetBackfilling(Index).m_backfilling.Item(4)
                txtVFKGBIS.Text = backfillings.GetBackfilling(Index).m_backfilling.Item(5)

                backfillings.GetBackfilling(Index).MakeCopyFromBackfilling()

            End If
            backfillings = Nothing
        End If

        If m_ActivePanel = 3 Then
            installations = m_Bohrung.m_Installations
            If installations.GetCount > 0 Then
                ' Positions 0..6 map to txtELCODE, txtELBEG, txtELEND, txtELWIDE, txtELTHICKN,
                ' txtELTYP and txtELMAT.
                txtELCODE.Text = installations.GetInstallation(Index).m_Installation.Item(0)
                txtELBEG.Text = installations.GetInstallation(Index).m_Installation.Item(1)
                txtELEND.Text = installations.GetInstallation(Index).m_Installation.Item(2)
                txtELWIDE.Text = installations.GetInstallation(Index).m_Installation.Item(3)
                txtELTHICKN.Text = installations.GetInstallation(Index).m_Installation.Item(4)
                txtELTYP.Text = installations.GetInstallation(Index).m_Installation.Item(5)
                txtELMAT.Text = installations.GetInstallation(Index).m_Installation.Item(6)

                installations.GetInstallation(Index).MakeCopyFromInstallation()
            End If
            installations = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Blanks only the text boxes placed directly on the panel; controls of other types and boxes
    ''' nested in child containers keep their content.
    ''' </summary>
    Public Sub clearControls(ByVal Control As System.Windows.Forms.Panel)
        Dim x As System.Windows.Forms.Control

        For Each x In Control.Controls
            If TypeOf x Is System.Windows.Forms.TextBox Then
                x.Text = String.Empty
            End If
        Next
        Exit Sub
    End Sub

    ''' <summary>
    ''' Replaces the current record's values with the active panel's box texts in FillControls order
    ''' and writes the whole clsBohrung to XML only when the record reports a difference. Callers
    ''' run CheckDataFromForm first, so only validated text is stored.
    ''' </summary>
    Private Sub GetDataFromForm()
        Dim borholes As clsBorholes
        Dim backfillings As clsBackfillings
        Dim installations As clsInstallations

        If m_ActivePanel = 1 Then
            borholes = m_Bohrung.m_Borholes
            If m_Bohrung.m_Borholes.GetCount > 0 Then

                ' The list is cleared and rebuilt, so the record always ends with exactly the
                ' number of values this panel shows.
                borholes.GetBorhole(m_intBorhole).m_borhole.Clear()
                borholes.GetBorhole(m_intBorhole).m_borhole.Add(txtBLBEG.Text)
                borholes.GetBorhole(m_intBorhole).m_borhole.Add(txtBLEND.Text)
                borholes.GetBorhole(m_intBorhole).m_borhole.Add(txtBLWIDE.Text)
                borholes.GetBorhole(m_intBorhole).m_borhole.Add(txtBLVERF.Text)
                borholes.GetBorhole(m_intBorhole).m_borhole.Add(txtBLWERK.Text)

                ' No XML write happens when nothing changed, so paging through records without
                ' editing does not rewrite the file.
                If borholes.GetBorhole(m_intBorhole).IsBorholeDifferent() Then
                    m_Bohrung.writeDataToXml()
                End If


            End If
            borholes = Nothing
        End If

        If m_ActivePanel = 2 Then
            backfillings = m_Bohrung.m_Backfillings
            If m_Bohrung.m_Backfillings.GetCount > 0 Then

                ' Six values in the order code, start, end, type, then txtVFKGVON and txtVFKGBIS.
                backfillings.GetBackfilling(m_intBackfilling).m_backfilling.Clear()
                backfillings.GetBackfilling(m_intBackfilling).m_backfilling.Add(txtVFCODE.Text)
                backfillings.GetBackfilling(m_intBackfilling).m_backfilling.Add(txtVFBEG.Text)
                backfillings.GetBackfilling(m_intBackfilling).m_backfilling.Add(txtVFEND.Text)
                backfillings.GetBackfilling(m_intBackfilling).m_backfilling.Add(txtVFTYP.Text)
                backfillings.GetBackfilling(m_intBackfilling).m_backfilling.Add(txtVFKGVON.Text)
                backfillings.GetBackfilling(m_intBackfilling).m_backfilling.Add(txtVFKGBIS.Text)

                If backfillings.GetBackfilling(m_intBackfilling).IsBackfillingDifferent() Then
                    m_Bohrung.writeDataToXml()
                End If

            End If
            backfillings = Nothing
        End If

        If m_ActivePanel = 3 Then
            installations = m_Bohrung.m_Installations
            If m_Bohrung.m_Installations.GetCount > 0 Then

                ' Seven values in the order code, start, end, txtELWIDE, txtELTHICKN, type,
                ' txtELMAT.
                installations.GetInstallation(m_intInstallation).m_Installation.Clear()
                installations.GetInstallation(m_intInstallation).m_Installation.Add(txtELCODE.Text)
                installations.GetInstallation(m_intInstallation).m_Installation.Add(txtELBEG.Text)
                installations.GetInstallation(m_intInstallation).m_Installation.Add(txtELEND.Text)
                installations.GetInstallation(m_intInstallation).m_Installation.Add(txtELWIDE.Text)
                installations.GetInstallation(m_intInstallation).m_Installation.Add(txtELTHICKN.Text)
                installations.GetInstallation(m_intInstallation).m_Installation.Add(txtELTYP.Text)
                installations.GetInstallation(m_intInstallation).m_Installation.Add(txtELMAT.Text)

                If installations.GetInstallation(m_intInstallation).IsInstallationDifferent() Then
                    m_Bohrung.writeDataToXml()
                End If

            End If
            installations = Nothing
        End If

        Exit Sub
    End Sub

    ''' <summary>
    ''' Directions 5 and 6 also save the current record first, then leave for the previous or next
    ''' form.
    ''' </summary>
    Private Sub btnFrmPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFrmPrev.Click
        Navigate(5)
    End Sub

    Private Sub btnFrmNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFrmNext.Click
        Navigate(6)
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Navigate(1)
    End Sub

    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrev.Click
        Navigate(2)
    End Sub

    Private Sub btnFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFirst.Click
        Navigate(3)
    End Sub

    Private Sub btnLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLast.Click
        Navigate(4)
    End Sub

    ''' <summary>
    ''' Direction codes: 1 next, 2 previous, 3 first, 4 last, 5 previous form, 6 next form. The
    ''' current record is validated and saved before any move, and failed validation stops
    ''' everything, including leaving the form.
    ''' </summary>
    Private Sub Navigate(ByVal direction As Integer)

        If m_ActivePanel = 1 Then
            If m_Bohrung.m_Borholes.GetCount > 0 Then
                If Not CheckDataFromForm() Then Exit Sub
                GetDataFromForm()
            End If

            ' Next stops at the last index. For example, with 3 records and index 2, the index
            ' stays 2.
            If direction = 1 Then
                If m_intBorhole < m_Bohrung.m_Borholes.GetCount - 1 Then
                    m_intBorhole += 1
                End If
            End If

            If direction = 2 Then
                If m_intBorhole > 0 Then
                    m_intBorhole -= 1
                End If
            End If

            If direction = 3 Then
                m_intBorhole = 0
            End If

            ' Last jumps to count-1 only when not already there; on an empty list count-1 is -1,
            ' the condition fails and the index stays 0.
            If direction = 4 Then
                If m_intBorhole < m_Bohrung.m_Borholes.GetCount - 1 Then
                    m_intBorhole = m_Bohrung.m_Borholes.GetCount - 1
                End If
            End If

            FillControls(m_intBorhole)
        End If

        If m_ActivePanel = 2 Then
            If m_Bohrung.m_Backfillings.GetCount > 0 Then
                If Not CheckDataFromForm() Then Exit Sub
                GetDataFromForm()
            End If

            If direction = 1 Then
                If m_intBackfilling < m_Bohrung.m_Backfillings.GetCount - 1 Then
                    m_intBackfilling += 1
                End If
            End If

            If direction = 2 Then
                If m_intBackfilling > 0 Then
                    m_intBackfilling -= 1
                End If
            End If

            If direction = 3 Then
                m_intBackfilling = 0
            End If

            If direction = 4 Then
                If m_intBackfilling < m_Bohrung.m_Backfillings.GetCount - 1 Then
                    m_intBackfilling = m_Bohrung.m_Backfillings.GetCount - 1
                End If
            End If

            FillControls(m_intBackfilling)
        End If

        If m_ActivePanel = 3 Then
            If m_Bohrung.m_Installations.GetCount > 0 Then
                If Not CheckDataFromForm() Then Exit Sub
                GetDataFromForm()
            End If

            If direction = 1 Then
                If m_intInstallation < m_Bohrung.m_Installations.GetCount - 1 Then
                    m_intInstallation += 1
                End If
            End If

            If direction = 2 Then
                If m_intInstallation > 0 Then
                    m_intInstallation -= 1
                End If
            End If

            If direction = 3 Then
                m_intInstallation = 0
            End If

            If direction = 4 Then
                If m_intInstallation < m_Bohrung.m_Installations.GetCount - 1 Then
                    m_intInstallation = m_Bohrung.m_Installations.GetCount - 1
                End If
            End If

            FillControls(m_intInstallation)
        End If

        ' Refreshed after every direction, including 5 and 6, so the form shows the right state
        ' when it is shown again.
        lbl1.Text = GetLblOneText()

        setControls()

        ' The previous form reloads its data before it is shown, and this form is hidden, not
        ' closed, so its state stays for the return.
        If direction = 5 Then
            m_Prev.InitData()
            m_Prev.Show()
            Me.Hide()
        End If

        ' The next form is activated with clsGlobals.DrillFolder and 0 before it is shown.
        If direction = 6 Then
            m_Next.Activated_Form(clsGlobals.DrillFolder, 0)
            m_Next.Show()
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Switches the visible panel to 1, 2 or 3 after validating and saving the record of the panel
    ''' being left. If validation fails, the current panel stays. The window title and the bracketed
    ''' menu item follow the new panel, and its own index is shown again.
    ''' </summary>
    Private Sub NavigatePanel(ByVal direction As Integer)
        If Not CheckDataFromForm() Then Exit Sub
        GetDataFromForm()

        If direction = 1 Then
            m_ActivePanel = 1
            Panel1.Visible = True
            Panel2.Visible = False
            Panel3.Visible = False
            Me.Text = m_xmlressources.m_A_Row("Caption1")
            MenuItem1.Text = "[" + m_xmlressources.m_A_Row("mnu1") + "]"
            MenuItem2.Text = m_xmlressources.m_A_Row("mnu2")
            MenuItem3.Text = m_xmlressources.m_A_Row("mnu3")
            FillControls(m_intBorhole)
        End If

        If direction = 2 Then
            m_ActivePanel = 2
            Panel1.Visible = False
            Panel2.Visible = True
            Panel3.Visible = False
            ' Panels 2 and 3 are moved to the same spot each time they are shown.
            Panel2.Left = 4
            Panel2.Top = 32
            Me.Text = m_xmlressources.m_A_Row("Caption2")
            MenuItem1.Text = m_xmlressources.m_A_Row("mnu1")
            MenuItem2.Text = "[" + m_xmlressources.m_A_Row("mnu2") + "]"
            MenuItem3.Text = m_xmlressources.m_A_Row("mnu3")
            FillControls(m_intBackfilling)
        End If

        If direction = 3 Then
            m_ActivePanel = 3
            Panel1.Visible = False
            Panel2.Visible = False
            Panel3.Visible = True
            Panel3.Left = 4
            Panel3.Top = 32
            Me.Text = m_xmlressources.m_A_Row("Caption3")
            MenuItem1.Text = m_xmlressources.m_A_Row("mnu1")
            MenuItem2.Text = m_xmlressources.m_A_Row("mnu2")
            MenuItem3.Text = "[" + m_xmlressources.m_A_Row("mnu3") + "]"
            FillControls(m_intInstallation)
        End If

        lbl1.Text = GetLblOneText()
        setControls()
    End Sub

    ''' <summary>
    ''' The form is disabled during the switch, so menu or button clicks cannot arrive while
    ''' NavigatePanel runs.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Enabled = False
        NavigatePanel(1)
        Me.Enabled = True
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.Enabled = False
        NavigatePanel(2)
        Me.Enabled = True
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Me.Enabled = False
        NavigatePanel(3)
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Opens the shared search form on the ASBBLVER dictionary with txtBLVERF as its target. The
    ''' grid is bound to the dictionary's "Tabelle" table. InputPanel1 is disabled while the search
    ''' is open.
    ''' </summary>
    Private Sub btnBVEF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBVEF.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.InitForm(m_wbASBBLVER, "ASBBLVER.xml")
        m_Search.BA(8) = True
        m_Search.Init_Form_ONE(Me, Me.txtBLVERF)
        m_Search.DataGrid1.DataSource = m_wbASBBLVER.GetDataSource.Tables("Tabelle")
        m_Search.Show()
    End Sub

    Private Sub btnBWEZ_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBWEZ.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.InitForm(m_wbASBBLWEZ, "ASBBLWEZ.xml")
        m_Search.BA(8) = True
        m_Search.Init_Form_ONE(Me, Me.txtBLWERK)
        m_Search.DataGrid1.DataSource = m_wbASBBLWEZ.GetDataSource.Tables("Tabelle")
        m_Search.Show()
    End Sub

    Private Sub btnVFART_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVFART.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.InitForm(m_wbASBVERF, "ASBVERF.xml")
        m_Search.BA(9) = True
        ' Init_Form_TWO gives the search form two target boxes, code and type, where the
        ' single-target lookups use Init_Form_ONE.
        m_Search.Init_Form_TWO(Me, Me.txtVFCODE, Me.txtVFTYP)
        m_Search.DataGrid1.DataSource = m_wbASBVERF.GetDataSource.Tables("Tabelle")
        m_Search.Show()
    End Sub

    Private Sub btnELCODE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnELCODE.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.InitForm(m_wbASBROEB, "ASBROEB.xml")
        m_Search.BA(9) = True
        m_Search.Init_Form_TWO(Me, Me.txtELCODE, Me.txtELTYP)
        m_Search.DataGrid1.DataSource = m_wbASBROEB.GetDataSource.Tables("Tabelle")
        m_Search.Show()
    End Sub

    Private Sub btnELMAT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnELMAT.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.InitForm(m_wbASBRTMAT, "ASBRTMAT.xml")
        m_Search.BA(8) = True
        m_Search.Init_Form_ONE(Me, Me.txtELMAT)
        m_Search.DataGrid1.DataSource = m_wbASBRTMAT.GetDataSource.Tables("Tabelle")
        m_Search.Show()
    End Sub

    ''' <summary>
    ''' Recomputes the enabled state of every control from m_ActivePanel, the active index and its
    ''' list's count. Everything is disabled first and then only what fits the position is enabled
    ''' again, so no earlier state carries over. It also ends correction mode.
    ''' </summary>
    Private Sub setControls()
        ' Leaving correction mode here means any add, delete, clone or navigation re-locks the
        ' lookup-filled boxes on all three panels.
        If m_korr = True Then
            m_korr = False
            txtBLVERF.ReadOnly = True : txtBLWERK.ReadOnly = True : txtVFCODE.ReadOnly = True : txtELCODE.ReadOnly = True : txtELMAT.ReadOnly = True
            btnKorr.BackColor = SystemColors.Control
        End If

        ' Text boxes and buttons on all three data panels, and every button on Panel5, start
        ' disabled.
        switchTextBox(Panel1, False)
        switchTextBox(Panel2, False)
        switchTextBox(Panel3, False)
        switchButtons(Panel5, False)

        ' When is_Drill_available is False, only the two form-navigation buttons stay usable.
        If m_globals.is_Drill_available = False Then
            btnFrmNext.Enabled = True
            btnFrmPrev.Enabled = True
            Exit Sub
        End If


        Dim anzahl As Integer
        If m_ActivePanel = 1 Then
            anzahl = m_Bohrung.m_Borholes.GetCount
            ' An empty list leaves only btnAdd and the form-navigation buttons usable, so the
            ' first record must be added before any field can be typed into.
            If (m_intBorhole = 0) And anzahl = 0 Then
                btnAdd.Enabled = True
                btnFrmNext.Enabled = True
                btnFrmPrev.Enabled = True
                Exit Sub
            End If

            switchTextBox(Panel1, True)
            switchButtons(Panel5, True)

            ' A single record allows no paging, so all four paging buttons are disabled.
            If (m_intBorhole = 0) And (anzahl = 1) Then
                btnFirst.Enabled = False
                btnPrev.Enabled = False
                btnNext.Enabled = False
                btnLast.Enabled = False
                Exit Sub
            End If

            ' At the first of several records only First and Prev are disabled. For example, index
            ' 0 of 3 leaves Next and Last enabled.
            If (m_intBorhole = 0) And (anzahl > 0) Then
                btnFirst.Enabled = False
                btnPrev.Enabled = False
                Exit Sub
            End If

            ' A middle record keeps all paging buttons enabled, e.g. index 1 of 3.
            If (m_intBorhole > 0) And (anzahl > 0) And (m_intBorhole < m_Bohrung.m_Borholes.GetCount - 1) Then
                Exit Sub
            End If


            ' At the last record only Next and Last are disabled, e.g. index 2 of 3.
            If m_intBorhole = m_Bohrung.m_Borholes.GetCount - 1 Then
                btnNext.Enabled = False
                btnLast.Enabled = False
            End If

        End If

        If m_ActivePanel = 2 Then
            anzahl = m_Bohrung.m_Backfillings.GetCount
            If (m_intBackfilling = 0) And anzahl = 0 Then
                btnAdd.Enabled = True
                btnFrmNext.Enabled = True
                btnFrmPrev.Enabled = True
                Exit Sub
            End If

            switchTextBox(Panel2, True)
            switchButtons(Panel5, True)

            If (m_intBackfilling = 0) And (anzahl = 1) Then
                btnFirst.Enabled = False
                btnPrev.Enabled = False
                btnNext.Enabled = False
                btnLast.Enabled = False
                Exit Sub
            End If

            If (m_intBackfilling = 0) And (anzahl > 0) Then
                btnFirst.Enabled = False
                btnPrev.Enabled = False
                Exit Sub
            End If

            If (m_intBackfilling > 0) And (anzahl > 0) And (m_intBackfilling < m_Bohrung.m_Backfillings.GetCount - 1) Then
                Exit Sub
            End If


            If m_intBackfilling = m_Bohrung.m_Backfillings.GetCount - 1 Then
                btnNext.Enabled = False
                btnLast.Enabled = False
            End If
        End If

        If m_ActivePanel = 3 Then
            anzahl = m_Bohrung.m_Installations.GetCount
            If (m_intInstallation = 0) And anzahl = 0 Then
                btnAdd.Enabled = True
                btnFrmNext.Enabled = True
                btnFrmPrev.Enabled = True
                Exit Sub
            End If

            switchTextBox(Panel3, True)
            switchButtons(Panel5, True)

            If (m_intInstallation = 0) And (anzahl = 1) Then
                btnFirst.Enabled = False
                btnPrev.Enabled = False
                btnNext.Enabled = False
                btnLast.Enabled = False
                Exit Sub
            End If

            If (m_intInstallation = 0) And (anzahl > 0) Then
                btnFirst.Enabled = False
                btnPrev.Enabled = False
                Exit Sub
            End If

            If (m_intInstallation > 0) And (anzahl > 0) And (m_intInstallation < m_Bohrung.m_Installations.GetCount - 1) Then
                Exit Sub
            End If


            If m_intInstallation = m_Bohrung.m_Installations.GetCount - 1 Then
                btnNext.Enabled = False
                btnLast.Enabled = False
            End If

        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sets Enabled on each text box and each button placed directly on the panel.
    ''' </summary>
    Private Sub switchTextBox(ByVal AName As System.Windows.Forms.Panel, ByVal AValue As Boolean)
        Dim ctrl As System.Windows.Forms.Control
        For Each ctrl In AName.Controls
            If TypeOf ctrl Is TextBox Then
                ctrl.Enabled = AValue
            End If

            If TypeOf ctrl Is Button Then
                ctrl.Enabled = AValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets Enabled on each button placed directly on the panel; other controls are untouched.
    ''' </summary>
    Private Sub switchButtons(ByVal APanel As System.Windows.Forms.Panel, ByVal AValue As Boolean)
        Dim ctrl As System.Windows.Forms.Control
        For Each ctrl In APanel.Controls
            If TypeOf ctrl Is Button Then
                ctrl.Enabled = AValue
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when the active panel's record passes every check; an empty list or
    ''' m_ActivePanel outside 1..3 passes unchecked. On the first failure it shows a message,
    ''' focuses and selects the offending box and returns False. The order is required fields, then
    ''' number format, then start/end depth comparison.
    ''' </summary>
    Public Function CheckDataFromForm() As Boolean
        CheckDataFromForm = False

        ' Checks run in this order on panel 1: empty required fields (Msg1), txtBLBEG and txtBLEND
        ' as numbers (Msg2), txtBLWIDE as a number, then the two depths (Msg3).
        If m_ActivePanel = 1 Then
            If m_Bohrung.m_Borholes.GetCount > 0 Then

                ' CheckDutyField returns the code of the first empty required field, so only one
                ' empty field is reported at a time, in field order.
                If CheckDutyField() = 1 Then Message(m_xmlressources.m_A_Row("Msg1")) : txtBLBEG.Focus() : txtBLBEG.SelectAll() : Exit Function
                If CheckDutyField() = 2 Then Message(m_xmlressources.m_A_Row("Msg1")) : txtBLEND.Focus() : txtBLEND.SelectAll() : Exit Function
                If CheckDutyField() = 3 Then Message(m_xmlressources.m_A_Row("Msg1")) : txtBLWIDE.Focus() : txtBLWIDE.SelectAll() : Exit Function

                ' Numeric receives the box and its text; a False result shows Msg2 and stops the
                ' checks.
                If Not Numeric(txtBLBEG, txtBLBEG.Text) Then Message(m_xmlressources.m_A_Row("Msg2")) : txtBLBEG.Focus() : txtBLBEG.SelectAll() : Exit Function
                If Not Numeric(txtBLEND, txtBLEND.Text) Then Message(m_xmlressources.m_A_Row("Msg2")) : txtBLEND.Focus() : txtBLEND.SelectAll() : Exit Function

                If txtBLWIDE.Text <> String.Empty AndAlso Not Numeric(txtBLWIDE, txtBLWIDE.Text) Then Message(m_xmlressources.m_A_Row("Msg2")) : txtBLWIDE.Focus() : txtBLWIDE.SelectAll() : Exit Function

                ' CDec is reached only after both texts passed Numeric; a False result from
                ' CheckDeph on the start and end values shows Msg3 and focuses the start box.
                If Not CheckDeph(CDec(txtBLBEG.Text), CDec(txtBLEND.Text)) Then Message(m_xmlressources.m_A_Row("Msg3")) : txtBLBEG.Focus() : txtBLBEG.SelectAll() : Exit Function

            End If

        End If

        If m_ActivePanel = 2 Then
            If m_Bohrung.m_Backfillings.GetCount > 0 Then

                If CheckDutyField() = 4 Then Message(m_xmlressources.m_A_Row("Msg1")) : txtVFBEG.Focus() : txtVFBEG.SelectAll() : Exit Function
                If CheckDutyField() = 5 Then Message(m_xmlressources.m_A_Row("Msg1")) : txtVFEND.Focus() : txtVFEND.SelectAll() : Exit Function
                If CheckDutyField() = 6 Then Message(m_xmlressources.m_A_Row("Msg1")) : txtVFKGVON.Focus() : txtVFKGVON.SelectAll() : Exit Function
                If CheckDutyField() = 7 Then Message(m_xmlressources.m_A_Row("Msg1")) : txtVFKGBIS.Focus() : txtVFKGBIS.SelectAll() : Exit Function

                If Not Numeric(txtVFBEG, txtVFBEG.Text) Then Message(m_xmlressources.m_A_Row("Msg2")) : txtVFBEG.Focus() : txtVFBEG.SelectAll() : Exit Function
                If Not Numeric(txtVFEND, txtVFEND.Text) Then Message(m_xmlressources.m_A_Row("Msg2")) : txtVFEND.Focus() : txtVFEND.SelectAll() : Exit Function

                If txtVFKGVON.Text <> String.Empty AndAlso Not Numeric(txtVFKGVON, txtVFKGVON.Text) Then Message(m_xmlressources.m_A_Row("Msg2")) : txtVFKGVON.Focus() : txtVFKGVON.SelectAll() : Exit Function
                If txtVFKGBIS.Text <> String.Empty AndAlso Not Numeric(txtVFKGBIS, txtVFKGBIS.Text) Then Message(m_xmlressources.m_A_Row("Msg2")) : txtVFKGBIS.Focus() : txtVFKGBIS.SelectAll() : Exit Function

                If Not CheckDeph(CDec(txtVFBEG.Text), CDec(txtVFEND.Text)) Then Message(m_xmlressources.m_A_Row("Msg3")) : txtVFBEG.Focus() : txtVFBEG.SelectAll() : Exit Function

            End If
        End If

        If m_ActivePanel = 3 Then
            If m_Bohrung.m_Installations.GetCount > 0 Then

                If CheckDutyField() = 8 Then Message(m_xmlressources.m_A_Row("Msg1")) : txtELBEG.Focus() : txtELBEG.SelectAll() : Exit Function
                If CheckDutyField() = 9 Then Message(m_xmlressources.m_A_Row("Msg1")) : txtELEND.Focus() : txtELEND.SelectAll() : Exit Function
                If CheckDutyField() = 10 Then Message(m_xmlressources.m_A_Row("Msg1")) : txtELWIDE.Focus() : txtELWIDE.SelectAll() : Exit Function

                If Not Numeric(txtELBEG, txtELBEG.Text) Then Message(m_xmlressources.m_A_Row("Msg2")) : txtELBEG.Focus() : txtELBEG.SelectAll() : Exit Function
                If Not Numeric(txtELEND, txtELEND.Text) Then Message(m_xmlressources.m_A_Row("Msg2")) : txtELEND.Focus() : txtELEND.SelectAll() : Exit Function

                If Not Numeric(txtELWIDE, txtELWIDE.Text) Then Message(m_xmlressources.m_A_Row("Msg2")) : txtELWIDE.Focus() : txtELWIDE.SelectAll() : Exit Function

                If Not CheckDeph(CDec(txtELBEG.Text), CDec(txtELEND.Text)) Then Message(m_xmlressources.m_A_Row("Msg3")) : txtELBEG.Focus() : txtELBEG.SelectAll() : Exit Function

            End If
        End If

        ' TrimValueFromPanel runs only after all checks pass, before the caller saves the box
        ' texts.
        modFrmControls1.TrimValueFromPanel(Me)

        CheckDataFromForm = True
    End Function

    ''' <summary>
    ''' Returns a code for the first empty required box of the active panel: 1–3 on panel 1, 4–7 on
    ''' panel 2, 8–10 on panel 3. When none is empty it returns 0, the Integer default, which
    ''' matches no check in CheckDataFromForm.
    ''' </summary>
    Private Function CheckDutyField() As Integer
        If m_ActivePanel = 1 Then
            If txtBLBEG.Text = String.Empty Then Return 1
            If txtBLEND.Text = String.Empty Then Return 2
            If txtBLWIDE.Text = String.Empty Then Return 3
        End If

        If m_ActivePanel = 2 Then
            If txtVFBEG.Text = String.Empty Then Return 4
            If txtVFEND.Text = String.Empty Then Return 5
            If txtVFKGVON.Text = String.Empty Then Return 6
            If txtVFKGBIS.Text = String.Empty Then Return 7
        End If

        If m_ActivePanel = 3 Then
            If txtELBEG.Text = String.Empty Then Return 8
            If txtELEND.Text = String.Empty Then Return 9
            If txtELWIDE.Text = String.Empty Then Return 10
        End If
    End Function

    ''' <summary>
    ''' Each KeyPress handler keeps the key when the m_NumValue test returns True and discards it
    ''' otherwise by setting Handled; the start, end and other decimal boxes use NumValueSep.
    ''' </summary>
    Private Sub txtBLBEG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBLBEG.KeyPress
        If m_NumValue.NumValueSep(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtBLEND_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBLEND.KeyPress
        If m_NumValue.NumValueSep(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtBLWIDE_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBLWIDE.KeyPress
        ' txtBLWIDE and txtELWIDE filter with NumValueNonSep instead of NumValueSep.
        If m_NumValue.NumValueNonSep(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtVFBEG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtVFBEG.KeyPress
        If m_NumValue.NumValueSep(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtVFEND_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtVFEND.KeyPress
        If m_NumValue.NumValueSep(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtVFKGVON_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtVFKGVON.KeyPress
        If m_NumValue.NumValueSep(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtVFKGBIS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtVFKGBIS.KeyPress
        If m_NumValue.NumValueSep(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtELBEG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtELBEG.KeyPress
        If m_NumValue.NumValueSep(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtELEND_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtELEND.KeyPress
        If m_NumValue.NumValueSep(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtELWIDE_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtELWIDE.KeyPress
        If m_NumValue.NumValueNonSep(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtELTHICKN_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtELTHICKN.KeyPress
        If m_NumValue.NumValueSep(e.KeyChar) = True Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Decimale is set right before BuildFormatString because one m_NumValue serves every field: 2
    ''' for the depths, 1 for txtBLWIDE, txtVFKGVON, txtVFKGBIS and txtELTHICKN. Empty text is left
    ''' as it is, and so is text that is no number, which CheckDataFromForm reports.
    ''' </summary>
    Private Sub txtBLBEG_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBLBEG.LostFocus
        m_NumValue.Decimale = 2
        If txtBLBEG.Text.Length > 0 AndAlso IsNumeric(txtBLBEG.Text) Then
            txtBLBEG.Text = Format(CDbl(txtBLBEG.Text.Trim()), m_NumValue.BuildFormatString)
        End If
    End Sub

    Private Sub txtBLEND_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBLEND.LostFocus
        m_NumValue.Decimale = 2
        If txtBLEND.Text.Length > 0 AndAlso IsNumeric(txtBLEND.Text) Then
            txtBLEND.Text = Format(CDbl(txtBLEND.Text.Trim()), m_NumValue.BuildFormatString)
        End If
    End Sub

    Private Sub txtBLWIDE_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBLWIDE.LostFocus
        m_NumValue.Decimale = 1
        If txtBLWIDE.Text.Length > 0 AndAlso IsNumeric(txtBLWIDE.Text) Then
            txtBLWIDE.Text = Format(CDbl(txtBLWIDE.Text.Trim()), m_NumValue.BuildFormatString)
        End If
    End Sub

    Private Sub txtVFBEG_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVFBEG.LostFocus
        m_NumValue.Decimale = 2
        If txtVFBEG.Text.Length > 0 AndAlso IsNumeric(txtVFBEG.Text) Then
            txtVFBEG.Text = Format(CDbl(txtVFBEG.Text.Trim()), m_NumValue.BuildFormatString)
        End If
    End Sub

    Private Sub txtVFEND_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVFEND.LostFocus
        m_NumValue.Decimale = 2
        If txtVFEND.Text.Length > 0 AndAlso IsNumeric(txtVFEND.Text) Then
            txtVFEND.Text = Format(CDbl(txtVFEND.Text.Trim()), m_NumValue.BuildFormatString)
        End If
    End Sub

    Private Sub txtVFKGVON_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVFKGVON.LostFocus
        m_NumValue.Decimale = 1
        If txtVFKGVON.Text.Length > 0 AndAlso IsNumeric(txtVFKGVON.Text) Then
            txtVFKGVON.Text = Format(CDbl(txtVFKGVON.Text.Trim()), m_NumValue.BuildFormatString)
        End If
    End Sub

    Private Sub txtVFKGBIS_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtVFKGBIS.LostFocus
        m_NumValue.Decimale = 1
        If txtVFKGBIS.Text.Length > 0 AndAlso IsNumeric(txtVFKGBIS.Text) Then
            txtVFKGBIS.Text = Format(CDbl(txtVFKGBIS.Text.Trim()), m_NumValue.BuildFormatString)
        End If
    End Sub

    Private Sub txtELBEG_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtELBEG.LostFocus
        m_NumValue.Decimale = 2
        If txtELBEG.Text.Length > 0 AndAlso IsNumeric(txtELBEG.Text) Then
            txtELBEG.Text = Format(CDbl(txtELBEG.Text.Trim()), m_NumValue.BuildFormatString)
        End If
    End Sub

    Private Sub txtELEND_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtELEND.LostFocus
        m_NumValue.Decimale = 2
        If txtELEND.Text.Length > 0 AndAlso IsNumeric(txtELEND.Text) Then
            txtELEND.Text = Format(CDbl(txtELEND.Text.Trim()), m_NumValue.BuildFormatString)
        End If
    End Sub

    Private Sub txtELTHICKN_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtELTHICKN.LostFocus
        m_NumValue.Decimale = 1
        If txtELTHICKN.Text.Length > 0 AndAlso IsNumeric(txtELTHICKN.Text) Then
            txtELTHICKN.Text = Format(CDbl(txtELTHICKN.Text.Trim()), m_NumValue.BuildFormatString)
        End If
    End Sub

    Private Sub Message(ByVal AMessage As String)
        MessageBox.Show(AMessage, MsgCaption, 0, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    ' Cut, copy, paste and delete of the context menu act on the focused text box of a panel,
    ' through the copy buffer in clsGlobals, not the system clipboard.
    Private Sub MenuItemAusschneiden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        ' FocusedPanelTextBox returns Nothing when no panel text box has focus, and then the menu
        ' action does nothing.
        Dim box As TextBox = FocusedPanelTextBox(Me)
        If box IsNot Nothing Then
            ' The text goes into the clsGlobals copy buffer before the box is emptied, so a later
            ' paste can restore it.
            clsGlobals.SetStringCopy(box.Text)
            box.Text = String.Empty
        End If
    End Sub
    Private Sub MenuItemKopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        Dim box As TextBox = FocusedPanelTextBox(Me)
        If box IsNot Nothing Then clsGlobals.SetStringCopy(box.Text)
    End Sub
    Private Sub MenuItemEinfuegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Dim box As TextBox = FocusedPanelTextBox(Me)
        ' Paste replaces the whole box text with the buffer, not just a selection.
        If box IsNot Nothing Then box.Text = clsGlobals.GetStringCopy()
    End Sub
    Private Sub MenuItemLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim box As TextBox = FocusedPanelTextBox(Me)
        If box IsNot Nothing Then box.Text = String.Empty
    End Sub

End Class
