Imports VitesseLimite.ClassDonnees
Imports Microsoft.WindowsCE.Forms

Partial Public Class Configuration
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.Général = New System.Windows.Forms.TabPage
        Me.NumBoxAlt = New System.Windows.Forms.NumericUpDown
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.CheckPleinEcran = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.CheckAutoCnx = New System.Windows.Forms.CheckBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.CheckAltitude = New System.Windows.Forms.CheckBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.CheckHeure = New System.Windows.Forms.CheckBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.CheckTrace = New System.Windows.Forms.CheckBox
        Me.AnnonceUnite = New System.Windows.Forms.Label
        Me.Annonce0 = New System.Windows.Forms.Label
        Me.Annonce1 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.TrackBarAnticipation = New System.Windows.Forms.TrackBar
        Me.ComboBoxBaudsCom = New System.Windows.Forms.ComboBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.ComboBoxChoixPort = New System.Windows.Forms.ComboBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Pays = New System.Windows.Forms.TabPage
        Me.LabelPays17 = New System.Windows.Forms.Label
        Me.CBPays17 = New System.Windows.Forms.CheckBox
        Me.LabelPays16 = New System.Windows.Forms.Label
        Me.CBPays16 = New System.Windows.Forms.CheckBox
        Me.LabelPays8 = New System.Windows.Forms.Label
        Me.CBPays8 = New System.Windows.Forms.CheckBox
        Me.LabelPays7 = New System.Windows.Forms.Label
        Me.CBPays7 = New System.Windows.Forms.CheckBox
        Me.LabelPays15 = New System.Windows.Forms.Label
        Me.CBPays15 = New System.Windows.Forms.CheckBox
        Me.LabelPays14 = New System.Windows.Forms.Label
        Me.CBPays14 = New System.Windows.Forms.CheckBox
        Me.LabelPays13 = New System.Windows.Forms.Label
        Me.CBPays13 = New System.Windows.Forms.CheckBox
        Me.LabelPays12 = New System.Windows.Forms.Label
        Me.CBPays12 = New System.Windows.Forms.CheckBox
        Me.LabelPays11 = New System.Windows.Forms.Label
        Me.CBPays11 = New System.Windows.Forms.CheckBox
        Me.LabelPays10 = New System.Windows.Forms.Label
        Me.CBPays10 = New System.Windows.Forms.CheckBox
        Me.LabelPays6 = New System.Windows.Forms.Label
        Me.CBPays6 = New System.Windows.Forms.CheckBox
        Me.LabelPays5 = New System.Windows.Forms.Label
        Me.CBPays5 = New System.Windows.Forms.CheckBox
        Me.LabelPays4 = New System.Windows.Forms.Label
        Me.CBPays4 = New System.Windows.Forms.CheckBox
        Me.LabelPays3 = New System.Windows.Forms.Label
        Me.CBPays3 = New System.Windows.Forms.CheckBox
        Me.LabelPays2 = New System.Windows.Forms.Label
        Me.CBPays2 = New System.Windows.Forms.CheckBox
        Me.LabelPays1 = New System.Windows.Forms.Label
        Me.CBPays1 = New System.Windows.Forms.CheckBox
        Me.LabelPays9 = New System.Windows.Forms.Label
        Me.CBPays9 = New System.Windows.Forms.CheckBox
        Me.LabelPays0 = New System.Windows.Forms.Label
        Me.CBPays0 = New System.Windows.Forms.CheckBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.Son = New System.Windows.Forms.TabPage
        Me.TestAlerteExces = New System.Windows.Forms.Button
        Me.ButtonSonExces = New System.Windows.Forms.Button
        Me.TextBoxAlerteExces = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.TestPertePos = New System.Windows.Forms.Button
        Me.TestAlerteDep = New System.Windows.Forms.Button
        Me.ButtonPertePos = New System.Windows.Forms.Button
        Me.TextBoxPertePos = New System.Windows.Forms.TextBox
        Me.ButtonSonDepassement = New System.Windows.Forms.Button
        Me.TextBoxAlerteDep = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Ecran = New System.Windows.Forms.TabPage
        Me.ListeCouleurs = New System.Windows.Forms.ComboBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.ButtonImageFond = New System.Windows.Forms.Button
        Me.TextBoxImageFond = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.CheckImageFondPerso = New System.Windows.Forms.CheckBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.CheckImageFond = New System.Windows.Forms.CheckBox
        Me.Stats = New System.Windows.Forms.TabPage
        Me.CheckStatsAuto = New System.Windows.Forms.CheckBox
        Me.Label48 = New System.Windows.Forms.Label
        Me.ComboStatsSysteme = New System.Windows.Forms.ComboBox
        Me.Label49 = New System.Windows.Forms.Label
        Me.CheckActiveStats = New System.Windows.Forms.CheckBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.POI = New System.Windows.Forms.TabPage
        Me.CheckAdapterLimite = New System.Windows.Forms.CheckBox
        Me.Label61 = New System.Windows.Forms.Label
        Me.ComboAngle = New System.Windows.Forms.ComboBox
        Me.Label62 = New System.Windows.Forms.Label
        Me.ButtonXML = New System.Windows.Forms.Button
        Me.TextBoxXML = New System.Windows.Forms.TextBox
        Me.Label63 = New System.Windows.Forms.Label
        Me.CheckActivePOI = New System.Windows.Forms.CheckBox
        Me.Label60 = New System.Windows.Forms.Label
        Me.Label59 = New System.Windows.Forms.Label
        Me.OuvrirFichierSon = New System.Windows.Forms.OpenFileDialog
        Me.MenuConfiguration = New System.Windows.Forms.MainMenu
        Me.MenuValider = New System.Windows.Forms.MenuItem
        Me.MenuAnnuler = New System.Windows.Forms.MenuItem
        Me.OuvrirImage = New System.Windows.Forms.OpenFileDialog
        Me.OuvrirXML = New System.Windows.Forms.OpenFileDialog
        Me.TabControl1.Controls.Add(Me.Général)
        Me.TabControl1.Controls.Add(Me.Pays)
        Me.TabControl1.Controls.Add(Me.Son)
        Me.TabControl1.Controls.Add(Me.Ecran)
        Me.TabControl1.Controls.Add(Me.Stats)
        Me.TabControl1.Controls.Add(Me.POI)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(240, 272)
        '
        'Général
        '
        Me.Général.Controls.Add(Me.NumBoxAlt)
        Me.Général.Controls.Add(Me.Label14)
        Me.Général.Controls.Add(Me.Label13)
        Me.Général.Controls.Add(Me.CheckPleinEcran)
        Me.Général.Controls.Add(Me.Label8)
        Me.Général.Controls.Add(Me.CheckAutoCnx)
        Me.Général.Controls.Add(Me.Label11)
        Me.Général.Controls.Add(Me.CheckAltitude)
        Me.Général.Controls.Add(Me.Label10)
        Me.Général.Controls.Add(Me.CheckHeure)
        Me.Général.Controls.Add(Me.Label12)
        Me.Général.Controls.Add(Me.CheckTrace)
        Me.Général.Controls.Add(Me.AnnonceUnite)
        Me.Général.Controls.Add(Me.Annonce0)
        Me.Général.Controls.Add(Me.Annonce1)
        Me.Général.Controls.Add(Me.Label9)
        Me.Général.Controls.Add(Me.TrackBarAnticipation)
        Me.Général.Controls.Add(Me.ComboBoxBaudsCom)
        Me.Général.Controls.Add(Me.Label7)
        Me.Général.Controls.Add(Me.ComboBoxChoixPort)
        Me.Général.Controls.Add(Me.Label6)
        Me.Général.Controls.Add(Me.Label5)
        Me.Général.Location = New System.Drawing.Point(4, 4)
        Me.Général.Size = New System.Drawing.Size(232, 246)
        Me.Général.Text = "Général"
        '
        'NumBoxAlt
        '
        Me.NumBoxAlt.Location = New System.Drawing.Point(160, 224)
        Me.NumBoxAlt.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.NumBoxAlt.ReadOnly = True
        Me.NumBoxAlt.Size = New System.Drawing.Size(56, 20)
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 226)
        Me.Label14.Size = New System.Drawing.Size(144, 16)
        Me.Label14.Text = "Correction altitude"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(32, 104)
        Me.Label13.Size = New System.Drawing.Size(192, 16)
        Me.Label13.Text = "Démarrer en plein écran"
        '
        'CheckPleinEcran
        '
        Me.CheckPleinEcran.Location = New System.Drawing.Point(8, 104)
        Me.CheckPleinEcran.Size = New System.Drawing.Size(16, 16)
        Me.CheckPleinEcran.Text = "CheckBox1"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(32, 88)
        Me.Label8.Size = New System.Drawing.Size(192, 16)
        Me.Label8.Text = "Se connecter au démarrage"
        '
        'CheckAutoCnx
        '
        Me.CheckAutoCnx.Location = New System.Drawing.Point(8, 88)
        Me.CheckAutoCnx.Size = New System.Drawing.Size(16, 16)
        Me.CheckAutoCnx.Text = "CheckBox1"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(24, 208)
        Me.Label11.Size = New System.Drawing.Size(104, 16)
        Me.Label11.Text = "Voir l'altitude"
        '
        'CheckAltitude
        '
        Me.CheckAltitude.Location = New System.Drawing.Point(8, 208)
        Me.CheckAltitude.Size = New System.Drawing.Size(16, 16)
        Me.CheckAltitude.Text = "CheckAltitude"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(24, 192)
        Me.Label10.Size = New System.Drawing.Size(104, 16)
        Me.Label10.Text = "Voir l'heure"
        '
        'CheckHeure
        '
        Me.CheckHeure.Location = New System.Drawing.Point(8, 192)
        Me.CheckHeure.Size = New System.Drawing.Size(16, 16)
        Me.CheckHeure.Text = "CheckHeure"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(144, 192)
        Me.Label12.Size = New System.Drawing.Size(88, 16)
        Me.Label12.Text = "Voir la trace"
        '
        'CheckTrace
        '
        Me.CheckTrace.Location = New System.Drawing.Point(128, 192)
        Me.CheckTrace.Size = New System.Drawing.Size(16, 16)
        Me.CheckTrace.Text = "CheckTrace"
        '
        'AnnonceUnite
        '
        Me.AnnonceUnite.Location = New System.Drawing.Point(104, 172)
        Me.AnnonceUnite.Size = New System.Drawing.Size(30, 16)
        Me.AnnonceUnite.Text = "km/h"
        Me.AnnonceUnite.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Annonce0
        '
        Me.Annonce0.Location = New System.Drawing.Point(36, 172)
        Me.Annonce0.Size = New System.Drawing.Size(16, 16)
        Me.Annonce0.Text = "0"
        Me.Annonce0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Annonce1
        '
        Me.Annonce1.Location = New System.Drawing.Point(186, 172)
        Me.Annonce1.Size = New System.Drawing.Size(16, 16)
        Me.Annonce1.Text = "5"
        Me.Annonce1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(32, 124)
        Me.Label9.Size = New System.Drawing.Size(176, 16)
        Me.Label9.Text = "Anticiper l'annonce de"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'TrackBarAnticipation
        '
        Me.TrackBarAnticipation.Location = New System.Drawing.Point(32, 140)
        Me.TrackBarAnticipation.Maximum = 5
        Me.TrackBarAnticipation.Size = New System.Drawing.Size(176, 45)
        '
        'ComboBoxBaudsCom
        '
        Me.ComboBoxBaudsCom.Items.Add("4800")
        Me.ComboBoxBaudsCom.Items.Add("9600")
        Me.ComboBoxBaudsCom.Items.Add("19200")
        Me.ComboBoxBaudsCom.Items.Add("38400")
        Me.ComboBoxBaudsCom.Items.Add("57600")
        Me.ComboBoxBaudsCom.Location = New System.Drawing.Point(112, 62)
        Me.ComboBoxBaudsCom.Size = New System.Drawing.Size(56, 21)
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 64)
        Me.Label7.Size = New System.Drawing.Size(96, 16)
        Me.Label7.Text = "Débit"
        '
        'ComboBoxChoixPort
        '
        Me.ComboBoxChoixPort.Items.Add("COM1")
        Me.ComboBoxChoixPort.Items.Add("COM2")
        Me.ComboBoxChoixPort.Items.Add("COM3")
        Me.ComboBoxChoixPort.Items.Add("COM4")
        Me.ComboBoxChoixPort.Items.Add("COM5")
        Me.ComboBoxChoixPort.Items.Add("COM6")
        Me.ComboBoxChoixPort.Items.Add("COM7")
        Me.ComboBoxChoixPort.Items.Add("COM8")
        Me.ComboBoxChoixPort.Items.Add("COM9")
        Me.ComboBoxChoixPort.Items.Add("COM10")
        Me.ComboBoxChoixPort.Items.Add("COM11")
        Me.ComboBoxChoixPort.Items.Add("COM12")
        Me.ComboBoxChoixPort.Items.Add("COM13")
        Me.ComboBoxChoixPort.Items.Add("COM14")
        Me.ComboBoxChoixPort.Items.Add("COM15")
        Me.ComboBoxChoixPort.Location = New System.Drawing.Point(112, 38)
        Me.ComboBoxChoixPort.Size = New System.Drawing.Size(56, 21)
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 40)
        Me.Label6.Size = New System.Drawing.Size(96, 16)
        Me.Label6.Text = "Choix du port"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(0, 8)
        Me.Label5.Size = New System.Drawing.Size(240, 24)
        Me.Label5.Text = "Configuration"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Pays
        '
        Me.Pays.Controls.Add(Me.LabelPays17)
        Me.Pays.Controls.Add(Me.CBPays17)
        Me.Pays.Controls.Add(Me.LabelPays16)
        Me.Pays.Controls.Add(Me.CBPays16)
        Me.Pays.Controls.Add(Me.LabelPays8)
        Me.Pays.Controls.Add(Me.CBPays8)
        Me.Pays.Controls.Add(Me.LabelPays7)
        Me.Pays.Controls.Add(Me.CBPays7)
        Me.Pays.Controls.Add(Me.LabelPays15)
        Me.Pays.Controls.Add(Me.CBPays15)
        Me.Pays.Controls.Add(Me.LabelPays14)
        Me.Pays.Controls.Add(Me.CBPays14)
        Me.Pays.Controls.Add(Me.LabelPays13)
        Me.Pays.Controls.Add(Me.CBPays13)
        Me.Pays.Controls.Add(Me.LabelPays12)
        Me.Pays.Controls.Add(Me.CBPays12)
        Me.Pays.Controls.Add(Me.LabelPays11)
        Me.Pays.Controls.Add(Me.CBPays11)
        Me.Pays.Controls.Add(Me.LabelPays10)
        Me.Pays.Controls.Add(Me.CBPays10)
        Me.Pays.Controls.Add(Me.LabelPays6)
        Me.Pays.Controls.Add(Me.CBPays6)
        Me.Pays.Controls.Add(Me.LabelPays5)
        Me.Pays.Controls.Add(Me.CBPays5)
        Me.Pays.Controls.Add(Me.LabelPays4)
        Me.Pays.Controls.Add(Me.CBPays4)
        Me.Pays.Controls.Add(Me.LabelPays3)
        Me.Pays.Controls.Add(Me.CBPays3)
        Me.Pays.Controls.Add(Me.LabelPays2)
        Me.Pays.Controls.Add(Me.CBPays2)
        Me.Pays.Controls.Add(Me.LabelPays1)
        Me.Pays.Controls.Add(Me.CBPays1)
        Me.Pays.Controls.Add(Me.LabelPays9)
        Me.Pays.Controls.Add(Me.CBPays9)
        Me.Pays.Controls.Add(Me.LabelPays0)
        Me.Pays.Controls.Add(Me.CBPays0)
        Me.Pays.Controls.Add(Me.Label16)
        Me.Pays.Location = New System.Drawing.Point(4, 4)
        Me.Pays.Size = New System.Drawing.Size(232, 246)
        Me.Pays.Text = "Pays"
        '
        'LabelPays17
        '
        Me.LabelPays17.Location = New System.Drawing.Point(160, 232)
        Me.LabelPays17.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays17.Visible = False
        '
        'CBPays17
        '
        Me.CBPays17.Location = New System.Drawing.Point(136, 232)
        Me.CBPays17.Size = New System.Drawing.Size(16, 16)
        Me.CBPays17.Text = "CheckBox5"
        Me.CBPays17.Visible = False
        '
        'LabelPays16
        '
        Me.LabelPays16.Location = New System.Drawing.Point(160, 208)
        Me.LabelPays16.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays16.Visible = False
        '
        'CBPays16
        '
        Me.CBPays16.Location = New System.Drawing.Point(136, 208)
        Me.CBPays16.Size = New System.Drawing.Size(16, 16)
        Me.CBPays16.Text = "CheckBox4"
        Me.CBPays16.Visible = False
        '
        'LabelPays8
        '
        Me.LabelPays8.Location = New System.Drawing.Point(40, 232)
        Me.LabelPays8.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays8.Visible = False
        '
        'CBPays8
        '
        Me.CBPays8.Location = New System.Drawing.Point(16, 232)
        Me.CBPays8.Size = New System.Drawing.Size(16, 16)
        Me.CBPays8.Text = "CheckBox8"
        Me.CBPays8.Visible = False
        '
        'LabelPays7
        '
        Me.LabelPays7.Location = New System.Drawing.Point(40, 208)
        Me.LabelPays7.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays7.Visible = False
        '
        'CBPays7
        '
        Me.CBPays7.Location = New System.Drawing.Point(16, 208)
        Me.CBPays7.Size = New System.Drawing.Size(16, 16)
        Me.CBPays7.Text = "CheckBox8"
        Me.CBPays7.Visible = False
        '
        'LabelPays15
        '
        Me.LabelPays15.Location = New System.Drawing.Point(160, 184)
        Me.LabelPays15.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays15.Visible = False
        '
        'CBPays15
        '
        Me.CBPays15.Location = New System.Drawing.Point(136, 184)
        Me.CBPays15.Size = New System.Drawing.Size(16, 16)
        Me.CBPays15.Text = "CheckBox14"
        Me.CBPays15.Visible = False
        '
        'LabelPays14
        '
        Me.LabelPays14.Location = New System.Drawing.Point(160, 160)
        Me.LabelPays14.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays14.Visible = False
        '
        'CBPays14
        '
        Me.CBPays14.Location = New System.Drawing.Point(136, 160)
        Me.CBPays14.Size = New System.Drawing.Size(16, 16)
        Me.CBPays14.Text = "CheckBox13"
        Me.CBPays14.Visible = False
        '
        'LabelPays13
        '
        Me.LabelPays13.Location = New System.Drawing.Point(160, 136)
        Me.LabelPays13.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays13.Visible = False
        '
        'CBPays13
        '
        Me.CBPays13.Location = New System.Drawing.Point(136, 136)
        Me.CBPays13.Size = New System.Drawing.Size(16, 16)
        Me.CBPays13.Text = "CheckBox12"
        Me.CBPays13.Visible = False
        '
        'LabelPays12
        '
        Me.LabelPays12.Location = New System.Drawing.Point(160, 112)
        Me.LabelPays12.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays12.Visible = False
        '
        'CBPays12
        '
        Me.CBPays12.Location = New System.Drawing.Point(136, 112)
        Me.CBPays12.Size = New System.Drawing.Size(16, 16)
        Me.CBPays12.Text = "CheckBox11"
        Me.CBPays12.Visible = False
        '
        'LabelPays11
        '
        Me.LabelPays11.Location = New System.Drawing.Point(160, 88)
        Me.LabelPays11.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays11.Visible = False
        '
        'CBPays11
        '
        Me.CBPays11.Location = New System.Drawing.Point(136, 88)
        Me.CBPays11.Size = New System.Drawing.Size(16, 16)
        Me.CBPays11.Text = "CheckBox10"
        Me.CBPays11.Visible = False
        '
        'LabelPays10
        '
        Me.LabelPays10.Location = New System.Drawing.Point(160, 64)
        Me.LabelPays10.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays10.Visible = False
        '
        'CBPays10
        '
        Me.CBPays10.Location = New System.Drawing.Point(136, 64)
        Me.CBPays10.Size = New System.Drawing.Size(16, 16)
        Me.CBPays10.Text = "CheckBox9"
        Me.CBPays10.Visible = False
        '
        'LabelPays6
        '
        Me.LabelPays6.Location = New System.Drawing.Point(40, 184)
        Me.LabelPays6.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays6.Visible = False
        '
        'CBPays6
        '
        Me.CBPays6.Location = New System.Drawing.Point(16, 184)
        Me.CBPays6.Size = New System.Drawing.Size(16, 16)
        Me.CBPays6.Text = "CheckBox8"
        Me.CBPays6.Visible = False
        '
        'LabelPays5
        '
        Me.LabelPays5.Location = New System.Drawing.Point(40, 160)
        Me.LabelPays5.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays5.Visible = False
        '
        'CBPays5
        '
        Me.CBPays5.Location = New System.Drawing.Point(16, 160)
        Me.CBPays5.Size = New System.Drawing.Size(16, 16)
        Me.CBPays5.Text = "CheckBox7"
        Me.CBPays5.Visible = False
        '
        'LabelPays4
        '
        Me.LabelPays4.Location = New System.Drawing.Point(40, 136)
        Me.LabelPays4.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays4.Visible = False
        '
        'CBPays4
        '
        Me.CBPays4.Location = New System.Drawing.Point(16, 136)
        Me.CBPays4.Size = New System.Drawing.Size(16, 16)
        Me.CBPays4.Text = "CheckBox6"
        Me.CBPays4.Visible = False
        '
        'LabelPays3
        '
        Me.LabelPays3.Location = New System.Drawing.Point(40, 112)
        Me.LabelPays3.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays3.Visible = False
        '
        'CBPays3
        '
        Me.CBPays3.Location = New System.Drawing.Point(16, 112)
        Me.CBPays3.Size = New System.Drawing.Size(16, 16)
        Me.CBPays3.Text = "CheckBox5"
        Me.CBPays3.Visible = False
        '
        'LabelPays2
        '
        Me.LabelPays2.Location = New System.Drawing.Point(40, 88)
        Me.LabelPays2.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays2.Visible = False
        '
        'CBPays2
        '
        Me.CBPays2.Location = New System.Drawing.Point(16, 88)
        Me.CBPays2.Size = New System.Drawing.Size(16, 16)
        Me.CBPays2.Text = "CheckBox4"
        Me.CBPays2.Visible = False
        '
        'LabelPays1
        '
        Me.LabelPays1.Location = New System.Drawing.Point(40, 64)
        Me.LabelPays1.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays1.Visible = False
        '
        'CBPays1
        '
        Me.CBPays1.Location = New System.Drawing.Point(16, 64)
        Me.CBPays1.Size = New System.Drawing.Size(16, 16)
        Me.CBPays1.Text = "CheckBox3"
        Me.CBPays1.Visible = False
        '
        'LabelPays9
        '
        Me.LabelPays9.Location = New System.Drawing.Point(160, 40)
        Me.LabelPays9.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays9.Visible = False
        '
        'CBPays9
        '
        Me.CBPays9.Location = New System.Drawing.Point(136, 40)
        Me.CBPays9.Size = New System.Drawing.Size(16, 16)
        Me.CBPays9.Text = "CheckBox2"
        Me.CBPays9.Visible = False
        '
        'LabelPays0
        '
        Me.LabelPays0.Location = New System.Drawing.Point(40, 40)
        Me.LabelPays0.Size = New System.Drawing.Size(80, 16)
        Me.LabelPays0.Visible = False
        '
        'CBPays0
        '
        Me.CBPays0.Location = New System.Drawing.Point(16, 40)
        Me.CBPays0.Size = New System.Drawing.Size(16, 16)
        Me.CBPays0.Text = "CheckBox1"
        Me.CBPays0.Visible = False
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label16.Location = New System.Drawing.Point(0, 8)
        Me.Label16.Size = New System.Drawing.Size(240, 24)
        Me.Label16.Text = "Pays"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Son
        '
        Me.Son.Controls.Add(Me.TestAlerteExces)
        Me.Son.Controls.Add(Me.ButtonSonExces)
        Me.Son.Controls.Add(Me.TextBoxAlerteExces)
        Me.Son.Controls.Add(Me.Label22)
        Me.Son.Controls.Add(Me.TestPertePos)
        Me.Son.Controls.Add(Me.TestAlerteDep)
        Me.Son.Controls.Add(Me.ButtonPertePos)
        Me.Son.Controls.Add(Me.TextBoxPertePos)
        Me.Son.Controls.Add(Me.ButtonSonDepassement)
        Me.Son.Controls.Add(Me.TextBoxAlerteDep)
        Me.Son.Controls.Add(Me.Label20)
        Me.Son.Controls.Add(Me.Label23)
        Me.Son.Controls.Add(Me.Label21)
        Me.Son.Location = New System.Drawing.Point(4, 4)
        Me.Son.Size = New System.Drawing.Size(232, 246)
        Me.Son.Text = "Son"
        '
        'TestAlerteExces
        '
        Me.TestAlerteExces.Location = New System.Drawing.Point(120, 144)
        Me.TestAlerteExces.Size = New System.Drawing.Size(88, 24)
        Me.TestAlerteExces.Text = "Tester"
        '
        'ButtonSonExces
        '
        Me.ButtonSonExces.Location = New System.Drawing.Point(16, 144)
        Me.ButtonSonExces.Size = New System.Drawing.Size(88, 24)
        Me.ButtonSonExces.Text = "Rechercher"
        '
        'TextBoxAlerteExces
        '
        Me.TextBoxAlerteExces.Location = New System.Drawing.Point(8, 120)
        Me.TextBoxAlerteExces.Size = New System.Drawing.Size(224, 20)
        Me.TextBoxAlerteExces.Text = ""
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(8, 104)
        Me.Label22.Size = New System.Drawing.Size(216, 24)
        Me.Label22.Text = "Alerte de vitesse excessive"
        '
        'TestPertePos
        '
        Me.TestPertePos.Location = New System.Drawing.Point(120, 216)
        Me.TestPertePos.Size = New System.Drawing.Size(88, 24)
        Me.TestPertePos.Text = "Tester"
        '
        'TestAlerteDep
        '
        Me.TestAlerteDep.Location = New System.Drawing.Point(120, 72)
        Me.TestAlerteDep.Size = New System.Drawing.Size(88, 24)
        Me.TestAlerteDep.Text = "Tester"
        '
        'ButtonPertePos
        '
        Me.ButtonPertePos.Location = New System.Drawing.Point(16, 216)
        Me.ButtonPertePos.Size = New System.Drawing.Size(88, 24)
        Me.ButtonPertePos.Text = "Rechercher"
        '
        'TextBoxPertePos
        '
        Me.TextBoxPertePos.Location = New System.Drawing.Point(8, 192)
        Me.TextBoxPertePos.Size = New System.Drawing.Size(224, 20)
        Me.TextBoxPertePos.Text = ""
        '
        'ButtonSonDepassement
        '
        Me.ButtonSonDepassement.Location = New System.Drawing.Point(16, 72)
        Me.ButtonSonDepassement.Size = New System.Drawing.Size(88, 24)
        Me.ButtonSonDepassement.Text = "Rechercher"
        '
        'TextBoxAlerteDep
        '
        Me.TextBoxAlerteDep.Location = New System.Drawing.Point(8, 48)
        Me.TextBoxAlerteDep.Size = New System.Drawing.Size(224, 20)
        Me.TextBoxAlerteDep.Text = ""
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label20.Location = New System.Drawing.Point(0, 8)
        Me.Label20.Size = New System.Drawing.Size(240, 24)
        Me.Label20.Text = "Choix des sons"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(8, 176)
        Me.Label23.Size = New System.Drawing.Size(216, 24)
        Me.Label23.Text = "Perte de postitionnement GPS"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(8, 32)
        Me.Label21.Size = New System.Drawing.Size(216, 24)
        Me.Label21.Text = "Alerte de dépassement"
        '
        'Ecran
        '
        Me.Ecran.Controls.Add(Me.ListeCouleurs)
        Me.Ecran.Controls.Add(Me.Label33)
        Me.Ecran.Controls.Add(Me.ButtonImageFond)
        Me.Ecran.Controls.Add(Me.TextBoxImageFond)
        Me.Ecran.Controls.Add(Me.Label31)
        Me.Ecran.Controls.Add(Me.CheckImageFondPerso)
        Me.Ecran.Controls.Add(Me.Label29)
        Me.Ecran.Controls.Add(Me.Label30)
        Me.Ecran.Controls.Add(Me.CheckImageFond)
        Me.Ecran.Location = New System.Drawing.Point(4, 4)
        Me.Ecran.Size = New System.Drawing.Size(232, 246)
        Me.Ecran.Text = "Ecran"
        '
        'ListeCouleurs
        '
        Me.ListeCouleurs.Items.Add("Blanc")
        Me.ListeCouleurs.Items.Add("Bleu")
        Me.ListeCouleurs.Items.Add("Gris")
        Me.ListeCouleurs.Items.Add("Jaune")
        Me.ListeCouleurs.Items.Add("Orange")
        Me.ListeCouleurs.Items.Add("Noir")
        Me.ListeCouleurs.Items.Add("Rouge")
        Me.ListeCouleurs.Items.Add("Vert")
        Me.ListeCouleurs.Items.Add("Violet")
        Me.ListeCouleurs.Location = New System.Drawing.Point(118, 166)
        Me.ListeCouleurs.Size = New System.Drawing.Size(100, 21)
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(8, 168)
        Me.Label33.Size = New System.Drawing.Size(104, 16)
        Me.Label33.Text = "Couleur du texte : "
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'ButtonImageFond
        '
        Me.ButtonImageFond.Enabled = False
        Me.ButtonImageFond.Location = New System.Drawing.Point(40, 124)
        Me.ButtonImageFond.Size = New System.Drawing.Size(88, 24)
        Me.ButtonImageFond.Text = "Rechercher"
        '
        'TextBoxImageFond
        '
        Me.TextBoxImageFond.Location = New System.Drawing.Point(40, 100)
        Me.TextBoxImageFond.ReadOnly = True
        Me.TextBoxImageFond.Size = New System.Drawing.Size(192, 20)
        Me.TextBoxImageFond.Text = ""
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(40, 80)
        Me.Label31.Size = New System.Drawing.Size(184, 16)
        Me.Label31.Text = "Mettre mon image"
        '
        'CheckImageFondPerso
        '
        Me.CheckImageFondPerso.Location = New System.Drawing.Point(16, 80)
        Me.CheckImageFondPerso.Size = New System.Drawing.Size(16, 16)
        Me.CheckImageFondPerso.Text = "CheckBox1"
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label29.Location = New System.Drawing.Point(0, 8)
        Me.Label29.Size = New System.Drawing.Size(240, 24)
        Me.Label29.Text = "Ecran"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(40, 48)
        Me.Label30.Size = New System.Drawing.Size(184, 16)
        Me.Label30.Text = "Afficher une image de fond"
        '
        'CheckImageFond
        '
        Me.CheckImageFond.Checked = True
        Me.CheckImageFond.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckImageFond.Location = New System.Drawing.Point(16, 48)
        Me.CheckImageFond.Size = New System.Drawing.Size(16, 16)
        Me.CheckImageFond.Text = "CheckBox1"
        '
        'Stats
        '
        Me.Stats.Controls.Add(Me.CheckStatsAuto)
        Me.Stats.Controls.Add(Me.Label48)
        Me.Stats.Controls.Add(Me.ComboStatsSysteme)
        Me.Stats.Controls.Add(Me.Label49)
        Me.Stats.Controls.Add(Me.CheckActiveStats)
        Me.Stats.Controls.Add(Me.Label47)
        Me.Stats.Controls.Add(Me.Label46)
        Me.Stats.Location = New System.Drawing.Point(4, 4)
        Me.Stats.Size = New System.Drawing.Size(232, 246)
        Me.Stats.Text = "Stats"
        '
        'CheckStatsAuto
        '
        Me.CheckStatsAuto.Checked = True
        Me.CheckStatsAuto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckStatsAuto.Location = New System.Drawing.Point(16, 72)
        Me.CheckStatsAuto.Size = New System.Drawing.Size(16, 16)
        Me.CheckStatsAuto.Text = "CheckBox1"
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(40, 72)
        Me.Label48.Size = New System.Drawing.Size(176, 16)
        Me.Label48.Text = "Démarrer automatiquement"
        '
        'ComboStatsSysteme
        '
        Me.ComboStatsSysteme.Items.Add("km, km/h et mètres")
        Me.ComboStatsSysteme.Items.Add("miles, mph et pieds")
        Me.ComboStatsSysteme.Location = New System.Drawing.Point(104, 102)
        Me.ComboStatsSysteme.Size = New System.Drawing.Size(128, 21)
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(16, 104)
        Me.Label49.Size = New System.Drawing.Size(88, 16)
        Me.Label49.Text = "Afficher en"
        '
        'CheckActiveStats
        '
        Me.CheckActiveStats.Checked = True
        Me.CheckActiveStats.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckActiveStats.Location = New System.Drawing.Point(16, 48)
        Me.CheckActiveStats.Size = New System.Drawing.Size(16, 16)
        Me.CheckActiveStats.Text = "CheckBox1"
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(40, 48)
        Me.Label47.Size = New System.Drawing.Size(176, 16)
        Me.Label47.Text = "Activer les statistiques"
        '
        'Label46
        '
        Me.Label46.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label46.Location = New System.Drawing.Point(0, 8)
        Me.Label46.Size = New System.Drawing.Size(240, 24)
        Me.Label46.Text = "Statistiques"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'POI
        '
        Me.POI.Controls.Add(Me.CheckAdapterLimite)
        Me.POI.Controls.Add(Me.Label61)
        Me.POI.Controls.Add(Me.ComboAngle)
        Me.POI.Controls.Add(Me.Label62)
        Me.POI.Controls.Add(Me.ButtonXML)
        Me.POI.Controls.Add(Me.TextBoxXML)
        Me.POI.Controls.Add(Me.Label63)
        Me.POI.Controls.Add(Me.CheckActivePOI)
        Me.POI.Controls.Add(Me.Label60)
        Me.POI.Controls.Add(Me.Label59)
        Me.POI.Location = New System.Drawing.Point(4, 4)
        Me.POI.Size = New System.Drawing.Size(232, 246)
        Me.POI.Text = "POI"
        '
        'CheckAdapterLimite
        '
        Me.CheckAdapterLimite.Checked = True
        Me.CheckAdapterLimite.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckAdapterLimite.Location = New System.Drawing.Point(16, 72)
        Me.CheckAdapterLimite.Size = New System.Drawing.Size(16, 16)
        Me.CheckAdapterLimite.Text = "CheckBox1"
        '
        'Label61
        '
        Me.Label61.Location = New System.Drawing.Point(40, 72)
        Me.Label61.Size = New System.Drawing.Size(192, 16)
        Me.Label61.Text = "Adapter la limite automatiquement"
        '
        'ComboAngle
        '
        Me.ComboAngle.Items.Add("15")
        Me.ComboAngle.Items.Add("20")
        Me.ComboAngle.Items.Add("25")
        Me.ComboAngle.Items.Add("30")
        Me.ComboAngle.Items.Add("35")
        Me.ComboAngle.Items.Add("40")
        Me.ComboAngle.Items.Add("45")
        Me.ComboAngle.Location = New System.Drawing.Point(16, 112)
        Me.ComboAngle.Size = New System.Drawing.Size(48, 21)
        '
        'Label62
        '
        Me.Label62.Location = New System.Drawing.Point(72, 115)
        Me.Label62.Size = New System.Drawing.Size(160, 17)
        Me.Label62.Text = "Angle de détection"
        '
        'ButtonXML
        '
        Me.ButtonXML.Location = New System.Drawing.Point(16, 192)
        Me.ButtonXML.Size = New System.Drawing.Size(88, 24)
        Me.ButtonXML.Text = "Rechercher"
        '
        'TextBoxXML
        '
        Me.TextBoxXML.Location = New System.Drawing.Point(8, 168)
        Me.TextBoxXML.Size = New System.Drawing.Size(224, 20)
        Me.TextBoxXML.Text = "\Program Files\VitesseLimite\radars.xml"
        '
        'Label63
        '
        Me.Label63.Location = New System.Drawing.Point(8, 152)
        Me.Label63.Size = New System.Drawing.Size(216, 16)
        Me.Label63.Text = "Fichier XML des POI"
        '
        'CheckActivePOI
        '
        Me.CheckActivePOI.Checked = True
        Me.CheckActivePOI.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckActivePOI.Location = New System.Drawing.Point(16, 48)
        Me.CheckActivePOI.Size = New System.Drawing.Size(16, 16)
        Me.CheckActivePOI.Text = "CheckBox1"
        '
        'Label60
        '
        Me.Label60.Location = New System.Drawing.Point(40, 48)
        Me.Label60.Size = New System.Drawing.Size(192, 16)
        Me.Label60.Text = "Activer les POI"
        '
        'Label59
        '
        Me.Label59.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label59.Location = New System.Drawing.Point(0, 8)
        Me.Label59.Size = New System.Drawing.Size(240, 24)
        Me.Label59.Text = "POI"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'OuvrirFichierSon
        '
        Me.OuvrirFichierSon.Filter = "WAV|*.wav"
        '
        'MenuConfiguration
        '
        Me.MenuConfiguration.MenuItems.Add(Me.MenuValider)
        Me.MenuConfiguration.MenuItems.Add(Me.MenuAnnuler)
        '
        'MenuValider
        '
        Me.MenuValider.Text = "Valider"
        '
        'MenuAnnuler
        '
        Me.MenuAnnuler.Text = "Annuler"
        '
        'OuvrirImage
        '
        Me.OuvrirImage.Filter = "BMP|*.bmp|GIF|*.gif|JPG|*.jpg|PNG|*.png"
        '
        'OuvrirXML
        '
        Me.OuvrirXML.Filter = "XML|*.xml"
        '
        'Configuration
        '
        Me.ClientSize = New System.Drawing.Size(240, 265)
        Me.Controls.Add(Me.TabControl1)
        Me.Menu = Me.MenuConfiguration
        Me.MinimizeBox = False
        Me.Text = "VitesseLimite"

    End Sub

#End Region


End Class
