Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

Public Class clsBackfilling
    Public m_backfilling As New ArrayList
    Public m_backfillingcopy As New ArrayList
    Public m_changed As Boolean

    Public Function NeedSave() As Boolean
        Return m_changed
    End Function

    Public Sub MakeCopyFromBackfilling()
        m_backfillingcopy.Clear()
        For i As Integer = 0 To m_backfilling.Count - 1
            m_backfillingcopy.Add(m_backfilling.Item(i))
        Next
    End Sub

    ''' <summary>
    ''' An empty snapshot always counts as a change; otherwise a count difference or the first
    ''' positional mismatch decides.
    ''' </summary>
    Public Function IsBackfillingDifferent() As Boolean
        Dim i As Integer
        Dim tmpRes As Boolean = False
        If m_backfillingcopy.Count = 0 Then
            tmpRes = True
            Return tmpRes
        End If
        ' A count difference counts as a change; only equal-length lists are compared item by item.
        If m_backfilling.Count <> m_backfillingcopy.Count Then
            tmpRes = True
            Return tmpRes
        End If
        For i = 0 To m_backfilling.Count - 1
            If (m_backfilling.Item(i) <> m_backfillingcopy.Item(i)) Then
                tmpRes = True
                Exit For
            End If
        Next
        Return tmpRes
    End Function
End Class
