''' <summary>
''' Папка данных рядом с исполняемым файлом запущенной программы
''' </summary>
Public Class ExecutableFolderData
    Inherits TempData

    Sub New(ByVal companyFolder As String, ByVal applicationFolder As String, allUsers As Boolean)
        MyBase.New(companyFolder, applicationFolder, allUsers)
    End Sub

    Protected Overrides ReadOnly Property RootFolder As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property
End Class

''' <summary>
''' Папка данных приложений текущего пользователя
''' </summary>
Public Class UserApplicationData
    Inherits TempData

    Sub New(ByVal companyFolder As String, ByVal applicationFolder As String, allUsers As Boolean)
        MyBase.New(companyFolder, applicationFolder, allUsers)
    End Sub

    Protected Overrides ReadOnly Property RootFolder As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        End Get
    End Property
End Class

''' <summary>
''' Общая папка данных приложений для всех пользователей
''' </summary>
Public Class CommonApplicationData
    Inherits TempData

    Sub New(ByVal companyFolder As String, ByVal applicationFolder As String, allUsers As Boolean)
        MyBase.New(companyFolder, applicationFolder, allUsers)
    End Sub

    Protected Overrides ReadOnly Property RootFolder As String
        Get
            Return Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        End Get
    End Property
End Class
