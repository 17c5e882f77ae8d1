Imports WELLATRA.Client.SL.CryptoLibrary
Imports System.Xml.Serialization
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Шаблонный класс  по управлению параметрами модуля/приложения
''' </summary>
''' <typeparam name="T">Целевой (вводимый) POCO класс</typeparam>
''' <remarks>Выбранный POCO класс должен быть сериализуем</remarks>
''' <example>
''' Dim _myObject As MyNewPOCOobject = DataWorker(of MyNewPOCOobject).load()
''' _myobject.ValueNew = "Value Y"
''' DataWorker(of MyNewPOCOobject).save(_myobject)
''' </example>
Public Class DataWorker
    ''' <summary>
    ''' Taken from the entry assembly's company attribute. It is shared, so setting it before the
    ''' first save or load redirects every type.
    ''' </summary>
    Public Shared Property _CompanyName As String = Application.CompanyName
End Class
''' <summary>
''' T needs a public parameterless constructor and must be serializable by XmlSerializer.
''' </summary>
Friend Class DataWorker(Of T)

    Private Shared _userFilePath As String = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ALM\XMLWORKER\Libs\ALMExtra")
    ''' <summary>
    ''' Сохранение состояния объекта в выделенной папке с объектами
    ''' </summary>
    ''' <param name="_T">Целевой объект</param>
    ''' <param name="UseCrypt">Использовать криптоданные (рекомендуется)</param>
    Public Shared Sub saveToExecutableFolder(_T As T, Optional UseCrypt As Boolean = False)
        ' The file name is T's short name plus ".bin", although the content is XML. Types with the
        ' same short name share one file.
        save(_T, System.IO.Path.Combine(New ExecutableFolderData(DataWorker._CompanyName, SharedObject.AppNameDataStore, True).ApplicationFolderPath, GetType(T).Name + ".bin"), UseCrypt:=UseCrypt)
    End Sub
    ''' <summary>
    ''' Сохранение состояния объекта в пользовательской папке приложений
    ''' </summary>
    ''' <param name="_T">Целевой объект</param>
    ''' <param name="UseCrypt">Использовать криптоданные (рекомендуется)</param>
    Public Shared Sub saveToUserApplicationData(_T As T, Optional UseCrypt As Boolean = False)
        save(_T, System.IO.Path.Combine(New UserApplicationData(DataWorker._CompanyName, SharedObject.AppNameDataStore, True).ApplicationFolderPath, GetType(T).Name + ".bin"), UseCrypt:=UseCrypt)
    End Sub
    ''' <summary>
    ''' Сохраняет объект с указанными параметрами
    ''' </summary>
    ''' <param name="_T">Целевой объект, который необходимо сохранить</param>
    ''' <remarks>Реализует подход Same-class</remarks>
    Public Shared Sub save(_T As T, Optional UseCrypt As Boolean = False)
        ' The parameterless save and load build the same path, so they read and write the same
        ' file.
        save(_T, System.IO.Path.Combine(New CommonApplicationData(DataWorker._CompanyName, SharedObject.AppNameDataStore, True).ApplicationFolderPath, GetType(T).Name + ".bin"), UseCrypt:=UseCrypt)
    End Sub


    ''' <summary>
    ''' Сохраняет объект с указанными параметрами
    ''' </summary>
    ''' <param name="_T">Целевой объект, который необходимо сохранить</param>
    ''' <param name="_name">Имя файла назначения</param>
    ''' <param name="UseCrypt">Использовать шифрование</param>
    ''' <remarks>Реализует подход Same-class</remarks>
    Public Shared Sub save(_T As T, _name As String, Optional UseCrypt As Boolean = False)
        Try
            ' File.Create overwrites any earlier content of the file.
            Using objStream As Stream = File.Create(_name)
                Dim serializer As New XmlSerializer(GetType(T))
                serializer.Serialize(objStream, _T)
                ' EncryptFile is given the file by name, so the XML must be fully written and the
                ' stream closed before it runs.
                objStream.Flush() : objStream.Close()
                If UseCrypt Then
                    Dim _cripter = New CryptoLibrary.SimplyCryptAES()
                    _cripter.EncryptFile(_name, "<CRYPTO_KEY>")
                End If
            End Using

        Catch ex As Exception
            ' Any failure, not only a rights problem, shows this one message in an interactive
            ' session and is then swallowed. Outside one, the error is passed on.
            If Environment.UserInteractive Then
                MsgBox("Для сохранения настроек необходимы права администратора")
            Else
                Throw ex
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Загружает объект в приемлемом для объеленного типа представлении из подготовленного файла
    ''' </summary>
    ''' <returns>Готовый к использованию регнострированный или новый объект</returns>
    ''' <remarks>Реализует подход Same-class</remarks>
    Public Shared Function load(Optional UseCrypt As Boolean = False) As T
        Return load(System.IO.Path.Combine(New CommonApplicationData(DataWorker._CompanyName, SharedObject.AppNameDataStore, True).ApplicationFolderPath, GetType(T).Name + ".bin"), UseCrypt:=UseCrypt)
    End Function
    ''' <summary>
    ''' Загружает объект в приемлемом для объеленного типа представлении из подготовленного файла
    ''' </summary>
    ''' <param name="UseCrypt">Если задано, то сохранение создается с учетом актуального шифрования</param>
    ''' <returns>Готовый к использованию регнострированный или новый объект</returns>
    ''' <remarks>Реализует подход Same-class  из папки исключения этапа запуска (например из Public версий)</remarks>
    Public Shared Function loadFromExecutableFolder(Optional UseCrypt As Boolean = False) As T
        Return load(System.IO.Path.Combine(New ExecutableFolderData(DataWorker._CompanyName, SharedObject.AppNameDataStore, True).ApplicationFolderPath, GetType(T).Name + ".bin"), UseCrypt:=UseCrypt)
    End Function
    ''' <summary>
    ''' Загружает объект в приемлемом для объеленного типа представлении из подготовленного файла
    ''' </summary>
    ''' <param name="UseCrypt">Если задано, то сохранение создается с учетом актуального шифрования</param>
    ''' <returns>Готовый к использованию регнострированный или новый объект</returns>
    ''' <remarks>Реализует подход Same-class  из папки персональных данных текущего пользователя</remarks>
    Public Shared Function loadFromUserApplicationData(Optional UseCrypt As Boolean = False) As T
        Return load(System.IO.Path.Combine(New UserApplicationData(DataWorker._CompanyName, SharedObject.AppNameDataStore, True).ApplicationFolderPath, GetType(T).Name + ".bin"), UseCrypt:=UseCrypt)
    End Function

    ''' <summary>
    ''' Загружает объект в приемлемом для объеленного типа представлении из подготовленного файла
    ''' </summary>
    ''' <returns>Готовый к использованию регнострированный или новый объект</returns>
    ''' <remarks>Реализует подход Same-class</remarks>
    Public Shared Function load(_name As String, Optional UseCrypt As Boolean = False) As T

        ' A missing file yields a new default instance, not an error. Without a parameterless
        ' constructor, GetConstructor returns Nothing and this line throws.
        Dim _t As T = CType(GetType(T).GetConstructor(Type.EmptyTypes).Invoke(Nothing), T)
        If Not System.IO.File.Exists(_name) Then
            Return _t
        End If

        ' Decryption errors are ignored, and reading goes on with whatever the file holds.
        Try
            If UseCrypt = True Then
                Dim _cripter = New CryptoLibrary.SimplyCryptAES()
                ' Decrypts the file in place on disk. It is encrypted again after reading, also
                ' when reading fails.
                _cripter.DecriptFile(_name, "<CRYPTO_KEY>")
            End If
        Catch ex As Exception

        End Try

        Try
            Using objStream As Stream = File.OpenRead(_name)
                ' load(Stream) closes the stream itself. The Using block then disposes it again.
                _t = load(objStream)
            End Using
        Finally
            If UseCrypt = True Then
                Dim _cripter = New CryptoLibrary.SimplyCryptAES()
                _cripter.EncryptFile(_name, "<CRYPTO_KEY>")
            End If
        End Try

        Return _t
    End Function

    ''' <summary>
    ''' Представляет поток как объект необходимого типа
    ''' </summary>
    ''' <param name="_st">исходный поток</param>
    ''' <returns>Представление потока как объекта целевого типа</returns>
    ''' <remarks>Реализуется для абстрагирования работы с файловой системой. Поток можно получать из многих источников.</remarks>
    Public Shared Function load(ByRef _st As IO.Stream) As T
        Dim _t As T = CType(GetType(T).GetConstructor(Type.EmptyTypes).Invoke(Nothing), T)
        Dim serializer As New XmlSerializer(GetType(T))
        _t = serializer.Deserialize(_st)
        ' The caller's stream is closed here, so the caller cannot read from it after this call.
        _st.Close()
        Return _t
    End Function

End Class
