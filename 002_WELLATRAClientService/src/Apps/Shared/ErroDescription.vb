' Holds five string properties describing an error's source, caller and event.
Namespace Apps.Shared
    Friend Class ErroDescription
        Property SourceID As String
        Property Source As String
        Property Caller As String
        Property EventName As String
        Property EventSource As String
    End Class
End Namespace
