' Settings page that edits the shared AppConfig: the constructor loads it, binds the page to it
' and keeps a JSON clone as a snapshot, and OmPageClose uses that snapshot to drop unsaved edits.
' Connections of five kinds live in separate AppConfig lists; ccItems picks one, which moves to
' the detail tab and shows the matching detail panel, while RefresVisible keeps the add and remove
' buttons in step with the active tab. The remaining handlers are one-shot actions on the selected
' item or the application: test a connection, make a new key, create the exchange folders,
' activate, check for updates and probe both web services.
Imports WELLATRA.Client.SL
Imports WELLATRA.Client.SL.Data
Imports WELLATRA.Client.SL.Data.Config
Imports WELLATRA.Client.FenverelServiceST
Imports WELLATRA.Client.wellaTraWebService
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class PageTwiks
    Inherits xPage
    Implements IxPage

    ''' <summary>
    ''' Snapshot of AppConfig taken at the end of the constructor, after Load, so it holds the
    ''' settings as loaded from storage and not later edits on this page.
    ''' </summary>
    Private PreviosSettings As AppConfig = Nothing
    ''' <summary>
    ''' Set only by OmPageClose; once true, the PasswordChanged handler stops writing to the
    ''' selected item while the page is torn down.
    ''' </summary>
    Private _IsClosing As Boolean = False

    ''' <summary>
    ''' Defaults to OmPageClose, so the host's close call runs the save-or-discard prompt unless
    ''' another action is assigned.
    ''' </summary>
    Public Property onPageClose As Action = AddressOf OmPageClose Implements IxPage.onPageClose


    Public Sub New()
        ' InitializeComponent has to run first, because the buttons added to MenuSub below are
        ' created by it.
        Me.InitializeComponent()
        Me.MenuSub.Add(btnAddConnection)
        Me.MenuSub.Add(btnRemoveConnection)
        Me.MenuSub.Add(btnSave)
        Me.cShell.Visibility = Windows.Visibility.Collapsed
        RaiseEvent MenuChanged(Me)
        SharedObject.Load()
        Me.DataContext = SharedObject.AppConfig
        tabCommon.IsSelected = True

        RefreshActivationInfo()

        ' The clone must follow SharedObject.Load and binding, since OmPageClose puts this copy
        ' back when the user declines to save.
        PreviosSettings = SharedObject.AppConfig.CloneJson
    End Sub

    Private Sub RefresVisible()
        ' Remove applies only to a single open item, so it is shown on the detail tab alone; Add
        ' is shown on the list tab alone.
        btnRemoveConnection.Visibility = If(tabConnectionDetails.IsSelected, Windows.Visibility.Visible, Windows.Visibility.Collapsed)

        If tabConnections.IsSelected Then
            btnAddConnection.Visibility = Windows.Visibility.Visible
            ' Clearing the selection means picking the same item again still raises
            ' SelectionChanged and reopens its details.
            ccItems.SelectedItem = Nothing
        Else
            btnAddConnection.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    Private Sub RefreshActivationInfo()
        ' When the silent activation check passes, the activated panel is shown; otherwise only
        ' the not-activated panel is visible.
        If ASC.ValidActivationSilence(False, Date.MinValue) Then
            Me.c_PanelNotActivaed.Visibility = Windows.Visibility.Collapsed
            Me.c_PanelActivaed.Visibility = Windows.Visibility.Visible
        Else
            Me.c_PanelNotActivaed.Visibility = Windows.Visibility.Visible
            Me.c_PanelActivaed.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    Private Sub btnSave_Click(sender As Object, e As RoutedEventArgs) Handles btnSave.Click
        SharedObject.Save()
    End Sub

    Private Sub btnMenuChange_Click(sender As Object, e As RoutedEventArgs)
        ' Tabs are matched by comparing each header with the clicked button's Content through late
        ' binding; if several headers match, the last one stays selected.
        For Each item As TabItem In tbTwiks.Items
            If item.Header = sender.Content Then
                tbTwiks.SelectedItem = item
            End If
        Next

        RefresVisible()
    End Sub

    Private Sub btnAddConnection_Click(sender As Object, e As RoutedEventArgs) Handles btnAddConnection.Click
        ' The dialog offers five keys, and the Select Case below maps each key to one AppConfig
        ' list.
        Dim frame = New Pages.DataSelect With {.Data = New Dictionary(Of String, String) From {
                                                 {"A1", "Альта"},
                                                 {"A2", "1С:Предприятие"},
                                                 {"A3", "Альта СВХ"},
                                                 {"A4", "Альта документооборот"},
                                                 {"A5", "Каталог обмена EDO"}
                                               }}
        Dim dw As New DWindow(frame, Window.GetWindow(Me))

        If dw.ShowDialog Then
            Dim result = frame.Result
            If result IsNot Nothing Then

                ' The list's count is read before Add, so the first entry of an empty list is
                ' named with 0, the second with 1, and so on.
                Select Case result.Key
                    Case "A1"
                        SharedObject.AppConfig.DataBases.Add(New AltaDatabaseConfig With {
                                                     .Name = "Новое подключение " & SharedObject.AppConfig.DataBases.Count.ToString
                                                                                             })

                    Case "A2"
                        SharedObject.AppConfig.OneSDataBases.Add(New OneSDatabaseConfig With {
                                                           .Name = "Новое подключение " & SharedObject.AppConfig.OneSDataBases.Count.ToString
                                                                                                })

                    Case "A3"
                        SharedObject.AppConfig.AltaSVHSDataBases.Add(New AltaSVHDatabaseConfig With {
                                                     .Name = "Новое подключение " & SharedObject.AppConfig.AltaSVHSDataBases.Count.ToString
                                                                                             })
                    Case "A4"
                        SharedObject.AppConfig.AltaEDDataBases.Add(New AltaEDDatabaseConfig With {
                                                                    .Name = "Новое подключение " & SharedObject.AppConfig.AltaEDDataBases.Count.ToString
                                                                                                 })

                    Case "A5"
                        SharedObject.AppConfig.AltaImportDataBases.Add(New AltaImportDatabaseConfig With {
                                                                    .Name = "Новый каталог обмена" & SharedObject.AppConfig.AltaImportDataBases.Count.ToString
                                                                                                 })

                End Select

            End If
        End If

    End Sub

    Private Sub btnRemoveConnection_Click(sender As Object, e As RoutedEventArgs) Handles btnRemoveConnection.Click
        ' Type tests run in order and the first match wins; any selected item that matches none of
        ' the four types is removed from AltaSVHSDataBases.
        If ccItems.SelectedItem IsNot Nothing Then
            If TypeOf ccItems.SelectedItem Is OneSDatabaseConfig Then
                SharedObject.AppConfig.OneSDataBases.Remove(ccItems.SelectedItem)
            ElseIf TypeOf ccItems.SelectedItem Is AltaDatabaseConfig Then
                SharedObject.AppConfig.DataBases.Remove(ccItems.SelectedItem)
            ElseIf TypeOf ccItems.SelectedItem Is AltaEDDatabaseConfig Then
                SharedObject.AppConfig.AltaEDDataBases.Remove(ccItems.SelectedItem)
            ElseIf TypeOf ccItems.SelectedItem Is AltaImportDatabaseConfig Then
                SharedObject.AppConfig.AltaImportDataBases.Remove(ccItems.SelectedItem)
            Else
                SharedObject.AppConfig.AltaSVHSDataBases.Remove(ccItems.SelectedItem)
            End If
        End If
        ' After a removal the page goes back to the list, which also hides the Remove button
        ' through RefresVisible.
        tabConnections.IsSelected = True
        RefresVisible()
    End Sub

    Private Sub cComServerPassword_TextInput(sender As Object, e As RoutedEventArgs) Handles cComServerPassword.PasswordChanged
        ' Writes back only while the detail tab is active and the page is not closing; the
        ' password box is not data-bound, so this handler is the only path from the box into the
        ' config object.
        If ccItems.SelectedItem IsNot Nothing AndAlso tabConnectionDetails.IsSelected AndAlso (Not _IsClosing) Then
            DirectCast(ccItems.SelectedItem, AltaCommoneDatabaseConfig).ConServerPasswordCriptDecript = cComServerPassword.Password
        End If
    End Sub

    Private Sub ccItems_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles ccItems.SelectionChanged
        If ccItems.SelectedItem IsNot Nothing Then

            If TypeOf ccItems.SelectedItem Is AltaCommoneDatabaseConfig Then
                ' The password is loaded before the detail tab is selected, so when it is opened
                ' from the list tab the PasswordChanged echo of this assignment is skipped by that
                ' handler's tab check.
                cComServerPassword.Password = DirectCast(ccItems.SelectedItem, AltaCommoneDatabaseConfig).ConServerPasswordCriptDecript
                spDetailsAlta.Visibility = Windows.Visibility.Visible
                spDetailsOneS.Visibility = Windows.Visibility.Collapsed
                spDetailsImportCatalog.Visibility = Windows.Visibility.Collapsed
            ElseIf TypeOf ccItems.SelectedItem Is AltaImportDatabaseConfig Then
                spDetailsAlta.Visibility = Windows.Visibility.Collapsed
                spDetailsImportCatalog.Visibility = Windows.Visibility.Visible
                spDetailsOneS.Visibility = Windows.Visibility.Collapsed
            Else
                spDetailsAlta.Visibility = Windows.Visibility.Collapsed
                spDetailsImportCatalog.Visibility = Windows.Visibility.Collapsed
                spDetailsOneS.Visibility = Windows.Visibility.Visible
            End If

            tabConnectionDetails.IsSelected = True
            RefresVisible()
        End If
    End Sub

    Private Sub btnActivate_Click(sender As Object, e As RoutedEventArgs) Handles btnActivate.Click
        Dim wwndw As New ActivationWindow()
        wwndw.Owner = Window.GetWindow(Me)
        wwndw.ShowDialog()
        ' The status panels are refreshed after the activation dialog closes, whatever the
        ' dialog's result.
        RefreshActivationInfo()
    End Sub

    Private Sub btnTestConnection_Click(sender As Object, e As RoutedEventArgs) Handles btnTestConnection.Click
        Try
            If ccItems.SelectedItem IsNot Nothing Then
                ' Any exception, including a cast failure when the selected item is not an
                ' AltaCommoneDatabaseConfig, ends in the error dialog and a traced error.
                Alta.AltaSQLConnection.tryToConnect(DirectCast(ccItems.SelectedItem, Config.AltaCommoneDatabaseConfig))
            End If
        Catch ex As Exception
            Me.Dispatcher.Invoke(Function() (New DialogWindow).ShowMessage("Ошибка при попытки соедениться с сервером. Проверьте правильность указания настроек.", "Ошибка при соединении с сервером Альты", DialogWindow.type.Danger, Nothing))
            API.appsWebApi.TraceError(ex)
            Exit Sub
        End Try
        ' Reached only when no exception occurred, including when nothing is selected, in which
        ' case no test is made but success is still shown.
        Me.Dispatcher.Invoke(Function() (New DialogWindow).ShowMessage("Соединение успешно установлено.", "Успех", DialogWindow.type.Normal, Nothing))
    End Sub

    Private Sub btnNewPasskey_Click(sender As Object, e As RoutedEventArgs) Handles btnNewPasskey.Click
        If ccItems.SelectedItem IsNot Nothing AndAlso TypeOf ccItems.SelectedItem Is OneSDatabaseConfig Then
            ' GenerateNewKey is called through late binding on the selected item, guarded by the
            ' OneSDatabaseConfig type test.
            ccItems.SelectedItem.GenerateNewKey()
        End If
    End Sub

    Public Event Notification As IxPage.NotificationEventHandler Implements IxPage.Notification

