Imports System.Security.Cryptography
Imports WELLATRA.Client.SL
Imports WELLATRA.Client.SL.CryptoLibrary
Imports WELLATRA.Client.SL.Data.Config

''' <summary>
''' 1C's calls to the service's endpoint (CalculatorService on http://127.0.0.1:8001/uesamples/calc),
''' which hands them to the web service stand-in.
''' </summary>
<Collection("stand-in")>
Public Class OneSTests
    Implements IDisposable

    Private ReadOnly _folder As String

    Public Sub New(standIn As StandIn)
        _folder = standIn.Folder
        ' The library's integrity check, passed as a caller does; then the settings 1C's key is checked against.
        Dim hash As String
        Using fs = File.OpenRead(GetType(OneSTests).Assembly.Location)
            hash = BitConverter.ToString(MD5.Create().ComputeHash(fs)).Replace("-", "")
        End Using
        API.LibSecurity.CID(New SimplyCryptAES().Encrypt(hash, Now.ToString("ddhMMh") & "<CALLER_ID_KEY>"))
        SharedObject.AppConfig = New AppConfig
        SharedObject.AppConfig.OneSDataBases.Add(New OneSDatabaseConfig With {.Name = "1C", .SecretKey = "K1"})
        SharedObject.Save()
        ' A service another test run started may still hold the endpoint's port.
        Dim until = Date.Now.AddMinutes(2)
        While StandIn.PortTaken(8001) AndAlso Date.Now < until
            Threading.Thread.Sleep(500)
        End While
        Global.WELLATRA.Client.Service.CalculatorService.Create()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Global.WELLATRA.Client.Service.CalculatorService.StopService()
    End Sub

    ''' <summary>Posts a call as 1C does and returns the operation's result.</summary>
    Private Shared Function Call1C(operation As String, data As String) As XElement
        Dim body = New XElement(XName.Get("Envelope", "http://schemas.xmlsoap.org/soap/envelope/"),
            New XElement(XName.Get("Body", "http://schemas.xmlsoap.org/soap/envelope/"),
                New XElement(XName.Get(operation, "http://UE.Samples"), New XElement(XName.Get("data", "http://UE.Samples"), data))))
        Using wc As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
            wc.Headers("Content-Type") = "text/xml; charset=utf-8"
            wc.Headers("SOAPAction") = """http://UE.Samples/ICalculator/" & operation & """"
            Dim answer = XDocument.Parse(wc.UploadString("http://127.0.0.1:8001/uesamples/calc", body.ToString()))
            Return XElement.Parse(answer.Descendants(XName.Get(operation & "Result", "http://UE.Samples")).Single().Value)
        End Using
    End Function

    Private Function Recorded() As String
        Return File.ReadAllText(Directory.GetFiles(Path.Combine(_folder, "records"), "*-plugInCall.json").OrderBy(Function(f) f).Last())
    End Function

    <Fact>
    Public Sub GetBillsAnswersFromWhatOneSSent()
        Dim answer = Call1C("GetBills", "K1#%7701234567")
        Assert.Equal("7701234567", answer.Element("request").Element("INNs").Value)
        Assert.Contains("7701234567", Recorded())
        ' Key, INN, database id, then the period's start and end.
        Dim period = Call1C("GetBills", "K1#%7701234567#%DB-2#%2026-12-01#%2026-12-15").Element("request")
        Assert.StartsWith("2026-12-01", period.Element("LastReciveDate").Value)
        Assert.StartsWith("2026-12-15", period.Element("ReciveToDate").Value)
    End Sub

    <Fact>
    Public Sub GetDTSendsThePeriodForTheConfiguredDatabase()
        Dim answer = Call1C("GetDT", "K1#%x#%2026-12-01#%2026-12-15")
        Assert.Equal(SharedObject.AppConfig.OneSDataBases.Single().Id.ToString(), answer.Element("client").Element("DatabaseID").Value)
        Assert.StartsWith("2026-12-15", answer.Element("request").Element("End").Value)
    End Sub

    <Fact>
    Public Sub SenBillInfoAnswersFromWhatOneSSent()
        Dim answer = Call1C("DoFunction", "SenBillInfo%!%K1#%7701234567#%#%ID-5#%B-17#%2026-12-01#%DOC-9")
        Assert.Equal("SenBillInfo", answer.Element("msgType").Value)
        Assert.Equal("B-17", answer.Element("request").Element("BillNumber").Value)
        Assert.Contains("B-17", Recorded())
    End Sub
End Class
