''' <summary>
''' Accumulates trip statistics from successive GPS samples (average and moving-average speed,
''' extremes, distance, elevation change, stop and slow-traffic time, speeding) in metric units,
''' with imperial copies of each. After RAZ clears everything, each sample goes to AjouteIntervalle.
''' The first sample, recognised by a zero stored coordinate, goes to Commence, which sets the start
''' time and the tick baseline. Later samples run the speed, altitude, distance and duration
''' calculations in turn, using millisecond tick differences and the *_prec fields carried over from
''' the previous call, then Conversion refreshes the imperial fields. Depassement is called
''' separately to add speeding events.
''' </summary>
Public Class Stats

    Public EnCours As Boolean = False

    Public VitesseMoyenne_kmh As Double
    Public VitesseMoyenne_mph As Double
    Public VitesseMoyenneSansArrets_kmh As Double
    Public VitesseMoyenneSansArrets_mph As Double

    Public VitesseMax_kmh As Double
    Public VitesseMax_mph As Double
    Public VitesseMin_kmh As Double
    Public VitesseMin_mph As Double
    Public VitesseMaxDateHeure As Date
    Public VitesseMinDateHeure As Date

    Public DistanceParcourue_km As Double
    Public DistanceParcourue_miles As Double

    ''' <summary>
    ''' These durations are kept as Date values that start at Nothing (midnight of year 1) and are
    ''' grown with Add/AddMilliseconds, so the elapsed time is the offset from that base.
    ''' </summary>
    Public DureeTrajet As Date
    Public DateHeureDepart As Date
    Public DateHeureArrivee As Date
    Public DureeArret As Date
    Public DureeBouchon As Date

    Public DeniveleTotal_metres As Double
    Public DeniveleTotal_pieds As Double
    Public AltitudeMax_metres As Double
    Public AltitudeMax_pieds As Double
    Public AltitudeMin_metres As Double
    Public AltitudeMin_pieds As Double

    Public NbDepassements As Integer
    Public DepassementMax_kmh As Double
    Public DepassementMax_mph As Double

    ''' <summary>
    ''' Millisecond tick values: Intervalle is the gap since the last sample, TempsInitial the tick
    ''' of the first sample, and TempsRoulage the sum of intervals spent above 1 km/h.
    ''' </summary>
    Private Intervalle As Integer
    Private TempsCourant As Integer
    Private TempsPrecedent As Integer
    Private TempsInitial As Integer
    Private TempsRoulage As Integer

    Private Vitesse_prec As Double
    Private Altitude_prec As Double
    ''' <summary>
    ''' Previous coordinates are kept in radians, and a zero value marks that no starting sample has
    ''' been taken yet.
    ''' </summary>
    Private Latitude_prec As Double
    Private Longitude_prec As Double

    Public Sub RAZ()

        VitesseMoyenne_kmh = 0
        VitesseMoyenne_mph = 0
        VitesseMoyenneSansArrets_kmh = 0
        VitesseMoyenneSansArrets_mph = 0
        TempsRoulage = 0

        VitesseMax_kmh = 0
        VitesseMax_mph = 0
        VitesseMin_kmh = 0
        VitesseMin_mph = 0
        VitesseMaxDateHeure = Nothing
        Vitesse_prec = 0

        DistanceParcourue_km = 0
        DistanceParcourue_miles = 0

        DureeTrajet = Nothing
        DureeArret = Nothing
        DureeBouchon = Nothing

        DateHeureDepart = Nothing
        DateHeureArrivee = Nothing

        DeniveleTotal_metres = 0
        DeniveleTotal_pieds = 0
        AltitudeMax_metres = 0
        AltitudeMax_pieds = 0
        AltitudeMin_metres = 0
        AltitudeMin_pieds = 0
        Altitude_prec = 0

        NbDepassements = 0
        DepassementMax_kmh = 0
        DepassementMax_mph = 0

        ' Zeroing these makes the next AjouteIntervalle restart the trip through Commence.
        Latitude_prec = 0
        Longitude_prec = 0

    End Sub

    Public Sub AjouteIntervalle(ByVal Vitesse As Double, ByVal Altitude As Double, ByVal Latitude As Double, ByVal Longitude As Double)

        ' A sample is treated as the first whenever either stored coordinate is exactly 0,
        ' including one that was truly recorded at 0.
        If Latitude_prec = 0 Or Longitude_prec = 0 Then
            Commence(Vitesse, Altitude, Latitude, Longitude)
        Else

            TempsCourant = GetTickCount()
            Intervalle = TempsCourant - TempsPrecedent

            Calculs_Vitesse(Vitesse)
            If Vitesse > 0 Then
                ' On ne calcule l'altitude et la distance 
                ' que quand on roule (afin de compenser
                ' un éventuel problème de GPS)
                Calculs_Altitude(Altitude, Vitesse)
                Calculs_Distance(Latitude, Longitude)
            End If
            Calculs_Duree()

            ' This must come after Calculs_Vitesse, which uses the old TempsPrecedent as the
            ' weight of the existing average.
            TempsPrecedent = TempsCourant

            Conversion()

        End If

    End Sub

    ''' <summary>
    ''' vitesse is in km/h when systeme is "METRIQUE" and in mph otherwise, and the other unit is
    ''' derived from it; for example, 130 km/h gives 130 × 0.6214 = 80.78 mph.
    ''' </summary>
    Public Sub Depassement(ByVal compteur As Integer, ByVal vitesse As Double, ByVal systeme As String)

        NbDepassements = NbDepassements + compteur
        If systeme = "METRIQUE" Then
            If vitesse > DepassementMax_kmh Then
                DepassementMax_kmh = vitesse
                DepassementMax_mph = DepassementMax_kmh * 0.6214
            End If
        Else
            If vitesse > DepassementMax_mph Then
                DepassementMax_mph = vitesse
                DepassementMax_kmh = DepassementMax_mph / 0.6214
            End If
        End If

    End Sub

    Private Sub Commence(ByVal Vitesse As Double, ByVal Altitude As Double, ByVal Latitude As Double, ByVal Longitude As Double)

        DateHeureDepart = Date.Now
        DateHeureArrivee = DateHeureDepart
        TempsInitial = GetTickCount()
        TempsPrecedent = TempsInitial
        Vitesse_prec = Vitesse
        VitesseMax_kmh = Vitesse
        VitesseMin_kmh = Vitesse
        VitesseMaxDateHeure = DateHeureDepart
        VitesseMinDateHeure = DateHeureDepart
        Altitude_prec = Altitude
        AltitudeMax_metres = Altitude
        AltitudeMin_metres = Altitude
        ' Coordinates are converted to radians here because Calculs_Distance compares radians.
        Latitude_prec = Latitude * Math.PI / 180
        Longitude_prec = Longitude * Math.PI / 180
        Conversion()

    End Sub

    Private Sub Calculs_Vitesse(ByVal Vitesse As Double)

        ' Moyenne :
        VitesseMoyenne_kmh = ((VitesseMoyenne_kmh * (TempsPrecedent - TempsInitial)) + (Vitesse * Intervalle)) / (TempsCourant - TempsInitial)

        ' Moyenne (sur le parcours roulé) : weighted by the time spent moving only.
        If Vitesse > 1 Then
            ' Only speeds above 1 count as moving, and TempsRoulage is updated afterwards so that
            ' it still holds the old weight here.
            VitesseMoyenneSansArrets_kmh = ((VitesseMoyenneSansArrets_kmh * TempsRoulage) + (Vitesse * Intervalle)) / (TempsRoulage + Intervalle)
            TempsRoulage += Intervalle
        End If

        ' Vitesse max : 
        If Vitesse > VitesseMax_kmh Then
            VitesseMax_kmh = Vitesse
            VitesseMaxDateHeure = Date.Now
        End If

        ' Vitesse min : 
        If Vitesse < VitesseMin_kmh Then
            VitesseMin_kmh = Vitesse
            VitesseMinDateHeure = Date.Now
        End If

        ' Durée des arrêts et bouchons :
        If Vitesse_prec = 0 And Vitesse = 0 Then
            ' An interval counts as a stop when both samples are 0, and otherwise as slow traffic
            ' when both are below 20, so it is never counted as both.
            DureeArret = DureeArret.AddMilliseconds(Intervalle)
        ElseIf Vitesse_prec < 20 And Vitesse < 20 Then
            DureeBouchon = DureeBouchon.AddMilliseconds(Intervalle)
        End If

        Vitesse_prec = Vitesse

    End Sub

    ''' <summary>
    ''' This runs only while moving, so Altitude_prec holds the last moving altitude. The total adds
    ''' climbs and descents alike: 100 → 110 → 105 gives 15 m.
    ''' </summary>
    Private Sub Calculs_Altitude(ByVal Altitude As Double, ByVal Vitesse As Double)

        ' Altitude max :
        If Altitude > AltitudeMax_metres Then AltitudeMax_metres = Altitude

        ' Altitude min :
        If Altitude < AltitudeMin_metres Then AltitudeMin_metres = Altitude

        ' Dénivelé total :
        DeniveleTotal_metres = DeniveleTotal_metres + Math.Abs(Altitude - Altitude_prec)
        Altitude_prec = Altitude

    End Sub

    Private Sub Calculs_Distance(ByVal Latitude As Double, ByVal Longitude As Double)

        ' Calcul de la distance en km

        Dim lat2_rad As Double
        Dim long2_rad As Double
        Dim dist As Double

        lat2_rad = Latitude * Math.PI / 180
        long2_rad = Longitude * Math.PI / 180

        ' Spherical law of cosines with a 6366 km radius. Rounding can push the Acos argument just
        ' past 1, which yields NaN.
        dist = 6366 * Math.Acos(Math.Cos(lat2_rad) * Math.Cos(Latitude_prec) * Math.Cos(Longitude_prec - long2_rad) + Math.Sin(lat2_rad) * Math.Sin(Latitude_prec))

        If Not Double.IsNaN(dist) Then
            DistanceParcourue_km = DistanceParcourue_km + dist
        End If

        ' The previous point advances even when the distance was NaN and skipped.
        Latitude_prec = lat2_rad
        Longitude_prec = long2_rad

    End Sub

    Private Sub Calculs_Duree()

        DateHeureArrivee = Date.Now
        DureeTrajet = Nothing
        ' DureeTrajet is rebuilt from the start each time as the time elapsed since
        ' DateHeureDepart.
        DureeTrajet = DureeTrajet.Add(DateHeureArrivee.Subtract(DateHeureDepart))

    End Sub

    Private Sub Conversion()

        ' 0.6214 converts km to miles and 3.2809 converts metres to feet; for example, 100 km
        ' becomes 62.14 miles.
        VitesseMoyenne_mph = VitesseMoyenne_kmh * 0.6214
        VitesseMoyenneSansArrets_mph = VitesseMoyenneSansArrets_kmh * 0.6214

        VitesseMax_mph = VitesseMax_kmh * 0.6214
        VitesseMin_mph = VitesseMin_kmh * 0.6214

        DistanceParcourue_miles = DistanceParcourue_km * 0.6214

        DeniveleTotal_pieds = DeniveleTotal_metres * 3.2809
        AltitudeMax_pieds = AltitudeMax_metres * 3.2809
        AltitudeMin_pieds = AltitudeMin_metres * 3.2809

    End Sub

#Region "GetTickCount"

    ''' <summary>
    ''' Windows CE millisecond tick counter, returned as an Integer.
    ''' </summary>
    Private Declare Function GetTickCount Lib "coredll.dll" () As Integer

#End Region

End Class
