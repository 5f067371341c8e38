''' <summary>
''' Keeps the latest GPS state decoded from NMEA 0183 sentences. Each call to AlimNMEA updates only
''' the fields that sentence carries; the others keep their previous value.
''' </summary>
Public Class NMEA

    Public EtatGPS As Integer

    Public Status As String
    Public Mode As String       ' Contrôle GPS Fix
    Public NbSats As Integer
    Public Vitesse As Double    ' En Kms / heure
    Public Vitesse_mph As Double
    Public Cap As Double = 0
    Public Altitude As Double
    Public Altitude_ft As Double
    Public Latitude_num As Double = 0
    Public Latitude_txt As String = "0°00.0000'"
    Public LatitudeHemisphere As Char = "N"
    Public Longitude_num As Double = 0
    Public Longitude_txt As String = "0°00.0000'"
    Public LongitudeHemisphere As Char = "E"

    Public SatFix(12) As Boolean
    Public SatInView(12) As String
    Public SatSNR(12) As Integer

    Public S_Latitude_num As Double = 0
    Public S_LatitudeHemisphere As Char = "N"
    Public S_Longitude_num As Double = 0
    Public S_LongitudeHemisphere As Char = "E"
    Public S_Cap As Double = 0


    ''' <summary>
    ''' NMEA always uses "." as the decimal separator, so parsing must not follow the device
    ''' culture.
    ''' </summary>
    Private FormatNombre As New System.Globalization.NumberFormatInfo
    Private Textes() As String
    Private Textes_Fr() As String = {"Pas de synchro", "Synchro OK"}
    Private Textes_En() As String = {"No fix", "GPS fix"}
    Private Textes_It() As String = {"Nessun segnale", "Segnale OK"}
    Private Textes_De() As String = {"keine Sync.", "Synchro OK"}
    Private Textes_Pt() As String = {"Sem Sinal", "Sinal GPS OK"}
    Private Textes_Es() As String = {"Sin señal", "Señal GPS OK"}

    Public Sub New()
        FormatNombre.NumberDecimalSeparator = "."

        ' The first two letters of the culture name choose the status texts; unlisted languages
        ' get English. Textes(0) means no fix and Textes(1) a fix.
        Dim Langue As String = System.Globalization.CultureInfo.CurrentCulture.Name.Substring(0, 2)
        If Langue = "fr" Then
            Me.Textes = Textes_Fr
        ElseIf Langue = "it" Then
            Me.Textes = Textes_It
        ElseIf Langue = "de" Then
            Me.Textes = Textes_De
        ElseIf Langue = "pt" Then
            Me.Textes = Textes_Pt
        ElseIf Langue = "es" Then
            Me.Textes = Textes_Es
        Else
            Me.Textes = Textes_En
        End If

    End Sub

