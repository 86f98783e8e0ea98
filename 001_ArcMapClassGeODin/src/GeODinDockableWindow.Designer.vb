<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GeODinDockableWindow
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GeODinDockableWindow))
        Me.labelPlaceholder = New System.Windows.Forms.Label
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.panTools = New System.Windows.Forms.Panel
        Me.labTools = New System.Windows.Forms.Label
        Me.panDatabase = New System.Windows.Forms.Panel
        Me.TVwDatabases = New System.Windows.Forms.TreeView
        Me.panSystem = New System.Windows.Forms.Panel
        Me.labSystem = New System.Windows.Forms.Label
        Me.TSItemDatabaseNew = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemDatabaseSep = New System.Windows.Forms.ToolStripSeparator
        Me.ConMenDatabaseAdd = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSItemDatabaseAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.ConMenDatabase = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSItemDatabaseLyrUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemDatabaseLyrSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.TSItemDatabaseOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemDatabaseClose = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemDatabaseCnnEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemDatabaseCnnRename = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemDatabaseCnnRm = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.TSItemDatabaseProps = New System.Windows.Forms.ToolStripMenuItem
        Me.ConMenDatabaseRoot = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSItemDatabaseRootLyrUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemDatabaseRootLyrSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.TSItemDatabaseRootRmAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.TSItemProps = New System.Windows.Forms.ToolStripMenuItem
        Me.ConMenProject = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSItemProjectLyrUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemProjectLyrSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.TSItemProjectOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemProjectUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemProjectClose = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemProjectComSelLoc = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemProjectRemove = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.TSItemProjectProps = New System.Windows.Forms.ToolStripMenuItem
        Me.ConMenQuery = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSItemQueryLyrUpdateAll = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemQueryLyrUpdate = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemQueryLyr = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemQueryLyrSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.TSItemQueryNew = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemQueryEdt = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemQueryRename = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemQueryRm = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemQueryRmAll = New System.Windows.Forms.ToolStripMenuItem
        Me.TSItemQueryUpdAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.TSItemQueryProps = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton
        Me.panTools.SuspendLayout()
        Me.panDatabase.SuspendLayout()
        Me.panSystem.SuspendLayout()
        Me.ConMenDatabaseAdd.SuspendLayout()
        Me.ConMenDatabase.SuspendLayout()
        Me.ConMenDatabaseRoot.SuspendLayout()
        Me.ConMenProject.SuspendLayout()
        Me.ConMenQuery.SuspendLayout()
        Me.SuspendLayout()
        '
        'labelPlaceholder
        '
        resources.ApplyResources(Me.labelPlaceholder, "labelPlaceholder")
        Me.labelPlaceholder.Name = "labelPlaceholder"
        Me.HelpProvider1.SetShowHelp(Me.labelPlaceholder, CType(resources.GetObject("labelPlaceholder.ShowHelp"), Boolean))
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'panTools
        '
        Me.panTools.Controls.Add(Me.labTools)
        Me.HelpProvider1.SetHelpNavigator(Me.panTools, CType(resources.GetObject("panTools.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.panTools, resources.GetString("panTools.HelpString"))
        resources.ApplyResources(Me.panTools, "panTools")
        Me.panTools.Name = "panTools"
        Me.HelpProvider1.SetShowHelp(Me.panTools, CType(resources.GetObject("panTools.ShowHelp"), Boolean))
        '
        'labTools
        '
        resources.ApplyResources(Me.labTools, "labTools")
        Me.labTools.Name = "labTools"
        Me.HelpProvider1.SetShowHelp(Me.labTools, CType(resources.GetObject("labTools.ShowHelp"), Boolean))
        '
        'panDatabase
        '
        Me.panDatabase.Controls.Add(Me.TVwDatabases)
        Me.HelpProvider1.SetHelpNavigator(Me.panDatabase, CType(resources.GetObject("panDatabase.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.panDatabase, resources.GetString("panDatabase.HelpString"))
        resources.ApplyResources(Me.panDatabase, "panDatabase")
        Me.panDatabase.Name = "panDatabase"
        Me.HelpProvider1.SetShowHelp(Me.panDatabase, CType(resources.GetObject("panDatabase.ShowHelp"), Boolean))
        '
        'TVwDatabases
        '
        Me.TVwDatabases.AllowDrop = True
        resources.ApplyResources(Me.TVwDatabases, "TVwDatabases")
        Me.HelpProvider1.SetHelpNavigator(Me.TVwDatabases, CType(resources.GetObject("TVwDatabases.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.TVwDatabases.Name = "TVwDatabases"
        Me.TVwDatabases.Nodes.AddRange(New System.Windows.Forms.TreeNode() {CType(resources.GetObject("TVwDatabases.Nodes"), System.Windows.Forms.TreeNode)})
        Me.HelpProvider1.SetShowHelp(Me.TVwDatabases, CType(resources.GetObject("TVwDatabases.ShowHelp"), Boolean))
        '
        'panSystem
        '
        Me.panSystem.Controls.Add(Me.labSystem)
        Me.HelpProvider1.SetHelpNavigator(Me.panSystem, CType(resources.GetObject("panSystem.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.panSystem, resources.GetString("panSystem.HelpString"))
        resources.ApplyResources(Me.panSystem, "panSystem")
        Me.panSystem.Name = "panSystem"
        Me.HelpProvider1.SetShowHelp(Me.panSystem, CType(resources.GetObject("panSystem.ShowHelp"), Boolean))
        '
        'labSystem
        '
        resources.ApplyResources(Me.labSystem, "labSystem")
        Me.labSystem.Name = "labSystem"
        Me.HelpProvider1.SetShowHelp(Me.labSystem, CType(resources.GetObject("labSystem.ShowHelp"), Boolean))
        '
        'TSItemDatabaseNew
        '
        Me.TSItemDatabaseNew.Name = "TSItemDatabaseNew"
        resources.ApplyResources(Me.TSItemDatabaseNew, "TSItemDatabaseNew")
        '
        'TSItemDatabaseSep
        '
        Me.TSItemDatabaseSep.Name = "TSItemDatabaseSep"
        resources.ApplyResources(Me.TSItemDatabaseSep, "TSItemDatabaseSep")
        '
        'ConMenDatabaseAdd
        '
        Me.HelpProvider1.SetHelpKeyword(Me.ConMenDatabaseAdd, resources.GetString("ConMenDatabaseAdd.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.ConMenDatabaseAdd, CType(resources.GetObject("ConMenDatabaseAdd.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.ConMenDatabaseAdd, resources.GetString("ConMenDatabaseAdd.HelpString"))
        Me.ConMenDatabaseAdd.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSItemDatabaseAdd, Me.TSItemDatabaseNew, Me.TSItemDatabaseSep})
        Me.ConMenDatabaseAdd.Name = "ConMenDatabasesFavo"
        Me.HelpProvider1.SetShowHelp(Me.ConMenDatabaseAdd, CType(resources.GetObject("ConMenDatabaseAdd.ShowHelp"), Boolean))
        resources.ApplyResources(Me.ConMenDatabaseAdd, "ConMenDatabaseAdd")
        '
        'TSItemDatabaseAdd
        '
        Me.TSItemDatabaseAdd.Name = "TSItemDatabaseAdd"
        resources.ApplyResources(Me.TSItemDatabaseAdd, "TSItemDatabaseAdd")
        '
        'ConMenDatabase
        '
        Me.HelpProvider1.SetHelpNavigator(Me.ConMenDatabase, CType(resources.GetObject("ConMenDatabase.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.ConMenDatabase.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSItemDatabaseLyrUpdate, Me.TSItemDatabaseLyrSeparator, Me.TSItemDatabaseOpen, Me.TSItemDatabaseClose, Me.TSItemDatabaseCnnEdit, Me.TSItemDatabaseCnnRename, Me.TSItemDatabaseCnnRm, Me.ToolStripSeparator4, Me.TSItemDatabaseProps})
        Me.ConMenDatabase.Name = "ConMenDatabase"
        Me.HelpProvider1.SetShowHelp(Me.ConMenDatabase, CType(resources.GetObject("ConMenDatabase.ShowHelp"), Boolean))
        resources.ApplyResources(Me.ConMenDatabase, "ConMenDatabase")
        '
        'TSItemDatabaseLyrUpdate
        '
        Me.TSItemDatabaseLyrUpdate.Name = "TSItemDatabaseLyrUpdate"
        resources.ApplyResources(Me.TSItemDatabaseLyrUpdate, "TSItemDatabaseLyrUpdate")
        '
        'TSItemDatabaseLyrSeparator
        '
        Me.TSItemDatabaseLyrSeparator.Name = "TSItemDatabaseLyrSeparator"
        resources.ApplyResources(Me.TSItemDatabaseLyrSeparator, "TSItemDatabaseLyrSeparator")
        '
        'TSItemDatabaseOpen
        '
        Me.TSItemDatabaseOpen.Name = "TSItemDatabaseOpen"
        resources.ApplyResources(Me.TSItemDatabaseOpen, "TSItemDatabaseOpen")
        '
        'TSItemDatabaseClose
        '
        Me.TSItemDatabaseClose.Name = "TSItemDatabaseClose"
        resources.ApplyResources(Me.TSItemDatabaseClose, "TSItemDatabaseClose")
        '
        'TSItemDatabaseCnnEdit
        '
        Me.TSItemDatabaseCnnEdit.Name = "TSItemDatabaseCnnEdit"
        resources.ApplyResources(Me.TSItemDatabaseCnnEdit, "TSItemDatabaseCnnEdit")
        '
        'TSItemDatabaseCnnRename
        '
        Me.TSItemDatabaseCnnRename.Name = "TSItemDatabaseCnnRename"
        resources.ApplyResources(Me.TSItemDatabaseCnnRename, "TSItemDatabaseCnnRename")
        '
        'TSItemDatabaseCnnRm
        '
        Me.TSItemDatabaseCnnRm.Name = "TSItemDatabaseCnnRm"
        resources.ApplyResources(Me.TSItemDatabaseCnnRm, "TSItemDatabaseCnnRm")
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'TSItemDatabaseProps
        '
        Me.TSItemDatabaseProps.Name = "TSItemDatabaseProps"
        resources.ApplyResources(Me.TSItemDatabaseProps, "TSItemDatabaseProps")
        '
        'ConMenDatabaseRoot
        '
        Me.HelpProvider1.SetHelpNavigator(Me.ConMenDatabaseRoot, CType(resources.GetObject("ConMenDatabaseRoot.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.ConMenDatabaseRoot.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSItemDatabaseRootLyrUpdate, Me.TSItemDatabaseRootLyrSeparator, Me.TSItemDatabaseRootRmAll, Me.ToolStripSeparator3, Me.TSItemProps})
        Me.ConMenDatabaseRoot.Name = "ConMenDatabases"
        Me.HelpProvider1.SetShowHelp(Me.ConMenDatabaseRoot, CType(resources.GetObject("ConMenDatabaseRoot.ShowHelp"), Boolean))
        resources.ApplyResources(Me.ConMenDatabaseRoot, "ConMenDatabaseRoot")
        '
        'TSItemDatabaseRootLyrUpdate
        '
        Me.TSItemDatabaseRootLyrUpdate.Name = "TSItemDatabaseRootLyrUpdate"
        resources.ApplyResources(Me.TSItemDatabaseRootLyrUpdate, "TSItemDatabaseRootLyrUpdate")
        '
        'TSItemDatabaseRootLyrSeparator
        '
        Me.TSItemDatabaseRootLyrSeparator.Name = "TSItemDatabaseRootLyrSeparator"
        resources.ApplyResources(Me.TSItemDatabaseRootLyrSeparator, "TSItemDatabaseRootLyrSeparator")
        '
        'TSItemDatabaseRootRmAll
        '
        Me.TSItemDatabaseRootRmAll.Name = "TSItemDatabaseRootRmAll"
        resources.ApplyResources(Me.TSItemDatabaseRootRmAll, "TSItemDatabaseRootRmAll")
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'TSItemProps
        '
        Me.TSItemProps.Name = "TSItemProps"
        resources.ApplyResources(Me.TSItemProps, "TSItemProps")
        '
        'ConMenProject
        '
        Me.HelpProvider1.SetHelpNavigator(Me.ConMenProject, CType(resources.GetObject("ConMenProject.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.ConMenProject.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSItemProjectLyrUpdate, Me.TSItemProjectLyrSeparator, Me.TSItemProjectOpen, Me.TSItemProjectUpdate, Me.TSItemProjectClose, Me.TSItemProjectComSelLoc, Me.TSItemProjectRemove, Me.ToolStripSeparator6, Me.TSItemProjectProps})
        Me.ConMenProject.Name = "ConMenProject"
        Me.HelpProvider1.SetShowHelp(Me.ConMenProject, CType(resources.GetObject("ConMenProject.ShowHelp"), Boolean))
        resources.ApplyResources(Me.ConMenProject, "ConMenProject")
        '
        'TSItemProjectLyrUpdate
        '
        Me.TSItemProjectLyrUpdate.Name = "TSItemProjectLyrUpdate"
        resources.ApplyResources(Me.TSItemProjectLyrUpdate, "TSItemProjectLyrUpdate")
        '
        'TSItemProjectLyrSeparator
        '
        Me.TSItemProjectLyrSeparator.Name = "TSItemProjectLyrSeparator"
        resources.ApplyResources(Me.TSItemProjectLyrSeparator, "TSItemProjectLyrSeparator")
        '
        'TSItemProjectOpen
        '
        Me.TSItemProjectOpen.Name = "TSItemProjectOpen"
        resources.ApplyResources(Me.TSItemProjectOpen, "TSItemProjectOpen")
        '
        'TSItemProjectUpdate
        '
        Me.TSItemProjectUpdate.Name = "TSItemProjectUpdate"
        resources.ApplyResources(Me.TSItemProjectUpdate, "TSItemProjectUpdate")
        '
        'TSItemProjectClose
        '
        Me.TSItemProjectClose.Name = "TSItemProjectClose"
        resources.ApplyResources(Me.TSItemProjectClose, "TSItemProjectClose")
        '
        'TSItemProjectComSelLoc
        '
        Me.TSItemProjectComSelLoc.Name = "TSItemProjectComSelLoc"
        resources.ApplyResources(Me.TSItemProjectComSelLoc, "TSItemProjectComSelLoc")
        '
        'TSItemProjectRemove
        '
        Me.TSItemProjectRemove.Name = "TSItemProjectRemove"
        resources.ApplyResources(Me.TSItemProjectRemove, "TSItemProjectRemove")
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'TSItemProjectProps
        '
        Me.TSItemProjectProps.Name = "TSItemProjectProps"
        resources.ApplyResources(Me.TSItemProjectProps, "TSItemProjectProps")
        '
        'ConMenQuery
        '
        Me.HelpProvider1.SetHelpNavigator(Me.ConMenQuery, CType(resources.GetObject("ConMenQuery.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.ConMenQuery.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSItemQueryLyrUpdateAll, Me.TSItemQueryLyrUpdate, Me.TSItemQueryLyr, Me.TSItemQueryLyrSeparator, Me.TSItemQueryNew, Me.TSItemQueryEdt, Me.TSItemQueryRename, Me.TSItemQueryRm, Me.TSItemQueryRmAll, Me.TSItemQueryUpdAll, Me.ToolStripSeparator5, Me.TSItemQueryProps})
        Me.ConMenQuery.Name = "ConMenQuery"
        Me.HelpProvider1.SetShowHelp(Me.ConMenQuery, CType(resources.GetObject("ConMenQuery.ShowHelp"), Boolean))
        resources.ApplyResources(Me.ConMenQuery, "ConMenQuery")
        '
        'TSItemQueryLyrUpdateAll
        '
        Me.TSItemQueryLyrUpdateAll.Name = "TSItemQueryLyrUpdateAll"
        resources.ApplyResources(Me.TSItemQueryLyrUpdateAll, "TSItemQueryLyrUpdateAll")
        '
        'TSItemQueryLyrUpdate
        '
        Me.TSItemQueryLyrUpdate.Name = "TSItemQueryLyrUpdate"
        resources.ApplyResources(Me.TSItemQueryLyrUpdate, "TSItemQueryLyrUpdate")
        '
        'TSItemQueryLyr
        '
        Me.TSItemQueryLyr.Name = "TSItemQueryLyr"
        resources.ApplyResources(Me.TSItemQueryLyr, "TSItemQueryLyr")
        '
        'TSItemQueryLyrSeparator
        '
        Me.TSItemQueryLyrSeparator.Name = "TSItemQueryLyrSeparator"
        resources.ApplyResources(Me.TSItemQueryLyrSeparator, "TSItemQueryLyrSeparator")
        '
        'TSItemQueryNew
        '
        Me.TSItemQueryNew.Name = "TSItemQueryNew"
        resources.ApplyResources(Me.TSItemQueryNew, "TSItemQueryNew")
        '
        'TSItemQueryEdt
        '
        Me.TSItemQueryEdt.Name = "TSItemQueryEdt"
        resources.ApplyResources(Me.TSItemQueryEdt, "TSItemQueryEdt")
        '
        'TSItemQueryRename
        '
        Me.TSItemQueryRename.Name = "TSItemQueryRename"
        resources.ApplyResources(Me.TSItemQueryRename, "TSItemQueryRename")
        '
        'TSItemQueryRm
        '
        Me.TSItemQueryRm.Name = "TSItemQueryRm"
        resources.ApplyResources(Me.TSItemQueryRm, "TSItemQueryRm")
        '
        'TSItemQueryRmAll
        '
        Me.TSItemQueryRmAll.Name = "TSItemQueryRmAll"
        resources.ApplyResources(Me.TSItemQueryRmAll, "TSItemQueryRmAll")
        '
        'TSItemQueryUpdAll
        '
        Me.TSItemQueryUpdAll.Name = "TSItemQueryUpdAll"
        resources.ApplyResources(Me.TSItemQueryUpdAll, "TSItemQueryUpdAll")
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'TSItemQueryProps
        '
        Me.TSItemQueryProps.Name = "TSItemQueryProps"
        resources.ApplyResources(Me.TSItemQueryProps, "TSItemQueryProps")
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'GeODinDockableWindow
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.panSystem)
        Me.Controls.Add(Me.panDatabase)
        Me.Controls.Add(Me.panTools)
        Me.Controls.Add(Me.labelPlaceholder)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.Name = "GeODinDockableWindow"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.panTools.ResumeLayout(False)
        Me.panTools.PerformLayout()
        Me.panDatabase.ResumeLayout(False)
        Me.panSystem.ResumeLayout(False)
        Me.ConMenDatabaseAdd.ResumeLayout(False)
        Me.ConMenDatabase.ResumeLayout(False)
        Me.ConMenDatabaseRoot.ResumeLayout(False)
        Me.ConMenProject.ResumeLayout(False)
        Me.ConMenQuery.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents labelPlaceholder As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents panTools As System.Windows.Forms.Panel
    Friend WithEvents labTools As System.Windows.Forms.Label
    Friend WithEvents panDatabase As System.Windows.Forms.Panel
    Friend WithEvents panSystem As System.Windows.Forms.Panel
    Friend WithEvents labSystem As System.Windows.Forms.Label
    Friend WithEvents TVwDatabases As System.Windows.Forms.TreeView
    Friend WithEvents TSItemDatabaseNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemDatabaseSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ConMenDatabaseAdd As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ConMenDatabase As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSItemDatabaseCnnRm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConMenDatabaseRoot As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSItemDatabaseRootRmAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemDatabaseCnnEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemDatabaseOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemDatabaseClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConMenProject As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSItemProjectOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemProjectUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemProjectClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemProjectRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConMenQuery As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSItemQueryNew As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemQueryRm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemQueryRmAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemQueryUpdAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemQueryEdt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemQueryRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemQueryLyr As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemDatabaseLyrUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemDatabaseLyrSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSItemProjectLyrUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemProjectLyrSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSItemQueryLyrUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemQueryLyrUpdateAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemQueryLyrSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSItemDatabaseRootLyrUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemDatabaseRootLyrSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSItemDatabaseAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents TSItemProjectComSelLoc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSItemProps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSItemDatabaseProps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSItemQueryProps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSItemProjectProps As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSItemDatabaseCnnRename As System.Windows.Forms.ToolStripMenuItem
End Class
