' Shared helpers for ArcObjects COM objects: releasing them fully, cloning them, comparing spatial
' references with increasing strictness, and checking whether a layer needs a geographic
' transformation into the map. Every comparison function starts from IClone.IsEqual, and the
' precision variants run their extra checks only when that first test passes.
' CheckGeoTransformation reduces the map and the layer to their geographic coordinate systems. It
' then searches the map's registered transformations for one that converts the layer's system into
' the map's, and hands the layer to a DatumChecker when none matches.
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Geodatabase

Imports System.Runtime.InteropServices

Namespace Fg
Public Class ArcObjectsLib
    ''' <summary>
    ''' Calls ReleaseComObject until the wrapper's reference count drops to zero, so every .NET
    ''' reference sharing that wrapper becomes unusable afterwards; Nothing and non-COM objects are
    ''' ignored.
    ''' </summary>
    Public Shared Sub Release(ByVal aComObj As Object)
        If Not IsNothing(aComObj) AndAlso Marshal.IsComObject(aComObj) Then
            Dim i As Integer = 0
            Do
                i = Marshal.ReleaseComObject(aComObj)
            Loop Until i <= 0
        End If
    End Sub
    Public Shared Function CloneMe(ByVal aClone As IClone) As IClone

        CloneMe = aClone.Clone
    End Function
    Public Shared Function CompareSpatialReferences(ByVal aSourceSR As ISpatialReference, ByVal aTargetSR As ISpatialReference) As Boolean
        Dim lTemp As Boolean

        ' Both arguments must implement IClone, otherwise CType throws an InvalidCastException.
        Dim lSourceClone As IClone = CType(aSourceSR, IClone)
        Dim lTargetClone As IClone = CType(aTargetSR, IClone)

        lTemp = lSourceClone.IsEqual(lTargetClone)

        CompareSpatialReferences = lTemp

    End Function
    Public Shared Function CompareSpatialReferencesAndPrecision(ByVal aSourceSR As ISpatialReference, ByVal aTargetSR As ISpatialReference) As Boolean
        Dim lTemp As Boolean

        Dim lSourceClone As IClone = CType(aSourceSR, IClone)
        Dim lTargetClone As IClone = CType(aTargetSR, IClone)

        lTemp = lSourceClone.IsEqual(lTargetClone)

        If lTemp Then
            Dim lSrSource As ISpatialReference2 = CType(aSourceSR, ISpatialReference2)
            ' IsPrecisionEqual writes its answer into lTemp by reference, replacing the true from
            ' IsEqual.
            lSrSource.IsPrecisionEqual(aTargetSR, lTemp)

        End If

        CompareSpatialReferencesAndPrecision = lTemp

    End Function
    Public Shared Function CompareSpatialReferences1(ByVal aSourceSR As ISpatialReference, ByVal aTargetSR As ISpatialReference) As Boolean
        Dim lTemp As Boolean

        Dim dblXOrigin As Double
        Dim dblYOrigin As Double
        Dim dblXScale As Double
        Dim dblYScale As Double

        aSourceSR.GetDomain(dblXOrigin, dblXScale, dblYOrigin, dblYScale)

        aTargetSR.GetDomain(dblXOrigin, dblXScale, dblYOrigin, dblYScale)


        Dim lSourceClone As IClone = CType(aSourceSR, IClone)
        Dim lTargetClone As IClone = CType(aTargetSR, IClone)

        lTemp = lSourceClone.IsEqual(lTargetClone)

        If lTemp Then
            Dim lSrSource As ISpatialReference2 = CType(aSourceSR, ISpatialReference2)

            ' XY, Z and M precision are tested in turn, and the first false stops the chain and is
            ' returned.
            lTemp = lSrSource.IsXYPrecisionEqual(aTargetSR)
            If lTemp Then
                lTemp = lSrSource.IsZPrecisionEqual(aTargetSR)
                If lTemp Then
                    lTemp = lSrSource.IsMPrecisionEqual(aTargetSR)
                    If lTemp Then
                        CompareSpatialReferences1 = lTemp
                    End If
                End If
            End If

        End If

        CompareSpatialReferences1 = lTemp

    End Function
    Public Shared Sub CheckGeoTransformation(ByVal aMap As IMap, ByVal aLayer As ILayer)

        ' The layer must also implement IGeoDataset for this assignment to succeed.
        Dim lDataset As IGeoDataset = aLayer
        Dim lGTDataset As IGeoTransformation
        Dim lDirection As esriTransformDirection
        Dim lFound As Boolean
        Dim lSpatRef1 As ISpatialReference3
        Dim lSpatRef2 As ISpatialReference3
        Dim lSrClone1 As IClone
        Dim lSrClone2 As IClone
        Dim lCS1 As IGeographicCoordinateSystem2
        Dim lCS2 As IGeographicCoordinateSystem2

        Dim lGTAvail As IMapGeographicTransformations = aMap
        Dim lGTops As IGeoTransformationOperationSet = lGTAvail.GeographicTransformations


        ' A projected system is reduced to its underlying geographic one; any other kind of
        ' reference leaves the variable Nothing, and the sub returns below.
        If TypeOf aMap.SpatialReference Is IProjectedCoordinateSystem5 Then
            Dim lPCS As IProjectedCoordinateSystem5 = aMap.SpatialReference
            lCS1 = lPCS.GeographicCoordinateSystem
        ElseIf TypeOf aMap.SpatialReference Is IGeographicCoordinateSystem2 Then
            lCS1 = aMap.SpatialReference
        End If

        If TypeOf lDataset.SpatialReference Is IProjectedCoordinateSystem5 Then
            Dim lPCS As IProjectedCoordinateSystem5 = lDataset.SpatialReference
            lCS2 = lPCS.GeographicCoordinateSystem
        ElseIf TypeOf lDataset.SpatialReference Is IGeographicCoordinateSystem2 Then
            lCS2 = lDataset.SpatialReference
        End If

        If lCS1 Is Nothing Or lCS2 Is Nothing Then Exit Sub

        lSrClone1 = lCS1
        lSrClone2 = lCS2

        ' Equal geographic systems need no transformation.
        If lSrClone1.IsEqual(lSrClone2) Then Exit Sub

        lFound = False
        ' Reset starts the enumeration at the first transformation; Next yields Nothing when the
        ' set is exhausted, which ends the loop.
        lGTops.Reset()
        lGTops.Next(lDirection, lGTDataset)
        Do Until lGTDataset Is Nothing Or lFound
            lGTDataset.GetSpatialReferences(lSpatRef1, lSpatRef2)
            Dim lSrClone3ref1 As IClone = lSpatRef1
            Dim lSrClone3ref2 As IClone = lSpatRef2
            ' A forward transformation must go from the layer's system to the map's, and a reverse
            ' one from the map's to the layer's; either way it converts the layer into the map
            ' system.
            lFound = (lDirection = esriTransformDirection.esriTransformForward And lSrClone3ref1.IsEqual(lSrClone2) And lSrClone3ref2.IsEqual(lSrClone1)) _
                    Or (lDirection = esriTransformDirection.esriTransformReverse And lSrClone3ref1.IsEqual(lSrClone1) And lSrClone3ref2.IsEqual(lSrClone2))
            lGTops.Next(lDirection, lGTDataset)
        Loop

        If Not lFound Then
            Dim lDc As New DatumChecker
            lDc.AddLayerReset()
            lDc.AddLayerCheck(aMap, aLayer, 0)

        End If

    End Sub
End Class
End Namespace
