' Shows a radar-style map of speed cameras around the vehicle and works out which one lies ahead.
' ChargeXML reads the camera list into a DataTable, checking it against a schema embedded in the
' assembly. DetermineCarre then keeps only the rows inside a box around the GPS position, and
' ChercheRadarEnVue scans those rows for the nearest camera within range and inside the heading
' cone, publishing it through the public Radar* fields and alerts. Drawing goes through shared
' off-screen bitmaps and the shared e, f, g, rect, Brosse and Crayon fields, so each drawing
' method relies on whichever Graphics its caller left in e. Initialisation must run before
' ChargementPOI, and nothing searches or redraws until Etat reaches 2.
Option Explicit On

Imports System.drawing
Imports System.Drawing.Imaging

Public Class POI

#Region " Code généré par le Concepteur Windows Form "

    ''' <summary>
    ''' Picks the text language, sets a "." decimal separator and builds the off-screen bitmaps; the
    ''' detection and radar bitmaps take their size from the EcranRadar field, which is set by its
    ''' initializer before this body runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'REMARQUE : l'appel de procédure est requis par le Concepteur Windows Form
        InitializeComponent()
        ' DetermineCarre formats coordinates with this, so the filter passed to DataTable.Select
        ' always has "." decimals whatever the user's culture is.
        FormatNombre.NumberDecimalSeparator = "."

        MonAssemblage = System.Reflection.Assembly.GetExecutingAssembly
        Dim asb As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        ' Folder of the running assembly, where Ecrire_Log writes its error file.
        fullAppPath = System.IO.Path.GetDirectoryName(asb)


        'Ajouter le code d'initialisation après l'appel à InitializeComponent
        Dim lang As String

        ' Only the two-letter language prefix is used, so "fr-FR" and "fr-CA" both pick the French
        ' texts; any language without its own table falls back to English.
        lang = System.Globalization.CultureInfo.CurrentCulture.Name.Substring(0, 2)

        If lang = "fr" Then : Textes = Textes_Fr
        ElseIf lang = "it" Then : Textes = Textes_It
        ElseIf lang = "de" Then : Textes = Textes_De
        ElseIf lang = "pt" Then : Textes = Textes_Pt
        ElseIf lang = "es" Then : Textes = Textes_Es
        Else : Textes = Textes_En
        End If

        ' Full 240x320 composed screen: background, labels, cursors and, on a full redraw, the
        ' radar view.
        Ecran = New System.Drawing.Bitmap(240, 320)

        ' Holds the background and labels once they are drawn, so later redraws copy this instead
        ' of rebuilding them.
        Ecran_Cache = New Bitmap(240, 320)

        Zone_detection = New Bitmap(EcranRadar.Width, EcranRadar.Height)


        ' One pixel wider and taller than the radar area, because the outer ring drawn at width
        ' 218 also touches pixel 218; the blits copy Width + 1 by Height + 1 so that edge is
        ' shown.
        Ecran_radar = New Bitmap(EcranRadar.Width + 1, EcranRadar.Height + 1)


        attr.SetColorKey(lowerColor, upperColor)
        ' Makes pure white transparent, so when Zone_detection is drawn over the radar only its
        ' red sector shows.
        attrWhite.SetColorKey(lowerColorWhite, upperColorWhite)


    End Sub

