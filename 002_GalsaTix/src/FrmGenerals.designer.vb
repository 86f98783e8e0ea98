<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGenerals
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Private mnu As System.Windows.Forms.MainMenu

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.mnu = New System.Windows.Forms.MainMenu
        Me.mnuPanel1 = New System.Windows.Forms.MenuItem
        Me.mnuPanel2 = New System.Windows.Forms.MenuItem
        Me.mnuPanel3 = New System.Windows.Forms.MenuItem
        Me.mnuGPSOnOff = New System.Windows.Forms.MenuItem
        Me.mnuDocuments = New System.Windows.Forms.MenuItem
        Me.mnuNew = New System.Windows.Forms.MenuItem
        Me.mnuLoad = New System.Windows.Forms.MenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnScan = New System.Windows.Forms.Button
        Me.txtID = New System.Windows.Forms.TextBox
        Me.btnOpen = New System.Windows.Forms.Button
        Me.lblID = New System.Windows.Forms.Label
        Me.lbl4 = New System.Windows.Forms.Label
        Me.btnWbOrt = New System.Windows.Forms.Button
        Me.lbl3 = New System.Windows.Forms.Label
        Me.txtOrt = New System.Windows.Forms.TextBox
        Me.lbl2 = New System.Windows.Forms.Label
        Me.lbl1 = New System.Windows.Forms.Label
        Me.btnWbObjekt = New System.Windows.Forms.Button
        Me.txtObjekt = New System.Windows.Forms.TextBox
        Me.btnWbBohrungsName = New System.Windows.Forms.Button
        Me.txtBohrungsName = New System.Windows.Forms.TextBox
        Me.txtKurzbezeichnung = New System.Windows.Forms.TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.lblTime = New System.Windows.Forms.Label
        Me.txtTimeUTC = New System.Windows.Forms.TextBox
        Me.lbl5 = New System.Windows.Forms.Label
        Me.lbl6 = New System.Windows.Forms.Label
        Me.lbl7 = New System.Windows.Forms.Label
        Me.lbl8 = New System.Windows.Forms.Label
        Me.lbl9 = New System.Windows.Forms.Label
        Me.lbl10 = New System.Windows.Forms.Label
        Me.btnWbAuftraggeber = New System.Windows.Forms.Button
        Me.btnWbBohrFirma = New System.Windows.Forms.Button
        Me.btnWbBearbeiter = New System.Windows.Forms.Button
        Me.txtBearbeiter = New System.Windows.Forms.TextBox
        Me.txtBohrFirma = New System.Windows.Forms.TextBox
        Me.txtAuftraggeber = New System.Windows.Forms.TextBox
        Me.txtZKoord = New System.Windows.Forms.TextBox
        Me.txtYKoord = New System.Windows.Forms.TextBox
        Me.txtXKoord = New System.Windows.Forms.TextBox
        Me.txtDate = New System.Windows.Forms.TextBox
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnWbProjekt = New System.Windows.Forms.Button
        Me.btnWbAufsicht = New System.Windows.Forms.Button
        Me.lbl12 = New System.Windows.Forms.Label
        Me.lbl14 = New System.Windows.Forms.Label
        Me.lbl11 = New System.Windows.Forms.Label
        Me.lbl13 = New System.Windows.Forms.Label
        Me.lbl15 = New System.Windows.Forms.Label
        Me.txtBemerkung = New System.Windows.Forms.TextBox
        Me.txtAufsicht = New System.Windows.Forms.TextBox
        Me.txtProjekt = New System.Windows.Forms.TextBox
        Me.pickerFrom = New System.Windows.Forms.DateTimePicker
        Me.pickerTo = New System.Windows.Forms.DateTimePicker
        Me.lblBohrung = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.PgbSat = New System.Windows.Forms.ProgressBar
        Me.btnFrmNext = New System.Windows.Forms.Button
        Me.btnFrmPrev = New System.Windows.Forms.Button
        Me.lblSatCount = New System.Windows.Forms.Label
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.btnSystime = New System.Windows.Forms.Button
        Me.cmuGeneral = New System.Windows.Forms.ContextMenu
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.txtlocalTime = New System.Windows.Forms.TextBox
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu
        '
        Me.mnu.MenuItems.Add(Me.mnuPanel1)
        Me.mnu.MenuItems.Add(Me.mnuPanel2)
        Me.mnu.MenuItems.Add(Me.mnuPanel3)
        Me.mnu.MenuItems.Add(Me.mnuGPSOnOff)
        Me.mnu.MenuItems.Add(Me.mnuDocuments)
        '
        'mnuPanel1
        '
        Me.mnuPanel1.Text = "Teil1"
        '
        'mnuPanel2
        '
        Me.mnuPanel2.Text = "Teil2"
        '
        'mnuPanel3
        '
        Me.mnuPanel3.Text = "Teil3"
        '
        'mnuGPSOnOff
        '
        Me.mnuGPSOnOff.Text = "GPS On"
        '
        'mnuDocuments
        '
        Me.mnuDocuments.MenuItems.Add(Me.mnuNew)
        Me.mnuDocuments.MenuItems.Add(Me.mnuLoad)
        Me.mnuDocuments.Text = "Skizzen"
        '
        'mnuNew
        '
        Me.mnuNew.Text = "Skizze Neu"
        '
        'mnuLoad
        '
        Me.mnuLoad.Text = "Skizze Bearbeiten"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.btnScan)
        Me.Panel1.Controls.Add(Me.txtID)
        Me.Panel1.Controls.Add(Me.btnOpen)
        Me.Panel1.Controls.Add(Me.lblID)
        Me.Panel1.Controls.Add(Me.lbl4)
        Me.Panel1.Controls.Add(Me.btnWbOrt)
        Me.Panel1.Controls.Add(Me.lbl3)
        Me.Panel1.Controls.Add(Me.txtOrt)
        Me.Panel1.Controls.Add(Me.lbl2)
        Me.Panel1.Controls.Add(Me.lbl1)
        Me.Panel1.Controls.Add(Me.btnWbObjekt)
        Me.Panel1.Controls.Add(Me.txtObjekt)
        Me.Panel1.Controls.Add(Me.btnWbBohrungsName)
        Me.Panel1.Controls.Add(Me.txtBohrungsName)
        Me.Panel1.Controls.Add(Me.txtKurzbezeichnung)
        Me.Panel1.Location = New System.Drawing.Point(0, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(240, 224)
        '
        'btnScan
        '
        Me.btnScan.BackColor = System.Drawing.Color.Transparent
        Me.btnScan.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnScan.Location = New System.Drawing.Point(122, 203)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(115, 18)
        Me.btnScan.TabIndex = 5
        Me.btnScan.Text = "Scannen"
        '
        'txtID
        '
        Me.txtID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtID.Enabled = False
        Me.txtID.Location = New System.Drawing.Point(15, 31)
        Me.txtID.Name = "txtID"
        Me.txtID.ReadOnly = True
        Me.txtID.Size = New System.Drawing.Size(210, 21)
        Me.txtID.TabIndex = 0
        '
        'btnOpen
        '
        Me.btnOpen.BackColor = System.Drawing.Color.Transparent
        Me.btnOpen.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnOpen.Location = New System.Drawing.Point(3, 203)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(115, 18)
        Me.btnOpen.TabIndex = 4
        Me.btnOpen.Text = "Open"
        '
        'lblID
        '
        Me.lblID.Location = New System.Drawing.Point(15, 7)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(210, 21)
        Me.lblID.Text = "ID"
        '
        'lbl4
        '
        Me.lbl4.Location = New System.Drawing.Point(2, 161)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(77, 21)
        Me.lbl4.Text = "lbl4"
        '
        'btnWbOrt
        '
        Me.btnWbOrt.Location = New System.Drawing.Point(224, 161)
        Me.btnWbOrt.Name = "btnWbOrt"
        Me.btnWbOrt.Size = New System.Drawing.Size(16, 21)
        Me.btnWbOrt.TabIndex = 6
        Me.btnWbOrt.Text = "?"
        '
        'lbl3
        '
        Me.lbl3.Location = New System.Drawing.Point(2, 135)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(77, 21)
        Me.lbl3.Text = "lbl3"
        '
        'txtOrt
        '
        Me.txtOrt.Location = New System.Drawing.Point(80, 161)
        Me.txtOrt.Name = "txtOrt"
        Me.txtOrt.Size = New System.Drawing.Size(145, 21)
        Me.txtOrt.TabIndex = 4
        '
        'lbl2
        '
        Me.lbl2.Location = New System.Drawing.Point(2, 109)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(77, 21)
        Me.lbl2.Text = "lbl2"
        '
        'lbl1
        '
        Me.lbl1.Location = New System.Drawing.Point(2, 83)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(77, 21)
        Me.lbl1.Text = "lbl1"
        '
        'btnWbObjekt
        '
        Me.btnWbObjekt.Location = New System.Drawing.Point(224, 135)
        Me.btnWbObjekt.Name = "btnWbObjekt"
        Me.btnWbObjekt.Size = New System.Drawing.Size(16, 21)
        Me.btnWbObjekt.TabIndex = 5
        Me.btnWbObjekt.Text = "?"
        '
        'txtObjekt
        '
        Me.txtObjekt.Location = New System.Drawing.Point(80, 135)
        Me.txtObjekt.Name = "txtObjekt"
        Me.txtObjekt.Size = New System.Drawing.Size(145, 21)
        Me.txtObjekt.TabIndex = 3
        '
        'btnWbBohrungsName
        '
        Me.btnWbBohrungsName.Location = New System.Drawing.Point(224, 109)
        Me.btnWbBohrungsName.Name = "btnWbBohrungsName"
        Me.btnWbBohrungsName.Size = New System.Drawing.Size(16, 21)
        Me.btnWbBohrungsName.TabIndex = 4
        Me.btnWbBohrungsName.Text = "?"
        '
        'txtBohrungsName
        '
        Me.txtBohrungsName.Location = New System.Drawing.Point(80, 109)
        Me.txtBohrungsName.Name = "txtBohrungsName"
        Me.txtBohrungsName.Size = New System.Drawing.Size(145, 21)
        Me.txtBohrungsName.TabIndex = 2
        '
        'txtKurzbezeichnung
        '
        Me.txtKurzbezeichnung.Location = New System.Drawing.Point(79, 83)
        Me.txtKurzbezeichnung.Name = "txtKurzbezeichnung"
        Me.txtKurzbezeichnung.Size = New System.Drawing.Size(161, 21)
        Me.txtKurzbezeichnung.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.lblTime)
        Me.Panel2.Controls.Add(Me.txtTimeUTC)
        Me.Panel2.Controls.Add(Me.lbl5)
        Me.Panel2.Controls.Add(Me.lbl6)
        Me.Panel2.Controls.Add(Me.lbl7)
        Me.Panel2.Controls.Add(Me.lbl8)
        Me.Panel2.Controls.Add(Me.lbl9)
        Me.Panel2.Controls.Add(Me.lbl10)
        Me.Panel2.Controls.Add(Me.btnWbAuftraggeber)
        Me.Panel2.Controls.Add(Me.btnWbBohrFirma)
        Me.Panel2.Controls.Add(Me.btnWbBearbeiter)
        Me.Panel2.Controls.Add(Me.txtBearbeiter)
        Me.Panel2.Controls.Add(Me.txtBohrFirma)
        Me.Panel2.Controls.Add(Me.txtAuftraggeber)
        Me.Panel2.Controls.Add(Me.txtZKoord)
        Me.Panel2.Controls.Add(Me.txtYKoord)
        Me.Panel2.Controls.Add(Me.txtXKoord)
        Me.Panel2.Location = New System.Drawing.Point(246, 25)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(240, 224)
        '
        'lblTime
        '
        Me.lblTime.Location = New System.Drawing.Point(2, 83)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(77, 21)
        Me.lblTime.Text = "Time"
        '
        'txtTimeUTC
        '
        Me.txtTimeUTC.Location = New System.Drawing.Point(80, 83)
        Me.txtTimeUTC.Name = "txtTimeUTC"
        Me.txtTimeUTC.Size = New System.Drawing.Size(159, 21)
        Me.txtTimeUTC.TabIndex = 14
        '
        'lbl5
        '
        Me.lbl5.Location = New System.Drawing.Point(2, 5)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.Size = New System.Drawing.Size(77, 21)
        Me.lbl5.Text = "lbl5"
        '
        'lbl6
        '
        Me.lbl6.Location = New System.Drawing.Point(2, 31)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.Size = New System.Drawing.Size(77, 21)
        Me.lbl6.Text = "lbl6"
        '
        'lbl7
        '
        Me.lbl7.Location = New System.Drawing.Point(2, 57)
        Me.lbl7.Name = "lbl7"
        Me.lbl7.Size = New System.Drawing.Size(77, 21)
        Me.lbl7.Text = "lbl7"
        '
        'lbl8
        '
        Me.lbl8.Location = New System.Drawing.Point(2, 109)
        Me.lbl8.Name = "lbl8"
        Me.lbl8.Size = New System.Drawing.Size(77, 21)
        Me.lbl8.Text = "lbl8"
        '
        'lbl9
        '
        Me.lbl9.Location = New System.Drawing.Point(2, 135)
        Me.lbl9.Name = "lbl9"
        Me.lbl9.Size = New System.Drawing.Size(77, 21)
        Me.lbl9.Text = "lbl9"
        '
        'lbl10
        '
        Me.lbl10.Location = New System.Drawing.Point(2, 161)
        Me.lbl10.Name = "lbl10"
        Me.lbl10.Size = New System.Drawing.Size(77, 21)
        Me.lbl10.Text = "lbl10"
        '
        'btnWbAuftraggeber
        '
        Me.btnWbAuftraggeber.Location = New System.Drawing.Point(224, 109)
        Me.btnWbAuftraggeber.Name = "btnWbAuftraggeber"
        Me.btnWbAuftraggeber.Size = New System.Drawing.Size(16, 21)
        Me.btnWbAuftraggeber.TabIndex = 5
        Me.btnWbAuftraggeber.Text = "?"
        '
        'btnWbBohrFirma
        '
        Me.btnWbBohrFirma.Location = New System.Drawing.Point(224, 135)
        Me.btnWbBohrFirma.Name = "btnWbBohrFirma"
        Me.btnWbBohrFirma.Size = New System.Drawing.Size(16, 21)
        Me.btnWbBohrFirma.TabIndex = 6
        Me.btnWbBohrFirma.Text = "?"
        '
        'btnWbBearbeiter
        '
        Me.btnWbBearbeiter.Location = New System.Drawing.Point(224, 161)
        Me.btnWbBearbeiter.Name = "btnWbBearbeiter"
        Me.btnWbBearbeiter.Size = New System.Drawing.Size(16, 21)
        Me.btnWbBearbeiter.TabIndex = 7
        Me.btnWbBearbeiter.Text = "?"
        '
        'txtBearbeiter
        '
        Me.txtBearbeiter.Location = New System.Drawing.Point(80, 161)
        Me.txtBearbeiter.Name = "txtBearbeiter"
        Me.txtBearbeiter.Size = New System.Drawing.Size(145, 21)
        Me.txtBearbeiter.TabIndex = 7
        '
        'txtBohrFirma
        '
        Me.txtBohrFirma.Location = New System.Drawing.Point(80, 135)
        Me.txtBohrFirma.Name = "txtBohrFirma"
        Me.txtBohrFirma.Size = New System.Drawing.Size(145, 21)
        Me.txtBohrFirma.TabIndex = 6
        '
        'txtAuftraggeber
        '
        Me.txtAuftraggeber.Location = New System.Drawing.Point(80, 109)
        Me.txtAuftraggeber.Name = "txtAuftraggeber"
        Me.txtAuftraggeber.Size = New System.Drawing.Size(145, 21)
        Me.txtAuftraggeber.TabIndex = 5
        '
        'txtZKoord
        '
        Me.txtZKoord.Enabled = False
        Me.txtZKoord.Location = New System.Drawing.Point(80, 57)
        Me.txtZKoord.Name = "txtZKoord"
        Me.txtZKoord.Size = New System.Drawing.Size(160, 21)
        Me.txtZKoord.TabIndex = 4
        '
        'txtYKoord
        '
        Me.txtYKoord.Enabled = False
        Me.txtYKoord.Location = New System.Drawing.Point(80, 31)
        Me.txtYKoord.Name = "txtYKoord"
        Me.txtYKoord.Size = New System.Drawing.Size(160, 21)
        Me.txtYKoord.TabIndex = 3
        '
        'txtXKoord
        '
        Me.txtXKoord.Enabled = False
        Me.txtXKoord.Location = New System.Drawing.Point(80, 5)
        Me.txtXKoord.Name = "txtXKoord"
        Me.txtXKoord.Size = New System.Drawing.Size(160, 21)
        Me.txtXKoord.TabIndex = 2
        '
        'txtDate
        '
        Me.txtDate.Location = New System.Drawing.Point(521, 266)
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(102, 21)
        Me.txtDate.TabIndex = 13
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.btnWbProjekt)
        Me.Panel3.Controls.Add(Me.btnWbAufsicht)
        Me.Panel3.Controls.Add(Me.lbl12)
        Me.Panel3.Controls.Add(Me.lbl14)
        Me.Panel3.Controls.Add(Me.lbl11)
        Me.Panel3.Controls.Add(Me.lbl13)
        Me.Panel3.Controls.Add(Me.lbl15)
        Me.Panel3.Controls.Add(Me.txtBemerkung)
        Me.Panel3.Controls.Add(Me.txtAufsicht)
        Me.Panel3.Controls.Add(Me.txtProjekt)
        Me.Panel3.Controls.Add(Me.pickerTo)
        Me.Panel3.Controls.Add(Me.pickerFrom)
        Me.Panel3.Location = New System.Drawing.Point(492, 25)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(240, 224)
        '
        'btnWbProjekt
        '
        Me.btnWbProjekt.Location = New System.Drawing.Point(224, 57)
        Me.btnWbProjekt.Name = "btnWbProjekt"
        Me.btnWbProjekt.Size = New System.Drawing.Size(16, 21)
        Me.btnWbProjekt.TabIndex = 6
        Me.btnWbProjekt.Text = "?"
        '
        'btnWbAufsicht
        '
        Me.btnWbAufsicht.Location = New System.Drawing.Point(224, 83)
        Me.btnWbAufsicht.Name = "btnWbAufsicht"
        Me.btnWbAufsicht.Size = New System.Drawing.Size(16, 21)
        Me.btnWbAufsicht.TabIndex = 7
        Me.btnWbAufsicht.Text = "?"
        '
        'lbl12
        '
        Me.lbl12.Location = New System.Drawing.Point(3, 31)
        Me.lbl12.Name = "lbl12"
        Me.lbl12.Size = New System.Drawing.Size(71, 21)
        Me.lbl12.Text = "lbl12"
        '
        'lbl14
        '
        Me.lbl14.Location = New System.Drawing.Point(2, 83)
        Me.lbl14.Name = "lbl14"
        Me.lbl14.Size = New System.Drawing.Size(72, 21)
        Me.lbl14.Text = "lbl14"
        '
        'lbl11
        '
        Me.lbl11.Location = New System.Drawing.Point(2, 5)
        Me.lbl11.Name = "lbl11"
        Me.lbl11.Size = New System.Drawing.Size(72, 21)
        Me.lbl11.Text = "lbl11"
        '
        'lbl13
        '
        Me.lbl13.Location = New System.Drawing.Point(2, 57)
        Me.lbl13.Name = "lbl13"
        Me.lbl13.Size = New System.Drawing.Size(77, 21)
        Me.lbl13.Text = "lbl13"
        '
        'lbl15
        '
        Me.lbl15.Location = New System.Drawing.Point(2, 109)
        Me.lbl15.Name = "lbl15"
        Me.lbl15.Size = New System.Drawing.Size(221, 21)
        Me.lbl15.Text = "lbl15"
        '
        'txtBemerkung
        '
        Me.txtBemerkung.Location = New System.Drawing.Point(3, 135)
        Me.txtBemerkung.Multiline = True
        Me.txtBemerkung.Name = "txtBemerkung"
        Me.txtBemerkung.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBemerkung.Size = New System.Drawing.Size(234, 86)
        Me.txtBemerkung.TabIndex = 8
        '
        'txtAufsicht
        '
        Me.txtAufsicht.Location = New System.Drawing.Point(80, 83)
        Me.txtAufsicht.Name = "txtAufsicht"
        Me.txtAufsicht.Size = New System.Drawing.Size(145, 21)
        Me.txtAufsicht.TabIndex = 7
        '
        'txtProjekt
        '
        Me.txtProjekt.Location = New System.Drawing.Point(80, 57)
        Me.txtProjekt.Name = "txtProjekt"
        Me.txtProjekt.Size = New System.Drawing.Size(145, 21)
        Me.txtProjekt.TabIndex = 6
        '
        'pickerTo
        '
        Me.pickerTo.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.pickerTo.Location = New System.Drawing.Point(80, 31)
        Me.pickerTo.Name = "pickerTo"
        Me.pickerTo.Size = New System.Drawing.Size(157, 22)
        Me.pickerTo.TabIndex = 1
        '
        'pickerFrom
        '
        Me.pickerFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.pickerFrom.Location = New System.Drawing.Point(80, 5)
        Me.pickerFrom.Name = "pickerFrom"
        Me.pickerFrom.Size = New System.Drawing.Size(157, 22)
        Me.pickerFrom.TabIndex = 0
        '
        'lblBohrung
        '
        Me.lblBohrung.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblBohrung.Location = New System.Drawing.Point(0, 5)
        Me.lblBohrung.Name = "lblBohrung"
        Me.lblBohrung.Size = New System.Drawing.Size(240, 20)
        Me.lblBohrung.Text = "Stammdaten"
        Me.lblBohrung.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Controls.Add(Me.PgbSat)
        Me.Panel4.Controls.Add(Me.btnFrmNext)
        Me.Panel4.Controls.Add(Me.btnFrmPrev)
        Me.Panel4.Controls.Add(Me.lblSatCount)
        Me.Panel4.Location = New System.Drawing.Point(0, 254)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(240, 40)
        '
        'PgbSat
        '
        Me.PgbSat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PgbSat.Location = New System.Drawing.Point(32, 20)
        Me.PgbSat.Maximum = 12
        Me.PgbSat.Name = "PgbSat"
        Me.PgbSat.Size = New System.Drawing.Size(176, 20)
        '
        'btnFrmNext
        '
        Me.btnFrmNext.Location = New System.Drawing.Point(208, 20)
        Me.btnFrmNext.Name = "btnFrmNext"
        Me.btnFrmNext.Size = New System.Drawing.Size(32, 20)
        Me.btnFrmNext.TabIndex = 7
        Me.btnFrmNext.Text = ">>"
        '
        'btnFrmPrev
        '
        Me.btnFrmPrev.Location = New System.Drawing.Point(0, 20)
        Me.btnFrmPrev.Name = "btnFrmPrev"
        Me.btnFrmPrev.Size = New System.Drawing.Size(32, 20)
        Me.btnFrmPrev.TabIndex = 6
        Me.btnFrmPrev.Text = "<<"
        '
        'lblSatCount
        '
        Me.lblSatCount.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSatCount.ForeColor = System.Drawing.SystemColors.Info
        Me.lblSatCount.Location = New System.Drawing.Point(32, 2)
        Me.lblSatCount.Name = "lblSatCount"
        Me.lblSatCount.Size = New System.Drawing.Size(176, 18)
        Me.lblSatCount.Text = "0    benutzte Satelliten    12"
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(340, 265)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(41, 22)
        '
        'btnSystime
        '
        Me.btnSystime.Location = New System.Drawing.Point(401, 266)
        Me.btnSystime.Name = "btnSystime"
        Me.btnSystime.Size = New System.Drawing.Size(37, 21)
        Me.btnSystime.TabIndex = 6
        Me.btnSystime.Text = "btnSystime"
        '
        'cmuGeneral
        '
        Me.cmuGeneral.MenuItems.Add(Me.MenuItem8)
        Me.cmuGeneral.MenuItems.Add(Me.MenuItem7)
        Me.cmuGeneral.MenuItems.Add(Me.MenuItem6)
        Me.cmuGeneral.MenuItems.Add(Me.MenuItem5)
        '
        'MenuItem8
        '
        Me.MenuItem8.Text = "Ausschneiden"
        '
        'MenuItem7
        '
        Me.MenuItem7.Text = "Kopieren"
        '
        'MenuItem6
        '
        Me.MenuItem6.Text = "Einfügen"
        '
        'MenuItem5
        '
        Me.MenuItem5.Text = "Löschen"
        '
        'txtlocalTime
        '
        Me.txtlocalTime.Location = New System.Drawing.Point(629, 266)
        Me.txtlocalTime.Name = "txtlocalTime"
        Me.txtlocalTime.Size = New System.Drawing.Size(100, 21)
        Me.txtlocalTime.TabIndex = 15
        '
        'FrmGenerals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.LightSlateGray
        Me.ClientSize = New System.Drawing.Size(763, 294)
        Me.ContextMenu = Me.cmuGeneral
        Me.Controls.Add(Me.txtlocalTime)
        Me.Controls.Add(Me.btnSystime)
        Me.Controls.Add(Me.txtDate)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.lblBohrung)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.mnu
        Me.Name = "FrmGenerals"
        Me.Text = "FrmGenerals"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblBohrung As System.Windows.Forms.Label
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents txtOrt As System.Windows.Forms.TextBox
    Friend WithEvents txtObjekt As System.Windows.Forms.TextBox
    Friend WithEvents txtBohrungsName As System.Windows.Forms.TextBox
    Friend WithEvents txtKurzbezeichnung As System.Windows.Forms.TextBox
    Friend WithEvents btnWbBohrungsName As System.Windows.Forms.Button
    Friend WithEvents btnWbObjekt As System.Windows.Forms.Button
    Friend WithEvents btnWbOrt As System.Windows.Forms.Button
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents btnScan As System.Windows.Forms.Button
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents mnuPanel1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPanel2 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPanel3 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGPSOnOff As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDocuments As System.Windows.Forms.MenuItem
    Friend WithEvents mnuNew As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLoad As System.Windows.Forms.MenuItem
    Friend WithEvents txtBearbeiter As System.Windows.Forms.TextBox
    Friend WithEvents txtBohrFirma As System.Windows.Forms.TextBox
    Friend WithEvents txtAuftraggeber As System.Windows.Forms.TextBox
    Friend WithEvents txtZKoord As System.Windows.Forms.TextBox
    Friend WithEvents txtYKoord As System.Windows.Forms.TextBox
    Friend WithEvents txtXKoord As System.Windows.Forms.TextBox
    Friend WithEvents btnWbAuftraggeber As System.Windows.Forms.Button
    Friend WithEvents btnWbBohrFirma As System.Windows.Forms.Button
    Friend WithEvents btnWbBearbeiter As System.Windows.Forms.Button
    Friend WithEvents lbl5 As System.Windows.Forms.Label
    Friend WithEvents lbl6 As System.Windows.Forms.Label
    Friend WithEvents lbl7 As System.Windows.Forms.Label
    Friend WithEvents lbl8 As System.Windows.Forms.Label
    Friend WithEvents lbl9 As System.Windows.Forms.Label
    Friend WithEvents lbl10 As System.Windows.Forms.Label
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents pickerTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents pickerFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtBemerkung As System.Windows.Forms.TextBox
    Friend WithEvents txtAufsicht As System.Windows.Forms.TextBox
    Friend WithEvents txtProjekt As System.Windows.Forms.TextBox
    Friend WithEvents lbl15 As System.Windows.Forms.Label
    Friend WithEvents lbl14 As System.Windows.Forms.Label
    Friend WithEvents lbl13 As System.Windows.Forms.Label
    Friend WithEvents lbl12 As System.Windows.Forms.Label
    Friend WithEvents lbl11 As System.Windows.Forms.Label
    Friend WithEvents btnWbProjekt As System.Windows.Forms.Button
    Friend WithEvents btnWbAufsicht As System.Windows.Forms.Button
    Friend WithEvents lblSatCount As System.Windows.Forms.Label
    Friend WithEvents btnFrmPrev As System.Windows.Forms.Button
    Friend WithEvents btnFrmNext As System.Windows.Forms.Button
    Friend WithEvents PgbSat As System.Windows.Forms.ProgressBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btnSystime As System.Windows.Forms.Button
    Friend WithEvents cmuGeneral As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents txtTimeUTC As System.Windows.Forms.TextBox
    Friend WithEvents txtlocalTime As System.Windows.Forms.TextBox
    Friend WithEvents lblTime As System.Windows.Forms.Label
End Class
