Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

''' <summary>
''' Plays ArcMap for the plug-in: creates the host application, the plug-in's extension and
''' toolbar by their ProgIDs, and shows the toolbar's commands, the map's layers and a map area
''' whose mouse events go to the current tool. File saves and opens the document with the
''' extension's settings.
''' </summary>
Public Class Host
    Inherits Form

    ''' <summary>
    ''' The application object that the extension's Startup and every command's OnCreate receive.
    ''' Its Extensions, MxDocument, DockSite and CommandBars are what the rest of this form reads
    ''' and shows.
    ''' </summary>
    Private ReadOnly mApp As New MxApplication
    ''' <summary>
    ''' Create and the Commands menu look up types only in this assembly, so a ProgID that no class
    ''' here carries is never found.
    ''' </summary>
    Private ReadOnly mPlugIn As Assembly = GetType(ArcMapClassGeODin.GeODinExtension).Assembly
    ''' <summary>
    ''' Maps each toolbar or menu item to the command behind it. mPoll_Tick walks it to refresh the
    ''' items, and the constructor checks its values to keep toolbar commands out of the Commands
    ''' menu.
    ''' </summary>
    Private ReadOnly mCommands As New Dictionary(Of ToolStripItem, BaseCommand)
    Private ReadOnly mLayers As New ListBox With {.Dock = DockStyle.Left, .Width = 260}
    Private WithEvents mMapArea As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.White}
    Private WithEvents mPoll As New Timer With {.Interval = 500}
    ''' <summary>
    ''' The tool made current by its last click, or Nothing until one is clicked. Mouse downs on the
    ''' map area go to it, and its toolbar button shows checked.
    ''' </summary>
    Private mTool As BaseTool
    Private mExtension As IExtensionConfig

    ''' <summary>ArcMap's process has no managed entry assembly, so the plug-in's My.Application
    ''' reads the plug-in itself; the window runs in an application domain of its own, which has
    ''' none either.</summary>
    <STAThread()>
    Public Shared Sub Main()
        ' The new domain copies this domain's setup, so Run finds the same assemblies there. The
        ' call returns only when the form has closed.
        AppDomain.CreateDomain("ArcMap", Nothing, AppDomain.CurrentDomain.SetupInformation).DoCallBack(AddressOf Run)
    End Sub

    Private Shared Sub Run()
        Application.EnableVisualStyles()
        ' As ArcMap, the host shows an error from a plug-in's window and goes on.
        AddHandler Application.ThreadException, Sub(s, e) MessageBox.Show(e.Exception.Message, "ArcMap", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Application.Run(New Host)
    End Sub

    ''' <summary>The plug-in's class registered under the ProgID.</summary>
    Private Function Create(ByVal aProgID As String) As Object
        ' Each call makes a new instance through the type's parameterless constructor, so two
        ' calls with one ProgID give two separate objects. First throws if no type in the plug-in
        ' carries that ProgID.
        Return Activator.CreateInstance(mPlugIn.GetTypes().First(Function(t) t.GetCustomAttributes(GetType(ProgIdAttribute), False).Cast(Of ProgIdAttribute)().Any(Function(p) p.Value = aProgID)))
    End Function

    Public Sub New()
        Text = "ArcMap"
        Size = New Size(1010, 700)
        ' The extension first: the commands and windows find it when they are made.
        Dim lExtension As IExtension = CType(Create("ArcMapClassGeODin.GeODinExtension"), IExtension)
        mApp.Extensions.Add(lExtension)
        lExtension.Startup(mApp)
        mExtension = CType(lExtension, IExtensionConfig)
        ' The extension is enabled only after Startup has run with mApp. The Extensions menu item
        ' below therefore starts checked to match this state.
        mExtension.State = esriExtensionState.esriESEnabled

        Dim lMenu As New MenuStrip
        Dim lFile As New ToolStripMenuItem("File")
        lFile.DropDownItems.Add("Open...", Nothing, AddressOf OpenDocument)
        lFile.DropDownItems.Add("Save As...", Nothing, AddressOf SaveDocument)
        Dim lEnabled As New ToolStripMenuItem(mExtension.ProductName) With {.CheckOnClick = True, .Checked = True}
        AddHandler lEnabled.CheckedChanged, Sub() mExtension.State = If(lEnabled.Checked, esriExtensionState.esriESEnabled, esriExtensionState.esriESDisabled)

        ' The toolbar, as its definition lists it.
        Dim lToolbar As New ToolStrip
        Dim lDef As IToolBarDef = CType(Create("ArcMapClassGeODin.GeODinToolbar"), IToolBarDef)
        ' GetItemInfo fills an ItemDef with the item's ProgID and its Group flag, and Group puts a
        ' separator before that item. For example, items A and B with B.Group = True show as A |
        ' B.
        For i As Integer = 0 To lDef.ItemCount - 1
            Dim lItem As New ItemDef
            lDef.GetItemInfo(i, lItem)
            If lItem.Group Then lToolbar.Items.Add(New ToolStripSeparator)
            Dim lObject As Object = Create(lItem.ID)
            ' A menu becomes a drop-down whose entries are created by ProgID from their keys; an
            ' entry whose value is True gets a separator before it. A combo box gets its own hook,
            ' and anything else becomes a plain button.
            If TypeOf lObject Is BaseMenu Then
                Dim lDrop As New ToolStripDropDownButton(CType(lObject, BaseMenu).Caption)
                For Each lEntry In CType(lObject, BaseMenu).Items
                    If lEntry.Value Then lDrop.DropDownItems.Add(New ToolStripSeparator)
                    lDrop.DropDownItems.Add(AddCommand(CType(Create(lEntry.Key), BaseCommand), New ToolStripMenuItem))
                Next
                lToolbar.Items.Add(lDrop)
            ElseIf TypeOf lObject Is IComboBox Then
                ' The combo command gets a ComboBoxHook instead of mApp, so it fills the
                ' ToolStripComboBox through Add and Clear while Hook still hands it mApp. It goes
                ' into mCommands directly, without a click handler; a selection change passes the
                ' new index to OnSelChange.
                Dim lHook As New ComboBoxHook(mApp)
                CType(lObject, BaseCommand).OnCreate(lHook)
                mCommands(lHook.Box) = CType(lObject, BaseCommand)
                AddHandler lHook.Box.SelectedIndexChanged, Sub() CType(lObject, IComboBox).OnSelChange(lHook.Box.SelectedIndex)
                lToolbar.Items.Add(lHook.Box)
            Else
                lToolbar.Items.Add(AddCommand(CType(lObject, BaseCommand), New ToolStripButton))
            End If
        Next

        ' The plug-in's other commands, as the customize dialog offers them.
        Dim lCommands As New ToolStripMenuItem("Commands")
        ' Every class assignable to BaseCommand is a candidate, tools included. A type already
        ' made for the toolbar is skipped by comparing types, so each remaining command appears
        ' once under Commands.
        For Each lType In mPlugIn.GetTypes().Where(Function(t) t.IsClass AndAlso GetType(BaseCommand).IsAssignableFrom(t))
            If Not mCommands.Values.Any(Function(c) c.GetType() Is lType) Then lCommands.DropDownItems.Add(AddCommand(CType(Activator.CreateInstance(lType), BaseCommand), New ToolStripMenuItem))
        Next
        lMenu.Items.AddRange(New ToolStripItem() {lFile, New ToolStripMenuItem("Extensions", Nothing, lEnabled), lCommands})
        ' Docking is laid out from the end of the Controls collection. The menu docks first, then
        ' the toolbar and the others, and mMapArea, added first with Fill, takes the space left
        ' over.
        Controls.AddRange(New Control() {mMapArea, mApp.DockSite, mLayers, lToolbar, lMenu})
        MainMenuStrip = lMenu
        ' Both events rebuild the whole layer list. ShowLayers clears the list first, so repeated
        ' events do not duplicate entries.
        AddHandler mApp.MxDocument.Map.ItemAdded, Sub(item) ShowLayers()
        AddHandler mApp.MxDocument.ContentsChanged, Sub(s, e) ShowLayers()
        ' Polling starts only after every item exists, and refreshes all of them each 500 ms.
        mPoll.Start()
    End Sub

    ''' <summary>Hooks a command to a toolbar or menu item; a click runs OnClick, or makes a tool current.</summary>
    Private Function AddCommand(ByVal aCommand As BaseCommand, ByVal aItem As ToolStripItem) As ToolStripItem
        ' OnCreate runs before caption, image and tooltip are copied. This copy happens once;
        ' later caption and face changes reach the item only through mPoll_Tick.
        aCommand.OnCreate(mApp)
        aItem.Text = aCommand.Caption
        aItem.Image = aCommand.Bitmap
        aItem.ToolTipText = aCommand.Tooltip
        AddHandler aItem.Click, Sub()
                                    ' The tool becomes current before OnClick runs, so it stays
                                    ' current even when OnClick throws. The error is shown with
                                    ' the command's caption as title, and the form goes on.
                                    If TypeOf aCommand Is BaseTool Then mTool = CType(aCommand, BaseTool)
                                    Try
                                        aCommand.OnClick()
                                    Catch ex As Exception
                                        MessageBox.Show(ex.Message, aCommand.Caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    End Try
                                End Sub
        ' The item object itself is the key, so the poll updates exactly this item.
        mCommands(aItem) = aCommand
        Return aItem
    End Function

    ''' <summary>The host asks each command for its state, as ArcMap does while idle, and shows
    ''' the face a command gave its item in the command bars.</summary>
    Private Sub mPoll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mPoll.Tick
        For Each lPair In mCommands
            Dim lFace As CommandItem = Nothing
            ' A command's first ProgIdAttribute names its entry in the document's CommandBars.
            ' When that entry exists, its FaceID replaces the bitmap set in AddCommand; a command
            ' without a ProgID keeps its bitmap.
            Dim lProgID = lPair.Value.GetType().GetCustomAttributes(GetType(ProgIdAttribute), False).Cast(Of ProgIdAttribute)().FirstOrDefault()
            If lProgID IsNot Nothing AndAlso CType(mApp.MxDocument.CommandBars, CommandBars).Items.TryGetValue(lProgID.Value, lFace) Then lPair.Key.Image = CType(lFace.FaceID, Image)
            lPair.Key.Enabled = lPair.Value.Enabled
            ' A combo box's Text is its selected entry, so the caption is not written there.
            If Not TypeOf lPair.Key Is ToolStripComboBox Then lPair.Key.Text = lPair.Value.Caption
            ' A button shows checked for a command's Checked state or for the current tool. Menu
            ' items reflect Checked only, so a tool chosen from a menu shows no check.
            If TypeOf lPair.Key Is ToolStripButton Then CType(lPair.Key, ToolStripButton).Checked = lPair.Value.Checked OrElse lPair.Value Is mTool
            If TypeOf lPair.Key Is ToolStripMenuItem Then CType(lPair.Key, ToolStripMenuItem).Checked = lPair.Value.Checked
        Next
    End Sub

    Private Sub ShowLayers()
        mLayers.Items.Clear()
        For Each lLayer In mApp.MxDocument.Map.LayerList
            ' TryCast gives Nothing when the feature class is not a FeatureClass, and such a layer
            ' is listed with (0). Otherwise a layer shows as, for example, "Wells (12, <reference
            ' name>)".
            Dim lClass = TryCast(CType(lLayer, IFeatureLayer).FeatureClass, ESRI.ArcGIS.Geodatabase.FeatureClass)
            If lClass Is Nothing Then
                mLayers.Items.Add(String.Format("{0} (0)", lLayer.Name))
            Else
                mLayers.Items.Add(String.Format("{0} ({1}, {2})", lLayer.Name, lClass.Rows.Count, lClass.SpatialReference.Name))
            End If
        Next
    End Sub

    Private Sub mMapArea_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles mMapArea.MouseDown
        ' The left button is passed as 1 and any other button as 2. Shift is always 0, and X and Y
        ' are in panel client pixels.
        If mTool IsNot Nothing Then mTool.OnMouseDown(If(e.Button = MouseButtons.Left, 1, 2), 0, e.X, e.Y)
    End Sub

    Private Sub mMapArea_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles mMapArea.Resize
        ' The display follows the panel's size and handle. The extension's GetWindowRect finds the
        ' view through Control.FromHandle on this handle.
        With CType(mApp.MxDocument.Map.ScreenDisplay, ScreenDisplay)
            .Frame = mMapArea.ClientRectangle
            .hWnd = mMapArea.Handle.ToInt32
        End With
    End Sub

    ''' <summary>Writes the document file: each extension saves its part in turn on one stream.</summary>
    Private Sub SaveDocument(ByVal sender As Object, ByVal e As EventArgs)
        Using lDialog As New SaveFileDialog With {.Filter = "Map documents (*.mxd)|*.mxd"}
            If lDialog.ShowDialog() <> DialogResult.OK Then Return
            ' File.Create empties an existing file. The persistable extensions then write one
            ' after another into the same stream, each through a new DocumentStream, in the same
            ' order OpenDocument reads them back.
            Using lFile As IO.Stream = IO.File.Create(lDialog.FileName)
                For Each lExtension In mApp.Extensions.OfType(Of IPersistStream)()
                    lExtension.Save(New DocumentStream(lFile), 1)
                Next
            End Using
            ' The dirty flag is cleared only after every extension has written and the file has
            ' closed without an exception.
            mApp.MxDocument.IsDirty = False
        End Using
    End Sub

    ''' <summary>Closes the document and opens the file: each extension loads its part in turn.</summary>
    Private Sub OpenDocument(ByVal sender As Object, ByVal e As EventArgs)
        Using lDialog As New OpenFileDialog With {.Filter = "Map documents (*.mxd)|*.mxd"}
            If lDialog.ShowDialog() <> DialogResult.OK Then Return
            ' The extensions load between Close and Open, so they read their parts while no
            ' document is open.
            mApp.MxDocument.Close()
            Using lFile As IO.Stream = IO.File.OpenRead(lDialog.FileName)
                For Each lExtension In mApp.Extensions.OfType(Of IPersistStream)()
                    lExtension.Load(New DocumentStream(lFile))
                Next
            End Using
            mApp.MxDocument.Open()
        End Using
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        ' Every extension gets Shutdown, not only those that persist, and this happens before the
        ' base handler runs.
        For Each lExtension In mApp.Extensions
            lExtension.Shutdown()
        Next
        MyBase.OnFormClosed(e)
    End Sub

    Private Class ItemDef
        Implements IItemDef
        Public Property ID As String Implements IItemDef.ID
        Public Property Group As Boolean Implements IItemDef.Group
    End Class

    ''' <summary>The host's side of a toolbar combo box.</summary>
    Private Class ComboBoxHook
        Implements IComboBoxHook

        ''' <summary>
        ''' DropDownList lets the user pick only entries the command added.
        ''' </summary>
        Public ReadOnly Box As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 150}
        Private ReadOnly mHook As Object

        Public Sub New(ByVal aHook As Object)
            mHook = aHook
        End Sub

        Public ReadOnly Property Hook As Object Implements IComboBoxHook.Hook
            Get
                Return mHook
            End Get
        End Property

        ''' <summary>
        ''' The tag is ignored. The returned index is the cookie the command can later pass to
        ''' Select.
        ''' </summary>
        Public Function Add(ByVal item As String, Optional ByVal tag As Object = Nothing) As Integer Implements IComboBoxHook.Add
            Return Box.Items.Add(item)
        End Function

        Public Sub Clear() Implements IComboBoxHook.Clear
            Box.Items.Clear()
        End Sub

        Public ReadOnly Property Selected As Integer Implements IComboBoxHook.Selected
            Get
                Return Box.SelectedIndex
            End Get
        End Property

        ''' <summary>
        ''' Setting SelectedIndex raises SelectedIndexChanged, which the Host wires to OnSelChange.
        ''' So a Select from the command also reaches OnSelChange, and a cookie of -1 clears the
        ''' selection.
        ''' </summary>
        Public Sub [Select](ByVal cookie As Integer) Implements IComboBoxHook.Select
            Box.SelectedIndex = cookie
        End Sub
    End Class
End Class
