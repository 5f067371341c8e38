' Translates between the Configuration form's controls and their stored or localized text.
' PaysCoches turns the checked country boxes into one comma-separated string, and CochePays does
' the reverse: it reads the "Pays" registry value and ticks the box whose label matches each name,
' so both sides rely on the labels' text. Init_Langue fills captions, tab titles and list items
' from the Textes table by index. DonneCouleur maps the colour name in CouleurTexte back to a
' Color by comparing it with the same Textes entries that fill the colour list.
Imports Microsoft.WindowsCE.Forms
Imports System.Windows.Forms
Imports System.IO.Ports
Imports System.Xml

Partial Public Class Configuration
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Appends each checked box's label followed by a comma, in box order 0 to 17, so boxes 0 and 2
    ''' checked give "label0,label2," with a trailing comma.
    ''' </summary>
    Private Function PaysCoches() As String
        Dim Liste_des_Pays_Coches As String

        ' The string starts as Nothing; Visual Basic's + treats Nothing as empty in string
        ' concatenation, so the first append works without initialisation.
        If CBPays0.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays0.Text + ","
        If CBPays1.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays1.Text + ","
        If CBPays2.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays2.Text + ","
        If CBPays3.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays3.Text + ","
        If CBPays4.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays4.Text + ","
        If CBPays5.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays5.Text + ","
        If CBPays6.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays6.Text + ","
        If CBPays7.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays7.Text + ","
        If CBPays8.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays8.Text + ","
        If CBPays9.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays9.Text + ","
        If CBPays10.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays10.Text + ","
        If CBPays11.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays11.Text + ","
        If CBPays12.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays12.Text + ","
        If CBPays13.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays13.Text + ","
        If CBPays14.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays14.Text + ","
        If CBPays15.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays15.Text + ","
        If CBPays16.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays16.Text + ","
        If CBPays17.Checked Then Liste_des_Pays_Coches = Liste_des_Pays_Coches + LabelPays17.Text + ","

        ' With no box checked nothing is appended, and Nothing is returned rather than a string.
        Return Liste_des_Pays_Coches

    End Function

    ''' <summary>
    ''' Only ever sets boxes to checked; a box that is already checked stays checked even if its
    ''' name is not in the stored list.
    ''' </summary>
    Public Sub CochePays()
        Dim PaysCoche As String = Nothing
        Dim Registre As New Registry
        ' PaysCoche starts as Nothing, so the check below sees Nothing unless a value is read.
        Registry.GetStringValue("VitesseLimite", "Pays", PaysCoche)
        ' With no stored value every box is left as it is.
        If PaysCoche Is Nothing Then
            Exit Sub
        End If
        Dim ListPays As String()
        ListPays = Nothing
        ' Split also yields the piece after the trailing comma that PaysCoches writes; pieces that
        ' match no label are ignored.
        ListPays = PaysCoche.Split(",")
        Dim NomPays As String
        For Each NomPays In ListPays
            ' Select Case stops at the first label equal to the name, so if two labels had the
            ' same text only the lower-numbered box would be checked.
            Select Case NomPays
                Case LabelPays0.Text
                    CBPays0.Checked = True
                Case LabelPays1.Text
                    CBPays1.Checked = True
                Case LabelPays2.Text
                    CBPays2.Checked = True
                Case LabelPays3.Text
                    CBPays3.Checked = True
                Case LabelPays4.Text
                    CBPays4.Checked = True
                Case LabelPays5.Text
                    CBPays5.Checked = True
                Case LabelPays6.Text
                    CBPays6.Checked = True
                Case LabelPays7.Text
                    CBPays7.Checked = True
                Case LabelPays8.Text
                    CBPays8.Checked = True
                Case LabelPays9.Text
                    CBPays9.Checked = True
                Case LabelPays10.Text
                    CBPays10.Checked = True
                Case LabelPays11.Text
                    CBPays11.Checked = True
                Case LabelPays12.Text
                    CBPays12.Checked = True
                Case LabelPays13.Text
                    CBPays13.Checked = True
                Case LabelPays14.Text
                    CBPays14.Checked = True
                Case LabelPays15.Text
                    CBPays15.Checked = True
                Case LabelPays16.Text
                    CBPays16.Checked = True
                Case LabelPays17.Text
                    CBPays17.Checked = True
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Returns the Color for the name in CouleurTexte; the names are Textes(34) to Textes(42), the
    ''' same entries Init_Langue loads into ListeCouleurs, so the match follows the language in use.
    ''' </summary>
    Public Function DonneCouleur() As Color
        Dim Couleur As System.Drawing.Color
        Select Case CouleurTexte
            Case Textes(34)
                Return (Color.White)
            Case Textes(35)
                Return (Color.Blue)
            Case Textes(36)
                Return (Color.Gray)
            Case Textes(37)
                Return (Color.Yellow)
            Case Textes(38)
                Return (Color.Orange)
            Case Textes(39)
                Return (Color.Black)
            Case Textes(40)
                Return (Color.Red)
            Case Textes(41)
                Return (Color.Green)
            Case Textes(42)
                Return (Color.Purple)
            ' A name that matches none of the nine gives the default Color value, because Couleur
            ' is never assigned, so callers get Color.Empty.
            Case Else
                Return (Couleur)
        End Select
    End Function

    ''' <summary>
    ''' Sets every caption from Textes by a fixed index; the trailing comments name what each index
    ''' holds. Some indices are shared, such as 24 for all three sound-file buttons and 25 for all
    ''' three test buttons.
    ''' </summary>
    Private Sub Init_Langue()
        Dim i As Int32
        MenuValider.Text = Textes(0)        ' Valider
        MenuAnnuler.Text = Textes(1)        ' Annuler

        ' Onglet Configuration PC
        Me.TabControl1.TabPages.Item(0).Text = Textes(4)        ' Onglet Configuration PC
        Label5.Text = Textes(5)                                 ' Port
        Label6.Text = Textes(6)                                 ' BitsParSeconde
        Label7.Text = Textes(7)                                 ' Parite
        Label8.Text = Textes(8)                                 ' Terminaison
        Label9.Text = Textes(9)                                 ' BitsParMot
        Label10.Text = Textes(10)                               ' Indicatif
        Label11.Text = Textes(11)                               ' AdresseServeurGPS
        Label12.Text = Textes(12)                               ' PortIP
        Label13.Text = Textes(13)                               ' HeureUTC
        Label14.Text = Textes(14)                               ' TimeOut

        ' Onglet Alertes
        Me.TabControl1.TabPages.Item(1).Text = Textes(15)       ' Onglet alertes
        Label16.Text = Textes(16)                               ' Alerte Surplus
        Me.TabControl1.TabPages.Item(2).Text = Textes(19)       ' Onglet Avertissements
        Label20.Text = Textes(20)                               ' Criterie 1 : Surplus
        Label21.Text = Textes(21)                               ' Criterie 2 : Pluie
        Label22.Text = Textes(22)                               ' SesTDC
        Label23.Text = Textes(23)                               ' Criterie 3 : Perte Position
        ButtonSonDepassement.Text = Textes(24)                  ' Bouton choisir le fichier Wav
        ButtonSonExces.Text = Textes(24)
        ButtonPertePos.Text = Textes(24)
        TestAlerteDep.Text = Textes(25)
        TestAlerteExces.Text = Textes(25)
        TestPertePos.Text = Textes(25)

        ' Onglet Events
        Me.TabControl1.TabPages.Item(3).Text = Textes(28)
        Label29.Text = Textes(29)                               ' SourcePC
        Label30.Text = Textes(30)                               ' SourceSysteme
        Label31.Text = Textes(31)                               ' Couleur de fond
        ButtonImageFond.Text = Textes(32)                       ' Image de fond        
        Label33.Text = Textes(33)                               ' Couleurs / Couleurs avance
        ' Replaces items 0 to 8 of ListeCouleurs with Textes(34) to Textes(42); the list must
        ' already hold at least nine items, since assigning Items.Item(i) beyond the current count
        ' fails.
        For i = 0 To 8
            ListeCouleurs.Items.Item(i) = Textes(i + 34)
        Next

        ' Onglet Stats
        Me.TabControl1.TabPages.Item(4).Text = Textes(45)       ' Onglet Stats
        Label46.Text = Textes(46)                               ' Debut
        Label47.Text = Textes(47)                               ' Schema actif
        Label48.Text = Textes(48)                               ' Jour (groupé par)
        Label49.Text = Textes(49)                               ' Affichage
        ' The same replacement for the two entries of ComboStatsSysteme, taken from Textes(50) and
        ' Textes(51).
        For i = 0 To 1
            ComboStatsSysteme.Items.Item(i) = Textes(i + 50)
        Next

        ' Onglet GPX
        Me.TabControl1.TabPages.Item(5).Text = Textes(58)       ' Onglet GPX
        Label59.Text = Textes(59)                               ' Fichier XML
        Label60.Text = Textes(60)                               ' Longueur Nom de Fichier
        Label61.Text = Textes(61)                               ' Longueur Nom de Système
        Label62.Text = Textes(62)                               ' Longueur Descriptif
        Label63.Text = Textes(63)                               ' Longueur Commentaire
        ButtonXML.Text = Textes(64)                             ' Valeurs Par Defaut

    End Sub

End Class
