''' <summary>
''' Form with no content of its own. The designer sets only font scaling and the caption.
''' </summary>
Public Class CPropertyFrm

  Public Sub New()
    MyBase.New()

    'Der Aufruf ist für den Windows Form-Designer erforderlich.
    InitializeComponent()

  End Sub

End Class
