''' <summary>
''' ComboBox subclass (see designer part) whose painting is left entirely to the base control.
''' </summary>
Public Class CustomControl1

  Public Sub New()
    MyBase.New()

    'This call is required by the Component Designer.
    InitializeComponent()

  End Sub

  Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

    MyBase.OnPaint(e)

  End Sub

End Class
