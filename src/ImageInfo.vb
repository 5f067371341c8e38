''' <summary>
''' Holds a screen rectangle's position and size, and works out its far edges and its centre. The X
''' and Y properties recompute X2/Y2 and the centre on each set. Width, Height, _X and _Y are plain
''' fields, so writing them directly leaves the derived values unchanged.
''' </summary>
Public Class ImageInfo

    ' Définit un rectangle d'informations.
    ' Utilisé pour définir les éléments graphiques à afficher à l'écran (menus, boutons, ...)

    Public _X As Integer
    Public _Y As Integer
    Public X2 As Integer
    Public Y2 As Integer
    Public Width As Integer
    Public Height As Integer
    Public CentreX As Integer
    Public CentreY As Integer

    Public Sub New(ByVal __X As Integer, ByVal __Y As Integer, ByVal __Width As Integer, ByVal __Height As Integer)

        _X = __X
        _Y = __Y
        Me.Width = __Width
        Me.Height = __Height
        X2 = __X + __Width
        Y2 = __Y + __Height
        ' The / gives a Double, which is rounded half to even when stored. For example, X 10 with
        ' width 5 gives 12.5, stored as 12.
        CentreX = __X + (__Width / 2)
        CentreY = __Y + (__Height / 2)

    End Sub

    Public Property X() As Integer
        Get
            Return _X
        End Get
        Set(ByVal Value As Integer)
            _X = Value
            X2 = Value + Me.Width
            CentreX = Value + (Me.Width / 2)
        End Set
    End Property

    Public Property Y() As Integer
        Get
            Return _Y
        End Get
        Set(ByVal Value As Integer)
            _Y = Value
            Y2 = Value + Me.Height
            CentreY = Value + (Me.Height / 2)
        End Set
    End Property

End Class
