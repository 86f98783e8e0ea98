' Keeps an ordered list of clsLayer objects, added at the end and removed, fetched or counted by
' zero-based index. The empty constructor adds nothing, since the list is created with the field.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

Public Class clsLayers

    Private m_layers As ArrayList = New ArrayList

    Public Sub New()

    End Sub

    Public Sub Addlayer(ByVal Layer As clsLayer)
        m_layers.Add(Layer)
    End Sub

    Public Sub DelLayer(ByVal Index As Integer)
        m_layers.RemoveAt(Index)
    End Sub


    Public Function GetLayer(ByVal index As Integer) As clsLayer
        If m_layers.Count > 0 Then
            ' DirectCast throws if the stored item is not a clsLayer; an empty list returns
            ' Nothing instead.
            Return DirectCast(m_layers.Item(index), clsLayer)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetCount() As Integer
        Return m_layers.Count
    End Function

    Public Sub ClearAllLayers()
        m_layers.Clear()
    End Sub
End Class
