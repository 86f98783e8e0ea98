' Provides a form for editing the serial GPS connection settings held in a clsGPS object, plus two
' structures that format the shared speed and date values from FrmGenerals. InitForm must run
' first: it reloads the stored settings, fills the combo boxes and loads the captions from the
' resource row. Anwenden_Click copies the controls back, saves the settings, reloads them and
' returns to the form passed to InitForm. The structures keep no state of their own and read
' FrmGenerals on every call.
Imports MyPaint
Imports MyPath
Imports System.Drawing.Drawing2D
Imports Microsoft.WindowsCE.Forms
Imports FenleRio
Imports System.Data.SqlClient

Public Class FrmGpsSettings
    Private m_Prev As Form
    Private m_globals As clsGlobals
    Private m_xmlresources As clsXmlRessources
    Private m_gpssettings As clsGPS
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The menu caption stays blank until InitForm loads the localized text.
        MenuItem2.Text = String.Empty
    End Sub

    Public Sub InitForm(ByVal PrevForm As Form, ByVal globals As clsGlobals, ByVal xmlresources As clsXmlRessources, ByVal gpssettings As clsGPS)
        m_Prev = PrevForm
        m_xmlresources = xmlresources
        m_gpssettings = gpssettings
        m_gpssettings.readSettings()
        cmbPort.Text = m_gpssettings.strPort
        cmbBaud.Text = m_gpssettings.intBaud
        ' Parity is saved as the selected index, so 0 reads back as "Nein" and any other value as
        ' "Ja".
        If m_gpssettings.IntParitaet = 0 Then
            cmbPari.Text = "Nein"
        Else
            cmbPari.Text = "Ja"
        End If
        cmbDatabit.Text = m_gpssettings.intDBit
        ' Finds the stored StopBits value in the same table the save uses, so 3 selects entry 1;
        ' an unknown value gives -1, which leaves nothing selected.
        cmbStopbit.SelectedIndex = Array.IndexOf({1, 3, 2}, m_gpssettings.intSBit)
        cmbProtokoll.Text = m_gpssettings.strProtokoll

        Me.Text = m_xmlresources.m_GPS_Row.Item("Form")
        lblPort.Text = m_xmlresources.m_GPS_Row.Item("lbl1")
        lblBaudrate.Text = m_xmlresources.m_GPS_Row.Item("lbl2")
        lblParitaet.Text = m_xmlresources.m_GPS_Row.Item("lbl3")
        lblDatenBits.Text = m_xmlresources.m_GPS_Row.Item("lbl4")
        lblStopBits.Text = m_xmlresources.m_GPS_Row.Item("lbl5")
        lblProtokoll.Text = m_xmlresources.m_GPS_Row.Item("lbl6")

        MenuItem2.Text = m_xmlresources.m_GPS_Row.Item("mnu1")
    End Sub

    Private Sub Anwenden_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        m_gpssettings.strPort = cmbPort.Text
        m_gpssettings.intBaud = cmbBaud.Text
        m_gpssettings.IntParitaet = cmbPari.SelectedIndex
        m_gpssettings.intDBit = cmbDatabit.Text
        ' Stored as the StopBits value of the entry: "1" One, "1,5" OnePointFive, "2" Two.
        m_gpssettings.intSBit = {1, 3, 2}(cmbStopbit.SelectedIndex)
        m_gpssettings.strProtokoll = cmbProtokoll.SelectedItem

        m_gpssettings.writeSettings()
        ' Reloads the settings so the object holds exactly what was written.
        m_gpssettings.readSettings()

        ' m_Prev is set only in InitForm, so this click needs InitForm to have run.
        m_Prev.Show()
        Me.Hide()
    End Sub


    Private Sub frm_Paint(ByVal Sender As Object, ByVal e As PaintEventArgs) Handles MyBase.Paint

        Dim lineGrey As Pen = New Pen(Color.DimGray, 2)
        lineGrey.Dispose()
    End Sub

End Class

Public Structure getSpeed
    Private speed As Integer
    ''' <summary>
    ''' The value is stored in an Integer, so results are rounded; 10 knots gives 18.52 km/h,
    ''' returned as 19.
    ''' </summary>
    Public Function giveknoten()
        speed = FrmGenerals.m_speed
        Return speed
    End Function

    Public Function givekmh()
        speed = FrmGenerals.m_speed * 1.852
        Return speed
    End Function

    Public Function givemh()
        speed = FrmGenerals.m_speed * 1.1507824
        Return speed
    End Function
End Structure

Public Structure getTime
    Private m_datetime As Date
    Public Function giveUTC()
        m_datetime = FrmGenerals.m_Date
        Return m_datetime.ToLongTimeString()
    End Function
    ''' <summary>
    ''' ToLocalTime shifts the stored date into the device's time zone before formatting, unlike
    ''' giveUTC.
    ''' </summary>
    Public Function giveLocaltime()
        m_datetime = FrmGenerals.m_Date
        Return m_datetime.ToLocalTime().ToLongTimeString()
    End Function
    Public Function giveLongDate()
        m_datetime = FrmGenerals.m_Date
        Return m_datetime.ToLongDateString()
    End Function
End Structure
