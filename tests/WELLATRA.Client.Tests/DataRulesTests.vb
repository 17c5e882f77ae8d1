Imports System.Data.SqlClient
Imports System.Xml
Imports GuiXml = WELLATRA.Client.API.XMLSerialization
Imports GuiDoc = WELLATRA.Client.DocumentExtensions
Imports GuiSql = WELLATRA.Client.SQLCommandExtensions
Imports GuiGTD = WELLATRA.Client.Services.ExchangeTypes.GTD

''' <summary>
''' The GUI's (001) own XML, SQL command and declaration helpers, which run without WPF.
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
End Class
