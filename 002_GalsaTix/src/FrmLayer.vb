''' <summary>
''' Edits the layer records of one clsBohrung, one layer at a time. Each layer is a list of 13
''' strings: two depths and eleven text fields. The list index is m_ActiveLayer. Setup runs in a
''' fixed order: the constructor, then InitFrm (resources, nine lookup tables, neighbour forms),
''' then InitData each time the form is entered. Any action that leaves the shown layer (add, clone,
''' layer navigation, form navigation) first runs CheckDataFromForm and then GetDataFromForm to
''' write the boxes back. FillControls does the reverse, and SetControls recomputes which buttons
''' are usable. The lookup buttons hand one clsWB table and one target text box to the shared search
''' form.
''' </summary>
Public Class FrmLayer

#Region "Feldvariablen / Eigenschaften"

    Private m_globals As clsGlobals
    ''' <summary>
    ''' Supplies m_Layers, the collection this form reads and rewrites, and writeDataToXml, which
    ''' every save path here calls.
    ''' </summary>
    Private m_Bohrung As clsBohrung

    Private m_xmlresources As clsXmlRessources
    Private WithEvents m_Events As clsEvents
    Private m_Next As FrmSample
    Private m_Prev As FrmGenerals
    Private m_Search As FrmSearch
    Private m_Main As FrmMain

    ''' <summary>
    ''' One lookup per XML file in clsGlobals.SysFolder, created and loaded in InitFrm; each one
    ''' feeds the search form for exactly one of the nine lookup-backed text boxes.
    ''' </summary>
    Public m_wbSGBOGRP As clsWB
    Public m_wbSGBSBG As clsWB
    Public m_wbSGBSBV As clsWB
    Public m_wbSGFARBE As clsWB
    Public m_wbSGGENES As clsWB
    Public m_wbSGKALK As clsWB
    Public m_wbSGPETRO As clsWB
    Public m_wbSGSTRAT As clsWB
    Public m_wbSGZUSA As clsWB

    Private m_NumValue As clsNumValueInput
    ''' <summary>
    ''' Zero-based index of the shown layer; the label adds one to it. It stays 0 when the list is
    ''' empty, and SetControls reads index 0 with count 0 as the no-layer state.
    ''' </summary>
    Public m_ActiveLayer As Integer
    Private m_activeLayerObj As clsLayer
    Private FrmCaption As String
    Private MsgCaption As String
    Private compcount As Integer
    ''' <summary>
    ''' Holds the last layer's depth-to across clearControls in the add handler, so the new layer's
    ''' depth-from can start there; it is emptied right after use.
    ''' </summary>
    Private tempDepht As String

    ''' <summary>
    ''' True while correction mode lets the nine lookup-backed boxes be typed into directly;
    ''' SetControls resets it to False on every call.
    ''' </summary>
    Private m_korr As Boolean = False

#End Region


