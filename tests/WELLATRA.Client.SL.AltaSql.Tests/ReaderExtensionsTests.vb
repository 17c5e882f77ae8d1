Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports WELLATRA.Client.SL.Data.Config
Imports GuiReader = WELLATRA.Client.SqlDataReaderExtensions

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

    ''' <summary>The GUI's (001) own copies of the helpers.</summary>
    <Fact>
    Public Sub GuiReaderHelpersReturnColumnValues()
        Using con As New SqlConnection(SqlServerFixture.Config(Of AltaCommoneDatabaseConfig)("Alta").ConServer)
            con.Open()
            Using cmd As New SqlCommand("select 'Ann' as name, 5 as n", con), r = cmd.ExecuteReader()
                Assert.True(r.Read())
                Assert.Equal("Ann", GuiReader.Ref(Of String)(r, 0))
                Assert.Equal(5, GuiReader.Val(Of Integer)(r, 1))
                Assert.Equal("Ann", GuiReader.Def(Of String)(r, 0))
                Assert.Equal(5, GuiReader.Def(Of Integer)(r, 1))
            End Using
        End Using
    End Sub
End Class
