Imports NamedPipeWrapper
Imports Newtonsoft.Json

Public Class NamedPipe

    Public Class Message
        ''' <summary>
        ''' Json.NET writes enums as numbers by default, so both ends of the pipe must agree on
        ''' these values.
        ''' </summary>
        Public Enum Types
            Errors = 0
            Notifiction = 1
            Command = 2
            Msg = 3
            Fileload = 4
        End Enum

        ''' <summary>
        ''' These defaults stay in place for any property missing from the received JSON.
        ''' </summary>
        Public Property ID As String = "Notification"

        Public Property Type As Types = Types.Notifiction

        Public Property Text As String = ""

        Public Property Caption As String = ""

        Public Shared Function Deserialize(_msg As String) As Message
            Return JsonConvert.DeserializeObject(Of NamedPipe.Message)(_msg)
        End Function

        Public Function Serialize() As String
            Return JsonConvert.SerializeObject(Me)
        End Function
    End Class

    Public Shared Function CreateServer() As NamedPipeWrapper.NamedPipeServer(Of NamedPipe.Message)
        ' Clients must connect with this same pipe name to reach the server.
        Return New NamedPipeWrapper.NamedPipeServer(Of NamedPipe.Message)("WELLATRA.Client.NPS")
    End Function

End Class
