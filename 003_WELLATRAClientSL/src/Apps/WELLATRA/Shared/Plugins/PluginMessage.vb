Namespace Apps.WELLATRA.Shared.Plugins
    Public Class PluginMessage
        Public Property msgType As String = ""    'может иметь два значения ERROR or INFO
        ''' <summary>
        ''' It has no type, so it is declared As Object and can hold any value.
        ''' </summary>
        Public Property ErrorMsg
    End Class


    Public Class ErrorMessage

    End Class

    Friend Class ONES
        ''' <summary>
        ''' Объект с данными для ответа сервера на обмен с маркировкой
        ''' </summary>
        Public Class ExchangeCallbackObjct
            Inherits PluginMessage
            ''' <summary>
            ''' It inherits msgType and ErrorMsg from PluginMessage.
            ''' </summary>
            Public Property ID As Guid
            Public Property DOCID As String
            ''' <summary>
            ''' It has no type, so it is Object.
            ''' </summary>
            Public Property Data
        End Class

    End Class

End Namespace
