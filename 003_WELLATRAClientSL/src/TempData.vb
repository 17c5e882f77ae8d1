Imports System.Security.AccessControl
Imports System.Security.Principal

''' <summary>
''' Класс для работы с любым пользовательским каталогом, связанным с текущим рабочим процессом системы. 
'''Обеспечивает создание необходимых структур в поставляемом каталоге и возврат стандартизированных путей к данным.
'''</summary>
''' <remarks>
''' Класс предоставляет функциональность базового уровня и должен быть от-наследован прокси-классом для дальнейшего расширения
'''</remarks>
''' <example>
'''Dim object_filename As String = New TempData("company", "application").ToString("currency.xml")
'''==> object_filename содержит "C:\TEMP\Company\Application\currency.xml"
''' </example>
Public Class TempData
    ''' <summary>
    ''' Shared, so every TempData instance is rooted in the current user's temp folder. The value is
    ''' read once, when the type is first used.
    ''' </summary>
    Private Shared directory As String = My.Computer.FileSystem.SpecialDirectories.Temp 'создаем временный каталог
    Private applicationFolder As String
    Private companyFolder As String

    ''' <summary>
    ''' Путь к папке приложения
    ''' </summary>
    ''' <value>Строка приложения</value>
    ''' <returns>Полный путь к папке</returns>
    Public ReadOnly Property ApplicationFolderPath As String
        Get
            Return IO.Path.Combine(CompanyFolderPath, applicationFolder)
        End Get
    End Property

    ''' <summary>
    ''' Путь к папке компании
    ''' </summary>
    ''' <value>Строка компании</value>
    ''' <returns>Полный путь к папке</returns>
    Public ReadOnly Property CompanyFolderPath As String
        Get
            ' If companyFolder is an absolute path, Path.Combine returns it as is and the temp
            ' root is dropped.
            Return IO.Path.Combine(RootFolder, companyFolder)
        End Get
    End Property

    ''' <summary>
    ''' The folder that holds the company folder; the temp folder here, another root in the classes
    ''' that inherit this one.
    ''' </summary>
    Protected Overridable ReadOnly Property RootFolder As String
        Get
            Return directory
        End Get
    End Property

    ''' <summary>
    ''' This form never adds the inherited rule on the application folder.
    ''' </summary>
    Sub New(ByVal companyFolder As String, ByVal applicationFolder As String)
        Me.New(companyFolder, applicationFolder, False)
    End Sub

    Sub New(ByVal companyFolder As String, ByVal applicationFolder As String, allUsers As Boolean)
        Me.applicationFolder = applicationFolder
        Me.companyFolder = companyFolder
        ' Folders are created in the constructor, so constructing an instance touches the disk. It
        ' throws if a folder or its ACL cannot be created.
        CreateFolders(allUsers)
    End Sub
    ''' <summary>
    ''' Процедура создания целевых каталогов
    ''' </summary>
    ''' <remarks> Создает стандартную структуру рабочего набора</remarks>
    Private Sub CreateFolders(allUsers As Boolean)
        ' Resolved from the well-known SID rather than a group name, so it also works where the
        ' Users group has a localized name.
        Dim BuiltinUsers As New SecurityIdentifier(WellKnownSidType.BuiltinUsersSid, Nothing)
        'проверка наличия базовой папки
        If Not IO.Directory.Exists(CompanyFolderPath) Then
            Dim dinfo = IO.Directory.CreateDirectory(CompanyFolderPath)
            Try
            Dim dSecurity As DirectorySecurity = dinfo.GetAccessControl()
            ' No inheritance flags, so this rule covers the company folder itself and not its
            ' children.
            Dim fsa As System.Security.AccessControl.FileSystemAccessRule = New System.Security.AccessControl.FileSystemAccessRule(BuiltinUsers, FileSystemRights.Modify, AccessControlType.Allow)
            Dim modified As Boolean
            dSecurity.ModifyAccessRule(AccessControlModification.Add, fsa, modified)
            dinfo.SetAccessControl(dSecurity)
            Catch ex As PlatformNotSupportedException
                ' No ACLs on this platform (Mono): the folder stays with its default rights.
            End Try
        End If
        'проверка наличия папки приложения
        If Not IO.Directory.Exists(ApplicationFolderPath) Then
            Dim dinfoapp = IO.Directory.CreateDirectory(ApplicationFolderPath)
            If allUsers Then
                Try
                Dim dSecurity As DirectorySecurity = dinfoapp.GetAccessControl()

                ' InheritOnly with container and object inheritance makes the rule apply to
                ' subfolders and files created later, not to the application folder itself.
                Dim fsa As System.Security.AccessControl.FileSystemAccessRule = New System.Security.AccessControl.FileSystemAccessRule(
            BuiltinUsers, FileSystemRights.Modify,
            InheritanceFlags.ContainerInherit Or InheritanceFlags.ObjectInherit, PropagationFlags.InheritOnly, AccessControlType.Allow)
                Dim modified As Boolean
                dSecurity.ModifyAccessRule(AccessControlModification.Add, fsa, modified)
                dinfoapp.SetAccessControl(dSecurity)
                Catch ex As PlatformNotSupportedException
                    ' No ACLs on this platform (Mono): the folder stays with its default rights.
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Полное представление пути для рабочей папки
    ''' </summary>
    ''' <returns>Строка с полным путем к рабочей папке</returns>
    ''' <remarks>Данный метод переопределяет поведение ToString первоначального объекта</remarks>
    ''' <example>Dim objApp_Directory As string = objWorker.ToString</example>
    Public Overrides Function ToString() As String
        Return Me.ApplicationFolderPath
    End Function
    ''' <summary>
    ''' Построение полного пути и имени файла в рабочей папке
    ''' </summary>
    ''' <param name="_Filename">Имя файла, для которого необходимо получить путь</param>
    ''' <returns>Строка с полным путем и именем файла</returns>
    ''' <remarks>Данный метод переопределяет поведение ToString первоначального объекта, добавляя шагаем с заданным именем файла рабочей папки</remarks>
    ''' <example>Dim objApp_File As string = objWorker.ToString("currency.xml")</example>
    Public Overloads Function ToString(ByVal _Filename As String) As String
        Dim AppFilePath As String
        ' _Filename may hold subfolders, for example "cur\x.xml" gives
        ' ...\Company\Application\cur\x.xml. The missing subfolder is created so that a later file
        ' write can find it.
        AppFilePath = IO.Path.Combine(Me.ApplicationFolderPath, _Filename)
        Dim fi As New System.IO.FileInfo(AppFilePath)
        If Not fi.Directory.Exists Then
            System.IO.Directory.CreateDirectory(fi.DirectoryName)
        End If
        Return AppFilePath
    End Function

End Class
