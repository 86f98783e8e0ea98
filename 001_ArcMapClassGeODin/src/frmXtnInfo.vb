''' <summary>
''' The extension's info box: its name and build, description, copyright and team.
''' </summary>
Public Class frmXtnInfo
    Inherits Form

    Public Sub New()
        Dim lText As New Label With {.Dock = DockStyle.Fill, .Padding = New Padding(8)}
        Dim lOk As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        With GeODinModule.gGeODin
            ' The four texts are separated by blank lines, with the licence info first. The form
            ' relies on gGeODin being set before it is built.
            lText.Text = String.Join(vbCrLf & vbCrLf, GeODinExtension.GetLicenceInfo(), .GetResTerm("xtnInfoDescription"), _
                                     .GetResTerm("xtnInfoCopyright"), .GetResTerm("xtnInfoTeam"))
        End With
        ' The label is added before the bottom-docked button, so the button docks first and the
        ' label fills the rest.
        Controls.Add(lText)
        Controls.Add(lOk)
        AcceptButton = lOk
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        Size = New Size(380, 260)
    End Sub
End Class
