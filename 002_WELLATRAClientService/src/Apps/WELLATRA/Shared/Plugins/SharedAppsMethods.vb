' Declares plugin message types: PluginMessage carries a type string that defaults to empty and an
' untyped error value, and ExchangeCallbackObjct adds an ID, a DOCID and untyped Data.
Imports System.Runtime.CompilerServices

Namespace Apps.WELLATRA.Shared.Plugins
    Public Class PluginMessage
        Property msgType As String = ""
        Property ErrorMsg
    End Class
    Public Class ErrorMessage
    End Class

    Friend Class ONES
        Public Class ExchangeCallbackObjct : Inherits PluginMessage
            Public Property ID As Guid
            Public Property DOCID As String
            Public Property Data
        End Class
    End Class
End Namespace
