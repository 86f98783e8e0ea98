' Holds the current values of one sample in m_sample and a snapshot in m_samplecopy.
' MakeCopyFromSample replaces the snapshot, IsSampleDifferent compares against it, and NeedSave
' only reports m_Changed, which this class never sets itself.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

Public Class clsSample
    Public m_Changed As Boolean
    Public m_sample As New ArrayList
    Public m_samplecopy As New ArrayList


    Public Function NeedSave() As Boolean
        Return m_Changed
    End Function

    ''' <summary>
    ''' The snapshot is cleared first, so items from an earlier snapshot never remain.
    ''' </summary>
    Public Sub MakeCopyFromSample()
        m_samplecopy.Clear()
        For i As Integer = 0 To m_sample.Count - 1
            m_samplecopy.Add(m_sample.Item(i))
        Next
    End Sub

    ''' <summary>
    ''' Without a snapshot this always reports a change; otherwise a count difference or the first
    ''' positional mismatch makes it true.
    ''' </summary>
    Public Function IsSampleDifferent() As Boolean
        Dim i As Integer
        Dim tmpRes As Boolean = False
        If m_samplecopy.Count = 0 Then
            tmpRes = True
            Return tmpRes
        End If
        If m_sample.Count <> m_samplecopy.Count Then
            tmpRes = True
            Return tmpRes
        End If
        For i = 0 To m_sample.Count - 1
            ' Items are compared position by position, e.g. [1, 2] against [1, 3] returns True at
            ' index 1.
            If (m_sample.Item(i) <> m_samplecopy.Item(i)) Then
                tmpRes = True
                Exit For
            End If
        Next
        Return tmpRes
    End Function
End Class
