' A sketch window that paints into an off-screen bitmap, bmp, through the Graphics g and shows it
' in drawWindow. Toolbar clicks set a group of mode flags and activeTool together, and setControls
' then shows the option boxes that suit that mode. Each stroke runs mouse down, mouse move, mouse
' up: mouse down stores a snapshot, and mouse move either draws segments directly (freehand) or
' restores the snapshot and draws the current shape preview. A bitmap comes from MyFile at Load
' when externBmp is set, or from the loader window's LoadBitmap event, and saving writes bmp as a
' BMP file. StartApplication must run before any click handler, because it creates Stift and the
' highlighted default boxes they use.
Imports MyImageLoader

Public Class Paint

    'Deklarationsteil:
    Private m_Drawing As Boolean = False ' Zeichnung in Arbeit?
    ''' <summary>
    ''' When True at Load, MyFile is loaded instead of a blank bitmap being created. frmDraw_Load
    ''' resets it afterwards, so it applies to one load only.
    ''' </summary>
    Private m_externBmp As Boolean = False
    ''' <summary>
    ''' True means the sketch has unsaved changes. Any mouse move over drawWindow sets it, each
    ''' successful save clears it, and toolbar case 8 reads it to decide whether to ask before
    ''' closing.
    ''' </summary>
    Private m_saved As Boolean = False
    ''' <summary>
    ''' Copy of bmp taken at mouse down. Shape tools draw it back on every move, which wipes the
    ''' previous preview before the new one is drawn.
    ''' </summary>
    Private m_BufferBitmap As Bitmap
    Private m_BufferGraphics As Graphics
    Private Stift As Pen
    Private Pinsel As Brush
    ''' <summary>
    ''' Polygon width used by ZeichneLinie when activeTool is "Pinsel". The width boxes set it from
    ''' 2 to 5, and the eraser sets it to 5. It does not affect Stift.
    ''' </summary>
    Private m_staerke As Integer = 2 ' Stiftstärke und globale Variablen für die Handhabung der   
    ''' <summary>
    ''' For shapes, m_X1/m_Y1 is the anchor from mouse down and m_X2/m_Y2 the current pointer. For
    ''' freehand, m_X1/m_Y1 is advanced to the last point after each segment.
    ''' </summary>
    Private m_X1 As Integer ' Koordinaten im Mouse_Move-Handler.
    Private m_Y1 As Integer
    Private m_X2 As Integer
    Private m_Y2 As Integer
    ''' <summary>
    ''' Mode flags. Each case of ToolBar1_ButtonClick assigns the whole group at once; m_Free is
    ''' True only for pen, brush and eraser.
    ''' </summary>
    Private m_Free As Boolean
    Private m_Linie As Boolean
    Private m_Reckt As Boolean
    Private m_Circle As Boolean
    Private m_FullReckt As Boolean
    Private m_FullCircle As Boolean
    Private m_Pen As Boolean
    Private m_Brusch As Boolean
    Private m_Eraser As Boolean
    Private m_FillObj As Boolean
    Private m_File As String = String.Empty
    Private m_Pfad As String = String.Empty
    ''' <summary>
    ''' The currently highlighted box of each group. A highlighted box is grown from 15x15 to 19x19
    ''' and moved by -2/-2 so it stays centred, and the click handlers undo this before highlighting
    ''' another.
    ''' </summary>
    Private defaultColorPanel As Panel
    Private defaultToolBox As PictureBox
    Private defaultFillBox As PictureBox
    Private m_Color As Color = Color.Black
    Private m_Point(4) As Point
    ''' <summary>
    ''' bmp is the drawing itself and g draws into it. Both are replaced when a file is loaded, and
    ''' every save writes bmp.
    ''' </summary>
    Dim bmp As Bitmap
    Dim new_Bitmap As Bitmap
    Dim exist_Bitmap As Bitmap
    Dim g As Graphics
    ''' <summary>
    ''' "Stift" draws with the Pen Stift; "Pinsel" draws filled polygons through ZeichneLinie with
    ''' MyStrength and the per-move brush.
    ''' </summary>
    Private m_activeTool As String = "Stift"
    Private m_caption As String = "GeODin Fieldmanager"

    Friend WithEvents MyNameEntryDialog As MyPaint.NameEntryDialog
    ''' <summary>
    ''' Declared WithEvents so LoadBitmap handles this loader's event. cmuItemLoad_Click assigns a
    ''' new instance each time, which moves the handler to it.
    ''' </summary>
    Friend WithEvents TreeView_Load As MyImageLoader.Loader

    Public Sub New()
        Me.InitializeComponent()
    End Sub 'New

    ''' <summary>
    ''' Prefix that SaveBimap puts in front of the typed name with no separator added.
    ''' </summary>
    Public Property MyPfad() As String
        Get
            Return m_Pfad
        End Get
        Set(ByVal value As String)
            m_Pfad = value
        End Set
    End Property

    ''' <summary>
    ''' Target of the plain Save command. LoadBitmap and SetImage set it, and the New command clears
    ''' it so the next Save asks for a name.
    ''' </summary>
    Public Property MyFile() As String
        Get
            Return m_File
        End Get
        Set(ByVal value As String)
            m_File = value
        End Set
    End Property

    Private Property MyStrength() As Integer
        Get
            Return m_staerke
        End Get
        Set(ByVal value As Integer)
            m_staerke = value
        End Set
    End Property

    Private Property MyColor() As Color
        Get
            Return m_Color
        End Get
        Set(ByVal value As Color)
            m_Color = value
        End Set
    End Property

    Public Property activeTool() As String
        Get
            Return m_activeTool
        End Get
        Set(ByVal value As String)
            m_activeTool = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set, together with MyFile, before the form loads for the file to be opened at
    ''' startup.
    ''' </summary>
    Public Property externBmp() As Boolean
        Get
            Return m_externBmp
        End Get
        Set(ByVal value As Boolean)
            m_externBmp = value
        End Set
    End Property

    Public Property Caption() As String
        Get
            Return m_caption
        End Get
        Set(ByVal value As String)
            m_caption = value
        End Set
    End Property

    ''' <summary>
    ''' Only stores the path. The file is read at Load, and only when externBmp is True.
    ''' </summary>
    Public Sub SetImage(ByVal AString As String)
        Me.MyFile = AString
    End Sub


    ''' <summary>
    ''' Puts the window into freehand pen mode and highlights black, the first width box and the
    ''' filled-rectangle box. The first width box matches the initial m_staerke of 2. It also
    ''' creates Stift, which the colour handlers need before their first click.
    ''' </summary>
    Private Sub StartApplication()
        m_Free = True
        m_Linie = False
        m_Reckt = False
        m_Circle = False
        m_Pen = True
        m_Brusch = False
        m_Eraser = False
        m_FillObj = False
        m_FullReckt = False
        m_FullCircle = False

        defaultColorPanel = pBlack
        pBlack.Location = New Point(pBlack.Location.X - 2, pBlack.Location.Y - 2)
        pBlack.Size = New Size(19, 19)
        MyColor = defaultColorPanel.BackColor

        defaultToolBox = pbLinie_1
        pbLinie_1.Location = New Point(pbLinie_1.Location.X - 2, pbLinie_1.Location.Y - 2)
        pbLinie_1.Size = New Size(19, 19)

        defaultFillBox = pbFullReckt
        pbFullReckt.Location = New Point(pbFullReckt.Location.X - 2, pbFullReckt.Location.Y - 2)
        pbFullReckt.Size = New Size(19, 19)

        ' A Pen built from a colour alone has width 1, so "Stift" strokes are one pixel wide
        ' whatever MyStrength is.
        Stift = New Pen(MyColor)
        Stift.Color = MyColor


        ' With m_Pen True, setControls hides every width and fill box.
        Me.setControls()
    End Sub 'StartApplication

    Private Sub frmDraw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.StartApplication()
        ' The blank bitmap is as large as drawWindow at load time. It is not assigned to
        ' drawWindow.Image here; it appears on the first mouse move.
        If Me.externBmp = False Then
            ' Erzeuge ein neues Bitmap der Größe der Picturebox...
            bmp = New Bitmap(drawWindow.Width, drawWindow.Height)
            g = Graphics.FromImage(bmp)
            '... und lösche die Zeichnungsoberfläche.
            g.Clear(drawWindow.BackColor)
        Else
            Me.LoadBitmap(Me.MyFile)
        End If
        Me.externBmp = False
    End Sub 'frmDraw_Load

    '*****************************************************
    '* Ereignishandler für das Zeichnen
    '***************** ************************************
    Private Sub pDraw_MouseDown(ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) Handles drawWindow.MouseDown

        ' Zeichnung startet!
        ' instantanen Schnapschuss machen und Startpositionen speichern
        m_Drawing = True

        ' Bitmap erzeugen und die Graphics ihm zuweisen.
        Me.SaveSnapshot()

        ' m_X1/m_Y1 und m_X2/m_Y2 alleine würden auch den Sprung des Pens von der
        ' letzten Zeichnung zur neuen beinhalten. Wir speichern deshalb zunächst 
        ' die Startposition darin.
        m_X1 = e.X
        ' The mouse button is not checked, so any button starts a stroke. Setting both pairs to
        ' the press point makes the first freehand segment start here rather than at the end of
        ' the previous stroke.
        m_Y1 = e.Y
        m_X2 = e.X
        m_Y2 = e.Y

    End Sub 'pDraw_MouseDown

    Private Sub pDraw_MouseMove(ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) Handles drawWindow.MouseMove

        ' A new brush on every move picks up the current colour, for the eraser the background.
        ' m_saved = True marks the sketch as changed; the save paths reset it to False.
        Pinsel = New SolidBrush(If(m_Eraser, drawWindow.BackColor, MyColor))
        ' Ungespeicherte Änderung merken, da sich in der Skizze etwas verändert
        m_saved = True
        ' Nur "real" zeichnen, wenn die linke Maustaste initiaL gedrückt wurde!
        If (Not m_Drawing) Then
            ' Without a pressed button nothing is drawn, but the brush above was still created and
            ' m_saved was still set.
            Return
        End If

        ' m_X2 und m_Y2 haben Gültigkeit über den Modul (bis zum MouseUp).
        m_X2 = e.X
        m_Y2 = e.Y

        Try
            ' Radierer
            If (m_Eraser = True) Then
                ' The eraser always uses width 5 and the drawing background, even when a colour
                ' panel is clicked while it is active.
                Call ZeichneLinie(g, Pinsel, 5, m_X1, m_Y1, m_X2, m_Y2)
                ' The eraser also has m_Free True, so the freehand block below runs next. Because
                ' the anchor has already moved, that block draws a zero-length polygon at the
                ' current point: for example, from (10,10) to (14,10) the eraser covers the
                ' segment, then ZeichneLinie draws from (14,10) to (14,10).
                m_X1 = m_X2
                m_Y1 = m_Y2
            End If

            ' nur Freihandzeichnung...
            If (m_Free = True) Then
                If (Me.activeTool = "Stift") Then
                    g.DrawLine(Stift, m_X1, m_Y1, m_X2, m_Y2)
                Else
                    Call ZeichneLinie(g, Pinsel, MyStrength, m_X1, m_Y1, m_X2, m_Y2)

                End If
                m_X1 = m_X2
                m_Y1 = m_Y2
            End If


            ' Bei Formen den gespeicherten Schnappschuss zurückzeichnen.
            If (m_Free = False) Then
                ' Restoring the mouse-down snapshot removes the preview from the last move, so
                ' after mouse up only the final shape remains in bmp.
                g.DrawImage(m_BufferBitmap, 0, 0)
            End If


            ' die Shape-Zeichnungen
            If (m_FillObj = True) Then
                If (m_FullReckt = True) Then
                    ' Min and Abs turn anchor and pointer into a top-left corner and a size.
                    ' Dragging from (50,40) to (20,10) fills 30x30 at (20,10).
                    g.FillRectangle(Pinsel, Math.Min(m_X1, m_X2), Math.Min(m_Y1, m_Y2), Math.Abs(m_X2 - m_X1), Math.Abs(m_Y2 - m_Y1))
                ElseIf (m_FullCircle = True) Then
                    ' Unlike the rectangle, the ellipse bounds start at the anchor and use signed
                    ' differences, so the width or height is negative when the pointer is left of
                    ' or above the anchor.
                    g.FillEllipse(Pinsel, m_X1, m_Y1, m_X2 - m_X1, m_Y2 - m_Y1)
                End If
            End If

            If (m_Linie = True) Then
                If (Me.activeTool = "Stift") Then
                    g.DrawLine(Stift, m_X1, m_Y1, m_X2, m_Y2)
                Else
                    Call ZeichneLinie(g, Pinsel, MyStrength, m_X1, m_Y1, m_X2, m_Y2)
                End If
            End If

            ' Outlines for rectangles and ellipses are drawn only when activeTool is "Stift". The
            ' toolbar always pairs these tools with "Stift". A rectangle spans from the nearer
            ' corner, so it is drawn whichever way the pointer moves from the anchor.
            If (m_Reckt = True) Then
                If (Me.activeTool = "Stift") Then
                    g.DrawRectangle(Stift, Math.Min(m_X1, m_X2), Math.Min(m_Y1, m_Y2), Math.Abs(m_X2 - m_X1), Math.Abs(m_Y2 - m_Y1))
                End If
            End If

            If (m_Circle = True) Then
                If (Me.activeTool = "Stift") Then
                    g.DrawEllipse(Stift, m_X1, m_Y1, m_X2 - m_X1, m_Y2 - m_Y1)
                End If
            End If

            ' Re-assigned on every move so the PictureBox shows the bitmap just drawn into.
            drawWindow.Image = bmp

        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try

        ' The brush is created anew on the next move, so disposing it here does not affect later
        ' strokes.
        Pinsel.Dispose()


    End Sub 'pDraw_MouseMove

    ''' <summary>
    ''' Draws nothing. The last mouse move has already left the final segment or shape in bmp; this
    ''' only ends the stroke.
    ''' </summary>
    Private Sub pDraw_MouseUp(ByVal sender As Object, _
       ByVal e As System.Windows.Forms.MouseEventArgs) Handles drawWindow.MouseUp
        ' Speichern des letzte Fadens (Linie)
        If (Not (m_Drawing)) Then
            Return
        End If
        m_X2 = e.X
        m_Y2 = e.Y
        ' Zeichnung wird beendet!
        m_Drawing = False

    End Sub 'pDraw_MouseUp

    '*****************************************************
    '* Methode für das Hantieren mit dem Bitmap
    '***************** ************************************
    Private Sub SaveSnapshot()
        ' A fresh bitmap of drawWindow's current size, filled with the background. bmp is copied
        ' over it only when a buffer already exists, so the very first snapshot stays
        ' background-only.
        new_Bitmap = New Bitmap(drawWindow.Size.Width, drawWindow.Size.Height)
        m_BufferGraphics = Graphics.FromImage(new_Bitmap)
        ' Clear buffer to background color
        m_BufferGraphics.Clear(drawWindow.BackColor)

        If (Not m_BufferBitmap Is Nothing) Then
            m_BufferGraphics.DrawImage(bmp, 0, 0)
        End If

        m_BufferBitmap = new_Bitmap

    End Sub 'SaveSnapshot

    ' Holt eine Bimaptdatei und zeigt es im Paint-Fenster an
    Private Sub LoadBitmap(ByVal AString As String) Handles TreeView_Load.LoadBitmap
        ' Raised by the loader window. Backslashes are turned into "/" as in the other file paths.
        ' After g is rebound to the new bmp, SaveSnapshot refreshes the buffer.
        Me.MyFile = AString
        Try
            ' The new bitmap takes the file's own size, which may differ from drawWindow's size
            ' and from the later snapshots.
            bmp = New Bitmap(Me.MyFile.Replace("\", "/"))
            g = Graphics.FromImage(bmp)
            drawWindow.Image = bmp
            Me.SaveSnapshot()
        Catch ex As Exception
        End Try
    End Sub

    ' zeichnet die Bitmaptdatei in ein Grafikobjekt
    Private Sub DrawForm(ByVal gr As System.Drawing.Graphics)
        ' Original-Bitmap auf "unser" Grfik-Objekt zeichnen
        ' damit ist eine Kopie hergestellt.
        If (Not m_BufferBitmap Is Nothing) Then
            gr.DrawImage(m_BufferBitmap, 0, 0)
        End If

    End Sub 'DrawForm

    Public Sub SaveBimap(ByVal AFileName As String)
        Dim message As String = "Eine Datei mit dem angegebenen Namen ist bereits vorhanden. Möchten sie die Datei ersetzen?"
        ' An empty name, as from an empty entry field, returns without saving and leaves m_saved
        ' unchanged.
        If AFileName = String.Empty Then Exit Sub
        ' MyPfad is concatenated directly with the name, so it must end with a path separator. For
        ' example, "\Skizzen\" and "a" give "\Skizzen\a.bmp".
        ' GDI+ ignores MONO_IOMAP, and Mono maps no relative path written with "\", so these paths
        ' take "/", which Windows reads as well.
        Dim file As String = (Me.MyPfad & AFileName & ".bmp").Replace("\", "/")
        ' A new file is written without asking; an existing one needs confirmation.
        If System.IO.File.Exists(file) = False Then
            bmp.Save(file, System.Drawing.Imaging.ImageFormat.Bmp)
            m_saved = False
        Else

            Dim result As DialogResult = MessageBox.Show(message, Me.Caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
            If result = DialogResult.Yes Then
                bmp.Save(file, System.Drawing.Imaging.ImageFormat.Bmp)
                m_saved = False
            Else
                ' Answering No reopens the name dialog, which calls this method again. This
                ' repeats until a free name is given, Yes is chosen, or the name is left empty.
                Me.cmuItemSaveAs_Click(Nothing, EventArgs.Empty)
            End If
        End If
    End Sub

    ' zeichnent viereckiges Polygon
    Private Sub ZeichneLinie(ByVal g As Graphics, _
        ByVal Fuellung As Brush, _
        ByVal staerke As Integer, _
        ByVal x1 As Integer, _
        ByVal y1 As Integer, _
        ByVal x2 As Integer, _
        ByVal y2 As Integer)

        ' Winkel der Geraden im Bogenmaß bestimmen.
        Dim phi As Double
        phi = Math.Atan2(y2 - y1, x2 - x1)

        ' Verschiebungen zum Verbinden der Geraden mit der neuen Linienbreite
        ' Positiver Betrag
        Dim t_b As Double = staerke / 2
        ' Verschiebung in x-Richtung
        Dim dx As Double = t_b * Math.Sin(phi)
        ' Verschiebung in y-Richtung
        Dim dy As Double = t_b * Math.Cos(phi)

        ' Die 4 Vertices unseres Polygons definieren und von der Geraden abziehen,
        ' bzw. addieren.
        Dim p(3) As Point
        p(0) = New Point
        p(1) = New Point
        p(2) = New Point
        p(3) = New Point

        p(0).X = CInt(x1 + dx) : p(0).Y = CInt(y1 - dy)
        p(1).X = CInt(x2 + dx) : p(1).Y = CInt(y2 - dy)
        p(2).X = CInt(x2 - dx) : p(2).Y = CInt(y2 + dy)
        p(3).X = CInt(x1 - dx) : p(3).Y = CInt(y1 + dy)

        ' Linie zeichnen
        g.FillPolygon(Fuellung, p)
    End Sub

    ''' <summary>
    ''' The dialog's result is not checked: whatever text the field holds when it closes is passed
    ''' on, and only an empty field skips the save.
    ''' </summary>
    Private Sub saveDialog()
        Dim entryDialog As New NameEntryDialog()

        NameEntryDialog.Saved = True
        entryDialog.ShowDialog()
        Me.SaveBimap(entryDialog.txtName.Text)

    End Sub

    '****************************************************************
    '*  ITEMS EVENTHANDLER  
    '***************************************************************
    Private Sub pointPanels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbLinie_1.Click, pbLinie_2.Click, pbLinie_3.Click, pbLinie_4.Click
        ' Das bisher aktive Rahmen zurückziehen...
        defaultToolBox.Location = New Point(defaultToolBox.Location.X + 2, defaultToolBox.Location.Y + 2)
        defaultToolBox.Size = New Size(15, 15)
        ' is ja das aktivierte ist...
        Dim pBox As PictureBox = CType(sender, PictureBox)
        ' sichtbar machen...
        pBox.Location = New Point(pBox.Location.X - 2, pBox.Location.Y - 2)
        pBox.Size = New Size(19, 19)
        ' und das dann als neues default festlegen.
        defaultToolBox = pBox
    End Sub


    ''' <summary>
    ''' Runs alongside pointPanels_Click for the same click: one moves the highlight, the other sets
    ''' the width. The four boxes map to widths 2, 3, 4 and 5.
    ''' </summary>
    Private Sub pbLinie_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbLinie_1.Click
        MyStrength = 2
    End Sub
    Private Sub pbLinie_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbLinie_2.Click
        MyStrength = 3
    End Sub
    Private Sub pbLinie_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbLinie_3.Click
        MyStrength = 4
    End Sub
    Private Sub pbLinie_4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbLinie_4.Click
        MyStrength = 5
    End Sub
    '****************************************************************
    '*  COLOR EVENTHANDLER  
    '***************************************************************
    Private Sub colorPanels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pBlack.Click, pWhite.Click, pBlue.Click, pRed.Click, pGreen.Click, pYellow.Click, pGray.Click, pBrown.Click

        ' Das bisher aktive Rahmen zurückziehen...
        defaultColorPanel.Location = New Point(defaultColorPanel.Location.X + 2, defaultColorPanel.Location.Y + 2)
        defaultColorPanel.Size = New Size(15, 15)
        ' is ja das aktivierte ist...
        Dim clrPanel As Panel = CType(sender, Panel)
        ' sichtbar machen...
        clrPanel.Location = New Point(clrPanel.Location.X - 2, clrPanel.Location.Y - 2)
        clrPanel.Size = New Size(19, 19)
        ' und das dann als neues default festlegen.
        defaultColorPanel = clrPanel


    End Sub

    ''' <summary>
    ''' Updates both MyColor, which the next mouse move's brush uses, and Stift, so pen and brush
    ''' strokes switch colour together.
    ''' </summary>
    Private Sub pBlack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pBlack.Click
        MyColor = Color.Black
        Stift.Color = Color.Black
    End Sub

    Private Sub pWhite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pWhite.Click
        MyColor = Color.White
        Stift.Color = Color.White

    End Sub

    Private Sub pBlue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pBlue.Click
        MyColor = Color.Blue
        Stift.Color = Color.Blue

    End Sub

    Private Sub pRed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pRed.Click
        MyColor = Color.Red
        Stift.Color = Color.Red

    End Sub

    Private Sub pGreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pGreen.Click
        MyColor = Color.Green
        Stift.Color = Color.Green

    End Sub

    Private Sub pYellow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pYellow.Click
        MyColor = Color.Yellow
        Stift.Color = Color.Yellow

    End Sub

    Private Sub pGray_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pGray.Click
        MyColor = Color.Gray
        Stift.Color = Color.Gray

    End Sub

    Private Sub pBrown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pBrown.Click
        MyColor = Color.Brown
        Stift.Color = Color.Brown

    End Sub

    '****************************************************************
    '*  FILL EVENTHANDLER  
    '***************************************************************

    Private Sub fillPanels_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbFullReckt.Click, pbFullCirkle.Click
        ' Das bisher aktive Rahmen zurückziehen...
        defaultFillBox.Location = New Point(defaultFillBox.Location.X + 2, defaultFillBox.Location.Y + 2)
        defaultFillBox.Size = New Size(15, 15)
        ' is ja das aktivierte ist...
        Dim fBox As PictureBox = CType(sender, PictureBox)
        ' sichtbar machen...
        fBox.Location = New Point(fBox.Location.X - 2, fBox.Location.Y - 2)
        fBox.Size = New Size(19, 19)
        ' und das dann als neues default festlegen.
        defaultFillBox = fBox
    End Sub

    ''' <summary>
    ''' Chooses the fill shape directly. Toolbar case 6 later restores it from defaultFillBox's
    ''' name, so the two must keep naming the same boxes.
    ''' </summary>
    Private Sub pBFullReckt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbFullReckt.Click
        m_FullReckt = True
        m_FullCircle = False

    End Sub

    Private Sub pBFullCircle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pbFullCirkle.Click
        m_FullReckt = False
        m_FullCircle = True

    End Sub
    ''' <summary>
    ''' Applies the current mode to the colour and the option boxes. Entering eraser mode sets
    ''' MyColor to the background, and every other mode restores it from the highlighted colour
    ''' panel's BackColor, which works only while each panel's BackColor matches the colour its
    ''' handler sets. The first True flag among pen, brush, eraser and fill decides the visibility
    ''' and returns.
    ''' </summary>
    Private Sub setControls()
        Try


            If (m_Eraser = True) Then
                MyColor = drawWindow.BackColor
            Else
                MyColor = defaultColorPanel.BackColor
            End If


            If m_Pen = True Then
                Me.pbLinie_1.Visible = False
                Me.pbLinie_2.Visible = False
                Me.pbLinie_3.Visible = False
                Me.pbLinie_4.Visible = False
                Me.pbFullReckt.Visible = False
                Me.pbFullCirkle.Visible = False
                Return
            End If

            If m_Brusch Then
                Me.pbLinie_1.Visible = True
                Me.pbLinie_2.Visible = True
                Me.pbLinie_3.Visible = True
                Me.pbLinie_4.Visible = True
                Me.pbFullReckt.Visible = False
                Me.pbFullCirkle.Visible = False
                Return
            End If

            If m_Eraser = True Then
                Me.pbLinie_1.Visible = False
                Me.pbLinie_2.Visible = False
                Me.pbLinie_3.Visible = False
                Me.pbLinie_4.Visible = False
                Me.pbFullReckt.Visible = False
                Me.pbFullCirkle.Visible = False
                Return
            End If

            ' Filled shapes show only the two fill boxes. Line, circle and rectangle also have
            ' m_Pen True, so they return in the first branch with every box hidden.
            If m_FillObj = True Then
                Me.pbLinie_1.Visible = False
                Me.pbLinie_2.Visible = False
                Me.pbLinie_3.Visible = False
                Me.pbLinie_4.Visible = False
                Me.pbFullReckt.Visible = True
                Me.pbFullCirkle.Visible = True
            End If

        Catch ex As Exception

        End Try

    End Sub
    Private Sub cmuItemSav_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmuItemSave.Click
        ' Parsed as (MyFile = String.Empty) = False, that is, a file name is known. The existing
        ' file is then overwritten without asking.
        If Me.MyFile = String.Empty = False Then
            bmp.Save(Me.MyFile.Replace("\", "/"), System.Drawing.Imaging.ImageFormat.Bmp)
            m_saved = False
        Else
            MessageBox.Show("Es wurde noch kein Dateiname angegeben", Me.Caption, MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            Me.cmuItemSaveAs_Click(Nothing, EventArgs.Empty)
        End If
    End Sub

    Private Sub cmuItemSaveAs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmuItemSaveAs.Click
        saveDialog()
    End Sub
    Private Sub cmuItemLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmuItemLoad.Click
        ' A new loader each time. Setting the WithEvents field attaches LoadBitmap to it, and
        ' m_LoadBitmap is set before SetItems runs.
        Me.TreeView_Load = New MyImageLoader.Loader
        Me.TreeView_Load.m_LoadBitmap = True
        Me.TreeView_Load.SetItems()
        MyImageLoader.Loader.m_LoadText = "Laden"
        MyImageLoader.Loader.m_CloseText = "Schließen"
        Me.TreeView_Load.Show()
    End Sub

    Private Sub cmuItemNew_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmuItemNew.Click
        ' Alte Zeichnung löschen...
        g.Clear(drawWindow.BackColor)
        Me.MyFile = String.Empty
        drawWindow.Image = bmp
    End Sub

    ''' <summary>
    ''' Like the New command but keeps MyFile, so Save still overwrites the same file.
    ''' </summary>
    Private Sub cmuItemClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmuItemClear.Click
        g.Clear(drawWindow.BackColor)
        drawWindow.Image = bmp
    End Sub

    '****************************************************************
    '*  TOOL EVENTHANDLER  
    '***************************************************************
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' The button is identified by its ImageIndex, so reordering the toolbar images changes
        ' which tool each button selects.
        Select Case e.Button.ImageIndex
            Case 0
                ' Zeichenobjekt: Stift, Freihand
                m_Free = True
                m_Pen = True
                m_Brusch = False
                m_FillObj = False
                m_Eraser = False
                m_Linie = False
                m_Circle = False
                m_Reckt = False
                m_FullReckt = False
                m_FullCircle = False

                Me.activeTool = "Stift"
            Case 1
                ' Zeichenobjekt: Pinsel, Freihand
                m_Free = True
                m_Pen = False
                m_Brusch = True
                m_FillObj = False
                m_Eraser = False
                m_Linie = False
                m_Reckt = False
                m_Circle = False
                m_FullReckt = False
                m_FullCircle = False

                Me.activeTool = "Pinsel"
            Case 2
                ' Eraser, Freihand
                m_Free = True
                m_Pen = False
                m_Brusch = False
                m_FillObj = False
                m_Eraser = True
                m_Linie = False
                m_Reckt = False
                m_Circle = False
                m_FullReckt = False
                m_FullCircle = False
                ' The eraser always starts at width 5 and runs as "Pinsel", so the polygon path in
                ' MouseMove erases with that width.
                MyStrength() = 5
                Me.activeTool = "Pinsel"
            Case 3
                ' Gerade, (nicht Freihand)
                m_Free = False
                m_Pen = True
                m_Brusch = False
                m_FillObj = False
                m_Eraser = False
                m_Linie = True
                m_Reckt = False
                m_Circle = False
                m_FullReckt = False
                m_FullCircle = False
                Me.activeTool = "Stift"
            Case 4
                ' Circle, (nicht Freihand)
                m_Free = False
                m_Pen = True
                m_Brusch = False
                m_FillObj = False
                m_Eraser = False
                m_Linie = False
                m_Reckt = False
                m_Circle = True
                m_FullReckt = False
                m_FullCircle = False

                Me.activeTool = "Stift"
            Case 5
                ' Reckt, (nicht Freihand)
                m_Free = False
                m_Pen = True
                m_Brusch = False
                m_FillObj = False
                m_Eraser = False
                m_Linie = False
                m_Reckt = True
                m_Circle = False
                m_FullReckt = False
                m_FullCircle = False

                Me.activeTool = "Stift"
            Case 6
                ' Gefüllte Zeichenobjekte

                m_Free = False
                m_Pen = False
                m_Brusch = False
                m_FillObj = True
                m_Eraser = False
                m_Linie = False
                m_Reckt = False
                m_Circle = False
                m_FullReckt = False
                m_FullCircle = False

                ' Restores the fill shape last highlighted in the fill box group, so returning to
                ' filled shapes keeps the previous choice.
                If defaultFillBox.Name = "pbFullReckt" Then
                    m_FullReckt = True
                    m_FullCircle = False
                ElseIf defaultFillBox.Name = "pbFullCirkle" Then
                    m_FullReckt = False
                    m_FullCircle = True
                End If
                Me.activeTool = "Pinsel"
            Case 7
                ' ContextMenu zum Speichern anzeigen.
                Dim pt As Point
                ' The save menu opens at a fixed client point, (70,200), of the form, not at the
                ' button.
                pt.X = 70
                pt.Y = 200
                ContextMenu1.Show(Me, pt)
            Case 8
                ' When there are unsaved changes, Yes opens the name dialog and then closes,
                ' whether or not a file was written. No and the no-changes case close at once.
                If m_saved = True Then
                    Dim message As String = "Die Skizze wurde noch nicht gespeichert, soll sie gespeichert werden?"
                    Dim result As DialogResult = MessageBox.Show(message, Me.Caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                    If result = DialogResult.Yes Then
                        Me.cmuItemSaveAs_Click(Nothing, EventArgs.Empty)
                        Me.Close()
                    Else
                        Me.Close()
                    End If
                Else
                    Me.Close()
                End If
        End Select

        ' Runs after every case, including the menu and close buttons, so the visible boxes and
        ' MyColor are reapplied from the current flags.
        setControls()
    End Sub

    ' für universeles Reagieren auf eine Arrowtaste hier nur vorab reingeschrieben
    Private Sub Paint_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Up Then

        End If
        If e.KeyCode = Keys.Down Then

        End If
        If e.KeyCode = Keys.Left Then

        End If
        If e.KeyCode = Keys.Right Then

        End If
        If e.KeyCode = Keys.Enter Then

        End If
    End Sub

End Class
