<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLayer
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
        Me.mnu = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbl7 = New System.Windows.Forms.Label()
        Me.lbl5 = New System.Windows.Forms.Label()
        Me.lbl6 = New System.Windows.Forms.Label()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.lbl4 = New System.Windows.Forms.Label()
        Me.btnGenese = New System.Windows.Forms.Button()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.btnStrat = New System.Windows.Forms.Button()
        Me.btnFarbe = New System.Windows.Forms.Button()
        Me.btnPetBeg = New System.Windows.Forms.Button()
        Me.txtFARBE = New System.Windows.Forms.TextBox()
        Me.txtGEOBENN = New System.Windows.Forms.TextBox()
        Me.txtUEBLBENN = New System.Windows.Forms.TextBox()
        Me.txtERGAENZUNG = New System.Windows.Forms.TextBox()
        Me.txtPETRO = New System.Windows.Forms.TextBox()
        Me.txtDephTo = New System.Windows.Forms.TextBox()
        Me.txtDepthFrom = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lbl12 = New System.Windows.Forms.Label()
        Me.lbl11 = New System.Windows.Forms.Label()
        Me.lbl10 = New System.Windows.Forms.Label()
        Me.lbl9 = New System.Windows.Forms.Label()
        Me.lbl8 = New System.Windows.Forms.Label()
        Me.btnKalk = New System.Windows.Forms.Button()
        Me.btnGruppe = New System.Windows.Forms.Button()
        Me.btnBohrvorgang = New System.Windows.Forms.Button()
        Me.btnBohrgut = New System.Windows.Forms.Button()
        Me.btnZusatz = New System.Windows.Forms.Button()
        Me.txtKALK = New System.Windows.Forms.TextBox()
        Me.txtGRUPPE = New System.Windows.Forms.TextBox()
        Me.txtBOHRVRG = New System.Windows.Forms.TextBox()
        Me.txtBOHRGUT = New System.Windows.Forms.TextBox()
        Me.txtZUSATZ = New System.Windows.Forms.TextBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lbl13 = New System.Windows.Forms.Label()
        Me.txtBEMERKG = New System.Windows.Forms.TextBox()
        Me.lblLayer = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.btnBohrlochLast = New System.Windows.Forms.Button()
        Me.btnFrmNext = New System.Windows.Forms.Button()
        Me.btnBohrlochNext = New System.Windows.Forms.Button()
        Me.btnBohrlochPrev = New System.Windows.Forms.Button()
        Me.btnFrmPrev = New System.Windows.Forms.Button()
        Me.btnBohrlochFirst = New System.Windows.Forms.Button()
        Me.btnBohrlochAdd = New System.Windows.Forms.Button()
        Me.btnClone = New System.Windows.Forms.Button()
        Me.btnKorrektur = New System.Windows.Forms.Button()
        Me.btnBohrlochKill = New System.Windows.Forms.Button()
        Me.cmuLayer = New System.Windows.Forms.ContextMenu()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu
        '
        Me.mnu.MenuItems.Add(Me.MenuItem1)
        Me.mnu.MenuItems.Add(Me.MenuItem2)
        Me.mnu.MenuItems.Add(Me.MenuItem3)
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "Teil1"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "Teil2"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "Teil3"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.lbl7)
        Me.Panel1.Controls.Add(Me.lbl5)
        Me.Panel1.Controls.Add(Me.lbl6)
        Me.Panel1.Controls.Add(Me.lbl1)
        Me.Panel1.Controls.Add(Me.lbl4)
        Me.Panel1.Controls.Add(Me.btnGenese)
        Me.Panel1.Controls.Add(Me.lbl3)
        Me.Panel1.Controls.Add(Me.lbl2)
        Me.Panel1.Controls.Add(Me.btnStrat)
        Me.Panel1.Controls.Add(Me.btnFarbe)
        Me.Panel1.Controls.Add(Me.btnPetBeg)
        Me.Panel1.Controls.Add(Me.txtFARBE)
        Me.Panel1.Controls.Add(Me.txtGEOBENN)
        Me.Panel1.Controls.Add(Me.txtUEBLBENN)
        Me.Panel1.Controls.Add(Me.txtERGAENZUNG)
        Me.Panel1.Controls.Add(Me.txtPETRO)
        Me.Panel1.Controls.Add(Me.txtDephTo)
        Me.Panel1.Controls.Add(Me.txtDepthFrom)
        Me.Panel1.Location = New System.Drawing.Point(0, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(240, 200)
        '
        'lbl7
        '
        Me.lbl7.Location = New System.Drawing.Point(3, 167)
        Me.lbl7.Name = "lbl7"
        Me.lbl7.Size = New System.Drawing.Size(64, 21)
        Me.lbl7.Text = "lbl7"
        '
        'lbl5
        '
        Me.lbl5.Location = New System.Drawing.Point(3, 113)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.Size = New System.Drawing.Size(64, 21)
        Me.lbl5.Text = "lbl5"
        '
        'lbl6
        '
        Me.lbl6.Location = New System.Drawing.Point(3, 140)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.Size = New System.Drawing.Size(64, 21)
        Me.lbl6.Text = "lbl6"
        '
        'lbl1
        '
        Me.lbl1.Location = New System.Drawing.Point(80, 9)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(157, 20)
        Me.lbl1.Text = "lbl1"
        '
        'lbl4
        '
        Me.lbl4.Location = New System.Drawing.Point(3, 86)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(64, 21)
        Me.lbl4.Text = "lbl4"
        '
        'btnGenese
        '
        Me.btnGenese.Location = New System.Drawing.Point(224, 113)
        Me.btnGenese.Name = "btnGenese"
        Me.btnGenese.Size = New System.Drawing.Size(16, 21)
        Me.btnGenese.TabIndex = 8
        Me.btnGenese.Text = "?"
        '
        'lbl3
        '
        Me.lbl3.Location = New System.Drawing.Point(3, 59)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(64, 21)
        Me.lbl3.Text = "lbl3"
        '
        'lbl2
        '
        Me.lbl2.Location = New System.Drawing.Point(3, 32)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(64, 21)
        Me.lbl2.Text = "lbl2"
        '
        'btnStrat
        '
        Me.btnStrat.Location = New System.Drawing.Point(224, 140)
        Me.btnStrat.Name = "btnStrat"
        Me.btnStrat.Size = New System.Drawing.Size(16, 21)
        Me.btnStrat.TabIndex = 8
        Me.btnStrat.Text = "?"
        '
        'btnFarbe
        '
        Me.btnFarbe.Location = New System.Drawing.Point(224, 167)
        Me.btnFarbe.Name = "btnFarbe"
        Me.btnFarbe.Size = New System.Drawing.Size(16, 21)
        Me.btnFarbe.TabIndex = 9
        Me.btnFarbe.Text = "?"
        '
        'btnPetBeg
        '
        Me.btnPetBeg.Location = New System.Drawing.Point(224, 59)
        Me.btnPetBeg.Name = "btnPetBeg"
        Me.btnPetBeg.Size = New System.Drawing.Size(16, 21)
        Me.btnPetBeg.TabIndex = 7
        Me.btnPetBeg.Text = "?"
        '
        'txtFARBE
        '
        Me.txtFARBE.BackColor = System.Drawing.SystemColors.Control
        Me.txtFARBE.Location = New System.Drawing.Point(80, 167)
        Me.txtFARBE.Name = "txtFARBE"
        Me.txtFARBE.ReadOnly = True
        Me.txtFARBE.Size = New System.Drawing.Size(145, 21)
        Me.txtFARBE.TabIndex = 7
        '
        'txtGEOBENN
        '
        Me.txtGEOBENN.BackColor = System.Drawing.SystemColors.Control
        Me.txtGEOBENN.Location = New System.Drawing.Point(80, 140)
        Me.txtGEOBENN.Name = "txtGEOBENN"
        Me.txtGEOBENN.ReadOnly = True
        Me.txtGEOBENN.Size = New System.Drawing.Size(145, 21)
        Me.txtGEOBENN.TabIndex = 5
        '
        'txtUEBLBENN
        '
        Me.txtUEBLBENN.BackColor = System.Drawing.SystemColors.Control
        Me.txtUEBLBENN.Location = New System.Drawing.Point(80, 113)
        Me.txtUEBLBENN.Name = "txtUEBLBENN"
        Me.txtUEBLBENN.ReadOnly = True
        Me.txtUEBLBENN.Size = New System.Drawing.Size(145, 21)
        Me.txtUEBLBENN.TabIndex = 4
        '
        'txtERGAENZUNG
        '
        Me.txtERGAENZUNG.Location = New System.Drawing.Point(80, 86)
        Me.txtERGAENZUNG.Name = "txtERGAENZUNG"
        Me.txtERGAENZUNG.Size = New System.Drawing.Size(160, 21)
        Me.txtERGAENZUNG.TabIndex = 3
        '
        'txtPETRO
        '
        Me.txtPETRO.BackColor = System.Drawing.SystemColors.Control
        Me.txtPETRO.Location = New System.Drawing.Point(80, 59)
        Me.txtPETRO.Name = "txtPETRO"
        Me.txtPETRO.ReadOnly = True
        Me.txtPETRO.Size = New System.Drawing.Size(145, 21)
        Me.txtPETRO.TabIndex = 2
        '
        'txtDephTo
        '
        Me.txtDephTo.Location = New System.Drawing.Point(160, 32)
        Me.txtDephTo.Name = "txtDephTo"
        Me.txtDephTo.Size = New System.Drawing.Size(80, 21)
        Me.txtDephTo.TabIndex = 1
        '
        'txtDepthFrom
        '
        Me.txtDepthFrom.Location = New System.Drawing.Point(80, 32)
        Me.txtDepthFrom.Name = "txtDepthFrom"
        Me.txtDepthFrom.Size = New System.Drawing.Size(80, 21)
        Me.txtDepthFrom.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.lbl12)
        Me.Panel2.Controls.Add(Me.lbl11)
        Me.Panel2.Controls.Add(Me.lbl10)
        Me.Panel2.Controls.Add(Me.lbl9)
        Me.Panel2.Controls.Add(Me.lbl8)
        Me.Panel2.Controls.Add(Me.btnKalk)
        Me.Panel2.Controls.Add(Me.btnGruppe)
        Me.Panel2.Controls.Add(Me.btnBohrvorgang)
        Me.Panel2.Controls.Add(Me.btnBohrgut)
        Me.Panel2.Controls.Add(Me.btnZusatz)
        Me.Panel2.Controls.Add(Me.txtKALK)
        Me.Panel2.Controls.Add(Me.txtGRUPPE)
        Me.Panel2.Controls.Add(Me.txtBOHRVRG)
        Me.Panel2.Controls.Add(Me.txtBOHRGUT)
        Me.Panel2.Controls.Add(Me.txtZUSATZ)
        Me.Panel2.Location = New System.Drawing.Point(246, 30)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(240, 200)
        '
        'lbl12
        '
        Me.lbl12.Location = New System.Drawing.Point(3, 140)
        Me.lbl12.Name = "lbl12"
        Me.lbl12.Size = New System.Drawing.Size(64, 21)
        Me.lbl12.Text = "lbl12"
        '
        'lbl11
        '
        Me.lbl11.Location = New System.Drawing.Point(3, 113)
        Me.lbl11.Name = "lbl11"
        Me.lbl11.Size = New System.Drawing.Size(64, 21)
        Me.lbl11.Text = "lbl11"
        '
        'lbl10
        '
        Me.lbl10.Location = New System.Drawing.Point(3, 86)
        Me.lbl10.Name = "lbl10"
        Me.lbl10.Size = New System.Drawing.Size(64, 21)
        Me.lbl10.Text = "lbl10"
        '
        'lbl9
        '
        Me.lbl9.Location = New System.Drawing.Point(3, 59)
        Me.lbl9.Name = "lbl9"
        Me.lbl9.Size = New System.Drawing.Size(64, 21)
        Me.lbl9.Text = "lbl9"
        '
        'lbl8
        '
        Me.lbl8.Location = New System.Drawing.Point(3, 32)
        Me.lbl8.Name = "lbl8"
        Me.lbl8.Size = New System.Drawing.Size(64, 21)
        Me.lbl8.Text = "lbl8"
        '
        'btnKalk
        '
        Me.btnKalk.Location = New System.Drawing.Point(224, 140)
        Me.btnKalk.Name = "btnKalk"
        Me.btnKalk.Size = New System.Drawing.Size(16, 21)
        Me.btnKalk.TabIndex = 8
        Me.btnKalk.Text = "?"
        '
        'btnGruppe
        '
        Me.btnGruppe.Location = New System.Drawing.Point(224, 113)
        Me.btnGruppe.Name = "btnGruppe"
        Me.btnGruppe.Size = New System.Drawing.Size(16, 21)
        Me.btnGruppe.TabIndex = 8
        Me.btnGruppe.Text = "?"
        '
        'btnBohrvorgang
        '
        Me.btnBohrvorgang.Location = New System.Drawing.Point(224, 86)
        Me.btnBohrvorgang.Name = "btnBohrvorgang"
        Me.btnBohrvorgang.Size = New System.Drawing.Size(16, 21)
        Me.btnBohrvorgang.TabIndex = 8
        Me.btnBohrvorgang.Text = "?"
        '
        'btnBohrgut
        '
        Me.btnBohrgut.Location = New System.Drawing.Point(224, 59)
        Me.btnBohrgut.Name = "btnBohrgut"
        Me.btnBohrgut.Size = New System.Drawing.Size(16, 21)
        Me.btnBohrgut.TabIndex = 8
        Me.btnBohrgut.Text = "?"
        '
        'btnZusatz
        '
        Me.btnZusatz.Location = New System.Drawing.Point(224, 32)
        Me.btnZusatz.Name = "btnZusatz"
        Me.btnZusatz.Size = New System.Drawing.Size(16, 21)
        Me.btnZusatz.TabIndex = 10
        Me.btnZusatz.Text = "?"
        '
        'txtKALK
        '
        Me.txtKALK.BackColor = System.Drawing.SystemColors.Control
        Me.txtKALK.Location = New System.Drawing.Point(80, 140)
        Me.txtKALK.Name = "txtKALK"
        Me.txtKALK.ReadOnly = True
        Me.txtKALK.Size = New System.Drawing.Size(145, 21)
        Me.txtKALK.TabIndex = 9
        '
        'txtGRUPPE
        '
        Me.txtGRUPPE.BackColor = System.Drawing.SystemColors.Control
        Me.txtGRUPPE.Location = New System.Drawing.Point(80, 113)
        Me.txtGRUPPE.Name = "txtGRUPPE"
        Me.txtGRUPPE.ReadOnly = True
        Me.txtGRUPPE.Size = New System.Drawing.Size(145, 21)
        Me.txtGRUPPE.TabIndex = 8
        '
        'txtBOHRVRG
        '
        Me.txtBOHRVRG.BackColor = System.Drawing.SystemColors.Control
        Me.txtBOHRVRG.Location = New System.Drawing.Point(80, 86)
        Me.txtBOHRVRG.Name = "txtBOHRVRG"
        Me.txtBOHRVRG.ReadOnly = True
        Me.txtBOHRVRG.Size = New System.Drawing.Size(145, 21)
        Me.txtBOHRVRG.TabIndex = 7
        '
        'txtBOHRGUT
        '
        Me.txtBOHRGUT.BackColor = System.Drawing.SystemColors.Control
        Me.txtBOHRGUT.Location = New System.Drawing.Point(80, 59)
        Me.txtBOHRGUT.Name = "txtBOHRGUT"
        Me.txtBOHRGUT.ReadOnly = True
        Me.txtBOHRGUT.Size = New System.Drawing.Size(145, 21)
        Me.txtBOHRGUT.TabIndex = 6
        '
        'txtZUSATZ
        '
        Me.txtZUSATZ.BackColor = System.Drawing.SystemColors.Control
        Me.txtZUSATZ.Location = New System.Drawing.Point(80, 32)
        Me.txtZUSATZ.Name = "txtZUSATZ"
        Me.txtZUSATZ.ReadOnly = True
        Me.txtZUSATZ.Size = New System.Drawing.Size(145, 21)
        Me.txtZUSATZ.TabIndex = 5
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.lbl13)
        Me.Panel3.Controls.Add(Me.txtBEMERKG)
        Me.Panel3.Location = New System.Drawing.Point(495, 30)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(240, 200)
        '
        'lbl13
        '
        Me.lbl13.Location = New System.Drawing.Point(3, 9)
        Me.lbl13.Name = "lbl13"
        Me.lbl13.Size = New System.Drawing.Size(234, 20)
        Me.lbl13.Text = "lbl13"
        '
        'txtBEMERKG
        '
        Me.txtBEMERKG.Location = New System.Drawing.Point(3, 32)
        Me.txtBEMERKG.Multiline = True
        Me.txtBEMERKG.Name = "txtBEMERKG"
        Me.txtBEMERKG.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBEMERKG.Size = New System.Drawing.Size(234, 156)
        Me.txtBEMERKG.TabIndex = 4
        '
        'lblLayer
        '
        Me.lblLayer.BackColor = System.Drawing.Color.LightSlateGray
        Me.lblLayer.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblLayer.Location = New System.Drawing.Point(0, 5)
        Me.lblLayer.Name = "lblLayer"
        Me.lblLayer.Size = New System.Drawing.Size(240, 20)
        Me.lblLayer.Text = "Schichten"
        Me.lblLayer.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Transparent
        Me.Panel5.Controls.Add(Me.btnBohrlochLast)
        Me.Panel5.Controls.Add(Me.btnFrmNext)
        Me.Panel5.Controls.Add(Me.btnBohrlochNext)
        Me.Panel5.Controls.Add(Me.btnBohrlochPrev)
        Me.Panel5.Controls.Add(Me.btnFrmPrev)
        Me.Panel5.Controls.Add(Me.btnBohrlochFirst)
        Me.Panel5.Controls.Add(Me.btnBohrlochAdd)
        Me.Panel5.Controls.Add(Me.btnClone)
        Me.Panel5.Controls.Add(Me.btnKorrektur)
        Me.Panel5.Controls.Add(Me.btnBohrlochKill)
        Me.Panel5.Location = New System.Drawing.Point(0, 254)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(240, 40)
        '
        'btnBohrlochLast
        '
        Me.btnBohrlochLast.Location = New System.Drawing.Point(144, 20)
        Me.btnBohrlochLast.Name = "btnBohrlochLast"
        Me.btnBohrlochLast.Size = New System.Drawing.Size(24, 20)
        Me.btnBohrlochLast.TabIndex = 17
        Me.btnBohrlochLast.Text = ">|"
        '
        'btnFrmNext
        '
        Me.btnFrmNext.Location = New System.Drawing.Point(168, 20)
        Me.btnFrmNext.Name = "btnFrmNext"
        Me.btnFrmNext.Size = New System.Drawing.Size(72, 20)
        Me.btnFrmNext.TabIndex = 18
        Me.btnFrmNext.Text = ">>"
        '
        'btnBohrlochNext
        '
        Me.btnBohrlochNext.Location = New System.Drawing.Point(120, 20)
        Me.btnBohrlochNext.Name = "btnBohrlochNext"
        Me.btnBohrlochNext.Size = New System.Drawing.Size(24, 20)
        Me.btnBohrlochNext.TabIndex = 12
        Me.btnBohrlochNext.Text = ">"
        '
        'btnBohrlochPrev
        '
        Me.btnBohrlochPrev.Location = New System.Drawing.Point(96, 20)
        Me.btnBohrlochPrev.Name = "btnBohrlochPrev"
        Me.btnBohrlochPrev.Size = New System.Drawing.Size(24, 20)
        Me.btnBohrlochPrev.TabIndex = 16
        Me.btnBohrlochPrev.Text = "<"
        '
        'btnFrmPrev
        '
        Me.btnFrmPrev.Location = New System.Drawing.Point(0, 20)
        Me.btnFrmPrev.Name = "btnFrmPrev"
        Me.btnFrmPrev.Size = New System.Drawing.Size(72, 20)
        Me.btnFrmPrev.TabIndex = 13
        Me.btnFrmPrev.Text = "<<"
        '
        'btnBohrlochFirst
        '
        Me.btnBohrlochFirst.Location = New System.Drawing.Point(72, 20)
        Me.btnBohrlochFirst.Name = "btnBohrlochFirst"
        Me.btnBohrlochFirst.Size = New System.Drawing.Size(24, 20)
        Me.btnBohrlochFirst.TabIndex = 15
        Me.btnBohrlochFirst.Text = "|<"
        '
        'btnBohrlochAdd
        '
        Me.btnBohrlochAdd.Location = New System.Drawing.Point(0, 0)
        Me.btnBohrlochAdd.Name = "btnBohrlochAdd"
        Me.btnBohrlochAdd.Size = New System.Drawing.Size(72, 20)
        Me.btnBohrlochAdd.TabIndex = 9
        Me.btnBohrlochAdd.Text = "add"
        '
        'btnClone
        '
        Me.btnClone.Location = New System.Drawing.Point(72, 0)
        Me.btnClone.Name = "btnClone"
        Me.btnClone.Size = New System.Drawing.Size(48, 20)
        Me.btnClone.TabIndex = 14
        Me.btnClone.Text = "clone"
        '
        'btnKorrektur
        '
        Me.btnKorrektur.Location = New System.Drawing.Point(120, 0)
        Me.btnKorrektur.Name = "btnKorrektur"
        Me.btnKorrektur.Size = New System.Drawing.Size(48, 20)
        Me.btnKorrektur.TabIndex = 11
        Me.btnKorrektur.Text = "korr."
        '
        'btnBohrlochKill
        '
        Me.btnBohrlochKill.Location = New System.Drawing.Point(168, 0)
        Me.btnBohrlochKill.Name = "btnBohrlochKill"
        Me.btnBohrlochKill.Size = New System.Drawing.Size(72, 20)
        Me.btnBohrlochKill.TabIndex = 10
        Me.btnBohrlochKill.Text = "kill"
        '
        'cmuLayer
        '
        Me.cmuLayer.MenuItems.Add(Me.MenuItem8)
        Me.cmuLayer.MenuItems.Add(Me.MenuItem7)
        Me.cmuLayer.MenuItems.Add(Me.MenuItem6)
        Me.cmuLayer.MenuItems.Add(Me.MenuItem5)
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
        'FrmLayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.LightSlateGray
        Me.ClientSize = New System.Drawing.Size(735, 294)
        Me.ContextMenu = Me.cmuLayer
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.lblLayer)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.mnu
        Me.Name = "FrmLayer"
        Me.Text = "lbl3"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lblLayer As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents txtFARBE As System.Windows.Forms.TextBox
    Friend WithEvents txtGEOBENN As System.Windows.Forms.TextBox
    Friend WithEvents txtUEBLBENN As System.Windows.Forms.TextBox
    Friend WithEvents txtERGAENZUNG As System.Windows.Forms.TextBox
    Friend WithEvents txtPETRO As System.Windows.Forms.TextBox
    Friend WithEvents txtDephTo As System.Windows.Forms.TextBox
    Friend WithEvents txtDepthFrom As System.Windows.Forms.TextBox
    Friend WithEvents btnPetBeg As System.Windows.Forms.Button
    Friend WithEvents btnGenese As System.Windows.Forms.Button
    Friend WithEvents btnStrat As System.Windows.Forms.Button
    Friend WithEvents btnFarbe As System.Windows.Forms.Button
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl5 As System.Windows.Forms.Label
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents lbl6 As System.Windows.Forms.Label
    Friend WithEvents lbl7 As System.Windows.Forms.Label
    Friend WithEvents txtKALK As System.Windows.Forms.TextBox
    Friend WithEvents txtGRUPPE As System.Windows.Forms.TextBox
    Friend WithEvents txtBOHRVRG As System.Windows.Forms.TextBox
    Friend WithEvents txtBOHRGUT As System.Windows.Forms.TextBox
    Friend WithEvents txtZUSATZ As System.Windows.Forms.TextBox
    Friend WithEvents btnKalk As System.Windows.Forms.Button
    Friend WithEvents btnGruppe As System.Windows.Forms.Button
    Friend WithEvents btnBohrvorgang As System.Windows.Forms.Button
    Friend WithEvents btnBohrgut As System.Windows.Forms.Button
    Friend WithEvents btnZusatz As System.Windows.Forms.Button
    Friend WithEvents lbl12 As System.Windows.Forms.Label
    Friend WithEvents lbl11 As System.Windows.Forms.Label
    Friend WithEvents lbl10 As System.Windows.Forms.Label
    Friend WithEvents lbl9 As System.Windows.Forms.Label
    Friend WithEvents lbl8 As System.Windows.Forms.Label
    Friend WithEvents txtBEMERKG As System.Windows.Forms.TextBox
    Friend WithEvents lbl13 As System.Windows.Forms.Label
    Friend WithEvents cmuLayer As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents btnFrmNext As System.Windows.Forms.Button
    Friend WithEvents btnFrmPrev As System.Windows.Forms.Button
    Friend WithEvents btnBohrlochAdd As System.Windows.Forms.Button
    Friend WithEvents btnBohrlochKill As System.Windows.Forms.Button
    Friend WithEvents btnKorrektur As System.Windows.Forms.Button
    Friend WithEvents btnBohrlochNext As System.Windows.Forms.Button
    Friend WithEvents btnClone As System.Windows.Forms.Button
    Friend WithEvents btnBohrlochFirst As System.Windows.Forms.Button
    Friend WithEvents btnBohrlochPrev As System.Windows.Forms.Button
    Friend WithEvents btnBohrlochLast As System.Windows.Forms.Button
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
End Class
