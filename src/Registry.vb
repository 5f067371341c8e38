''' <summary>
''' The program's settings store: each value lives under HKEY_CURRENT_USER\Software\&lt;Cle&gt;. The
''' reads return 0 when the value was read and 1 when it is missing or of another kind, leaving
''' Valeur as it was.
''' </summary>
Public Class Registry

    Public Shared Sub CreateKey(ByVal Cle As String)
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & Cle).Close()
    End Sub

    Public Shared Function GetDWORDValue(ByVal Cle As String, ByVal Nom As String, ByRef Valeur As Integer) As Integer
        Dim Lu As Object = LitValeur(Cle, Nom)
        If Not TypeOf Lu Is Integer Then Return 1
        Valeur = Lu
        Return 0
    End Function

    Public Shared Function GetStringValue(ByVal Cle As String, ByVal Nom As String, ByRef Valeur As String) As Integer
        Dim Lu As Object = LitValeur(Cle, Nom)
        If Not TypeOf Lu Is String Then Return 1
        Valeur = Lu
        Return 0
    End Function

    Public Shared Sub CreateValueDWORD(ByVal Cle As String, ByVal Nom As String, ByVal Valeur As Integer)
        EcritValeur(Cle, Nom, Valeur, Microsoft.Win32.RegistryValueKind.DWord)
    End Sub

    Public Shared Sub CreateValueString(ByVal Cle As String, ByVal Nom As String, ByVal Valeur As String)
        EcritValeur(Cle, Nom, Valeur, Microsoft.Win32.RegistryValueKind.String)
    End Sub

    Private Shared Function LitValeur(ByVal Cle As String, ByVal Nom As String) As Object
        Using Sous As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" & Cle)
            If Sous Is Nothing Then Return Nothing
            Return Sous.GetValue(Nom)
        End Using
    End Function

    ''' <summary>
    ''' A string written as Nothing is kept as an empty string.
    ''' </summary>
    Private Shared Sub EcritValeur(ByVal Cle As String, ByVal Nom As String, ByVal Valeur As Object, ByVal Genre As Microsoft.Win32.RegistryValueKind)
        Using Sous As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" & Cle)
            Sous.SetValue(Nom, If(Valeur, ""), Genre)
        End Using
    End Sub

End Class
