' Holds descriptive strings about an error: source identifier, source, caller and event details.
Namespace Apps.Shared
Class ErroDescription
    Public Property SourceID As String
    Public Property Source As String
    Public Property Caller As String
    Public Property EventName As String
    Public Property EventSource As String
End Class

End Namespace
