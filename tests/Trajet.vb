''' <summary>
''' Checks trip statistics in three ways: through the running window with a simulated receiver and
''' timer ticks fired by hand, through the statistics screen driven by taps, and directly on a Stats
''' instance. The window tests fetch their parts by name, so each figure depends on the order of
''' sends, waits and ticks.
''' </summary>
Public Class Trajet

    <Fact>
    Public Sub LeTrajetDemarreAuPremierFixEtCompteDistanceEtVitesses()
        Dim Fenetre As Principale = Demarre("PortCom=3")
        Dim Releves As Stats = Partie(Of Stats)(Fenetre, "Stats")
        Dim Recu As NMEA = Partie(Of NMEA)(Fenetre, "GPS")
        Using Recepteur As New Recepteur(Fenetre)
            Recepteur.Envoie(Position(48.85, 2.35, 50))
            Attend(Function() Recu.NbSats = 8)
            ' The control tick after an 8-satellite fix must start the trip.
            Tic(Fenetre, "MajEtControle")
            Assert.True(Releves.EnCours)
            Tic(Fenetre, "TimerStatistiques")
            For Each Latitude As Double In {48.851, 48.852}
                Recepteur.Envoie(Position(Latitude, 2.35, 70))
                Attend(Function() Math.Abs(Recu.Latitude_num - Latitude) < 0.00001)
                ' Gives each interval a nonzero duration, since averages are weighted by time.
                Threading.Thread.Sleep(100)
                Tic(Fenetre, "TimerStatistiques")
            Next
        End Using
        ' Two steps of 0.001° latitude, at about 111.1 km per degree, give 0.2222 km. The mean is
        ' 70 because only intervals at 70 follow the first sample at 50 km/h.
        Assert.Equal(0.2222, Releves.DistanceParcourue_km, 4)
        Assert.Equal(70, Releves.VitesseMax_kmh, 1)
        Assert.Equal(50, Releves.VitesseMin_kmh, 1)
        Assert.Equal(70, Releves.VitesseMoyenne_kmh, 1)
        ' With only 3 satellites, a tick must add no distance despite the jump in latitude.
        Recu.NbSats = 3
        Recu.Latitude_num = 48.86
        Tic(Fenetre, "TimerStatistiques")
        Assert.Equal(0.2222, Releves.DistanceParcourue_km, 4)
        Ferme(Fenetre)
    End Sub

    <Fact>
    Public Sub LEcranDesStatistiquesArreteRepartSauveEtRemetAZero()
        Dim Fenetre As Principale = Demarre()
        Dim Releves As Stats = Partie(Of Stats)(Fenetre, "Stats")
        Releves.Depassement(1, 12, "METRIQUE")
        Dim Etats As New List(Of Boolean)
        Dim Sauve As String = Nothing
        ' The first two taps must leave the trip running and then stopped, and the last two reset
        ' the overspeed figures.
        Dialogue(Sub() Tape(Fenetre, 134, 244),
                 Sub(Ecran)
                     For Each X As Integer In {31, 69}
                         Tape(Ecran, X, 268)
                         Etats.Add(Releves.EnCours)
                     Next
                     Sauve = Message(Sub() Tape(Ecran, 163, 268))
                     Tape(Ecran, 117, 268)
                     Tape(Ecran, 209, 268)
                 End Sub)
        Assert.Equal({True, False}, Etats)
        Assert.Equal("Fichier sauvegardé : " & Dossier & "\VL_stats_1.txt", Sauve)
        Dim Rapport As String = File.ReadAllText(Path.Combine(Dossier, "VL_stats_1.txt"))
        Assert.Contains("Dépassements (km/h)" & Environment.NewLine & "---------------------------" & Environment.NewLine & "Nombre : 1" & Environment.NewLine & "Max : +12.0", Rapport)
        Assert.Equal(0, Releves.NbDepassements)
        Assert.Equal(0, Releves.DepassementMax_mph)
        Ferme(Fenetre)
    End Sub

    <Fact>
    Public Sub LesMoyennesSontPondereesLesArretsEtBouchonsDistinguesEtLesDepassementsConvertis()
        Dim Releves As New Stats
        Releves.AjouteIntervalle(50, 100, 48.85, 2.35)
        Threading.Thread.Sleep(300)
        Releves.AjouteIntervalle(50, 110, 48.851, 2.35)
        Threading.Thread.Sleep(100)
        Releves.AjouteIntervalle(70, 105, 48.852, 2.35)
        ' With time weighting, (50×300 + 70×100) / 400 = 55 km/h over the two intervals, and the
        ' range absorbs jitter in the sleeps.
        Assert.InRange(Releves.VitesseMoyenne_kmh, 53.5, 56.5)
        Assert.Equal(0.2222, Releves.DistanceParcourue_km, 4)
        ' The climb from 100 to 110 plus the drop from 110 to 105 give 15 m.
        Assert.Equal(15, Releves.DeniveleTotal_metres, 6)
        Assert.Equal(110, Releves.AltitudeMax_metres)
        Assert.Equal(100, Releves.AltitudeMin_metres)

        ' The first zero-speed sample adds no stop time, no jam time and does not count its drop
        ' to 90. The next zero-speed sample counts as a stop, and the 10 km/h one counts as a jam.
        Releves.AjouteIntervalle(0, 90, 48.852, 2.35)
        Assert.Equal(0, Releves.DureeArret.Ticks + Releves.DureeBouchon.Ticks)
        Assert.Equal(15, Releves.DeniveleTotal_metres, 6)
        Threading.Thread.Sleep(20)
        Releves.AjouteIntervalle(0, 105, 48.852, 2.35)
        Assert.True(Releves.DureeArret.Ticks > 0)
        Assert.Equal(0, Releves.DureeBouchon.Ticks)
        Threading.Thread.Sleep(20)
        Releves.AjouteIntervalle(10, 105, 48.852, 2.35)
        Assert.True(Releves.DureeBouchon.Ticks > 0)
        Assert.InRange(Releves.VitesseMoyenneSansArrets_kmh, 50, 70)

        Dim Depart As New Stats
        Depart.AjouteIntervalle(0, 100, 48.85, 2.35)
        Threading.Thread.Sleep(300)
        Depart.AjouteIntervalle(0, 100, 48.85, 2.35)
        Threading.Thread.Sleep(100)
        Depart.AjouteIntervalle(50, 100, 48.851, 2.35)
        ' The 300 ms at standstill are excluded, leaving only the 100 ms at 50.
        Assert.Equal(50, Depart.VitesseMoyenneSansArrets_kmh, 6)

        Releves.Depassement(1, 12, "METRIQUE")
        ' 12 km/h × 0.6214 = 7.4568 mph, and 10 mph / 0.6214 ≈ 16.0927 km/h. The 5 mph call leaves
        ' the maximum at 10, and the count of 2 shows that the call with first argument 0 is not
        ' counted.
        Assert.Equal(7.4568, Releves.DepassementMax_mph, 4)
        Releves.Depassement(0, 10, "US")
        Assert.Equal(16.0927, Releves.DepassementMax_kmh, 4)
        Releves.Depassement(1, 5, "US")
        Assert.Equal(10, Releves.DepassementMax_mph)
        Assert.Equal(2, Releves.NbDepassements)

        Dim Conf As New Configuration
        ' StatsSysteme = 1 switches the report to mph, miles and feet, so the maximum prints as
        ' +10.0.
        Conf.StatsSysteme = 1
        File.Delete(Path.Combine(Dossier, "VL_stats_1.txt"))
        Message(Sub() Appelle(New Statistiques(Releves, Conf), "SauveStats"))
        Dim Rapport As String = File.ReadAllText(Path.Combine(Dossier, "VL_stats_1.txt"))
        Assert.Contains("Vitesse (mph)", Rapport)
        Assert.Contains("Distance parcourue (miles)", Rapport)
        Assert.Contains("Altitude (pieds)", Rapport)
        Assert.Contains("Max : +10.0", Rapport)
    End Sub

End Class
