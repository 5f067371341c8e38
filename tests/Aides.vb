Imports System.Reflection

''' <summary>
''' Drives the program as its user and its GPS do, and reads what it leaves behind.
''' </summary>
Public Module Aides

    Public ReadOnly Dossier As String = Path.GetDirectoryName(GetType(Principale).Assembly.Location)
    Private Const Membres As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    Private Declare Function dup Lib "libc" (ByVal Descripteur As Integer) As Integer
    Private Declare Function dup2 Lib "libc" (ByVal Source As Integer, ByVal Cible As Integer) As Integer
    Private Declare Function close Lib "libc" (ByVal Descripteur As Integer) As Integer

    ''' <summary>
    ''' Shows the main window on an empty registry, with no file left by an earlier test. Reglages
    ''' are values stored beforehand, as "Nom=12" or "Nom=texte". Unless Vivante, the update and
    ''' statistics timers are stopped so that each test ticks them itself.
    ''' </summary>
    Public Function Demarre(ByVal ParamArray Reglages() As String) As Principale
        Return Demarre(False, Reglages)
    End Function

    Public Function Demarre(ByVal Vivante As Boolean, ByVal ParamArray Reglages() As String) As Principale
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\VitesseLimite", False)
        For Each Fichier As String In Directory.GetFiles(Dossier, "*.txt")
            File.Delete(Fichier)
        Next
        For Each Reglage As String In Reglages
            Dim Nom As String = Reglage.Split("="c)(0)
            Dim Valeur As String = Reglage.Substring(Nom.Length + 1)
            Dim Nombre As Integer
            If Integer.TryParse(Valeur, Nombre) Then
                Registry.CreateValueDWORD("VitesseLimite", Nom, Nombre)
            Else
                Registry.CreateValueString("VitesseLimite", Nom, Valeur)
            End If
        Next
        Dim Fenetre As New Principale
        Fenetre.Show()
        Application.DoEvents()
        Dim Chargement As Threading.Thread = Partie(Of Threading.Thread)(Fenetre, "POI_thread")
        If Chargement IsNot Nothing Then Chargement.Join()
        If Not Vivante Then
            Partie(Of Timer)(Fenetre, "MajEtControle").Stop()
            Partie(Of Timer)(Fenetre, "TimerStatistiques").Stop()
        End If
        Return Fenetre
    End Function

    ''' <summary>
    ''' Closes the window after stopping the timers of the window and of its screens, which its
    ''' disposal leaves running.
    ''' </summary>
    Public Sub Ferme(ByVal Fenetre As Principale)
        For Each Objet As Object In {Fenetre, Partie(Of Form)(Fenetre, "POI"), Partie(Of Form)(Fenetre, "Statistiques")}
            If Objet Is Nothing Then Continue For
            For Each Propriete As Reflection.PropertyInfo In Objet.GetType().GetProperties(Membres).Where(Function(p) p.PropertyType Is GetType(Timer))
                CType(Propriete.GetValue(Objet), Timer).Stop()
            Next
        Next
        Fenetre.Dispose()
    End Sub

    ''' <summary>
    ''' A field or a WithEvents control of a part of the program.
    ''' </summary>
    Public Function Partie(Of T)(ByVal Objet As Object, ByVal Nom As String) As T
        Dim Champ As FieldInfo = Objet.GetType().GetField(Nom, Membres)
        If Champ IsNot Nothing Then Return CType(Champ.GetValue(Objet), T)
        Return CType(Objet.GetType().GetProperty(Nom, Membres).GetValue(Objet), T)
    End Function

    Public Function Appelle(ByVal Objet As Object, ByVal Nom As String, ByVal ParamArray Arguments() As Object) As Object
        Return Objet.GetType().GetMethod(Nom, Membres).Invoke(Objet, Arguments)
    End Function

    ''' <summary>
    ''' One tick of a timer of the window, as the timer gives it.
    ''' </summary>
    Public Sub Tic(ByVal Fenetre As Form, ByVal Minuterie As String)
        Appelle(Partie(Of Timer)(Fenetre, Minuterie), "OnTick", EventArgs.Empty)
    End Sub

    Public Sub Tape(ByVal Fenetre As Form, ByVal X As Integer, ByVal Y As Integer)
        Appelle(Fenetre, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0))
    End Sub

    Public Sub Touche(ByVal Fenetre As Form, ByVal Evenement As String, ByVal Code As Keys)
        Appelle(Fenetre, Evenement, New KeyEventArgs(Code))
    End Sub

    ''' <summary>
    ''' Runs Appel, which opens a modal window, and answers the newest such window with Reponse once
    ''' it is shown; the window is closed afterwards if Reponse left it open.
    ''' </summary>
    Public Sub Dialogue(ByVal Appel As Action, ByVal Reponse As Action(Of Form))
        Dim Minuterie As New Timer With {.Interval = 50}
        AddHandler Minuterie.Tick,
            Sub()
                Dim Ouverte As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
                If Ouverte Is Nothing Then Exit Sub
                Minuterie.Stop()
                Reponse(Ouverte)
                If Ouverte.Visible Then Ouverte.Close()
            End Sub
        Minuterie.Start()
        Appel()
        Minuterie.Dispose()
    End Sub

    ''' <summary>
    ''' The text of the message box that Appel shows, Nothing if it shows none.
    ''' </summary>
    Public Function Message(ByVal Appel As Action) As String
        Dim Texte As String = Nothing
        Dialogue(Appel, Sub(Boite) Texte = Partie(Of String)(Boite, "msgbox_text"))
        Return Texte
    End Function

    ''' <summary>
    ''' What the speaker stand-in reports while Appel runs: one "PlaySound: file" line a sound.
    ''' </summary>
    Public Function Sons(ByVal Appel As Action) As String
        Dim Journal As String = Path.GetTempFileName()
        Using Flux As New FileStream(Journal, FileMode.Create)
            Dim Erreurs As Integer = dup(2)
            dup2(Flux.SafeFileHandle.DangerousGetHandle().ToInt32(), 2)
            Try
                Appel()
            Finally
                dup2(Erreurs, 2)
                close(Erreurs)
            End Try
        End Using
        Return File.ReadAllText(Journal)
    End Function

    Public Sub Attend(ByVal Condition As Func(Of Boolean), Optional ByVal Delai As Integer = 5000)
        Dim Fin As DateTime = DateTime.Now.AddMilliseconds(Delai)
        Do Until Condition() OrElse DateTime.Now > Fin
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    ''' <summary>
    ''' The colour of the main screen's background, left of the speed.
    ''' </summary>
    Public Function Fond(ByVal Fenetre As Principale) As Color
        Return Partie(Of Bitmap)(Fenetre, "Ecran").GetPixel(2, 150)
    End Function

    ''' <summary>
    ''' The sentences of the GPS stand-in for one second at this place, speed and course.
    ''' </summary>
    Public Function Position(ByVal Latitude As Double, ByVal Longitude As Double, Optional ByVal Vitesse As Double = 100, Optional ByVal Cap As Double = 0) As String
        Return Simulateur.Phrases(DateTime.UtcNow, Latitude, Longitude, Vitesse, Cap, False)
    End Function

