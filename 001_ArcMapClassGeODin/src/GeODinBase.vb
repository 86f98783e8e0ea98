Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto

''' <summary>
''' The extension instance that the commands, windows and data classes reach without a reference.
''' </summary>
Public Module GeODinModule
    Public gGeODin As GeODinExtension
End Module

''' <summary>
''' The class ids the plug-in looks itself up by: the extension (also stored as "XtnID" on its
''' layers) and the explorer window.
''' </summary>
Public Class GeODinBase
    Public Shared ReadOnly Item As New GeODinBase
    Public ReadOnly ExtensionUID As New UID With {.Value = "{ac660986-ea87-491d-a777-5a5aa3000ad4}"}
    Public ReadOnly DockWindowUID As New UID With {.Value = "{0dddcd61-3690-4517-a197-7511b3d61ac5}"}
End Class

''' <summary>
''' A node of the explorer tree: the database, project and query objects in the node tags.
''' </summary>
Public Interface IGeODinTreeNode
    ReadOnly Property PrjID() As String
    ReadOnly Property Database() As GeODinDatabase
    ReadOnly Property QrySubTrees() As IList(Of GeODinQuery.EnumDesc)
    Sub ShowFrmProperty()
    Sub OnAppSelectLocation()
    Function GetNode() As TreeNode
    Function OnBeforeExpand(ByRef Node As TreeNode) As Integer
    Sub OnClick(ByRef Node As TreeNode)
    Sub OnDoubleClick(ByRef Node As TreeNode)
End Interface

''' <summary>
''' The explorer's 16x16 images. The value is the ImageIndex, and each member loads the resource
''' image "&lt;name&gt;_16".
''' </summary>
Public Enum ImgGeODin_16
    CommonNew = 0
    CommonOpen
    CommonReload
    CommonRemove
    CommonRemove2
    CommonRename
    CommonUpdate
    Database
    DatabaseAdd
    DatabaseClosed
    DatabaseExclamation
    DatabaseFailure
    DatabaseOpen
    Databases
    MapGeoServer
    MapGeoserverBlue
    MapGeoserverRed
    PrjLoc
    PrjMes
    PrjXtn
    Project
    ProjectClose
    ProjectExclamation
    ProjectOpen
    ProjectPosition
    QueryAddLayer
    QueryEdit
    QueryNew
End Enum

<Flags()> Public Enum enumComToolType
    ToolHotlink = 1
    ToolSelection = 2
    GloRequired = 4
End Enum

''' <summary>
''' A tool of the geology program that the tool commands run on the features of a layer.
''' </summary>
Public Interface IComTool
    ReadOnly Property IsAvailable() As Boolean
    Property Type() As enumComToolType
    ReadOnly Property Group() As String
    Property Name() As String
    ReadOnly Property Text() As String
    Property Layout() As String
    ReadOnly Property GloExclamation() As Int16
    Property MethID() As Int32
    Property MethSubID() As Int32
    Function Execute(ByRef aFLayer As IFeatureLayer) As Integer
End Interface

Public Enum GeODinGenTypeEnum
    LocType
    InvType
End Enum

Public Enum GeODinDatabaseComparison
    Different
    SameObjects
    ObjA_DuplicateFavorit
    ObjB_DuplicateFavorit
    Duplicates
End Enum
