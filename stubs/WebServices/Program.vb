' Stand-in for the two SOAP servers the project talks to: the wellaTra web service and the apps
' service (licence, trace, time and update server). One WCF program with BasicHttpBinding on port
' 80 that implements the project's own contracts; its folder is the first argument.
Imports System.Net

Public Module Program

    Public Sub Main(args As String())
        Dim store As New Store(If(args.Length > 0, args(0), Path.Combine(Path.GetTempPath(), "wellatra-webservices")))

        ' The quotas of 003 API/apiiBOWebService.getConnection.
        Dim webBinding As New BasicHttpBinding With {.MaxReceivedMessageSize = 6553600}
        webBinding.ReaderQuotas.MaxStringContentLength = 1000 * 1000 * 5
        Dim web As New ServiceHost(New WebService(store))
        web.AddServiceEndpoint(GetType(IWebService), webBinding, "http://localhost:80/Services/WebService.svc")
        web.Open()

        ' appsWebApi.getConnection keeps the binding's default quotas.
        Dim apps As New ServiceHost(New AppsService(store))
        apps.AddServiceEndpoint(GetType(IFenverelServiceST), New BasicHttpBinding, "http://localhost:80/Service/AppsService.svc")
        apps.AddServiceEndpoint(GetType(IFenverelServiceST), New BasicHttpBinding, "http://localhost:80/Service/FenverelServiceST.svc")
        apps.Open()

        Dim files As New HttpListener
        files.Prefixes.Add("http://+:80/updates/")
        files.Start()
        Console.WriteLine("web services stand-in on port 80, folder " & store.Root)
        While True
            ServeUpdate(files.GetContext(), store)
        End While
    End Sub

    ''' <summary>Sends a package of updates/ for the address CheckForUpdateV2 gave.</summary>
    Private Sub ServeUpdate(context As HttpListenerContext, store As Store)
        Try
            Dim relative = Uri.UnescapeDataString(context.Request.Url.AbsolutePath.Substring("/updates/".Length))
            Dim f = Path.GetFullPath(Path.Combine(store.Root, "updates", relative))
            If File.Exists(f) Then
                Dim bytes = File.ReadAllBytes(f)
                context.Response.ContentType = "application/octet-stream"
                context.Response.ContentLength64 = bytes.Length
                context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            Else
                context.Response.StatusCode = 404
            End If
        Catch ex As Exception
            context.Response.StatusCode = 500
        End Try
        context.Response.Close()
    End Sub
End Module
