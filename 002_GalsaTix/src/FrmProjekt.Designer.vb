Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmProjekt
    Inherits System.Windows.Forms.Form

    Private mnu As System.Windows.Forms.MainMenu
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnu = New System.Windows.Forms.MainMenu
        Me.mnuClose = New System.Windows.Forms.MenuItem
        Me.mnuSettings = New System.Windows.Forms.MenuItem
        Me.mnuGPSReciver = New System.Windows.Forms.MenuItem
        Me.mnuView = New System.Windows.Forms.MenuItem
        Me.mnuShortName = New System.Windows.Forms.MenuItem
        Me.mnuLongName = New System.Windows.Forms.MenuItem
        Me.mnuPrjDir = New System.Windows.Forms.MenuItem
        Me.mnuDirChange = New System.Windows.Forms.MenuItem
        Me.mnuBackup = New System.Windows.Forms.MenuItem
        Me.mnuInfo = New System.Windows.Forms.MenuItem
        Me.lblProjekt = New System.Windows.Forms.Label
        Me.lstProjekt = New System.Windows.Forms.ListBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.lblAkku = New System.Windows.Forms.Label
        Me.btnPrjAdd = New System.Windows.Forms.Button
        Me.btnPrjKill = New System.Windows.Forms.Button
        Me.btnFrmNext = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.SuspendLayout()
        '
        'mnu
        '
        Me.mnu.MenuItems.Add(Me.mnuClose)
        Me.mnu.MenuItems.Add(Me.mnuSettings)
        Me.mnu.MenuItems.Add(Me.mnuBackup)
        Me.mnu.MenuItems.Add(Me.mnuInfo)
        '
        'mnuClose
        '
        Me.mnuClose.Text = "Beenden"
        '
        'mnuSettings
        '
        Me.mnuSettings.MenuItems.Add(Me.mnuGPSReciver)
        Me.mnuSettings.MenuItems.Add(Me.mnuView)
        Me.mnuSettings.MenuItems.Add(Me.mnuPrjDir)
        Me.mnuSettings.Text = "Einstellungen"
        '
        'mnuGPSReciver
        '
        Me.mnuGPSReciver.Text = "GPS Emfänger"
        '
        'mnuView
        '
        Me.mnuView.MenuItems.Add(Me.mnuShortName)
        Me.mnuView.MenuItems.Add(Me.mnuLongName)
        Me.mnuView.Text = "Ansicht"
        '
        'mnuShortName
        '
        Me.mnuShortName.Text = "Kurzbezeichnung"
        '
        'mnuLongName
        '
        Me.mnuLongName.Text = "Langbezeichnung"
        '
        'mnuPrjDir
        '
        Me.mnuPrjDir.MenuItems.Add(Me.mnuDirChange)
        Me.mnuPrjDir.Text = "Projektverzeichnis"
        '
        'mnuDirChange
        '
        Me.mnuDirChange.Text = "Ändern"
        '
        'mnuBackup
        '
        Me.mnuBackup.Text = "Backup"
        '
        'mnuInfo
        '
        Me.mnuInfo.Text = "Info"
        '
        'lblProjekt
        '
        Me.lblProjekt.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblProjekt.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblProjekt.ForeColor = System.Drawing.Color.White
        Me.lblProjekt.Location = New System.Drawing.Point(0, 5)
        Me.lblProjekt.Name = "lblProjekt"
        Me.lblProjekt.Size = New System.Drawing.Size(234, 40)
        Me.lblProjekt.Text = "Projekte"
        Me.lblProjekt.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lstProjekt
        '
        Me.lstProjekt.Location = New System.Drawing.Point(3, 48)
        Me.lstProjekt.Name = "lstProjekt"
        Me.lstProjekt.Size = New System.Drawing.Size(234, 184)
        Me.lstProjekt.TabIndex = 1
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(1, 274)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(123, 20)
        Me.ProgressBar1.Visible = False
        '
        'lblAkku
        '
        Me.lblAkku.Location = New System.Drawing.Point(1, 257)
        Me.lblAkku.Name = "lblAkku"
        Me.lblAkku.Size = New System.Drawing.Size(120, 15)
        Me.lblAkku.Text = "Ladezustand"
        Me.lblAkku.Visible = False
        '
        'btnPrjAdd
        '
        Me.btnPrjAdd.Location = New System.Drawing.Point(144, 274)
        Me.btnPrjAdd.Name = "btnPrjAdd"
        Me.btnPrjAdd.Size = New System.Drawing.Size(32, 20)
        Me.btnPrjAdd.TabIndex = 4
        Me.btnPrjAdd.Text = "+"
        '
        'btnPrjKill
        '
        Me.btnPrjKill.Location = New System.Drawing.Point(176, 274)
        Me.btnPrjKill.Name = "btnPrjKill"
        Me.btnPrjKill.Size = New System.Drawing.Size(32, 20)
        Me.btnPrjKill.TabIndex = 5
        Me.btnPrjKill.Text = "-"
        '
        'btnFrmNext
        '
        Me.btnFrmNext.Location = New System.Drawing.Point(208, 274)
        Me.btnFrmNext.Name = "btnFrmNext"
        Me.btnFrmNext.Size = New System.Drawing.Size(32, 20)
        Me.btnFrmNext.TabIndex = 6
        Me.btnFrmNext.Text = ">>"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'FrmProjekt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.Controls.Add(Me.btnFrmNext)
        Me.Controls.Add(Me.btnPrjKill)
        Me.Controls.Add(Me.btnPrjAdd)
        Me.Controls.Add(Me.lblAkku)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lstProjekt)
        Me.Controls.Add(Me.lblProjekt)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.mnu
        Me.Name = "FrmProjekt"
        Me.Text = "FrmProjekt"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents mnuClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSettings As System.Windows.Forms.MenuItem
    Friend WithEvents mnuBackup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInfo As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrjDir As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDirChange As System.Windows.Forms.MenuItem
    Friend WithEvents mnuView As System.Windows.Forms.MenuItem
    Friend WithEvents mnuShortName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuLongName As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGPSReciver As System.Windows.Forms.MenuItem
    Friend WithEvents lblProjekt As System.Windows.Forms.Label
    Friend WithEvents lstProjekt As System.Windows.Forms.ListBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblAkku As System.Windows.Forms.Label
    Friend WithEvents btnPrjAdd As System.Windows.Forms.Button
    Friend WithEvents btnPrjKill As System.Windows.Forms.Button
    Friend WithEvents btnFrmNext As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
