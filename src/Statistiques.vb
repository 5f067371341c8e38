' Shows the trip statistics held by a Stats object in a fixed 240x300 layout of five coloured
' frames and a row of five image buttons, and writes them to a text file on request. Drawing is
' double-buffered. DessineToutEcran paints the static frames, labels and buttons into Ecran and
' copies that into CacheEcran. MiseAJourEcran runs on load, on paint and on each MajEcran tick; it
' restores that copy, writes the current values over it and copies Ecran to the form. The drawing
' helpers paint through the shared Graphics field e and reuse rect and Brosse, so a caller must
' point e at the right surface first. Units follow Configuration.StatsSysteme (0 metric, any other
' value mph, miles and feet), label texts follow the current culture's language, and in
' full-screen mode a 26-pixel title band sits above the layout with mouse hit tests shifted to
' match.
Imports System.Globalization
Imports System.Reflection
Imports System.IO
Imports System.Drawing.Imaging

Public Class Statistiques

    ''' <summary>
    ''' Read on load, on every paint and in every drawing pass. When True the window is maximized,
    ''' the Titre band is drawn at the top, and the layout and the button hit areas move down 26
    ''' pixels.
    ''' </summary>
    Public PleinEcran As Boolean = False
    ''' <summary>
    ''' Read only inside DessineToutEcran, where it chooses a black or white background for Ecran
    ''' and Titre. Labels and values stay black because they sit on the pastel frames.
    ''' </summary>
    Public Nuit As Boolean = False

    'Déclarations
    Private Stats As Stats
    ''' <summary>
    ''' Supplies StatsSysteme, which picks the units, and ComboStatsSysteme.SelectedIndex, which
    ''' Paint compares with systeme to decide whether the static layout must be rebuilt.
    ''' </summary>
    Private Configuration As Configuration
    ''' <summary>
    ''' Only the decimal separator is set, to a dot, so every value shown or saved uses a dot
    ''' whatever the culture. For example, 12.3456 km formats as 12.346 with ###0.000.
    ''' </summary>
    Private FormatNombre As New NumberFormatInfo
    ''' <summary>
    ''' Folder of the running assembly; SauveStats creates its report files there.
    ''' </summary>
    Dim fullAppPath As String
    ''' <summary>
    ''' Combo index recorded at the last full rebuild; Paint rebuilds only when the index has
    ''' changed.
    ''' </summary>
    Dim systeme As Integer
    ''' <summary>
    ''' Source of the embedded button images loaded by the Affiche routines.
    ''' </summary>
    Dim a As Assembly
    ''' <summary>
    ''' Scratch rectangle shared by WriteText and the Affiche routines. Each call overwrites it, so
    ''' its value holds only until the next drawing call.
    ''' </summary>
    Dim rect As New Rectangle
    ''' <summary>
    ''' Working buffer for the whole layout. Together with Titre, it is the only image copied to the
    ''' form.
    ''' </summary>
    Dim Ecran As Bitmap
    ''' <summary>
    ''' Copy of Ecran with static content only. Restoring it before each value pass erases the
    ''' previous values.
    ''' </summary>
    Dim CacheEcran As Bitmap
    ''' <summary>
    ''' Title band, 26 pixels high, shown only in full-screen mode above Ecran.
    ''' </summary>
    Dim Titre As Bitmap
    Dim SizeF As SizeF
    Dim Image As Bitmap
    Dim CacheImageFond As Bitmap
    ''' <summary>
    ''' Shared drawing surface for Dessine_Cadre, WriteText and the Affiche routines called with
    ''' False. It is reassigned in turn to Ecran, Titre, CacheEcran or the form's own Graphics, and
    ''' disposed after each stage.
    ''' </summary>
    Dim e As Graphics
    ''' <summary>
    ''' Its colour is overwritten by each helper before use, so no colour carries over between
    ''' calls.
    ''' </summary>
    Dim Brosse As New SolidBrush(Color.Black)
    ''' <summary>
    ''' Passed to every button DrawImage call.
    ''' </summary>
    Dim attr As New ImageAttributes
    Dim lowerColor As Color = Color.FromArgb(128, 128, 128)
    Dim upperColor As Color = Color.FromArgb(128, 128, 128)
    Dim attrWhite As New ImageAttributes
    Dim lowerColorWhite As Color = Color.FromArgb(255, 255, 255)
    Dim upperColorWhite As Color = Color.FromArgb(255, 255, 255)
    Dim attrBlack As New ImageAttributes
    Dim lowerColorBlack As Color = Color.FromArgb(0, 0, 0)
    Dim upperColorBlack As Color = Color.FromArgb(0, 0, 0)
    Dim Fonte9 As New Font("Microsoft Sans Serif", 9, FontStyle.Regular)
    Dim Fonte10b As New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
    Dim Fonte15 As New Font("Microsoft Sans Serif", 15, FontStyle.Bold)
    ''' <summary>
    ''' Horizontal anchors. Col2 (120) is the centre of the frames, which span x 8 to 232, and the
    ''' right edge of left-column values. Col4 (225) is the right edge of right-column values.
    ''' </summary>
    Private Const Col1 As Integer = 80
    Private Const Col2 As Integer = 120
    Private Const Col3 As Integer = 150
    Private Const Col4 As Integer = 225
    ''' <summary>
    ''' Row offsets inside a frame: rows sit 16, 29 and 45 pixels below the frame's top. Lig1 also
    ''' serves as the X of the left-column labels.
    ''' </summary>
    Private Const Lig1 As Integer = 16
    Private Const Lig2 As Integer = 29
    Private Const Lig3 As Integer = 45
    ''' <summary>
    ''' Centred on x 120 at y 2 inside the Titre bitmap.
    ''' </summary>
    Dim LabelTitre As New ImageInfo(Col2, 2, 0, 0)
    ''' <summary>
    ''' Frames are stacked with 6-pixel gaps, each Y derived from the one above: 8, then 8+44+6 =
    ''' 58, 124, 161 and 211. The last frame ends at 242, above the buttons at 253.
    ''' </summary>
    Dim Cadre1Info As New ImageInfo(8, 8, 224, 44)
    Dim Cadre2Info As New ImageInfo(8, Cadre1Info.Y + Cadre1Info.Height + 6, 224, 60)
    Dim Cadre3Info As New ImageInfo(8, Cadre2Info.Y + Cadre2Info.Height + 6, 224, 31)
    Dim Cadre4Info As New ImageInfo(8, Cadre3Info.Y + Cadre3Info.Height + 6, 224, 44)
    Dim Cadre5Info As New ImageInfo(8, Cadre4Info.Y + Cadre4Info.Height + 6, 224, 31)
    ''' <summary>
    ''' Headings sit one pixel above their frame's top and are centred on x 120. Left labels start
    ''' at x 16 and right labels at x 130; for example, LabelVitesseMoyenne lands at y 8+16 = 24 and
    ''' LabelTempsTotal at 58+45 = 103.
    ''' </summary>
    Dim LabelVitesse As New ImageInfo(Col2, Cadre1Info.Y - 1, 0, 0)
    Dim LabelVitesseMoyenne As New ImageInfo(Lig1, Cadre1Info.Y + Lig1, 0, 0)
    Dim LabelVitesseMax As New ImageInfo(130, Cadre1Info.Y + Lig1, 0, 0)
    Dim LabelVitesseMoyenneHA As New ImageInfo(Lig1, Cadre1Info.Y + Lig2, 0, 0)
    Dim LabelVitesseMin As New ImageInfo(130, Cadre1Info.Y + Lig2, 0, 0)
    Dim LabelTemps As New ImageInfo(Col2, Cadre2Info.Y - 1, 0, 0)
    Dim LabelHeureDepart As New ImageInfo(Lig1, Cadre2Info.Y + Lig1, 0, 0)
    Dim LabelHeureArrivee As New ImageInfo(130, Cadre2Info.Y + Lig1, 0, 0)
    Dim LabelTempsArret As New ImageInfo(Lig1, Cadre2Info.Y + Lig2, 0, 0)
    Dim LabelTempsBouchon As New ImageInfo(130, Cadre2Info.Y + Lig2, 0, 0)
    Dim LabelTempsTotal As New ImageInfo(Lig1, Cadre2Info.Y + Lig3, 0, 0)
    Dim LabelDistance As New ImageInfo(Col2, Cadre3Info.Y - 1, 0, 0)
    Dim LabelDistanceParcourue As New ImageInfo(Lig1, Cadre3Info.Y + Lig1, 0, 0)
    Dim LabelAltitude As New ImageInfo(Col2, Cadre4Info.Y - 1, 0, 0)
    Dim LabelAltitudeMax As New ImageInfo(Lig1, Cadre4Info.Y + Lig1, 0, 0)
    Dim LabelAltitudeMin As New ImageInfo(130, Cadre4Info.Y + Lig1, 0, 0)
    Dim LabelDeniveleTotal As New ImageInfo(Lig1, Cadre4Info.Y + Lig2, 0, 0)
    Dim LabelDeniveleAbsolu As New ImageInfo(130, Cadre4Info.Y + Lig2, 0, 0)
    Dim LabelDepassement As New ImageInfo(Col2, Cadre5Info.Y - 1, 0, 0)
    Dim LabelDepassementNb As New ImageInfo(Lig1, Cadre5Info.Y + Lig1, 0, 0)
    Dim LabelDepassementMax As New ImageInfo(130, Cadre5Info.Y + Lig1, 0, 0)
    ''' <summary>
    ''' Value anchors reuse their label's Y and are drawn right-aligned, so X is where the text
    ''' ends: 120 for the left column, 225 for the right.
    ''' </summary>
    Dim ValVitesseMoyenne As New ImageInfo(Col2, LabelVitesseMoyenne.Y, 0, 0)
    Dim ValVitesseMax As New ImageInfo(Col4, LabelVitesseMax.Y, 0, 0)
    Dim ValVitesseMoyenneHA As New ImageInfo(Col2, LabelVitesseMoyenneHA.Y, 0, 0)
    Dim ValVitesseMin As New ImageInfo(Col4, LabelVitesseMin.Y, 0, 0)
    Dim ValHeureDepart As New ImageInfo(Col2, LabelHeureDepart.Y, 0, 0)
    Dim ValHeureArrivee As New ImageInfo(Col4, LabelHeureArrivee.Y, 0, 0)
    Dim ValTempsArret As New ImageInfo(Col2, LabelTempsArret.Y, 0, 0)
    Dim ValTempsBouchon As New ImageInfo(Col4, LabelTempsBouchon.Y, 0, 0)
    Dim ValTempsTotal As New ImageInfo(Col4, LabelTempsTotal.Y, 0, 0)
    Dim ValDistanceParcourue As New ImageInfo(Col4, LabelDistanceParcourue.Y, 0, 0)
    Dim ValAltitudeMax As New ImageInfo(Col2, LabelAltitudeMax.Y, 0, 0)
    Dim ValAltitudeMin As New ImageInfo(Col4, LabelAltitudeMin.Y, 0, 0)
    Dim ValDeniveleTotal As New ImageInfo(Col2, LabelDeniveleTotal.Y, 0, 0)
    Dim ValDeniveleAbsolu As New ImageInfo(Col4, LabelDeniveleAbsolu.Y, 0, 0)
    Dim ValNbDepassement As New ImageInfo(Col2, LabelDepassementNb.Y, 0, 0)
    Dim ValDepassementMax As New ImageInfo(Col4, LabelDepassementMax.Y, 0, 0)
    ''' <summary>
    ''' Button row at y 253, each 30x30, at x 16, 54, 102, 148 and 194. These rectangles serve both
    ''' for drawing and for the hit tests in MouseUp.
    ''' </summary>
    Dim PlayInfo As New ImageInfo(Lig1, 253, 30, 30)
    Dim StopInfo As New ImageInfo(54, 253, 30, 30)
    Dim RAZInfo As New ImageInfo(102, 253, 30, 30)
    Dim SaveInfo As New ImageInfo(148, 253, 30, 30)
    Dim RetourInfo As New ImageInfo(194, 253, 30, 30)
    ''' <summary>
    ''' Points to one of the six language tables below. All six must keep the same 34-entry order
    ''' because every use indexes it by number.
    ''' </summary>
    Dim Textes() As String
    ''' <summary>
    ''' Index map: 0-6 speed and distance labels, 8-13 time, 15-19 altitude, 21-23 speed excess, 25
    ''' title, 26 save message prefix, 28-30 metric units and 31-33 imperial units. Entries 7, 14,
    ''' 20, 24 and 27 are empty and are not read here.
    ''' </summary>
    Dim Textes_Fr() As String = {"Vitesse", "Moyenne", "Hors arrêts", "Max", "Min", "Distance", "Distance parcourue", "",
                                 "Temps", "Départ", "Arrivée", "Durée du trajet", "Arrêts", "Bouchons", "",
                                 "Altitude", "Max", "Min", "Dén. tot.", "Dén. abs.", "",
                                 "Dépassements", "Nombre", "Max", "",
                                 "Statistiques", "Fichier sauvegardé : ", "",
                                 "km/h", "km", "m", "mph", "miles", "pieds"}
    Dim Textes_En() As String = {"Speed", "Average", "Without stops", "Max", "Min", "Distance", "Traveled distance", "",
                                 "Time", "Departure", "Arrival", "Length of journey", "Stops", "Traffic jams", "",
                                 "Altitude", "Max", "Min", "Tot. den.", "Abs. den.", "",
                                 "Speed excess", "Number", "Max", "",
                                 "Statistics", "File saved : ", "",
                                 "km/h", "km", "m", "mph", "miles", "feet"}
    Dim Textes_It() As String = {"Velocità", "Media", "Senza fermate", "Max", "Min", "Distanza", "Distanza percorsa", "",
                                 "Tempo", "Partenza", "Arrivo", "Tempo di viaggio", "Fermate", "Code", "",
                                 "Altitudine", "Max", "Min", "Diff. Tot.", "Diff. Ass.", "",
                                 "Eccesso di velcoità", "Numero", "Max", "",
                                 "Statistiche", "File salvato : ", "",
                                 "km/h", "km", "m", "mph", "miles", "piedi"}
    Dim Textes_De() As String = {"Geschwindigkeit", "Durchschnitt", "Ohne Stopps", "Max", "Min", "Entfernung", "zurückgelegte Entf.", "",
                                 "Zeiten", "Abfahrt", "Ankunft", "Fahrtdauer", "Stopps", "Staus", "",
                                 "Höhe", "Max", "Min", "Unt. ges", "Unt. abs", "",
                                 "Überschreitungen", "Anzahl", "Max", "",
                                 "Statistiken", "Sicherungsdatei : ", "",
                                 "km/h", "km", "m", "mph", "Meilen", "Fuß"}
    Dim Textes_Pt() As String = {"Velocidade", "Média", "Exc. Paragens", "Max", "Min", "Distância", "Distância percorrida", "",
                                 "Tempo", "Partida", "Chegada", "Duração do Trajecto", "Parragens", "Engarra.", "",
                                 "Altitude", "Max", "Min", "Des. Tot.", "Des. Abs.", "",
                                 "Excesso Velocidade", "Número", "Max", "",
                                 "Estatísticas", "Ficheiro : ", "",
                                 "km/h", "km", "m", "mph", "milhas", "pés"}
    Dim Textes_Es() As String = {"Velocidad", "Media", "Sin paradas", "Max", "Min", "Distancia", "Distancia recorrida", "",
                                 "Tiempo", "Inicio", "Llegada", "Duración del Trayecto", "Paradas", "Atascos.", "",
                                 "Altitud", "Max", "Min", "Des. Tot.", "Des. Abs.", "",
                                 "Exceso de Velocidad", "Número", "Max", "",
                                 "Estadística", "Fichero : ", "",
                                 "km/h", "km", "m", "mph", "millas", "pies"}

    Public Sub New(ByVal _stats As Stats, ByVal _configuration As Configuration)

        MyBase.New()

        InitializeComponent()

        ' Only the first two letters of the culture name are compared, so fr-FR and fr-CA both
        ' pick French. Any language other than the five listed falls back to English.
        Dim world As String = CultureInfo.CurrentCulture.Name.Substring(0, 2)
        Select Case world
            Case "fr"
                Textes = Textes_Fr
            Case "it"
                Textes = Textes_It
            Case "de"
                Textes = Textes_De
            Case "pt"
                Textes = Textes_Pt
            Case "es"
                Textes = Textes_Es
            Case Else
                Textes = Textes_En
        End Select

        ' Kept for loading the embedded PNG button images.
        a = Assembly.GetExecutingAssembly()
        Dim assemblyName As String = Assembly.GetExecutingAssembly.Location
        ' The directory of the assembly file, without the file name, becomes the save folder.
        fullAppPath = Path.GetDirectoryName(assemblyName)

        ' The buffers are created once and reused for the form's lifetime. Their 240 width matches
        ' the layout, and the 26-pixel title height is the shift applied in full-screen mode.
        Ecran = New Bitmap(240, 300)
        CacheEcran = New Bitmap(240, 300)
        Titre = New Bitmap(240, 26)
        FormatNombre.NumberDecimalSeparator = "."

        ' Only references are kept; each drawing pass reads the current values from Stats.
        Me.Stats = _stats
        Me.Configuration = _configuration

    End Sub

    ''' <summary>
    ''' Sets the window state, then builds the static layout before the first value pass. The order
    ''' matters because MiseAJourEcran restores from CacheEcran, which only DessineToutEcran fills.
    ''' </summary>
    Private Sub Statistiques_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim assemblyName As String = Assembly.GetExecutingAssembly.GetName.CodeBase

        If PleinEcran Then
            WindowState = FormWindowState.Maximized
        Else
            WindowState = FormWindowState.Normal
        End If

        DessineToutEcran()
        MiseAJourEcran()

    End Sub

    ''' <summary>
    ''' The layout is rebuilt only when the unit combo's index differs from the one recorded at the
    ''' last rebuild. For example, moving from index 0 to 1 redraws the headings. Otherwise only the
    ''' values are redrawn. This handler also enables MajEcran, so periodic updates start with the
    ''' first paint.
    ''' </summary>
    Private Sub Statistiques_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint

        If PleinEcran Then
            WindowState = FormWindowState.Maximized
        Else
            WindowState = FormWindowState.Normal
        End If

        If systeme <> Configuration.ComboStatsSysteme.SelectedIndex Then
            DessineToutEcran()
        End If
        MajEcran.Enabled = True
        MiseAJourEcran()

    End Sub

    ''' <summary>
    ''' Leaving this empty skips the default background erase, so the form's area is covered only by
    ''' the bitmaps drawn in the paint path.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Private Sub Statistiques_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Stops the periodic redraw so no tick draws on the form after it closes.
        MajEcran.Enabled = False
    End Sub

    ''' <summary>
    ''' One button acts per release. Tests run in the order Play, Stop, RAZ, Save, Return, each over
    ''' the closed range X to X2 and Y to Y2. In full-screen mode both Y bounds move down 26 to
    ''' match where the buttons appear under the title band.
    ''' </summary>
    Private Sub Statistiques_MouseUp(ByVal sender As Object, ByVal Mouse As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        If (Not PleinEcran And Mouse.X >= PlayInfo.X And Mouse.X <= PlayInfo.X2 And Mouse.Y >= PlayInfo.Y And Mouse.Y <= PlayInfo.Y2) Or (PleinEcran And Mouse.X >= PlayInfo.X And Mouse.X <= PlayInfo.X2 And Mouse.Y >= PlayInfo.Y + 26 And Mouse.Y <= PlayInfo.Y2 + 26) Then
            ' Acts only when not already running, so a second Play click changes nothing. Both
            ' buttons are redrawn because their images swap together.
            If Not Stats.EnCours Then
                Stats.EnCours = True
                AffichePLAY(True)
                AfficheSTOP(True)
            End If
        ElseIf (Not PleinEcran And Mouse.X >= StopInfo.X And Mouse.X <= StopInfo.X2 And Mouse.Y >= StopInfo.Y And Mouse.Y <= StopInfo.Y2) Or (PleinEcran And Mouse.X >= StopInfo.X And Mouse.X <= StopInfo.X2 And Mouse.Y >= StopInfo.Y + 26 And Mouse.Y <= StopInfo.Y2 + 26) Then
            ' Mirror of Play: acts only while running, then redraws both buttons.
            If Stats.EnCours Then
                Stats.EnCours = False
                AffichePLAY(True)
                AfficheSTOP(True)
            End If
        ElseIf (Not PleinEcran And Mouse.X >= RAZInfo.X And Mouse.X <= RAZInfo.X2 And Mouse.Y >= RAZInfo.Y And Mouse.Y <= RAZInfo.Y2) Or (PleinEcran And Mouse.X >= RAZInfo.X And Mouse.X <= RAZInfo.X2 And Mouse.Y >= RAZInfo.Y + 26 And Mouse.Y <= RAZInfo.Y2 + 26) Then
            ' Values refresh on the next MajEcran tick or paint, not here.
            Stats.RAZ()
        ElseIf (Not PleinEcran And Mouse.X >= SaveInfo.X And Mouse.X <= SaveInfo.X2 And Mouse.Y >= SaveInfo.Y And Mouse.Y <= SaveInfo.Y2) Or (PleinEcran And Mouse.X >= SaveInfo.X And Mouse.X <= SaveInfo.X2 And Mouse.Y >= SaveInfo.Y + 26 And Mouse.Y <= SaveInfo.Y2 + 26) Then
            SauveStats()
        ElseIf (Not PleinEcran And Mouse.X >= RetourInfo.X And Mouse.X <= RetourInfo.X2 And Mouse.Y >= RetourInfo.Y And Mouse.Y <= RetourInfo.Y2) Or (PleinEcran And Mouse.X >= RetourInfo.X And Mouse.X <= RetourInfo.X2 And Mouse.Y >= RetourInfo.Y + 26 And Mouse.Y <= RetourInfo.Y2 + 26) Then
            ' Closing triggers the Closed handler, which stops the timer.
            Close()
        End If

    End Sub

#Region "Fonctions"

    ''' <summary>
    ''' Each tick redraws every value from Stats.
    ''' </summary>
    Private Sub MajEcran_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MajEcran.Tick
        MiseAJourEcran()
    End Sub

    ''' <summary>
    ''' Builds everything that stays fixed between value passes: background, frames, labels with
    ''' unit suffixes, button images and the title. It then shows the result and stores the static
    ''' image in CacheEcran. Run it whenever the units, language or Nuit must take effect.
    ''' </summary>
    Private Sub DessineToutEcran()

        Dim drawBrush As New SolidBrush(Color.Black)

        ' e must point at Ecran here because Dessine_Cadre, WriteText and the Affiche calls with
        ' False all draw through it.
        e = Graphics.FromImage(Ecran)
        If Nuit Then
            e.Clear(Color.Black)
        Else
            e.Clear(Color.White)
        End If

        ' Frames are filled before any text so the labels land on top of them.
        Dessine_Cadre(Cadre1Info, Color.FromArgb(238, 217, 255))
        Dessine_Cadre(Cadre2Info, Color.FromArgb(217, 255, 238))
        Dessine_Cadre(Cadre3Info, Color.FromArgb(217, 238, 255))
        Dessine_Cadre(Cadre4Info, Color.FromArgb(255, 238, 217))
        Dessine_Cadre(Cadre5Info, Color.FromArgb(238, 255, 217))

        ' Alignment 1 centres the heading on x 120. For example, metric gives the speed label
        ' followed by (km/h), and any nonzero StatsSysteme gives (mph).
        If Configuration.StatsSysteme = 0 Then
            WriteText(Textes(0) & " (" & Textes(28) & ")", Fonte10b, 1, LabelVitesse, Color.Black)
        Else
            WriteText(Textes(0) & " (" & Textes(31) & ")", Fonte10b, 1, LabelVitesse, Color.Black)
        End If
        ' Row labels are left-aligned, starting at their anchor.
        WriteText(Textes(1), Fonte9, 0, LabelVitesseMoyenne, Color.Black)
        WriteText(Textes(2), Fonte9, 0, LabelVitesseMoyenneHA, Color.Black)
        WriteText(Textes(3), Fonte9, 0, LabelVitesseMax, Color.Black)
        WriteText(Textes(4), Fonte9, 0, LabelVitesseMin, Color.Black)
        If Configuration.StatsSysteme = 0 Then
            WriteText(Textes(5) & " (" & Textes(29) & ")", Fonte10b, 1, LabelDistance, Color.Black)
        Else
            WriteText(Textes(5) & " (" & Textes(32) & ")", Fonte10b, 1, LabelDistance, Color.Black)
        End If
        WriteText(Textes(6), Fonte9, 0, LabelDistanceParcourue, Color.Black)

        WriteText(Textes(8), Fonte10b, 1, LabelTemps, Color.Black)
        WriteText(Textes(9), Fonte9, 0, LabelHeureDepart, Color.Black)
        WriteText(Textes(10), Fonte9, 0, LabelHeureArrivee, Color.Black)
        WriteText(Textes(11), Fonte9, 0, LabelTempsTotal, Color.Black)
        WriteText(Textes(12), Fonte9, 0, LabelTempsArret, Color.Black)
        WriteText(Textes(13), Fonte9, 0, LabelTempsBouchon, Color.Black)

        If Configuration.StatsSysteme = 0 Then
            WriteText(Textes(15) & " (" & Textes(30) & ")", Fonte10b, 1, LabelAltitude, Color.Black)
        Else
            WriteText(Textes(15) & " (" & Textes(33) & ")", Fonte10b, 1, LabelAltitude, Color.Black)
        End If
        WriteText(Textes(16), Fonte9, 0, LabelAltitudeMax, Color.Black)
        WriteText(Textes(17), Fonte9, 0, LabelAltitudeMin, Color.Black)
        WriteText(Textes(18), Fonte9, 0, LabelDeniveleTotal, Color.Black)
        WriteText(Textes(19), Fonte9, 0, LabelDeniveleAbsolu, Color.Black)

        ' The speed-excess heading reuses the speed unit, entry 28 or 31.
        If Configuration.StatsSysteme = 0 Then
            WriteText(Textes(21) & " (" & Textes(28) & ")", Fonte10b, 1, LabelDepassement, Color.Black)
        Else
            WriteText(Textes(21) & " (" & Textes(31) & ")", Fonte10b, 1, LabelDepassement, Color.Black)
        End If
        WriteText(Textes(22), Fonte9, 0, LabelDepassementNb, Color.Black)
        WriteText(Textes(23), Fonte9, 0, LabelDepassementMax, Color.Black)

        ' With False the buttons are drawn onto the current e, which is Ecran, at unshifted
        ' positions. The whole image is presented below.
        AffichePLAY(False)
        AfficheSTOP(False)
        AfficheRAZ(False)
        AfficheSAVE(False)
        AfficheRETOUR(False)
        ' Recorded so Paint can detect a later change of the combo.
        systeme = Configuration.ComboStatsSysteme.SelectedIndex

        ' Released before e is pointed at Titre.
        e.Dispose()

        e = Graphics.FromImage(Titre)
        If Nuit Then
            e.Clear(Color.Black)
            WriteText(Textes(25), Fonte15, 1, LabelTitre, Color.WhiteSmoke)
        Else
            e.Clear(Color.White)
            WriteText(Textes(25), Fonte15, 1, LabelTitre, Color.Black)
        End If

        drawBrush.Dispose()
        e.Dispose()

        ' In full-screen mode Titre goes at the top and Ecran below it at y 26, matching the +26
        ' used by the hit tests.
        e = Me.CreateGraphics()
        If PleinEcran Then
            e.DrawImage(Titre, 0, 0)
            e.DrawImage(Ecran, 0, 26)
        Else
            e.DrawImage(Ecran, 0, 0)
        End If
        e.Dispose()

        ' This copy is taken last, after every static element, so it holds the full background but
        ' no values; MiseAJourEcran depends on that.
        e = Graphics.FromImage(CacheEcran)
        e.DrawImage(Ecran, 0, 0)
        e.Dispose()

    End Sub

    ''' <summary>
    ''' Restores the static copy into Ecran, writes every value right-aligned at its anchor and
    ''' copies the result to the form. Because the copy holds no values, old digits never show
    ''' through shorter new ones.
    ''' </summary>
    Private Sub MiseAJourEcran()

        e = Graphics.FromImage(Ecran)
        e.DrawImage(CacheEcran, 0, 0)

        If Configuration.StatsSysteme = 0 Then
            Dim Denivele_metres As Double
            ' The absolute elevation span is max minus min. For example, 350.0 m and 120.5 m give
            ' 229.5 m. The total elevation value comes ready-made from Stats.
            Denivele_metres = Stats.AltitudeMax_metres - Stats.AltitudeMin_metres
            ' ##0.0 rounds to one decimal and keeps at least one integer digit with no upper
            ' limit. For example, 0.04 shows 0.0 and 1234.56 shows 1234.6. Right alignment keeps
            ' the last digit at x 120 whatever the length.
            WriteText(Stats.VitesseMoyenne_kmh.ToString("##0.0", FormatNombre), Fonte9, 2, ValVitesseMoyenne, Color.Black)
            WriteText(Stats.VitesseMoyenneSansArrets_kmh.ToString("##0.0", FormatNombre), Fonte9, 2, ValVitesseMoyenneHA, Color.Black)
            WriteText(Stats.VitesseMax_kmh.ToString("##0.0", FormatNombre), Fonte9, 2, ValVitesseMax, Color.Black)
            WriteText(Stats.VitesseMin_kmh.ToString("##0.0", FormatNombre), Fonte9, 2, ValVitesseMin, Color.Black)
            ' Distance keeps three decimals; for example, 12.3456 shows 12.346.
            WriteText(Stats.DistanceParcourue_km.ToString("###0.000", FormatNombre), Fonte9, 2, ValDistanceParcourue, Color.Black)
            WriteText(Stats.AltitudeMax_metres.ToString("##0.0", FormatNombre), Fonte9, 2, ValAltitudeMax, Color.Black)
            WriteText(Stats.AltitudeMin_metres.ToString("##0.0", FormatNombre), Fonte9, 2, ValAltitudeMin, Color.Black)
            WriteText(Stats.DeniveleTotal_metres.ToString("##0.0", FormatNombre), Fonte9, 2, ValDeniveleTotal, Color.Black)
            WriteText(Denivele_metres.ToString("##0.0", FormatNombre), Fonte9, 2, ValDeniveleAbsolu, Color.Black)
            WriteText(Stats.NbDepassements.ToString("##0", FormatNombre), Fonte9, 2, ValNbDepassement, Color.Black)
            ' The maximum excess is prefixed with a plus sign; for example, 7.26 shows +7.3.
            WriteText("+" & Stats.DepassementMax_kmh.ToString("##0.0", FormatNombre), Fonte9, 2, ValDepassementMax, Color.Black)
        Else
            Dim Denivele_pieds As Double
            Denivele_pieds = Stats.AltitudeMax_pieds - Stats.AltitudeMin_pieds
            WriteText(Stats.VitesseMoyenne_mph.ToString("##0.0", FormatNombre), Fonte9, 2, ValVitesseMoyenne, Color.Black)
            WriteText(Stats.VitesseMoyenneSansArrets_mph.ToString("##0.0", FormatNombre), Fonte9, 2, ValVitesseMoyenneHA, Color.Black)
            WriteText(Stats.VitesseMax_mph.ToString("##0.0", FormatNombre), Fonte9, 2, ValVitesseMax, Color.Black)
            WriteText(Stats.VitesseMin_mph.ToString("##0.0", FormatNombre), Fonte9, 2, ValVitesseMin, Color.Black)
            WriteText(Stats.DistanceParcourue_miles.ToString("###0.000", FormatNombre), Fonte9, 2, ValDistanceParcourue, Color.Black)
            WriteText(Stats.AltitudeMax_pieds.ToString("##0.0", FormatNombre), Fonte9, 2, ValAltitudeMax, Color.Black)
            WriteText(Stats.AltitudeMin_pieds.ToString("##0.0", FormatNombre), Fonte9, 2, ValAltitudeMin, Color.Black)
            WriteText(Stats.DeniveleTotal_pieds.ToString("##0.0", FormatNombre), Fonte9, 2, ValDeniveleTotal, Color.Black)
            WriteText(Denivele_pieds.ToString("##0.0", FormatNombre), Fonte9, 2, ValDeniveleAbsolu, Color.Black)
            WriteText(Stats.NbDepassements.ToString("##0", FormatNombre), Fonte9, 2, ValNbDepassement, Color.Black)
            WriteText("+" & Stats.DepassementMax_mph.ToString("##0.0", FormatNombre), Fonte9, 2, ValDepassementMax, Color.Black)
        End If
        ' H:mm gives a 24-hour time without a leading zero on the hour, for example 9:05.
        WriteText(Stats.DateHeureDepart.ToString("H:mm"), Fonte9, 2, ValHeureDepart, Color.Black)
        ' While a trip is running, the arrival slot shows --:-- instead of DateHeureArrivee.
        If Stats.EnCours Then
            WriteText("--:--", Fonte9, 2, ValHeureArrivee, Color.Black)
        Else
            WriteText(Stats.DateHeureArrivee.ToString("H:mm"), Fonte9, 2, ValHeureArrivee, Color.Black)
        End If
        ' Total duration includes seconds; stop and traffic-jam durations show hours and minutes
        ' only.
        WriteText(Stats.DureeTrajet.ToString("H:mm:ss"), Fonte9, 2, ValTempsTotal, Color.Black)
        WriteText(Stats.DureeArret.ToString("H:mm"), Fonte9, 2, ValTempsArret, Color.Black)
        WriteText(Stats.DureeBouchon.ToString("H:mm"), Fonte9, 2, ValTempsBouchon, Color.Black)
        ' Play and Stop are repainted into Ecran on every pass, so their images follow the current
        ' EnCours.
        AffichePLAY(False)
        AfficheSTOP(False)
        ' Released before e is reused for the form's own Graphics.
        e.Dispose()

        e = Me.CreateGraphics()
        If PleinEcran Then
            e.DrawImage(Titre, 0, 0)
            e.DrawImage(Ecran, 0, 26)
        Else
            e.DrawImage(Ecran, 0, 0)
        End If
        e.Dispose()

    End Sub

    ''' <summary>
    ''' Fills the given rectangle with Couleur through e, so e must already target the bitmap being
    ''' built.
    ''' </summary>
    Private Sub Dessine_Cadre(ByVal ref As ImageInfo, ByVal Couleur As Color)
        Dim drawPen As New Pen(Color.Black)
        ' Brosse is shared with WriteText, so its colour is set on each call.
        Brosse.Color = Couleur
        e.FillRectangle(Brosse, ref.X, ref.Y, ref.Width, ref.Height)
        drawPen.Dispose()
    End Sub

