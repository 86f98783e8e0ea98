' Hosts a visual SQL query builder dialog that edits the SQL of a GeODinQuery passed in through
' the form's Tag. On load it opens a connection from the query's database, limits the visible
' tables with that database's object and schema masks, and loads the existing SQL. On closing it
' disposes the syntax provider and that connection. A plain-text view mirrors the builder's SQL
' into a rich text box, where keywords are coloured on every change and edits are parsed back into
' the builder when the box loses focus. Accepting runs the query's required-field check and writes
' the SQL back only when that check returns OK.
Imports ActiveDatabaseSoftware.ActiveQueryBuilder
Imports System.Data.OleDb

Public Class GeODinSqlQueryBuilder

    ''' <summary>
    ''' Keyword pattern used case-insensitively; the \b anchors match whole words only, so "select"
    ''' inside "selected" stays uncoloured, and two-word keywords such as "order by" match only with
    ''' exactly one space between the words.
    ''' </summary>
    Private _SqlKeyWords As String = "" + _
    "\b(select|from|where|and|or|order by|group by|on|as|drop|delete|insert|update|inner|join|outer)\b"

    ''' <summary>
    ''' Optionally resets all text to black, colours every regex match blue, then puts the caret
    ''' back at the earlier selection start with zero length, so the extent of any earlier selection
    ''' is lost. Nothing happens for an empty pattern or an empty box.
    ''' </summary>
    Private Sub SearchRichTextBox(ByVal Pattern As String, _
                                  ByVal HighlightColor As Color, _
                                  ByVal rtb As RichTextBox, _
                                  Optional ByVal RemovePreviousHighlight As Boolean = True)

    If (Not String.IsNullOrEmpty(Pattern) AndAlso rtb.TextLength > 0) Then
        If HighlightColor = Color.Empty Then HighlightColor = Color.Yellow
        Dim CurrentPosition As Integer = rtb.SelectionStart
        If RemovePreviousHighlight Then
            ' Select all and set to Black
            rtb.SelectAll()
            rtb.SelectionColor = Color.Black
        End If
        Dim rgx As New System.Text.RegularExpressions.Regex(Pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Cycle through the Matches and highlight each one
        For Each m As System.Text.RegularExpressions.Match In rgx.Matches(rtb.Text)
            With rtb
                ' Example: in "select a from b" the matches are index 0 length 6 and index 9
                ' length 4, each selected and coloured in turn.
                .Select(m.Index, m.Length)
                .SelectionColor = Color.Blue
            End With
        Next
        ' Set cursor back to the last position
        rtb.Select(CurrentPosition, 0)
    End If
    End Sub

    Private Sub GeODinSqlQueryBuilder_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The Nothing checks cover a Load that failed before the providers were attached to the
        ' control.
        If CtrQueryBuilder.SyntaxProvider IsNot Nothing Then CtrQueryBuilder.SyntaxProvider.Dispose()
        If CtrQueryBuilder.MetadataProvider IsNot Nothing AndAlso CtrQueryBuilder.MetadataProvider.Connection IsNot Nothing Then
            CtrQueryBuilder.MetadataProvider.Connection.Dispose()
        End If
    End Sub

    Private Sub GeODinSqlQueryBuilder_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        Dim oUniversalSyntaxProvider As New UniversalSyntaxProvider
        Dim oOleDbMetadataProvider As New OLEDBMetadataProvider


        ' -- show (only) tables from the geodin user
        Try
            ' The caller must put a GeODinQuery into Tag before showing the form; a missing or
            ' different Tag ends in the Catch below.
            Dim oGeODinQuery As GeODinQuery = CType(Me.Tag, GeODinQuery)

            ' -- set connection of metadataprovier
            Dim oConn As IDbConnection = GeODinDatabase.NewConnection(oGeODinQuery.Database.ADOConnection)
            oOleDbMetadataProvider.Connection = oConn

            With CtrQueryBuilder
                .MetadataProvider = oOleDbMetadataProvider
                .SyntaxProvider = oUniversalSyntaxProvider
                ' Filter the aviable tables
                Dim filter As MetadataFilterItem = .MetadataFilter.Add()
                filter.Exclude = False
                filter.ObjectMask = oGeODinQuery.Database.ObjectMask
                filter.SchemaMask = oGeODinQuery.Database.SchemaMask

                CtrQueryBuilder.SQL = oGeODinQuery.SQL

                ' -- Aktualisiert die Metadaten
                CtrQueryBuilder.RefreshMetadata()
            End With

        Catch ex As Exception
            ' Only the syntax provider is disposed here, and the dialog still opens after the
            ' message.
            oUniversalSyntaxProvider.Dispose()
            Dim sMsg As String = "Fehlermeldung: " + ex.Message + vbCrLf + "Fehlerort: " + ex.StackTrace

            MsgBox(sMsg, MsgBoxStyle.Critical, "Fehler")
        End Try

    End Sub

    Private Sub BtnFrmCancel_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles FrmBtnCancel.Click
        '-- Nichts machen, bearbeitung wurde abgebrochen
    End Sub

    Private Sub BtnFrmAccept_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) Handles FrmBtnAccept.Click


        Try
            Dim oGeODinQuery As GeODinQuery = CType(Me.Tag, GeODinQuery)

            ' -- Prüft vor oder nach dem Übernehmen ob der PK verändert wurde
            Dim oResult As DialogResult = oGeODinQuery.SqlRequiredFieldChecker(CType(CtrQueryBuilder.Query, SubQuery).FirstSelect.SQL.ToString)
            Select Case oResult
                Case DialogResult.OK
                    ' -- Prüfung bestanden
                    oGeODinQuery.SQL = CType(CtrQueryBuilder.Query, SubQuery).FirstSelect.SQL.ToString
                    ' Setting DialogResult closes a modal dialog and signals the caller to read
                    ' the updated SQL; the Cancel and Retry branches leave the query's SQL
                    ' unchanged.
                    Me.DialogResult = DialogResult.OK
                Case DialogResult.Cancel
                    ' -- Prüfung bestanden, aber mit Warnung
                    Me.Close()
                Case DialogResult.Retry
                    ' -- Prüfung bestanden, aber Daten wurden borniert
                Case Else
                    Dim strMsg As String = String.Format("Unknown return value »{1}« by {0}.", _
                                                            "GeODinQuery.SqlRequiredFieldChecker", _
                                                             CType(oResult, System.Enum).ToString())

                    GeODinModule.gGeODin.Log.Critical(String.Format("{1} - {2}", vbCrLf, System.Reflection.MethodBase.GetCurrentMethod.Name, strMsg))
                    MsgBox(String.Format("{1}...{0}{2}", vbCrLf, System.Reflection.MethodBase.GetCurrentMethod.Name, strMsg), MsgBoxStyle.Critical, "GeODin")
                    ' The thrown exception is caught by this method's own Catch below and shown as
                    ' a second message box.
                    Throw New System.ApplicationException(strMsg)
            End Select

        Catch ex As Exception
            Dim sMsg As String = "Fehlermeldung: " + ex.Message + vbCrLf + "Fehlerort: " + ex.StackTrace
            MsgBox(sMsg, MsgBoxStyle.Critical, "Fehler")
        End Try

    End Sub

    Private Sub CtrPlainTextSqlBuilder_SQLUpdated(ByVal sender As Object, ByVal e As EventArgs) Handles CtrPlainTextSqlBuilder.SQLUpdated
        ' Setting Text raises RtfSQL.TextChanged, which recolours the keywords.
        RtfSQL.Text = CtrPlainTextSqlBuilder.SQL
    End Sub

    ''' <summary>
    ''' Edits in the text box reach the builder only when focus leaves it; text the builder cannot
    ''' parse is reported in a message box.
    ''' </summary>
    Private Sub RtfSQL_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles RtfSQL.Leave
        Try
            ' Update SQL from text
            CtrQueryBuilder.SQL = RtfSQL.Text
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Parsing error")
        End Try
    End Sub

    Private Sub RtfSQL_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RtfSQL.TextChanged
        ' Recolours the whole text on each change, resetting it to black first.
        SearchRichTextBox(_SqlKeyWords, Color.Blue, RtfSQL)
    End Sub
End Class
