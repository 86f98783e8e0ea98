' Hosts a dockable ArcMap window that shows a property set in a property grid and lets the user
' apply, cancel or reset its edits. COM registration puts the class in the ArcMap dockable window
' category so ArcMap can create it. The constructor publishes the instance through
' gGeODin.FrmProp, and ShowPropSet then binds a set, refreshes the title and buttons and brings
' the docked window into view. Every button and grid handler re-reads IsChanged to keep Apply and
' Cancel in step with the bound set. A help handler picks a topic from the control under the
' mouse.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs


''' <summary>
''' The first GUID is the class id, which GetDockableWindow also uses to look up this window from
''' the dockable window manager.
''' </summary>
<ComClass("6303e05e-f3eb-4e03-a5ac-b9bdcff9e38f", "9025f906-cc5d-46a3-a93b-96bed4f19b52", "c470797e-6af2-4999-9619-1173688e6a4c")> _
<ProgId("ArcMapClassGeODin.GeODinFrmProperty")> _
Public Class GeODinFrmProperty
    Implements ESRI.ArcGIS.Framework.IDockableWindowDef

    Private _CPropSet As Fg.CPropertyUI.ICPropertySet
    ''' <summary>
    ''' Starts True and is not reassigned in this class, so Cancel stays enabled whenever a set is
    ''' bound, whatever IsChanged returns.
    ''' </summary>
    Private _BntCancelEnabled As Boolean = True
    Private _application As ESRI.ArcGIS.Framework.IApplication

#Region " Windows Form Designer generated code "

    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        'Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        'Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

#Region "ArcGIS Component Category Registrar generated code"

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces escape literal braces in String.Format, giving a key such as
        ' HKEY_CLASSES_ROOT\CLSID\{6303e05e-...}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Adds the class to ArcMap's dockable window category so ArcMap creates the window from
        ' this class.
        MxDockableWindows.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxDockableWindows.Unregister(regKey)
    End Sub

#End Region


    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Each control gets its own help topic id, passed as a string keyword; the form's keyword
        ' is later replaced by the HelpRequested handler.
        gGeODin.Hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        gGeODin.Hlp.SetHelpKeyword(Me, CStr(2000))
        gGeODin.Hlp.SetShowHelp(Me, True)

        gGeODin.Hlp.SetHelpNavigator(Me.BtnApply, HelpNavigator.TopicId)
        gGeODin.Hlp.SetHelpKeyword(Me.BtnApply, CStr(4000))
        gGeODin.Hlp.SetShowHelp(Me.BtnApply, True)

        gGeODin.Hlp.SetHelpNavigator(Me.BtnCancel, HelpNavigator.TopicId)
        gGeODin.Hlp.SetHelpKeyword(Me.BtnCancel, CStr(4002))
        gGeODin.Hlp.SetShowHelp(Me.BtnCancel, True)

        _CPropSet = Nothing
        Me.LabTitle.Text = ""
        Me.BtnApply.Enabled = False
        Me.BtnCancel.Enabled = _BntCancelEnabled Or False
        Me.PropGrid.SelectedObject = _CPropSet
        Me.PropGrid.Refresh()

        ' Publishes this instance globally so other code can reach it and call ShowPropSet.
        gGeODin.FrmProp = Me

    End Sub


