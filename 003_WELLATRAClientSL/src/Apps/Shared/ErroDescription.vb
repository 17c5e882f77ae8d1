Namespace Apps.Shared
    ''' <summary>
    ''' Класс с описанием события
    ''' </summary>
    ''' <remarks>14-06-2013</remarks>
    Friend Class ErroDescription
        ''' <summary>
        ''' ИД источника события
        ''' </summary>
        ''' <remarks>14-06-2013</remarks>
        Public Property SourceID As String

        ''' <summary>
        ''' Источник события
        ''' </summary>
        ''' <remarks>14-06-2013</remarks>
        Public Property Source As String

        ''' <summary>
        ''' Метод вызвавший событие
        ''' </summary>
        ''' <remarks>14-06-2013</remarks>
        Public Property Caller As String

        ''' <summary>
        ''' Событие, которое произошло
        ''' </summary>
        ''' <remarks>14-06-2013</remarks>
        Public Property EventName As String

        ''' <summary>
        ''' Источник события
        ''' </summary>
        ''' <remarks>16-07-2013</remarks>
        Public Property EventSource As String

    End Class
End Namespace
