' Makes the client start automatically by registering a scheduled task that runs this executable
' when a user logs on. If the task is missing and UAC blocks the process, the app restarts itself
' elevated and shuts down. Any failure is swallowed.
Imports System.Reflection
Imports Microsoft.Win32.TaskScheduler

Public Class TaskScheduler
    ''' <summary>
    ''' Used for both lookup and registration; changing it creates a second task.
    ''' </summary>
    Private Const TaskNamePath As String = "WELLATRA Client Autorun"

    Public Shared Sub CreateAutoRun()
        Try
            Using ts As New TaskService()
                Dim task = ts.GetTask(TaskNamePath)
                If task Is Nothing Then
                    ' The message asks the user to run the app as administrator.
                    If (UACHelper.UACHelper.IsUACSupported AndAlso UACHelper.UACHelper.IsUACEnable AndAlso Not UACHelper.UACHelper.IsElevated) Then
                        System.Windows.MessageBox.Show("Приложение необходимо запустить под правми администратора")
                        UACHelper.UACHelper.StartElevated(New ProcessStartInfo(Assembly.GetExecutingAssembly.Location))
                        System.Windows.Application.Current.Shutdown()
                        Exit Sub
                    End If

                    ' No arguments, working directory or credentials are supplied; it runs in the
                    ' logged-on user's session.
                    ts.AddTask(TaskNamePath, Microsoft.Win32.TaskScheduler.Trigger.CreateTrigger(TaskTriggerType.Logon), New ExecAction(Assembly.GetExecutingAssembly.Location, Nothing, Nothing), Nothing, Nothing, TaskLogonType.InteractiveToken)
                End If
            End Using
        Catch ex As Exception
        End Try
    End Sub
End Class
