' Checks whether a newer program version exists and, if so, runs the update inside a page that
' shows its progress. CheckForUpdate asks the user, ends the program on refusal, and otherwise
' shows this page with the update info. On Loaded the page passes that info to an API.AutoUpdate
' and starts it. Each StatusChange event then updates the status text and the progress bar.
Imports System.Windows
Imports System.Windows.Data
Imports WELLATRA.Client.FenverelServiceST
Imports WELLATRA.Client.Pages

Namespace Pages
    Public Class PageAutoApdate
        Dim WithEvents cw As New CollectionViewSource()
        Dim WithEvents au As New API.AutoUpdate
        Property Result() As Object = Nothing

        Property Updinfo As New IFenverelServiceSTUpdateInfo

        Private Sub BTN_OK_Click(sender As Object, e As RoutedEventArgs) Handles BTN_OK.Click
            Dim currentWindow As Window = Window.GetWindow(Me)
            Me.Result = Nothing
            currentWindow.DialogResult = True
            currentWindow.Close()
        End Sub

        Private Sub PageAutoApdate_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            ' Updinfo has to be set before the page loads. CheckForUpdate assigns it before Show,
            ' which comes before Loaded.
            au.Updinfo = Updinfo
            au.Start()
        End Sub

        ''' <summary>
        ''' Every field of the event is optional and only the ones present are applied. This lets
        ''' one event change the text without touching the bar, or the reverse. Errors are traced
        ''' but do not stop further updates.
        ''' </summary>
        Private Sub au_StatusChange(sender As Object, e As API.AutoUpdate.EventStatusArgs) Handles au.StatusChange
            If Not e.Exception Is Nothing Then
                API.appsWebApi.TraceError(e.Exception)
            End If
            If Not e.Text Is Nothing Then
                Me.tb_Status.Text = e.Text
            End If
            If e.Value.HasValue Then
                Me.pb.Value = e.Value.Value
            End If

            If e.IsIndeterminate.HasValue Then
                Me.pb.IsIndeterminate = e.IsIndeterminate.Value
            End If

        End Sub

        Public Shared Sub CheckForUpdate(_pid As String, _isbeta As Boolean)
            Dim ures As API.AutoUpdate.CheckResult = API.AutoUpdate.Check(_pid, _isbeta)
            If ures.IsNeedToUpdate Then

                Dim msg = "Обнаружено новая версия программы: " + ures.UpdateInfo.Ver + ". Для продолжени работы программу необходимо обновить."

                Dim dw As New DialogWindow With {.YesB = "Обновить приложение", .NoB = "Закрыть"}
                Dim dr = dw.ShowAsk(msg, "Обнаружено обновление программы", DialogWindow.type.Normal)

                ' Any answer other than Yes ends the process with exit code 0, so the program does
                ' not continue without updating.
                If Not dr = Forms.DialogResult.Yes Then
                    System.Environment.Exit(0)
                End If

                Dim p As New PageAutoApdate

                Dim d As New DWindow(p)
                p.Updinfo = ures.UpdateInfo
                ' Hiding the close button keeps the user from dismissing the update window. Show
                ' is not modal, so CheckForUpdate returns while the update runs.
                d.btnClose.Visibility = Visibility.Collapsed
                d.Show()
            End If
        End Sub

    End Class
End Namespace