#Region "Texte"

    ''' <summary>
    ''' Draws Chaine through e at ref.Y. alignement 0 starts the text at ref.X, 1 centres it on
    ''' ref.X and 2 ends it at ref.X. For example, a measured width of 40 at ref.X 225 gives x 185
    ''' for right alignment and 205 for centring.
    ''' </summary>
    Private Sub WriteText(ByVal Chaine As String, ByVal Fonte As Font, ByVal alignement As Integer, ByVal ref As ImageInfo, ByVal Couleur As Color)
        Brosse.Color = Couleur
        ' The measured width, taken on e's surface, drives the centring and right-alignment
        ' offsets below.
        SizeF = e.MeasureString(Chaine, Fonte)
        Select Case alignement
            Case 0 'gauche
                rect.X = ref.X
                rect.Y = ref.Y
                rect.Width = ref.Width
                rect.Height = ref.Height
            Case 1 'centré
                ' CInt rounds the offset; for example, a width of 33.5 at x 120 gives 120 - 16.75
                ' = 103.25, drawn at 103.
                rect.X = CInt(ref.X - (SizeF.Width / 2))
                rect.Y = ref.Y
                rect.Width = ref.Width
                rect.Height = ref.Height
            Case 2 'droite
                rect.X = CInt(ref.X - SizeF.Width)
                rect.Y = ref.Y
                rect.Width = ref.Width
                rect.Height = ref.Height
        End Select
        ' Only rect.X and rect.Y are used, so the Width and Height copied from ref do not clip the
        ' text.
        e.DrawString(Chaine, Fonte, Brosse, rect.X, rect.Y)
    End Sub

#End Region

#Region "Images de commandes"

    'Affichage des images de commandes
    Private Sub AffichePLAY(ByVal Dessine As Boolean)
        ' With Dessine True it opens its own Graphics on Ecran, draws, then copies only the button
        ' rectangle to the form for an immediate update after a click. With False it draws through
        ' the caller's e and leaves presentation to the caller. The 26-pixel shift applies only
        ' when PleinEcran and Dessine are both True.
        If Dessine Then e = Graphics.FromImage(Ecran)
        ' The image names swap with EnCours, and AfficheSTOP uses the opposite pairing, so exactly
        ' one of Play and Stop shows its _e image at a time.
        If Stats.EnCours Then
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.play_e.png"))
        Else
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.play_ne.png"))
        End If
        rect.X = PlayInfo.X
        If PleinEcran And Dessine Then
            rect.Y = PlayInfo.Y + 26
        Else
            rect.Y = PlayInfo.Y
        End If
        rect.Width = PlayInfo.Width
        rect.Height = PlayInfo.Height
        ' The resource image is scaled into the 30x30 rect whatever its own size.
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attr)
        ' Each call loads a fresh bitmap from the resource stream and disposes it right after
        ' drawing.
        Image.Dispose()
        If Dessine Then
            e.Dispose()
            e = Me.CreateGraphics()
            ' Copies the rect region of Ecran to the same coordinates on the form.
            e.DrawImage(Ecran, rect.X, rect.Y, rect, GraphicsUnit.Pixel)
            e.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as AffichePLAY, with the pairing reversed: stop_ne while running, stop_e
    ''' otherwise.
    ''' </summary>
    Private Sub AfficheSTOP(ByVal Dessine As Boolean)
        If Dessine Then e = Graphics.FromImage(Ecran)
        If Stats.EnCours Then
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.stop_ne.png"))
        Else
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.stop_e.png"))
        End If
        rect.X = StopInfo.X
        If PleinEcran And Dessine Then
            rect.Y = StopInfo.Y + 26
        Else
            rect.Y = StopInfo.Y
        End If
        rect.Width = StopInfo.Width
        rect.Height = StopInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attr)
        Image.Dispose()
        If Dessine Then
            e.Dispose()
            e = Me.CreateGraphics()
            e.DrawImage(Ecran, rect.X, rect.Y, rect, GraphicsUnit.Pixel)
            e.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Always the same image. DessineToutEcran draws it with False, so it becomes part of
    ''' CacheEcran.
    ''' </summary>
    Private Sub AfficheRAZ(ByVal Dessine As Boolean)
        If Dessine Then e = Graphics.FromImage(Ecran)
        Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.raz_ne.png"))
        rect.X = RAZInfo.X
        If PleinEcran And Dessine Then
            rect.Y = RAZInfo.Y + 26
        Else
            rect.Y = RAZInfo.Y
        End If
        rect.Width = RAZInfo.Width
        rect.Height = RAZInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attr)
        Image.Dispose()
        If Dessine Then
            e.Dispose()
            e = Me.CreateGraphics()
            e.DrawImage(Ecran, rect.X, rect.Y, rect, GraphicsUnit.Pixel)
            e.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as AfficheRAZ, with the save image at SaveInfo.
    ''' </summary>
    Private Sub AfficheSAVE(ByVal Dessine As Boolean)
        If Dessine Then e = Graphics.FromImage(Ecran)
        Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.sauve_ne.png"))
        rect.X = SaveInfo.X
        If PleinEcran And Dessine Then
            rect.Y = SaveInfo.Y + 26
        Else
            rect.Y = SaveInfo.Y
        End If
        rect.Width = SaveInfo.Width
        rect.Height = SaveInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attr)
        Image.Dispose()
        If Dessine Then
            e.Dispose()
            e = Me.CreateGraphics()
            e.DrawImage(Ecran, rect.X, rect.Y, rect, GraphicsUnit.Pixel)
            e.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Same flow as AfficheRAZ, with the return image at RetourInfo.
    ''' </summary>
    Private Sub AfficheRETOUR(ByVal Dessine As Boolean)
        If Dessine Then e = Graphics.FromImage(Ecran)
        Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.retour_ne.png"))
        rect.X = RetourInfo.X
        If PleinEcran And Dessine Then
            rect.Y = RetourInfo.Y + 26
        Else
            rect.Y = RetourInfo.Y
        End If
        rect.Width = RetourInfo.Width
        rect.Height = RetourInfo.Height
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attr)
        Image.Dispose()
        If Dessine Then
            e.Dispose()
            e = Me.CreateGraphics()
            e.DrawImage(Ecran, rect.X, rect.Y, rect, GraphicsUnit.Pixel)
            e.Dispose()
        End If
    End Sub

#End Region

#End Region

#Region "Sauve statistiques"

    ''' <summary>
    ''' Writes a plain-text report of the current values in the active language and unit system,
    ''' then shows the saved path or the error in a message box. Precision differs from the screen:
    ''' speeds get two decimals, distance and altitude three.
    ''' </summary>
    Private Sub SauveStats()

        Dim cn As String
        Try

            'Construction du nom de fichier
            cn = fullAppPath & "\VL_stats_"
            ' The counter starts at 1 and climbs to the first unused name. For example, if
            ' VL_stats_1.txt and VL_stats_2.txt exist, the report goes to VL_stats_3.txt.
            Dim c As Integer = 1
            Do While File.Exists(cn & c.ToString & ".txt")
                c += 1
            Loop
            cn &= c.ToString & ".txt"

            'Ecriture : Using closes the file even when a write fails.
            Using sw As StreamWriter = New StreamWriter(cn, False, System.Text.Encoding.Default)
                ' Text is written with Encoding.Default, so the bytes of accented labels depend on
                ' the platform's default encoding.
                sw.WriteLine("+-------------------------+")
                sw.WriteLine("|      VitesseLimite      |")
                sw.WriteLine("+-------------------------+")
                sw.WriteLine("")
                ' The F pattern gives the full date and time of the save in the current culture,
                ' not the trip times.
                sw.WriteLine(Date.Now.ToString("F", System.Globalization.DateTimeFormatInfo.CurrentInfo))
                sw.WriteLine("")
                ' StatsSysteme 0 selects metric; any other value selects the imperial units.
                If Configuration.StatsSysteme = 0 Then 'international
                    sw.WriteLine(Textes(0) & " (" & Textes(28) & ")")
                    sw.WriteLine("---------------------------")
                    sw.WriteLine(Textes(1) & " : " & Stats.VitesseMoyenne_kmh.ToString("##0.00", FormatNombre))
                    sw.WriteLine(Textes(2) & " : " & Stats.VitesseMoyenneSansArrets_kmh.ToString("##0.00", FormatNombre))
                    sw.WriteLine(Textes(3) & " : " & Stats.VitesseMax_kmh.ToString("##0.00", FormatNombre))
                    sw.WriteLine(Textes(4) & " : " & Stats.VitesseMin_kmh.ToString("##0.00", FormatNombre))
                Else 'us
                    sw.WriteLine(Textes(0) & " (" & Textes(31) & ")")
                    sw.WriteLine("---------------------------")
                    sw.WriteLine(Textes(1) & " : " & Stats.VitesseMoyenne_mph.ToString("##0.00", FormatNombre))
                    sw.WriteLine(Textes(2) & " : " & Stats.VitesseMoyenneSansArrets_mph.ToString("##0.00", FormatNombre))
                    sw.WriteLine(Textes(3) & " : " & Stats.VitesseMax_mph.ToString("##0.00", FormatNombre))
                    sw.WriteLine(Textes(4) & " : " & Stats.VitesseMin_mph.ToString("##0.00", FormatNombre))
                End If
                sw.WriteLine("")
                sw.WriteLine(Textes(8))
                sw.WriteLine("---------------------------")
                ' T is the current culture's long time pattern, with seconds. Unlike the screen,
                ' the file writes the arrival time even while a trip is running.
                sw.WriteLine(Textes(9) & " : " & Stats.DateHeureDepart.ToString("T", System.Globalization.DateTimeFormatInfo.CurrentInfo))
                sw.WriteLine(Textes(10) & " : " & Stats.DateHeureArrivee.ToString("T", System.Globalization.DateTimeFormatInfo.CurrentInfo))
                sw.WriteLine(Textes(11) & " : " & Stats.DureeTrajet.ToString("H:mm:ss"))
                sw.WriteLine(Textes(12) & " : " & Stats.DureeArret.ToString("H:mm:ss"))
                sw.WriteLine(Textes(13) & " : " & Stats.DureeBouchon.ToString("H:mm:ss"))
                sw.WriteLine("")
                ' The distance section uses the travelled-distance label, entry 6, for both its
                ' heading and its value line.
                If Configuration.StatsSysteme = 0 Then 'international
                    sw.WriteLine(Textes(6) & " (" & Textes(29) & ")")
                    sw.WriteLine("---------------------------")
                    sw.WriteLine(Textes(6) & " : " & Stats.DistanceParcourue_km.ToString("###0.000", FormatNombre))
                Else 'us
                    sw.WriteLine(Textes(6) & " (" & Textes(32) & ")")
                    sw.WriteLine("---------------------------")
                    sw.WriteLine(Textes(6) & " : " & Stats.DistanceParcourue_miles.ToString("###0.000", FormatNombre))
                End If
                sw.WriteLine("")
                If Configuration.StatsSysteme = 0 Then 'international
                    sw.WriteLine(Textes(15) & " (" & Textes(30) & ")")
                    sw.WriteLine("---------------------------")
                    ' Altitudes are written with three decimals, against one on screen.
                    sw.WriteLine(Textes(16) & " : " & Stats.AltitudeMax_metres.ToString("###0.000", FormatNombre))
                    sw.WriteLine(Textes(17) & " : " & Stats.AltitudeMin_metres.ToString("###0.000", FormatNombre))
                    sw.WriteLine(Textes(18) & " : " & Stats.DeniveleTotal_metres.ToString("###0.000", FormatNombre))
                    Dim Denivele_metres As Double
                    ' Same max-minus-min span as on screen.
                    Denivele_metres = Stats.AltitudeMax_metres - Stats.AltitudeMin_metres
                    sw.WriteLine(Textes(19) & " : " & Denivele_metres.ToString("###0.000", FormatNombre))
                Else 'us
                    sw.WriteLine(Textes(15) & " (" & Textes(33) & ")")
                    sw.WriteLine("---------------------------")
                    sw.WriteLine(Textes(16) & " : " & Stats.AltitudeMax_pieds.ToString("###0.000", FormatNombre))
                    sw.WriteLine(Textes(17) & " : " & Stats.AltitudeMin_pieds.ToString("###0.000", FormatNombre))
                    sw.WriteLine(Textes(18) & " : " & Stats.DeniveleTotal_pieds.ToString("###0.000", FormatNombre))
                    Dim Denivele_pieds As Double
                    Denivele_pieds = Stats.AltitudeMax_pieds - Stats.AltitudeMin_pieds
                    sw.WriteLine(Textes(19) & " : " & Denivele_pieds.ToString("###0.000", FormatNombre))
                End If
                sw.WriteLine("")
                If Configuration.StatsSysteme = 0 Then 'international
                    sw.WriteLine(Textes(21) & " (" & Textes(28) & ")")
                    sw.WriteLine("---------------------------")
                    sw.WriteLine(Textes(22) & " : " & Stats.NbDepassements.ToString("##0", FormatNombre))
                    ' The excess keeps one decimal and the plus sign, as on screen.
                    sw.WriteLine(Textes(23) & " : +" & Stats.DepassementMax_kmh.ToString("##0.0", FormatNombre))
                Else 'us
                    sw.WriteLine(Textes(21) & " (" & Textes(31) & ")")
                    sw.WriteLine("---------------------------")
                    sw.WriteLine(Textes(22) & " : " & Stats.NbDepassements.ToString("##0", FormatNombre))
                    sw.WriteLine(Textes(23) & " : +" & Stats.DepassementMax_mph.ToString("##0.0", FormatNombre))
                End If
                sw.Close()
            End Using

            ' On success the message is the localized prefix, entry 26, followed by the full file
            ' path.
            MessageBox.Show(Textes(26) & cn)

        Catch ex As Exception
            ' Any failure while choosing the name or writing shows only the exception message, and
            ' the form keeps running.
            MessageBox.Show(ex.Message)
        End Try

    End Sub

#End Region

End Class
