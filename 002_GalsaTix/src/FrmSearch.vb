''' <summary>
''' Lets the user pick an entry from a clsWB lookup list or a grid and writes the chosen code, long
''' name or both into text boxes of the calling form, then hides itself so the instance can be shown
''' again. A caller constructs it, calls InitForm with the clsWB and the XML file name, sets one
''' flag in the public BitArray BA (and m_WbGenerals for prefix search), then calls one of the
''' Init_Form_ procedures to hand over the target boxes. The BA flag decides how setControls
''' prepares the controls and which GetItem_ procedure btnAdd runs, and the flag is cleared after
''' the pick. Navigate switches between the list on Panel1 and the grid view on Panel2, while
''' MenuItem4 shows Panel3 with a ListView filled from the XML file.
''' </summary>
Public Class FrmSearch


#Region " Fields "

    Private m_globals As clsGlobals
    Private m_xmlressources As clsXmlRessources
    ''' <summary>
    ''' Word list handed over by Init_Form_Generals; btnKill passes this same list to m_WB.DelValue
    ''' and then writes it to the XML file m_XmlWb.
    ''' </summary>
    Private m_ArrayList As ArrayList

    ''' <summary>
    ''' Set by InitForm and needed before any Init_Form_ call, because setControls and the radio
    ''' button handlers call it at once.
    ''' </summary>
    Private m_WB As clsWB
    ''' <summary>
    ''' File name only: FillListView prefixes it with clsGlobals.SysFolder, and btnKill writes the
    ''' word list under it.
    ''' </summary>
    Private m_XmlWb As String

    Private m_Form As Form

    ''' <summary>
    ''' When True, typing selects the first list entry that starts with the typed text; when False,
    ''' typing sets the clsWB filter and refills the list. Back and most picks reset it to False, so
    ''' a caller wanting prefix search has to set it again.
    ''' </summary>
    Public m_WbGenerals As Boolean = True

    ''' <summary>
    ''' Column selectors for m_WB.GetIndex: CODE when searching by key, LONGNAME when searching by
    ''' plain text.
    ''' </summary>
    Private Const CODE As Integer = 0
    Private Const LONGNAME As Integer = 1
    Private Const RECODE As Integer = 2

    ''' <summary>
    ''' Created by Init_Form_Multi from the target box text, so a multi pick needs that call first;
    ''' picks are appended with a comma, e.g. box "A1" and pick "B2" give "A1,B2", an empty box
    ''' gives "B2".
    ''' </summary>
    Private StrgBuff As System.Text.StringBuilder

    Private m_array As New ArrayList

    ''' <summary>
    ''' Target boxes of the calling form; the second one is written only by the BA(9) picks.
    ''' </summary>
    Private m_Textbox_1 As TextBox
    Private m_Textbox_2 As TextBox
    Private m_Textbox_3 As TextBox

    ''' <summary>
    ''' Scratch values shared by the GetItem_ procedures: the selected text, then the found row
    ''' index.
    ''' </summary>
    Private mysearch As String
    Private mystring As String
    Private myresult As Integer

    ''' <summary>
    ''' Mode flags set by the caller before an Init_Form_ call; only indexes 1, 3, 4, 6, 8 and 9 are
    ''' read here, and btnAdd takes the first set one in that order.
    ''' </summary>
    Public BA As New BitArray(10)

#End Region


#Region " Construction"

    Public Sub New(ByVal globals As clsGlobals, ByVal xmlressources As clsXmlRessources)
        '
        '   The general construktor 

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Menu captions stay empty until InitForm loads them from the resource row.
        MenuItem1.Text = String.Empty
        MenuItem2.Text = String.Empty
        MenuItem3.Text = String.Empty
        MenuItem4.Text = String.Empty

        m_globals = globals
        m_xmlressources = xmlressources

        ' All ten mode flags start cleared; the caller sets the one it needs after construction.
        BA(0) = False
        BA(1) = False
        BA(2) = False
        BA(3) = False
        BA(4) = False
        BA(5) = False
        BA(6) = False
        BA(7) = False
        BA(8) = False
        BA(9) = False

    End Sub 'New

#End Region


#Region " Main procedures "


    Public Sub InitForm(ByVal Wb As clsWB, ByVal XmlWb As String)
        '
        '   the general Form-Initialization 

        m_WB = Wb
        m_XmlWb = XmlWb

        ' Captions are read by column name from m_SE_Row of the resources, so the texts come from
        ' m_xmlressources rather than from the code.
        Me.Text = CStr(m_xmlressources.m_SE_Row.Item("Form"))
        ' The panels take the form's back colour so they blend into it.
        Me.Panel1.BackColor = Me.BackColor
        Me.Panel2.BackColor = Me.BackColor
        Me.Panel3.BackColor = Me.BackColor

        Me.lblSearch.Text = CStr(m_xmlressources.m_SE_Row.Item("lblSearch"))
        Me.rbKlartext.Text = CStr(m_xmlressources.m_SE_Row.Item("rbKlartext"))
        Me.rbSchluessel.Text = CStr(m_xmlressources.m_SE_Row.Item("rbSchluessel"))
        Me.btnAdd.Text = CStr(m_xmlressources.m_SE_Row.Item("btnADD"))
        Me.btnKill.Text = CStr(m_xmlressources.m_SE_Row.Item("btnKILL"))

        Me.MenuItem1.Text = CStr(m_xmlressources.m_SE_Row.Item("mnu1"))
        Me.MenuItem2.Text = CStr(m_xmlressources.m_SE_Row.Item("mnu2"))
        Me.MenuItem3.Text = CStr(m_xmlressources.m_SE_Row.Item("mnu3"))
        Me.MenuItem4.Text = CStr(m_xmlressources.m_SE_Row.Item("mnu4"))

        Me.txtSearch.Text = String.Empty
        ' Add and Kill start disabled; selecting a list entry or a grid cell enables them.
        Me.btnAdd.Enabled = False
        Me.btnKill.Enabled = False

        Me.txtSearch.Focus()

        ' Prepares the ListView columns once here; FillListView adds the rows only when MenuItem4
        ' is chosen.
        createListview()

    End Sub 'InitForm


    Public Sub Init_Form_Generals(ByVal AForm As Form, ByVal ATextbox As TextBox, ByVal AList As ArrayList)
        '
        '   the Generals (Probe, Schicht...) Searchinit.  
        '   at a given listindex.  

        m_Form = AForm
        m_Textbox_1 = ATextbox
        ' The caller's ArrayList object is kept, not a copy made here, and btnKill edits and saves
        ' it.
        m_ArrayList = AList

        Me.Navigate(1)
        ' setControls checks rbKlartext, whose handler refills the list from the coded entries;
        ' the word list is put in after it.
        Me.setControls()
        m_WB.FillControlFromArraylist(m_ArrayList, Me.lstSearch)

    End Sub 'Init_Form_Generals


    Public Sub Init_Form_ONE(ByVal AForm As Form, ByVal ATextbox_1 As TextBox)
        '
        '   ONE Item Search 
        '    at a given listindex.   

        m_Form = AForm
        m_Textbox_1 = ATextbox_1

        Me.Navigate(1)
        Me.setControls()
        ' If an entry equals the current text of the target box it becomes selected, and the
        ' resulting SelectedIndexChanged enables btnAdd.
        Me.lstSearch.SelectedItem = m_Textbox_1.Text

    End Sub


    Public Sub Init_Form_TWO(ByVal AForm As Form, ByVal ATextbox_1 As TextBox, ByVal ATextbox_2 As TextBox)
        '
        '   TWO Items Search 


        m_Form = AForm
        m_Textbox_1 = ATextbox_1
        ' The second box receives field 1 of the chosen row in GetItem_EXT_TWO.
        m_Textbox_2 = ATextbox_2

        Me.Navigate(1)
        Me.setControls()
        Me.lstSearch.SelectedItem = m_Textbox_1.Text

    End Sub 'Init_Form_TWO


    Public Sub Init_Form_Multi(ByVal AForm As Form, ByVal ATextbox_1 As TextBox)
        '
        '   the Form Init for Multi-Items.  
        '   to Keep the given Values and add new ones. 

        m_Form = AForm
        m_Textbox_1 = ATextbox_1

        ' Seeding the buffer with the existing text makes new picks extend the box instead of
        ' replacing it.
        StrgBuff = New System.Text.StringBuilder(m_Textbox_1.Text)
        Me.txtSearch.Focus()
        Me.Navigate(1)
        Me.setControls()

    End Sub 'Init_Form_Multi


#End Region


#Region " Menu-Handler "


    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        '
        '   Listview 
        '

        Me.Enabled = False
        ' The form is disabled while the panels switch so no click lands mid-change.
        Navigate(1)
        Me.Enabled = True

    End Sub ' MenuItem1_Click


    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        '
        '   DatagridView 
        '

        Me.Enabled = False
        Navigate(2)
        Me.Enabled = True

    End Sub 'MenuItem2_Click


    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        '
        '   Back
        '

        Me.Enabled = False
        ' Back clears m_WbGenerals and every mode flag so the next caller starts clean; Hide keeps
        ' the instance for reuse.
        m_WbGenerals = False
        BA.SetAll(False)
        Me.Hide()
        Me.Enabled = True

    End Sub 'MenuItem3_Click


    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        '
        '   Datalistview 
        '

        '
        '   Neu vorläufig Tabellenview
        '
        Me.Panel1.Visible = False
        Me.Panel2.Visible = False
        Me.Panel3.Visible = True
        Me.Panel3.Left = 0
        Me.Panel3.Top = 0
        Me.FillListView()

    End Sub 'MenuItem4_Click


#End Region


#Region " Controls-Handler "


    Private Sub rbKlartext_CheckedChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbKlartext.CheckedChanged
        '
        '   Search method radiobutton 
        '

        If Me.rbKlartext.Checked Then

            ' The list is hidden while SetLongName and GetItems refill it with long names, then
            ' shown again.
            Me.lstSearch.Visible = False
            m_WB.SetLongName()
            m_WB.GetItems(Me.lstSearch)
            Me.lstSearch.Visible = True

        End If

    End Sub 'rbKlartext_CheckedChanged1

    Private Sub rbSchluessel_CheckedChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbSchluessel.CheckedChanged
        '
        '   Search method radiobutton 
        '

        Me.lstSearch.Visible = False
        ' Key mode: SetKey switches clsWB to the code column before GetItems refills the list.
        If Me.rbSchluessel.Checked Then
            Me.lstSearch.Visible = False
            m_WB.SetKey()
            m_WB.GetItems(Me.lstSearch)
            Me.lstSearch.Visible = True
        End If

    End Sub 'rbSchluessel_CheckedChanged1


    Private Sub txtSearch_TextChanged1(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSearch.TextChanged
        '
        '   Changes to the Searchbox 
        '   setup the Filter 
        '

        If Not m_WbGenerals Then
            ' Filter mode: the search text goes to clsWB in the column of the chosen radio button,
            ' and GetItems rebuilds the list with only the matching entries.
            If Me.rbKlartext.Checked Then
                m_WB.SetLongName()
                m_WB.SetFilter(Me.txtSearch.Text)
                m_WB.GetItems(Me.lstSearch)
            End If

            If Me.rbSchluessel.Checked Then
                m_WB.SetKey()
                m_WB.SetFilter(Me.txtSearch.Text)
                m_WB.GetItems(Me.lstSearch)
            End If

        End If

        If m_WbGenerals Then

            Dim mStr As String = Me.txtSearch.Text
            Dim mItem As String
            Dim mMax As Integer

            ' On an empty list mMax is -1, so the loop does not run and nothing is selected.
            mMax = Me.lstSearch.Items.Count - 1

            ' Case-sensitive prefix match that starts at index 0 and selects only the first hit.
            For i As Integer = 0 To mMax
                mItem = CStr(Me.lstSearch.Items(i))

                ' An empty search box matches every entry, so clearing the box selects the first
                ' one; with "Kies", "Sand", "Sandstein" typing "Sa" selects "Sand".
                If mItem.StartsWith(mStr) Then
                    Me.lstSearch.SelectedItem = mItem
                    Exit For
                End If
            Next i

        End If

    End Sub 'txtSearch_TextChanged1


#End Region


#Region " Listbox-Handler "


    Private Sub lstSearch_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSearch.SelectedIndexChanged
        '
        '   Listbox 
        '

        If BA(1) Then
            Me.btnAdd.Enabled = True
            Me.btnKill.Enabled = True
        Else
            Me.btnAdd.Enabled = True
        End If

    End Sub 'lstSearch_SelectedIndexChanged


#End Region


#Region " Button-Handler "


    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        '
        'Button
        '

        If Me.Panel1.Visible Then

            If BA(1) Then
                GetItem_General_ONE()
                BA(1) = False
                Me.Hide()
                Exit Sub
            End If

            If BA(3) Then
                GetItem_Layer_ONE()
                BA(3) = False
                Me.Hide()
                Exit Sub
            End If

            If BA(4) Then
                GetItem_Layer_MULT()
                BA(4) = False
                Me.Hide()
                Exit Sub
            End If

            If BA(6) Then
                GetItem_Sample_ONE()
                BA(6) = False
                Me.Hide()
                Exit Sub
            End If

            If BA(8) Then
                GetItem_EXT_ONE()
                BA(8) = False
                Me.Hide()
                Exit Sub
            End If

            If BA(9) Then
                GetItem_EXT_TWO()
                BA(9) = False
                Me.Hide()
                Exit Sub
            End If

        End If

        ' In the grid view GetDataFromDatagrid reads flags 4, 8 and 9 itself and hides the form.
        If Me.Panel2.Visible Then
            GetDataFromDatagrid()
            Me.Hide()
        End If

    End Sub 'btnAdd_Click


    Private Sub btnKill_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKill.Click
        '
        '   Button 
        '

        Dim idx As Integer = Me.lstSearch.SelectedIndex
        ' Without a selection there is nothing to delete.
        If idx < 0 Then Exit Sub

        ' idx was read before the removal, so the same position is then removed from the word list
        ' and the file is rewritten.
        Me.lstSearch.Items.RemoveAt(Me.lstSearch.SelectedIndex)
        m_WB.DelValue(m_ArrayList, idx)
        ' Kill serves the general word lists, whose name InitForm received.
        m_WB.WriteDictionary(m_XmlWb, "Value", m_ArrayList)
        ' The selection moves to the previous entry, e.g. deleting index 3 selects 2; deleting
        ' index 0 gives -1, which clears the selection.
        Me.lstSearch.SelectedIndex = idx - 1

    End Sub 'btnKill_Click


#End Region


#Region " HasItem(0) - procedures "


    Private Sub GetItem_General_ONE()
        '
        '   Common Value : HasItem = 1  

        m_Textbox_1.Text = CStr(Me.lstSearch.SelectedItem)
        m_WbGenerals = False
        BA(1) = False

    End Sub 'GetItem_General_ONE


#End Region


#Region " HasItem(1) - procedures "


    Private Sub GetItem_Layer_ONE()
        '
        '   Layer 1 - 9 

        mysearch = CStr(Me.lstSearch.SelectedItem)

        If rbKlartext.Checked Then
            myresult = m_WB.GetIndex(mysearch, LONGNAME)
        Else
            myresult = m_WB.GetIndex(mysearch, CODE)
        End If

        ' Field 0 of the found row goes to the target box whichever column was searched.
        m_Textbox_1.Text = m_WB.GetItem(myresult, 0)
        BA(3) = False

    End Sub 'GetItem_Layer_ONE


    Private Sub GetItem_Layer_MULT()
        '
        '   Layer N - N 

        mysearch = CStr(Me.lstSearch.SelectedItem)

        If rbKlartext.Checked Then
            myresult = m_WB.GetIndex(mysearch, LONGNAME)
        Else
            myresult = m_WB.GetIndex(mysearch, CODE)
        End If

        ' The field comes from m_globals.m_WbIndex rather than a fixed column, and the result is
        ' appended to the buffer, e.g. buffer "L1" and field "L3" give "L1,L3".
        mysearch = m_WB.GetItem(myresult, m_globals.m_WbIndex)

        If StrgBuff.Length = 0 Then
            StrgBuff.Append(mysearch)
        Else
            StrgBuff.Append("," + mysearch)
        End If

        mystring = StrgBuff.ToString()

        m_Textbox_1.Text = mystring
        ' The scratch string is emptied after use; StrgBuff keeps the collected values.
        mystring = String.Empty

        m_WbGenerals = False
        BA(4) = False

    End Sub 'GetItem_Layer_MULT


    Private Sub GetItem_Sample_ONE()
        '
        '   Sample - Place 
        '   LONGNAME ; CODE


        mysearch = CStr(Me.lstSearch.SelectedItem)

        If rbKlartext.Checked Then
            myresult = m_WB.GetIndex(mysearch, LONGNAME)
        Else
            myresult = m_WB.GetIndex(mysearch, CODE)
        End If

        ' Same lookup as GetItem_Layer_ONE: field 0 of the row found in the searched column.
        m_Textbox_1.Text = m_WB.GetItem(myresult, 0)
        BA(6) = False

    End Sub 'GetItem_Sample_ONE


    Private Sub GetItem_EXT_ONE()
        '
        '   LONGNAME ; RECODE

        mysearch = CStr(Me.lstSearch.SelectedItem)

        If rbKlartext.Checked Then
            myresult = m_WB.GetIndex(mysearch, LONGNAME)
        Else
            myresult = m_WB.GetIndex(mysearch, CODE)
        End If

        ' Writes field 1 of the found row instead of field 0.
        m_Textbox_1.Text = m_WB.GetItem(myresult, 1)
        BA(8) = False

    End Sub 'GetItem_EXT_ONE


    Private Sub GetItem_EXT_TWO()
        '
        '   Textbox_1 = CODE  
        '   Textbox_2 = LONGNAME 
        '

        mysearch = CStr(Me.lstSearch.SelectedItem)

        If rbKlartext.Checked Then
            myresult = m_WB.GetIndex(mysearch, LONGNAME)
        Else
            myresult = m_WB.GetIndex(mysearch, CODE)
        End If

        ' One lookup fills both boxes: field 0 into the first, field 1 into the second.
        m_Textbox_1.Text = m_WB.GetItem(myresult, 0)
        m_Textbox_2.Text = m_WB.GetItem(myresult, 1)
        BA(9) = False

    End Sub


#End Region


#Region "Datagrid-Handler"


    Private Sub DataGrid1_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid1.CurrentCellChanged

        ' Any cell change counts as a choice and enables Add.
        Me.btnAdd.Enabled = True

    End Sub 'DataGrid1_CurrentCellChanged


    Private Sub GetDataFromDatagrid()
        '
        '   holt die Daten vom Datagrid 
        '   load into Array and give set the Values
        '   The index values it must be correct set to given string buffers
        ' MultiSelection
        '   to Textbox 1
        ' one depend Value
        '   to Textbox 2
        '   to MyString

        Dim actRow As Integer
        Dim actCol As Integer

        Dim myResults As Integer
        Dim myValue As String = String.Empty
        Dim coltoString As String

        coltoString = String.Empty

        actRow = Me.DataGrid1.CurrentCell.RowNumber
        actCol = Me.DataGrid1.CurrentCell.ColumnNumber

        ' The clicked cell's text is the search key for GetIndex.
        mysearch = CStr(Me.DataGrid1.Item(actRow, actCol))

        '
        '   Entscheidung in welcher Spalte der Klick war
        '

        If actCol = 0 Then
            myResults = m_WB.GetIndex(mysearch, CODE)                           ' Suche schreibgeschützt
            myValue = m_WB.GetItem(myResults, 0)                                ' Anzuzeigendes Feld
            coltoString = m_WB.GetItem(myResults, 1)                            ' das weitere Feld
        End If

        If actCol = 1 Then
            myResults = m_WB.GetIndex(mysearch, LONGNAME)
            myValue = m_WB.GetItem(myResults, 0)
            coltoString = m_WB.GetItem(myResults, 1)
        End If

        ' Multi mode appends field 0 with a comma, as GetItem_Layer_MULT does.
        If BA(4) Then
            If StrgBuff.Length = 0 Then
                StrgBuff.Append(myValue)
            Else
                StrgBuff.Append("," + myValue)
            End If

            mystring = StrgBuff.ToString()
            m_Textbox_1.Text = mystring
            BA(4) = False

        End If


        ' BA(8) writes field 1 of the clicked row.
        If BA(8) Then
            mystring = coltoString
            m_Textbox_1.Text = mystring
            BA(8) = False
        End If

        ' BA(9) writes the code into the first box and field 1 into the second.
        If BA(9) Then
            m_Textbox_1.Text = myValue                                          ' Code
            m_Textbox_2.Text = coltoString
            BA(9) = False
        End If

        mystring = String.Empty

        ' Like the list picks, a grid pick clears m_WbGenerals before hiding.
        Me.m_WbGenerals = False
        Me.Hide()

    End Sub 'GetDataFromDatagrid


#End Region


#Region " Internal procedures "


    Private Sub createListview()
        '
        '   für  den fall ListView, create ListView 
        '   Form-Panel ListView


        With Me.ListView1
            ' Clear removes columns and items, so a repeated InitForm does not add the columns
            ' twice.
            .Clear()
            .View = View.Details
            ' The width is the sum of the two columns, 50 + 190 = 240.
            .Width = 240
            .Columns.Add("Kürzel", 50, HorizontalAlignment.Left)                ' Kürzel
            .Columns.Add("Bezeichnung", 190, HorizontalAlignment.Left)          ' Bezeichnung
        End With

    End Sub 'createListview


    Private Sub FillListView()
        '
        '   Datalistview
        '

        Dim ds As New DataSet
        ds.ReadXml(clsGlobals.SysFolder + m_XmlWb)

        Try
            Dim t As DataTable = ds.Tables(0)
            ' The filter expression "True" holds for every row, so all rows of the first table are
            ' returned.
            Dim myRows As DataRow() = t.Select("True")

            Dim myValue As String
            Dim myData As String
            Dim lvi As ListViewItem
            Dim action As DataRow

            For Each action In myRows

                ' Each row becomes one item with the "code" column first and the "Long" column as
                ' its subitem.
                myValue = CStr(action("code".ToString))                         ' Kurztext
                myData = CStr(action("Long".ToString))                          ' Langtext

                lvi = New ListViewItem(New String() {myValue, myData})
                ListView1.Items.Add(lvi)

            Next

        Catch Ex As Exception
            ' A missing column or table is reported in a message box instead of ending the
            ' program.
            MessageBox.Show("Dateifehler: " & Ex.Message)
        End Try


    End Sub 'FillListView


#End Region


#Region " General procedures "


    Private Sub Navigate(ByVal Index As Integer)
        '
        '   Menu Parameters  view 

        If Index = 1 Then
            Me.Panel1.Visible = True
            Me.Panel2.Visible = False
            Me.Panel3.Visible = False

            MenuItem1.Text = CStr("[" + m_xmlressources.m_SE_Row.Item("mnu1") + "]")
            MenuItem2.Text = CStr(m_xmlressources.m_SE_Row.Item("mnu2"))
        End If

        If Index = 2 Then
            Me.Panel1.Visible = False
            Me.Panel2.Visible = True
            Me.Panel3.Visible = False
            ' Kill is turned off in the grid view because it only deletes from the list.
            Me.btnAdd.Visible = True
            Me.btnKill.Enabled = False

            Me.Panel2.Left = 0
            Me.Panel2.Top = 0
            MenuItem1.Text = CStr(m_xmlressources.m_SE_Row.Item("mnu1"))
            MenuItem2.Text = CStr("[" + m_xmlressources.m_SE_Row.Item("mnu2") + "]")

        End If

    End Sub 'Navigate


    Private Sub setControls()
        '
        ' setup of the Form-Controls   
        'setup the Buttons 
        'setup the Searchmethode and crate the List


        If BA(1) Then
            Me.rbKlartext.Checked = True
            Me.rbKlartext.Enabled = False
            Me.rbSchluessel.Enabled = False
            Me.btnAdd.Visible = True
            Me.btnKill.Visible = True
            MenuItem1.Enabled = False
            MenuItem2.Enabled = False
            MenuItem4.Enabled = False
            MenuItem3.Enabled = True
        Else

            ' Both search methods are offered, starting with plain text, and Add and Kill wait for
            ' a selection.
            Me.rbKlartext.Enabled = True
            Me.rbSchluessel.Enabled = True
            Me.rbKlartext.Checked = True
            Me.rbSchluessel.Checked = False
            Me.btnAdd.Enabled = False
            Me.btnKill.Enabled = False
            MenuItem1.Enabled = True
            MenuItem2.Enabled = True
            MenuItem3.Enabled = True
            MenuItem4.Enabled = False

            ' The list is loaded here as well because CheckedChanged fires only when the value
            ' changes, so opening the form again with rbKlartext already checked would keep the
            ' old list.
            m_WB.SetLongName()
            m_WB.GetItems(Me.lstSearch)
        End If


    End Sub 'setControls


#End Region


End Class 'FrmSearch
