''' <summary>
''' Tests the toggles on the main window: mute, night mode and full screen. It also checks how taps
''' on the bottom strip cycle its display types, including when statistics are off.
''' </summary>
Public Class Bascules

    ''' <summary>
    ''' Taps the bottom strip once and returns the TypeBasEcran it moved to.
    ''' </summary>
    Private Shared Function BasEcran(ByVal Fenetre As Principale) As Integer
        Tape(Fenetre, 120, 250)
        Return Partie(Of Integer)(Fenetre, "TypeBasEcran")
    End Function

    <Fact>
    Public Sub LesIconesCoupentLeSonPassentEnNuitEtEnPleinEcranDontLeBasDefile()
        Dim Fenetre As Principale = Demarre()
        Dim Recu As NMEA = Partie(Of NMEA)(Fenetre, "GPS")
        ' After this tap, 120 against the 90 limit still turns the screen red but plays no sound.
        Tape(Fenetre, 177, 244)
        Recu.EtatGPS = 1
        Recu.Vitesse = 120
        Assert.Equal("", Sons(Sub() Tic(Fenetre, "MajEtControle")))
        Assert.Equal(Color.Red.ToArgb(), Fond(Fenetre).ToArgb())
        Recu.Vitesse = 50
        Tic(Fenetre, "MajEtControle")

        Tape(Fenetre, 216, 244)
        Assert.Equal(Color.Black.ToArgb(), Fond(Fenetre).ToArgb())

        Tape(Fenetre, 227, 12)
        Assert.True(Partie(Of Boolean)(Fenetre, "PleinEcran"))
        ' In full screen the strip goes 2, 3, 4, 0, 1 on successive taps, wrapping after 4.
        Assert.Equal({2, 3, 4, 0, 1}, Enumerable.Range(0, 5).Select(Function(i) BasEcran(Fenetre)).ToArray())
        Ferme(Fenetre)

        ' With statistics off, the first tap lands on 3 instead of 2.
        Fenetre = Demarre("StatsActive=0", "PleinEcran=1")
        Assert.Equal(3, BasEcran(Fenetre))
        Ferme(Fenetre)
    End Sub

End Class
