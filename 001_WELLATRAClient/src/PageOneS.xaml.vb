' Code-behind for a page that installs, uninstalls, starts and stops the local Windows service
' WELLATRAClientService and shows its state. The constructor exposes the four service buttons
' through MenuSub, hides cShell and calls RefreshServiceInfo. Every button handler calls
' RefreshServiceInfo again after acting, so the enabled buttons and the status text follow the
' service's state. Install and uninstall relaunch the executable elevated and shut this instance
' down when UAC requires it. Start and stop wait up to 30 seconds for the target status.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls

Imports WELLATRA.Client.Apps
Imports WELLATRA.Client.Service

Partial Public Class PageOneS
    Inherits xPage
    Implements IxPage

    Public Property onPageClose As Action Implements IxPage.onPageClose
    Public Property MenuMainHide As Boolean = True Implements IxPage.MenuMainHide
    Public Property MenuSub As New List(Of UIElement) Implements IxPage.MenuSub

    Public Event MenuChanged As IxPage.MenuChangedEventHandler Implements IxPage.MenuChanged
    Private Event Notifivation As IxPage.NotificationEventHandler Implements IxPage.Notification

    Public Sub New()
        ' Этот вызов обязателен для конструктора.
        InitializeComponent()
        menuSub.Add(btnSVCInstall)
        menuSub.Add(btnSVCUninstall)
        menuSub.Add(btnSVCStart)
        menuSub.Add(btnSVCStop)

        cShell.Visibility = Visibility.Collapsed

        RaiseEvent MenuChanged(Me)

        RefreshServiceInfo()
    End Sub

    ''' <summary>
    ''' Disables all four buttons, then enables Install alone when the service is missing. Otherwise
    ''' it enables Uninstall plus Start when the status is Stopped, or Stop for any other status,
    ''' pending states included.
    ''' </summary>
    Private Sub RefreshServiceInfo()
        Using _sControl As New System.ServiceProcess.ServiceController
            _sControl.ServiceName = ("WELLATRAClientService")

            ' Existence is checked against the full service list before any Status read, because
            ' ServiceController throws for a service that is not installed; the listed controllers
            ' are disposed right after the lookup.
            Dim services = System.ServiceProcess.ServiceController.GetServices()
            Dim sExists = (From _s In services Where _s.ServiceName = _sControl.ServiceName Take 1).FirstOrDefault
            Array.ForEach(services, Sub(_s) _s.Dispose())
            btnSVCInstall.IsEnabled = False
            btnSVCUninstall.IsEnabled = False
            btnSVCStart.IsEnabled = False
            btnSVCStop.IsEnabled = False

            If sExists Is Nothing Then
                btnSVCInstall.IsEnabled = True
                c_tbStatus.Text = "Служба не установлена. Для корректной работы программы необходимо установить и запустить службу. Для инсталляции службы необходимо запустить программу под правами администратора."
                Return
            Else
                btnSVCUninstall.IsEnabled = True
                ' The status text is built by appending: installed-and-stopped for Stopped,
                ' installed-and-running otherwise.
                c_tbStatus.Text = "Служба установлена "

                If _sControl.Status = ServiceProcess.ServiceControllerStatus.Stopped Then

                    btnSVCStart.IsEnabled = True
                    c_tbStatus.Text &= "и остановлена. Для корректной работы служба должна быть запущена на протяжении работы."

                End If

                If _sControl.Status <> ServiceProcess.ServiceControllerStatus.Stopped Then
                    c_tbStatus.Text &= " и работает."
                    btnSVCStop.IsEnabled = True
                End If

            End If
        End Using

    End Sub

    ''' <summary>
    ''' Selects the tbTwiks tab whose Header equals the sender's Content, compared late-bound. With
    ''' no match the selection is unchanged; with several matches the last one wins.
    ''' </summary>
    Private Sub btnMenuChange_Click(sender As Object, e As RoutedEventArgs)

        For Each ti As TabItem In tbTwiks.Items
            If ti.Header = sender.Content Then
                tbTwiks.SelectedItem = ti
            End If
        Next

    End Sub

    Private Sub btnSVCInstall_Click(sender As Object, e As RoutedEventArgs) Handles btnSVCInstall.Click

        ' Elevation is needed only when UAC is supported, enabled and the process is not elevated;
        ' this instance then exits without installing.
        If UACHelper.UACHelper.IsUACSupported AndAlso UACHelper.UACHelper.IsUACEnable AndAlso Not UACHelper.UACHelper.IsElevated Then

            Forms.MessageBox.Show("Приложение необходимо запустить под правми администратора")
            UACHelper.UACHelper.StartElevated(New ProcessStartInfo(System.Reflection.Assembly.GetExecutingAssembly.Location))
            Application.Current.Shutdown()
            Return
        End If

        WELLATRAClientService.Install()
        RefreshServiceInfo()

    End Sub

    Private Sub btnSVCUninstall_Click(sender As Object, e As RoutedEventArgs) Handles btnSVCUninstall.Click

        Try
            If UACHelper.UACHelper.IsUACSupported AndAlso UACHelper.UACHelper.IsUACEnable AndAlso Not UACHelper.UACHelper.IsElevated Then

                Forms.MessageBox.Show("Приложение необходимо запустить под правми администратора")
                UACHelper.UACHelper.StartElevated(New ProcessStartInfo(System.Reflection.Assembly.GetExecutingAssembly.Location))
                Application.Current.Shutdown()
                Return
            End If
            WELLATRAClientService.Uninstall()

        Catch ex As Exception
            ' Any exception from the uninstall block leads here; only a Yes answer runs
            ' UninstallForce.
            If New DialogWindow().ShowAsk("Ошибка при попытки удаления службы. Произвести удаление службы из реестра? (служба должна быть остановлена, возможно потребуется перезагрузка)", "Ошибка работы со службой", DialogWindow.type.Danger) = Forms.DialogResult.Yes Then
                WELLATRAClientService.UninstallForce()
            End If
        End Try


        ' Runs after success, failure or a declined forced removal.
        RefreshServiceInfo()
    End Sub

    Private Sub btnSVCStart_Click(sender As Object, e As RoutedEventArgs) Handles btnSVCStart.Click
        Using _sControl As New System.ServiceProcess.ServiceController
            _sControl.ServiceName = ("WELLATRAClientService")

            ' Start is attempted only from Stopped. WaitForStatus waits at most 30 seconds for the
            ' service to report Running; a timeout is shown like any other start error.
            If _sControl.Status = System.ServiceProcess.ServiceControllerStatus.Stopped Then

                Try
                    _sControl.Start()
                    _sControl.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Running, TimeSpan.FromSeconds(30))
                Catch ex As Exception
                    Call New DialogWindow().ShowMessage("Ошибка при попытки запуска службы. Произвести удаление службы из реестра? (служба должна быть остановлена, возможно потребуется перезагрузка)", "Ошибка работы со службой", DialogWindow.type.Danger, Nothing)
                End Try
            End If
        End Using

        RefreshServiceInfo()
    End Sub

    ''' <summary>
    ''' Stop is attempted for any status other than Stopped and waits at most 30 seconds; a timeout
    ''' is reported like any other error.
    ''' </summary>
    Private Sub btnSVCStop_Click(sender As Object, e As RoutedEventArgs) Handles btnSVCStop.Click
        Using _sControl As New System.ServiceProcess.ServiceController
            _sControl.ServiceName = ("WELLATRAClientService")

            If _sControl.Status <> System.ServiceProcess.ServiceControllerStatus.Stopped Then
                Try
                    _sControl.Stop()
                    _sControl.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Stopped, TimeSpan.FromSeconds(30))
                Catch ex As Exception
                    Call New DialogWindow().ShowMessage("Ошибка при попытки остановки службы.", "Ошибка работы со службой", DialogWindow.type.Danger, Nothing)
                End Try
            End If
        End Using


        ' Refreshed even after a failed stop, so the buttons match whatever state the service
        ' reached.
        RefreshServiceInfo()

    End Sub
End Class
