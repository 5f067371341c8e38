Imports System.IO

''' <summary>
''' Holds up to 18 countries read from a settings file, each with a unit system and six dry and six
''' rain limits. NomPays, Systeme, Limite and LimitePluie expose the country last loaded. TabPays(18) is
''' never filled, so it always ends the name searches below.
''' </summary>
Public Class Pays

    Public NomPays As String
    Public Systeme As String
    Public NumeroPays As Integer
    Public Limite(6) As Integer
    Public LimitePluie(6) As Integer

    Private TabPays(18) As String
    Private TabSysteme(18) As String
    Private TabLimite(18, 6) As Integer
    Private TabLimitePluie(18, 6) As Integer
    Private MaxPays As Integer
    Private StreamReader As StreamReader
    ' Permet de lire le fichier ligne par ligne

    Private Ligne As String

    Private Conf As Configuration

#Region "Méthodes publiques"

    Public Sub Initialisation(ByVal NomFic As String, ByRef Configuration As Configuration)

        Conf = Configuration

        Try

            Dim Num_Pays = 0

            StreamReader = New System.IO.StreamReader(NomFic)

            Ligne = StreamReader.ReadLine
            While Ligne IsNot Nothing And Num_Pays < 18

                ' Lines before the first "[" header are skipped. A rejected group does not advance
                ' Num_Pays, so the next group reuses its slot.
                If Ligne.StartsWith("[") Then
                    ' Groupe à traiter (Pays)

                    If TraiteGroupe(Num_Pays) Then
                        ' OK, on passe au pays suivant
                        Num_Pays += 1
                    End If
                Else
                    Ligne = StreamReader.ReadLine
                End If
            End While
            ' MaxPays is the count of accepted groups; Precedent wraps to MaxPays - 1.
            MaxPays = Num_Pays

            ' Fermeture du stream
            StreamReader.Close()

            ' Chargement du 1er pays de la liste
            AlimLimite(0)

        Catch ex As Exception
            ' Any exception while reading closes the file and falls back to a single built-in
            ' France entry, and Conf.CochePays is then not called.
            If StreamReader IsNot Nothing Then StreamReader.Close()
            InitDefaut()
            Exit Sub
        End Try

        Conf.CochePays()

    End Sub

    ''' <summary>
    ''' When the name is not found, this returns False and loads slot 0. NumeroPays is left
    ''' unchanged here, unlike in Suivant and Precedent.
    ''' </summary>
    Public Function SetPays(ByVal PaysEncours As String) As Boolean

        Dim NumPays As Integer

        ' Recherche (par son nom) le pays passé en paramètre

        NumPays = 0
        Do

            ' A Nothing entry ends the search, at index 18 at the latest, well before the 99
            ' bound.
            If TabPays(NumPays) Is Nothing Then
                ' Ce pays ne fait pas partie de la liste
                NumPays = 0
                SetPays = False
                Exit Do

            ElseIf PaysEncours = TabPays(NumPays) Then
                ' Pays trouvé dans la liste
                SetPays = True
                Exit Do

            End If
            NumPays += 1
        Loop While NumPays <= 99

        AlimLimite(NumPays)

    End Function

    ''' <summary>
    ''' An unknown name changes nothing. Otherwise this moves to the next loaded country, wrapping
    ''' to 0 after the last, then skips countries not checked in Conf. At least one must be checked,
    ''' because the scan has no other exit.
    ''' </summary>
    Public Sub Suivant(ByVal PaysEncours As String)

        Dim NumPays As Integer

        ' Recherche (par son nom) le pays passé en paramètre

        NumPays = 0
        Do

            If TabPays(NumPays) Is Nothing Then
                ' Ce pays ne fait pas partie de la liste
                Exit Sub

            ElseIf PaysEncours = TabPays(NumPays) Then
                ' Pays trouvé dans la liste ===> On charge le pays suivant
                If TabPays(NumPays + 1) Is Nothing Then
                    ' Le pays suivant n'existe pas => on "boucle"
                    NumPays = 0
                Else
                    NumPays += 1
                End If
                Exit Do
            End If
            NumPays += 1
        Loop While NumPays <= 18

        ' Recherche du prochain pays coché
        While Not (Conf.IsPaysChecked(NumPays))

            If TabPays(NumPays + 1) Is Nothing Then
                ' Le pays suivant n'existe pas => on "boucle"
                NumPays = 0
            Else
                NumPays += 1
            End If
        End While

        ' Mémorisation du numéro de pays
        Me.NumeroPays = NumPays

        ' Chargement des limites du pays suivant spécifié
        AlimLimite(NumPays)

    End Sub

    ''' <summary>
    ''' Same as Suivant in the other direction, wrapping from 0 to MaxPays - 1.
    ''' </summary>
    Public Sub Precedent(ByVal PaysEncours As String)

        Dim NumPays As Integer

        ' Recherche (par son nom) le pays passé en paramètre

        NumPays = 0
        Do

            If TabPays(NumPays) Is Nothing Then
                ' Ce pays ne fait pas partie de la liste
                Exit Sub

            ElseIf PaysEncours = TabPays(NumPays) Then
                ' Pays trouvé dans la liste ===> On charge le pays précédent
                If NumPays = 0 Then
                    ' Le pays précédent n'existe pas => on "boucle"
                    NumPays = MaxPays - 1
                Else
                    NumPays -= 1
                End If
                Exit Do
            End If
            NumPays += 1
        Loop While NumPays <= 18

        ' Recherche du précédent pays coché
        While Not (Conf.IsPaysChecked(NumPays))
            If NumPays = 0 Then
                ' Le pays précédent n'existe pas => on "boucle"
                NumPays = MaxPays - 1
            Else
                NumPays -= 1
            End If
        End While

        ' Mémorisation du numéro de pays
        Me.NumeroPays = NumPays

        ' Chargement des limites du pays précédent spécifié
        AlimLimite(NumPays)

    End Sub

#End Region

#Region "Méthodes privées"

    ''' <summary>
    ''' Only indices 0 to 5 are copied; element 6 of Limite and LimitePluie is never set here.
    ''' </summary>
    Private Sub AlimLimite(ByVal NumPays As Integer)

        NomPays = TabPays(NumPays)
        Systeme = TabSysteme(NumPays)

        For i As Integer = 0 To 5
            Limite(i) = TabLimite(NumPays, i)
            LimitePluie(i) = TabLimitePluie(NumPays, i)
        Next i

    End Sub

    ''' <summary>
    ''' Finds the dry limit equal to LimiteChoisie and returns the rain limit at the same index, or
    ''' "0" when none matches. With the built-in France values, "90" gives "80".
    ''' </summary>
    Public Function GetLimitePluie(ByVal LimiteChoisie As String) As String

        ' Renvoie la limite "sous pluie" correspondante à celle passée en entrée.

        For i As Integer = 0 To 5
            If LimiteChoisie = Limite(i) Then Return LimitePluie(i)
        Next i

        Return 0

    End Function

    Private Sub InitDefaut()

        Me.TabPays(0) = "France"
        Me.TabSysteme(0) = "METRIQUE"
        Me.TabLimite(0, 0) = 30
        Me.TabLimite(0, 1) = 50
        Me.TabLimite(0, 2) = 70
        Me.TabLimite(0, 3) = 90
        Me.TabLimite(0, 4) = 110
        Me.TabLimite(0, 5) = 130

        Me.TabLimitePluie(0, 0) = 30
        Me.TabLimitePluie(0, 1) = 50
        Me.TabLimitePluie(0, 2) = 60
        Me.TabLimitePluie(0, 3) = 80
        Me.TabLimitePluie(0, 4) = 100
        Me.TabLimitePluie(0, 5) = 110

        MaxPays = 1
        AlimLimite(0)
        Conf.AjoutePays(0, TabPays(0))

    End Sub

    ''' <summary>
    ''' Expects a header such as "[France]", which gives the name "France". The name is stored and
    ''' sent to Conf only once all six limits are read, so a rejected group leaves no name behind.
    ''' </summary>
    Private Function TraiteGroupe(ByVal NumPays As Integer) As Boolean

        Dim Tab() As String = Ligne.Split("]")
        If Tab(0).Length = 0 Or Mid(Ligne, Tab(0).Length + 1, 1) <> "]" Then
            Ligne = StreamReader.ReadLine
            Return False
        End If

        Ligne = StreamReader.ReadLine
        ' The optional line after the header, such as "Systeme=US", selects US units from
        ' characters 8 and 9. Any other value, or no such line, means METRIQUE.
        If Left(Ligne, 7) = "Systeme" Then
            If Mid(Ligne, 9, 2) = "US" Then
                Me.TabSysteme(NumPays) = "US"
            Else
                Me.TabSysteme(NumPays) = "METRIQUE"
            End If
            Ligne = StreamReader.ReadLine
        Else
            Me.TabSysteme(NumPays) = "METRIQUE"
        End If

        ' The line that stopped TraiteLignes stays in Ligne, so a following "[" header is handled
        ' by the loop in Initialisation.
        If TraiteLignes(NumPays) <> 6 Then Return False

        ' Groupe traité avec succés ====> On positionne le pays
        Me.TabPays(NumPays) = Tab(0).Substring(1, Tab(0).Length - 1)
        ' Ajout du pays à la liste des pays (Classe de gestion IHM)
        Conf.AjoutePays(NumPays, Me.TabPays(NumPays))

        Return True

    End Function

    ''' <summary>
    ''' Reads "Limite1=dry,rain" onwards in strict order, for example "Limite3=70,60". Stops at the
    ''' next header, the end of file, or the first line out of order or non-numeric, and returns how
    ''' many were stored.
    ''' </summary>
    Private Function TraiteLignes(ByVal NumPays As Integer) As Integer

        Dim NumLimite As Integer = 0
        Dim Tab() As String
        Dim TabLimite() As String

        ' Traitement de toutes les lignes contenant une limite

        While Not (Ligne Is Nothing)

            If Ligne.StartsWith("[") Then Exit While
            ' Fin du groupe (pays) en cours de traitement

            ' Traitement de chaque ligne
            Tab = Ligne.Split("=")
            If Tab.Length < 2 OrElse Tab(0) = "" OrElse Tab(1) = "" Then Exit While

            ' Lecture des limites
            If Tab(0) <> "Limite" & (NumLimite + 1).ToString Then Exit While

            TabLimite = Tab(1).Split(",")
            If TabLimite.Length < 2 OrElse TabLimite(0) = "" OrElse TabLimite(1) = "" Then Exit While
            If Not ControleParametres(TabLimite(0)) Then Exit While
            If Not ControleParametres(TabLimite(1)) Then Exit While

            Me.TabLimite(NumPays, NumLimite) = TabLimite(0)
            Me.TabLimitePluie(NumPays, NumLimite) = TabLimite(1)
            NumLimite += 1
            Ligne = StreamReader.ReadLine

        End While

        Return NumLimite

    End Function

    ''' <summary>
    ''' Only whole numbers pass Int32.Parse; "70.5" is rejected and ends the group.
    ''' </summary>
    Private Function ControleParametres(ByVal Param As String) As Boolean

        Dim Tempo As Integer

        ' Contrôle si les parametres sont de type numérique
        Try
            Tempo = Int32.Parse(Param)
            Return True
        Catch e As Exception
            Return False
        End Try

    End Function

#End Region

End Class
