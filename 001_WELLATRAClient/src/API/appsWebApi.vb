' Client gateway to a SOAP service reached over basic HTTP. getConnection opens a client against a
' primary host and falls back to a second host, then to a DNS flush and retry. Every other method
' goes through getConnection. Error reports, usage queries, time tokens and update checks are
' encrypted with SimplyCryptAES before sending. Error reports that fail to send are queued in
' _catch, and the shared timer retries them every ten minutes until the queue is empty. The
' MOrkSKEY and Source delegates supply organisation data for reports. Until MOrkSKEY is replaced
' it throws, which sends every report down its failure path.
Imports WELLATRA.Client.CryptoLibrary
Imports Newtonsoft.Json
Imports System.ServiceModel
Imports Ionic.Zip
Imports WELLATRA.Client.Apps.Shared

Namespace API
Public Class appsWebApi
    ''' <summary>
    ''' 600000 ms is ten minutes. The timer is only started by TraceErrorDirectly after a failed
    ''' send and is stopped by its own handler once _catch is empty.
    ''' </summary>
    Shared WithEvents _timer As New Timers.Timer(600000)
    Protected Friend Shared MOrkSKEY As Func(Of String) = Function()
                                                              Throw New Exception("Не установлен параметр код организации")
                                                          End Function
    Protected Friend Shared Source As Func(Of String) = Function()
                                                              Return "Не установлен"
                                                        End Function
    ''' <summary>
    ''' Keyed by the text of the innermost exception, so a repeated identical error keeps only its
    ''' first queued log.
    ''' </summary>
    Private Shared _catch As New System.Collections.Concurrent.ConcurrentDictionary(Of String, String)

    ''' <summary>
    ''' Interactive report: asks the user before sending. If building or sending the report throws,
    ''' it offers to save the details into a password-protected zip instead.
    ''' </summary>
    Public Shared Sub TraceError(_ex As Exception)

        Try
            Dim f As New DialogWindow With {.YesB = "Отправить данные"}
            If f.ShowAsk("При выполнении программы произошла ошибка. Отправить данные поставщику программного обеспечения для анализа и исправления ошибок?", "Отчет об ошибках", DialogWindow.type.Danger) = DialogResult.Yes Then

                Using apps = getConnection()
                    Dim log As String = ""
                    log = _ex.ToString
                    ' After this loop _ex points at the innermost exception, so the report's
                    ' EventName and EventSource come from the root cause.
                    While _ex.InnerException IsNot Nothing
                        log &= vbNewLine & "Inner Error"
                        log &= vbNewLine & "========="
                        log &= vbNewLine & _ex.InnerException.ToString
                        _ex = _ex.InnerException
                    End While

                    Logging.SequrityWrite(log)
                    Dim d = New Apps.Shared.ErroDescription With {.Caller = Application.ApplicationName, .SourceID = Source.Invoke, .EventName = _ex.Message, .EventSource = _ex.Source, .Source = MOrkSKEY.Invoke}
                    apps.TraceErrV2(New SimplyCryptAES().Encrypt(JsonConvert.SerializeObject(d), "TRACE_KEY_PLACEHOLDER"), log)
                    apps.Close()
                End Using
            End If

        Catch ex_ As Exception
            Dim cdlg_I As New DialogWindow With {.YesB = "Сохранить в файл"}

            If cdlg_I.ShowAsk("При отправки данных поставщику произошла ошибка. Вы можете сохранить файл с информацией на диске и отправить его поставщику ПО по почте или другим способом.", "Ошибка отправки данных", DialogWindow.type.Danger) = DialogResult.Yes Then
                Dim _d As New SaveFileDialog
                _d.Filter = "Файл отладки (*.debug)|*.debug"
                If _d.ShowDialog = DialogResult.OK Then
                    Dim log As String = ""
                    ' If the failure came after the first loop had run, _ex is already the
                    ' innermost exception, so this log starts from it.
                    log = _ex.ToString
                    While _ex.InnerException IsNot Nothing
                        log &= vbNewLine & "Inner Error"
                        log &= vbNewLine & "========="
                        log &= vbNewLine & _ex.InnerException.ToString
                        _ex = _ex.InnerException
                    End While
                    log &= vbNewLine & "========="
                    log &= vbNewLine & "ОШИБКА ОТПРАВКИ ДАННЫХ:"
                    log &= vbNewLine & "========="
                    log &= vbNewLine & ex_.ToString
                    While ex_.InnerException IsNot Nothing
                        log &= vbNewLine & "Inner Error"
                        log &= vbNewLine & "========="
                        log &= vbNewLine & ex_.InnerException.ToString
                        ex_ = ex_.InnerException
                    End While
                    Logging.SequrityWrite(log)

                    ' The zip holds one entry, Info.txt, containing the combined log of the
                    ' original error and the sending error.
                    Using apps = New ZipFile
                        apps.Password = "<DEBUG_ARCHIVE_PASSWORD>"
                        apps.CompressionLevel = Ionic.Zlib.CompressionLevel.BestCompression
                        apps.AddEntry("Info.txt", log)
                        apps.Save(_d.FileName)
                    End Using
                End If

            End If
        End Try



    End Sub
    ''' <summary>
    ''' Both optionals fall back to defaults. A zero or omitted timeout becomes five minutes,
    ''' because Nothing for a TimeSpan is TimeSpan.Zero. A zero MessageLenght keeps the binding's
    ''' default sizes. Every connection failure is rethrown as one generic exception.
    ''' </summary>
    Protected Friend Shared Function getConnection(Optional _timeout As TimeSpan = Nothing, Optional MessageLenght As Integer = 0) As FenverelServiceST.FenverelServiceSTClient

        Dim targetURI As String = "http://apps.service-host.example/Service/FenverelServiceST.svc"

        Dim Addr = New EndpointAddress(targetURI)
        Dim httpBinding As New BasicHttpBinding()
        ' Because of this default, the following check is always true and all four binding
        ' timeouts are set.
        If _timeout = Nothing Then
            _timeout = TimeSpan.FromMinutes(5)
        End If
        If _timeout <> Nothing Then
            httpBinding.CloseTimeout = _timeout
            httpBinding.OpenTimeout = _timeout
            httpBinding.ReceiveTimeout = _timeout
            httpBinding.SendTimeout = _timeout
        End If

        If MessageLenght <> Nothing Then
            ' Sizes scale linearly with MessageLenght: 100 gives MaxReceivedMessageSize 650000 and
            ' MaxStringContentLength 500000.
            httpBinding.MaxReceivedMessageSize = MessageLenght * 65 * 100
            httpBinding.ReaderQuotas.MaxStringContentLength = MessageLenght * 1000 * 5
        End If
        Dim client As FenverelServiceST.FenverelServiceSTClient = Nothing

        Try
            ' Lets the default proxy authenticate with the current Windows user's credentials.
            System.Net.WebRequest.DefaultWebProxy.Credentials = Net.CredentialCache.DefaultNetworkCredentials

            client = New FenverelServiceST.FenverelServiceSTClient(httpBinding, Addr)
            Try
                If client.State <> ServiceModel.CommunicationState.Opened Then client.Open()
            Catch ex As Exception
                Try
                    Addr = New EndpointAddress("http://apps2.service-host.example/Service/FenverelServiceST.svc")

                    client = New FenverelServiceST.FenverelServiceSTClient(httpBinding, Addr)
                    If client.State <> ServiceModel.CommunicationState.Opened Then client.Open()
                Catch ex2 As Exception
                    ' The last attempt flushes DNS and then retries Open on the client built for
                    ' the second host.
                    FlushDNS()
                    If client.State <> ServiceModel.CommunicationState.Opened Then client.Open()
                End Try
            End Try
        Catch ex As System.ServiceModel.EndpointNotFoundException
            Throw New Exception("Не возможно подключиться к серверу.")
        Catch ex As Exception
            Throw New Exception("Не возможно подключиться к серверу.")
        End Try
        Return client
    End Function
    ''' <summary>
    ''' Setting DnsRefreshTimeout to 0 stops ServicePointManager reusing a cached resolution. The
    ''' primary host is then resolved again and ipconfig /flushdns runs in a hidden window, without
    ''' waiting for it to finish.
    ''' </summary>
    Private Shared Sub FlushDNS()
        System.Net.ServicePointManager.DnsRefreshTimeout = 0
        System.Net.Dns.GetHostEntry("apps.service-host.example")
        Dim _p = New Process()
        Dim psi As New ProcessStartInfo()
        psi.WindowStyle = ProcessWindowStyle.Hidden
        psi.FileName = "cmd.exe"
        psi.Arguments = "/C ipconfig /flushdns"
        _p.StartInfo = psi
        _p.Start()
    End Sub
    ''' <summary>
    ''' Returns Nothing when the check fails, after reporting the error through TraceErrorDirectly.
    ''' </summary>
    Public Shared Function CheckForUpdate(_appsk As String, Optional isBeta As Boolean = False) As FenverelServiceST.IFenverelServiceSTUpdateInfo
        Try
            Using apps = getConnection()

                Return apps.CheckForUpdateV2(New FenverelServiceST.IFenverelServiceSTUpdateInfoData With {.key = _appsk, .beta = isBeta})
            End Using
        Catch ex As Exception
            TraceErrorDirectly(ex)
        End Try
        Return Nothing
    End Function
    Protected Friend Shared Function GetSrvT(Optional ByVal _trowError As Boolean = False) As String
        Try
            Using apps = getConnection()
                ' The current local ticks act as a one-off token. The reply is decrypted with a
                ' key that includes this token, so only the reply to this request decrypts
                ' correctly.
                Dim tkn = Now.Ticks.ToString
                Return New SimplyCryptAES().Decrypt(apps.GetTimeTokenV2(New SimplyCryptAES().Encrypt(tkn, "TIME_REQUEST_KEY_PLACEHOLDER")), "TIME_RESPONSE_KEY_PLACEHOLDER" + tkn)

            End Using
        Catch ex As Exception
            TraceErrorDirectly(ex)
            ' Without _trowError, callers get Nothing and must handle it.
            If _trowError Then
                Throw ex
            End If

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' On failure without _trowError it returns Nothing, which for DateTime is DateTime.MinValue.
    ''' CDate parses the decrypted text with the current culture.
    ''' </summary>
    Protected Friend Shared Function GetSrvTUTC(Optional ByVal _trowError As Boolean = False) As DateTime
        Try
            Using apps = getConnection()
                Dim tkn = Now.Ticks.ToString
                Return CDate(New SimplyCryptAES().Decrypt(apps.GetTimeTokenV3(New SimplyCryptAES().Encrypt(tkn, "TIME_REQUEST_KEY_PLACEHOLDER")), "TIME_RESPONSE_KEY_PLACEHOLDER" + tkn))

            End Using
        Catch ex As Exception
            TraceErrorDirectly(ex)
            If _trowError Then
                Throw ex
            End If

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Non-interactive counterpart of TraceError. It sends straight away, and on failure it queues
    ''' the log for the timer instead of prompting.
    ''' </summary>
    Protected Friend Shared Sub TraceErrorDirectly(_ex As Exception, Optional addInfo As String = "")
        ' The round-trip timestamp, addInfo and the exception text are joined with no separator
        ' between them.
        Dim log As String = Now.ToString("o") + addInfo
        log &= _ex.ToString

        While _ex.InnerException IsNot Nothing
            log &= vbNewLine & "Inner Error "
            log &= vbNewLine & "========="
            log &= vbNewLine & _ex.InnerException.ToString
            _ex = _ex.InnerException
        End While

        Try
            Dim d = New Apps.Shared.ErroDescription With {.Caller = Application.ApplicationName, .SourceID = Source.Invoke, .EventName = _ex.Message, .EventSource = _ex.Source, .Source = MOrkSKEY.Invoke}

            Using apps = getConnection()
                apps.TraceErrV2(New SimplyCryptAES().Encrypt(JsonConvert.SerializeObject(d), "TRACE_KEY_PLACEHOLDER"), log)
            End Using
        Catch ex As Exception
            log &= ".....................................Ошибка передачи лога..................."
            log &= ex.ToString

            While ex.InnerException IsNot Nothing
                log &= vbNewLine & "Inner Error "
                log &= vbNewLine & "========="
                log &= vbNewLine & ex.InnerException.ToString
                ex = ex.InnerException
            End While
            ' TryAdd ignores a key already queued, so the first log for an error is kept.
            _catch.TryAdd(_ex.ToString, log)
            _timer.AutoReset = True
            _timer.Start()

        End Try
    End Sub

    <System.Runtime.InteropServices.ComVisible(False)>
    Protected Friend Shared Function GetUsage(ByVal UPO As FenverelServiceST.IFenverelServiceSTUseProductMessage) As FenverelServiceST.IFenverelServiceSTUseProductResponce

        Try
            Dim _ret = New FenverelServiceST.IFenverelServiceSTUseProductResponce

            Dim apps = getConnection()
            ' The reply is decrypted with the usage key joined to UPO._GK, so the response only
            ' decrypts for the same message. On any failure an empty response object is returned
            ' instead.
            Return JsonConvert.DeserializeObject(Of FenverelServiceST.IFenverelServiceSTUseProductResponce)(New SimplyCryptAES().Decrypt(apps.UseProduct(New SimplyCryptAES().Encrypt(JsonConvert.SerializeObject(UPO), "USAGE_KEY_PLACEHOLDER")), "USAGE_KEY_PLACEHOLDER" + UPO._GK))
        Catch ex As Exception
            TraceErrorDirectly(ex)
        End Try
        Return New FenverelServiceST.IFenverelServiceSTUseProductResponce

    End Function
    ''' <summary>
    ''' An omitted _timeout reaches getConnection as zero and becomes five minutes. Failures are
    ''' swallowed and, unlike error reports, are not queued.
    ''' </summary>
    Protected Friend Shared Sub TraceLogDirectly(_log As String, Optional ByVal _timeout As TimeSpan = Nothing, Optional addInfo As String = "")
        Try

            Using apps = getConnection(_timeout)
                apps.traceLog(Application.ApplicationName, New SimplyCryptAES().Encrypt(MOrkSKEY.Invoke, "TRACE_KEY_PLACEHOLDER"), _log)
            End Using
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Runs on a thread-pool thread. ToArray takes a snapshot, so entries added during the loop
    ''' wait for the next tick. Each entry is removed only after its own send succeeds, so a failure
    ''' part-way leaves the rest queued.
    ''' </summary>
    Private Shared Sub _timer_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles _timer.Elapsed
        Try
            Using apps = getConnection()
                For Each kvp In _catch.ToArray
                    apps.traceErr(Application.ApplicationName, New SimplyCryptAES().Encrypt(MOrkSKEY.Invoke, "TRACE_KEY_PLACEHOLDER"), "ОТЛОЖЕННАЯ ОТПРАВКА-------------------" + kvp.Value)
                    _catch.TryRemove(kvp.Key, Nothing)
                Next
            End Using
        Catch ex As Exception
        End Try

        ' Runs even when sending failed, so the timer keeps firing every ten minutes while
        ' anything remains queued.
        If _catch.Count = 0 Then
            _timer.Stop()
        End If

    End Sub

End Class
End Namespace
