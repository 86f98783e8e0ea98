' Keeps an ordered list of clsInstallation objects with add, remove, fetch, count and clear by
' index. Removing an entry shifts later indexes down, so callers must re-read indexes after
' DelInstallation.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

Public Class clsInstallations
    Private m_Installations As New ArrayList

    Public Sub AddInstallation(ByVal Installation As clsInstallation)
        m_Installations.Add(Installation)
    End Sub

    Public Sub DelInstallation(ByVal Index As Integer)
        m_Installations.RemoveAt(Index)
    End Sub

    Public Function GetInstallation(ByVal index As Integer) As clsInstallation
        ' Nothing is returned only for an empty list; a bad index on a non-empty list throws.
        If m_Installations.Count > 0 Then
            Return CType(m_Installations.Item(index), clsInstallation)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetCount() As Integer
        Return m_Installations.Count
    End Function

    Public Sub ClearAllInstallation()
        m_Installations.Clear()
    End Sub
End Class
