<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDrill
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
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
        Me.lblBohrung = New System.Windows.Forms.Label
        Me.lstBohrung = New System.Windows.Forms.ListBox
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.btnFrmPrev = New System.Windows.Forms.Button
        Me.btnLocationAdd = New System.Windows.Forms.Button
        Me.btnLocationDel = New System.Windows.Forms.Button
        Me.btnFrmNext = New System.Windows.Forms.Button
        Me.lblProgress = New System.Windows.Forms.Label
        Me.mnuDupl = New System.Windows.Forms.MainMenu
        Me.mnuIClone = New System.Windows.Forms.MenuItem
        Me.mnuIRename = New System.Windows.Forms.MenuItem
        Me.mnuIDokuments = New System.Windows.Forms.MenuItem
        Me.mnuDokumente_Import = New System.Windows.Forms.MenuItem
        Me.Timer1 = New System.Windows.Forms.Timer
        Me.lblTime = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblBohrung
        '
        Me.lblBohrung.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblBohrung.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblBohrung.ForeColor = System.Drawing.Color.White
        Me.lblBohrung.Location = New System.Drawing.Point(0, 5)
        Me.lblBohrung.Name = "lblBohrung"
        Me.lblBohrung.Size = New System.Drawing.Size(234, 40)
        Me.lblBohrung.Text = "Bohrungen"
        Me.lblBohrung.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lstBohrung
        '
        Me.lstBohrung.Location = New System.Drawing.Point(3, 48)
        Me.lstBohrung.Name = "lstBohrung"
        Me.lstBohrung.Size = New System.Drawing.Size(234, 184)
        Me.lstBohrung.TabIndex = 1
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 253)
        Me.ProgressBar1.Maximum = 20
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(240, 20)
        '
        'btnFrmPrev
        '
        Me.btnFrmPrev.Location = New System.Drawing.Point(0, 274)
        Me.btnFrmPrev.Name = "btnFrmPrev"
        Me.btnFrmPrev.Size = New System.Drawing.Size(32, 20)
        Me.btnFrmPrev.TabIndex = 4
        Me.btnFrmPrev.Text = "<<"
        '
        'btnLocationAdd
        '
        Me.btnLocationAdd.Location = New System.Drawing.Point(144, 274)
        Me.btnLocationAdd.Name = "btnLocationAdd"
        Me.btnLocationAdd.Size = New System.Drawing.Size(32, 20)
        Me.btnLocationAdd.TabIndex = 7
        Me.btnLocationAdd.Text = "+"
        '
        'btnLocationDel
        '
        Me.btnLocationDel.Location = New System.Drawing.Point(176, 274)
        Me.btnLocationDel.Name = "btnLocationDel"
        Me.btnLocationDel.Size = New System.Drawing.Size(32, 20)
        Me.btnLocationDel.TabIndex = 8
        Me.btnLocationDel.Text = "-"
        '
        'btnFrmNext
        '
        Me.btnFrmNext.Location = New System.Drawing.Point(208, 274)
        Me.btnFrmNext.Name = "btnFrmNext"
        Me.btnFrmNext.Size = New System.Drawing.Size(32, 20)
        Me.btnFrmNext.TabIndex = 9
        Me.btnFrmNext.Text = ">>"
        '
        'lblProgress
        '
        Me.lblProgress.Location = New System.Drawing.Point(0, 235)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(234, 15)
        Me.lblProgress.Text = "lblProgress"
        Me.lblProgress.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblProgress.Visible = False
        '
        'mnuDupl
        '
        Me.mnuDupl.MenuItems.Add(Me.mnuIClone)
        Me.mnuDupl.MenuItems.Add(Me.mnuIRename)
        Me.mnuDupl.MenuItems.Add(Me.mnuIDokuments)
        '
        'mnuIClone
        '
        Me.mnuIClone.Text = "Dupl."
        '
        'mnuIRename
        '
        Me.mnuIRename.Text = "Umb."
        '
        'mnuIDokuments
        '
        Me.mnuIDokuments.MenuItems.Add(Me.mnuDokumente_Import)
        Me.mnuIDokuments.Text = "Dokumente"
        '
        'mnuDokumente_Import
        '
        Me.mnuDokumente_Import.Text = "Importieren"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 1000
        '
        'lblTime
        '
        Me.lblTime.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblTime.ForeColor = System.Drawing.Color.White
        Me.lblTime.Location = New System.Drawing.Point(32, 274)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(111, 20)
        Me.lblTime.Text = "Time"
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FrmDrill
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.btnFrmNext)
        Me.Controls.Add(Me.btnLocationDel)
        Me.Controls.Add(Me.btnLocationAdd)
        Me.Controls.Add(Me.btnFrmPrev)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lstBohrung)
        Me.Controls.Add(Me.lblBohrung)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.mnuDupl
        Me.Name = "FrmDrill"
        Me.Text = "FrmDrill"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblBohrung As System.Windows.Forms.Label
    Friend WithEvents lstBohrung As System.Windows.Forms.ListBox
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents btnFrmPrev As System.Windows.Forms.Button
    Friend WithEvents btnLocationAdd As System.Windows.Forms.Button
    Friend WithEvents btnLocationDel As System.Windows.Forms.Button
    Friend WithEvents btnFrmNext As System.Windows.Forms.Button
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents mnuDupl As System.Windows.Forms.MainMenu
    Friend WithEvents mnuIClone As System.Windows.Forms.MenuItem
    Friend WithEvents mnuIRename As System.Windows.Forms.MenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblTime As System.Windows.Forms.Label
    Friend WithEvents mnuIDokuments As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDokumente_Import As System.Windows.Forms.MenuItem
End Class
