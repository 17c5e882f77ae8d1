Imports System.Globalization
Imports System.Threading
Imports Newtonsoft.Json.Linq
Imports WELLATRA.Client.SL.Alta
Imports WELLATRA.Client.SL.Data.Config
Imports WELLATRA.Client.SL.Services.ExchangeTypes.ExchangeMessages.AltaSVH
Imports WELLATRA.Client.SL.wellaTraWebService

<Collection("SqlServer")>
Public Class AltaSVHTests
    Private Shared ReadOnly SVH As AltaSVHDatabaseConfig = SqlServerFixture.Config(Of AltaSVHDatabaseConfig)("AltaSVH")

    Private Shared Function Query(sql As String) As JArray
        Return JArray.Parse(AltaSQLConnection.MakeReguest(SVH, sql))
    End Function

    <Fact>
    Public Sub SVHSendDataAltaReportsTheEntryAndItsReceiver()
        Dim config = SqlServerFixture.Config(Of AltaSVHDatabaseConfig)("AltaSVH")
        config.LastCheckDate = New Date(2025, 6, 1)
        config.LastCheckDateTo = New Date(2025, 6, 30)
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("ru-RU")
        Try
            Dim entries = AltaSQLConnection.SVHSendDataAlta(config)

            Assert.Equal(2, entries.Count)
            Dim entry = CType(entries(0).Value, SVHProcessItem)
            Assert.Equal(111111, entry.PassID)
            Assert.Equal(New Date(2025, 6, 10, 9, 15, 0), entry.EntranceDate)
            Assert.Equal("А123ВС77", entry.CarNumber)
            Dim receiver = CType(entries(1).Value, SVHProcessItem).Recivers.Last()
            Assert.Equal("770123456789", receiver.INN)
            Assert.Equal("CMR-0001", receiver.ConsignmentPrintID)
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub SVHSendDataAltaContatctsSendsContactsChangedSinceTheFilterDate()
        Dim message = JObject.Parse(AltaSQLConnection.SVHSendDataAltaContatcts(SVH, "", New Date(2025, 6, 2)))

        Assert.Equal("SVHSendDataAltaContatcts", message("msgType").ToString())
        Dim contact = JObject.Parse(Assert.Single(message("Data")).ToString())
        Assert.Equal("770123456789", contact("inn").ToString())
        Assert.Equal("ИП Иванов И.И.", contact("name").ToString())
    End Sub

    <Fact>
    Public Sub SVHPostContactInsertAddsANewContactAndUpdatesItByInn()
        Dim contact As New AltaContact With {.inn = "7709876543", .name = "АО ""Склад""", .email = "sklad@mail.example"}
        AltaSQLConnection.SVHPostContactInsert(SVH, contact)
        Assert.Equal(111113, contact.contact)

        Dim again As New AltaContact With {.inn = "7709876543", .name = "АО ""Склад-2"""}
        AltaSQLConnection.SVHPostContactInsert(SVH, again)
        Assert.Equal(111113, again.contact)
        Dim row = Query("SELECT contact, name, country FROM dbo.CONTACT WHERE inn = '7709876543'").Single()
        Assert.Equal("АО ""Склад-2""", row("name").ToString())
        Assert.Equal("643", row("country").ToString())
    End Sub

    <Fact>
    Public Sub SVHPostPassInsertWritesANewPassAndUpdatesItWhenSentAgain()
        Dim pass As New ALtaPass With {.WELLATRA_ReciverINN = "7701234567", .nid = 7, .dateen = New Date(2026, 1, 15), .timeen = "14:05",
            .ncar = "В456ОР99", .ntir = "TIR-0002", .new1 = "ООО ""Перевозчик""", .rec = "неизвестно", .aim = "доставка груза"}
        pass.WELLATRA_Partion.Add(New ALtaPass.Partion With {.sub_id = "CMR-0002", .sub_tp = "02015", .trec = 111111, .tname = "ООО ""Ромашка""", .sub_date = "2026-01-14"})

        AltaSQLConnection.SVHPostPassInsert(SVH, pass)

        Assert.Equal("111112", pass.id)
        Dim row = Query("SELECT id, contact, rec, ncar, dtir FROM dbo.PROP_ENT WHERE nid = 7").Single()
        Assert.Equal(111112, CInt(row("id")))
        Assert.Equal(111111, CInt(row("contact")))
        Assert.Equal("ООО ""Ромашка""", row("rec").ToString())
        Assert.Equal(JTokenType.Null, row("dtir").Type)
        Assert.Equal("CMR-0002", Query("SELECT sub_id FROM dbo.PROP_ENT1_SUB WHERE main_id = 111112").Single()("sub_id").ToString())

        ' sent again, the pass is updated and its partitions replaced
        pass.ncar = "В789ОР99"
        AltaSQLConnection.SVHPostPassInsert(SVH, pass)
        Assert.Equal("В789ОР99", Query("SELECT ncar FROM dbo.PROP_ENT WHERE nid = 7").Single()("ncar").ToString())
        Assert.Single(Query("SELECT sub_id FROM dbo.PROP_ENT1_SUB WHERE main_id = 111112"))
    End Sub
End Class
