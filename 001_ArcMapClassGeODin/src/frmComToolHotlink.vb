Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Lists the selected features of the layer in Tag by their display string. OK keeps only the
''' chosen feature selected; Cancel leaves the selection as it is.
''' </summary>
Public Class frmComToolHotlink
    Inherits Form

    Private WithEvents LstFeatures As New ListBox With {.Dock = DockStyle.Fill}
    Private WithEvents BtnOk As New Button With {.Text = "OK", .Dock = DockStyle.Right, .DialogResult = DialogResult.OK}
    ''' <summary>
    ''' Runs in step with the list: entry i shows the feature whose object id is mOIDs(i).
    ''' </summary>
    Private ReadOnly mOIDs As New List(Of Integer)

    Public Sub New()
        Dim lButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 28}
        lButtons.Controls.Add(BtnOk)
        ' Cancel closes the form without touching the layer's selection.
        lButtons.Controls.Add(New Button With {.Text = "Cancel", .Dock = DockStyle.Right, .DialogResult = DialogResult.Cancel})
        Controls.Add(LstFeatures)
        Controls.Add(lButtons)
        AcceptButton = BtnOk
        FormBorderStyle = FormBorderStyle.SizableToolWindow
        Size = New Size(260, 220)
    End Sub

    Private Sub frmComToolHotlink_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim lLayer As IFeatureLayer = CType(Tag, IFeatureLayer)
        ' The index of the object id field is looked up once and used for every feature.
        Dim lOID As Integer = lLayer.FeatureClass.FindField(lLayer.FeatureClass.OIDFieldName)
        Dim lCursor As IFeatureCursor = Nothing
        ' With no filter, the cursor returns every feature of the current selection.
        CType(lLayer, IFeatureSelection).SelectionSet.Search(Nothing, False, lCursor)
        Dim lFeature As IFeature = lCursor.NextFeature
        Do Until lFeature Is Nothing
            mOIDs.Add(CInt(lFeature.Value(lOID)))
            LstFeatures.Items.Add(CType(lLayer, IDisplayString).FindDisplayString(lFeature))
            lFeature = lCursor.NextFeature
        Loop
        ' The first entry is preselected so OK works at once. An empty selection leaves nothing to
        ' choose.
        If LstFeatures.Items.Count > 0 Then LstFeatures.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' A double-click acts as OK. The selection is cleared, and then only the chosen object id is
    ''' added back.
    ''' </summary>
    Private Sub BtnOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOk.Click, LstFeatures.DoubleClick
        If LstFeatures.SelectedIndex < 0 Then Return
        Dim lSelection As IFeatureSelection = CType(Tag, IFeatureSelection)
        lSelection.Clear()
        lSelection.SelectionSet.Add(mOIDs(LstFeatures.SelectedIndex))
        DialogResult = DialogResult.OK
    End Sub
End Class
