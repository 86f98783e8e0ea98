<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmExtension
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
        Me.cmuExtension = New System.Windows.Forms.ContextMenu()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbl6 = New System.Windows.Forms.Label()
        Me.lbl5 = New System.Windows.Forms.Label()
        Me.lbl4 = New System.Windows.Forms.Label()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.btnBWEZ = New System.Windows.Forms.Button()
        Me.btnBVEF = New System.Windows.Forms.Button()
        Me.txtBLWERK = New System.Windows.Forms.TextBox()
        Me.txtBLVERF = New System.Windows.Forms.TextBox()
        Me.txtBLWIDE = New System.Windows.Forms.TextBox()
        Me.txtBLEND = New System.Windows.Forms.TextBox()
        Me.txtBLBEG = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lbl12 = New System.Windows.Forms.Label()
        Me.lbl11 = New System.Windows.Forms.Label()
        Me.lbl10 = New System.Windows.Forms.Label()
        Me.lbl9 = New System.Windows.Forms.Label()
        Me.lbl8 = New System.Windows.Forms.Label()
        Me.lbl7 = New System.Windows.Forms.Label()
        Me.txtVFKGBIS = New System.Windows.Forms.TextBox()
        Me.txtVFKGVON = New System.Windows.Forms.TextBox()
        Me.txtVFTYP = New System.Windows.Forms.TextBox()
        Me.btnVFART = New System.Windows.Forms.Button()
        Me.txtVFEND = New System.Windows.Forms.TextBox()
        Me.txtVFBEG = New System.Windows.Forms.TextBox()
        Me.txtVFCODE = New System.Windows.Forms.TextBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lbl19 = New System.Windows.Forms.Label()
        Me.lbl18 = New System.Windows.Forms.Label()
        Me.lbl17 = New System.Windows.Forms.Label()
        Me.lbl16 = New System.Windows.Forms.Label()
        Me.lbl15 = New System.Windows.Forms.Label()
        Me.lbl14 = New System.Windows.Forms.Label()
        Me.lbl13 = New System.Windows.Forms.Label()
        Me.btnELMAT = New System.Windows.Forms.Button()
        Me.txtELMAT = New System.Windows.Forms.TextBox()
        Me.txtELTYP = New System.Windows.Forms.TextBox()
        Me.txtELTHICKN = New System.Windows.Forms.TextBox()
        Me.txtELWIDE = New System.Windows.Forms.TextBox()
        Me.btnELCODE = New System.Windows.Forms.Button()
        Me.txtELEND = New System.Windows.Forms.TextBox()
        Me.txtELBEG = New System.Windows.Forms.TextBox()
        Me.txtELCODE = New System.Windows.Forms.TextBox()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.btnLast = New System.Windows.Forms.Button()
        Me.btnFrmNext = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.btnFrmPrev = New System.Windows.Forms.Button()
        Me.btnFirst = New System.Windows.Forms.Button()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnClone = New System.Windows.Forms.Button()
        Me.btnKorr = New System.Windows.Forms.Button()
        Me.btnKill = New System.Windows.Forms.Button()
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
        'cmuExtension
        '
        Me.cmuExtension.MenuItems.Add(Me.MenuItem8)
        Me.cmuExtension.MenuItems.Add(Me.MenuItem7)
        Me.cmuExtension.MenuItems.Add(Me.MenuItem6)
        Me.cmuExtension.MenuItems.Add(Me.MenuItem5)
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
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.lbl6)
        Me.Panel1.Controls.Add(Me.lbl5)
        Me.Panel1.Controls.Add(Me.lbl4)
        Me.Panel1.Controls.Add(Me.lbl3)
        Me.Panel1.Controls.Add(Me.lbl2)
        Me.Panel1.Controls.Add(Me.btnBWEZ)
        Me.Panel1.Controls.Add(Me.btnBVEF)
        Me.Panel1.Controls.Add(Me.txtBLWERK)
        Me.Panel1.Controls.Add(Me.txtBLVERF)
        Me.Panel1.Controls.Add(Me.txtBLWIDE)
        Me.Panel1.Controls.Add(Me.txtBLEND)
        Me.Panel1.Controls.Add(Me.txtBLBEG)
        Me.Panel1.Location = New System.Drawing.Point(3, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(240, 200)
        '
        'lbl6
        '
        Me.lbl6.Location = New System.Drawing.Point(3, 141)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.Size = New System.Drawing.Size(212, 15)
        Me.lbl6.Text = "lbl6"
        '
        'lbl5
        '
        Me.lbl5.Location = New System.Drawing.Point(3, 82)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.Size = New System.Drawing.Size(212, 15)
        Me.lbl5.Text = "lbl5"
        '
        'lbl4
        '
        Me.lbl4.Location = New System.Drawing.Point(168, 17)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(60, 15)
        Me.lbl4.Text = "lbl4"
        '
        'lbl3
        '
        Me.lbl3.Location = New System.Drawing.Point(84, 17)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(60, 15)
        Me.lbl3.Text = "lbl3"
        '
        'lbl2
        '
        Me.lbl2.Location = New System.Drawing.Point(3, 17)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(75, 15)
        Me.lbl2.Text = "lbl2"
        '
        'btnBWEZ
        '
        Me.btnBWEZ.Location = New System.Drawing.Point(221, 156)
        Me.btnBWEZ.Name = "btnBWEZ"
        Me.btnBWEZ.Size = New System.Drawing.Size(16, 21)
        Me.btnBWEZ.TabIndex = 12
        Me.btnBWEZ.Text = "?"
        '
        'btnBVEF
        '
        Me.btnBVEF.Location = New System.Drawing.Point(221, 97)
        Me.btnBVEF.Name = "btnBVEF"
        Me.btnBVEF.Size = New System.Drawing.Size(16, 21)
        Me.btnBVEF.TabIndex = 11
        Me.btnBVEF.Text = "?"
        '
        'txtBLWERK
        '
        Me.txtBLWERK.BackColor = System.Drawing.Color.LightGray
        Me.txtBLWERK.Location = New System.Drawing.Point(3, 156)
        Me.txtBLWERK.Name = "txtBLWERK"
        Me.txtBLWERK.ReadOnly = True
        Me.txtBLWERK.Size = New System.Drawing.Size(219, 21)
        Me.txtBLWERK.TabIndex = 10
        '
        'txtBLVERF
        '
        Me.txtBLVERF.BackColor = System.Drawing.Color.LightGray
        Me.txtBLVERF.Location = New System.Drawing.Point(3, 97)
        Me.txtBLVERF.Name = "txtBLVERF"
        Me.txtBLVERF.ReadOnly = True
        Me.txtBLVERF.Size = New System.Drawing.Size(219, 21)
        Me.txtBLVERF.TabIndex = 9
        '
        'txtBLWIDE
        '
        Me.txtBLWIDE.Location = New System.Drawing.Point(168, 35)
        Me.txtBLWIDE.Name = "txtBLWIDE"
        Me.txtBLWIDE.Size = New System.Drawing.Size(60, 21)
        Me.txtBLWIDE.TabIndex = 8
        '
        'txtBLEND
        '
        Me.txtBLEND.Location = New System.Drawing.Point(84, 35)
        Me.txtBLEND.Name = "txtBLEND"
        Me.txtBLEND.Size = New System.Drawing.Size(60, 21)
        Me.txtBLEND.TabIndex = 7
        '
        'txtBLBEG
        '
        Me.txtBLBEG.Location = New System.Drawing.Point(3, 35)
        Me.txtBLBEG.Name = "txtBLBEG"
        Me.txtBLBEG.Size = New System.Drawing.Size(60, 21)
        Me.txtBLBEG.TabIndex = 6
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.lbl12)
        Me.Panel2.Controls.Add(Me.lbl11)
        Me.Panel2.Controls.Add(Me.lbl10)
        Me.Panel2.Controls.Add(Me.lbl9)
        Me.Panel2.Controls.Add(Me.lbl8)
        Me.Panel2.Controls.Add(Me.lbl7)
        Me.Panel2.Controls.Add(Me.txtVFKGBIS)
        Me.Panel2.Controls.Add(Me.txtVFKGVON)
        Me.Panel2.Controls.Add(Me.txtVFTYP)
        Me.Panel2.Controls.Add(Me.btnVFART)
        Me.Panel2.Controls.Add(Me.txtVFEND)
        Me.Panel2.Controls.Add(Me.txtVFBEG)
        Me.Panel2.Controls.Add(Me.txtVFCODE)
        Me.Panel2.Location = New System.Drawing.Point(249, 30)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(240, 200)
        '
        'lbl12
        '
        Me.lbl12.Location = New System.Drawing.Point(144, 141)
        Me.lbl12.Name = "lbl12"
        Me.lbl12.Size = New System.Drawing.Size(93, 15)
        Me.lbl12.Text = "lbl12"
        '
        'lbl11
        '
        Me.lbl11.Location = New System.Drawing.Point(3, 141)
        Me.lbl11.Name = "lbl11"
        Me.lbl11.Size = New System.Drawing.Size(95, 15)
        Me.lbl11.Text = "lbl11"
        '
        'lbl10
        '
        Me.lbl10.Location = New System.Drawing.Point(3, 82)
        Me.lbl10.Name = "lbl10"
        Me.lbl10.Size = New System.Drawing.Size(234, 15)
        Me.lbl10.Text = "lbl10"
        '
        'lbl9
        '
        Me.lbl9.Location = New System.Drawing.Point(175, 17)
        Me.lbl9.Name = "lbl9"
        Me.lbl9.Size = New System.Drawing.Size(62, 15)
        Me.lbl9.Text = "lbl9"
        '
        'lbl8
        '
        Me.lbl8.Location = New System.Drawing.Point(107, 17)
        Me.lbl8.Name = "lbl8"
        Me.lbl8.Size = New System.Drawing.Size(62, 15)
        Me.lbl8.Text = "lbl8"
        '
        'lbl7
        '
        Me.lbl7.Location = New System.Drawing.Point(3, 17)
        Me.lbl7.Name = "lbl7"
        Me.lbl7.Size = New System.Drawing.Size(81, 15)
        Me.lbl7.Text = "lbl7"
        '
        'txtVFKGBIS
        '
        Me.txtVFKGBIS.Location = New System.Drawing.Point(144, 156)
        Me.txtVFKGBIS.Name = "txtVFKGBIS"
        Me.txtVFKGBIS.Size = New System.Drawing.Size(93, 21)
        Me.txtVFKGBIS.TabIndex = 11
        '
        'txtVFKGVON
        '
        Me.txtVFKGVON.Location = New System.Drawing.Point(3, 156)
        Me.txtVFKGVON.Name = "txtVFKGVON"
        Me.txtVFKGVON.Size = New System.Drawing.Size(95, 21)
        Me.txtVFKGVON.TabIndex = 10
        '
        'txtVFTYP
        '
        Me.txtVFTYP.Location = New System.Drawing.Point(3, 97)
        Me.txtVFTYP.Name = "txtVFTYP"
        Me.txtVFTYP.Size = New System.Drawing.Size(234, 21)
        Me.txtVFTYP.TabIndex = 9
        '
        'btnVFART
        '
        Me.btnVFART.Location = New System.Drawing.Point(68, 35)
        Me.btnVFART.Name = "btnVFART"
        Me.btnVFART.Size = New System.Drawing.Size(16, 21)
        Me.btnVFART.TabIndex = 8
        Me.btnVFART.Text = "?"
        '
        'txtVFEND
        '
        Me.txtVFEND.Location = New System.Drawing.Point(175, 35)
        Me.txtVFEND.Name = "txtVFEND"
        Me.txtVFEND.Size = New System.Drawing.Size(62, 21)
        Me.txtVFEND.TabIndex = 7
        '
        'txtVFBEG
        '
        Me.txtVFBEG.Location = New System.Drawing.Point(107, 35)
        Me.txtVFBEG.Name = "txtVFBEG"
        Me.txtVFBEG.Size = New System.Drawing.Size(62, 21)
        Me.txtVFBEG.TabIndex = 6
        '
        'txtVFCODE
        '
        Me.txtVFCODE.BackColor = System.Drawing.Color.LightGray
        Me.txtVFCODE.Location = New System.Drawing.Point(3, 35)
        Me.txtVFCODE.Name = "txtVFCODE"
        Me.txtVFCODE.ReadOnly = True
        Me.txtVFCODE.Size = New System.Drawing.Size(66, 21)
        Me.txtVFCODE.TabIndex = 5
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.lbl19)
        Me.Panel3.Controls.Add(Me.lbl18)
        Me.Panel3.Controls.Add(Me.lbl17)
        Me.Panel3.Controls.Add(Me.lbl16)
        Me.Panel3.Controls.Add(Me.lbl15)
        Me.Panel3.Controls.Add(Me.lbl14)
        Me.Panel3.Controls.Add(Me.lbl13)
        Me.Panel3.Controls.Add(Me.btnELMAT)
        Me.Panel3.Controls.Add(Me.txtELMAT)
        Me.Panel3.Controls.Add(Me.txtELTYP)
        Me.Panel3.Controls.Add(Me.txtELTHICKN)
        Me.Panel3.Controls.Add(Me.txtELWIDE)
        Me.Panel3.Controls.Add(Me.btnELCODE)
        Me.Panel3.Controls.Add(Me.txtELEND)
        Me.Panel3.Controls.Add(Me.txtELBEG)
        Me.Panel3.Controls.Add(Me.txtELCODE)
        Me.Panel3.Location = New System.Drawing.Point(495, 30)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(240, 200)
        '
        'lbl19
        '
        Me.lbl19.Location = New System.Drawing.Point(3, 162)
        Me.lbl19.Name = "lbl19"
        Me.lbl19.Size = New System.Drawing.Size(212, 15)
        Me.lbl19.Text = "lbl19"
        '
        'lbl18
        '
        Me.lbl18.Location = New System.Drawing.Point(3, 111)
        Me.lbl18.Name = "lbl18"
        Me.lbl18.Size = New System.Drawing.Size(225, 15)
        Me.lbl18.Text = "lbl18"
        '
        'lbl17
        '
        Me.lbl17.Location = New System.Drawing.Point(133, 59)
        Me.lbl17.Name = "lbl17"
        Me.lbl17.Size = New System.Drawing.Size(95, 15)
        Me.lbl17.Text = "lbl17"
        '
        'lbl16
        '
        Me.lbl16.Location = New System.Drawing.Point(3, 59)
        Me.lbl16.Name = "lbl16"
        Me.lbl16.Size = New System.Drawing.Size(95, 15)
        Me.lbl16.Text = "lbl16"
        '
        'lbl15
        '
        Me.lbl15.Location = New System.Drawing.Point(166, 20)
        Me.lbl15.Name = "lbl15"
        Me.lbl15.Size = New System.Drawing.Size(62, 15)
        Me.lbl15.Text = "lbl15"
        '
        'lbl14
        '
        Me.lbl14.Location = New System.Drawing.Point(98, 20)
        Me.lbl14.Name = "lbl14"
        Me.lbl14.Size = New System.Drawing.Size(62, 15)
        Me.lbl14.Text = "lbl14"
        '
        'lbl13
        '
        Me.lbl13.Location = New System.Drawing.Point(3, 20)
        Me.lbl13.Name = "lbl13"
        Me.lbl13.Size = New System.Drawing.Size(84, 15)
        Me.lbl13.Text = "lbl13"
        '
        'btnELMAT
        '
        Me.btnELMAT.Location = New System.Drawing.Point(221, 179)
        Me.btnELMAT.Name = "btnELMAT"
        Me.btnELMAT.Size = New System.Drawing.Size(16, 21)
        Me.btnELMAT.TabIndex = 15
        Me.btnELMAT.Text = "?"
        '
        'txtELMAT
        '
        Me.txtELMAT.Location = New System.Drawing.Point(3, 179)
        Me.txtELMAT.Name = "txtELMAT"
        Me.txtELMAT.Size = New System.Drawing.Size(219, 21)
        Me.txtELMAT.TabIndex = 14
        '
        'txtELTYP
        '
        Me.txtELTYP.Location = New System.Drawing.Point(3, 126)
        Me.txtELTYP.Name = "txtELTYP"
        Me.txtELTYP.Size = New System.Drawing.Size(225, 21)
        Me.txtELTYP.TabIndex = 13
        '
        'txtELTHICKN
        '
        Me.txtELTHICKN.Location = New System.Drawing.Point(133, 74)
        Me.txtELTHICKN.Name = "txtELTHICKN"
        Me.txtELTHICKN.Size = New System.Drawing.Size(95, 21)
        Me.txtELTHICKN.TabIndex = 12
        '
        'txtELWIDE
        '
        Me.txtELWIDE.Location = New System.Drawing.Point(3, 74)
        Me.txtELWIDE.Name = "txtELWIDE"
        Me.txtELWIDE.Size = New System.Drawing.Size(95, 21)
        Me.txtELWIDE.TabIndex = 11
        '
        'btnELCODE
        '
        Me.btnELCODE.Location = New System.Drawing.Point(68, 35)
        Me.btnELCODE.Name = "btnELCODE"
        Me.btnELCODE.Size = New System.Drawing.Size(16, 21)
        Me.btnELCODE.TabIndex = 10
        Me.btnELCODE.Text = "?"
        '
        'txtELEND
        '
        Me.txtELEND.Location = New System.Drawing.Point(166, 35)
        Me.txtELEND.Name = "txtELEND"
        Me.txtELEND.Size = New System.Drawing.Size(62, 21)
        Me.txtELEND.TabIndex = 9
        '
        'txtELBEG
        '
        Me.txtELBEG.Location = New System.Drawing.Point(98, 35)
        Me.txtELBEG.Name = "txtELBEG"
        Me.txtELBEG.Size = New System.Drawing.Size(62, 21)
        Me.txtELBEG.TabIndex = 8
        '
        'txtELCODE
        '
        Me.txtELCODE.BackColor = System.Drawing.Color.LightGray
        Me.txtELCODE.Location = New System.Drawing.Point(3, 35)
        Me.txtELCODE.Name = "txtELCODE"
        Me.txtELCODE.ReadOnly = True
        Me.txtELCODE.Size = New System.Drawing.Size(66, 21)
        Me.txtELCODE.TabIndex = 7
        '
        'lbl1
        '
        Me.lbl1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbl1.Location = New System.Drawing.Point(0, 5)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(240, 20)
        Me.lbl1.Text = "Ausbau"
        Me.lbl1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Transparent
        Me.Panel5.Controls.Add(Me.btnLast)
        Me.Panel5.Controls.Add(Me.btnFrmNext)
        Me.Panel5.Controls.Add(Me.btnNext)
        Me.Panel5.Controls.Add(Me.btnPrev)
        Me.Panel5.Controls.Add(Me.btnFrmPrev)
        Me.Panel5.Controls.Add(Me.btnFirst)
        Me.Panel5.Controls.Add(Me.btnAdd)
        Me.Panel5.Controls.Add(Me.btnClone)
        Me.Panel5.Controls.Add(Me.btnKorr)
        Me.Panel5.Controls.Add(Me.btnKill)
        Me.Panel5.Location = New System.Drawing.Point(0, 254)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(240, 42)
        '
        'btnLast
        '
        Me.btnLast.Location = New System.Drawing.Point(144, 20)
        Me.btnLast.Name = "btnLast"
        Me.btnLast.Size = New System.Drawing.Size(24, 20)
        Me.btnLast.TabIndex = 17
        Me.btnLast.Text = ">|"
        '
        'btnFrmNext
        '
        Me.btnFrmNext.Location = New System.Drawing.Point(168, 20)
        Me.btnFrmNext.Name = "btnFrmNext"
        Me.btnFrmNext.Size = New System.Drawing.Size(72, 20)
        Me.btnFrmNext.TabIndex = 18
        Me.btnFrmNext.Text = ">>"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(120, 20)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(24, 20)
        Me.btnNext.TabIndex = 12
        Me.btnNext.Text = ">"
        '
        'btnPrev
        '
        Me.btnPrev.Location = New System.Drawing.Point(96, 20)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(24, 20)
        Me.btnPrev.TabIndex = 16
        Me.btnPrev.Text = "<"
        '
        'btnFrmPrev
        '
        Me.btnFrmPrev.Location = New System.Drawing.Point(0, 20)
        Me.btnFrmPrev.Name = "btnFrmPrev"
        Me.btnFrmPrev.Size = New System.Drawing.Size(72, 20)
        Me.btnFrmPrev.TabIndex = 13
        Me.btnFrmPrev.Text = "<<"
        '
        'btnFirst
        '
        Me.btnFirst.Location = New System.Drawing.Point(72, 20)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.Size = New System.Drawing.Size(24, 20)
        Me.btnFirst.TabIndex = 15
        Me.btnFirst.Text = "|<"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(0, 0)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(72, 20)
        Me.btnAdd.TabIndex = 9
        Me.btnAdd.Text = "add"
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
        'btnKill
        '
        Me.btnKill.Location = New System.Drawing.Point(168, 0)
        Me.btnKill.Name = "btnKill"
        Me.btnKill.Size = New System.Drawing.Size(72, 20)
        Me.btnKill.TabIndex = 10
        Me.btnKill.Text = "kill"
        '
        'FrmExtension
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.LightSlateGray
        Me.ClientSize = New System.Drawing.Size(768, 294)
        Me.ContextMenu = Me.cmuExtension
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.mnu
        Me.Name = "FrmExtension"
        Me.Text = "FrmExtension"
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
    Friend WithEvents cmuExtension As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents txtVFCODE As System.Windows.Forms.TextBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents btnLast As System.Windows.Forms.Button
    Friend WithEvents btnFrmNext As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnFrmPrev As System.Windows.Forms.Button
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnClone As System.Windows.Forms.Button
    Friend WithEvents btnKorr As System.Windows.Forms.Button
    Friend WithEvents btnKill As System.Windows.Forms.Button
    Friend WithEvents txtBLWIDE As System.Windows.Forms.TextBox
    Friend WithEvents txtBLEND As System.Windows.Forms.TextBox
    Friend WithEvents txtBLBEG As System.Windows.Forms.TextBox
    Friend WithEvents txtBLWERK As System.Windows.Forms.TextBox
    Friend WithEvents txtBLVERF As System.Windows.Forms.TextBox
    Friend WithEvents btnBWEZ As System.Windows.Forms.Button
    Friend WithEvents btnBVEF As System.Windows.Forms.Button
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl6 As System.Windows.Forms.Label
    Friend WithEvents lbl5 As System.Windows.Forms.Label
    Friend WithEvents btnVFART As System.Windows.Forms.Button
    Friend WithEvents txtVFEND As System.Windows.Forms.TextBox
    Friend WithEvents txtVFBEG As System.Windows.Forms.TextBox
    Friend WithEvents txtVFKGBIS As System.Windows.Forms.TextBox
    Friend WithEvents txtVFKGVON As System.Windows.Forms.TextBox
    Friend WithEvents txtVFTYP As System.Windows.Forms.TextBox
    Friend WithEvents lbl7 As System.Windows.Forms.Label
    Friend WithEvents lbl9 As System.Windows.Forms.Label
    Friend WithEvents lbl8 As System.Windows.Forms.Label
    Friend WithEvents lbl12 As System.Windows.Forms.Label
    Friend WithEvents lbl11 As System.Windows.Forms.Label
    Friend WithEvents lbl10 As System.Windows.Forms.Label
    Friend WithEvents txtELEND As System.Windows.Forms.TextBox
    Friend WithEvents txtELBEG As System.Windows.Forms.TextBox
    Friend WithEvents txtELCODE As System.Windows.Forms.TextBox
    Friend WithEvents btnELCODE As System.Windows.Forms.Button
    Friend WithEvents txtELTHICKN As System.Windows.Forms.TextBox
    Friend WithEvents txtELWIDE As System.Windows.Forms.TextBox
    Friend WithEvents txtELTYP As System.Windows.Forms.TextBox
    Friend WithEvents btnELMAT As System.Windows.Forms.Button
    Friend WithEvents txtELMAT As System.Windows.Forms.TextBox
    Friend WithEvents lbl19 As System.Windows.Forms.Label
    Friend WithEvents lbl18 As System.Windows.Forms.Label
    Friend WithEvents lbl17 As System.Windows.Forms.Label
    Friend WithEvents lbl16 As System.Windows.Forms.Label
    Friend WithEvents lbl15 As System.Windows.Forms.Label
    Friend WithEvents lbl14 As System.Windows.Forms.Label
    Friend WithEvents lbl13 As System.Windows.Forms.Label
End Class
