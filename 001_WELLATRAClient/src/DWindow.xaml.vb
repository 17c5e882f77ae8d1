' A borderless window that shows a WPF Page in its FRM frame and draws its own caption behaviour.
' A double click on the caption toggles between maximized and normal, and a single press drags the
' window. The close and minimize buttons act directly on the window. On activation and
' deactivation it swaps the WindowColorEffect colour and shows or hides the rc_mist overlay. The
' border is 5 when maximized and 10 otherwise.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Public Class DWindow
    Public Property Page As Page
        Set(value As Page)
            _page = value
            FRM.Content = Page
        End Set
        Get
            Return _page
        End Get
    End Property
    Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Private Sub rctCaption_MouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles rctCaption.MouseLeftButtonDown
        If e.ClickCount > 1 Then
            If WindowState = Windows.WindowState.Maximized Then
                WindowState = Windows.WindowState.Normal
            Else
                WindowState = Windows.WindowState.Maximized
            End If
        Else
            ' A maximized window cannot be dragged, so it is restored first and moved so the
            ' pointer lands near its top edge before DragMove starts.
            If WindowState = Windows.WindowState.Maximized Then
                WindowState = Windows.WindowState.Normal
                Me.Top = e.GetPosition(Nothing).Y - 10
                Me.Left = e.GetPosition(Nothing).X - 10 - Me.ActualWidth / 2
            End If
            ' DragMove needs the left button to be down, which holds here because this handler
            ' runs on MouseLeftButtonDown.
            Me.DragMove()
        End If
    End Sub
    Private Sub btnMin_Click(sender As Object, e As RoutedEventArgs) Handles btnMin.Click
        WindowState = Windows.WindowState.Minimized
    End Sub
    Private Sub MainWindow_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        WindowColorEffect.Color = ColorConverter.ConvertFromString("#FFFFCF8A")
        rc_mist.Visibility = Windows.Visibility.Hidden
    End Sub
    Private Sub MainWindow_Deactivated(sender As Object, e As EventArgs) Handles Me.Deactivated
        WindowColorEffect.Color = ColorConverter.ConvertFromString("#FFCFCFCF")
        ' The overlay appears only while UseMist is True, but activation hides it either way.
        If UseMist Then rc_mist.Visibility = Windows.Visibility.Visible
    End Sub
    Private Sub DWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

    End Sub
    Private Sub MainWindow_StateChanged(sender As Object, e As EventArgs) Handles Me.StateChanged
        If WindowState = Windows.WindowState.Maximized Then
            BorderThickness = New Thickness(5)
        Else
            BorderThickness = New Thickness(10)
        End If
    End Sub
    Private _page As Page
    ''' <summary>
    ''' Defaults to True, so an inactive window shows the mist unless a caller turns this off.
    ''' </summary>
    Public Property UseMist As Boolean = True
    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal _p As Page)
        Me.New()
        Page = _p
    End Sub
    Public Sub New(ByVal _p As Page, ByVal _w As Window)
        Me.New(_p)
        ' Owner is set after the page, so the two-argument form builds on the one-page
        ' constructor.
        Me.Owner = _w
    End Sub
End Class
