<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGpsSettings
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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnu = New System.Windows.Forms.MainMenu
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.lblPort = New System.Windows.Forms.Label
        Me.lblBaudrate = New System.Windows.Forms.Label
        Me.lblParitaet = New System.Windows.Forms.Label
        Me.lblDatenBits = New System.Windows.Forms.Label
        Me.lblStopBits = New System.Windows.Forms.Label
        Me.lblProtokoll = New System.Windows.Forms.Label
        Me.cmbPort = New System.Windows.Forms.ComboBox
        Me.cmbBaud = New System.Windows.Forms.ComboBox
        Me.cmbPari = New System.Windows.Forms.ComboBox
        Me.cmbDatabit = New System.Windows.Forms.ComboBox
        Me.cmbStopbit = New System.Windows.Forms.ComboBox
        Me.cmbProtokoll = New System.Windows.Forms.ComboBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu
        '
        Me.mnu.MenuItems.Add(Me.MenuItem2)
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "Anwenden"
        '
        'CheckBox1
        '
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Enabled = False
        Me.CheckBox1.Location = New System.Drawing.Point(13, 9)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(100, 20)
        Me.CheckBox1.TabIndex = 0
        Me.CheckBox1.Text = "NMEA"
        '
        'CheckBox2
        '
        Me.CheckBox2.Enabled = False
        Me.CheckBox2.Location = New System.Drawing.Point(117, 9)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(96, 20)
        Me.CheckBox2.TabIndex = 1
        Me.CheckBox2.Text = "Binary"
        '
        'lblPort
        '
        Me.lblPort.Location = New System.Drawing.Point(10, 17)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(75, 22)
        Me.lblPort.Text = "lblPort"
        '
        'lblBaudrate
        '
        Me.lblBaudrate.Location = New System.Drawing.Point(10, 45)
        Me.lblBaudrate.Name = "lblBaudrate"
        Me.lblBaudrate.Size = New System.Drawing.Size(75, 22)
        Me.lblBaudrate.Text = "lblBaudrate"
        '
        'lblParitaet
        '
        Me.lblParitaet.Location = New System.Drawing.Point(10, 73)
        Me.lblParitaet.Name = "lblParitaet"
        Me.lblParitaet.Size = New System.Drawing.Size(75, 22)
        Me.lblParitaet.Text = "lblParitaet"
        '
        'lblDatenBits
        '
        Me.lblDatenBits.Location = New System.Drawing.Point(10, 101)
        Me.lblDatenBits.Name = "lblDatenBits"
        Me.lblDatenBits.Size = New System.Drawing.Size(75, 22)
        Me.lblDatenBits.Text = "lblDatenBits"
        '
        'lblStopBits
        '
        Me.lblStopBits.Location = New System.Drawing.Point(10, 129)
        Me.lblStopBits.Name = "lblStopBits"
        Me.lblStopBits.Size = New System.Drawing.Size(78, 22)
        Me.lblStopBits.Text = "lblStopBits"
        '
        'lblProtokoll
        '
        Me.lblProtokoll.Location = New System.Drawing.Point(10, 157)
        Me.lblProtokoll.Name = "lblProtokoll"
        Me.lblProtokoll.Size = New System.Drawing.Size(75, 22)
        Me.lblProtokoll.Text = "lblProtokoll"
        '
        'cmbPort
        '
        Me.cmbPort.Items.Add("COM1")
        Me.cmbPort.Items.Add("COM2")
        Me.cmbPort.Items.Add("COM3")
        Me.cmbPort.Items.Add("COM4")
        Me.cmbPort.Items.Add("COM5")
        Me.cmbPort.Items.Add("COM6")
        Me.cmbPort.Items.Add("COM7")
        Me.cmbPort.Items.Add("COM8")
        Me.cmbPort.Location = New System.Drawing.Point(113, 17)
        Me.cmbPort.Name = "cmbPort"
        Me.cmbPort.Size = New System.Drawing.Size(100, 22)
        Me.cmbPort.TabIndex = 13
        '
        'cmbBaud
        '
        Me.cmbBaud.Items.Add("4800")
        Me.cmbBaud.Items.Add("9600")
        Me.cmbBaud.Items.Add("14400")
        Me.cmbBaud.Items.Add("19200")
        Me.cmbBaud.Items.Add("38400")
        Me.cmbBaud.Items.Add("57600")
        Me.cmbBaud.Location = New System.Drawing.Point(113, 45)
        Me.cmbBaud.Name = "cmbBaud"
        Me.cmbBaud.Size = New System.Drawing.Size(100, 22)
        Me.cmbBaud.TabIndex = 14
        '
        'cmbPari
        '
        Me.cmbPari.Items.Add("Nein")
        Me.cmbPari.Items.Add("Ja")
        Me.cmbPari.Location = New System.Drawing.Point(113, 73)
        Me.cmbPari.Name = "cmbPari"
        Me.cmbPari.Size = New System.Drawing.Size(100, 22)
        Me.cmbPari.TabIndex = 15
        '
        'cmbDatabit
        '
        Me.cmbDatabit.Items.Add("4")
        Me.cmbDatabit.Items.Add("5")
        Me.cmbDatabit.Items.Add("6")
        Me.cmbDatabit.Items.Add("7")
        Me.cmbDatabit.Items.Add("8")
        Me.cmbDatabit.Location = New System.Drawing.Point(113, 101)
        Me.cmbDatabit.Name = "cmbDatabit"
        Me.cmbDatabit.Size = New System.Drawing.Size(100, 22)
        Me.cmbDatabit.TabIndex = 16
        '
        'cmbStopbit
        '
        Me.cmbStopbit.Items.Add("1")
        Me.cmbStopbit.Items.Add("1,5")
        Me.cmbStopbit.Items.Add("2")
        Me.cmbStopbit.Location = New System.Drawing.Point(113, 129)
        Me.cmbStopbit.Name = "cmbStopbit"
        Me.cmbStopbit.Size = New System.Drawing.Size(100, 22)
        Me.cmbStopbit.TabIndex = 17
        '
        'cmbProtokoll
        '
        Me.cmbProtokoll.Items.Add("kein")
        Me.cmbProtokoll.Items.Add("XON/XOF")
        Me.cmbProtokoll.Items.Add("RTS/CTS")
        Me.cmbProtokoll.Items.Add("XON/RTS")
        Me.cmbProtokoll.Location = New System.Drawing.Point(113, 157)
        Me.cmbProtokoll.Name = "cmbProtokoll"
        Me.cmbProtokoll.Size = New System.Drawing.Size(100, 22)
        Me.cmbProtokoll.TabIndex = 18
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel1.Controls.Add(Me.CheckBox1)
        Me.Panel1.Controls.Add(Me.CheckBox2)
        Me.Panel1.Location = New System.Drawing.Point(16, 15)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(216, 46)
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel2.Controls.Add(Me.lblPort)
        Me.Panel2.Controls.Add(Me.lblBaudrate)
        Me.Panel2.Controls.Add(Me.cmbProtokoll)
        Me.Panel2.Controls.Add(Me.lblParitaet)
        Me.Panel2.Controls.Add(Me.cmbStopbit)
        Me.Panel2.Controls.Add(Me.lblDatenBits)
        Me.Panel2.Controls.Add(Me.cmbDatabit)
        Me.Panel2.Controls.Add(Me.lblStopBits)
        Me.Panel2.Controls.Add(Me.cmbPari)
        Me.Panel2.Controls.Add(Me.lblProtokoll)
        Me.Panel2.Controls.Add(Me.cmbBaud)
        Me.Panel2.Controls.Add(Me.cmbPort)
        Me.Panel2.Location = New System.Drawing.Point(16, 67)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(216, 193)
        '
        'FrmGpsSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.mnu
        Me.Name = "FrmGpsSettings"
        Me.Text = "GPS Einstellungen"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents lblBaudrate As System.Windows.Forms.Label
    Friend WithEvents lblParitaet As System.Windows.Forms.Label
    Friend WithEvents lblDatenBits As System.Windows.Forms.Label
    Friend WithEvents lblStopBits As System.Windows.Forms.Label
    Friend WithEvents lblProtokoll As System.Windows.Forms.Label
    Friend WithEvents cmbPort As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBaud As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPari As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDatabit As System.Windows.Forms.ComboBox
    Friend WithEvents cmbStopbit As System.Windows.Forms.ComboBox
    Friend WithEvents cmbProtokoll As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
