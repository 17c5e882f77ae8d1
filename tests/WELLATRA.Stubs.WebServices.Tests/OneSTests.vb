Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq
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

    ''' <summary>
    ''' Runs a 1C call of the GUI's CalculatorService against the web stand-in and returns what it sent, read
    ''' with the GUI's own key: the client info and the plugin's request data.
    ''' </summary>
    Private Function SentByOneSCall(oneSCall As Action) As (Client As JObject, Request As JObject)
        Try
            oneSCall()
        Catch ex As Exception When TypeOf ex Is FileNotFoundException OrElse TypeOf ex Is TypeLoadException
            ' The stand-in does not hold the GUI's key and refuses the call; the GUI's error trace then needs WPF.
        End Try
        Dim record = JObject.Parse(Recorded())
        Dim decode = Function(field As String)
                         Dim text = CStr(record(field))
                         Return JObject.Parse(New Global.WELLATRA.Client.CryptoLibrary.SimplyCryptAES().Decrypt(text.Remove(text.Length - 4), Global.WELLATRA.Client.CryptoLibrary.SimplyCryptAES.GetTimeStamp() & text.Substring(text.Length - 4) & "<KEY_SUFFIX_PLACEHOLDER>"))
                     End Function
        Return (decode("_mt"), JObject.Parse(CStr(decode("_message")("data"))))
    End Function

    <Fact>
    Public Sub GuiOneSRequestsSendThePeriodAndTheDatabaseId()
        Dim calc As New Global.WELLATRA.Client.CalculatorService
        Dim bills = SentByOneSCall(Sub() calc.GetBills("K1#%7701234567#%7#%2024-01-05#%2024-01-20"))
        Assert.Equal(New Date(2024, 1, 5), CDate(bills.Request("LastReciveDate")))
        Assert.Equal(New Date(2024, 1, 20), CDate(bills.Request("ReciveToDate")))
        Dim dt = SentByOneSCall(Sub() calc.GetDT("K1#%x#%2024-01-01#%2024-01-31"))
        Assert.Equal(SharedObject.AppConfig.OneSDataBases(0).Id.ToString, CStr(dt.Client("DatabaseID")))
        Assert.Equal(New Date(2024, 1, 31), CDate(dt.Request("End")))
    End Sub
End Class
