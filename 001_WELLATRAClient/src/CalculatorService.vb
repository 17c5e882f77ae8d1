' Hosts a local SOAP service over HTTP on the loopback address and passes its two operations on to
' the remote web service through plugInCall. Create builds the single shared ServiceHost after
' tearing down any earlier one through StopService. Each operation splits its text argument on
' "#%" and authorises the caller by matching the first part against the SecretKey of an entry in
' OneSDataBases. It then wraps a client description and a plugin request as JSON, encrypts each
' with EncodeData, and returns the remote reply as it comes back. Failures come back as small XML
' strings with a numeric code rather than as faults.
Imports System.ServiceModel
Imports System.ServiceModel.Channels
Imports System.ServiceModel.Description
Imports System.Text.RegularExpressions

Public Class WELLATRAConnectLocalService

End Class

Public Class CalculatorService
    Implements ICalculator
    ''' <summary>
    ''' One host exists per process: Create replaces it and StopService clears it.
    ''' </summary>
    Private Shared WithEvents serviceHost As ServiceHost
    ''' <summary>
    ''' Запускает веб-сервис обмена с 1С
    ''' </summary>
    Public Shared Sub Create()
        ' Closing the previous host first frees the HTTP address; a second host opening on the
        ' same URL would otherwise fail.
        StopService()
        Dim baseAddress As New Uri("http://127.0.0.1:8001/uesamples/service")
        ' Create the ServiceHost.
        Dim address As String = "net.pipe://localhost/uesamples/calc"
        ' The HTTP address below replaces the named-pipe one, so the only endpoint added is the
        ' BasicHttpBinding one.
        address = "http://127.0.0.1:8001/uesamples/calc"

        serviceHost = New ServiceHost(GetType(CalculatorService))

        '================ HTTP END POINT
        Dim httpBinding As New BasicHttpBinding
        ' Exact matching ties the listener to the host name written in the address, 127.0.0.1.
        httpBinding.HostNameComparisonMode = HostNameComparisonMode.Exact
        ' 65536 * 100 is 6,553,600 bytes, and the L suffix keeps the product a Long; larger
        ' requests are rejected before reaching GetBills or GetDT.
        httpBinding.MaxReceivedMessageSize = 65536 * 100L
        httpBinding.ReaderQuotas.MaxStringContentLength = 5000000
        serviceHost.AddServiceEndpoint(GetType(ICalculator), httpBinding, address)
        ' NOTE: uri можно указывать на разные item 1С
        '================ MEX END POINT
        Dim MetaDataBehavior As New ServiceMetadataBehavior
        ' Metadata is served by HTTP GET at the same URL as the endpoint, so a client can fetch
        ' the service description there.
        MetaDataBehavior.HttpGetEnabled = True
        MetaDataBehavior.HttpGetUrl = New Uri("http://127.0.0.1:8001/uesamples/calc")
        serviceHost.Description.Behaviors.Add(MetaDataBehavior)

        ' If Open throws, the exception reaches the caller and the field still holds the unopened
        ' host until the next StopService.
        serviceHost.Open()
    End Sub
    ''' <summary>
    ''' Останавливает веб-сервис
    ''' </summary>
    Public Shared Sub StopService()
        ' Only an opened host is closed; in any other state the reference is just dropped, and the
        ' field is reset so a repeated call does nothing.
        If Not serviceHost Is Nothing Then
            If serviceHost.State = CommunicationState.Opened Then
                serviceHost.Close()
            End If
            serviceHost = Nothing
        End If
    End Sub
    Private Shared Sub SnippetReceiveSynchronously()
        Dim binding = New NetNamedPipeBinding()
        Dim runtimePreferences = binding.GetProperty(Of IBindingRuntimePreferences)(New BindingParameterCollection())
        Dim receiveSynchronously = runtimePreferences.ReceiveSynchronously
    End Sub

#Region "Функции взаимодействия"
    ''' <summary>
    ''' Запрашивает у сервера счета для 1С через плагин
    ''' </summary>
    Public Function GetBills(ByVal data As String) As String Implements ICalculator.GetBills
        ' Every exception, including unparsable dates and connection errors, is logged and
        ' returned as error code 99.
        Try
            SL.SharedObject.Load()
            ' Parts by position: 0 secret key, 1 INN, 2 database id, 3 last receive date, 4
            ' receive-to date. For example, "k#%7701#%5" gives three parts, so INNs = {"7701"},
            ' DatabaseID = "5", and both dates keep their defaults.
            Dim parsedString As String() = Regex.Split(data, "#%")

            If parsedString.Count > 0 Then
                ' The first configured entry whose SecretKey equals part 0 authorises the call; if
                ' none matches, error 01 is returned and nothing is sent.
                Dim dbs = SL.SharedObject.AppConfig.OneSDataBases.Where(Function(_e) _e.SecretKey = parsedString(0))
                Dim m_Db = dbs.Select(Function(_e) _e).FirstOrDefault
                If m_Db Is Nothing Then
                    Return <data><Error><Code>01</Code><Msg>Ошибка авторизации 1C  в WELLATRA клиенте</Msg></Error></data>.ToString
                End If
                ' Using disposes the client after the reply from plugInCall has been taken as the
                ' return value.
                Using srvClient As wellaTraWebService.WebServiceClient = API.apiiBOWebService.getConnection(Nothing)
                    Dim clientInfo As New wellaTraWebService.ClientInfoItem
                    clientInfo.Id = SL.SharedObject.AppConfig.License.PCGuid
                    ' A third part overrides the database id; otherwise the id of the matched
                    ' entry is sent.
                    If parsedString.Count > 2 Then
                        clientInfo.DatabaseID = parsedString(2)
                    Else
                        clientInfo.DatabaseID = m_Db.Id.ToString
                    End If
                    clientInfo.Application = Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

                    Dim ClientData As New wellaTraWebService.AutomationsMakeServicesOnDeclarationRiseClientData
                    If parsedString.Count > 1 Then
                        ClientData.INNs = New String() {parsedString(1)}
                    End If
                    If parsedString.Count > 3 Then
                        ' DateTime.Parse reads the text in the current culture; unset dates stay
                        ' Date.MinValue and are still serialized.
                        ClientData.LastReciveDate = DateTime.Parse(parsedString(3))
                    End If
                    If parsedString.Count > 4 Then
                        ClientData.ReciveToDate = DateTime.Parse(parsedString(4))
                    End If

                    Dim plRequest As New wellaTraWebService.PluginRequestsItem()
                    plRequest.data = Newtonsoft.Json.JsonConvert.SerializeObject(ClientData)
                    plRequest.pluginID = "1001"
                    ' Each JSON payload is encrypted separately with its own random key part, and
                    ' the first argument is passed as an empty string.
                    Return srvClient.plugInCall("", EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(clientInfo)), EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(plRequest)))
                End Using
            Else
                Return <data><error><code>98</code><msg>Ошибка обработки параметров для получения данных</msg></error></data>.ToString
            End If
        Catch c As Exception
            API.appsWebApi.TraceErrorDirectly(c, "")
            Return <data><error><code>99</code><msg>Ошибка на стороне службы WELLATRA клиента</msg></error></data>.ToString
        End Try
    End Function
    ''' <summary>
    ''' Запрашивает у сервера список ДТ за период для 1С
    ''' </summary>
    Public Function GetDT(ByVal data As String) As String Implements ICalculator.GetDT
        Try
            SL.SharedObject.Load()
            Dim parsedString As String() = Regex.Split(data, "#%")

            If parsedString.Count > 0 Then
                Dim dbs = SL.SharedObject.AppConfig.OneSDataBases.Where(Function(_e) _e.SecretKey = parsedString(0))
                Dim m_Db = dbs.Select(Function(_e) _e).FirstOrDefault
                If m_Db Is Nothing Then
                    Return <data><Error><Code>01</Code><Msg>Ошибка авторизации 1C  в WELLATRA клиенте</Msg></Error></data>.ToString
                End If
                Using srvClient As wellaTraWebService.WebServiceClient = API.apiiBOWebService.getConnection(Nothing)
                    Dim clientInfo As New wellaTraWebService.ClientInfoItem
                    clientInfo.Id = SL.SharedObject.AppConfig.License.PCGuid
                    ' Unlike GetBills, the database id here always comes from the matched entry.
                    clientInfo.DatabaseID = m_Db.Id.ToString
                    clientInfo.Application = Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
                    Dim plmsg As New Services.ExchangeTypes.ExchangeMessages.OneS.DTListRequest
                    plmsg.msgType = "DTRequest"
                    ' Parts 2 and 3 are the period bounds and part 1 is not read. With only
                    ' "k#%x#%<date>", Start is parsed from part 2 and End falls back to Now, which
                    ' CStr turns into current-culture text and Parse reads back, dropping
                    ' fractions of a second.
                    plmsg.Start = DateTime.Parse(CStr(GetParam(parsedString, 2, Now)))
                    plmsg.End = DateTime.Parse(CStr(GetParam(parsedString, 3, Now)))

                    Dim plRequest As New wellaTraWebService.PluginRequestsItem()
                    plRequest.data = Newtonsoft.Json.JsonConvert.SerializeObject(plmsg)
                    plRequest.pluginID = "1001"
                    Return srvClient.plugInCall("", EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(clientInfo)), EncodeData(Newtonsoft.Json.JsonConvert.SerializeObject(plRequest)))
                End Using
            Else
                Return <data><error><code>98</code><msg>Ошибка обработки параметров для получения данных</msg></error></data>.ToString
            End If
        Catch c As Exception
            API.appsWebApi.TraceErrorDirectly(c, "")
            Return <data><error><code>99</code><msg>Ошибка на стороне службы WELLATRA клиента</msg></error></data>.ToString
        End Try
    End Function

    ''' <summary>
    ''' Returns the element at index when the array is long enough, else the default, which is
    ''' Nothing when none is passed.
    ''' </summary>
    Private Function GetParam(ByVal param As Array, ByVal index As Integer, Optional ByVal [default] As Object = Nothing) As Object
        If param.Length > index Then
            Return param(index)
        Else
            Return [default]
        End If
    End Function

    ''' <summary>
    ''' The key is GetTimeStamp, then the random string from CreateRandomPassword, then a fixed
    ''' suffix. Only the random string is appended after the ciphertext; the timestamp and the
    ''' suffix are not sent.
    ''' </summary>
    Private Shared Function EncodeData(ByVal _data As String) As String
        Dim encDecUtf8 As New CryptoLibrary.SimplyCryptAES()
        Dim EncryptionKey As String = CryptoLibrary.SimplyCryptAES.CreateRandomPassword(4, "", "!@$?_-")
        Dim _encrypt As String = encDecUtf8.Encrypt(_data, CryptoLibrary.SimplyCryptAES.GetTimeStamp() & EncryptionKey & "<KEY_SUFFIX_PLACEHOLDER>")
        Return _encrypt & EncryptionKey
    End Function
#End Region
End Class
