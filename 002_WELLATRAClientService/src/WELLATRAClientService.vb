' Hosts the Windows service. Install, uninstall and a pre-update step are shared entry points,
' while OnStart runs a library ID check and launches a worker thread. The worker waits, optionally
' starts CalculatorService, then loops every two minutes while the shared _isWork flag holds. Each
' pass reloads config, syncs time, checks for updates and, once the PC GUID test passes, exchanges
' data and runs the periodic DoWork. OnStop clears _isWork, aborts the worker and stops
' CalculatorService.
Imports System.ComponentModel
Imports System.Configuration.Install

Public Class WELLATRAClientService
    Inherits System.ServiceProcess.ServiceBase

    Private webClientThread As System.Threading.Thread
    ''' <summary>
    ''' Starts True in every process; the worker loop runs while it holds, BeforAltaApdate warns
    ''' while it holds, and only StopServiceManual clears it.
    ''' </summary>
    Protected Friend Shared _isWork As Boolean = True

    Public Shared Sub Install()
        ManagedInstallerClass.InstallHelper(New String() {System.Reflection.Assembly.GetExecutingAssembly().Location})
        ' Recovery options are set by service name, so they follow the install that registers that
        ' name.
        WELLATRAClientServiceInstaller.SetRecoveryOptions("WELLATRAClientService")
    End Sub

    Public Shared Sub Uninstall()
        ManagedInstallerClass.InstallHelper(New String() {"/u", System.Reflection.Assembly.GetExecutingAssembly().Location})
    End Sub
    Public Shared Sub BeforAltaApdate()
        If _isWork = True Then API.NPI.PushMsg("Для запуска необходимо остановить службу.", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)
        API.NPI.PushMsg("Очищение индексов", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)
        Try
            SL.SharedObject.Load()
            ' Either count being nonzero triggers the clear, because the second count is treated
            ' as a Boolean: 0 databases and 2 SVH databases still run DoWorkClearIndex.
            If SL.SharedObject.AppConfig.DataBases.Count > 0 Or SL.SharedObject.AppConfig.AltaSVHSDataBases.Count Then
                ' Any result other than 1 becomes an exception so the catch below reports it; the
                ' closing message is pushed either way.
                If Work.DoWorkClearIndex() <> 1 Then Throw New Exception("Ошибка при выполнении процедуры перед обновление")
            End If
        Catch ex As Exception
            Dim lError As String = ""
            lError = lError & vbCrLf & DateAndTime.Now.ToString & "ID клиента " & SL.SharedObject.AppConfig.License.PCGuid.ToString
            API.appsWebApi.TraceErrorDirectly(ex, lError)
            API.NPI.PushMsg("Ошибка при выполнении процедуры перед обновлением альты", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)
        End Try
        API.NPI.PushMsg("Можети выполнить установку обновления. По завершению запустите службу", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)
    End Sub
    Public Shared Sub UninstallForce()
        Dim ExitCode As Int32

        Using process As New Process()

            With process.StartInfo
                .FileName = "sc"
                .WindowStyle = ProcessWindowStyle.Hidden
                .Arguments = String.Format("delete ""{0}""", "WELLATRAClientService")

                process.Start()
                process.WaitForExit()
                ExitCode = process.ExitCode

            End With
        End Using
        ' A nonzero exit from sc delete surfaces as an InvalidOperationException without details.
        If ExitCode <> 0 Then
            Throw New System.InvalidOperationException()
        End If
    End Sub
    Public Sub New()
        Me.ServiceName = "WELLATRAClientService"
    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)

        API.NPI.Start()
        Dim ids = API.LibSecurity.GetIDs(New Dictionary(Of String, Func(Of String))() From {{"WELLATRA.Client.SL", Function() SL.API.LibSecurity.ID}}, API.LibSecurity.myID)
        ' Any ID returned stops startup before the worker thread is created.
        If ids.Count > 0 Then
            'ПРоверка прв на паки
            API.NPI.PushMsg("Ошибка  запуска службы", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)
            API.appsWebApi.TraceErrorDirectly(New Exception("Ошибка компиляции"), "")
            Me.Stop()
            Exit Sub
        End If
        SL.API.LibSecurity.testclass()
        API.LibSecurity.testclass()
        MyBase.OnStart(args)
        API.NPI.PushMsg("Служба запущена", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)
        webClientThread = New System.Threading.Thread(AddressOf StartServiceSub)
        webClientThread.Start()
    End Sub
    Protected Sub StartServiceSub()
        System.Threading.Thread.Sleep(30000)

        Try
            SL.SharedObject.Load()
            ' CalculatorService is created only when 1C databases are configured; a failure here
            ' is traced and the loop still starts.
            If SL.SharedObject.AppConfig.OneSDataBases.Count > 0 Then
                API.NPI.PushMsg("Запуск службы WELLATRAConnect для 1С", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)
                CalculatorService.Create()
            End If
        Catch ex As Exception
            Dim lError As String = ""
            lError = lError & vbCrLf & DateAndTime.Now.ToString & "ID клиента " & SL.SharedObject.AppConfig.License.PCGuid.ToString
            API.appsWebApi.TraceErrorDirectly(ex, lError)
        End Try


        ' MinValue marks the first pass, so the update check and DoWork both run immediately.
        Dim _lastTime As DateTime = DateTime.MinValue
        While _isWork


            Try
                Dim _SEND As Boolean = False
                SL.SharedObject.Load()

                Dim lError As String = ""
                ' _SEND starts False each pass and is handed to the sync, request and import
                ' steps; if it is True after them, it forces the DoWork block below.
                Work.DoWorkSincTime(_SEND, lError)



                ' _lastTime moves only when the DoWork block runs or an error occurs, so once it
                ' is over five minutes old this check repeats every pass.
                If _lastTime.AddMinutes(5) < DateAndTime.Now Or _lastTime = DateTime.MinValue Then
                    Dim updateCheck = SL.API.AutoUpdate.Check("YOUR_UPDATE_APP_KEY", SL.SharedObject.AppConfig.BetaProject)
                    If updateCheck.IsNeedToUpdate Then
                        API.NPI.PushMsg("Производится обновление службы", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)
                        Dim updater As New SL.API.AutoUpdate With {.Updinfo = updateCheck.UpdateInfo, .ApplicationName = Me.ServiceName}
                        AddHandler updater.RestartRequest, Sub(_s) API.NPI.PushMsg("restart", "wellaTra Клиент", SL.NamedPipe.Message.Types.Fileload)
                        updater.Start()

                        ' Leaving here ends the worker without the loop's
                        ' CalculatorService.StopService; the updater drives the restart, which is
                        ' announced to pipe listeners as "restart".
                        Exit Sub
                    End If
                End If
                If Work.TestPCGUID() = False Then

                Else
                    Work.DoWorkServerRequest(_SEND)
                    Work.DoWorkImportFromWELLATRA(_SEND)


                    ' AndAlso binds tighter than Or, so _SEND alone forces a run. Otherwise the
                    ' check period must have passed and the minute must be 3 to 56. With a
                    ' 10-minute period and a run at 10:00, 10:11 runs, while 10:58 is skipped
                    ' unless _SEND is set.
                    If (_lastTime.AddMinutes(SL.SharedObject.AppConfig.ServiceCheckPeriod) < DateAndTime.Now Or _lastTime = DateTime.MinValue) AndAlso DateAndTime.Now.Minute > 2 AndAlso DateAndTime.Now.Minute < 57 Or _SEND Then


                        If SL.SharedObject.AppConfig.DataBases.Count > 0 Or SL.SharedObject.AppConfig.AltaSVHSDataBases.Count Then
                            API.NPI.PushMsg("Обработка данных", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)
                            Work.DoWork()


                            API.NPI.PushMsg("Данные обработаны", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)

                        End If
                        ' Stamped even when no databases are configured, so the period restarts
                        ' either way.
                        _lastTime = DateAndTime.Now
                    End If

                End If


            Catch ex As Exception
                API.NPI.PushMsg("ОШИБКА ....", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)
                ' An error also restarts the period, delaying both the next DoWork and the next
                ' update check.
                _lastTime = DateAndTime.Now
                Dim lError As String = ""
                lError = lError & vbCrLf & DateAndTime.Now.ToString & "ID клиента " & SL.SharedObject.AppConfig.License.PCGuid.ToString
                API.appsWebApi.TraceErrorDirectly(ex, lError)
            End Try

            System.Threading.Thread.Sleep(120000)

        End While
        CalculatorService.StopService()
    End Sub

    Protected Overrides Sub OnStop()


        StopServiceManual()

    End Sub
    Private Sub StopServiceManual()
        API.NPI.PushMsg("Служба остановлена", "wellaTra Клиент", SL.NamedPipe.Message.Types.Msg)
        MyBase.OnStop()
        _isWork = False
        ' A stop during a failed start finds no worker; an aborted worker never reaches its own StopService.
        If webClientThread IsNot Nothing Then webClientThread.Abort()
        CalculatorService.StopService()


    End Sub


End Class
