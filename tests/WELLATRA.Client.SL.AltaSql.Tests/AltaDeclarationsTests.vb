Imports System.Data.SqlClient
Imports Newtonsoft.Json.Linq
Imports WELLATRA.Client.SL.Alta
Imports WELLATRA.Client.SL.Data.Config

<Collection("SqlServer")>
Public Class AltaDeclarationsTests
    Private Shared ReadOnly Alta As AltaDatabaseConfig = SqlServerFixture.Config(Of AltaDatabaseConfig)("Alta")

    Private Shared Function Query(sql As String) As JArray
        Return JArray.Parse(AltaSQLConnection.MakeReguest(Alta, sql))
    End Function

    <Fact>
    Public Sub TryToConnectOpensWithTheSqlLogin()
        AltaSQLConnection.tryToConnect(Alta)
    End Sub

    <Fact>
    Public Sub WrongPasswordIsRefused()
        Dim ex = Assert.Throws(Of SqlException)(Sub() AltaSQLConnection.tryToConnect(SqlServerFixture.Config(Of AltaDatabaseConfig)("Alta", "wrong")))
        Assert.Equal(18456, ex.Number)
    End Sub

    <Fact>
    Public Sub GetAltaDBIDReadsTheServiceBrokerGuid()
        Dim config = SqlServerFixture.Config(Of AltaDatabaseConfig)("Alta")
        Dim id = AltaSQLConnection.GetAltaDBID(config)
        Assert.NotEqual(Guid.Empty, Guid.Parse(id))
        Assert.Equal(id, config.DataBaseID)
        Assert.NotEqual(id, AltaSQLConnection.GetAltaDBID(SqlServerFixture.Config(Of AltaSVHDatabaseConfig)("AltaSVH")))
    End Sub

    <Fact>
    Public Sub GetEdDocsListReadsMessagesFromTheBlobDatabaseAndAddsTheMarker()
        Dim docs = AltaSQLConnection.GetEdDocsList(Alta, "('CMN.11043')", New Date(2025, 1, 1))

        Dim doc = Assert.Single(docs)
        Assert.Equal("6f1c1d4e-0d7b-4f7e-9a51-1b2c3d4e5f60", doc.docGuid)
        Assert.Equal("10702020/100625/0001234", doc.RegNumber)
        Assert.Equal("10702020/100625/0001234", doc.msg.SelectSingleNode("//GTDID").InnerText)
        Assert.Equal("ivanov", doc.UserIdentify.Nick)
        Assert.Equal(New Date(2025, 6, 10, 9, 30, 0), doc.RecordModifyDateTime)
        ' the RecModify default now stamps new messages
        Dim row = Query("INSERT INTO dbo.EDMsgs (DocGuid, MessageType) VALUES ('00000000-0000-0000-0000-000000000001', 'CMN.00001'); " &
                        "SELECT RecModify FROM dbo.EDMsgs WHERE MessageType = 'CMN.00001'").Single()
        Assert.NotEqual(JTokenType.Null, row("RecModify").Type)
        Assert.Empty(AltaSQLConnection.GetEdDocsList(Alta, "('CMN.11043')", New Date(2025, 6, 10, 9, 30, 0)))
    End Sub

    <Fact>
    Public Sub RemoveLoadMarkerIndexDropsTheDefault()
        AltaSQLConnection.GetEdDocsList(Alta, "('CMN.11010')", New Date(2025, 1, 1))
        AltaSQLConnection.RemoveLoadMarkerIndex(Alta)

        Dim row = Query("INSERT INTO dbo.EDMsgs (DocGuid, MessageType) VALUES ('00000000-0000-0000-0000-000000000002', 'CMN.00002'); " &
                        "SELECT RecModify FROM dbo.EDMsgs WHERE MessageType = 'CMN.00002'").Single()
        Assert.Equal(JTokenType.Null, row("RecModify").Type)
        AltaSQLConnection.RemoveLoadMarkerIndex(Alta)
    End Sub

    <Fact>
    Public Sub MakeReguestReturnsTheRowsAsJson()
        Assert.Equal("[{""REGNUM"":""10702020/100625/0001234"",""DOCKEY"":1},{""REGNUM"":""10702020/110625/0001235"",""DOCKEY"":2}]",
                     AltaSQLConnection.MakeReguest(Alta, "SELECT TOP 2 REGNUM, DOCKEY FROM [dbo].[Docs] ORDER BY DOCKEY"))
    End Sub
End Class
