Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Navigation
Imports NamedPipeWrapper
Imports WELLATRA.Client.SL

''' <summary>
''' The start window. Its Frame shows PageMain first and the page picked from the main menu; the
''' window shows the page's sub-menu buttons, caption and notifications, and the service's messages
''' that arrive over the pipe. DWindow is a copy of its chrome.
''' </summary>
Public Class MainWindow
    Implements IFrameWindow

    Private _tray As New System.Windows.Forms.NotifyIcon
    Private WithEvents _pipe As New NamedPipeClient(Of NamedPipe.Message)("WELLATRA.Client.NPS")
    Private _page As IxPage

    Public ReadOnly Property Frame As Frame Implements IFrameWindow.Frame
        Get
            Return FRM
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        _tray.Icon = System.Drawing.Icon.ExtractAssociatedIcon(Reflection.Assembly.GetExecutingAssembly.Location)
        _tray.Text = Title
        _tray.Visible = True
        FRM.Navigate(New PageMain)
        ' Connect waits until the service opens the pipe, so it runs off the UI thread.
        Dim connect As New System.Threading.Thread(Sub()
                                                Try
                                                    _pipe.Start()
                                                Catch ex As Exception
                                                End Try
                                            End Sub) With {.IsBackground = True}
        connect.Start()
    End Sub

    ''' <summary>
    ''' The page being left may ask to save its changes before the next one is shown.
    ''' </summary>
    Private Sub btnMenu_Click(sender As Object, e As RoutedEventArgs)
        If _page IsNot Nothing AndAlso _page.onPageClose IsNot Nothing Then _page.onPageClose.Invoke()
        Select Case CStr(sender.Tag)
            Case "PageAlta" : FRM.Navigate(New PageAlta)
            Case "PageOneS" : FRM.Navigate(New PageOneS)
            Case "PageTwiks" : FRM.Navigate(New PageTwiks)
            Case Else : FRM.Navigate(New PageMain)
        End Select
    End Sub

    ''' <summary>
    ''' Pages raise MenuChanged in their constructors, before anyone listens, so the menu is read
    ''' here once the page is shown and again on each later MenuChanged.
    ''' </summary>
    Private Sub FRM_Navigated(sender As Object, e As NavigationEventArgs) Handles FRM.Navigated
        While FRM.CanGoBack
            FRM.RemoveBackEntry()
        End While
        If _page IsNot Nothing Then
            RemoveHandler _page.MenuChanged, AddressOf ShowMenu
            RemoveHandler _page.Notification, AddressOf ShowNotification
        End If
        _page = TryCast(FRM.Content, IxPage)
        If _page Is Nothing Then Exit Sub
        AddHandler _page.MenuChanged, AddressOf ShowMenu
        AddHandler _page.Notification, AddressOf ShowNotification
        ShowMenu(_page)
    End Sub

    ''' <summary>
    ''' The sub-menu buttons sit in a panel of the page's own XAML; they are moved into the
    ''' window's panel, where their handlers in the page still run.
    ''' </summary>
    Private Sub ShowMenu(sender As Object)
        Dim page As IxPage = sender
        spMenuMain.Visibility = If(page.MenuMainHide, Visibility.Collapsed, Visibility.Visible)
        btnHome.Visibility = If(page.MenuMainHide, Visibility.Visible, Visibility.Collapsed)
        spMenuSub.Children.Clear()
        For Each el In page.MenuSub
            Dim parent = TryCast(TryCast(el, FrameworkElement)?.Parent, Panel)
            If parent IsNot Nothing Then parent.Children.Remove(el)
            spMenuSub.Children.Add(el)
        Next
        Dim caption = TryCast(sender, xPage)?.Caption
        rctCaption.Content = If(String.IsNullOrEmpty(caption), Title, Title & " - " & caption)
    End Sub

    Private Sub ShowNotification(_nt As IxPage.NotificationMessage)
        Dispatcher.BeginInvoke(Sub() _tray.ShowBalloonTip(5000, _nt.Caption, _nt.Text, _nt.Icon))
    End Sub

    ''' <summary>
    ''' "restart" comes after the service has replaced the program's files: the new copy is
    ''' started and this one closes.
    ''' </summary>
    Private Sub _pipe_ServerMessage(msg As NamedPipe.Message) Handles _pipe.ServerMessage
        Dispatcher.BeginInvoke(Sub()
                                   If msg.Type = NamedPipe.Message.Types.Fileload AndAlso msg.Text = "restart" Then
                                       Process.Start(Reflection.Assembly.GetExecutingAssembly.Location)
                                       Close()
                                   Else
                                       ShowNotification(New IxPage.NotificationMessage With {.Caption = msg.Caption, .Text = msg.Text,
                                                        .Icon = If(msg.Type = NamedPipe.Message.Types.Errors, Forms.ToolTipIcon.Error, Forms.ToolTipIcon.Info)})
                                   End If
                               End Sub)
    End Sub

    Private Sub MainWindow_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        If _page IsNot Nothing AndAlso _page.onPageClose IsNot Nothing Then _page.onPageClose.Invoke()
        _pipe.Stop()
        _tray.Dispose()
    End Sub

#Region "Chrome"
    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub rctCaption_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles rctCaption.MouseLeftButtonDown
        If e.ClickCount > 1 Then
            WindowState = If(WindowState = WindowState.Maximized, WindowState.Normal, WindowState.Maximized)
        Else
            If WindowState = WindowState.Maximized Then
                WindowState = WindowState.Normal
                Me.Top = e.GetPosition(Nothing).Y - 10
                Me.Left = e.GetPosition(Nothing).X - 10 - Me.ActualWidth / 2
            End If
            Me.DragMove()
        End If
    End Sub
    Private Sub btnMin_Click(sender As Object, e As RoutedEventArgs) Handles btnMin.Click
        WindowState = WindowState.Minimized
    End Sub
    Private Sub MainWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        WindowColorEffect.Color = ColorConverter.ConvertFromString("#FFFFCF8A")
        rc_mist.Visibility = Visibility.Hidden
    End Sub
    Private Sub MainWindow_Deactivated(sender As Object, e As EventArgs) Handles Me.Deactivated
        WindowColorEffect.Color = ColorConverter.ConvertFromString("#FFCFCFCF")
        rc_mist.Visibility = Visibility.Visible
    End Sub
    Private Sub MainWindow_StateChanged(sender As Object, e As EventArgs) Handles Me.StateChanged
        BorderThickness = New Thickness(If(WindowState = WindowState.Maximized, 5, 10))
    End Sub
#End Region
End Class
