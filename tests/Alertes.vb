''' <summary>
''' Tests the speed alerts of the main window. A fix either arrives through a receiver or is set
''' directly on the NMEA part. One tick of MajEtControle then updates the screen, and the test reads
''' back the background colour and the sounds played. The first test follows one drive from a legal
''' speed to excess and then to a lost signal. The second test checks the band edges under
''' anticipation, rain and miles. Each test opens its own window with Demarre and closes it with
''' Ferme.
''' </summary>
Public Class Alertes

    ''' <summary>
    ''' This is the background expected when no band is reached. It is kept as an ARGB integer so it
    ''' can be compared with Fond(...).ToArgb().
    ''' </summary>
    Private Shared ReadOnly Normal As Integer = Color.FromArgb(40, 40, 40).ToArgb()

    <Fact>
    Public Sub LaVitesseColoreLEcranSonneEtRappelleLeDepassementPuisLaPerteDuSignal()
        Dim Fenetre As Principale = Demarre("PortCom=3")
        Dim Recu As NMEA = Partie(Of NMEA)(Fenetre, "GPS")
        Using Recepteur As New Recepteur(Fenetre)
            Dim Roule As Func(Of Double, String) =
                Function(Vitesse)
                    Recepteur.Envoie(Position(48.85, 2.35, Vitesse))
                    ' Waits until the parsed speed is within 0.5 of the value sent, so the tick
                    ' below sees this fix and not the previous one.
                    Attend(Function() Math.Abs(Recu.Vitesse - Vitesse) < 0.5)
                    ' Returns the sounds played during one update tick; an empty string means
                    ' nothing played.
                    Return Sons(Sub() Tic(Fenetre, "MajEtControle"))
                End Function

            ' At 88 with the default settings and the 90 limit, the screen stays silent and keeps
            ' the normal colour.
            Assert.Equal("", Roule(88))
            Assert.Equal(Normal, Fond(Fenetre).ToArgb())
            Assert.Contains("DepassementVitesse.wav", Roule(93))
            Assert.Equal(Color.Orange.ToArgb(), Fond(Fenetre).ToArgb())
            Assert.Contains("ExcesVitesse.wav", Roule(100))
            Assert.Equal(Color.Red.ToArgb(), Fond(Fenetre).ToArgb())
            ' While red, a reminder timer repeats the excess sound every 10000 ms; ticking it by
            ' hand replays ExcesVitesse.wav.
            Assert.Equal(10000, Partie(Of Timer)(Fenetre, "RappelDepassement").Interval)
            Assert.Contains("ExcesVitesse.wav", Sons(Sub() Tic(Fenetre, "RappelDepassement")))
            ' The climb from 93 to 100 counts as one overrun, not two.
            Assert.Equal(1, Partie(Of Stats)(Fenetre, "Stats").NbDepassements)

            ' These phrases carry a lost fix, so EtatGPS falls to 0 once they are parsed.
            Recepteur.Envoie(Simulateur.Phrases(DateTime.UtcNow, 0, 0, 0, 0, True))
            Attend(Function() Recu.EtatGPS = 0)
            Assert.Contains("PertePos.wav", Sons(Sub() Tic(Fenetre, "MajEtControle")))
            ' Losing the signal starts its own reminder timer and makes the speed display blink.
            Assert.True(Partie(Of Timer)(Fenetre, "RappelPerteSync").Enabled)
            Assert.True(Partie(Of Boolean)(Fenetre, "ClignoteVitesse"))
            Assert.Contains("PertePos.wav", Sons(Sub() Tic(Fenetre, "RappelPerteSync")))
        End Using
        ' Once the receiver is disposed, a single TimerCom tick clears the satellite count and
        ' every satellite id.
        Tic(Fenetre, "TimerCom")
        Assert.Equal(0, Recu.NbSats)
        Assert.True(Recu.SatInView.All(Function(Id) String.IsNullOrEmpty(Id)))
        Ferme(Fenetre)
    End Sub

    ''' <summary>
    ''' The band a speed falls in, as the next update shows it.
    ''' </summary>
    Private Shared Function Bande(ByVal Fenetre As Principale, ByVal Vitesse As Double) As Integer
        Dim Recu As NMEA = Partie(Of NMEA)(Fenetre, "GPS")
        ' Forces a valid fix and writes the same number as km/h and as mph, so the band check
        ' works whatever unit system is active, with no receiver.
        Recu.EtatGPS = 1
        Recu.Vitesse = Vitesse
        Recu.Vitesse_mph = Vitesse
        Tic(Fenetre, "MajEtControle")
        Return Fond(Fenetre).ToArgb()
    End Function

    <Fact>
    Public Sub LesBandesSuiventLAnticipationLaPluieEtLesUnites()
        Dim Orange As Integer = Color.Orange.ToArgb()
        Dim Rouge As Integer = Color.Red.ToArgb()
        ' With anticipation 5 and the 90 limit, orange covers 86 to 90 and red starts at 91, as
        ' the lines below trace.
        Dim Fenetre As Principale = Demarre("Anticipation=5")
        Assert.Equal(Normal, Bande(Fenetre, 85))
        Assert.Equal(Orange, Bande(Fenetre, 86))
        Assert.Equal(Orange, Bande(Fenetre, 90))
        Assert.Equal(Rouge, Bande(Fenetre, 91))
        ' Coming back down from red to 88 gives orange again, so the band follows the speed both
        ' ways.
        Assert.Equal(Orange, Bande(Fenetre, 88))

        ' Rain: the France rain limit under 90 is 80, so the threshold drops by 10.
        Tape(Fenetre, 170, 45)
        Assert.Equal(Normal, Bande(Fenetre, 75))
        Assert.Equal(Orange, Bande(Fenetre, 76))
        Assert.Equal(Rouge, Bande(Fenetre, 81))
        Bande(Fenetre, 75)
        Bande(Fenetre, 100)
        ' The record is measured against the rain limit: 100 - 80 = 20.
        Assert.Equal(20.0, Partie(Of Stats)(Fenetre, "Stats").DepassementMax_kmh)
        ' Tapping the same spot again leaves rain mode before the unit check.
        Tape(Fenetre, 170, 45)

        ' Miles: red comes 3.11 mph past the threshold, so 50 mph at 55 and 5 of anticipation
        ' stays orange up to 53.
        Fenetre.ListePays.SetPays("USA")
        ' Setting Limite directly skips the panel dialogue.
        Partie(Of ChoixLimite)(Fenetre, "ChoixLimite").Limite = 55
        Assert.Equal(Normal, Bande(Fenetre, 50))
        Assert.Equal(Orange, Bande(Fenetre, 53))
        Assert.Equal(Rouge, Bande(Fenetre, 54))
        Ferme(Fenetre)
    End Sub

End Class
