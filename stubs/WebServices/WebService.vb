' Stand-in for the wellaTra web service (the project's contract IWebService, at
' /Services/WebService.svc): records what it receives, hands out the requests queued for each
' client and answers from the files of its folder (see Store.vb).

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple, AddressFilterMode:=AddressFilterMode.Any)>
Public Class WebService
    Implements IWebService

    Private ReadOnly _store As Store

    Public Sub New(store As Store)
        _store = store
    End Sub

    Public Function GetContracts(_message As String) As Dictionary(Of Object, Object) Implements IWebService.GetContracts
        _store.Record("GetContracts", "_message", _message)
        Dim d = _store.ReadData(Of Dictionary(Of String, String))("GetContracts")
        If d Is Nothing Then Return Nothing
        Return d.ToDictionary(Function(kv) CObj(kv.Key), Function(kv) CObj(kv.Value))
    End Function

    Public Sub LoadData(_message As Stream) Implements IWebService.LoadData
        Dim name = Path.Combine("records", Date.Now.ToString("yyyyMMdd-HHmmss-fff") & "-" & _store.NextSeq() & "-LoadData.bin")
        Using ms As New MemoryStream
            _message.CopyTo(ms)
            File.WriteAllBytes(Path.Combine(_store.Root, name), ms.ToArray())
        End Using
    End Sub

    Public Sub LoadEdDoc(_di As String, _mt As String, _message As String) Implements IWebService.LoadEdDoc
        _store.Record("LoadEdDoc", "_di", _di, "_mt", _mt, "_message", _message)
    End Sub

    Public Function LD(_message As String) As Boolean Implements IWebService.LD
        _store.Record("LD", "_message", _message)
        Return True
    End Function

    Public Function LDG(_mk As String, _mt As String, _sk As String) As Object Implements IWebService.LDG
        _store.Record("LDG", "_mk", _mk, "_mt", _mt, "_sk", _sk)
        Return True
    End Function

    Public Function SVHLoadA(_mk As String, _mt As String, _sk As String) As Boolean Implements IWebService.SVHLoadA
        _store.Record("SVHLoadA", "_mk", _mk, "_mt", _mt, "_sk", _sk)
        Return True
    End Function

    Public Function SVHLoadB(_mk As String, _mt As String, _sk As String) As Boolean Implements IWebService.SVHLoadB
        _store.Record("SVHLoadB", "_mk", _mk, "_mt", _mt, "_sk", _sk)
        Return True
    End Function

    Public Function SVHLoadC(_mk As String, _mt As String, _sk As String) As Boolean Implements IWebService.SVHLoadC
        _store.Record("SVHLoadC", "_mk", _mk, "_mt", _mt, "_sk", _sk)
        Return True
    End Function

    Public Function SVHLoadD(_mk As String, _mt As String, _sk As String) As Boolean Implements IWebService.SVHLoadD
        _store.Record("SVHLoadD", "_mk", _mk, "_mt", _mt, "_sk", _sk)
        Return True
    End Function

    Public Function SVHGetServerValues(_mk As String, _mt As String, _sk As String) As SVHServerValues Implements IWebService.SVHGetServerValues
        _store.Record("SVHGetServerValues", "_mk", _mk, "_mt", _mt, "_sk", _sk)
        Return _store.ReadData(Of SVHServerValues)("SVHGetServerValues")
    End Function

    Public Function GetEDCodes(_mk As String, _sk As String) As GetEDCodesList Implements IWebService.GetEDCodes
        _store.Record("GetEDCodes", "_mk", _mk, "_sk", _sk)
        Return _store.ReadData(Of GetEDCodesList)("GetEDCodes")
    End Function

    Public Function GetEDAttachementDocsCodes(_mk As String, _sk As String) As GetEDAttachementDocsCodesResult Implements IWebService.GetEDAttachementDocsCodes
        _store.Record("GetEDAttachementDocsCodes", "_mk", _mk, "_sk", _sk)
        Return _store.ReadData(Of GetEDAttachementDocsCodesResult)("GetEDAttachementDocsCodes")
    End Function

    Public Function GetSettings(_message As String) As String Implements IWebService.GetSettings
        _store.Record("GetSettings", "_message", _message)
        Return _store.ReadFile("data", "GetSettings.json")
    End Function

    Public Function GetServerRequests(_di As String, _mt As String, _message As String) As List(Of ServerRequestsItem) Implements IWebService.GetServerRequests
        Dim client = Store.ClientOf(_store.Record("GetServerRequests", "_di", _di, "_mt", _mt, "_message", _message))
        If client Is Nothing Then Return New List(Of ServerRequestsItem)
        Return _store.TakeRequests(client.Id.ToString())
    End Function

    ''' <summary>
    ''' Keeps the result under results/&lt;client&gt;/ by request id and status: the decoded
    ''' ServerRequestsItem among the arguments names both, and the file holds every argument.
    ''' </summary>
    Public Sub SetServerRequestsResult(_di As String, _mt As String, _message As String) Implements IWebService.SetServerRequestsResult
        Dim values = _store.Record("SetServerRequestsResult", "_di", _di, "_mt", _mt, "_message", _message)
        Dim client = Store.ClientOf(values)
        Dim item = Store.ObjectOf(Of ServerRequestsItem)(values.Values, "status")
        Dim name = If(item Is Nothing, _store.NextSeq() & ".unknown", item.id.ToString() & "." & item.status.ToString())
        _store.Save(Path.Combine("results", If(client Is Nothing, "unknown", client.Id.ToString()), name & ".json"), JsonConvert.SerializeObject(values, Formatting.Indented))
    End Sub

    ''' <summary>
    ''' Answers from answers/&lt;msgType&gt;.xml when the folder holds one for the request's
    ''' message type, else with a &lt;data&gt; XML of what it decoded: plugin, client and request.
    ''' </summary>
    Public Function plugInCall(_di As String, _mt As String, _message As String) As String Implements IWebService.plugInCall
        Dim values = _store.Record("plugInCall", "_di", _di, "_mt", _mt, "_message", _message)
        Dim request = Store.ObjectOf(Of PluginRequestsItem)(values.Values, "pluginID")
        If request Is Nothing Then Throw New FaultException("plugInCall: no plugin request could be decoded")
        Dim msgType As String = Nothing
        Try
            msgType = CStr(JObject.Parse(request.data)("msgType"))
        Catch ex As Exception
        End Try
        If Not String.IsNullOrEmpty(msgType) Then
            Dim answer = _store.ReadFile("answers", msgType & ".xml")
            If answer IsNot Nothing Then Return answer
        End If
        Dim result As New XElement("data", New XElement("pluginID", request.pluginID))
        If msgType IsNot Nothing Then result.Add(New XElement("msgType", msgType))
        Dim client = values.Values.FirstOrDefault(Function(v) Store.ObjectOf(Of ClientInfoItem)({v}, "Id") IsNot Nothing)
        If client IsNot Nothing Then result.Add(AsXml("client", client))
        result.Add(AsXml("request", request.data))
        Return result.ToString()
    End Function

    Public Sub ClientStatus(_mk As String, _mt As String, _sk As String) Implements IWebService.ClientStatus
        _store.Record("ClientStatus", "_mk", _mk, "_mt", _mt, "_sk", _sk)
    End Sub

    Public Sub SendMessage(_di As String, _mt As String, _message As String) Implements IWebService.SendMessage
        _store.Record("SendMessage", "_di", _di, "_mt", _mt, "_message", _message)
    End Sub

    ''' <summary>A JSON object as XML elements under the given name, other text as the element's value.</summary>
    Private Shared Function AsXml(name As String, json As String) As XElement
        Try
            Return JsonConvert.DeserializeXNode(json, name).Root
        Catch ex As Exception
            Return New XElement(name, json)
        End Try
    End Function
End Class
