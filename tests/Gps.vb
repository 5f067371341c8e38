''' <summary>
''' Tests the GPS link. The connect icon opens the serial port, and NMEA text split across writes or
''' carrying a bad checksum is buffered and parsed. A second tap on the icon closes the link. The
''' other test covers the messages shown when no port is set or the port cannot be opened.
''' </summary>
Public Class Gps

    <Fact>
    Public Sub LIconeOuvreLePortLitLesTramesEnMorceauxPuisFerme()
        Dim Fenetre As Principale = Demarre("PortCom=3")
        Dim Recu As NMEA = Partie(Of NMEA)(Fenetre, "GPS")
        Using Recepteur As New Recepteur(Fenetre)
            Dim Texte As String = Position(48.85, 2.35, 100, 45)
            ' Sends only the first 37 characters and waits 200 ms, so the parser has to keep the
            ' partial sentence until the rest arrives.
            Recepteur.Envoie(Texte.Substring(0, 37))
            Attend(Function() False, 200)
            ' The middle RMC sentence has its checksum altered by an inserted 0. Its speed of 27
            ' is never taken: the asserted speed stays 100 once the last sentence, with course 46,
            ' has been parsed.
            Recepteur.Envoie(Texte.Substring(37) & Simulateur.Phrase("GPRMC,120000.00,A,4851.0000,N,00221.0000,E,27.0,45.0,151226,,,A").Replace("*", "*0") & Position(48.85, 2.35, 100, 46))
            Attend(Function() Recu.Cap = 46)
            Assert.Equal(100, Recu.Vitesse, 1)
            Assert.Equal(48.85, Recu.Latitude_num, 4)
            Assert.Equal(2.35, Recu.Longitude_num, 4)
            Assert.Equal(46, Recu.Cap)
            Assert.Equal(73.2, Recu.Altitude, 4)
            Assert.Equal(8, Recu.NbSats)
            Assert.Equal("3D", Recu.Mode)
            Assert.Equal("Synchro OK", Recu.Status)
        End Using
        ' The same icon disconnects, and the speed then reads 0.
        Tape(Fenetre, 27, 244)
        Assert.False(Partie(Of Boolean)(Fenetre, "ConnexionGPS"))
        Assert.Equal(0, Recu.Vitesse)
        Ferme(Fenetre)
    End Sub

    <Fact>
    Public Sub SansPortOuAvecUnPortFermeUnMessageLeDit()
        Dim Fenetre As Principale = Demarre()
        Assert.StartsWith("Il faut définir le port de communication", Message(Sub() Tape(Fenetre, 27, 244)))
        Ferme(Fenetre)

        Fenetre = Demarre("PortCom=3")
        ' Points COM3 at a device path that does not exist, so opening the port fails.
        Environment.SetEnvironmentVariable("COM3", "/dev/absent")
        Assert.Equal("Impossible d'ouvrir le port COM", Message(Sub() Tape(Fenetre, 27, 244)))
        Assert.False(Partie(Of Boolean)(Fenetre, "ConnexionGPS"))
        Ferme(Fenetre)
    End Sub

End Class
