' Builds a one-line description of the running ArcGIS installation. GetArcGisLicenceInfo takes the
' product and version from the active runtime. It refines the product name and build number from
' the ESRI registry key when it can find one. Finally it appends the licence level name that
' GetArcGisLicenceName derives from the default product code.
Namespace AGS
Module ArcGisModul


    ''' <summary>
    ''' Abrufen der Lizenzinformation von ArcGIS
    ''' </summary>
    ''' <returns>aktuelle Lizensierungsinfo</returns>
    ''' <remarks></remarks>
    Public Function GetArcGisLicenceInfo() As String

        Dim lEnvInfo As ESRI.ArcGIS.RuntimeInfo = ESRI.ArcGIS.RuntimeManager.ActiveRuntime
        Dim arcInfo As String = ""

        ' Check with RegistryEntry for Description
        Dim lregKey, lprodVersion, lregSubKey As String
        Dim lfullKey As String = Nothing
        Dim lrealInfo As String = Nothing
        Dim lproductName, lbuild As String
        Try
            ' check for Win6432 (but Win64)
            lregKey = "HKEY_LOCAL_MACHINE\SOFTWARE\{0}ESRI\{1}"
            ' The key name is the runtime product enum name followed directly by the version
            ' string, with no separator.
            lprodVersion = lEnvInfo.Product.ToString() & lEnvInfo.Version
            lregSubKey = "RealVersion"
            lfullKey = String.Format(lregKey, "Wow6432Node\", lprodVersion)
            ' Registry.GetValue returns Nothing when the key is missing but the default "-1" when
            ' only the value is missing. So Nothing here means the 32-bit-on-64-bit path does not
            ' exist, and the native path is tried next.
            lrealInfo = CStr(Microsoft.Win32.Registry.GetValue(lfullKey, lregSubKey, "-1"))
            If lrealInfo Is Nothing Then
                lfullKey = String.Format(lregKey, "", lprodVersion)
                lrealInfo = CStr(Microsoft.Win32.Registry.GetValue(lfullKey, lregSubKey, "-1"))
            End If
        Catch ex As Exception
            lrealInfo = Nothing
        End Try
        lproductName = String.Format("ArcGIS {0} {1}", lEnvInfo.Product, lEnvInfo.Version)
        lbuild = "????"
        If Not lrealInfo Is Nothing Then
            lproductName = CStr(Microsoft.Win32.Registry.GetValue(lfullKey, "ProductName", lproductName))
            lproductName = CStr(Microsoft.Win32.Registry.GetValue(lfullKey, "SPDisplayName", lproductName))
            lbuild = CStr(Microsoft.Win32.Registry.GetValue(lfullKey, "BuildNumber", lbuild))
            lbuild = CStr(Microsoft.Win32.Registry.GetValue(lfullKey, "SPBuild", lbuild))
            ' With no dot, LastIndexOf gives -1, so the whole string stays; "1.2.345" becomes
            ' "345".
            lbuild = lbuild.Substring(lbuild.LastIndexOf(".") + 1)
        End If
        arcInfo = String.Format("{0} (Build {1}, {2})", lproductName, lbuild, GetArcGisLicenceName())
        GetArcGisLicenceInfo = arcInfo

    End Function

    Public Function GetArcGisLicenceName() As String
        Dim m_LicInfo As ESRI.ArcGIS.esriSystem.IESRILicenseInfo = New ESRI.ArcGIS.esriSystem.ESRILicenseInfoClass
        Dim result As String = Nothing

        ' Other product codes leave the result Nothing, which String.Format shows as an empty
        ' licence name.
        Select Case m_LicInfo.DefaultProduct
            Case ESRI.ArcGIS.esriSystem.esriProductCode.esriProductCodeBasic
                result = "ArcView"
            Case ESRI.ArcGIS.esriSystem.esriProductCode.esriProductCodeStandard
                result = "ArcEditor"
            Case ESRI.ArcGIS.esriSystem.esriProductCode.esriProductCodeAdvanced
                result = "ArcInfo"
        End Select

        Return result
    End Function
End Module
End Namespace