#Region "Méthodes publiques"

    ''' <summary>
    ''' GetChar is one-based, so the first test looks at the first character; an empty line is
    ''' refused before it.
    ''' </summary>
    Public Function AlimNMEA(ByVal Buffer As String) As Integer
        ' -------------------------------------------------------------
        ' Renvoie :  0 si le checksum est incorrect
        '            1 si  le checksum est corrrect, mais la trame NMEA n'est pas traitée
        '            2 si  le checksum est corrrect et la trame est traitée
        ' -------------------------------------------------------------

        Dim Tab() As String = Nothing

        ' Contrôle si la trame est une trame NMEA
        If Buffer = "" OrElse GetChar(Buffer, 1) <> "$" Then Return 0

        ' Contrôle du CheckSum
        If Not (ControleChecksum(Buffer)) Then Return 0

        ' Splitting on "*" too makes the checksum the last element, so Tab(0) is the sentence name
        ' and Tab(n) is its field n.
        Tab = Buffer.Split(","c, "*"c)

        ' Only GP talker names match. RMB, RMA and GLL have empty handlers yet still return 2.
        Select Case Tab(0)
            Case "$GPRMB"   ' Recommanded Minimum Navigation Information
                Traite_GPRMB(Tab)

            Case "$GPRMC"   ' Recommanded Min. Specific GNSS Data
                Traite_GPRMC(Tab)

            Case "$GPGGA"   ' Global Positioning System Fix Data
                Traite_GPGGA(Tab)

            Case "$GPVTG"   ' Course Over Ground and Ground Speed
                Traite_GPVTG(Tab)

            Case "$GPRMA"   ' Recommended Min Specific Loran-C Data
                Traite_GPRMA(Tab)

            Case "$GPGSA"   ' GNSS DOP and Active Satellites
                Traite_GPGSA(Tab)

            Case "$GPGSV"   ' GNSS Satellites in View
                Traite_GPGSV(Tab)

            Case "$GPGLL"   ' Geographic Position - Latitude/Longitude
                Traite_GPGLL(Tab)

            Case Else
                ' Trame NMEA non traitée
                Return 1

        End Select

        ' Trame traitée avec succés
        Return 2

    End Function

    ''' <summary>
    ''' Clears the fix, speed, satellite count and altitude. Position, Cap, Altitude_ft and the
    ''' saved S_ values are kept. The satellite tables are cleared only when RAZ_complet is True.
    ''' </summary>
    Public Sub RAZ(ByVal RAZ_complet As Boolean)

        EtatGPS = 0
        Vitesse = 0
        Vitesse_mph = 0
        NbSats = 0
        Altitude = 0
        Mode = " "

        Status = Textes(0)

        If RAZ_complet Then
            Array.Clear(SatFix, 0, SatFix.Length)
            Array.Clear(SatInView, 0, SatInView.Length)
            Array.Clear(SatSNR, 0, SatSNR.Length)
        End If


    End Sub

    ''' <summary>
    ''' Copies the current position and heading into the S_ fields; later sentences do not change
    ''' them.
    ''' </summary>
    Public Sub MemorisePosition()

        Me.S_Latitude_num = Me.Latitude_num
        Me.S_LatitudeHemisphere = Me.LatitudeHemisphere
        Me.S_Longitude_num = Me.Longitude_num
        Me.S_LongitudeHemisphere = Me.LongitudeHemisphere
        Me.S_Cap = Me.Cap

    End Sub

#End Region

