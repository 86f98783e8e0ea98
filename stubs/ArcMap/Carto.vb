' Stand-in for the ArcMap host's object model (ESRI.ArcGIS): the Carto and CartoUI parts that the
' plug-in 001 calls. Plain classes instead of COM coclasses; no vendor code.
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Carto
    Public Enum esriViewDrawPhase
        esriViewGeography = 2
        esriViewGeoSelection = 4
    End Enum

    Public Enum esriSelectionResultEnum
        esriSelectionResultNew
        esriSelectionResultAdd
        esriSelectionResultSubtract
    End Enum

    Public Enum esriAnchorPointEnum
        esriTopLeftCorner
        esriTopMidPoint
        esriTopRightCorner
        esriLeftMidPoint
        esriCenterPoint
        esriRightMidPoint
        esriBottomLeftCorner
        esriBottomMidPoint
        esriBottomRightCorner
    End Enum

    Public Interface IMap
        Property Name As String
        Property SpatialReference As ISpatialReference
        ReadOnly Property Layers(Optional ByVal uid As UID = Nothing, Optional ByVal recursive As Boolean = False) As IEnumLayer
        ReadOnly Property LayerCount As Integer
        Sub AddLayer(ByVal Layer As ILayer)
        Sub DeleteLayer(ByVal Layer As ILayer)
        ReadOnly Property BasicGraphicsLayer As IGraphicsLayer
        Sub SelectByShape(ByVal Shape As IGeometry, ByVal env As ISelectionEnvironment, ByVal justOne As Boolean)
    End Interface

    Public Interface IMaps
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As IMap
    End Interface

    Public Interface IActiveView
        ReadOnly Property ScreenDisplay As IScreenDisplay
        Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope)
        Sub Refresh()
        ReadOnly Property FocusMap As IMap
    End Interface

    Public Interface ISelectionEnvironment
        Property CombinationMethod As esriSelectionResultEnum
        Property SearchTolerance As Integer
    End Interface

    Public Interface ILayer
        Property Name As String
    End Interface

    Public Interface ILayer2
        Inherits ILayer
        WriteOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As IFeatureClass
        Property Selectable As Boolean
        WriteOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IFeatureLayer2
        Inherits IFeatureLayer
        Property DisplayField As String
    End Interface

    Public Interface IEnumLayer
        Function [Next]() As ILayer
    End Interface

    Public Interface ILayerExtensions
        ReadOnly Property ExtensionCount As Integer
        ReadOnly Property Extension(ByVal index As Integer) As Object
        Sub AddExtension(ByVal ext As Object)
    End Interface

    Public Interface IFeatureSelection
        Property SelectionSet As ISelectionSet
        Sub Clear()
    End Interface

    Public Interface ILayerGeneralProperties
        Property LayerDescription As String
    End Interface

    Public Interface IDisplayString
        Function FindDisplayString(ByVal obj As Object) As String
    End Interface

    Public Interface IMapDocument
        ReadOnly Property ActiveView As IActiveView
    End Interface

    Public Interface IMapAdmin2
        Sub FireChangeFeatureClass(ByVal oldClass As IFeatureClass, ByVal newClass As IFeatureClass)
    End Interface

    Public Interface IMapGeographicTransformations
        ReadOnly Property GeographicTransformations As IGeoTransformationOperationSet
    End Interface

    Public Interface IActiveViewEvents_Event
        Event ViewRefreshed(ByVal view As IActiveView, ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope)
        Event ItemAdded(ByVal Item As Object)
    End Interface

    Public Interface IGraphicsLayer
    End Interface

    Public Interface ICompositeGraphicsLayer2
        Function AddLayer(ByVal Name As String, ByVal pFeatLayer As IFeatureLayer) As IGraphicsLayer
        Sub DeleteLayer(ByVal Name As String)
        Function FindLayer(ByVal Name As String) As IGraphicsLayer
    End Interface

    Public Interface IGraphicsContainer
        Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer)
    End Interface

    Public Interface IElement
        Property Geometry As IGeometry
    End Interface

    Public Interface IElementProperties3
        Property Name As String
        Property AutoTransform As Boolean
        Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IPictureElement3
        Sub ImportPictureFromFile(ByVal Path As String)
        Property MaintainAspectRatio As Boolean
        Sub QueryIntrinsicSize(ByRef widthPoints As Double, ByRef heightPoints As Double)
        Property SavePictureInDocument As Boolean
    End Interface

    Public Interface IPictureElement4
        Inherits IPictureElement3
    End Interface

End Namespace

Namespace ESRI.ArcGIS.CartoUI
    Public Interface IDatumChecker
        Sub AddLayerReset()
        Function AddLayerCheck(ByVal map As Carto.IMap, ByVal layer As Carto.ILayer, ByVal hWnd As Integer) As Boolean
    End Interface

    Public Class DatumChecker
        Implements IDatumChecker
        Public Sub AddLayerReset() Implements IDatumChecker.AddLayerReset
        End Sub
        ''' <summary>
        ''' Always returns True here, without looking at the datum of the map or the layer and
        ''' without showing a dialog, unlike ArcMap, which compares the layer's geographic
        ''' coordinate system with the map's and can show its datum warning before the layer is
        ''' added.
        ''' </summary>
        Public Function AddLayerCheck(ByVal map As Carto.IMap, ByVal layer As Carto.ILayer, ByVal hWnd As Integer) As Boolean Implements IDatumChecker.AddLayerCheck
            Return True
        End Function
    End Class
End Namespace
