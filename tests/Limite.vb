''' <summary>
''' Tests choosing the speed limit. Tapping the panel opens a dialogue whose taps pick a limit or
''' change country, and both choices are saved to the registry. Arrow keys step through the limits
''' and stop at the ends. On start the saved country and limit come back, and an unknown country
''' falls back to France with 90.
''' </summary>
Public Class Limite

    <Fact>
    Public Sub UnPanneauTapeEstRetenuLesFlechesChangentDePaysEtLaPluieSAffiche()
        Dim Fenetre As Principale = Demarre("Pays=France,Italie,")
        Dim Choix As ChoixLimite = Partie(Of ChoixLimite)(Fenetre, "ChoixLimite")
        Dim Lu As String = Nothing
        Dim Valeur As Integer

        ' The tap at 170,200 picks 130, whose France rain limit is 110.
        Dialogue(Sub() Tape(Fenetre, 50, 40), Sub(Ecran) Tape(Ecran, 170, 200))
        Assert.Equal(130, Choix.Limite)
        Assert.Equal(110, Choix.LimitePluie)
        Registry.GetDWORDValue("VitesseLimite", "ChoixLimite", Valeur)
        Assert.Equal(130, Valeur)

        Dialogue(Sub() Tape(Fenetre, 50, 40),
                 Sub(Ecran)
                     ' This tap moves to the other ticked country, Italie, and the next picks its
                     ' first limit, 30.
                     Tape(Ecran, 215, 265)
                     Tape(Ecran, 60, 40)
                 End Sub)
        Registry.GetStringValue("VitesseLimite", "ChoixPays", Lu)
        Assert.Equal("Italie", Lu)
        Assert.Equal(30, Choix.Limite)

        ' The Right arrow steps the limit up from 30 to 50.
        Touche(Fenetre, "OnKeyDown", Keys.Right)
        Assert.Equal(50, Choix.Limite)
        Tape(Fenetre, 170, 45)
        Assert.True(Partie(Of Boolean)(Fenetre, "Pluie"))
        Ferme(Fenetre)
    End Sub

    <Fact>
    Public Sub LePaysEtLaLimiteReviennentLesFlechesButentAuxBouts()
        Dim Fenetre As Principale = Demarre("ChoixPays=Italie", "ChoixLimite=110")
        Dim Choix As ChoixLimite = Partie(Of ChoixLimite)(Fenetre, "ChoixLimite")
        Dim Valeur As Integer
        Assert.Equal("Italie", Fenetre.ListePays.NomPays)
        ' The stored 110 in Italie has 90 as its rain limit.
        Assert.Equal(90, Choix.LimitePluie)
        Choix.VitesseSuivante()
        Choix.VitesseSuivante()
        Assert.Equal(130, Choix.Limite)
        ' Six steps down from 130 stop at 30 instead of wrapping, and 30 is what gets saved.
        For i As Integer = 1 To 6
            Choix.VitessePrecedente()
        Next
        Assert.Equal(30, Choix.Limite)
        Registry.GetDWORDValue("VitesseLimite", "ChoixLimite", Valeur)
        Assert.Equal(30, Valeur)
        Ferme(Fenetre)

        ' Atlantide is not a listed country, so both the stored country and the stored limit are
        ' replaced by France and 90.
        Fenetre = Demarre("ChoixPays=Atlantide", "ChoixLimite=110")
        Assert.Equal("France", Fenetre.ListePays.NomPays)
        Assert.Equal(90, Partie(Of ChoixLimite)(Fenetre, "ChoixLimite").Limite)
        Ferme(Fenetre)
    End Sub

End Class
