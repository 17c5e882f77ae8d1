Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Sockets
Imports System.Xml
Imports Newtonsoft.Json.Linq
Imports GuiXml = WELLATRA.Client.API.XMLSerialization
Imports GuiDoc = WELLATRA.Client.DocumentExtensions
Imports GuiSql = WELLATRA.Client.SQLCommandExtensions
Imports GuiReader = WELLATRA.Client.SqlDataReaderExtensions
Imports GuiGTD = WELLATRA.Client.Services.ExchangeTypes.GTD
Imports WELLATRA.Client.SL
Imports WELLATRA.Client.SL.Data.Config

' The tests here and in the other files set the shared settings (SharedObject.AppConfig), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The GUI's (001) own XML, SQL command, data reader and declaration helpers, which run without WPF.
''' </summary>
Public Class DataRulesTests

    Private Shared Function Xml(text As String) As XmlDocument
        Dim doc As New XmlDocument
        doc.LoadXml(text)
        Return doc
    End Function

    <Fact>
    Public Sub TypedAndListReadsOfAMissingNodeGiveTheDefault()
        Dim root = Xml("<r><a>1</a><i/><i><b>x</b></i></r>").DocumentElement
        Assert.Equal("def", GuiXml.GetXMLNodeValue(Of String)(root, "b", "def"))
        Assert.Equal(7, GuiXml.GetXMLNodeValue(Of Integer?)(root, "b", 7))
        Assert.Equal(1, GuiXml.GetXMLNodeValue(Of Integer?)(root, "a", 7))
        Assert.Equal("x", GuiXml.GetXMLNodeValue(root.SelectNodes("i"), "b", "def"))
        Assert.Equal("def", GuiXml.GetXMLNodeValue(root.SelectNodes("i"), "c", "def"))
    End Sub

    <Fact>
    Public Sub ValueListReadsExtendedPathsAndGivesTheDefaultForUnreadableText()
        Dim root = Xml("<r xmlns=""urn:x""><n>1</n><n>x</n></r>").DocumentElement
        Assert.Equal({1, 0}, GuiDoc.GetXMLNodeValues(Of Integer)(root, "ens:./n"))
        Assert.Equal({1, 5}, GuiDoc.GetXMLNodeValues(Of Integer)(root, "ens:./n", "5"))
    End Sub

    <Fact>
    Public Sub DuplicateAttributeCleanupKeepsOtherAttributes()
        Assert.Equal("<a id=""2""/>", GuiDoc.RemoveDublicateAttributeRaw("<a id=""1"" id=""2""/>"))
        Assert.Equal("<a id=""1"" xid=""2""/>", GuiDoc.RemoveDublicateAttributeRaw("<a id=""1"" xid=""2""/>"))
        Assert.Equal("<a t=""f(x"" u=""[1""/>", GuiDoc.RemoveDublicateAttributeRaw("<a t=""f(x"" u=""[1""/>"))
        Dim wide = "<a " & String.Join(" ", Enumerable.Range(1, 30).Select(Function(i) $"a{i}=""{i}""")) & "/>"
        Dim cleanup = Task.Run(Function() GuiDoc.RemoveDublicateAttributeRaw(wide))
        Assert.True(cleanup.Wait(TimeSpan.FromSeconds(10)))
        Assert.Equal(wide, cleanup.Result)
    End Sub

    <Fact>
    Public Sub DeclarationGoodsTakeTheirOwnResolutionAndFractionalQuantities()
        Dim goods = Function(n As Integer, q1 As String, q2 As String) $"<ESADout_CUGoods><GoodsNumeric>{n}</GoodsNumeric><CustomsCost>100</CustomsCost><InvoicedCost>10</InvoicedCost>" &
            $"<GoodsGroupDescription><GoodsDescription>Goods {n}</GoodsDescription>" &
            $"<GoodsGroupInformation><GoodsGroupQuantity><GoodsQuantity>{q1}</GoodsQuantity></GoodsGroupQuantity></GoodsGroupInformation>" &
            $"<GoodsGroupInformation><GoodsGroupQuantity><GoodsQuantity>{q2}</GoodsQuantity></GoodsGroupQuantity></GoodsGroupInformation>" &
            "</GoodsGroupDescription></ESADout_CUGoods>"
        Dim resolution = Function(n As Integer, code As Integer, text As String) $"<GTDOutGoodsResolution><GoodsNumeric>{n}</GoodsNumeric><DecisionCode>{code}</DecisionCode><ResolutionDescription>{text}</ResolutionDescription></GTDOutGoodsResolution>"
        Dim body = GuiGTD.Convert.Alta.XMLToObject("<ESADout_CU xmlns=""urn:customs""><ESADout_CUConsignee/><ESADout_CUConsignor/><ESADout_CUFinancialAdjustingResponsiblePerson/><ESADout_CUDeclarant/>" &
            "<ESADout_CUGoodsShipment>" & goods(1, "0.25", "0.25") & goods(2, "1", "3") & "</ESADout_CUGoodsShipment>" &
            resolution(1, 10, "released") & resolution(2, 90, "refused") & "</ESADout_CU>")

        Dim first = body.GoodsPartial.Single(Function(g) g.Number = 1)
        Dim second = body.GoodsPartial.Single(Function(g) g.Number = 2)
        Assert.Equal({10, 90}, {first.CustomStatusCode, second.CustomStatusCode})
        Assert.Equal({"released", "refused"}, {first.CustomStatus, second.CustomStatus})
        Assert.Equal({50D, 50D}, first.Goods.Select(Function(g) g.CustomCost))
        Assert.Equal({25D, 75D}, second.Goods.Select(Function(g) g.CustomCost))
    End Sub

    Public Class Person
        Public Property Id As Integer = 3
        Public Property Name As String = "Ann"
    End Class

    <Fact>
    Public Sub GeneratedAndRepeatedParametersAreBoundOnce()
        Dim p As New Person
        Using cmd As New SqlCommand
            cmd.CommandText = GuiSql.UniversalInsertCommand(cmd, p, "People")
            GuiSql.FillParameters(cmd, p)
            Assert.Equal({"@Id", "@Name"}, cmd.Parameters.Cast(Of SqlParameter).Select(Function(x) x.ParameterName))
        End Using
        Using cmd As New SqlCommand
            cmd.CommandText = GuiSql.UniversalUpdateCommand(cmd, p, "People", "Id")
            GuiSql.FillParameters(cmd, p)
            Assert.Equal({"@Name", "@Id"}, cmd.Parameters.Cast(Of SqlParameter).Select(Function(x) x.ParameterName))
        End Using
        Using cmd As New SqlCommand("select 1 where @Name = 'Ann' or @Name = 'Bob'")
            GuiSql.FillParameters(cmd, p)
            Assert.Equal(1, cmd.Parameters.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ReaderHelpersReturnColumnValues()
        Dim data = Path.Combine(Path.GetTempPath(), "sqlserver-" & Guid.NewGuid().ToString("N"))
        Using server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer.exe") & """ """ & data & """") With {.UseShellExecute = False})
            Try
                For attempt = 1 To 100
                    Try
                        Using probe As New TcpClient("127.0.0.1", 1433)
                        End Using
                        Exit For
                    Catch ex As SocketException
                        Threading.Thread.Sleep(200)
                    End Try
                Next
                Using con As New SqlConnection("Data Source=127.0.0.1,1433;Initial Catalog=Alta;User ID=alta;Password=alta-stand-in")
                    con.Open()
                    Using cmd As New SqlCommand("select 'Ann' as name, 5 as n", con), r = cmd.ExecuteReader()
                        Assert.True(r.Read())
                        Assert.Equal("Ann", GuiReader.Ref(Of String)(r, 0))
                        Assert.Equal(5, GuiReader.Val(Of Integer)(r, 1))
                        Assert.Equal("Ann", GuiReader.Def(Of String)(r, 0))
                        Assert.Equal(5, GuiReader.Def(Of Integer)(r, 1))
                    End Using
                End Using
            Finally
                SqlConnection.ClearAllPools()
                server.Kill()
                server.WaitForExit()
                Directory.Delete(data, True)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs a 1C call of the GUI's CalculatorService against the web stand-in and returns what it sent, read
    ''' with the GUI's own key: the client info and the plugin's request data.
    ''' </summary>
    Private Shared Function SentByOneSCall(folder As String, oneSCall As Action) As (Client As JObject, Request As JObject)
        Try
            oneSCall()
        Catch ex As Exception When TypeOf ex Is FileNotFoundException OrElse TypeOf ex Is TypeLoadException
            ' The stand-in does not hold the GUI's key and refuses the call; the GUI's error trace then needs WPF.
        End Try
        Dim record = JObject.Parse(File.ReadAllText(Directory.GetFiles(Path.Combine(folder, "records"), "*-plugInCall.json").OrderBy(Function(f) f).Last()))
        Dim decode = Function(field As String)
                         Dim text = CStr(record(field))
                         Return JObject.Parse(New Global.WELLATRA.Client.CryptoLibrary.SimplyCryptAES().Decrypt(text.Remove(text.Length - 4), Global.WELLATRA.Client.CryptoLibrary.SimplyCryptAES.GetTimeStamp() & text.Substring(text.Length - 4) & "<KEY_SUFFIX_PLACEHOLDER>"))
                     End Function
        Return (decode("_mt"), JObject.Parse(CStr(decode("_message")("data"))))
    End Function

    <Fact>
    Public Sub OneSRequestsSendThePeriodAndTheDatabaseId()
        Dim dir = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not File.Exists(Path.Combine(dir.FullName, "stubs", "WebServices", "start.sh"))
            dir = dir.Parent
        End While
        Dim folder = Path.Combine(Path.GetTempPath(), "webservices-" & Guid.NewGuid().ToString("N"))
        Using web = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(dir.FullName, "stubs", "WebServices", "start.sh") & """ """ & folder & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                Assert.NotNull(web.StandardOutput.ReadLine())
                SharedObject.AppConfig = New AppConfig
                SharedObject.AppConfig.OneSDataBases.Add(New OneSDatabaseConfig With {.Name = "1C", .SecretKey = "K1"})
                SharedObject.Save()
                Dim calc As New Global.WELLATRA.Client.CalculatorService

                Dim bills = SentByOneSCall(folder, Sub() calc.GetBills("K1#%7701234567#%7#%2024-01-05#%2024-01-20"))
                Assert.Equal(New Date(2024, 1, 5), CDate(bills.Request("LastReciveDate")))
                Assert.Equal(New Date(2024, 1, 20), CDate(bills.Request("ReciveToDate")))
                Dim dt = SentByOneSCall(folder, Sub() calc.GetDT("K1#%x#%2024-01-01#%2024-01-31"))
                Assert.Equal(SharedObject.AppConfig.OneSDataBases(0).Id.ToString, CStr(dt.Client("DatabaseID")))
                Assert.Equal(New Date(2024, 1, 31), CDate(dt.Request("End")))
            Finally
                If Not web.HasExited Then web.Kill()
                web.WaitForExit()
                Directory.Delete(folder, True)
            End Try
        End Using
    End Sub
End Class
