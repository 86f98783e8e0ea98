' Keeps program-wide state in shared fields: the resource folder, the root, project and drill
' folder names, the input-mode flags read from SYVAR.xml, availability flags and a string copy
' buffer. The constructor derives SysFolder from the executable's location, reads SYROOT.xml and
' SYVAR.xml, then creates missing folders, so each new instance also refreshes the shared values
' for all others. initClass must run before the add, rename, clone and delete methods, since they
' use the input form and resource texts it stores. The delete methods remove folders after a
' Yes/No prompt and then refresh the calling form.
Imports Microsoft.VisualBasic
Imports System
Imports System.Reflection
Imports System.IO
Imports System.IO.Directory
Imports System.Environment
Imports System.Xml
Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Data
Imports System.Math

Public Class clsGlobals

    ''' <summary>
    ''' Each input-mode flag is set by readPgmSettings from the matching SYVAR.xml column and stays
    ''' False if reading stops before it.
    ''' </summary>
    Public Shared m_RFID As Boolean = False
    Public Shared m_Barcode As Boolean = False
    Public Shared m_Manuell As Boolean = False
    Public Shared m_GPS As Boolean = False

    ''' <summary>
    ''' Caption used by InfoBox; the delete prompts take their caption from the resource texts
    ''' instead.
    ''' </summary>
    Private MsgCaption As String = "GeODin FieldManager"

    Public Shared m_RootFolder As String
    Public Shared m_ProjektFolder As String
    Public Shared m_DrillFolder As String
    Public Shared m_GraphFolder As String
    Public Shared m_DrillFile As String
    Public Shared m_sysFolder As String
    Public Shared m_wbFolder As String
    Public Shared m_copy As String

    Public Shared m_PrjStatus As Boolean
    Public Shared m_DrillStatus As Boolean
    Public m_WbIndex As Integer

    Private m_input As FrmInput
    ''' <summary>
    ''' Shared, yet assigned through the instance method initClass, so the last instance initialised
    ''' decides the value seen everywhere.
    ''' </summary>
    Public Shared m_bohrung As clsBohrung
    Private m_xmlressources As clsXmlRessources

    Private dsSettings As New DataSet
    Private dsRoot As New DataSet

    Public Shared Property RootFolder() As String
        Get
            RootFolder = m_RootFolder
        End Get
        Set(ByVal Value As String)
            m_RootFolder = Value
        End Set
    End Property

    Public Shared Property ProjektFolder() As String
        Get
            ProjektFolder = m_ProjektFolder
        End Get
        Set(ByVal Value As String)
            m_ProjektFolder = Value
        End Set
    End Property

    Public Shared Property DrillFolder() As String
        Get
            DrillFolder = m_DrillFolder
        End Get
        Set(ByVal Value As String)
            m_DrillFolder = Value
        End Set
    End Property

    Public Shared Property GraphFolder() As String
        Get
            GraphFolder = m_GraphFolder
        End Get
        Set(ByVal Value As String)
            m_GraphFolder = Value
        End Set
    End Property

    Public Shared Property DrillFile() As String
        Get
            DrillFile = m_DrillFile
        End Get
        Set(ByVal Value As String)
            m_DrillFile = Value
        End Set
    End Property

    ''' <summary>
    ''' Joins root, project and drill folder with backslashes, e.g. root D:\Root, project P1 and
    ''' drill B1 give D:\Root\P1\B1; assigning to it has no effect.
    ''' </summary>
    Public Shared Property activeDrillFolder() As String
        Get
            activeDrillFolder = m_RootFolder & "\" & m_ProjektFolder & "\" & m_DrillFolder
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Same path as activeDrillFolder with DrillFile appended; its setter also discards the value.
    ''' </summary>
    Public Shared Property activeDrillFile() As String
        Get
            activeDrillFile = m_RootFolder & "\" & m_ProjektFolder & "\" & m_DrillFolder & "\" & m_DrillFile
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public Shared Property SysFolder() As String
        Get
            SysFolder = m_sysFolder
        End Get
        Set(ByVal Value As String)
            m_sysFolder = Value
        End Set
    End Property

    Public Sub New()
        ' SysFolder keeps a trailing backslash, so file names are appended directly, as in
        ' SysFolder & "SYROOT.xml".
        SysFolder() = Path.GetDirectoryName([Assembly].GetExecutingAssembly().Location) & "\Ressourcen\"

        'Aufruf ReadPgmSettings
        readPgmSettings()
        ' Runs after readPgmSettings because it needs the root folder read from SYROOT.xml; if
        ' that read failed, m_RootFolder stays Nothing, CreateDirectory throws and only the error
        ' message appears.
        CreateFolder()

        m_wbFolder = m_sysFolder
        m_copy = String.Empty
        m_PrjStatus = False
        m_DrillStatus = False
    End Sub

    Public Sub readPgmSettings()
        Try

            ' Only the first row of the first table is read; a missing file, table, row or column
            ' throws and skips every later setting in this Try block.
            dsRoot.ReadXml(SysFolder & "SYROOT.xml")
            RootFolder = dsRoot.Tables(0).Rows(0).Item("RootFolder")

            dsSettings.ReadXml(SysFolder & "SYVAR.xml")
            GraphFolder = dsSettings.Tables(0).Rows(0).Item("GraphFolder")

            ' A flag becomes True only when the column holds the text Yes; any other text gives
            ' False.
            If dsSettings.Tables(0).Rows(0).Item("RFID") = "Yes" Then
                m_RFID = True
            Else
                m_RFID = False
            End If

            If dsSettings.Tables(0).Rows(0).Item("Barcode") = "Yes" Then
                m_Barcode = True
            Else
                m_Barcode = False
            End If

            If dsSettings.Tables(0).Rows(0).Item("Manuell") = "Yes" Then
                m_Manuell = True
            Else
                m_Manuell = False
            End If

            If dsSettings.Tables(0).Rows(0).Item("GPS") = "Yes" Then
                m_GPS = True
            Else
                m_GPS = False
            End If

        Catch ex As Exception
            ' Runs from the constructor, before initClass hands over the resource texts.
            InfoBox("Fehler beim Lesen der Ressourcen")
        End Try
    End Sub

    Public Sub writeSYROOT()
        Dim utf As New UTF8Encoding
        ' XmlTextWriter creates or overwrites SYROOT.xml, so afterwards the file holds only the
        ' current RootFolder.
        Dim xmlwriter As New XmlTextWriter(SysFolder() & "SYROOT.xml", utf)

        ' starting document
        With xmlwriter
            .Formatting = Formatting.Indented
            .Indentation = 4
            .WriteStartDocument()
            .WriteStartElement("Var")
            .WriteElementString("rootFolder", RootFolder)
            .WriteEndElement()
            .Close()
        End With

    End Sub

    Public Sub CreateFolder()
        Try
            ' CreateDirectory also creates missing parent folders; an error in either call skips
            ' the rest and shows the message.
            If Not System.IO.Directory.Exists(m_sysFolder) Then
                System.IO.Directory.CreateDirectory(m_sysFolder)
            End If
            If Not System.IO.Directory.Exists(m_RootFolder) Then
                System.IO.Directory.CreateDirectory(m_RootFolder)

            End If
        Catch ex As Exception
            InfoBox("Fehler beim Anlegen der Verzeichnisse")
        End Try
    End Sub

    ' Initialisieren der Klasse
    Public Sub initClass(ByVal input As Form, ByVal bohrung As clsBohrung, ByVal xmlresources As clsXmlRessources)
        ' The Form argument is narrowed to FrmInput on assignment, so passing another form type
        ' throws here.
        m_input = input
        m_bohrung = bohrung
        m_xmlressources = xmlresources
    End Sub

    ''' <summary>
    ''' An instance property over a shared field, so every clsGlobals instance sees the same value;
    ''' each constructor run resets it to False.
    ''' </summary>
    Public Property is_Drill_available() As Boolean
        Get
            is_Drill_available = m_DrillStatus
        End Get
        Set(ByVal value As Boolean)
            m_DrillStatus = value
        End Set
    End Property

    Public Property is_Projekt_available() As Boolean
        Get
            is_Projekt_available = m_PrjStatus
        End Get
        Set(ByVal value As Boolean)
            m_PrjStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Stores text in the shared buffer that GetStringCopy reads back; the constructor empties it.
    ''' </summary>
    Public Shared Function SetStringCopy(ByVal Str As String)
        m_copy = Str
    End Function

    Public Shared Function GetStringCopy() As String
        GetStringCopy = m_copy
    End Function

    ''' <summary>
    ''' Sets only the project mode flag on the input form before InitFrm, so InitFrm sees that mode;
    ''' other mode flags keep their values.
    ''' </summary>
    Public Sub projektAdd(ByVal AForm As FrmProjekt)
        m_input.m_Prj = True
        m_input.InitFrm(AForm, m_xmlressources)
    End Sub

    ''' <summary>
    ''' Same as projektAdd, but with the drill mode flag.
    ''' </summary>
    Public Sub locationAdd(ByVal AForm As FrmDrill)
        m_input.m_Drill = True
        m_input.InitFrm(AForm, m_xmlressources)
    End Sub

    Public Sub projektDel(ByVal AForm As FrmProjekt, ByVal AIndex As Integer)
        ' The prompt text is built from resource rows around the current ProjektFolder name.
        Dim msg As String = m_xmlressources.m_G_Row("MsgPrj") & " " & ProjektFolder & " " & m_xmlressources.m_G_Row("Msg1")
        Dim cap As String = m_xmlressources.m_C_Row("MsgCaption")
        Dim buttons As Integer = MessageBoxButtons.YesNo
        Dim response As DialogResult = MessageBox.Show(msg, cap, CType(buttons, MessageBoxButtons), MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

        If response = DialogResult.Yes Then
            Try
                ' Only an existing folder is deleted, together with everything under it; if it is
                ' missing, nothing is shown and the form is not refreshed.
                If System.IO.Directory.Exists(RootFolder & "\" & ProjektFolder) Then
                    Dim filename As String = RootFolder & "\" & ProjektFolder
                    System.IO.Directory.Delete(filename, True)
                    InfoBox(m_xmlressources.m_G_Row("Msg7") & " " & ProjektFolder & " " & m_xmlressources.m_G_Row("Msg6"))
                    AForm.Activated_Form("", AIndex)
                End If
            Catch ex As Exception
                ' Any exception from the delete, the message or the refresh ends here.
                InfoBox(ProjektFolder + m_xmlressources.m_G_Row("MsgDelErr"))
            End Try
        End If
    End Sub

    Public Sub locationDel(ByVal FrmDril As FrmDrill, ByVal AIndex As Integer)
        ' An index of -1 means no selection, so nothing is asked or deleted.
        If AIndex > -1 Then
            Dim msg As String = m_xmlressources.m_G_Row("MsgDrill") & " " & DrillFolder & " " & m_xmlressources.m_G_Row("Msg5") & " " & m_xmlressources.m_G_Row("Msg1")
            Dim cap As String = m_xmlressources.m_C_Row("MsgCaption")
            Dim buttons As Integer = MessageBoxButtons.YesNo
            Dim response As DialogResult = MessageBox.Show(msg, cap, CType(buttons, MessageBoxButtons), MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

            If response = DialogResult.Yes Then
                Try
                    If System.IO.Directory.Exists(activeDrillFolder) Then
                        ' Deletes the folder built from the current root, project and drill names,
                        ' then drops that drill name from the list box.
                        System.IO.Directory.Delete(activeDrillFolder, True)
                        FrmDril.lstBohrung.Items.Remove(DrillFolder)
                        InfoBox(m_xmlressources.m_G_Row("Msg8") & " " & DrillFolder + " " + m_xmlressources.m_G_Row("Msg6"))
                    End If
                Catch ex As Exception
                    InfoBox(ProjektFolder + m_xmlressources.m_G_Row("MsgDelErr"))
                End Try
                ' Runs after every Yes answer, whether the folder existed, was deleted or the
                ' delete failed.
                FrmDril.Activated_Form("", AIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' RenameLocation and CloneLocation follow the same pattern as the add methods, each setting
    ''' its own mode flag on the input form before InitFrm.
    ''' </summary>
    Public Sub RenameLocation(ByVal AForm As FrmDrill)
        m_input.m_DrillRename = True
        m_input.InitFrm(AForm, m_xmlressources)
    End Sub

    Public Sub CloneLocation(ByVal AForm As FrmDrill)
        m_input.m_DrillCpy = True
        m_input.InitFrm(AForm, m_xmlressources)
    End Sub

    ''' <summary>
    ''' Shows an information box with the fixed caption and a single OK button.
    ''' </summary>
    Private Sub InfoBox(ByVal AMessage As String)
        MessageBox.Show(AMessage, Me.MsgCaption, MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
    End Sub

End Class
