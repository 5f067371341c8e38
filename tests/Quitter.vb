''' <summary>
''' Tests the About message, and that quitting is refused while the radar base is loading (POI state
''' 1). Once loading is finished (state 2), quitting is allowed and the window is disposed.
''' </summary>
Public Class Quitter

    <Fact>
    Public Sub LAProposSAfficheEtQuitterAttendLaFinDuChargementDesRadars()
        Dim Fenetre As Principale = Demarre()
        Assert.StartsWith("VitesseLimite v4.2", Message(AddressOf Partie(Of MenuItem)(Fenetre, "MenuAPropos").PerformClick))
        Dim Radar As POI = Partie(Of POI)(Fenetre, "POI")
        Radar.Etat = 1
        Assert.Equal("Impossible de quitter pendant le chargement des POI", Message(AddressOf Partie(Of MenuItem)(Fenetre, "MenuQuitter").PerformClick))
        Assert.False(Fenetre.IsDisposed)
        Radar.Etat = 2
        Partie(Of MenuItem)(Fenetre, "MenuQuitter").PerformClick()
        Assert.True(Fenetre.IsDisposed)
        Ferme(Fenetre)
    End Sub

End Class
