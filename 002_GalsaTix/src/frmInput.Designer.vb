<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmInput
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.lblPrjAdd = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.txtInput = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'lblPrjAdd
        '
        Me.lblPrjAdd.Location = New System.Drawing.Point(5, 12)
        Me.lblPrjAdd.Name = "lblPrjAdd"
        Me.lblPrjAdd.Size = New System.Drawing.Size(230, 79)
        Me.lblPrjAdd.Text = "lblPrjAdd"
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(3, 121)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 20)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "anlegen"
        '
        'btnExit
        '
        Me.btnExit.Location = New System.Drawing.Point(136, 121)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(100, 20)
        Me.btnExit.TabIndex = 2
        Me.btnExit.Text = "abbrechen"
        '
        'txtInput
        '
        Me.txtInput.Location = New System.Drawing.Point(3, 94)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(237, 21)
        Me.txtInput.TabIndex = 3
        Me.txtInput.Text = "txtInput"
        '
        'FrmInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.Controls.Add(Me.txtInput)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblPrjAdd)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "FrmInput"
        Me.Text = "FrmInput"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents lblPrjAdd As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents txtInput As System.Windows.Forms.TextBox
End Class
