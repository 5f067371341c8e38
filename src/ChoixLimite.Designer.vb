Partial Class ChoixLimite
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ClientSize = New System.Drawing.Size(234, 288)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "VitesseLimite"
    End Sub
End Class
