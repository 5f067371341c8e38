' Shows the current country's six speed limits as signs in a two-by-three grid, with arrows to
' step between countries and the country name between them. Tapping a sign stores the country and
' that limit in the registry and closes the form. Initialisation must run after SetPays, since
' every drawing and lookup goes through the Pays object. Signs, name and arrows are drawn into
' off-screen bitmaps, which are rebuilt only when a redraw is requested or night mode changes;
' every paint then copies those bitmaps onto the form. VitesseSuivante, VitessePrecedente and
' Vitesse_i change and save the limit by index, with no tap and no redraw.
Imports Microsoft.WindowsCE.Forms
Imports System.Reflection
Imports System.Drawing.Imaging

Public Class ChoixLimite
    '****************************************************************************
    '       D E C L A R A T I O N   D E   V A R I A B L E S   P U B L I Q U E S
    '****************************************************************************
    Public Limite As Int32
    ''' <summary>
    ''' Rain limit derived from Limite by ListePays.GetLimitePluie; it is refreshed every time
    ''' Limite changes.
    ''' </summary>
    Public LimitePluie As Int32
    Public Limite_sav As Int32
    Public LimitePluie_sav As Int32
    ''' <summary>
    ''' When True the window is maximized and the sign area is drawn 20 pixels lower, under a blank
    ''' title strip, so tap coordinates are shifted by the same amount.
    ''' </summary>
    Public PleinEcran As Boolean = False
    ''' <summary>
    ''' Night mode swaps the white background for black and the name text colour for WhiteSmoke.
    ''' </summary>
    Public Nuit As Boolean = False

    Private ListePays As Pays
    ''' <summary>
    ''' Position (0 to 5) of the current limit in ListePays.Limite; EnregistreRegistry keeps it in
    ''' step with Limite.
    ''' </summary>
    Private IndiceLimite As Int32 = 0
    ''' <summary>
    ''' Set True to force the off-screen bitmaps to be rebuilt on the next DessineEcran; cleared
    ''' once they have been.
    ''' </summary>
    Private RedessineEcran As Boolean = True
    ''' <summary>
    ''' Night value the bitmaps were last built with, so a change of Nuit alone is enough to trigger
    ''' a rebuild.
    ''' </summary>
    Private Nuit_prev As Boolean = False

    '****************************************************************************
    '       D E C L A R A T I O N   D E   V A R I A B L E S    P R I V E E S
    '****************************************************************************

    Dim a As Assembly
    Dim rect As New Rectangle
    ''' <summary>
    ''' Off-screen 240 by 300 image holding the signs, the name and the arrows; it is copied to the
    ''' form on each paint.
    ''' </summary>
    Dim Ecran As Bitmap
    ''' <summary>
    ''' A 240 by 20 strip filled with the background colour, drawn above Ecran only in full screen.
    ''' </summary>
    Dim Titre As Bitmap
    Dim SizeF As SizeF
    Dim Image As Bitmap
    Dim e As Drawing.Graphics
    ''' <summary>
    ''' Colour key that makes the mid-gray (128,128,128) pixels of the sign background image
    ''' transparent.
    ''' </summary>
    Dim attr As New ImageAttributes
    Dim lowerColor As Color = Color.FromArgb(128, 128, 128)
    Dim upperColor As Color = Color.FromArgb(128, 128, 128)
    ''' <summary>
    ''' Colour key that makes pure white pixels transparent, used for the arrows and for two- and
    ''' three-digit numbers.
    ''' </summary>
    Dim attrWhite As New ImageAttributes
    Dim lowerColorWhite As Color = Color.FromArgb(255, 255, 255)
    Dim upperColorWhite As Color = Color.FromArgb(255, 255, 255)
    Dim Brosse As SolidBrush = New SolidBrush(Color.Black)
    Dim FontePays As Font = New Font("Microsoft Sans Serif", 18, FontStyle.Regular)
    Private Limite1Info As ImageInfo
    Private Limite2Info As ImageInfo
    Private Limite3Info As ImageInfo
    Private Limite4Info As ImageInfo
    Private Limite5Info As ImageInfo
    Private Limite6Info As ImageInfo
    Private FlecheGaucheInfo As ImageInfo
    Private FlecheDroiteInfo As ImageInfo
    Private NomPaysInfo As ImageInfo

    '****************************************************************************
    '       D E C L A R A T I O N   D E   F O N C T I O N S   P U B L I Q U E S
    '****************************************************************************
    Public Sub New()
        MyBase.New()
        ' Signs are 80 by 80, in two columns at X 24 and 136 and three rows at Y 2, 84 and 166,
        ' filled left to right, so odd indices sit in the right column.
        Limite1Info = New ImageInfo(24, 2, 80, 80)
        Limite2Info = New ImageInfo(136, 2, 80, 80)
        Limite3Info = New ImageInfo(24, 84, 80, 80)
        Limite4Info = New ImageInfo(136, 84, 80, 80)
        Limite5Info = New ImageInfo(24, 166, 80, 80)
        Limite6Info = New ImageInfo(136, 166, 80, 80)
        FlecheGaucheInfo = New ImageInfo(8, 250, 34, 34)
        FlecheDroiteInfo = New ImageInfo(200, 250, 34, 34)
        ' X is the horizontal centre of the country name, not its left edge; the size is zero
        ' because the text is measured at draw time.
        NomPaysInfo = New ImageInfo(120, 251, 0, 0)

        Me.InitializeComponent()
        a = Assembly.GetExecutingAssembly()
        Ecran = New Bitmap(240, 300)
        Titre = New Bitmap(240, 20)
        attr.SetColorKey(lowerColor, upperColor)
        attrWhite.SetColorKey(lowerColorWhite, upperColorWhite)
    End Sub

    ''' <summary>
    ''' Hit-tests a tap column first, then row; the column decides the parity of the index (left 0,
    ''' 2, 4; right 1, 3, 5). A tap at Y 100 in the left column, outside full screen, falls in the
    ''' second row and saves index 2.
    ''' </summary>
    Private Sub ChoixLimite_MouseUp(ByVal sender As Object, ByVal Mouse As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Dim DecalY As Int32 = 0
        ' Ecran is drawn 20 pixels down in full screen, so every Y range is shifted to match.
        If PleinEcran Then DecalY = 20
        If (Mouse.X >= Limite1Info.X) And (Mouse.X <= Limite1Info.X2) Then
            Select Case Mouse.Y
                Case Limite1Info.Y + DecalY To Limite1Info.Y2 + DecalY
                    EnregistreRegistry(ListePays.NomPays, 0)
                    Me.Close()
                Case Limite3Info.Y + DecalY To Limite3Info.Y2 + DecalY
                    EnregistreRegistry(ListePays.NomPays, 2)
                    Me.Close()
                Case Limite5Info.Y + DecalY To Limite5Info.Y2 + DecalY
                    EnregistreRegistry(ListePays.NomPays, 4)
                    Me.Close()
            End Select
        End If
        If (Mouse.X >= Limite2Info.X) And (Mouse.X <= Limite2Info.X2) Then
            Select Case Mouse.Y
                Case Limite2Info.Y + DecalY To Limite2Info.Y2 + DecalY
                    EnregistreRegistry(ListePays.NomPays, 1)
                    Me.Close()
                Case Limite4Info.Y + DecalY To Limite4Info.Y2 + DecalY
                    EnregistreRegistry(ListePays.NomPays, 3)
                    Me.Close()
                Case Limite6Info.Y + DecalY To Limite6Info.Y2 + DecalY
                    EnregistreRegistry(ListePays.NomPays, 5)
                    Me.Close()
            End Select
        End If
        ' Fleche gauche
        If (Mouse.X >= FlecheGaucheInfo.X) And (Mouse.X <= FlecheGaucheInfo.X2) _
            And (Mouse.Y >= FlecheGaucheInfo.Y + DecalY) And (Mouse.Y <= FlecheGaucheInfo.Y2 + DecalY) Then
            ' A change of country changes all six limits, so the bitmaps must be rebuilt before
            ' they are shown.
            ListePays.Precedent(ListePays.NomPays)
            RedessineEcran = True
            DessineEcran()
            Exit Sub
        End If

        ' Fleche droite
        If (Mouse.X >= FlecheDroiteInfo.X) And (Mouse.X <= FlecheDroiteInfo.X2) _
            And (Mouse.Y >= FlecheDroiteInfo.Y + DecalY) And (Mouse.Y <= FlecheDroiteInfo.Y2 + DecalY) Then
            ListePays.Suivant(ListePays.NomPays)
            RedessineEcran = True
            DessineEcran()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The window state is re-applied on each paint, so a change to PleinEcran takes effect at the
    ''' next repaint.
    ''' </summary>
    Private Sub ChoixLimite_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If PleinEcran Then
            Me.WindowState = FormWindowState.Maximized
        Else
            Me.WindowState = FormWindowState.Normal
        End If
        DessineEcran()
    End Sub

    ''' <summary>
    ''' Left empty so the form is not erased before DessineEcran covers it, which avoids flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
    End Sub

    Public Sub SetPays(ByRef _ListePays As Pays)
        ListePays = _ListePays
    End Sub

    ''' <summary>
    ''' Reads the saved limit and country; if no country could be set the limit falls back to 90.
    ''' The index is then searched in the selected country's list, so a saved limit that this
    ''' country does not have gives index 0.
    ''' </summary>
    Public Function Initialisation() As Boolean
        Dim NomPaysLu As String
        Dim PaysMemorise As Boolean = False
        Dim RegistryHandler As New Registry
        PaysMemorise = False

        Registry.GetDWORDValue("VitesseLimite", "ChoixLimite", Limite)
        Registry.GetStringValue("VitesseLimite", "ChoixPays", NomPaysLu)
        PaysMemorise = ListePays.SetPays(NomPaysLu)

        ' Limite is an Int32, so comparing it with Nothing tests for 0; a stored 0 is treated the
        ' same as no value.
        If Limite = Nothing Or PaysMemorise = False Then
            Limite = 90
        End If
        IndiceLimite = ChercheIndice(Limite)
        LimitePluie = ListePays.GetLimitePluie(Limite)
        DessineEcran()
        Return False
    End Function

    ''' <summary>
    ''' Writes the country name and the limit at the given index to the registry, then updates
    ''' Limite, LimitePluie and IndiceLimite together; for example, index 3 stores
    ''' ListePays.Limite(3).
    ''' </summary>
    Private Sub EnregistreRegistry(ByVal NomPays As String, ByVal indice As Int32)
        Dim NouvelleLimite As Int32
        Dim RegistryHandler As New Registry

        NouvelleLimite = ListePays.Limite(indice)
        Registry.CreateValueString("VitesseLimite", "ChoixPays", NomPays)
        Registry.CreateValueDWORD("VitesseLimite", "ChoixLimite", NouvelleLimite)
        Limite = NouvelleLimite
        LimitePluie = ListePays.GetLimitePluie(NouvelleLimite)
        IndiceLimite = indice
    End Sub

    ''' <summary>
    ''' Moves to the next higher index, stopping at 5; at 5 the same limit is saved again.
    ''' </summary>
    Public Sub VitesseSuivante()
        If IndiceLimite < 5 Then
            IndiceLimite += 1
            EnregistreRegistry(ListePays.NomPays, IndiceLimite)
        Else
            EnregistreRegistry(ListePays.NomPays, 5)
        End If
    End Sub

    ''' <summary>
    ''' Moves to the previous index, stopping at 0; at 0 the same limit is saved again.
    ''' </summary>
    Public Sub VitessePrecedente()
        If IndiceLimite > 0 Then
            IndiceLimite -= 1
            EnregistreRegistry(ListePays.NomPays, IndiceLimite)
        Else
            EnregistreRegistry(ListePays.NomPays, 0)
        End If
    End Sub

    ''' <summary>
    ''' Selects and saves the limit at the given index; the index is stored exactly as passed.
    ''' </summary>
    Public Sub Vitesse_i(ByVal _i As Int32)
        IndiceLimite = _i
        EnregistreRegistry(ListePays.NomPays, IndiceLimite)
    End Sub

    ''' <summary>
    ''' Linear search of the six limits; it returns the first matching index, or 0 when none match.
    ''' </summary>
    Private Function ChercheIndice(ByVal limite As Int32) As Int32
        For i As Int32 = 0 To 5
            If ListePays.Limite(i) = limite Then Return i
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Rebuilds the off-screen bitmaps only when needed, then always copies them to the form
    ''' through a fresh Graphics.
    ''' </summary>
    Private Sub DessineEcran()
        If RedessineEcran = True Or Nuit_prev <> Nuit Then
            Nuit_prev = Nuit
            ' The shared field e is the surface DessineUnPanneau draws on, so it must point at
            ' Ecran before the signs are drawn.
            e = Graphics.FromImage(Ecran)
            If Nuit = True Then
                e.Clear(Color.Black)
            Else
                e.Clear(Color.White)
            End If

            DessineUnPanneau(ListePays.Limite(0).ToString, Limite1Info)
            DessineUnPanneau(ListePays.Limite(1).ToString, Limite2Info)
            DessineUnPanneau(ListePays.Limite(2).ToString, Limite3Info)
            DessineUnPanneau(ListePays.Limite(3).ToString, Limite4Info)
            DessineUnPanneau(ListePays.Limite(4).ToString, Limite5Info)
            DessineUnPanneau(ListePays.Limite(5).ToString, Limite6Info)

            If Nuit = True Then
                Brosse.Color = Color.WhiteSmoke
            Else
                Brosse.Color = Color.Black
            End If

            SizeF = e.MeasureString(ListePays.NomPays, FontePays)
            ' Centres the name on NomPaysInfo.X; a name 100 pixels wide starts at 120 - 50 = 70.
            e.DrawString(ListePays.NomPays, FontePays, Brosse, NomPaysInfo.X - (SizeF.Width / 2), NomPaysInfo.Y)

            ' Fleche gauche
            Image = New Drawing.Bitmap(a.GetManifestResourceStream("VitesseLimite.FlecheVerteGauche.png"))
            rect.X = FlecheGaucheInfo.X
            rect.Y = FlecheGaucheInfo.Y
            rect.Width = FlecheGaucheInfo.Width
            rect.Height = FlecheGaucheInfo.Height
            e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attrWhite)
            Image.Dispose()

            ' Fleche droite
            Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.FlecheVerteDroite.png"))
            rect.X = FlecheDroiteInfo.X
            rect.Y = FlecheDroiteInfo.Y
            rect.Width = FlecheDroiteInfo.Width
            rect.Height = FlecheDroiteInfo.Height
            e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attrWhite)
            Image.Dispose()
            e.Dispose()
            RedessineEcran = False
            ' e is reused for the title strip after being disposed for Ecran.
            e = Graphics.FromImage(Titre)
            If Nuit = True Then
                e.Clear(Color.Black)
            Else
                e.Clear(Color.White)
            End If
            e.Dispose()
        End If


        ' In full screen the title strip fills the top 20 pixels and Ecran follows below it,
        ' matching the shift used by the tap test.
        e = Me.CreateGraphics
        If PleinEcran Then
            e.DrawImage(Titre, 0, 0)
            e.DrawImage(Ecran, 0, 20)
        Else
            e.DrawImage(Ecran, 0, 0)
        End If
        e.Dispose()
    End Sub

    ''' <summary>
    ''' Draws one sign onto the current e: first the background scaled to the slot, then each digit
    ''' from its own embedded image, chosen by the digit character. Only lengths 1 to 3 get digits;
    ''' any other length shows an empty sign.
    ''' </summary>
    Private Sub DessineUnPanneau(ByVal Limite As String, ByVal LimiteInfo As ImageInfo)

        Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite.FondLimite.png"))

        rect.X = LimiteInfo.X
        rect.Y = LimiteInfo.Y
        rect.Width = LimiteInfo.Width
        rect.Height = LimiteInfo.Height

        ' The background is scaled to the slot size, with the mid-gray key applied.
        e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attr)
        Image.Dispose()

        Select Case Limite.Length

            Case 1
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." + Limite + ".png"))
                ' A single digit is drawn unscaled and without a colour key, at offset 31, 29
                ' within the slot.
                e.DrawImage(Image, LimiteInfo.X + 31, LimiteInfo.Y + 29)
                Image.Dispose()

            Case 2
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." + Limite.Substring(0, 1) + ".png"))
                ' Two digits sit at offsets 21 and 41, 20 pixels apart, both at Y+29.
                rect.X = LimiteInfo.X + 21
                rect.Y = LimiteInfo.Y + 29
                ' The first digit's size stays in rect for the later digits, so all digits of one
                ' sign are drawn at that size.
                rect.Width = Image.Width
                rect.Height = Image.Height
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attrWhite)
                Image.Dispose()
                rect.X = LimiteInfo.X + 41
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." + Limite.Substring(1, 1) + ".png"))
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attrWhite)
                Image.Dispose()

            Case 3
                ' Three digits sit at offsets 13, 29 and 47; for 130, the 1 goes at X+13, the 3 at
                ' X+29 and the 0 at X+47, all at Y+29.
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." + Limite.Substring(0, 1) + ".png"))
                rect.X = LimiteInfo.X + 13
                rect.Y = LimiteInfo.Y + 29
                rect.Width = Image.Width
                rect.Height = Image.Height
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attrWhite)
                Image.Dispose()
                rect.X = LimiteInfo.X + 29
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." + Limite.Substring(1, 1) + ".png"))
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attrWhite)
                Image.Dispose()
                rect.X = LimiteInfo.X + 47
                Image = New Bitmap(a.GetManifestResourceStream("VitesseLimite." + Limite.Substring(2, 1) + ".png"))
                e.DrawImage(Image, rect, 0, 0, Image.Width, Image.Height, GraphicsUnit.Pixel, attrWhite)
                Image.Dispose()

        End Select

    End Sub
End Class
