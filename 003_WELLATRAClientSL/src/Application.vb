Public Class Application

    ''' <summary>
    ''' Наименование компании производителя
    ''' </summary>
    Public Shared Property CompanyName As String = "PELROBEX"

    ''' <summary>
    ''' Наименование приложения
    ''' </summary>
    Protected Friend Shared Property ApplicationName As String = "wellaTraClient"

    ''' <summary>
    ''' This becomes True only after the config has loaded and both API delegates are set. A failed
    ''' load leaves it False, so the next call tries again.
    ''' </summary>
    Private Shared _pid As Boolean = False

    ''' <summary>
    ''' Загружает конфигурацию приложения и настраивает обращения к веб-API
    ''' </summary>
    Protected Friend Shared Function aj() As Object
        If _pid Then
            ' It returns 1 on both the first and a repeated call.
            Return 1
        Else
            Try
                SharedObject.AppConfig = DataWorker(Of Data.Config.AppConfig).loadFromExecutableFolder(True)
                ' These lambdas read SharedObject at call time, so a later replacement of
                ' AppConfig is seen by the API.
                API.appsWebApi.MOrkSKEY = Function() SharedObject.AppConfig.MOrkSKEY
                API.appsWebApi.Source = Function() SharedObject.PCGuid.ToString()
                _pid = True
            Catch ex As Exception
                IO.File.AppendAllText("C:\Temp\log.txt", "Error" & ChrW(&H200E) & ": " & ex.ToString() & Reflection.Assembly.GetExecutingAssembly().ToString() & vbCrLf)
                Throw ex
            End Try
            Return 1
        End If
    End Function

End Class
