''' <summary>
''' The installer of the service WELLATRAClientService (ProjectInstaller adds it).
''' </summary>
Public Class WELLATRAClientServiceInstaller
    Inherits System.ServiceProcess.ServiceInstaller

    ''' <summary>
    ''' Sets the recovery options of the registered service: restart one minute after each failure,
    ''' the failure count reset after a day. A nonzero exit code from sc becomes an exception.
    ''' </summary>
    Public Shared Sub SetRecoveryOptions(ByVal serviceName As String)
        Dim ExitCode As Int32

        Using process As New Process()

            With process.StartInfo
                .FileName = "sc"
                .WindowStyle = ProcessWindowStyle.Hidden
                .Arguments = String.Format("failure ""{0}"" reset= 86400 actions= restart/60000/restart/60000/restart/60000", serviceName)

                process.Start()
                process.WaitForExit()
                ExitCode = process.ExitCode

            End With
        End Using
        If ExitCode <> 0 Then
            Throw New System.InvalidOperationException()
        End If
    End Sub
End Class
