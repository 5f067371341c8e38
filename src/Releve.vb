''' <summary>
''' Plain mutable holder of five public fields, with no validation or behavior; unset fields stay at
''' their defaults.
''' </summary>
Public Class Releve
    Public Vitesse As Double
    Public Altitude As Double
    Public Latitude As Double
    Public Longitude As Double
    Public Heure As DateTime
End Class