#Region "Traite les différents type de trames"

    Private Function Traite_GPRMB(ByVal Trame() As String)
    End Function

    Private Function Traite_GPRMC(ByVal Trame() As String)

        ' Field 7 is the speed in knots and field 8 the course. Knots times 1.852 gives km/h and
        ' times 1.15078 gives mph, so 10 knots is 18.52 km/h and 11.51 mph. Empty fields keep the
        ' previous values.
        If Trame(7) <> "" Then
            Me.Vitesse = Double.Parse(Trame(7), FormatNombre) * 1.852
            Me.Vitesse_mph = Double.Parse(Trame(7), FormatNombre) * 1.15078
        End If
        If Trame(8) <> "" Then Me.Cap = Double.Parse(Trame(8), FormatNombre)

    End Function

    Private Function Traite_GPGGA(ByVal Trame() As String)

        ' Field 6 is the fix quality, with 0 meaning no fix. Field 7 is the satellite count, which
        ' GPGSA also writes, so whichever sentence comes last wins.
        Me.EtatGPS = Int(Trame(6))
        Select Case Me.EtatGPS
            Case 0 : Me.Status = Textes(0)
            Case Is > 0 : Me.Status = Textes(1)
        End Select
        Me.NbSats = Int(Trame(7))

        ' Below four satellites the altitude is not touched. Otherwise it is field 9 minus field
        ' 11 when both are present: 120.5 and 47.3 give 73.2 m, or 240.2 ft.
        If Me.NbSats >= 4 Then
            ' Traitement de l'altitude (si 4 sats minimum)
            If Trame(9) <> "" And Trame(11) <> "" Then
                ' Si l'altitude et la hauteur du géoïde sont disponibles
                Me.Altitude = Double.Parse(Trame(9), FormatNombre) - Double.Parse(Trame(11), FormatNombre)
                Me.Altitude_ft = Me.Altitude * 3.2809
            ElseIf Trame(9) <> "" Then
                ' Si l'altitude seule est disponible (pas de correction géoïde possible)
                Me.Altitude = Double.Parse(Trame(9), FormatNombre)
                Me.Altitude_ft = Me.Altitude * 3.2809
            End If
        End If

        ' Latitude is ddmm.mmmm: "4851.2345" gives 48 + 51.2345 / 60 = 48.853908 and the text
        ' "48°51.2345'". South makes it negative.
        If Trame(2) <> "" Then

            Me.LatitudeHemisphere = Trame(3)
            Me.Latitude_txt = Double.Parse(Trame(2).Substring(0, 2)).ToString("#0") & "°" & Trame(2).Substring(2) & "'"
            Me.Latitude_num = Double.Parse(Trame(2).Substring(0, 2)) + Double.Parse(Trame(2).Substring(2), FormatNombre) / 60
            If Me.LatitudeHemisphere = "S" Then Me.Latitude_num *= -1

        End If

        ' Longitude has three degree digits: "00221.5000" gives 2 + 21.5 / 60 = 2.358333 and the
        ' text "2°21.5000'". West makes it negative.
        If Trame(4) <> "" Then

            Me.LongitudeHemisphere = Trame(5)
            Me.Longitude_txt = Double.Parse(Trame(4).Substring(0, 3)).ToString("#0") & "°" & Trame(4).Substring(3) & "'"
            Me.Longitude_num = Double.Parse(Trame(4).Substring(0, 3)) + Double.Parse(Trame(4).Substring(3), FormatNombre) / 60
            If Me.LongitudeHemisphere = "W" Then Me.Longitude_num *= -1

        End If

    End Function

    ''' <summary>
    ''' Field 1 is the course and field 5 the speed in knots, converted as in GPRMC.
    ''' </summary>
    Private Function Traite_GPVTG(ByVal Trame() As String)

        If Trame(5) <> "" Then
            Me.Vitesse = Double.Parse(Trame(5), FormatNombre) * 1.852
            Me.Vitesse_mph = Double.Parse(Trame(5), FormatNombre) * 1.15078
        End If
        If Trame(1) <> "" Then Me.Cap = Double.Parse(Trame(1), FormatNombre)

    End Function

    Private Function Traite_GPRMA(ByVal Trame() As String)
    End Function

    Private Function Traite_GPGSA(ByVal Trame() As String)

        Dim Tempo As Integer

        ' Field 2 is the fix mode 1, 2 or 3; any other value leaves Mode, Status and EtatGPS
        ' unchanged.
        Select Case Trame(2)
            Case "1"
                Mode = " "
                Status = Textes(0)
                EtatGPS = 0
            Case "2"
                Mode = "2D"
                Status = Textes(1)
                EtatGPS = 1
            Case "3"
                Mode = "3D"
                Status = Textes(1)
                EtatGPS = 1
        End Select

        Try
            Dim NSV As Integer = 0

            ' SatFix is cleared first, so satellites no longer in the solution lose their mark.
            ' Fields 3 to 14 list up to twelve satellites, each matched by exact text against
            ' SatInView. Only GPGSV fills SatInView, so a satellite it has not listed yet is
            ' counted but not marked.
            Array.Clear(SatFix, 0, SatFix.Length)

            For i As Integer = 3 To 14
                If Trame(i) <> "" Then
                    NSV += 1
                    Tempo = Array.IndexOf(Me.SatInView, Trame(i))
                    If Tempo > -1 Then SatFix(Tempo) = True
                End If
            Next i
            NbSats = NSV

        Catch ex As Exception
            ' Ignorer cette erreur
        End Try

    End Function

    ''' <summary>
    ''' Each message carries up to four satellites as blocks of four fields from field 4: number,
    ''' elevation, azimuth and SNR. Field 2 is the message number and field 3 the total in view.
    ''' </summary>
    Private Function Traite_GPGSV(ByVal Trame() As String)

        ' Affichage des satellites actuellement "Fixés"
        ' Pour adresser le tableau connaissant le N° du satellite    ==> iSat = Int(Tab(3))+1
        '                                                            ==> SatFix(iSat) = vrai/faux

        For i As Integer = 4 To 16 Step 4
            Dim j As Integer = i / 4
            ' Stops once the slot count passes the total, so the last message may hold fewer than
            ' four blocks, or passes the 13 slots, so satellites past the 13th are not kept.
            If (Int(Trame(2)) - 1) * 4 + j <= Math.Min(Int(Trame(3)), 13) Then
                If Trame(i + 3) <> "00" And Trame(i + 3) <> "" Then
                    ' The slot is (message - 1) * 4 + block - 1, so message 2, third block gives
                    ' slot 6. A satellite with SNR "00" or empty is stored as an empty slot.
                    Me.SatInView(CInt(j - 1 + 4 * (Int(Trame(2)) - 1))) = Trame(i)
                    Me.SatSNR(CInt(j - 1 + 4 * (Int(Trame(2)) - 1))) = Int(Trame(i + 3))
                Else
                    Me.SatInView(CInt(j - 1 + 4 * (Int(Trame(2)) - 1))) = ""
                    Me.SatSNR(CInt(j - 1 + 4 * (Int(Trame(2)) - 1))) = 0
                End If
            Else
                Exit For
            End If
        Next i
        ' Clears slots from total up to 12, the slots past the satellites in view, so satellites
        ' left over from a longer list disappear.
        For j As Integer = Int(Trame(3)) To 12
            Me.SatInView(j) = ""
            Me.SatSNR(j) = 0
        Next

    End Function

    Private Function Traite_GPGLL(ByVal Trame() As String)
    End Function

#End Region

#Region "Méthodes privées"

    ''' <summary>
    ''' XORs every character between "$" and "*" and compares the result with the two hex digits
    ''' after "*". For "$AB*03", "A" (0x41) XOR "B" (0x42) gives 0x03.
    ''' </summary>
    Private Function ControleChecksum(ByVal buffer As String) As Boolean
        ' ---------------------------------------------------------
        ' Fonction pour calculer le Checksum d'une trame du GPS et
        ' le controler avant d'accepter la trame
        ' ---------------------------------------------------------

        Dim CHECKSUM As Integer

        'S'il s'agit bien d'une trame valide
        Dim i As Integer = 1
        CHECKSUM = 0
        'Calcul le CHECKSUM (du 2eme caractère de la chaine vers va jusqu'au "*")
        Do Until buffer(i) = "*" Or i >= buffer.Length - 1
            CHECKSUM = CHECKSUM Xor Asc(buffer(i))
            i += 1
        Loop

        ' At least four characters must follow "*": two hex digits plus two more, such as the CR
        ' LF ending. "$AB*03" alone fails, while "$AB*03" followed by CR LF passes.
        If (buffer(i) = "*") And (buffer.Length >= i + 5) Then

            'Contrôle que les deux caractères suivants sont bien hexa ... et on renvoie la checksum reçue dans la trame
            If (IsHex(buffer(i + 1))) And (IsHex(buffer(i + 2))) Then

                '... Controle si le checksum est bon
                If Int("&H" & buffer.Substring(i + 1, 2)) = CHECKSUM Then
                    'Le checksum est bon
                    Return True
                Else
                    'Le checksum est mauvais
                    Return False
                End If
            Else
                'Les deux caractères suivants ne sont pas en Hexa, donc le Checksum NMEA ne peut pas être lu, donc erreur
                Return False
            End If
        Else
            'Il manque la chaine étoile Checksum dans les données reçues du GPS, donc erreur
            Return False
        End If

    End Function

    ''' <summary>
    ''' Only uppercase hex digits are accepted; a lowercase checksum makes the sentence fail.
    ''' </summary>
    Private Function IsHex(ByVal c As Char) As Boolean

        Select Case c
            Case "0" To "9", "A" To "F"
                Return True
            Case Else
                Return False
        End Select

    End Function
#End Region

End Class
