''' <summary>
''' Feeds sentences built by Simulateur straight into an NMEA instance and checks the parsed fields.
''' Checksums are validated before parsing, GGA yields signed coordinates and an altitude corrected
''' by the geoid separation, and GSV and GSA fill and flag satellite slots. Results therefore depend
''' on the order of sentences within each test.
''' </summary>
Public Class Trames

    Private Const Rmc As String = "GPRMC,120000.00,A,4851.0000,N,00221.0000,E,27.0,90.0,151226,,,A"

    ''' <summary>
    ''' Sends a multi-sentence text as one CRLF-terminated line per AlimNMEA call.
    ''' </summary>
    Private Shared Sub Alimente(ByVal Recu As NMEA, ByVal Texte As String)
        For Each Ligne As String In Texte.Split({vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
            Recu.AlimNMEA(Ligne & vbCrLf)
        Next
    End Sub

    <Fact>
    Public Sub LesTramesMalSigneesSontRefuseesEtLesInconnuesSignalees()
        Dim Recu As New NMEA
        Dim Bonne As String = Simulateur.Phrase(Rmc)
        Assert.Equal("5B", Bonne.Substring(Bonne.IndexOf("*"c) + 1, 2))
        ' A wrong checksum, a lowercase checksum, a missing checksum and an empty string all
        ' return 0 and leave the speed untouched. A return of 1 marks the unhandled ZDA sentence,
        ' and 2 marks an accepted sentence.
        Assert.Equal(0, Recu.AlimNMEA(Bonne.Replace("*5B", "*5C")))
        Assert.Equal(0, Recu.AlimNMEA(Bonne.Replace("*5B", "*5b")))
        Assert.Equal(0, Recu.AlimNMEA("$" & Rmc & vbCrLf))
        Assert.Equal(0, Recu.AlimNMEA(""))
        Assert.Equal(0, Recu.Vitesse)
        Assert.Equal(1, Recu.AlimNMEA(Simulateur.Phrase("GPZDA,120000.00,15,12,2026,00,00")))
        Assert.Equal(2, Recu.AlimNMEA(Bonne))
        ' 27.0 knots × 1.852 = 50.004 km/h.
        Assert.Equal(50.004, Recu.Vitesse, 3)
        Assert.Equal(90, Recu.Cap)
    End Sub

    <Fact>
    Public Sub GGADonneLaPositionSigneeEtLAltitudeDesQuatreSatellites()
        Dim Recu As New NMEA
        Recu.AlimNMEA(Simulateur.Phrase("GPGGA,120000.00,4851.2345,S,00221.5000,W,1,03,0.9,120.5,M,47.3,M,,"))
        ' 4851.2345 S gives −(48 + 51.2345/60) = −48.853908, and with 3 satellites the altitude
        ' stays 0.
        Assert.Equal(-48.853908, Recu.Latitude_num, 6)
        Assert.Equal(-2.358333, Recu.Longitude_num, 6)
        Assert.Equal("48°51.2345'", Recu.Latitude_txt)
        Assert.Equal("2°21.5000'", Recu.Longitude_txt)
        Assert.Equal("Synchro OK", Recu.Status)
        Assert.Equal(0, Recu.Altitude)
        Recu.AlimNMEA(Simulateur.Phrase("GPGGA,120001.00,4851.2345,N,00221.5000,E,1,04,0.9,120.5,M,47.3,M,,"))
        Assert.Equal(48.853908, Recu.Latitude_num, 6)
        ' With 4 satellites the altitude is 120.5 − 47.3 = 73.2 m, and an empty separation leaves
        ' it at 120.5.
        Assert.Equal(73.2, Recu.Altitude, 6)
        Recu.AlimNMEA(Simulateur.Phrase("GPGGA,120002.00,4851.2345,N,00221.5000,E,0,05,0.9,120.5,M,,M,,"))
        Assert.Equal(120.5, Recu.Altitude, 6)
        Assert.Equal(0, Recu.EtatGPS)
    End Sub

    <Fact>
    Public Sub GSVRemplitEtVideLesSatellitesEtGSAMarqueCeuxDuFix()
        Dim Recu As New NMEA
        Alimente(Recu, Simulateur.Phrases(DateTime.UtcNow, 48.85, 2.35, 100, 0, False) & Simulateur.Phrase("GPGSA,A,3,03,06,09,12,15,18,21,24,,,,,1.6,0.9,1.3"))
        Assert.Equal({"03", "06", "09", "12", "15", "18", "21", "24", ""}, Recu.SatInView.Take(9))
        Assert.Equal(44, Recu.SatSNR(0))
        Assert.Equal({True, True, True, True, True, True, True, True, False}, Recu.SatFix.Take(9))

        Alimente(Recu, Simulateur.Phrase("GPGSV,2,1,05,03,62,045,44,06,48,120,41,09,35,200,00,12,71,300,45") & Simulateur.Phrase("GPGSV,2,2,05,15,22,080,33"))
        ' A new two-sentence GSV cycle rewrites the list: satellite 09, with SNR 00, leaves its
        ' slot blank, and unused slots are cleared.
        Assert.Equal({"03", "06", "", "12", "15", "", "", "", "", "", "", "", ""}, Recu.SatInView)
        Alimente(Recu, Simulateur.Phrase("GPGSV,4,4,14,40,10,100,30,41,12,110,31"))
        ' Sentence 4 of 4 starts at slot (4 − 1) × 4 = 12.
        Assert.Equal("40", Recu.SatInView(12))
        Alimente(Recu, Simulateur.Phrase("GPGSA,A,2,03,12,,,,,,,,,,,1.6,0.9,1.3"))
        ' GSA flags only the slots whose satellite it lists, here 03 and 12 at slots 0 and 3.
        Assert.Equal({True, False, False, True, False}, Recu.SatFix.Take(5))
        Assert.Equal(2, Recu.NbSats)
        Assert.Equal("2D", Recu.Mode)
        Alimente(Recu, Simulateur.Phrase("GPGSA,A,1,,,,,,,,,,,,,,,"))
        Assert.Equal(0, Recu.EtatGPS)
        Assert.Equal("Pas de synchro", Recu.Status)
    End Sub

End Class
