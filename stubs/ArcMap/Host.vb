' Stand-in for the ArcMap host program itself: its application, document, map, layers and
' dockable windows, as far as the plug-in 001 reaches them. The host is not rebuilt; these plain
' classes hold what the plug-in sets and hand back what it asks for. No vendor code.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Framework
    ''' <summary>A dockable window: the host shows its definition, a control, under its caption on
    ''' its dock site, one above the other with the site's other shown windows.</summary>
    Public Class DockableWindow
        Implements IDockableWindow

        Public ReadOnly Definition As IDockableWindowDef
        Private ReadOnly mSite As Panel
        Private mFrame As GroupBox

        Public Sub New(ByVal aDefinition As IDockableWindowDef, ByVal aSite As Panel)
            Definition = aDefinition
            mSite = aSite
        End Sub

        Public Sub Show(ByVal Show As Boolean) Implements IDockableWindow.Show
            If mFrame Is Nothing Then
                mFrame = New GroupBox With {.Text = Definition.Caption}
                Dim lControl As Control = CType(Definition, Control)
                lControl.Dock = DockStyle.Fill
                mFrame.Controls.Add(lControl)
            End If
            If Show Then
                If Not IsVisible() Then mSite.Controls.Add(mFrame)
            Else
                mSite.Controls.Remove(mFrame)
            End If
            mSite.Visible = mSite.Controls.Count > 0
        End Sub

        Public Function IsVisible() As Boolean Implements IDockableWindow.IsVisible
            Return mFrame IsNot Nothing AndAlso mSite.Controls.Contains(mFrame)
        End Function

        ''' <summary>Gives each shown window of the site an equal share of its height.</summary>
        Public Shared Sub Arrange(ByVal aSite As Panel)
            Dim lHeight As Integer = aSite.ClientSize.Height \ Math.Max(1, aSite.Controls.Count)
            For i As Integer = 0 To aSite.Controls.Count - 1
                aSite.Controls(i).SetBounds(0, i * lHeight, aSite.ClientSize.Width, lHeight)
            Next
        End Sub
    End Class

    Public Class CommandItem
        Implements ICommandItem
        Public Property FaceID As Object Implements ICommandItem.FaceID
    End Class

    ''' <summary>The host's command items, found by the ProgID or CLSID in a UID.</summary>
    Public Class CommandBars
        Implements ICommandBars

        Public ReadOnly Items As New Dictionary(Of String, CommandItem)(StringComparer.OrdinalIgnoreCase)

        Public Function Find(ByVal identifier As Object, Optional ByVal noRecurse As Boolean = False, Optional ByVal noCreate As Boolean = False) As ICommandItem Implements ICommandBars.Find
            ' Unlike ArcMap, which gives Nothing for an id it does not know, this stub adds and
            ' returns a new item for any unknown ProgID or CLSID, and it ignores noRecurse and
            ' noCreate.
            Dim lKey As String = CStr(CType(identifier, IUID).Value)
            If Not Items.ContainsKey(lKey) Then Items(lKey) = New CommandItem
            Return Items(lKey)
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.ArcMapUI
    Public Class ContentsView
        Implements IContentsView
        Public Property SelectedItem As Object Implements IContentsView.SelectedItem
    End Class

    ''' <summary>The map document: one map, the command bars and the document events.</summary>
    Public Class MxDocument
        Implements IMxDocument, IDocument, IDocumentDirty2, IMapDocument, IMaps

        Public ReadOnly Map As New Map
        Public IsDirty As Boolean
        Private ReadOnly mCommandBars As New CommandBars
        Private ReadOnly mContentsView As New ContentsView

        Public Event OpenDocument()
        Public Event BeforeCloseDocument()
        Public Event CloseDocument()
        ''' <summary>Raised when the plug-in asks the table of contents to refresh.</summary>
        Public Event ContentsChanged As EventHandler

        Public ReadOnly Property ActiveView As IActiveView Implements IMxDocument.ActiveView, IMapDocument.ActiveView
            Get
                Return Map
            End Get
        End Property

        Public ReadOnly Property FocusMap As IMap Implements IMxDocument.FocusMap
            Get
                Return Map
            End Get
        End Property

        Public ReadOnly Property Maps As IMaps Implements IMxDocument.Maps
            Get
                Return Me
            End Get
        End Property

        Private ReadOnly Property Count As Integer Implements IMaps.Count
            Get
                ' This stub always reports one map, while a real ArcMap document may hold several
                ' data frames, which IMaps would count and index.
                Return 1
            End Get
        End Property

        Private ReadOnly Property Item(ByVal index As Integer) As IMap Implements IMaps.Item
            Get
                Return Map
            End Get
        End Property

        Public Sub UpdateContents() Implements IMxDocument.UpdateContents
            RaiseEvent ContentsChanged(Me, EventArgs.Empty)
        End Sub

        Public ReadOnly Property CurrentContentsView As IContentsView Implements IMxDocument.CurrentContentsView
            Get
                Return mContentsView
            End Get
        End Property

        Public ReadOnly Property CommandBars As ICommandBars Implements IDocument.CommandBars
            Get
                Return mCommandBars
            End Get
        End Property

        Public Sub SetDirty() Implements IDocumentDirty2.SetDirty
            IsDirty = True
        End Sub

        ''' <summary>The host opens a document: the events tell the plug-in.</summary>
        Public Sub Open()
            RaiseEvent OpenDocument()
        End Sub

        Public Sub Close()
            RaiseEvent BeforeCloseDocument()
            RaiseEvent CloseDocument()
        End Sub
    End Class

    ''' <summary>
    ''' The host application: its document, its extensions and its dockable windows, which it
    ''' creates by class id on the first request.
    ''' </summary>
    Public Class MxApplication
        Implements IApplication, IMxApplication, IMxApplication2, IDockableWindowManager

        Public ReadOnly MxDocument As New MxDocument
        Public ReadOnly Extensions As New List(Of IExtension)
        Public ReadOnly DockableWindows As New Dictionary(Of Guid, DockableWindow)
        ''' <summary>Where the dockable windows are shown, one above the other.</summary>
        Public ReadOnly DockSite As New Panel With {.Dock = DockStyle.Right, .Width = 320, .Visible = False}
        Private ReadOnly mSelectionEnvironment As New SelectionEnvironment

        Public Sub New()
            AddHandler DockSite.Layout, Sub() DockableWindow.Arrange(DockSite)
        End Sub

        Public ReadOnly Property Document As IDocument Implements IApplication.Document
            Get
                Return MxDocument
            End Get
        End Property

        Public ReadOnly Property Templates As ITemplates Implements IApplication.Templates
            Get
                ' This stub gives Nothing, where ArcMap hands back the application's loaded
                ' templates.
                Return Nothing
            End Get
        End Property

        Public Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension Implements IApplication.FindExtensionByCLSID
            Dim lGuid As Guid = ToGuid(extensionCLSID)
            Return Extensions.Find(Function(x) x.GetType().GUID = lGuid)
        End Function

        Public Function IsDialogVisible(ByVal dialogID As Integer) As Boolean Implements IApplication.IsDialogVisible
            ' This stub never reports a dialog as open and never shows one, while in ArcMap
            ' ShowDialog opens the built-in dialog of that id.
            Return False
        End Function

        Public Function ShowDialog(ByVal dialogID As Integer, ByRef param As Object) As Object Implements IApplication.ShowDialog
            Return Nothing
        End Function

        Public ReadOnly Property SelectionEnvironment As ISelectionEnvironment Implements IMxApplication2.SelectionEnvironment
            Get
                Return mSelectionEnvironment
            End Get
        End Property

        ''' <summary>The window of that class id; the first request creates it and calls OnCreate.</summary>
        Public Function GetDockableWindow(ByVal dockWindowID As UID) As IDockableWindow Implements IDockableWindowManager.GetDockableWindow
            Dim lGuid As Guid = ToGuid(dockWindowID)
            If Not DockableWindows.ContainsKey(lGuid) Then
                ' ArcMap looks up the dockable windows registered with it, but this stub scans
                ' every loaded assembly for a type with that GUID that implements
                ' IDockableWindowDef, and it gives Nothing if it finds none.
                Dim lType As Type = AppDomain.CurrentDomain.GetAssemblies().SelectMany(AddressOf TypesOf).FirstOrDefault(Function(t) t.GUID = lGuid AndAlso GetType(IDockableWindowDef).IsAssignableFrom(t))
                If lType Is Nothing Then Return Nothing
                Dim lDefinition As IDockableWindowDef = CType(Activator.CreateInstance(lType), IDockableWindowDef)
                DockableWindows(lGuid) = New DockableWindow(lDefinition, DockSite)
                lDefinition.OnCreate(Me)
            End If
            Return DockableWindows(lGuid)
        End Function

        Private Shared Function TypesOf(ByVal aAssembly As Reflection.Assembly) As Type()
            Try
                Return aAssembly.GetTypes()
            Catch ex As Reflection.ReflectionTypeLoadException
                Return ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
        End Function

        Private Shared Function ToGuid(ByVal aUID As UID) As Guid
            Return New Guid(CStr(aUID.Value).Trim("{"c, "}"c))
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.Carto
    Public Class SelectionEnvironment
        Implements ISelectionEnvironment
        Public Property CombinationMethod As esriSelectionResultEnum Implements ISelectionEnvironment.CombinationMethod
        Public Property SearchTolerance As Integer = 3 Implements ISelectionEnvironment.SearchTolerance
    End Class

    ''' <summary>A feature layer: its class, selection, extensions and display field.</summary>
    Public Class FeatureLayer
        Implements IFeatureLayer2, ILayer2, IFeatureSelection, ILayerExtensions, IDisplayString, ILayerGeneralProperties, IGeoDataset

        Private mFeatureClass As IFeatureClass
        Private mSpatialReference As ISpatialReference
        Private mSelectionSet As ISelectionSet
        Private ReadOnly mExtensions As New List(Of Object)

        Public Property Name As String Implements ILayer.Name
        Public Property Selectable As Boolean = True Implements IFeatureLayer.Selectable
        Public Property DisplayField As String Implements IFeatureLayer2.DisplayField
        Public Property LayerDescription As String Implements ILayerGeneralProperties.LayerDescription

        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
            Get
                Return mFeatureClass
            End Get
            Set(ByVal value As IFeatureClass)
                mFeatureClass = value
                mSelectionSet = Nothing
            End Set
        End Property

        Public WriteOnly Property SpatialReference As ISpatialReference Implements IFeatureLayer.SpatialReference, ILayer2.SpatialReference
            Set(ByVal value As ISpatialReference)
                mSpatialReference = value
            End Set
        End Property

        ''' <summary>The layer's spatial reference: the one set, or else its feature class's.</summary>
        Private ReadOnly Property GeoSpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return If(mSpatialReference, CType(mFeatureClass, IGeoDataset).SpatialReference)
            End Get
        End Property

        Public Property SelectionSet As ISelectionSet Implements IFeatureSelection.SelectionSet
            Get
                If mSelectionSet Is Nothing Then mSelectionSet = New SelectionSet(CType(mFeatureClass, Geodatabase.FeatureClass))
                Return mSelectionSet
            End Get
            Set(ByVal value As ISelectionSet)
                mSelectionSet = value
            End Set
        End Property

        Public Sub Clear() Implements IFeatureSelection.Clear
            mSelectionSet = Nothing
        End Sub

        Public ReadOnly Property ExtensionCount As Integer Implements ILayerExtensions.ExtensionCount
            Get
                Return mExtensions.Count
            End Get
        End Property

        Public ReadOnly Property Extension(ByVal index As Integer) As Object Implements ILayerExtensions.Extension
            Get
                Return mExtensions(index)
            End Get
        End Property

        Public Sub AddExtension(ByVal ext As Object) Implements ILayerExtensions.AddExtension
            mExtensions.Add(ext)
        End Sub

        ''' <summary>The feature's value in the display field, or its object id.</summary>
        Public Function FindDisplayString(ByVal obj As Object) As String Implements IDisplayString.FindDisplayString
            Dim lFeature As IFeature = CType(obj, IFeature)
            Dim i As Integer = lFeature.Fields.FindField(If(DisplayField, ""))
            If i < 0 Then i = lFeature.Fields.FindField(mFeatureClass.OIDFieldName)
            Return CStr(lFeature.Value(i))
        End Function
    End Class

    Public Class LayerEnum
        Implements IEnumLayer

        Private ReadOnly mLayers As IEnumerator(Of ILayer)

        Friend Sub New(ByVal aLayers As IEnumerable(Of ILayer))
            mLayers = aLayers.ToList().GetEnumerator()
        End Sub

        Public Function [Next]() As ILayer Implements IEnumLayer.Next
            If mLayers.MoveNext() Then Return mLayers.Current
            Return Nothing
        End Function
    End Class

    ''' <summary>A named layer of graphics; its elements are kept in a list.</summary>
    Public Class GraphicsLayer
        Implements IGraphicsLayer, IGraphicsContainer, IGeoDataset

        Public ReadOnly Elements As New List(Of IElement)

        Public Sub AddElement(ByVal Element As IElement, ByVal zorder As Integer) Implements IGraphicsContainer.AddElement
            Elements.Add(Element)
        End Sub

        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return Nothing
            End Get
        End Property
    End Class

    ''' <summary>The map's basic graphics layer with its named sub-layers.</summary>
    Public Class CompositeGraphicsLayer
        Inherits GraphicsLayer
        Implements ICompositeGraphicsLayer2

        Private ReadOnly mLayers As New Dictionary(Of String, GraphicsLayer)

        Public Function AddLayer(ByVal Name As String, ByVal pFeatLayer As IFeatureLayer) As IGraphicsLayer Implements ICompositeGraphicsLayer2.AddLayer
            mLayers(Name) = New GraphicsLayer
            Return mLayers(Name)
        End Function

        Public Sub DeleteLayer(ByVal Name As String) Implements ICompositeGraphicsLayer2.DeleteLayer
            mLayers.Remove(Name)
        End Sub

        Public Function FindLayer(ByVal Name As String) As IGraphicsLayer Implements ICompositeGraphicsLayer2.FindLayer
            If Not mLayers.ContainsKey(Name) Then Throw New ArgumentException("No graphics layer " & Name)
            Return mLayers(Name)
        End Function
    End Class

    ''' <summary>A picture element; it keeps the file, the size options and its place.</summary>
    Public Class EmfPictureElement
        Implements IPictureElement4, IElement, IElementProperties3

        Public Property Path As String
        Public Property MaintainAspectRatio As Boolean Implements IPictureElement3.MaintainAspectRatio
        Public Property SavePictureInDocument As Boolean Implements IPictureElement3.SavePictureInDocument
        Public Property Geometry As IGeometry Implements IElement.Geometry
        Public Property Name As String Implements IElementProperties3.Name
        Public Property AutoTransform As Boolean Implements IElementProperties3.AutoTransform
        Public Property SpatialReference As ISpatialReference Implements IElementProperties3.SpatialReference

        Public Sub ImportPictureFromFile(ByVal Path As String) Implements IPictureElement3.ImportPictureFromFile
            Me.Path = Path
        End Sub

        ''' <summary>The picture's size in points.</summary>
        Public Sub QueryIntrinsicSize(ByRef widthPoints As Double, ByRef heightPoints As Double) Implements IPictureElement3.QueryIntrinsicSize
            Using lImage As Image = Image.FromFile(Path)
                widthPoints = lImage.Width * 72.0 / lImage.HorizontalResolution
                heightPoints = lImage.Height * 72.0 / lImage.VerticalResolution
            End Using
        End Sub
    End Class

    ''' <summary>Maps the device frame of the map's view onto its visible bounds.</summary>
    Public Class ScreenDisplay
        Implements IScreenDisplay, IDisplayTransformation

        Public Frame As New Rectangle(0, 0, 800, 600)
        Public Bounds As New Geometry.Envelope
        Public hWnd As Integer

        Public Sub New()
            Bounds.PutCoords(0, 0, 8000, 6000)
        End Sub

        Public ReadOnly Property DisplayTransformation As IDisplayTransformation Implements IDisplay.DisplayTransformation
            Get
                Return Me
            End Get
        End Property

        Public Function ToMapPoint(ByVal X As Integer, ByVal Y As Integer) As IPoint Implements IDisplayTransformation.ToMapPoint
            Dim lPoint As New Geometry.Point
            lPoint.X = Bounds.XMin + (X - Frame.Left) * Bounds.Width / Frame.Width
            lPoint.Y = Bounds.YMax - (Y - Frame.Top) * (Bounds.YMax - Bounds.YMin) / Frame.Height
            Return lPoint
        End Function

        Public ReadOnly Property DeviceFrame As tagRECT Implements IDisplayTransformation.DeviceFrame
            Get
                Return New tagRECT With {.left = Frame.Left, .top = Frame.Top, .right = Frame.Right, .bottom = Frame.Bottom}
            End Get
        End Property

        Public ReadOnly Property VisibleBounds As IEnvelope Implements IDisplayTransformation.VisibleBounds
            Get
                Return Bounds
            End Get
        End Property

        Private ReadOnly Property hWnd_2 As Integer Implements IScreenDisplay.hWnd
            Get
                Return hWnd
            End Get
        End Property

        Private ReadOnly Property hDC As Integer Implements IDisplay.hDC
            Get
                ' This stub gives a device context of 0 and draws nothing, because StartDrawing,
                ' SetSymbol, DrawPolygon, FinishDrawing and Invalidate all have empty bodies,
                ' while ArcMap's screen display paints and repaints the map window.
                Return 0
            End Get
        End Property

        Public Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short) Implements IDisplay.StartDrawing
        End Sub

        Public Sub FinishDrawing() Implements IDisplay.FinishDrawing
        End Sub

        Public Sub SetSymbol(ByVal sym As ISymbol) Implements IDisplay.SetSymbol
        End Sub

        Public Sub DrawPolygon(ByVal polygon As IGeometry) Implements IDisplay.DrawPolygon
        End Sub

        Public Sub Invalidate(ByVal rect As IEnvelope, ByVal [erase] As Boolean, ByVal cacheIndex As Short) Implements IScreenDisplay.Invalidate
        End Sub
    End Class

    ''' <summary>The map: its layers, the graphics layer, the screen and the selection.</summary>
    Public Class Map
        Implements IMap, IActiveView, IActiveViewEvents_Event, IMapAdmin2, IMapGeographicTransformations, IGeoTransformationOperationSet

        Public ReadOnly LayerList As New List(Of ILayer)
        Private ReadOnly mGraphics As New CompositeGraphicsLayer
        Private ReadOnly mScreenDisplay As New ScreenDisplay

        Public Event ViewRefreshed(ByVal view As IActiveView, ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope) Implements IActiveViewEvents_Event.ViewRefreshed
        Public Event ItemAdded(ByVal Item As Object) Implements IActiveViewEvents_Event.ItemAdded

        Public Property Name As String = "Layers" Implements IMap.Name
        Public Property SpatialReference As ISpatialReference = New UnknownCoordinateSystemClass Implements IMap.SpatialReference

        ''' <summary>The layers; with a UID only the feature layers.</summary>
        Public ReadOnly Property Layers(Optional ByVal uid As UID = Nothing, Optional ByVal recursive As Boolean = False) As IEnumLayer Implements IMap.Layers
            Get
                ' In this stub any UID, whatever its value, keeps only the feature layers, and
                ' recursive is ignored, while ArcMap filters by the interface the UID names and,
                ' with recursive, descends into group layers.
                Return New LayerEnum(LayerList.Where(Function(l) uid Is Nothing OrElse TypeOf l Is IFeatureLayer))
            End Get
        End Property

        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return LayerList.Count
            End Get
        End Property

        Public Sub AddLayer(ByVal Layer As ILayer) Implements IMap.AddLayer
            LayerList.Insert(0, Layer)
            RaiseEvent ItemAdded(Layer)
        End Sub

        Public Sub DeleteLayer(ByVal Layer As ILayer) Implements IMap.DeleteLayer
            LayerList.Remove(Layer)
        End Sub

        Public ReadOnly Property BasicGraphicsLayer As IGraphicsLayer Implements IMap.BasicGraphicsLayer
            Get
                Return mGraphics
            End Get
        End Property

        ''' <summary>
        ''' Selects the features of the selectable feature layers whose shape lies in the shape's
        ''' envelope, as the selection environment combines them; justOne keeps the first.
        ''' </summary>
        Public Sub SelectByShape(ByVal Shape As IGeometry, ByVal env As ISelectionEnvironment, ByVal justOne As Boolean) Implements IMap.SelectByShape
            ' This stub compares only envelopes: a feature counts when its envelope overlaps the
            ' shape's, and no search tolerance is applied. ArcMap tests the shape itself against
            ' the features.
            Dim lArea As IEnvelope = Shape.Envelope
            Dim lMethod As esriSelectionResultEnum = If(env Is Nothing, esriSelectionResultEnum.esriSelectionResultNew, env.CombinationMethod)
            For Each lLayer As FeatureLayer In LayerList.OfType(Of FeatureLayer)()
                If Not lLayer.Selectable OrElse lLayer.FeatureClass Is Nothing Then Continue For
                Dim lSet As SelectionSet = CType(lLayer.SelectionSet, SelectionSet)
                If lMethod = esriSelectionResultEnum.esriSelectionResultNew Then lSet.OIDs.Clear()
                Dim lClass As Geodatabase.FeatureClass = CType(lLayer.FeatureClass, Geodatabase.FeatureClass)
                Dim lOID As Integer = lClass.FindField(lClass.OIDFieldName)
                For Each lRow As Feature In lClass.Rows
                    If lRow.Shape Is Nothing OrElse lArea Is Nothing Then Continue For
                    Dim lEnv As IEnvelope = lRow.Shape.Envelope
                    If lEnv.XMax < lArea.XMin OrElse lEnv.XMin > lArea.XMax OrElse lEnv.YMax < lArea.YMin OrElse lEnv.YMin > lArea.YMax Then Continue For
                    ' Here every method other than new and subtract adds to the set, while in
                    ' ArcMap the and-method keeps only features that were already selected and the
                    ' xor-method toggles them.
                    If lMethod = esriSelectionResultEnum.esriSelectionResultSubtract Then
                        lSet.OIDs.Remove(CInt(lRow.Value(lOID)))
                    Else
                        lSet.Add(CInt(lRow.Value(lOID)))
                        If justOne Then Exit For
                    End If
                Next
            Next
        End Sub

        Public ReadOnly Property ScreenDisplay As IScreenDisplay Implements IActiveView.ScreenDisplay
            Get
                Return mScreenDisplay
            End Get
        End Property

        Public Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope) Implements IActiveView.PartialRefresh
            RaiseEvent ViewRefreshed(Me, phase, data, envelope)
        End Sub

        Public Sub Refresh() Implements IActiveView.Refresh
            RaiseEvent ViewRefreshed(Me, esriViewDrawPhase.esriViewGeography, Nothing, Nothing)
        End Sub

        Public ReadOnly Property FocusMap As IMap Implements IActiveView.FocusMap
            Get
                Return Me
            End Get
        End Property

        Public Sub FireChangeFeatureClass(ByVal oldClass As IFeatureClass, ByVal newClass As IFeatureClass) Implements IMapAdmin2.FireChangeFeatureClass
        End Sub

        ''' <summary>No geographic transformations are set on the map.</summary>
        Public ReadOnly Property GeographicTransformations As IGeoTransformationOperationSet Implements IMapGeographicTransformations.GeographicTransformations
            Get
                Return Me
            End Get
        End Property

        Private Sub Reset() Implements IGeoTransformationOperationSet.Reset
        End Sub

        Private Sub NextTransformation(ByRef direction As esriTransformDirection, ByRef transformation As IGeoTransformation) Implements IGeoTransformationOperationSet.Next
            transformation = Nothing
        End Sub
    End Class
End Namespace
