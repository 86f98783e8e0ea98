' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the soft keyboard of the Windows CE device,
' which the desktop framework lacks. The desktop has a real keyboard: Enabled is only kept.
Public Class InputPanel
    Inherits System.ComponentModel.Component

    Private m_Enabled As Boolean

    Public Property Enabled() As Boolean
        Get
            Return m_Enabled
        End Get
        Set(ByVal value As Boolean)
            m_Enabled = value
        End Set
    End Property
End Class