#End Region

    Private POIds As DataSet
    Private POIdt As DataTable
    ''' <summary>
    ''' Rows of POIdt that lie inside the current box; every search and every drawing pass loops
    ''' over this array and never over the full table.
    ''' </summary>
    Private POIdr() As DataRow
    ''' <summary>
    ''' Column names used both in the Select filter and to read each row.
    ''' </summary>
    Private col_lat As String = "lat"
    Private col_lon As String = "lon"
    Private col_nom As String = "name"
    Private fullAppPath As String
    ''' <summary>
    ''' Pi/2 in radians; DonneCap uses N - lat, so cos(N - lat) equals sin(lat) and sin(N - lat)
    ''' equals cos(lat).
    ''' </summary>
    Private Const N As Double = 1.570796327
    ''' <summary>
    ''' Degrees per radian; dividing by it turns degrees into radians.
    ''' </summary>
    Private Const rad2deg As Double = 57.29577951
    ''' <summary>
    ''' Round view range in metres: the 109 px radius stands for Echelle(I_Echelle), shown as 1 to
    ''' 16 on the range dial.
    ''' </summary>
    Private Echelle() As Integer = {1000, 2000, 4000, 8000, 16000}
    ''' <summary>
    ''' Cone view scale, half of Echelle: the origin sits on the bottom edge, so 109 px stands for
    ''' Echelle2 metres and the full 218 px height matches Echelle.
    ''' </summary>
    Private Echelle2() As Integer = {500, 1000, 2000, 4000, 8000}
    ''' <summary>
    ''' Index into Echelle and Echelle2; the key and mouse handlers keep it between 0 and 4, and it
    ''' starts at 2 (4000 m round).
    ''' </summary>
    Private I_Echelle As Int32 = 2
    ''' <summary>
    ''' 0 selects the round view, 1 the cone view.
    ''' </summary>
    Private Type_affichage As Int32 = 0
    ''' <summary>
    ''' Cone width in degrees used instead of Config.POIAngleDetection for cameras closer than 50 m,
    ''' where the bearing changes quickly.
    ''' </summary>
    Private Angle_proximite As Int32 = 90

    Private FormatNombre As New System.Globalization.NumberFormatInfo


    Private GPS As NMEA
    Private Config As Configuration

    ''' <summary>
    ''' 0 means not loaded or failed, 1 loading, 3 filtering the box and 2 ready; the timers and
    ''' ChercheRadarEnVue do nothing unless it is 2.
    ''' </summary>
    Public Etat As Int32 = 0
    Public NbRadarsCarre As Int32
    ''' <summary>
    ''' Each public Radar* field has a _tmp twin that ChercheRadarEnVue fills during its scan; the
    ''' public values change only once a scan has finished.
    ''' </summary>
    Public RadarEnVue As Boolean = False
    Private RadarEnVue_tmp As Boolean = False
    Public RadarNom As String
    Private RadarNom_tmp As String
    Public RadarDistance As Int32
    Private RadarDistance_tmp As Int32
    Public RadarImpact As Int32
    Private RadarImpact_tmp As Int32
    Public RadarLat As Double
    Private RadarLat_tmp As Double
    Public RadarLon As Double
    Private RadarLon_tmp As Double
    Public RadarLimite As Int32
    Private RadarLimite_tmp As Int32
    Public RadarOrientation As Int32
    Private RadarOrientation_tmp As Int32
    Public RadarType As String
    Private RadarType_tmp As String
    ''' <summary>
    ''' Camera name prefix the user chose to ignore through RadarParasite; sauve_radar skips rows
    ''' with this prefix.
    ''' </summary>
    Private RadarParasiteNom As String
    Private IsRadarParasite As Boolean

    ''' <summary>
    ''' Set to True only when a camera first comes into view and cleared when none is in view, so
    ''' whatever other code does to them holds while the same state lasts.
    ''' </summary>
    Public Alerte30 As Boolean = False
    Public Alerte10 As Boolean = False

#Region " Définition des variables et tableaux "

    Private Textes() As String
    ''' <summary>
    ''' All six tables share one layout: 0 to 2 are load errors, 8 to 14 dial labels, 18 to 20
    ''' legend labels; the blank entries keep those positions in step.
    ''' </summary>
    Private Textes_Fr() As String = _
    {"Erreur lecture du schéma", _
    "Erreur lecture de la base", _
    "Le noeud 'wpt' n'existe pas", _
    "", _
    "", _
    "", _
    "", _
    "", _
    "Portée", _
    "(km)", _
    "(miles)", _
    "Affichage", _
    "Rond", _
    "Cône", _
    "Marche", _
    "", _
    "", _
    "", _
    "Radar fixe", _
    "Radar mobile", _
    "Autre"}
    Private Textes_En() As String = _
    {"Error to read the schema", _
    "Error to read the database", _
    "The node 'wpt' does not exist", _
    "", _
    "", _
    "", _
    "", _
    "", _
    "Range", _
    "(km)", _
    "(miles)", _
    "Display", _
    "Round", _
    "Cone", _
    "ON", _
    "", _
    "", _
    "", _
    "Fixed camera", _
    "Mobile camera", _
    "Other"}
    Private Textes_It() As String = _
    {"Errore di lettura schema", _
    "Errore di lettura della database", _
    "Il nodo 'wpt' non esiste", _
    "", _
    "", _
    "", _
    "", _
    "", _
    "Portata", _
    "(km)", _
    "(miles)", _
    "Display", _
    "Rotondo", _
    "Cono", _
    "ON", _
    "", _
    "", _
    "", _
    "Radar fisso", _
    "Radar mobile", _
    "Altro"}
    Private Textes_De() As String = _
    {"Fehler beim Lesen der Struktur", _
    "Fehler beim Lesen der Datenbank", _
    "Knoten 'wpt' nicht vorhanden", _
    "", _
    "", _
    "", _
    "", _
    "", _
    "Reichweite", _
    "(km)", _
    "(Meilen)", _
    "Anzeige", _
    "Kreis", _
    "Kegel", _
    "EIN", _
    "", _
    "", _
    "", _
    "Stationäre Kamera", _
    "Mobile Kamera", _
    "Sonstige"}
    Private Textes_Pt() As String = _
    {"Erro ao ler o esquema", _
    "Erro ao ler a base de dados", _
    "O nó 'wpt' não existe", _
    "", _
    "", _
    "", _
    "", _
    "", _
    "Raio de Accão", _
    "(km)", _
    "(milhas)", _
    "Display", _
    "Redondo", _
    "Cone", _
    "ON", _
    "", _
    "", _
    "", _
    "Radar fixo", _
    "Radar Móvel", _
    "Outro"}
    Private Textes_Es() As String = _
    {"Error de lectura de esquema", _
    "Error de lectura en base de datos", _
    "El punto 'Wpt' no existe", _
    "", _
    "", _
    "", _
    "", _
    "", _
    "Rango", _
    "(km)", _
    "(Millas)", _
    "Display", _
    "Redondo", _
    "Cono", _
    "Marcha", _
    "", _
    "", _
    "", _
    "Radar fijo", _
    "Radar móvil", _
    "Otro"}
    Dim MonAssemblage As System.Reflection.Assembly
    Dim rect As New Rectangle
    Dim Ecran As Bitmap
    Dim Ecran_radar As Bitmap
    Dim Zone_detection As Bitmap
    Dim Ecran_Cache As Bitmap
    Dim SizeF As SizeF
    Dim Image As Bitmap
    ''' <summary>
    ''' Shared Graphics fields: e is the target that WriteText, the cursor painters and the
    ''' non-direct radar blit draw on, f is for scratch bitmaps and g for Ecran_radar; each method
    ''' that creates one disposes it.
    ''' </summary>
    Dim e As Graphics
    Dim f As Graphics
    Dim g As Graphics
    Dim attr As New ImageAttributes()
    Dim lowerColor As Color = Color.FromArgb(128, 128, 128)
    Dim upperColor As Color = Color.FromArgb(128, 128, 128)
    Dim attrWhite As New ImageAttributes()
    Dim lowerColorWhite As Color = Color.FromArgb(255, 255, 255)
    Dim upperColorWhite As Color = Color.FromArgb(255, 255, 255)
    ''' <summary>
    ''' Shared brush and pen whose colours each drawing method sets again before use; dessine_POI
    ''' relies on the colour DessineCarre, DessineLosange or DessineCercle leaves in Brosse.
    ''' </summary>
    Dim Brosse As New SolidBrush(Color.Black)
    Dim Crayon As New Pen(Color.Black)
    Dim FonteMSS6 As New Font("Microsoft Sans Serif", 6, FontStyle.Regular)
    Dim FonteMSS7 As New Font("Microsoft Sans Serif", 7, FontStyle.Regular)
    Dim FonteMSS8 As New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
    Dim FonteMSS10 As New Font("Microsoft Sans Serif", 10, FontStyle.Regular)
    Dim FonteMSS15 As New Font("Microsoft Sans Serif", 15, FontStyle.Bold)
    ''' <summary>
    ''' True until Affiche_fond has built the background once and copied it into Ecran_Cache.
    ''' </summary>
    Dim Premier_appel As Boolean = True

    Private CouleurRF As Color = Color.LightBlue
    Private CouleurRM As Color = Color.Orange
    Private CouleurAU As Color = Color.LightYellow

    Public PleinEcran As Boolean = False


    ''' <summary>
    ''' Screen positions of the dial buttons, cursors, labels and legend on the 240x320 screen; the
    ''' mouse handler tests hits against the X..X2 and Y..Y2 bounds of these.
    ''' </summary>
    Dim RetourInfo As New ImageInfo(200, 250, 36, 45)
    Dim PorteeBouton As New ImageInfo(33, 251, 40, 40)
    Dim PorteeCurseur As New ImageInfo(53, 269, 0, 0)
    Dim PorteeInfo As New ImageInfo(52, 283, 0, 0)
    Dim Portee0 As New ImageInfo(33, 270, 0, 0)
    Dim Portee1 As New ImageInfo(33, 254, 0, 0)
    Dim Portee2 As New ImageInfo(52, 242, 0, 0)
    Dim Portee3 As New ImageInfo(71, 254, 0, 0)
    Dim Portee4 As New ImageInfo(71, 270, 0, 0)
    Dim PorteeMoins As New ImageInfo(13, 249, 40, 40)
    Dim PorteePlus As New ImageInfo(54, 249, 40, 40)
    Dim Rond As New ImageInfo(100, 249, 40, 40)
    Dim Cone As New ImageInfo(144, 249, 40, 40)
    Dim AffichageBouton As New ImageInfo(122, 251, 40, 40)
    Dim AffichageCurseur As New ImageInfo(142, 269, 0, 0)
    Dim AffichageInfo As New ImageInfo(142, 283, 0, 0)
    Dim Affichage0 As New ImageInfo(122, 253, 0, 0)
    Dim Affichage1 As New ImageInfo(162, 253, 0, 0)
    Dim OnOffInfo As New ImageInfo(218, 245, 0, 0)

    Dim LegendeCarreInfo As New ImageInfo(20, 305, 0, 0)
    Dim LegendeLosangeInfo As New ImageInfo(100, 305, 0, 0)
    Dim LegendeCercleInfo As New ImageInfo(180, 305, 0, 0)

    ''' <summary>
    ''' Where the 218x218 radar view is placed on the form.
    ''' </summary>
    Dim EcranRadar As New ImageInfo(10, 13, 218, 218)
    ''' <summary>
    ''' The same view at origin 0,0, used for drawing inside Ecran_radar and Zone_detection.
    ''' </summary>
    Dim EcranRadar_00 As New ImageInfo(0, 0, 218, 218)


#End Region

#Region " Affichage menu "

    ''' <summary>
    ''' Each paint rebuilds the whole screen from the cache and turns on the refresh timer, so the
    ''' radar keeps updating once the form has been shown.
    ''' </summary>
    Private Sub POI_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        If PleinEcran = True Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.WindowState = FormWindowState.Normal
        End If
        Affiche_fond(True)
        MajEcran.Enabled = True

    End Sub

    ''' <summary>
    ''' Left empty so the form background is not painted before Paint draws the full screen bitmap
    ''' over it.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    ''' <summary>
    ''' Stops the refresh timer so it does not draw on a closed form.
    ''' </summary>
    Private Sub POI_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        MajEcran.Enabled = False
    End Sub

#End Region

#Region " Appuie sur touches "

    ''' <summary>
    ''' Left and Right step the range, Up and Down choose the round or cone view, and Enter closes
    ''' the form; each change redraws its cursor first, then the radar.
    ''' </summary>
    Private Sub POI_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        Select Case e.KeyCode
            Case Windows.Forms.Keys.Left, Windows.Forms.Keys.NumPad4
                ' Already at the end of the scale, the key does nothing.
                If I_Echelle > 0 Then
                    I_Echelle = I_Echelle - 1
                    dessine_curseur_portee()
                    dessine_ecran_radar(True)
                End If
            Case Windows.Forms.Keys.Right, Windows.Forms.Keys.NumPad6
                If I_Echelle < Echelle.Length - 1 Then
                    I_Echelle = I_Echelle + 1
                    dessine_curseur_portee()
                    dessine_ecran_radar(True)
                End If
            Case Windows.Forms.Keys.Up, Windows.Forms.Keys.NumPad8
                Type_affichage = 0
                dessine_curseur_affichage()
                dessine_ecran_radar(True)
            Case Windows.Forms.Keys.Down, Windows.Forms.Keys.NumPad2
                Type_affichage = 1
                dessine_curseur_affichage()
                dessine_ecran_radar(True)
            Case Windows.Forms.Keys.Enter, Windows.Forms.Keys.NumPad5
                Me.Close()
        End Select

    End Sub
#End Region

#Region " Appuie sur bouton écran "

    ''' <summary>
    ''' The return, minus and plus buttons are tested first and end the handler; the view buttons
    ''' are tested only when none of those were hit.
    ''' </summary>
    Private Sub POI_MouseUp(ByVal sender As Object, ByVal Mouse As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        If Mouse.X >= RetourInfo.X And Mouse.X <= RetourInfo.X2 And Mouse.Y >= RetourInfo.Y And Mouse.Y <= RetourInfo.Y2 Then
            Me.Close()
        ElseIf Mouse.X >= PorteeMoins.X And Mouse.X <= PorteeMoins.X2 And Mouse.Y >= PorteeMoins.Y And Mouse.Y <= PorteeMoins.Y2 Then
            If I_Echelle > 0 Then
                I_Echelle = I_Echelle - 1
                dessine_curseur_portee()
                dessine_ecran_radar(True)
            End If
            Exit Sub
        ElseIf Mouse.X >= PorteePlus.X And Mouse.X <= PorteePlus.X2 And Mouse.Y >= PorteePlus.Y And Mouse.Y <= PorteePlus.Y2 Then
            If I_Echelle < Echelle.Length - 1 Then
                I_Echelle = I_Echelle + 1
                dessine_curseur_portee()
                dessine_ecran_radar(True)
            End If
            Exit Sub
        Else
            ' Rond and Cone are tested separately; both run only if a point lies inside both
            ' bounds.
            If Mouse.X >= Rond.X And Mouse.X <= Rond.X2 And Mouse.Y >= Rond.Y And Mouse.Y <= Rond.Y2 Then
                Type_affichage = 0
                dessine_curseur_affichage()

                dessine_ecran_radar(True)
            End If
            If Mouse.X >= Cone.X And Mouse.X <= Cone.X2 And Mouse.Y >= Cone.Y And Mouse.Y <= Cone.Y2 Then
                Type_affichage = 1
                dessine_curseur_affichage()

                dessine_ecran_radar(True)
            End If
        End If
    End Sub
#End Region

#Region " Mise à jour écran horloge "

    ''' <summary>
    ''' Redraws the radar on each tick, straight to the form, while the data is ready.
    ''' </summary>
    Private Sub MajEcran_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MajEcran.Tick
        If Etat <> 2 Then Exit Sub
        dessine_ecran_radar(True)
    End Sub
