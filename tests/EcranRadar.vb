''' <summary>
''' Opens the radar screen from a tap on the main window. It checks that the scale and view change
''' with arrow keys and taps, and that Enter hides the screen.
''' </summary>
Public Class EcranRadar

    <Fact>
    Public Sub LaPorteeEtLaVueChangentAuxTapesEtAuxTouchesEntreeFerme()
        Dim Fenetre As Principale = Demarre()
        Dim Vues As New List(Of Integer)
        Dim Ouverte As Form = Nothing
        Dialogue(Sub() Tape(Fenetre, 91, 244),
                 Sub(Ecran)
                     Ouverte = Ecran
                     ' Packs the state as I_Echelle * 10 + Type_affichage, so 41 means scale 4
                     ' with view 1.
                     Dim Etat As Func(Of Integer) = Function() Partie(Of Integer)(Ecran, "I_Echelle") * 10 + Partie(Of Integer)(Ecran, "Type_affichage")
                     Vues.Add(Etat())
                     ' Three Right keys take the scale from 2 to 4, and Down moves the view from 0
                     ' to 1. The refresh tick below makes this readable as 41.
                     For Each Code As Keys In {Keys.Right, Keys.Right, Keys.Right, Keys.Down}
                         Touche(Ecran, "OnKeyUp", Code)
                     Next
                     Tic(Ecran, "MajEcran")
                     Vues.Add(Etat())
                     ' Two taps at x=30, one at x=110 and one at x=80 leave scale 3 with view 0,
                     ' read as 30.
                     For Each Point As Point In {New Point(30, 270), New Point(30, 270), New Point(110, 270), New Point(80, 270)}
                         Tape(Ecran, Point.X, Point.Y)
                     Next
                     Tic(Ecran, "MajEcran")
                     Vues.Add(Etat())
                     Touche(Ecran, "OnKeyUp", Keys.Enter)
                 End Sub)
        Assert.Equal({20, 41, 30}, Vues)
        Assert.False(Ouverte.Visible)
        Ferme(Fenetre)
    End Sub

End Class
