Namespace API
    ''' <summary>
    ''' The service's end of the named pipe WELLATRA.Client.NPS: tells the connected GUI what the
    ''' service does.
    ''' </summary>
    Public Class NPI
        Private Shared _server As NamedPipeWrapper.NamedPipeServer(Of SL.NamedPipe.Message)

        Public Shared Sub Start()
            _server = SL.NamedPipe.CreateServer()
            _server.Start()
        End Sub

        ''' <summary>
        ''' Starts the pipe on first use, as BeforAltaApdate runs in the GUI's process, which never
        ''' calls Start.
        ''' </summary>
        Public Shared Sub PushMsg(ByVal text As String, ByVal caption As String, ByVal type As SL.NamedPipe.Message.Types)
            If _server Is Nothing Then Start()
            _server.PushMessage(New SL.NamedPipe.Message With {.Text = text, .Caption = caption, .Type = type})
        End Sub
    End Class
End Namespace