#End Region

#Region " Quand on doit rafraichir les radars du carré"

    ''' <summary>
    ''' Rebuilds the box around the current position, so the selection follows the vehicle as it
    ''' moves.
    ''' </summary>
    Private Sub RafraichirCarre_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RafraichirCarre.Tick
        If Etat <> 2 Then Exit Sub
        DetermineCarre(GPS.Latitude_num, GPS.Longitude_num)
    End Sub
#End Region

    ''' <summary>
    ''' Loads the camera file named in Config and selects the first box; stops if loading failed,
    ''' leaving Etat at 0.
    ''' </summary>
    Public Sub ChargementPOI()
        If ChargeXML(Config.POIXML) = False Then Exit Sub
        DetermineCarre(GPS.Latitude_num, GPS.Longitude_num)
    End Sub


    ''' <summary>
    ''' Must run before ChargementPOI and before any drawing, since those read GPS and Config.
    ''' </summary>
    Public Sub Initialisation(ByRef _NMEA As NMEA, ByRef _Config As Configuration)
        GPS = _NMEA
        Config = _Config
    End Sub

    ''' <summary>
    ''' Selects the rows inside a square about 0.225 degrees each way from lat/lon and stores them
    ''' in POIdr with their count.
    ''' </summary>
    Public Sub DetermineCarre(ByVal lat As Double, ByVal lon As Double)
        Dim uneOption As String
        Dim lat1, lat2, lon1, lon2 As Double
        ' 0.225 degrees of latitude is about 25 km on the 6366 km radius DonneDistance uses.
        lat1 = lat - 0.225
        lat2 = lat + 0.225
        ' Longitude degrees shrink with cos(lat), so the span is widened to keep the same ground
        ' distance: at 45 degrees 0.225 / 0.707 gives about 0.318.
        lon1 = lon - (0.225 / Math.Cos(lat / rad2deg))
        lon2 = lon + (0.225 / Math.Cos(lat / rad2deg))
        ' Etat is 3 while the rows are replaced, so the timer handlers and ChercheRadarEnVue skip
        ' this window.
        Etat = 3
        ' Bounds are strict, so a camera lying exactly on an edge is left out.
        uneOption = col_lat & " > " & lat1.ToString(FormatNombre) & " and " & col_lat & " < " & lat2.ToString(FormatNombre) _
        & " And " & col_lon & " > " & lon1.ToString(FormatNombre) & " And " & col_lon & " < " & lon2.ToString(FormatNombre)
        POIdr = POIdt.Select(uneOption)
        NbRadarsCarre = POIdr.GetLength(0)
        Etat = 2
    End Sub

    ''' <summary>
    ''' Finds the nearest camera that is closer than DistanceOk and within the detection cone around
    ''' the heading cap, then copies it to the public fields and sets the alerts.
    ''' </summary>
    Public Sub ChercheRadarEnVue(ByVal lat As Double, ByVal lon As Double, ByVal cap As Double, ByVal vitesse As Double)
        If Etat <> 2 Then Exit Sub
        If POIdr Is Nothing Then
            Exit Sub
        End If
        ' About 30 seconds of travel at vitesse in km/h (30 / 3.6 is about 8.33), matching the
        ' km/h-to-m/s conversion in sauve_radar: 90 km/h gives 750.6 m; at zero speed nothing can
        ' be in range.
        Dim DistanceOk As Double = vitesse * 8.34
        Dim lat_Radar As Double
        Dim lon_Radar As Double
        Dim ligne As DataRow
        Dim Distance As Double
        Dim CapDevie As Double
        ' Cleared each pass, so RadarParasiteNom survives only while the ignored camera is still
        ' matched.
        IsRadarParasite = False

        For Each ligne In POIdr

            lat_Radar = CType(ligne.Item(col_lat), Double)
            lon_Radar = CType(ligne.Item(col_lon), Double)
            Distance = DonneDistance(lat, lon, lat_Radar, lon_Radar)

            If Distance < DistanceOk Then
                CapDevie = DonneCap(lat, lon, lat_Radar, lon_Radar)

                ' Past 50 m the configured cone applies; closer than that the wider
                ' Angle_proximite cone is used.
                If (Distance > 50) Then
                    ' Differences over 180 degrees wrap around north: heading 350 and bearing 10
                    ' give 340, and 360 - 340 = 20 degrees.
                    If Math.Abs(cap - CapDevie) > 180 Then
                        If (360 - Math.Abs(cap - CapDevie)) < Config.POIAngleDetection / 2 Then
                            sauve_radar(Distance, ligne, vitesse)
                        End If
                    Else
                        If Math.Abs(cap - CapDevie) < Config.POIAngleDetection / 2 Then
                            sauve_radar(Distance, ligne, vitesse)
                        End If
                    End If
                Else
                    If Math.Abs(cap - CapDevie) > 180 Then
                        If (360 - Math.Abs(cap - CapDevie)) < Angle_proximite / 2 Then
                            sauve_radar(Distance, ligne, vitesse)
                        End If
                    Else
                        If Math.Abs(cap - CapDevie) < Angle_proximite / 2 Then
                            sauve_radar(Distance, ligne, vitesse)
                        End If
                    End If
                End If
            End If
        Next
        ' The alerts are set only on the change from no camera to a camera, not on each scan while
        ' one stays in view.
        If RadarEnVue_tmp = True Then
            If RadarEnVue <> RadarEnVue_tmp Then
                Alerte10 = True
                Alerte30 = True
            End If
            RadarNom = RadarNom_tmp
            RadarDistance = RadarDistance_tmp
            RadarImpact = RadarImpact_tmp
            RadarLat = RadarLat_tmp
            RadarLon = RadarLon_tmp
            RadarLimite = RadarLimite_tmp
            RadarType = RadarType_tmp
        Else
            Alerte10 = False
            Alerte30 = False
            ' Once no camera is in view and the ignored one was not met either, the ignore is
            ' dropped, so that camera can alert again later.
            If IsRadarParasite = False Then
                RadarParasiteNom = ""
            End If
        End If
        ' The flag is reset after publishing, so the next scan starts empty; the other _tmp fields
        ' need no reset because the first match overwrites them.
        RadarEnVue = RadarEnVue_tmp
        RadarEnVue_tmp = False


    End Sub

    ''' <summary>
    ''' Ignores the camera now in view by its name prefix; it stays ignored until a scan finds
    ''' neither it nor another camera.
    ''' </summary>
    Public Sub RadarParasite()
        RadarParasiteNom = RadarNom
    End Sub

#Region " Dessine l'écran fond "
    ''' <summary>
    ''' Composes the screen in Ecran. With dessine True it makes its own Graphics, draws the radar
    ''' and blits the result to the form; with False it draws on the e its caller supplied, without
    ''' the radar, and leaves the blit to the caller.
    ''' </summary>
    Private Sub Affiche_fond(ByVal dessine As Boolean)
        If dessine = True Then e = Graphics.FromImage(Ecran)

        ' The first call draws the embedded background image, the dial labels and the legend, then
        ' saves the result to Ecran_Cache; later calls just copy that cache.
        If Premier_appel Then
            Image = New Bitmap(MonAssemblage.GetManifestResourceStream("VitesseLimite.fond_radar.jpg"))
            e.DrawImage(Image, 0, 0)
            Image.Dispose()
            WriteText(Textes(8) & " " & Textes(9), FonteMSS7, 1, PorteeInfo, Color.Black)
            WriteText("1", FonteMSS7, 2, Portee0, Color.Black)
            WriteText("2", FonteMSS7, 2, Portee1, Color.Black)
            WriteText("4", FonteMSS7, 1, Portee2, Color.Black)
            WriteText("8", FonteMSS7, 0, Portee3, Color.Black)
            WriteText("16", FonteMSS7, 0, Portee4, Color.Black)
            WriteText(Textes(11), FonteMSS7, 1, AffichageInfo, Color.Black)
            WriteText(Textes(12), FonteMSS7, 2, Affichage0, Color.Black)
            WriteText(Textes(13), FonteMSS7, 0, Affichage1, Color.Black)
            WriteText(Textes(14), FonteMSS7, 1, OnOffInfo, Color.Black)
            Brosse.Color = Color.Black
            WriteText(Textes(18), FonteMSS8, 0, LegendeCarreInfo, Brosse.Color)
            WriteText(Textes(19), FonteMSS8, 0, LegendeLosangeInfo, Brosse.Color)
            WriteText(Textes(20), FonteMSS8, 0, LegendeCercleInfo, Brosse.Color)
            DessineCarre(LegendeCarreInfo.X - 10, LegendeCarreInfo.Y + 6, CouleurRF, e)
            DessineLosange(LegendeLosangeInfo.X - 10, LegendeLosangeInfo.Y + 6, CouleurRM, e)
            DessineCercle(LegendeCercleInfo.X - 10, LegendeCercleInfo.Y + 6, CouleurAU, e)
            ' The cache is taken before any cursor or radar is drawn, so copying it later wipes
            ' the old cursors.
            f = Graphics.FromImage(Ecran_Cache)
            f.DrawImage(Ecran, 0, 0)
            f.Dispose()
            Premier_appel = False
        Else
            e.DrawImage(Ecran_Cache, 0, 0)
        End If
        ' dessine_ecran_radar(False) draws through e, which is Ecran's Graphics at this point, so
        ' the radar lands in the off-screen screen.
        If dessine = True Then
            dessine_ecran_radar(False)
        End If

        ' Cursors are drawn after the cache copy, so only the current positions show.
        Affiche_curseur_portee(I_Echelle)
        Affiche_curseur_affichage(Type_affichage)
        ' The whole composed screen goes to the form only on a full redraw.
        If dessine = True Then
            e.Dispose()
            e = Me.CreateGraphics
            e.DrawImage(Ecran, 0, 0)
            e.Dispose()
        End If
    End Sub
