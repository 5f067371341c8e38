' Declares, for a Windows Forms dialog on Windows CE, the controls it shows and the settings it
' exposes. Controls are Friend WithEvents fields, so Handles clauses can bind their events.
' Settings are Public fields that callers of the form read or write directly. A private flag, a
' private string and several text arrays hold per-form state. A PlaySound import from CoreDll.dll
' gives the form a native way to play sounds.
Imports Microsoft.WindowsCE.Forms

Partial Public Class Configuration
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

    ''' <summary>
    ''' These fields are Nothing until something assigns them, so any handler that touches them must
    ''' run after that. Because they are WithEvents, reassigning one moves its Handles bindings to
    ''' the new control.
    ''' </summary>
    Friend WithEvents CBPays12 As System.Windows.Forms.CheckBox
    Friend WithEvents Général As System.Windows.Forms.TabPage
    Friend WithEvents Son As System.Windows.Forms.TabPage
    Friend WithEvents ButtonSonDepassement As System.Windows.Forms.Button
    Friend WithEvents TextBoxPertePos As System.Windows.Forms.TextBox
    Friend WithEvents ButtonPertePos As System.Windows.Forms.Button
    Friend WithEvents ComboBoxChoixPort As System.Windows.Forms.ComboBox
    Friend WithEvents LabelPays16 As System.Windows.Forms.Label
    Friend WithEvents LabelPays17 As System.Windows.Forms.Label
    Friend WithEvents CBPays17 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays16 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays8 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays7 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays15 As System.Windows.Forms.CheckBox
    Friend WithEvents TestAlerteDep As System.Windows.Forms.Button
    Friend WithEvents TestPertePos As System.Windows.Forms.Button
    Friend WithEvents TextBoxAlerteDep As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxBaudsCom As System.Windows.Forms.ComboBox
    Friend WithEvents MenuValider As System.Windows.Forms.MenuItem
    Friend WithEvents MenuAnnuler As System.Windows.Forms.MenuItem
    Friend WithEvents MenuConfiguration As System.Windows.Forms.MainMenu
    Friend WithEvents TrackBarAnticipation As System.Windows.Forms.TrackBar
    Friend WithEvents CheckTrace As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    ''' <summary>
    ''' The CBPays checkboxes run from CBPays0 through CBPays17 with no index skipped, while only
    ''' LabelPays0, 1, 2, 16 and 17 are declared.
    ''' </summary>
    Friend WithEvents CBPays14 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays1 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays2 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays3 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays4 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays5 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays13 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays6 As System.Windows.Forms.CheckBox
    Friend WithEvents LabelPays0 As System.Windows.Forms.Label
    Friend WithEvents CBPays9 As System.Windows.Forms.CheckBox
    Friend WithEvents LabelPays1 As System.Windows.Forms.Label
    Friend WithEvents LabelPays2 As System.Windows.Forms.Label
    Friend WithEvents CBPays10 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays11 As System.Windows.Forms.CheckBox
    Friend WithEvents CBPays0 As System.Windows.Forms.CheckBox

#End Region

    ''' <summary>
    ''' This is private and starts False. As a plain field, it keeps its value across repeated
    ''' showings of the same form instance unless code resets it.
    ''' </summary>
    Private QuitterSansSauver As Boolean
    ''' <summary>
    ''' These public fields start at their type defaults: 0 for Integer and Short, False for Boolean
    ''' and Nothing for String. A caller that reads one before it is set sees that default.
    ''' </summary>
    Public Port As Integer
    Public PortName As String
    Public Debit As Integer
    Public Anticipation As Integer
    Public AutoCnx As Boolean
    Public PleinEcran As Boolean
    Public VoirHeure As Boolean
    Public VoirAltitude As Boolean
    ''' <summary>
    ''' Short limits this value to -32768 through 32767, and assigning a larger Integer raises an
    ''' OverflowException at run time.
    ''' </summary>
    Public CorrectionAltitude As Short
    Public ModeTrace As Boolean
    Public SonAlerte As String
    Public SonExces As String
    Public SonPertePos As String
    Public SonRadar30 As String
    Public SonRadar10 As String
    Public SonRadarPossible30 As String
    Public SonRadarPossible10 As String
    Private PaysChoisi As String
    Public ImageFond As Boolean
    Public ImageFondPerso As Boolean
    Public NomImageFondPerso As String
    Public CouleurTexte As String
    Public StatsActive As Boolean
    Public StatsAutoStart As Boolean
    Public StatsSysteme As Integer
    Public POIActif As Boolean
    Public POIAdapteLimite As Boolean
    Public POIAngleDetection As Integer
    Public POIXML As String
    Public MonSon As Commun.MIROVAN.Son
    ''' <summary>
    ''' Textes and the six suffixed arrays are declared without bounds and stay Nothing until
    ''' assigned, so indexing any of them earlier throws a NullReferenceException.
    ''' </summary>
    Private Textes() As String
    Private Textes_Fr() As String
    Private Textes_En() As String
    Private Textes_It() As String
    Private Textes_De() As String
    Private Textes_Pt() As String
    Private Textes_Es() As String

    ''' <summary>
    ''' This declaration calls the PlaySound export of CoreDll.dll, the Windows CE system library.
    ''' That export takes Unicode only, so szSound is marshalled as a Unicode string. The flags
    ''' argument decides how szSound is interpreted. A zero return means the sound was not played.
    ''' </summary>
    Private Declare Unicode Function WCE_PlaySound Lib "CoreDll.dll" Alias "PlaySound" (ByVal szSound As String, ByVal hMod As IntPtr, ByVal flags As Integer) As Integer

End Class
