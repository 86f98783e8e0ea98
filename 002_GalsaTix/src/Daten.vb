''' <summary>
''' Plain holder for one GPS reading: validity flag, position, altitude, heading, speed, satellite
''' count and time.
''' </summary>
Public Class Daten
    Public DatenGueltig As Boolean
    Public Position_Laenge As String
    Public Position_Breite As String
    Public Position_Hoehe As Double
    Public Richtung As Double
    Public Geschwindigkeit As getSpeed
    Public AnzahlSatelliten As Integer
    Public DateTime As getTime
End Class