#End Region

#Region " Dessine l'écran radar "

    ''' <summary>
    ''' Sends drawing to the round or cone view by Type_affichage; any other value draws nothing.
    ''' </summary>
    Private Sub dessine_ecran_radar(ByVal dessine As Boolean)
        Select Case Type_affichage
            Case 0
                dessine_ecran_radar_rond(dessine)
            Case 1
                dessine_ecran_radar_cone(dessine)
        End Select
    End Sub

    ''' <summary>
    ''' Draws a north-up-free round view with the heading up and the vehicle at the centre: range
    ''' rings, spokes, the red detection sector, then each camera within Echelle(I_Echelle).
    ''' </summary>
    Private Sub dessine_ecran_radar_rond(ByVal dessine As Boolean)
        Dim distance As Double
        Dim capDevie As Double
        Dim lat As Double = GPS.Latitude_num
        Dim lon As Double = GPS.Longitude_num
        Dim cap As Double = GPS.Cap
        Dim Distance_comparaison As Double

        ' Same reach as DistanceOk in ChercheRadarEnVue, so the sector drawn matches the search.
        Distance_comparaison = GPS.Vitesse * 8.34

        g = Graphics.FromImage(Ecran_radar)
        g.Clear(Color.Black)
        Brosse.Color = Color.White
        Crayon.Color = Color.Black
        Crayon.Color = Color.FromArgb(48, 206, 48)
        Dim cpteur As Int32
        ' Four rings, each inset by width/8 more and narrowed by width/4: diameters 218, 163.5,
        ' 109 and 54.5 px, or 100, 75, 50 and 25 percent of the range.
        For cpteur = 0 To 3
            g.DrawEllipse(Crayon, CInt(EcranRadar_00.X + (EcranRadar_00.Width / 8) * cpteur), CInt(EcranRadar_00.Y + (EcranRadar_00.Height / 8) * cpteur), CInt(EcranRadar_00.Width - (EcranRadar_00.Width / 4) * cpteur), CInt(EcranRadar_00.Height - (EcranRadar_00.Height / 4) * cpteur))
        Next

        ' Each line runs through the centre from one side to the other, giving spokes every 30
        ' degrees.
        For angle As Double = 0 To Math.PI Step Math.PI / 6
            g.DrawLine(Crayon, CInt(EcranRadar_00.CentreX + (EcranRadar_00.Width / 2) * Math.Cos(angle)), CInt(EcranRadar_00.CentreY + (EcranRadar_00.Width / 2) * Math.Sin(angle)), CInt(EcranRadar_00.CentreX - (EcranRadar_00.Width / 2) * Math.Cos(angle)), CInt(EcranRadar_00.CentreY - (EcranRadar_00.Height / 2) * Math.Sin(angle)))
        Next

        ' Skipped when stopped, because a zero radius gives no zone.
        If Distance_comparaison > 0 Then
            f = Graphics.FromImage(Zone_detection)
            f.Clear(Color.White)
            Brosse.Color = Color.Red
            ' Red disc of radius Distance_comparaison scaled to the range: at 750.6 m on the 4000
            ' m range it is CInt(750.6 * 218 / 4000) = 41 px across.
            f.FillEllipse(Brosse, CInt(EcranRadar_00.CentreX - Distance_comparaison * (EcranRadar_00.Width / 2) / Echelle(I_Echelle)), CInt(EcranRadar_00.CentreY - Distance_comparaison * (EcranRadar_00.Height / 2) / Echelle(I_Echelle)), CInt(Distance_comparaison * EcranRadar_00.Width / Echelle(I_Echelle)), CInt(Distance_comparaison * EcranRadar_00.Height / Echelle(I_Echelle)))

            ' point5 and point6 are the disc edge at plus and minus half the detection angle from
            ' straight up; up is the heading.
            Dim point5 As Point = New Point(Math.Sin((Config.POIAngleDetection / 2) / rad2deg) * Distance_comparaison * (EcranRadar_00.Width / 2) / Echelle(I_Echelle) + EcranRadar_00.CentreX, Math.Cos((Config.POIAngleDetection / 2) / rad2deg) * -1 * Distance_comparaison * (EcranRadar_00.Height / 2) / Echelle(I_Echelle) + EcranRadar_00.CentreY)

            Dim point6 As Point = New Point(Math.Sin((Config.POIAngleDetection * -1 / 2) / rad2deg) * Distance_comparaison * (EcranRadar_00.Width / 2) / Echelle(I_Echelle) + EcranRadar_00.CentreX, Math.Cos((Config.POIAngleDetection * -1 / 2) / rad2deg) * -1 * Distance_comparaison * (EcranRadar_00.Height / 2) / Echelle(I_Echelle) + EcranRadar_00.CentreY)
            Dim ligne6 As Point = New Point(0, point6.Y)
            Dim ligne7 As Point = New Point(point6.X, point6.Y)
            Dim centre As Point = New Point(EcranRadar_00.CentreX, EcranRadar_00.CentreY)
            Dim ligne4 As Point = New Point(point5.X, point5.Y)
            Dim ligne5 As Point = New Point(EcranRadar_00.Width, point5.Y)
            Dim ligne1 As Point = New Point(EcranRadar_00.Width, EcranRadar_00.Height)
            Dim ligne2 As Point = New Point(0, EcranRadar_00.Height)

            ' This white polygon covers everything below the two edge points and outside the rays
            ' from the centre, so only the red sector ahead stays; the shape holds while the
            ' detection angle is under 180 degrees.
            Dim Rectangles As Point() = {ligne6, ligne7, centre, ligne4, ligne5, ligne1, ligne2}
            Brosse.Color = Color.White
            f.FillPolygon(Brosse, Rectangles)
            f.Dispose()


            rect.X = EcranRadar_00.X
            rect.Y = EcranRadar_00.Y
            rect.Width = EcranRadar_00.Width
            rect.Height = EcranRadar_00.Height

            ' Drawn with attrWhite, so the white mask is transparent and only the red sector
            ' overlays the rings.
            g.DrawImage(Zone_detection, rect, 0, 0, EcranRadar_00.Width, EcranRadar_00.Height, GraphicsUnit.Pixel, attrWhite)
        End If


        If Not POIdr Is Nothing Then
            For Each ligne As DataRow In POIdr
                distance = DonneDistance(lat, lon, CType(ligne.Item(col_lat), Double), CType(ligne.Item(col_lon), Double))
                ' The search distance matches the outer ring, so cameras beyond the range are not
                ' drawn.
                If distance < Echelle(I_Echelle) Then
                    capDevie = DonneCap(lat, lon, CType(ligne.Item(col_lat), Double), CType(ligne.Item(col_lon), Double))
                    dessine_POI(distance, capDevie, cap, CType(ligne.Item(col_nom), String), EcranRadar_00.CentreX, EcranRadar_00.CentreY, EcranRadar_00.Height / 2, g, Echelle)
                End If
            Next
        End If

        Brosse.Color = Color.Red
        ' Red dot marking the vehicle at the centre.
        g.FillEllipse(Brosse, EcranRadar_00.CentreX - 2, EcranRadar_00.CentreY - 2, 4, 4)
        g.Dispose()
        ' True draws straight on the form and disposes its own Graphics; False draws through the
        ' caller's e into Ecran, leaving e open for the caller.
        If dessine = True Then
            e = Me.CreateGraphics
            rect.X = EcranRadar_00.X
            rect.Y = EcranRadar_00.Y
            rect.Width = EcranRadar_00.Width + 1
            rect.Height = EcranRadar_00.Height + 1
            e.DrawImage(Ecran_radar, EcranRadar.X, EcranRadar.Y, rect, GraphicsUnit.Pixel)
            e.Dispose()
        Else
            rect.X = EcranRadar_00.X
            rect.Y = EcranRadar_00.Y
            rect.Width = EcranRadar_00.Width + 1
            rect.Height = EcranRadar_00.Height + 1
            e.DrawImage(Ecran_radar, EcranRadar.X, EcranRadar.Y, rect, GraphicsUnit.Pixel)

        End If

    End Sub

    ''' <summary>
    ''' Same steps as the round view, but the vehicle sits at the bottom middle and only the half
    ''' ahead is shown, scaled by Echelle2.
    ''' </summary>
    Private Sub dessine_ecran_radar_cone(ByVal dessine As Boolean)
        Dim distance As Double
        Dim capDevie As Double
        Dim lat As Double = GPS.Latitude_num
        Dim lon As Double = GPS.Longitude_num
        Dim cap As Double = GPS.Cap
        Dim Distance_comparaison As Double

        Distance_comparaison = GPS.Vitesse * 8.34

        g = Graphics.FromImage(Ecran_radar)
        g.Clear(Color.Black)
        Brosse.Color = Color.White
        Crayon.Color = Color.Black
        Crayon.Color = Color.FromArgb(48, 206, 48)
        Dim cpteur As Int32
        For cpteur = 0 To 3
            ' With EcranRadar_00.X at 0 these circles all centre on the bottom middle with radii
            ' 218, 163.5, 109 and 54.5 px, so the outer one reaches the top edge.
            g.DrawEllipse(Crayon, CInt(((EcranRadar_00.X - EcranRadar_00.Width) / 2) + (EcranRadar_00.Width / 4) * cpteur), CInt(EcranRadar_00.Y + (EcranRadar_00.Height / 4) * cpteur), CInt(EcranRadar_00.Width * 2 - (EcranRadar_00.Width / 2) * cpteur), CInt(EcranRadar_00.Height * 2 - (EcranRadar_00.Height / 2) * cpteur))
        Next

        ' Spokes fan upward from the bottom middle, since sine is negative for these angles.
        For angle As Double = 0 To -Math.PI Step -Math.PI / 6
            g.DrawLine(Crayon, EcranRadar_00.CentreX, EcranRadar_00.Y2, CInt(EcranRadar_00.CentreX + EcranRadar_00.Width * Math.Cos(angle)), CInt(EcranRadar_00.Y2 + EcranRadar_00.Height * Math.Sin(angle)))
        Next

        If Distance_comparaison > 0 Then
            f = Graphics.FromImage(Zone_detection)
            f.Clear(Color.White)
            Brosse.Color = Color.Red
            ' Scaled by Echelle2, half of Echelle, so the sector is twice as large as in the round
            ' view for the same range setting.
            f.FillEllipse(Brosse, CInt(EcranRadar_00.CentreX - Distance_comparaison * (EcranRadar_00.Width / 2) / Echelle2(I_Echelle)), CInt(EcranRadar_00.Y2 - Distance_comparaison * (EcranRadar_00.Height / 2) / Echelle2(I_Echelle)), CInt(Distance_comparaison * EcranRadar_00.Width / Echelle2(I_Echelle)), CInt(Distance_comparaison * EcranRadar_00.Height / Echelle2(I_Echelle)))

            Dim point5 As Point = New Point(Math.Sin((Config.POIAngleDetection / 2) / rad2deg) * Distance_comparaison * (EcranRadar_00.Width / 2) / Echelle2(I_Echelle) + EcranRadar_00.CentreX, Math.Cos((Config.POIAngleDetection / 2) / rad2deg) * -1 * Distance_comparaison * (EcranRadar_00.Height / 2) / Echelle2(I_Echelle) + EcranRadar_00.Y2)

            Dim point6 As Point = New Point(Math.Sin((Config.POIAngleDetection * -1 / 2) / rad2deg) * Distance_comparaison * (EcranRadar_00.Width / 2) / Echelle2(I_Echelle) + EcranRadar_00.CentreX, Math.Cos((Config.POIAngleDetection * -1 / 2) / rad2deg) * -1 * Distance_comparaison * (EcranRadar_00.Height / 2) / Echelle2(I_Echelle) + EcranRadar_00.Y2)
            Dim ligne6 As Point = New Point(0, point6.Y)
            Dim ligne7 As Point = New Point(point6.X, point6.Y)
            Dim centre As Point = New Point(EcranRadar_00.CentreX, EcranRadar_00.Y2)
            Dim ligne4 As Point = New Point(point5.X, point5.Y)
            Dim ligne5 As Point = New Point(EcranRadar_00.Width, point5.Y)
            Dim ligne1 As Point = New Point(EcranRadar_00.Width, EcranRadar_00.Height)
            Dim ligne2 As Point = New Point(0, EcranRadar_00.Height)

            Dim Rectangles As Point() = {ligne6, ligne7, centre, ligne4, ligne5, ligne1, ligne2}
            Brosse.Color = Color.White
            f.FillPolygon(Brosse, Rectangles)
            f.Dispose()


            rect.X = EcranRadar_00.X
            rect.Y = EcranRadar_00.Y
            rect.Width = EcranRadar_00.Width
            rect.Height = EcranRadar_00.Height

            g.DrawImage(Zone_detection, rect, 0, 0, EcranRadar_00.Width, EcranRadar_00.Height, GraphicsUnit.Pixel, attrWhite)
        End If


        If Not POIdr Is Nothing Then
            For Each ligne As DataRow In POIdr
                distance = DonneDistance(lat, lon, CType(ligne.Item(col_lat), Double), CType(ligne.Item(col_lon), Double))
                ' Echelle here equals twice Echelle2: at index 2 that is 4000 m, which maps to 218
                ' px, the full height above the origin.
                If distance < Echelle(I_Echelle) Then
                    capDevie = DonneCap(lat, lon, CType(ligne.Item(col_lat), Double), CType(ligne.Item(col_lon), Double))
                    ' The origin is on the bottom edge instead of the centre, and Echelle2 sets
                    ' the scale.
                    dessine_POI(distance, capDevie, cap, CType(ligne.Item(col_nom), String), EcranRadar_00.CentreX, EcranRadar_00.Y2, EcranRadar_00.Height / 2, g, Echelle2)
                End If
            Next
        End If

        Brosse.Color = Color.Red
        g.FillEllipse(Brosse, EcranRadar_00.CentreX - 2, EcranRadar_00.Y2 - 2, 4, 4)
        g.Dispose()
        If dessine = True Then
            e = Me.CreateGraphics
            rect.X = EcranRadar_00.X
            rect.Y = EcranRadar_00.Y
            rect.Width = EcranRadar_00.Width + 1
            rect.Height = EcranRadar_00.Height + 1
            e.DrawImage(Ecran_radar, EcranRadar.X, EcranRadar.Y, rect, GraphicsUnit.Pixel)
            e.Dispose()
        Else
            rect.X = EcranRadar_00.X
            rect.Y = EcranRadar_00.Y
            rect.Width = EcranRadar_00.Width + 1
            rect.Height = EcranRadar_00.Height + 1
            e.DrawImage(Ecran_radar, EcranRadar.X, EcranRadar.Y, rect, GraphicsUnit.Pixel)

        End If


    End Sub

    ''' <summary>
    ''' Places one camera at dist metres and bearing cap relative to the vehicle heading moncap,
    ''' draws its type symbol, puts the name part before the first "-" above it and the part after
    ''' below.
    ''' </summary>
    Private Sub dessine_POI(ByVal dist As Double, ByVal cap As Double, ByVal moncap As Double, _
                            ByVal nom As String, ByVal centreX As Int32, ByVal centreY As Int32, _
                            ByVal Rayon As Int32, ByRef graph As Graphics, ByRef _echelle() As Int32)
        Dim A, B As Int32
        ' The relative bearing is cap - moncap, with the extra 360 a full turn: heading 90 and
        ' bearing 180 give 90 degrees, so the camera is drawn to the right of the centre; Y is
        ' negated because screen Y grows downward.
        A = (Math.Sin((360 - moncap + cap) / rad2deg) * dist * Rayon / _echelle(I_Echelle)) + centreX
        B = (Math.Cos((360 - moncap + cap) / rad2deg) * -1 * dist * Rayon / _echelle(I_Echelle)) + centreY

        Dim Chaine() As String
        ' Names look like "prefix-more"; only the first two parts are shown.
        Chaine = nom.Split("-")
        Crayon.Color = Color.Black
        ' The first two letters choose the symbol: RF a square, RM a diamond, any other a circle,
        ' matching the legend.
        Select Case Chaine(0).Substring(0, 2)
            Case "RF" : DessineCarre(A, B, CouleurRF, graph)
            Case "RM" : DessineLosange(A, B, CouleurRM, graph)
            Case Else : DessineCercle(A, B, CouleurAU, graph)
        End Select
        SizeF = graph.MeasureString(Chaine(0), FonteMSS7)
        ' Brosse still holds the symbol colour here, so the labels are drawn in the camera's
        ' colour.
        graph.DrawString(Chaine(0), FonteMSS7, Brosse, A - (SizeF.Width / 2), B - 14)
        If Chaine.Length > 1 Then
            SizeF = graph.MeasureString(Chaine(1), FonteMSS7)
            graph.DrawString(Chaine(1), FonteMSS7, Brosse, A - (SizeF.Width / 2), B + 5)
        End If
    End Sub
