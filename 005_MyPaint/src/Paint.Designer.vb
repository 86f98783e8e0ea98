<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Paint
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents drawWindow As System.Windows.Forms.PictureBox
    Friend WithEvents pBlack As System.Windows.Forms.Panel
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents pWhite As System.Windows.Forms.Panel
    Friend WithEvents pBlue As System.Windows.Forms.Panel
    Friend WithEvents pRed As System.Windows.Forms.Panel
    Friend WithEvents pGreen As System.Windows.Forms.Panel
    Friend WithEvents pYellow As System.Windows.Forms.Panel
    Friend WithEvents pGray As System.Windows.Forms.Panel
    Friend WithEvents pBrown As System.Windows.Forms.Panel
    Friend WithEvents pbLinie_1 As System.Windows.Forms.PictureBox
    Friend WithEvents pbLinie_2 As System.Windows.Forms.PictureBox
    Friend WithEvents pbLinie_3 As System.Windows.Forms.PictureBox
    Friend WithEvents pbLinie_4 As System.Windows.Forms.PictureBox
    Friend WithEvents pbFullReckt As System.Windows.Forms.PictureBox
    Friend WithEvents pbFullCirkle As System.Windows.Forms.PictureBox
    Friend WithEvents cmuItemSave As System.Windows.Forms.MenuItem
    Friend WithEvents cmuItemLoad As System.Windows.Forms.MenuItem
    Friend WithEvents cmuItemNew As System.Windows.Forms.MenuItem
    Friend WithEvents cmuItemClear As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton7 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton8 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton9 As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmuItemSaveAs As System.Windows.Forms.MenuItem
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Paint))
        Me.ImageList1 = New System.Windows.Forms.ImageList
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton5 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton6 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton7 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton8 = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton9 = New System.Windows.Forms.ToolBarButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.pbFullCirkle = New System.Windows.Forms.PictureBox
        Me.pBrown = New System.Windows.Forms.Panel
        Me.pbFullReckt = New System.Windows.Forms.PictureBox
        Me.pBlack = New System.Windows.Forms.Panel
        Me.pbLinie_4 = New System.Windows.Forms.PictureBox
        Me.pGray = New System.Windows.Forms.Panel
        Me.pbLinie_3 = New System.Windows.Forms.PictureBox
        Me.pWhite = New System.Windows.Forms.Panel
        Me.pbLinie_2 = New System.Windows.Forms.PictureBox
        Me.pYellow = New System.Windows.Forms.Panel
        Me.pbLinie_1 = New System.Windows.Forms.PictureBox
        Me.pBlue = New System.Windows.Forms.Panel
        Me.pGreen = New System.Windows.Forms.Panel
        Me.pRed = New System.Windows.Forms.Panel
        Me.drawWindow = New System.Windows.Forms.PictureBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.cmuItemSave = New System.Windows.Forms.MenuItem
        Me.cmuItemSaveAs = New System.Windows.Forms.MenuItem
        Me.cmuItemLoad = New System.Windows.Forms.MenuItem
        Me.cmuItemNew = New System.Windows.Forms.MenuItem
        Me.cmuItemClear = New System.Windows.Forms.MenuItem
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.Images.Clear()
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.ImageList1.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton1)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton2)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton3)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton4)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton5)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton6)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton7)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton8)
        Me.ToolBar1.Buttons.Add(Me.ToolBarButton9)
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.ImageIndex = 0
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.ImageIndex = 1
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.ImageIndex = 2
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.ImageIndex = 3
        '
        'ToolBarButton5
        '
        Me.ToolBarButton5.ImageIndex = 4
        '
        'ToolBarButton6
        '
        Me.ToolBarButton6.ImageIndex = 5
        '
        'ToolBarButton7
        '
        Me.ToolBarButton7.ImageIndex = 6
        '
        'ToolBarButton8
        '
        Me.ToolBarButton8.ImageIndex = 7
        Me.ToolBarButton8.ToolTipText = "Skizze speichern"
        '
        'ToolBarButton9
        '
        Me.ToolBarButton9.ImageIndex = 8
        Me.ToolBarButton9.ToolTipText = "Beenden"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel1.Controls.Add(Me.pbFullCirkle)
        Me.Panel1.Controls.Add(Me.pBrown)
        Me.Panel1.Controls.Add(Me.pbFullReckt)
        Me.Panel1.Controls.Add(Me.pBlack)
        Me.Panel1.Controls.Add(Me.pbLinie_4)
        Me.Panel1.Controls.Add(Me.pGray)
        Me.Panel1.Controls.Add(Me.pbLinie_3)
        Me.Panel1.Controls.Add(Me.pWhite)
        Me.Panel1.Controls.Add(Me.pbLinie_2)
        Me.Panel1.Controls.Add(Me.pYellow)
        Me.Panel1.Controls.Add(Me.pbLinie_1)
        Me.Panel1.Controls.Add(Me.pBlue)
        Me.Panel1.Controls.Add(Me.pGreen)
        Me.Panel1.Controls.Add(Me.pRed)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(21, 294)
        '
        'pbFullCirkle
        '
        Me.pbFullCirkle.Image = CType(resources.GetObject("pbFullCirkle.Image"), System.Drawing.Image)
        Me.pbFullCirkle.Location = New System.Drawing.Point(3, 270)
        Me.pbFullCirkle.Name = "pbFullCirkle"
        Me.pbFullCirkle.Size = New System.Drawing.Size(15, 15)
        Me.pbFullCirkle.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pBrown
        '
        Me.pBrown.BackColor = System.Drawing.Color.Brown
        Me.pBrown.Location = New System.Drawing.Point(3, 145)
        Me.pBrown.Name = "pBrown"
        Me.pBrown.Size = New System.Drawing.Size(15, 15)
        '
        'pbFullReckt
        '
        Me.pbFullReckt.Image = CType(resources.GetObject("pbFullReckt.Image"), System.Drawing.Image)
        Me.pbFullReckt.Location = New System.Drawing.Point(3, 250)
        Me.pbFullReckt.Name = "pbFullReckt"
        Me.pbFullReckt.Size = New System.Drawing.Size(15, 15)
        Me.pbFullReckt.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pBlack
        '
        Me.pBlack.BackColor = System.Drawing.Color.Black
        Me.pBlack.Location = New System.Drawing.Point(3, 5)
        Me.pBlack.Name = "pBlack"
        Me.pBlack.Size = New System.Drawing.Size(15, 15)
        '
        'pbLinie_4
        '
        Me.pbLinie_4.Image = CType(resources.GetObject("pbLinie_4.Image"), System.Drawing.Image)
        Me.pbLinie_4.Location = New System.Drawing.Point(3, 230)
        Me.pbLinie_4.Name = "pbLinie_4"
        Me.pbLinie_4.Size = New System.Drawing.Size(15, 15)
        Me.pbLinie_4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pGray
        '
        Me.pGray.BackColor = System.Drawing.Color.Gray
        Me.pGray.Location = New System.Drawing.Point(3, 125)
        Me.pGray.Name = "pGray"
        Me.pGray.Size = New System.Drawing.Size(15, 15)
        '
        'pbLinie_3
        '
        Me.pbLinie_3.Image = CType(resources.GetObject("pbLinie_3.Image"), System.Drawing.Image)
        Me.pbLinie_3.Location = New System.Drawing.Point(3, 210)
        Me.pbLinie_3.Name = "pbLinie_3"
        Me.pbLinie_3.Size = New System.Drawing.Size(15, 15)
        Me.pbLinie_3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pWhite
        '
        Me.pWhite.BackColor = System.Drawing.Color.White
        Me.pWhite.Location = New System.Drawing.Point(3, 25)
        Me.pWhite.Name = "pWhite"
        Me.pWhite.Size = New System.Drawing.Size(15, 15)
        '
        'pbLinie_2
        '
        Me.pbLinie_2.Image = CType(resources.GetObject("pbLinie_2.Image"), System.Drawing.Image)
        Me.pbLinie_2.Location = New System.Drawing.Point(3, 190)
        Me.pbLinie_2.Name = "pbLinie_2"
        Me.pbLinie_2.Size = New System.Drawing.Size(15, 15)
        Me.pbLinie_2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pYellow
        '
        Me.pYellow.BackColor = System.Drawing.Color.Yellow
        Me.pYellow.Location = New System.Drawing.Point(3, 105)
        Me.pYellow.Name = "pYellow"
        Me.pYellow.Size = New System.Drawing.Size(15, 15)
        '
        'pbLinie_1
        '
        Me.pbLinie_1.Image = CType(resources.GetObject("pbLinie_1.Image"), System.Drawing.Image)
        Me.pbLinie_1.Location = New System.Drawing.Point(3, 170)
        Me.pbLinie_1.Name = "pbLinie_1"
        Me.pbLinie_1.Size = New System.Drawing.Size(15, 15)
        Me.pbLinie_1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        '
        'pBlue
        '
        Me.pBlue.BackColor = System.Drawing.Color.Blue
        Me.pBlue.Location = New System.Drawing.Point(3, 45)
        Me.pBlue.Name = "pBlue"
        Me.pBlue.Size = New System.Drawing.Size(15, 15)
        '
        'pGreen
        '
        Me.pGreen.BackColor = System.Drawing.Color.Green
        Me.pGreen.Location = New System.Drawing.Point(3, 85)
        Me.pGreen.Name = "pGreen"
        Me.pGreen.Size = New System.Drawing.Size(15, 15)
        '
        'pRed
        '
        Me.pRed.BackColor = System.Drawing.Color.Red
        Me.pRed.Location = New System.Drawing.Point(3, 65)
        Me.pRed.Name = "pRed"
        Me.pRed.Size = New System.Drawing.Size(15, 15)
        '
        'drawWindow
        '
        Me.drawWindow.Location = New System.Drawing.Point(21, 0)
        Me.drawWindow.Name = "drawWindow"
        Me.drawWindow.Size = New System.Drawing.Size(219, 294)
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.Add(Me.cmuItemSave)
        Me.ContextMenu1.MenuItems.Add(Me.cmuItemSaveAs)
        Me.ContextMenu1.MenuItems.Add(Me.cmuItemLoad)
        Me.ContextMenu1.MenuItems.Add(Me.cmuItemNew)
        Me.ContextMenu1.MenuItems.Add(Me.cmuItemClear)
        '
        'cmuItemSave
        '
        Me.cmuItemSave.Text = "Speichern"
        '
        'cmuItemSaveAs
        '
        Me.cmuItemSaveAs.Text = "Speichern unter"
        '
        'cmuItemLoad
        '
        Me.cmuItemLoad.Text = "Skizze Laden"
        '
        'cmuItemNew
        '
        Me.cmuItemNew.Text = "Skizze Neu"
        '
        'cmuItemClear
        '
        Me.cmuItemClear.Text = "Skizze Löschen"
        '
        'Paint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 294)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.drawWindow)
        Me.Controls.Add(Me.Panel1)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "Paint"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
