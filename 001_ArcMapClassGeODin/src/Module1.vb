Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.esriSystem

Module Module1

    ''' <summary>
    ''' Runs the Add Representation cartography tool with its own GeoProcessor. The argument order
    ''' in the array must follow the tool's parameter order.
    ''' </summary>
    Public Sub procGP_AddRepresentation_Cartography(ByVal pRefScale As Double, ByVal pInput As Object, ByVal pRepresentationname As String, Optional ByVal pRuleIDfieldname As String = "RuleID", Optional ByVal pOverridefieldname As String = "Override", Optional ByVal pStoreOrModify As String = "STORE_CHANGE_AS_OVERRIDE", Optional ByVal pImportRuleLayer As String = "", Optional ByVal pAssign As String = "ASSIGN")
        ' Add Representation
        ' Required Parameters:        
        '   pInput Input feature layer [Fc | Layer] 
        '   pRepresentationname String = "My_Representation"
        '   pRuleIDfieldname String = "RuleID"
        '   pOverridefieldname String = "Override"
        ' Optional Parameters:
        '   pStoreOrModify String = "STORE_CHANGE_AS_OVERRIDE" (Values: {STORE_CHANGE_AS_OVERRIDE | MODIFY_FEATURE_DIRECTLY})
        '   pImportRuleLayer String = "C:\proj\Mapfiles\RuleLayer1.lyr"
        '  pAssign String = "ASSIGN" (Values: {ASSIGN | DO_NOT_ASSIGN})


        Dim pGeoProcessor As IGeoProcessor

        pGeoProcessor = New GeoProcessor

        ' Lets existing outputs be replaced when the tool runs again. Results are kept off the
        ' map.
        pGeoProcessor.OverwriteOutput = True
        pGeoProcessor.AddOutputsToMap = False
        ' Set before Execute so the tool runs at this reference scale.
        pGeoProcessor.SetEnvironmentValue("ReferenceScale", pRefScale)


        Dim pvarArray As IVariantArray
        pvarArray = New VarArray
        pvarArray.Add(pInput)
        pvarArray.Add(pRepresentationname)
        pvarArray.Add(pRuleIDfieldname)
        pvarArray.Add(pOverridefieldname)
        pvarArray.Add(pStoreOrModify)
        pvarArray.Add(pImportRuleLayer)
        pvarArray.Add(pAssign)

        pGeoProcessor.Execute("AddRepresentation_cartography", pvarArray, Nothing)

        Release(pGeoProcessor)

    End Sub
    ''' <summary>
    ''' Calls ReleaseComObject until the wrapper's count reaches 0, so the wrapper is fully
    ''' released. Nothing in this process may use the object afterwards. A Nothing argument returns
    ''' at once.
    ''' </summary>
    Public Sub Release(ByVal comObj As Object)

        'If the user failed to send the object in return nothing 
        If IsNothing(comObj) = True OrElse Not IsComObject(comObj) Then Return

        'Release the COM object after reference count is 0 
        Dim refCount As Integer = 0

        Do

            refCount = ReleaseComObject(comObj)


        Loop While refCount > 0
    End Sub


    Public Function funcApplication() As IApplication
        Dim t As Type
        Dim obj As Object

        ' AppRef refers to the running ArcMap application, so this only works inside ArcMap.
        t = System.Type.GetTypeFromProgID("esriFramework.AppRef")
        obj = Activator.CreateInstance(t)
        funcApplication = CType(obj, IApplication)

    End Function

End Module