#End Region

#Region " Dessine le curseur menus "

    ''' <summary>
    ''' Redraws the range dial: rebuilds the screen in Ecran over a fresh Graphics, then copies only
    ''' the range button area to the form, leaving the radar on screen untouched.
    ''' </summary>
    Private Sub dessine_curseur_portee()
        e = Graphics.FromImage(Ecran)
        ' Called with False, so the radar area of Ecran holds the plain background; that is why
        ' only the button area is copied.
        Affiche_fond(False)
        e.Dispose()
        e = Me.CreateGraphics
        rect.X = PorteeBouton.X
        rect.Y = PorteeBouton.Y
        rect.Width = PorteeBouton.Width
        rect.Height = PorteeBouton.Height
        e.DrawImage(Ecran, rect, rect, GraphicsUnit.Pixel)
        e.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the range needle on e at one of five angles, measured clockwise from straight up: 240,
    ''' 300, 0, 60 and 120 degrees for ranges 1, 2, 4, 8 and 16.
    ''' </summary>
    Private Sub Affiche_curseur_portee(ByVal position As Int32)
        Dim Angle As Double
        Brosse.Color = Color.FromArgb(74, 74, 74)
        Select Case position
            Case 0 : Angle = 4.188790205011734
            Case 1 : Angle = 5.2359877562646675
            Case 2 : Angle = 0
            Case 3 : Angle = 1.0471975512529335
            Case 4 : Angle = 2.094395102505867
        End Select
        ' point0 and point1 form a base 4 px wide across the needle; point2 and point3 lie 14 px
        ' out at plus and minus 0.143 rad, about 4 px apart.
        Dim point0 As Point = New Point(PorteeCurseur.X - (Math.Cos(Angle) * 2), PorteeCurseur.Y - (Math.Sin(Angle) * 2))
        Dim point1 As Point = New Point(PorteeCurseur.X + (Math.Cos(Angle) * 2), PorteeCurseur.Y + (Math.Sin(Angle) * 2))
        Dim point2 As Point = New Point(PorteeCurseur.X + (Math.Sin(Angle + 0.143) * 14), PorteeCurseur.Y - (Math.Cos(Angle + 0.143) * 14))
        Dim point3 As Point = New Point(PorteeCurseur.X + (Math.Sin(Angle - 0.143) * 14), PorteeCurseur.Y - (Math.Cos(Angle - 0.143) * 14))

        Dim Rectangles As Point() = {point0, point1, point2, point3}

        e.FillPolygon(Brosse, Rectangles)
    End Sub

    ''' <summary>
    ''' Same as dessine_curseur_portee but copies the display button area.
    ''' </summary>
    Private Sub dessine_curseur_affichage()
        e = Graphics.FromImage(Ecran)
        Affiche_fond(False)
        e.Dispose()
        e = Me.CreateGraphics
        rect.X = AffichageBouton.X
        rect.Y = AffichageBouton.Y
        rect.Width = AffichageBouton.Width
        rect.Height = AffichageBouton.Height
        e.DrawImage(Ecran, rect, rect, GraphicsUnit.Pixel)
        e.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the display needle on e: 300 degrees points to the round label on the left, 60 degrees
    ''' to the cone label on the right.
    ''' </summary>
    Private Sub Affiche_curseur_affichage(ByVal position As Int32)
        Dim Angle As Double
        Brosse.Color = Color.FromArgb(74, 74, 74)
        Select Case position
            Case 0 : Angle = 5.2359877562646675
            Case 1 : Angle = 1.0471975512529335
        End Select
        Dim point0 As Point = New Point(AffichageCurseur.X - (Math.Cos(Angle) * 2), AffichageCurseur.Y - (Math.Sin(Angle) * 2))
        Dim point1 As Point = New Point(AffichageCurseur.X + (Math.Cos(Angle) * 2), AffichageCurseur.Y + (Math.Sin(Angle) * 2))
        Dim point2 As Point = New Point(AffichageCurseur.X + (Math.Sin(Angle + 0.143) * 14), AffichageCurseur.Y - (Math.Cos(Angle + 0.143) * 14))
        Dim point3 As Point = New Point(AffichageCurseur.X + (Math.Sin(Angle - 0.143) * 14), AffichageCurseur.Y - (Math.Cos(Angle - 0.143) * 14))

        Dim Rectangles As Point() = {point0, point1, point2, point3}

        e.FillPolygon(Brosse, Rectangles)
    End Sub
#End Region

#Region " Dessine un carré "
    ''' <summary>
    ''' 8x8 square centred on X, Y, filled with Couleur and outlined in black.
    ''' </summary>
    Private Sub DessineCarre(ByVal X As Int32, ByVal Y As Int32, ByVal Couleur As Color, ByRef graph As Graphics)
        Brosse.Color = Couleur
        Crayon.Color = Color.Black
        graph.FillRectangle(Brosse, X - 4, Y - 4, 8, 8)
        graph.DrawRectangle(Crayon, X - 4, Y - 4, 8, 8)
    End Sub
