' Stand-in for the OpenNETCF serial port of the Windows CE device, with only the members that
' Principale calls. The device is read as a plain stream: "COM3:" is the device path held in the
' environment variable COM3 (a USB receiver or a pseudo-terminal), else /dev/ttyS2. A background
' thread keeps what arrives in the input buffer and raises DataReceived once RThreshold bytes wait.
Imports System.IO
Imports System.Threading

Namespace Global.OpenNETCF.IO.Serial

    Public Enum Parity
        None
    End Enum

    Public Enum StopBits
        One
    End Enum

    ''' <summary>
    ''' Line settings; a device read as a stream keeps them only for the caller.
    ''' </summary>
    Public Class PortSettings
        Public BaudRate As Integer
        Public ByteSize As Byte
        Public Parity As Parity
        Public StopBits As StopBits
    End Class

    Public Class Port

        Public PortName As String
        Public RThreshold As Integer
        ''' <summary>
        ''' Most bytes handed back by Input; 0 hands back all that wait.
        ''' </summary>
        Public InputLen As Integer
        Public Settings As New PortSettings

        Public Event DataReceived()

        Private Flux As FileStream
        Private Recus As New List(Of Byte)

        Public Sub New(ByVal NomPort As String)
            PortName = NomPort
        End Sub

        ''' <summary>
        ''' Throws when the device can't be opened, as the real port does.
        ''' </summary>
        Public Sub Open()
            Dim Nom As String = PortName.TrimEnd(":"c)
            Dim Chemin As String = Environment.GetEnvironmentVariable(Nom)
            If String.IsNullOrEmpty(Chemin) Then Chemin = "/dev/ttyS" & (Integer.Parse(Nom.Substring(3)) - 1).ToString
            Flux = New FileStream(Chemin, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
            SyncLock Recus
                Recus.Clear()
            End SyncLock
            Dim Lecteur As New Thread(AddressOf Lecture)
            Lecteur.IsBackground = True
            Lecteur.Start(Flux)
        End Sub

        Public ReadOnly Property IsOpen() As Boolean
            Get
                Return Flux IsNot Nothing
            End Get
        End Property

        Public Sub Close()
            If Flux Is Nothing Then Exit Sub
            Flux.Close()
            Flux = Nothing
        End Sub

        Public ReadOnly Property InBufferCount() As Integer
            Get
                SyncLock Recus
                    Return Recus.Count
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Hands back and removes the waiting bytes, at most InputLen of them unless it is 0.
        ''' </summary>
        Public ReadOnly Property Input() As Byte()
            Get
                SyncLock Recus
                    Dim Nombre As Integer = Recus.Count
                    If InputLen > 0 Then Nombre = Math.Min(Nombre, InputLen)
                    Dim Octets As Byte() = Recus.GetRange(0, Nombre).ToArray()
                    Recus.RemoveRange(0, Nombre)
                    Return Octets
                End SyncLock
            End Get
        End Property

        ''' <summary>
        ''' Ends at the end of the data or when the port is closed.
        ''' </summary>
        Private Sub Lecture(ByVal Source As Object)
            Dim Lu As FileStream = Source
            Dim Tampon(1023) As Byte
            Try
                Do
                    Dim Nombre As Integer = Lu.Read(Tampon, 0, Tampon.Length)
                    If Nombre <= 0 Or Flux IsNot Lu Then Exit Do
                    Dim Attente As Integer
                    SyncLock Recus
                        Recus.AddRange(Tampon.Take(Nombre))
                        Attente = Recus.Count
                    End SyncLock
                    If Attente >= RThreshold Then RaiseEvent DataReceived()
                Loop
            Catch ex As Exception
                ' The device was closed or went away.
            End Try
        End Sub

    End Class

End Namespace
