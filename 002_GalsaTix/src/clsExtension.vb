''' <summary>
''' Holds one public ArrayList, m_Extensions, and nothing else.
''' </summary>
Public Class clsExtension

    Public m_Extensions As New ArrayList

    Public Sub New()

    End Sub

End Class
