''' <summary>
''' Entry point that first hooks unhandled exceptions to a handler, which traces them with the time
''' and the license PCGuid. In an interactive session the arguments are joined without separators,
''' and only an exact "-install" or "-uninstall" acts. Otherwise the process runs as the Windows
''' service.
''' </summary>
Module MainModule

    Public Sub Main(ParamArray args As String())

        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf CurrentDomainUnhandledException

        If Environment.UserInteractive Then
            Select Case String.Concat(args)
                Case "-install"
                    Call WELLATRAClientService.Install()
                Case "-uninstall"
                    Call WELLATRAClientService.Uninstall()
            End Select
        Else
            System.ServiceProcess.ServiceBase.Run(New WELLATRAClientService())
        End If

    End Sub
    Private Sub CurrentDomainUnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)

        Dim lError As String = ""

        lError = lError & vbCrLf & Now.ToString & "ID клиента " & SL.SharedObject.AppConfig.License.PCGuid.ToString

        API.appsWebApi.TraceErrorDirectly(e.ExceptionObject, lError)

    End Sub
End Module
