' Runs a small name-entry dialog in one of four modes: new project, new drill, copy drill or
' rename drill. The caller picks the mode by setting the public flags m_Prj, m_Drill, m_DrillCpy
' and m_DrillRename before calling InitFrm. InitFrm shows the form, loads captions from the
' resource rows and fills the text box with either a default name or the drill selected in the
' owning FrmDrill. On OK, btnOK_Click runs the handler for each set flag; each handler checks the
' trimmed name and then changes folders and XML files under clsGlobals paths. When a handler
' finishes, or Exit is pressed, the flags are cleared and the form is hidden rather than closed,
' so the same instance can be shown again.
Imports MyImageLoader
Imports System.IO
Imports System.Data
Imports System.Xml
Imports System.Text


Public Class FrmInput

    Private m_globals As clsGlobals
    Private m_xmlressources As clsXmlRessources
    ''' <summary>
    ''' The owning form, cast from AForm in InitFrm. Only the field for the current mode is set:
    ''' m_FrmPrj for projects, m_FrmDrill for the three drill modes.
    ''' </summary>
    Private m_FrmPrj As FrmProjekt
    Private m_FrmDrill As FrmDrill
    Dim MsgCaption As String
    ''' <summary>
    ''' Placeholder names put in the text box for the two "new" modes. PrjAdd and BohrungAdd reject
    ''' them if the user leaves them unchanged.
    ''' </summary>
    Dim defaultValuePrj As String
    Dim defaultValueDrill As String
    ''' <summary>
    ''' Name of the drill selected when a copy or rename started. CloneLocation uses it to find the
    ''' XML file to copy from.
    ''' </summary>
    Dim m_oldFilenName As String
    Dim myValue As String
    ''' <summary>
    ''' Mode flags that InitFrm and btnOK_Click read. They must be set before InitFrm so the label,
    ''' button text and default name match the mode.
    ''' </summary>
    Public m_Prj As Boolean = False
    Public m_Drill As Boolean = False

    Public m_DrillCpy As Boolean = False
    Public m_DrillRename As Boolean = False

    Public Sub New(ByVal globals As clsGlobals)
        InitializeComponent()

        m_globals = globals
        defaultValuePrj = "neues Projekt"
        defaultValueDrill = "neue Bohrung"

    End Sub

    Public Sub InitFrm(ByVal AForm As Form, ByVal xmlressources As clsXmlRessources)
        m_xmlressources = xmlressources

        Me.Show()
        Me.InputPanel1.Enabled = True

        MsgCaption = CStr(m_xmlressources.m_C_Row("MsgCaption"))

        ' Each mode check is a separate If. If several flags were set, the last matching block
        ' decides the texts and the prefilled name.
        If m_Prj = True Then
            m_FrmPrj = CType(AForm, FrmProjekt)

            lblPrjAdd.Text = CStr(m_xmlressources.m_I_Row("lblAddNew") + vbCrLf + vbCrLf + m_xmlressources.m_I_Row("lblPrjAdd"))
            btnOK.Text = CStr(m_xmlressources.m_I_Row("btnOKNew"))
            Me.txtInput.Text = defaultValuePrj
        End If


        If m_Drill = True Then
            m_FrmDrill = CType(AForm, FrmDrill)

            lblPrjAdd.Text = CStr(m_xmlressources.m_I_Row("lblAddNew") + vbCrLf + vbCrLf + m_xmlressources.m_I_Row("lblDrillAdd"))
            btnOK.Text = CStr(m_xmlressources.m_I_Row("btnOKNew"))
            Me.txtInput.Text = defaultValueDrill
        End If

        If m_DrillCpy = True Then
            m_FrmDrill = CType(AForm, FrmDrill)
            lblPrjAdd.Text = CStr(m_xmlressources.m_I_Row("lblAddDupl") + vbCrLf + vbCrLf + m_xmlressources.m_I_Row("lblDrillAdd"))
            btnOK.Text = CStr(m_xmlressources.m_I_Row("btnOKDupl"))
            ' For copy and rename, the dialog starts with the name of the drill currently selected
            ' in the owner's list.
            Me.txtInput.Text = CStr(m_FrmDrill.lstBohrung.SelectedItem)

            ' Altes File merken
            m_oldFilenName = txtInput.Text

        End If

        If m_DrillRename = True Then
            m_FrmDrill = CType(AForm, FrmDrill)
            lblPrjAdd.Text = CStr(m_xmlressources.m_I_Row("lblAddRename") + vbCrLf + vbCrLf + m_xmlressources.m_I_Row("lblDrillRename"))
            btnOK.Text = CStr(m_xmlressources.m_I_Row("btnOKRename"))
            Me.txtInput.Text = CStr(m_FrmDrill.lstBohrung.SelectedItem)

            ' Altes File merken
            m_oldFilenName = txtInput.Text

        End If


        ' The Exit caption is the same in every mode, so it is set once after the mode blocks.
        btnExit.Text = CStr(m_xmlressources.m_I_Row("btnEXIT"))
        Return

    End Sub

    ''' <summary>
    ''' Validates the project name and creates a folder for it directly under clsGlobals.RootFolder.
    ''' A failed check shows a warning and leaves the dialog open for another try.
    ''' </summary>
    Private Sub PrjAdd()

        myValue = txtInput.Text
        myValue = txtInput.Text.TrimStart

        'Überprüfen Eingabe
        If myValue = defaultValuePrj Then
            Message(m_xmlressources.m_I_Row("Msg3"))
            Exit Sub
        End If

        ' TrimStart removes only leading spaces, so an input of "   " becomes empty here and gets
        ' Msg4.
        If myValue = String.Empty Then
            Message(m_xmlressources.m_I_Row("Msg4"))
            Exit Sub
        End If

        ' A character reported as a space gets its own fixed message; any other reported character
        ' is shown after Msg5.
        If FindIvalidChars(myValue) <> Nothing Then
            If FindIvalidChars(myValue) = " " Then
                Message("Leerzeichen sind nicht erlaubt")
            Else
                Message(m_xmlressources.m_I_Row("Msg5") + ": " + FindIvalidChars(myValue))
            End If
            Exit Sub
        End If

        ' An existing folder of the same name is refused, so the dialog stays open instead of
        ' reusing that project.
        If Directory.Exists(clsGlobals.RootFolder + "\" + myValue) = True Then
            Message(m_xmlressources.m_I_Row("Msg6") + " " + myValue + " " + m_xmlressources.m_I_Row("Msg8"))
            Exit Sub
        Else
            Directory.CreateDirectory(clsGlobals.RootFolder + "\" + myValue)
            ' Passes the new name back to the project form before the flags are cleared and the
            ' dialog is hidden.
            m_FrmPrj.Activated_Form(myValue, 0)
            m_Prj = False
            m_Drill = False
            m_DrillCpy = False
            m_DrillRename = False
            Me.InputPanel1.Enabled = False
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Creates a new drill: a folder, a subfolder for graphics and an XML file whose root element
    ''' is empty.
    ''' </summary>
    Private Sub BohrungAdd()

        myValue = txtInput.Text.TrimStart

        'Überprüfen Eingabe
        If myValue = defaultValueDrill Then
            Message(m_xmlressources.m_I_Row("Msg3"))
            Exit Sub
        End If

        If myValue = String.Empty Then
            Message(m_xmlressources.m_I_Row("Msg4"))
            Exit Sub
        End If

        If FindIvalidChars(myValue) <> Nothing Then
            If FindIvalidChars(myValue) = " " Then
                Message("Leerzeichen sind nicht erlaubt")
            Else
                Message(m_xmlressources.m_I_Row("Msg5") + ": " + FindIvalidChars(myValue))
            End If
            Exit Sub
        End If

        ' Folder and file get the same name, so an input of "B1" leads to the file
        ' activeDrillFolder\B1.xml. activeDrillFolder is read after this assignment.
        clsGlobals.DrillFolder = myValue
        clsGlobals.DrillFile = myValue

        If Directory.Exists(clsGlobals.activeDrillFolder) = True Then
            Message(m_xmlressources.m_I_Row("Msg7") + "  " + myValue + vbCrLf + m_xmlressources.m_I_Row("Msg8"))
            Exit Sub
        Else

            'Verzeichnis anlegen
            Directory.CreateDirectory(clsGlobals.activeDrillFolder)

            'Ein weiteres Verzeichnis für die Grafikdateien anlegen
            Directory.CreateDirectory(clsGlobals.activeDrillFolder + "\" + clsGlobals.GraphFolder)

            'XML File anlegen
            Dim utf8 As New UTF8Encoding()
            ' UTF8Encoding() is created with its default constructor, so no byte-order mark is
            ' written. Together with Indented formatting, the file ends up with only an XML
            ' declaration and an empty <Borehole /> element.
            Dim writer As New XmlTextWriter(clsGlobals.activeDrillFolder + "\" + clsGlobals.DrillFile + ".xml", utf8)

            'initialize the object
            With writer
                .Formatting = Formatting.Indented
                .Indentation = 4

                'begins writing the document
                .WriteStartDocument()

                'write first element
                .WriteStartElement("Borehole")

                'write the end tag for the root element
                .WriteEndElement()

                'write the xml to the file and close the object
                .Close()
            End With

            'Filter ActiveelementeNamenform anzeigen
            m_FrmDrill.Activated_Form(myValue, 0)
            m_Prj = False
            m_Drill = False
            m_DrillCpy = False
            m_DrillRename = False
            Me.InputPanel1.Enabled = False
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Copies the drill named in m_oldFilenName into a new folder named by the input. The XML is
    ''' read into a DataSet and written out again, so the new file is rewritten from the DataSet
    ''' rather than copied byte for byte.
    ''' </summary>
    Private Sub CloneLocation()

        myValue = txtInput.Text
        myValue = txtInput.Text.TrimStart

        If FindIvalidChars(myValue) <> Nothing Then
            If FindIvalidChars(myValue) = " " Then
                Message("Leerzeichen sind nicht erlaubt")
            Else
                Message(m_xmlressources.m_I_Row("Msg5") + ": " + FindIvalidChars(myValue))
            End If
            Exit Sub
        End If

        Try

            ' activeDrillFolder is read after DrillFolder changes, so it names the target folder
            ' for the copy.
            clsGlobals.DrillFolder = myValue

            If Directory.Exists(clsGlobals.activeDrillFolder) = True Then
                Message(m_xmlressources.m_I_Row("Msg9"))
                Exit Sub
            Else

                'Verzeichnis anlegen
                Directory.CreateDirectory(clsGlobals.activeDrillFolder)

                'Ein weiteres Verzeichnis für die Grafikdateien anlegen
                Directory.CreateDirectory(clsGlobals.activeDrillFolder + "\" + clsGlobals.GraphFolder)

                'XML File kopieren
                Dim CopyFromDir As String
                Dim CopyToDir As String

                ' Example: with m_oldFilenName "B1" and input "B2", the code reads
                ' RootFolder\ProjektFolder\B1\B1.xml and writes activeDrillFolder\B2.xml.
                CopyFromDir = clsGlobals.RootFolder + "\" + clsGlobals.ProjektFolder + "\" + m_oldFilenName + "\" + m_oldFilenName + ".xml"
                CopyToDir = clsGlobals.activeDrillFolder + "\" + myValue + ".xml"
                Dim ds As New DataSet 'the DataSet object

                Try
                    'read from the XML file into the DataSet
                    ds.ReadXml(CopyFromDir)
                    'output the contents of the DataSet to the XML file
                    ds.WriteXml(CopyToDir)
                Catch ex As Exception
                    ' A failed read or write is only shown here. The new folder stays, and the
                    ' name is still added to the list.
                    MessageBox.Show(ex.Message())
                Finally
                    ds = Nothing

                End Try

                'Bohrung der Boreholeliste hinzufügen
                m_FrmDrill.lstBohrung.Items.Add(myValue)

                'Filter ActiveelementeNamenform anzeigen
                m_FrmDrill.GetDrills()

            End If

        Catch ex As Exception
            ' Any other exception in the copy shows the same Msg9 text as the name-exists case.
            Message(m_xmlressources.m_I_Row("Msg9"))
        End Try

        ' Reached after a finished copy or after the outer catch. The name-exists branch leaves
        ' earlier, so in that case the flags stay set and the dialog stays visible.
        m_Prj = False
        m_Drill = False
        m_DrillCpy = False
        m_DrillRename = False
        Me.InputPanel1.Enabled = False
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Renames the active drill folder to the input name, then renames the single XML file inside
    ''' it to match.
    ''' </summary>
    Private Sub RenameLocation()

        Dim activDrillDir As String
        Dim newDirName As String
        Dim oldfile As String
        Dim newfile As String

        'Überprüfen Eingabe
        myValue = txtInput.Text
        myValue = txtInput.Text.TrimStart

        If FindIvalidChars(myValue) <> Nothing Then
            If FindIvalidChars(myValue) = " " Then
                Message("Leerzeichen sind nicht erlaubt")
            Else
                Message(m_xmlressources.m_I_Row("Msg5") + ": " + FindIvalidChars(myValue))
            End If
            Exit Sub
        End If

        ' These are captured before DrillFolder changes, so they still name the drill being renamed.
        activDrillDir = clsGlobals.activeDrillFolder
        Dim activDrill As String = clsGlobals.DrillFolder
        Dim activFile As String = clsGlobals.DrillFile
        ' DrillFile gets ".xml" appended here, while BohrungAdd stores the bare name.
        ' activeDrillFile is built from this value further down.
        clsGlobals.DrillFolder = myValue
        clsGlobals.DrillFile = myValue + ".xml"
        newDirName = clsGlobals.activeDrillFolder

        Try
            If Directory.Exists(newDirName) = False Then
                ' Directory.Move takes the graphics subfolder and the XML file with the folder;
                ' only the file name still has to change afterwards.
                Directory.Move(activDrillDir, newDirName)
            Else
                Message(m_xmlressources.m_I_Row("Msg9"))
                ' Puts back the old DrillFolder and DrillFile so the globals still name the drill
                ' that was not renamed.
                clsGlobals.DrillFolder = activDrill
                clsGlobals.DrillFile = activFile
                Exit Sub
            End If

        Catch ex As Exception
            Message(m_xmlressources.m_I_Row("Msg9"))
            clsGlobals.DrillFolder = activDrill
            clsGlobals.DrillFile = activFile
            Exit Sub
        End Try


        '******** Jetzt das alte XML File im neuen Verzeichnis umbenennen ****************

        oldfile = String.Empty
        newfile = String.Empty

        ' Each pass overwrites oldfile, so after the loop it holds the last file path GetFiles
        ' returned from the moved folder. GetFiles lists files only, so the graphics subfolder is
        ' not included.
        For Each oldfile In Directory.GetFiles(clsGlobals.activeDrillFolder)
            oldfile = oldfile
        Next

        newfile = clsGlobals.activeDrillFile

        File.Move(oldfile, newfile)

        '*********************************************

        'Filter ActiveelementeNamenform anzeigen
        m_FrmDrill.GetDrills()

        m_Prj = False
        m_Drill = False
        m_DrillCpy = False
        m_DrillRename = False
        Me.InputPanel1.Enabled = False
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Only the project and new-drill modes tell the owner that input ended, by passing an empty
    ''' name. The copy and rename modes just hide the dialog.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        If m_Prj = True Then
            m_FrmPrj.Activated_Form("", 0)
        ElseIf m_Drill = True Then
            m_FrmDrill.Activated_Form("", 0)
        End If

        m_Prj = False
        m_Drill = False
        m_DrillCpy = False
        m_DrillRename = False
        Me.InputPanel1.Enabled = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' A handler that succeeds clears all four flags, so a later If here runs only when an earlier
    ''' handler exited early with its flag still set.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        If m_Prj = True Then
            PrjAdd()
        End If

        If m_Drill = True Then
            BohrungAdd()
        End If

        If m_DrillCpy = True Then
            CloneLocation()
        End If

        If m_DrillRename = True Then
            RenameLocation()
        End If

    End Sub

    Private Sub txtInput_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtInput.GotFocus
        ' Selecting the prefilled text lets the first keystroke replace the default or old name.
        txtInput.SelectAll()
    End Sub

    Private Sub Message(ByVal AMessage As String)
        ' Every message uses the caption loaded in InitFrm and a warning icon with a single OK
        ' button.
        MessageBox.Show(AMessage, MsgCaption, MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
    End Sub


End Class
