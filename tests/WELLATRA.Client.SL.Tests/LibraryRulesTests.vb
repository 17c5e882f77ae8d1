Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports WELLATRA.Client.SL.API
Imports WELLATRA.Client.SL.CryptoLibrary
Imports WELLATRA.Client.SL.Data.Config
Imports WELLATRA.Client.SL.Services.ExchangeTypes

Public Class LibraryRulesTests

    Private Shared Function Doc(xml As String) As XmlDocument
        Dim d As New XmlDocument()
        d.LoadXml(xml)
        Return d
    End Function

    <Fact>
    Public Sub NodeValuesUseTheDefaultForAMissingNodeAndSearchEveryListedNode()
        Dim d = Doc("<r><i/><i><c>x</c></i></r>")
        Assert.Equal(New Date(2020, 1, 2), d.GetXMLNodeValue(Of Date)("r/missing", New Date(2020, 1, 2)))
        Assert.Equal("def", d.GetXMLNodeValue(Of String)("r/missing", "def"))
        Assert.Equal("x", XMLSerialization.GetXMLNodeValue(d.SelectNodes("r/i"), "c"))
    End Sub

    <Fact>
    Public Sub PrefixedPathsKeepThePredicateOfEachStep()
        Dim d = Doc("<r xmlns=""urn:x""><a n=""1""><b k=""1"">A</b></a><a n=""2""><b k=""2"">2</b><b k=""3"">C</b></a></r>")
        Assert.Equal("C", d.GetXMLNodeValue("ens://a[@n='2']/b[@k='3']"))
        Assert.Equal({"A", "2", "C"}, d.GetXMLNodeValues(Of String)("ens://b"))
        Assert.Equal({"2", "C"}, d.GetXMLNodeValues(Of String)("ens://a[@n='2']/b"))
        Assert.Equal({2, -1}, d.GetXMLNodeValues(Of Integer)("ens://a[@n='2']/b", "-1"))
    End Sub

    <Fact>
    Public Sub XmlHelpersKeepNodesAttributesAndDays()
        Assert.Equal("b", Doc("<r><b>1</b></r>").DocumentElement.FirstChild.toXElement().Name.LocalName)

        Dim d As New XmlDocument()
        d.LoadXmlExt("<r><a id=""1"" ref=""id2""/><c x=""1"" x=""2""/></r>")
        Assert.Equal("1", d.SelectSingleNode("r/a/@id")?.Value)
        Assert.Equal("2", d.SelectSingleNode("r/c/@x").Value)

        Dim t As New Date(2025, 1, 2, 14, 35, 20, 123)
        Assert.Equal(New Date(2025, 1, 2), t.ToStartOfTheDay())
        Assert.Equal(New Date(2025, 1, 2, 23, 59, 59), t.ToEndOfTheday())
    End Sub

    Public Class MixedCase
        Public Property DocNumber As String = "N1"
        Public Property Id As Integer = 5
    End Class

    <Fact>
    Public Sub GeneratedInsertAndUpdateCommandsGetTheirParameters()
        Dim cmd As New SqlCommand()
        cmd.CommandText = cmd.UniversalInsertCommand(New MixedCase, "T")
        cmd.FillParameters(New MixedCase)
        Assert.Equal(2, cmd.Parameters.Count)

        cmd = New SqlCommand()
        cmd.CommandText = cmd.UniversalUpdateCommand(New MixedCase, "T", "Id")
        cmd.FillParameters(New MixedCase)
        Assert.Equal(2, cmd.Parameters.Count)
    End Sub

    <Fact>
    Public Sub DeclarationGoodsGetTheirOwnResolutionAndCommaPalletWeight()
        Dim body = GTD.Convert.Alta.XMLToObject(
            "<ESADout_CU xmlns=""urn:x""><ESADout_CUConsignee/><ESADout_CUConsignor/><ESADout_CUFinancialAdjustingResponsiblePerson/><ESADout_CUDeclarant/>" &
            "<ESADout_CUGoods><GoodsNumeric>1</GoodsNumeric><GrossWeightQuantity>1200</GrossWeightQuantity>" &
            "<PalleteInformation><PalleteDescription>Вес с поддонами 1250,5</PalleteDescription></PalleteInformation></ESADout_CUGoods>" &
            "<ESADout_CUGoods><GoodsNumeric>2</GoodsNumeric></ESADout_CUGoods>" &
            "<GTDOutResolution><GTDOutGoodsResolution><GoodsNumeric>1</GoodsNumeric><DecisionCode>10</DecisionCode><ResolutionDescription>Выпуск разрешен</ResolutionDescription></GTDOutGoodsResolution>" &
            "<GTDOutGoodsResolution><GoodsNumeric>2</GoodsNumeric><DecisionCode>40</DecisionCode><ResolutionDescription>Отказ</ResolutionDescription></GTDOutGoodsResolution></GTDOutResolution></ESADout_CU>")
        Dim first = body.GoodsPartial.Single(Function(g) g.Number = 1)
        Dim second = body.GoodsPartial.Single(Function(g) g.Number = 2)
        Assert.Equal(10, first.CustomStatusCode)
        Assert.Equal(40, second.CustomStatusCode)
        Assert.Equal("Отказ", second.CustomStatus)
        Assert.Equal(50.5D, first.PalletWeight)
    End Sub

    <Fact>
    Public Sub FailedEncryptedLoadLeavesTheFileEncrypted()
        Dim file = Path.Combine(Path.GetTempPath(), "other-" & Guid.NewGuid().ToString() & ".bin")
        IO.File.WriteAllText(file, "<?xml version=""1.0""?><OtherSettings><Name>Other</Name></OtherSettings>")
        Dim crypter As New SimplyCryptAES()
        crypter.EncryptFile(file, "<CRYPTO_KEY>")
        Dim encrypted = IO.File.ReadAllText(file)

        Assert.ThrowsAny(Of Exception)(Function() DataWorker(Of AppConfig).load(file, UseCrypt:=True))
        Assert.DoesNotContain("Other", IO.File.ReadAllText(file))
        Assert.Contains("Other", crypter.ReadEncryptedFile(file, "<CRYPTO_KEY>"))
    End Sub

    <Fact>
    Public Sub CorruptUpdateArchiveIsReportedAsAnError()
        Dim archive = Path.Combine(Path.GetTempPath(), "upd-" & Guid.NewGuid().ToString() & ".zip")
        IO.File.WriteAllText(archive, "not a zip archive")
        Dim failed As New Threading.ManualResetEventSlim()
        Dim upd As New AutoUpdate()
        upd.Updinfo.Uri = New Uri(archive).AbsoluteUri
        AddHandler upd.StatusChange, Sub(s, e) If e.Exception IsNot Nothing Then failed.Set()
        upd.Start()
        Assert.True(failed.Wait(30000))
        IO.File.Delete(Path.Combine(Path.GetDirectoryName(GetType(AutoUpdate).Assembly.Location), "UPDData.update"))
    End Sub
End Class
