' Builds the configuration form: the constructor sets default option values, creates a sound
' object and fills six parallel tables of interface labels in French, English, Italian, German,
' Portuguese and Spanish. After the designer's InitializeComponent has created the controls, it
' picks one table from the two-letter language code of the current Windows culture and stores it
' in Textes. It then calls Init_Langue, so that step runs with both the controls and the chosen
' table in place. The first country combo box and its label are disabled last, and Dispose only
' hands disposal to the Form base class.
Partial Public Class Configuration
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "


    ''' <summary>
    ''' Order matters here: fields and label tables are filled first, controls are created second
    ''' and the language is chosen third. The country controls are touched only after
    ''' InitializeComponent has created them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Default settings are set before any control exists: quitting without saving is off,
        ' altitude correction is zero, trace mode is off, and POIs are active with automatic limit
        ' adaptation and a detection angle of 30.
        Me.QuitterSansSauver = False
        Me.CorrectionAltitude = 0
        Me.ModeTrace = False
        Me.POIActif = True
        Me.POIAdapteLimite = True
        Me.POIAngleDetection = 30
        ' The sound object is created once per form and lives as long as the form's field holds
        ' it.
        Me.MonSon = New Commun.MIROVAN.Son()

        ' Label slots are positional, and each table holds 71 strings in the same order. Index 0
        ' is the confirm button text and index 1 is cancel. Each tab starts its own block, with
        ' the tab name first and the heading second: General at 4, Sounds at 19, Screen at 28,
        ' Stats at 45 and POI at 58. Empty strings pad the blocks, so a new label must go at the
        ' same index in all six tables for an index to keep the same meaning in every language.
        Me.Textes_Fr = New String() {
            "Valider", "Annuler", "", "",
            "Général", "Configuration", "Choix du port", "Débit",
            "Se connecter au démarrage", "Anticiper l'annonce de", "Voir l'heure", "Voir l'altitude",
            "Voir la trace", "Démarrer en plein écran", "Correction altitude", "Pays",
            "Pays", "", "",
            "Sons", "Choix des sons", "Alerte de dépassement", "Alerte de vitesse excessive",
            "Perte de positionnement GPS", "Rechercher", "Tester", "", "",
            "Ecran", "Ecran", "Afficher une image de fond", "Mettre mon image",
            "Rechercher", "Couleur du texte", "Blanc", "Bleu",
            "Gris", "Jaune", "Orange", "Noir",
            "Rouge", "Vert", "Violet", "", "",
            "Stats", "Statistiques", "Activer les statistiques", "Démarrer automatiquement",
            "Afficher en", "km, km/h et mètres", "miles, mph et pieds",
            "", "", "", "", "", "",
            "POI", "POI", "Activer les POI", "Adapter la limite automatiquement",
            "Angle de détection", "Fichier XML des POI", "Rechercher",
            "", "", "", "", "", ""}

        ' The English table is also the fallback for any language code not matched below.
        Me.Textes_En = New String() {
            "Ok", "Cancel", "", "",
            "General", "Configuration", "Serial port", "Rate",
            "Connect when starting", "Anticipate alert", "Show time", "Show altitude",
            "Show log", "Start in full screen", "Altitude correction", "Countries",
            "Countries", "", "",
            "Sounds", "Choice of sounds", "Overspeed alert", "Excessive speed alert",
            "Loss of GPS fix", "Find", "Test", "", "",
            "Screen", "Screen", "Show a background picture", "Put my picture",
            "Find", "Text color", "White", "Blue",
            "Grey", "Yellow", "Orange", "Black",
            "Red", "Green", "Purple", "", "",
            "Stats", "Statistics", "Activate statistics", "Auto start",
            "Display in", "km, km/h, meters", "miles, mph, feet",
            "", "", "", "", "", "",
            "POI", "POI", "Activate POIs", "Auto update the limit",
            "Angle of detection", "XML database of POIs", "Find",
            "", "", "", "", "", ""}

        Me.Textes_It = New String() {
            "Conferma", "Annulla", "", "",
            "Generale", "Configurazione", "Scelta della porta seriale", "Velocità (Bit)",
            "Collegare all'avvio", "Annuncio anticipato", "Visual. ora", "Visual. altitudine",
            "Visual. log", "Accendere a schermo pieno", "Altitude correction", "Paesi",
            "Paesi", "", "",
            "Suoni", "Scelta dei suoni", "Allarme superamento velocità", "Allarme velocità eccessiva",
            "Perdita della posizione", "Trova", "Test", "", "",
            "Schermo", "Schermo", "Immagine di sfondo", "Immagine personalizzata",
            "Trova", "Colore del testo", "Bianco", "Blu",
            "Grigio", "Giallo", "Arancione", "Nero",
            "Rosso", "Verde", "Viola", "", "",
            "Stats", "Statistiche", "Attivare le statistiche", "Avviare automaticamente",
            "Visualizzare in", "km, km/h e metri", "miles, mph e piedi",
            "", "", "", "", "", "",
            "PDI", "PDI", "Attivare i PDI", "Adattare automaticamente il limite",
            "Angolo di individuazione", "'XML' file per i PDI", "Cercare",
            "", "", "", "", "", ""}

        Me.Textes_De = New String() {
            "Bestätigen", "Abbrechen", "", "",
            "Allgemein", "Einstellungen", "Anschluss", "Baudrate",
            "Beim Start verbinden", "Vorwarnung ab", "Zeit anzeigen", "Höhe anzeigen",
            "Log anzeigen", "Im Vollbildmodus starten", "Altitude correction", "Länder",
            "Länder", "", "",
            "Ton", "Tonauswahl", "Alarm bei Überschreitung", "Alarm bei sehr hoher Geschwindigkeit",
            "GPS-Position verloren", "Suchen", "Test", "", "",
            "Bildschirm", "Bildschirm", "Hintergrundbild zeigen", "Eigenes Bild wählen",
            "Suchen", "Textfarbe", "Weiß", "Blau",
            "Grau", "Gelb", "Orange", "Schwarz",
            "Rot", "Grün", "Violett", "", "",
            "Stats", "Statistik", "Statistik aktivieren", "automatisch starten",
            "Anzeigen in", "km, km/h und Meter", "Meilen, mph und Fuß",
            "", "", "", "", "", "",
            "OVI", "OVI", "OVIs aktivieren", "Begrenzung automatisch anpassen",
            "Erkennungswinkel", "OVI Datenbank (XML)", "Suchen",
            "", "", "", "", "", ""}

        Me.Textes_Pt = New String() {
            "Ok", "Cancelar", "", "",
            "Geral", "Configuração", "Porta Serie", "Transferência",
            "Conectar  ao arranque", "Antecipar o alarme", "Mostrar a hora", "Mostrar a altitude",
            "Mostrar o log", "Iniciar em ecrã inteiro", "Altitude correction", "Paises",
            "Paises", "", "",
            "Sons", "Escolha de Sons", "Alerta de Passagem de Limite", "Alerta de velocidade excessiva",
            "Perda de Sinal GPS", "Procurar", "Testar", "", "",
            "Ecran", "Ecran", "Afixar uma imagem de fundo", "Colocar a minha imagem",
            "Procurar", "Cor do Texto", "Branco", "Azul",
            "Cinzento", "Amarelo", "Laranja", "Preto",
            "Vermelho", "Verde", "Violeta", "", "",
            "Stats", "Estatisticas", "Activar as estatísticas", "Arranque Automático",
            "Apresentar em", "km, km/h e metros", "Milhas, mph e pés",
            "", "", "", "", "", "",
            "POI", "POI", "Activar os POI", "Adaptar a limitação automaticamente",
            "Angulo de detecção", "Ficheiro XML dos POI", "Procurar",
            "", "", "", "", "", ""}

        Me.Textes_Es = New String() {
            "Aceptar", "Cancelar", "", "",
            "General", "Configurar", "Puerto serie", "Velocidad",
            "Conectar al iniciar", "Anunciar anticipadamente", "Mostrar la hora", "Mostrar la altitud",
            "Mostrar log", "Iniciar a plena pantalla", "Corregir altitud", "Paises",
            "Paises", "", "",
            "Sonidos", "Elegir sonido", "Alerta por sobrepasar el limite", "Alerta por Velocidad excesiva",
            "No hay señal GPS", "Buscar", "Testear", "", "",
            "Pantalla", "Pantalla", "Mostrar Imagen de Fondo", "Buscar Imagen",
            "Buscar", "Color del texto", "Blanco", "Azul",
            "Gris", "Amarillo", "Naranja", "Negro",
            "Rojo", "Verde", "Violeta", "", "",
            "Estad.", "Estadisticas", "Activar las estatísticas", "Arranque Automático",
            "Mostrar en", "km, km/h y metros", "millas, mph y pies",
            "", "", "", "", "", "",
            "POI", "POI", "Activar POIs", "Adaptar la velocidad automáticamente",
            "Ángulo de detección", "Fichero de POI (XML)", "Buscar",
            "", "", "", "", "", ""}

        'REMARQUE : l'appel de procédure est requis par le Concepteur Windows Form
        InitializeComponent()

        'Langue du Windows par défaut
        Dim Langue As String = System.Globalization.CultureInfo.CurrentCulture.Name.Substring(0, 2)

        ' Only the first two letters of the culture name are compared, so regional variants share
        ' a table. For example, "fr-CA" and "fr-FR" both reduce to "fr" and get the French labels,
        ' while "nl-NL" matches no branch and falls through to English.
        If Langue = "fr" Then
            Me.Textes = Me.Textes_Fr
        ElseIf Langue = "it" Then
            Me.Textes = Me.Textes_It
        ElseIf Langue = "de" Then
            Me.Textes = Me.Textes_De
        ElseIf Langue = "pt" Then
            Me.Textes = Me.Textes_Pt
        ElseIf Langue = "es" Then
            Me.Textes = Me.Textes_Es
        Else
            ' This branch is reached for every code other than the five listed, including "en"
            ' itself.
            Me.Textes = Me.Textes_En
        End If

        ' Init_Langue is called only here, after Textes has been set and the designer has created
        ' the controls.
        Init_Langue()
        ' Disabling the first country selector and its label after the language pass leaves both
        ' visible but not editable when the form opens.
        Me.CBPays0.Enabled = False
        Me.LabelPays0.Enabled = False

    End Sub

    ''' <summary>
    ''' Only forwards to the Form base, which disposes the form's child controls when disposing is
    ''' True. Nothing else, such as MonSon, is released here.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

#End Region

End Class
