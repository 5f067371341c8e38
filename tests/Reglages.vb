''' <summary>
''' Tests the Configuration dialogue and its registry storage. Valider writes the values from the
''' tabs, while Annuler leaves the stored values unchanged. The sound test buttons either play or
''' warn. A fresh Configuration reads defaults when the key is gone, and reads saved values back
''' after a Valider.
''' </summary>
Public Class Reglages

    Private Shared Function Valeur(ByVal Nom As String) As Integer
        ' Lu starts at Integer.MinValue, so a value the read leaves untouched cannot be mistaken
        ' for a real setting.
        Dim Lu As Integer = Integer.MinValue
        Registry.GetDWORDValue("VitesseLimite", Nom, Lu)
        Return Lu
    End Function

    <Fact>
    Public Sub ValiderEnregistreLesOngletsAnnulerLesLaisseEtLesSonsSeTestent()
        Dim Fenetre As Principale = Demarre()
        Dim Menu As MenuItem = Partie(Of MenuItem)(Fenetre, "MenuConfiguration")
        Dim Sonne As String = Nothing
        Dim Vide As String = Nothing
        Dialogue(AddressOf Menu.PerformClick,
                 Sub(Dialogue)
                     Dim Onglets As TabControl = Partie(Of TabControl)(Dialogue, "TabControl1")
                     Assert.Equal(6, Onglets.TabPages.Count)
                     Assert.Equal("USA", Partie(Of Label)(Dialogue, "LabelPays3").Text)
                     ' Selects the third tab before pressing its buttons.
                     Onglets.SelectedIndex = 2
                     Sonne = Sons(AddressOf Partie(Of Button)(Dialogue, "TestAlerteDep").PerformClick)
                     ' With the loss-of-position sound left empty, its test button shows a warning
                     ' instead of playing.
                     Partie(Of TextBox)(Dialogue, "TextBoxPertePos").Text = ""
                     Vide = Message(AddressOf Partie(Of Button)(Dialogue, "TestPertePos").PerformClick)
                     ' COM3 is stored as the number 3.
                     Partie(Of ComboBox)(Dialogue, "ComboBoxChoixPort").Text = "COM3"
                     Partie(Of CheckBox)(Dialogue, "CheckAutoCnx").Checked = True
                     Partie(Of TrackBar)(Dialogue, "TrackBarAnticipation").Value = 3
                     ' Ticking CBPays1 adds Italie, so the stored list begins "France,Italie,".
                     Partie(Of CheckBox)(Dialogue, "CBPays1").Checked = True
                     Partie(Of MenuItem)(Dialogue, "MenuValider").PerformClick()
                 End Sub)
        Assert.Contains("DepassementVitesse.wav", Sonne)
        Assert.Equal("Il faut choisir un son", Vide)
        Assert.Equal(3, Valeur("PortCom"))
        Assert.Equal(1, Valeur("AutoCnx"))
        Assert.Equal(3, Valeur("Anticipation"))
        Dim Pays As String = Nothing
        Registry.GetStringValue("VitesseLimite", "Pays", Pays)
        Assert.StartsWith("France,Italie,", Pays)

        Dialogue(AddressOf Menu.PerformClick,
                 Sub(Dialogue)
                     Partie(Of TrackBar)(Dialogue, "TrackBarAnticipation").Value = 5
                     Partie(Of MenuItem)(Dialogue, "MenuAnnuler").PerformClick()
                 End Sub)
        ' Annuler left the earlier 3 in place.
        Assert.Equal(3, Valeur("Anticipation"))
        Dim Recu As NMEA = Partie(Of NMEA)(Fenetre, "GPS")
        Recu.EtatGPS = 1
        Recu.Vitesse = 88
        ' The window already uses the anticipation 3 from Valider: 88 against the 90 limit gives
        ' orange.
        Tic(Fenetre, "MajEtControle")
        Assert.Equal(Color.Orange.ToArgb(), Fond(Fenetre).ToArgb())
        Ferme(Fenetre)
    End Sub

    <Fact>
    Public Sub LesReglagesAbsentsPrennentLeurDefautEtLesEnregistresReviennent()
        ' Removes every stored setting so each property below shows its default.
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\VitesseLimite", False)
        Dim Conf As New Configuration
        Conf.Initialisation()
        ' The defaults are: port -1 (none), 4800 baud, altitude shown, no auto-connect, statistics
        ' on, a 30° detection angle, and Radars.xml in the data folder. Backslashes are turned
        ' into slashes before the path is compared.
        Assert.Equal(-1, Conf.Port)
        Assert.Equal(4800, Conf.Debit)
        Assert.True(Conf.VoirAltitude)
        Assert.False(Conf.AutoCnx)
        Assert.True(Conf.StatsActive)
        Assert.Equal(30, Conf.POIAngleDetection)
        Assert.Equal(Path.Combine(Dossier, "Radars.xml"), Conf.POIXML.Replace("\", "/"))

        Dialogue(AddressOf Conf.ShowDialog,
                 Sub(Dialogue)
                     Partie(Of CheckBox)(Dialogue, "CheckAltitude").Checked = False
                     Partie(Of ComboBox)(Dialogue, "ComboAngle").Text = "45"
                     Partie(Of NumericUpDown)(Dialogue, "NumBoxAlt").Value = -20
                     Partie(Of ComboBox)(Dialogue, "ComboStatsSysteme").SelectedIndex = 1
                     Partie(Of MenuItem)(Dialogue, "MenuValider").PerformClick()
                 End Sub)
        Dim Relue As New Configuration
        Relue.Initialisation()
        ' Port comes back as 1 after Valider, not the -1 default, even though no port was picked
        ' here.
        Assert.Equal(1, Relue.Port)
        Assert.False(Relue.VoirAltitude)
        Assert.Equal(45, Relue.POIAngleDetection)
        Assert.Equal(-20, Relue.CorrectionAltitude)
        Assert.Equal(1, Relue.StatsSysteme)

        ' Pays is stored as a list of ticked names, each followed by a comma.
        Registry.CreateValueString("VitesseLimite", "Pays", "France,USA,")
        For Each Nom As String In {"France", "Italie", "Royaume-Uni", "USA"}
            Relue.AjoutePays(Array.IndexOf({"France", "Italie", "Royaume-Uni", "USA"}, Nom), Nom)
        Next
        ' CochePays ticks the boxes of the added countries whose names appear in that list, here
        ' France and USA.
        Relue.CochePays()
        Assert.Equal({True, False, False, True}, Enumerable.Range(0, 4).Select(AddressOf Relue.IsPaysChecked))
    End Sub

End Class
