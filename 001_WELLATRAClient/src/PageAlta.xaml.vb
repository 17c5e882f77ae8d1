' Shows whether the WELLATRAClientService Windows service is installed and running, and lets the
' user install, uninstall, start and stop it, with the main menu hidden and the four service
' buttons exposed as the page's sub-menu. RefreshServiceInfo is the one place that reads the
' service state and decides which buttons are enabled and what status text is shown. The
' constructor and each service button handler call it after acting, so the buttons follow the
' state left by each action. Installing and uninstalling need administrator rights: without
' elevation under active UAC, the app restarts itself elevated and shuts down. The pre-update
' action reuses the refresh and stop handlers before running its database step.
Imports System.ServiceProcess
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports NamedPipeWrapper

Imports WELLATRA.Client.DBL
Imports WELLATRA.Client.BLL
Imports Microsoft.Win32

Public Class PageAlta : Inherits xPage : Implements IxPage
    Public Property onPageClose As Action Implements IxPage.onPageClose
    Public Event MenuChanged(sender As Object) Implements IxPage.MenuChanged
    Private Event Notifivation As IxPage.NotificationEventHandler Implements IxPage.Notification
    Public Property MenuMainHide As Boolean = True Implements IxPage.MenuMainHide

    Public Property MenuSub As New List(Of UIElement) Implements IxPage.MenuSub

    Public Sub New()

        InitializeComponent()


        ' The four service buttons form the page's sub-menu, in this order.
        MenuSub.Add(Me.btnSVCInstall)
        MenuSub.Add(Me.btnSVCUninstall)
        MenuSub.Add(Me.btnSVCStart)
        MenuSub.Add(Me.btnSVCStop)


        cShell.Visibility = Windows.Visibility.Collapsed
        RaiseEvent MenuChanged(Me)

        ' Buttons and status text are set from the current service state as soon as the page is
        ' built.
        RefreshServiceInfo()
    End Sub

    Private Sub RefreshServiceInfo()
        ' cs is bound only by name, so existence is checked against the installed-services list
        ' before any Status read.
        Using cs As New ServiceController
            cs.ServiceName = "WELLATRAClientService"
            Dim services = ServiceController.GetServices()
            Dim installedService = services.Where(Function(_s) _s.ServiceName = cs.ServiceName).Take(1).FirstOrDefault()
            Dim isService As Boolean = Not installedService Is Nothing
            ' Every controller returned by GetServices is disposed; only whether a match existed
            ' is kept, and the state is then read through cs.
            Array.ForEach(services, Sub(_s) _s.Dispose())

            ' All four buttons start disabled, so each branch below enables only the ones that
            ' apply.
            Me.btnSVCInstall.IsEnabled = False
            Me.btnSVCUninstall.IsEnabled = False
            Me.btnSVCStart.IsEnabled = False
            Me.btnSVCStop.IsEnabled = False

            ' When the service is not installed, only Install is enabled and the status text says
            ' that administrator rights are needed.
            If Not isService Then
                Me.btnSVCInstall.IsEnabled = True
                c_tbStatus.Text = "Служба не установлена. Для корректной работы программы необходимо установить и запустить службу. Для инсталляции службы необходимо запустить программу под правами администратора."
                Exit Sub
            End If

            Me.btnSVCUninstall.IsEnabled = True
            c_tbStatus.Text = "Служба установлена "

            ' Stopped enables Start; any other state, for example StartPending or Paused, counts
            ' as working and enables Stop.
            If cs.Status = ServiceControllerStatus.Stopped Then
                Me.btnSVCStart.IsEnabled = True
                c_tbStatus.Text += "и остановлена. Для корректной работы служба должна быть запущена на протяжении работы."
            End If

            If cs.Status <> ServiceControllerStatus.Stopped Then
                c_tbStatus.Text += " и работает."
                Me.btnSVCStop.IsEnabled = True
            End If
        End Using
    End Sub

    Private Sub btnMenuChange_Click(sender As Object, e As Windows.RoutedEventArgs)

        ' Selects the tab whose header equals the clicked button's Content. If several tabs match,
        ' the last one wins; with no match, the selection stays as it is.
        For Each ta As TabItem In Me.tbTwiks.Items
            If ta.Header = sender.Content Then
                Me.tbTwiks.SelectedItem = ta
            End If
        Next

    End Sub

    Private Sub btnSVCInstall_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnSVCInstall.Click

        ' Without elevation under active UAC, the app relaunches its own executable elevated and
        ' shuts this instance down; Exit Sub keeps the install from running in the unelevated
        ' process.
        If UACHelper.UACHelper.IsUACSupported AndAlso UACHelper.UACHelper.IsUACEnable AndAlso Not UACHelper.UACHelper.IsElevated Then
            System.Windows.Forms.MessageBox.Show("Приложение необходимо запустить под правми администратора")
            UACHelper.UACHelper.StartElevated(New ProcessStartInfo(Reflection.Assembly.GetExecutingAssembly.Location))
            System.Windows.Application.Current.Shutdown()
            Exit Sub
        End If

        ' Reached when the process is already elevated, or when UAC is off or unsupported; the
        ' refresh then shows the new state.
        Service.WELLATRAClientService.Install()
        RefreshServiceInfo()

    End Sub

    Private Sub btnSVCUninstall_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnSVCUninstall.Click
        ' Any exception, from the checks or from Uninstall, leads to the question below; Yes runs
        ' UninstallForce, and No leaves the service as it is.
        Try
            If UACHelper.UACHelper.IsUACSupported AndAlso UACHelper.UACHelper.IsUACEnable AndAlso Not UACHelper.UACHelper.IsElevated Then
                System.Windows.Forms.MessageBox.Show("Приложение необходимо запустить под правми администратора")
                UACHelper.UACHelper.StartElevated(New ProcessStartInfo(Reflection.Assembly.GetExecutingAssembly.Location))
                System.Windows.Application.Current.Shutdown()
                Exit Sub
            End If

            Service.WELLATRAClientService.Uninstall()
        Catch ex As Exception
            If (New DialogWindow).ShowAsk("Ошибка при попытки удаления службы. Произвести удаление службы из реестра? (служба должна быть остановлена, возможно потребуется перезагрузка)", "Ошибка работы со службой", DialogWindow.type.Danger) = System.Windows.Forms.DialogResult.Yes Then
                Service.WELLATRAClientService.UninstallForce()
            End If
        End Try

        ' Not reached on the elevation path, where the app is shutting down.
        RefreshServiceInfo()
    End Sub

    Private Sub btnSVCStart_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnSVCStart.Click

        Using cs As New ServiceController
            cs.ServiceName = "WELLATRAClientService"
            ' RefreshServiceInfo enables Start only for an installed, stopped service; this check
            ' repeats that condition at click time.
            If cs.Status = ServiceControllerStatus.Stopped Then
                Try
                    cs.Start()
                    ' Blocks the UI thread until the service reports Running, at most 30 seconds; a
                    ' timeout is shown like any other start error.
                    cs.WaitForStatus(ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))
                Catch ex As Exception
                    Call New DialogWindow().ShowMessage("Ошибка при попытки запуска службы. Произвести удаление службы из реестра? (служба должна быть остановлена, возможно потребуется перезагрузка)", "Ошибка работы со службой", DialogWindow.type.Danger, Nothing)
                End Try
            End If
        End Using

        RefreshServiceInfo()
    End Sub

    Private Sub btnSVCStop_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnSVCStop.Click
        Using cs As New ServiceController
            cs.ServiceName = "WELLATRAClientService"
            If cs.Status <> ServiceControllerStatus.Stopped Then

                Try
                    cs.Stop()
                    ' Waits up to 30 seconds for Stopped. A timeout is reported by the same error
                    ' dialog, and the refresh then leaves Stop enabled.
                    cs.WaitForStatus(ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
                Catch ex As Exception
                    Call New DialogWindow().ShowMessage("Ошибка при попытки остановки службы.", "Ошибка работы со службой", DialogWindow.type.Danger, Nothing)
                End Try
            End If
        End Using

        RefreshServiceInfo()
    End Sub

    Private Sub btnSVCBeforUpdate_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnSVCBeforUpdate.Click

        If (New DialogWindow).ShowAsk("ВНИМАНИЕ: Производить данную операцию нужно  только если, стандартное обновление выдало ошибку. Служба будет остановлена, а из базы будут удалены системные поля. Во избежании потери данных, прежде чем продолжить, закройте все рабочие версии программы. Далее нажмите продолжить. Произведите обновление базы дынных Альты. Запсутите службу. И только после этого продолжайте работу в Альте. Продолжить операцию?", "Обновление Альты", DialogWindow.type.Normal) = System.Windows.Forms.DialogResult.Yes Then
            ' The buttons are refreshed first, and the stop runs only when they show an installed
            ' service that is not stopped, as reading a missing service's Status throws. If the
            ' service still runs afterwards (the stop error is already shown), the database step
            ' below is skipped.
            RefreshServiceInfo()
            If Me.btnSVCStop.IsEnabled Then btnSVCStop_Click(sender, e)
            If Me.btnSVCStop.IsEnabled Then Exit Sub

            ' Reached when the service is missing, was already stopped, or has just been stopped.
            Service.WELLATRAClientService.BeforAltaApdate()

        End If

    End Sub
End Class
