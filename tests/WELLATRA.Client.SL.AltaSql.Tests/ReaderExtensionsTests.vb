Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports WELLATRA.Client.SL.Data.Config

<Collection("SqlServer")>
Public Class ReaderExtensionsTests

    <Fact>
    Public Sub ReaderExtensionsReturnColumnValuesAndNothingForNull()
        Using con As New SqlConnection(SqlServerFixture.Config(Of AltaCommoneDatabaseConfig)("Alta").ConServer)
            con.Open()
            Using r = New SqlCommand("select REGNUM, NULL from Docs where DOCKEY = 1", con).ExecuteReader()
                Assert.True(r.Read())
                Assert.Equal("10702020/100625/0001234", r.Def(Of Object)(0).ToString())
                Assert.Equal("10702020/100625/0001234", r.Val(Of SqlString)(0).Value.Value)
                Assert.Equal("10702020/100625/0001234", r.Ref(Of INullable)(0).ToString())
                Assert.Null(r.Def(Of Object)(1))
                Assert.Null(r.Ref(Of INullable)(1))
            End Using
        End Using
    End Sub
End Class
