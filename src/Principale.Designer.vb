Partial Class Principale
    Inherits System.Windows.Forms.Form

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents MenuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents MenuQuitter As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAPropos As System.Windows.Forms.MenuItem
    Friend WithEvents MenuConfiguration As System.Windows.Forms.MenuItem
    Friend WithEvents MenuPrincipal As System.Windows.Forms.MainMenu
    Friend WithEvents MenuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents MajEtControle As System.Windows.Forms.Timer
    Friend WithEvents RappelDepassement As System.Windows.Forms.Timer
    Friend WithEvents RappelPerteSync As System.Windows.Forms.Timer
    Friend WithEvents TimerCom As System.Windows.Forms.Timer
    Friend WithEvents TextTrace As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLog As System.Windows.Forms.Button
    Friend WithEvents TimerStatistiques As System.Windows.Forms.Timer
    Friend WithEvents CapturePosition As System.Windows.Forms.Timer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Principale))
        Me.MenuPrincipal = New System.Windows.Forms.MainMenu
        Me.MenuOptions = New System.Windows.Forms.MenuItem
        Me.MenuConfiguration = New System.Windows.Forms.MenuItem
        Me.MenuAPropos = New System.Windows.Forms.MenuItem
        Me.MenuSep1 = New System.Windows.Forms.MenuItem
        Me.MenuQuitter = New System.Windows.Forms.MenuItem
        Me.MajEtControle = New System.Windows.Forms.Timer
        Me.RappelDepassement = New System.Windows.Forms.Timer
        Me.RappelPerteSync = New System.Windows.Forms.Timer
        Me.TimerCom = New System.Windows.Forms.Timer
        Me.TextTrace = New System.Windows.Forms.TextBox
        Me.ButtonLog = New System.Windows.Forms.Button
        Me.TimerStatistiques = New System.Windows.Forms.Timer
        Me.CapturePosition = New System.Windows.Forms.Timer
        '
        'MenuPrincipal
        '
        Me.MenuPrincipal.MenuItems.Add(Me.MenuOptions)
        '
        'MenuOptions
        '
        Me.MenuOptions.MenuItems.Add(Me.MenuConfiguration)
        Me.MenuOptions.MenuItems.Add(Me.MenuAPropos)
        Me.MenuOptions.MenuItems.Add(Me.MenuSep1)
        Me.MenuOptions.MenuItems.Add(Me.MenuQuitter)
        Me.MenuOptions.Text = "Options"
        '
        'MenuConfiguration
        '
        Me.MenuConfiguration.Text = "Configuration"
        '
        'MenuAPropos
        '
        Me.MenuAPropos.Text = "A propos"
        '
        'MenuSep1
        '
        Me.MenuSep1.Text = "-"
        '
        'MenuQuitter
        '
        Me.MenuQuitter.Text = "Quitter"
        '
        'MajEtControle
        '
        Me.MajEtControle.Interval = 500
        '
        'RappelDepassement
        '
        Me.RappelDepassement.Interval = 10000
        '
        'RappelPerteSync
        '
        Me.RappelPerteSync.Interval = 30000
        '
        'TimerCom
        '
        Me.TimerCom.Interval = 30000
        '
        'TextTrace
        '
        Me.TextTrace.Location = New System.Drawing.Point(8, 8)
        Me.TextTrace.Multiline = True
        Me.TextTrace.ReadOnly = True
        Me.TextTrace.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextTrace.Size = New System.Drawing.Size(224, 176)
        Me.TextTrace.Text = ""
        Me.TextTrace.Visible = False
        Me.TextTrace.WordWrap = False
        '
        'ButtonLog
        '
        Me.ButtonLog.Location = New System.Drawing.Point(8, 184)
        Me.ButtonLog.Size = New System.Drawing.Size(224, 32)
        Me.ButtonLog.Text = "Enregistrer la log"
        Me.ButtonLog.Visible = False
        '
        'TimerStatistiques
        '
        Me.TimerStatistiques.Interval = 1000
        '
        'CapturePosition
        '
        Me.CapturePosition.Interval = 1000
        '
        'Principale
        '
        Me.ClientSize = New System.Drawing.Size(240, 265)
        Me.Controls.Add(Me.TextTrace)
        Me.Controls.Add(Me.ButtonLog)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MenuPrincipal
        Me.Text = "VitesseLimite"

    End Sub

End Class
