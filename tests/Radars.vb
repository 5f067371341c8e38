''' <summary>
''' Tests radar alerts. Near a radar, the main window plays a distance sound and lowers the chosen
''' limit to the radar's, never raising it; a tap dismisses the alert. POI picks the nearest radar
''' ahead within the detection angle and skips an ignored one until nothing is in view. A missing or
''' unreadable base leaves the state at 0 and logs one error per file.
''' </summary>
Public Class Radars

    <Fact>
    Public Sub UnRadarDevantSonneBaisseLaLimiteEtUnTapeLIgnore()
        Dim Fenetre As Principale = Demarre("PortCom=3", "PleinEcran=1", "ChoixPays=France", "ChoixLimite=130")
        Dim Radar As POI = Partie(Of POI)(Fenetre, "POI")
        Dim Choix As ChoixLimite = Partie(Of ChoixLimite)(Fenetre, "ChoixLimite")
        Dim Recu As NMEA = Partie(Of NMEA)(Fenetre, "GPS")
        Using Recepteur As New Recepteur(Fenetre)
            Recepteur.Envoie(Position(48.853, 2.35))
            Attend(Function() Recu.Latitude_num > 48.85)
            ' At 48.853 the radar is close enough for the 30 sound, and the chosen limit drops
            ' from 130 to the radar's 90.
            Assert.Contains("Radar_30.wav", Sons(Sub() Tic(Fenetre, "MajEtControle")))
            Assert.Equal(3, Radar.NbRadarsCarre)
            Assert.True(Radar.RadarEnVue)
            Assert.Equal("RF75001", Radar.RadarNom)
            Assert.Equal("RF", Radar.RadarType)
            Assert.Equal(90, Radar.RadarLimite)
            Assert.Equal(90, Choix.Limite)

            Recepteur.Envoie(Position(48.8572, 2.35))
            Attend(Function() Recu.Latitude_num > 48.857)
            ' Closer, at 48.8572, the 10 sound plays.
            Assert.Contains("Radar_10.wav", Sons(Sub() Tic(Fenetre, "MajEtControle")))

            ' The fix is lost and then regained at the same place before the tap below.
            Recepteur.Envoie(Simulateur.Phrases(DateTime.UtcNow, 48.8572, 2.35, 0, 0, True))
            Attend(Function() Recu.EtatGPS = 0)
            Tic(Fenetre, "MajEtControle")
            Recepteur.Envoie(Position(48.8572, 2.35))
            Attend(Function() Recu.EtatGPS = 1)
        End Using
        ' Tapping the bottom strip while a radar is shown restores the chosen 130, and the next
        ' tick no longer reports a radar in view.
        Tape(Fenetre, 120, 250)
        Assert.Equal(130, Choix.Limite)
        Tic(Fenetre, "MajEtControle")
        Assert.False(Radar.RadarEnVue)
        Ferme(Fenetre)
    End Sub

    <Fact>
    Public Sub LePlusProcheDevantDansLAngleGagneUnRadarIgnoreAttendDeSortir()
        Dim Fichier As String = Path.GetTempFileName()
        ' The four points are placed at set offsets from 48.85, 2.35. The name gives the type and
        ' id, then the limit after the dash; AU4 has no limit, so it reads 0.
        File.WriteAllText(Fichier, "<gpx>" &
            "<wpt lat=""48.8550"" lon=""2.3500""><name>RF1-090</name></wpt>" &
            "<wpt lat=""48.8530"" lon=""2.3500""><name>RF2-070</name></wpt>" &
            "<wpt lat=""48.8450"" lon=""2.3500""><name>RM3-050</name></wpt>" &
            "<wpt lat=""48.8540"" lon=""2.3560""><name>AU4</name></wpt></gpx>")
        Dim Conf As New Configuration
        Conf.POIXML = Fichier
        Dim Radar As New POI
        Radar.Initialisation(New NMEA, Conf)
        Radar.ChargementPOI()
        ' The search is run only after the square for the position has been set.
        Radar.DetermineCarre(48.85, 2.35)
        Dim Vu As Func(Of Double, String) =
            Function(Cap)
                Radar.ChercheRadarEnVue(48.85, 2.35, Cap, 100)
                Return If(Radar.RadarEnVue, Radar.RadarNom, "")
            End Function

        ' Heading north, RF2 is 0.003° of latitude away, about 333 m, which is nearer than RF1 at
        ' 0.005°, so RF2 wins. Its limit 70 comes from the -070 suffix.
        Assert.Equal("RF2", Vu(0))
        Assert.Equal(333, Radar.RadarDistance, 0)
        Assert.Equal(70, Radar.RadarLimite)
        Assert.True(Radar.Alerte30)
        ' Heading south, only RM3 is ahead.
        Assert.Equal("RM3", Vu(180))
        Assert.Equal("RM", Radar.RadarType)
        ' AU4 is about 444 m north and 439 m east, a bearing near 45°, so heading 44° finds it.
        ' The radars due north are 44° off and outside the default 30° angle.
        Assert.Equal("AU4", Vu(44))
        Assert.Equal(0, Radar.RadarLimite)
        Assert.Equal("", Vu(90))

        Assert.Equal("RF2", Vu(0))
        ' Marks the radar now in view, RF2, as ignored, so RF1 is picked next.
        Radar.RadarParasite()
        Assert.Equal("RF1", Vu(0))
        ' Turning to RM3 and back still skips RF2. Only after the 90° heading shows nothing in
        ' view is RF2 found again.
        Assert.Equal("RM3", Vu(180))
        Assert.Equal("RF1", Vu(0))
        Assert.Equal("", Vu(90))
        Assert.Equal("RF2", Vu(0))
        Assert.True(Radar.Alerte30)
    End Sub

    <Fact>
    Public Sub LaLimiteNEstJamaisRelevee()
        Dim Fenetre As Principale = Demarre("ChoixPays=France", "ChoixLimite=50")
        Dim Recu As NMEA = Partie(Of NMEA)(Fenetre, "GPS")
        ' Sets the fix directly so one tick checks the radar at 48.853 without a receiver.
        Recu.EtatGPS = 1
        Recu.Latitude_num = 48.853
        Recu.Longitude_num = 2.35
        Recu.Vitesse = 100
        Tic(Fenetre, "MajEtControle")
        Assert.True(Partie(Of POI)(Fenetre, "POI").RadarEnVue)
        ' The radar's 90 is above the chosen 50, so the limit stays 50.
        Assert.Equal(50, Partie(Of ChoixLimite)(Fenetre, "ChoixLimite").Limite)
        Ferme(Fenetre)
    End Sub

    <Fact>
    Public Sub UnFichierAbsentOuIllisibleLaisseLesRadarsAZeroEtLeJournalLeDit()
        ' Removes the old log so only this run's errors are counted.
        File.Delete(Path.Combine(Dossier, "VitesseLimite_err.txt"))
        Dim Conf As New Configuration
        ' Tries a file that does not exist and then an INI file that is not a radar base.
        For Each Fichier As String In {Path.Combine(Dossier, "Absent.xml"), Path.Combine(Dossier, "Pays.ini")}
            Conf.POIXML = Fichier
            Dim Radar As New POI
            Radar.Initialisation(New NMEA, Conf)
            Radar.ChargementPOI()
            Assert.Equal(0, Radar.Etat)
        Next
        ' Expects exactly two lines starting with Erreur, one for each file.
        Dim Journal As String() = File.ReadAllLines(Path.Combine(Dossier, "VitesseLimite_err.txt")).Where(Function(l) l.StartsWith("Erreur")).ToArray()
        Assert.Equal(2, Journal.Length)
        Assert.All(Journal, Sub(Ligne) Assert.StartsWith("Erreur lecture de la base", Ligne))
    End Sub

End Class
