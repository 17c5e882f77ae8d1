' Checks a web API for a newer version, downloads the update package to the executable's folder,
' and installs it by renaming the files it will replace and then extracting the archive. After
' that it restarts the program through a cmd chain that stops and starts a Windows service.
' Progress and errors go out through the StatusChange event, carrying EventStatusArgs.
' RestartRequest is raised just before the restart. The expected order is: Check (which first runs
' Clear to remove leftovers from earlier runs), then set Updinfo, then call Start. Installation
' runs later, in the WebClient completion callback. The shared root folder is the download target,
' the search base and the extraction target.
Imports System.Net
Imports System.ComponentModel
Imports System.IO
Imports Ionic.Zip
Imports System.Threading


Namespace API

    Public Class AutoUpdate


        ''' <summary>
        ''' Payload for StatusChange. A Nothing Text means a progress-only update. Value carries the
        ''' download percentage, 0 to 100.
        ''' </summary>
        Public Class EventStatusArgs
            Property Exception As Exception = Nothing
            Property Text As String = Nothing
            Property IsIndeterminate As Boolean = False
            Property Value As Integer = 0
            Sub New(ByVal _text As String)
                Text = _text
            End Sub
            Sub New(ByVal _ex As Exception)
                Exception = _ex
            End Sub
            Sub New(ByVal text As String, _ex As Exception)
                Me.Text = text
                Exception = _ex
            End Sub
        End Class


        Public Sub New()
        End Sub


        Public Delegate Sub StatusChangeEventHandler(sender As Object, e As EventStatusArgs)
        Public Event StatusChange As StatusChangeEventHandler
        Public Delegate Sub RestartRequestEventHandler(sender As Object)
        Public Event RestartRequest As RestartRequestEventHandler

        Property Updinfo As New FenverelServiceST.IFenverelServiceSTUpdateInfo
        Property ApplicationName As String = "WELLATRAClientService"

        ''' <summary>
        ''' The directory that contains the executing assembly. Every file search below is recursive
        ''' under it.
        ''' </summary>
        Private Shared root As String = New DirectoryInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).Parent.FullName

        ''' <summary>
        ''' Removes files renamed away by an earlier install and any leftover package. Each delete's
        ''' failure is ignored, so a file that is still locked just stays for the next Clear.
        ''' </summary>
        Public Shared Sub Clear()
            For Each fiName In System.IO.Directory.GetFiles(root, "*.delete", System.IO.SearchOption.AllDirectories)
                Dim fi As New FileInfo(fiName)
                Try
                    fi.Delete()
                Catch ex As Exception

                End Try
            Next
            For Each fiName In System.IO.Directory.GetFiles(root, "*.update", System.IO.SearchOption.AllDirectories)
                Dim fi As New FileInfo(fiName)
                Try
                    fi.Delete()
                Catch ex As Exception

                End Try
            Next
        End Sub

        Public Shared Function Check(ByVal _psk As String, ByVal _isBeta As Boolean) As CheckResult
            Clear()
            Dim upd = API.appsWebApi.CheckForUpdate(_psk, _isBeta)
            If upd IsNot Nothing Then
                Dim res As New CheckResult
                res.IsNeedToUpdate = New Version(System.Reflection.Assembly.GetCallingAssembly.GetName.Version.ToString) < New Version(upd.Ver)
                res.UpdateInfo = upd
                Return res
            Else
                Return New CheckResult
            End If
        End Function

        ''' <summary>
        ''' Updinfo.Uri must be set first. The download is asynchronous, so this returns at once and
        ''' the handlers below finish the work.
        ''' </summary>
        Sub Start()
            ChangeProgress("Скачивание обновления", True)
            Dim wc As New WebClient
            AddHandler wc.DownloadProgressChanged, AddressOf onUpdateDownloadProgerss
            AddHandler wc.DownloadFileCompleted, AddressOf onUpdateDownloadComplite
            wc.DownloadFileAsync(New Uri(Me.Updinfo.Uri), root & "\UPDData.update")
        End Sub
        Private Sub onUpdateDownloadProgerss(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
            ' Progress-only update: the text is Nothing and the bar is determinate, showing the
            ' percentage.
            ChangeProgress(Nothing, False, e.ProgressPercentage)
        End Sub
        Private Sub onUpdateDownloadComplite(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
            CType(sender, WebClient).Dispose()
            ChangeProgress(Nothing, True)
            If e.Error IsNot Nothing Then
                ChangeStatus("ОШИБКА при обновлении", e.Error)
            Else
                ChangeStatus("Установка обновления")
                ChangeStatus("Установка обновления (создание временных файлов)")

                ChangeStatus("Установка обновления (распаковка архива)")
                Try
                    ' For each file entry, the entry name is used as a recursive search pattern
                    ' under root. Every matching file is renamed aside so ExtractAll finds its
                    ' name free.
                    Using zip = New Ionic.Zip.ZipFile(root & "\UPDData.update")
                        zip.Password = "<zip-password>"
                        For Each itm As String In zip.EntryFileNames
                            ' Entries ending in "/" are directory entries and are skipped.
                            If itm.LastOrDefault = "/" Then
                                'futurefiderectory
                            Else
                                For Each p2 As String In Directory.GetFiles(root, itm, System.IO.SearchOption.AllDirectories)
                                    Dim fi = New FileInfo(p2)
                                    ' Keeps the downloaded package itself from being renamed if a
                                    ' pattern matches it.
                                    If fi.Name = "UPDData.update" Then Continue For
                                    Dim attempt = 1
                                    ' Tries up to 19 times, one second apart, to remove a file
                                    ' named with ".delete" appended directly.
                                    While File.Exists(fi.FullName & ".delete") AndAlso attempt < 20
                                        Try
                                            File.Delete(fi.FullName & ".delete")
                                        Catch ex As Exception
                                            Thread.Sleep(1000)
                                        End Try
                                        attempt += 1
                                    End While

                                    ' For example, "app.dll" becomes "app.dll" followed by a
                                    ' 14-digit time stamp and ".delete". Clear deletes these on
                                    ' the next Check.
                                    fi.MoveTo(fi.FullName & Microsoft.VisualBasic.Now.ToString("yyyyMMddhhmmss") & ".delete")
                                Next
                            End If
                        Next
                        zip.ExtractAll(root)
                    End Using
                Catch ex As Exception
                    ' Any failure in renaming or extraction ends the install without a restart.
                    ' Files already renamed keep their new names until Clear.
                    ChangeStatus("ОШИБКА при обновлении", ex)
                    Return
                End Try
                ChangeStatus("Перезапуск программы")
                ' Subscribers are told before the five-second pause and the restart.
                RaiseEvent RestartRequest(Me)
                Threading.Thread.Sleep(5000)
                ' Both branches run the same cmd chain: net stop, a ping used as a short wait,
                ' then net start. Only the interactive branch also ends this process immediately
                ' with Environment.Exit(0).
                If Environment.UserInteractive Then
                    Dim p As Process = New Process()
                    Dim psi As ProcessStartInfo = New ProcessStartInfo()
                    psi.CreateNoWindow = True
                    psi.FileName = "cmd.exe"
                    ' Quotes are stripped from ApplicationName before wrapping it in quotes, so
                    ' the name cannot break the command line.
                    Dim serviceName As String = """" & Replace(ApplicationName, """", "") & """"
                    psi.Arguments = "/C net stop " & serviceName & " & " & _
                        "ping 0.0.2.1 -n 5 -w 10 &  " & _
                        "net start " & serviceName

                    psi.LoadUserProfile = False
                    psi.UseShellExecute = False
                    psi.WindowStyle = ProcessWindowStyle.Hidden
                    p.StartInfo = psi
                    p.Start()
                    Environment.Exit(0)
                Else
                    Dim p As Process = New Process()
                    Dim psi As ProcessStartInfo = New ProcessStartInfo()
                    psi.CreateNoWindow = True
                    psi.FileName = "cmd.exe"
                    Dim serviceName As String = """" & Replace(ApplicationName, """", "") & """"
                    psi.Arguments = "/C net stop " & serviceName & " & " & _
                        "ping 0.0.2.1 -n 5 -w 10 &  " & _
                        "net start " & serviceName

                    psi.LoadUserProfile = False
                    psi.UseShellExecute = False
                    psi.WindowStyle = ProcessWindowStyle.Hidden
                    p.StartInfo = psi
                    p.Start()

                End If
            End If
        End Sub

        Private Sub ChangeStatus(ByVal _text As String)
            RaiseEvent StatusChange(Me, New EventStatusArgs(_text))
        End Sub
        Private Sub ChangeStatus(ByVal _text As String, ByVal _ex As Exception)
            RaiseEvent StatusChange(Me, New EventStatusArgs(_text, _ex))
        End Sub
        ''' <summary>
        ''' An Integer parameter defaulting to Nothing is 0. Called with only a text, this reports
        ''' indeterminate False and value 0.
        ''' </summary>
        Private Sub ChangeProgress(Optional ByVal _text As String = Nothing, Optional ByVal _isIndeterminate As Boolean = False, Optional _value As Integer = Nothing)
            RaiseEvent StatusChange(Me, New EventStatusArgs(_text) With {.IsIndeterminate = _isIndeterminate, .Value = _value})
        End Sub
        Private Sub ChangeProgress(ByVal e As EventStatusArgs)
            RaiseEvent StatusChange(Me, e)
        End Sub

        ''' <summary>
        ''' The default instance means no update is needed or no information came back. UpdateInfo
        ''' is typed as Object.
        ''' </summary>
        Public Class CheckResult
            Property IsNeedToUpdate As Boolean = False
            Property UpdateInfo As Object = Nothing
        End Class

    End Class
End Namespace
