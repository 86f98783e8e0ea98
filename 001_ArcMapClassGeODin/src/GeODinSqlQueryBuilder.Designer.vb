<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GeODinSqlQueryBuilder
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GeODinSqlQueryBuilder))
        Me.CtrQueryBuilder = New ActiveDatabaseSoftware.ActiveQueryBuilder.QueryBuilder()
        Me.FrmBtnCancel = New System.Windows.Forms.Button()
        Me.FrmBtnAccept = New System.Windows.Forms.Button()
        Me.FrmPnlFooter = New System.Windows.Forms.Panel()
        Me.FrmSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.RtfSQL = New System.Windows.Forms.RichTextBox()
        Me.CtrPlainTextSqlBuilder = New ActiveDatabaseSoftware.ActiveQueryBuilder.PlainTextSQLBuilder(Me.components)
        Me.FrmPnlFooter.SuspendLayout()
        Me.FrmSplitContainer.Panel1.SuspendLayout()
        Me.FrmSplitContainer.Panel2.SuspendLayout()
        Me.FrmSplitContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'CtrQueryBuilder
        '
        Me.CtrQueryBuilder.AddObjectFormOptions.MinimumSize = New System.Drawing.Size(430, 430)
        Me.CtrQueryBuilder.CriteriaListOptions.CriteriaListFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtrQueryBuilder.DiagramObjectColor = System.Drawing.SystemColors.Window
        Me.CtrQueryBuilder.DiagramObjectFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtrQueryBuilder.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CtrQueryBuilder.FieldListOptions.DescriptionColumnOptions.Color = System.Drawing.Color.LightBlue
        Me.CtrQueryBuilder.FieldListOptions.MarkColumnOptions.PKIcon = CType(resources.GetObject("resource.PKIcon"), System.Drawing.Image)
        Me.CtrQueryBuilder.FieldListOptions.NameColumnOptions.Color = System.Drawing.SystemColors.WindowText
        Me.CtrQueryBuilder.FieldListOptions.NameColumnOptions.PKColor = System.Drawing.SystemColors.WindowText
        Me.CtrQueryBuilder.FieldListOptions.TypeColumnOptions.Color = System.Drawing.SystemColors.GrayText
        Me.CtrQueryBuilder.FocusedDiagramObjectColor = System.Drawing.SystemColors.Window
        Me.CtrQueryBuilder.Location = New System.Drawing.Point(0, 0)
        Me.CtrQueryBuilder.MetadataProvider = Nothing
        Me.CtrQueryBuilder.MetadataTreeOptions.ImageList = Nothing
        Me.CtrQueryBuilder.MetadataTreeOptions.ProceduresNodeText = Nothing
        Me.CtrQueryBuilder.MetadataTreeOptions.SynonymsNodeText = Nothing
        Me.CtrQueryBuilder.MetadataTreeOptions.TablesNodeText = Nothing
        Me.CtrQueryBuilder.MetadataTreeOptions.TreeWidth = 200
        Me.CtrQueryBuilder.MetadataTreeOptions.ViewsNodeText = Nothing
        Me.CtrQueryBuilder.Name = "CtrQueryBuilder"
        Me.CtrQueryBuilder.QueryStructureTreeOptions.ImageList = Nothing
        Me.CtrQueryBuilder.QueryStructureTreeOptions.TreeVisible = False
        Me.CtrQueryBuilder.ShowTabIcons = False
        Me.CtrQueryBuilder.Size = New System.Drawing.Size(854, 410)
        Me.CtrQueryBuilder.SleepModeText = Nothing
        Me.CtrQueryBuilder.SnapSize = New System.Drawing.Size(5, 5)
        Me.CtrQueryBuilder.SyntaxProvider = Nothing
        Me.CtrQueryBuilder.TabIndex = 0
        Me.CtrQueryBuilder.TreeFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CtrQueryBuilder.UseAltNames = False
        '
        'FrmBtnCancel
        '
        Me.FrmBtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FrmBtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.FrmBtnCancel.Location = New System.Drawing.Point(761, 5)
        Me.FrmBtnCancel.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.FrmBtnCancel.Name = "FrmBtnCancel"
        Me.FrmBtnCancel.Size = New System.Drawing.Size(90, 25)
        Me.FrmBtnCancel.TabIndex = 2
        Me.FrmBtnCancel.Text = "Cancel"
        Me.FrmBtnCancel.UseVisualStyleBackColor = True
        '
        'FrmBtnAccept
        '
        Me.FrmBtnAccept.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FrmBtnAccept.Location = New System.Drawing.Point(656, 5)
        Me.FrmBtnAccept.Margin = New System.Windows.Forms.Padding(10, 3, 3, 3)
        Me.FrmBtnAccept.Name = "FrmBtnAccept"
        Me.FrmBtnAccept.Size = New System.Drawing.Size(90, 25)
        Me.FrmBtnAccept.TabIndex = 3
        Me.FrmBtnAccept.Text = "Ok"
        Me.FrmBtnAccept.UseVisualStyleBackColor = True
        '
        'FrmPnlFooter
        '
        Me.FrmPnlFooter.Controls.Add(Me.FrmBtnCancel)
        Me.FrmPnlFooter.Controls.Add(Me.FrmBtnAccept)
        Me.FrmPnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FrmPnlFooter.Location = New System.Drawing.Point(1, 552)
        Me.FrmPnlFooter.Margin = New System.Windows.Forms.Padding(0)
        Me.FrmPnlFooter.Name = "FrmPnlFooter"
        Me.FrmPnlFooter.Size = New System.Drawing.Size(854, 33)
        Me.FrmPnlFooter.TabIndex = 4
        '
        'FrmSplitContainer
        '
        Me.FrmSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FrmSplitContainer.Location = New System.Drawing.Point(1, 1)
        Me.FrmSplitContainer.Margin = New System.Windows.Forms.Padding(0)
        Me.FrmSplitContainer.Name = "FrmSplitContainer"
        Me.FrmSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'FrmSplitContainer.Panel1
        '
        Me.FrmSplitContainer.Panel1.Controls.Add(Me.CtrQueryBuilder)
        '
        'FrmSplitContainer.Panel2
        '
        Me.FrmSplitContainer.Panel2.Controls.Add(Me.RtfSQL)
        Me.FrmSplitContainer.Size = New System.Drawing.Size(854, 551)
        Me.FrmSplitContainer.SplitterDistance = 410
        Me.FrmSplitContainer.TabIndex = 5
        '
        'RtfSQL
        '
        Me.RtfSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RtfSQL.Location = New System.Drawing.Point(0, 0)
        Me.RtfSQL.Name = "RtfSQL"
        Me.RtfSQL.Size = New System.Drawing.Size(854, 137)
        Me.RtfSQL.TabIndex = 0
        Me.RtfSQL.Text = ""
        '
        'CtrPlainTextSqlBuilder
        '
        Me.CtrPlainTextSqlBuilder.QueryBuilder = Me.CtrQueryBuilder
        Me.CtrPlainTextSqlBuilder.UseAltNames = False
        '
        'GeODinSqlQueryBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.FrmBtnCancel
        Me.ClientSize = New System.Drawing.Size(856, 586)
        Me.Controls.Add(Me.FrmSplitContainer)
        Me.Controls.Add(Me.FrmPnlFooter)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "GeODinSqlQueryBuilder"
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Text = "GeODinQueryBuilder"
        Me.FrmPnlFooter.ResumeLayout(False)
        Me.FrmSplitContainer.Panel1.ResumeLayout(False)
        Me.FrmSplitContainer.Panel2.ResumeLayout(False)
        Me.FrmSplitContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CtrQueryBuilder As ActiveDatabaseSoftware.ActiveQueryBuilder.QueryBuilder
    Friend WithEvents FrmBtnCancel As System.Windows.Forms.Button
    Friend WithEvents FrmBtnAccept As System.Windows.Forms.Button
    Friend WithEvents FrmPnlFooter As System.Windows.Forms.Panel
    Friend WithEvents FrmSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents RtfSQL As System.Windows.Forms.RichTextBox
    Friend WithEvents CtrPlainTextSqlBuilder As ActiveDatabaseSoftware.ActiveQueryBuilder.PlainTextSQLBuilder
End Class
