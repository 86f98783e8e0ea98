<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmSample
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnu = New System.Windows.Forms.MainMenu
        Me.mnuItemT1 = New System.Windows.Forms.MenuItem
        Me.mnuItemT2 = New System.Windows.Forms.MenuItem
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.btnSampleLast = New System.Windows.Forms.Button
        Me.btnFrmNext = New System.Windows.Forms.Button
        Me.btnSampleNext = New System.Windows.Forms.Button
        Me.btnSamplePrev = New System.Windows.Forms.Button
        Me.btnFrmPrev = New System.Windows.Forms.Button
        Me.btnSampleFirst = New System.Windows.Forms.Button
        Me.btnSampleAdd = New System.Windows.Forms.Button
        Me.btnClone = New System.Windows.Forms.Button
        Me.btnKorr = New System.Windows.Forms.Button
        Me.btnSampleKill = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnScan = New System.Windows.Forms.Button
        Me.lblAnsatzTo = New System.Windows.Forms.Label
        Me.lblAnsatzFrom = New System.Windows.Forms.Label
        Me.btnOpen = New System.Windows.Forms.Button
        Me.lbl4 = New System.Windows.Forms.Label
        Me.lbl3 = New System.Windows.Forms.Label
        Me.lbl2 = New System.Windows.Forms.Label
        Me.lbl1 = New System.Windows.Forms.Label
        Me.btnPMat = New System.Windows.Forms.Button
        Me.txtPMat = New System.Windows.Forms.TextBox
        Me.txtPART = New System.Windows.Forms.TextBox
        Me.txtINVNAME = New System.Windows.Forms.TextBox
        Me.btnPART = New System.Windows.Forms.Button
        Me.txtINVZEND = New System.Windows.Forms.TextBox
        Me.txtINVZBEG = New System.Windows.Forms.TextBox
        Me.lblID = New System.Windows.Forms.Label
        Me.txtID = New System.Windows.Forms.TextBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.btnPUNTER = New System.Windows.Forms.Button
        Me.lbl7 = New System.Windows.Forms.Label
        Me.lbl6 = New System.Windows.Forms.Label
        Me.lbl5 = New System.Windows.Forms.Label
        Me.lbl8 = New System.Windows.Forms.Label
        Me.txtPNUMMER = New System.Windows.Forms.TextBox
        Me.txtPLABOR = New System.Windows.Forms.TextBox
        Me.txtPUNTER = New System.Windows.Forms.TextBox
        Me.txtPERGEBNIS = New System.Windows.Forms.TextBox
        Me.lblSamples = New System.Windows.Forms.Label
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.cmuSample = New System.Windows.Forms.ContextMenu
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.MenuItem7 = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu
        '
        Me.mnu.MenuItems.Add(Me.mnuItemT1)
        Me.mnu.MenuItems.Add(Me.mnuItemT2)
        '
        'mnuItemT1
        '
        Me.mnuItemT1.Text = "Teil1"
        '
        'mnuItemT2
        '
        Me.mnuItemT2.Text = "Teil2"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.btnSampleLast)
        Me.Panel3.Controls.Add(Me.btnFrmNext)
        Me.Panel3.Controls.Add(Me.btnSampleNext)
        Me.Panel3.Controls.Add(Me.btnSamplePrev)
        Me.Panel3.Controls.Add(Me.btnFrmPrev)
        Me.Panel3.Controls.Add(Me.btnSampleFirst)
        Me.Panel3.Controls.Add(Me.btnSampleAdd)
        Me.Panel3.Controls.Add(Me.btnClone)
        Me.Panel3.Controls.Add(Me.btnKorr)
        Me.Panel3.Controls.Add(Me.btnSampleKill)
        Me.Panel3.Location = New System.Drawing.Point(0, 254)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(240, 42)
        '
        'btnSampleLast
        '
        Me.btnSampleLast.Location = New System.Drawing.Point(144, 20)
        Me.btnSampleLast.Name = "btnSampleLast"
        Me.btnSampleLast.Size = New System.Drawing.Size(24, 20)
        Me.btnSampleLast.TabIndex = 17
        Me.btnSampleLast.Text = ">|"
        '
        'btnFrmNext
        '
        Me.btnFrmNext.Location = New System.Drawing.Point(168, 20)
        Me.btnFrmNext.Name = "btnFrmNext"
        Me.btnFrmNext.Size = New System.Drawing.Size(72, 20)
        Me.btnFrmNext.TabIndex = 18
        Me.btnFrmNext.Text = ">>"
        '
        'btnSampleNext
        '
        Me.btnSampleNext.Location = New System.Drawing.Point(120, 20)
        Me.btnSampleNext.Name = "btnSampleNext"
        Me.btnSampleNext.Size = New System.Drawing.Size(24, 20)
        Me.btnSampleNext.TabIndex = 12
        Me.btnSampleNext.Text = ">"
        '
        'btnSamplePrev
        '
        Me.btnSamplePrev.Location = New System.Drawing.Point(96, 20)
        Me.btnSamplePrev.Name = "btnSamplePrev"
        Me.btnSamplePrev.Size = New System.Drawing.Size(24, 20)
        Me.btnSamplePrev.TabIndex = 16
        Me.btnSamplePrev.Text = "<"
        '
        'btnFrmPrev
        '
        Me.btnFrmPrev.Location = New System.Drawing.Point(0, 20)
        Me.btnFrmPrev.Name = "btnFrmPrev"
        Me.btnFrmPrev.Size = New System.Drawing.Size(72, 20)
        Me.btnFrmPrev.TabIndex = 13
        Me.btnFrmPrev.Text = "<<"
        '
        'btnSampleFirst
        '
        Me.btnSampleFirst.Location = New System.Drawing.Point(72, 20)
        Me.btnSampleFirst.Name = "btnSampleFirst"
        Me.btnSampleFirst.Size = New System.Drawing.Size(24, 20)
        Me.btnSampleFirst.TabIndex = 15
        Me.btnSampleFirst.Text = "|<"
        '
        'btnSampleAdd
        '
        Me.btnSampleAdd.Location = New System.Drawing.Point(0, 0)
        Me.btnSampleAdd.Name = "btnSampleAdd"
        Me.btnSampleAdd.Size = New System.Drawing.Size(72, 20)
        Me.btnSampleAdd.TabIndex = 9
        Me.btnSampleAdd.Text = "add"
        '
        'btnClone
        '
        Me.btnClone.Location = New System.Drawing.Point(72, 0)
        Me.btnClone.Name = "btnClone"
        Me.btnClone.Size = New System.Drawing.Size(48, 20)
        Me.btnClone.TabIndex = 14
        Me.btnClone.Text = "clone"
        '
        'btnKorr
        '
        Me.btnKorr.Location = New System.Drawing.Point(120, 0)
        Me.btnKorr.Name = "btnKorr"
        Me.btnKorr.Size = New System.Drawing.Size(48, 20)
        Me.btnKorr.TabIndex = 11
        Me.btnKorr.Text = "korr."
        '
        'btnSampleKill
        '
        Me.btnSampleKill.Location = New System.Drawing.Point(168, 0)
        Me.btnSampleKill.Name = "btnSampleKill"
        Me.btnSampleKill.Size = New System.Drawing.Size(72, 20)
        Me.btnSampleKill.TabIndex = 10
        Me.btnSampleKill.Text = "kill"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.btnScan)
        Me.Panel1.Controls.Add(Me.lblAnsatzTo)
        Me.Panel1.Controls.Add(Me.lblAnsatzFrom)
        Me.Panel1.Controls.Add(Me.btnOpen)
        Me.Panel1.Controls.Add(Me.lbl4)
        Me.Panel1.Controls.Add(Me.lbl3)
        Me.Panel1.Controls.Add(Me.lbl2)
        Me.Panel1.Controls.Add(Me.lbl1)
        Me.Panel1.Controls.Add(Me.btnPMat)
        Me.Panel1.Controls.Add(Me.txtPMat)
        Me.Panel1.Controls.Add(Me.txtPART)
        Me.Panel1.Controls.Add(Me.txtINVNAME)
        Me.Panel1.Controls.Add(Me.btnPART)
        Me.Panel1.Controls.Add(Me.txtINVZEND)
        Me.Panel1.Controls.Add(Me.txtINVZBEG)
        Me.Panel1.Controls.Add(Me.lblID)
        Me.Panel1.Controls.Add(Me.txtID)
        Me.Panel1.Location = New System.Drawing.Point(0, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(240, 218)
        '
        'btnScan
        '
        Me.btnScan.BackColor = System.Drawing.Color.Transparent
        Me.btnScan.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnScan.Location = New System.Drawing.Point(125, 197)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(115, 18)
        Me.btnScan.TabIndex = 13
        Me.btnScan.Text = "Scannen"
        '
        'lblAnsatzTo
        '
        Me.lblAnsatzTo.Location = New System.Drawing.Point(168, 62)
        Me.lblAnsatzTo.Name = "lblAnsatzTo"
        Me.lblAnsatzTo.Size = New System.Drawing.Size(69, 20)
        Me.lblAnsatzTo.Text = "lblAnsatz"
        '
        'lblAnsatzFrom
        '
        Me.lblAnsatzFrom.Location = New System.Drawing.Point(72, 62)
        Me.lblAnsatzFrom.Name = "lblAnsatzFrom"
        Me.lblAnsatzFrom.Size = New System.Drawing.Size(72, 20)
        Me.lblAnsatzFrom.Text = "lblAnsatz"
        '
        'btnOpen
        '
        Me.btnOpen.BackColor = System.Drawing.Color.Transparent
        Me.btnOpen.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnOpen.Location = New System.Drawing.Point(3, 197)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(115, 18)
        Me.btnOpen.TabIndex = 12
        Me.btnOpen.Text = "Open"
        '
        'lbl4
        '
        Me.lbl4.Location = New System.Drawing.Point(2, 161)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(52, 21)
        Me.lbl4.Text = "lbl4"
        '
        'lbl3
        '
        Me.lbl3.Location = New System.Drawing.Point(3, 135)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(63, 21)
        Me.lbl3.Text = "lbl3"
        '
        'lbl2
        '
        Me.lbl2.Location = New System.Drawing.Point(3, 109)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(52, 21)
        Me.lbl2.Text = "lbl2"
        '
        'lbl1
        '
        Me.lbl1.Location = New System.Drawing.Point(3, 83)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(55, 21)
        Me.lbl1.Text = "lbl1"
        '
        'btnPMat
        '
        Me.btnPMat.Location = New System.Drawing.Point(224, 161)
        Me.btnPMat.Name = "btnPMat"
        Me.btnPMat.Size = New System.Drawing.Size(16, 21)
        Me.btnPMat.TabIndex = 5
        Me.btnPMat.Text = "?"
        '
        'txtPMat
        '
        Me.txtPMat.BackColor = System.Drawing.Color.LightGray
        Me.txtPMat.Location = New System.Drawing.Point(72, 161)
        Me.txtPMat.Name = "txtPMat"
        Me.txtPMat.Size = New System.Drawing.Size(153, 21)
        Me.txtPMat.TabIndex = 10
        '
        'txtPART
        '
        Me.txtPART.BackColor = System.Drawing.Color.LightGray
        Me.txtPART.Location = New System.Drawing.Point(72, 135)
        Me.txtPART.Name = "txtPART"
        Me.txtPART.Size = New System.Drawing.Size(153, 21)
        Me.txtPART.TabIndex = 9
        '
        'txtINVNAME
        '
        Me.txtINVNAME.Location = New System.Drawing.Point(72, 109)
        Me.txtINVNAME.Name = "txtINVNAME"
        Me.txtINVNAME.Size = New System.Drawing.Size(168, 21)
        Me.txtINVNAME.TabIndex = 8
        '
        'btnPART
        '
        Me.btnPART.Location = New System.Drawing.Point(224, 135)
        Me.btnPART.Name = "btnPART"
        Me.btnPART.Size = New System.Drawing.Size(16, 21)
        Me.btnPART.TabIndex = 2
        Me.btnPART.Text = "?"
        '
        'txtINVZEND
        '
        Me.txtINVZEND.Location = New System.Drawing.Point(168, 83)
        Me.txtINVZEND.Name = "txtINVZEND"
        Me.txtINVZEND.Size = New System.Drawing.Size(72, 21)
        Me.txtINVZEND.TabIndex = 7
        '
        'txtINVZBEG
        '
        Me.txtINVZBEG.Location = New System.Drawing.Point(72, 83)
        Me.txtINVZBEG.Name = "txtINVZBEG"
        Me.txtINVZBEG.Size = New System.Drawing.Size(72, 21)
        Me.txtINVZBEG.TabIndex = 6
        '
        'lblID
        '
        Me.lblID.Location = New System.Drawing.Point(15, 7)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(210, 21)
        Me.lblID.Text = "lblID"
        '
        'txtID
        '
        Me.txtID.BackColor = System.Drawing.Color.LightGray
        Me.txtID.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtID.Location = New System.Drawing.Point(15, 31)
        Me.txtID.Name = "txtID"
        Me.txtID.ReadOnly = True
        Me.txtID.Size = New System.Drawing.Size(210, 21)
        Me.txtID.TabIndex = 3
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.btnPUNTER)
        Me.Panel2.Controls.Add(Me.lbl7)
        Me.Panel2.Controls.Add(Me.lbl6)
        Me.Panel2.Controls.Add(Me.lbl5)
        Me.Panel2.Controls.Add(Me.lbl8)
        Me.Panel2.Controls.Add(Me.txtPNUMMER)
        Me.Panel2.Controls.Add(Me.txtPLABOR)
        Me.Panel2.Controls.Add(Me.txtPUNTER)
        Me.Panel2.Controls.Add(Me.txtPERGEBNIS)
        Me.Panel2.Location = New System.Drawing.Point(246, 30)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(240, 218)
        '
        'btnPUNTER
        '
        Me.btnPUNTER.Location = New System.Drawing.Point(224, 31)
        Me.btnPUNTER.Name = "btnPUNTER"
        Me.btnPUNTER.Size = New System.Drawing.Size(16, 21)
        Me.btnPUNTER.TabIndex = 14
        Me.btnPUNTER.Text = "?"
        '
        'lbl7
        '
        Me.lbl7.Location = New System.Drawing.Point(2, 83)
        Me.lbl7.Name = "lbl7"
        Me.lbl7.Size = New System.Drawing.Size(52, 21)
        Me.lbl7.Text = "lbl7"
        '
        'lbl6
        '
        Me.lbl6.Location = New System.Drawing.Point(2, 57)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.Size = New System.Drawing.Size(52, 21)
        Me.lbl6.Text = "lbl6"
        '
        'lbl5
        '
        Me.lbl5.Location = New System.Drawing.Point(2, 31)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.Size = New System.Drawing.Size(52, 21)
        Me.lbl5.Text = "lbl5"
        '
        'lbl8
        '
        Me.lbl8.Location = New System.Drawing.Point(2, 109)
        Me.lbl8.Name = "lbl8"
        Me.lbl8.Size = New System.Drawing.Size(52, 21)
        Me.lbl8.Text = "lbl8"
        '
        'txtPNUMMER
        '
        Me.txtPNUMMER.Location = New System.Drawing.Point(60, 83)
        Me.txtPNUMMER.Name = "txtPNUMMER"
        Me.txtPNUMMER.Size = New System.Drawing.Size(180, 21)
        Me.txtPNUMMER.TabIndex = 5
        '
        'txtPLABOR
        '
        Me.txtPLABOR.Location = New System.Drawing.Point(60, 57)
        Me.txtPLABOR.Name = "txtPLABOR"
        Me.txtPLABOR.Size = New System.Drawing.Size(180, 21)
        Me.txtPLABOR.TabIndex = 4
        '
        'txtPUNTER
        '
        Me.txtPUNTER.BackColor = System.Drawing.Color.LightGray
        Me.txtPUNTER.Location = New System.Drawing.Point(60, 31)
        Me.txtPUNTER.Name = "txtPUNTER"
        Me.txtPUNTER.Size = New System.Drawing.Size(165, 21)
        Me.txtPUNTER.TabIndex = 3
        '
        'txtPERGEBNIS
        '
        Me.txtPERGEBNIS.Location = New System.Drawing.Point(60, 109)
        Me.txtPERGEBNIS.Name = "txtPERGEBNIS"
        Me.txtPERGEBNIS.Size = New System.Drawing.Size(180, 21)
        Me.txtPERGEBNIS.TabIndex = 2
        '
        'lblSamples
        '
        Me.lblSamples.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSamples.Location = New System.Drawing.Point(0, 5)
        Me.lblSamples.Name = "lblSamples"
        Me.lblSamples.Size = New System.Drawing.Size(240, 20)
        Me.lblSamples.Text = "Proben"
        Me.lblSamples.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmuSample
        '
        Me.cmuSample.MenuItems.Add(Me.MenuItem8)
        Me.cmuSample.MenuItems.Add(Me.MenuItem7)
        Me.cmuSample.MenuItems.Add(Me.MenuItem6)
        Me.cmuSample.MenuItems.Add(Me.MenuItem5)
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
        'FrmSample
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Tan
        Me.ClientSize = New System.Drawing.Size(521, 294)
        Me.ContextMenu = Me.cmuSample
        Me.Controls.Add(Me.lblSamples)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.mnu
        Me.Name = "FrmSample"
        Me.Text = "FrmSample"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private mnu As System.Windows.Forms.MainMenu
    Friend WithEvents mnuItemT1 As System.Windows.Forms.MenuItem
    Friend WithEvents mnuItemT2 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents btnSampleLast As System.Windows.Forms.Button
    Friend WithEvents btnFrmNext As System.Windows.Forms.Button
    Friend WithEvents btnSampleNext As System.Windows.Forms.Button
    Friend WithEvents btnSamplePrev As System.Windows.Forms.Button
    Friend WithEvents btnFrmPrev As System.Windows.Forms.Button
    Friend WithEvents btnSampleFirst As System.Windows.Forms.Button
    Friend WithEvents btnSampleAdd As System.Windows.Forms.Button
    Friend WithEvents btnClone As System.Windows.Forms.Button
    Friend WithEvents btnKorr As System.Windows.Forms.Button
    Friend WithEvents btnSampleKill As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lblSamples As System.Windows.Forms.Label
    Friend WithEvents txtID As System.Windows.Forms.TextBox
    Friend WithEvents btnPART As System.Windows.Forms.Button
    Friend WithEvents txtPERGEBNIS As System.Windows.Forms.TextBox
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents txtINVZEND As System.Windows.Forms.TextBox
    Friend WithEvents txtINVZBEG As System.Windows.Forms.TextBox
    Friend WithEvents txtPMat As System.Windows.Forms.TextBox
    Friend WithEvents txtPART As System.Windows.Forms.TextBox
    Friend WithEvents txtINVNAME As System.Windows.Forms.TextBox
    Friend WithEvents btnPMat As System.Windows.Forms.Button
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lbl7 As System.Windows.Forms.Label
    Friend WithEvents lbl6 As System.Windows.Forms.Label
    Friend WithEvents lbl5 As System.Windows.Forms.Label
    Friend WithEvents lbl8 As System.Windows.Forms.Label
    Friend WithEvents txtPNUMMER As System.Windows.Forms.TextBox
    Friend WithEvents txtPLABOR As System.Windows.Forms.TextBox
    Friend WithEvents txtPUNTER As System.Windows.Forms.TextBox
    Friend WithEvents btnPUNTER As System.Windows.Forms.Button
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblAnsatzFrom As System.Windows.Forms.Label
    Friend WithEvents cmuSample As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents lblAnsatzTo As System.Windows.Forms.Label
    Friend WithEvents btnScan As System.Windows.Forms.Button
    Friend WithEvents btnOpen As System.Windows.Forms.Button
End Class
