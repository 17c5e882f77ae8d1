' The other operations of the contract (the library's IWebService) that this proxy is built on;
' plugInCall is in Reference.vb. Each forwards to the channel.
Namespace wellaTraWebService

    Partial Public Class WebServiceClient

        Public Function GetContracts(ByVal _message As String) As System.Collections.Generic.Dictionary(Of Object, Object) Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.GetContracts
            Return MyBase.Channel.GetContracts(_message)
        End Function

        Public Sub LoadData(ByVal _message As System.IO.Stream) Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.LoadData
            MyBase.Channel.LoadData(_message)
        End Sub

        Public Sub LoadEdDoc(ByVal _di As String, ByVal _mt As String, ByVal _message As String) Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.LoadEdDoc
            MyBase.Channel.LoadEdDoc(_di, _mt, _message)
        End Sub

        Public Function LD(ByVal _message As String) As Boolean Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.LD
            Return MyBase.Channel.LD(_message)
        End Function

        Public Function LDG(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Object Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.LDG
            Return MyBase.Channel.LDG(_mk, _mt, _sk)
        End Function

        Public Function SVHLoadA(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.SVHLoadA
            Return MyBase.Channel.SVHLoadA(_mk, _mt, _sk)
        End Function

        Public Function SVHLoadB(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.SVHLoadB
            Return MyBase.Channel.SVHLoadB(_mk, _mt, _sk)
        End Function

        Public Function SVHLoadC(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.SVHLoadC
            Return MyBase.Channel.SVHLoadC(_mk, _mt, _sk)
        End Function

        Public Function SVHLoadD(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.SVHLoadD
            Return MyBase.Channel.SVHLoadD(_mk, _mt, _sk)
        End Function

        Public Function SVHGetServerValues(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As WELLATRA.Client.SL.wellaTraWebService.SVHServerValues Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.SVHGetServerValues
            Return MyBase.Channel.SVHGetServerValues(_mk, _mt, _sk)
        End Function

        Public Function GetEDCodes(ByVal _mk As String, ByVal _sk As String) As WELLATRA.Client.SL.wellaTraWebService.GetEDCodesList Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.GetEDCodes
            Return MyBase.Channel.GetEDCodes(_mk, _sk)
        End Function

        Public Function GetEDAttachementDocsCodes(ByVal _mk As String, ByVal _sk As String) As WELLATRA.Client.SL.wellaTraWebService.GetEDAttachementDocsCodesResult Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.GetEDAttachementDocsCodes
            Return MyBase.Channel.GetEDAttachementDocsCodes(_mk, _sk)
        End Function

        Public Function GetSettings(ByVal _message As String) As String Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.GetSettings
            Return MyBase.Channel.GetSettings(_message)
        End Function

        Public Function GetServerRequests(ByVal _di As String, ByVal _mt As String, ByVal _message As String) As System.Collections.Generic.List(Of WELLATRA.Client.SL.wellaTraWebService.ServerRequestsItem) Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.GetServerRequests
            Return MyBase.Channel.GetServerRequests(_di, _mt, _message)
        End Function

        Public Sub SetServerRequestsResult(ByVal _di As String, ByVal _mt As String, ByVal _message As String) Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.SetServerRequestsResult
            MyBase.Channel.SetServerRequestsResult(_di, _mt, _message)
        End Sub

        Public Sub ClientStatus(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.ClientStatus
            MyBase.Channel.ClientStatus(_mk, _mt, _sk)
        End Sub

        Public Sub SendMessage(ByVal _di As String, ByVal _mt As String, ByVal _message As String) Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.SendMessage
            MyBase.Channel.SendMessage(_di, _mt, _message)
        End Sub

    End Class
End Namespace
