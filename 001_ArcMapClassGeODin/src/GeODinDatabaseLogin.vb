''' <summary>
''' A login dialog for the GeODinDatabase object handed over in the form's Tag, which must be set
''' before the form loads, since Load reads Name and DbUsr from it at once. The password box always
''' starts empty. OK writes the typed user and password back into that same object, logs any failure
''' and still closes with DialogResult.OK. Cancel closes without writing anything.
''' </summary>
Public Class GeODinDatabaseLogin

    Private Sub GeODinDatabaseLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim theGeODinDatabase As GeODinDatabase = Me.Tag
        txtName.Text = theGeODinDatabase.Name
        txtUsr.Text = theGeODinDatabase.DbUsr
        txtPwd.Text = ""

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Try
            Dim theGeODinDatabase As GeODinDatabase = Me.Tag
            theGeODinDatabase.DbUsr = txtUsr.Text
            theGeODinDatabase.DbPwd = txtPwd.Text

        Catch ex As Exception

            gGeODin.Log.Critical("GeODinDatabaseLogin.OK_Button_Click", ex.Message, ex.StackTrace)
        End Try

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub


End Class
