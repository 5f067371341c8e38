''' <summary>
''' Tests the main window right after it starts with True. It checks the stored VoirAltitude setting
''' and the four countries listed in the settings dialogue. It also checks that France and its 90
''' limit are selected, the radar base is in state 2, there is no GPS fix, the update timer is
''' running and the background is normal.
''' </summary>
Public Class Demarrage

    <Fact>
    Public Sub LaFenetreReprendLesReglagesLesPaysEtLesRadarsPuisDessineLEcran()
        Dim Fenetre As Principale = Demarre(True)
        Dim Reglages As Configuration = Partie(Of Configuration)(Fenetre, "Configuration")
        Dim Valeur As Integer

        ' The read returns 0 and gives VoirAltitude as 1.
        Assert.Equal(0, Registry.GetDWORDValue("VitesseLimite", "VoirAltitude", Valeur))
        Assert.Equal(1, Valeur)
        Assert.Equal({"France", "Italie", "Royaume-Uni", "USA"}, Enumerable.Range(0, 4).Select(Function(i) Partie(Of Label)(Reglages, "LabelPays" & i).Text))
        Assert.Equal("France", Fenetre.ListePays.NomPays)
        Assert.Equal(90, Partie(Of ChoixLimite)(Fenetre, "ChoixLimite").Limite)
        Assert.Equal(2, Partie(Of POI)(Fenetre, "POI").Etat)
        Assert.Equal("Pas de synchro", Partie(Of NMEA)(Fenetre, "GPS").Status)
        Assert.True(Partie(Of Timer)(Fenetre, "MajEtControle").Enabled)
        Assert.Equal(Color.FromArgb(40, 40, 40).ToArgb(), Fond(Fenetre).ToArgb())
        Ferme(Fenetre)
    End Sub

End Class
