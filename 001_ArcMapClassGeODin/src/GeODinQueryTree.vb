' Supplies the tree-view side of a query: its project and database, an empty list of sub-trees,
' and a TreeNode keyed by the query GUID with the query as its Tag. Double-clicking a LocGType,
' MesGType or XtnQuery node builds the feature class when none is flagged, then adds a layer for
' it to the focus map.
Imports System.Collections.Generic
Imports System.Windows.Forms

Partial Public Class GeODinQuery


#Region "Interface TreeView"

    Public ReadOnly Property PrjID() As String Implements IGeODinTreeNode.PrjID
        Get
            Return _PrjID
        End Get
    End Property
    Public ReadOnly Property Database() As GeODinDatabase Implements IGeODinTreeNode.Database
        Get
            Return _Database
        End Get
    End Property
    Public ReadOnly Property QrySubTrees() As System.Collections.Generic.IList(Of GeODinQuery.EnumDesc) Implements IGeODinTreeNode.QrySubTrees
        Get
            ' A new empty list on each read, so query nodes never expand into sub-trees.
            Return New List(Of EnumDesc)
        End Get
    End Property
    Public Sub ShowFrmProperty() Implements IGeODinTreeNode.ShowFrmProperty
        gGeODin.FrmProp.ShowPropSet(New GeODinQuery.Settings(Me))
    End Sub


    Public Function GetNode() As TreeNode Implements IGeODinTreeNode.GetNode
        Dim iImage As Integer
        ' The image index depends on the type; any other type keeps 0.
        Select Case Me.QryDesc
            Case EnumDesc.LocGType
                iImage = 16
            Case EnumDesc.LocQuery
                iImage = 25
            Case EnumDesc.MesGType
                iImage = 18
            Case EnumDesc.MesQuery
                iImage = 25
            Case EnumDesc.XtnQuery
                iImage = 20
        End Select

        Dim aNewNode As New TreeNode(Me.Name, iImage, iImage)
        ' Keyed by GUID, so the node can be found even when queries share a name; the Tag leads
        ' back to the query.
        aNewNode.Name = Me.GUID
        aNewNode.Tag = Me
        aNewNode.ContextMenuStrip = gGeODin.DockWin.ConMenQuery

        Return aNewNode
    End Function

    Public Sub OnAppSelectLocation() Implements IGeODinTreeNode.OnAppSelectLocation

    End Sub
    Public Function OnBeforeExpand(ByRef Node As System.Windows.Forms.TreeNode) As Integer Implements IGeODinTreeNode.OnBeforeExpand
        ' Returns 0 for every query node.
        OnBeforeExpand = 0
    End Function

    Public Sub OnClick(ByRef Node As System.Windows.Forms.TreeNode) Implements IGeODinTreeNode.OnClick

    End Sub
    ''' <summary>
    ''' Add the selected query to MXD
    ''' </summary>
    ''' <param name="Node"></param>
    Public Sub OnDoubleClick(ByRef Node As System.Windows.Forms.TreeNode) Implements IGeODinTreeNode.OnDoubleClick
        Try
            If Me._QryDesc = EnumDesc.LocGType Or Me._QryDesc = EnumDesc.MesGType Or Me._QryDesc = EnumDesc.XtnQuery Then
                ' The class is built only when FClassExists is clear, so a repeated double-click
                ' adds another layer over the existing class; errors are logged, not shown.
                If (Me._State And GeODinQuery.EnumState.FClassExists) = 0 Then FClassUpdate()
                CreateFLayer()
            End If
        Catch ex As Exception
            gGeODin.Log.Critical("GeODinQuery.OnDoubleClick ....", ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region


End Class
