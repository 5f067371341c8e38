''' <summary>
''' Drives the main window end to end. It turns on the trace through the configuration dialog, then
''' feeds a receiver a valid position, a malformed RMC sentence and another position. It checks that
''' both the trace box and the log file record the invalid-frame marker.
''' </summary>
Public Class Trace

    <Fact>
    Public Sub LaTraceMontreLesTramesEtSEnregistreDansLaLog()
        Dim Fenetre As Principale = Demarre("PortCom=3")
        Dialogue(AddressOf Partie(Of MenuItem)(Fenetre, "MenuConfiguration").PerformClick,
                 Sub(Dialogue)
                     Partie(Of CheckBox)(Dialogue, "CheckTrace").Checked = True
                     Partie(Of MenuItem)(Dialogue, "MenuValider").PerformClick()
                 End Sub)
        Dim Boite As TextBox = Partie(Of TextBox)(Fenetre, "TextTrace")
        Assert.True(Boite.Visible)
        Using Recepteur As New Recepteur(Fenetre)
            Recepteur.Envoie(Position(48.85, 2.35) & "$GPRMC,faux*00" & vbCrLf & Position(48.85, 2.35))
            ' Waiting for the marker right after the bad sentence makes sure the trace has handled
            ' the stream before the receiver is disposed.
            Attend(Function() Boite.Text.Contains("$GPRMC,faux*00" & vbCrLf & "-- Trame invalide --"))
        End Using
        Assert.StartsWith("Port Com : COM3", Boite.Text)
        Assert.Contains("$GPRMC,faux*00" & vbCrLf & "-- Trame invalide --", Boite.Text)

        Assert.Contains("'VitesseLimite_log.txt'", Message(AddressOf Partie(Of Button)(Fenetre, "ButtonLog").PerformClick))
        Dim Log As String = File.ReadAllText(Path.Combine(Dossier, "VitesseLimite_log.txt"))
        Assert.Contains("-- Trame invalide --", Log)
        Assert.Contains("$GPGGA,", Log)
        Ferme(Fenetre)
    End Sub

End Class