#Region "Constructor/Init"

    ''' <summary>
    ''' Only stores the shared objects and blanks the menu texts. Resources, lookups and neighbour
    ''' forms arrive in InitFrm, so InitFrm must run before InitData or any handler.
    ''' </summary>
    Public Sub New(ByVal bohrung As clsBohrung, ByVal globals As clsGlobals, events As clsEvents)

        Me.InitializeComponent()

        MenuItem1.Text = String.Empty
        MenuItem2.Text = String.Empty
        MenuItem3.Text = String.Empty

        Me.m_Bohrung = bohrung
        Me.m_globals = globals
        Me.m_Events = events


    End Sub

    ''' <summary>
    ''' The neighbour forms are assigned to typed fields, so NextForm must be a FrmSample, PrevForm
    ''' a FrmGenerals and SearchForm a FrmSearch, or the assignment fails at run time.
    ''' </summary>
    Public Sub InitFrm(ByVal NextForm As Form, ByVal PrevForm As Form, SearchForm As Form, ByVal xmlresources As clsXmlRessources)
        Me.m_xmlresources = xmlresources

        Me.Panel1.BackColor = Me.BackColor
        Me.Panel2.BackColor = Me.BackColor
        Me.Panel3.BackColor = Me.BackColor
        Me.Panel5.BackColor = Me.BackColor

        FrmCaption = m_xmlresources.m_L_Row("Caption")
        MsgCaption = m_xmlresources.m_C_Row("MsgCaption")
        Me.m_Next = NextForm
        Me.m_Prev = PrevForm
        Me.m_Search = SearchForm

        Me.m_NumValue = New clsNumValueInput()

        Me.m_wbSGBOGRP = New clsWB(Me.m_Events, Me.m_globals)
        Me.m_wbSGBSBG = New clsWB(Me.m_Events, Me.m_globals)
        Me.m_wbSGBSBV = New clsWB(Me.m_Events, Me.m_globals)
        Me.m_wbSGFARBE = New clsWB(Me.m_Events, Me.m_globals)
        Me.m_wbSGZUSA = New clsWB(Me.m_Events, Me.m_globals)
        Me.m_wbSGGENES = New clsWB(Me.m_Events, Me.m_globals)
        Me.m_wbSGKALK = New clsWB(Me.m_Events, Me.m_globals)
        Me.m_wbSGPETRO = New clsWB(Me.m_Events, Me.m_globals)
        Me.m_wbSGSTRAT = New clsWB(Me.m_Events, Me.m_globals)
        ' The progress range is set first; then each lookup file is loaded in turn and followed by
        ' one ProgressTask and one TextChanged carrying that file's name, so a listener can show
        ' which file is loading.
        m_Events.SetRange(0, 10)
        Me.m_wbSGBOGRP.initWb(clsGlobals.SysFolder & "SGBOGRP.XML")
        m_Events.ProgressTask()
        m_Events.TextChanged("SGBOGRP.XML")
        Me.m_wbSGBSBG.initWb(clsGlobals.SysFolder & "SGBSBG.XML")
        m_Events.ProgressTask()
        m_Events.TextChanged("SGBSBG.XML")
        Me.m_wbSGBSBV.initWb(clsGlobals.SysFolder & "SGBSBV.XML")
        m_Events.ProgressTask()
        m_Events.TextChanged("SGBSBV.XML")
        Me.m_wbSGFARBE.initWb(clsGlobals.SysFolder & "SGFARBE.XML")
        m_Events.ProgressTask()
        m_Events.TextChanged("SGFARBE.XML")
        Me.m_wbSGZUSA.initWb(clsGlobals.SysFolder & "SGZUSA.XML")
        m_Events.ProgressTask()
        m_Events.TextChanged("SGZUSA.XML")
        Me.m_wbSGGENES.initWb(clsGlobals.SysFolder & "SGGENES.xml")
        m_Events.ProgressTask()
        m_Events.TextChanged("SGGENES.xml")
        Me.m_wbSGKALK.initWb(clsGlobals.SysFolder & "SGKALK.xml")
        m_Events.ProgressTask()
        m_Events.TextChanged("SGKALK.xml")
        Me.m_wbSGPETRO.initWb(clsGlobals.SysFolder & "SGPETRO.xml")
        m_Events.ProgressTask()
        m_Events.TextChanged("SGPETRO.xml")
        Me.m_wbSGSTRAT.initWb(clsGlobals.SysFolder & "SGSTRAT.xml")
        m_Events.ProgressTask()
        m_Events.TextChanged("SGSTRAT.xml")

        Me.Text = FrmCaption

        With Me.m_xmlresources
            lbl1.Text = .m_L_Row("lbl1")
            lbl2.Text = .m_L_Row("lbl2")
            lbl3.Text = .m_L_Row("lbl3")
            lbl4.Text = .m_L_Row("lbl4")
            lbl5.Text = .m_L_Row("lbl5")
            lbl6.Text = .m_L_Row("lbl6")
            lbl7.Text = .m_L_Row("lbl7")
            lbl8.Text = .m_L_Row("lbl8")
            lbl9.Text = .m_L_Row("lbl9")
            lbl10.Text = .m_L_Row("lbl10")
            lbl11.Text = .m_L_Row("lbl11")
            lbl12.Text = .m_L_Row("lbl12")
            lbl13.Text = .m_L_Row("lbl13")

            MenuItem1.Text = .m_L_Row("mnu1")
            MenuItem2.Text = .m_L_Row("mnu2")
            MenuItem3.Text = .m_L_Row("mnu3")

            btnBohrlochAdd.Text = .m_L_Row("btnAdd")
            btnBohrlochKill.Text = .m_L_Row("btnKill")
            btnClone.Text = .m_L_Row("btnClone")
            btnKorrektur.Text = .m_L_Row("btnKorr")


        End With

    End Sub

    ''' <summary>
    ''' Always starts on panel 1 with cleared boxes. With layers present it shows index 0. With none
    ''' it keeps index 0 and shows the generic lblLayer text, which SetControls then treats as the
    ''' empty state.
    ''' </summary>
    Public Sub InitData()
        NavigatePanel(1)
        clearControls()
        If m_Bohrung.m_Layers.GetCount > 0 Then
            m_ActiveLayer = 0
            FillControls(m_ActiveLayer)
            lblLayer.Text = GetLabelLayerText()
        Else
            m_ActiveLayer = 0
            lblLayer.Text = m_xmlresources.m_L_Row("lblLayer")
        End If
        SetControls()
    End Sub

    ''' <summary>
    ''' For m_ActiveLayer 0 this gives the drill file name, " / ", the resource word for "Layer",
    ''' and " 1".
    ''' </summary>
    Private Function GetLabelLayerText() As Object
        Return clsGlobals.DrillFile + " / " + m_xmlresources.m_B_Row("Layer") + " " + (m_ActiveLayer + 1).ToString
    End Function

#End Region


#Region "Standard EventedVariablen"

    ''' <summary>
    ''' Switches to panel 1 first, because the depth boxes that the validation may focus are on that
    ''' panel.
    ''' </summary>
    Private Sub btnBohrlochAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBohrlochAdd.Click

        NavigatePanel(1)


        ' The current layer is validated and saved only when one exists; an invalid layer cancels
        ' the add, so no new layer is created.
        If m_Bohrung.m_Layers.GetCount > 0 Then
            If CheckDataFromForm() = False Then
                Exit Sub
            End If
            GetDataFromForm()
        End If

        Dim neueBohrung As clsLayer
        ' The last layer's element 1 (its depth-to) is read before the new layer is appended. For
        ' example, a last layer ending at "4,50" makes the new layer start at "4,50".
        If m_Bohrung.m_Layers.GetCount > 0 Then
            Dim HeighestIndex As Integer = m_Bohrung.m_Layers.GetCount - 1
            tempDepht = m_Bohrung.m_Layers.GetLayer(HeighestIndex).m_arrlayer(1)
        End If
        clearControls()
        neueBohrung = New clsLayer()
        Me.m_Bohrung.m_Layers.Addlayer(neueBohrung)
        ' With no earlier layers tempDepht is already empty here, because it is cleared after
        ' every add.
        txtDepthFrom.Text = Me.tempDepht
        Me.tempDepht = String.Empty
        ' The new layer is always the last index, so this equals count minus one after Addlayer.
        m_ActiveLayer = Me.m_Bohrung.m_Layers.GetCount - 1
        lblLayer.Text = GetLabelLayerText()
        SetControls()
        txtDepthFrom.Focus()

        InputPanel1.Enabled = True
    End Sub

    Private Sub btnBohrlochKill_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBohrlochKill.Click
        Dim result As DialogResult
        Dim msgkill As String = m_xmlresources.m_B_Row("Layer") + " " + (Me.m_ActiveLayer + 1).ToString + " " + m_xmlresources.m_L_Row("Msg9")
        ' This integer is cast to MessageBoxButtons below; only a DialogResult.Yes answer leads to
        ' the delete.
        Dim YesNo As Integer = 4

        result = MessageBox.Show(msgkill, MsgCaption, CType(YesNo, MessageBoxButtons), MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

        If result = DialogResult.Yes Then
            If m_Bohrung.m_Layers.GetCount > 0 Then
                Me.m_Bohrung.m_Layers.DelLayer(Me.m_ActiveLayer)
                ' After deleting, the index steps back one unless it is already 0. For example,
                ' deleting layer index 2 of 3 shows index 1, while deleting index 0 shows whatever
                ' layer the collection now holds at 0.
                If Me.m_ActiveLayer > 0 Then
                    Me.m_ActiveLayer = Me.m_ActiveLayer - 1
                End If

                FillControls(Me.m_ActiveLayer)
                lblLayer.Text = GetLabelLayerText()
            End If
            ' When the last remaining layer is gone, the boxes are cleared and the generic label
            ' returns, matching the state InitData sets for an empty list.
            If Me.m_Bohrung.m_Layers.GetCount = 0 Then
                clearControls()
                MessageBox.Show(m_xmlresources.m_L_Row("Msg3"), MsgCaption, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                lblLayer.Text = m_xmlresources.m_L_Row("lblLayer")
            End If
        End If
        ' The data is written to XML after the dialog whatever the answer was, and SetControls
        ' then re-evaluates the buttons for the new count.
        m_Bohrung.writeDataToXml()
        SetControls()

    End Sub

    ''' <summary>
    ''' Saves the shown layer first, so the snapshot taken below reflects what is on screen.
    ''' </summary>
    Private Sub btnClone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClone.Click
        If m_Bohrung.m_Layers.GetCount > 0 Then
            If CheckDataFromForm() = False Then
                Exit Sub
            End If
            GetDataFromForm()
        End If

        Dim neueBohrung As clsLayer
        neueBohrung = New clsLayer()
        ' The new layer is built from the active layer's m_arrlayercopy, entry by entry, after
        ' MakeCopyFromLayer refreshes that snapshot.
        Me.m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).MakeCopyFromLayer()
        Dim i As Integer
        For i = 0 To Me.m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayercopy.Count - 1
            neueBohrung.m_arrlayer.Add(Me.m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayercopy(i))
        Next
        ' Both depths of the clone are reset to "0,00" while all eleven text fields are kept, so
        ' the user must enter the clone's own depth range before it passes CheckDataFromForm.
        neueBohrung.m_arrlayer(0) = "0,00"
        neueBohrung.m_arrlayer(1) = "0,00"
        Me.m_Bohrung.m_Layers.Addlayer(neueBohrung)

        ' The clone is appended at the end and becomes the shown layer; FillControls also takes a
        ' fresh snapshot of it.
        Me.m_ActiveLayer = Me.m_Bohrung.m_Layers.GetCount - 1
        lblLayer.Text = GetLabelLayerText()
        FillControls(Me.m_ActiveLayer)

        txtDepthFrom.Focus()
        InputPanel1.Enabled = True
        txtDepthFrom.SelectAll()
    End Sub


    ''' <summary>
    ''' Flips m_korr and applies it to the boxes; any later SetControls call turns correction mode
    ''' off again.
    ''' </summary>
    Private Sub btnKorrektur_1Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnKorrektur.Click
        If m_korr = False Then
            m_korr = True
        ElseIf m_korr = True Then
            m_korr = False
        End If

        enableKorrektur()
    End Sub
    ''' <summary>
    ''' Only the nine boxes that also have a lookup button are toggled; the depths, txtERGAENZUNG
    ''' and txtBEMERKG stay as they are. A red button shows that correction mode is on.
    ''' </summary>
    Private Sub enableKorrektur()
        If m_korr = False Then

            txtPETRO.ReadOnly = True
            txtUEBLBENN.ReadOnly = True
            txtGEOBENN.ReadOnly = True
            txtFARBE.ReadOnly = True
            txtZUSATZ.ReadOnly = True
            txtBOHRGUT.ReadOnly = True
            txtBOHRVRG.ReadOnly = True
            txtGRUPPE.ReadOnly = True
            txtKALK.ReadOnly = True
            btnKorrektur.BackColor = SystemColors.Control
        End If
        If m_korr = True Then
            txtPETRO.ReadOnly = False
            txtUEBLBENN.ReadOnly = False
            txtGEOBENN.ReadOnly = False
            txtFARBE.ReadOnly = False
            txtZUSATZ.ReadOnly = False
            txtBOHRGUT.ReadOnly = False
            txtBOHRVRG.ReadOnly = False
            txtGRUPPE.ReadOnly = False
            txtKALK.ReadOnly = False
            btnKorrektur.BackColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' Maps m_arrlayer entries 0 to 12 onto the thirteen boxes in the same order that
    ''' GetDataFromForm writes them back; both methods must change together if a field is added or
    ''' moved. Nothing is filled when the list is empty.
    ''' </summary>
    Public Sub FillControls(ByVal Index As Integer)
        Dim myLayers As clsLayers
        myLayers = m_Bohrung.m_Layers

        If myLayers.GetCount > 0 Then
            Me.txtDepthFrom.Text = myLayers.GetLayer(Index).m_arrlayer(0)
            Me.txtDephTo.Text = myLayers.GetLayer(Index).m_arrlayer(1)
            Me.txtPETRO.Text = myLayers.GetLayer(Index).m_arrlayer(2)
            Me.txtERGAENZUNG.Text = myLayers.GetLayer(Index).m_arrlayer(3)
            Me.txtUEBLBENN.Text = myLayers.GetLayer(Index).m_arrlayer(4)
            Me.txtGEOBENN.Text = myLayers.GetLayer(Index).m_arrlayer(5)
            Me.txtFARBE.Text = myLayers.GetLayer(Index).m_arrlayer(6)
            Me.txtZUSATZ.Text = myLayers.GetLayer(Index).m_arrlayer(7)
            Me.txtBOHRGUT.Text = myLayers.GetLayer(Index).m_arrlayer(8)
            Me.txtBOHRVRG.Text = myLayers.GetLayer(Index).m_arrlayer(9)
            Me.txtGRUPPE.Text = myLayers.GetLayer(Index).m_arrlayer(10)
            Me.txtKALK.Text = myLayers.GetLayer(Index).m_arrlayer(11)

            Me.txtBEMERKG.Text = myLayers.GetLayer(Index).m_arrlayer(12)
            ' A snapshot is taken each time a layer is shown; the clone handler reads this copy,
            ' and GetDataFromForm asks IsLayerDifferent after rewriting the list.
            myLayers.GetLayer(Index).MakeCopyFromLayer()

        End If
        myLayers = Nothing
        SetControls()
    End Sub

    ''' <summary>
    ''' Rebuilds the active layer's list from scratch in the fixed order 0 to 12. It assumes
    ''' m_ActiveLayer points at an existing layer, which every caller here ensures by checking the
    ''' count first.
    ''' </summary>
    Public Sub GetDataFromForm()
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Clear()
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtDepthFrom.Text)
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtDephTo.Text)
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtPETRO.Text)
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtERGAENZUNG.Text)
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtUEBLBENN.Text)
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtGEOBENN.Text)
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtFARBE.Text)
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtZUSATZ.Text)
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtBOHRGUT.Text)
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtBOHRVRG.Text)
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtGRUPPE.Text)
        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtKALK.Text)

        m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).m_arrlayer.Add(txtBEMERKG.Text)
        ' XML is written here only when IsLayerDifferent returns True, so leaving an unchanged
        ' layer does not rewrite the file.
        If m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer).IsLayerDifferent Then
            m_Bohrung.writeDataToXml()
        End If

    End Sub

    Public Sub clearControls()
        ClearControlsFromPanel(Me)
    End Sub

    ''' <summary>
    ''' Each call first drops correction mode, so navigating, adding or filling always returns the
    ''' nine lookup boxes to read-only.
    ''' </summary>
    Public Sub SetControls()
        If m_korr = True Then

            m_korr = False
            txtPETRO.ReadOnly = True
            txtUEBLBENN.ReadOnly = True
            txtGEOBENN.ReadOnly = True
            txtFARBE.ReadOnly = True
            txtZUSATZ.ReadOnly = True
            txtBOHRGUT.ReadOnly = True
            txtBOHRVRG.ReadOnly = True
            txtGRUPPE.ReadOnly = True
            txtKALK.ReadOnly = True
            btnKorrektur.BackColor = SystemColors.Control
        End If
        Dim anzLayers As Integer = m_Bohrung.m_Layers.GetCount
        ' Without an available drill, every control is disabled except the two form-navigation
        ' buttons, so the user can only leave this form.
        If Me.m_globals.is_Drill_available = False Then
            SetControlStatus(Me, False)
            Me.btnFrmNext.Enabled = True
            Me.btnFrmPrev.Enabled = True
            Exit Sub
        End If

        ' The branch order matters: with one layer, index 0 matches both this count-1 test and the
        ' next count-above-0 test, so the single-layer case must come first. With count 0, only
        ' Add and the form-navigation buttons stay enabled.
        If Me.m_ActiveLayer = 0 And anzLayers = 0 Then
            SetControlStatus(Me, False)
            btnBohrlochAdd.Enabled = True
            btnFrmNext.Enabled = True
            btnFrmPrev.Enabled = True
        ElseIf Me.m_ActiveLayer = 0 And anzLayers = 1 Then
            ' With a single layer there is nowhere to move, so all four layer-navigation buttons
            ' are off.
            SetControlStatus(Me, True)
            btnBohrlochFirst.Enabled = False
            btnBohrlochPrev.Enabled = False
            btnBohrlochNext.Enabled = False
            btnBohrlochLast.Enabled = False
        ElseIf Me.m_ActiveLayer = 0 And anzLayers > 0 Then
            ' At the first of several layers only First and Previous are off.
            SetControlStatus(Me, True)
            btnBohrlochFirst.Enabled = False
            btnBohrlochPrev.Enabled = False
        ElseIf Me.m_ActiveLayer > 0 And anzLayers > 0 And m_ActiveLayer < m_Bohrung.m_Layers.GetCount - 1 Then
            ' In the middle of the list every control is enabled.
            SetControlStatus(Me, True)
        ElseIf Me.m_ActiveLayer = m_Bohrung.m_Layers.GetCount - 1 Then
            ' At the last of several layers, for example index 2 of 3, only Next and Last are off.
            SetControlStatus(Me, True)
            btnBohrlochNext.Enabled = False
            btnBohrlochLast.Enabled = False
        End If
    End Sub


    Private Sub btnFrmPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFrmPrev.Click
        Navigate(1)
    End Sub

    Private Sub btnFrmNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFrmNext.Click
        Navigate(2)
    End Sub

    ''' <summary>
    ''' The layer-navigation buttons pass codes 4 to 7 (first, previous, next, last); the form
    ''' buttons pass 1 (previous form) and 2 (next form).
    ''' </summary>
    Private Sub btnBohrlochFirst_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBohrlochFirst.Click
        Navigate(4)
    End Sub

    Private Sub btnBohrlochPrev_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBohrlochPrev.Click
        Navigate(5)
    End Sub

    Private Sub btnBohrlochNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBohrlochNext.Click
        Navigate(6)
    End Sub

    Private Sub btnBohrlochLast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBohrlochLast.Click
        Navigate(7)
    End Sub