#End Region

#Region " Dessine un losange "
    ''' <summary>
    ''' Diamond with its points 4 px above, right, below and left of X, Y.
    ''' </summary>
    Private Sub DessineLosange(ByVal X As Int32, ByVal Y As Int32, ByVal Couleur As Color, ByRef graph As Graphics)
        Brosse.Color = Couleur
        Crayon.Color = Color.Black
        Dim point3 As Point = New Point(X, Y - 4)
        Dim point0 As Point = New Point(X + 4, Y)
        Dim point2 As Point = New Point(X, Y + 4)
        Dim point1 As Point = New Point(X - 4, Y)

        Dim Rectangles As Point() = {point3, point0, point2, point1}

        graph.FillPolygon(Brosse, Rectangles)
        graph.DrawPolygon(Crayon, Rectangles)
    End Sub
#End Region

#Region " Dessine un cercle "
    ''' <summary>
    ''' Circle of 8 px diameter centred on X, Y.
    ''' </summary>
    Private Sub DessineCercle(ByVal X As Int32, ByVal Y As Int32, ByVal Couleur As Color, ByRef graph As Graphics)
        Brosse.Color = Couleur
        Crayon.Color = Color.Black
        graph.FillEllipse(Brosse, X - 4, Y - 4, 8, 8)
        graph.DrawEllipse(Crayon, X - 4, Y - 4, 8, 8)
    End Sub
