Imports WELLATRA.Client.SL
Imports WELLATRA.Client.SL.FenverelServiceST

''' <summary>
''' Starts the web services stand-in with the README's start script (which also points the code's
''' host names at 127.0.0.1) on a folder of its own, and stops it after.
''' </summary>
Public Class StandIn
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "webservices-" & Guid.NewGuid().ToString("N"))
    Private _process As Process

    Public Sub New()
        Dim dir = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        While Not File.Exists(Path.Combine(dir.FullName, "stubs", "WebServices", "start.sh"))
            dir = dir.Parent
        End While
        ' Another test run may hold port 80 for a while: then the program exits before it says it
        ' listens, and it is started again once the port is free.
        Dim until = Date.Now.AddMinutes(3)
        Dim started As Boolean
        Do
            While PortTaken(80) AndAlso Date.Now < until
                Threading.Thread.Sleep(500)
            End While
            _process = Process.Start(New ProcessStartInfo("bash", """" & Path.Combine(dir.FullName, "stubs", "WebServices", "start.sh") & """ """ & Folder & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            started = _process.StandardOutput.ReadLine() IsNot Nothing
        Loop Until started OrElse Date.Now >= until
        If Not started Then Throw New InvalidOperationException("The web services stand-in did not start: port 80 stays taken")
    End Sub

    Friend Shared Function PortTaken(port As Integer) As Boolean
        Try
            Using c As New Net.Sockets.TcpClient("127.0.0.1", port)
                Return True
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _process.HasExited Then _process.Kill()
        _process.WaitForExit()
        Directory.Delete(Folder, True)
    End Sub
End Class

<CollectionDefinition("stand-in")>
Public Class StandInCollection
    Implements ICollectionFixture(Of StandIn)
End Class

<Collection("stand-in")>
Public Class WebServicesTests

    Private ReadOnly _folder As String

    Public Sub New(standIn As StandIn)
        _folder = standIn.Folder
    End Sub

    <Fact>
    Public Sub TimeTokenAndErrorTracesReachTheAppsService()
        API.appsWebApi.MOrkSKEY = Function() "ORG-7"
        Assert.InRange((API.appsWebApi.GetSrvTUTC(True) - Date.UtcNow).TotalMinutes, -1, 1)
        Dim probe = "probe " & Guid.NewGuid().ToString()
        API.appsWebApi.TraceErrorDirectly(New InvalidOperationException(probe))

        Dim log = File.ReadAllText(Path.Combine(_folder, "traces.log"))
        Assert.Contains("GetTimeTokenV3", log)
        Assert.Contains(probe, log)
        Assert.Contains("""Source"":""ORG-7""", log)
    End Sub

    <Fact>
    Public Sub LicenceUseIsRefused()
        Dim answer = API.appsWebApi.GetUsage(New IFenverelServiceSTUseProductMessage With {._GK = Guid.NewGuid().ToString(), .UseNumber = 1})
        Assert.True(answer.IsError)
        Assert.NotEmpty(answer.ErrorText)
    End Sub

    <Fact>
    Public Sub UpdateIsOfferedOnlyWhenANewerPackageIsServed()
        Assert.False(API.AutoUpdate.Check("key", False).IsNeedToUpdate)

        File.WriteAllBytes(Path.Combine(_folder, "updates", "99.0.0.0.zip"), {1, 2, 3})
        Dim check = API.AutoUpdate.Check("key", False)
        Assert.True(check.IsNeedToUpdate)
        Assert.Equal(New Byte() {1, 2, 3}, New Net.WebClient().DownloadData(CType(check.UpdateInfo, IFenverelServiceSTUpdateInfo).Uri))
    End Sub
End Class