#Region "Navigation/Panel-Navigation"
    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Me.Enabled = False
        NavigatePanel(1)
        Me.Enabled = True
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Me.Enabled = False
        NavigatePanel(2)
        Me.Enabled = True
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Me.Enabled = False
        NavigatePanel(3)
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Any move is refused while the shown layer fails validation. A valid layer is always written
    ''' back before the index changes or another form is shown.
    ''' </summary>
    Private Sub Navigate(ByVal direction As Integer)
        If m_Bohrung.m_Layers.GetCount > 0 Then
            If CheckDataFromForm() = False Then
                Exit Sub
            End If
            GetDataFromForm()
        End If

        'Navigation Page Prev/Next
        If direction = 1 Then
            ' Resets correction mode before the hand-off; the previous form is re-initialised
            ' through InitData before it is shown and this form is hidden.
            SetControls()
            m_Prev.InitData()
            m_Prev.Show()
            Me.Hide()
            Exit Sub
        ElseIf direction = 2 Then
            SetControls()
            m_Next.InitData()
            m_Next.Show()
            Me.Hide()
            Exit Sub
        End If

        ' Code 4 jumps to index 0.
        If direction = 4 Then
            Me.m_ActiveLayer = 0
        End If
        ' Codes 5 and 6 clamp at the ends. For example, with 3 layers, code 6 at index 2 leaves
        ' the index at 2, and code 5 at index 0 leaves it at 0.
        If direction = 5 Then
            If Me.m_ActiveLayer > 0 Then Me.m_ActiveLayer = Me.m_ActiveLayer - 1
        End If
        If direction = 6 Then
            If Me.m_ActiveLayer < m_Bohrung.m_Layers.GetCount - 1 Then Me.m_ActiveLayer = Me.m_ActiveLayer + 1
        End If
        ' Code 7 jumps to count minus one.
        If direction = 7 Then
            Me.m_ActiveLayer = m_Bohrung.m_Layers.GetCount - 1
        End If

        ' The label, the boxes and the button states are all refreshed from the new index.
        lblLayer.Text = GetLabelLayerText()
        FillControls(Me.m_ActiveLayer)
        SetControls()
    End Sub

    ''' <summary>
    ''' Shows exactly one of Panel1 to Panel3, keeps Panel5 visible in every case, and wraps the
    ''' matching menu text in brackets to mark the active panel. Values other than 1 to 3 change
    ''' nothing.
    ''' </summary>
    Private Sub NavigatePanel(ByVal direction As Integer)
        If direction = 1 Then
            Panel1.Visible = True
            Panel2.Visible = False
            Panel3.Visible = False
            Panel5.Visible = True
            MenuItem1.Text = "[" + m_xmlresources.m_L_Row("mnu1") + "]"
            MenuItem2.Text = m_xmlresources.m_L_Row("mnu2")
            MenuItem3.Text = m_xmlresources.m_L_Row("mnu3")
        End If
        If direction = 2 Then
            Panel1.Visible = False
            Panel2.Visible = True
            Panel3.Visible = False
            Panel5.Visible = True
            ' Panels 2 and 3 are moved to the same spot (left 0, top 30) when shown; Panel1 keeps
            ' its designer position.
            Panel2.Left = 0
            Panel2.Top = 30
            MenuItem1.Text = m_xmlresources.m_L_Row("mnu1")
            MenuItem2.Text = "[" + m_xmlresources.m_L_Row("mnu2") + "]"
            MenuItem3.Text = m_xmlresources.m_L_Row("mnu3")
        End If
        If direction = 3 Then
            Panel1.Visible = False
            Panel2.Visible = False
            Panel3.Visible = True
            Panel5.Visible = True
            Panel3.Left = 0
            Panel3.Top = 30
            MenuItem1.Text = m_xmlresources.m_L_Row("mnu1")
            MenuItem2.Text = m_xmlresources.m_L_Row("mnu2")
            MenuItem3.Text = "[" + m_xmlresources.m_L_Row("mnu3") + "]"
        End If
    End Sub
#End Region


#Region "checkValues"
    ''' <summary>
    ''' NumValueSep decides whether a typed character is accepted; setting Handled to True drops the
    ''' key, so only characters it allows reach the depth box.
    ''' </summary>
    Private Sub txtDephFrom_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDepthFrom.KeyPress

        If m_NumValue.NumValueSep(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    Private Sub txtDephTo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDephTo.KeyPress

        If m_NumValue.NumValueSep(e.KeyChar) Then
            e.Handled = False
        Else
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' The depth text is reformatted only when Numeric accepts it; rejected text is left as typed
    ''' for CheckDataFromForm to report.
    ''' </summary>
    Private Sub txtDephFrom_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDepthFrom.LostFocus
        Dim test As Boolean = False
        test = Numeric(Me.txtDepthFrom, Me.txtDepthFrom.Text)
        If test = True Then
            FormatText(Me.txtDepthFrom)
        End If

    End Sub

    Private Sub txtDephTo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDephTo.LostFocus
        Dim test As Boolean
        test = Numeric(Me.txtDephTo, Me.txtDephTo.Text)
        If test = True Then
            FormatText(Me.txtDephTo)
        End If

    End Sub

    ''' <summary>
    ''' Returns False when there are no layers or at the first failed check, after a message and
    ''' focus on the offending box. The checks run in this order: empties, numbers, order against
    ''' the previous layer, CheckDeph on the two values, then doubled commas. Only when all pass are
    ''' the boxes trimmed and True returned.
    ''' </summary>
    Private Function CheckDataFromForm() As Boolean
        Dim retValue As Boolean = False
        If m_Bohrung.m_Layers.GetCount > 0 Then

            ' CheckStringEmpty reports the first empty box among depth-from, depth-to and
            ' txtPETRO, in that order; each of the three tests calls it again.
            If CheckStringEmpty() = 1 Then
                Message(m_xmlresources.m_L_Row("Msg1"))
                Me.txtDepthFrom.Focus()
                Exit Function
            End If
            If CheckStringEmpty() = 2 Then
                Message(m_xmlresources.m_L_Row("Msg1"))
                Me.txtDephTo.Focus()
                Exit Function
            End If
            If CheckStringEmpty() = 3 Then
                Message(m_xmlresources.m_L_Row("Msg1"))
                Me.txtPETRO.Focus()
                Exit Function
            End If

            ' Both depths must pass Numeric before any CDec conversion below, and panel 1 is shown
            ' so the focused box is visible.
            If Numeric(Me.txtDepthFrom, Me.txtDepthFrom.Text) = False Then
                Message(m_xmlresources.m_L_Row("MsgNum"))
                NavigatePanel(1)
                Me.txtDepthFrom.Focus()
                Me.txtDepthFrom.SelectAll()
                Exit Function
            End If

            If Numeric(Me.txtDephTo, Me.txtDephTo.Text) = False Then
                Message(m_xmlresources.m_L_Row("MsgNum"))
                NavigatePanel(1)
                Me.txtDephTo.Focus()
                Me.txtDephTo.SelectAll()
                Exit Function
            End If

            If CheckDephNew() = False Then
                NavigatePanel(1)
                Exit Function
            End If

            ' CheckDeph gets both depths as Decimal; a False result shows Msg5 and focuses
            ' depth-to.
            If CheckDeph(CDec(Me.txtDepthFrom.Text), CDec(Me.txtDephTo.Text)) = False Then
                Message(m_xmlresources.m_L_Row("Msg5"))
                NavigatePanel(1)
                Me.txtDephTo.Focus()
                Me.txtDephTo.SelectAll()
                Exit Function
            End If


            ' Only text boxes that sit directly inside a top-level panel are scanned. Any text
            ' containing two adjacent commas (",,", which also covers ",,,") stops the save with
            ' Msg2.
            For Each panelctrl As Control In Me.Controls
                If TypeOf (panelctrl) Is Panel Then
                    For Each tboxctrl As Control In panelctrl.Controls
                        If TypeOf (tboxctrl) Is TextBox Then
                            If (InStr(tboxctrl.Text, ",,") Or InStr(tboxctrl.Text, ",,,")) <> 0 Then
                                Message(m_xmlresources.m_L_Row("Msg2"))
                                tboxctrl.Focus()
                                Exit Function
                            End If
                        End If
                    Next
                End If
            Next
            ' Trimming happens only after every check has passed, so a failed save leaves the
            ' user's text untouched.
            TrimValueFromTextbox(Me)
            retValue = True
        End If
        Return retValue
    End Function

    ''' <summary>
    ''' Returns 1, 2 or 3 for the first empty required box; when all three are filled no Return
    ''' runs, so the function yields the Integer default 0.
    ''' </summary>
    Private Function CheckStringEmpty() As Integer

        If Me.txtDepthFrom.Text = String.Empty Then
            Return 1
        End If

        If Me.txtDephTo.Text = String.Empty Then
            Return 2
        End If

        If Me.txtPETRO.Text = String.Empty Then
            Return 3
        End If

    End Function

    ''' <summary>
    ''' Enforces that a layer does not start above the end of the layer before it; the first layer
    ''' is compared with 0.
    ''' </summary>
    Private Function CheckDephNew() As Boolean
        Dim retvalue As Boolean = False
        Dim aktuDep As Decimal

        If m_Bohrung.m_Layers.GetCount > 0 Then

            If Me.m_ActiveLayer > 0 Then
                ' The previous layer's element 1 (its depth-to) is stored as text and converted to
                ' Decimal on assignment. For example, "4,50" there and "4,00" in depth-from fails
                ' with Msg7 followed by that depth and " m".
                aktuDep = m_Bohrung.m_Layers.GetLayer(Me.m_ActiveLayer - 1).m_arrlayer(1)
            Else
                aktuDep = 0
            End If
            ' This guard is always true when called from CheckDataFromForm, because an empty
            ' depth-to is rejected earlier.
            If Me.txtDephTo.Text <> String.Empty Then
                Dim tdeph As Decimal = CDec(Me.txtDepthFrom.Text)
                If tdeph < aktuDep Then
                    Message(m_xmlresources.m_L_Row("Msg7") + " " + aktuDep.ToString + " m")
                    Me.txtDepthFrom.Focus()
                    Me.txtDepthFrom.SelectAll()
                    Exit Function
                End If
            End If
            retvalue = True
        End If
        Return retvalue
    End Function

#End Region


    Private Sub btnKorrektur_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        If m_korr = False Then

            txtPETRO.ReadOnly = False
            txtUEBLBENN.ReadOnly = False
            txtGEOBENN.ReadOnly = False
            txtFARBE.ReadOnly = False
            txtZUSATZ.ReadOnly = False
            txtBOHRGUT.ReadOnly = False
            txtBOHRVRG.ReadOnly = False
            txtGRUPPE.ReadOnly = False
            txtKALK.ReadOnly = False
            m_korr = True
        ElseIf m_korr = True Then
            txtPETRO.ReadOnly = True
            txtUEBLBENN.ReadOnly = True
            txtGEOBENN.ReadOnly = True
            txtFARBE.ReadOnly = True
            txtZUSATZ.ReadOnly = True
            txtBOHRGUT.ReadOnly = True
            txtBOHRVRG.ReadOnly = True
            txtGRUPPE.ReadOnly = True
            txtKALK.ReadOnly = True
            m_korr = False
        End If

    End Sub
#End Region

#Region "Shared Buttons on Form"

    ''' <summary>
    ''' Every lookup button follows the same sequence: lock InputPanel1, set the search form's
    ''' flags, load it with this button's clsWB and file name, bind it to this form and one target
    ''' box, point its grid at the "Tabelle" table, then show it without waiting.
    ''' </summary>
    Private Sub btnPetBeg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPetBeg.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.BA(4) = True
        m_Search.InitForm(Me.m_wbSGPETRO, "SGPETRO.xml")
        m_Search.Init_Form_Multi(Me, Me.txtPETRO)
        m_Search.DataGrid1.DataSource = (Me.m_wbSGPETRO.GetDataSource().Tables("Tabelle"))
        m_Search.Show()
    End Sub


    Private Sub btnGenese_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGenese.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.BA(4) = True
        m_Search.InitForm(Me.m_wbSGGENES, "SGGENES.xml")
        m_Search.Init_Form_Multi(Me, Me.txtUEBLBENN)
        m_Search.DataGrid1.DataSource = (Me.m_wbSGGENES.GetDataSource().Tables("Tabelle"))
        m_Search.Show()
    End Sub

    Private Sub btnStrat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStrat.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.BA(4) = True
        m_Search.InitForm(Me.m_wbSGSTRAT, "SGSTRAT.xml")
        m_Search.Init_Form_Multi(Me, Me.txtGEOBENN)
        m_Search.DataGrid1.DataSource = (Me.m_wbSGSTRAT.GetDataSource().Tables("Tabelle"))
        m_Search.Show()
    End Sub

    Private Sub btnFarbe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFarbe.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.BA(4) = True
        m_Search.InitForm(Me.m_wbSGFARBE, "SGFARBE.xml")
        m_Search.Init_Form_Multi(Me, Me.txtFARBE)
        m_Search.DataGrid1.DataSource = (Me.m_wbSGFARBE.GetDataSource().Tables("Tabelle"))
        m_Search.Show()
    End Sub

    Private Sub btnZusatz_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZusatz.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.InitForm(Me.m_wbSGZUSA, "SGZUSA.xml")
        m_Search.BA(4) = True
        m_Search.Init_Form_Multi(Me, Me.txtZUSATZ)
        m_Search.DataGrid1.DataSource = (Me.m_wbSGZUSA.GetDataSource().Tables("Tabelle"))
        m_Search.Show()
    End Sub

    Private Sub btnBohrgut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBohrgut.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.BA(4) = True
        m_Search.InitForm(Me.m_wbSGBSBG, "SGBSBG.xml")
        m_Search.Init_Form_Multi(Me, Me.txtBOHRGUT)
        m_Search.DataGrid1.DataSource = (Me.m_wbSGBSBG.GetDataSource().Tables("Tabelle"))
        m_Search.Show()
    End Sub

    Private Sub btnBohrvorgang_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBohrvorgang.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.BA(4) = True
        m_Search.InitForm(Me.m_wbSGBSBV, "SGBSBV.xml")
        m_Search.Init_Form_Multi(Me, Me.txtBOHRVRG)
        m_Search.DataGrid1.DataSource = (Me.m_wbSGBSBV.GetDataSource().Tables("Tabelle"))
        m_Search.Show()
    End Sub

    Private Sub btnGruppe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGruppe.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.BA(4) = True
        m_Search.InitForm(Me.m_wbSGBOGRP, "SGBOGRP.xml")
        m_Search.Init_Form_Multi(Me, Me.txtGRUPPE)
        m_Search.DataGrid1.DataSource = (Me.m_wbSGBOGRP.GetDataSource().Tables("Tabelle"))
        m_Search.Show()
    End Sub

    Private Sub btnKalk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnKalk.Click
        InputPanel1.Enabled = False
        m_Search.m_WbGenerals = False
        m_Search.BA(4) = True
        m_Search.InitForm(Me.m_wbSGKALK, "SGKALK.xml")
        m_Search.Init_Form_Multi(Me, Me.txtKALK)
        m_Search.DataGrid1.DataSource = (Me.m_wbSGKALK.GetDataSource().Tables("Tabelle"))
        m_Search.Show()
    End Sub

