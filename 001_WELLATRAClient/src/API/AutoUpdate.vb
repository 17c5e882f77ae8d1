' Downloads an update archive, replaces the application's files with its contents and restarts the
' service. Check removes leftovers of an earlier update and compares the calling assembly's
' version with the reported one. Start reads Updinfo, so Updinfo must be set before Start runs;
' Start then downloads asynchronously. The completion handler renames each file the archive
' replaces to a .delete name, extracts the archive into root, raises RestartRequest and restarts
' the service through cmd. Listeners see progress only through StatusChange.
Imports System.IO
Imports System.Net
Imports Ionic.Zip
Imports System.Reflection
Namespace API
Public Class AutoUpdate
    ''' <summary>
    ''' Directory of the executing assembly file; every file search, the download and the extraction
    ''' use it.
    ''' </summary>
    Private Shared root As String = (New IO.DirectoryInfo(Assembly.GetExecutingAssembly.Location()).Parent.FullName)

    Public Class CheckResult
        Public Property IsNeedToUpdate As Boolean = False
        Public Property UpdateInfo = Nothing
    End Class

    Public Class EventStatusArgs
        Sub New(_text As String)
            Text = _text
        End Sub
        Sub New(_ex As Exception)
            Exception = _ex
        End Sub
        Sub New(text As String, _ex As Exception)
            Me.Text = text
            Exception = _ex
        End Sub

        Public Property Exception As Exception = Nothing
        Public Property Text As String = Nothing
        ''' <summary>
        ''' ChangeStatus leaves this and Value as Nothing and ChangeProgress sets both, so a
        ''' listener can tell a status message from a progress update.
        ''' </summary>
        Public Property IsIndeterminate As Boolean? = Nothing
        Public Property Value As Integer? = Nothing
    End Class
    Public Delegate Sub StatusChangeEventHandler(sender As Object, e As EventStatusArgs)
    Public Event StatusChange As StatusChangeEventHandler
    Public Delegate Sub RestartRequestEventHandler(sender As Object)
    Public Event RestartRequest As RestartRequestEventHandler

    Public Property Updinfo As New FenverelServiceST.IFenverelServiceSTUpdateInfo

    Public Property ApplicationName As String = "WELLATRAClientService"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Removes renamed old files and downloaded archives anywhere under root; a file that cannot be
    ''' deleted is skipped silently and tried again on the next call.
    ''' </summary>
    Public Shared Sub Clear()


        For Each iFile As String In System.IO.Directory.GetFiles(root, "*.delete", System.IO.SearchOption.AllDirectories)
            Dim _file As New System.IO.FileInfo(iFile)
            Try
                _file.Delete()
            Catch ex As Exception
            End Try
        Next

        For Each iFile As String In System.IO.Directory.GetFiles(root, "*.update", System.IO.SearchOption.AllDirectories)
            Dim _file As New System.IO.FileInfo(iFile)
            Try
                _file.Delete()
            Catch ex As Exception

            End Try
        Next
    End Sub
    Public Shared Function Check(_psk As String, _isBeta As Boolean) As CheckResult
        Clear()
        Dim _Updinfo As FenverelServiceST.IFenverelServiceSTUpdateInfo = appsWebApi.CheckForUpdate(_psk, _isBeta)
        If _Updinfo IsNot Nothing Then
            Dim currentVersion = System.Reflection.Assembly.GetCallingAssembly.GetName.Version.ToString
            Dim version1 As New Version(currentVersion)
            Dim version2 As New Version(_Updinfo.Ver)
            Return New CheckResult With {
                .IsNeedToUpdate = version1 < version2,
            .UpdateInfo = _Updinfo}
        End If
        Return New CheckResult

    End Function

    ''' <summary>
    ''' Returns once the download has begun; the install continues in the WebClient handlers.
    ''' </summary>
    Public Sub Start()

        ChangeProgress("Скачивание обновления", True)
        Dim wc As New WebClient
        AddHandler wc.DownloadProgressChanged, AddressOf onUpdateDownloadProgerss
        AddHandler wc.DownloadFileCompleted, AddressOf onUpdateDownloadComplite
        wc.DownloadFileAsync(New Uri(Updinfo.Uri), root & "\UPDData.update")
    End Sub

    Private Sub onUpdateDownloadProgerss(sender As Object, e As DownloadProgressChangedEventArgs)
        ChangeProgress(Nothing, False, e.ProgressPercentage)
    End Sub
    Private Sub onUpdateDownloadComplite(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)

        ChangeProgress(Nothing, True)
        ' On a failed download only the error is reported, and the archive left behind is removed
        ' by the next Clear.
        If e.Error IsNot Nothing Then
            ChangeStatus("ОШИБКА при обновлении", e.Error)
        Else
            ChangeStatus("Установка обновления")
            ChangeStatus("Установка обновления (создание временных файлов)")
            ChangeStatus("Установка обновления (распаковка архива)")
            Using updArchive As ZipFile = New ZipFile(root & "\UPDData.update")
                updArchive.Password = "ZIP_PASSWORD_PLACEHOLDER"

                For Each iFileName As String In updArchive.EntryFileNames
                    If iFileName.LastOrDefault = "/" Then Continue For
                    ' The entry name serves as a search pattern, so every file of that name in any
                    ' subfolder is moved aside; the open archive itself is skipped.
                    For Each iFile As String In System.IO.Directory.GetFiles(root, iFileName, System.IO.SearchOption.AllDirectories)
                        Dim _file As New System.IO.FileInfo(iFile)
                        If _file.Name = "UPDData.update" Then Continue For
                        ' At most 19 delete attempts, with a one second pause after each failed
                        ' one.
                        Dim i As Integer = 1
                        While System.IO.File.Exists(_file.FullName & ".delete") AndAlso (i < 20)
                            Try
                                System.IO.File.Delete(_file.FullName & ".delete")
                            Catch ex As Exception
                                System.Threading.Thread.Sleep(1000)
                            End Try
                            i += 1
                        End While
                        ' Renaming frees the name for ExtractAll; a.dll becomes a.dll plus 14
                        ' timestamp digits plus .delete, a name Clear removes later.
                        _file.MoveTo(_file.FullName + Now.ToString("yyyyMMddhhmmss") + ".delete")
                    Next
                Next
                updArchive.ExtractAll(root)

            End Using

            ChangeStatus("Перезапуск программы")

            RaiseEvent RestartRequest(Me)
            System.Threading.Thread.Sleep(5000)
            ' Inner quotes are stripped before quoting, so Nothing becomes an empty quoted name
            ' and a name with spaces stays one argument.
            Dim serviceName As String = """" & If(ApplicationName, "").Replace("""", "") & """"
            If (Environment.UserInteractive) Then
                Dim hProcess As Process = New Process()
                Dim pi As ProcessStartInfo = New ProcessStartInfo()
                pi.CreateNoWindow = True
                pi.FileName = "cmd.exe"
                ' With & cmd runs the stop, the ping and the start in turn whatever each returns;
                ' the command is not waited on.
                pi.Arguments = "/C net stop " & serviceName & " & ping 0.0.2.1 -n 5 -w 10 &  net start " & serviceName
                pi.LoadUserProfile = False
                pi.UseShellExecute = False
                pi.WindowStyle = ProcessWindowStyle.Hidden
                hProcess.StartInfo = pi
                hProcess.Start()
                ' Only in an interactive session does this process exit on its own right after
                ' launching the command.
                Environment.Exit(0)
            Else
                Dim proc As Process = New Process
                Dim si As ProcessStartInfo = New ProcessStartInfo()
                si.CreateNoWindow = True
                si.FileName = "cmd.exe"
                si.Arguments = "/C net stop " & serviceName & " & ping 0.0.2.1 -n 5 -w 10 &  net start " & serviceName
                si.LoadUserProfile = False
                si.UseShellExecute = False
                si.WindowStyle = ProcessWindowStyle.Hidden
                proc.StartInfo = si
                proc.Start()
            End If


        End If

    End Sub
    Private Sub ChangeStatus(_text As String)
        RaiseEvent StatusChange(Me, New EventStatusArgs(_text))
    End Sub
    Private Sub ChangeStatus(_text As String, _ex As Exception)
        RaiseEvent StatusChange(Me, New EventStatusArgs(_text, _ex))

    End Sub
    ''' <summary>
    ''' Value defaults to 0, so a call that passes only text and the flag still reports 0.
    ''' </summary>
    Private Sub ChangeProgress(Optional _text As String = Nothing, Optional _isIndeterminate As Boolean = False, Optional _value As Integer = 0)
        RaiseEvent StatusChange(Me, New EventStatusArgs(_text) With {.IsIndeterminate = _isIndeterminate, .Value = _value})
    End Sub

    Private Sub ChangeProgress(e As EventStatusArgs)
        RaiseEvent StatusChange(Me, e)
    End Sub

End Class
End Namespace
