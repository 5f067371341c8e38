' Stand-in for the device library Commun.MIROVAN of the Windows CE build: the power status of the
' machine from /sys/class/power_supply, an idle timer that has nothing to reset here, and the
' sound class that Configuration only constructs.
Imports System.IO

Namespace Global.Commun.MIROVAN

    Public Class Son
    End Class

    Public Class PowerStatus

        ''' <summary>
        ''' 255 means unknown, as on Windows CE. A machine without a battery is on the AC line.
        ''' </summary>
        Public Sub InfoBatteries(ByRef acLine As Byte, ByRef batteryPercent As Byte, ByRef backupPercent As Byte)
            acLine = 1
            batteryPercent = 255
            backupPercent = 255
            If Not Directory.Exists("/sys/class/power_supply") Then Exit Sub
            For Each Source As String In Directory.GetDirectories("/sys/class/power_supply")
                Select Case Lire(Source, "type")
                    Case "Mains"
                        acLine = If(Lire(Source, "online") = "1", 1, 0)
                    Case "Battery"
                        If batteryPercent = 255 And Lire(Source, "capacity") <> "" Then batteryPercent = Byte.Parse(Lire(Source, "capacity"))
                        If Lire(Source, "status") = "Discharging" Then acLine = 0
                End Select
            Next
        End Sub

        Private Function Lire(ByVal Source As String, ByVal Nom As String) As String
            Try
                Return File.ReadAllText(Path.Combine(Source, Nom)).Trim()
            Catch ex As Exception
                Return ""
            End Try
        End Function

    End Class

    Public Class SystemIdle

        ''' <summary>
        ''' Keeps a Windows CE device from going to sleep; nothing to reset on this machine.
        ''' </summary>
        Public Shared Sub SystemIdleTimerReset()
        End Sub

    End Class

End Namespace
