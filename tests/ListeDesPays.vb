''' <summary>
''' Tests how Pays reads the country INI file into a Configuration's labels. A section with fewer
''' than six limits is dropped, and broken headers and stray lines are passed over. A missing file
''' gives built-in France values. Suivant and Precedent cycle only over ticked countries and wrap at
''' both ends.
''' </summary>
Public Class ListeDesPays

    ''' <summary>
    ''' Deletes the stored settings first so choices from earlier tests cannot leak into the new
    ''' Configuration.
    ''' </summary>
    Private Shared Function Reglages() As Configuration
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\VitesseLimite", False)
        Return New Configuration
    End Function

    <Fact>
    Public Sub UnPaysIncompletCedeSaPlaceEtUnFichierAbsentDonneLaFrance()
        Dim Fichier As String = Path.GetTempFileName()
        ' Builds Limite1 to Limite6 with limit i*20 and rain limit i*20-10; for example, i=4 gives
        ' Limite4=80,70.
        Dim Limites As String = String.Join(vbLf, Enumerable.Range(1, 6).Select(Function(i) "Limite" & i & "=" & (i * 20) & "," & (i * 20 - 10)))
        File.WriteAllText(Fichier, "[Court]" & vbLf & "Limite1=30,30" & vbLf & "Limite2=50,50" & vbLf & "[Espagne]" & vbLf & Limites & vbLf & "[Etats]" & vbLf & "Systeme=US" & vbLf & Limites & vbLf)
        Dim Conf As Configuration = Reglages()
        Dim Liste As New Pays
        Liste.Initialisation(Fichier, Conf)
        ' Court has only two limits, so it is not listed and Espagne takes the first slot.
        Assert.Equal("Espagne", Partie(Of Label)(Conf, "LabelPays0").Text)
        Assert.Equal("Etats", Partie(Of Label)(Conf, "LabelPays1").Text)
        Assert.Equal("", Partie(Of Label)(Conf, "LabelPays2").Text)
        ' With no Systeme line, a section counts as METRIQUE.
        Assert.Equal("METRIQUE", Liste.Systeme)
        ' GetLimitePluie looks up a limit given as text. Here 80 maps to 70, and 90, which is not
        ' one of Espagne's limits, gives 0.
        Assert.Equal("70", Liste.GetLimitePluie("80"))
        Assert.Equal("0", Liste.GetLimitePluie("90"))
        Assert.True(Liste.SetPays("Etats"))
        Assert.Equal("US", Liste.Systeme)
        ' The refused Court leaves Espagne, the first listed country, as the current one.
        Assert.False(Liste.SetPays("Court"))
        Assert.Equal("Espagne", Liste.NomPays)

        ' This second file has a blank first line, an unclosed header, a one-value Court, a
        ' comment line and sections with too few or no limits. Only Espagne and Etats get a label.
        File.WriteAllText(Fichier, vbLf & "[Ouvert" & vbLf & "[Espagne]" & vbLf & Limites & vbLf & vbLf & "[Court]" & vbLf & "Limite1=30" & vbLf & "[Etats]" & vbLf & "Systeme=US" & vbLf & Limites & vbLf & "commentaire" & vbLf & "[Bref]" & vbLf & "Lim" & vbLf & "[Dernier]")
        Conf = Reglages()
        Liste = New Pays
        Liste.Initialisation(Fichier, Conf)
        Assert.Equal({"Espagne", "Etats", ""}, Enumerable.Range(0, 3).Select(Function(i) Partie(Of Label)(Conf, "LabelPays" & i).Text))

        Conf = Reglages()
        Liste = New Pays
        ' With no file at all, France with its metric limits 30 to 130 is used.
        Liste.Initialisation(Path.Combine(Dossier, "Absent.ini"), Conf)
        Assert.Equal("France", Liste.NomPays)
        Assert.Equal("METRIQUE", Liste.Systeme)
        Assert.Equal("France", Partie(Of Label)(Conf, "LabelPays0").Text)
        Assert.Equal({30, 50, 70, 90, 110, 130}, Liste.Limite.Take(6))
        Assert.Equal("80", Liste.GetLimitePluie("90"))
        ' With a single country, Precedent stays on France.
        Liste.Precedent("France")
        Assert.Equal("France", Liste.NomPays)
    End Sub

    <Fact>
    Public Sub SuivantEtPrecedentBouclentEnSautantLesPaysNonCoches()
        Dim Conf As Configuration = Reglages()
        Dim Liste As New Pays
        Liste.Initialisation(Path.Combine(Dossier, "Pays.ini"), Conf)
        ' Ticks the box that, by the results below, holds Royaume-Uni. Italie stays unticked, so
        ' both directions skip it.
        Partie(Of CheckBox)(Conf, "CBPays2").Checked = True
        Liste.Suivant("France")
        Assert.Equal("Royaume-Uni", Liste.NomPays)
        ' The limits switch to Royaume-Uni's, 20 to 70.
        Assert.Equal({20, 30, 40, 50, 60, 70}, Liste.Limite.Take(6))
        Liste.Suivant("Royaume-Uni")
        Assert.Equal("France", Liste.NomPays)
        Liste.Precedent("France")
        Assert.Equal("Royaume-Uni", Liste.NomPays)
        Liste.Precedent("Royaume-Uni")
        Assert.Equal("France", Liste.NomPays)
    End Sub

End Class
