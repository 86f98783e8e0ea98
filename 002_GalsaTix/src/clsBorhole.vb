Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

Public Class clsBorhole
    Public m_borhole As New ArrayList
    Public m_borholecopy As New ArrayList
    Public m_Changed As Boolean = False

    Public Function NeedSave() As Boolean
        Return m_Changed
    End Function

    Public Sub MakeCopyFromBorhole()
        m_borholecopy.Clear()
        For i As Integer = 0 To m_borhole.Count - 1
            m_borholecopy.Add(m_borhole.Item(i))
        Next
    End Sub

    ''' <summary>
    ''' True if no snapshot exists or the counts differ; otherwise compares values pairwise until the
    ''' first difference.
    ''' </summary>
    Public Function IsBorholeDifferent() As Boolean
        Dim i As Integer
        Dim tmpRes As Boolean = False
        If m_borholecopy.Count = 0 Then
            tmpRes = True
            Return tmpRes
        End If
        If m_borhole.Count <> m_borholecopy.Count Then
            Return True
        End If
        ' The row and the snapshot have the same count here, so Item(i) on the snapshot cannot throw.
        For i = 0 To m_borhole.Count - 1
            If (m_borhole.Item(i) <> m_borholecopy.Item(i)) Then
                tmpRes = True
                Exit For
            End If
        Next
        Return tmpRes
    End Function
End Class
