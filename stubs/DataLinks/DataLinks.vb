' Stand-in for Windows' ADO connection object and its Data Link dialog (MSDASC), which the
' plug-in 001 uses to build and edit connection strings. The dialog here is a small form that asks
' for the connection string as text.
Namespace ADODB
    Public Interface Connection
        Property ConnectionString As String
    End Interface

    Public Class ConnectionClass
        Implements Connection
        Public Property ConnectionString As String = "" Implements Connection.ConnectionString
    End Class
End Namespace

Namespace MSDASC
    Public Interface DataLinks
        Property hWnd As Integer
        Function PromptNew() As Object
        Function PromptEdit(ByRef ppADOConnection As Object) As Boolean
    End Interface

    Public Class DataLinksClass
        Implements DataLinks

        Public Property hWnd As Integer Implements DataLinks.hWnd

        ''' <summary>A new connection with the string entered, or Nothing on cancel.</summary>
        Public Function PromptNew() As Object Implements DataLinks.PromptNew
            Dim lText As String = Prompt("")
            If lText Is Nothing Then Return Nothing
            Return New ADODB.ConnectionClass With {.ConnectionString = lText}
        End Function

        ''' <summary>Lets the user edit the connection's string; False on cancel.</summary>
        Public Function PromptEdit(ByRef ppADOConnection As Object) As Boolean Implements DataLinks.PromptEdit
            Dim lConnection As ADODB.Connection = CType(ppADOConnection, ADODB.Connection)
            Dim lText As String = Prompt(lConnection.ConnectionString)
            If lText Is Nothing Then Return False
            lConnection.ConnectionString = lText
            Return True
        End Function

        Private Function Prompt(ByVal aText As String) As String
            Using lForm As New Form With {.Text = "Data Link Properties", .Size = New Size(480, 130), .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterScreen}
                Dim lLabel As New Label With {.Text = "Connection string:", .Dock = DockStyle.Top}
                Dim lBox As New TextBox With {.Text = aText, .Dock = DockStyle.Top}
                Dim lButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 32}
                Dim lCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
                Dim lOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                lButtons.Controls.AddRange(New Control() {lCancel, lOk})
                lForm.Controls.AddRange(New Control() {lBox, lLabel, lButtons})
                lForm.AcceptButton = lOk
                lForm.CancelButton = lCancel
                If lForm.ShowDialog() <> DialogResult.OK Then Return Nothing
                Return lBox.Text
            End Using
        End Function
    End Class
End Namespace
