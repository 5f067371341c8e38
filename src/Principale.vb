' Runs the main screen of a GPS speed-limit assistant laid out for a 240 by 320 display. Bytes
' from the serial port are cut into '$'-delimited NMEA sentences and fed to the NMEA parser. The
' MajEtControle timer then reads speed and fix state and compares the speed with the selected
' limit, taking the rain limit and the anticipation margin into account. From that it plays alert
' sounds, drives radar warnings from POI and feeds the trip statistics. Every screen item is
' composed on the off-screen bitmap Ecran through the shared Graphics field e and the scratch
' rectangle rect, then copied to the form either whole (DessineToutEcran) or item by item
' (DessineEcranPartiel). Principale_Load must build Configuration, ListePays and ChoixLimite
' before the timers start, since the tick and the drawing code read them on every pass.
Imports System.Threading
Imports System.Drawing.Color
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Globalization

''' <summary>
''' All coordinates in the layout boxes below are pixels of the 240 by 320 bitmap Ecran created in
''' Principale_Load, which is copied to the form at 0,0.
''' </summary>
Public Class Principale

    ''' <summary>
    ''' NMEA parser fed by SoumetTrame; its EtatGPS, speed, altitude, position and per-satellite
    ''' arrays are read by the tick, the statistics timer and the drawing code.
    ''' </summary>
    Private GPS As New NMEA
    ''' <summary>
    ''' Queried only by DessineBatterie, for the mains flag and the two charge levels shown as bars.
    ''' </summary>
    Private Batterie As New Commun.MIROVAN.PowerStatus
    ''' <summary>
    ''' Last chunk received from the port, decoded as ASCII; ComPort_DataReceived sets it and calls
    ''' AnalyseSerialPort at once, which reads it.
    ''' </summary>
    Private BufferASCII As String
    ''' <summary>
    ''' Holds the whole trace text: EcrireTrace appends to it, DisplayData copies it into TextTrace,
    ''' and InitTrace empties it.
    ''' </summary>
    Private ScreenBuff As New System.Text.StringBuilder(4096)
    ''' <summary>
    ''' The port name given here is replaced by Configuration.PortName in ConnexionAuGPS before the
    ''' port is opened.
    ''' </summary>
    Private WithEvents ComPort As New OpenNETCF.IO.Serial.Port("COM1")
    Private POI_thread As Thread
    Public ListePays As New Pays
    ''' <summary>
    ''' In rain mode the sign shows ChoixLimite.LimitePluie, and the overspeed thresholds are
    ''' lowered by the gap between the two limits.
    ''' </summary>
    Private Pluie As Boolean = False
    ''' <summary>
    ''' When False, JouerSon_async returns at once, so alerts, reminders and the waypoint sound are
    ''' all silent.
    ''' </summary>
    Private Son As Boolean = True
    ''' <summary>
    ''' Set by every non-empty chunk received and cleared at the end of each MajEtControle tick. It
    ''' therefore tells whether data came in since the last tick, and it drives the indicator light
    ''' and the TimerCom restart.
    ''' </summary>
    Private Transmit As Boolean = False

    Private Version As String = "v4.2"

    ''' <summary>
    ''' Sentence being assembled: the text after the last '$' seen, kept until the next '$'
    ''' completes it.
    ''' </summary>
    Private BufferCom As String
    Private Nuit As Boolean = False
    ''' <summary>
    ''' Speed in the country's unit: rounded here for display, thresholds and the bar graph, and
    ''' kept exact in Vitesse_double for the overspeed amount given to Stats.
    ''' </summary>
    Private Vitesse As Integer = 0
    Private Vitesse_double As Double = 0.0
    ''' <summary>
    ''' Becomes True only when ComPort reports open in ConnexionAuGPS, and False again when the port
    ''' is closed there or in Principale_Closing.
    ''' </summary>
    Private ConnexionGPS As Boolean = False
    ''' <summary>
    ''' While False, EcrireTrace discards everything, so serial traffic is traced only after
    ''' InitTrace has run.
    ''' </summary>
    Private Trace As Boolean = False
    ''' <summary>
    ''' DepassementVitesse is True in both the warning (orange) and the excess (red) state,
    ''' ExcesVitesse only in excess; together they pick the background color and the reminder sound.
    ''' </summary>
    Private DepassementVitesse As Boolean = False
    Private ExcesVitesse As Boolean = False
    Private PleinEcran As Boolean = False
    Private fullAppPath As String
    ''' <summary>
    ''' Forces '.' as the decimal separator for the statistics text and the waypoint file, whatever
    ''' the device culture.
    ''' </summary>
    Private FormatNombre As New System.Globalization.NumberFormatInfo
    Private Configuration As Configuration
    Private ChoixLimite As ChoixLimite
    Private Stats As New Stats
    Private Statistiques As Statistiques
    Private IsStatsActive As Boolean
    Private POI As POI
    Private IsPOIActif As Boolean
    ''' <summary>
    ''' Speed history for the bar graph and the color of each sample; MajEtControle wraps the index
    ''' Mod 20, so it writes only slots 0 to 19.
    ''' </summary>
    Private TabVitesse(30) As Integer
    Private TabCouleur(30) As System.Drawing.Color
    ''' <summary>
    ''' Slot holding the newest sample; DessineGraphique starts from here to draw newest on the
    ''' right.
    ''' </summary>
    Private IndiceTabVitesse As Integer = 0
    ''' <summary>
    ''' Cleared after the first fix with a nonzero latitude and longitude, so the POI area lookup
    ''' and the automatic stats start run once per run of the form.
    ''' </summary>
    Private PremiereSynchro As Boolean = True
    ''' <summary>
    ''' Bottom panel in full screen: 0 graph, 1 compass, 2 stats, 3 satellites, 4 battery. The tick
    ''' forces it to 3 while there is no fix, and TypeBasEcranSave keeps the user's choice so it can
    ''' be put back.
    ''' </summary>
    Private TypeBasEcran As Integer = 1
    Private TypeBasEcranSave As Integer = 1
    ''' <summary>
    ''' Number of bottom panels cycled by taps; it must match the cases of DessineBasEcran.
    ''' </summary>
    Private Const NbEcrans As Integer = 5

    ''' <summary>
    ''' The _prev fields hold the value last drawn for each item; DessineEcranPartiel redraws and
    ''' copies an item only when the live value differs.
    ''' </summary>
    Private Transmit_prev As Boolean = False
    Private Altitude_prev As Integer = 0
    Private Heure_prev As String
    Private Status_prev As String
    Private Mode_prev As String
    Private ConnexionGPS_prev As Boolean
    Private EtatGPS_prev As Integer
    Private NbSats_prev As Integer
    Private DepassementVitesse_prev As Boolean
    Private ExcesVitesse_prev As Boolean
    ''' <summary>
    ''' Latches True once AffichePOI sees POI.Etat above 1; until then each partial redraw repaints
    ''' the POI icon with its moving loading bar.
    ''' </summary>
    Private POI_OK As Boolean = False

    ''' <summary>
    ''' Assembly whose embedded "VitesseLimite.*" images the drawing helpers load, draw and dispose
    ''' on every call.
    ''' </summary>
    Private a As System.Reflection.Assembly
    ''' <summary>
    ''' Scratch rectangle shared by all helpers. Each helper sets it to the box it draws, and the
    ''' copy to the form that follows reads it as the source, so any step that changes rect must
    ''' come before that copy.
    ''' </summary>
    Private rect As New System.Drawing.Rectangle
    ''' <summary>
    ''' Off-screen image: items are composed here first and then copied to the form, whole or one
    ''' region at a time.
    ''' </summary>
    Private Ecran As System.Drawing.Bitmap
    Private SizeF As System.Drawing.SizeF
    Private Image As System.Drawing.Bitmap
    Private CacheImageFond As System.Drawing.Bitmap

    ''' <summary>
    ''' e points to Ecran while composing and to the form while copying out; f is the form's surface
    ''' during DessineEcranPartiel. The helpers draw through whatever e holds when they are called.
    ''' </summary>
    Private e, f As System.Drawing.Graphics
    ''' <summary>
    ''' attr treats pure gray (128,128,128) as transparent when icons are drawn; attrWhite and
    ''' attrBlack do the same for pure white and pure black, so digits and pictures blend into any
    ''' background color.
    ''' </summary>
    Private attr As New ImageAttributes
    Private lowerColor As Color = Color.FromArgb(128, 128, 128)
    Private upperColor As Color = Color.FromArgb(128, 128, 128)
    Private attrWhite As New ImageAttributes
    Private lowerColorWhite As Color = Color.FromArgb(255, 255, 255)
    Private upperColorWhite As Color = Color.FromArgb(255, 255, 255)
    Private attrBlack As New ImageAttributes
    Private lowerColorBlack As Color = Color.FromArgb(0, 0, 0)
    Private upperColorBlack As Color = Color.FromArgb(0, 0, 0)
    Private Brosse As New System.Drawing.SolidBrush(Color.Black)
    Private Crayon As New System.Drawing.Pen(Color.Black)
    ''' <summary>
    ''' While ClignoteVitesse is True, CompteurClignote flips on each redraw and the speed is
    ''' blanked on every other one; without a fix the figure therefore blinks once per two ticks.
    ''' </summary>
    Private ClignoteVitesse As Boolean = True
    Private CompteurClignote As Boolean = False

    ''' <summary>
    ''' Width in pixels of the green part of the POI loading bar, stepping 0, 5, 10, 15, 20, 25 and
    ''' back to 0 on each draw.
    ''' </summary>
    Private POI_loading As Integer = 0

    Private FonteVitesse As New System.Drawing.Font("Microsoft Sans Serif", 36, System.Drawing.FontStyle.Bold)
    Private FonteLabelVitesse As New System.Drawing.Font("Microsoft Sans Serif", 20, System.Drawing.FontStyle.Bold)
    Private FonteHeureAlt As New System.Drawing.Font("Microsoft Sans Serif", 16, System.Drawing.FontStyle.Regular)
    Private FonteNormale As New System.Drawing.Font("Microsoft Sans Serif", 10, System.Drawing.FontStyle.Regular)
    Private FonteMSS6 As New System.Drawing.Font("Microsoft Sans Serif", 6, System.Drawing.FontStyle.Regular)

    ''' <summary>
    ''' Layout boxes as X, Y, Width, Height; boxes with zero size are only anchors for text.
    ''' Depending on the item, text is right-aligned on X, centred on it, or starts at it.
    ''' </summary>
    Private VitesseLimiteInfo As New ImageInfo(120, 160, 0, 0)
    Private VersionInfo As New ImageInfo(120, 200, 0, 0)
    Private LimiteInfo As New ImageInfo(16, 8, 80, 80)
    Private EcranInfo As New ImageInfo(220, 5, 15, 15)
    ''' <summary>
    ''' The six icons from ConnexionGPSInfo to JourNuitInfo sit on the bottom row in windowed mode
    ''' and move 54 pixels down in full screen, making room for the bottom panel.
    ''' </summary>
    Private ConnexionGPSInfo As New ImageInfo(7, 224, 40, 40)
    Private VoyantInfo As New ImageInfo(50, 236, 16, 16)
    Private POIInfo As New ImageInfo(71, 224, 40, 40)
    Private StatsInfo As New ImageInfo(114, 224, 40, 40)
    Private SonInfo As New ImageInfo(157, 224, 40, 40)
    Private JourNuitInfo As New ImageInfo(200, 228, 33, 33)
    Private MeteoInfo As New ImageInfo(136, 21, 70, 54)
    Private VitesseInfo As New ImageInfo(130, 92, 0, 0)
    Private UniteVitesseInfo As New ImageInfo(138, 115, 0, 0)
    Private HeureInfo As New ImageInfo(50, 168, 0, 0)
    Private AltitudeInfo As New ImageInfo(154, 168, 0, 0)
    Private UniteAltitudeInfo As New ImageInfo(160, 168, 0, 0)
    Private StatusInfo As New ImageInfo(50, 200, 0, 0)
    Private ModeInfo As New ImageInfo(120, 200, 0, 0)
    Private SatsInfo As New ImageInfo(168, 200, 0, 0)
    Private UniteSatsInfo As New ImageInfo(172, 200, 0, 0)
    Private BasEcranInfo As New ImageInfo(0, 217, 240, 61)
    Private GraphiqueInfo As New ImageInfo(10, 230, 220, 40)
    Private GraphSatsInfo As New ImageInfo(21, 220, 198, 50)
    Private LatitudeInfo As New ImageInfo(20, 228, 0, 0)
    Private LongitudeInfo As New ImageInfo(20, 248, 0, 0)
    Private Boussole As New ImageInfo(185, 227, 40, 40)
    Private VitesseMoyenneInfo As New ImageInfo(20, 222, 0, 0)
    Private VitesseMaxInfo As New ImageInfo(20, 238, 0, 0)
    Private DistanceInfo As New ImageInfo(20, 254, 0, 0)
    Private VehiculeInfo As New ImageInfo(0, 250, 0, 0)
    Private RadarInfo As New ImageInfo(220, 230, 18, 30)
    ''' <summary>
    ''' Battery boxes are placed relative to the bottom panel: with BasEcranInfo at 0,217, the icons
    ''' start at 20,232 and 20,252 and the bars at 50,235 and 50,255.
    ''' </summary>
    Private BatterieInfo As New ImageInfo(BasEcranInfo.X + 20, BasEcranInfo.Y + 15, 20, 20)
    Private BatterieInfo2 As New ImageInfo(BasEcranInfo.X + 20, BasEcranInfo.Y + 35, 20, 20)
    Private BatterieBarreInfo As New ImageInfo(BasEcranInfo.X + 50, BasEcranInfo.Y + 18, 170, 14)
    Private BatterieBarreInfo2 As New ImageInfo(BasEcranInfo.X + 50, BasEcranInfo.Y + 38, 170, 14)

    ''' <summary>
    ''' Active table, picked in New. All six tables keep the same order of 24 entries: 0 to 3 menus,
    ''' 4 and 5 altitude units, 6 satellites, 7 no-port message, 8 and 9 latitude and longitude, 10
    ''' to 12 stats labels, 13 log button, 14 and 15 errors, 16 to 19 compass letters, 20 course, 21
    ''' speed, 22 and 23 speed units.
    ''' </summary>
    Private Textes As String()
    Private Textes_Fr As String() = New String() {"Options", "Configuration", "A propos", "Quitter", "pieds", "mètres", "satellite(s)", _
        "Il faut définir le port de communication avec le GPS dans le menu Options/Configuration, puis cliquer sur l'icône du GPS.", _
        "Latitude", "Longitude", "Vitesse moyenne", "Vitesse maximale", "Distance parcourue", "Enregistrer la log", _
        "Impossible d'ouvrir le port COM", "Impossible de quitter pendant le chargement des POI", _
        "N", "S", "E", "O", "Cap", "Vitesse", "km/h", "mph"}
    Private Textes_En As String() = New String() {"Options", "Configuration", "About", "Quit", "feet", "meters", "satellite(s)", _
        "You have to define the serial port of the GPS in the menu Options/Configuration, then tap on the GPS icon.", _
        "Latitude", "Longitude", "Average speed", "Maximum speed", "Traveled distance", "Save log", _
        "Unable to open COM port", "Unable to quit during POI loading", _
        "N", "S", "E", "W", "Course", "Speed", "km/h", "mph"}
    Private Textes_It As String() = New String() {"Opzioni", "Configurazione", "Informazioni su...", "Esci", "piedi", "metri", "satellite(i)", _
        "Occorre definire la porta seriale di comunicazione con il GPS nel menu 'opzioni/configurazione', poi premere sul'icona del GPS.", _
        "Latitudine", "Longitudine", "Velocità media", "Velocità massima", "Distanza percorsa", "Registra log", _
        "Impossibile di aprire il porto COM", "Non si puo uscire durante il caricamento dei POI", _
        "N", "S", "E", "O", "Course", "Velocità", "km/h", "mph"}
    Private Textes_De As String() = New String() {"Optionen", "Einstellungen", "Über", "Beenden", "Fuß", "Meter", "Satellit(en)", _
        "Sie müssen den seriellen Anschluss Ihres GPS Empfängers im Menü Optionen/Einstellungen angeben. Tippen Sie dann auf das GPS Symbol.", _
        "Breite", "Länge", "Durchschnittsgeschw.", "Höchstgeschw.", "zurückgelegte Entf.", "Log aufzeichnen", _
        "Kann COM Port nicht öffnen", "Beenden nicht möglich während OVIs geladen werden", _
        "N", "S", "O", "W", "Course", "Geschwindigkeit", "km/h", "mph"}
    Private Textes_Pt As String() = New String() {"Opções", "Configuração", "Acerca de", "Sair", "pés", "metros", "satelite(s)", _
        "É necessário definir a porta serie do GPS no menu Opções/Configuração, de seguida clicar no icon GPS.", _
        "Latitude", "Longitude", "Velocidade Média", "Velocidade máxima", "Distância percorrida", "Gravar no log", _
        "Impossível abrir a porta COM", "Impossivel de sair durante o carregamento dos POI", _
        "N", "S", "E", "O", "Course", "Velocidade", "km/h", "mph"}
    Private Textes_Es As String() = New String() {"Opciones", "Configuración", "Acerca de", "Salir", "pies", "metros", "satelite(s)", _
        "Es necesario definir el puerto serie del GPS en Menu/Opciones/Configuración en la pestaña GPS", _
        "Latitud", "Longitud", "Velocidad media", "Velocidad maxima", "Distancia recorrida", "Guardar log", _
        "Imposible abrir el puerto COM", "No es posible salir durante el cambio de POI", _
        "N", "S", "E", "O", "Course", "Velocidad", "km/h", "mph"}


    ''' <summary>
    ''' PlaySound from the Windows CE core library; used by JouerSon_async with a file name and no
    ''' module handle.
    ''' </summary>
    Private Declare Function WCE_PlaySound Lib "CoreDll.dll" Alias "PlaySound" (ByVal szSound As String, ByVal hMod As IntPtr, ByVal flags As Integer) As Integer

    ''' <summary>
    ''' Entry point: runs the message loop on a new main form until it closes.
    ''' </summary>
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New Principale)
    End Sub

    ''' <summary>
    ''' The text table is chosen from the first two letters of the culture name before Init_Langue
    ''' copies it to the menus. For example "fr-CA" gives French, and any language other than fr,
    ''' it, de, pt or es gives English.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        a = System.Reflection.Assembly.GetExecutingAssembly

        FormatNombre.NumberDecimalSeparator = "."

        Dim PaysPrincipal As String = System.Globalization.CultureInfo.CurrentCulture.Name.Substring(0, 2)
        If PaysPrincipal = "fr" Then
            Textes = Textes_Fr
        ElseIf PaysPrincipal = "it" Then
            Textes = Textes_It
        ElseIf PaysPrincipal = "de" Then
            Textes = Textes_De
        ElseIf PaysPrincipal = "pt" Then
            Textes = Textes_Pt
        ElseIf PaysPrincipal = "es" Then
            Textes = Textes_Es
        Else
            Textes = Textes_En
        End If

        Init_Langue()

        ' These color keys must be set before the first drawing call, because every icon draw
        ' passes one of them.
        attr.SetColorKey(lowerColor, upperColor)
        attrWhite.SetColorKey(lowerColorWhite, upperColorWhite)
        attrBlack.SetColorKey(lowerColorBlack, upperColorBlack)

        ' Folder of the executable; Pays.ini, the log file, Positions.txt and the custom
        ' background paths are resolved against it.
        Dim Docs As String = System.Reflection.Assembly.GetExecutingAssembly().Location
        fullAppPath = Path.GetDirectoryName(Docs)

        ' Load and the configuration menu are wired here by AddHandler, while the other handlers
        ' use Handles clauses.
        AddHandler MyBase.Load, AddressOf Principale_Load
        AddHandler MenuConfiguration.Click, AddressOf MenuConfiguration_Click
    End Sub

    ''' <summary>
    ''' The settings come first, since the country file fills the country boxes of the
    ''' configuration.
    ''' </summary>
    Private Sub Principale_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Configuration = New Configuration
        Configuration.Initialisation()
        ' The country list needs the loaded configuration, and ChoixLimite needs the country list,
        ' so these three steps must keep this order.
        ListePays.Initialisation(fullAppPath & "\Pays.ini", Configuration)
        ChoixLimite = New ChoixLimite
        ChoixLimite.SetPays(ListePays)
        ChoixLimite.Initialisation()
        Statistiques = New Statistiques(Stats, Configuration)
        IsStatsActive = Configuration.StatsActive
        IsPOIActif = Configuration.POIActif
        If IsPOIActif Then ChargePOI()
        ' Ecran must exist before InitEcran draws, and before MajEtControle is enabled, since both
        ' the paint handler and the tick draw into it.
        Ecran = New Bitmap(240, 320)
        MiseEnCacheImageFond()
        ' Clears the parser's data before the first drawing, so the screen starts with no speed,
        ' satellites or fix.
        GPS.RAZ(True)
        PleinEcran = Configuration.PleinEcran
        InitEcran()
        ' Enabling the tick last also lets Principale_Paint draw, as it checks this flag before
        ' touching Ecran.
        MajEtControle.Enabled = True
        TimerStatistiques.Enabled = True
        ' With automatic connection set, the port opens only after everything above is ready to
        ' receive data.
        If Configuration.AutoCnx Then ConnexionAuGPS()
    End Sub

    ''' <summary>
    ''' A new POI loads the camera file on its own thread; it stays in state 1 meanwhile.
    ''' </summary>
    Private Sub ChargePOI()
        POI = New POI
        POI.Initialisation(GPS, Configuration)
        ' Reset so DessineEcranPartiel shows the loading bar again until the new POI reports an
        ' Etat above 1.
        POI_OK = False
        POI_thread = New Thread(AddressOf POI.ChargementPOI)
        POI_thread.Start()
    End Sub

    ''' <summary>
    ''' Applies what this form keeps of the settings once the dialog is closed.
    ''' </summary>
    Private Sub MenuConfiguration_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Taken before the dialog so that a change of POI file can be detected afterwards.
        Dim FichierPOI As String = Configuration.POIXML
        Configuration.ShowDialog()
        IsStatsActive = Configuration.StatsActive
        ' Reloads when POI has just been switched on or its file changed. The comparison uses
        ' IsPOIActif before the next line updates it, which is how the switch-on is seen.
        If Configuration.POIActif And (Not IsPOIActif Or FichierPOI <> Configuration.POIXML) Then ChargePOI()
        IsPOIActif = Configuration.POIActif
        ' Switching trace mode on always restarts the trace with a fresh header; switching it off
        ' only stops appending and leaves the text in place.
        If Configuration.ModeTrace Then
            InitTrace()
        Else
            Trace = False
        End If
        TextTrace.Visible = Configuration.ModeTrace
        ButtonLog.Visible = Configuration.ModeTrace
        ' The dialog may change the custom background, so the cached picture is rebuilt before the
        ' full redraw.
        MiseEnCacheImageFond()
        DessineToutEcran()
    End Sub

    Private Sub Principale_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' Painting is skipped until Principale_Load has enabled MajEtControle, because Ecran and
        ' Configuration do not exist before then.
        If MajEtControle.Enabled Then
            DessineToutEcran()
        End If
    End Sub

    ''' <summary>
    ''' The form background is never erased; DessineToutEcran covers the whole client area with the
    ''' Ecran copy instead.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' do nothing
    End Sub

    Private Sub Principale_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing is refused while the POI loader thread still reports Etat 1; e.Cancel keeps the
        ' form open and nothing else is released.
        If IsPOIActif Then
            If POI.Etat = 1 Then
                MessageBox.Show(Textes(15))
                e.Cancel = True
                Exit Sub
            Else
                POI.Dispose()
            End If
        End If

        If ConnexionGPS Then
            ' Cleared before the port is closed, so no later tick treats the link as live.
            ConnexionGPS = False
            DeconnexionDuGPS()
        End If

        If IsStatsActive Then
            Statistiques.Dispose()
        End If

        Configuration.Dispose()
        ChoixLimite.Dispose()
        Me.Dispose()

    End Sub


    Private Sub Principale_MouseUp(ByVal sender As Object, ByVal Mouse As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        ' Hit tests run in this order and the first box that contains the tap wins. The icon boxes
        ' follow DecaleIconesBas and DecaleIconesHaut, so taps match wherever the icons are drawn.
        If Mouse.X >= LimiteInfo.X And Mouse.X <= LimiteInfo.X2 And Mouse.Y >= LimiteInfo.Y And Mouse.Y <= LimiteInfo.Y2 Then
            Limite_Click()
        ElseIf Mouse.X >= MeteoInfo.X And Mouse.X <= MeteoInfo.X2 And Mouse.Y >= MeteoInfo.Y And Mouse.Y <= MeteoInfo.Y2 Then
            ' The rain toggle only redraws the sign; the new threshold takes effect on the next
            ' tick.
            If Pluie Then
                Pluie = False
            Else
                Pluie = True
            End If
            AfficheMeteoPanneau(True)
        ElseIf Mouse.X >= POIInfo.X And Mouse.X <= POIInfo.X2 And Mouse.Y >= POIInfo.Y And Mouse.Y <= POIInfo.Y2 Then
            POI_Click()
        ElseIf Mouse.X >= StatsInfo.X And Mouse.X <= StatsInfo.X2 And Mouse.Y >= StatsInfo.Y And Mouse.Y <= StatsInfo.Y2 Then
            Stats_Click()
        ElseIf Mouse.X >= SonInfo.X And Mouse.X <= SonInfo.X2 And Mouse.Y >= SonInfo.Y And Mouse.Y <= SonInfo.Y2 Then
            If Son Then
                Son = False
            Else
                Son = True
            End If
            AfficheSon(True)
        ElseIf Mouse.X >= JourNuitInfo.X And Mouse.X <= JourNuitInfo.X2 And Mouse.Y >= JourNuitInfo.Y And Mouse.Y <= JourNuitInfo.Y2 Then
            If Nuit Then
                Nuit = False
            Else
                Nuit = True
            End If
            ' Night mode changes every color and picture, so the whole screen is redrawn.
            DessineToutEcran()
        ElseIf Mouse.X >= ConnexionGPSInfo.X And Mouse.X <= ConnexionGPSInfo.X2 And Mouse.Y >= ConnexionGPSInfo.Y And Mouse.Y <= ConnexionGPSInfo.Y2 Then
            ConnexionAuGPS()
        ElseIf Mouse.X >= EcranInfo.X And Mouse.X <= EcranInfo.X2 And Mouse.Y >= EcranInfo.Y And Mouse.Y <= EcranInfo.Y2 Then
            BasculeEcran()
        ElseIf PleinEcran AndAlso (Mouse.X >= BasEcranInfo.X And Mouse.X <= BasEcranInfo.X2 And Mouse.Y >= BasEcranInfo.Y And Mouse.Y <= BasEcranInfo.Y2) Then
            ' While a radar is in view, a tap gives back the limit the tick saved before lowering
            ' it, for the current weather mode and only when a value was saved, then calls
            ' POI.RadarParasite.
            If IsPOIActif And POI.RadarEnVue Then
                If Pluie And ChoixLimite.LimitePluie_sav <> 0 Then
                    ChoixLimite.LimitePluie = ChoixLimite.LimitePluie_sav
                    AfficheMeteoPanneau(True)
                ElseIf Not Pluie And ChoixLimite.Limite_sav <> 0 Then
                    ChoixLimite.Limite = ChoixLimite.Limite_sav
                    AfficheMeteoPanneau(True)
                End If
                POI.RadarParasite()
            Else
                ' Cycles the panel; with stats turned off, panel 2 is skipped. For example from 1
                ' the next value is 2, bumped to 3, and from 4 it wraps to 0. The saved copy lets
                ' the tick restore it after a loss of fix.
                TypeBasEcran = (TypeBasEcran + 1) Mod NbEcrans
                If Not Configuration.CheckActiveStats.Checked And TypeBasEcran = 2 Then TypeBasEcran = (TypeBasEcran + 1) Mod NbEcrans
                TypeBasEcranSave = TypeBasEcran
            End If
        End If
    End Sub

    Private Sub Principale_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                ' Arrow keys step through the limits offered by ChoixLimite and redraw the sign at
                ' once.
                ChoixLimite.VitessePrecedente()
                AfficheMeteoPanneau(True)
            Case Keys.Right
                ChoixLimite.VitesseSuivante()
                AfficheMeteoPanneau(True)
            Case Keys.Enter, Keys.NumPad5
                ' Enter or keypad 5 stores the current position in GPS and arms CapturePosition;
                ' only a key held until that timer fires writes a waypoint.
                GPS.MemorisePosition()
                CapturePosition.Enabled = True
            Case Else
        End Select
    End Sub

    Private Sub Principale_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        Select Case e.KeyCode
            Case Keys.Enter, Keys.NumPad5
                ' Releasing the key before CapturePosition fires cancels the save.
                CapturePosition.Enabled = False
            Case Else
        End Select
    End Sub


    Private Sub MenuAPropos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuAPropos.Click
        MessageBox.Show("VitesseLimite " & Version & vbNewLine & vbNewLine & "Jean Martin 2004" & vbNewLine & vbNewLine & "http://pocketgps.example/index.php" & vbNewLine & vbNewLine & "Freeware")
    End Sub

    Private Sub MenuQuitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuQuitter.Click
        Me.Close()
    End Sub

    Private Sub Limite_Click()
        ChoixLimite.PleinEcran = PleinEcran
        ChoixLimite.Nuit = Nuit
        ChoixLimite.ShowDialog()
    End Sub

    Private Sub POI_Click()
        If IsPOIActif Then
            ' The POI dialog opens only once loading has finished (Etat above 1); taps during
            ' loading are ignored.
            If POI.Etat > 1 Then
                POI.PleinEcran = PleinEcran
                POI.ShowDialog()
            End If
        End If
    End Sub

    Private Sub Stats_Click()
        ' Does nothing when statistics are turned off in the configuration.
        If Configuration.StatsActive Then
            Statistiques.PleinEcran = PleinEcran
            Statistiques.Nuit = Nuit
            Statistiques.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Called once from Principale_Load. The icon boxes start at their windowed positions, so they
    ''' are shifted down only when starting in full screen.
    ''' </summary>
    Private Sub InitEcran()
        If PleinEcran Then
            WindowState = FormWindowState.Maximized
            Menu = Nothing
            DecaleIconesBas()
        Else
            WindowState = FormWindowState.Normal
            Menu = MenuPrincipal
        End If
        DessineToutEcran()
    End Sub

    ''' <summary>
    ''' Toggles between full screen and windowed mode. The icon shift is always paired with the mode
    ''' change; an unpaired call would move icons and hit boxes 54 pixels further each time.
    ''' </summary>
    Private Sub BasculeEcran()
        If PleinEcran Then
            PleinEcran = False
            WindowState = FormWindowState.Normal
            Menu = MenuPrincipal
            DecaleIconesHaut()
        Else
            PleinEcran = True
            WindowState = FormWindowState.Maximized
            Menu = Nothing
            DecaleIconesBas()
        End If
        DessineToutEcran()
    End Sub

    Private Sub ButtonLog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLog.Click
        ' The StreamWriter opened on a path replaces any earlier log with the current trace text;
        ' the confirmation text is in French whatever the language table.
        Dim FichierLOG As String = fullAppPath & "\" & "VitesseLimite_log.txt"
        Dim Swr As New StreamWriter(FichierLOG)
        Swr.Write(TextTrace.Text)
        Swr.Close()
        MessageBox.Show("Fichier " & vbNewLine & "'VitesseLimite_log.txt'" & vbNewLine & "créé dans" & vbNewLine & fullAppPath)
    End Sub

    Private Sub ConnexionAuGPS()
        ' A port of -1 means none has been chosen; the user is told to set one and nothing else
        ' changes.
        If Configuration.Port = -1 Then
            MsgBox(Textes(7))
            Exit Sub
        End If

        ' Acts as a toggle: it opens the port when not connected and closes it when connected.
        If Not ConnexionGPS Then
            Try
                With ComPort
                    ' Port opened at the configured speed with 8 data bits, no parity and one stop
                    ' bit; a receive threshold of 1 byte is set before opening.
                    .PortName = Configuration.PortName & ":" 'par exemple "COM3:"
                    .RThreshold = 1
                    .Settings.BaudRate = Configuration.Debit
                    .Settings.ByteSize = 8
                    .Settings.Parity = OpenNETCF.IO.Serial.Parity.None
                    .Settings.StopBits = OpenNETCF.IO.Serial.StopBits.One
                    .InputLen = 0
                    .Open()
                    If .IsOpen Then
                        ConnexionGPS = True
                    End If
                End With
            Catch e As Exception
                ' On failure ConnexionGPS stays False, so the icon drawn below still shows the
                ' disconnected state.
                MsgBox(Textes(14))
            End Try
        Else
            Try
                ' Errors from closing are ignored, so the state below is always reset.
                DeconnexionDuGPS()
            Catch e As Exception
            End Try
            ConnexionGPS = False
            ' Reminders and the data watchdog are stopped, and the parser is cleared, so nothing
            ' stale is shown or sounded after disconnection.
            RappelDepassement.Enabled = False
            RappelPerteSync.Enabled = False
            TimerCom.Enabled = False
            GPS.RAZ(True)
            Transmit = False
        End If
        ' Redrawn in every case, including a failed open, so the icon matches ConnexionGPS.
        AfficheConnexionGPS(True)
    End Sub

    Public Sub DeconnexionDuGPS()
        ComPort.Close()
    End Sub

    Private Sub ComPort_DataReceived() Handles ComPort.DataReceived
        ' Reads whatever the port holds; empty reads are ignored, so Transmit is set only when
        ' bytes actually arrived.
        Dim Value As Byte() = New Byte(ComPort.InBufferCount - 1) {}
        Value = ComPort.Input
        If Value.Length > 0 Then
            Transmit = True
            BufferASCII = System.Text.Encoding.ASCII.GetString(Value, 0, Value.Length)
            AnalyseSerialPort()
        End If
    End Sub

    ''' <summary>
    ''' Splits the chunk on '$' and stitches the pieces to BufferCom. Example: with BufferCom
    ''' "$GPGGA,12" and a chunk "34" + CrLf + "$GPRMC,5", the text "$GPGGA,1234" + CrLf is submitted
    ''' and BufferCom becomes "$GPRMC,5". A chunk without '$' is only appended, and the very first
    ''' submission holds whatever came before the first '$'.
    ''' </summary>
    Private Sub AnalyseSerialPort()
        Dim Ligne As String = BufferASCII
        Dim Trame() As String = Ligne.Split("$"c)
        Dim i As Integer
        If Trame.Length = 1 Then
            BufferCom = BufferCom & Trame(0)
        Else
            BufferCom = BufferCom & Trame(0)
            SoumetTrame(BufferCom)
            ' Middle pieces are complete sentences, so each is submitted with its '$' put back;
            ' the last piece may be cut and waits in BufferCom.
            For i = 1 To Trame.Length - 2
                SoumetTrame("$" & Trame(i))
            Next
            BufferCom = "$" & Trame(Trame.Length - 1)
        End If
    End Sub

    Private Sub SoumetTrame(ByVal _BufferCom As String)
        ' The raw text is traced first, without a line break, so the verdict below lands on the
        ' same trace line.
        EcrireTrace(_BufferCom, False)
        Try
            ' AlimNMEA returning 0 is traced as an invalid sentence and 1 as an unknown one; other
            ' codes leave no mark. Parser exceptions are written to the trace instead of reaching
            ' the serial event.
            Select Case GPS.AlimNMEA(_BufferCom)
                Case 0
                    EcrireTrace("-- Trame invalide --", True)
                Case 1
                    EcrireTrace("-- Trame inconnue --", True)
                Case Else
            End Select
        Catch e As Exception
            EcrireTrace(e.Message, True)
        End Try
    End Sub

    Private Sub MajEtControle_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MajEtControle.Tick
        ' While connected, each tick resets the system idle timer.
        If ConnexionGPS Then Commun.MIROVAN.SystemIdle.SystemIdleTimerReset()

        ' Turning TimerCom off here and on again at the end of the tick restarts its countdown, so
        ' TimerCom_Tick runs only when its interval passes without a tick that saw data.
        If Transmit And TimerCom.Enabled Then
            TimerCom.Enabled = False
        End If

        ' Without a fix: clear the parser's values but keep the connection state, show the
        ' satellites panel, blink the speed, and sound the loss once, after which RappelPerteSync
        ' repeats it.
        If GPS.EtatGPS = 0 Then ' Pas de synchro GPS
            GPS.RAZ(False)
            TypeBasEcran = 3
            If ConnexionGPS And Not RappelPerteSync.Enabled Then
                JouerSon_async(Configuration.SonPertePos)
                RappelPerteSync.Enabled = True
            End If
            ClignoteVitesse = True
        Else
            TypeBasEcran = TypeBasEcranSave
            RappelPerteSync.Enabled = False
            ClignoteVitesse = False
            ' The first fix with a usable position triggers the POI area lookup, if loading has
            ' finished, and the automatic stats start, once per run.
            If PremiereSynchro And GPS.Latitude_num <> 0 And GPS.Longitude_num <> 0 Then
                If IsPOIActif Then
                    If POI.Etat > 1 Then
                        POI.DetermineCarre(GPS.Latitude_num, GPS.Longitude_num)
                    End If
                End If
                If Configuration.StatsActive And Configuration.StatsAutoStart Then
                    DemarrageAutoStats()
                End If
                PremiereSynchro = False
            End If
        End If

        ' Radar search runs on every tick with a fix, using position, course and speed.
        If IsPOIActif And GPS.EtatGPS > 0 Then
            POI.ChercheRadarEnVue(GPS.Latitude_num, GPS.Longitude_num, GPS.Cap, GPS.Vitesse)
            If POI.RadarEnVue Then
                ' Each alert plays once per flag: clearing the flag stops it repeating on later
                ' ticks. A value of 10 with both flags still set plays both sounds in the same
                ' tick. Type "RF" picks the radar sounds, any other type the "possible" ones.
                If POI.RadarImpact <= 32 And POI.Alerte30 Then
                    If POI.RadarType = "RF" Then
                        JouerSon_async(Configuration.SonRadar30)
                    Else
                        JouerSon_async(Configuration.SonRadarPossible30)
                    End If
                    POI.Alerte30 = False
                End If
                If POI.RadarImpact <= 11 And POI.Alerte10 Then
                    If POI.RadarType = "RF" Then
                        JouerSon_async(Configuration.SonRadar10)
                    Else
                        JouerSon_async(Configuration.SonRadarPossible10)
                    End If
                    POI.Alerte10 = False
                End If
                ' Only lowers the limit, never raises it: the current value goes to the _sav field
                ' and the radar's limit replaces it. A tap on the bottom panel
                ' (Principale_MouseUp) puts it back.
                If Configuration.POIAdapteLimite And POI.RadarLimite > 0 Then
                    If Not Pluie And ChoixLimite.Limite > POI.RadarLimite Then
                        ChoixLimite.Limite_sav = ChoixLimite.Limite
                        ChoixLimite.Limite = POI.RadarLimite
                        AfficheMeteoPanneau(True)
                    End If
                    If Pluie And ChoixLimite.LimitePluie > POI.RadarLimite Then
                        ChoixLimite.LimitePluie_sav = ChoixLimite.LimitePluie
                        ChoixLimite.LimitePluie = POI.RadarLimite
                        AfficheMeteoPanneau(True)
                    End If
                End If
            End If
        End If

        Dim Soustrait As Integer
        If Pluie Then
            ' In rain, Limite - Soustrait equals LimitePluie, so one formula serves both modes.
            ' Example: Limite 130 and LimitePluie 110 give Soustrait 20.
            Soustrait = ChoixLimite.Limite - ChoixLimite.LimitePluie
        Else
            Soustrait = 0
        End If

        ' Any system other than "METRIQUE" uses mph for speed.
        If ListePays.Systeme = "METRIQUE" Then
            Vitesse = CInt(GPS.Vitesse)
            Vitesse_double = GPS.Vitesse
        Else
            Vitesse = CInt(GPS.Vitesse_mph)
            Vitesse_double = GPS.Vitesse_mph
        End If

        ' The index advances before the write, so IndiceTabVitesse always names the newest sample.
        IndiceTabVitesse = (IndiceTabVitesse + 1) Mod 20
        TabVitesse(IndiceTabVitesse) = Vitesse
        ' Warning threshold is Limite - Anticipation - Soustrait. Example, metric with limit 90,
        ' anticipation 2 and no rain: 88 km/h stays green, 89 to 93 is orange, 94 and above is
        ' red. For "US" the margin is 3.11, so with limit 65 and no anticipation, 66 to 68 is
        ' orange and 69 is red.
        If Vitesse > ChoixLimite.Limite - Configuration.Anticipation - Soustrait Then
            ' And binds tighter than Or here, so each system is tested only against its own
            ' margin.
            If ListePays.Systeme = "METRIQUE" And Vitesse > ChoixLimite.Limite - Configuration.Anticipation - Soustrait + 5 Or ListePays.Systeme = "US" And Vitesse > ChoixLimite.Limite - Configuration.Anticipation - Soustrait + 3.11 Then
                ' On entering red, the first argument to Stats.Depassement is 1 when no reminder
                ' is running (coming straight from green) and 0 when one is (coming from orange).
                ' While already red, later ticks record nothing. The amount is measured against
                ' the limit without anticipation.
                If Not ExcesVitesse Then
                    If Not RappelDepassement.Enabled Then
                        Stats.Depassement(1, Vitesse_double - (ChoixLimite.Limite - Soustrait), ListePays.Systeme)
                    Else
                        Stats.Depassement(0, Vitesse_double - (ChoixLimite.Limite - Soustrait), ListePays.Systeme)
                    End If
                    JouerSon_async(Configuration.SonExces)
                    ExcesVitesse = True
                    DepassementVitesse = True
                    ' Red repeats its sound every 10 seconds through RappelDepassement.
                    RappelDepassement.Interval = 10000
                    RappelDepassement.Enabled = True
                End If
                TabCouleur(IndiceTabVitesse) = System.Drawing.Color.Red
            Else
                ' Entering orange from green, or coming down from red, records with 1 and sets a
                ' 60-second reminder; the alert sound plays only when coming from green. Staying
                ' orange records with 0 on every tick. Example: limit 90, speed 89 records -1.
                If Not DepassementVitesse Or ExcesVitesse Then
                    Stats.Depassement(1, Vitesse_double - (ChoixLimite.Limite - Soustrait), ListePays.Systeme)
                    If Not ExcesVitesse Then JouerSon_async(Configuration.SonAlerte)
                    ExcesVitesse = False
                    DepassementVitesse = True
                    RappelDepassement.Interval = 60000
                    RappelDepassement.Enabled = True
                Else
                    Stats.Depassement(0, Vitesse_double - (ChoixLimite.Limite - Soustrait), ListePays.Systeme)
                End If
                TabCouleur(IndiceTabVitesse) = System.Drawing.Color.Orange
            End If
        Else
            ' Below the threshold, every warning state and its reminder are cleared in one step.
            RappelDepassement.Enabled = False
            DepassementVitesse = False
            ExcesVitesse = False
            TabCouleur(IndiceTabVitesse) = System.Drawing.Color.LightGreen
        End If

        ' Drawing comes after the state changes above, so the colors match this tick's verdict.
        MiseAJourPanel()

        ' Cleared only after drawing, so the indicator light shows whether data came in during the
        ' last tick.
        Transmit = False

        If Not TimerCom.Enabled Then
            TimerCom.Enabled = True
        End If
    End Sub

    Private Sub RappelDepassement_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RappelDepassement.Tick
        ' Repeats the sound of the current state: the excess sound in red, the alert sound in
        ' orange.
        If ExcesVitesse Then
            JouerSon_async(Configuration.SonExces)
        Else
            JouerSon_async(Configuration.SonAlerte)
        End If
    End Sub

    Private Sub RappelPerteSync_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RappelPerteSync.Tick
        JouerSon_async(Configuration.SonPertePos)
    End Sub

    ''' <summary>
    ''' Reached only when no data has restarted TimerCom for a whole interval; it clears the
    ''' parser's data.
    ''' </summary>
    Private Sub TimerCom_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerCom.Tick
        GPS.RAZ(True)
    End Sub

    Private Sub CapturePosition_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CapturePosition.Tick
        ' Disarms itself first, so one key press saves at most one waypoint.
        CapturePosition.Enabled = False
        If ListePays.Systeme = "METRIQUE" Then
            ' Position and course come from the S_-prefixed values read from GPS, while speed is
            ' the live value in the country's unit.
            SauvePosition(GPS.S_Latitude_num, GPS.S_LatitudeHemisphere, GPS.S_Longitude_num, GPS.S_LongitudeHemisphere, GPS.S_Cap, GPS.Vitesse, Textes(22))
        Else
            SauvePosition(GPS.S_Latitude_num, GPS.S_LatitudeHemisphere, GPS.S_Longitude_num, GPS.S_LongitudeHemisphere, GPS.S_Cap, GPS.Vitesse_mph, Textes(23))
        End If
    End Sub

    Private Sub JouerSon_async(ByVal FichierSon As String)
        If Not Son Then Exit Sub
        ' Sound is started with a fixed flag value and no module handle; the call's result is not
        ' checked.
        WCE_PlaySound(FichierSon, IntPtr.Zero, Fix(131073))
    End Sub

    Private Sub MiseAJourPanel()
        ' A change of overspeed state changes the whole background color, so it needs a full
        ' redraw; otherwise only the changed items are refreshed.
        If DepassementVitesse_prev <> DepassementVitesse Or ExcesVitesse_prev <> ExcesVitesse Then
            DepassementVitesse_prev = DepassementVitesse
            ExcesVitesse_prev = ExcesVitesse
            DessineToutEcran()
        Else
            DessineEcranPartiel()
        End If
    End Sub

    ''' <summary>
    ''' Only the menus and the log button are translated here; the other texts are read from Textes
    ''' when they are drawn.
    ''' </summary>
    Private Sub Init_Langue()
        MenuOptions.Text = Textes(0)
        MenuConfiguration.Text = Textes(1)
        MenuAPropos.Text = Textes(2)
        MenuQuitter.Text = Textes(3)
        ButtonLog.Text = Textes(13)
    End Sub

#Region "Affichages"

    ''' <summary>
    ''' Composes every item into Ecran through e and then copies the whole bitmap to the form. The
    ''' helpers are called with False so they draw into this e and leave the copying to the end.
    ''' </summary>
    Private Sub DessineToutEcran()
        e = System.Drawing.Graphics.FromImage(Ecran)
        AfficheFond()
        AfficheMeteoPanneau(False)
        If PleinEcran Then
            ' In full screen the "restreint" picture is drawn at EcranInfo, otherwise the "plein"
            ' one; EcranInfo is the box tapped to call BasculeEcran.
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.ecran_restreint.png"))
        Else
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.ecran_plein.png"))
        End If
        e.DrawImage(Image, EcranInfo.X, EcranInfo.Y)
        Image.Dispose()
        AfficheVoyant()
        If IsPOIActif Then AffichePOI(False)
        If IsStatsActive Then AfficheStats(False)
        AfficheSon(False)
        AfficheConnexionGPS(False)
        AfficheJourNuit(False)

        ' Vitesse
        Dim VitesseString As String = Vitesse.ToString
        ' When blinking, every other full redraw leaves the speed out.
        If ClignoteVitesse Then
            If CompteurClignote Then
                VitesseString = ""
                CompteurClignote = False
            Else
                CompteurClignote = True
            End If
        Else
            CompteurClignote = False
        End If

        If Nuit Then
            Brosse.Color = WhiteSmoke
        Else
            Brosse.Color = Configuration.DonneCouleur
        End If
        ' Right-aligned on VitesseInfo.X: a wider number starts further left, while the unit label
        ' starts at a fixed point.
        SizeF = e.MeasureString(VitesseString, FonteVitesse)
        e.DrawString(VitesseString, FonteVitesse, Brosse, VitesseInfo.X - SizeF.Width, VitesseInfo.Y)
        If ListePays.Systeme = "METRIQUE" Then
            e.DrawString(Textes(22), FonteLabelVitesse, Brosse, UniteVitesseInfo.X, UniteVitesseInfo.Y)
        Else
            e.DrawString(Textes(23), FonteLabelVitesse, Brosse, UniteVitesseInfo.X, UniteVitesseInfo.Y)
        End If

        ' Heure
        If Configuration.CheckHeure.Checked Then
            ' Short time in the current culture, centred on HeureInfo.X.
            Dim Heure As String = DateTime.Now.ToString("t", DateTimeFormatInfo.CurrentInfo())
            SizeF = e.MeasureString(Heure, FonteHeureAlt)
            e.DrawString(Heure, FonteHeureAlt, Brosse, HeureInfo.X - SizeF.Width / 2, HeureInfo.Y)
        End If

        ' Altitude
        If Configuration.CheckAltitude.Checked Then
            Dim Altitude As String
            ' Altitude is shown only with at least 4 satellites, otherwise "---". Int rounds down,
            ' so 123.7 shows 123 and -2.5 shows -3.
            If GPS.NbSats >= 4 Then
                If ListePays.Systeme = "METRIQUE" Then
                    Altitude = Int(GPS.Altitude + Configuration.CorrectionAltitude)
                Else
                    Altitude = Int(GPS.Altitude_ft + Configuration.CorrectionAltitude)
                End If
                SizeF = e.MeasureString(Altitude, FonteHeureAlt)
                e.DrawString(Altitude, FonteHeureAlt, Brosse, AltitudeInfo.X - SizeF.Width, AltitudeInfo.Y)
            Else
                SizeF = e.MeasureString("---", FonteHeureAlt)
                e.DrawString("---", FonteHeureAlt, Brosse, AltitudeInfo.X - SizeF.Width, AltitudeInfo.Y)
            End If
            If ListePays.Systeme = "METRIQUE" Then
                e.DrawString(Textes(5), FonteHeureAlt, Brosse, UniteAltitudeInfo.X, UniteAltitudeInfo.Y)
            Else
                e.DrawString(Textes(4), FonteHeureAlt, Brosse, UniteAltitudeInfo.X, UniteAltitudeInfo.Y)
            End If
        End If

        ' Status
        SizeF = e.MeasureString(GPS.Status, FonteNormale)
        e.DrawString(GPS.Status, FonteNormale, Brosse, StatusInfo.X - SizeF.Width / 2, StatusInfo.Y)

        ' Mode
        e.DrawString(GPS.Mode, FonteNormale, Brosse, ModeInfo.X, ModeInfo.Y)

        ' Satellites
        SizeF = e.MeasureString(GPS.NbSats.ToString, FonteNormale)
        e.DrawString(GPS.NbSats.ToString, FonteNormale, Brosse, SatsInfo.X - SizeF.Width, SatsInfo.Y)
        e.DrawString(Textes(6), FonteNormale, Brosse, UniteSatsInfo.X, UniteSatsInfo.Y)

        If PleinEcran Then
            DessineBasEcran()
        End If

        ' The same field e is reused for the form's surface to copy the finished bitmap at 0,0.
        e.Dispose()
        e = Me.CreateGraphics
        e.DrawImage(Ecran, 0, 0)
        e.Dispose()
    End Sub


    ''' <summary>
    ''' Refreshes only what changed. AfficheFond first repaints the whole of Ecran, so the bitmap
    ''' afterwards holds valid pixels only in the regions redrawn in this pass, and each of these is
    ''' copied to the form through rect right after it is drawn.
    ''' </summary>
    Private Sub DessineEcranPartiel()
        e = System.Drawing.Graphics.FromImage(Ecran)
        f = Me.CreateGraphics

        AfficheFond()

        ' Voyant       
        If Transmit_prev <> Transmit Then
            Transmit_prev = Transmit
            AfficheVoyant()
            f.DrawImage(Ecran, VoyantInfo.X, VoyantInfo.Y, rect, System.Drawing.GraphicsUnit.Pixel)
        End If

        ' Connexion au GPS
        If ConnexionGPS_prev <> ConnexionGPS Or EtatGPS_prev <> GPS.EtatGPS Then
            ConnexionGPS_prev = ConnexionGPS
            EtatGPS_prev = GPS.EtatGPS
            AfficheConnexionGPS(False)
            f.DrawImage(Ecran, ConnexionGPSInfo.X, ConnexionGPSInfo.Y, rect, System.Drawing.GraphicsUnit.Pixel)
        End If

        ' Redrawn on every pass until loading ends, so the loading bar moves by 5 pixels per tick.
        If IsPOIActif And Not POI_OK Then
            AffichePOI(False)
            f.DrawImage(Ecran, POIInfo.X, POIInfo.Y, rect, System.Drawing.GraphicsUnit.Pixel)
        End If

        ' Vitesse
        Dim VitesseString As String = Vitesse.ToString
        ' In partial redraws the blanked speed is a single space rather than an empty string.
        If ClignoteVitesse Then
            If CompteurClignote Then
                VitesseString = " "
                CompteurClignote = False
            Else
                CompteurClignote = True
            End If
        Else
            CompteurClignote = False
        End If

        If Nuit Then
            Brosse.Color = WhiteSmoke
        Else
            Brosse.Color = Configuration.DonneCouleur
        End If
        SizeF = e.MeasureString(VitesseString, FonteVitesse)
        ' The refresh area is the 100 pixels left of VitesseInfo.X (30 to 130), which covers any
        ' right-aligned speed up to that width; the repainted background erases the previous
        ' digits.
        rect.X = VitesseInfo.X - 100
        rect.Y = VitesseInfo.Y
        rect.Width = 100
        rect.Height = SizeF.Height
        e.DrawString(VitesseString, FonteVitesse, Brosse, VitesseInfo.X - SizeF.Width, VitesseInfo.Y)
        f.DrawImage(Ecran, rect.X, rect.Y, rect, System.Drawing.GraphicsUnit.Pixel)

        ' Heure
        If Configuration.CheckHeure.Checked Then
            Dim Heure As String = DateTime.Now.ToString("t", DateTimeFormatInfo.CurrentInfo())
            ' The time is redrawn only when its text changes, for example at the change of minute.
            If Heure_prev <> Heure Then
                Heure_prev = Heure
                SizeF = e.MeasureString(Heure, FonteHeureAlt)
                rect.X = HeureInfo.X - 50
                rect.Y = HeureInfo.Y
                rect.Width = 100
                rect.Height = SizeF.Height
                e.DrawString(Heure, FonteHeureAlt, Brosse, HeureInfo.X - SizeF.Width / 2, HeureInfo.Y)
                f.DrawImage(Ecran, rect.X, rect.Y, rect, System.Drawing.GraphicsUnit.Pixel)
            End If
        End If

        'Altitude
        If Configuration.CheckAltitude.Checked AndAlso (NbSats_prev <> GPS.NbSats Or Altitude_prev <> GPS.Altitude + Configuration.CorrectionAltitude) Then
            ' NbSats_prev is read here before the satellites block below updates it, so a change
            ' in satellite count also refreshes the altitude; moving that block above would lose
            ' that refresh.
            Altitude_prev = GPS.Altitude + Configuration.CorrectionAltitude
            Dim Altitude As String
            If GPS.NbSats >= 4 Then
                If ListePays.Systeme = "METRIQUE" Then
                    Altitude = Int(GPS.Altitude + Configuration.CorrectionAltitude)
                Else
                    Altitude = Int(GPS.Altitude_ft + Configuration.CorrectionAltitude)
                End If
                SizeF = e.MeasureString(Altitude, FonteHeureAlt)
                e.DrawString(Altitude, FonteHeureAlt, Brosse, AltitudeInfo.X - SizeF.Width, AltitudeInfo.Y)
            Else
                SizeF = e.MeasureString("---", FonteHeureAlt)
                e.DrawString("---", FonteHeureAlt, Brosse, AltitudeInfo.X - SizeF.Width, AltitudeInfo.Y)
            End If
            ' Copies the 60 pixels left of AltitudeInfo.X, from 94 to 154, where the right-aligned
            ' altitude is drawn.
            rect.X = AltitudeInfo.X - 60
            rect.Y = AltitudeInfo.Y
            rect.Width = 60
            rect.Height = SizeF.Height
            f.DrawImage(Ecran, rect.X, rect.Y, rect, System.Drawing.GraphicsUnit.Pixel)
        End If

        ' Status
        If Status_prev <> GPS.Status Then
            Status_prev = GPS.Status
            SizeF = e.MeasureString(GPS.Status, FonteNormale)
            ' The status text is centred on StatusInfo.X, so a 100-pixel area from X - 50 is
            ' copied.
            rect.X = StatusInfo.X - 50
            rect.Y = StatusInfo.Y
            rect.Width = 100
            rect.Height = SizeF.Height
            e.DrawString(GPS.Status, FonteNormale, Brosse, StatusInfo.X - SizeF.Width / 2, StatusInfo.Y)
            f.DrawImage(Ecran, rect.X, rect.Y, rect, System.Drawing.GraphicsUnit.Pixel)
        End If

        ' Mode
        If Mode_prev <> GPS.Mode Then
            Mode_prev = GPS.Mode
            SizeF = e.MeasureString(GPS.Mode, FonteNormale)
            rect.X = ModeInfo.X
            rect.Y = ModeInfo.Y
            rect.Width = 20
            rect.Height = SizeF.Height
            e.DrawString(GPS.Mode, FonteNormale, Brosse, ModeInfo.X, ModeInfo.Y)
            f.DrawImage(Ecran, rect.X, rect.Y, rect, System.Drawing.GraphicsUnit.Pixel)
        End If

        ' Satellites
        If NbSats_prev <> GPS.NbSats Then
            NbSats_prev = GPS.NbSats
            SizeF = e.MeasureString(GPS.NbSats.ToString, FonteNormale)
            rect.X = SatsInfo.X - 20
            rect.Y = SatsInfo.Y
            rect.Width = 20
            rect.Height = SizeF.Height
            e.DrawString(GPS.NbSats.ToString, FonteNormale, Brosse, SatsInfo.X - SizeF.Width, SatsInfo.Y)
            f.DrawImage(Ecran, rect.X, rect.Y, rect, System.Drawing.GraphicsUnit.Pixel)
        End If

        ' In full screen the bottom panel is redrawn and copied on every tick, since its content
        ' (graph, compass, battery) moves continuously.
        If PleinEcran Then
            DessineBasEcran()
            rect.X = BasEcranInfo.X
            rect.Y = BasEcranInfo.Y
            rect.Width = BasEcranInfo.Width
            rect.Height = BasEcranInfo.Height
            f.DrawImage(Ecran, rect.X, rect.Y, rect, System.Drawing.GraphicsUnit.Pixel)
        End If

        e.Dispose()
        f.Dispose()
    End Sub

    ' Dessine le panneau de la limite et l'indicateur de pluie
    Private Sub AfficheMeteoPanneau(ByVal Dessine As Boolean)

        ' With Dessine True this draws and copies on its own; with False it only draws into the e
        ' set up by the caller, as during DessineToutEcran.
        If Dessine Then
            e = System.Drawing.Graphics.FromImage(Ecran)
            AfficheFond()
        End If

        Dim Valeur As String
        If Pluie Then
            Valeur = ChoixLimite.LimitePluie
        Else
            Valeur = ChoixLimite.Limite
        End If
        ' The limit is passed as text and DessineUnPanneau draws one digit picture per character.
        DessineUnPanneau(Valeur, LimiteInfo)

        If Pluie Then
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.pluie_active.png"))
        Else
            If Nuit Then
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.pluie_inactive_nuit.png"))
            Else
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.pluie_inactive.png"))
            End If
        End If
        rect.X = MeteoInfo.X
        rect.Y = MeteoInfo.Y
        rect.Width = MeteoInfo.Width
        rect.Height = MeteoInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attr)
        Image.Dispose()

        If Dessine Then

            e.Dispose()
            e = Me.CreateGraphics
            ' rect is set again because DessineUnPanneau left it on the last digit; both boxes are
            ' then copied to the form.
            rect.X = MeteoInfo.X
            rect.Y = MeteoInfo.Y
            rect.Width = MeteoInfo.Width
            rect.Height = MeteoInfo.Height
            e.DrawImage(Ecran, MeteoInfo.X, MeteoInfo.Y, rect, System.Drawing.GraphicsUnit.Pixel)
            rect.X = LimiteInfo.X
            rect.Y = LimiteInfo.Y
            rect.Width = LimiteInfo.Width
            rect.Height = LimiteInfo.Height
            e.DrawImage(Ecran, LimiteInfo.X, LimiteInfo.Y, rect, System.Drawing.GraphicsUnit.Pixel)

            e.Dispose()
        End If
    End Sub

    Private Sub AffichePOI(ByVal Dessine As Boolean)
        ' Latches before drawing, so the first call after loading ends draws the icon without the
        ' bar and clears it on the screen.
        If POI.Etat > 1 Then POI_OK = True

        If Dessine Then
            e = System.Drawing.Graphics.FromImage(Ecran)
            AfficheFond()
        End If

        rect.X = POIInfo.X
        rect.Y = POIInfo.Y
        rect.Width = POIInfo.Width
        rect.Height = POIInfo.Height
        ' The icon is drawn only once the POI object reports Etat above 0; the color key matches
        ' the background of the day or night picture.
        If IsPOIActif AndAlso POI.Etat > 0 Then
            If Nuit Then
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.radars_nuit.png"))
            Else
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.radars.png"))
            End If
            If Nuit Then
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attrBlack)
            Else
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attrWhite)
            End If
            Image.Dispose()

            ' Loading bar: a white 25 by 10 box with a green fill of POI_loading pixels and a
            ' black outline; the fill grows by 5 on each draw and wraps from 25 back to 0.
            If Not POI_OK Then
                Brosse.Color = Color.White
                e.FillRectangle(Brosse, POIInfo.X + 5, POIInfo.Y + 15, 25, 10)
                Brosse.Color = Color.LightGreen
                e.FillRectangle(Brosse, POIInfo.X + 5, POIInfo.Y + 15, POI_loading, 10)
                Crayon.Color = Color.Black
                e.DrawRectangle(Crayon, POIInfo.X + 5, POIInfo.Y + 15, 25, 10)
                POI_loading = (POI_loading + 5) Mod 30
            End If

        End If

        If Dessine Then

            e.Dispose()
            e = Me.CreateGraphics
            e.DrawImage(Ecran, POIInfo.X, POIInfo.Y, rect, System.Drawing.GraphicsUnit.Pixel)

            e.Dispose()
        End If

    End Sub

    Private Sub AfficheStats(ByVal Dessine As Boolean)
        If Dessine Then
            e = System.Drawing.Graphics.FromImage(Ecran)
            AfficheFond()
        End If

        ' Nothing is drawn when statistics are off, so the icon slot keeps the background.
        If Configuration.StatsActive Then
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.statistiques.png"))
            rect.X = StatsInfo.X
            rect.Y = StatsInfo.Y
            rect.Width = StatsInfo.Width
            rect.Height = StatsInfo.Height
            e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attr)
            Image.Dispose()
        End If

        If Dessine Then

            e.Dispose()
            e = Me.CreateGraphics
            e.DrawImage(Ecran, StatsInfo.X, StatsInfo.Y, rect, System.Drawing.GraphicsUnit.Pixel)

            e.Dispose()
        End If

    End Sub

    Private Sub AfficheSon(ByVal Dessine As Boolean)
        If Dessine Then
            e = System.Drawing.Graphics.FromImage(Ecran)
            AfficheFond()
        End If

        If Son Then
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.avec_son.png"))
        Else
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.sans_son.png"))
        End If
        rect.X = SonInfo.X
        rect.Y = SonInfo.Y
        rect.Width = SonInfo.Width
        rect.Height = SonInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attr)
        Image.Dispose()

        If Dessine Then
            e.Dispose()
            e = Me.CreateGraphics
            e.DrawImage(Ecran, SonInfo.X, SonInfo.Y, rect, System.Drawing.GraphicsUnit.Pixel)

            e.Dispose()
        End If
    End Sub

    Private Sub AfficheVoyant()
        ' Green light when data arrived since the last tick, red otherwise.
        If Transmit Then
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.voyant_vert.png"))
        Else
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.voyant_rouge.png"))
        End If

        rect.X = VoyantInfo.X
        rect.Y = VoyantInfo.Y
        rect.Width = VoyantInfo.Width
        rect.Height = VoyantInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attr)
        Image.Dispose()
    End Sub

    Private Sub AfficheConnexionGPS(ByVal Dessine As Boolean)

        If Dessine Then
            e = System.Drawing.Graphics.FromImage(Ecran)
            AfficheFond()
        End If

        ' Three icons: port closed, port open without a fix (EtatGPS 0), and port open with a fix.
        If ConnexionGPS Then
            If GPS.EtatGPS = 0 Then
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.GPSNormal.png"))
            Else
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.GPSOn.png"))
            End If
        Else
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.GPSOff.png"))
        End If

        rect.X = ConnexionGPSInfo.X
        rect.Y = ConnexionGPSInfo.Y
        rect.Width = ConnexionGPSInfo.Width
        rect.Height = ConnexionGPSInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attr)
        Image.Dispose()

        If Dessine Then
            e.Dispose()
            e = Me.CreateGraphics
            e.DrawImage(Ecran, ConnexionGPSInfo.X, ConnexionGPSInfo.Y, rect, System.Drawing.GraphicsUnit.Pixel)

            e.Dispose()
        End If

    End Sub

    Private Sub AfficheJourNuit(ByVal Dessine As Boolean)
        If Dessine Then
            e = System.Drawing.Graphics.FromImage(Ecran)
            AfficheFond()
        End If

        If Nuit Then
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.nuit.png"))
        Else
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.jour.png"))
        End If
        rect.X = JourNuitInfo.X
        rect.Y = JourNuitInfo.Y
        rect.Width = JourNuitInfo.Width
        rect.Height = JourNuitInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attr)
        Image.Dispose()

        If Dessine Then
            e.Dispose()
            e = Me.CreateGraphics
            e.DrawImage(Ecran, JourNuitInfo.X, JourNuitInfo.Y, rect, System.Drawing.GraphicsUnit.Pixel)

            e.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Draws the blank sign scaled into the given box, then the digit pictures. Example with
    ''' LimiteInfo.X 16: "50" puts "5" at 37 and "0" at 57, and "130" puts its digits at 29, 45 and
    ''' 63. Other lengths show only the blank sign.
    ''' </summary>
    Private Sub DessineUnPanneau(ByVal Limite As String, ByVal LimiteInfo As ImageInfo)

        Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.FondLimite.png"))
        rect.X = LimiteInfo.X
        rect.Y = LimiteInfo.Y
        rect.Width = LimiteInfo.Width
        rect.Height = LimiteInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attr)
        Image.Dispose()

        Select Case Limite.Length
            ' A single digit is drawn at its own size and without a color key, unlike the two- and
            ' three-digit cases.
            Case 1
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." & Limite & ".png"))
                e.DrawImage(Image, LimiteInfo.X + 31, LimiteInfo.Y + 29)
                Image.Dispose()
            Case 2
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." & Limite.Substring(0, 1) & ".png"))
                rect.X = LimiteInfo.X + 21
                rect.Y = LimiteInfo.Y + 29
                rect.Width = Image.Width
                rect.Height = Image.Height
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attrWhite)
                Image.Dispose()
                rect.X = LimiteInfo.X + 41
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." & Limite.Substring(1, 1) & ".png"))
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attrWhite)
                Image.Dispose()
            Case 3
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." & Limite.Substring(0, 1) & ".png"))
                rect.X = LimiteInfo.X + 13
                rect.Y = LimiteInfo.Y + 29
                rect.Width = Image.Width
                rect.Height = Image.Height
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attrWhite)
                Image.Dispose()
                rect.X = LimiteInfo.X + 29
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." & Limite.Substring(1, 1) & ".png"))
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attrWhite)
                Image.Dispose()
                rect.X = LimiteInfo.X + 47
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." & Limite.Substring(2, 1) & ".png"))
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attrWhite)
                Image.Dispose()
        End Select

    End Sub

