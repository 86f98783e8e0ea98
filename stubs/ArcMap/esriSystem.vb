' Stand-in for the ArcMap host's object model (ESRI.ArcGIS): the esriSystem and Version parts that
' the plug-in 001 calls. Plain classes instead of COM coclasses; no vendor code.
Imports System.Runtime.Serialization.Formatters.Binary

Namespace ESRI.ArcGIS
    Public Enum esriLicenseProductCode
        esriLicenseProductCodeBasic
    End Enum

    Public Class RuntimeInfo
        Public ReadOnly Property Product As esriLicenseProductCode
            Get
                Return esriLicenseProductCode.esriLicenseProductCodeBasic
            End Get
        End Property
        Public ReadOnly Property Version As String
            Get
                Return "10.0"
            End Get
        End Property
    End Class

    Public Class RuntimeManager
        Public Shared ReadOnly Property ActiveRuntime As RuntimeInfo
            Get
                Return New RuntimeInfo
            End Get
        End Property
    End Class
End Namespace

Namespace ESRI.ArcGIS.esriSystem
    Public Enum esriExtensionState
        esriESEnabled = 1
        esriESDisabled = 2
        esriESUnavailable = 4
    End Enum

    Public Enum esriProductCode
        esriProductCodeBasic = 40
        esriProductCodeStandard = 50
        esriProductCodeAdvanced = 60
    End Enum

    Public Interface IExtension
        ReadOnly Property Name As String
        Sub Startup(ByRef initializationData As Object)
        Sub Shutdown()
    End Interface

    Public Interface IExtensionConfig
        ReadOnly Property Description As String
        ReadOnly Property ProductName As String
        Property State As esriExtensionState
    End Interface

    Public Interface IStream
    End Interface

    ''' <summary>The host's document file, which the persisting objects write and read in turn.</summary>
    Public Class DocumentStream
        Implements IStream
        Public ReadOnly BaseStream As IO.Stream
        Public Sub New(ByVal aStream As IO.Stream)
            BaseStream = aStream
        End Sub
    End Class

    Public Structure _ULARGE_INTEGER
        Public QuadPart As ULong
    End Structure

    Public Interface IPersistStream
        Sub GetClassID(ByRef pClassID As Guid)
        Sub IsDirty()
        Sub Load(ByVal pstm As IStream)
        Sub Save(ByVal pstm As IStream, ByVal fClearDirty As Integer)
        Sub GetSizeMax(ByRef pcbSize As _ULARGE_INTEGER)
    End Interface

    Public Interface IClone
        Function Clone() As IClone
        Function IsEqual(ByVal other As IClone) As Boolean
    End Interface

    Public Interface IPropertySet
        Function GetProperty(ByVal Name As String) As Object
        Sub SetProperty(ByVal Name As String, ByVal Value As Object)
        Sub GetAllProperties(ByRef names As Object, ByRef values As Object)
    End Interface

    Public Interface IPropertySet2
        Inherits IPropertySet
    End Interface

    ''' <summary>Named values in the order they were first set.</summary>
    Public Class PropertySet
        Implements IPropertySet2, IPersistStream, IClone

        Private ReadOnly mNames As New List(Of String)
        Private ReadOnly mValues As New List(Of Object)

        Public Function GetProperty(ByVal Name As String) As Object Implements IPropertySet.GetProperty
            Dim i As Integer = mNames.FindIndex(Function(n) String.Equals(n, Name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then Throw New ArgumentException("Property not found: " & Name)
            Return mValues(i)
        End Function

        Public Sub SetProperty(ByVal Name As String, ByVal Value As Object) Implements IPropertySet.SetProperty
            Dim i As Integer = mNames.FindIndex(Function(n) String.Equals(n, Name, StringComparison.OrdinalIgnoreCase))
            If i < 0 Then
                mNames.Add(Name)
                mValues.Add(Value)
            Else
                mValues(i) = Value
            End If
        End Sub

        Public Sub GetAllProperties(ByRef names As Object, ByRef values As Object) Implements IPropertySet.GetAllProperties
            names = mNames.ToArray()
            values = mValues.ToArray()
        End Sub

        Public Sub GetClassID(ByRef pClassID As Guid) Implements IPersistStream.GetClassID
            pClassID = GetType(PropertySet).GUID
        End Sub

        Public Sub IsDirty() Implements IPersistStream.IsDirty
        End Sub

        ''' <summary>Reads the names and values that Save wrote at the stream's position.</summary>
        Public Sub Load(ByVal pstm As IStream) Implements IPersistStream.Load
            Dim lReader As New IO.BinaryReader(CType(pstm, DocumentStream).BaseStream)
            Dim lBlob As Byte() = lReader.ReadBytes(lReader.ReadInt32())
            Dim lContent As Object() = CType(New BinaryFormatter().Deserialize(New IO.MemoryStream(lBlob)), Object())
            mNames.Clear()
            mNames.AddRange(CType(lContent(0), String()))
            mValues.Clear()
            mValues.AddRange(CType(lContent(1), Object()))
        End Sub

        ''' <summary>Writes the names and values at the stream's position, with their length first.</summary>
        Public Sub Save(ByVal pstm As IStream, ByVal fClearDirty As Integer) Implements IPersistStream.Save
            Dim lBlob As New IO.MemoryStream
            Call New BinaryFormatter().Serialize(lBlob, New Object() {mNames.ToArray(), mValues.ToArray()})
            Dim lWriter As New IO.BinaryWriter(CType(pstm, DocumentStream).BaseStream)
            lWriter.Write(CInt(lBlob.Length))
            lWriter.Write(lBlob.ToArray())
            lWriter.Flush()
        End Sub

        Public Sub GetSizeMax(ByRef pcbSize As _ULARGE_INTEGER) Implements IPersistStream.GetSizeMax
        End Sub

        Public Function Clone() As IClone Implements IClone.Clone
            Dim lCopy As New PropertySet
            lCopy.mNames.AddRange(mNames)
            lCopy.mValues.AddRange(mValues)
            Return lCopy
        End Function

        Public Function IsEqual(ByVal other As IClone) As Boolean Implements IClone.IsEqual
            ' In this stub only the same instance counts as equal, so a Clone is never equal to
            ' its source, while ArcGIS compares the properties of the two sets.
            Return other Is Me
        End Function
    End Class

    Public Class PropertySetClass
        Inherits PropertySet
    End Class

    Public Interface IUID
        Property Value As Object
    End Interface

    Public Class UID
        Implements IUID
        Public Property Value As Object Implements IUID.Value
    End Class

    Public Class UIDClass
        Inherits UID
    End Class

    Public Interface IVariantArray
        Sub Add(ByVal element As Object)
    End Interface

    Public Class VarArray
        Inherits List(Of Object)
        Implements IVariantArray
        Public Shadows Sub Add(ByVal element As Object) Implements IVariantArray.Add
            MyBase.Add(element)
        End Sub
    End Class

    Public Interface IESRILicenseInfo
        ReadOnly Property DefaultProduct As esriProductCode
    End Interface

    Public Class ESRILicenseInfoClass
        Implements IESRILicenseInfo
        Public ReadOnly Property DefaultProduct As esriProductCode Implements IESRILicenseInfo.DefaultProduct
            Get
                ' This stub always gives the basic level, while ArcGIS reports the level that the
                ' installed licence grants.
                Return esriProductCode.esriProductCodeBasic
            End Get
        End Property
    End Class
End Namespace
