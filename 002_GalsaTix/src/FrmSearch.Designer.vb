<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmSearch
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich. Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mnu = New System.Windows.Forms.MainMenu
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.rbSchluessel = New System.Windows.Forms.RadioButton
        Me.lstSearch = New System.Windows.Forms.ListBox
        Me.rbKlartext = New System.Windows.Forms.RadioButton
        Me.txtSearch = New System.Windows.Forms.TextBox
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.ListView1 = New System.Windows.Forms.ListView
        Me.lblSearch = New System.Windows.Forms.Label
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnKill = New System.Windows.Forms.Button
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.DataGridTextBoxColumn1 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.DataGridTextBoxColumn2 = New System.Windows.Forms.DataGridTextBoxColumn
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnu
        '
        Me.mnu.MenuItems.Add(Me.MenuItem1)
        Me.mnu.MenuItems.Add(Me.MenuItem2)
        Me.mnu.MenuItems.Add(Me.MenuItem4)
        Me.mnu.MenuItems.Add(Me.MenuItem3)
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "Liste"
        '
        'MenuItem2
        '
        Me.MenuItem2.Text = "Tabelle"
        '
        'MenuItem4
        '
        Me.MenuItem4.Text = "View"
        '
        'MenuItem3
        '
        Me.MenuItem3.Text = "zurück"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.rbSchluessel)
        Me.Panel1.Controls.Add(Me.lstSearch)
        Me.Panel1.Controls.Add(Me.rbKlartext)
        Me.Panel1.Controls.Add(Me.txtSearch)
        Me.Panel1.Location = New System.Drawing.Point(0, 30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(240, 220)
        '
        'rbSchluessel
        '
        Me.rbSchluessel.Location = New System.Drawing.Point(156, 30)
        Me.rbSchluessel.Name = "rbSchluessel"
        Me.rbSchluessel.Size = New System.Drawing.Size(81, 20)
        Me.rbSchluessel.TabIndex = 5
        Me.rbSchluessel.Text = "Schlüssel"
        '
        'lstSearch
        '
        Me.lstSearch.Location = New System.Drawing.Point(0, 56)
        Me.lstSearch.Name = "lstSearch"
        Me.lstSearch.Size = New System.Drawing.Size(240, 156)
        Me.lstSearch.TabIndex = 5
        '
        'rbKlartext
        '
        Me.rbKlartext.Location = New System.Drawing.Point(0, 30)
        Me.rbKlartext.Name = "rbKlartext"
        Me.rbKlartext.Size = New System.Drawing.Size(79, 20)
        Me.rbKlartext.TabIndex = 4
        Me.rbKlartext.Text = "Klartext"
        '
        'txtSearch
        '
        Me.txtSearch.Location = New System.Drawing.Point(0, 3)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(237, 21)
        Me.txtSearch.TabIndex = 4
        Me.txtSearch.Text = "txtSearch"
        '
        'DataGrid1
        '
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DataGrid1.Location = New System.Drawing.Point(0, 0)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.Size = New System.Drawing.Size(240, 220)
        Me.DataGrid1.TabIndex = 1
        Me.DataGrid1.TableStyles.Add(Me.DataGridTableStyle1)
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(0, 0)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(240, 220)
        Me.ListView1.TabIndex = 2
        '
        'lblSearch
        '
        Me.lblSearch.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSearch.Location = New System.Drawing.Point(0, 5)
        Me.lblSearch.Name = "lblSearch"
        Me.lblSearch.Size = New System.Drawing.Size(240, 20)
        Me.lblSearch.Text = "Suchbegriff"
        Me.lblSearch.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(0, 274)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(120, 20)
        Me.btnAdd.TabIndex = 4
        Me.btnAdd.Text = "add"
        '
        'btnKill
        '
        Me.btnKill.Location = New System.Drawing.Point(120, 274)
        Me.btnKill.Name = "btnKill"
        Me.btnKill.Size = New System.Drawing.Size(120, 20)
        Me.btnKill.TabIndex = 5
        Me.btnKill.Text = "kill"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.DataGrid1)
        Me.Panel2.Location = New System.Drawing.Point(246, 30)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(240, 220)
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.ListView1)
        Me.Panel3.Location = New System.Drawing.Point(498, 30)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(240, 220)
        '
        'DataGridTableStyle1
        '
        Me.DataGridTableStyle1.GridColumnStyles.Add(Me.DataGridTextBoxColumn1)
        Me.DataGridTableStyle1.GridColumnStyles.Add(Me.DataGridTextBoxColumn2)
        '
        'DataGridTextBoxColumn2
        '
        Me.DataGridTextBoxColumn2.Width = 190
        '
        'FrmSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.LightGray
        Me.ClientSize = New System.Drawing.Size(780, 294)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.btnKill)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lblSearch)
        Me.Controls.Add(Me.Panel1)
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Menu = Me.mnu
        Me.Name = "FrmSearch"
        Me.Text = "FrmSearch"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private mnu As System.Windows.Forms.MainMenu
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents lblSearch As System.Windows.Forms.Label
    Friend WithEvents lstSearch As System.Windows.Forms.ListBox
    Friend WithEvents rbSchluessel As System.Windows.Forms.RadioButton
    Friend WithEvents rbKlartext As System.Windows.Forms.RadioButton
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnKill As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DataGridTextBoxColumn1 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn2 As System.Windows.Forms.DataGridTextBoxColumn

End Class