#End Region

#Region " Gère l'écriture des textes "
    ''' <summary>
    ''' Draws text on e with alignment 0 starting at Ref.X, 1 centred on it and 2 ending at it; only
    ''' the X and Y of rect are used.
    ''' </summary>
    Private Sub WriteText(ByVal Chaine As String, ByVal Fonte As Font, ByVal alignement As Int32, ByVal Ref As ImageInfo, ByVal Couleur As Color)
        Brosse.Color = Couleur
        SizeF = e.MeasureString(Chaine, Fonte)
        Select Case alignement
            Case 0
                rect.X = Ref.X
                rect.Y = Ref.Y
                rect.Width = Ref.Width
                rect.Height = Ref.Height

            Case 1
                ' rect.X is an integer, so the half width is rounded: text 11.4 px wide at Ref.X
                ' 52 starts at 46.
                rect.X = Ref.X - (SizeF.Width / 2)
                rect.Y = Ref.Y
                rect.Width = Ref.Width
                rect.Height = Ref.Height

            Case 2
                rect.X = Ref.X - (SizeF.Width)
                rect.Y = Ref.Y
                rect.Width = Ref.Width
                rect.Height = Ref.Height

        End Select
        e.DrawString(Chaine, Fonte, Brosse, rect.X, rect.Y)
    End Sub
