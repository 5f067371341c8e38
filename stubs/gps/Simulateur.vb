' Stand-in for the GPS receiver: writes once a second the NMEA 0183 sentences GGA, RMC, GSA and
' GSV of a vehicle driving from a start point at a steady speed and course, into a device such as
' one end of a pseudo-terminal pair made by socat. The program reads the other end.
'
'   mono GpsSimulateur.exe DEVICE [LAT LON [KMH [COURSE [SECONDS [nofix]]]]]
'
' The default route starts at 48.8500 N 2.3500 E, heading north at 100 km/h for 120 s, and passes
' the camera RF75001-090 of Radars.xml 1.1 km further north. In nofix mode the receiver has no fix:
' GGA quality 0, GSA mode 1, no position.
Imports System.Globalization
Imports System.IO
Imports System.Text

Public Class Simulateur

    Private Shared ReadOnly Point As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' Satellites in view: id, elevation, azimuth, SNR; the first eight are used in the fix.
    ''' </summary>
    Private Shared ReadOnly Satellites As Integer(,) = {{3, 62, 45, 44}, {6, 48, 120, 41}, {9, 35, 200, 38}, {12, 71, 300, 45}, {15, 22, 80, 33}, {18, 15, 250, 30}, {21, 55, 160, 42}, {24, 40, 10, 36}, {27, 8, 330, 0}}

    Public Shared Sub Main(ByVal Args As String())
        Dim Latitude As Double = Nombre(Args, 1, 48.85)
        Dim Longitude As Double = Nombre(Args, 2, 2.35)
        Dim Vitesse As Double = Nombre(Args, 3, 100)
        Dim Cap As Double = Nombre(Args, 4, 0)
        Dim Duree As Integer = CInt(Nombre(Args, 5, 120))
        Dim SansFix As Boolean = Args.Length > 6 AndAlso Args(6) = "nofix"
        Using Sortie As New FileStream(Args(0), FileMode.Open, FileAccess.Write, FileShare.ReadWrite)
            For Seconde As Integer = 0 To Duree - 1
                Dim Heure As DateTime = DateTime.UtcNow
                Dim Groupe As String = Phrases(Heure, Latitude, Longitude, Vitesse, Cap, SansFix)
                Dim Octets As Byte() = Encoding.ASCII.GetBytes(Groupe)
                Sortie.Write(Octets, 0, Octets.Length)
                Sortie.Flush()
                Console.Write(Groupe)
                ' One second along the course, on a sphere of 6371 km.
                Dim Metres As Double = Vitesse / 3.6
                Latitude += Metres * Math.Cos(Cap * Math.PI / 180) / 111195.0
                Longitude += Metres * Math.Sin(Cap * Math.PI / 180) / (111195.0 * Math.Cos(Latitude * Math.PI / 180))
                Threading.Thread.Sleep(1000)
            Next
        End Using
    End Sub

    Private Shared Function Nombre(ByVal Args As String(), ByVal Rang As Integer, ByVal Defaut As Double) As Double
        If Args.Length > Rang Then Return Double.Parse(Args(Rang), Point)
        Return Defaut
    End Function

    Public Shared Function Phrases(ByVal Heure As DateTime, ByVal Latitude As Double, ByVal Longitude As Double, ByVal Vitesse As Double, ByVal Cap As Double, ByVal SansFix As Boolean) As String
        Dim Texte As New StringBuilder
        Dim Temps As String = Heure.ToString("HHmmss.00", Point)
        If SansFix Then
            Texte.Append(Phrase("GPGGA," & Temps & ",,,,,0,00,,,M,,M,,"))
            Texte.Append(Phrase("GPRMC," & Temps & ",V,,,,,,," & Heure.ToString("ddMMyy", Point) & ",,,N"))
            Texte.Append(Phrase("GPGSA,A,1,,,,,,,,,,,,,,,"))
        Else
            Dim Position As String = Angle(Math.Abs(Latitude), 2) & If(Latitude < 0, ",S,", ",N,") & Angle(Math.Abs(Longitude), 3) & If(Longitude < 0, ",W", ",E")
            Texte.Append(Phrase("GPGGA," & Temps & "," & Position & ",1,08,0.9,120.5,M,47.3,M,,"))
            Texte.Append(Phrase("GPRMC," & Temps & ",A," & Position & "," & (Vitesse / 1.852).ToString("0.0", Point) & "," & Cap.ToString("0.0", Point) & "," & Heure.ToString("ddMMyy", Point) & ",,,A"))
            Dim Ids As New StringBuilder
            For i As Integer = 0 To 11
                Ids.Append(If(i < 8, Satellites(i, 0).ToString("00"), "") & ",")
            Next
            Texte.Append(Phrase("GPGSA,A,3," & Ids.ToString() & "1.6,0.9,1.3"))
        End If
        Dim Vus As Integer = Satellites.GetLength(0)
        Dim Messages As Integer = (Vus + 3) \ 4
        For Message As Integer = 1 To Messages
            Dim Ligne As String = "GPGSV," & Messages & "," & Message & "," & Vus.ToString("00")
            For i As Integer = (Message - 1) * 4 To Math.Min(Message * 4, Vus) - 1
                Dim Snr As Integer = If(SansFix, 0, Satellites(i, 3))
                Ligne &= "," & Satellites(i, 0).ToString("00") & "," & Satellites(i, 1).ToString("00") & "," & Satellites(i, 2).ToString("000") & "," & Snr.ToString("00")
            Next
            Texte.Append(Phrase(Ligne))
        Next
        Return Texte.ToString()
    End Function

    ''' <summary>
    ''' Degrees as ddmm.mmmm (or dddmm.mmmm).
    ''' </summary>
    Private Shared Function Angle(ByVal Degres As Double, ByVal Chiffres As Integer) As String
        Dim Entier As Integer = CInt(Math.Floor(Degres))
        Return Entier.ToString(New String("0"c, Chiffres)) & ((Degres - Entier) * 60).ToString("00.0000", Point)
    End Function

    ''' <summary>
    ''' Adds "$", the checksum (XOR of the characters between "$" and "*") and CR LF.
    ''' </summary>
    Public Shared Function Phrase(ByVal Corps As String) As String
        Dim Somme As Integer = 0
        For Each c As Char In Corps
            Somme = Somme Xor AscW(c)
        Next
        Return "$" & Corps & "*" & Somme.ToString("X2") & vbCrLf
    End Function

End Class
