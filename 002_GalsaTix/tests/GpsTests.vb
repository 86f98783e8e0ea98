Imports System.Diagnostics
Imports System.IO
Imports Xunit

' GPS settings, position and device clock, with the receiver stand-in (nmea-gps, a pseudo-
' terminal) and the clock stand-in (libcoredll.so) of stubs/, both built beside the program.
Public Class GpsTests
    Implements IDisposable

    Private ReadOnly m_Settings As String = Path.Combine(Program.SysFolder, "SYGPS.xml")
    Private ReadOnly m_Saved As String = File.ReadAllText(m_Settings)
    Private ReadOnly m_Clock As String = Path.GetTempFileName()
    Private m_Receiver As Process
    Private m_Port As String
    Private m_Program As Program

    Public Sub Dispose() Implements IDisposable.Dispose
        File.WriteAllText(m_Settings, m_Saved)
        If m_Receiver IsNot Nothing Then m_Receiver.Kill()
        If m_Port IsNot Nothing Then File.Delete(m_Port)
    End Sub

    ''' <summary>Starts the receiver stand-in for a fix and points SYGPS.xml at a link to its port,
    ''' which a test removes to unplug the receiver.</summary>
    Private Sub StartReceiver(ByVal args As String)
        Dim exe As String = Path.Combine(Path.GetDirectoryName(Program.SysFolder), "nmea-gps")
        m_Receiver = Process.Start(New ProcessStartInfo(exe, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim port As String = m_Receiver.StandardOutput.ReadLine()
        m_Port = Path.Combine(Path.GetTempPath(), "gps" & Guid.NewGuid().ToString("N"))
        Process.Start(New ProcessStartInfo("ln", "-s " & port & " " & m_Port) With {.UseShellExecute = False}).WaitForExit()
        File.WriteAllText(m_Settings, m_Saved.Replace("/dev/ttyS0", m_Port))
    End Sub

    ''' <summary>Starts the receiver at a time, and the program with the clock stand-in writing to
    ''' m_Clock; opens a new drilling and switches GPS on.</summary>
    Private Function GpsOn(ByVal time As String) As FrmGenerals
        StartReceiver("50.7347 7.0982 62.5 8 " & time)
        Environment.SetEnvironmentVariable("COREDLL_CLOCK", m_Clock)
        m_Program = New Program("P1")
        Dim gen As FrmGenerals = m_Program.OpenNewDrilling("B1")
        gen.mnuGPSOnOff.PerformClick()
        Return gen
    End Function

    <Fact>
    Public Sub Settings_TypedPortBaudRateDataBitsAndStopBitsSavedAndReadAtNextStart()
        Dim p As New Program("P1")
        p.Main.m_Projekt.mnuGPSReciver.PerformClick()
        Dim gps As FrmGpsSettings = Program.OpenForm(Of FrmGpsSettings)()
        gps.cmbPort.Text = "/dev/ttyUSB3"
        gps.cmbBaud.Text = "115200"
        gps.cmbPari.SelectedItem = "Ja"
        gps.cmbDatabit.Text = "7"
        gps.cmbStopbit.SelectedItem = "1,5"
        gps.MenuItem2.PerformClick()
        Dim xml As String = File.ReadAllText(m_Settings)
        For Each element As String In {"<Port>/dev/ttyUSB3<", "<Baudrate>115200<", "<Paritaet>1<", "<DatenBits>7<", "<StopBits>3<"}
            Assert.Contains(element, xml)
        Next
        p.Quit()

        p = New Program("P1")
        p.Main.m_Projekt.mnuGPSReciver.PerformClick()
        gps = Program.OpenForm(Of FrmGpsSettings)()
        Assert.Equal({"/dev/ttyUSB3", "115200", "Ja", "7", "1,5"}, {gps.cmbPort.Text, gps.cmbBaud.Text, gps.cmbPari.Text, gps.cmbDatabit.Text, gps.cmbStopbit.Text})
        p.Quit()
    End Sub

    <Fact>
    Public Sub Position_ShownFromTheSentencesAndClockSetToGpsTime()
        Dim gen As FrmGenerals = GpsOn("2026-06-30T09:15:00")
        Program.Pump(Function() gen.PgbSat.Value = 8)
        Assert.Equal("7° 5' 53"" E", gen.txtXKoord.Text)
        Assert.Equal("50° 44' 4"" N", gen.txtYKoord.Text)
        Assert.Equal("62,5", gen.txtZKoord.Text)
        Assert.StartsWith("09:15:0", gen.txtTimeUTC.Text)
        Assert.Contains("30. Juni 2026", gen.txtDate.Text)
        Assert.NotEqual("", gen.txtlocalTime.Text)

        gen.btnSystime.PerformClick()
        ' 30 June lies in summer time: GPS time + 2 hours.
        Assert.StartsWith("2026-06-30 11:15:", File.ReadAllText(m_Clock))

        ' Off and on again at once: the port is set up again after the old reading has closed it.
        gen.mnuGPSOnOff.PerformClick()
        gen.mnuGPSOnOff.PerformClick()
        Program.Pump(Function() gen.PgbSat.Value = 8)
        Assert.Equal(8, gen.PgbSat.Value)
        Assert.Empty(m_Program.Messages)

        gen.mnuGPSOnOff.PerformClick()
        Program.Pump(Function() Not gen.SerialPort1.IsOpen)
        Assert.False(gen.SerialPort1.IsOpen)
        m_Program.Quit()
    End Sub

    <Fact>
    Public Sub Clock_OffsetCarriesIntoTheNextDay()
        Dim gen As FrmGenerals = GpsOn("2026-12-24T23:30:00")
        ' The clock icon before the first fix hands the unset fields on; the form stays.
        Raise(gen.PictureBox1, "OnClick", EventArgs.Empty)
        Assert.False(gen.IsDisposed)
        Program.Pump(Function() gen.btnSystime.Enabled)
        gen.btnSystime.PerformClick()
        ' 24 December lies in winter time: GPS time + 1 hour.
        Assert.StartsWith("2026-12-25 00:30:", File.ReadAllLines(m_Clock).Last())

        ' The receiver unplugged: it falls silent and its port goes away, so the reading times out
        ' and the port cannot be opened again, which is reported.
        Process.Start(New ProcessStartInfo("kill", "-STOP " & m_Receiver.Id) With {.UseShellExecute = False}).WaitForExit()
        File.Delete(m_Port)
        Program.Pump(Function() m_Program.Messages.Count > 0)
        Assert.Equal({"Fehler beim Öffnen des Ports"}, m_Program.Messages)
        m_Program.Quit()
    End Sub
End Class
