' Gives client-side access to the apps web service: it opens WCF clients with a fallback host and
' wraps update checks, server time, product usage and log or error tracing. Each call opens its
' own connection through getConnection and turns failures into a trace. Callers get Nothing or an
' empty result instead of an exception, unless _trowError asks for a rethrow. Error reports that
' cannot be uploaded wait in _catch, and _timer resends them every ten minutes until the queue is
' empty. MOrkSKEY and Source must be reassigned by host code, since their defaults throw or return
' placeholder text.
Imports System.ServiceModel
Imports Newtonsoft.Json

Namespace API
    Public Class appsWebApi
        ''' <summary>
        ''' Until this delegate is reassigned, every trace call fails inside its own Try, so errors
        ''' end up queued in _catch and logs are dropped.
        ''' </summary>
        Protected Friend Shared MOrkSKEY As Func(Of String) = Function()
                                                                  Throw New Exception("Не установлен параметр код организации")
                                                              End Function

        Protected Friend Shared Source As Func(Of String) = Function()
                                                                Return "Не установлен"
                                                            End Function

        ''' <summary>
        ''' 600,000 ms is ten minutes; the timer starts only after a failed error upload and stops
        ''' itself once the queue is empty.
        ''' </summary>
        Private Shared WithEvents _timer As New System.Timers.Timer(600000)

        ''' <summary>
        ''' Maps an exception's ToString to the full report text waiting to be resent; a report
        ''' whose key is already present is not added again.
        ''' </summary>
        Private Shared _catch As New Dictionary(Of String, String)
        Private Shared Sub _timer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles _timer.Elapsed
            Try
                Using conection = getConnection()
                    ' ToArray takes a snapshot so entries can be removed during the loop; each
                    ' entry is removed only after its own traceErr returns, so a failure ends the
                    ' pass and leaves the rest for the next tick.
                    For Each kvp As KeyValuePair(Of String, String) In _catch.ToArray
                        conection.traceErr(Application.ApplicationName, New CryptoLibrary.SimplyCryptAES().Encrypt(MOrkSKEY.Invoke, "TRACE_KEY_PLACEHOLDER"), "ОТЛОЖЕННАЯ ОТПРАВКА-------------------" & kvp.Value)
                        _catch.Remove(kvp.Key)
                    Next
                End Using
            Catch ex As Exception

            End Try
            ' Checked even after a failed pass, so the timer keeps firing while anything remains
            ' queued.
            If _catch.Count = 0 Then
                _timer.Stop()
            End If
        End Sub
        Protected Friend Shared Function getConnection(Optional ByVal _timeout As TimeSpan = Nothing, Optional ByVal MessageLenght As Integer = 0) As FenverelServiceST.FenverelServiceSTClient
            Dim mUrl = "http://apps.example/Service/AppsService.svc"
            Dim mAddress As New System.ServiceModel.EndpointAddress(mUrl)
            Dim mBinding As New BasicHttpBinding

            If _timeout = Nothing Then
                _timeout = TimeSpan.FromMinutes(5)
            End If


            If _timeout <> Nothing Then
                mBinding.CloseTimeout = _timeout
                mBinding.OpenTimeout = _timeout
                mBinding.ReceiveTimeout = _timeout
                mBinding.SendTimeout = _timeout
            End If
            ' Scales both quotas from one number: 100 gives a 650,000-byte message limit and a
            ' 500,000-character string limit; 0 keeps the binding defaults.
            If MessageLenght <> 0 Then
                mBinding.MaxReceivedMessageSize = MessageLenght * 65 * 100
                mBinding.ReaderQuotas.MaxStringContentLength = MessageLenght * 1000 * 5
            End If
            Dim objWellatra As FenverelServiceST.FenverelServiceSTClient = Nothing
            Try
                ' Sets the process-wide default proxy to use the current user's network
                ' credentials before each connection.
                System.Net.WebRequest.DefaultWebProxy.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials
                objWellatra = New FenverelServiceST.FenverelServiceSTClient(mBinding, mAddress)
                Try
                    If objWellatra.State <> CommunicationState.Opened Then objWellatra.Open()
                Catch ee As Exception
                    Try
                        ' Fallback host; if this client fails to open, DNS is flushed and the same
                        ' fallback client is tried once more.
                        mAddress = New System.ServiceModel.EndpointAddress("http://apps2.example/Service/AppsService.svc")
                        objWellatra = New FenverelServiceST.FenverelServiceSTClient(mBinding, mAddress)
                        If objWellatra.State <> CommunicationState.Opened Then objWellatra.Open()
                    Catch ex As Exception
                        FlushDNS()
                        If objWellatra.State <> CommunicationState.Opened Then objWellatra.Open()
                    End Try
                End Try
            Catch en As EndpointNotFoundException
                Throw New Exception("Не возможно подключиться к серверу.")
            Catch ex As Exception
                Throw New Exception("Не возможно подключиться к серверу.")
            End Try
            Return objWellatra
        End Function
        Private Shared Sub FlushDNS()
            System.Net.ServicePointManager.DnsRefreshTimeout = 0
            System.Net.Dns.GetHostEntry("apps.example")
            Dim p As New Process
            Dim si As New ProcessStartInfo()
            si.WindowStyle = ProcessWindowStyle.Hidden
            si.FileName = "cmd.exe"
            si.Arguments = "/C ipconfig /flushdns"
            p.StartInfo = si
            p.Start()
        End Sub

        Public Shared Function CheckForUpdate(_appsk As String, Optional isBeta As Boolean = False) As FenverelServiceST.IFenverelServiceSTUpdateInfo
            Try
                ' Return inside Using disposes the connection after the result is read; any
                ' failure is traced and the caller gets Nothing.
                Using conection = getConnection()
                    Return conection.CheckForUpdateV2(New FenverelServiceST.IFenverelServiceSTUpdateInfoData With {.key = _appsk, .beta = isBeta})
                End Using
            Catch ex As Exception
                TraceErrorDirectly(ex)
            End Try
            Return Nothing
        End Function


        Protected Friend Shared Function GetSrvT(Optional ByVal _trowError As Boolean = False) As String
            Try
                Using conection = getConnection()
                    ' The current local ticks are sent encrypted and are also appended to the
                    ' reply key, so the answer decrypts only with the tick value of this request.
                    Dim currTime = Now.Ticks.ToString()
                    Dim time As String = New CryptoLibrary.SimplyCryptAES().Decrypt(conection.GetTimeTokenV2(New CryptoLibrary.SimplyCryptAES().Encrypt(currTime, "TIME_REQUEST_KEY_PLACEHOLDER")), "TIME_RESPONSE_KEY_PLACEHOLDER" & currTime)
                    Return time
                End Using
            Catch ex As Exception
                TraceErrorDirectly(ex)
                If _trowError Then Throw ex
            End Try
            Return Nothing
        End Function
        Protected Friend Shared Function GetSrvTUTC(Optional ByVal _trowError As Boolean = False) As DateTime
            Try
                Using conection = getConnection()
                    Dim currTime = Now.Ticks.ToString()
                    Dim time As String = New CryptoLibrary.SimplyCryptAES().Decrypt(conection.GetTimeTokenV3(New CryptoLibrary.SimplyCryptAES().Encrypt(currTime, "TIME_REQUEST_KEY_PLACEHOLDER")), "TIME_RESPONSE_KEY_PLACEHOLDER" & currTime)
                    ' CDate parses with the current culture; on failure this function returns
                    ' Nothing, which for a DateTime is DateTime.MinValue.
                    Return CDate(time)
                End Using
            Catch ex As Exception
                TraceErrorDirectly(ex)
                If _trowError Then Throw ex
            End Try
            Return Nothing
        End Function
        Protected Friend Shared Sub TraceErrorDirectly(ByVal _ex As Exception, Optional ByVal addInfo As String = "")
            ' The report is the ISO 8601 time, addInfo, the full exception, then each inner
            ' exception in turn; the loop leaves _ex on the innermost one, so Message, Source and
            ' the queue key below come from it.
            Dim erro = Now.ToString("o") + addInfo
            erro += _ex.ToString
            While _ex.InnerException IsNot Nothing
                erro += vbNewLine & "Inner Error "
                erro += vbNewLine & "========="
                erro += vbNewLine & _ex.InnerException.ToString
                _ex = _ex.InnerException
            End While
            Try
                ' The metadata goes JSON-serialized and encrypted, while the report text is sent
                ' beside it as it is.
                Dim errd = New Apps.[Shared].ErroDescription With {.Caller = Application.ApplicationName, .SourceID = Source.Invoke, .EventName = _ex.Message, .EventSource = _ex.Source, .Source = MOrkSKEY.Invoke()}
                Using conection = getConnection()
                    conection.TraceErrV2(New CryptoLibrary.SimplyCryptAES().Encrypt(JsonConvert.SerializeObject(errd), "TRACE_KEY_PLACEHOLDER"), erro)
                End Using
            Catch ex As Exception
                ' On upload failure the transport error chain is appended and the report is queued
                ' under the innermost exception's text; AutoReset and Start make the timer retry
                ' every ten minutes.
                erro += ".....................................Ошибка передачи лога..................."
                erro += ex.ToString
                While ex.InnerException IsNot Nothing
                    erro += vbNewLine & "Inner Error "
                    erro += vbNewLine & "========="
                    erro += vbNewLine & ex.InnerException.ToString
                    ex = ex.InnerException
                End While
                If Not _catch.ContainsKey(_ex.ToString) Then
                    _catch.Add(_ex.ToString(), erro)
                End If
                _timer.AutoReset = True
                _timer.Start()
            End Try
        End Sub

        <System.Runtime.InteropServices.ComVisible(False)>
        Protected Friend Shared Function GetUsage(UPO As FenverelServiceST.IFenverelServiceSTUseProductMessage) As WELLATRA.Client.SL.FenverelServiceST.IFenverelServiceSTUseProductResponce
            Try
                Dim res As New FenverelServiceST.IFenverelServiceSTUseProductResponce
                Dim conection = getConnection()
                ' The reply key is extended with UPO._GK, so decryption depends on that field of
                ' the request.
                res = JsonConvert.DeserializeObject(Of FenverelServiceST.IFenverelServiceSTUseProductResponce)(New CryptoLibrary.SimplyCryptAES().Decrypt(conection.UseProduct(New CryptoLibrary.SimplyCryptAES().Encrypt(JsonConvert.SerializeObject(UPO), "USAGE_KEY_PLACEHOLDER")), "USAGE_KEY_PLACEHOLDER" & UPO._GK))
                Return res
            Catch ex As Exception
                TraceErrorDirectly(ex)
            End Try
            ' Failures return an empty response object instead of Nothing, so callers can read it
            ' without a null check.
            Return New FenverelServiceST.IFenverelServiceSTUseProductResponce()
        End Function

        Protected Friend Shared Sub TraceLogDirectly(ByVal _log As String, Optional ByVal _timeout As TimeSpan = Nothing, Optional ByVal addInfo As String = "")
            Try
                ' A Nothing timeout becomes five minutes in getConnection; unlike an error report,
                ' a failed log is discarded and never queued.
                Using conection = getConnection(_timeout)
                    conection.traceLog(Application.ApplicationName, New CryptoLibrary.SimplyCryptAES().Encrypt(MOrkSKEY.Invoke, "TRACE_KEY_PLACEHOLDER"), _log)
                End Using
            Catch ex As Exception

            End Try
        End Sub
    End Class
End Namespace
