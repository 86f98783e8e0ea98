' Holds the current values of one installation entry in m_Installation and a snapshot in
' m_Installationcopy. MakeCopyFromInstallation replaces the snapshot with the current items, and
' IsInstallationDifferent compares the two to tell whether the entry changed.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

Public Class clsInstallation
    Public m_Installation As New ArrayList
    Public m_Installationcopy As New ArrayList
    Public m_changed As Boolean
    
    Public Sub MakeCopyFromInstallation()
        m_Installationcopy.Clear()
        For i As Integer = 0 To m_Installation.Count - 1
            m_Installationcopy.Add(m_Installation.Item(i))
        Next
    End Sub

    Public Function IsInstallationDifferent() As Boolean
        Dim i As Integer
        Dim tmpRes As Boolean = False
        ' With no snapshot, or a snapshot taken from an empty list, the entry always reports a
        ' change.
        If m_Installationcopy.Count = 0 Then
            tmpRes = True
            Return tmpRes
        End If
        ' A snapshot with a different number of entries counts as different.
        If m_Installation.Count <> m_Installationcopy.Count Then
            tmpRes = True
            Return tmpRes
        End If
        For i = 0 To m_Installation.Count - 1
            ' The loop stops at the first differing position, e.g. [a, b, c] against [a, x, c]
            ' returns True at index 1.
            If (m_Installation.Item(i) <> m_Installationcopy.Item(i)) Then
                tmpRes = True
                Exit For
            End If
        Next
        Return tmpRes
    End Function
End Class