#End Region

#Region " Calcul la distance entre deux points "
    ''' <summary>
    ''' Great-circle distance in metres between two positions in degrees, by the spherical law of
    ''' cosines on a 6366 km radius.
    ''' </summary>
    Private Function DonneDistance(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double) As Double
        lat1 = lat1 / rad2deg
        lat2 = lat2 / rad2deg
        lon1 = lon1 / rad2deg
        lon2 = lon2 / rad2deg

        DonneDistance = (6366 * 1000) * Math.Acos(Math.Cos(lat1) * Math.Cos(lat2) * Math.Cos(lon2 - lon1) + Math.Sin(lat1) * Math.Sin(lat2))

    End Function
#End Region

#Region " Calcul le cap entre deux points "
    ''' <summary>
    ''' Initial bearing from point 1 to point 2 in degrees clockwise from north, in the range 0 to
    ''' 360.
    ''' </summary>
    Private Function DonneCap(ByVal lat1 As Double, ByVal lon1 As Double, ByVal lat2 As Double, ByVal lon2 As Double) As Double
        Dim d As Double
        lat1 = lat1 / rad2deg
        lat2 = lat2 / rad2deg
        lon1 = lon1 / rad2deg
        lon2 = lon2 / rad2deg

        ' Same meridian: due north, due south, or the same point, which would divide by zero
        ' below.
        If (lon1 = lon2 And lat2 > lat1) Then Return 0
        If (lon1 = lon2 And lat2 < lat1) Then Return 180
        If (lon1 = lon2 And lat2 = lat1) Then Return 0

        ' Spherical triangle formula: d = (sin lat2 - sin lat1 cos c) / (cos lat1 sin c), where c
        ' is the central angle between the points; d is the cosine of the bearing.
        d = (Math.Cos(N - lat2) - Math.Cos(N - lat1) * Math.Cos(Math.Acos(Math.Sin(lat1) * Math.Sin(lat2) + Math.Cos(lat1) * Math.Cos(lat2) * Math.Cos(lon1 - lon2)))) / (Math.Sin(N - lat1) * Math.Sin(Math.Acos(Math.Sin(lat1) * Math.Sin(lat2) + Math.Cos(lat1) * Math.Cos(lat2) * Math.Cos(lon1 - lon2))))

        ' Rounding can push d just past plus or minus 1, where Math.Acos would give NaN.
        If d > 1 Then d = 1
        If d < -1 Then d = -1
        ' Acos only returns 0 to 180 degrees, so points to the west use 360 minus it: on the
        ' equator a point due east gives d = 0, which is 90 degrees.
        If (lon2 > lon1) Then Return Math.Acos(d) * rad2deg Else Return 360 - Math.Acos(d) * rad2deg
    End Function
#End Region

#Region " Charge le fichier XML "
    ''' <summary>
    ''' Loads the camera file into POIds using the embedded schema, then takes the "wpt" table; on
    ''' any failure it logs, sets Etat to 0 and returns False.
    ''' </summary>
    Private Function ChargeXML(ByVal NomFicXML As String) As Boolean
        ' Etat 1 keeps the timers and searches out while the data set is replaced.
        Etat = 1
        POIds = New DataSet
        POIds.Locale = System.Globalization.CultureInfo.CurrentCulture

        Try
            ' The schema is read before the data so ReadXml builds the tables and columns it
            ' defines.
            Dim monstream As New System.Xml.XmlTextReader(MonAssemblage.GetManifestResourceStream("VitesseLimite.radars.xsd"))
            POIds.ReadXmlSchema(monstream)
            monstream.Close()
        Catch exp As Exception
            Etat = 0
            Me.Ecrire_Log(Textes(0) & " " & NomFicXML.Split(".")(0) & ".xsd" & " " & exp.ToString)
            Return False
        End Try

        Try
            ' Using closes the file even when reading it fails.
            Using fichier As New System.IO.FileStream(NomFicXML, IO.FileMode.Open)
                Dim monstream As New System.Xml.XmlTextReader(fichier)
                POIds.ReadXml(monstream)
                monstream.Close()
                fichier.Close()
            End Using
        Catch exp As Exception
            Etat = 0
            Me.Ecrire_Log(Textes(1) & " " & NomFicXML & " " & exp.ToString)
            Return False
        End Try

        ' Without a "wpt" table there are no rows to filter, so loading counts as failed.
        POIdt = POIds.Tables("wpt")
        If POIdt Is Nothing Then
            Etat = 0
            Ecrire_Log(Textes(2))
            Return False
        End If

        ' Etat 2 lets DetermineCarre's results be searched and drawn.
        Etat = 2
        Return True

    End Function
#End Region

#Region " Sauve le radar dans une structure "
    ''' <summary>
    ''' Records r as the candidate camera if it is the first match of this scan or closer than the
    ''' current one; rows with the ignored prefix only set IsRadarParasite.
    ''' </summary>
    Private Sub sauve_radar(ByVal _dist As Double, ByRef r As DataRow, ByVal vitesse As Double)
        Dim tmp As String = CType(r(col_nom), String)
        ' Compares only the name part before the first "-", the same part stored in RadarNom.
        If RadarParasiteNom = tmp.Split("-")(0) Then
            IsRadarParasite = True
            Exit Sub
        End If


        ' Keeps the nearest; the distance is stored as an integer, so it is rounded before later
        ' comparisons.
        If RadarEnVue_tmp = False Or _
            (RadarEnVue_tmp = True And _dist < RadarDistance_tmp) Then
            RadarEnVue_tmp = True
            RadarDistance_tmp = _dist
            ' Seconds to reach the camera at vitesse in km/h: 500 m at 90 km/h (25 m/s) gives 20.
            RadarImpact_tmp = _dist / (vitesse * 1000 / 3600)
            RadarLat_tmp = CType(r(col_lat), Double)
            RadarLon_tmp = CType(r(col_lon), Double)
            Dim nomRadar As String = CType(r(col_nom), String)
            RadarNom_tmp = nomRadar.Split("-")(0)
            ' The limit is the first three characters after the first "-"; no such part, or a
            ' shorter or non-numeric one, sets 0.
            If nomRadar.Split("-").Length > 1 Then
                Try
                    RadarLimite_tmp = CType(nomRadar.Split("-")(1).Substring(0, 3), Int32)

                Catch exp As Exception
                    RadarLimite_tmp = 0
                End Try
            Else
                RadarLimite_tmp = 0
            End If

            ' Type code taken from the first two letters of the name prefix, the same rule
            ' dessine_POI uses for its symbols.
            Select Case RadarNom_tmp.Substring(0, 2)
                Case "RF" : RadarType_tmp = "RF"
                Case "RM" : RadarType_tmp = "RM"
                Case Else : RadarType_tmp = "AU"
            End Select
        End If

    End Sub
#End Region

#Region " Fonction d'écrit dans le fichier de log des erreurs "
    ''' <summary>
    ''' Appends one line to VitesseLimite_err.txt in the application folder, creating the file when
    ''' it does not exist.
    ''' </summary>
    Private Sub Ecrire_Log(ByVal Texte As String)
        Dim uneligne As String
        uneligne = fullAppPath & "\" & "VitesseLimite_err.txt"
        Dim FichierEcrire As System.IO.StreamWriter = New System.IO.StreamWriter(uneligne, True)
        FichierEcrire.Write(Texte & vbCrLf)
        FichierEcrire.Close()
    End Sub
#End Region

End Class