#End Region



#Region "MenuOperation"

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        btnClone_Click(Nothing, EventArgs.Empty)
    End Sub

    Private Sub PictureBox2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        btnKorrektur_1Click(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Works as cut through clsGlobals.SetStringCopy rather than the system clipboard. It acts only
    ''' on a focused text box that sits directly in a top-level panel; a box nested deeper is
    ''' ignored.
    ''' </summary>
    Private Sub MenuItemAusschneiden_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
                                                                      Handles MenuItem8.Click
        For Each panelctrl As Control In Me.Controls
            If TypeOf (panelctrl) Is Panel Then
                For Each tboxctrl As Control In panelctrl.Controls
                    If TypeOf (tboxctrl) Is TextBox Then
                        If tboxctrl.Focused = True Then
                            clsGlobals.SetStringCopy(tboxctrl.Text)
                            tboxctrl.Text = String.Empty
                        End If
                    End If
                Next

            End If

        Next
    End Sub

    ''' <summary>
    ''' Stores the focused box's text through clsGlobals.SetStringCopy; the box itself is unchanged.
    ''' </summary>
    Private Sub MenuItemKopieren_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MenuItem7.Click
        For Each panelctrl As Control In Me.Controls
            If TypeOf (panelctrl) Is Panel Then
                For Each tboxctrl As Control In panelctrl.Controls
                    If TypeOf (tboxctrl) Is TextBox Then
                        If tboxctrl.Focused = True Then
                            clsGlobals.SetStringCopy(tboxctrl.Text)
                        End If
                    End If
                Next

            End If

        Next
    End Sub

    ''' <summary>
    ''' Replaces the whole text of the focused box with the stored string instead of inserting it at
    ''' the caret.
    ''' </summary>
    Private Sub MenuItemEinfuegen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        For Each panelctrl As Control In Me.Controls
            If TypeOf (panelctrl) Is Panel Then
                For Each tboxctrl As Control In panelctrl.Controls
                    If TypeOf (tboxctrl) Is TextBox Then
                        If tboxctrl.Focused = True Then
                            tboxctrl.Text = clsGlobals.GetStringCopy()
                        End If
                    End If
                Next

            End If
        Next
    End Sub


    ''' <summary>
    ''' Empties the focused box without storing its text, unlike the cut handler.
    ''' </summary>
    Private Sub MenuItemLoeschen_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles MenuItem5.Click
        For Each panelctrl As Control In Me.Controls
            If TypeOf (panelctrl) Is Panel Then
                For Each tboxctrl As Control In panelctrl.Controls
                    If TypeOf (tboxctrl) Is TextBox Then
                        If tboxctrl.Focused = True Then
                            tboxctrl.Text = String.Empty
                        End If
                    End If
                Next
            End If
        Next
    End Sub
#End Region



#Region "Hilfsfunktionen"
    ''' <summary>
    ''' Every validation and status message goes through here, so all of them share MsgCaption, an
    ''' OK button and the information icon.
    ''' </summary>
    Private Sub Message(ByVal AMessage As String)
        MessageBox.Show(AMessage, MsgCaption, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub
#End Region

End Class
