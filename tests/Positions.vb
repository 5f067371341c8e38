''' <summary>
''' Tests saving the current position. Holding Enter or NumPad5 arms the CapturePosition timer. When
''' the timer fires, a text block and a GPX waypoint go into Positions.txt and a notify sound plays.
''' </summary>
Public Class Positions

    <Fact>
    Public Sub EntreeTenueUneSecondeAjouteLaPositionAuFichier()
        Dim Fenetre As Principale = Demarre("PortCom=3")
        Dim Recu As NMEA = Partie(Of NMEA)(Fenetre, "GPS")
        Using Recepteur As New Recepteur(Fenetre)
            Recepteur.Envoie(Position(48.85, 2.35, 100, 45))
            Attend(Function() Recu.Cap = 45)
        End Using
        Dim Fichier As String = Path.Combine(Dossier, "Positions.txt")

        ' A press released before the timer fires cancels it: the timer stops and no file is
        ' written.
        Touche(Fenetre, "OnKeyDown", Keys.Enter)
        Touche(Fenetre, "OnKeyUp", Keys.Enter)
        Assert.False(Partie(Of Timer)(Fenetre, "CapturePosition").Enabled)
        Assert.False(File.Exists(Fichier))

        ' NumPad5 starts the capture just as Enter does; ticking the timer stands in for the key
        ' being held.
        Touche(Fenetre, "OnKeyDown", Keys.NumPad5)
        Assert.Contains("notify.wav", Sons(Sub() Tic(Fenetre, "CapturePosition")))
        Dim Texte As String = File.ReadAllText(Fichier)
        Assert.Contains("Latitude : 48.85000° N", Texte)
        Assert.Contains("Cap : 45°", Texte)
        Assert.Contains("Vitesse : 100km/h", Texte)
        ' The waypoint name holds the date, the time and the course, 45.
        Assert.Matches("<wpt lat=""48.85000"" lon=""2.35000""> <name>\d\d/\d\d/\d{4} \d\d:\d\d:\d\d 45</name> </wpt>", Texte)

        ' This GGA fix uses the S and W hemispheres. 33°30' becomes -33.5 and 70°36' becomes
        ' -70.6, and the saved text keeps both the sign and the letter.
        Recu.AlimNMEA(Simulateur.Phrase("GPGGA,120000.00,3330.0000,S,07036.0000,W,1,08,0.9,120.5,M,47.3,M,,"))
        Touche(Fenetre, "OnKeyDown", Keys.Enter)
        Tic(Fenetre, "CapturePosition")
        Texte = File.ReadAllText(Fichier)
        Assert.Contains("Latitude : -33.50000° S", Texte)
        Assert.Contains("Longitude : -70.60000° W", Texte)
        Assert.Contains("<wpt lat=""-33.50000"" lon=""-70.60000"">", Texte)
        Ferme(Fenetre)
    End Sub

End Class