#End Region

    ''' <summary>
    ''' Passing Nothing clears the title and grid and disables Apply.
    ''' </summary>
    Public Sub ShowPropSet(ByRef aPropSet As Fg.CPropertyUI.ICPropertySet)
        _CPropSet = aPropSet
        If _CPropSet Is Nothing Then
            Me.LabTitle.Text = ""
            Me.BtnApply.Enabled = False
            Me.BtnCancel.Enabled = _BntCancelEnabled Or False
        Else
            Me.LabTitle.Text = _CPropSet.ObjTitle
            Me.BtnApply.Enabled = _CPropSet.IsChanged
            Me.BtnCancel.Enabled = _BntCancelEnabled Or _CPropSet.IsChanged
        End If
        Me.PropGrid.SelectedObject = _CPropSet
        Me.PropGrid.Refresh()
        ' Looks up the window through the application's dockable window manager so that showing it
        ' docks or opens it in ArcMap.
        Dim pDockWin As ESRI.ArcGIS.Framework.IDockableWindow = GetDockableWindow(gGeODin.Application)
        pDockWin.Show(True)
        Me.Refresh()
    End Sub


#Region "Dockable Window Members"

    ReadOnly Property Caption() As String Implements ESRI.ArcGIS.Framework.IDockableWindowDef.Caption
        Get
            Return "GeODin Extension"
        End Get
    End Property

    ReadOnly Property ChildHWND() As Integer Implements ESRI.ArcGIS.Framework.IDockableWindowDef.ChildHWND
        Get
            ' ArcMap embeds the form through this window handle.
            Return Me.Handle.ToInt32
        End Get
    End Property

    ReadOnly Property Name1() As String Implements ESRI.ArcGIS.Framework.IDockableWindowDef.Name
        Get
            Return Me.Name
        End Get
    End Property

    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.Framework.IDockableWindowDef.OnCreate
        ' Keeps the application hook ArcMap passes when it creates the window.
        Me._application = hook
    End Sub

    Public Sub OnDestroy() Implements ESRI.ArcGIS.Framework.IDockableWindowDef.OnDestroy
    End Sub

    ReadOnly Property UserData() As Object Implements ESRI.ArcGIS.Framework.IDockableWindowDef.UserData
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' CType of a Nothing hook gives Nothing and takes the else branch, but a hook that does not
    ''' implement IDockableWindowManager throws.
    ''' </summary>
    Public Shared Function GetDockableWindow(ByVal hook As Object) As DockableWindow
        Dim pDockWinMgr As IDockableWindowManager = CType(hook, IDockableWindowManager)
        Dim pDockWin As DockableWindow
        If pDockWinMgr IsNot Nothing Then
            Dim uid As New ESRI.ArcGIS.esriSystem.UID
            uid.Value = "{6303e05e-f3eb-4e03-a5ac-b9bdcff9e38f}"
            pDockWin = CType(pDockWinMgr.GetDockableWindow(uid), DockableWindow)
        Else
            pDockWin = Nothing
        End If
        Return pDockWin
    End Function

#End Region

    Private Sub BtnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReset.Click
        ' Discards whatever set was bound and shows a freshly built settings object instead.
        _CPropSet = New GeODinExtension.Settings(gGeODin)
        Me.LabTitle.Text = _CPropSet.ObjTitle
        Me.BtnApply.Enabled = _CPropSet.IsChanged
        Me.BtnCancel.Enabled = _BntCancelEnabled Or _CPropSet.IsChanged
        Me.PropGrid.SelectedObject = _CPropSet
        Me.PropGrid.Refresh()
    End Sub

    Private Sub BtnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnApply.Click
        If _CPropSet Is Nothing Then
            Me.BtnApply.Enabled = False
            Me.BtnCancel.Enabled = False
        Else
            ' IsChanged is read again after Apply so the buttons match the state Apply leaves
            ' behind.
            _CPropSet.Apply()
            Me.BtnApply.Enabled = _CPropSet.IsChanged
            Me.BtnCancel.Enabled = _BntCancelEnabled Or _CPropSet.IsChanged
        End If
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        If _CPropSet Is Nothing Then
            Me.BtnApply.Enabled = False
            Me.BtnCancel.Enabled = False
        Else
            ' The grid refresh below runs in both branches so it repaints after the set reloads.
            _CPropSet.Refresh()
            Me.BtnApply.Enabled = _CPropSet.IsChanged
            Me.BtnCancel.Enabled = _BntCancelEnabled Or _CPropSet.IsChanged
        End If
        Me.PropGrid.Refresh()
    End Sub

    Private Sub PropGrid_PropertyValueChanged(ByVal s As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropGrid.PropertyValueChanged
        ' Forwards the grid edit to the set, which decides IsChanged; the buttons then follow it.
        _CPropSet.OnPropertyValueChanged(s, e)
        Me.BtnApply.Enabled = _CPropSet.IsChanged
        Me.BtnCancel.Enabled = _BntCancelEnabled Or _CPropSet.IsChanged
    End Sub

#Region "Open Dialoge"
    ''' <summary>
    ''' Opens the ArcGIS catalog browser limited to file geodatabases, with a single selection
    ''' allowed.
    ''' </summary>
    Sub OpenGDBBrowser()
        Dim GxDialog As IGxDialog = New GxDialogClass()
        Dim GxObjectFilter As IGxObjectFilter = New GxFilterFileGeodatabasesClass()

        Dim gxObjectFilterCollection As IGxObjectFilterCollection = DirectCast(GxDialog, IGxObjectFilterCollection)
        gxObjectFilterCollection.AddFilter(GxObjectFilter, True)

        GxDialog.RememberLocation = True
        GxDialog.AllowMultiSelect = False
        GxDialog.Title = "GeODin - FileGDB"

        Dim objectEnum As IEnumGxObject = Nothing
        ' The parent handle is 0; the call returns True only when the user confirms, and Next then
        ' yields the single chosen item.
        If GxDialog.DoModalOpen(0, objectEnum) Then
            Dim ReadGdb As IGxObject = objectEnum.Next
            Dim oFiles As New System.IO.FileInfo(ReadGdb.FullName)

            Dim FileGeoDBPath As String = oFiles.FullName
        End If
    End Sub

    ''' <summary>
    ''' Converts the enum to the integer dialog index the application expects.
    ''' </summary>
    Sub OpenGxDialog(ByVal application As ESRI.ArcGIS.Framework.IApplication, ByVal esriGxDlgID As esriMxDlgIDs)
        'Display the ArcMap Browse for... dialog if it isn't already displayed.
        Dim index As Integer = CType(esriGxDlgID, Integer)

        If application Is Nothing Then Exit Sub
        ' Skips the call if the dialog is already open so it is not shown twice; Type.Missing
        ' stands for the omitted optional argument.
        If Not application.IsDialogVisible(index) Then
            Dim obj As Object = Type.Missing
            application.ShowDialog(index, obj)
        End If

    End Sub
#End Region


#Region "Help"
    Private Sub GeODinFrmProperty_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Dim HelpId As String = Nothing
        Dim ControlWithCursor As Control

        Try
            ' GetChildAtPoint returns Nothing when the cursor is not over a child control, so the
            ' Name read below throws and the catch keeps HelpId at 1003.
            ControlWithCursor = GetChildAtPoint(PointToClient(MousePosition))
            HelpId = CStr(1003)

            Select Case ControlWithCursor.Name
                Case PropGrid.Name, LabTitle.Name
                    ' IIf evaluates both branches, so with no set bound the HlpKeyword read throws
                    ' before the choice is made and HelpId stays 1003; an empty keyword also keeps
                    ' 1003.
                    HelpId = IIf((_CPropSet IsNot Nothing) AndAlso _CPropSet.HlpKeyword <> "", _CPropSet.HlpKeyword, HelpId)
            End Select
        Catch Err As NullReferenceException
            ' Do not change help ID when a NullReferenceException occured
        End Try

        gGeODin.Hlp.SetHelpNavigator(Me, HelpNavigator.TopicId)
        ' Replaces the form's constructor keyword with the topic resolved above.
        gGeODin.Hlp.SetHelpKeyword(Me, HelpId)
    End Sub
#End Region

End Class
