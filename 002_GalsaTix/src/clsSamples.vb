' Keeps an ordered list of clsSample objects that can be appended, inserted at a position,
' removed, fetched, counted, searched and cleared by zero-based index. Insert and remove shift
' later indexes, so stored indexes must be re-read.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

Public Class clsSamples
    Private m_samples As ArrayList = New ArrayList

    Public Sub AddSample(ByVal Sample As clsSample)
        m_samples.Add(Sample)
    End Sub

    Public Sub InsertSample(ByVal index As Integer, ByVal Sample As clsSample)
        ' The index may equal the count, which appends; a larger or negative index throws.
        m_samples.Insert(index, Sample)
    End Sub

    Public Sub DelSample(ByVal Index As Integer)
        m_samples.RemoveAt(Index)
    End Sub


    Public Function GetSample(ByVal index As Integer) As clsSample
        If m_samples.Count > 0 Then
            Return DirectCast(m_samples.Item(index), clsSample)
        Else
            Return Nothing
        End If
    End Function

    Public Function GetCount() As Integer
        Return m_samples.Count
    End Function

    Public Function GetIndex(ByVal AVal As Decimal) As Integer
        ' IndexOf compares items with Equals against the boxed Decimal and returns -1 when none
        ' matches.
        Return m_samples.IndexOf(AVal)
    End Function

    Public Sub ClearAllSamples()
        m_samples.Clear()
    End Sub
End Class
