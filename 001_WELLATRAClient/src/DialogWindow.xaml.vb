' A modal message box that returns Yes only when the OK button closed it. ShowMessage sets the
' title, the text, optional extra content and a background colour chosen by type, then blocks in
' ShowDialog. ShowAsk also shows the No button before delegating to ShowMessage. YesB and NoB are
' copied into the button labels on Loaded, so they must be set before a Show call. Dialog()
' returns a new instance on each call.
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Forms
Public Class DialogWindow
    ''' <summary>
    ''' Stays No unless BTN_OK_Click runs, so closing through the No button or any other way returns
    ''' No.
    ''' </summary>
    Public Property Result As DialogResult = Windows.Forms.DialogResult.No
    Public Property YesB As String = "Да"
    Public Property NoB As String = "Нет"
    Public Function ShowMessage(_text As String, Optional _title As String = "Внимание", Optional _type As type = type.Normal, Optional _extraContent As Object = Nothing) As DialogResult
        cc_extraContent.Content = _extraContent
        Select Case _type
            Case type.Normal
                b_background.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FF10509C"))
            Case type.Danger
                b_background.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FF8F2B26"))
            Case type.Attention
                b_background.Background = New SolidColorBrush(ColorConverter.ConvertFromString("#FFAEAE2C"))
        End Select
        txt_title.Text = _title
        txtx_text.Text = _text
        Me.ShowInTaskbar = False
        ' Blocks until the window closes, so Result is read only after a button has set it.
        Me.ShowDialog()
        Return Result
    End Function
    Public Shared Function Dialog() As DialogWindow
        Return New DialogWindow()
    End Function
    Public Function ShowAsk(_text As String, Optional _title As String = "Внимание", Optional _type As type = type.Normal) As DialogResult
        ' ShowMessage alone never changes BTN_No's visibility, so the No button appears only
        ' through this path.
        BTN_No.Visibility = Windows.Visibility.Visible
        Return ShowMessage(_text, _title, _type)
    End Function
    Private Sub BTN_OK_Click(sender As Object, e As RoutedEventArgs) Handles BTN_OK.Click
        Result = Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub
    Private Sub BTN_No_Click(sender As Object, e As RoutedEventArgs) Handles BTN_No.Click
        ' Leaves Result at its current value, which is No unless something changed it earlier.
        Me.Close()
    End Sub
    Private Sub DialogWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        lb_Yes.Content = YesB
        lb_no.Content = NoB
    End Sub
    Public Enum type
        Normal
        Danger
        Attention
    End Enum
End Class
