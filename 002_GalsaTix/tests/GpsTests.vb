Imports System.Diagnostics
Imports System.IO
Imports Xunit

' GPS settings, position and device clock, with the receiver stand-in (nmea-gps, a pseudo-
' terminal) and the clock stand-in (libcoredll.so) of stubs/, both built beside the program.
Public Class GpsTests
    Implements IDisposable

    Private ReadOnly m_Settings As String = Path.Combine(Program.SysFolder, "SYGPS.xml")
    Private ReadOnly m_Saved As String = File.ReadAllText(m_Settings)
    Private m_Receiver As Process

    Public Sub Dispose() Implements IDisposable.Dispose
        File.WriteAllText(m_Settings, m_Saved)
        If m_Receiver IsNot Nothing Then m_Receiver.Kill()
    End Sub

    ''' <summary>Starts the receiver stand-in for a fix and points SYGPS.xml at its port.</summary>
    Private Sub StartReceiver(ByVal args As String)
        Dim exe As String = Path.Combine(Path.GetDirectoryName(Program.SysFolder), "nmea-gps")
        m_Receiver = Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim port As String = m_Receiver.StandardOutput.ReadLine()
        File.WriteAllText(m_Settings, m_Saved.Replace("/dev/ttyS0", port))
    End Sub

    <Fact>
    Public Sub Settings_TypedPortAndStopBitsSavedAndReadAtNextStart()
        Dim p As New Program("P1")
        p.Main.m_Projekt.mnuGPSReciver.PerformClick()
        Dim gps As FrmGpsSettings = Program.OpenForm(Of FrmGpsSettings)()
        gps.cmbPort.Text = "/dev/ttyUSB3"
        gps.cmbBaud.SelectedItem = "9600"
        gps.cmbPari.SelectedItem = "Ja"
        gps.cmbDatabit.SelectedItem = "7"
        gps.cmbStopbit.SelectedItem = "1,5"
        gps.MenuItem2.PerformClick()
        Dim xml As String = File.ReadAllText(m_Settings)
        For Each element As String In {"<Port>/dev/ttyUSB3<", "<Baudrate>9600<", "<Paritaet>1<", "<DatenBits>7<", "<StopBits>3<"}
            Assert.Contains(element, xml)
        Next
        p.Quit()

        p = New Program("P1")
        p.Main.m_Projekt.mnuGPSReciver.PerformClick()
        gps = Program.OpenForm(Of FrmGpsSettings)()
        Assert.Equal({"/dev/ttyUSB3", "9600", "Ja", "7", "1,5"}, {gps.cmbPort.Text, gps.cmbBaud.Text, gps.cmbPari.Text, gps.cmbDatabit.Text, gps.cmbStopbit.Text})
        p.Quit()
    End Sub

    <Fact>
    Public Sub Position_ShownFromTheSentencesAndClockSetToGpsTime()
        StartReceiver("50.7347 7.0982 62.5 8 2026-06-30T09:15:00")
        Dim clock As String = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("COREDLL_CLOCK", clock)
        Dim p As New Program("P1")
        Dim gen As FrmGenerals = p.OpenNewDrilling("B1")
        gen.mnuGPSOnOff.PerformClick()
        Program.Pump(Function() gen.PgbSat.Value = 8)
        Assert.Equal("7° 5' 53"" E", gen.txtXKoord.Text)
        Assert.Equal("50° 44' 4"" N", gen.txtYKoord.Text)
        Assert.Equal("62,5", gen.txtZKoord.Text)
        Assert.StartsWith("09:15:0", gen.txtTimeUTC.Text)
        Assert.Contains("30. Juni 2026", gen.txtDate.Text)
        Assert.NotEqual("", gen.txtlocalTime.Text)

        gen.btnSystime.PerformClick()
        ' 30 June lies in summer time: GPS time + 2 hours.
        Assert.StartsWith("2026-06-30 11:15:0", File.ReadAllText(clock))

        gen.mnuGPSOnOff.PerformClick()
        Program.Pump(Function() Not gen.SerialPort1.IsOpen)
        Assert.False(gen.SerialPort1.IsOpen)
        p.Quit()
    End Sub
End Class
