Imports System.IO
Imports System.Net
Imports System.Threading
Imports NamedPipeWrapper
Imports WELLATRA.Client.SL

''' <summary>The service started with mono-service as the README says, its pipe read the way the GUI reads it.</summary>
Public Class ServiceRunTests

    Private Const OneSKey As String = "KEY1C"

    ''' <summary>The service running from a copy of this folder, with settings that name one 1C database.</summary>
    Private Class RunningService
        Implements IDisposable

        Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "wellatra-service-" & Guid.NewGuid().ToString("N"))
        Private ReadOnly _messages As New List(Of String)
        Private ReadOnly _client As New NamedPipeClient(Of NamedPipe.Message)("WELLATRA.Client.NPS")

        Sub New()
            Directory.CreateDirectory(Path.Combine(_dir, "PELROBEX", "wellaTraClient"))
            For Each f In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory).Where(Function(n) n.EndsWith(".dll") OrElse n.EndsWith(".exe"))
                File.Copy(f, Path.Combine(_dir, Path.GetFileName(f)))
            Next
            File.WriteAllText(Path.Combine(_dir, "PELROBEX", "wellaTraClient", "AppConfig.bin"),
                "<?xml version=""1.0""?><AppConfig><OneSDataBases><OneSDatabaseConfig><Name>1C</Name><SecretKey>" & OneSKey & "</SecretKey></OneSDatabaseConfig></OneSDataBases></AppConfig>")
            AddHandler _client.ServerMessage, Sub(m)
                                                  SyncLock _messages
                                                      _messages.Add(m.Text)
                                                  End SyncLock
                                              End Sub
            ' The client waits for the pipe that OnStart opens, so it hears the first message.
            Dim connect = Task.Run(Sub()
                                       Dim until = Now.AddSeconds(30)
                                       While True
                                           Try
                                               _client.Start(500)
                                               Exit While
                                           Catch ex As Exception When Now < until
                                               Thread.Sleep(20)
                                           End Try
                                       End While
                                   End Sub)
            Dim start As New ProcessStartInfo("mono-service", String.Format("-l:""{0}"" -d:""{1}"" ""{2}""", LockFile, _dir, Path.Combine(_dir, "WELLATRA.Client.Service.exe"))) With {.UseShellExecute = False}
            start.EnvironmentVariables("MONO_IOMAP") = "all"
            Process.Start(start).WaitForExit()
            Try
                connect.Wait()
            Catch ex As AggregateException
                [Stop]()
                Throw
            End Try
        End Sub

        Private ReadOnly Property LockFile As String
            Get
                Return Path.Combine(_dir, "service.lock")
            End Get
        End Property

        ''' <summary>Waits until the pipe told the text; False when it did not within the time.</summary>
        Function Told(text As String, Optional seconds As Integer = 20) As Boolean
            Dim until = Now.AddSeconds(seconds)
            Do
                SyncLock _messages
                    If _messages.Contains(text) Then Return True
                End SyncLock
                Thread.Sleep(100)
            Loop While Now < until
            Return False
        End Function

        ''' <summary>Stops it as the README says: SIGTERM to the pid in the lock file, which mono-service removes on exit.</summary>
        Sub [Stop]()
            If Not File.Exists(LockFile) Then Return
            Process.Start("kill", File.ReadAllText(LockFile).Trim()).WaitForExit()
            Dim until = Now.AddSeconds(20)
            While File.Exists(LockFile) AndAlso Now < until
                Thread.Sleep(100)
            End While
        End Sub

        Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
            _client.Stop()
            Try
                Directory.Delete(_dir, True)
            Catch ex As IOException
            End Try
        End Sub
    End Class

    <Fact>
    Public Sub StartAndStopAreToldOnThePipe()
        Using service As New RunningService()
            Assert.True(service.Told("Служба запущена"))
            Assert.False(service.Told("Ошибка  запуска службы", 0))
            service.Stop()
            Assert.True(service.Told("Служба остановлена"))
        End Using
    End Sub

    ''' <summary>1C's SOAP call to DoFunction; returns the answer's error code.</summary>
    Private Shared Function DoFunction(data As String) As String
        Using web As New WebClient With {.Encoding = Text.Encoding.UTF8}
            web.Headers("Content-Type") = "text/xml; charset=utf-8"
            web.Headers("SOAPAction") = """http://UE.Samples/ICalculator/DoFunction"""
            Dim envelope = New XElement(XName.Get("Envelope", "http://schemas.xmlsoap.org/soap/envelope/"),
                                        New XElement(XName.Get("Body", "http://schemas.xmlsoap.org/soap/envelope/"),
                                                     New XElement(XName.Get("DoFunction", "http://UE.Samples"), New XElement(XName.Get("data", "http://UE.Samples"), data))))
            Dim answer = XDocument.Parse(web.UploadString("http://127.0.0.1:8001/uesamples/calc", envelope.ToString()))
            Return XElement.Parse(answer.Descendants(XName.Get("DoFunctionResult", "http://UE.Samples")).Single().Value).<error>.<code>.Value
        End Using
    End Function

    <Fact>
    Public Sub OneCEndpointChecksTheKey()
        Using service As New RunningService()
            ' The worker loads the settings 30 seconds after the start; with a 1C database it opens the endpoint.
            Assert.True(service.Told("Запуск службы WELLATRAConnect для 1С", 60))
            Dim until = Now.AddSeconds(10)
            Dim code As String = Nothing
            While code Is Nothing
                Try
                    code = DoFunction("getdtlist%!%WRONG#%x")
                Catch ex As WebException When Now < until
                    Thread.Sleep(200)
                End Try
            End While
            Assert.Equal("01", code)
            Assert.Equal("01", DoFunction(""))
            Assert.Equal("98", DoFunction("nosuchcommand%!%" & OneSKey))
        End Using
    End Sub
End Class
