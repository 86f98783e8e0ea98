' Stand-in for the ArcMap host's object model (ESRI.ArcGIS): the Display part that the plug-in 001
' calls. Drawing calls are plain no-ops; the transformation maps pixels to map units. Plain classes
' instead of COM coclasses; no vendor code.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display
    Public Enum esriRasterOpCode
        esriROPNotXOrPen = 10
    End Enum

    Public Enum esriScreenCache
        esriNoScreenCache = -2
    End Enum

    Public Structure tagRECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    Public Interface IDisplayTransformation
        Function ToMapPoint(ByVal X As Integer, ByVal Y As Integer) As IPoint
        ReadOnly Property DeviceFrame As tagRECT
        ReadOnly Property VisibleBounds As IEnvelope
    End Interface

    Public Interface IDisplay
        ReadOnly Property hDC As Integer
        Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short)
        Sub FinishDrawing()
        Sub SetSymbol(ByVal sym As ISymbol)
        Sub DrawPolygon(ByVal polygon As IGeometry)
        ReadOnly Property DisplayTransformation As IDisplayTransformation
    End Interface

    Public Interface IScreenDisplay
        Inherits IDisplay
        ReadOnly Property hWnd As Integer
        Sub Invalidate(ByVal rect As IEnvelope, ByVal [erase] As Boolean, ByVal cacheIndex As Short)
    End Interface

    Public Interface IRubberBand2
        Function TrackNew(ByVal ScreenDisplay As IScreenDisplay, ByVal symbol As ISymbol) As IGeometry
    End Interface

    Public Interface IColor
        Property NullColor As Boolean
    End Interface

    Public Interface IRgbColor
        Inherits IColor
        Property Red As Integer
        Property Green As Integer
        Property Blue As Integer
    End Interface

    Public Interface ISymbol
        Property ROP2 As esriRasterOpCode
    End Interface

    Public Interface ILineSymbol
        Inherits ISymbol
        Property Color As IColor
        Property Width As Double
    End Interface

    Public Interface ISimpleFillSymbol
        Inherits ISymbol
        Property Color As IColor
        Property Outline As ILineSymbol
    End Interface

    Public Class RgbColor
        Implements IRgbColor
        Public Property NullColor As Boolean Implements IColor.NullColor
        Public Property Red As Integer Implements IRgbColor.Red
        Public Property Green As Integer Implements IRgbColor.Green
        Public Property Blue As Integer Implements IRgbColor.Blue
    End Class

    Public Class SimpleLineSymbol
        Implements ILineSymbol
        Public Property ROP2 As esriRasterOpCode Implements ISymbol.ROP2
        Public Property Color As IColor Implements ILineSymbol.Color
        Public Property Width As Double Implements ILineSymbol.Width
    End Class

    Public Class SimpleFillSymbol
        Implements ISimpleFillSymbol
        Public Property ROP2 As esriRasterOpCode Implements ISymbol.ROP2
        Public Property Color As IColor Implements ISimpleFillSymbol.Color
        Public Property Outline As ILineSymbol Implements ISimpleFillSymbol.Outline
    End Class

    ''' <summary>A rubber band that returns no geometry, as when the user only clicks.</summary>
    Public Class RubberRectangularPolygon
        Implements IRubberBand2
        ''' <summary>
        ''' Returns an empty polygon at once without tracking the mouse, unlike the host's rubber
        ''' band, which lets the user drag a rectangle and returns it.
        ''' </summary>
        Public Function TrackNew(ByVal ScreenDisplay As IScreenDisplay, ByVal symbol As ISymbol) As IGeometry Implements IRubberBand2.TrackNew
            Return New Polygon
        End Function
    End Class
End Namespace
