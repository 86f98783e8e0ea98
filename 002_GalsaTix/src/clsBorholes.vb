''' <summary>
''' Keeps an ordered list of clsBorhole objects with index-based add, remove, fetch, count and
''' clear. GetBorhole returns Nothing only when the list is empty; an out-of-range index on a
''' non-empty list throws, and removal shifts later indexes down.
''' </summary>
Public Class clsBorholes
    Private m_borholes As New ArrayList

    Public Sub AddBorhole(ByVal borhole As clsBorhole)
        m_borholes.Add(borhole)
    End Sub

    Public Sub DelBorhole(ByVal Index As Integer)
        m_borholes.RemoveAt(Index)
    End Sub

    Public Function GetBorhole(ByVal index As Integer) As clsBorhole
        If m_borholes.Count > 0 Then
            Return CType(m_borholes.Item(index), clsBorhole)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetCount() As Integer
        Return m_borholes.Count
    End Function

    Public Sub ClearAllBorhole()
        m_borholes.Clear()
    End Sub
End Class
