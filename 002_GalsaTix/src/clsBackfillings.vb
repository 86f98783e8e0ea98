' Keeps an ordered list of clsBackfilling objects behind index-based add, remove, fetch, count and
' clear methods. Removing an entry shifts later entries down by one, so an index held by a caller
' points elsewhere afterwards.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

Public Class clsBackfillings
    Private m_Backfillings As New ArrayList

    Public Sub AddBackfilling(ByVal Backfilling As clsBackfilling)
        m_Backfillings.Add(Backfilling)
    End Sub

    Public Sub DelBackfilling(ByVal Index As Integer)
        m_Backfillings.RemoveAt(Index)
    End Sub

    Public Function GetBackfilling(ByVal index As Integer) As clsBackfilling
        ' An empty list returns Nothing for any index, while a non-empty list throws for an index
        ' outside 0 to Count - 1.
        If m_Backfillings.Count > 0 Then
            Return CType(m_Backfillings.Item(index), clsBackfilling)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetCount() As Integer
        Return m_Backfillings.Count
    End Function


    Public Sub ClearAllBackfilling()
        m_Backfillings.Clear()
    End Sub
End Class
