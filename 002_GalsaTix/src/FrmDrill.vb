' A Windows form that lists the drill folders of the current project, lets the user add, delete,
' clone, rename or import pictures into one, and moves on to the next form or back to the previous
' one. GetDrills reads the subfolders of RootFolder\ProjektFolder into the list and sets the drill
' flag on the globals object. setControls then enables the buttons and menu items from the project
' and drill flags. The chosen name goes into shared clsGlobals fields before each hand-off.
' InitFrm must run before GetDrills, since message texts and captions come from the resource rows
' it stores.
Imports System.IO
Public Class FrmDrill
    ''' <summary>
    ''' Full paths of the drill folders, sorted; the list shows only their last segment.
    ''' </summary>
    Dim m_dirs As String() 'verzeichnis array projekte
    ''' <summary>
    ''' Reused as the loop variable in GetDrills, so after a load it holds the last path read.
    ''' </summary>
    Dim m_dir As String = "" 'verzeichnis Projekt - jew. Projekt
    Private m_globals As clsGlobals
    Private m_Bohrung As clsBohrung
    Private m_xmlressources As clsXmlRessources
    Private m_Next As FrmGenerals
    Private m_Prev As FrmProjekt
    ''' <summary>
    ''' Index of the selected drill at delete time, passed to locationDel.
    ''' </summary>
    Private Counter As Integer
    Private MsgCaption As String
    Private m_LoadFile As Boolean

#Region " PUBLIC FUNCTIONS"
    Public Sub New(ByVal globals As clsGlobals, ByVal Bohrung As clsBohrung)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.BackColor = System.Drawing.Color.FromArgb(76, 124, 197)
        Me.lblBohrung.BackColor = Me.BackColor

        m_globals = globals
        m_Bohrung = Bohrung
        m_LoadFile = False ' Standard laden von xml Def-Datei
    End Sub

    Public Sub InitFrm(ByVal NextForm As Form, ByVal PrevForm As Form, ByVal xmlressources As clsXmlRessources)
        m_Next = CType(NextForm, FrmGenerals)
        m_Prev = CType(PrevForm, FrmProjekt)
        m_xmlressources = xmlressources

        ' Texts come from two resource rows; the keys read here must match those rows.
        MsgCaption = CStr(m_xmlressources.m_C_Row.Item("MsgCaption"))
        Me.Text = CStr(m_xmlressources.m_D_Row.Item("Caption"))
        Me.mnuIClone.Text = CStr(m_xmlressources.m_D_Row.Item("mnuIClone"))
        Me.mnuIRename.Text = CStr(m_xmlressources.m_D_Row.Item("mnuIReneme"))
    End Sub

    Public Sub GetDrills()
        Dim strException As Exception

        Me.lstBohrung.Items.Clear()
        Try
            ' A missing or invalid project path throws here, so the catch runs before
            ' is_Drill_available is assigned and the flag keeps its previous value.
            m_dirs = Directory.GetDirectories(clsGlobals.RootFolder & "\" & clsGlobals.ProjektFolder)
            ' The default string comparison sorts "B2", "B10", "B1" into "B1", "B10", "B2", not
            ' numeric order.
            Array.Sort(m_dirs)

            If m_dirs.Length > 0 Then
                m_globals.is_Drill_available = True
            Else
                m_globals.is_Drill_available = False
            End If
            ' Path.GetFileName keeps only the folder name, e.g. "C:\Root\P1\B1" becomes "B1".
            For Each m_dir In m_dirs
                Me.lstBohrung.Items.Add(Path.GetFileName(m_dir))
            Next
            If Me.lstBohrung.Items.Count > 0 Then
                ' Selecting the first entry raises SelectedIndexChanged, and DrillFolder is set so
                ' a later action without a user click acts on that first drill.
                Me.lstBohrung.SelectedIndex = 0
                clsGlobals.DrillFolder = CStr(Me.lstBohrung.SelectedItem)
                Me.lblBohrung.Text = clsGlobals.ProjektFolder & " / " & clsGlobals.DrillFolder
            Else
                Me.lblBohrung.Text = CStr(m_xmlressources.m_D_Row.Item("Msg2"))
            End If
        Catch strException

            Message("Fehler beim Lesen der Bohrungsliste," & vbCrLf & _
                    "eventuell ist der gewählte Pfad nicht mehr gültig")
            Me.lblBohrung.Text = CStr(m_xmlressources.m_D_Row.Item("Msg2"))

        End Try
        ' Runs on success and on failure, so buttons always follow the flags as they now stand.
        setControls()
    End Sub
    Public Sub Activated_Form(ByVal AValue As String, ByVal AIndex As Integer)
        ' Reloads the list from disk before restoring the selection.
        GetDrills()
        If Me.lstBohrung.Items.Count > 0 Then
            If AValue <> "" Then
                Me.lstBohrung.SelectedItem = AValue
            Else
                ' AIndex is taken as one-based: AIndex 3 selects index 2, and 0 or 1 select the
                ' first entry; AIndex must not exceed Items.Count.
                If AIndex > 1 Then
                    Me.lstBohrung.SelectedIndex = AIndex - 1
                Else
                    Me.lstBohrung.SelectedIndex = 0
                End If
            End If
        End If
        ' Also hides and resets the progress display.
        setControls()

    End Sub

    Public Sub InitEvents(ByVal AEventSource As Object) 'von aufrufender Form
        ' The cast fails for any source that is not a clsEvents; assigning the WithEvents field
        ' attaches the handler below.
        m_Events = CType(AEventSource, clsEvents)
    End Sub

#Region " EVENTS"
    Private WithEvents m_Events As clsEvents
    Private Sub m_Events_OnProgess(ByVal AString As String) Handles m_Events.OnProgressDrill
        Me.lblProgress.Visible = True
        Me.lblProgress.Text = AString + " " + m_xmlressources.m_D_Row.Item("Msg1")

        Try
            ' The bar counts 0 to 20, then its maximum becomes 40 and it keeps counting; past the
            ' maximum, the Value setter throws, and the catch shows the error.
            If Me.ProgressBar1.Value < 20 Then
                Me.ProgressBar1.Value += 1
            Else
                Me.ProgressBar1.Maximum = 40
                Me.ProgressBar1.Value += 1
            End If
        Catch strException As Exception
            MessageBox.Show("Dateifehler: " & strException.Message)
        End Try
    End Sub
#End Region

#End Region

#Region "PRIVATE FUNCTIONS"

    Dim WithEvents imageLoader As MyImageLoader.Loader

    Private Sub ImportImage(ByVal AString As String) Handles imageLoader.LoadFoto
        Dim newpath As String
        Dim oldpath As String
        oldpath = AString
        ' Pictures land in the GraphFolder under the active drill folder.
        newpath = clsGlobals.activeDrillFolder & "\" & clsGlobals.GraphFolder
        ' The name is cut at the last separator, kept in front: "\Storage Card\a.jpg" appends "\a.jpg"
        ' to the graphics folder, and "/srv/a.jpg" (as paths read under Mono) "/a.jpg".
        newpath = newpath & oldpath.Substring(oldpath.LastIndexOfAny({"\"c, "/"c}))
        Try
            ' An existing file of the same name is overwritten. A failed copy shows a message.
            File.Copy(oldpath, newpath, True)
        Catch e As Exception
            MessageBox.Show("Dateifehler: " & e.Message)
        End Try
    End Sub

#Region "FRM CONTROLS"
    Private Sub btnFrmPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFrmPrev.Click
        ' The previous form reloads and reselects the current project by name.
        m_Prev.Activated_Form(clsGlobals.ProjektFolder, 0)
        m_Prev.Show()
        Me.Hide()
    End Sub

    Private Sub btnFrmNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFrmNext.Click
        If Me.lstBohrung.Items.Count > 0 Then
            ' The selected name serves as both drill folder and drill file; an empty list clears
            ' both.
            clsGlobals.DrillFolder = CStr(Me.lstBohrung.SelectedItem)
            clsGlobals.DrillFile = CStr(Me.lstBohrung.SelectedItem)
        Else
            clsGlobals.DrillFolder = String.Empty
            clsGlobals.DrillFile = String.Empty
        End If

        ' Controls are switched off while InitData runs. The bar is reset to 0 so progress events
        ' raised meanwhile start from zero.
        modFrmControls1.SwitchControls(Me, False)
        Me.ProgressBar1.Value = 0

        Me.lblProgress.Enabled = True
        Me.ProgressBar1.Enabled = True
        Me.lblProgress.Visible = True
        Me.ProgressBar1.Visible = True
        m_Next.InitData()
        modFrmControls1.SwitchControls(Me, True)

        Me.lblProgress.Visible = False
        Me.ProgressBar1.Visible = False

        m_Next.Show()
        Me.Hide()
    End Sub
    Private Sub btnLocationAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLocationAdd.Click
        ' Delete is enabled first, then setControls recomputes every button from the flags.
        Me.btnLocationDel.Enabled = True
        m_globals.locationAdd(Me)
        setControls()
    End Sub

    Private Sub btnLocationDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLocationDel.Click
        Counter = Me.lstBohrung.SelectedIndex
        ' -1 means nothing is selected, so no delete is attempted.
        If Counter > -1 Then
            clsGlobals.DrillFolder = CStr(Me.lstBohrung.SelectedItem)
            m_globals.locationDel(Me, Counter)
        End If
    End Sub
    Private Sub lstBohrung_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBohrung.SelectedIndexChanged
        ' Shows "project / drill" for the current selection.
        Me.lblBohrung.Text = clsGlobals.ProjektFolder + " / " + Me.lstBohrung.SelectedItem
    End Sub

    Private Sub setControls()
        Me.lblProgress.Text = String.Empty
        Me.ProgressBar1.Value = 0

        Me.lblProgress.Visible = False
        Me.ProgressBar1.Visible = False

        ' With no project, nothing can be added. With a project but no drills, only Add is
        ' enabled. With both, every action is enabled.
        If Not m_globals.is_Projekt_available Then
            Me.btnLocationAdd.Enabled = False
            Me.btnLocationDel.Enabled = False
            Me.mnuIClone.Enabled = False
            Me.mnuIRename.Enabled = False
            Me.mnuIDokuments.Enabled = False
        ElseIf m_globals.is_Projekt_available And Not m_globals.is_Drill_available Then
            Me.btnLocationAdd.Enabled = True
            Me.btnLocationDel.Enabled = False
            Me.mnuIClone.Enabled = False
            Me.mnuIRename.Enabled = False
            Me.mnuIDokuments.Enabled = False
        ElseIf m_globals.is_Projekt_available And m_globals.is_Drill_available Then
            Me.btnLocationAdd.Enabled = True
            Me.btnLocationDel.Enabled = True
            Me.mnuIClone.Enabled = True
            Me.mnuIRename.Enabled = True
            Me.mnuIDokuments.Enabled = True
            Me.mnuIDokuments.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Information box captioned with MsgCaption from InitFrm.
    ''' </summary>
    Private Sub Message(ByVal AMessage As String)
        MessageBox.Show(AMessage, MsgCaption, _
                        MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)

    End Sub

    Private Sub mnuIDupl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIClone.Click
        ' DrillFolder is set first so CloneLocation works on the selected drill.
        clsGlobals.DrillFolder = CStr(Me.lstBohrung.SelectedItem)
        m_globals.CloneLocation(Me)
    End Sub

    Private Sub mnuIRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuIRename.Click
        ' DrillFolder is set first so RenameLocation works on the selected drill.
        clsGlobals.DrillFolder = CStr(Me.lstBohrung.SelectedItem)
        m_globals.RenameLocation(Me)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Shows the current time of day on each tick.
        Me.lblTime.Text = CStr(TimeOfDay)
    End Sub

    Private Sub mnuDokumente_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDokumente_Import.Click
        clsGlobals.DrillFolder = CStr(Me.lstBohrung.SelectedItem)
        ' A new loader is made on each import; assigning it to the WithEvents field routes its
        ' LoadFoto event to ImportImage.
        Me.imageLoader = New MyImageLoader.Loader
        Me.imageLoader.m_LoadFoto = True
        Me.imageLoader.SetItems()
        ' Button texts and the root node are shared settings of the Loader class, not of this
        ' instance.
        MyImageLoader.Loader.itemLoadText = "Importieren"
        MyImageLoader.Loader.itemCloseText = "Schließen"
        MyImageLoader.Loader.MyRootNode = "\"
        Me.imageLoader.Show()
    End Sub

#End Region

#End Region

End Class
