' Form for the general data of one drilling. It fills text boxes from m_bohrung.m_generals, checks
' them and writes them back when the user leaves for the previous or next form, and feeds eight
' word lists (clsWB) that the shared search form offers as choices. The constructor and then
' InitFrm must run before the form loads or InitData is called, because InitFrm creates the word
' lists and reads every caption and message text from the resource rows. A background thread reads
' NMEA lines from the serial port and hands each one to DatenExtrahieren on the UI thread through
' Invoke, and the parsed UTC time can then set the device clock. An optional RFID scanner fills
' the ID box through its events.
Option Explicit On
Imports System
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.IO.Ports

Public Class FrmGenerals

#Region "GPS Variablen"
    ''' <summary>
    ''' Port that the reading thread opens, reads and closes; it is SerialPort1, handed over in GPS
    ''' just before the thread starts.
    ''' </summary>
    Dim ComPort As IO.Ports.SerialPort
    Dim ThreadLeseschleife As System.Threading.Thread
    ''' <summary>
    ''' Stop flag for Leseschleife: GPS clears it before starting the thread and SerialPortClose
    ''' sets it. The loop checks it once per line or timeout, so the port closes only after the
    ''' current read ends, up to about a second later.
    ''' </summary>
    Public ThreadAbbrechen As Boolean
    Private Delegate Sub MyDelegate()
    ''' <summary>
    ''' Latest $GPGGA and $GPRMC sentences, written by the reading thread and parsed by
    ''' DatenExtrahieren on the UI thread. Each keeps its last line until a newer one of the same
    ''' kind arrives.
    ''' </summary>
    Private GGAZeile As String = ""
    Private RMCZeile As String = ""
    ''' <summary>
    ''' Position parts filled by Position: whole degrees, minutes and seconds plus the hemisphere
    ''' letter, with m_lng and m_brt as the formatted text, empty while there is no fix.
    ''' </summary>
    Private m_lng As String = ""
    Private m_lng_grad As Integer = 0
    Private m_lng_min As Integer = 0
    Private m_lng_sec As Integer = 0
    Private m_lng_richtung As String = ""
    Private m_brt As String = ""
    Private m_brt_grad As Integer = 0
    Private m_brt_min As Integer = 0
    Private m_brt_sec As Integer = 0
    Private m_brt_richtung As String = ""
    Private hoehe As Double = 0
    ''' <summary>
    ''' Last GPS date and time in UTC, built from the RMC time and date. It is Shared, so every
    ''' instance of this form writes the same value.
    ''' </summary>
    Public Shared m_Date As Date
    ''' <summary>
    ''' Two-digit year and UTC time fields from the last RMC line, set by setTime and read by
    ''' btnSystime_Click to set the clock.
    ''' </summary>
    Private nsd As NewDateTimeFromGPS
    ''' <summary>
    ''' Speed over ground from RMC field 7, kept as the unconverted number of the sentence; Shared
    ''' like m_Date.
    ''' </summary>
    Public Shared m_speed As Double
    ''' <summary>
    ''' Parsed fix that ShowDaten displays; its members are set only in DatenExtrahieren.
    ''' </summary>
    Private gpsdaten As New Daten()
    Private m_gpssettings As clsGPS
    Private m_MsgGpsOpen As String
    Private m_MsgGpsClose As String
#End Region

    ''' <summary>
    ''' Same field order and 16-bit sizes as the Win32 SYSTEMTIME, so it can be passed ByRef to
    ''' SetLocalTime.
    ''' </summary>
    Private Structure SYSTEMTIME
        Public year As Short
        Public month As Short
        Public dayOfWeek As Short
        Public day As Short
        Public hour As Short
        Public minute As Short
        Public second As Short
        Public milliseconds As Short
    End Structure

    ''' <summary>
    ''' Same layout as SYSTEMTIME, but year holds only the two digits of the RMC date and the time
    ''' stays UTC until btnSystime_Click adds the offset.
    ''' </summary>
    Private Structure NewDateTimeFromGPS
        Public year As Short
        Public month As Short
        Public dayOfWeek As Short
        Public day As Short
        Public hour As Short
        Public minute As Short
        Public second As Short
        Public milliseconds As Short
    End Structure

    ''' <summary>
    ''' Sets the device's local clock through coredll, the Windows CE system library; the Boolean
    ''' result is not read.
    ''' </summary>
    Private Declare Function SetLocalTime Lib "coredll.dll" (ByRef time As SYSTEMTIME) As Boolean


    Private sysTime As SYSTEMTIME
    Private sysDate As NewDateTimeFromGPS
    ''' <summary>
    ''' Dictionary name of the word list being handled. The word-list buttons set it before MakeWB,
    ''' which passes it on to WriteWb and the search form.
    ''' </summary>
    Private m_wbname As String
    Private m_wbTag As String
    ''' <summary>
    ''' One word list per text field. InitFrm loads each one from its own dictionary into its own
    ''' list member.
    ''' </summary>
    Private m_WbDrillName As clsWB
    Private m_WbObjekt As clsWB
    Private m_WbLocation As clsWB
    Private m_WbPrincipal As clsWB
    Private m_WbDrillCompany As clsWB
    Private m_WbUser As clsWB
    Private m_WbProjekt As clsWB
    Private m_WbSupervision As clsWB
    Private m_globals As clsGlobals
    Private m_bohrung As clsBohrung
    Private m_Next As FrmLayer
    Private m_Prev As FrmDrill
    Private m_search As FrmSearch
    Private m_FStream As FileStream
    Private m_SWriter As StreamWriter
    ''' <summary>
    ''' Set by the scanner insertion and removal events; setControls enables the open button only
    ''' while a scanner is in.
    ''' </summary>
    Private m_ScannerIsIn As Boolean = False
    Private m_ScannerIsOut As Boolean = False
    Private m_MsgScannerIniError As String
    Private m_xmlressources As clsXmlRessources

#Region "Objekt Binder"

    Private WithEvents m_Scanner As FenleRio.Scan.Scanner
    Private WithEvents imageLoader As MyImageLoader.Loader
    Private WithEvents paintForm As MyPaint.Paint
    Private WithEvents m_Events As clsEvents
#End Region


#Region "Grapic"
    Private graphics As Graphics
    Private bitmap As Bitmap
#End Region

#Region "Strings"
    Private Caption As String
    Private MsgCaption As String
#End Region
    ''' <summary>
    ''' Stores the shared drilling, settings, events, GPS port settings and text resources. Nothing
    ''' is read from them until Load and InitFrm.
    ''' </summary>
    Public Sub New(ByVal Bohrung As clsBohrung, ByVal globals As clsGlobals, ByVal events As clsEvents, ByVal gps As clsGPS, ByVal xmlressources As clsXmlRessources)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        m_bohrung = Bohrung
        m_globals = globals
        m_Events = events
        m_gpssettings = gps
        m_xmlressources = xmlressources
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
    ''' <summary>
    ''' Prepares the RFID scanner when RFID input is configured. The scanner API DLL must exist in
    ''' \Windows; otherwise a message is shown and the method returns at once.
    ''' </summary>
    Private Sub FrmGenerals_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If m_globals.m_RFID Then
            If Not File.Exists("\Windows\ScanAPI.dll") Then
                ' m_MsgScannerIniError is read from the resources in InitFrm, so it holds text
                ' only if InitFrm ran before the form loaded.
                Message(m_MsgScannerIniError)
                Exit Sub
            End If
            m_Scanner = New FenleRio.Scan.Scanner
            If m_Scanner Is Nothing Then
                Exit Sub
            End If
            Try
                InitializeScanner()

            Catch ex As FenleRio.Scan.SocketScannerException
                MessageBox.Show(ex.ToString)
            End Try
        End If
        ' Both scanner buttons start disabled; setControls enables btnOpen once an insertion event
        ' reports a scanner.
        btnOpen.Enabled = False
        btnScan.Enabled = False
    End Sub
    ''' <summary>
    ''' Links this form to its neighbours and the search form, loads the eight word lists and sets
    ''' all captions from the resource rows. The CType casts throw if the forms passed are not of
    ''' the expected types.
    ''' </summary>
    Public Sub InitFrm(ByVal NextForm As Form, ByVal PrevForm As Form, ByVal searchForm As Form)
        m_Next = CType(NextForm, FrmLayer)
        m_Prev = CType(PrevForm, FrmDrill)
        m_search = CType(searchForm, FrmSearch)
        m_wbname = String.Empty
        m_wbTag = "Value"
        m_WbDrillName = New clsWB(m_Events, m_globals)
        m_WbObjekt = New clsWB(m_Events, m_globals)
        m_WbLocation = New clsWB(m_Events, m_globals)
        m_WbPrincipal = New clsWB(m_Events, m_globals)
        m_WbDrillCompany = New clsWB(m_Events, m_globals)
        m_WbUser = New clsWB(m_Events, m_globals)
        m_WbProjekt = New clsWB(m_Events, m_globals)
        m_WbSupervision = New clsWB(m_Events, m_globals)
        ' Each list is read from its dictionary name with the tag "Value" into that object's own
        ' list member. Navigate and MakeWB later write to the same names.
        m_WbDrillName.initWbGenerals("Bohrungsname", m_wbTag, m_WbDrillName.m_arrDrillName)
        m_WbObjekt.initWbGenerals("Objekt", m_wbTag, m_WbObjekt.m_arrObjekt)
        m_WbLocation.initWbGenerals("Ort", m_wbTag, m_WbLocation.m_arrLocation)
        m_WbPrincipal.initWbGenerals("Auftraggeber", m_wbTag, m_WbPrincipal.m_arrPrincipal)
        m_WbDrillCompany.initWbGenerals("Firma", m_wbTag, m_WbDrillCompany.m_arrDrillCompanay)
        m_WbUser.initWbGenerals("Users", m_wbTag, m_WbUser.m_arrUsers)
        m_WbProjekt.initWbGenerals("Projekt", m_wbTag, m_WbProjekt.m_arrProjekt)
        m_WbSupervision.initWbGenerals("Aufsicht", m_wbTag, m_WbSupervision.m_arrSupervision)

        ''-------------------------------------------------------------------------------------
        With m_xmlressources
            ' BackColor is not qualified with a dot, so even inside the With block it is the
            ' form's own colour, not a resource value.
            Panel1.BackColor = BackColor
            Panel2.BackColor = BackColor
            Panel3.BackColor = BackColor
            Panel4.BackColor = BackColor
            btnOpen.BackColor = BackColor
            btnScan.BackColor = BackColor

            Caption = CType(.m_GE_Row.Item("Caption"), String)
            lbl1.Text = CType(.m_GE_Row.Item("lbl1"), String)
            lbl2.Text = CType(.m_GE_Row.Item("lbl2"), String)
            lbl3.Text = CType(.m_GE_Row.Item("lbl3"), String)
            lbl4.Text = CType(.m_GE_Row.Item("lbl4"), String)
            lbl5.Text = CType(.m_GE_Row.Item("lbl5"), String)
            lbl6.Text = CType(.m_GE_Row.Item("lbl6"), String)
            lbl7.Text = CType(.m_GE_Row.Item("lbl7"), String)
            lbl8.Text = CType(.m_GE_Row.Item("lbl8"), String)
            lbl9.Text = CType(.m_GE_Row.Item("lbl9"), String)
            lbl10.Text = CType(.m_GE_Row.Item("lbl10"), String)
            lbl11.Text = CType(.m_GE_Row.Item("lbl11"), String)
            lbl12.Text = CType(.m_GE_Row.Item("lbl12"), String)
            lbl13.Text = CType(.m_GE_Row.Item("lbl13"), String)
            lbl14.Text = CType(.m_GE_Row.Item("lbl14"), String)
            lbl15.Text = CType(.m_GE_Row.Item("lbl15"), String)
            lblSatCount.Text = CType(.m_GE_Row.Item("lblSatCount"), String)
            lblTime.Text = CType(.m_GE_Row.Item("lblTime"), String)
            ' The label for the ID box follows the input mode. Manual entry wins when more than
            ' one flag is set, and only manual mode enables the box here.
            If clsGlobals.m_Manuell Then
                lblID.Text = CType(.m_GE_Row.Item("lblManuel"), String)
                txtID.Enabled = True
            ElseIf clsGlobals.m_RFID Then
                lblID.Text = CType(.m_GE_Row.Item("lblRFID"), String)
            ElseIf clsGlobals.m_Barcode Then
                lblID.Text = CType(.m_GE_Row.Item("lblBarcode"), String)
            End If

            btnOpen.Text = CType(.m_GE_Row.Item("btnScannerOn"), String)
            btnScan.Text = CType(.m_GE_Row.Item("btnScann"), String)

            mnuPanel1.Text = CType(.m_GE_Row.Item("mnuPanel1"), String)
            mnuPanel2.Text = CType(.m_GE_Row.Item("mnuPanel2"), String)
            mnuPanel3.Text = CType(.m_GE_Row.Item("mnuPanel3"), String)
            mnuGPSOnOff.Text = CType(.m_GE_Row.Item("mnuGPSOn"), String)
            mnuDocuments.Text = CType(.m_GE_Row.Item("mnuDraw"), String)
            ' MsgCaption and the scanner error text come from m_C_Row; the other texts come from
            ' m_GE_Row.
            MsgCaption = CType(.m_C_Row.Item("MsgCaption"), String)
            m_MsgGpsOpen = CType(.m_GE_Row.Item("MsgPortOpen"), String)
            m_MsgGpsClose = CType(.m_GE_Row.Item("MsgPortClose"), String)
            m_MsgScannerIniError = CType(.m_C_Row.Item("MsgScannerError"), String)
        End With

        ''-------------------------------------------------------------------------------------
        Me.Text = Caption
        PgbSat.Enabled = False
        lblSatCount.Enabled = False

    End Sub
    ''' <summary>
    ''' Resets the form for the current drilling: it shows panel 1, clears every box and the
    ''' drilling's objects, then reloads from XML when a drilling is available. Without one, only
    ''' the placeholder label is set, and setControls(2) leaves just the navigation buttons usable.
    ''' </summary>
    Public Sub InitData()
        PgbSat.Value = 0
        btnSystime.Enabled = False
        NavigatePanel(1)
        Panel4.Visible = True
        ' Clearing happens before readXml, so boxes that FillControls does not reach stay empty
        ' rather than showing the previous drilling.
        ClearControlsFromPanel(Me)
        m_bohrung.ClearAllObjekts()

        If m_globals.is_Drill_available Then
            m_bohrung.readXml()
            ' Entry 2 is the drilling name. It is replaced by the current file name, so the name
            ' box shows the file being edited.
            If m_bohrung.m_generals.Count <> 0 Then
                m_bohrung.m_generals.Item(2) = clsGlobals.DrillFile
            End If
            FillControls()
            ' Defaults for the required fields, because Navigate refuses to leave the form while
            ' the short name or the drilling name is empty.
            If txtKurzbezeichnung.Text = String.Empty Then
                txtKurzbezeichnung.Text = "KB"
            End If
            If txtBohrungsName.Text = String.Empty Then
                txtBohrungsName.Text = clsGlobals.DrillFile
            End If
            If txtProjekt.Text = String.Empty Then
                txtProjekt.Text = clsGlobals.ProjektFolder
            End If
            lblBohrung.Text = clsGlobals.DrillFile
            setControls(1)

        Else
            lblBohrung.Text = CType(m_xmlressources.m_GE_Row.Item("lblBohrung"), String)
            setControls(2)
        End If
    End Sub
    Public Sub ClearControls()
        ClearControlsFromPanel(Me)
    End Sub
    ''' <summary>
    ''' Rebuilds m_generals as 17 entries in a fixed order that FillControls reads back by index 0
    ''' to 16, so any change here must be mirrored there. Nothing is written when no drill file is
    ''' set.
    ''' </summary>
    Private Sub saveGenerals()
        If clsGlobals.DrillFile <> String.Empty Then
            TrimValueFromTextbox(Me)
            With m_bohrung
                .m_generals.Clear()
                .m_generals.Add(txtID.Text)
                .m_generals.Add(txtKurzbezeichnung.Text)
                .m_generals.Add(txtBohrungsName.Text)
                .m_generals.Add(txtObjekt.Text)
                .m_generals.Add(txtOrt.Text)
                .m_generals.Add(txtXKoord.Text)
                .m_generals.Add(txtYKoord.Text)
                .m_generals.Add(txtZKoord.Text)
                .m_generals.Add(txtTimeUTC.Text)
                .m_generals.Add(txtAuftraggeber.Text)
                .m_generals.Add(txtBohrFirma.Text)
                .m_generals.Add(txtBearbeiter.Text)
                ' The dates are stored as Date values, not as text; FillControls reads them back
                ' with CDate.
                .m_generals.Add(pickerFrom.Value)
                .m_generals.Add(pickerTo.Value)
                .m_generals.Add(txtProjekt.Text)
                .m_generals.Add(txtAufsicht.Text)
                .m_generals.Add(txtBemerkung.Text)
            End With
        End If
    End Sub
    ''' <summary>
    ''' Copies the 17 entries of m_generals into the boxes, then calls MakeCopyFromGenerals. Any
    ''' exception, for example a list with fewer than 17 entries or a value CDate cannot read, is
    ''' caught into aware. The boxes after the failing one keep their old text, and
    ''' MakeCopyFromGenerals is not called.
    ''' </summary>
    Public Sub FillControls()
        Dim aware As Exception
        With m_bohrung
            Try
                If .m_generals.Count > 0 Then
                    txtID.Text = CStr(.m_generals.Item(0))
                    txtKurzbezeichnung.Text = CStr(.m_generals.Item(1))
                    txtBohrungsName.Text = CStr(.m_generals.Item(2))
                    txtObjekt.Text = CStr(.m_generals.Item(3))
                    txtOrt.Text = CStr(.m_generals.Item(4))
                    txtXKoord.Text = CStr(.m_generals.Item(5))
                    txtYKoord.Text = CStr(.m_generals.Item(6))
                    txtZKoord.Text = CStr(.m_generals.Item(7))
                    txtTimeUTC.Text = CStr(.m_generals.Item(8))
                    txtAuftraggeber.Text = CStr(.m_generals.Item(9))
                    txtBohrFirma.Text = CStr(.m_generals.Item(10))
                    txtBearbeiter.Text = CStr(.m_generals.Item(11))
                    pickerFrom.Value = CDate(.m_generals.Item(12))
                    pickerTo.Value = CDate(.m_generals.Item(13))
                    txtProjekt.Text = CStr(.m_generals.Item(14))
                    txtAufsicht.Text = CStr(.m_generals.Item(15))
                    txtBemerkung.Text = CStr(.m_generals.Item(16))
                End If
                .MakeCopyFromGenerals()
            Catch ex As Exception
                aware = ex
            End Try
        End With
    End Sub
    Private Sub btnFrmPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFrmPrev.Click
        Navigate(1)
    End Sub
    Private Sub btnFrmNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFrmNext.Click
        Navigate(2)
    End Sub
    ''' <summary>
    ''' Leaves the form: Index 1 goes back to FrmDrill and 2 goes forward to FrmLayer. Without a
    ''' drilling it switches at once. Otherwise it checks the required fields and the date range,
    ''' stores new words, saves changes and stops the scanner and GPS, and only then swaps the
    ''' forms.
    ''' </summary>
    Private Sub Navigate(ByVal Index As Integer)

        ' With no drilling there is nothing to check or save, and the scanner and GPS are left as
        ' they are.
        If Not m_globals.is_Drill_available Then
            If Index = 1 Then
                m_Prev.Activated_Form(clsGlobals.DrillFile, 0)
                m_Prev.Show()
            ElseIf Index = 2 Then
                m_Next.InitData()
                m_Next.Show()
            End If
            Me.Hide()
            Exit Sub
        End If
        ' Short name and drilling name are required; the user is sent to panel 1 with the focus on
        ' the empty box. Only the short-name case also turns on the input panel.
        If txtKurzbezeichnung.Text = String.Empty Then
            Message(CStr(m_xmlressources.m_GE_Row.Item("MsgDutyField")))
            NavigatePanel(1)
            txtKurzbezeichnung.Focus()
            InputPanel1.Enabled = True
            Exit Sub
        End If
        If txtBohrungsName.Text = String.Empty Then
            Message(CStr(m_xmlressources.m_GE_Row.Item("MsgDutyField")))
            NavigatePanel(1)
            txtBohrungsName.Focus()
            Exit Sub
        End If
        Dim DatFrom As Date = pickerFrom.Value
        Dim DatTo As Date = pickerTo.Value
        ' Compare > 0 means From lies after To, which is rejected and shows panel 3. Equal values
        ' pass.
        If DateTime.Compare(DatFrom, DatTo) > 0 Then
            Message(CStr(m_xmlressources.m_GE_Row.Item("MsgDate")))
            NavigatePanel(3)
            Exit Sub
        End If
        ' Controls stay disabled while the word lists and the XML are written, and are enabled
        ' again at the end.
        enable_disable_Controls(Me, False)
        m_wbname = "Bohrungsname"
        ' Each field's current text is added to its word list and dictionary if it is not empty
        ' and not listed yet; see WriteWb.
        WriteWb(m_WbDrillName, txtBohrungsName.Text, m_WbDrillName.m_arrDrillName, m_wbname, m_wbTag)
        m_wbname = "Objekt"
        WriteWb(m_WbObjekt, txtObjekt.Text, m_WbObjekt.m_arrObjekt, m_wbname, m_wbTag)
        m_wbname = "Ort"
        WriteWb(m_WbLocation, txtOrt.Text, m_WbLocation.m_arrLocation, m_wbname, m_wbTag)
        m_wbname = "Auftraggeber"
        WriteWb(m_WbPrincipal, txtAuftraggeber.Text, m_WbPrincipal.m_arrPrincipal, m_wbname, m_wbTag)
        m_wbname = "Firma"
        WriteWb(m_WbDrillCompany, txtBohrFirma.Text, m_WbDrillCompany.m_arrDrillCompanay, m_wbname, m_wbTag)
        m_wbname = "Users"
        WriteWb(m_WbUser, txtBearbeiter.Text, m_WbUser.m_arrUsers, m_wbname, m_wbTag)
        m_wbname = "Projekt"
        WriteWb(m_WbProjekt, txtProjekt.Text, m_WbProjekt.m_arrProjekt, m_wbname, m_wbTag)
        m_wbname = "Aufsicht"
        WriteWb(m_WbSupervision, txtAufsicht.Text, m_WbSupervision.m_arrSupervision, m_wbname, m_wbTag)
        m_wbname = String.Empty
        m_search.BA(1) = False

        ' saveGenerals rebuilds m_generals from the boxes. The XML file is written only when
        ' IsDifferent reports a change.
        If clsGlobals.DrillFile <> String.Empty Then
            saveGenerals()
            If m_bohrung.IsDifferent Then
                m_bohrung.writeDataToXml()
            End If
        End If
        ' The scanner state is read from the button text: showing the off text means the device is
        ' open, so it is closed and the button reset.
        If btnOpen.Text = m_xmlressources.m_GE_Row.Item("btnScannerOff") Then
            m_Scanner.ScanCloseDevice()
            btnOpen.Text = CStr(m_xmlressources.m_GE_Row.Item("btnScannerOn"))
            btnScan.Enabled = False
        End If
        ' SerialPortClose only sets the stop flag; the reading thread closes the port itself after
        ' its current read.
        If SerialPort1.IsOpen Then
            SerialPortClose()
        End If
        If Index = 1 Then
            m_Prev.Activated_Form(clsGlobals.DrillFile, 0)
            m_Prev.Show()
            Me.Hide()
        End If
        If Index = 2 Then
            Cursor.Current = Cursors.WaitCursor
            m_Next.InitData()
            Cursor.Current = Cursors.Default
            m_Next.Show()
            Me.Hide()
        End If
        If InputPanel1.Enabled Then
            InputPanel1.Enabled = False
        End If
        enable_disable_Controls(Me, True)
    End Sub
    ''' <summary>
    ''' Shows one of three panels and marks its menu item with brackets. For example, Index 2 shows
    ''' Panel2 at (0, 25) and wraps its caption as [caption]. Index 4 also shows panel 2 and toggles
    ''' GPS. Any exception is shown in a message box.
    ''' </summary>
    Private Sub NavigatePanel(ByVal Index As Integer)
        Try
            If Index = 1 Then
                Panel1.Visible = True
                Panel2.Visible = False
                Panel3.Visible = False
                mnuPanel1.Text = CStr("[" + m_xmlressources.m_GE_Row.Item("mnuPanel1") + "]")
                mnuPanel2.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuPanel2"))
                mnuPanel3.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuPanel3"))
                mnuDocuments.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuDraw"))
            End If
            If Index = 2 Then
                Panel1.Visible = False
                Panel3.Visible = False
                Panel2.Visible = True
                Panel2.Left = 0
                Panel2.Top = 25
                mnuPanel1.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuPanel1"))
                mnuPanel2.Text = CStr("[" + m_xmlressources.m_GE_Row.Item("mnuPanel2") + "]")
                mnuPanel3.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuPanel3"))
                mnuDocuments.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuDraw"))
            End If
            If Index = 3 Then
                Panel1.Visible = False
                Panel2.Visible = False
                Panel3.Visible = True
                Panel3.Left = 0
                Panel3.Top = 25
                mnuPanel1.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuPanel1"))
                mnuPanel2.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuPanel2"))
                mnuPanel3.Text = CStr("[" + m_xmlressources.m_GE_Row.Item("mnuPanel3") + "]")
                mnuDocuments.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuDraw"))
            End If
            If Index = 4 Then
                Panel1.Visible = False
                Panel3.Visible = False
                Panel2.Visible = True
                Panel2.Left = 0
                Panel2.Top = 25
                mnuPanel1.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuPanel1"))
                mnuPanel2.Text = CStr("[" + m_xmlressources.m_GE_Row.Item("mnuPanel2") + "]")
                mnuPanel3.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuPanel3"))
                mnuDocuments.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuDraw"))
                ' The GPS state is read from the menu text: the on text means the port is closed,
                ' so it is opened and the text switched to off, and the other way round.
                If mnuGPSOnOff.Text = m_xmlressources.m_GE_Row.Item("mnuGPSOn") Then
                    mnuGPSOnOff.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuGPSOff"))
                    SerialPortOpen()
                ElseIf mnuGPSOnOff.Text = m_xmlressources.m_GE_Row.Item("mnuGPSOff") Then
                    mnuGPSOnOff.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuGPSOn"))
                    SerialPortClose()
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The form is disabled while the panel switches, so no other input reaches it until
    ''' NavigatePanel returns.
    ''' </summary>
    Private Sub Teil1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuPanel1.Click
        Me.Enabled = False
        NavigatePanel(1)
        Me.Enabled = True
    End Sub
    Private Sub Teil2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPanel2.Click
        Me.Enabled = False
        NavigatePanel(2)
        Me.Enabled = True
    End Sub
    Private Sub Teil3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPanel3.Click
        Me.Enabled = False
        NavigatePanel(3)
        Me.Enabled = True
    End Sub
    ''' <summary>
    ''' Toggles GPS through NavigatePanel(4), which also brings panel 2 forward.
    ''' </summary>
    Private Sub mnuGPSOnOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGPSOnOff.Click
        Me.Enabled = False
        NavigatePanel(4)
        Me.Enabled = True
    End Sub
    ''' <summary>
    ''' Opens the drawing form on the drilling's graphics folder; the path ends with a backslash.
    ''' </summary>
    Private Sub mnuNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuNew.Click
        Dim newPaint As New MyPaint.Paint
        paintForm = New MyPaint.Paint
        paintForm.MyPfad = clsGlobals.activeDrillFolder + "\" + clsGlobals.GraphFolder + "\"
        paintForm.Show()
    End Sub
    ''' <summary>
    ''' The loader's captions, root and path are Shared members, set here after the instance is made
    ''' and before it is shown. The chosen bitmap comes back through the LoadBitmap event to
    ''' LoadImage.
    ''' </summary>
    Private Sub mnuLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLoad.Click
        imageLoader = New MyImageLoader.Loader
        imageLoader.m_LoadBitmap = True
        imageLoader.SetItems()
        MyImageLoader.Loader.itemLoadText = "Laden"
        MyImageLoader.Loader.itemCloseText = "Schließen"
        MyImageLoader.Loader.MyRootNode = clsGlobals.activeDrillFolder
        MyImageLoader.Loader.MyPfad = clsGlobals.activeDrillFolder + "\" & clsGlobals.GraphFolder & "\"
        imageLoader.Show()
    End Sub
    ''' <summary>
    ''' Each word-list button sets the dictionary name first, because MakeWB reads it from m_wbname.
    ''' </summary>
    Private Sub btnWbBohrungsName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWbBohrungsName.Click
        m_wbname = "Bohrungsname"
        MakeWB(m_WbDrillName, txtBohrungsName, m_WbDrillName.m_arrDrillName)
    End Sub
    Private Sub btnWbObjekt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWbObjekt.Click
        m_wbname = "Objekt"
        MakeWB(m_WbObjekt, txtObjekt, m_WbObjekt.m_arrObjekt)
    End Sub
    Private Sub btnWbOrt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWbOrt.Click
        m_wbname = "Ort"
        MakeWB(m_WbLocation, txtOrt, m_WbLocation.m_arrLocation)
    End Sub
    Private Sub btnWbAuftraggeber_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWbAuftraggeber.Click
        m_wbname = "Auftraggeber"
        MakeWB(m_WbPrincipal, txtAuftraggeber, m_WbPrincipal.m_arrPrincipal)
    End Sub
    Private Sub btnWbBohrFirma_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWbBohrFirma.Click
        m_wbname = "Firma"
        MakeWB(m_WbDrillCompany, txtBohrFirma, m_WbDrillCompany.m_arrDrillCompanay)
    End Sub
    Private Sub btnWbBearbeiter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWbBearbeiter.Click
        m_wbname = "Users"
        MakeWB(m_WbUser, txtBearbeiter, m_WbUser.m_arrUsers)
    End Sub
    Private Sub btnWbProjekt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWbProjekt.Click
        m_wbname = "Projekt"
        MakeWB(m_WbProjekt, txtProjekt, m_WbProjekt.m_arrProjekt)
    End Sub
    Private Sub btnWbAufsicht_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnWbAufsicht.Click
        m_wbname = "Aufsicht"
        MakeWB(m_WbSupervision, txtAufsicht, m_WbSupervision.m_arrSupervision)
    End Sub
    ''' <summary>
    ''' Opens the search form as a choice list for one box. The box's current text is added to the
    ''' list first, so it appears among the choices. The search form then gets the list object, this
    ''' form and the box, and the list items are loaded before it is shown.
    ''' </summary>
    Private Sub MakeWB(ByVal AWb As clsWB, ByVal ATextBox As TextBox, ByVal AArrayList As ArrayList)
        WriteWb(AWb, ATextBox.Text, AArrayList, m_wbname, m_wbTag)
        m_search.m_WbGenerals = True
        m_search.BA(1) = True
        m_search.InitForm(AWb, m_wbname)
        m_search.Init_Form_Generals(Me, ATextBox, AArrayList)
        AWb.GetTableItemsValue(AArrayList)
        m_search.Show()
    End Sub
    ''' <summary>
    ''' Adds AValue to the list and rewrites the named dictionary, but only for a non-empty value
    ''' that SearchItem does not find, so a repeated value causes no write.
    ''' </summary>
    Private Sub WriteWb(ByVal AWb As clsWB, _
                        ByVal AValue As String, _
                        ByVal AArraylist As ArrayList, _
                        ByVal AWbName As String, _
                        ByVal AWbTag As String)

        If AValue <> String.Empty Then
            If Not AWb.SearchItem(AValue, AArraylist) Then
                AWb.AddValue(AArraylist, AValue)
                AWb.WriteDictionary(AWbName, AWbTag, AArraylist)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Cut copies the focused box's text to the string store in clsGlobals and empties the box.
    ''' Only text boxes placed directly on a panel of the form are searched; boxes nested deeper are
    ''' not reached.
    ''' </summary>
    Private Sub MenuItemAusschneiden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        Dim aCont As Control
        Dim aControl As Control

        For Each aCont In Me.Controls
            If TypeOf aCont Is Panel Then
                For Each aControl In aCont.Controls
                    If TypeOf aControl Is TextBox Then
                        If aControl.Focused Then
                            clsGlobals.SetStringCopy(aControl.Text)
                            aControl.Text = String.Empty
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Copy uses the same search as cut but leaves the text in place.
    ''' </summary>
    Private Sub MenuItemKopieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem7.Click
        Dim aCont As Control
        Dim aControl As Control

        For Each aCont In Me.Controls
            If TypeOf aCont Is Panel Then
                For Each aControl In aCont.Controls
                    If TypeOf aControl Is TextBox Then
                        If aControl.Focused Then
                            clsGlobals.SetStringCopy(aControl.Text)
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Paste replaces the whole text of the focused box with the stored string, not only the
    ''' selection.
    ''' </summary>
    Private Sub MenuItemEinfuegen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        Dim aCont As Control
        Dim aControl As Control

        For Each aCont In Me.Controls
            If TypeOf aCont Is Panel Then
                For Each aControl In aCont.Controls
                    If TypeOf aControl Is TextBox Then
                        If aControl.Focused Then
                            aControl.Text = clsGlobals.GetStringCopy()
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Delete empties the focused box without storing its text.
    ''' </summary>
    Private Sub MenuItemLoeschen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        Dim aCont As Control
        Dim aControl As Control

        For Each aCont In Me.Controls
            If TypeOf aCont Is Panel Then
                For Each aControl In aCont.Controls
                    If TypeOf aControl Is TextBox Then
                        If aControl.Focused Then
                            aControl.Text = String.Empty
                        End If
                    End If
                Next
            End If
        Next
    End Sub
    Private Sub m_Events_OnProgressGPS(ByVal ASatCount As Integer) Handles m_Events.OnProgressGPS

    End Sub
    ''' <summary>
    ''' Mode 1 is for a loaded drilling: everything is enabled, then the GPS menu follows the global
    ''' GPS flag, the ID box is editable only in manual mode, and the scanner buttons follow the
    ''' insertion state. Mode 2 is for no drilling: everything is disabled except the two navigation
    ''' buttons.
    ''' </summary>
    Private Sub setControls(ByVal AValue As Integer)
        If AValue = 1 Then
            enable_disable_Controls(Me, True)
            If Not clsGlobals.m_GPS Then
                mnuGPSOnOff.Enabled = False
            Else
                mnuGPSOnOff.Enabled = True
            End If
            mnuDocuments.Enabled = True
            If clsGlobals.m_Manuell Then
                txtID.ReadOnly = False
            Else
                txtID.ReadOnly = True
            End If
            Try
                ' btnScan stays disabled in both cases; btnOpen_Click enables it after the device
                ' is opened.
                If m_ScannerIsIn Then
                    btnOpen.Enabled = True
                    btnScan.Enabled = False
                Else
                    btnOpen.Enabled = False
                    btnScan.Enabled = False
                End If
            Catch

            End Try
        End If
        If AValue = 2 Then
            enable_disable_Controls(Me, False)
            mnuGPSOnOff.Enabled = False
            mnuDocuments.Enabled = False
            btnFrmNext.Enabled = True
            btnFrmPrev.Enabled = True
        End If

    End Sub
    Private Sub Message(ByVal AMessage As String)
        MessageBox.Show(AMessage, MsgCaption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
    End Sub
    ''' <summary>
    ''' Builds a SYSTEMTIME from the last RMC time in nsd and sets the device clock, with the hour
    ''' offset chosen by the date alone. Example: a summer GPS hour of 23 becomes 25, and the block
    ''' below turns it into hour 1 of the next day, carrying month and year as Date arithmetic
    ''' requires.
    ''' </summary>
    Private Sub btnSystime_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSystime.Click

        Dim st As New SYSTEMTIME
        ' nsd.year holds the two RMC digits, so 2000 is added; 24 becomes 2024.
        st.year = CShort(2000 + CInt(nsd.year))
        st.month = nsd.month
        st.dayOfWeek = nsd.dayOfWeek
        st.day = nsd.day
        ' Hour offset applied to the GPS hour: summer time from 21 March to 21 October.
        If (nsd.month > 3 Or (nsd.month = 3 And nsd.day >= 21)) And (nsd.month < 10 Or (nsd.month = 10 And nsd.day <= 21)) Then
            st.hour = CShort(nsd.hour + 2)
        Else
            st.hour = CShort(nsd.hour + 1)
        End If
        ' An hour past 23 carries into the day, month and year. Before the first fix the fields
        ' go to SetLocalTime as they stand.
        If st.hour > 23 Then
            Dim local As Date = New Date(st.year, st.month, st.day).AddHours(st.hour)
            st.year = CShort(local.Year)
            st.month = CShort(local.Month)
            st.day = CShort(local.Day)
            st.hour = CShort(local.Hour)
        End If
        st.minute = nsd.minute
        st.second = nsd.second
        st.milliseconds = nsd.milliseconds

        SetLocalTime(st)
        PictureBox1.Visible = False
    End Sub
    ''' <summary>
    ''' Clicking the picture that setTime shows sets the clock just as the button does.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        btnSystime_Click(Nothing, EventArgs.Empty)
    End Sub
#Region "SerialPort"
    ''' <summary>
    ''' Copies the port settings from the GPS settings into SerialPort1 and starts a new reading
    ''' thread.
    ''' </summary>
    Private Sub SerialPortOpen()
        ' A reading thread still ending after GPS was switched off closes the port first; the
        ' calls it makes on the form are served meanwhile.
        Do While ThreadLeseschleife IsNot Nothing AndAlso Not ThreadLeseschleife.Join(50)
            Application.DoEvents()
        Loop
        With SerialPort1
            .PortName = m_gpssettings.strPort
            .BaudRate = m_gpssettings.intBaud
            .Parity = CType(m_gpssettings.IntParitaet, System.IO.Ports.Parity)
            .DataBits = m_gpssettings.intDBit
            .StopBits = CType(m_gpssettings.intSBit, System.IO.Ports.StopBits)
            ' A read waits at most one second. Leseschleife catches the timeout, reopens the port
            ' and reads again.
            .ReadTimeout = 1000
        End With
        PgbSat.Enabled = True
        lblSatCount.Enabled = True
        GPS(SerialPort1)
    End Sub
    ''' <summary>
    ''' Only sets the stop flag and resets the display; the reading thread closes the port itself.
    ''' </summary>
    Private Sub SerialPortClose()
        ThreadAbbrechen = True
        PgbSat.Enabled = False
        lblSatCount.Enabled = False
        btnSystime.Enabled = False
        PgbSat.Value = 0
    End Sub
    ''' <summary>
    ''' The stop flag is cleared before the thread starts, so a flag left set by an earlier close
    ''' does not end the new loop at once.
    ''' </summary>
    Private Sub GPS(ByVal _comport As IO.Ports.SerialPort)
        ComPort = _comport
        ThreadAbbrechen = False
        ThreadLeseschleife = New System.Threading.Thread(AddressOf Leseschleife)
        ' It is a background thread, so it does not keep the process alive when the application
        ' ends.
        ThreadLeseschleife.IsBackground = True
        ThreadLeseschleife.Name = "Leseschleife"
        ThreadLeseschleife.Start()
    End Sub
    ''' <summary>
    ''' Runs on the reading thread: it opens the port, then reads line by line until ThreadAbbrechen
    ''' is set. Every line read, of any kind, triggers a full parse on the UI thread, which reuses
    ''' the latest RMC and GGA lines. Invoke waits for the UI thread, so the loop runs no faster
    ''' than the form can handle the lines.
    ''' </summary>
    Public Sub Leseschleife()
        Dim lese As String = ""
        Dim DatenExtrahierenDelegate As MyDelegate
        Dim SerialPortCloseDelegate As MyDelegate
        Dim Fehler As New MyDelegate(AddressOf Me.Fehler)
        Try
            ' A failure to open is reported through Fehler on the UI thread, and the thread ends
            ' without entering the loop.
            ComPort.Open()

        Catch ex As System.IO.IOException
            Me.Invoke(Fehler)
            Threading.Thread.CurrentThread.Abort()
            Return
        End Try

        DatenExtrahierenDelegate = AddressOf DatenExtrahieren
        SerialPortCloseDelegate = AddressOf SerialPortClose

        Try
            While Not ThreadAbbrechen
                Try
                    lese = ComPort.ReadLine()
                    ' Only the sentence type at the start is checked; other NMEA lines are not
                    ' kept.
                    If lese.StartsWith("$GPRMC") Then RMCZeile = lese
                    If lese.StartsWith("$GPGGA") Then GGAZeile = lese
                    Me.Invoke(DatenExtrahierenDelegate)

                Catch ex As Exception
                    'Zeilenumbruch durch Time Exceed abfangen
                    System.Threading.Thread.Sleep(100)
                    ComPort.Close()
                    ' After a failed read the port is closed and opened again. If the reopen
                    ' fails, the exception leaves the loop and reaches the outer handler.
                    ComPort.Open()
                End Try
            End While

        Catch ex As System.Threading.ThreadAbortException
        Catch ex As Exception
            ' The port could not be opened again, for example with the receiver unplugged.
            Me.Invoke(Fehler)
        End Try
        ' The port is closed here once the loop ends through the stop flag.
        ComPort.Close()
    End Sub
    ''' <summary>
    ''' Writes the parsed fix to the boxes, with "----" when a coordinate is empty. The X box takes
    ''' the longitude and the Y box the latitude.
    ''' </summary>
    Private Sub ShowDaten()
        txtDate.Text = gpsdaten.DateTime.giveLongDate()
        txtTimeUTC.Text = gpsdaten.DateTime.giveUTC()
        txtlocalTime.Text = gpsdaten.DateTime.giveLocaltime()
        If gpsdaten.Position_Laenge = "" Then
            txtXKoord.Text = "----"
        Else
            txtXKoord.Text = gpsdaten.Position_Laenge
        End If
        If gpsdaten.Position_Breite = "" Then
            txtYKoord.Text = "----"
        Else
            txtYKoord.Text = gpsdaten.Position_Breite
        End If
        txtZKoord.Text = gpsdaten.Position_Hoehe
        ' The satellite count goes to the progress bar unchanged.
        PgbSat.Value = CInt(gpsdaten.AnzahlSatelliten)
    End Sub
    ''' <summary>
    ''' NMEA parser, run on the UI thread for each line read. From the last $GPRMC line (UTC time,
    ''' status, position, speed in knots, course, date ddmmyy) and $GPGGA line (position,
    ''' satellites, altitude) it fills gpsdaten, m_Date and m_speed, then sets the clock data and
    ''' the display.
    ''' </summary>
    Private Sub DatenExtrahieren()
        Dim rmc() As String = RMCZeile.Split(","c)
        Dim gga() As String = GGAZeile.Split(","c)
        ' Both sentences need at least 10 comma-separated fields. An empty string gives one field,
        ' so nothing is parsed until such a line has arrived.
        If rmc.Length > 9 Then
            ' Field 2 is the status. Only "A" marks the data valid, which later enables
            ' btnSystime.
            gpsdaten.DatenGueltig = (rmc(2) = "A")
            m_speed = Val(rmc(7))
            gpsdaten.Richtung = Val(rmc(8))
            ' The date is built only when the time field has at least six characters (hhmmss) and
            ' the date field exactly six (ddmmyy). Day comes from characters 0–1, month from 2–3
            ' and year from 2000 plus 4–5; the time comes from hh, mm and ss, and the value is
            ' marked UTC.
            If rmc(1).Length >= 6 And rmc(9).Length = 6 Then
                m_Date = New Date(2000 + CInt(rmc(9).Substring(4, 2)), CInt(rmc(9).Substring(2, 2)), CInt(rmc(9).Substring(0, 2)), _
                    CInt(rmc(1).Substring(0, 2)), CInt(rmc(1).Substring(2, 2)), CInt(rmc(1).Substring(4, 2)), DateTimeKind.Utc)
            End If
            Position(rmc(3), rmc(4), rmc(5), rmc(6))
        End If
        If gga.Length > 9 Then
            ' The GGA position overwrites the RMC one when both lines are present, since it is
            ' parsed second.
            Position(gga(2), gga(3), gga(4), gga(5))
            ' Field 7 is the satellite count and field 9 the altitude; Val gives 0 for an empty
            ' field.
            gpsdaten.AnzahlSatelliten = CInt(Val(gga(7)))
            hoehe = Val(gga(9))
            gpsdaten.Position_Hoehe = hoehe
        End If
        gpsdaten.Position_Breite = m_brt
        gpsdaten.Position_Laenge = m_lng
        btnSystime.Enabled = gpsdaten.DatenGueltig
        ' setTime gets the raw RMC line and takes its time and date into nsd.
        setTime(RMCZeile)
        ShowDaten()
    End Sub

    ''' <summary>
    ''' NMEA latitude ddmm.mmmm and longitude dddmm.mmmm with their hemispheres, as degrees,
    ''' minutes and seconds; empty fields (no fix) give empty positions.
    ''' </summary>
    Private Sub Position(ByVal lat As String, ByVal ns As String, ByVal lon As String, ByVal ew As String)
        ' Val turns an empty field into 0, so the parts are computed even without a fix. The empty
        ' check below decides whether they are shown.
        Dim b As Double = Val(lat)
        Dim l As Double = Val(lon)
        ' Example: lat "4807.038" gives b = 4807.038, degrees Int(48.07038) = 48, minutes
        ' Int(7.038) = 7 and seconds Int(0.038 × 60) = Int(2.28) = 2, formatted as 48° 7' 2" with
        ' the hemisphere letter. Seconds are truncated, not rounded.
        m_brt_grad = CInt(Int(b / 100))
        m_brt_min = CInt(Int(b - m_brt_grad * 100))
        m_brt_sec = CInt(Int((b - m_brt_grad * 100 - m_brt_min) * 60))
        m_brt_richtung = ns
        m_lng_grad = CInt(Int(l / 100))
        m_lng_min = CInt(Int(l - m_lng_grad * 100))
        m_lng_sec = CInt(Int((l - m_lng_grad * 100 - m_lng_min) * 60))
        m_lng_richtung = ew
        ' Both strings are cleared when either coordinate is missing, so latitude and longitude
        ' are shown or hidden together.
        If lat = "" Or lon = "" Then
            m_brt = ""
            m_lng = ""
        Else
            m_brt = String.Format("{0}° {1}' {2}"" {3}", m_brt_grad, m_brt_min, m_brt_sec, m_brt_richtung)
            m_lng = String.Format("{0}° {1}' {2}"" {3}", m_lng_grad, m_lng_min, m_lng_sec, m_lng_richtung)
        End If
    End Sub
    Private Sub schreibeDaten()

    End Sub
    ''' <summary>
    ''' Splits an RMC line into hour, minute and second from field 1 and day, month and two-digit
    ''' year from field 9, and stores them in nsd. A field too short for Substring throws, and the
    ''' method then returns without changing nsd.
    ''' </summary>
    Private Sub setTime(ByVal AString As String)
        Dim trenner() As String
        Dim AText As String = String.Empty
        Dim strDate As String = String.Empty
        Dim strTime As String = String.Empty
        Dim std As String = String.Empty
        Dim min As String = String.Empty
        Dim sec As String = String.Empty
        Dim tag As String = String.Empty
        Dim mon As String = String.Empty
        Dim jahr As String = String.Empty
        Dim s As String = AString
        Try
            trenner = Split(CStr(s), ",", -1)
            If trenner.Length > 1 Then
                AText = CStr(trenner.GetValue(1))
                std = AText.Substring(0, 2)
                min = AText.Substring(2, 2)
                sec = AText.Substring(4, 2)
            End If
            If trenner.Length > 9 Then
                strDate = CStr(trenner.GetValue(9))
                jahr = strDate.Substring(4, 2)
                mon = strDate.Substring(2, 2)
                tag = strDate.Substring(0, 2)
            End If
        Catch ex As Exception
            Exit Sub
        End Try
        nsd.year = CShort(jahr)
        nsd.month = CShort(mon)
        nsd.day = CShort(tag)
        nsd.hour = CShort(std)
        nsd.minute = CShort(min)
        nsd.second = CShort(sec)
        nsd.milliseconds = 0
        If nsd.GetHashCode <> 0 Then
            PictureBox1.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Called on the UI thread when the port cannot be opened or reopened. It resets the GPS menu
    ''' to its on text, so the next click tries to open the port again, and it disables the
    ''' satellite display and the clock button.
    ''' </summary>
    Private Sub Fehler()
        Message("Fehler beim Öffnen des Ports")
        mnuGPSOnOff.Text = CStr(m_xmlressources.m_GE_Row.Item("mnuGPSOn"))
        PgbSat.Value = 0
        PgbSat.Enabled = False
        lblSatCount.Enabled = False
        btnSystime.Enabled = False
    End Sub
