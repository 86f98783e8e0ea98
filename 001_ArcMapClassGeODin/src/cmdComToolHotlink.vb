' Implements an ArcMap map tool that selects features in the focus map with a left click or drag,
' then hands a single selected feature of a GeODin layer to the tool currently chosen in the
' shared tool combo. OnCreate caches the application, the combo, the GeODin object and the
' document, and OnMouseDown and its helpers use them. OnMouseDown tracks a rectangle, or builds a
' circle of the search tolerance around a click, and runs SelectByShape with the session's
' selection environment. It then restores the combination method and passes the topmost GeODin
' layer with a selection to procKeepOnlyOneSelectionOfLayer, which clears every other layer and
' executes the tool only when exactly one feature remains. Enabled ties the tool's availability to
' the combo's selected tool.
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Display
''' <summary>
''' Exposed to COM under the three GUIDs below and this ProgId, so ArcMap can create the tool once
''' it is registered in the MxCommands category.
''' </summary>
<ComClass(cmdComToolHotlink.ClassId, cmdComToolHotlink.InterfaceId, cmdComToolHotlink.EventsId)> _
<ProgId("ArcMapClassGeODin.cmdComToolHotlink")> _
Public NotInheritable Class cmdComToolHotlink
    Inherits BaseTool

#Region "COM GUIDs"
    Public Const ClassId As String = "f415823a-82c9-4516-b3d2-4405e1510968"
    Public Const InterfaceId As String = "0a2ed008-0c71-4ce7-9c74-4cb6e3831579"
    Public Const EventsId As String = "62e4ea63-a073-424a-a08d-2d773684d922"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call
    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces in the format string produce literal braces, so the key reads
        ' HKEY_CLASSES_ROOT\CLSID\{guid} for the class GUID.
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(sKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim sKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(sKey)

    End Sub

#End Region
#End Region
    'Extension for Custom Property Values for GeODin Objects
    Private Const cXtnID As String = "XtnID"
    ''' <summary>
    ''' Compared, ignoring case, with the cXtnID property of each layer extension to recognise
    ''' GeODin layers.
    ''' </summary>
    Private Const cXtnID_GUID As String = "{ac660986-ea87-491d-a777-5a5aa3000ad4}"
    ''' <summary>
    ''' Attribute field names read by procGetPRJID_LOCID_INVID; a field the feature class lacks is
    ''' skipped rather than read.
    ''' </summary>
    Private Const cFieldnamePRJID As String = "PRJ_ID"
    Private Const cFieldnameLOCID As String = "LOCID"
    Private Const cFieldnameINVID As String = "INVID"

    ''' <summary>
    ''' Set in OnCreate; OnMouseDown and the helpers use these fields directly, so OnCreate must
    ''' have run first.
    ''' </summary>
    Private m_application As IApplication
    Private mCboTools As cboComTools
    Private mGdObject As GeODinObject
    Private pMxDoc As IMxDocument

    ''' <summary>
    ''' Frees the native icon handle created by Bitmap.GetHicon, which Icon.FromHandle does not take
    ''' ownership of.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' A failure loading the bitmap or the embedded cursor is only traced, and whichever image
    ''' failed is left unset.
    ''' </summary>
    Public Sub New()
        m_category = "GeODin"
        m_caption = "Hotlink Tool"
        m_message = "Exceute GeODin Hotlink Tool"
        m_toolTip = "Exceute GeODin Hotlink Tool"
        m_name = "GeODin_cmdComToolHotlink"
        Try
            Me.m_bitmap = New Bitmap(My.Resources.cmdComToolHotlink_16)
            ' Loads an embedded resource named after the type, scoped by the type's namespace,
            ' with the extension .cur.
            Me.m_cursor = New Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub
    ''' <summary>
    ''' The tool enables itself only when the hook is the ArcMap application; the combo, GeODin
    ''' object and document are fetched through shared accessors after the hook check.
    ''' </summary>
    Public Overloads Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

        mCboTools = cboComTools.GetCboComTools
        mGdObject = GeODinObject.GetGeODinObject
        pMxDoc = CType(m_application.Document, IMxDocument)
    End Sub
    ''' <summary>
    ''' Re-evaluated on each UI refresh. It is True only when the combo exists and allows tools, a
    ''' tool is selected, that tool's Type has the ToolHotlink bit set, and its GloExclamation is
    ''' zero or below. For example, the ToolHotlink bit set with GloExclamation 2 gives False.
    ''' </summary>
    Public Overloads Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Retried here because the combo may not have existed yet when OnCreate ran.
            If mCboTools Is Nothing Then mCboTools = cboComTools.GetCboComTools
            If mCboTools Is Nothing Then Return False
            If Not mCboTools.ToolsEnabled Then Return False

            Dim pComToolBase As GeODinObject.ComToolBase = mCboTools.SelectedTool
            If pComToolBase Is Nothing Then Return False
            ' Bitwise And isolates the ToolHotlink flag; a zero result means the selected tool
            ' does not support hotlinking.
            If ((pComToolBase.Type And enumComToolType.ToolHotlink) = 0) Then Return False
            If pComToolBase.GloExclamation > 0 Then Return False

            Return True
        End Get
    End Property
    Public Overloads Overrides Sub OnClick()
    End Sub
    ''' <summary>
    ''' Only the left button (1) acts. Shift value 1 (Shift key) adds to the existing selection and
    ''' 2 (Ctrl) subtracts; any other value keeps the environment's current combination method.
    ''' </summary>
    Public Overloads Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        If Button <> 1 Then Exit Sub
        pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography Or esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)

        'PreviousState
        '------------------
        Dim pMxApp2 As IMxApplication2 = CType(m_application, IMxApplication2)
        ' Saved so the combination method changed for Shift or Ctrl can be put back after the
        ' selection; the environment's own search tolerance is never written.
        Dim pCombinationMethodPrevious As esriSelectionResultEnum
        Dim pSearchTolerance As Double
        Dim pMap As IMap
        With pMxApp2.SelectionEnvironment
            pCombinationMethodPrevious = .CombinationMethod
            pSearchTolerance = .SearchTolerance
            ' The environment tolerance is in pixels, so it is converted to map units for use as
            ' the radius of the click circle.
            pSearchTolerance = funcConvertPixelsToMapUnits(pMxDoc.ActiveView, CInt(pSearchTolerance))
            Select Case Shift
                Case 1
                    .CombinationMethod = esriSelectionResultEnum.esriSelectionResultAdd
                Case 2
                    .CombinationMethod = esriSelectionResultEnum.esriSelectionResultSubtract

            End Select

            Dim pRubberBand As IRubberBand2 = New RubberRectangularPolygon
            ' TrackNew blocks while the user drags a rectangle. A plain click without dragging
            ' returns an empty geometry and is handled as a point click below.
            Dim pGeom As IGeometry = pRubberBand.TrackNew(pMxDoc.ActiveView.ScreenDisplay, Nothing)
            Dim pPolygon As IGeometry
            Dim pPoly As IPolygon = New Polygon

            Dim bIsPoint As Boolean
            ' For a click, a closed circle with the tolerance radius around the clicked map point
            ' serves as the selection shape, so features within the tolerance are hit.
            If pGeom.IsEmpty Then

                Dim pPnt As ESRI.ArcGIS.Geometry.Point = New ESRI.ArcGIS.Geometry.Point
                ' Converts the device pixel position X,Y of the mouse event into map coordinates.
                pPnt = CType(pMxDoc.ActiveView.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y), ESRI.ArcGIS.Geometry.Point)

                Dim pConsArc As IConstructCircularArc = New CircularArc
                pConsArc.ConstructCircle(pPnt, pSearchTolerance, False)

                Dim pSegColl1 As ISegmentCollection = New Polygon
                pSegColl1.AddSegment(CType(pConsArc, ISegment))
                pPoly = CType(pSegColl1, IPolygon)
                pPoly.Close()

                ' The searched circle is flashed in mid grey for 500 ms.
                Dim pColor As IRgbColor = New RgbColor
                pColor.Red = 160
                pColor.Green = 160
                pColor.Blue = 160
                procFlashGeometry(pPoly, pColor, pMxDoc.ActiveView.ScreenDisplay, 500)

                ' bIsPoint is passed to SelectByShape as its justOne argument, so a click selects
                ' a single feature while a dragged rectangle selects everything inside it.
                bIsPoint = True
            Else

                pPoly = New Polygon
                pPoly = CType(pGeom, IPolygon)

                bIsPoint = False
            End If




            'hier ist der eigentlich Teil der Funktion

            pMap = pMxDoc.FocusMap
            pPolygon = pPoly
            ' Selects across the focus map's selectable layers using the environment, including
            ' any combination method set above for Shift or Ctrl.
            pMap.SelectByShape(pPoly, pMxApp2.SelectionEnvironment, bIsPoint)
            pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography Or esriViewDrawPhase.esriViewGeoSelection, Nothing, Nothing)


            'NextState
            '------------
            .CombinationMethod = pCombinationMethodPrevious
        End With
        ' Runs after the combination method is restored. When no GeODin layer has a selection, the
        ' selection is left as SelectByShape produced it.
        Dim pTopMostGeoDinLayer As IFeatureLayer = mGdObject.GetTopMostGeODinLayerWithSelection(pMap)
        If pTopMostGeoDinLayer Is Nothing Then

        Else
            ' Makes the GeODin layer the selected item in the table of contents before the other
            ' layers' selections are cleared.
            pMxDoc.CurrentContentsView.SelectedItem = pTopMostGeoDinLayer
            procKeepOnlyOneSelectionOfLayer(pTopMostGeoDinLayer, pMap)


        End If
    End Sub
    Public Overloads Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub
    Public Overloads Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

    'PRIVATE PROCEDURES AND FUNCTIONS
    Private Function funcGetSelectableGeODinLayers(ByRef pGeODinProperty As String, ByRef pGeODinIdentificator As String) As List(Of IFeatureLayer)
        ' Collects the focus map's selectable feature layers that have at least one extension
        ' whose property pGeODinProperty equals pGeODinIdentificator, ignoring case. It returns
        ' Nothing rather than an empty list when no layer matches.
        Dim i As Integer
        Dim pFLayer As IFeatureLayer

        Dim pList As New List(Of IFeatureLayer)

        Dim pMap As IMap = pMxDoc.FocusMap

        'Get properties of actual layer
        Dim properties As IPropertySet2
        Dim pUID As New UID
        pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
        ' Enumerates the layers matching the UID filter; True makes the enumeration recurse into
        ' group layers.
        Dim pEnumLayer As IEnumLayer = pMap.Layers(pUID, True)

        pFLayer = pEnumLayer.Next
        Do While Not pFLayer Is Nothing
            Dim bIsSelctable As Boolean = False
            Dim pLY As ILayerExtensions = CType(pFLayer, ILayerExtensions)
            For i = 0 To pLY.ExtensionCount - 1
                ' An extension that is not a property set, or lacks the property, throws and is
                ' skipped, so one such extension does not stop the scan of the rest.
                Try
                    properties = CType(pLY.Extension(i), IPropertySet2)

                    'Österreich XtnID; Deutschland XTNNAME
                    If UCase(properties.GetProperty(pGeODinProperty)) = pGeODinIdentificator.ToUpper Then
                        bIsSelctable = True
                    End If
                Catch ex As Exception
                End Try
            Next

            ' A layer is kept only if it matched and is also marked selectable.
            If pFLayer.Selectable And bIsSelctable Then
                pList.Add(pFLayer)
            End If

            pFLayer = pEnumLayer.Next

        Loop
        If pList.Count > 0 Then Return pList Else Return Nothing

    End Function
    ''' <summary>
    ''' Scales a pixel count by map units per pixel across the visible width. It returns -1 when
    ''' there is no view or the device frame is zero pixels wide.
    ''' </summary>
    Private Function funcConvertPixelsToMapUnits(ByVal activeView As IActiveView, ByVal pixelUnits As Integer) As Double
        'if no active view then cannot do calculation
        If activeView Is Nothing Then Return -1

        'get the device extent in pixels
        Dim pixelExtent As tagRECT = activeView.ScreenDisplay.DisplayTransformation.DeviceFrame
        Dim pixelWidth As Integer = pixelExtent.right - pixelExtent.left

        'get the map unit length in the view
        Dim mapUnitLength As Double = activeView.ScreenDisplay.DisplayTransformation.VisibleBounds.Width

        'ensure pixelWidth is not 0 before calculating ratio
        If pixelWidth = 0 Then Return -1
        ' For example, visible bounds 5000 units wide over a 1000 px frame give 5 units per pixel,
        ' so a 3 px tolerance becomes 15 map units.
        Dim unitPixelRatio As Double = mapUnitLength / pixelWidth

        Return (pixelUnits * unitPixelRatio)

    End Function
    ''' <summary>
    ''' Only polygons are drawn; any other geometry type, or any Nothing argument, returns without
    ''' drawing.
    ''' </summary>
    Private Sub procFlashGeometry(ByVal geometry As IGeometry, ByVal color As IRgbColor, ByVal display As IDisplay, ByVal delay As Integer)
        'This procedure shows a geometry on the screendisplay
        'and is used for Flashing Points and Polygons

        'Check that geometry is not null.
        If geometry Is Nothing Then Exit Sub
        'Check color
        If color Is Nothing Then Exit Sub
        'Check display
        If display Is Nothing Then Exit Sub

        'Check the geometry type and flash the geometry by drawing it twice.
        If geometry.GeometryType = esriGeometryType.esriGeometryPolygon Then
            ' Without a screen cache the outline goes straight to the window, and the Invalidate
            ' at the end repaints that area.
            display.StartDrawing(display.hDC, CType(esriScreenCache.esriNoScreenCache, System.Int16))

            ' Setup a RgbColor for the outline and a second color for the fill
            Dim pSym As ISimpleFillSymbol = New SimpleFillSymbol
            Dim pNoFill As IRgbColor = New RgbColor
            ' A null fill colour leaves the interior transparent so that only the outline flashes.
            pNoFill.NullColor = True
            pSym.Color = pNoFill

            Dim pOutline As ILineSymbol = New SimpleLineSymbol
            pOutline.Color = color
            pOutline.Width = 1
            pSym.Outline = pOutline

            Dim pFillSymbol As ISymbol = TryCast(pSym, ISymbol)
            ' The NotXOrPen raster operation combines the pen with the pixels already on screen
            ' instead of painting over them.
            pFillSymbol.ROP2 = esriRasterOpCode.esriROPNotXOrPen

            display.SetSymbol(pFillSymbol)
            display.DrawPolygon(geometry)
            ' Holds the UI thread for delay milliseconds (500 when called from OnMouseDown) while
            ' the outline is visible.
            System.Threading.Thread.Sleep(delay)
            display.FinishDrawing()
            ' Invalidating the geometry's envelope with erase set repaints that area, which
            ' removes the flashed outline.
            CType(display, IScreenDisplay).Invalidate(geometry.Envelope, True, CType(esriScreenCache.esriNoScreenCache, System.Int16))
        End If

    End Sub
    Private Sub procUnselectAllNotGeODinLayerFeatures()
        'Auxiliary Subroutine
        'Shall deselect all not GeODin Layer Features
        'Deselect all Features which are not in Layers with "XtNID or XTNN

        Dim i As Integer
        Dim pFSelection As IFeatureSelection
        Dim pFLayer As IFeatureLayer
        Dim pList As List(Of IFeatureLayer) = funcGetSelectableGeODinLayers(cXtnID, cXtnID_GUID)
        ' A Nothing result becomes an empty list, so when no GeODin layer matches, every layer's
        ' selection is cleared.
        If pList Is Nothing Then pList = New List(Of IFeatureLayer)
        Dim pMap As IMap = pMxDoc.FocusMap


        'Get properties of actual layer
        Dim bIsNotGeoDinLayer As Boolean
        Dim pUID As New UID
        pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
        Dim pEnumLayer As IEnumLayer = pMap.Layers(pUID, True)

        pFLayer = pEnumLayer.Next
        Do While Not pFLayer Is Nothing

            ' Set True when the layer is the same object as an entry in pList; only layers left
            ' False have their selection cleared.
            bIsNotGeoDinLayer = False
            For i = 0 To pList.Count - 1
                If pFLayer Is pList(i) Then
                    bIsNotGeoDinLayer = True
                End If

            Next i

            If Not bIsNotGeoDinLayer Then
                pFSelection = CType(pFLayer, IFeatureSelection)
                pFSelection.Clear()
            End If

            pFLayer = pEnumLayer.Next
        Loop

    End Sub
    ''' <summary>
    ''' Clears the selection of every feature layer except pGeODinLayer. If that layer has more than
    ''' one selected feature, frmComToolHotlink is shown modally at the active view's top-left
    ''' corner, with the layer in Tag. Afterwards, exactly one selected feature makes the combo's
    ''' tool execute on the layer; any other count clears the layer's selection. For example, a
    ''' count of 1 from the start skips the form and executes directly, and a count of 0 is cleared.
    ''' </summary>
    Private Sub procKeepOnlyOneSelectionOfLayer(ByVal pGeODinLayer As IFeatureLayer, ByRef pMap As IMap)
        'Auxiliary Subroutine
        'Shall deselect the entire selection if more than one features of a layer are selected
        'Shall keep the selection if only one feature of a layer is selected

        Dim pFLayer As IFeatureLayer
        Dim pEnumLayer As IEnumLayer

        Dim pUID As New UID
        pUID.Value = "{E156D7E5-22AF-11D3-9F99-00C04F6BC78E}"
        ' The same UID filter and recursion as the other layer scans, so group layers are
        ' included.
        pEnumLayer = pMap.Layers(pUID, True)

        Dim pFSel As IFeatureSelection

        pFLayer = pEnumLayer.Next
        Do While Not pFLayer Is Nothing
            pFSel = CType(pFLayer, IFeatureSelection)
            If pFLayer Is pGeODinLayer Then
                If pFSel.SelectionSet.Count > 1 Then
                    'Open Form_GeODinHotlink
                    Dim pRect As Rectangle = GeODinModule.gGeODin.GetActiveViewRectangle
                    Dim pBmpHotlink As Bitmap = My.Resources.cmdComToolHotlink_16
                    ' GetHicon creates an unmanaged handle. The Finally block disposes the form
                    ' that uses the handle first, then destroys the handle and disposes the
                    ' bitmap.
                    Dim hIconHotlink As IntPtr = pBmpHotlink.GetHicon
                    Dim pFormGeODinHotLink As New frmComToolHotlink
                    Try
                        With pFormGeODinHotLink
                            .Text = GeODinModule.gGeODin.GetResTitle("", Caption)
                            .Icon = Icon.FromHandle(hIconHotlink)
                            .ShowIcon = True
                            .Tag = pFLayer
                            .StartPosition = FormStartPosition.Manual
                            .Left = pRect.Left
                            .Top = pRect.Top
                            .ShowDialog()
                        End With
                    Finally
                        pFormGeODinHotLink.Dispose()
                        DestroyIcon(hIconHotlink)
                        pBmpHotlink.Dispose()
                    End Try

                End If
                ' Evaluated after the form closes, so the count reflects any change made while the
                ' form was open.
                If pFSel.SelectionSet.Count = 1 Then

                    ' The tool receives the layer rather than the feature; its one selected
                    ' feature is reachable through the layer's selection.
                    mCboTools.SelectedTool.Execute(pFLayer)

                Else
                    pFSel.Clear()
                End If
            Else
                pFSel.Clear()
            End If

            pFLayer = pEnumLayer.Next
        Loop


    End Sub
    ''' <summary>
    ''' Reads PRJ_ID, LOCID and INVID from the first feature of the layer's selection into the ByRef
    ''' strings. A field the feature class lacks (FindField returns -1) leaves that argument
    ''' unchanged. The layer must have at least one selected feature, because the first feature from
    ''' the cursor is read without a check.
    ''' </summary>
    Private Sub procGetPRJID_LOCID_INVID(ByVal pTopGeODinLayerWithSelection As IFeatureLayer,
                                         ByRef pPRJID As String, ByRef pLOCID As String, ByRef pINVID As String)

        Dim iPRJID As Integer
        Dim iLOCID As Integer
        Dim iINVID As Integer
        Dim pFClass As IFeatureClass = pTopGeODinLayerWithSelection.FeatureClass
        Dim pFCursor As IFeatureCursor
        Dim pFeature As IFeature

        iPRJID = pFClass.FindField(cFieldnamePRJID)
        iLOCID = pFClass.FindField(cFieldnameLOCID)
        iINVID = pFClass.FindField(cFieldnameINVID)


        With CType(pTopGeODinLayerWithSelection, IFeatureSelection)
            With .SelectionSet
                ' Searches the selection set with no filter; recycling False gives each returned
                ' feature its own object.
                .Search(Nothing, False, pFCursor)
                pFeature = pFCursor.NextFeature
                If iPRJID > -1 Then
                    pPRJID = CType(pFeature.Value(iPRJID), String)
                End If
                If iLOCID > -1 Then
                    pLOCID = CType(pFeature.Value(iLOCID), String)
                End If
                If iINVID > -1 Then
                    pINVID = CType(pFeature.Value(iINVID), String)
                End If

            End With
        End With

    End Sub
End Class
