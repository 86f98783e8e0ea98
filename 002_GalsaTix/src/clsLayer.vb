Imports Microsoft.VisualBasic
Imports System
Imports System.Collections

''' <summary>
''' Keeps a list of layer values beside a snapshot of it: MakeCopyFromLayer records the snapshot,
''' IsLayerDifferent compares the live list against it, and NeedSave reports the public m_Changed
''' flag.
''' </summary>
Public Class clsLayer
    Public m_Changed As Boolean
    Public m_arrlayer As New ArrayList
    Public m_arrlayercopy As New ArrayList

    Public Function NeedSave() As Boolean
        Return m_Changed
    End Function

    Public Sub MakeCopyFromLayer()
        ' Clearing first stops repeated calls from appending, so the snapshot always matches the
        ' layer's current length.
        m_arrlayercopy.Clear()
        For i As Integer = 0 To m_arrlayer.Count - 1
            m_arrlayercopy.Add(m_arrlayer.Item(i))
        Next
    End Sub

    ''' <summary>
    ''' A missing snapshot counts as changed; otherwise a count difference does, or values are
    ''' compared pairwise until the first mismatch.
    ''' </summary>
    Public Function IsLayerDifferent() As Boolean
        Dim i As Integer
        Dim tmpRes As Boolean = False
        ' Even an empty layer with an empty snapshot reports different, since the count check
        ' comes first.
        If m_arrlayercopy.Count = 0 Then
            tmpRes = True
            Return tmpRes
        End If
        If m_arrlayer.Count <> m_arrlayercopy.Count Then
            tmpRes = True
            Return tmpRes
        End If
        For i = 0 To m_arrlayer.Count - 1
            If (m_arrlayer.Item(i) <> m_arrlayercopy.Item(i)) Then
                tmpRes = True
                Exit For
            End If
        Next
        Return tmpRes
    End Function
End Class
