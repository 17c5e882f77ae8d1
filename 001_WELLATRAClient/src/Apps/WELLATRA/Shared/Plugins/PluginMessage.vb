' Plugin message types carry a msgType string and an error object; ExchangeCallbackObjct, nested
' in ONES, adds ID, DOCID and Data.
Namespace Apps.WELLATRA.Shared.Plugins

Public Class PluginMessage
    Public Property msgType As String = ""
    Public Property ErrorMsg As Object
End Class
Public Class ErrorMessage
End Class
Friend Class ONES
Public Class ExchangeCallbackObjct
    Inherits PluginMessage
    Public Property ID As Guid
    Public Property DOCID As String
    Public Property Data As Object
End Class

End Class
End Namespace
