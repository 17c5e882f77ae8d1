Imports Newtonsoft.Json
Imports WELLATRA.Client.SL
Imports WELLATRA.Client.SL.Data.Config
Imports WELLATRA.Client.SL.wellaTraWebService
Imports WELLATRA.Client.Service.API
Imports WELLATRA.Client.Service.CryptoLibrary
Imports EdDocsXMLResponce = WELLATRA.Client.SL.Alta.AltaSQLConnection.EdDocsXMLResponce
Imports AltaSQL = WELLATRA.Client.SL.Alta.AltaSQLConnection
Imports Msgs = WELLATRA.Client.SL.Services.ExchangeTypes.ExchangeMessages

''' <summary>
''' The service's work: joins the library's Alta SQL calls to the web service. Every server call
''' carries the client (PC id and the database's id) and the payload, each encoded with
''' CalculatorService.EncodeData; the (_mk, _mt, _sk) operations get a random salt as _sk.
''' </summary>
Public Class Work

    ''' <summary>
    ''' True when this machine's PC id can be computed; no server is called.
    ''' </summary>
    Public Shared Function TestPCGUID() As Boolean
        Try
            Return SharedObject.PCGuid <> Guid.Empty
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Sets the hour shift of the exchange key so that this client stamps the same UTC hour as
    ''' the server's clock.
    ''' </summary>
    Public Shared Sub DoWorkSincTime(ByRef _SEND As Boolean, ByRef lError As String)
        Try
            Dim srv As DateTime = appsWebApi.GetSrvTUTC(True)
            If srv.Kind = DateTimeKind.Local Then srv = srv.ToUniversalTime
            SimplyCryptAES.Delta = CInt(Math.Round((srv - DateTime.UtcNow).TotalHours))
        Catch ex As Exception
            lError &= vbCrLf & DateAndTime.Now.ToString & " Синхронизация времени: " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Executes the requests the server queued for this client against the database whose call
    ''' received them, and reports each one with its status. Objects for import stay for
    ''' DoWorkImportFromWELLATRA.
    ''' </summary>
    Public Shared Sub DoWorkServerRequest(ByRef _SEND As Boolean)
        Using client = apiiBOWebService.getConnection(Nothing)
            For Each received In TakeRequests(client, False)
                Dim trace As String = ""
                Dim request = received.Item3
                Dim db = AltaDatabases().FirstOrDefault(Function(d) d.Id = received.Item1)
                Dim result As New ServerRequestsItem With {.id = request.id, .type = request.type, .status = Sys_wellaTra_ServerRequestRequestStatusTypes.Complite, .data = ""}
                Try
                    Select Case request.type
                        Case Sys_wellaTra_ServerRequestRequestTypes.DBConnection
                            result.data = AltaSQL.MakeReguest(db, request.data, trace)
                        Case Sys_wellaTra_ServerRequestRequestTypes.Declaration
                            Dim sent = SendDeclaration(client, received.Item2, db, request.data, trace)
                            result.data = sent.ToString
                            If sent = 0 Then result.status = Sys_wellaTra_ServerRequestRequestStatusTypes.CompliteNotFound
                        Case Sys_wellaTra_ServerRequestRequestTypes.System
                            If RequestElement(request.data, "func").ToLower = "svhdatarequest" Then
                                ' SVHFindDispetcherData reads these on the next export.
                                For Each svh In SharedObject.AppConfig.AltaSVHSDataBases
                                    svh.TempList_requests.Add(request)
                                Next
                                _SEND = True
                            Else
                                Throw New Exception("Неизвестная функция запроса")
                            End If
                    End Select
                Catch ex As Exception
                    result.status = Sys_wellaTra_ServerRequestRequestStatusTypes.Err
                    result.data = ex.Message
                    appsWebApi.TraceErrorDirectly(ex, trace)
                End Try
                client.SetServerRequestsResult("", EncodeData(received.Item2), EncodeData(JsonConvert.SerializeObject(result)))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Writes the objects the server sends for the warehouse (a System request whose data is a
    ''' list message of contacts, passes, pass registrations or exit passes) into each SVH
    ''' database and confirms each request with the written objects, now holding their ids in the
    ''' SVH database, or with the error.
    ''' </summary>
    Public Shared Sub DoWorkImportFromWELLATRA(ByRef _SEND As Boolean)
        Using client = apiiBOWebService.getConnection(Nothing)
            For Each received In TakeRequests(client, True)
                Dim trace As String = ""
                Dim request = received.Item3
                Dim result As New ServerRequestsItem With {.id = request.id, .type = request.type, .status = Sys_wellaTra_ServerRequestRequestStatusTypes.Complite}
                Try
                    Dim answers As New List(Of String)
                    Dim objects As IList = Nothing
                    For Each db In SharedObject.AppConfig.AltaSVHSDataBases
                        Select Case ImportMessageType(request)
                            Case NameOf(Msgs.AltaSVH.AltaContact)
                                Dim list = request.data.DeSerilize(Of Msgs.MessageBaseListData(Of Msgs.AltaSVH.AltaContact))().Data
                                For Each o In list
                                    answers.Add(AltaSQL.SVHPostContactInsert(db, o, trace))
                                Next
                                objects = list
                            Case NameOf(Msgs.AltaSVH.ALtaPass)
                                Dim list = request.data.DeSerilize(Of Msgs.MessageBaseListData(Of Msgs.AltaSVH.ALtaPass))().Data
                                For Each o In list
                                    answers.Add(AltaSQL.SVHPostPassInsert(db, o, trace))
                                Next
                                objects = list
                            Case NameOf(Msgs.AltaSVH.AltaPassRegistration)
                                Dim list = request.data.DeSerilize(Of Msgs.MessageBaseListData(Of Msgs.AltaSVH.AltaPassRegistration))().Data
                                For Each o In list
                                    answers.Add(AltaSQL.SVHPostPassRegistrationInsert(db, o, trace))
                                Next
                                objects = list
                            Case Else
                                Dim list = request.data.DeSerilize(Of Msgs.MessageBaseListData(Of Msgs.AltaSVH.ALtaPassOut))().Data
                                For Each o In list
                                    answers.Add(AltaSQL.SVHPostPassOUTInsert(db, o, trace))
                                Next
                                objects = list
                        End Select
                    Next
                    ' "" is a written object; "NF:" one that was already there.
                    If answers.Contains("") Then _SEND = True
                    If answers.Any(Function(a) a.StartsWith("NF:")) Then
                        result.status = Sys_wellaTra_ServerRequestRequestStatusTypes.CompliteNotFound
                        result.data = String.Join(vbCrLf, answers)
                    Else
                        result.data = JsonConvert.SerializeObject(objects)
                    End If
                Catch ex As Exception
                    result.status = Sys_wellaTra_ServerRequestRequestStatusTypes.Err
                    result.data = ex.Message
                    appsWebApi.TraceErrorDirectly(ex, trace)
                End Try
                client.SetServerRequestsResult("", EncodeData(received.Item2), EncodeData(JsonConvert.SerializeObject(result)))
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Requests the server handed out and not yet executed: the id of the database whose call
    ''' received it, that call's client info, the request. The server hands each out once, and
    ''' both DoWorkServerRequest and DoWorkImportFromWELLATRA take theirs from here.
    ''' </summary>
    Private Shared ReadOnly _received As New List(Of Tuple(Of Guid, String, ServerRequestsItem))

    ''' <summary>
    ''' Asks the server for the requests of each Alta and SVH database, then takes out of the
    ''' received ones those that carry objects for import (import True) or the others.
    ''' </summary>
    Private Shared Function TakeRequests(client As wellaTraWebService.WebServiceClient, import As Boolean) As List(Of Tuple(Of Guid, String, ServerRequestsItem))
        SyncLock _received
            For Each db In AltaDatabases()
                Dim ci = GetClientInfo(db)
                For Each request In client.GetServerRequests("", EncodeData(ci), "")
                    _received.Add(Tuple.Create(db.Id, ci, request))
                Next
            Next
            Dim taken = _received.Where(Function(r) (ImportMessageType(r.Item3) <> "") = import).ToList
            _received.RemoveAll(Function(r) taken.Contains(r))
            Return taken
        End SyncLock
    End Function

    ''' <summary>
    ''' The export: new ED messages of each Alta database, then the process data, declarations and
    ''' contacts of each SVH database. A database's dates advance only after its data went out.
    ''' </summary>
    Public Shared Sub DoWork()
        Using client = apiiBOWebService.getConnection(Nothing)
            For Each db As AltaDatabaseConfig In SharedObject.AppConfig.DataBases
                Dim trace As String = ""
                Try
                    Dim ci = GetClientInfo(db)
                    Dim mt = EDCodes(client, ci)
                    Dim lastDate = db.LastCheckDate
                    Try
                        For Each item In AltaSQL.GetEdDocsList(db, mt, db.LastCheckDate, trace)
                            SendEdDoc(client, ci, item)
                            If item.RecordModifyDateTime > lastDate Then lastDate = item.RecordModifyDateTime
                        Next
                    Finally
                        ' The messages come ordered by RecModify, so what went out before a
                        ' failure is not sent again.
                        If lastDate > db.LastCheckDate Then
                            db.LastCheckDate = lastDate
                            SharedObject.Save()
                        End If
                    End Try
                Catch ex As Exception
                    appsWebApi.TraceErrorDirectly(ex, trace)
                End Try
            Next

            For Each db As AltaSVHDatabaseConfig In SharedObject.AppConfig.AltaSVHSDataBases
                Dim trace As String = ""
                Try
                    Dim ci = GetClientInfo(db)
                    db.LastCheckDateTo = Now
                    Dim process = AltaSQL.SVHSendDataAlta(db, trace)
                    Dim goodsOut As New Msgs.MessageBaseListData With {.msgType = NameOf(AltaSQL.SVHSendDataALtaGTDs)}
                    For Each entry In AltaSQL.SVHSendDataALtaGTDs(db, trace)
                        Dim doc As New XElement("data")
                        Dim ed As EdDocsXMLResponce = entry.Value
                        wellaTraCustomsEDU.Warhouse.XML_GetWHGoodOutPELROBEXObject(doc, ed)
                        goodsOut.Data.Add(doc.ToString)
                    Next
                    Dim contacts = AltaSQL.SVHSendDataAltaContatcts(db, trace)

                    Dim mk = EncodeData(ci)
                    If client.SVHLoadA(mk, EncodeData(JsonConvert.SerializeObject(process)), Salt()) And
                       client.SVHLoadB(mk, EncodeData(goodsOut.Serilize), Salt()) And
                       client.SVHLoadC(mk, EncodeData(contacts), Salt()) Then
                        db.LastCheckDate = db.LastCheckDateTo
                        db.TempList_requests.Clear()
                        SharedObject.Save()
                    Else
                        Throw New Exception("Сервер не принял данные СВХ")
                    End If
                Catch ex As Exception
                    appsWebApi.TraceErrorDirectly(ex, trace)
                End Try
            Next
        End Using
    End Sub

    ''' <summary>
    ''' Drops the load markers (EDMsgs in Alta, ED2Msgs in SVH) before an Alta update. 1 when all
    ''' succeed, else 0.
    ''' </summary>
    Public Shared Function DoWorkClearIndex() As Integer
        Dim trace As String = ""
        Try
            For Each db As AltaDatabaseConfig In SharedObject.AppConfig.DataBases
                AltaSQL.RemoveLoadMarkerIndex(db, trace, "EDMsgs")
            Next
            For Each db As AltaSVHDatabaseConfig In SharedObject.AppConfig.AltaSVHSDataBases
                AltaSQL.RemoveLoadMarkerIndex(db, trace, "ED2Msgs")
            Next
        Catch ex As Exception
            appsWebApi.TraceErrorDirectly(ex, trace)
            Return 0
        End Try
        Return 1
    End Function

    ''' <summary>
    ''' 1C command dtsync: sends each file of every EDO folder's Outcome and moves it to Sended,
    ''' or to Error when sending fails. Returns the server's answers, or "ok" when there were none.
    ''' </summary>
    Public Shared Function ProcessAltaImportDatabase(client As wellaTraWebService.WebServiceClient, Optional ByRef trace As String = "") As String
        Dim answers As New List(Of String)
        For Each db As AltaImportDatabaseConfig In SharedObject.AppConfig.AltaImportDataBases
            Dim ci = New ClientInfoItem With {.Id = SharedObject.AppConfig.License.PCGuid, .DatabaseID = db.Id.ToString, .Application = AppVersion()}
            For Each file In IO.Directory.GetFiles(db.EDODirOutcome)
                Dim name = IO.Path.GetFileName(file)
                Try
                    Dim request As New wellaTraWebService.PluginRequestsItem With {.pluginID = "1002"}
                    If IO.Path.GetExtension(file).ToLower = ".xml" Then
                        request.typeType = wellaTraWebService.TypeType.XML
                        request.data = IO.File.ReadAllText(file)
                    Else
                        request.typeType = wellaTraWebService.TypeType.RAW
                        request.data = Convert.ToBase64String(IO.File.ReadAllBytes(file))
                    End If
                    answers.Add(client.plugInCall("", EncodeData(JsonConvert.SerializeObject(ci)), EncodeData(JsonConvert.SerializeObject(request))))
                    IO.File.Move(file, IO.Path.Combine(db.EDODirSended, name))
                Catch ex As Exception
                    trace &= vbCrLf & name & ": " & ex.Message
                    IO.File.Move(file, IO.Path.Combine(db.EDODirErr, name))
                End Try
            Next
        Next
        If answers.Count = 0 Then Return "ok"
        Return String.Join("", answers)
    End Function

    ''' <summary>
    ''' Sends a declaration's ED documents asked for by a request: data is
    ''' &lt;data&gt;&lt;func&gt;GetEdDocsListByDocid|GetEdDocsListByDocidSimple|GetEdDocsListByGTDID&lt;/func&gt;
    ''' &lt;docguid&gt;..&lt;/docguid&gt; or &lt;GTDID&gt;..&lt;/GTDID&gt;&lt;/data&gt;. Returns the number sent.
    ''' </summary>
    Private Shared Function SendDeclaration(client As wellaTraWebService.WebServiceClient, ci As String, db As AltaCommoneDatabaseConfig, data As String, ByRef trace As String) As Integer
        Dim items As New List(Of EdDocsXMLResponce)
        Select Case RequestElement(data, "func").ToLower
            Case NameOf(AltaSQL.GetEdDocsListByDocid).ToLower
                items = AltaSQL.GetEdDocsListByDocid(db, RequestElement(data, "docguid"), EDCodes(client, ci), trace)
            Case NameOf(AltaSQL.GetEdDocsListByDocidSimple).ToLower
                items = AltaSQL.GetEdDocsListByDocidSimple(db, RequestElement(data, "docguid"), trace).Select(Function(x) New EdDocsXMLResponce With {.msg = x, .IsOneTimeRequest = True}).ToList
            Case NameOf(AltaSQL.GetEdDocsListByGTDID).ToLower
                items = AltaSQL.GetEdDocsListByGTDID(db, RequestElement(data, "GTDID"), trace).Select(Function(x) New EdDocsXMLResponce With {.msg = x, .IsOneTimeRequest = True}).ToList
            Case Else
                Throw New Exception("Неизвестная функция запроса")
        End Select
        For Each item In items
            SendEdDoc(client, ci, item)
        Next
        Return items.Count
    End Function

    ''' <summary>
    ''' The server's ED message codes as the SQL list the library's queries take for @MT, built
    ''' the way Support.GetAltaEDDocsByGTDNumber builds it; "" when the server gives none.
    ''' </summary>
    Private Shared Function EDCodes(client As wellaTraWebService.WebServiceClient, ci As String) As String
        Dim codes = client.GetEDCodes(EncodeData(ci), Salt())
        If codes Is Nothing OrElse codes.Codes Is Nothing OrElse codes.Codes.Count = 0 Then Return ""
        Return "(" & String.Join(",", From code In codes.Codes.Keys Select " '" & code & "'") & ")"
    End Function

    Private Shared Sub SendEdDoc(client As wellaTraWebService.WebServiceClient, ci As String, item As EdDocsXMLResponce)
        ' InOutDate reads InOutDateTime, which documents read without it leave empty.
        Dim json = JsonConvert.SerializeObject(item, New JsonSerializerSettings With {.Error = Sub(s, e) e.ErrorContext.Handled = True})
        client.LoadEdDoc("", EncodeData(ci), EncodeData(json))
    End Sub

    ''' <summary>
    ''' The msgType of a request that carries objects for import, else "".
    ''' </summary>
    Private Shared Function ImportMessageType(request As ServerRequestsItem) As String
        If request.type <> Sys_wellaTra_ServerRequestRequestTypes.System OrElse Not (If(request.data, "").TrimStart.StartsWith("{")) Then Return ""
        Try
            Dim msgType = request.data.DeSerilize(Of Msgs.MessageBase)().msgType
            Return {NameOf(Msgs.AltaSVH.AltaContact), NameOf(Msgs.AltaSVH.ALtaPass), NameOf(Msgs.AltaSVH.AltaPassRegistration), NameOf(Msgs.AltaSVH.ALtaPassOut)}.FirstOrDefault(Function(n) n = msgType)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The value of data/name in a request's XML, read the way SVHFindDispetcherData reads it;
    ''' "" when missing.
    ''' </summary>
    Private Shared Function RequestElement(data As String, name As String) As String
        Return If(XElement.Parse("<elem>" & data & "</elem>").Elements("data").Elements(name).Select(Function(e) e.Value).FirstOrDefault, "")
    End Function

    Private Shared Function AltaDatabases() As IEnumerable(Of AltaCommoneDatabaseConfig)
        Return SharedObject.AppConfig.DataBases.Cast(Of AltaCommoneDatabaseConfig).Concat(SharedObject.AppConfig.AltaSVHSDataBases)
    End Function

    ''' <summary>
    ''' The client as CalculatorService names it; an Alta database is named by its own id.
    ''' </summary>
    Private Shared Function GetClientInfo(db As AltaCommoneDatabaseConfig) As String
        Return JsonConvert.SerializeObject(New ClientInfoItem With {.Id = SharedObject.AppConfig.License.PCGuid, .DatabaseID = AltaSQL.GetAltaDBID(db), .Application = AppVersion()})
    End Function

    Private Shared Function AppVersion() As String
        Return System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
    End Function

    Private Shared Function Salt() As String
        Return SimplyCryptAES.CreateRandomPassword(25, "", "!@$?_-")
    End Function

    Private Shared Function EncodeData(_data As String) As String
        Return CalculatorService.EncodeData(_data)
    End Function

End Class
