Imports System.Data.SqlClient
Imports System.IO
Imports System.Net.Sockets
Imports System.Security.Cryptography
Imports WELLATRA.Client.SL.CryptoLibrary
Imports WELLATRA.Client.SL.Data.Config

''' <summary>Starts the SQL Server stand-in on 127.0.0.1:1433 over a fresh data folder and stops it after the tests.</summary>
Public Class SqlServerFixture
    Implements IDisposable

    Private ReadOnly _server As Process
    Private ReadOnly _data As String = Path.Combine(Path.GetTempPath(), "sqlserver-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        _server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServer.exe") & """ """ & _data & """") With {.UseShellExecute = False})
        For attempt = 1 To 100
            Try
                Using probe As New TcpClient("127.0.0.1", 1433)
                End Using
                Exit For
            Catch ex As SocketException
                Threading.Thread.Sleep(200)
            End Try
        Next
        Threading.Thread.Sleep(300)
        If _server.HasExited Then Throw New InvalidOperationException("The SQL Server stand-in did not start (is port 1433 taken?)")
        PassIntegrityCheck()
    End Sub

    ''' <summary>Passes the library's integrity check as a caller does: this assembly's hash, encrypted with the caller key.</summary>
    Private Shared Sub PassIntegrityCheck()
        Dim hash As String
        Using fs = File.OpenRead(GetType(SqlServerFixture).Assembly.Location)
            hash = BitConverter.ToString(MD5.Create().ComputeHash(fs)).Replace("-", "")
        End Using
        API.LibSecurity.CID(New SimplyCryptAES().Encrypt(hash, Now.ToString("ddhMMh") & "<CALLER_ID_KEY>"))
    End Sub

    Public Shared Function Config(Of T As {AltaCommoneDatabaseConfig, New})(database As String, Optional password As String = "alta-stand-in") As T
        Return New T With {.ConServerName = "127.0.0.1,1433", .ConDBName = database, .ConServerUserID = "alta", .ConServerPasswordCriptDecript = password}
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        SqlConnection.ClearAllPools()
        If Not _server.HasExited Then _server.Kill()
        _server.WaitForExit()
        _server.Dispose()
        Directory.Delete(_data, True)
    End Sub
End Class

<CollectionDefinition("SqlServer")>
Public Class SqlServerCollection
    Implements ICollectionFixture(Of SqlServerFixture)
End Class
