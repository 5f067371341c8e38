Option Explicit On

Partial Public Class POI
    Inherits System.Windows.Forms.Form

    'La méthode substituée Dispose du formulaire pour nettoyer la liste des composants.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents MajEcran As System.Windows.Forms.Timer
    Friend WithEvents RafraichirCarre As System.Windows.Forms.Timer
    Private Sub InitializeComponent()
        Me.MajEcran = New System.Windows.Forms.Timer()
        Me.RafraichirCarre = New System.Windows.Forms.Timer
        Me.MajEcran.Interval = 1000
        Me.RafraichirCarre.Enabled = True
        Me.RafraichirCarre.Interval = 200000
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.Text = "VitesseLimite"
    End Sub

End Class
