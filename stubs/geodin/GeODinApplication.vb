' Stand-in for the geology program's automation server (ProgId geodin.GeODinApplication), which
' the plug-in 001 drives over COM. The program itself is not rebuilt: this plain class records
' its build when started, answers its licence without the module that the plug-in needs, and
' every other call reports that the program is not here.
Imports System.Runtime.InteropServices

<ProgId("geodin.GeODinApplication")>
Public Class GeODinApplication

    Private Const NotHere As String = "The geology program is a stand-in here."
    Private Const Build As String = "S0011226"

    ''' <summary>Starting the program records its build where the program keeps it.</summary>
    Public Sub New()
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\GeODin-System\System", "Build", Build)
    End Sub

    Private mExceptionValue As Integer
    Private mExceptionMsg As String = ""

    ''' <summary>The licence text: build and dongle lines, then one "- " line for each module.</summary>
    Public ReadOnly Property LicenceInfo As String
        Get
            Answer(0, "")
            Return String.Join(vbCrLf, "Build: " & Build, "Dongle: none", "- Database", "- Graphics")
        End Get
    End Property

    Public ReadOnly Property ExceptionValue As Integer
        Get
            Return mExceptionValue
        End Get
    End Property

    Public ReadOnly Property ExceptionMsg As String
        Get
            Return mExceptionMsg
        End Get
    End Property

    Public Property ObjectManagerVisible As Boolean

    Public Function SelectLocation(ByVal aDatabase As String, ByVal aUser As String, ByVal aPassword As String, ByVal aPrjID As String, ByVal aLocID As Integer) As Integer
        Return Answer(1, NotHere)
    End Function

    Public Function SelectObject(ByVal aScript As String) As Integer
        Return Answer(1, NotHere)
    End Function

    Public Function CreateObjectSelection(ByVal aDatabase As String, ByVal aUser As String, ByVal aPassword As String, ByVal aObjIDs As String, ByVal aObjCat As Integer, ByVal aObjGrp As String, ByVal aGloFile As Integer, ByVal aGloPath As String) As Integer
        Return Answer(1, NotHere)
    End Function

    Public Function ExecuteMethodParams(ByVal aMethID As Integer, ByVal aParams As String) As Integer
        Return Answer(1, NotHere)
    End Function

    Public Function ProduceData(ByVal aParams As String, ByRef aLevel As Integer) As Object
        aLevel = Answer(1, NotHere)
        Return NotHere
    End Function

    Public Function GetImage(ByVal aDatabase As String, ByVal aUser As String, ByVal aPassword As String, ByVal aPrjID As String, ByVal aLocID As Integer, ByVal aGlxVersion As String, ByVal aLayout As String, ByVal aOutFile As String, ByVal aImgType As Integer, ByVal aResolution As Integer, ByVal aCompression As Integer, ByVal aScale As String, ByVal aPageNo As Integer, ByRef aPageCount As Integer) As Object
        Answer(1, NotHere)
        Return Nothing
    End Function

    Public Function DATARequest(ByVal aScript As String) As Object
        Answer(1, NotHere)
        Return DBNull.Value
    End Function

    Private Function Answer(ByVal aValue As Integer, ByVal aMsg As String) As Integer
        mExceptionValue = aValue
        mExceptionMsg = aMsg
        Return aValue
    End Function
End Class
