' Builds and opens a WCF client for the wellaTraWebService endpoint over a basic HTTP binding, and
' offers a fire-and-forget status report through such a client. getConnection tries to open up to
' three times and clears the DNS cache through FlushDNS before the last try. It turns any final
' failure into one generic exception. SendClientStatus expects an already obtained client and
' hides every error from its caller.
Imports System.ServiceModel
Imports Newtonsoft.Json
Imports ICSharpCode.SharpZipLib.GZip
Imports System.IO.Compression
Namespace API
    Friend Class apiiBOWebService

        Protected Friend Shared Function getConnection(Optional ByVal _timeout As TimeSpan = Nothing) As wellaTraWebService.WebServiceClient
            Dim mUrl = "http://web.example/Services/WebService.svc"
            Dim mAddress As New System.ServiceModel.EndpointAddress(mUrl)
            Dim mBinding As New BasicHttpBinding

            ' TimeSpan's Nothing is TimeSpan.Zero, so an omitted argument and an explicit zero
            ' both become five minutes for all four binding timeouts.
            If _timeout = Nothing Then
                _timeout = TimeSpan.FromMinutes(5)
            End If


            If _timeout <> Nothing Then

                mBinding.CloseTimeout = _timeout
                mBinding.OpenTimeout = _timeout
                mBinding.ReceiveTimeout = _timeout
                mBinding.SendTimeout = _timeout
            End If
            ' Raises the reply limit to 6,553,600 bytes and the string quota to 5,000,000
            ' characters so that large responses pass the binding.
            mBinding.MaxReceivedMessageSize = 6553600
            mBinding.ReaderQuotas.MaxStringContentLength = 1000 * 1000 * 5

            Dim objWellatra = New wellaTraWebService.WebServiceClient(mBinding, mAddress)
            Try
                Try
                    If objWellatra.State <> CommunicationState.Opened Then objWellatra.Open()
                Catch ee As Exception
                    ' Second attempt builds a new address and client; if that also fails, DNS is
                    ' flushed and this newer client is opened once more.
                    Try
                        mAddress = New System.ServiceModel.EndpointAddress("http://web.example/Services/WebService.svc")
                        objWellatra = New wellaTraWebService.WebServiceClient(mBinding, mAddress)
                        If objWellatra.State <> CommunicationState.Opened Then objWellatra.Open()
                    Catch ex As Exception
                        FlushDNS()
                        If objWellatra.State <> CommunicationState.Opened Then objWellatra.Open()
                    End Try
                End Try
            Catch en As EndpointNotFoundException
                ' Both handlers throw the same message and drop the cause, so callers cannot tell
                ' an unreachable endpoint from other failures.
                Throw New Exception("Не возможно подключиться к серверу.")
            Catch ex As Exception
                Throw New Exception("Не возможно подключиться к серверу.")
            End Try
            Return objWellatra
        End Function
        Protected Friend Shared Sub SendClientStatus(wellatra As wellaTraWebService.WebServiceClient, clientinfo As String, msg As String)
            Try
                ' Each call passes a new value from CreateRandomPassword; any exception, including
                ' from a faulted client, is swallowed.
                wellatra.ClientStatus(clientinfo, msg, CryptoLibrary.SimplyCryptAES.CreateRandomPassword(25, "", "!@$?_-"))
            Catch ex As Exception

            End Try
        End Sub
        Private Shared Sub FlushDNS()
            ' Zeroing DnsRefreshTimeout makes service points resolve hosts again; the flush runs
            ' in a hidden cmd window and Start does not wait for it.
            System.Net.ServicePointManager.DnsRefreshTimeout = 0
            System.Net.Dns.GetHostEntry("web.example")
            Dim p As New Process
            Dim si As New ProcessStartInfo()
            si.WindowStyle = ProcessWindowStyle.Hidden
            si.FileName = "cmd.exe"
            si.Arguments = "/C ipconfig /flushdns"
            p.StartInfo = si
            p.Start()
        End Sub
    End Class
End Namespace