End Module

''' <summary>
''' The GPS at the other end of the serial port: a named pipe that COM3 points at, opened by a tap
''' on the GPS icon, wherever the screen mode puts it, of a window configured on COM3.
''' </summary>
Public Class Recepteur
    Implements IDisposable

    Private ReadOnly Ecrivain As FileStream

    Public Sub New(ByVal Fenetre As Principale)
        Dim Chemin As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Process.Start("mkfifo", Chemin).WaitForExit()
        Environment.SetEnvironmentVariable("COM3", Chemin)
        Dim Ouverture = Threading.Tasks.Task.Run(Function() New FileStream(Chemin, FileMode.Open, FileAccess.Write, FileShare.ReadWrite))
        Dim Icone As ImageInfo = Partie(Of ImageInfo)(Fenetre, "ConnexionGPSInfo")
        Tape(Fenetre, Icone.CentreX, Icone.CentreY)
        If Not Ouverture.Wait(5000) Then Throw New TimeoutException("COM3 n'a pas été ouvert")
        Ecrivain = Ouverture.Result
    End Sub

    Public Sub Envoie(ByVal Texte As String)
        Dim Octets As Byte() = Text.Encoding.ASCII.GetBytes(Texte)
        Ecrivain.Write(Octets, 0, Octets.Length)
        Ecrivain.Flush()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ecrivain.Dispose()
    End Sub

End Class
