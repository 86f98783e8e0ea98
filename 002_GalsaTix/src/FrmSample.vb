' Edits the samples held in a clsBohrung, one sample at a time, through text boxes on two
' switchable panels. Before the user moves to another sample, adds one or clones one,
' CheckDataFromForm validates the boxes and GetDataFromForm writes them back into the active
' sample's string list. Three clsWB lookup tables translate between the codes stored in the sample
' (column 0) and the texts shown on screen (column 1). The constructor stores the shared objects,
' InitFrm must then load the resources and tables, and InitData shows the first sample.
' m_ActiveSample is the cursor that every handler reads and moves, and SetControls derives the
' button states from it. An optional scanner, created on load in RFID mode, fills the ID box
' through its events.
Imports FenleRio.Scan
Public Class FrmSample

    ''' <summary>
    ''' Declared WithEvents so the insertion, removal and data handlers at the end are wired to it.
    ''' It stays Nothing unless RFID mode is on and the DLL file exists at load time.
    ''' </summary>
    Private WithEvents Scanner As FenleRio.Scan.Scanner
    ''' <summary>
    ''' Receives the progress calls made while InitFrm loads the three tables, and is passed to each
    ''' clsWB.
    ''' </summary>
    Private WithEvents m_Events As clsEvents

    Private m_xmlressources As clsXmlRessources
    Private m_globals As clsGlobals
    Private m_Bohrung As clsBohrung
    Private m_NumValue As clsNumValueInput
    ''' <summary>
    ''' Assigned in InitFrm. Navigate calls InitData and then Show on m_Prev or m_Next when the user
    ''' leaves this form.
    ''' </summary>
    Private m_Search As FrmSearch
    Private m_Next As FrmExtension
    Private m_Prev As FrmLayer

    ''' <summary>
    ''' Zero-based index into m_Bohrung.m_Samples of the sample being shown. The label shows this
    ''' index plus one.
    ''' </summary>
    Public m_ActiveSample As Int32
    ''' <summary>
    ''' These three lookup tables are each loaded in InitFrm from an XML file in SysFolder.
    ''' FillControls maps the stored codes from column 0 to column 1, and GetDataFromForm maps them
    ''' back.
    ''' </summary>
    Private m_wbSSGPUNT As clsWB
    Private m_wbSSGPART As clsWB
    Private m_wbSSGPMAT As clsWB

    Private MsgCaption As String
    Private m_MsgScannerIniError As String
    Private FrmCaption As String

    Private List As ArrayList
    ''' <summary>
    ''' Set by the scanner insertion and removal handlers. SetControls enables btnOpen only while
    ''' this is True. m_ScannerOut is always set to the opposite value.
    ''' </summary>
    Private m_ScannerIn As Boolean = False
    Private m_ScannerOut As Boolean = False

    ''' <summary>
    ''' Only stores the shared references. NavigatePanel and the label methods read m_xmlressources,
    ''' so they cannot be used until InitFrm has run.
    ''' </summary>
    Sub New(ByVal bohrung As clsBohrung, ByVal globals As clsGlobals, ByVal events As clsEvents)
        MyBase.New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ' Entfernen von el. Menus
        Me.mnuItemT1.Text = String.Empty
        ' Both menu captions stay blank until NavigatePanel writes the localized captions into
        ' them.
        Me.mnuItemT2.Text = String.Empty

        m_Bohrung = bohrung
        m_globals = globals
        m_Events = events

    End Sub

    ''' <summary>
    ''' Creates the scanner only when the RFID flag is set and the DLL file is present. In every
    ''' other case Scanner stays Nothing.
    ''' </summary>
    Private Sub FrmSample_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If clsGlobals.m_RFID = True Then
            ' When the file is missing, Exit Sub also skips the two button disables at the end of
            ' this method.
            If IO.File.Exists("\Windows\ScanAPI.dll") = False Then            'Please make sure you have this DLL
                Exit Sub
            Else
                Scanner = New FenleRio.Scan.Scanner
                Try
                    InitializeScanner()
                Catch ex As SocketScannerException
                    MessageBox.Show(ex.ToString())
                End Try
            End If
        End If

        ' Both scanner buttons start out disabled. An insertion event sets m_ScannerIn, and
        ' SetControls then enables btnOpen; btnScan is enabled only by opening the device in
        ' btnOpen_Click.
        Me.btnOpen.Enabled = False
        Me.btnScan.Enabled = False
    End Sub

    ''' <summary>
    ''' Must run after construction and before InitData. It loads the captions and all three lookup
    ''' tables, reporting progress through m_Events before each file is loaded.
    ''' </summary>
    Public Sub InitFrm(ByVal PrevForm As System.Windows.Forms.Form, ByVal NextForm As System.Windows.Forms.Form, ByVal searchForm As System.Windows.Forms.Form, ByVal xmlressoueces As clsXmlRessources)
        m_NumValue = New clsNumValueInput
        m_xmlressources = xmlressoueces
        FrmCaption = m_xmlressources.m_S_Row("Caption")
        MsgCaption = m_xmlressources.m_C_Row("MsgCaption")

        m_Next = NextForm
        m_Prev = PrevForm
        m_Search = searchForm

        'Windowtable
        m_wbSSGPUNT = New clsWB(m_Events, m_globals)
        m_wbSSGPART = New clsWB(m_Events, m_globals)
        m_wbSSGPMAT = New clsWB(m_Events, m_globals)

        '------------SSGPUNT--------------------------
        m_Events.TextChanged("SSGPUNT.XML")
        m_Events.ProgressTask()

        ' The path is SysFolder joined directly to the file name, so SysFolder has to end with a
        ' path separator.
        Me.m_wbSSGPUNT.initWb(clsGlobals.SysFolder & "SSGPUNT.XML")

        '-----------SSGPART--------------------------
        m_Events.TextChanged("SSGPART.XML")
        m_Events.ProgressTask()
        Me.m_wbSSGPART.initWb(clsGlobals.SysFolder & "SSGPART.XML")

        '-----------SSGPMAT--------------------------
        m_Events.TextChanged("SSGPMAT.XML")
        m_Events.ProgressTask()
        Me.m_wbSSGPMAT.initWb(clsGlobals.SysFolder & "SSGPMAT.XML")

        Me.Text = FrmCaption

        Me.Panel1.BackColor = Me.BackColor
        Me.Panel2.BackColor = Me.BackColor
        Me.btnOpen.BackColor = Me.BackColor
        Me.btnScan.BackColor = Me.BackColor

        With m_xmlressources
            lblSamples.Text = .m_S_Row("lblSam")
            ' Manual mode is checked first, so its label wins if several mode flags are set. Only
            ' manual mode enables txtID here.
            If clsGlobals.m_Manuell = True Then
                lblID.Text = .m_GE_Row("lblManuel")
                txtID.Enabled = True
            ElseIf clsGlobals.m_RFID Then
                lblID.Text = .m_GE_Row("lblRFID")
            ElseIf clsGlobals.m_Barcode Then
                lblID.Text = .m_GE_Row("lblBarcode")
            End If
            lblAnsatzFrom.Text = .m_S_Row("lblAnsFrom")
            lblAnsatzTo.Text = .m_S_Row("lblAnsTo")
            lbl1.Text = .m_S_Row("lbl1")
            lbl2.Text = .m_S_Row("lbl2")
            lbl3.Text = .m_S_Row("lbl3")
            lbl4.Text = .m_S_Row("lbl4")
            lbl5.Text = .m_S_Row("lbl5")
            lbl6.Text = .m_S_Row("lbl6")
            lbl7.Text = .m_S_Row("lbl7")
            lbl8.Text = .m_S_Row("lbl8")
            btnSampleAdd.Text = .m_S_Row("btnAdd")
            btnSampleKill.Text = .m_S_Row("btnKill")
            btnClone.Text = .m_S_Row("btnClone")
            btnKorr.Text = .m_S_Row("btnKorr")
            btnOpen.Text = .m_GE_Row("btnScannerOn")
            btnScan.Text = .m_GE_Row("btnScann")
            m_MsgScannerIniError = .m_C_Row("MsgScannerError")
        End With
    End Sub

    ''' <summary>
    ''' Resets the view to Panel1 and clears every box. It then shows sample 0 if any sample exists,
    ''' and recomputes the button states. It neither validates nor saves what the boxes held before.
    ''' </summary>
    Public Sub InitData()
        NavigatePanel(1)
        clearControls()
        If m_Bohrung.m_Samples.GetCount > 0 Then
            m_ActiveSample = 0
            FillControls(m_ActiveSample)
            Me.lblSamples.Text = GetLabelSampleText()
        Else
            lblSamples.Text = m_xmlressources.m_S_Row("lblSam")
        End If
        SetControls()
    End Sub


    ''' <summary>
    ''' Builds "ProjektFolder / m_generals(2) / Msg2 n", where n is m_ActiveSample + 1. For example,
    ''' index 2 gives n = 3. It returns an empty string when m_generals is empty, and it reads
    ''' element 2, so a non-empty m_generals needs at least three entries.
    ''' </summary>
    Private Function GetLabelSampleText()
        If m_Bohrung.m_generals.Count > 0 Then
            Return clsGlobals.ProjektFolder + " / " + m_Bohrung.m_generals(2) + " / " + m_xmlressources.m_S_Row("Msg2") + " " + (m_ActiveSample + 1).ToString
        End If
        Return String.Empty
    End Function


    ''' <summary>
    ''' Closes the device if it is connected and then calls ScanDeinit. Any exception from either
    ''' call, including the one raised when Scanner is Nothing, is absorbed by the empty Catch.
    ''' </summary>
    Private Sub FrmSample_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If clsGlobals.m_RFID = True Then
            Try
                ' Calling ScanCloseDevice before the program closes
                If Scanner.IsScannerConnected Then Scanner.ScanCloseDevice()

                ' Calling ScanDeinit always
                Scanner.ScanDeinit()

                ' Catching our exception for error handling
            Catch ex As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' If samples exist, the current one must pass validation and is saved before the boxes are
    ''' cleared. A new clsSample is then appended, and the cursor moves to the last index.
    ''' </summary>
    Private Sub btnSampleAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSampleAdd.Click
        Dim m_sample As clsSample = Nothing
        NavigatePanel(1)
        If m_Bohrung.m_Samples.GetCount > 0 Then
            If Not CheckDataFromForm() Then
                ' On a validation failure the form is re-enabled through SwitchControls, and the
                ' invalid sample stays on screen.
                SwitchControls(Me, True)
                Exit Sub
            End If
            GetDataFromForm()
        End If

        clearControls()

        m_sample = New clsSample
        m_Bohrung.m_Samples.AddSample(m_sample)
        m_ActiveSample = m_Bohrung.m_Samples.GetCount - 1
        Me.lblSamples.Text = GetLabelSampleText()
        SetControls()
        txtINVZBEG.Focus()
        ' The search buttons disable InputPanel1, so it is re-enabled here for typing into the new
        ' sample.
        InputPanel1.Enabled = True

    End Sub


    ''' <summary>
    ''' After the user confirms, this deletes the active sample and steps the cursor back by one
    ''' unless it is already 0. With three samples, deleting index 2 shows index 1, deleting index 1
    ''' shows index 0, and deleting index 0 shows the new index 0. The boxes are not validated or
    ''' saved first.
    ''' </summary>
    Private Sub btnSampleKill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSampleKill.Click
        Dim Message As String = m_xmlressources.m_S_Row("Msg2") + " " + (m_ActiveSample + 1).ToString + " " + m_xmlressources.m_S_Row("Msg5")
        Dim aMbutton As Int32 = Windows.Forms.MessageBoxButtons.YesNo
        Dim MB As Windows.Forms.DialogResult = MessageBox.Show(Message, MsgCaption, CType(aMbutton, MessageBoxButtons), MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

        If MB = DialogResult.Yes Then
            If m_Bohrung.m_Samples.GetCount > 0 Then
                m_Bohrung.m_Samples.DelSample(m_ActiveSample)
                If m_ActiveSample > 0 Then
                    m_ActiveSample -= 1
                End If
                ' When the list is now empty, FillControls does nothing, and the next block clears
                ' the boxes and shows the empty-list message.
                FillControls(m_ActiveSample)
                Me.lblSamples.Text = GetLabelSampleText()
            End If

            If m_Bohrung.m_Samples.GetCount = 0 Then
                clearControls()
                MessageBox.Show(m_xmlressources.m_S_Row("Msg3"), MsgCaption, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                Me.lblSamples.Text = m_xmlressources.m_S_Row("lblSam")
            End If
        End If
        ' writeDataToXml and SetControls run whatever the user answered, including No.
        m_Bohrung.writeDataToXml()
        SetControls()
    End Sub

    ''' <summary>
    ''' Validates and saves the active sample, then builds a new sample from the active one's
    ''' m_samplecopy entries in order. The new sample is appended with items 1 and 2 reset, and the
    ''' cursor moves to it. On a validation failure it simply returns, without calling
    ''' SwitchControls.
    ''' </summary>
    Private Sub btnClone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClone.Click
        Dim m_sample As clsSample = Nothing
        NavigatePanel(1)
        If m_Bohrung.m_Samples.GetCount > 0 Then
            If Not CheckDataFromForm() Then Exit Sub
            GetDataFromForm()
        End If

        m_sample = New clsSample

        ' MakeCopyFromSample is called on the active sample before its m_samplecopy entries are
        ' read by the loop below.
        m_Bohrung.m_Samples.GetSample(m_ActiveSample).MakeCopyFromSample()

        For i As Int32 = 0 To m_Bohrung.m_Samples.GetSample(m_ActiveSample).m_samplecopy.Count - 1
            m_sample.m_sample.Add(m_Bohrung.m_Samples.GetSample(m_ActiveSample).m_samplecopy(i))
        Next

        ' Items 1 and 2 are the values FillControls shows in txtINVZBEG and txtINVZEND. The clone
        ' therefore starts with both reset, and the next CheckDeph call checks the range entered
        ' for it.
        m_sample.m_sample.Item(1) = "0,00"
        m_sample.m_sample.Item(2) = "0,00"

        m_Bohrung.m_Samples.AddSample(m_sample)
        m_ActiveSample = m_Bohrung.m_Samples.GetCount - 1
        Me.lblSamples.Text = GetLabelSampleText()
        FillControls(m_ActiveSample)
        InputPanel1.Enabled = True
        Me.txtINVZBEG.Focus()
        Me.txtINVZBEG.SelectAll()

    End Sub

    'Soll Datensatz mit Index anzeigen
    Private Sub FillControls(ByVal Index As Int32)
        ' Shows the sample at Index using a fixed slot layout. Slots 0 to 3 go to txtID,
        ' txtINVZBEG, txtINVZEND and txtINVNAME. Slots 4, 5 and 6 are codes resolved through the
        ' SSGPART, SSGPMAT and SSGPUNT tables. Slots 7 to 9 go to txtPLABOR, txtPNUMMER and
        ' txtPERGEBNIS. An empty list leaves the boxes untouched, and a sample needs at least ten
        ' entries.
        Dim index1 As Int32
        With m_Bohrung.m_Samples
            If .GetCount > 0 Then
                Me.txtID.Text = .GetSample(Index).m_sample(0)
                Me.txtINVZBEG.Text = .GetSample(Index).m_sample(1)
                Me.txtINVZEND.Text = .GetSample(Index).m_sample(2)
                Me.txtINVNAME.Text = .GetSample(Index).m_sample(3)

                ' GetIndex is given the stored code with column 0, and GetItem returns column 1 of
                ' that row. The box therefore shows the text that belongs to the code, not the
                ' code itself.
                index1 = m_wbSSGPART.GetIndex(.GetSample(Index).m_sample(4), 0)
                Me.txtPART.Text = m_wbSSGPART.GetItem(index1, 1)

                index1 = m_wbSSGPMAT.GetIndex(.GetSample(Index).m_sample(5), 0)
                Me.txtPMat.Text = m_wbSSGPMAT.GetItem(index1, 1)

                index1 = m_wbSSGPUNT.GetIndex(.GetSample(Index).m_sample(6), 0)
                Me.txtPUNTER.Text = m_wbSSGPUNT.GetItem(index1, 1)

                Me.txtPLABOR.Text = .GetSample(Index).m_sample(7)
                Me.txtPNUMMER.Text = .GetSample(Index).m_sample(8)
                Me.txtPERGEBNIS.Text = .GetSample(Index).m_sample(9)
                ' MakeCopyFromSample runs after every display, so the active sample's copy is
                ' refreshed each time a sample is shown.
                .GetSample(Index).MakeCopyFromSample()
            End If
        End With
    End Sub


    ''' <summary>
    ''' Public so other code can blank the form. ClearControlsFromPanel does the work over the whole
    ''' form.
    ''' </summary>
    Public Sub clearControls()
        ClearControlsFromPanel(Me)
    End Sub

    ''' <summary>
    ''' Rebuilds the active sample's list from the boxes, in the same ten-slot order that
    ''' FillControls reads. Adding or moving a field shifts the later indices in both methods, and
    ''' also in the clone's items 1 and 2. Callers run CheckDataFromForm first, so the values arrive
    ''' trimmed and validated.
    ''' </summary>
    Private Sub GetDataFromForm()
        Dim index1 As Int32
        With m_Bohrung.m_Samples
            .GetSample(m_ActiveSample).m_sample.Clear()
            .GetSample(m_ActiveSample).m_sample.Add(Me.txtID.Text)
            .GetSample(m_ActiveSample).m_sample.Add(Me.txtINVZBEG.Text)
            .GetSample(m_ActiveSample).m_sample.Add(Me.txtINVZEND.Text)
            .GetSample(m_ActiveSample).m_sample.Add(Me.txtINVNAME.Text)

            ' This is the reverse of the lookup in FillControls: the shown text is searched with
            ' column 1, and the code from column 0 is stored.
            index1 = m_wbSSGPART.GetIndex(Me.txtPART.Text, 1)
            .GetSample(m_ActiveSample).m_sample.Add(m_wbSSGPART.GetItem(index1, 0))

            index1 = m_wbSSGPMAT.GetIndex(Me.txtPMat.Text, 1)
            .GetSample(m_ActiveSample).m_sample.Add(m_wbSSGPMAT.GetItem(index1, 0))

            index1 = m_wbSSGPUNT.GetIndex(Me.txtPUNTER.Text, 1)
            .GetSample(m_ActiveSample).m_sample.Add(m_wbSSGPUNT.GetItem(index1, 0))

            .GetSample(m_ActiveSample).m_sample.Add(Me.txtPLABOR.Text)
            .GetSample(m_ActiveSample).m_sample.Add(Me.txtPNUMMER.Text)
            .GetSample(m_ActiveSample).m_sample.Add(Me.txtPERGEBNIS.Text)

            ' The whole bohrung is written to XML only when IsSampleDifferent reports a change for
            ' the active sample.
            If m_Bohrung.m_Samples.GetSample(m_ActiveSample).IsSampleDifferent Then
                m_Bohrung.writeDataToXml()
            End If

        End With
    End Sub


    ''' <summary>
    ''' Navigate codes are 1 next, 2 previous, 3 first, 4 last, 5 previous form and 6 next form.
    ''' </summary>
    Private Sub btnSampleNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSampleNext.Click
        Navigate(1)
    End Sub

    Private Sub btnSamplePrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSamplePrev.Click
        Navigate(2)
    End Sub

    Private Sub btnSampleFirst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSampleFirst.Click
        Navigate(3)
    End Sub

    Private Sub btnSampleLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSampleLast.Click
        Navigate(4)
    End Sub

    Private Sub btnFrmPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFrmPrev.Click
        Navigate(5)
    End Sub

    Private Sub btnFrmNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFrmNext.Click
        Navigate(6)
    End Sub


    ''' <summary>
    ''' Leaving the current sample, or the form, first requires the current sample to pass
    ''' validation and be saved; otherwise nothing moves. The cursor is bounded, so with 4 samples
    ''' at index 3, code 1 leaves it at 3. After a form switch, the label, boxes and buttons of this
    ''' now hidden form are still refreshed.
    ''' </summary>
    Private Sub Navigate(ByVal direction As Int32)
        If m_Bohrung.m_Samples.GetCount > 0 Then
            If Not CheckDataFromForm() Then Exit Sub
            GetDataFromForm()
        End If

        If direction = 1 Then
            If m_ActiveSample < m_Bohrung.m_Samples.GetCount - 1 Then
                m_ActiveSample += 1
            End If
        End If

        If direction = 2 Then
            If m_ActiveSample > 0 Then
                m_ActiveSample -= 1
            End If
        End If

        If direction = 3 Then
            m_ActiveSample = 0
        End If

        If direction = 4 Then
            If m_ActiveSample < m_Bohrung.m_Samples.GetCount - 1 Then
                m_ActiveSample = m_Bohrung.m_Samples.GetCount - 1
            End If
        End If

        'Scanner beenden
        If Me.btnOpen.Text = m_xmlressources.m_GE_Row("btnScannerOff") Then
            Scanner.ScanCloseDevice()
            Me.btnOpen.Text = m_xmlressources.m_GE_Row("btnScannerOn")
            Me.btnScan.Enabled = False
        End If

        If direction = 5 Then
            m_Prev.InitData()
            m_Prev.Show()
            Me.Hide()
        End If

        If direction = 6 Then
            m_Next.InitData()
            m_Next.Show()
            Me.Hide()
        End If
        Me.lblSamples.Text = GetLabelSampleText()
        FillControls(m_ActiveSample)
        SetControls()
    End Sub

    ''' <summary>
    ''' The menu items act as tabs. The form is disabled while NavigatePanel switches the panels.
    ''' </summary>
    Private Sub mnuItemT1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemT1.Click
        Me.Enabled = False
        NavigatePanel(1)
        Me.Enabled = True
    End Sub


    Private Sub mnuItemT2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuItemT2.Click
        Me.Enabled = False
        NavigatePanel(2)
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Code 1 shows Panel1, and code 2 shows Panel2 moved to (0, 30). The active tab's menu caption
    ''' is wrapped in brackets. Any other code changes nothing.
    ''' </summary>
    Private Sub NavigatePanel(ByVal direction As Int32)
        If direction = 1 Then
            Me.Panel1.Visible = True
            Me.Panel2.Visible = False
            mnuItemT1.Text = "[" + m_xmlressources.m_S_Row("mnu1") + "]"
            mnuItemT2.Text = m_xmlressources.m_S_Row("mnu2")
        End If

        If direction = 2 Then
            Me.Panel1.Visible = False
            Me.Panel2.Visible = True
            Me.Panel2.Left = 0
            Me.Panel2.Top = 30
            mnuItemT1.Text = m_xmlressources.m_S_Row("mnu1")
            mnuItemT2.Text = "[" + m_xmlressources.m_S_Row("mnu2") + "]"
        End If
    End Sub

    ''' <summary>
    ''' NumValueSep decides which keys reach the two range boxes. Setting Handled to True discards
    ''' the key.
    ''' </summary>
    Private Sub txtINVZBEG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtINVZBEG.KeyPress
        If m_NumValue.NumValueSep(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub txtINVZEND_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtINVZEND.KeyPress
        If m_NumValue.NumValueSep(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' txtPNUMMER uses NumValueNonSep instead, unlike the two range boxes.
    ''' </summary>
    Private Sub txtPNUMMER_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPNUMMER.KeyPress
        If m_NumValue.NumValueNonSep(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The text is reformatted only when Numeric accepts it, so invalid input is left as typed for
    ''' validation to report.
    ''' </summary>
    Private Sub txtINVZBEG_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtINVZBEG.LostFocus
        If Numeric(Me.txtINVZBEG, Me.txtINVZBEG.Text) Then
            FormatText(Me.txtINVZBEG)
        End If
    End Sub

    Private Sub txtINVZEND_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtINVZEND.LostFocus
        If Numeric(Me.txtINVZEND, Me.txtINVZEND.Text) Then
            FormatText(Me.txtINVZEND)
        End If
    End Sub

    ''' <summary>
    ''' Returns False at the first failed check. Each failure shows a message, switches to Panel1,
    ''' and focuses and selects the offending box. The order is: required fields, numeric begin,
    ''' numeric end, optional numeric txtPNUMMER, then CheckDeph. With no samples, every check is
    ''' skipped and it only trims and returns True.
    ''' </summary>
    Private Function CheckDataFromForm() As Boolean
        CheckDataFromForm = False
        If m_Bohrung.m_Samples.GetCount > 0 Then
            ' CheckStringEmpty reports only the first empty field. If both txtINVZBEG and txtPART
            ' are empty it returns 1, and focus goes to txtINVZBEG.
            If CheckStringEmpty() = 1 Then
                Message(m_xmlressources.m_S_Row("Msg1"))
                NavigatePanel(1)
                Me.txtINVZBEG.Focus()
                Me.txtINVZBEG.SelectAll()
                Exit Function
            End If
            If CheckStringEmpty() = 2 Then
                Message(m_xmlressources.m_S_Row("Msg1"))
                NavigatePanel(1)
                Me.txtINVZEND.Focus()
                Me.txtINVZEND.SelectAll()
                Exit Function
            End If
            If CheckStringEmpty() = 3 Then
                Message(m_xmlressources.m_S_Row("Msg1"))
                NavigatePanel(1)
                Me.txtPART.Focus()
                Me.txtPART.SelectAll()
                Exit Function
            End If
            If CheckStringEmpty() = 4 Then
                Message(m_xmlressources.m_S_Row("Msg1"))
                NavigatePanel(1)
                Me.txtPMat.Focus()
                Me.txtPMat.SelectAll()
                Exit Function
            End If

            If Not Numeric(Me.txtINVZBEG, Me.txtINVZBEG.Text) Then
                Message(m_xmlressources.m_S_Row("MsgNum"))
                NavigatePanel(1)
                Me.txtINVZBEG.Focus()
                Me.txtINVZBEG.SelectAll()
                Exit Function
            End If

            If Not Numeric(Me.txtINVZEND, Me.txtINVZEND.Text) Then
                Message(m_xmlressources.m_S_Row("MsgNum"))
                NavigatePanel(1)
                Me.txtINVZEND.Focus()
                Me.txtINVZEND.SelectAll()
                Exit Function
            End If

            ' txtPNUMMER may stay empty; it is checked as a number only when something was
            ' entered.
            If Not Me.txtPNUMMER.Text = String.Empty Then
                If Not Numeric(Me.txtPNUMMER, Me.txtPNUMMER.Text) Then
                    Message(m_xmlressources.m_S_Row("MsgNum"))
                    NavigatePanel(1)
                    Me.txtPNUMMER.Focus()
                    Me.txtPNUMMER.SelectAll()
                    Exit Function
                End If
            End If

            If Not CheckDeph(Me.txtINVZBEG.Text, Me.txtINVZEND.Text) Then
                Message(m_xmlressources.m_S_Row("Msg4"))
                NavigatePanel(1)
                Me.txtINVZBEG.Focus()
                Me.txtINVZBEG.SelectAll()
                Exit Function
            End If
        End If
        ' The emptiness checks above compare the untrimmed text. Trimming happens only here, after
        ' every check has passed.
        TrimValueFromTextbox(Me)
        Return True
    End Function

    ''' <summary>
    ''' Returns 1 to 4 for the first empty box among begin, end, PART and PMat. When none is empty
    ''' it returns 0, the Int32 default for a Function that ends without Return. txtPUNTER is not
    ''' required.
    ''' </summary>
    Private Function CheckStringEmpty() As Int32
        If Me.txtINVZBEG.Text = String.Empty Then Return 1
        If Me.txtINVZEND.Text = String.Empty Then Return 2
        If Me.txtPART.Text = String.Empty Then Return 3
        If Me.txtPMat.Text = String.Empty Then Return 4
    End Function


    ''' <summary>
    ''' Leaves correction mode, then picks the first matching case. With no drill, only the form
    ''' navigation buttons stay enabled. With no samples, Add and form navigation are enabled. With
    ''' one sample, all four sample navigation buttons are disabled. At index 0 of several, First
    ''' and Previous are disabled. In the middle, everything is enabled. At the last index, Next and
    ''' Last are disabled.
    ''' </summary>
    Private Sub SetControls()
        Dim samplecount As Int32 = m_Bohrung.m_Samples.GetCount

        ' Correction mode is undone only when all three lookup boxes are editable, which is the
        ' state btnKorr_Click sets.
        If Not txtPART.ReadOnly And Not txtPMat.ReadOnly And Not txtPUNTER.ReadOnly Then
            txtPART.ReadOnly = True
            txtPMat.ReadOnly = True
            txtPUNTER.ReadOnly = True
            btnKorr.BackColor = System.Drawing.SystemColors.Control
        End If

        '------Wenn keine Bohrung vorhanden
        If m_globals.is_Drill_available = False Then
            SetControlStatus(Me, False)
            btnFrmNext.Enabled = True
            btnFrmPrev.Enabled = True
            Exit Sub
        End If


        '------- Prüfungen und Konfiguration anpassel -----------
        If m_ActiveSample = 0 And samplecount = 0 Then
            SetControlStatus(Me, False)
            btnSampleAdd.Enabled = True
            btnFrmNext.Enabled = True
            btnFrmPrev.Enabled = True
            Exit Sub
        End If

        If m_ActiveSample = 0 And samplecount = 1 Then
            SetControlStatus(Me, True)
            btnSampleFirst.Enabled = False
            btnSamplePrev.Enabled = False
            btnSampleNext.Enabled = False
            btnSampleLast.Enabled = False
            If clsGlobals.m_Manuell = True Then
                txtID.ReadOnly = False
            Else
                txtID.ReadOnly = True
            End If
            If m_ScannerIn Then
                btnOpen.Enabled = True
                btnScan.Enabled = False
            Else
                btnOpen.Enabled = False
                btnScan.Enabled = False
            End If
            Exit Sub
        End If


        ' Reaching this point with index 0 means at least two samples, because the one-sample case
        ' has already returned.
        If m_ActiveSample = 0 And samplecount > 0 Then
            SetControlStatus(Me, True)
            btnSampleFirst.Enabled = False
            btnSamplePrev.Enabled = False
            If clsGlobals.m_Manuell = True Then
                txtID.ReadOnly = False
            Else
                txtID.ReadOnly = True
            End If
            If m_ScannerIn Then
                btnOpen.Enabled = True
                btnScan.Enabled = False
            Else
                btnOpen.Enabled = False
                btnScan.Enabled = False
            End If
            Exit Sub
        End If

        ' In the middle case the scanner buttons keep whatever state SetControlStatus gave them.
        ' For example, with 5 samples, index 2 lands here and index 4 falls through to the
        ' last-sample case.
        If m_ActiveSample > 0 And samplecount > 0 And m_ActiveSample < m_Bohrung.m_Samples.GetCount - 1 Then
            SetControlStatus(Me, True)
            If clsGlobals.m_Manuell = True Then
                txtID.ReadOnly = False
            Else
                txtID.ReadOnly = True
            End If
            Exit Sub
        End If

        If m_ActiveSample = m_Bohrung.m_Samples.GetCount - 1 Then
            SetControlStatus(Me, True)
            btnSampleNext.Enabled = False
            btnSampleLast.Enabled = False
            If clsGlobals.m_Manuell = True Then
                txtID.ReadOnly = False
            Else
                txtID.ReadOnly = True
            End If
            If m_ScannerIn Then
                btnOpen.Enabled = True
                btnScan.Enabled = False
            Else
                btnOpen.Enabled = False
                btnScan.Enabled = False
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Disables input and points the shared search form at the SSGPUNT table. It passes this form
    ''' and txtPUNTER to Init_Form_ONE, binds the grid to the table "Tabelle", and shows the search
    ''' form non-modally. The other two search buttons differ only in the table, file name and
    ''' target box.
    ''' </summary>
    Private Sub btnPUNTER_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPUNTER.Click
        Me.InputPanel1.Enabled = False
        Me.m_Search.m_WbGenerals = False
        Me.m_Search.BA(8) = True
        m_Search.InitForm(m_wbSSGPUNT, "SSGPUNT.xml")
        m_Search.Init_Form_ONE(Me, Me.txtPUNTER)
        m_Search.DataGrid1.DataSource = m_wbSSGPUNT.GetDataSource.Tables("Tabelle")
        m_Search.Show()
    End Sub

    Private Sub btnPART_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPART.Click
        Me.InputPanel1.Enabled = False
        Me.m_Search.m_WbGenerals = False
        Me.m_Search.BA(8) = True
        m_Search.InitForm(m_wbSSGPART, "SSGPART.xml")
        m_Search.Init_Form_ONE(Me, Me.txtPART)
        m_Search.DataGrid1.DataSource = m_wbSSGPART.GetDataSource.Tables("Tabelle")
        m_Search.Show()
    End Sub

    Private Sub btnPMat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPMat.Click
        Me.InputPanel1.Enabled = False
        Me.m_Search.m_WbGenerals = False
        Me.m_Search.BA(8) = True
        m_Search.InitForm(m_wbSSGPMAT, "SSGPMAT.xml")
        m_Search.Init_Form_ONE(Me, Me.txtPMat)
        m_Search.DataGrid1.DataSource = m_wbSSGPMAT.GetDataSource.Tables("Tabelle")
        m_Search.Show()
    End Sub

    ''' <summary>
    ''' The cut, copy, paste and delete menus act on the focused TextBox among the direct children
    ''' of the form's panels. They use the string store in clsGlobals, not the system clipboard. A
    ''' text box placed outside a panel, or nested deeper, is not reached.
    ''' </summary>
    Private Sub MenuItemAusschneiden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        For Each c As Control In Me.Controls
            If TypeOf c Is Panel Then
                For Each ctl As Control In c.Controls
                    If TypeOf ctl Is TextBox Then
                        If ctl.Focused Then
                            clsGlobals.SetStringCopy(ctl.Text)
                            ctl.Text = String.Empty
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub MenuItemKopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        For Each c As Control In Me.Controls
            If TypeOf c Is Panel Then
                For Each ctl As Control In c.Controls
                    If TypeOf ctl Is TextBox Then
                        If ctl.Focused Then
                            clsGlobals.SetStringCopy(ctl.Text)
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub MenuItemEinfuegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        For Each c As Control In Me.Controls
            If TypeOf c Is Panel Then
                For Each ctl As Control In c.Controls
                    If TypeOf ctl Is TextBox Then
                        If ctl.Focused Then
                            ctl.Text = clsGlobals.GetStringCopy()
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    Private Sub MenuItemLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        For Each c As Control In Me.Controls
            If TypeOf c Is Panel Then
                For Each ctl As Control In c.Controls
                    If TypeOf ctl Is TextBox Then
                        If ctl.Focused Then
                            ctl.Text = String.Empty
                        End If
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every validation and info message goes through here with the caption from InitFrm.
    ''' </summary>
    Private Sub Message(ByVal AMessage As String)
        MessageBox.Show(AMessage, MsgCaption, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    ''' <summary>
    ''' Toggles correction mode. If all three lookup boxes are editable, they become read-only
    ''' again. Otherwise, even if only one of them is read-only, all three become editable and the
    ''' button turns red.
    ''' </summary>
    Private Sub btnKorr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKorr.Click
        If Not txtPART.ReadOnly And Not txtPMat.ReadOnly And Not txtPUNTER.ReadOnly Then
            txtPART.ReadOnly = True
            txtPMat.ReadOnly = True
            txtPUNTER.ReadOnly = True
            btnKorr.BackColor = System.Drawing.SystemColors.Control
        Else
            txtPART.ReadOnly = False
            txtPMat.ReadOnly = False
            txtPUNTER.ReadOnly = False
            btnKorr.BackColor = System.Drawing.Color.Red
        End If
    End Sub

    ''' <summary>
    ''' The caption doubles as the open or closed state. If Scanner is Nothing, the button disables
    ''' itself. When ScanOpenDevice or ScanCloseDevice throws, the caption and btnScan keep their
    ''' previous state, because the exception comes before those assignments.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Threading.Thread.Sleep(100)
        If Scanner Is Nothing Then
            Me.btnOpen.Enabled = False
            Exit Sub
        End If
        Try
            If Me.btnOpen.Text = m_xmlressources.m_GE_Row("btnScannerOn") Then
                Scanner.ScanOpenDevice()
                Me.btnOpen.Text = m_xmlressources.m_GE_Row("btnScannerOff")
                Me.btnScan.Enabled = True
            ElseIf Me.btnOpen.Text = m_xmlressources.m_GE_Row("btnScannerOff") Then
                Scanner.ScanCloseDevice()
                Me.btnOpen.Text = m_xmlressources.m_GE_Row("btnScannerOn")
                Me.btnScan.Enabled = False
            End If

        Catch ex As SocketScannerException
            MessageBox.Show(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Any exception escaping OnScannerTrigger is ignored here.
    ''' </summary>
    Private Sub btnScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScan.Click
        Try
            OnScannerTrigger()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A SocketScannerException from ScanInit is shown to the user rather than passed to the Load
    ''' handler.
    ''' </summary>
    Private Sub InitializeScanner()
        Try
            Scanner.ScanInit()

            ' Catching our exception for error handling
        Catch ex As SocketScannerException
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    '3 - Scanning the device - Trigger a scan session

    Private Sub OnScannerTrigger()
        ' txtID is cleared before the trigger so the ScannerData handler can write the new result
        ' into it. If the trigger throws, the previous ID is put back.
        Dim oldID As String = Me.txtID.Text
        Try
            ' Calling ScanTrigger triggers the scanner to actually scan a barcode, 
            ' Or initiate a passive RFID scan
            Me.txtID.Text = String.Empty
            Scanner.ScanTrigger()
            ' Catching our exception for error handling
        Catch ex As SocketScannerException
            Me.txtID.Text = oldID
            MessageBox.Show(ex.ToString)
        End Try
    End Sub

    ' Handles scanner insertion (puck has been inserted on the device)
    Private Sub socketScanner_ScannerInsertion(ByVal args As FenleRio.Scan.ScannerEventArgs) Handles Scanner.ScannerInsertion
        ' SetControls re-evaluates btnOpen now that m_ScannerIn is True.
        m_ScannerIn = True
        m_ScannerOut = False
        SetControls()
    End Sub

    ' Handles scanner removal (puck has been removed from the device)
    Private Sub socketScanner_ScannerRemoval(ByVal args As FenleRio.Scan.ScannerEventArgs) Handles Scanner.ScannerRemoval
        ' After removal, SetControls disables btnOpen on its next matching case.
        m_ScannerIn = False
        m_ScannerOut = True
        SetControls()
    End Sub

    ' ----------------------------
    ' 5 - Event Handlers (Optional)
    '------------------------------------

    ' Handles incoming data events (barcode was scanned or tag was inventoried)
    Private Sub socketScanner_ScannerData() Handles Scanner.ScannerData
        ' The scanned data replaces txtID. Errors are ignored, which leaves txtID as it was, and
        ' that is empty right after a trigger.
        Try
            ' Getting data from the device by calling ScanGetData returns our data in XML format
            Me.txtID.Text = Scanner.ScanGetData()
        Catch
            ' Catching our exception for error handling
        End Try
    End Sub
End Class
