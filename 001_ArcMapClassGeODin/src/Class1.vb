''' <summary>
''' Platzhalter ClassLibrary erzeigen
''' </summary>
''' <remarks></remarks>
Public Class Class1

End Class
