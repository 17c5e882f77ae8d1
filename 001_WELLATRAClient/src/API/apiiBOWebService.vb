' Opens and returns a client for the web service at a fixed address, retrying and flushing the DNS
' cache when the first attempt fails. It also sends client status reports through such a client.
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.ServiceModel.Security
Imports System.ServiceModel.Channels
Namespace API
Friend Class apiiBOWebService
    Protected Friend Shared Function getConnection(Optional _timeout As TimeSpan = Nothing) As wellaTraWebService.WebServiceClient
        Dim sELAddr As String
        sELAddr = "http://service.example/Services/WebService.svc"
        Dim _serviceAddress As New EndpointAddress(sELAddr)
        Dim _binding As New BasicHttpBinding
        ' TimeSpan's Nothing is zero, so an omitted or zero timeout becomes five minutes, and all
        ' four binding timeouts get that value.
        If _timeout = Nothing Then
            _timeout = TimeSpan.FromMinutes(5)
        End If
        If _timeout <> Nothing Then
            _binding.CloseTimeout = _timeout
            _binding.OpenTimeout = _timeout
            _binding.ReceiveTimeout = _timeout
            _binding.SendTimeout = _timeout
        End If
        _binding.MaxReceivedMessageSize = 6553600
        _binding.ReaderQuotas.MaxStringContentLength = 5000000

        Dim wellatra As New wellaTraWebService.WebServiceClient(_binding, _serviceAddress)

        ' The retry builds a new client for the same address; if that also fails, the DNS cache is
        ' flushed and the second client is opened once more. Any failure here or in FlushDNS is
        ' replaced by a generic cannot-connect message, and the original exception is dropped.
        Try
            Try
                If wellatra.State <> CommunicationState.Opened Then
                    wellatra.Open()
                End If
            Catch ex As Exception
                Try
                    _serviceAddress = New EndpointAddress("http://service.example/Services/WebService.svc")
                    wellatra = New wellaTraWebService.WebServiceClient(_binding, _serviceAddress)
                    If wellatra.State <> CommunicationState.Opened Then
                        wellatra.Open()
                    End If
                Catch ex2 As Exception
                    FlushDNS()
                    If wellatra.State <> CommunicationState.Opened Then
                        wellatra.Open()
                    End If
                End Try
            End Try
        Catch ex As EndpointNotFoundException
            Throw New Exception("Не возможно подключиться к серверу.")
        Catch ex As Exception
            Throw New Exception("Не возможно подключиться к серверу.")
        End Try
        Return wellatra

    End Function

    Protected Friend Shared Sub SendClientStatus(wellatra As wellaTraWebService.WebServiceClient, clientinfo As String, msg As String)
        Try
            ' Errors are swallowed, so a failed status report never interrupts the caller.
            Call wellatra.ClientStatus(clientinfo, msg, Client.CryptoLibrary.SimplyCryptAES.CreateRandomPassword(25, "", "!@$?_-"))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A zero DnsRefreshTimeout makes ServicePointManager resolve names again instead of reusing
    ''' cached results; the ipconfig process is started but not waited on.
    ''' </summary>
    Private Shared Sub FlushDNS()
        System.Net.ServicePointManager.DnsRefreshTimeout = 0
        System.Net.Dns.GetHostEntry("service.example")

        Dim proc As New Process()
        Dim pi As New ProcessStartInfo()

        pi.WindowStyle = ProcessWindowStyle.Hidden
        pi.FileName = "cmd.exe"
        pi.Arguments = "/C ipconfig /flushdns"

        proc.StartInfo = pi
        proc.Start()
    End Sub

End Class
End Namespace
