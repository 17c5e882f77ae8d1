' Reads warehouse-process data, declarations and contacts from an Alta SQL Server database, and
' writes contacts, passes and goods registrations back into it. On the read side, SVHSendDataAlta
' fills a string-keyed dictionary of process items through a fixed sequence of SVHFind* calls over
' one open connection. After each stage it emits a clone of an item for every dated event, as a
' DictionaryEntry keyed by that event's date. On the write side, the counterparty is resolved by
' INN through the two private lookup helpers, new ids come from SVHPostPassGetID when no row
' exists, and commands get their parameters from FillParameters on the object being stored. Each
' public method throws unless LibSecurity.IS is true, and appends progress text to the ByRef trace
' string.
Option Strict Off
Imports System.Data.SqlClient
Imports System.Text
Imports Newtonsoft

Imports WELLATRA.Client.SL.My
Imports WELLATRA.Client.SL.Data.Config
Imports WELLATRA.Client.SL.API
Imports System.Management
Imports WELLATRA.Client.SL.Services.ExchangeTypes.ExchangeMessages
Imports WELLATRA.Client.SL.Services.ExchangeTypes.ExchangeMessages.AltaSVH

Namespace Alta

    Partial Public Class AltaSQLConnection

#Region "SVH"

        ''' <summary>
        ''' Returns one entry per event (entering, receiver, storage, exit, freight claim, storage
        ''' exit), keyed by the event date and grouped by stage rather than sorted by date.
        ''' </summary>
        Public Shared Function SVHSendDataAlta(_dbConfig As AltaSVHDatabaseConfig, Optional ByRef _traceInfo As String = "") As List(Of DictionaryEntry)
            If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

            _traceInfo &= ControlChars.CrLf & "Получение данных по СВХ"

            Dim SVHData As New Dictionary(Of String, wellaTraWebService.SVHProcessItem)
            Dim _listSend As New List(Of DictionaryEntry)

            ' A LastCheckDate of Date.MinValue returns the empty list before any connection is
            ' opened.
            If _dbConfig.LastCheckDate = Date.MinValue Then Return _listSend

            _traceInfo &= ControlChars.CrLf & "Соединение с сервером"

            Using con As New SqlClient.SqlConnection(_dbConfig.ConServer)
                con.Open()

                'Чтение начальных данных 
                SVHFindEneringData(SVHData, con, _dbConfig, _traceInfo)

                'Заполняем диспетчерскую информацию 
                For Each item As KeyValuePair(Of String, wellaTraWebService.SVHProcessItem) In SVHData
                    ' Each item read by SVHFindEneringData is added once, dated by its own Date,
                    ' before the dispatcher stages below are run on the dictionary.
                    _listSend.Add(New DictionaryEntry(item.Value.Date, item.Value))
                Next
                ' These three dispatcher and pre-consignment calls run before the receiver loop,
                ' so anything they add to the items is present when Recivers is read.
                SVHFindDispetcherData(SVHData, con, _dbConfig, _traceInfo)
                SVHFindDispetcherInfoByNullPassIDData(SVHData, con, _dbConfig, _traceInfo)
                SVHFindPreConsigmentByPassIDData(SVHData, con, _dbConfig, _traceInfo)

                For Each Pass As KeyValuePair(Of String, wellaTraWebService.SVHProcessItem) In SVHData
                    For Each Recivers As wellaTraWebService.SVHProcessItem.ReciverItem In Pass.Value.Recivers
                        ' Receivers with PassID 0 produce no entry. Each accepted receiver gets a
                        ' JSON clone, so setting Date does not touch the shared dictionary item or
                        ' other entries.
                        If Recivers.PassID <> 0 Then
                            Dim LocalSVHItem As wellaTraWebService.SVHProcessItem = Pass.Value.CloneJson
                            ' The item Date is capped at LastCheckDateTo, but the entry key keeps
                            ' the uncapped CorrectDate. If CorrectDate is one day past
                            ' LastCheckDateTo, the item carries LastCheckDateTo while the key is
                            ' the later day.
                            LocalSVHItem.Date = If(CDate(Recivers.CorrectDate) > _dbConfig.LastCheckDateTo, _dbConfig.LastCheckDateTo, CDate(Recivers.CorrectDate))
                            _listSend.Add(New DictionaryEntry(CDate(Recivers.CorrectDate), LocalSVHItem))
                        End If
                    Next
                Next


                ' Storage entries are emitted one per StorageInfo element, and their Date is not
                ' capped, unlike the receiver and storage-exit stages.
                SVHFindStorageData(SVHData, con, _dbConfig, _traceInfo)
                For Each SVHPass As KeyValuePair(Of String, wellaTraWebService.SVHProcessItem) In SVHData
                    For Each StorageItem As wellaTraWebService.SVHProcessItem.StorageInfoItem In SVHPass.Value.StorageInfo
                        Dim LocalSVHItem As wellaTraWebService.SVHProcessItem = SVHPass.Value.CloneJson
                        LocalSVHItem.Date = CDate(StorageItem.CorrectDate)
                        _listSend.Add(New DictionaryEntry(CDate(StorageItem.CorrectDate), LocalSVHItem))
                    Next
                Next

                ' Exit data is merged in before the exit loop reads ExitDate and
                ' ExitCorrectionDate.
                SVHFindExitData(SVHData, con, _dbConfig, _traceInfo)

                For Each SVHPass As KeyValuePair(Of String, wellaTraWebService.SVHProcessItem) In SVHData
                    ' Only items with an exit produce an entry. An ExitDate still at Date.MinValue
                    ' means none was found, and both the key and the Date then come from
                    ' ExitCorrectionDate, not ExitDate.
                    If SVHPass.Value.ExitDate <> Date.MinValue Then
                        Dim LocalSVHItem As wellaTraWebService.SVHProcessItem = SVHPass.Value.CloneJson
                        LocalSVHItem.Date = SVHPass.Value.ExitCorrectionDate
                        _listSend.Add(New DictionaryEntry(SVHPass.Value.ExitCorrectionDate, LocalSVHItem))
                    End If
                Next


                ' Freight claim entries are emitted one per FreightClaimInfo element, each dated
                ' by its CorrectDate.
                SVHFindFreightClaimData(SVHData, con, _dbConfig, _traceInfo)
                For Each SVHPass As KeyValuePair(Of String, wellaTraWebService.SVHProcessItem) In SVHData
                    For Each FClaimItem As wellaTraWebService.SVHProcessItem.FreightClaimItem In SVHPass.Value.FreightClaimInfo
                        Dim LocalSVHItem As wellaTraWebService.SVHProcessItem = SVHPass.Value.CloneJson
                        LocalSVHItem.Date = CDate(FClaimItem.CorrectDate)
                        _listSend.Add(New DictionaryEntry(CDate(FClaimItem.CorrectDate), LocalSVHItem))
                    Next
                Next

                ' Storage-exit entries use the same capping as the receiver stage: Date is limited
                ' to LastCheckDateTo while the key keeps CorrectDate.
                SVHFindStorageExitData(SVHData, con, _dbConfig, _traceInfo)

                For Each SVHPass As KeyValuePair(Of String, wellaTraWebService.SVHProcessItem) In SVHData
                    For Each SVHStorageItem As wellaTraWebService.SVHProcessItem.StorageExitInfoItem In SVHPass.Value.StorageExitInfo
                        Dim LocalSVHItem As wellaTraWebService.SVHProcessItem = SVHPass.Value.CloneJson
                        LocalSVHItem.Date = If(CDate(SVHStorageItem.CorrectDate) > _dbConfig.LastCheckDateTo, _dbConfig.LastCheckDateTo, CDate(SVHStorageItem.CorrectDate))
                        _listSend.Add(New DictionaryEntry(CDate(SVHStorageItem.CorrectDate), LocalSVHItem))
                    Next
                Next

            End Using
            ' The connection is closed by the Using block before the list is returned.
            _traceInfo &= ControlChars.CrLf & "Подготовлены к отправке"
            Return _listSend
        End Function


        ''' <summary>
        ''' Wraps each declaration message returned by SVHGetEdMsgsGTD in an entry keyed by
        ''' RecordModifyDateTime. No connection is opened here, so an empty result gives an empty
        ''' list.
        ''' </summary>
        Public Shared Function SVHSendDataALtaGTDs(_dbConfig As AltaSVHDatabaseConfig, Optional ByRef _traceInfo As String = "") As List(Of DictionaryEntry)
            Dim _listSend As New List(Of DictionaryEntry)

            If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

            _traceInfo &= ControlChars.CrLf & "Получение данных деклараций из базы СВХ"
            For Each eddoc As EdDocsXMLResponce In SVHGetEdMsgsGTD(_dbConfig, _traceInfo)
                _listSend.Add(New DictionaryEntry(eddoc.RecordModifyDateTime, eddoc))
            Next

            Return _listSend
        End Function


        ''' <summary>
        ''' Returns a serialized MessageBaseListData whose msgType is this method's name. Each data
        ''' element is a serialized inn/name pair for contacts selected by the filter date.
        ''' </summary>
        Public Shared Function SVHSendDataAltaContatcts(_dbConfig As AltaSVHDatabaseConfig, Optional ByRef _traceInfo As String = "", Optional _filterData As Date? = Nothing) As String
            If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")


            ' Without an explicit filter date, the last check date from the configuration is used
            ' as @filterdate.
            If Not _filterData.HasValue Then _filterData = _dbConfig.LastCheckDate

            _traceInfo &= ControlChars.CrLf & "Получение данных по контактам"

            Dim responcedata As New Services.ExchangeTypes.ExchangeMessages.MessageBaseListData With {.msgType = NameOf(SVHSendDataAltaContatcts)}

            Using con As New SqlClient.SqlConnection(_dbConfig.ConServer)
                _traceInfo &= ControlChars.CrLf & "Структура в поряке"

                Dim cmd_SVHGetContactData As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHGetContactData, con)

                Try
                    cmd_SVHGetContactData.Parameters.AddWithValue("@filterdate", _filterData)
                    cmd_SVHGetContactData.CommandTimeout = 120

                    _traceInfo &= ControlChars.CrLf & "ТЕКСТ Запроса" & cmd_SVHGetContactData.CommandText
                    _traceInfo &= ControlChars.CrLf & "Дата Запроса" & _filterData.Value


                    ' The connection is opened here, after parameters and trace text are set, and
                    ' only if it is not already open.
                    If con.State <> ConnectionState.Open Then con.Open()
                    Dim cmd_SVHGetContactDataReader As SqlClient.SqlDataReader = cmd_SVHGetContactData.ExecuteReader

                    While cmd_SVHGetContactDataReader.Read()
                        Dim inn As String = cmd_SVHGetContactDataReader.GetString(cmd_SVHGetContactDataReader.GetOrdinal("inn"))
                        ' Only INN values of 10 or 12 characters are kept; others are skipped
                        ' without error, so a 9-character value never reaches the output.
                        If inn IsNot Nothing AndAlso (inn.Length = 12 OrElse inn.Length = 10) Then
                            responcedata.data.Add(New With {.inn = inn, .name = cmd_SVHGetContactDataReader.GetString(cmd_SVHGetContactDataReader.GetOrdinal("name"))}.Serilize)
                        End If
                    End While
                    cmd_SVHGetContactDataReader.Close()

                    ' Returning from inside the Try still closes the connection through the
                    ' enclosing Using.
                    Return responcedata.Serilize

                Catch ex As Exception
                    ' The command text is added to the trace on failure, so the caller's trace
                    ' shows which query failed before the exception is rethrown.
                    _traceInfo &= ControlChars.CrLf & "ТЕКСТ Запроса" & cmd_SVHGetContactData.CommandText
                    Throw ex
                End Try

            End Using

        End Function


        ''' <summary>
        ''' Returns 0 for a null or empty INN without touching the database. Trace text is gathered
        ''' in a local string and copied into the caller's trace only when the query fails.
        ''' </summary>
        Private Shared Function SVHContactIDByINN(_dbConfig As AltaCommoneDatabaseConfig, inn As String, Optional ByRef _traceInfo As String = "") As Integer
            Dim _testInfo As String = ""

            If String.IsNullOrEmpty(inn) Then Return 0

            Try
                _testInfo.AddTextLineWithTime("Структура в поряке")

                Using con As New SqlClient.SqlConnection(_dbConfig.ConServer)
                    con.Open()
                    Dim cmd_SVHGetContactID As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHGetContactIDByINN, con)
                    cmd_SVHGetContactID.CommandTimeout = 240
                    ' The trimmed INN is sent with a trailing % wildcard, so the query receives a
                    ' prefix pattern rather than the exact value.
                    cmd_SVHGetContactID.Parameters.AddWithValue("@inn", Trim(inn) & "%")
                    _testInfo.AddTextLineWithTime("ТЕКСТ Запроса" & cmd_SVHGetContactID.CommandText)

                    ' The scalar result becomes the Integer return value; callers treat 0 as "no
                    ' contact found".
                    Return cmd_SVHGetContactID.ExecuteScalar
                End Using

            Catch ex As Exception
                _traceInfo.AddTextLine(_testInfo, False)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Looks up a contact name by id with the same local-trace pattern as SVHContactIDByINN:
        ''' trace text reaches the caller only on failure.
        ''' </summary>
        Private Shared Function SVHContactNameByid(_dbConfig As AltaCommoneDatabaseConfig, id As String, Optional ByRef _traceInfo As String = "") As String
            Dim _testInfo As String = ""

            Try
                _testInfo.AddTextLineWithTime("Структура в поряке")

                Using con As New SqlClient.SqlConnection(_dbConfig.ConServer)
                    con.Open()
                    Dim cmd_SVHGetContactID As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHGetContactNameByID, con)
                    cmd_SVHGetContactID.CommandTimeout = 240
                    cmd_SVHGetContactID.Parameters.AddWithValue("@id", (Trim(id)))
                    _testInfo.AddTextLineWithTime("ТЕКСТ Запроса" & cmd_SVHGetContactID.CommandText)

                    Return cmd_SVHGetContactID.ExecuteScalar
                End Using

            Catch ex As Exception
                _traceInfo.AddTextLine(_testInfo, False)
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Upserts a contact. The INN lookup decides between insert and update, and the contact id
        ''' is written back into the ByRef argument, so the caller sees the stored id. Returns an
        ''' empty string on success.
        ''' </summary>
        Public Shared Function SVHPostContactInsert(_dbConfig As AltaSVHDatabaseConfig, ByRef _pass As AltaContact, Optional ByRef traceInfo As String = "") As String
            If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")
            traceInfo.AddTextLineWithTime("Добвление контакта в базу СВХ")

            _pass.contact = SVHContactIDByINN(_dbConfig, _pass.inn, traceInfo)

            ' A lookup result of 0 means no existing row, so a new id is taken from
            ' SVHPostPassGetID for the contact table.
            Dim isNew As Boolean = _pass.contact = 0

            If isNew Then
                Dim newId As String = SVHPostPassGetID(_dbConfig, "contact", NameOf(AltaContact.contact))
                _pass.contact = newId
                traceInfo.AddTextLine(String.Format("Новый контакт {0}", newId))
            End If

            Using con As New SqlClient.SqlConnection(_dbConfig.ConServer)
                con.Open()

                Dim cmdPost As New SqlClient.SqlCommand("", con) With {.CommandTimeout = 240}

                ' The insert and update statements are built from the object's own properties. The
                ' update is keyed on the contact column, so the id set above must be in place
                ' before this line runs.
                cmdPost.CommandText = If(isNew, cmdPost.UniversalInsertCommand(_pass, "contact"), cmdPost.UniversalUpdateCommand(_pass, "contact", NameOf(AltaContact.contact)))

                traceInfo.AddTextLine("ТЕКСТ Запроса" & cmdPost.CommandText)

                cmdPost.FillParameters(_pass)

                cmdPost.ExecuteNonQuery()
                cmdPost.Dispose()
            End Using

            Return ""
        End Function

        ''' <summary>
        ''' Stores a pass: it resolves the receiver contact, finds or allocates the pass id, writes
        ''' the pass row, then replaces its partitions. The pass object is updated in place with
        ''' contact, rec, postdate and id.
        ''' </summary>
        Public Shared Function SVHPostPassInsert(_dbConfig As AltaSVHDatabaseConfig, ByRef _pass As AltaPass, Optional ByRef traceInfo As String = "") As String

            If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")
            traceInfo.AddTextLineWithTime("Добвление пропуска в базу СВХ")

            Dim contactIntegralId As Integer = SVHContactIDByINN(_dbConfig, _pass.WELLATRA_ReciverINN, traceInfo)
            traceInfo.AddTextLineWithTime(String.Format("Контрагент для ИНН {0} - {1}.", _pass.WELLATRA_ReciverINN, contactIntegralId))

            _pass.contact = contactIntegralId
            ' The receiver name is replaced by the stored contact name only when a contact was
            ' found; otherwise the name supplied with the pass is kept.
            _pass.rec = If(_pass.contact = 0, _pass.rec, SVHContactNameByid(_dbConfig, _pass.contact, traceInfo))
            _pass.postdate = Now

            Using con As New SqlClient.SqlConnection(_dbConfig.ConServer)
                con.Open()
                Dim cmdRead As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHPostPassIsNew, con) With {.CommandTimeout = 240}
                cmdRead.FillParameters(_pass, True)
                ' The existence query returns Nothing when no matching pass exists, which marks
                ' the pass as new and triggers id allocation from prop_ent.
                _pass.id = cmdRead.ExecuteScalar

                Dim isNew As Boolean = _pass.id Is Nothing

                If (isNew) Then
                    Dim newId As String = SVHPostPassGetID(_dbConfig, "prop_ent", NameOf(AltaPass.id))
                    _pass.id = newId
                    traceInfo.AddTextLine(String.Format("Новый пропуск {0}", newId))
                End If


                ' The id is copied to a local because a ByRef parameter cannot be captured inside
                ' a lambda in Visual Basic.
                Dim idOLd As String = _pass.id

                ' Every partition gets the pass id as main_id before the partition inserts, which
                ' link each partition row to its pass.
                _pass.WELLATRA_Partion.AsParallel.ForAll(Sub(Partion As AltaPass.Partion)
                                                        Partion.main_id = idOLd
                                                    End Sub)

                Dim cmdPost As New SqlClient.SqlCommand(If(isNew, SQLRequest.Q_AltaSVHPostPassInsert, SQLRequest.Q_AltaSVHPostPassUpdate), con) With {.CommandTimeout = 240}

                traceInfo.AddTextLine("ТЕКСТ Запроса" & cmdPost.CommandText)

                cmdPost.FillParameters(_pass, True)

                ' The pass row is written before the transaction starts, so a rollback below
                ' undoes only the partition clear and inserts, not the pass insert or update.
                cmdPost.ExecuteNonQuery()

                ' The clear and the inserts run in one transaction, so a failed insert keeps the
                ' stored partitions.
                cmdPost = New SqlClient.SqlCommand("BEGIN TRANSACTION", con)
                cmdPost.ExecuteNonQuery()
                Try
                    cmdPost = New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHPostPassPartionClear, con) With {.CommandTimeout = 240}

                    traceInfo.AddTextLine("ТЕКСТ Запроса" & cmdPost.CommandText)

                    cmdPost.FillParameters(_pass)

                    cmdPost.ExecuteNonQuery()

                    ' One insert per partition. An empty partition list leaves the pass with no
                    ' partitions once the clear has committed.
                    For Each Partion As AltaPass.Partion In _pass.WELLATRA_Partion
                        cmdPost = New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHPostPassPartionInsert, con) With {.CommandTimeout = 240}

                        traceInfo.AddTextLine("ТЕКСТ Запроса" & cmdPost.CommandText)

                        cmdPost.FillParameters(Partion)

                        cmdPost.ExecuteNonQuery()
                    Next
                Catch
                    cmdPost = New SqlClient.SqlCommand("ROLLBACK TRANSACTION", con)
                    cmdPost.ExecuteNonQuery()
                    Throw
                End Try
                cmdPost = New SqlClient.SqlCommand("COMMIT TRANSACTION", con)
                cmdPost.ExecuteNonQuery()

            End Using

            Return ""
        End Function

        ''' <summary>
        ''' Adds a goods registration to an existing pass. It numbers partitions and goods, resolves
        ''' the receiver contact, checks that the pass exists and that the registration is not
        ''' already stored, then writes everything in one transaction.
        ''' </summary>
        Public Shared Function SVHPostPassRegistrationInsert(_dbConfig As AltaSVHDatabaseConfig, ByRef _pass As AltaPassRegistration, Optional ByRef traceInfo As String = "") As String

            If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")
            traceInfo.AddTextLineWithTime("Добвление пропуска в базу СВХ")


            ' A new reg_main id is taken before any check, so it is consumed even when the pass is
            ' missing or the registration already exists.
            Dim regmain As String = SVHPostPassGetID(_dbConfig, "reg_main", NameOf(AltaPassRegistration.id))
            Dim partionId As Integer = 0
            Dim goodid As Integer = 0

            _pass.id = regmain

            ' Partitions are numbered from 0 in list order, and each gets the registration id as
            ' main_id.
            _pass.WELLATRA_Partion.ForEach(Sub(Partion As AltaPassRegistration.Partion)
                                                    Partion.main_id = regmain
                                                    Partion.id_int = partionId
                                                    partionId += 1
                                                End Sub)

            ' Goods are numbered in one sequence across all partitions, without restarting per
            ' partition. Partitions holding 2 and 3 goods give goods 0 and 1, then 2, 3 and 4.
            _pass.WELLATRA_Partion.ForEach(Sub(Partion As AltaPassRegistration.Partion)
                                          Partion.WELLATRA_Goods.ForEach(
                                                  Sub(Good As AltaPassRegistration.Good)
                                                      Good.id_int = goodid
                                                      Good.main_id = regmain
                                                      goodid += 1
                                                  End Sub)
                                      End Sub)

            _pass.contact = SVHContactIDByINN(_dbConfig, _pass.WELLATRA_ReciverINN, traceInfo)
            _pass.rec = If(_pass.contact = 0, _pass.rec, SVHContactNameByid(_dbConfig, _pass.contact, traceInfo))

            Using con As New SqlClient.SqlConnection(_dbConfig.ConServer)
                con.Open()

                Dim cmdRead As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHPostPassIsNew, con) With {.CommandTimeout = 240}

                ' The pass number is checked with the pass existence query, and the scalar result
                ' replaces propusk. A missing pass raises an exception before anything is written.
                cmdRead.Parameters.AddWithValue("@id", _pass.propusk)

                _pass.propusk = cmdRead.ExecuteScalar

                If _pass.propusk Is Nothing Then

                    Throw New Exception("Номер пропуска, к которому нужно сделать регистрацию товара, не найден в базе данных")

                Else
                    traceInfo.AddTextLineWithTime("Пропуск найден")
                End If

                ' The second query checks whether this registration is already stored; its
                ' parameters come from the registration object.
                cmdRead = New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHPostPassRegisterIsNew, con) With {.CommandTimeout = 240}

                cmdRead.FillParameters(_pass)

                Dim isNew As Object = cmdRead.ExecuteScalar = Nothing

                If Not isNew Then
                    traceInfo.AddTextLineWithTime(String.Format("Регистрация уже добавлена {0}", _pass.propusk))
                    ' An existing registration is reported by a returned string starting with
                    ' "NF:" rather than by an exception, and nothing is written.
                    Return "NF:Регистрация уже добавлена"
                End If

                Dim cmdPost As SqlClient.SqlCommand

                If isNew Then
                    ' The registration, its partitions and goods are written in one transaction, so a
                    ' failed insert leaves no part of it behind.
                    cmdPost = New SqlClient.SqlCommand("BEGIN TRANSACTION", con)
                    cmdPost.ExecuteNonQuery()
                    Try

                        cmdPost = New SqlClient.SqlCommand(If(isNew, SQLRequest.Q_AltaSVHPostPassRegisterInsert, SQLRequest.Q_AltaSVHPostPassUpdate), con) With {.CommandTimeout = 240}


                        traceInfo.AddTextLine("ТЕКСТ Запроса" & cmdPost.CommandText)

                        cmdPost.FillParameters(_pass)

                        cmdPost.ExecuteNonQuery()

                        ' Each partition row is written before its goods, so every good follows
                        ' the partition it belongs to.
                        For Each Partion As AltaPassRegistration.Partion In _pass.WELLATRA_Partion
                            cmdPost = New SqlClient.SqlCommand(If(isNew, SQLRequest.Q_AltaSVHPostPassRegisterPartionInsert, SQLRequest.Q_AltaSVHPostPassUpdate), con) With {.CommandTimeout = 240}

                            traceInfo.AddTextLine("ТЕКСТ Запроса" & cmdPost.CommandText)

                            cmdPost.FillParameters(Partion)

                            cmdPost.ExecuteNonQuery()
                            For Each Good As AltaPassRegistration.Good In Partion.WELLATRA_Goods

                                cmdPost = New SqlClient.SqlCommand(If(isNew, SQLRequest.Q_AltaSVHPostPassRegisterGoodInsert, SQLRequest.Q_AltaSVHPostPassUpdate), con) With {.CommandTimeout = 240}

                                traceInfo.AddTextLine("ТЕКСТ Запроса" & cmdPost.CommandText)

                                cmdPost.FillParameters(Good)

                                cmdPost.ExecuteNonQuery()
                            Next
                        Next
                    Catch
                        cmdPost = New SqlClient.SqlCommand("ROLLBACK TRANSACTION", con)
                        cmdPost.ExecuteNonQuery()
                        Throw
                    End Try
                    cmdPost = New SqlClient.SqlCommand("COMMIT TRANSACTION", con)
                    cmdPost.ExecuteNonQuery()
                End If

            End Using
            ' An empty string means the registration was stored.
            Return ""
        End Function

#End Region


    End Class

End Namespace
