' Lists the project folders under the root folder, lets the user add, delete or pick one, and
' hands the chosen folder name to the next form. InitFrm must run before Activated_Form or any
' menu handler, because captions, labels and messages come from the resource rows it stores. The
' backup and change-folder menus share one path dialog, and the m_Backup and m_Changefolder flags
' decide which branch MakeBackup runs when the dialog reports a path. A timer polls the battery
' through coredll and warns once when the charge drops below 40 percent.
Option Explicit On
Option Strict Off

Imports MyImageLoader
Imports MyImageLoader.StringHelpers
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Math

Public Class FrmProjekt

    ''' <summary>
    ''' Full paths from the last GetProjekts call; m_dir is used as the loop variable there, so it
    ''' keeps the last path afterwards.
    ''' </summary>
    Private m_dirs() As String
    Private m_dir As String = ""
    Private m_globals As clsGlobals
    Private m_Next As FrmDrill
    Private m_Main As FrmMain
    Private m_Settings As FrmGpsSettings
    Private m_xmlressources As clsXmlRessources
    Private FrmCaption As String
    Private MsgCaption As String
    Private Message As String


    ''' <summary>
    ''' Menu texts stay empty until InitFrm fills them from the resource rows.
    ''' </summary>
    Public Sub New(ByVal globals As clsGlobals, ByVal prjAdd As FrmInput)
        Me.InitializeComponent()
        Me.mnuClose.Text = String.Empty
        Me.mnuSettings.Text = String.Empty
        Me.mnuInfo.Text = String.Empty

        Me.BackColor = Color.FromArgb(76, 124, 197)
        Me.lblProjekt.BackColor = Me.BackColor
        m_globals = globals

    End Sub
    ''' <summary>
    ''' Path picker whose GetPath event is handled by MakeBackup.
    ''' </summary>
    Friend WithEvents m_NewPath As MyPath.frmPath
    Private m_BackupDir As String = ""



    Private Property BackupDir() As String
        Get
            Return m_BackupDir
        End Get
        Set(ByVal Value As String)
            m_BackupDir = Value
        End Set
    End Property

    ''' <summary>
    ''' Set by the menu clicks to choose MakeBackup's branch; MakeBackup clears both when it
    ''' finishes.
    ''' </summary>
    Private m_Backup As Boolean = False
    Private m_Changefolder As Boolean = False

    ''' <summary>
    ''' DirectCast throws if NextForm or SettigsForm is not of the expected form type.
    ''' </summary>
    Public Sub InitFrm(ByVal main As FrmMain, ByVal NextForm As Form, ByVal SettigsForm As Form, ByVal xmlressources As clsXmlRessources)
        Me.m_Main = main
        Me.m_Next = DirectCast(NextForm, FrmDrill)
        Me.m_Settings = DirectCast(SettigsForm, FrmGpsSettings)
        Me.m_xmlressources = xmlressources
        FrmCaption = CStr(Me.m_xmlressources.m_P_Row.Item("Form"))
        MsgCaption = CStr(Me.m_xmlressources.m_C_Row.Item("MsgCaption"))
        Me.Text = FrmCaption

        Me.mnuClose.Text = CStr(Me.m_xmlressources.m_P_Row.Item("mnuClose"))
        Me.mnuSettings.Text = CStr(Me.m_xmlressources.m_P_Row.Item("mnuSettings"))
        Me.mnuGPSReciver.Text = CStr(Me.m_xmlressources.m_P_Row.Item("mnuGPSReciver"))
        Me.mnuInfo.Text = CStr(Me.m_xmlressources.m_P_Row.Item("mnuInfo"))
        Me.mnuView.Text = CStr(Me.m_xmlressources.m_P_Row.Item("mnuView"))
        Me.mnuPrjDir.Text = CStr(Me.m_xmlressources.m_P_Row.Item("mnuPrjDir"))
        Me.mnuDirChange.Text = CStr(Me.m_xmlressources.m_P_Row.Item("mnuDirChange"))
        Me.mnuBackup.Text = CStr(Me.m_xmlressources.m_P_Row.Item("mnuBackup"))
        Me.mnuLongName.Text = CStr(Me.m_xmlressources.m_P_Row.Item("mnuLongName"))
        Me.mnuShortName.Text = CStr(Me.m_xmlressources.m_P_Row.Item("mnuShortName"))


        ' ShortName is checked just before the tests, so the second If always runs last and leaves
        ' m_WbIndex at 0.
        Me.mnuShortName.Checked = True
        Me.mnuLongName.Enabled = False
        Me.mnuShortName.Enabled = False
        If Me.mnuLongName.Checked = True Then
            m_globals.m_WbIndex = 1
        End If
        If Me.mnuShortName.Checked = True Then
            m_globals.m_WbIndex = 0
        End If
    End Sub


    ''' <summary>
    ''' Fills the list with folder names only, sorted, and records whether any exist. If
    ''' GetDirectories throws, the list stays cleared and is_Projekt_available keeps its previous
    ''' value.
    ''' </summary>
    Public Sub GetProjekts()
        Try
            Me.lstProjekt.Items.Clear()
            Me.m_dirs = Directory.GetDirectories(clsGlobals.RootFolder)
            Array.Sort(Me.m_dirs)
            If Me.m_dirs.Length > 0 Then
                m_globals.is_Projekt_available = True
            Else
                m_globals.is_Projekt_available = False
            End If
            For Each Me.m_dir In Me.m_dirs
                Me.lstProjekt.Items.Add(Path.GetFileName(Me.m_dir))
            Next
        Catch ex As Exception
            InfoBox("Fehler beim Laden der Projekte," & ControlChars.CrLf & _
            "eventuell ist der gewählte Pfad nicht mehr gültig")
        End Try
    End Sub

    ''' <summary>
    ''' A non-empty AValue selects by name; otherwise AIndex counts from 1, so 3 selects index 2,
    ''' while 0 or 1 selects the first entry.
    ''' </summary>
    Public Sub Activated_Form(ByVal AValue As String, ByVal AIndex As Integer)
        GetProjekts()
        If Me.lstProjekt.Items.Count > 0 Then
            If AValue <> "" Then
                Me.lstProjekt.SelectedItem = AValue
            Else
                If AIndex > 1 Then
                    Me.lstProjekt.SelectedIndex = AIndex - 1
                Else
                    Me.lstProjekt.SelectedIndex = 0
                End If
            End If
        End If
        setControls()
    End Sub

    ''' <summary>
    ''' Only the folder name is stored, not the full path; with no selection the next form gets an
    ''' empty string.
    ''' </summary>
    Private Sub btnFrmNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFrmNext.Click
        If Me.lstProjekt.SelectedIndex > -1 Then
            'gewählte Projekt übernehmen
            clsGlobals.ProjektFolder = CStr(Me.lstProjekt.SelectedItem)
        Else
            clsGlobals.ProjektFolder = String.Empty
        End If

        Me.m_Next.Activated_Form("", 0)
        Me.m_Next.Show()
        Me.Hide()
    End Sub


    Private Sub btnPrjAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrjAdd.Click
        Me.btnPrjKill.Enabled = True
        Try
            ' projektAdd receives this form so it can work with the list.
            m_globals.projektAdd(Me)
        Catch ex As Exception
            InfoBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' With items but no selection, CStr(Nothing) gives an empty ProjektFolder and the index passed
    ''' is -1.
    ''' </summary>
    Private Sub btnPrjKill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrjKill.Click
        If Me.lstProjekt.Items.Count > 0 Then
            clsGlobals.ProjektFolder = CStr(Me.lstProjekt.SelectedItem)
            m_globals.projektDel(Me, Me.lstProjekt.SelectedIndex)
        End If
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuInfo.Click
        InfoBox(CStr(Me.m_xmlressources.m_C_Row.Item("MsgInfo")))
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuGPSReciver.Click
        Me.m_Settings.Show()
        Me.Hide()
    End Sub

    Public Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Dim errMessage As String
        Dim errTitle As String
        Dim errStyle As MessageBoxButtons
        Dim errResult As DialogResult

        ' Option Strict Off lets the resource value convert to String implicitly.
        errMessage = Me.m_xmlressources.m_P_Row.Item("Msg1")
        errTitle = Me.MsgCaption
        errStyle = MessageBoxButtons.YesNo
        ' Closing the main form is left to Yes; No leaves everything open.
        errResult = MessageBox.Show(errMessage, errTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

        If errResult = DialogResult.Yes Then
            Me.m_Main.Close()
        End If
    End Sub

    ''' <summary>
    ''' The short-name menu stores mode 2 in the shared globals.
    ''' </summary>
    Private Sub MenuItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuShortName.Click
        Me.mnuShortName.Checked = True
        Me.mnuLongName.Checked = False
        'shortname
        m_globals.m_WbIndex = 2
    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuLongName.Click
        Me.mnuShortName.Checked = False
        Me.mnuLongName.Checked = True
        'longname
        m_globals.m_WbIndex = 1
    End Sub


    ''' <summary>
    ''' Flags are set before showing the dialog, because MakeBackup reads them when GetPath fires.
    ''' </summary>
    Private Sub mnuBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBackup.Click
        Me.m_Backup = True
        Me.m_Changefolder = False
        m_NewPath = New MyPath.frmPath()
        Me.m_NewPath.Show()
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try

            Dim pStatus As SYSTEM_POWER_STATUS_EX = New SYSTEM_POWER_STATUS_EX()


            ' The call returns nonzero on success; on failure the progress bar keeps its previous
            ' value, and the low-charge test below still runs on it.
            If Convert.ToInt32(GetSystemPowerStatusEx(pStatus, False)) = 1 Then
                Me.ProgressBar1.Value = pStatus.BatteryLifePercent
                Me.lblAkku.Text = CStr(Me.m_xmlressources.m_P_Row.Item("lblAKKU") + ": " + _
                    String.Format("{0}%", pStatus.BatteryLifePercent))
            End If
            ' The timer is stopped before the modal warning so it is not shown again on later
            ' ticks. Exceptions are ignored.
            If Me.ProgressBar1.Value < 40 Then
                Timer1.Enabled = False
                MessageBox.Show(CStr(Me.m_xmlressources.m_P_Row.Item("MsgAkku")), Me.MsgCaption, _
                        MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)

            End If
        Catch
        End Try
    End Sub

    Private Sub InfoBox(ByVal AMessage As String)
        MessageBox.Show(AMessage, Me.MsgCaption, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

    Private Sub FolderChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDirChange.Click
        'open dialog
        Me.m_Backup = False
        Me.m_Changefolder = True
        m_NewPath = New MyPath.frmPath()
        Me.m_NewPath.Show()
    End Sub
    ''' <summary>
    ''' Both branches enable Add and Next; they differ only in Kill and in the label, which shows
    ''' the resource text when no project exists and the selected name otherwise.
    ''' </summary>
    Private Sub setControls()
        If m_globals.is_Projekt_available = False Then
            Me.btnPrjAdd.Enabled = True
            Me.btnPrjKill.Enabled = False
            Me.btnFrmNext.Enabled = True
            Me.lblProjekt.Text = CStr(m_xmlressources.m_P_Row.Item("lblProjekt"))
        ElseIf m_globals.is_Projekt_available = True Then
            Me.btnPrjAdd.Enabled = True
            Me.btnPrjKill.Enabled = True
            Me.btnFrmNext.Enabled = True
            Me.lblProjekt.Text = CStr(Me.lstProjekt.SelectedItem)
        End If
    End Sub

    ''' <summary>
    ''' Backup: for APfad "\SD", BackupDir becomes "\SD\Backup\" and the Substring strips the
    ''' trailing backslash to give "\SD\Backup" for Exists and Delete, so any earlier backup is
    ''' removed recursively before copying from RootFolder.
    ''' </summary>
    Private Sub MakeBackup(ByVal APfad As String) Handles m_NewPath.GetPath


        If m_Backup = True Then
            Dim BackupPath As String = clsGlobals.RootFolder
            Me.BackupDir = APfad & "\Backup\"

            If Directory.Exists(Me.BackupDir.Substring(0, Me.BackupDir.Length - 1)) = True Then
                Directory.Delete(Me.BackupDir.Substring(0, Me.BackupDir.Length - 1), True)
            End If

            CopyDirectory(New DirectoryInfo(BackupPath))

        End If

        If m_Changefolder = True Then
            Dim APfadChange As String
            ' A root path "\" gives "\GeODinPrj" and "\SD" gives "\SD\GeODinPrj", so no doubled
            ' separator appears.
            If APfad = "\" Then
                APfadChange = APfad & "GeODinPrj"
            Else
                APfadChange = APfad & "\GeODinPrj"
            End If

            ' The new root is stored and persisted before the folder is created, then the list is
            ' reloaded from it.
            clsGlobals.RootFolder = APfadChange
            m_globals.writeSYROOT()

            If Directory.Exists(APfadChange) = False Then
                Directory.CreateDirectory(APfadChange)
            End If
            Activated_Form("", 0)
        End If
        m_Backup = False
        m_Changefolder = False
    End Sub

    ''' <summary>
    ''' Walks depth-first: each subdirectory is recursed into before its own target is created,
    ''' which works because CreateDirectory also creates missing parent folders. Targets are
    ''' BackupDir followed by the full source path. Files directly in the starting folder are not
    ''' copied, only those inside its subfolders. An error in one subdirectory is shown and the loop
    ''' moves on to the next.
    ''' </summary>
    Private Sub CopyDirectory(ByVal dir As DirectoryInfo)

        For Each subdir As DirectoryInfo In dir.GetDirectories
            Try
                CopyDirectory(subdir)

                Directory.CreateDirectory(Me.BackupDir & subdir.FullName)

                For Each filename As String In Directory.GetFiles(subdir.FullName)

                    ' File.Copy without overwrite throws if the target already exists.
                    File.Copy(filename, Me.BackupDir & filename)

                Next
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        Next

    End Sub

    Private Sub lstProjekt_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstProjekt.SelectedIndexChanged
        Me.lblProjekt.Text = CStr(Me.lstProjekt.SelectedItem)
    End Sub

    ''' <summary>
    ''' Windows CE power query from coredll; passing False for fUpdate asks for the cached status.
    ''' </summary>
    Private Declare Function GetSystemPowerStatusEx Lib "coredll" _
       (ByVal lpSystemPowerStatus As SYSTEM_POWER_STATUS_EX, ByVal fUpdate As Boolean) As UInt32

    ''' <summary>
    ''' Passed as a class so it marshals by reference; field order and sizes must match the native
    ''' layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Class SYSTEM_POWER_STATUS_EX


        Public ACLineStatus As Byte
        Public BatteryFlag As Byte
        Public BatteryLifePercent As Byte
        Public Reserved1 As Byte
        Public BatteryLifeTime As UInt32
        Public BatteryFullLifeTime As UInt32
        Public Reserved2 As Byte
        Public BackupBatteryFlag As Byte
        Public BackupBatteryLifePercent As Byte
        Public Reserved3 As Byte
        Public BackupBatteryLifeTime As UInt32
        Public BackupBatteryFullLifeTime As UInt32

    End Class

End Class
