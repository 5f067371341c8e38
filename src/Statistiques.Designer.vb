Partial Class Statistiques
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents MajEcran As System.Windows.Forms.Timer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MajEcran = New System.Windows.Forms.Timer
        '
        'MajEcran
        '
        Me.MajEcran.Enabled = True
        Me.MajEcran.Interval = 1000
        '
        'Statistiques
        '
        Me.ClientSize = New System.Drawing.Size(240, 300)
        Me.Text = "VitesseLimite"

    End Sub

End Class
