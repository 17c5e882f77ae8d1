Imports System.Security.Cryptography
Imports WELLATRA.Client.SL

''' <summary>
''' Starts the stand-ins the work loop talks to, each on a folder of its own: the SQL Server
''' stand-in (seeded Alta and Alta SVH databases) and the web services stand-in by its start script
''' (which points the code's host names at 127.0.0.1); stops them after. It also passes the
''' library's integrity check as a caller does.
''' </summary>
Public Class StandIns
    Implements IDisposable

    Public ReadOnly WebFolder As String = Path.Combine(Path.GetTempPath(), "work-web-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly SqlFolder As String = Path.Combine(Path.GetTempPath(), "work-sql-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _sql As Process
    Private ReadOnly _web As Process

    Public Sub New()
        Dim root = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not File.Exists(Path.Combine(root.FullName, "WELLATRA.slnx"))
            root = root.Parent
        End While
        ' Another test run may hold the ports for a while.
        WaitForFreePort(1433)
        _sql = Start("mono", Path.Combine(root.FullName, "stubs", "SqlServer", "bin", "Debug", "net48", "SqlServer.exe"), SqlFolder)
        WaitForFreePort(80)
        _web = Start("bash", Path.Combine(root.FullName, "stubs", "WebServices", "start.sh"), WebFolder)

        Dim hash As String
        Using fs = File.OpenRead(GetType(StandIns).Assembly.Location)
            hash = BitConverter.ToString(MD5.Create().ComputeHash(fs)).Replace("-", "")
        End Using
        SL.API.LibSecurity.CID(New SL.CryptoLibrary.SimplyCryptAES().Encrypt(hash, Now.ToString("ddhMMh") & "<CALLER_ID_KEY>"))
    End Sub

    ''' <summary>Starts the program and waits for its first line (it prints one once listening).</summary>
    Private Shared Function Start(program As String, file As String, folder As String) As Process
        Dim p = Process.Start(New ProcessStartInfo(program, """" & file & """ """ & folder & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        p.StandardOutput.ReadLine()
        Return p
    End Function

    Private Shared Sub WaitForFreePort(port As Integer)
        Dim until = Date.Now.AddMinutes(2)
        Do
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", port)
                End Using
            Catch ex As Exception
                Return
            End Try
            Threading.Thread.Sleep(500)
        Loop While Date.Now < until
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In {_web, _sql}
            p.Kill()
            p.WaitForExit()
        Next
        Directory.Delete(WebFolder, True)
        Directory.Delete(SqlFolder, True)
    End Sub
End Class

<CollectionDefinition("stand-ins")>
Public Class StandInsCollection
    Implements ICollectionFixture(Of StandIns)
End Class
