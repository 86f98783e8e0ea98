' Two routines check whether the map already holds a geographic transformation between the
' geographic coordinate system of the map and that of a layer's dataset. Each routine reduces both
' spatial references to a geographic coordinate system, taking the underlying one from a projected
' system. It returns without action if either side has none or the two are equal. Otherwise it
' walks the map's transformation operation set for an entry whose two spatial references match the
' pair in its stated direction. CheckGeoTransformation acts only when nothing matches, by handing
' the map and layer to a DatumChecker. FindGeoTransformation reports the matching entry through
' its ByRef parameters, and each call restarts the set with Reset.
Option Explicit On

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Geoprocessing

Namespace Fg.ArcGIS
Friend Module modArcGIS
    Public Sub CheckGeoTransformation(ByVal aMap As ESRI.ArcGIS.Carto.IMap, ByVal aLayer As ESRI.ArcGIS.Carto.ILayer)
        ' Check whether needed geodentic transformation is defined

        Dim aMapSR As Geometry.ISpatialReference3
        Dim aLayerSR As Geometry.ISpatialReference3
        Dim aMapGCS As Geometry.IGeographicCoordinateSystem2
        Dim aLayerGCS As Geometry.IGeographicCoordinateSystem2

        Dim aPCS As Geometry.IProjectedCoordinateSystem5


        ' The layer must implement IGeoDataset, or CType throws an InvalidCastException before any
        ' checking happens.
        Dim aGeoDataset As Geodatabase.IGeoDataset = CType(aLayer, Geodatabase.IGeoDataset)
        Dim aMapGeoTrans As IMapGeographicTransformations = CType(aMap, IMapGeographicTransformations)
        Dim aLayerGeoTransOpSet As IGeoTransformationOperationSet = aMapGeoTrans.GeographicTransformations

        ' A projected map contributes its underlying geographic system and a geographic map
        ' contributes itself. Any other spatial reference leaves aMapGCS as Nothing, so the
        ' routine later does nothing.
        If TypeOf (aMap.SpatialReference) Is IProjectedCoordinateSystem5 Then
            aPCS = CType(aMap.SpatialReference, Geometry.IProjectedCoordinateSystem5)
            aMapGCS = CType(aPCS.GeographicCoordinateSystem, Geometry.IGeographicCoordinateSystem2)
        ElseIf TypeOf (aMap.SpatialReference) Is IGeographicCoordinateSystem2 Then
            aMapGCS = CType(aMap.SpatialReference, Geometry.IGeographicCoordinateSystem2)
        End If

        If TypeOf (aGeoDataset.SpatialReference) Is IProjectedCoordinateSystem5 Then
            aPCS = CType(aGeoDataset.SpatialReference, Geometry.IProjectedCoordinateSystem5)
            aLayerGCS = CType(aPCS.GeographicCoordinateSystem, Geometry.IGeographicCoordinateSystem2)
        ElseIf TypeOf (aGeoDataset.SpatialReference) Is IGeographicCoordinateSystem2 Then
            aLayerGCS = CType(aGeoDataset.SpatialReference, Geometry.IGeographicCoordinateSystem2)
        End If

        ' With either side missing there is nothing to compare, so control falls through the empty
        ' Then branch.
        If aMapGCS Is Nothing Or aLayerGCS Is Nothing Then
        Else
            Dim aMapGCSClone As ESRI.ArcGIS.esriSystem.IClone = CType(aMapGCS, ESRI.ArcGIS.esriSystem.IClone)
            Dim aLayerGCSClone As ESRI.ArcGIS.esriSystem.IClone = CType(aLayerGCS, ESRI.ArcGIS.esriSystem.IClone)

            ' IsEqual compares the two coordinate systems, and equal systems need no
            ' transformation, so the search is skipped.
            If aMapGCSClone.IsEqual(aLayerGCSClone) Then
            Else

                Dim aOKtransFound As Boolean = False

                Dim aGeoTrans As Geometry.IGeoTransformation
                Dim aTransDirection As Geometry.esriTransformDirection

                ' Reset makes the walk start at the first entry. Next yields Nothing once the set
                ' is exhausted, which ends the loop.
                aLayerGeoTransOpSet.Reset()
                aLayerGeoTransOpSet.Next(aTransDirection, aGeoTrans)

                Do While Not aGeoTrans Is Nothing And Not aOKtransFound
                    ' The first output receives the transformation's "from" spatial reference and
                    ' the second its "to" side, whatever the variable names suggest.
                    aGeoTrans.GetSpatialReferences(aMapSR, aLayerSR)

                    Dim aClSR As ESRI.ArcGIS.esriSystem.IClone = CType(aMapSR, ESRI.ArcGIS.esriSystem.IClone)
                    Dim aClLayerSR As ESRI.ArcGIS.esriSystem.IClone = CType(aLayerSR, ESRI.ArcGIS.esriSystem.IClone)

                    ' A forward entry matches when it goes from the layer's system to the map's
                    ' system. A reverse entry matches when it is stored from the map's system to
                    ' the layer's. For a layer on A and a map on B, a forward A→B entry and a
                    ' reverse B→A entry both qualify.
                    aOKtransFound = (aTransDirection = ESRI.ArcGIS.Geometry.esriTransformDirection.esriTransformForward And aClSR.IsEqual(aLayerGCSClone) And aClLayerSR.IsEqual(aMapGCSClone)) Or _
                        (aTransDirection = ESRI.ArcGIS.Geometry.esriTransformDirection.esriTransformReverse And aClSR.IsEqual(aMapGCSClone) And aClLayerSR.IsEqual(aLayerGCSClone))

                    ' This advances even after a match. That is harmless here, because the loop
                    ' ends on aOKtransFound and the entry is not used afterwards.
                    aLayerGeoTransOpSet.Next(aTransDirection, aGeoTrans)
                Loop

                ' Only a miss triggers the DatumChecker, which is reset first and then given the
                ' map, the layer and 0.
                If Not aOKtransFound Then
                    Dim aDatumChecker As IDatumChecker = New DatumChecker
                    aDatumChecker.AddLayerReset()
                    aDatumChecker.AddLayerCheck(aMap, aLayer, 0)
                End If
            End If


        End If

    End Sub
    ''' <summary>
    ''' This uses the same lookup as CheckGeoTransformation, but returns the match to the caller
    ''' instead of reacting to a miss.
    ''' </summary>
    Public Sub FindGeoTransformation(ByVal aMap As ESRI.ArcGIS.Carto.IMap, ByVal aLayer As ESRI.ArcGIS.Carto.ILayer, ByRef outDirection As ESRI.ArcGIS.Geometry.esriTransformDirection, ByRef outGeoTransformation As ESRI.ArcGIS.Geometry.IGeoTransformation)

        Dim aMapSR As Geometry.ISpatialReference3
        Dim aLayerSR As Geometry.ISpatialReference3
        Dim aMapGCS As Geometry.IGeographicCoordinateSystem2
        Dim aLayerGCS As Geometry.IGeographicCoordinateSystem2

        Dim aPCS As Geometry.IProjectedCoordinateSystem5

        ' These defaults reach the caller whenever a system is missing, both are equal, or nothing
        ' matches. A Nothing transformation therefore means none is needed or none was found.
        outDirection = ESRI.ArcGIS.Geometry.esriTransformDirection.esriTransformForward
        outGeoTransformation = Nothing

        Dim aGeoDataset As Geodatabase.IGeoDataset = CType(aLayer, Geodatabase.IGeoDataset)
        Dim aMapGeoTrans As IMapGeographicTransformations = CType(aMap, IMapGeographicTransformations)
        Dim aLayerGeoTransOpSet As IGeoTransformationOperationSet = aMapGeoTrans.GeographicTransformations

        If TypeOf (aMap.SpatialReference) Is IProjectedCoordinateSystem5 Then
            aPCS = CType(aMap.SpatialReference, Geometry.IProjectedCoordinateSystem5)
            aMapGCS = CType(aPCS.GeographicCoordinateSystem, Geometry.IGeographicCoordinateSystem2)
        ElseIf TypeOf (aMap.SpatialReference) Is IGeographicCoordinateSystem2 Then
            aMapGCS = CType(aMap.SpatialReference, Geometry.IGeographicCoordinateSystem2)
        End If

        If TypeOf (aGeoDataset.SpatialReference) Is IProjectedCoordinateSystem5 Then
            aPCS = CType(aGeoDataset.SpatialReference, Geometry.IProjectedCoordinateSystem5)
            aLayerGCS = CType(aPCS.GeographicCoordinateSystem, Geometry.IGeographicCoordinateSystem2)
        ElseIf TypeOf (aGeoDataset.SpatialReference) Is IGeographicCoordinateSystem2 Then
            aLayerGCS = CType(aGeoDataset.SpatialReference, Geometry.IGeographicCoordinateSystem2)
        End If

        If aMapGCS Is Nothing Or aLayerGCS Is Nothing Then
        Else
            Dim aMapGCSClone As ESRI.ArcGIS.esriSystem.IClone = CType(aMapGCS, ESRI.ArcGIS.esriSystem.IClone)
            Dim aLayerGCSClone As ESRI.ArcGIS.esriSystem.IClone = CType(aLayerGCS, ESRI.ArcGIS.esriSystem.IClone)

            If aMapGCSClone.IsEqual(aLayerGCSClone) Then
            Else

                Dim aOKtransFound As Boolean = False
                Dim aGeoTrans As Geometry.IGeoTransformation
                Dim aTransDirection As Geometry.esriTransformDirection

                aLayerGeoTransOpSet.Reset()
                aLayerGeoTransOpSet.Next(aTransDirection, aGeoTrans)

                Do While Not aGeoTrans Is Nothing And Not aOKtransFound
                    aGeoTrans.GetSpatialReferences(aMapSR, aLayerSR)

                    Dim aClSR As ESRI.ArcGIS.esriSystem.IClone = CType(aMapSR, ESRI.ArcGIS.esriSystem.IClone)
                    Dim aClLayerSR As ESRI.ArcGIS.esriSystem.IClone = CType(aLayerSR, ESRI.ArcGIS.esriSystem.IClone)

                    aOKtransFound = (aTransDirection = ESRI.ArcGIS.Geometry.esriTransformDirection.esriTransformForward And aClSR.IsEqual(aLayerGCSClone) And aClLayerSR.IsEqual(aMapGCSClone)) Or _
                        (aTransDirection = ESRI.ArcGIS.Geometry.esriTransformDirection.esriTransformReverse And aClSR.IsEqual(aMapGCSClone) And aClLayerSR.IsEqual(aLayerGCSClone))

                    ' Next is called only on a miss, so after a match aTransDirection and
                    ' aGeoTrans still hold the matching entry for the copy below.
                    If Not aOKtransFound Then
                        aLayerGeoTransOpSet.Next(aTransDirection, aGeoTrans)
                    End If
                Loop

                If aOKtransFound Then
                    outDirection = aTransDirection
                    outGeoTransformation = aGeoTrans
                End If
            End If


        End If
    End Sub
End Module
End Namespace
