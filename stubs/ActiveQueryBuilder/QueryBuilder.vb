' Stand-in for a commercial visual SQL builder, which no registry serves: only what the plug-in
' 001's query editor uses. The builder lists the tables of its connection that the filter lets
' through and holds the SQL text; the plain-text builder shows that text and is told when it
' changes. Own code, written from its callers.
Imports System.ComponentModel
Imports System.Data.Common

''' <summary>Layout options that the designer sets; the stand-in keeps them.</summary>
Public Class ColumnOptions
    Public Property Color As Color
    Public Property PKColor As Color
    Public Property PKIcon As Image
End Class

Public Class FieldListOptions
    Public ReadOnly Property DescriptionColumnOptions As New ColumnOptions
    Public ReadOnly Property MarkColumnOptions As New ColumnOptions
    Public ReadOnly Property NameColumnOptions As New ColumnOptions
    Public ReadOnly Property TypeColumnOptions As New ColumnOptions
End Class

Public Class TreeOptions
    Public Property ImageList As ImageList
    Public Property ProceduresNodeText As String
    Public Property SynonymsNodeText As String
    Public Property TablesNodeText As String
    Public Property ViewsNodeText As String
    Public Property TreeWidth As Integer
    Public Property TreeVisible As Boolean = True
End Class

Public Class AddObjectFormOptions
    Public Property MinimumSize As Size
End Class

Public Class CriteriaListOptions
    Public Property CriteriaListFont As Font
End Class

''' <summary>Parses any SQL dialect; the stand-in keeps the text as it is.</summary>
Public Class UniversalSyntaxProvider
    Inherits Component
End Class

''' <summary>Reads the tables of a database connection.</summary>
Public Class OLEDBMetadataProvider
    Inherits Component
    Public Property Connection As IDbConnection
End Class

''' <summary>Lets a table through when its name and schema match the masks (SQL LIKE, % and _).</summary>
Public Class MetadataFilterItem
    Public Property Exclude As Boolean
    Public Property ObjectMask As String
    Public Property SchemaMask As String

    Friend Function Matches(ByVal aSchema As String, ByVal aName As String) As Boolean
        Return IsLike(aName, ObjectMask) AndAlso IsLike(aSchema, SchemaMask)
    End Function

    Private Shared Function IsLike(ByVal aText As String, ByVal aMask As String) As Boolean
        If String.IsNullOrEmpty(aMask) Then Return True
        Dim lPattern As String = "^" & Text.RegularExpressions.Regex.Escape(aMask).Replace("%", ".*").Replace("_", ".") & "$"
        Return Text.RegularExpressions.Regex.IsMatch(If(aText, ""), lPattern, Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function
End Class

Public Class MetadataFilter
    Inherits List(Of MetadataFilterItem)

    Public Overloads Function Add() As MetadataFilterItem
        Dim lItem As New MetadataFilterItem
        MyBase.Add(lItem)
        Return lItem
    End Function
End Class

''' <summary>The first SELECT of a query, with its SQL text.</summary>
Public Class SelectPart
    Friend Builder As QueryBuilder
    Public ReadOnly Property SQL As String
        Get
            Return Builder.SQL
        End Get
    End Property
End Class

Public Class SubQuery
    Public ReadOnly Property FirstSelect As New SelectPart
End Class

''' <summary>The builder: a list of the tables of the connection's database and the SQL text.</summary>
Public Class QueryBuilder
    Inherits UserControl

    Private ReadOnly mTables As New ListBox With {.Dock = DockStyle.Fill}
    Private ReadOnly mQuery As New SubQuery
    Private mSQL As String = ""

    Friend Event SQLChanged As EventHandler

    Public Sub New()
        mQuery.FirstSelect.Builder = Me
        Controls.Add(mTables)
    End Sub

    Public ReadOnly Property AddObjectFormOptions As New AddObjectFormOptions
    Public ReadOnly Property CriteriaListOptions As New CriteriaListOptions
    Public ReadOnly Property FieldListOptions As New FieldListOptions
    Public ReadOnly Property MetadataTreeOptions As New TreeOptions
    Public ReadOnly Property QueryStructureTreeOptions As New TreeOptions
    Public ReadOnly Property MetadataFilter As New MetadataFilter
    Public Property DiagramObjectColor As Color
    Public Property DiagramObjectFont As Font
    Public Property FocusedDiagramObjectColor As Color
    Public Property ShowTabIcons As Boolean
    Public Property SleepModeText As String
    Public Property SnapSize As Size
    Public Property TreeFont As Font
    Public Property UseAltNames As Boolean
    Public Property MetadataProvider As OLEDBMetadataProvider
    Public Property SyntaxProvider As UniversalSyntaxProvider

    Public ReadOnly Property Query As Object
        Get
            Return mQuery
        End Get
    End Property

    Public Property SQL As String
        Get
            Return mSQL
        End Get
        Set(ByVal value As String)
            mSQL = If(value, "")
            RaiseEvent SQLChanged(Me, EventArgs.Empty)
        End Set
    End Property

    ''' <summary>Lists the connection's tables that an including filter item lets through.</summary>
    Public Sub RefreshMetadata()
        mTables.Items.Clear()
        Dim lConnection As DbConnection = TryCast(MetadataProvider?.Connection, DbConnection)
        If lConnection Is Nothing Then Return
        If lConnection.State <> ConnectionState.Open Then lConnection.Open()
        For Each lRow As DataRow In lConnection.GetSchema("Tables").Rows
            Dim lSchema As String = lRow("TABLE_SCHEMA").ToString
            Dim lName As String = lRow("TABLE_NAME").ToString
            If lConnection.Database <> "" AndAlso Not String.Equals(lSchema, lConnection.Database, StringComparison.OrdinalIgnoreCase) Then Continue For
            If MetadataFilter.Count = 0 OrElse MetadataFilter.Exists(Function(f) Not f.Exclude AndAlso f.Matches(lSchema, lName)) Then
                mTables.Items.Add(lName)
            End If
        Next
    End Sub
End Class

''' <summary>Shows the builder's SQL as text; SQLUpdated tells when it changed.</summary>
Public Class PlainTextSQLBuilder
    Inherits Component

    Private WithEvents mQueryBuilder As QueryBuilder

    Public Event SQLUpdated As EventHandler

    Public Property UseAltNames As Boolean

    Public Sub New(ByVal aContainer As IContainer)
        aContainer.Add(Me)
    End Sub

    Public Property QueryBuilder As QueryBuilder
        Get
            Return mQueryBuilder
        End Get
        Set(ByVal value As QueryBuilder)
            mQueryBuilder = value
        End Set
    End Property

    Public ReadOnly Property SQL As String
        Get
            Return mQueryBuilder.SQL
        End Get
    End Property

    Private Sub mQueryBuilder_SQLChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mQueryBuilder.SQLChanged
        RaiseEvent SQLUpdated(Me, e)
    End Sub
End Class
