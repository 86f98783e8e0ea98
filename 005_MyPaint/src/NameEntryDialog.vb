' Collects a sketch name without extension and stores it in shared properties, so callers can read
' File after the dialog closes. The menu command rejects empty input and copies the text to File.
' It closes the dialog only if FindIvalidChars finds no disallowed characters. Otherwise
' OnInvalidChars is raised for each bad character, and counter keeps its position so setFilename
' can restore the text and highlight it.
Imports System
Imports System.IO
Imports System.Text.RegularExpressions

Public Class NameEntryDialog
    ''' <summary>
    ''' Index of the last invalid character found by FindIvalidChars; setFilename selects the
    ''' character at this position.
    ''' </summary>
    Private counter As Integer

#Region "Properties"
    Private Shared m_File As String
    Private Shared m_Folder As String
    Private Shared m_InvalidChar As String
#End Region

#Region "Events"
    Public Event OnBmpFileName(ByVal AString As String)
    Public Event OnInvalidChars(ByVal AString As String)
#End Region


#Region "Page Load"
    Private Sub frmSave_Load(ByVal sender As Object, _
    ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "Geben Sie hier den Namen für die Skizze ohne Endung an. Die Dateierweiterung wird automatisch eingefügt."
        txtName.Focus()
        InputPanel1.Enabled = True
    End Sub
#End Region


#Region "Property Declarations"
    Public Shared Property Folder() As String
        Get
            Return m_Folder
        End Get
        Set(ByVal Value As String)
            m_Folder = Value
        End Set
    End Property

    Public Shared Property File() As String
        Get
            Return m_File
        End Get
        Set(ByVal Value As String)
            m_File = Value
        End Set
    End Property


    Private Shared m_saved As Boolean = False
    Public Shared Property Saved() As Boolean
        Get
            Return m_saved
        End Get
        Set(ByVal Value As Boolean)
            m_saved = Value
        End Set
    End Property
#End Region

#Region "Menu"

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click

        If txtName.Text = String.Empty Then
            MessageBox.Show("Bitte geben sie einen Dateinamen an", "GeODin FieldManager", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            Return
        End If

        'Speicher den Dateinamen
        File = txtName.Text
        ' File is assigned before the check, so it still holds the rejected text when the dialog
        ' stays open.
        If FindIvalidChars(File) Then
            Return
        End If

        InputPanel1.Enabled = False
        Me.Close()

    End Sub
#End Region


    Public Function FindIvalidChars(ByVal AString As String) As Boolean
        Dim Result As Boolean = False
        ' The pattern is tested against one character at a time, so it accepts only ASCII letters,
        ' digits, ß, underscore and hyphen; for "my sketch" the space at index 2 fails.
        Dim Regex As New Regex("[a-zA-Z0-9ß_-]")
        Dim i As Integer
        ' The loop does not stop at the first hit, so with two bad characters the event fires
        ' twice and counter ends on the later index; an empty string returns False.
        For i = 0 To AString.Length - 1
            If Not Regex.IsMatch(CStr(AString(i))) Then
                Result = True
                m_InvalidChar = CStr(AString(i))
                counter = i
                RaiseEvent OnInvalidChars(CStr(AString(i)))

            End If
        Next

        Return Result
    End Function

    Public Sub setFocus()
        txtName.Focus()
    End Sub

    Public Sub setFilename()
        txtName.Text = File
        txtName.Focus()
        txtName.Select(counter, 1)
    End Sub


End Class
