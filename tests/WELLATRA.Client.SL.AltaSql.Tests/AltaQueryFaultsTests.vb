Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading
Imports Newtonsoft.Json.Linq
Imports WELLATRA.Client.SL.Alta
Imports WELLATRA.Client.SL.Data.Config
Imports WELLATRA.Client.SL.Services.ExchangeTypes.ExchangeMessages.AltaSVH
Imports WELLATRA.Client.SL.wellaTraWebService

<Collection("SqlServer")>
Public Class AltaQueryFaultsTests
    Private Shared ReadOnly Alta As AltaDatabaseConfig = SqlServerFixture.Config(Of AltaDatabaseConfig)("Alta")
    Private Shared ReadOnly SVH As AltaSVHDatabaseConfig = SqlServerFixture.Config(Of AltaSVHDatabaseConfig)("AltaSVH")

    Private Shared Function Query(sql As String) As JArray
        Return JArray.Parse(AltaSQLConnection.MakeReguest(SVH, sql))
    End Function

    ''' <summary>The message type list as the service builds it from the server's codes, one code holding an apostrophe.</summary>
    <Fact>
    Public Sub MessageTypeListsWithAnApostropheInACodeStillReadTheDocuments()
        Const codes = "( 'CMN.11043', 'CMN.O'11')"
        Const docGuid = "6f1c1d4e-0d7b-4f7e-9a51-1b2c3d4e5f60"

        Assert.Contains(AltaSQLConnection.GetEdDocsList(Alta, codes, New Date(2025, 1, 1)), Function(d) d.docGuid = docGuid)
        AltaSQLConnection.GetEdMsgsList(Alta, codes, New Date(2100, 1, 1))
        Assert.Equal("ivanov", Assert.Single(AltaSQLConnection.GetEdDocsListByDocid(Alta, docGuid, codes)).UserIdentify.Nick)
    End Sub

    ''' <summary>Registrations as a list message brings them: each numbers its partitions and goods in their order.</summary>
    <Fact>
    Public Sub SVHPostPassRegistrationInsertNumbersPartitionsAndGoodsInTheirOrder()
        For sent = 1 To 5
            Dim registration As New AltaPassRegistration With {.propusk = "111111", .WELLATRA_ReciverINN = "7701234567", .[date] = New Date(2026, 2, 1),
                .uved_time = "10:00", .uved_type = "", .nlic = "", .ncar = "А123ВС77", .car_type = "", .new1 = "", .drv_man = "", .drv_man_post = "",
                .iarea_id = "", .iplace = "", .tcmr_tp = "", .tcmr = "", .tcmr_date = New Date(2026, 1, 31)}
            For p = 0 To 9
                Dim partition As New AltaPassRegistration.Partion With {.sub_id = "CMR-R" & p, .sub_tp = "02015", .receiver = 111111, .rname = "", .cmr_tp = "",
                    .cmr = "", .cmr_date = New Date(2026, 1, 31), .key_id = "R" & p, .ids = "R" & p, .tnved = "", .goods = "", .curr = ""}
                For g = 0 To 9
                    partition.WELLATRA_Goods.Add(New AltaPassRegistration.Good With {.key_id = "R" & p, .ids = "R" & p, .invtnved = "", .igoods = "товар " & g, .invcurr = ""})
                Next
                registration.WELLATRA_Partion.Add(partition)
            Next

            ' the first is written, the others are already there
            AltaSQLConnection.SVHPostPassRegistrationInsert(SVH, registration)

            Assert.Equal(Enumerable.Range(0, 10), registration.WELLATRA_Partion.Select(Function(p) p.id_int))
            Assert.Equal(Enumerable.Range(0, 100), registration.WELLATRA_Partion.SelectMany(Function(p) p.WELLATRA_Goods).Select(Function(g) g.id_int))
        Next
    End Sub

    ''' <summary>A registration without pass number whose two consignments belong to one pass reports both receivers.</summary>
    <Fact>
    Public Sub SVHSendDataAltaKeepsEveryReceiverOfARegistrationWithoutPassNumber()
        Query("INSERT INTO dbo.REG_MAIN (id, propusk, date, uved_time, rdate, rtime, ncar, postdate) VALUES (900001, '', '2030-01-10 00:00:00', '10:00', '2030-01-10 00:00:00', '09:00', 'Е001КХ77', '2030-01-10 12:00:00'); " &
              "INSERT INTO dbo.REG_SUB (main_id, sub_id, receiver, ids) VALUES (900001, 'CMR-N1', 111111, '9000011'); " &
              "INSERT INTO dbo.REG_SUB (main_id, sub_id, receiver, ids) VALUES (900001, 'CMR-N2', 111112, '9000012')")
        Dim config = SqlServerFixture.Config(Of AltaSVHDatabaseConfig)("AltaSVH")
        config.LastCheckDate = New Date(2030, 1, 1)
        config.LastCheckDateTo = New Date(2030, 1, 31)
        Dim culture = Thread.CurrentThread.CurrentCulture
        Thread.CurrentThread.CurrentCulture = New CultureInfo("ru-RU")
        Try
            Dim pass = CType(AltaSQLConnection.SVHSendDataAlta(config).Last().Value, SVHProcessItem)

            Assert.Equal({"7701234567", "770123456789"}, pass.Recivers.Select(Function(r) r.INN).OrderBy(Function(inn) inn))
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

    <Fact>
    Public Sub SVHPostPassOUTInsertKeepsTheStoredLotsWhenANewLotIsRefused()
        ' PROP_EXT and its lots as the SVH database holds them (the stand-in's seed names only what the queries read)
        For Each statement In {"ALTER TABLE dbo.PROP_EXT ADD nid int", "ALTER TABLE dbo.PROP_EXT ADD truck nvarchar(50)", "ALTER TABLE dbo.PROP_EXT ADD trailer nvarchar(50)",
                         "ALTER TABLE dbo.PROP_EXT ADD ncar nvarchar(20)", "ALTER TABLE dbo.PROP_EXT ADD ndoc nvarchar(50)", "ALTER TABLE dbo.PROP_EXT ADD posted bit",
                         "CREATE TABLE dbo.PROP_EXT1_SUB (main_id int, sub_id nvarchar(50), ids nvarchar(50) NOT NULL, ndoc nvarchar(50))"}
            Try
                AltaSQLConnection.MakeReguest(SVH, statement)
            Catch ex As SqlException
                ' already there
            End Try
        Next
        Dim pass As New ALtaPassOut With {.id_ent = "111111", .nid = 1, .dateex = New Date(2026, 2, 1), .timeex = "08:30", .ncar = "А123ВС77", .ndoc = "ДО-1"}
        pass.WELLATRA_Partion.Add(New ALtaPassOut.Partion With {.sub_id = "CMR-0001", .ids = "8000011", .ndoc = "ДО-1"})
        pass.WELLATRA_Partion.Add(New ALtaPassOut.Partion With {.sub_id = "CMR-0002", .ids = "8000012", .ndoc = "ДО-1"})
        AltaSQLConnection.SVHPostPassOUTInsert(SVH, pass)
        Dim id = pass.id

        ' sent again with a new lot and one without its consignment id, which the table refuses
        pass.WELLATRA_Partion = New List(Of ALtaPassOut.Partion) From {New ALtaPassOut.Partion With {.sub_id = "CMR-0003", .ids = "8000013"}, New ALtaPassOut.Partion With {.sub_id = "CMR-0004"}}
        Assert.ThrowsAny(Of SqlException)(Sub() AltaSQLConnection.SVHPostPassOUTInsert(SVH, pass))

        Assert.Equal(id, pass.id)
        Assert.Equal({"8000011", "8000012"}, Query("SELECT ids FROM dbo.PROP_EXT1_SUB WHERE main_id = " & id & " ORDER BY ids").Select(Function(r) r("ids").ToString()))
    End Sub
End Class