#Region "Menu Model"
    Public Property MenuMainHide As Boolean = True Implements IxPage.MenuMainHide

    Public Property MenuSub As New List(Of UIElement) Implements IxPage.MenuSub

    Public Event MenuChanged As IxPage.MenuChangedEventHandler Implements IxPage.MenuChanged

#End Region

    Private Sub PageTwiks_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        RefresVisible()
    End Sub

    Private Sub PageTwiks_Unloaded(sender As Object, e As RoutedEventArgs) Handles Me.Unloaded

    End Sub

    Private Sub OmPageClose()
        _IsClosing = True
        ' Only a modified config prompts; Yes saves the current edits, any other answer puts back
        ' the snapshot from the constructor and saves that, so the stored settings match what was
        ' loaded.
        If SharedObject.AppConfig.IsModify Then
            If (New DialogWindow With {.YesB = "Сохранить"}).ShowAsk("Настройки изменены но не сохранены. Для сохранения настроек необходимо нажать на иконку сохранить в верхней правой панели. Сохранить настройки или продолжить без сохранения?", "Настройки изменены", DialogWindow.type.Normal) = Windows.Forms.DialogResult.Yes Then
                SharedObject.Save()
            Else
                SharedObject.AppConfig = PreviosSettings
                SharedObject.Save()
            End If
        End If

    End Sub

    Private Sub btnCFU_Click(sender As Object, e As RoutedEventArgs) Handles btnCFU.Click
        Pages.PageAutoApdate.CheckForUpdate("YOUR_UPDATE_PROJECT_ID", SharedObject.AppConfig.BetaProject)
    End Sub

    Private Sub btnPrepareCatalog_Click(sender As Object, e As RoutedEventArgs) Handles btnPrepareCatalog.Click
        Try
            If Me.ccItems.SelectedItem IsNot Nothing Then
                ' A selected item that is not an AltaImportDatabaseConfig, or an invalid EDODir,
                ' throws here and is reported by the error dialog below.
                Dim path = DirectCast(Me.ccItems.SelectedItem, AltaImportDatabaseConfig).EDODir

                If Not IO.Directory.Exists(path) Then IO.Directory.CreateDirectory(path)
                ' Folders that already exist are left as they are, so preparing the same catalog
                ' again is harmless.
                If Not IO.Directory.Exists(path & "\Sended") Then IO.Directory.CreateDirectory(path & "\Sended")
                If Not IO.Directory.Exists(path & "\Outcome") Then IO.Directory.CreateDirectory(path & "\Outcome")
                If Not IO.Directory.Exists(path & "\Error") Then IO.Directory.CreateDirectory(path & "\Error")

            End If

        Catch ex As Exception
            Me.Dispatcher.Invoke(Function() (New DialogWindow).ShowMessage("Ошибка при попытки создать каталог обмена.", "Ошибка при настройке каталога обмена", DialogWindow.type.Danger, Nothing))
            API.appsWebApi.TraceError(ex)
            Exit Sub
        End Try
        Me.Dispatcher.Invoke(Function() (New DialogWindow).ShowMessage("Каталоги успешно созданы. Теперь вы можете загружать файлы в подкаталог Outcome для обмена.", "Успех", DialogWindow.type.Normal, Nothing))
    End Sub

    Private Sub BtnСFC_Click(sender As Object, e As RoutedEventArgs) Handles btnСFC.Click
        Dim ResultInfo As String = ""
        ' The two service checks are independent: each has its own Try, the first sets ResultInfo
        ' and the second appends, so the message always holds exactly two status lines.
        Try
            Using svc As FenverelServiceSTClient = API.appsWebApi.getConnection(Nothing, 0)
                ' A successful GetTimeToken call is the test for the first service; any exception
                ' marks it Err.
                svc.GetTimeToken()
                ResultInfo = "Соединение с сервером APP - ОК" & vbCrLf
            End Using

        Catch ex As Exception
            ResultInfo = "Соединение с сервером APP - Err" & vbCrLf
        End Try
        Try
            Using svc As WebServiceClient = API.apiiBOWebService.getConnection(Nothing)
                ' GetContracts with an empty string serves as the test call; only whether it
                ' throws matters, its result is ignored.
                svc.GetContracts("")
                ResultInfo &= "Соединение с сервером WELLATRA - ОК" & vbCrLf
            End Using
        Catch ex As Exception
            ResultInfo &= "Соединение с сервером WELLATRA - Err" & vbCrLf
        End Try

        Me.Dispatcher.Invoke(Function() (New DialogWindow).ShowMessage(ResultInfo, "Статус соединения", DialogWindow.type.Normal, Nothing))

    End Sub

End Class
