Imports System.IO
Imports Xunit

' Paint driven as a person does: toolbar, colour and width panels, mouse on the drawing, the
' menus and the name dialog. Needs a display and MONO_IOMAP=all.
Public Class PaintTests
    ''' <summary>
    ''' Each test gets its own folder, so saved sketches never meet between tests.
    ''' </summary>
    Private ReadOnly m_Dir As String

    Public Sub New()
        m_Dir = Path.Combine(Path.GetTempPath(), "paint" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(m_Dir)
    End Sub

    ''' <summary>
    ''' This raises the toolbar click for the button at the given index; the test's comments name 1
    ''' brush, 2 eraser, 3 line, 4 circle, 5 rectangle and 6 filled rectangle.
    ''' </summary>
    Private Shared Sub Tool(ByVal p As Paint, ByVal index As Integer)
        Raise(p.ToolBar1, "OnButtonClick", New ToolBarButtonClickEventArgs(p.ToolBar1.Buttons(index)))
    End Sub

    ' Answers the next modal NameEntryDialog with a name, from the dialog's own message loop.
    Private Shared Sub AnswerNameDialog(ByVal name As String)
        ' A forms timer ticks inside the modal dialog's own loop, so the dialog can be filled
        ' while ShowDialog blocks, and stopping at the first match answers only one dialog.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       Dim dialog As NameEntryDialog = TryCast(f, NameEntryDialog)
                                       If dialog IsNot Nothing Then
                                           timer.Stop()
                                           dialog.txtName.Text = name
                                           dialog.MenuItem1.PerformClick()
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Private Shared Function Pixel(ByVal file As String, ByVal x As Integer, ByVal y As Integer) As Integer
        Using b As New Bitmap(file)
            Return b.GetPixel(x, y).ToArgb()
        End Using
    End Function

    <Fact>
    Public Sub NewSketch_DrawnWithEachToolAndSavedUnderEnteredName()
        Dim p As New Paint()
        p.MyPfad = m_Dir & "/"
        p.Show()
        ' The background colour is read from the control, so erased pixels and the insides of
        ' outlines compare against it.
        Dim back As Integer = p.drawWindow.BackColor.ToArgb()
        ' The toolbar lies in front, where it can be clicked.
        Assert.Same(p.ToolBar1, p.GetChildAtPoint(p.ToolBar1.Location + New Size(5, 5)))
        Drag(p.drawWindow, 10, 10, 100, 10)                       ' pen, black
        Raise(p.pRed, "OnClick", EventArgs.Empty)
        Tool(p, 1)                                     ' brush, width 5
        ' pbLinie_4 gives the brush width 5, so the red line drawn at y 50 also covers y 51.
        Raise(p.pbLinie_4, "OnClick", EventArgs.Empty)
        Drag(p.drawWindow, 10, 50, 100, 50)
        Raise(p.pBlue, "OnClick", EventArgs.Empty)
        Tool(p, 3)                                     ' line
        Drag(p.drawWindow, 10, 90, 100, 90)
        Raise(p.pGreen, "OnClick", EventArgs.Empty)
        Tool(p, 5)                                     ' rectangle
        ' Only the outline is drawn: (10, 140) on the left edge is green, while (50, 140) inside
        ' stays background.
        Drag(p.drawWindow, 10, 120, 100, 160)
        ' Dragging up and to the left still draws a rectangle, whose left edge x 10 holds (10,
        ' 250) between y 230 and 270.
        Drag(p.drawWindow, 100, 270, 10, 230)                     ' up and to the left
        Tool(p, 4)                                     ' circle
        ' The circle is bounded by x 10 to 100 and y 170 to 210, so its top point lies at (55,
        ' 170).
        Drag(p.drawWindow, 10, 170, 100, 210)
        Raise(p.pYellow, "OnClick", EventArgs.Empty)
        Tool(p, 6)                                     ' filled rectangle
        ' A filled rectangle from (130, 10) to (200, 60) contains its centre (165, 35), and the
        ' reversed one from (130, 80) to (200, 120) contains (165, 100).
        Drag(p.drawWindow, 130, 10, 200, 60)
        Drag(p.drawWindow, 200, 120, 130, 80)
        Tool(p, 2)                                     ' eraser over the pen line
        Raise(p.pRed, "OnClick", EventArgs.Empty)      ' a colour picked meanwhile
        ' The eraser crosses the black line at x 80 and leaves background there even though red
        ' was picked, so erasing ignores the chosen colour.
        Drag(p.drawWindow, 80, 0, 80, 20)

        ' The answer is armed before Save As because the name dialog is modal; the sketch lands in
        ' m_Dir as skizze.bmp.
        AnswerNameDialog("skizze")
        p.cmuItemSaveAs.PerformClick()
        Dim file As String = Path.Combine(m_Dir, "skizze.bmp")
        Assert.Equal(Color.Black.ToArgb(), Pixel(file, 50, 10))
        Assert.Equal(back, Pixel(file, 80, 10))
        Assert.Equal(Color.Red.ToArgb(), Pixel(file, 50, 51))
        Assert.Equal(Color.Blue.ToArgb(), Pixel(file, 50, 90))
        Assert.Equal(Color.Green.ToArgb(), Pixel(file, 10, 140))
        Assert.Equal(back, Pixel(file, 50, 140))
        Assert.Equal(Color.Green.ToArgb(), Pixel(file, 55, 170))
        Assert.Equal(Color.Yellow.ToArgb(), Pixel(file, 165, 35))
        Assert.Equal(Color.Green.ToArgb(), Pixel(file, 10, 250))
        Assert.Equal(Color.Yellow.ToArgb(), Pixel(file, 165, 100))
        p.Close()
    End Sub

    <Fact>
    Public Sub EditSketch_LoadsBackslashPathAndSavesBack_NewForgetsTheFile()
        Dim file As String = Path.Combine(m_Dir, "edit.bmp")
        Using b As New Bitmap(219, 294)
            Graphics.FromImage(b).Clear(Color.White)
            b.Save(file, Imaging.ImageFormat.Bmp)
        End Using
        Dim p As New Paint()
        p.externBmp = True
        ' The path is handed over in backslash form, as 002_GalsaTix passes it, and MONO_IOMAP
        ' resolves it.
        p.SetImage(file.Replace("/", "\"))
        p.Show()
        Assert.NotNull(p.drawWindow.Image)
        Raise(p.pRed, "OnClick", EventArgs.Empty)
        Drag(p.drawWindow, 10, 10, 100, 10)
        p.cmuItemSave.PerformClick()
        Assert.Equal(Color.Red.ToArgb(), Pixel(file, 50, 10))

        ' New clears MyFile to an empty string but leaves the saved red stroke in the file
        ' untouched.
        p.cmuItemNew.PerformClick()
        Assert.Equal(String.Empty, p.MyFile)
        Assert.Equal(Color.Red.ToArgb(), Pixel(file, 50, 10))
        p.Close()
    End Sub

    <Fact>
    Public Sub LoadMenu_OpensBitmapLoaderWhoseChoiceLoadsIntoPaint()
        Dim file As String = Path.Combine(m_Dir, "load.bmp")
        ' A 50×40 blue bitmap is used so the image size after loading proves it came from this
        ' file.
        Using b As New Bitmap(50, 40)
            Graphics.FromImage(b).Clear(Color.Blue)
            b.Save(file, Imaging.ImageFormat.Bmp)
        End Using
        Dim p As New Paint()
        p.Show()
        p.cmuItemLoad.PerformClick()
        ' TreeView_Load is the loader that Paint opened, and it is expected in bitmap mode.
        Dim loader As MyImageLoader.Loader = p.TreeView_Load
        Assert.True(loader.m_LoadBitmap)
        SelectFolder(loader.TreeView1, m_Dir)
        loader.mnuLoad.PerformClick()
        Assert.True(loader.IsDisposed)
        Assert.Equal(file, p.MyFile)
        Assert.Equal(New Size(50, 40), p.drawWindow.Image.Size)
        p.Close()
    End Sub

    <Fact>
    Public Sub NameEntryDialog_RefusesInvalidCharactersAndTakesValidName()
        Dim dialog As New NameEntryDialog()
        Dim bad As New List(Of String)
        AddHandler dialog.OnInvalidChars, Sub(c) bad.Add(c)
        dialog.Show()
        ' The handler is raised once for each refused character, in order, and the dialog stays
        ' open.
        dialog.txtName.Text = "a b!"
        dialog.MenuItem1.PerformClick()
        Assert.Equal({" ", "!"}, bad)
        Assert.False(dialog.IsDisposed)
        ' Letters, a digit, an underscore, a hyphen and ß are accepted; the name is kept in the
        ' shared File, and the dialog closes.
        dialog.txtName.Text = "Bohrung_1-ß"
        dialog.MenuItem1.PerformClick()
        Assert.Equal("Bohrung_1-ß", NameEntryDialog.File)
        Assert.True(dialog.IsDisposed)
    End Sub
End Class
