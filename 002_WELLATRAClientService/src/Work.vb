''' <summary>
''' The service's work (issue 6 writes it): only the members its callers name, so that the service
''' builds; each throws until then.
''' </summary>
Public Class Work
    Public Shared Function TestPCGUID() As Boolean
        Throw New NotImplementedException("Work.TestPCGUID")
    End Function
    Public Shared Sub DoWorkSincTime(ByRef _SEND As Boolean, ByRef lError As String)
        Throw New NotImplementedException("Work.DoWorkSincTime")
    End Sub
    Public Shared Sub DoWorkServerRequest(ByRef _SEND As Boolean)
        Throw New NotImplementedException("Work.DoWorkServerRequest")
    End Sub
    Public Shared Sub DoWorkImportFromWELLATRA(ByRef _SEND As Boolean)
        Throw New NotImplementedException("Work.DoWorkImportFromWELLATRA")
    End Sub
    Public Shared Sub DoWork()
        Throw New NotImplementedException("Work.DoWork")
    End Sub
    Public Shared Function DoWorkClearIndex() As Integer
        Throw New NotImplementedException("Work.DoWorkClearIndex")
    End Function
    Public Shared Function ProcessAltaImportDatabase(ByVal client As wellaTraWebService.WebServiceClient, ByVal trace As String) As String
        Throw New NotImplementedException("Work.ProcessAltaImportDatabase")
    End Function
End Class
