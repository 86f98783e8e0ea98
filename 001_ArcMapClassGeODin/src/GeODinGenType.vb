' Holds one typed name entry of a GeODin data store: its kind, description, name and a Long option
' value. Identity rests only on Kind plus Desc: Equals, the = and <> operators and GetHashCode all
' use that pair, so entries that differ only in Name or Opt compare equal and hash alike in
' collections. overwrite copies Name and Opt from an equal entry. findLocType has the shape of a
' Predicate(Of GeODinGenType) and picks out LocType entries.
#Region "name repository in a GeODin Data Store"
Friend Class GeODinGenType
    Implements System.IEquatable(Of GeODinGenType)

    Friend Kind As GeODinGenTypeEnum
    Friend Desc As String
    Friend Name As String
    Friend Opt As Long

    'Compare two GenTypes...
    Public Overloads Function Equals(ByVal other As GeODinGenType) As Boolean Implements IEquatable(Of GeODinGenType).Equals

        If other Is Nothing Then Return False
        ' Name and Opt are left out on purpose, because they are the values overwrite replaces.
        If Kind = other.Kind And Desc = other.Desc Then

            Return True
        Else

            Return False
        End If

    End Function

    'Equals override
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' Object.Equals with Nothing returns False, so a null argument is simply unequal.
        If obj Is Nothing Then Return MyBase.Equals(obj)

        If Not (TypeOf obj Is GeODinGenType) Then
            Return False
        Else
            Return Equals(DirectCast(obj, GeODinGenType))
        End If
    End Function

    'GeODinGenType GetHashCode()..
    Public Overrides Function GetHashCode() As Integer
        ' Uses the same two fields as Equals, e.g. kind LocType and description "Sand" hash the
        ' string "LocType::Sand".
        Dim hashS As String = CType(Kind, GeODinGenTypeEnum).ToString() + "::" + Desc
        Return hashS.GetHashCode()
    End Function

    ' Equality Operator...
    Public Shared Operator =(ByVal GenType1 As GeODinGenType, ByVal GenType2 As GeODinGenType) As Boolean
        ' Two Nothing operands are equal; Nothing against an instance is not.
        If GenType1 Is Nothing Then Return GenType2 Is Nothing
        Return GenType1.Equals(GenType2)
    End Operator

    'InEquality Operator...
    Public Shared Operator <>(ByVal GenType1 As GeODinGenType, ByVal GenType2 As GeODinGenType) As Boolean
        Return Not (GenType1 = GenType2)
    End Operator

    'constructor...
    Public Sub New(ByVal aKind As GeODinGenTypeEnum, ByVal aDesc As String, ByVal aName As String, ByVal aOpt As Long)
        ' initialize values...
        Kind = aKind
        Desc = aDesc
        Name = aName
        Opt = aOpt
    End Sub

    'overwrite...
    Friend Sub overwrite(ByRef GenType As GeODinGenType)
        ' check whether GenType is equal...
        If Equals(GenType) Then
            ' set Optional Values...
            Name = GenType.Name
            Opt = GenType.Opt
        End If
    End Sub

    'findLocType...
    Public Shared Function findLocType(ByVal aGenType As GeODinGenType) As Boolean
        ' set flag...
        If aGenType.Kind = GeODinGenTypeEnum.LocType Then Return True
        ' return false...
        Return False
    End Function
End Class
#End Region
