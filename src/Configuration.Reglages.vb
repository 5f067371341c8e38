' Manages the application's settings form: it loads settings from the VitesseLimite registry key
' at startup, shows them for editing, and writes them back when the form closes. Initialisation
' reads each value into the shared variables and the controls, and applies a default when a read
' fails. Configuration_Load copies those variables into the controls each time the form opens.
' Check boxes enable or disable their dependent controls, and file dialogs fill the sound, image
' and XML paths. The Valider and Annuler menus set QuitterSansSauver before closing, and
' Configuration_Closed saves only when that flag is False. AjoutePays and IsPaysChecked map
' country indexes 0 to 17 onto fixed check box and label pairs.
Imports System.Reflection
Imports System.Xml
Imports System.IO


Partial Public Class Configuration
    Inherits System.Windows.Forms.Form

    ' évènement bouton de sélection du son Depassement
    Private Sub ButtonSonDepassement_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonSonDepassement.Click
        ' Affichage du dialogue de choix du fichier son
        ' Cancelling, or an empty FileName, leaves the current path unchanged; the dialog is shared
        ' by the three sound buttons, so its FileName may hold another button's last choice.
        If OuvrirFichierSon.ShowDialog() = DialogResult.OK AndAlso Not OuvrirFichierSon.FileName = "" Then
            ' On met le chemin du fichier choisi dans la textbox
            TextBoxAlerteDep.Text = OuvrirFichierSon.FileName
        End If
    End Sub

    ' évènement bouton de sélection du son Excès
    Private Sub ButtonSonExces_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonSonExces.Click
        ' Affichage du dialogue de choix du fichier son
        If OuvrirFichierSon.ShowDialog() = DialogResult.OK AndAlso Not OuvrirFichierSon.FileName = "" Then
            ' On met le chemin du fichier choisi dans la textbox
            TextBoxAlerteExces.Text = OuvrirFichierSon.FileName
        End If
    End Sub

    ' évènement bouton de sélection du son PertePos
    Private Sub ButtonPertePos_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonPertePos.Click
        ' Affichage du dialogue de choix du fichier son
        If OuvrirFichierSon.ShowDialog() = DialogResult.OK AndAlso Not OuvrirFichierSon.FileName = "" Then
            ' On met le chemin du fichier choisi dans la textbox
            TextBoxPertePos.Text = OuvrirFichierSon.FileName
        End If
    End Sub

    ' évènement bouton de sélection de l'image de fond
    Private Sub ButtonImageFond_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonImageFond.Click
        ' Affichage du dialogue de choix du fichier image
        OuvrirImage.ShowDialog()
        ' Unlike the sound buttons, this handler ignores the dialog result: whatever FileName
        ' holds after the dialog closes is copied if it is not empty, whether or not the user
        ' confirmed.
        If Not OuvrirImage.FileName = "" Then
            ' On met le chemin de l'image choisie dans la textbox
            TextBoxImageFond.Text = OuvrirImage.FileName
        End If
    End Sub

    ' évènement bouton test Depassement
    Private Sub TestAlerteDep_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles TestAlerteDep.Click
        ' An empty path shows a message instead of playing a sound; any other text is passed to
        ' WCE_PlaySound exactly as typed, with no check here that the file exists.
        If TextBoxAlerteDep.Text = "" Then
            MessageBox.Show("Il faut choisir un son")
        Else
            WCE_PlaySound(TextBoxAlerteDep.Text, IntPtr.Zero, 0)
        End If
    End Sub

    ' évènement bouton test Excès
    Private Sub TestAlerteExces_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles TestAlerteExces.Click
        ' Same rule as the first test button, applied to the path in TextBoxAlerteExces.
        If TextBoxAlerteExces.Text = "" Then
            MessageBox.Show("Il faut choisir un son")
        Else
            WCE_PlaySound(TextBoxAlerteExces.Text, IntPtr.Zero, 0)
        End If
    End Sub

    ' évènement bouton test PertePos
    Private Sub TestPertePos_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles TestPertePos.Click
        ' Same rule again, for the path in TextBoxPertePos.
        If TextBoxPertePos.Text = "" Then
            MessageBox.Show("Il faut choisir un son")
        Else
            WCE_PlaySound(TextBoxPertePos.Text, IntPtr.Zero, 0)
        End If
    End Sub

    ' évènement bouton sélection fichier xml
    Private Sub ButtonXML_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles ButtonXML.Click
        ' Affichage du dialogue de choix du fichier xml
        OuvrirXML.ShowDialog()
        ' As with the background image, the dialog result is ignored, and any non-empty FileName
        ' replaces the XML path.
        If Not OuvrirXML.FileName = "" Then
            ' On met le chemin du fichier choisi dans la textbox
            TextBoxXML.Text = OuvrirXML.FileName
        End If
    End Sub

    ' évènement checkbox image de fond
    Private Sub CheckImageFond_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckImageFond.CheckStateChanged
        ' CheckStateChanged fires only when the state actually changes. Unchecking locks the
        ' custom-image controls but keeps their values, which Configuration_Closed still saves. In
        ' Initialisation, the ReadOnly state set later from ImageFondPerso overrides what this
        ' handler set.
        If CheckImageFond.Checked = True Then
            CheckImageFondPerso.Enabled = True
            ButtonImageFond.Enabled = True
            TextBoxImageFond.ReadOnly = False
        Else
            CheckImageFondPerso.Enabled = False
            ButtonImageFond.Enabled = False
            TextBoxImageFond.ReadOnly = True
        End If
    End Sub

    ' évènement checkbox point intérêt
    Private Sub CheckActivePOI_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckActivePOI.CheckStateChanged
        ' The POI controls are disabled but not cleared, so their values are still written back in
        ' Configuration_Closed even when POI is off.
        If CheckActivePOI.Checked = True Then
            CheckAdapterLimite.Enabled = True
            ComboAngle.Enabled = True
            TextBoxXML.Enabled = True
            ButtonXML.Enabled = True
        Else
            CheckAdapterLimite.Enabled = False
            ComboAngle.Enabled = False
            TextBoxXML.Enabled = False
            ButtonXML.Enabled = False
        End If
    End Sub


    ' évènement chargement de la page
    Private Sub Configuration_Load(ByVal sender As System.Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Runs every time the form loads and overwrites the controls from the shared variables, so
        ' edits abandoned with Annuler are gone the next time the form opens. A Port of -1 marks a
        ' port that was never stored and is shown as COM1.
        If Port = -1 Then
            ComboBoxChoixPort.Text = "COM1"
        Else
            ComboBoxChoixPort.Text = "COM" & Port.ToString
        End If
        ' PortName follows the combo text, e.g. "COM3", before the user changes anything.
        PortName = ComboBoxChoixPort.Text
        ComboBoxBaudsCom.Text = Debit.ToString
        ' Setting TrackBar.Value outside the bar's Minimum to Maximum range throws, so a stored
        ' Anticipation must fit the range set on the control.
        TrackBarAnticipation.Value = Anticipation
        TextBoxAlerteDep.Text = SonAlerte
        TextBoxAlerteExces.Text = SonExces
        TextBoxPertePos.Text = SonPertePos
        CheckAltitude.Checked = VoirAltitude
        NumBoxAlt.Value = CorrectionAltitude
        CheckHeure.Checked = VoirHeure
        CheckAutoCnx.Checked = AutoCnx
        CheckPleinEcran.Checked = PleinEcran
        CheckImageFond.Checked = ImageFond
        CheckImageFondPerso.Checked = ImageFondPerso
        TextBoxImageFond.Text = NomImageFondPerso
        ListeCouleurs.Text = CouleurTexte
        CheckActiveStats.Checked = StatsActive
        CheckStatsAuto.Checked = StatsAutoStart
        ' SelectedIndex also throws unless StatsSysteme is -1 or a valid index into the combo's
        ' items.
        ComboStatsSysteme.SelectedIndex = StatsSysteme
        CheckActivePOI.Checked = POIActif
        CheckAdapterLimite.Checked = POIAdapteLimite
        ComboAngle.Text = POIAngleDetection.ToString
        TextBoxXML.Text = POIXML

        ' Reapplies PaysChoisi to the country boxes each time the form loads.
        CochePays()
    End Sub

    ' évènement fermeture de la page
    Private Sub Configuration_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        ' Only Valider leaves QuitterSansSauver False, and Annuler sets it True so nothing is
        ' written. The flag keeps its value between openings, so a close by any other means
        ' follows the last menu choice.
        If Not QuitterSansSauver Then
            Dim Registre As VitesseLimite.Registry

            Registre = New Registry

            ' Strips the first three characters and parses the rest: "COM12" has length 5, Right
            ' gives "12" and Port becomes 12. A default "COM1" stores 1 instead of -1. Text that
            ' is not COM followed by digits makes Integer.Parse throw, and every write after this
            ' point is skipped.
            Port = Integer.Parse(Microsoft.VisualBasic.Right(ComboBoxChoixPort.Text, ComboBoxChoixPort.Text.Length - 3))
            PortName = ComboBoxChoixPort.Text
            ' Integer.Parse throws on non-numeric baud text, again before any registry value has
            ' been written.
            Debit = Integer.Parse(ComboBoxBaudsCom.Text)
            Anticipation = TrackBarAnticipation.Value
            SonAlerte = TextBoxAlerteDep.Text
            SonExces = TextBoxAlerteExces.Text
            SonPertePos = TextBoxPertePos.Text
            ' ModeTrace is kept in the shared variable only; nothing is written to the registry
            ' for it, and CheckTrace already updates it on each change.
            ModeTrace = CheckTrace.Checked

            ' VoirHeure, VoirAltitude and ImageFond store -1 when off, while the other flags store
            ' 0. Initialisation treats any successfully read value other than 1 as off for these
            ' three, so -1 reads back as off.
            If CheckHeure.Checked Then
                VoirHeure = True
                Registry.CreateValueDWORD("VitesseLimite", "VoirHeure", 1)
            Else
                VoirHeure = False
                Registry.CreateValueDWORD("VitesseLimite", "VoirHeure", -1)
            End If

            If CheckAutoCnx.Checked Then
                AutoCnx = True
                Registry.CreateValueDWORD("VitesseLimite", "AutoCnx", 1)
            Else
                AutoCnx = False
                Registry.CreateValueDWORD("VitesseLimite", "AutoCnx", 0)
            End If

            If CheckPleinEcran.Checked Then
                PleinEcran = True
                Registry.CreateValueDWORD("VitesseLimite", "PleinEcran", 1)
            Else
                PleinEcran = False
                Registry.CreateValueDWORD("VitesseLimite", "PleinEcran", 0)
            End If

            If CheckAltitude.Checked Then
                VoirAltitude = True
                Registry.CreateValueDWORD("VitesseLimite", "VoirAltitude", 1)
            Else
                VoirAltitude = False
                Registry.CreateValueDWORD("VitesseLimite", "VoirAltitude", -1)
            End If

            CorrectionAltitude = NumBoxAlt.Value
            Registry.CreateValueDWORD("VitesseLimite", "CorrectionAltitude", CorrectionAltitude)

            If CheckImageFond.Checked Then
                ImageFond = True
                Registry.CreateValueDWORD("VitesseLimite", "ImageFond", 1)
            Else
                ImageFond = False
                Registry.CreateValueDWORD("VitesseLimite", "ImageFond", -1)
            End If

            If CheckImageFondPerso.Checked Then
                ImageFondPerso = True
                Registry.CreateValueDWORD("VitesseLimite", "ImageFondPerso", 1)
            Else
                ImageFondPerso = False
                Registry.CreateValueDWORD("VitesseLimite", "ImageFondPerso", 0)
            End If
            ' The custom image name is saved even when the background image option is off, so it
            ' is still there when the option is turned back on.
            NomImageFondPerso = TextBoxImageFond.Text
            Registry.CreateValueString("VitesseLimite", "NomImageFondPerso", NomImageFondPerso)

            CouleurTexte = ListeCouleurs.Text
            Registry.CreateValueString("VitesseLimite", "CouleurTexte", CouleurTexte)

            If CheckActiveStats.Checked Then
                StatsActive = True
                Registry.CreateValueDWORD("VitesseLimite", "StatsActive", 1)
            Else
                StatsActive = False
                Registry.CreateValueDWORD("VitesseLimite", "StatsActive", 0)
            End If
            If CheckStatsAuto.Checked Then
                StatsAutoStart = True
                Registry.CreateValueDWORD("VitesseLimite", "StatsAutoStart", 1)
            Else
                StatsAutoStart = False
                Registry.CreateValueDWORD("VitesseLimite", "StatsAutoStart", 0)
            End If

            ' If the combo has no selection, SelectedIndex is -1, and that -1 is what gets stored.
            StatsSysteme = ComboStatsSysteme.SelectedIndex
            Registry.CreateValueDWORD("VitesseLimite", "StatsSysteme", StatsSysteme)

            If CheckActivePOI.Checked Then
                POIActif = True
                Registry.CreateValueDWORD("VitesseLimite", "POIActif", 1)
            Else
                POIActif = False
                Registry.CreateValueDWORD("VitesseLimite", "POIActif", 0)
            End If
            If CheckAdapterLimite.Checked Then
                POIAdapteLimite = True
                ' The registry name POILimiteAuto differs from the variable name; Initialisation
                ' reads the same POILimiteAuto name.
                Registry.CreateValueDWORD("VitesseLimite", "POILimiteAuto", 1)
            Else
                POIAdapteLimite = False
                Registry.CreateValueDWORD("VitesseLimite", "POILimiteAuto", 0)
            End If

            ' Integer.Parse throws if ComboAngle holds typed non-numeric text. The remaining
            ' writes (XML path, sounds, port, baud, anticipation, countries) would then not
            ' happen, although the values above are already stored.
            POIAngleDetection = Integer.Parse(ComboAngle.Text)
            Registry.CreateValueDWORD("VitesseLimite", "POIAngle", POIAngleDetection)

            POIXML = TextBoxXML.Text
            Registry.CreateValueString("VitesseLimite", "POIXML", POIXML)


            ' The sound paths, port, baud rate and anticipation are written only here, after both
            ' earlier parses have succeeded.
            Registry.CreateValueString("VitesseLimite", "SonAlerteDep", SonAlerte)
            Registry.CreateValueString("VitesseLimite", "SonExces", SonExces)
            Registry.CreateValueString("VitesseLimite", "SonPertePos", SonPertePos)

            Registry.CreateValueDWORD("VitesseLimite", "PortCom", Port)
            Registry.CreateValueDWORD("VitesseLimite", "BaudsCom", Debit)
            Registry.CreateValueDWORD("VitesseLimite", "Anticipation", Anticipation)

            Registry.CreateValueString("VitesseLimite", "Pays", PaysCoches())
        End If
    End Sub


    ' évènement valider des options
    Private Sub MenuValider_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles MenuValider.Click
        ' Configuration_Closed reads this flag, so it must be set before Close is called.
        QuitterSansSauver = False
        Me.Close()
    End Sub


    ' évènement annulation des options
    Private Sub MenuAnnuler_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles MenuAnnuler.Click
        QuitterSansSauver = True
        Me.Close()
    End Sub

    ' évènement checkbox Trace
    Private Sub CheckTrace_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckTrace.CheckStateChanged
        ' Takes effect at once, unlike the other options, so Annuler does not undo a change of
        ' trace mode.
        ModeTrace = CheckTrace.Checked
    End Sub

    ' évènement checkbox Active stats
    Private Sub CheckActiveStats_CheckStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckActiveStats.CheckStateChanged
        ' The stats sub-options are disabled but keep their values, which are still saved on
        ' close.
        If CheckActiveStats.Checked Then
            CheckStatsAuto.Enabled = True
            ComboStatsSysteme.Enabled = True
        Else
            CheckStatsAuto.Enabled = False
            ComboStatsSysteme.Enabled = False
        End If
    End Sub

    ' Fonction appelée au démarrage de l'application pour l'initialiser
    Public Sub Initialisation()
        ' Called at startup. For every read, the code treats a nonzero return from GetDWORDValue
        ' or GetStringValue as a failed read and applies a default. A zero return means the value
        ' arrived through the ByRef argument.
        Dim Registre As VitesseLimite.Registry
        Dim Chemin As String
        Dim RepVitLimite As String

        ' Default files sit next to the executing assembly: if it runs from folder D, the default
        ' alert sound is D\DepassementVitesse.wav.
        Chemin = Assembly.GetExecutingAssembly().Location
        RepVitLimite = Path.GetDirectoryName(Chemin)

        Registre = New Registry

        ' The key is created before any value under it is read or written.
        Registry.CreateKey("VitesseLimite")

        ' On a failed read, Port gets -1 as a marker and COM1 is shown. Configuration_Load uses
        ' the same marker.
        If Registry.GetDWORDValue("VitesseLimite", "PortCom", Port) Then
            Port = -1
            ComboBoxChoixPort.Text = "COM1"
        Else
            ComboBoxChoixPort.Text = "COM" & Port.ToString
        End If
        PortName = ComboBoxChoixPort.Text

        ' With no stored baud rate, 4800 is used for both the variable and the combo.
        If Registry.GetDWORDValue("VitesseLimite", "BaudsCom", Debit) Then
            Debit = 4800
            ComboBoxBaudsCom.Text = "4800"
        Else
            ComboBoxBaudsCom.Text = Debit.ToString
        End If

        ' A missing anticipation value becomes 0 on both the variable and the track bar.
        If Registry.GetDWORDValue("VitesseLimite", "Anticipation", Anticipation) Then
            Anticipation = 0
            TrackBarAnticipation.Value = 0
        Else
            TrackBarAnticipation.Value = Anticipation
        End If

        ' On a successful read, only SonAlerte is filled and the text box stays as it was.
        ' Configuration_Load copies SonAlerte into it later. On failure, both get the default
        ' path.
        If Registry.GetStringValue("VitesseLimite", "SonAlerteDep", SonAlerte) Then
            TextBoxAlerteDep.Text = RepVitLimite & "\DepassementVitesse.wav"
            SonAlerte = TextBoxAlerteDep.Text
        End If
        If Registry.GetStringValue("VitesseLimite", "SonExces", SonExces) Then
            TextBoxAlerteExces.Text = RepVitLimite & "\ExcesVitesse.wav"
            SonExces = TextBoxAlerteExces.Text
        End If
        If Registry.GetStringValue("VitesseLimite", "SonPertePos", SonPertePos) Then
            TextBoxPertePos.Text = RepVitLimite & "\PertePos.wav"
            SonPertePos = TextBoxPertePos.Text
        End If

        ' Valeur is reused for every DWORD read below. VB's Or evaluates both operands left to
        ' right, so each test reads Valeur just after the call that fills it.
        Dim Valeur As Integer

        ' Not applies to the whole comparison, so the test means "read failed or value is 1". A
        ' missing value turns the option on and writes 1; a stored -1 turns it off. The option is
        ' on by default.
        If Not Registry.GetDWORDValue("VitesseLimite", "VoirAltitude", Valeur) = 0 Or Valeur = 1 Then
            VoirAltitude = True
            CheckAltitude.Checked = True
            Registry.CreateValueDWORD("VitesseLimite", "VoirAltitude", 1)
        Else
            VoirAltitude = False
            CheckAltitude.Checked = False
        End If

        ' A failed read sets the correction to 0 and writes 0 back, so the value exists from then
        ' on.
        If Registry.GetDWORDValue("VitesseLimite", "CorrectionAltitude", Valeur) Then
            CorrectionAltitude = 0
            NumBoxAlt.Value = 0
            Registry.CreateValueDWORD("VitesseLimite", "CorrectionAltitude", 0)
        Else
            CorrectionAltitude = Valeur
            NumBoxAlt.Value = Valeur
        End If

        ' Same default-on rule as VoirAltitude: failure or 1 turns it on and rewrites 1.
        If Not Registry.GetDWORDValue("VitesseLimite", "VoirHeure", Valeur) = 0 Or Valeur = 1 Then
            VoirHeure = True
            CheckHeure.Checked = True
            Registry.CreateValueDWORD("VitesseLimite", "VoirHeure", 1)
        Else
            VoirHeure = False
            CheckHeure.Checked = False
        End If

        ' The reverse rule: failure or 0 turns AutoCnx off and writes 0. Any other value read
        ' successfully, e.g. 1, turns it on. The option is off by default.
        If Not Registry.GetDWORDValue("VitesseLimite", "AutoCnx", Valeur) = 0 Or Valeur = 0 Then
            AutoCnx = False
            CheckAutoCnx.Checked = False
            Registry.CreateValueDWORD("VitesseLimite", "AutoCnx", 0)
        Else
            AutoCnx = True
            CheckAutoCnx.Checked = True
        End If

        ' Same default-off rule for PleinEcran.
        If Not Registry.GetDWORDValue("VitesseLimite", "PleinEcran", Valeur) = 0 Or Valeur = 0 Then
            PleinEcran = False
            CheckPleinEcran.Checked = False
            Registry.CreateValueDWORD("VitesseLimite", "PleinEcran", 0)
        Else
            PleinEcran = True
            CheckPleinEcran.Checked = True
        End If

        ' Default-on rule. Setting CheckImageFond here fires its handler when the state changes,
        ' which adjusts the custom-image controls.
        If Not Registry.GetDWORDValue("VitesseLimite", "ImageFond", Valeur) = 0 Or Valeur = 1 Then
            ImageFond = True
            CheckImageFond.Checked = True
            Registry.CreateValueDWORD("VitesseLimite", "ImageFond", 1)
        Else
            ImageFond = False
            CheckImageFond.Checked = False
        End If

        ' Default-off rule. ReadOnly is set directly here, and because this runs after
        ' CheckImageFond was set, this line decides the final ReadOnly state of TextBoxImageFond.
        If Not Registry.GetDWORDValue("VitesseLimite", "ImageFondPerso", Valeur) = 0 Or Valeur = 0 Then
            ImageFondPerso = False
            CheckImageFondPerso.Checked = False
            TextBoxImageFond.ReadOnly = True
            Registry.CreateValueDWORD("VitesseLimite", "ImageFondPerso", 0)
        Else
            ImageFondPerso = True
            CheckImageFondPerso.Checked = True
            TextBoxImageFond.ReadOnly = False
        End If


        ' A missing custom image name becomes an empty string.
        If Registry.GetStringValue("VitesseLimite", "NomImageFondPerso", NomImageFondPerso) Then
            NomImageFondPerso = ""
        End If
        TextBoxImageFond.Text = NomImageFondPerso

        ' A missing colour falls back to entry 34 of Textes, and the result is shown in
        ' ListeCouleurs in both branches.
        If Registry.GetStringValue("VitesseLimite", "CouleurTexte", CouleurTexte) Then
            CouleurTexte = Textes(34)
            ListeCouleurs.Text = CouleurTexte
        Else
            ListeCouleurs.Text = CouleurTexte
        End If
        ' The return value is not tested, so CochePays runs with whatever PaysChoisi holds after
        ' the call.
        Registry.GetStringValue("VitesseLimite", "ChoixPays", PaysChoisi)
        CochePays()

        ' Default-on rule, but unlike VoirAltitude nothing is written back. The registry gets
        ' these values at the next saved close.
        If Not Registry.GetDWORDValue("VitesseLimite", "StatsActive", Valeur) = 0 Or Valeur = 1 Then
            CheckActiveStats.Checked = True
            StatsActive = True
        Else
            CheckActiveStats.Checked = False
            StatsActive = False
        End If
        If Not Registry.GetDWORDValue("VitesseLimite", "StatsAutoStart", Valeur) = 0 Or Valeur = 1 Then
            CheckStatsAuto.Checked = True
            StatsAutoStart = True
        Else
            CheckStatsAuto.Checked = False
            StatsAutoStart = False
        End If

        ' A failed read selects index 0. A stored index must be valid for ComboStatsSysteme, or
        ' SelectedIndex throws.
        If Registry.GetDWORDValue("VitesseLimite", "StatsSysteme", Valeur) Then
            ComboStatsSysteme.SelectedIndex = 0 ' Valeur par défaut
            StatsSysteme = 0
        Else
            ComboStatsSysteme.SelectedIndex = Valeur
            StatsSysteme = Valeur
        End If

        ' Default-on rule for POIActif, and again for POILimiteAuto below, with no write-back.
        If Not Registry.GetDWORDValue("VitesseLimite", "POIActif", Valeur) = 0 Or Valeur = 1 Then
            CheckActivePOI.Checked = True
            POIActif = True
        Else
            CheckActivePOI.Checked = False
            POIActif = False
        End If

        If Not Registry.GetDWORDValue("VitesseLimite", "POILimiteAuto", Valeur) = 0 Or Valeur = 1 Then
            CheckAdapterLimite.Checked = True
            POIAdapteLimite = True
        Else
            CheckAdapterLimite.Checked = False
            POIAdapteLimite = False
        End If

        ' The test is the other way round here: a return of 0 means success and the stored angle
        ' is used. Any failure gives 30.
        If Registry.GetDWORDValue("VitesseLimite", "POIAngle", Valeur) = 0 Then
            ComboAngle.Text = Valeur.ToString
            POIAngleDetection = Valeur
        Else
            ComboAngle.Text = "30" ' Valeur par défaut
            POIAngleDetection = 30
        End If

        ' VB passes the Text property ByRef by copying it in and writing the result back, so the
        ' read lands directly in the text box. A failed read or an empty path falls back to
        ' Radars.xml beside the executable.
        If Not Registry.GetStringValue("VitesseLimite", "POIXML", TextBoxXML.Text) = 0 Or TextBoxXML.Text = "" Then
            TextBoxXML.Text = RepVitLimite & "\Radars.xml"
        End If
        POIXML = TextBoxXML.Text

        ' The four radar sounds always come from the executable's folder; they are not read from
        ' the registry and cannot be edited on this form.
        SonRadar10 = RepVitLimite & "\Radar_10.wav"
        SonRadar30 = RepVitLimite & "\Radar_30.wav"
        SonRadarPossible10 = RepVitLimite & "\Radar_p_10.wav"
        SonRadarPossible30 = RepVitLimite & "\Radar_p_30.wav"

    End Sub

    ' Fonction d'ajout d'un pays pour la sélection
    Public Sub AjoutePays(ByVal NumPays As Integer, ByVal NomPays As String)
        ' Indexes 0 to 17 map to fixed box and label pairs, and any other index does nothing. Each
        ' call shows the pair and resets its box: box 0 checked, the others unchecked.
        Select Case NumPays
            Case 0
                CBPays0.Visible = True
                CBPays0.Checked = True
                LabelPays0.Visible = True
                LabelPays0.Text = NomPays
            Case 1
                CBPays1.Visible = True
                CBPays1.Checked = False
                LabelPays1.Visible = True
                LabelPays1.Text = NomPays
            Case 2
                CBPays2.Visible = True
                CBPays2.Checked = False
                LabelPays2.Visible = True
                LabelPays2.Text = NomPays
            Case 3
                CBPays3.Visible = True
                CBPays3.Checked = False
                LabelPays3.Visible = True
                LabelPays3.Text = NomPays
            Case 4
                CBPays4.Visible = True
                CBPays4.Checked = False
                LabelPays4.Visible = True
                LabelPays4.Text = NomPays
            Case 5
                CBPays5.Visible = True
                CBPays5.Checked = False
                LabelPays5.Visible = True
                LabelPays5.Text = NomPays
            Case 6
                CBPays6.Visible = True
                CBPays6.Checked = False
                LabelPays6.Visible = True
                LabelPays6.Text = NomPays
            Case 7
                CBPays7.Visible = True
                CBPays7.Checked = False
                LabelPays7.Visible = True
                LabelPays7.Text = NomPays
            Case 8
                CBPays8.Visible = True
                CBPays8.Checked = False
                LabelPays8.Visible = True
                LabelPays8.Text = NomPays
            Case 9
                CBPays9.Visible = True
                CBPays9.Checked = False
                LabelPays9.Visible = True
                LabelPays9.Text = NomPays
            Case 10
                CBPays10.Visible = True
                CBPays10.Checked = False
                LabelPays10.Visible = True
                LabelPays10.Text = NomPays
            Case 11
                CBPays11.Visible = True
                CBPays11.Checked = False
                LabelPays11.Visible = True
                LabelPays11.Text = NomPays
            Case 12
                CBPays12.Visible = True
                CBPays12.Checked = False
                LabelPays12.Visible = True
                LabelPays12.Text = NomPays
            Case 13
                CBPays13.Visible = True
                CBPays13.Checked = False
                LabelPays13.Visible = True
                LabelPays13.Text = NomPays
            Case 14
                CBPays14.Visible = True
                CBPays14.Checked = False
                LabelPays14.Visible = True
                LabelPays14.Text = NomPays
            Case 15
                CBPays15.Visible = True
                CBPays15.Checked = False
                LabelPays15.Visible = True
                LabelPays15.Text = NomPays
            Case 16
                CBPays16.Visible = True
                CBPays16.Checked = False
                LabelPays16.Visible = True
                LabelPays16.Text = NomPays
            Case 17
                CBPays17.Visible = True
                CBPays17.Checked = False
                LabelPays17.Visible = True
                LabelPays17.Text = NomPays
        End Select
    End Sub

    ''' <summary>
    ''' Returns the state of the box for a given index. An index outside 0 to 17 matches no case, so
    ''' the function ends without Return and yields False, the Boolean default.
    ''' </summary>
    Public Function IsPaysChecked(ByVal NumPays As Integer) As Boolean
        Select Case NumPays
            Case 0
                Return CBPays0.Checked
            Case 1
                Return CBPays1.Checked
            Case 2
                Return CBPays2.Checked
            Case 3
                Return CBPays3.Checked
            Case 4
                Return CBPays4.Checked
            Case 5
                Return CBPays5.Checked
            Case 6
                Return CBPays6.Checked
            Case 7
                Return CBPays7.Checked
            Case 8
                Return CBPays8.Checked
            Case 9
                Return CBPays9.Checked
            Case 10
                Return CBPays10.Checked
            Case 11
                Return CBPays11.Checked
            Case 12
                Return CBPays12.Checked
            Case 13
                Return CBPays13.Checked
            Case 14
                Return CBPays14.Checked
            Case 15
                Return CBPays15.Checked
            Case 16
                Return CBPays16.Checked
            Case 17
                Return CBPays17.Checked
        End Select
    End Function

End Class