#End Region

#Region "ECRANS"

    ''' <summary>
    ''' Moves the icon row back up by 54 pixels (for example ConnexionGPSInfo from 278 to 224); it
    ''' must only follow DecaleIconesBas.
    ''' </summary>
    Private Sub DecaleIconesHaut()
        ConnexionGPSInfo.Y -= 54
        VoyantInfo.Y -= 54
        POIInfo.Y -= 54
        StatsInfo.Y -= 54
        SonInfo.Y -= 54
        JourNuitInfo.Y -= 54
    End Sub

    ''' <summary>
    ''' Moves the icon row down by 54 pixels, below the bottom panel that starts at 217, for full
    ''' screen.
    ''' </summary>
    Private Sub DecaleIconesBas()
        ConnexionGPSInfo.Y += 54
        VoyantInfo.Y += 54
        POIInfo.Y += 54
        StatsInfo.Y += 54
        SonInfo.Y += 54
        JourNuitInfo.Y += 54
    End Sub

    ''' <summary>
    ''' Fills all of Ecran. Priority: red for excess, then orange for warning, then black at night,
    ''' then the cached picture or white. For example at night while speeding the background is red,
    ''' not black.
    ''' </summary>
    Private Sub AfficheFond()
        If DepassementVitesse Then
            If ExcesVitesse Then
                e.Clear(Color.Red)
            Else
                e.Clear(Color.Orange)
            End If
        ElseIf Nuit Then
            e.Clear(Color.Black)
        Else
            If Configuration.ImageFond Then
                e.DrawImage(CacheImageFond, 0, 0)
            Else
                e.Clear(Color.White)
            End If
        End If
    End Sub

    Private Sub MiseEnCacheImageFond()
        ' A custom picture that fails to load turns the custom option off and falls back to the
        ' embedded background.
        If Configuration.ImageFondPerso And Not Configuration.NomImageFondPerso = "" Then
            Try
                CacheImageFond = New Bitmap(Configuration.NomImageFondPerso)
            Catch
                Configuration.ImageFondPerso = False
                CacheImageFond = New Bitmap(a.GetManifestResourceStream("VitesseLimite.fond.jpg"))
            End Try
        Else
            CacheImageFond = New Bitmap(a.GetManifestResourceStream("VitesseLimite.fond.jpg"))
        End If
    End Sub

    Private Sub DessineBasEcran()

        ' An approaching radar replaces whichever panel the user chose.
        If IsPOIActif AndAlso POI.RadarEnVue Then
            DessineApprochePOI()
        Else
            Select Case TypeBasEcran
                Case 0
                    DessineGraphique()
                Case 1
                    DessineBoussole()
                Case 2
                    DessineStats()
                Case 3
                    DessineSat()
                Case 4
                    DessineBatterie()
            End Select
        End If

    End Sub

    ''' <summary>
    ''' Draws a box with a one-pixel border and then 20 bars, 9 pixels wide and 11 pixels apart,
    ''' with the newest sample on the right.
    ''' </summary>
    Private Sub DessineGraphique()

        rect.X = GraphiqueInfo.X
        rect.Y = GraphiqueInfo.Y
        rect.Width = GraphiqueInfo.Width
        rect.Height = GraphiqueInfo.Height

        If Nuit Then
            Brosse.Color = White
        Else
            Brosse.Color = Black
        End If

        e.FillRectangle(Brosse, GraphiqueInfo.X, GraphiqueInfo.Y, GraphiqueInfo.Width, GraphiqueInfo.Height)

        If Nuit Then
            Brosse.Color = Black
            Crayon.Color = Snow
        Else
            Brosse.Color = White
            Crayon.Color = Black
        End If

        e.FillRectangle(Brosse, GraphiqueInfo.X + 1, GraphiqueInfo.Y + 1, GraphiqueInfo.Width - 2, GraphiqueInfo.Height - 2)

        ' Indice is the bar position from 19 (right) down to 0. The first loop walks from the
        ' newest slot back to 0, the second from 19 back to just after the newest. Example with
        ' IndiceTabVitesse 5: slots 5 to 0 take positions 19 to 14, and slots 19 to 6 take
        ' positions 13 to 0.
        Dim Indice As Integer = 19

        rect.Width = 9

        For i As Integer = IndiceTabVitesse To 0 Step -1
            ' Bar height is speed / 3.25, so 130 gives the full 40-pixel box height and 65 gives
            ' 20. Bars grow up from the bottom edge Y2.
            rect.Height = CInt(TabVitesse(i) / 3.25)
            rect.X = Indice * 11 + GraphiqueInfo.X + 1
            rect.Y = GraphiqueInfo.Y2 - rect.Height
            Brosse.Color = TabCouleur(i)
            e.FillRectangle(Brosse, rect)

            Indice -= 1
        Next


        For i As Integer = 19 To IndiceTabVitesse + 1 Step -1
            rect.Height = CInt(TabVitesse(i) / 3.25)
            rect.X = Indice * 11 + GraphiqueInfo.X + 2
            rect.Y = GraphiqueInfo.Y2 - rect.Height
            Brosse.Color = TabCouleur(i)
            e.FillRectangle(Brosse, rect)

            Indice -= 1
        Next
    End Sub

    Private Sub DessineBoussole()

        ' Course in degrees converted to radians for Sin and Cos; screen Y grows downward, so the
        ' formulas below use -Cos for the upward component.
        Dim RadCap As Double = (GPS.Cap * Math.PI) / 180.0

        If Nuit Then
            Brosse.Color = WhiteSmoke
        Else
            Brosse.Color = Configuration.DonneCouleur
        End If

        Dim CentrageEstOuest As Integer
        Dim CentrageLatitude As Object
        Dim CentrageLongitude As Object
        Dim CentrageNord As Object
        Dim CentrageSud As Object

        ' Calcul du décentrage horizontal pour aligner les éléments textuels de gauche à droite
        Dim SizeFEstOuest As Size = e.MeasureString(Textes(8), FonteNormale).ToSize
        Dim SizeFLatitudeLongitude As Size = e.MeasureString(Textes(9), FonteNormale).ToSize
        ' Values start after the wider of the two labels, so both columns line up whatever the
        ' language.
        CentrageEstOuest = Math.Max(SizeFEstOuest.Width, SizeFLatitudeLongitude.Width)

        e.DrawString(Textes(8), FonteNormale, Brosse, LatitudeInfo.X, LatitudeInfo.Y)
        e.DrawString(Textes(9), FonteNormale, Brosse, LongitudeInfo.X, LongitudeInfo.Y)

        e.DrawString(" : " & GPS.Latitude_txt & GPS.LatitudeHemisphere, FonteNormale, Brosse, LatitudeInfo.X + CentrageEstOuest, LatitudeInfo.Y)
        e.DrawString(" : " & GPS.Longitude_txt & GPS.LongitudeHemisphere, FonteNormale, Brosse, LongitudeInfo.X + CentrageEstOuest, LongitudeInfo.Y)

        SizeF = e.MeasureString(Textes(16), FonteNormale)
        ' Compass letters from Textes 16 to 19 are placed above, below, right of and left of the
        ' dial.
        e.DrawString(Textes(16), FonteNormale, Brosse, Boussole.CentreX - SizeF.Width / 2 + 1, Boussole.Y - 14)
        SizeF = e.MeasureString(Textes(17), FonteNormale)
        e.DrawString(Textes(17), FonteNormale, Brosse, Boussole.CentreX - SizeF.Width / 2 + 1, Boussole.Y2 - 1)
        e.DrawString(Textes(18), FonteNormale, Brosse, Boussole.X2 + 3, Boussole.CentreY - 8)
        SizeF = e.MeasureString(Textes(19), FonteNormale)
        e.DrawString(Textes(19), FonteNormale, Brosse, Boussole.X - 1 - SizeF.Width, Boussole.CentreY - 8)

        If Nuit Then
            Brosse.Color = WhiteSmoke
        Else
            Brosse.Color = White
        End If
        Crayon.Color = Black

        Dim rectBoussole As Rectangle = New Rectangle(Boussole.X + 1, Boussole.Y + 1, Boussole.Width - 2, Boussole.Height - 2)
        e.FillEllipse(Brosse, rectBoussole)
        e.DrawEllipse(Crayon, rectBoussole)

        e.DrawLine(Crayon, Boussole.X, Boussole.CentreY, Boussole.X + 5, Boussole.CentreY)
        e.DrawLine(Crayon, Boussole.X + Boussole.Width, Boussole.CentreY, Boussole.X + Boussole.Width - 5, Boussole.CentreY)
        e.DrawLine(Crayon, Boussole.CentreX, Boussole.Y, Boussole.CentreX, Boussole.Y + 5)
        e.DrawLine(Crayon, Boussole.CentreX, Boussole.Y + Boussole.Height, Boussole.CentreX, Boussole.Y + Boussole.Height - 5)

        Brosse.Color = Color.Red


        ' Arrow polygon: a tip 19 pixels out along the course, two rear corners 19 pixels out at
        ' 2.7 radians either side, and a notch 10 pixels behind the centre. At course 0 this gives
        ' (cx, cy-19), (cx-8, cy+17), (cx, cy+10) and (cx+8, cy+17); at course 90 the tip is at
        ' (cx+19, cy).
        CentrageLatitude = New System.Drawing.Point((Math.Sin(RadCap) * 19) + Boussole.CentreX, (Math.Cos(RadCap) * -19) + Boussole.CentreY)
        CentrageLongitude = New System.Drawing.Point((Math.Sin(RadCap - 2.7) * 19) + Boussole.CentreX, (Math.Cos(RadCap - 2.7) * -19) + Boussole.CentreY)
        CentrageNord = New System.Drawing.Point((Math.Sin(RadCap) * -10) + Boussole.CentreX, (Math.Cos(RadCap) * 10) + Boussole.CentreY)
        CentrageSud = New System.Drawing.Point((Math.Sin(RadCap + 2.7) * 19) + Boussole.CentreX, (Math.Cos(RadCap + 2.7) * -19) + Boussole.CentreY)
        Dim pts() As System.Drawing.Point = New System.Drawing.Point(3) {CentrageLatitude, _
              CentrageLongitude, CentrageNord, _
              CentrageSud}
        e.FillPolygon(Brosse, pts)

    End Sub

    Private Sub DessineStats()
        If Nuit Then
            Brosse.Color = WhiteSmoke
        Else
            Brosse.Color = Configuration.DonneCouleur
        End If

        ' The values start after the widest of the three labels, so they line up in every
        ' language.
        Dim CentrageMoyenneMaxDistance As Integer
        Dim SizeFVitesseMoyenne As Size = e.MeasureString(Textes(10), FonteNormale).ToSize
        Dim SizeFVitesseMax As Size
        SizeFVitesseMax = e.MeasureString(Textes(11), FonteNormale).ToSize
        Dim largeurlibellé1 As Integer = Math.Max(SizeFVitesseMoyenne.Width, SizeFVitesseMax.Width)
        Dim SizeFDistance As Size
        SizeFDistance = e.MeasureString(Textes(12), FonteNormale).ToSize
        CentrageMoyenneMaxDistance = Math.Max(largeurlibellé1, SizeFDistance.Width)

        e.DrawString(Textes(10), FonteNormale, Brosse, VitesseMoyenneInfo.X, VitesseMoyenneInfo.Y)
        e.DrawString(Textes(11), FonteNormale, Brosse, VitesseMaxInfo.X, VitesseMaxInfo.Y)
        e.DrawString(Textes(12), FonteNormale, Brosse, DistanceInfo.X, DistanceInfo.Y)

        ' The unit comes from the stats combo: index 1 gives mph and miles, anything else km/h and
        ' km, independent of the country's system.
        If Configuration.ComboStatsSysteme.SelectedIndex = 1 Then
            e.DrawString(" : " & Stats.VitesseMoyenne_mph.ToString("##0.0", FormatNombre) & " mph", FonteNormale, Brosse, VitesseMoyenneInfo.X + CentrageMoyenneMaxDistance, VitesseMoyenneInfo.Y)
            e.DrawString(" : " & Stats.VitesseMax_mph.ToString("##0.0", FormatNombre) & " mph", FonteNormale, Brosse, VitesseMaxInfo.X + CentrageMoyenneMaxDistance, VitesseMaxInfo.Y)
            e.DrawString(" : " & Stats.DistanceParcourue_miles.ToString("###0.000", FormatNombre) & " miles", FonteNormale, Brosse, DistanceInfo.X + CentrageMoyenneMaxDistance, DistanceInfo.Y)
        Else
            e.DrawString(" : " & Stats.VitesseMoyenne_kmh.ToString("##0.0", FormatNombre) & " km/h", FonteNormale, Brosse, VitesseMoyenneInfo.X + CentrageMoyenneMaxDistance, VitesseMoyenneInfo.Y)
            e.DrawString(" : " & Stats.VitesseMax_kmh.ToString("##0.0", FormatNombre) & " km/h", FonteNormale, Brosse, VitesseMaxInfo.X + CentrageMoyenneMaxDistance, VitesseMaxInfo.Y)
            e.DrawString(" : " & Stats.DistanceParcourue_km.ToString("###0.000", FormatNombre) & " km", FonteNormale, Brosse, DistanceInfo.X + CentrageMoyenneMaxDistance, DistanceInfo.Y)
        End If

    End Sub

    ''' <summary>
    ''' Draws a signal bar for each of up to 12 satellite slots over a framed background picture,
    ''' green when the satellite is used in the fix and red otherwise.
    ''' </summary>
    Private Sub DessineSat()
        rect.X = GraphSatsInfo.X
        rect.Y = GraphSatsInfo.Y
        rect.Width = GraphSatsInfo.Width
        rect.Height = GraphSatsInfo.Height

        If Nuit Then
            Brosse.Color = White
        Else
            Brosse.Color = Black
        End If

        e.FillRectangle(Brosse, GraphSatsInfo.X, GraphSatsInfo.Y, GraphSatsInfo.Width, GraphSatsInfo.Height)

        If Nuit Then
            Brosse.Color = Black
            Crayon.Color = Snow
        Else
            Brosse.Color = White
            Crayon.Color = Black
        End If

        e.FillRectangle(Brosse, GraphSatsInfo.X + 1, GraphSatsInfo.Y + 1, GraphSatsInfo.Width - 2, GraphSatsInfo.Height - 2)

        Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.fond_satellite.png"))
        rect.X = GraphSatsInfo.X + 1
        rect.Y = GraphSatsInfo.Y + 1
        rect.Width = GraphSatsInfo.Width - 2
        rect.Height = GraphSatsInfo.Height - 2
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attrWhite)
        Image.Dispose()

        Dim Fix As Boolean
        Dim Identifiant As String
        Dim Signal As Integer

        For i As Integer = 0 To 11
            Identifiant = GPS.SatInView(i)
            Signal = GPS.SatSNR(i)
            Fix = GPS.SatFix(i)

            ' Slots with no identifier or zero signal are left empty.
            If Identifiant <> "" And Signal > 0 Then
                If Fix Then
                    Brosse.Color = Color.Green
                    ' With the box height of 50, one signal unit is one pixel. Example: signal 25
                    ' puts the bar top at Y + 26 with height 23. Slot i starts at X + 6 + 16 × i,
                    ' so slot 11 ends at X + 192.
                    e.FillRectangle(Brosse, GraphSatsInfo.X + 6 + i * 16, CInt(GraphSatsInfo.Y + 1 + (GraphSatsInfo.Height - Signal * (GraphSatsInfo.Height / 50))), 10, CInt(Signal * (GraphSatsInfo.Height / 50) - 2))
                Else
                    Brosse.Color = Color.Red
                    e.FillRectangle(Brosse, GraphSatsInfo.X + 6 + i * 16, CInt(GraphSatsInfo.Y + 1 + (GraphSatsInfo.Height - Signal * (GraphSatsInfo.Height / 50))), 10, CInt(Signal * (GraphSatsInfo.Height / 50) - 2))
                End If

                Brosse.Color = Color.Black
                ' A two-character identifier is stacked vertically to fit the 10-pixel column; it
                ' is drawn in black and then in white one pixel up and left, which gives a shadow.
                If Identifiant.Length = 2 Then
                    e.DrawString(Identifiant.Substring(0, 1), FonteMSS6, Brosse, GraphSatsInfo.X + 9 + i * 16, GraphSatsInfo.Y2 - 17)
                    e.DrawString(Identifiant.Substring(1, 1), FonteMSS6, Brosse, GraphSatsInfo.X + 9 + i * 16, GraphSatsInfo.Y2 - 9)
                Else
                    e.DrawString(Identifiant, FonteMSS6, Brosse, GraphSatsInfo.X + 9 + i * 16, GraphSatsInfo.Y2 - 9)
                End If

                Brosse.Color = Color.White
                If Identifiant.Length = 2 Then
                    e.DrawString(Identifiant.Substring(0, 1), FonteMSS6, Brosse, GraphSatsInfo.X + 8 + i * 16, GraphSatsInfo.Y2 - 18)
                    e.DrawString(Identifiant.Substring(1, 1), FonteMSS6, Brosse, GraphSatsInfo.X + 8 + i * 16, GraphSatsInfo.Y2 - 10)
                Else
                    e.DrawString(Identifiant, FonteMSS6, Brosse, GraphSatsInfo.X + 8 + i * 16, GraphSatsInfo.Y2 - 10)
                End If
            End If
        Next
    End Sub

    Private Sub DessineBatterie()

        Dim _acsource As Byte
        Dim _batteryflag As Byte
        Dim _batterylifepercent As Byte
        ' Fills the mains flag and two charge levels; the second level is stored in the variable
        ' named _batteryflag and drawn as the second bar.
        Batterie.InfoBatteries(_acsource, _batterylifepercent, _batteryflag)

        ' Values above 100 are shown as empty bars.
        If _batterylifepercent > 100 Then _batterylifepercent = 0
        If _batteryflag > 100 Then _batteryflag = 0

        If _acsource = 1 Then
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.batterie_c.png"))
        Else
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.batterie.png"))
        End If
        rect.X = BatterieInfo.X
        rect.Y = BatterieInfo.Y
        rect.Width = BatterieInfo.Width
        rect.Height = BatterieInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attr)
        Image.Dispose()

        ' On mains the first bar is light blue; otherwise above 50 is green, below 30 red, and 30
        ' to 50 orange.
        If _acsource = 1 Then
            Brosse.Color = Color.LightBlue
        ElseIf _batterylifepercent > 50 Then
            Brosse.Color = Color.LightGreen
        ElseIf _batterylifepercent < 30 Then
            Brosse.Color = Color.Red
        Else
            Brosse.Color = Color.Orange
        End If

        Dim decalwidth
        Dim i As Integer
        decalwidth = 2

        ' Segment step: Int(170 / 20) = 8 pixels, giving 20 segments at most.
        Dim pas As Byte = Int(BatterieBarreInfo.Width / 20)

        ' One segment per 5 percent, rounded: 73 percent gives Round(14.6) = 15 segments. Each has
        ' grey 3D edges and a 4-pixel colored fill (8 - 2 - 2).
        For i = 0 To Math.Round(_batterylifepercent / 5) - 1
            Crayon.Color = Color.FromArgb(100, 100, 100)
            e.DrawLine(Crayon, BatterieBarreInfo.X + i * pas, BatterieBarreInfo.Y + 1, BatterieBarreInfo.X + i * pas, BatterieBarreInfo.Y2 - 1)
            e.DrawLine(Crayon, BatterieBarreInfo.X + i * pas + 1, BatterieBarreInfo.Y, BatterieBarreInfo.X + i * pas + pas - 2 - decalwidth, BatterieBarreInfo.Y)
            Crayon.Color = Color.FromArgb(70, 70, 70)
            e.DrawLine(Crayon, BatterieBarreInfo.X + i * pas + pas - 1 - decalwidth, BatterieBarreInfo.Y + 1, BatterieBarreInfo.X + i * pas + pas - 1 - decalwidth, BatterieBarreInfo.Y2 - 1)
            e.DrawLine(Crayon, BatterieBarreInfo.X + i * pas + 1, BatterieBarreInfo.Y2, BatterieBarreInfo.X + i * pas + pas - 2 - decalwidth, BatterieBarreInfo.Y2)
            e.FillRectangle(Brosse, BatterieBarreInfo.X + i * pas + 1, BatterieBarreInfo.Y + 1, pas - 2 - decalwidth, BatterieBarreInfo.Height - 2)
        Next

        Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.batterie2.png"))
        rect.X = BatterieInfo2.X
        rect.Y = BatterieInfo2.Y
        rect.Width = BatterieInfo2.Width
        rect.Height = BatterieInfo2.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attr)
        Image.Dispose()

        ' The second bar uses the same color thresholds but has no mains case.
        If _batteryflag > 50 Then
            Brosse.Color = Color.LightGreen
        ElseIf _batteryflag < 30 Then
            Brosse.Color = Color.Red
        Else
            Brosse.Color = Color.Orange
        End If

        For i = 0 To Math.Round(_batteryflag / 5) - 1
            Crayon.Color = Color.FromArgb(100, 100, 100)
            e.DrawLine(Crayon, BatterieBarreInfo2.X + i * pas, BatterieBarreInfo2.Y + 1, BatterieBarreInfo2.X + i * pas, BatterieBarreInfo2.Y2 - 1)
            e.DrawLine(Crayon, BatterieBarreInfo2.X + i * pas + 1, BatterieBarreInfo2.Y, BatterieBarreInfo2.X + i * pas + pas - 2 - decalwidth, BatterieBarreInfo2.Y)
            Crayon.Color = Color.FromArgb(70, 70, 70)
            e.DrawLine(Crayon, BatterieBarreInfo2.X + i * pas + pas - 1 - decalwidth, BatterieBarreInfo2.Y + 1, BatterieBarreInfo2.X + i * pas + pas - 1 - decalwidth, BatterieBarreInfo2.Y2 - 1)
            e.DrawLine(Crayon, BatterieBarreInfo2.X + i * pas + 1, BatterieBarreInfo2.Y2, BatterieBarreInfo2.X + i * pas + pas - 2 - decalwidth, BatterieBarreInfo2.Y2)
            e.FillRectangle(Brosse, BatterieBarreInfo2.X + i * pas + 1, BatterieBarreInfo2.Y + 1, pas - 2 - decalwidth, BatterieBarreInfo2.Height - 2)
        Next

    End Sub

    Private Sub DessineApprochePOI()

        If Nuit Then
            Brosse.Color = WhiteSmoke
        Else
            Brosse.Color = Configuration.DonneCouleur
        End If

        ' Positionne la voiture approchant du radar
        Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.voiture-13.png"))
        ' The car moves from left to right as the radar gets closer. With RadarDistance 0 its
        ' right edge sits at x = 220. With RadarDistance equal to GPS.Vitesse × 8.34, the car's
        ' right edge is at x = 0, just off the left side. For example, at Vitesse 100, a distance
        ' of 417 puts it halfway: x = 110 - Image.Width. The speed counts as at least 1 km/h, so
        ' when stopped, or when the fix is lost, the car stays off the left side.
        rect.X = CInt(((100 - (POI.RadarDistance * 100) / (Math.Max(GPS.Vitesse, 1) * 8.34)) * 220 / 100) - Image.Width)
        rect.Y = VehiculeInfo.Y
        rect.Width = Image.Width
        rect.Height = Image.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attrWhite)
        Image.Dispose()

        ' The radar picture stays at RadarInfo, whose X of 220 is where the car's right edge
        ' arrives at distance 0.
        Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.radar.png"))
        rect.X = RadarInfo.X
        rect.Y = RadarInfo.Y
        rect.Width = RadarInfo.Width
        rect.Height = RadarInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, System.Drawing.GraphicsUnit.Pixel, attrWhite)
        Image.Dispose()
    End Sub

#End Region

#Region "Trace"

    ' Initialise la trace

    Private Sub InitTrace()
        ' Restarts the trace with a header of port, speed, version and date; from now on every
        ' received sentence is appended.
        Trace = True
        TextTrace.Text = ""
        ScreenBuff.Length = 0
        EcrireTrace("Port Com : COM" & Format(Configuration.Port, "D"), True)
        EcrireTrace("Vitesse  : " & Format(Configuration.Debit, "D") & " bauds", True)
        EcrireTrace("Version  : " & Version, True)
        EcrireTrace("Date     : " & DateTime.Now.ToString("dd/MM/yyyy"), True)
        EcrireTrace("-----------------------------", True)
    End Sub

    ' Gère l'affichage de la trace

    Private Sub EcrireTrace(ByVal message As String, ByVal CrLf As Boolean)
        If Trace Then
            If CrLf Then
                ScreenBuff.Append(message & vbNewLine)
            Else
                ScreenBuff.Append(message)
            End If
            ' Invoke runs DisplayData on the form's thread and waits for it, so calls made from
            ' the serial event handler still update TextTrace there.
            Invoke(New EventHandler(AddressOf DisplayData))
        End If
    End Sub

    ''' <summary>
    ''' The whole buffer is copied each time, then the caret is moved to the end and scrolled into
    ''' view, so the newest line stays visible.
    ''' </summary>
    Private Sub DisplayData(ByVal sender As Object, ByVal e As EventArgs)
        With TextTrace
            .Text = ScreenBuff.ToString
            .SelectionStart = .Text.Length
            .ScrollToCaret()
        End With
    End Sub
#End Region

    Private Sub SauvePosition(ByVal _latitude As Double, ByVal _latitudeHemisphere As Char, ByVal _longitude As Double, ByVal _longitudeHemisphere As Char, ByVal _cap As Double, ByVal _vitesse As Double, ByVal _unite As String)
        Dim DateJour As String = DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss")
        Dim FichierWayPoint As String = fullAppPath & "\" & "Positions.txt"
        Dim LatitudeSigneImperatif As Double
        Dim LongitudeSigneImperatif As Double


        ' The text block and the waypoint get signed degrees: south and west become negative,
        ' whether or not the position comes signed. For example, 33.5 with "S" is written as
        ' "-33.50000° S".
        If _latitudeHemisphere = "S" Then
            LatitudeSigneImperatif = -Math.Abs(_latitude)
        Else
            LatitudeSigneImperatif = _latitude
        End If
        If _longitudeHemisphere = "W" Then
            LongitudeSigneImperatif = -Math.Abs(_longitude)
        Else
            LongitudeSigneImperatif = _longitude
        End If

        Try
            ' Opened in append mode, so each save adds a block to Positions.txt: a framed
            ' timestamp, four text lines, a GPX-style <wpt> line and a blank line.
            Using fs As New StreamWriter(FichierWayPoint, True, System.Text.Encoding.Default)
                fs.WriteLine("+---------------------+")
                fs.WriteLine("| " & DateJour & " |")
                fs.WriteLine("+---------------------+")
                fs.WriteLine(Textes(8) & " : " & LatitudeSigneImperatif.ToString("##0.00000", FormatNombre) & "° " & _latitudeHemisphere)
                fs.WriteLine(Textes(9) & " : " & LongitudeSigneImperatif.ToString("##0.00000", FormatNombre) & "° " & _longitudeHemisphere)
                fs.WriteLine(Textes(20) & " : " & _cap.ToString("##0", FormatNombre) & "°")
                fs.WriteLine(Textes(21) & " : " & _vitesse.ToString("##0", FormatNombre) & _unite)
                ' The waypoint name is the timestamp followed by the course rounded to whole
                ' degrees, for example "lat=\"-33.50000\"" with a name ending in " 270".
                fs.WriteLine("<wpt lat=" & Chr(34) & LatitudeSigneImperatif.ToString("##0.00000", FormatNombre) & Chr(34) & " lon=" & Chr(34) & LongitudeSigneImperatif.ToString("##0.00000", FormatNombre) & Chr(34) & "> <name>" & DateJour & " " & _cap.ToString("##0", FormatNombre) & "</name>" & " </wpt>")
                fs.WriteLine("")
                fs.Close()
            End Using
            ' The notification sound plays only after a successful write; any error is shown in a
            ' message box instead.
            JouerSon_async("\windows\notify.wav")
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub TimerStatistiques_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerStatistiques.Tick
        ' Samples are added only while a session is running and with more than 3 satellites, the
        ' same minimum of 4 the altitude display requires.
        If Stats.EnCours AndAlso GPS.NbSats > 3 Then
            Stats.AjouteIntervalle(GPS.Vitesse, GPS.Altitude + Configuration.CorrectionAltitude, GPS.Latitude_num, GPS.Longitude_num)
        End If
    End Sub

    ''' <summary>
    ''' Called once at the first fix when automatic start is set: counters are reset before the
    ''' session is marked running.
    ''' </summary>
    Private Sub DemarrageAutoStats()
        Stats.RAZ()
        Stats.EnCours = True
    End Sub

End Class
