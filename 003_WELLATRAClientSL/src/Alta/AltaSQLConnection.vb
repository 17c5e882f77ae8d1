' This code reads electronic-document messages and related data from a SQL Server database
' described by a database config object, and returns them as EdDocsXMLResponce objects, XML
' documents, strings or JSON. Every public method first checks LibSecurity.IS: tryToConnect and
' ReCreateLoadMarker return quietly when it is false, and the others throw. The document-list
' methods follow a fixed order. They resolve the blob-database identifier through GetAltaEDBlobDB,
' which uses the config's DataBaseID that GetAltaDBID fills in. They ensure the RecModify column
' and its default exist through CreateLoadMarker. Then they substitute the identifier into a
' SQLRequest template, bind the message types and read rows. A ByRef trace string gathers query
' text and steps for diagnostics.
Imports System.Data.SqlClient
Imports System.Xml
Imports WELLATRA.Client.SL.AuthGate
Imports WELLATRA.Client.SL.Common.Extentions
Imports WELLATRA.Client.SL.Data.Config
Imports Constants = WELLATRA.Client.SL.AuthGate.Constants
Imports Newtonsoft.Json
Imports WELLATRA.Client.SL.API
Imports C = WELLATRA.Client.SL.AuthGate.Constants

Namespace Alta
Partial Public Class AltaSQLConnection
    Const NonePassPrefix = "П"

    Protected Shared TempDBList As New Dictionary(Of String, Temp)

    ''' <summary>
    ''' Works as a connectivity check: opening and closing a connection throws if the server or
    ''' credentials in ConServer are unusable.
    ''' </summary>
    Public Shared Sub tryToConnect(_dbConfig As AltaCommoneDatabaseConfig)
        If Not LibSecurity.IS Then Exit Sub
        Using _ss As New SqlConnection(_dbConfig.ConServer)
            _ss.Open()
        End Using
    End Sub

    ''' <summary>
    ''' Always targets the EDMsgs table, and the connection it creates is disposed once the marker
    ''' work finishes.
    ''' </summary>
    Protected Friend Shared Sub CreateLoadMarker(_dbConfig As AltaCommoneDatabaseConfig, Optional ByRef _traceInfo As String = "")
        Using _ss As New SqlConnection(_dbConfig.ConServer)
            CreateLoadMarker(_ss, _traceInfo, "EDMsgs")
        End Using
    End Sub

    ''' <summary>
    ''' Ensures the table has a nullable RecModify datetime column that defaults to the UTC time of
    ''' insert. Any exception from the structure query is taken to mean the column is missing, so
    ''' the catch adds it. The connection must arrive closed because it is opened here, and the
    ''' caller owns its disposal.
    ''' </summary>
    Protected Friend Shared Sub CreateLoadMarker(ByRef connection As SqlConnection, Optional ByRef _traceInfo As String = "", Optional ByVal _EDMsgsTableName As String = "EDMsgs")
        ' The structure query is a template; its [#edmsgs#] placeholder becomes the target table
        ' name so the same check serves any messages table.
        Dim _checkStructureSQL = New SqlCommand(SQLRequest.Q_TestStructutre.Replace("[#edmsgs#]", _EDMsgsTableName), connection)
        Dim _CreateMarkerSQL = New SqlCommand([String].Empty, connection)
        Dim _isDataAdded As Integer = 0
        _traceInfo &= vbCrLf & "Попытка соедениться"
        _traceInfo &= vbCrLf & connection.ConnectionString
        connection.Open()

        Try
            _traceInfo &= vbCrLf & "ТЕКСТ Запроса проверки структуры" & _checkStructureSQL.CommandText

            _traceInfo &= vbCrLf & "Выборка запроса на структуру"
            _checkStructureSQL.ExecuteNonQuery()
        Catch ex As Exception
            _traceInfo &= vbCrLf & "ОШИБКА В СТРУКТУРЕ  " & ex.ToString
            ' If this ALTER also fails, for example because the column already exists and the
            ' structure query failed for another reason, the exception leaves the method.
            _CreateMarkerSQL.CommandText = "ALTER TABLE dbo." & _EDMsgsTableName & " ADD RecModify datetime NULL"
            _traceInfo &= vbCrLf & "добавляем данные " & _CreateMarkerSQL.CommandText
            _isDataAdded = _CreateMarkerSQL.ExecuteNonQuery
            _traceInfo &= vbCrLf & "Результат: " & _isDataAdded.ToString
        End Try
        ' The IF NOT EXISTS guard matches the constraint by both name and parent table, so calling
        ' this again on a prepared table changes nothing.
        _CreateMarkerSQL.CommandText = "BEGIN TRANSACTION; " &
                                    "IF NOT EXISTS(SELECT * FROM sys.default_constraints WHERE name='DF_EDMsgs_RecModify' AND parent_object_id = OBJECT_ID('[dbo].[" & _EDMsgsTableName & "]')) " &
                                    "BEGIN " &
                                    "ALTER TABLE dbo." & _EDMsgsTableName & " ADD CONSTRAINT DF_EDMsgs_RecModify DEFAULT getUTCdate() FOR RecModify; " &
                                    "END " &
                                    "COMMIT;"
        'default ограничение не нуждается в обходных путях. прямая передача getutcdate
        _traceInfo &= vbCrLf & "добавляем данные " & _CreateMarkerSQL.CommandText
        _isDataAdded = _CreateMarkerSQL.ExecuteNonQuery
        _traceInfo &= vbCrLf & "Результат: " & _isDataAdded.ToString
    End Sub

    ''' <summary>
    ''' Public entry point that opens a fresh connection per call and, unlike the setup methods,
    ''' throws rather than returning when LibSecurity.IS is false.
    ''' </summary>
    Public Shared Sub RemoveLoadMarkerIndex(_dbConfig As AltaCommoneDatabaseConfig, Optional ByRef _traceInfo As String = "", Optional ByVal _EDMsgsTableName As String = "EDMsgs")
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")
        Using _ss As New SqlConnection(_dbConfig.ConServer)
            RemoveLoadMarkerIndex(_ss, _traceInfo, _EDMsgsTableName)
        End Using
    End Sub

    ''' <summary>
    ''' Drops only the default constraint and leaves the RecModify column and its data in place. The
    ''' connection must be closed on entry because it is opened here.
    ''' </summary>
    Protected Friend Shared Sub RemoveLoadMarkerIndex(ByRef connection As SqlConnection, Optional ByRef _traceInfo As String = "", Optional ByVal _EDMsgsTableName As String = "EDMsgs")
        _traceInfo &= vbCrLf & "Удаляем индексы"

        Dim _CreateMarkerSQL = New SqlCommand([String].Empty, connection)
        Dim _isDataAdded As Integer = 0
        _traceInfo &= vbCrLf & "Попытка соедениться"
        _traceInfo &= vbCrLf & connection.ConnectionString
        connection.Open()

        ' The IF EXISTS guard makes a second call harmless when the constraint is already gone.
        _CreateMarkerSQL.CommandText = "BEGIN TRANSACTION; IF EXISTS(SELECT * FROM sys.default_constraints WHERE name='DF_EDMsgs_RecModify' AND parent_object_id = OBJECT_ID('[dbo].[" & _EDMsgsTableName & "]')) begin" &
                                    " ALTER TABLE dbo." & _EDMsgsTableName & " DROP CONSTRAINT [DF_EDMsgs_RecModify];" &
                                    " end COMMIT;"

        _traceInfo &= vbCrLf & "Скрипт " & _CreateMarkerSQL.CommandText
        _isDataAdded = _CreateMarkerSQL.ExecuteNonQuery
        _traceInfo &= vbCrLf & "Результат: " & _isDataAdded.ToString
    End Sub

    ''' <summary>
    ''' Adds the same default constraint as CreateLoadMarker, but always on EDMsgs and without
    ''' adding the column first. If RecModify is absent, the ALTER fails and the exception
    ''' propagates.
    ''' </summary>
    Public Shared Sub ReCreateLoadMarker(_dbConfig As AltaDatabaseConfig, Optional ByRef _traceInfo As String = "")
        If Not LibSecurity.IS Then Exit Sub
        Using _ss As New SqlConnection(_dbConfig.ConServer)
            _ss.Open()
            Dim _CreateMarker = New SqlCommand("", _ss)
            _CreateMarker.CommandText = " BEGIN TRANSACTION; " &
                                        " IF NOT EXISTS(SELECT * FROM sys.default_constraints WHERE name='DF_EDMsgs_RecModify' AND parent_object_id = OBJECT_ID('[dbo].[EDMsgs]')) " &
                                        "BEGIN " &
                                        "ALTER TABLE dbo.EDMsgs ADD CONSTRAINT DF_EDMsgs_RecModify DEFAULT getUTCdate() FOR RecModify; " &
                                        "END " &
                                        "COMMIT;"

            _traceInfo &= vbCrLf & "добавляем данные " & _CreateMarker.CommandText
            Dim _isDataAdded As Integer = _CreateMarker.ExecuteNonQuery
            _traceInfo &= vbCrLf & "Результат: " & _isDataAdded.ToString
        End Using
    End Sub

    Public Shared Function GetEdDocsList(_dbConfig As AltaCommoneDatabaseConfig, _MT As String, _IODT As Date, Optional ByRef _traceInfo As String = "") As List(Of EdDocsXMLResponce)
        Dim _items As List(Of EdDocsXMLResponce)
        ' Per-row trace lines collect here and are copied into _traceInfo only when an exception
        ' occurs, so a successful run adds just the setup steps' lines to the caller's trace.
        Dim _trace As String = ""
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

        'Создаём точку на внесение входных сообщений в базе ALTАы
        'команда 1
        Dim _AltaEDBlobID As String = GetAltaEDBlobDB(_dbConfig, _traceInfo)

        'основная команда 2
        CreateLoadMarker(_dbConfig, _traceInfo)
        Try

            _trace.AddTextLine("Структура в поряке", True)
            _items = New List(Of EdDocsXMLResponce)
            ' An empty type list returns an empty list, but only after the marker setup above has
            ' already run against the database.
            If String.IsNullOrEmpty(_MT) Or String.IsNullOrEmpty(_IODT) Then Return _items
            'Получаем документы
            Dim _SQL As String = SQLRequest.Q_GetMsgsSmpl.Replace("[#EDBlobDB#]", _AltaEDBlobID)     'Собираем выборку из формируемой таблицы

            ' Two connections are needed because the first stays busy with the open main reader
            ' while the per-row lookup runs on the second.
            Using _Server = New SqlConnection(_dbConfig.ConServer)
                Using _Server2 = New SqlConnection(_dbConfig.ConServer)
                    ' Binds the type list as separate parameters. For example, "('A','B')" becomes
                    ' "(@MT0,@MT1)".
                    Dim _EDDocsCommand = BindMessageTypes(New SqlCommand(_SQL, _Server), _MT)
                    _EDDocsCommand.Parameters.AddWithValue("@IODT", _IODT)
                    _EDDocsCommand.CommandTimeout = 240
                    _trace.AddTextLine("ТЕКСТ Запроса" & _EDDocsCommand.CommandText, True)
                    _trace.AddTextLine("Дата Запроса" & _IODT, True)
                    _Server.Open()
                    _Server2.Open()
                    Dim _EDDocReader = _EDDocsCommand.ExecuteReader
                    While _EDDocReader.Read
                        _trace.AddTextLine("Данные получены", True)
                        'Добавляем данные Bosslog
                        Dim _EDDocsCommand2 = New SqlCommand(SQLRequest.Q_GetMsgsSmplBosslog.Replace("[#EDBlobDB#]", _AltaEDBlobID), _Server2)
                        _EDDocsCommand2.Parameters.AddWithValue("@dockey", _EDDocReader("DOCKEY"))
                        _EDDocsCommand2.CommandTimeout = 240
                        Try
                            Dim _BOSSLOGReader = _EDDocsCommand2.ExecuteReader
                            _BOSSLOGReader.Read()
                            _trace.AddTextLine("Конвертация данных", True)
                            ' When the lookup finds no row, the main row is passed as the identity
                            ' source, so Host, IP, NameDS and Nick come from that row, with an
                            ' empty-string default.
                            _items.Add(getEdDocItem(_EDDocReader, CType(IIf(_BOSSLOGReader.HasRows, _BOSSLOGReader, _EDDocReader), SqlDataReader)))
                            _trace.AddTextLine("Конвертация данных ЗАВЕРШЕНА", True)
                            _BOSSLOGReader.Close()
                            _EDDocsCommand2.Dispose()
                        Catch ex As Exception
                            ' Records the DOCKEY of the failing row before rethrowing; the outer
                            ' catch then moves the whole local trace into _traceInfo.
                            _trace.AddTextLine("ТЕКСТ Запроса Q_GetMsgsSimpleBosslog" & _EDDocsCommand.CommandText, True)
                            _trace.AddTextLine("DOCKEY" & _EDDocReader("DOCKEY").ToString, True)
                            Throw ex
                        End Try
                    End While
                    _EDDocReader.Close()
                End Using
            End Using
        Catch ex As Exception
            _traceInfo.AddTextLine(_trace, False)
            Throw ex
        End Try
        _trace = ""
        Return _items
    End Function

    ''' <summary>
    ''' Returns nothing to the caller. It loads the matching rows into a DataTable and, when any
    ''' exist, sends them as JSON to appsWebApi.TraceErrorDirectly together with the query date.
    ''' </summary>
    Public Shared Sub GetEdMsgsList(_dbConfig As AltaCommoneDatabaseConfig, _MT As String, _IODT As Date, Optional ByRef _traceInfo As String = "")
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")
        'Создаём точку на внесение входных сообщений в базе ALTАы
        'команда 1
        Dim _AltaEDBlobID As String = GetAltaEDBlobDB(_dbConfig, _traceInfo)

        'основная команда 2
        CreateLoadMarker(_dbConfig, _traceInfo)
        _traceInfo &= vbCrLf & "Структура в поряке"
        If String.IsNullOrEmpty(_MT) Or String.IsNullOrEmpty(_IODT) Then Exit Sub
        'Получаем документы
        Dim _SQL As String = SQLRequest.Q_GetEdMsgs.Replace("[#EDBlobDB#]", _AltaEDBlobID)     'Собираем выборку из формируемой таблицы

        Using _Server = New SqlConnection(_dbConfig.ConServer)
            Dim _EDDocsCommand = BindMessageTypes(New SqlCommand(_SQL, _Server), _MT)
            _EDDocsCommand.Parameters.AddWithValue("@IODT", _IODT)
            _EDDocsCommand.CommandTimeout = 120
            _traceInfo &= vbCrLf & "ТЕКСТ Запроса" & _EDDocsCommand.CommandText
            _traceInfo &= vbCrLf & "Дата Запроса" & _IODT
            _Server.Open()
            Dim _da = New SqlDataAdapter(_EDDocsCommand)
            Dim _dt = New DataTable
            _da.Fill(_dt)

            If _dt.Rows.Count > 0 Then
                ' The "O" format writes the date in round-trip ISO 8601 form, so the logged value
                ' keeps its full precision and kind.
                appsWebApi.TraceErrorDirectly(New Exception("Данные проверки"), vbCrLf & "*********************************************************" & vbCrLf & _IODT.ToString("O") & vbCrLf & "*********************************************************" & vbCrLf & JsonConvert.SerializeObject(_dt) & vbCrLf & "*********************************************************")

            End If

        End Using
        Return
    End Sub

    ''' <summary>
    ''' Looks up messages by document guid instead of by date, and marks each result with
    ''' IsOneTimeRequest. An empty guid returns an empty list after only the blob identifier has
    ''' been resolved, and CreateLoadMarker is not called here.
    ''' </summary>
    Public Shared Function GetEdDocsListByDocid(_dbConfig As AltaCommoneDatabaseConfig, docguid As String, _MT As String, Optional ByRef _traceInfo As String = "") As List(Of EdDocsXMLResponce)
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

        'Создаём точку на внесение входных сообщений в базе ALTАы
        'команда 1
        Dim _AltaEDBlobID As String = GetAltaEDBlobDB(_dbConfig, _traceInfo)
        Dim _items = New List(Of EdDocsXMLResponce)
        If String.IsNullOrEmpty(docguid) Then Return _items

        Dim _SQL As String = SQLRequest.Q_GetMsgsSmplByDocid.Replace("[#EDBlobDB#]", _AltaEDBlobID)
        Using _Server = New SqlConnection(_dbConfig.ConServer)
            ' A second connection serves the per-row lookup while the main reader holds the first.
            Using _Server2 = New SqlConnection(_dbConfig.ConServer)
                Dim _EDDocsCommand = BindMessageTypes(New SqlCommand(_SQL, _Server), _MT)
                _EDDocsCommand.Parameters.AddWithValue("@docguid", docguid)
                _EDDocsCommand.CommandTimeout = 120

                _traceInfo &= vbCrLf & "ТЕКСТ Запроса" & _EDDocsCommand.CommandText

                _Server.Open()
                _Server2.Open()
                Dim _EDDocReader = _EDDocsCommand.ExecuteReader
                While _EDDocReader.Read
                    Dim _EDDocsCommand2 = New SqlCommand(SQLRequest.Q_GetMsgsSmplBosslog, _Server2)
                    _EDDocsCommand2.Parameters.AddWithValue("@dockey", _EDDocReader("DOCKEY"))
                    _EDDocsCommand2.CommandTimeout = 240
                    _traceInfo &= vbCrLf & "ТЕКСТ Запроса Q_GetMsgsSimpleBosslog" & _EDDocsCommand.CommandText
                    _traceInfo &= vbCrLf & "DOCKEY" & _EDDocReader("DOCKEY").ToString
                    Dim _BOSSLOGReader = _EDDocsCommand2.ExecuteReader
                    _BOSSLOGReader.Read()
                    ' As in GetEdDocsList, the main row stands in as the identity source when the
                    ' lookup returns no row.
                    Dim _DocItem = getEdDocItem(_EDDocReader, CType(IIf(_BOSSLOGReader.HasRows, _BOSSLOGReader, _EDDocReader), SqlDataReader))
                    _DocItem.IsOneTimeRequest = True
                    _items.Add(_DocItem)

                    _BOSSLOGReader.Close()
                    _EDDocsCommand2.Dispose()
                End While
                _EDDocReader.Close()
            End Using
        End Using
        Return _items
    End Function

    ''' <summary>
    ''' Binds each code of a message type list such as "( 'CMN.11043', 'CMN.11010')" as a parameter
    ''' of its own (@MT0, @MT1, ...) in place of @MT.
    ''' </summary>
    Private Shared Function BindMessageTypes(command As SqlCommand, _MT As String) As SqlCommand
        ' Worked example: "( 'CMN.11043', 'CMN.11010')" is trimmed, stripped of its brackets and
        ' split on commas. Each piece loses its spaces and quotes, leaving CMN.11043 and
        ' CMN.11010. Empty pieces from doubled commas are dropped.
        Dim codes = _MT.Trim.TrimStart("("c).TrimEnd(")"c).Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(code) code.Trim.Trim("'"c)).ToList
        ' Every occurrence of "@MT" in the text is replaced, including one inside a longer name
        ' such as @MTX. With no codes the text gets "()" and no parameters are added.
        command.CommandText = command.CommandText.Replace("@MT", "(" & String.Join(",", codes.Select(Function(code, i) "@MT" & i)) & ")")
        For i = 0 To codes.Count - 1
            command.Parameters.AddWithValue("@MT" & i, codes(i))
        Next
        Return command
    End Function

    ''' <summary>
    ''' Returns only the parsed XML of each message for the guid, with no message-type filter and no
    ''' identity lookup, so a single connection is enough.
    ''' </summary>
    Public Shared Function GetEdDocsListByDocidSimple(_dbConfig As AltaCommoneDatabaseConfig, docguid As String, Optional ByRef _traceInfo As String = "") As List(Of XmlDocument)
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

        'Создаём точку на внесение входных сообщений в базе ALTАы
        'команда 1
        Dim _AltaEDBlobID As String = GetAltaEDBlobDB(_dbConfig, _traceInfo)
        Dim _items As New List(Of XmlDocument)
        If String.IsNullOrEmpty(docguid) Then Return _items

        Dim _SQL As String = SQLRequest.Q_GetMsgsByDocidSimple.Replace("[#EDBlobDB#]", _AltaEDBlobID)
        Using _Server = New SqlConnection(_dbConfig.ConServer)
            Dim _EDDocsCommand = New SqlCommand(_SQL, _Server)
            _EDDocsCommand.Parameters.AddWithValue("@docguid", docguid)
            _EDDocsCommand.CommandTimeout = 120

            _traceInfo &= vbCrLf & "ТЕКСТ Запроса" & _EDDocsCommand.CommandText

            _Server.Open()
            Dim _EDDocReader = _EDDocsCommand.ExecuteReader
            While _EDDocReader.Read
                ' GetXMLDocument is called without a zip argument here, so it gets its default.
                _items.Add(GetXMLDocument(_EDDocReader))
            End While
            _EDDocReader.Close()
        End Using
        Return _items
    End Function

    ''' <summary>
    ''' Delegates to Support.GetAltaEDDocsByGTDNumber with the config's DataBaseID. The connection
    ''' is handed over unopened and is disposed by the Using after the call returns.
    ''' </summary>
    Public Shared Function GetEdDocsListByGTDID(_dbConfig As AltaCommoneDatabaseConfig, GTDID As String, Optional ByRef _traceInfo As String = "") As List(Of XmlDocument)
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")
        'Получаем документы
        Using _connection = New SqlConnection(_dbConfig.ConServer)
            Return Support.GetAltaEDDocsByGTDNumber(_dbConfig.DataBaseID, _connection, GTDID, _traceInfo)
        End Using
    End Function

    ''' <summary>
    ''' Maps one row to a response object: message XML, identifiers, dates, type, result and
    ''' optional REGNUM from dataReader, and user identity from dataReaderBossLog. zip is forwarded
    ''' to GetXMLDocument.
    ''' </summary>
    Public Shared Function getEdDocItem(ByRef dataReader As SqlDataReader, ByRef dataReaderBossLog As SqlDataReader, Optional zip As Integer = 0) As EdDocsXMLResponce
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

        Dim _EDMsgXML = GetXMLDocument(dataReader, zip)
        Dim _RMDateTime As DateTime = Nothing
        ' If RecModify is DBNull or cannot be parsed in the current culture, TryParse leaves
        ' DateTime.MinValue, while RecordModifyDateTimeString still keeps the raw text.
        Date.TryParse(dataReader("RecModify").ToString, _RMDateTime)

        Return New EdDocsXMLResponce With {.msg = _EDMsgXML, .docGuid = dataReader("DocGuid").ToString, .InOutDateTime = dataReader("InOutDateTime").ToString, .PreparationDateTime = dataReader("PreparationDateTime").ToString,
            .MessageType = dataReader("MessageType").ToString, .Result = dataReader("Result").ToString, .RegNumber = dataReader.GetValue("REGNUM", "").ToString, .RecordModifyDateTimeString = dataReader("RecModify").ToString, .RecordModifyDateTime = _RMDateTime,
            .UserIdentify = New EdDocsXMLResponce.UserIdentifyType With {.Host = dataReaderBossLog.GetValue("Host", "").ToString, .IP = dataReaderBossLog.GetValue("IP", "").ToString, .NameDS = dataReaderBossLog.GetValue("NameDS", "").ToString, .Nick = dataReaderBossLog.GetValue("Nick", "").ToString}}
    End Function
    ''' <summary>
    ''' Reads the orgName column of every row into a list; a DBNull orgName makes the cast throw.
    ''' </summary>
    Public Shared Function GetClientInfoXML(_dbConfig As AltaCommoneDatabaseConfig, Optional ByRef _traceInfo As String = "") As List(Of String)
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

        Dim _items As New List(Of String)
        Dim _SQL As String = SQLRequest.Q_GetClientInfo
        Using _Server = New SqlConnection(_dbConfig.ConServer)
            Dim _EDDocsCommand = New SqlCommand(_SQL, _Server)
            _traceInfo &= vbCrLf & "ТЕКСТ Запроса" & _EDDocsCommand.CommandText
            _Server.Open()
            Dim _myReader = _EDDocsCommand.ExecuteReader
            While _myReader.Read
                _items.Add(CType(_myReader("orgName"), String))
            End While
            _myReader.Close()
        End Using
        Return _items
    End Function

    ''' <summary>
    ''' Runs the caller's SQL text as given and returns the whole result set as a JSON array of row
    ''' objects. A query with no rows yields "[]".
    ''' </summary>
    Public Shared Function MakeReguest(_dbConfig As AltaCommoneDatabaseConfig, _request As String, Optional ByRef _traceInfo As String = "") As String
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

        Dim _result As String = ""
        Dim _SQL As String = _request
        Using _Server = New SqlConnection(_dbConfig.ConServer)
            Dim _EDDocsCommand = New SqlCommand(_SQL, _Server)
            _traceInfo &= vbCrLf & "ТЕКСТ Запроса" & _EDDocsCommand.CommandText
            _Server.Open()

            Dim _da = New SqlDataAdapter(_EDDocsCommand)
            Dim _dt = New DataTable
            _da.Fill(_dt)

            _result = JsonConvert.SerializeObject(_dt)
        End Using
        Return _result
    End Function

    ''' <summary>
    ''' Resolves the database identifier and stores it in the ByRef config's DataBaseID, which
    ''' GetAltaEDBlobDB and GetEdDocsListByGTDID later read.
    ''' </summary>
    Public Shared Function GetAltaDBID(ByRef _dbConfig As AltaCommoneDatabaseConfig, Optional ByRef _traceInfo As String = "") As String
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

        Dim retID = ""
        Try
            ' The database name is substituted textually for @dtbase rather than bound as a
            ' parameter.
            Dim _SQL As String = SQLRequest.Q_GetALTADBID.Replace("@dtbase", _dbConfig.ConDBName)
            Using _Server = New SqlConnection(_dbConfig.ConServer)
                Dim _EDDocsCommand = New SqlCommand(_SQL, _Server)
                _traceInfo &= vbCrLf & "ТЕКСТ Запроса" & _EDDocsCommand.CommandText
                _Server.Open()
                Dim _myReader = _EDDocsCommand.ExecuteReader
                ' When several rows come back, the last row's dbid is the one kept in both the
                ' return value and DataBaseID. With no rows the method returns "" and DataBaseID
                ' is unchanged.
                While _myReader.Read
                    _traceInfo &= vbCrLf & "Получение идентификатора "
                    retID = If(_myReader("dbid") = Nothing, "", _myReader("dbid").ToString)
                    _dbConfig.DataBaseID = retID
                    _traceInfo &= vbCrLf & "Процедура отработала"
                End While
                _myReader.Close()
            End Using
        Catch ex As Exception
            ' Any failure, including a connection error, is returned as the all-zero Guid string
            ' instead of an exception, and DataBaseID keeps its previous value.
            retID = Guid.Empty.ToString
        End Try
        Return retID
    End Function

    ''' <summary>
    ''' The returned identifier is the value substituted for [#EDBlobDB#] in the message query
    ''' templates above, and the lookup depends on DataBaseID having been set.
    ''' </summary>
    Public Shared Function GetAltaEDBlobDB(ByRef _dbConfig As AltaCommoneDatabaseConfig, Optional ByRef _traceInfo As String = "") As String
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

        Using _connection = New SqlConnection(_dbConfig.ConServer)
            Return Support.GetAltaEDBlobDB(_dbConfig.DataBaseID, _connection, _traceInfo)
        End Using
    End Function
End Class
End Namespace
