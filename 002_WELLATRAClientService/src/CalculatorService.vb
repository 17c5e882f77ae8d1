' Hosts a local HTTP SOAP endpoint for the ICalculator contract and turns each incoming call into
' a request to the remote plugin web service. Create builds and opens the shared ServiceHost, and
' StopService closes it. Each operation reloads SharedObject, splits its input on separators and
' finds the 1C database configuration whose SecretKey equals the first field. It then fills a
' ClientInfoItem and sends a JSON PluginRequestsItem for plugin 1002 through plugInCall, passing
' both JSON arguments through EncodeData. Failures come back as XML data/error with code 01 for an
' unknown key, 98 for unusable input and 99 for any exception.
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports WELLATRA.Client.SL
Imports WELLATRA.Client.Service.API
Imports WELLATRA.Client.Service.wellaTraWebService
Imports System.ServiceModel.Channels
Imports WELLATRA.Client.SL.Data.Config

Public Class CalculatorService
    Implements ICalculator
    ''' <summary>
    ''' Shared across all instances, so there is one host per process; Create replaces it and
    ''' StopService clears it.
    ''' </summary>
    Private Shared WithEvents serviceHost As ServiceHost

    Public Shared Sub Create()
        ' Closing any previous host first lets Create be called again without leaving the old
        ' listener bound to port 8001.
        StopService()
        Dim baseAddress As New Uri("http://127.0.0.1:8001/uesamples/service")

        Dim URLForService = "net.pipe://localhost/uesamples/calc"
        ' Only this HTTP address reaches AddServiceEndpoint; the named-pipe address assigned just
        ' above is replaced before use.
        URLForService = "http://127.0.0.1:8001/uesamples/calc"

        serviceHost = New ServiceHost(GetType(CalculatorService))


        '---<Add http endpoint>----
        Dim basicHttpBinding1 As New BasicHttpBinding()
        ' With Exact matching, requests must name the host as it is written in the endpoint URI,
        ' here 127.0.0.1.
        basicHttpBinding1.HostNameComparisonMode = HostNameComparisonMode.Exact
        ' 6553600 bytes is 6.25 MiB (6553600 / 1048576), well above the binding's default of 65536
        ' bytes, so large requests and replies fit in one message.
        basicHttpBinding1.MaxReceivedMessageSize = 6553600
        ' This limit is separate from the message size: a single string element may hold up to
        ' 5,000,000 characters before the reader quota rejects it.
        basicHttpBinding1.ReaderQuotas.MaxStringContentLength = 5000000
        serviceHost.AddServiceEndpoint(GetType(ICalculator), basicHttpBinding1, URLForService)

        '---<Set the service behavior>----
        Dim smb As New ServiceMetadataBehavior()
        ' Publishes the service description for HTTP GET at the same address as the endpoint.
        smb.HttpGetEnabled = True
        smb.HttpGetUrl = New Uri("http://127.0.0.1:8001/uesamples/calc")
        serviceHost.Description.Behaviors.Add(smb)

        ' If the port is already taken, Open throws and the method exits with serviceHost assigned
        ' but not opened; StopService then drops it without closing.
        serviceHost.Open()
        ' Mono's ServiceHost.Open leaves an ambient transaction on the calling thread (the worker),
        ' which every later SqlConnection.Open of the work loop would then try to enlist in.
        System.Transactions.Transaction.Current = Nothing

    End Sub

    Public Shared Sub StopService()
        ' Only an opened host is closed; a host in any other state is dropped without Close, and
        ' the field is cleared either way.
        If Not serviceHost Is Nothing Then
            If serviceHost.State = CommunicationState.Opened Then

                serviceHost.Close()
            End If
            serviceHost = Nothing
        End If

    End Sub

    Private Shared Sub SnippetReceiveSynchronously()
        Dim binding As New NetNamedPipeBinding()
        Dim prefs As IBindingRuntimePreferences = binding.GetProperty(Of IBindingRuntimePreferences)(New BindingParameterCollection())

        Dim isReceiveSynchronously As Boolean = prefs.ReceiveSynchronously
    End Sub

    ''' <summary>
    ''' Expects "key#%x#%start#%end", and field 1 is not read. For example, "K#%x#%a#%b" splits into
    ''' {"K","x","a","b"}, so Start is parsed from "a" and End from "b".
    ''' </summary>
    Public Overloads Function GetDT(ByVal [data] As String) As String Implements ICalculator.GetDT
        Try
            ' Runs on every call, before AppConfig's database list is read.
            SharedObject.Load()
            ' Input is "#%"-separated: key, then the period's start and end in fields 2 and 3.
            Dim cs = System.Text.RegularExpressions.Regex.Split([data], "#%")
            If cs.Count > 0 Then
                Dim OneSDatabaseConfig As OneSDatabaseConfig = SharedObject.AppConfig.OneSDataBases _
                    .Where(Function(_e) _e.SecretKey = cs(0)) _
                    .FirstOrDefault()
                ' An unknown key returns code 01 before any connection to the web service is
                ' opened.
                If OneSDatabaseConfig Is Nothing Then
                    Dim result As New XElement("data")
                    Dim error_ = New XElement("error")
                    error_.Add(New XElement("code", "01"))
                    error_.Add(New XElement("msg", "Ошибка авторизации 1C  в WELLATRA клиенте"))
                    result.Add(error_)
                    Return result.ToString
                End If

                ' A new connection is made for each call, and Using disposes it on the Return
                ' inside the block as well.
                Using client = apiiBOWebService.getConnection(Nothing)
                    Dim ClientInfoItem = New ClientInfoItem With {.Id = SharedObject.AppConfig.License.PCGuid}
                    ClientInfoItem.DatabaseID = OneSDatabaseConfig.Id.ToString()
                    ClientInfoItem.Application = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

                    Dim rec As New Services.ExchangeTypes.ExchangeMessages.OneS.DTListRequest
                    rec.msgType = "DTRequest"
                    ' A missing field falls back to Now, which CStr turns into text and Date.Parse
                    ' reads back. With input "K#%x", Start and End both become the current moment
                    ' without fractional seconds. Malformed date text throws and ends in code 99.
                    rec.Start = Date.Parse(CStr([GetParam](cs, 2, Now)))
                    rec.End = Date.Parse(CStr([GetParam](cs, 3, Now)))

                    Dim request As New PluginRequestsItem
                    request.data = Newtonsoft.Json.JsonConvert.SerializeObject(rec)
                    request.pluginID = "1002"
                    ' The reply from plugInCall is returned to the caller unchanged.
                    ' ClientInfoItem and the request are each serialized to JSON and encrypted by
                    ' EncodeData before sending.
                    Return client.plugInCall("", EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(ClientInfoItem)), EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(request)))
                End Using
            End If
            Dim d As New XElement("data")
            Dim error2 = New XElement("error")
            error2.Add(New XElement("code", "98"))
            error2.Add(New XElement("msg", "Ошибка обработки параметров для получения данных"))
            d.Add(error2)
            Return d.ToString
        Catch ex As Exception
            ' Any failure is logged and reported as code 99 instead of reaching the WCF caller.
            ' This includes null input to Regex.Split, unreadable dates and web service errors.
            appsWebApi.TraceErrorDirectly(ex, "")
            Dim result As New XElement("data")
            Dim error_ = New XElement("error")
            error_.Add(New XElement("code", "99"))
            error_.Add(New XElement("msg", "Ошибка на стороне службы WELLATRA клиента"))
            result.Add(error_)
            Return result.ToString
        End Try

    End Function


    ''' <summary>
    ''' Fields are key#%INN#%databaseId#%lastReceive#%receiveTo. Each field after the key is
    ''' optional, and a missing one leaves its property unset instead of defaulting.
    ''' </summary>
    Public Function GetBills([data] As String) As String Implements ICalculator.GetBills
        Try
            SharedObject.Load()
            Dim cs = System.Text.RegularExpressions.Regex.Split([data], "#%")
            If cs.Count > 0 Then
                Dim OneSDatabaseConfig As OneSDatabaseConfig = SharedObject.AppConfig.OneSDataBases _
                    .Where(Function(_e) _e.SecretKey = cs(0)) _
                    .FirstOrDefault()
                If OneSDatabaseConfig Is Nothing Then
                    Dim result As New XElement("data")
                    Dim error_ = New XElement("error")
                    error_.Add(New XElement("code", "01"))
                    error_.Add(New XElement("msg", "Ошибка авторизации 1C  в WELLATRA клиенте"))
                    result.Add(error_)
                    Return result.ToString
                End If


                Using client = apiiBOWebService.getConnection(Nothing)
                    Dim ClientInfoItem = New ClientInfoItem With {.Id = SharedObject.AppConfig.License.PCGuid}
                    ' A third field overrides the configured database Id, for example "K#%inn#%77"
                    ' sends DatabaseID "77" while the key still selects the configuration.
                    If cs.Count() > 2 Then
                        ClientInfoItem.DatabaseID = [cs](2)
                    Else
                        ClientInfoItem.DatabaseID = OneSDatabaseConfig.Id.ToString()
                    End If
                    ClientInfoItem.Application = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

                    Dim rec As New AutomationsMakeServicesOnDeclarationRiseClientData
                    If [cs].Count() > 1 Then
                        ' The single INN in field 1 becomes a one-element list.
                        rec.INNs = New List(Of String) From {[cs](1)}
                    End If
                    If cs.Count() > 3 Then
                        ' Date.Parse throws on text it cannot read, which leads to code 99; an
                        ' absent field leaves the date at its default.
                        rec.LastReciveDate = Date.Parse([cs](3))
                    End If
                    If cs.Count() > 4 Then
                        rec.ReciveToDate = Date.Parse([cs](4))
                    End If

                    Dim request As New PluginRequestsItem
                    request.data = Newtonsoft.Json.JsonConvert.SerializeObject(rec)
                    request.pluginID = "1002"

                    Return client.plugInCall("", EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(ClientInfoItem)), EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(request)))
                End Using


            End If
            Dim d As New XElement("data")
            Dim error2 = New XElement("error")
            error2.Add(New XElement("code", "98"))
            error2.Add(New XElement("msg", "Ошибка обработки параметров для получения данных"))
            d.Add(error2)
            Return d.ToString
        Catch ex As Exception
            appsWebApi.TraceErrorDirectly(ex, "")
            Dim result As New XElement("data")
            Dim error_ = New XElement("error")
            error_.Add(New XElement("code", "99"))
            error_.Add(New XElement("msg", "Ошибка на стороне службы WELLATRA клиента"))
            result.Add(error_)
            Return result.ToString
        End Try

    End Function

    ''' <summary>
    ''' Input is "action%!%params", where params is itself "#%"-separated. For example,
    ''' "getdtlist%!%K#%c|conf|ver|mod#%77#%s#%e" gives action "getdtlist", key "K" and DatabaseID
    ''' "77", and dispatches to DTList.
    ''' </summary>
    Public Function DoFunction(ByVal [data] As String) As String Implements ICalculator.DoFunction
        Try
            SharedObject.Load()
            Dim cs() = System.Text.RegularExpressions.Regex.Split([data], "%!%")
            If cs.Count > 0 Then
                ' Without a "%!%" segment, GetParam yields its default empty text, so pars has a
                ' single element and only the key lookup decides the outcome.
                Dim pars() = System.Text.RegularExpressions.Regex.Split(CStr(GetParam(cs, 1, "")), "#%")
                If pars.Count > 0 Then
                    Dim OneSDatabaseConfig As OneSDatabaseConfig = SharedObject.AppConfig.OneSDataBases _
                       .Where(Function(_e) _e.SecretKey = pars(0)) _
                       .FirstOrDefault()
                    If OneSDatabaseConfig Is Nothing Then
                        Dim result As New XElement("data")
                        Dim error_ = New XElement("error")
                        error_.Add(New XElement("code", "01"))
                        error_.Add(New XElement("msg", "Ошибка авторизации 1C  в WELLATRA клиенте"))
                        result.Add(error_)
                        Return result.ToString
                    End If
                    Dim ClientInfoItem = New ClientInfoItem With {.Id = SharedObject.AppConfig.License.PCGuid}
                    ' Field 2 of pars overrides the configured database Id, as in GetBills;
                    ' without it, the matched configuration's Id is used.
                    ClientInfoItem.DatabaseID = CStr([GetParam](pars, 2, OneSDatabaseConfig.Id.ToString()))
                    ClientInfoItem.Application = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

                    ' An action text with no matching Case falls through to the code 98 reply
                    ' below.
                    Select Case cs(0)
                        Case "ExchangeCallback_Bill"
                            Return ExchangeCallback_Bill(pars, ClientInfoItem)
                        Case "SenBillInfo"
                            Return SenBillInfo(pars, ClientInfoItem)
                        Case "getdtlist"
                            Return DTList(pars, ClientInfoItem)
                        Case "dtsync"
                            Return DTSync(pars, ClientInfoItem)
                        Case "dtcreatescript"
                            Return DTCreateScript(pars, ClientInfoItem)
                    End Select
                End If
            End If
            Dim d As New XElement("data")
            Dim error2 = New XElement("error")
            error2.Add(New XElement("code", "98"))
            error2.Add(New XElement("msg", "Ошибка обработки параметров для получения данных"))
            d.Add(error2)
            Return d.ToString
        Catch ex As Exception
            appsWebApi.TraceErrorDirectly(ex, "")
            Dim result As New XElement("data")
            Dim error_ = New XElement("error")
            error_.Add(New XElement("code", "99"))
            error_.Add(New XElement("msg", "Ошибка на стороне службы WELLATRA клиента"))
            result.Add(error_)
            Return result.ToString
        End Try
    End Function

    ''' <summary>
    ''' Fields 3 to 6 are copied only when all four exist (Count &gt; 6), so a partial set sends
    ''' none of them. Field 2 of the same array has already been used by DoFunction as the
    ''' DatabaseID.
    ''' </summary>
    Private Function SenBillInfo(ByVal params() As String, ClientInfoItem As ClientInfoItem) As String
        Using client = apiiBOWebService.getConnection(Nothing)
            Dim rec = New AutomationsExportImportServicesFromONESSendBillClientData
            If params.Count() > 1 Then
                rec.INNs = New List(Of String) From {[params](1)}
            End If
            rec.msgType = "SenBillInfo"

            If params.Count() > 6 Then
                rec.IDS = [params](3)
                rec.BillNumber = [params](4)
                rec.BillDate = [params](5)
                rec.DOCID = [params](6)
            End If

            Dim data = New PluginRequestsItem
            data.data = Newtonsoft.Json.JsonConvert.SerializeObject(rec)
            data.pluginID = "1002"

            Return client.plugInCall("", EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(ClientInfoItem)), EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(data)))
        End Using
    End Function

    ''' <summary>
    ''' Like SenBillInfo, but it carries only IDS from field 3 and its own msgType.
    ''' </summary>
    Private Function ExchangeCallback_Bill(ByVal params() As String, ClientInfoItem As ClientInfoItem) As String
        Using client = apiiBOWebService.getConnection(Nothing)
            Dim rec = New AutomationsExportImportServicesFromONESSendBillClientData
            If [params].Count() > 1 Then
                rec.INNs = New List(Of String) From {[params](1)}
            End If
            rec.msgType = "ExchangeCallback_Bill"
            If [params].Count() > 3 Then
                rec.IDS = [params](3)
            End If

            Dim data = New PluginRequestsItem
            data.data = Newtonsoft.Json.JsonConvert.SerializeObject(rec)
            data.pluginID = "1002"
            Return client.plugInCall("", EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(ClientInfoItem)), EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(data)))
        End Using
    End Function

    ''' <summary>
    ''' Field 1 holds the "|"-separated 1C details that SetOneSBaseParams reads. Fields 3 and 4 are
    ''' the period bounds and default to Now as in GetDT.
    ''' </summary>
    Private Function DTList(ByVal params() As String, ClientInfoItem As ClientInfoItem) As String
        Using client = apiiBOWebService.getConnection(Nothing)
            Dim rec As New Services.ExchangeTypes.ExchangeMessages.OneS.DTListRequest
            rec.msgType = "getdtlist"
            rec.Start = Date.Parse(CStr([GetParam](params, 3, Now)))
            rec.End = Date.Parse(CStr([GetParam](params, 4, Now)))
            SetOneSBaseParams(rec, [GetParam](params, 1, "").Split("|"))

            Dim data = New PluginRequestsItem
            data.data = Newtonsoft.Json.JsonConvert.SerializeObject(rec)
            data.pluginID = "1002"
            Return client.plugInCall("", EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(ClientInfoItem)), EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(data)))
        End Using

    End Function


    ''' <summary>
    ''' Ignores both arguments and runs ProcessAltaImportDatabase over a new connection, then wraps
    ''' its returned text in data/responce. An exception from it propagates to DoFunction, which
    ''' returns code 99.
    ''' </summary>
    Private Function DTSync(ByVal params() As String, ClientInfoItem As ClientInfoItem) As String
        Dim responce = "ok"
        Using client = apiiBOWebService.getConnection(Nothing)
            responce = Work.ProcessAltaImportDatabase(client, "")
        End Using
        Return "<data><responce>" & responce & "</responce></data>"
    End Function

    ''' <summary>
    ''' Sends only the 1C configuration details from field 1; no period fields are read.
    ''' </summary>
    Private Function DTCreateScript(ByVal params() As String, ClientInfoItem As ClientInfoItem) As String
        Using client = apiiBOWebService.getConnection(Nothing)
            Dim rec As New Services.ExchangeTypes.ExchangeMessages.OneS.DTCreateScript
            rec.msgType = "dtcreatescript"
            SetOneSBaseParams(rec, [GetParam](params, 1, "").Split("|"))
            Dim data = New PluginRequestsItem
            data.data = Newtonsoft.Json.JsonConvert.SerializeObject(rec)
            data.pluginID = "1002"
            Return client.plugInCall("", EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(ClientInfoItem)), EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(data)))
        End Using

    End Function

    ''' <summary>
    ''' Returns param(index) when the array is long enough, otherwise the default. For a
    ''' three-element array, index 2 gives the last element and index 3 gives the default.
    ''' </summary>
    Private Function [GetParam](param As Array, index As Integer, Optional ByVal [default] As Object = Nothing) As Object
        If param.Length > index Then
            Return param(index)
        End If
        Return [default]
    End Function

    ''' <summary>
    ''' Element 0 of the "|"-split list is skipped. Elements 1, 2 and 3 fill Configuration,
    ''' ConfigurationVersion and ModuleVersion, each defaulting to empty text; "c|conf|ver|mod"
    ''' gives conf, ver and mod.
    ''' </summary>
    Private Sub SetOneSBaseParams(ByRef item As Services.ExchangeTypes.ExchangeMessages.OneS.OneSMessageBase, ByVal OneSInfoParams As String())
        item.Configuration = [GetParam](OneSInfoParams, 1, "")
        item.ConfigurationVersion = [GetParam](OneSInfoParams, 2, "")
        item.ModuleVersion = [GetParam](OneSInfoParams, 3, "")
    End Sub

    ''' <summary>
    ''' Encrypts with a key built from the current timestamp, a new 4-character random password and
    ''' the fixed key. The password is then appended in clear so that DeEncodeData can rebuild the
    ''' same key from the message.
    ''' </summary>
    Friend Shared Function EncodeData(ByVal _data As String) As String
        Dim ss As New CryptoLibrary.SimplyCryptAES()
        Dim ps = CryptoLibrary.SimplyCryptAES.CreateRandomPassword(4, "", "!@$?_-")
        Return ss.Encrypt(_data, CryptoLibrary.SimplyCryptAES.GetTimeStamp + ps + "YOUR_SHARED_KEY") + ps
    End Function

    ''' <summary>
    ''' Treats the last 4 characters as the password and the rest as ciphertext. Because _data is
    ''' ByRef and is shortened before decryption, the caller's string has lost those 4 characters
    ''' even when decoding fails.
    ''' </summary>
    Private Shared Function DeEncodeData(ByRef _data As String, Optional ByVal _k As String = "YOUR_SHARED_KEY") As String
        Dim ps = Right(_data, 4)
        ' Input shorter than 4 characters makes Left throw here, outside the Try, so that error
        ' reaches the caller instead of the decoding message.
        _data = Left(_data, _data.Length - 4)
        Try
            _data = (New CryptoLibrary.SimplyCryptAES()).Decrypt(_data, CryptoLibrary.SimplyCryptAES.GetTimeStamp + ps + _k)
        Catch ex As Exception
            ' After decryption with the current timestamp fails, at most one neighbouring
            ' timestamp is tried. At minute 5 this is GetTimeStampPrev, at minute 45
            ' GetTimeStampNext, and at minute 20 there is no retry.
            If Now.ToUniversalTime.Minute < 10 Then
                Try
                    _data = (New CryptoLibrary.SimplyCryptAES()).Decrypt(_data, CryptoLibrary.SimplyCryptAES.GetTimeStampPrev + ps + _k)
                Catch exh As Exception
                    Throw New System.Exception("Ошибка декодирования сообщения")
                End Try
            ElseIf Now.ToUniversalTime.Minute > 40 Then
                Try
                    _data = (New CryptoLibrary.SimplyCryptAES()).Decrypt(_data, CryptoLibrary.SimplyCryptAES.GetTimeStampNext + ps + _k)
                Catch exh As Exception
                    Throw New System.Exception("Ошибка декодирования сообщения")
                End Try
            Else
                Throw New System.Exception("Ошибка декодирования сообщения")
            End If
        End Try
        Return _data
    End Function

End Class
