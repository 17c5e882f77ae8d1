Imports Newtonsoft.Json.Linq
Imports WELLATRA.Client.SL
Imports WELLATRA.Client.SL.Data.Config
Imports WELLATRA.Client.SL.wellaTraWebService
Imports WELLATRA.Client.Service
Imports AltaSQL = WELLATRA.Client.SL.Alta.AltaSQLConnection

''' <summary>
''' The service's work loop (Work) through the stand-ins: the seeded Alta and SVH databases of the
''' SQL Server stand-in and the records, queued requests and results of the web services stand-in.
''' </summary>
<Collection("stand-ins")>
Public Class WorkTests
    Private ReadOnly _web As String
    Private ReadOnly _edo As AltaImportDatabaseConfig

    Public Sub New(standIns As StandIns)
        _web = standIns.WebFolder
        ' The SVH queries read dates as the Russian Windows the service runs on writes them.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ru-RU")
        ' One Alta database, one SVH database and one EDO folder.
        Dim cfg As New AppConfig
        cfg.DataBases.Add(Connection(New AltaDatabaseConfig With {.Name = "Alta"}, "Alta", #1/1/2025#))
        cfg.AltaSVHSDataBases.Add(Connection(New AltaSVHDatabaseConfig With {.Name = "SVH"}, "AltaSVH", #6/1/2025#))
        _edo = New AltaImportDatabaseConfig With {.EDODir = Path.Combine(Path.GetTempPath(), "work-edo-" & Guid.NewGuid().ToString("N"))}
        cfg.AltaImportDataBases.Add(_edo)
        For Each d In {_edo.EDODirOutcome, _edo.EDODirSended, _edo.EDODirErr}
            Directory.CreateDirectory(d)
        Next
        SharedObject.AppConfig = cfg
    End Sub

    Private Shared Function Connection(Of T As AltaCommoneDatabaseConfig)(db As T, name As String, lastCheck As Date) As T
        db.ConServerName = "127.0.0.1,1433"
        db.ConDBName = name
        db.ConServerUserID = "alta"
        db.ConServerPasswordCriptDecript = "alta-stand-in"
        db.LastCheckDate = lastCheck
        Return db
    End Function

    Private ReadOnly Property Alta As AltaDatabaseConfig
        Get
            Return SharedObject.AppConfig.DataBases(0)
        End Get
    End Property

    Private ReadOnly Property SVH As AltaSVHDatabaseConfig
        Get
            Return SharedObject.AppConfig.AltaSVHSDataBases(0)
        End Get
    End Property

    ''' <summary>Queues a server request for this client at the web stand-in.</summary>
    Private Function Queue(type As String, data As String) As Guid
        Dim id = Guid.NewGuid()
        Dim dir = Path.Combine(_web, "requests", SharedObject.AppConfig.License.PCGuid.ToString())
        Directory.CreateDirectory(dir)
        File.WriteAllText(Path.Combine(dir, id.ToString() & ".json"), New JObject From {{"id", id}, {"type", type}, {"data", data}}.ToString())
        Return id
    End Function

    ''' <summary>The result the client reported for a request, as the stand-in decoded it.</summary>
    Private Function Result(id As Guid) As ServerRequestsItem
        Dim f = Directory.GetFiles(Path.Combine(_web, "results", SharedObject.AppConfig.License.PCGuid.ToString()), id.ToString() & ".*.json").Single()
        Return JsonConvert.DeserializeObject(Of ServerRequestsItem)(CStr(JObject.Parse(File.ReadAllText(f))("_message")))
    End Function

    ''' <summary>The decoded argument of each call of the operation the stand-in recorded.</summary>
    Private Function Received(operation As String, argument As String) As List(Of String)
        Return Directory.GetFiles(Path.Combine(_web, "records"), "*-" & operation & ".json").OrderBy(Function(f) f, StringComparer.Ordinal) _
            .Select(Function(f) CStr(JObject.Parse(File.ReadAllText(f))(argument & ".decoded"))).ToList()
    End Function

    <Fact>
    Public Sub TestPCGUIDIsTrueWhereThePcIdIsComputed()
        Assert.True(Work.TestPCGUID())
    End Sub

    <Fact>
    Public Sub DoWorkSincTimeTakesTheHourShiftFromTheServerClock()
        Service.CryptoLibrary.SimplyCryptAES.Delta = 3
        Dim send = False, lError = ""
        Work.DoWorkSincTime(send, lError)
        Assert.Equal(0, Service.CryptoLibrary.SimplyCryptAES.Delta)
        Assert.Equal("", lError)
    End Sub

    <Fact>
    Public Sub DoWorkSendsNewEdMessagesAndSvhDataAndAdvancesTheDates()
        File.WriteAllText(Path.Combine(_web, "data", "GetEDCodes.json"), "{""Codes"":{""CMN.11043"":""Выпуск"",""CMN.11010"":""Регистрация""}}")
        Dim before = Received("LoadEdDoc", "_message").Count

        Work.DoWork()

        Dim docs = Received("LoadEdDoc", "_message").Skip(before).ToList()
        Assert.Equal(2, docs.Count)
        Assert.Contains("10702020/100625/0001234", docs(0))
        Assert.True(Alta.LastCheckDate >= #6/11/2025#)
        Assert.Contains("А123ВС77", Received("SVHLoadA", "_mt").Last())
        Assert.Contains("SVHSendDataALtaGTDs", Received("SVHLoadB", "_mt").Last())
        Assert.Contains("<DT>10702020/120625/0001240</DT>", Received("SVHLoadB", "_mt").Last())
        Assert.Contains("SVHSendDataAltaContatcts", Received("SVHLoadC", "_mt").Last())
        Assert.Contains("7701234567", Received("SVHLoadC", "_mt").Last())
        Assert.True(SVH.LastCheckDate > Now.AddMinutes(-5))

        ' The messages sent are not sent again.
        Work.DoWork()
        Assert.Equal(before + 2, Received("LoadEdDoc", "_message").Count)
    End Sub

    <Fact>
    Public Sub DoWorkServerRequestExecutesAQueuedRequestAndReportsItsResult()
        Dim id = Queue("DBConnection", "SELECT REGNUM FROM Docs")
        Dim send = False
        Work.DoWorkServerRequest(send)
        Dim r = Result(id)
        Assert.Equal(Sys_wellaTra_ServerRequestRequestStatusTypes.Complite, r.status)
        Assert.Contains("10702020/110625/0001235", r.data)
    End Sub

    <Fact>
    Public Sub RequestsRunOnTheThreadThatOpenedThe1CEndpoint()
        ' The service's worker opens the 1C endpoint before its passes.
        CalculatorService.Create()
        Try
            Dim id = Queue("DBConnection", "SELECT REGNUM FROM Docs")
            Dim send = False
            Work.DoWorkServerRequest(send)
            Assert.Equal(Sys_wellaTra_ServerRequestRequestStatusTypes.Complite, Result(id).status)
        Finally
            CalculatorService.StopService()
        End Try
    End Sub

    <Fact>
    Public Sub FailingRequestsAreReportedWithTheirErrorStatus()
        Dim badSql = Queue("DBConnection", "SELECT * FROM NoSuchTable")
        Dim unknownFunc = Queue("System", "<data><func>nosuchfunc</func></data>")
        Dim send = False
        Work.DoWorkServerRequest(send)
        Assert.Equal(Sys_wellaTra_ServerRequestRequestStatusTypes.Err, Result(badSql).status)
        Assert.Equal(Sys_wellaTra_ServerRequestRequestStatusTypes.Err, Result(unknownFunc).status)
        Assert.False(send)
    End Sub

    <Fact>
    Public Sub DeclarationRequestSendsItsDocumentsOrReportsNotFound()
        File.WriteAllText(Path.Combine(_web, "data", "GetEDCodes.json"), "{""Codes"":{""CMN.11043"":""Выпуск"",""CMN.11010"":""Регистрация""}}")
        Dim byDocid = Queue("Declaration", "<data><func>GetEdDocsListByDocid</func><docguid>8a2d3e4f-1e8c-4a8f-8b62-2c3d4e5f6071</docguid></data>")
        Dim byGtd = Queue("Declaration", "<data><func>GetEdDocsListByGTDID</func><GTDID>10702020/100625/0001234</GTDID></data>")
        Dim missing = Queue("Declaration", "<data><func>GetEdDocsListByDocid</func><docguid>" & Guid.NewGuid().ToString() & "</docguid></data>")
        Dim before = Received("LoadEdDoc", "_message").Count
        Dim send = False
        Work.DoWorkServerRequest(send)
        Assert.Equal("1", Result(byDocid).data)
        Assert.Equal("1", Result(byGtd).data)
        Dim sent = String.Join("", Received("LoadEdDoc", "_message").Skip(before))
        Assert.Contains("GTDRegistration", sent)
        Assert.Contains("GTDOutCustomsMark", sent)
        Assert.Equal(Sys_wellaTra_ServerRequestRequestStatusTypes.CompliteNotFound, Result(missing).status)
    End Sub

    <Fact>
    Public Sub SvhDataRequestIsKeptForTheNextSvhExport()
        Dim id = Queue("System", "<data><func>svhdatarequest</func><passID>111111</passID></data>")
        Dim send = False
        Work.DoWorkServerRequest(send)
        Assert.True(send)
        Assert.Equal(id, SVH.TempList_requests.Single().id)
        Assert.Equal(Sys_wellaTra_ServerRequestRequestStatusTypes.Complite, Result(id).status)
    End Sub

    <Fact>
    Public Sub ImportedContactLandsInTheSvhDatabaseAndIsConfirmed()
        Dim inn = "77" & (Now.Ticks Mod 100000000).ToString("D8")
        Dim id = Queue("System", "{""msgType"":""AltaContact"",""Data"":[{""WELLATRA_ID"":""" & Guid.NewGuid().ToString() & """,""inn"":""" & inn & """,""name"":""ООО Импорт""}]}")
        Dim send = False
        ' In the loop's order: the server requests first, which leave the import to the next step.
        Work.DoWorkServerRequest(send)
        Work.DoWorkImportFromWELLATRA(send)
        Assert.True(send)
        Assert.Contains("{""inn"":""" & inn & """,""name"":""ООО Импорт""}", AltaSQL.MakeReguest(SVH, "SELECT inn, name FROM CONTACT"))
        Dim r = Result(id)
        Assert.Equal(Sys_wellaTra_ServerRequestRequestStatusTypes.Complite, r.status)
        Assert.NotEqual(0, JArray.Parse(r.data)(0).Value(Of Integer)("contact"))
    End Sub

    <Fact>
    Public Sub ImportOfARegistrationWithoutItsPassIsReportedAsError()
        Dim id = Queue("System", "{""msgType"":""AltaPassRegistration"",""Data"":[{""propusk"":""NO-SUCH-PASS"",""WELLATRA_ReciverINN"":""7701234567""}]}")
        Dim send = False
        Work.DoWorkImportFromWELLATRA(send)
        Assert.False(send)
        Assert.Equal(Sys_wellaTra_ServerRequestRequestStatusTypes.Err, Result(id).status)
    End Sub

    <Fact>
    Public Sub DoWorkClearIndexDropsTheLoadMarkers()
        ' The marker fills RecModify of new messages; once dropped, new messages get none.
        AltaSQL.GetEdDocsList(Alta, "", Alta.LastCheckDate)
        AltaSQL.MakeReguest(Alta, "INSERT INTO EDMsgs (MessageType) VALUES ('TEST.0')")
        Assert.Equal(1, Work.DoWorkClearIndex())
        AltaSQL.MakeReguest(Alta, "INSERT INTO EDMsgs (MessageType) VALUES ('TEST.1')")
        Assert.DoesNotContain("""RecModify"":null", AltaSQL.MakeReguest(Alta, "SELECT RecModify FROM EDMsgs WHERE MessageType = 'TEST.0'"))
        Assert.Contains("""RecModify"":null", AltaSQL.MakeReguest(Alta, "SELECT RecModify FROM EDMsgs WHERE MessageType = 'TEST.1'"))

        SVH.ConServerPasswordCriptDecript = "wrong"
        Assert.Equal(0, Work.DoWorkClearIndex())
    End Sub

    <Fact>
    Public Sub DtSyncSendsOutcomeFilesAndMovesThemToSended()
        File.WriteAllText(Path.Combine(_edo.EDODirOutcome, "dt.xml"), "<DT><Number>10702020/100625/0001234</Number></DT>")
        Dim answer As String
        Using client = Service.API.apiiBOWebService.getConnection(Nothing)
            answer = Work.ProcessAltaImportDatabase(client, "")
        End Using
        Assert.Contains("10702020/100625/0001234", answer)
        Assert.True(File.Exists(Path.Combine(_edo.EDODirSended, "dt.xml")))
        Assert.Empty(Directory.GetFiles(_edo.EDODirOutcome))
        Assert.Equal("ok", Work.ProcessAltaImportDatabase(Nothing, ""))
    End Sub

    <Fact>
    Public Sub DtSyncMovesAFileThatCannotBeSentToError()
        File.WriteAllText(Path.Combine(_edo.EDODirOutcome, "dt.xml"), "<DT/>")
        Dim trace = ""
        Using client As New Service.wellaTraWebService.WebServiceClient(New ServiceModel.BasicHttpBinding(), New ServiceModel.EndpointAddress("http://127.0.0.1:9/Services/WebService.svc"))
            Assert.Equal("ok", Work.ProcessAltaImportDatabase(client, trace))
        End Using
        Assert.True(File.Exists(Path.Combine(_edo.EDODirErr, "dt.xml")))
        Assert.Contains("dt.xml", trace)
    End Sub
End Class