#End Region

#Region "RFID"
    ''' <summary>
    ''' Toggles the scanner device, reading the current state from the button text: the on text
    ''' opens the device and enables scanning, and the off text closes it. With no scanner object,
    ''' the button is disabled instead.
    ''' </summary>
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        Threading.Thread.Sleep(100)
        If m_Scanner Is Nothing Then
            btnOpen.Enabled = False
            Exit Sub
        End If
        Try
            If btnOpen.Text = m_xmlressources.m_GE_Row.Item("btnScannerOn") Then
                m_Scanner.ScanOpenDevice()
                btnOpen.Text = CStr(m_xmlressources.m_GE_Row.Item("btnScannerOff"))
                btnScan.Enabled = True
            ElseIf btnOpen.Text = m_xmlressources.m_GE_Row.Item("btnScannerOff") Then
                m_Scanner.ScanCloseDevice()
                btnOpen.Text = CStr(m_xmlressources.m_GE_Row.Item("btnScannerOn"))
                btnScan.Enabled = False
            End If

        Catch ex As FenleRio.Scan.SocketScannerException
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    Private Sub btnScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScan.Click
        Try
            OnScannerTrigger()
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' ScanInit errors are shown as text and otherwise ignored, so the form still loads.
    ''' </summary>
    Private Sub InitializeScanner()
        Try
            m_Scanner.ScanInit()
        Catch ex As FenleRio.Scan.SocketScannerException
            MessageBox.Show(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The ID box is cleared before the trigger. The result arrives later through the ScannerData
    ''' event, so the box stays empty if nothing is read.
    ''' </summary>
    Private Sub OnScannerTrigger()
        Try
            txtID.Text = String.Empty
            m_Scanner.ScanTrigger()
        Catch ex As FenleRio.Scan.SocketScannerException
        End Try
    End Sub
    ''' <summary>
    ''' Insertion and removal only record the state and reapply setControls, with the mode chosen by
    ''' whether a drilling is loaded.
    ''' </summary>
    Private Sub socketScanner_ScannerInsertion(ByVal args As FenleRio.Scan.ScannerEventArgs) Handles m_Scanner.ScannerInsertion
        m_ScannerIsIn = True
        m_ScannerIsOut = False
        If m_globals.is_Drill_available Then
            setControls(1)
        Else
            setControls(2)
        End If
    End Sub
    Private Sub socketScanner_ScannerRemoval(ByVal args As FenleRio.Scan.ScannerEventArgs) Handles m_Scanner.ScannerRemoval
        m_ScannerIsIn = False
        m_ScannerIsOut = True
        If m_globals.is_Drill_available Then
            setControls(1)
        Else
            setControls(2)
        End If
    End Sub
    ''' <summary>
    ''' Replaces the ID text with the data just read; errors from the read are ignored.
    ''' </summary>
    Private Sub socketScanner_ScannerData() Handles m_Scanner.ScannerData
        Try
            txtID.Text = m_Scanner.ScanGetData()
        Catch

        End Try
    End Sub
#End Region

#Region "Image"
    ''' <summary>
    ''' Copies the file named by AString into the graphics folder under activeDrillFile, keeping its
    ''' file name: the part from the last backslash on is appended to the folder. Copy errors, such
    ''' as an existing target, are caught and ignored.
    ''' </summary>
    Private Sub CopyImage(ByVal AString As String)
        Dim All As String = AString
        Dim Source As String
        Dim Destination As String
        Destination = clsGlobals.activeDrillFile + "\" & clsGlobals.GraphFolder
        Source = Destination + All.Substring(All.LastIndexOf("\"))
        Try
            System.IO.File.Copy(All, Source)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Handles the loader's LoadBitmap event: it opens a new drawing form on the chosen image,
    ''' working in the same folder as the loader.
    ''' </summary>
    Private Sub LoadImage(ByVal AString As String) Handles imageLoader.LoadBitmap
        paintForm = New MyPaint.Paint
        paintForm.externBmp = True
        paintForm.MyPfad = MyImageLoader.Loader.MyPfad
        paintForm.SetImage(AString)
        paintForm.Show()
    End Sub

#End Region

    ''' <summary>
    ''' On close, the device is closed if it is connected and the scanner library is released; any
    ''' error from either call is ignored.
    ''' </summary>
    Private Sub FrmGenerals_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If m_globals.m_RFID Then
            Try
                If m_Scanner.IsScannerConnected() Then
                    m_Scanner.ScanCloseDevice()
                End If
                m_Scanner.ScanDeinit()
            Catch

            End Try
        End If
    End Sub
End Class
