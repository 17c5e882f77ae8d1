' Writes an exit pass with its lots into the warehouse database, and reads entry records into a
' dictionary of process items keyed by pass id. SVHPostPassOUTInsert checks whether the pass
' already exists through a templated query, gets a new six-character id from SVHPostPassGetID when
' it does not, then inserts or updates the PROP_EXT row and replaces that pass's PROP_EXT1_SUB
' rows inside a transaction. The two reader routines run the same entering-info query over the
' config's date window on a connection the caller opens. For each row they either refresh an
' existing item or create one with a receiver and an entry status. All methods report progress by
' appending text to a trace string the caller passes in.
Imports WELLATRA.Client.SL.Data.Config
Imports System.Text.RegularExpressions
Imports WELLATRA.Client.SL.Services.ExchangeTypes.ExchangeMessages.AltaSVH
Imports System.Data.SqlClient
Imports WELLATRA.Client.SL.Alta.ObjectsDB
Imports WELLATRA.Client.SL.Data.ObjectsDB.SVH
Imports WELLATRA.Client.SL.API

Namespace Alta
    Partial Public Class AltaSQLConnection

        Public Shared Function SVHPostPassOUTInsert(ByVal _dbConfig As AltaSVHDatabaseConfig, ByRef _pass As ALtaPassOut, Optional ByRef traceInfo As String = "") As String

            If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

            traceInfo.AddTextLineWithTime("Добвление пропуска на выезд в базу СВХ")

            Dim WELLATRA_ReciverID As Integer = SVHContactIDByINN(_dbConfig, _pass.WELLATRA_ReciverINN, traceInfo)
            traceInfo.AddTextLineWithTime($"Контрагент для ИНН {_pass.WELLATRA_ReciverINN} - {WELLATRA_ReciverID}.")

            ' The time is stamped on the pass before any parameters are filled, so both the insert
            ' and the update branch write it.
            _pass.postdate = Now

            Using CON As New SqlConnection(_dbConfig.ConServer)
                CON.Open()

                ' The %tblname% and %id% placeholders in the shared template are replaced with
                ' PROP_EXT and id. The same template is used for other tables elsewhere.
                Dim cmd As New SqlCommand(Regex.Replace(Regex.Replace(SQLRequest.Q_AltaSVHPostPassIsNew, "%tblname%", "PROP_EXT"), "%id%", "id"), CON) With {.CommandTimeout = 240}
                cmd.FillParameters(_pass, True)
                _pass.id = CStr(cmd.ExecuteScalar())
                ' The pass counts as new only when the lookup returns no value. An existing pass
                ' keeps the id found in the database and takes the update branch below.
                Dim isnew As Boolean = _pass.id Is Nothing

                If isnew Then
                    Dim idTrace As String = ""
                    ' The id routine writes its trace into idTrace, which is never copied into
                    ' traceInfo, so only the resulting id is logged here.
                    Dim NewID As String = SVHPostPassGetID(_dbConfig, "PROP_EXT", "id", idTrace)
                    _pass.id = NewID
                    traceInfo.AddTextLine($"Новый пропуск {NewID}", True)
                End If

                ' The id is copied to a local before the lambda, so every lot receives the same
                ' value whichever branch produced it.
                Dim NewPassID As String = _pass.id

                ' Each lot's main_id is set to the pass id so the lot rows inserted below point to
                ' this pass. Each parallel call writes only its own item's field.
                _pass.WELLATRA_Partion.AsParallel.ForAll(
                Sub(x)
                    x.main_id = NewPassID
                End Sub)

                cmd = New SqlCommand("", CON) With {.CommandTimeout = 240}
                ' New passes are inserted, and existing ones are updated by matching the id
                ' column.
                If isnew Then
                    cmd.CommandText = cmd.UniversalInsertCommand(_pass, "PROP_EXT")
                Else
                    cmd.CommandText = cmd.UniversalUpdateCommand(_pass, "PROP_EXT", "id")
                End If

                traceInfo.AddTextLine("ТЕКСТ Запроса" & cmd.CommandText, True)

                cmd.FillParameters(_pass, True)
                ' The header row is written before the transaction starts, so it stays in the
                ' database even if the lot replacement below is rolled back.
                cmd.ExecuteNonQuery()

                ' The delete and the inserts run in one transaction, so a failed insert keeps the
                ' stored lots.
                cmd = New SqlCommand("BEGIN TRANSACTION", CON)
                cmd.ExecuteNonQuery()
                Try
                    cmd = New SqlCommand("", CON) With {.CommandTimeout = 240}
                    ' The filter main_id=@id takes @id from the pass, so every stored lot of this
                    ' pass is deleted before the current list is inserted. If WELLATRA_Partion is
                    ' empty, the pass ends up with no lots.
                    cmd.CommandText = cmd.UniversalDeleteCommand(_pass, "PROP_EXT1_SUB", String.Format("{0}=@id", "main_id"))
                    traceInfo.AddTextLine("ТЕКСТ Запроса" & cmd.CommandText, True)
                    cmd.FillParameters(_pass, True)
                    cmd.ExecuteNonQuery()

                    ' Lots are inserted one at a time on the same connection, each with its own
                    ' command whose parameters come from that lot.
                    For Each x In _pass.WELLATRA_Partion
                        cmd = New SqlCommand("", CON) With {.CommandTimeout = 240}
                        cmd.CommandText = cmd.UniversalInsertCommand(x, "PROP_EXT1_SUB")
                        traceInfo.AddTextLine("ТЕКСТ Запроса" & cmd.CommandText, True)
                        cmd.FillParameters(x, True)
                        cmd.ExecuteNonQuery()
                    Next
                Catch
                    ' On any failure the delete and the inserts made so far are undone, and the
                    ' original exception is rethrown to the caller.
                    cmd = New SqlCommand("ROLLBACK TRANSACTION", CON)
                    cmd.ExecuteNonQuery()
                    Throw
                End Try
                cmd = New SqlCommand("COMMIT TRANSACTION", CON)
                cmd.ExecuteNonQuery()

            End Using

            ' On success the result is an empty string. Failures reach the caller only as
            ' exceptions.
            Return ""
        End Function


        ''' <summary>
        ''' Builds the next id from the scalar returned by the templated query. For example, 41
        ''' becomes 42, "111111" &amp; "42" gives "11111142", and Right(…, 6) gives "111142". A null
        ''' scalar counts as 0 and gives "111111". Values over six digits keep only their last six,
        ''' so 1234567 becomes "234567".
        ''' </summary>
        Private Shared Function SVHPostPassGetID(ByVal _dbConfig As AltaCommoneDatabaseConfig,
                                                 ByVal tblname As String,
                                                 ByVal idname As String,
                                                 Optional ByRef _traceInfo As String = "") As String
            ' Trace text is gathered locally. It is copied into the caller's _traceInfo only in
            ' the Catch block, and on success it is cleared and discarded.
            Dim traceInfo As String = ""
            Dim _out As String = "111111"
            Try
                traceInfo.AddTextLine("Структура в поряке", True)
                Using CON As New SqlConnection(_dbConfig.ConServer)
                    CON.Open()

                    Dim _q As String = Regex.Replace(Regex.Replace(SQLRequest.Q_AltaSVHPostPassGetID, "%tblname%", tblname), "%id%", idname)
                    Dim cmd As New SqlCommand(_q, CON) With {.CommandTimeout = 240}

                    traceInfo.AddTextLine("ТЕКСТ Запроса" & cmd.CommandText, True)

                    Dim _tmpID As Integer = CInt(If(cmd.ExecuteScalar(), 0) + 1)
                    ' Str prefixes positive numbers with a space, and Trim removes it before
                    ' padding.
                    _out = Right("111111" & Trim(Str(_tmpID)), 6)

                End Using
            Catch ex As Exception
                _traceInfo.AddTextLine(traceInfo, False)
                Throw ex
            End Try
            traceInfo = ""
            Return _out

        End Function

        ''' <summary>
        ''' Fills _outData from the entering-info rows whose dates fall in the LastCheckDate to
        ''' LastCheckDateTo window. The connection must already be open and is left open for the
        ''' caller.
        ''' </summary>
        Private Shared Sub SVHFindContactData(ByRef _outData As Dictionary(Of String, wellaTraWebService.SVHProcessItem),
                                              ByRef connection As SqlClient.SqlConnection,
                                              ByRef _dbConfig As AltaSVHDatabaseConfig,
                                              ByRef _traceInfo As String)
            Dim cmdGetEnteringInfo As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHGetEnteringInfo, connection)
            cmdGetEnteringInfo.Parameters.AddWithValue("@pd", _dbConfig.LastCheckDate)
            cmdGetEnteringInfo.Parameters.AddWithValue("@lcd", _dbConfig.LastCheckDateTo)
            cmdGetEnteringInfo.CommandTimeout = 120
            _traceInfo &= vbNewLine & "Q_AltaSVHGetEnteringInfo"
            _traceInfo &= vbNewLine & "Дата Запроса" & _dbConfig.LastCheckDate
            _traceInfo &= vbNewLine & "Дата Запроса по" & _dbConfig.LastCheckDateTo
            Dim EnteringReader As SqlClient.SqlDataReader = cmdGetEnteringInfo.ExecuteReader()
            _traceInfo &= vbNewLine & "Чтение данных охраны"
            While EnteringReader.Read()
                Dim currentItem As wellaTraWebService.SVHProcessItem
                ' Rows are keyed by the id column as text. If an item already exists, only its
                ' pass fields are refreshed, and no receiver or status is added, so repeated ids
                ' do not duplicate either list.
                If _outData.ContainsKey(CStr(EnteringReader("id"))) Then
                    currentItem = _outData.Item(CStr(EnteringReader("id")))

                    currentItem.PassID = CInt(If(EnteringReader("id"), 0))

                    currentItem.PassPrintID = GetValueOrDefault(EnteringReader("nid"), "")

                    ' The part of dateen before its first "T" is joined to timeen (default
                    ' "00:00") and parsed as dd.MM.yyyyTHH:mm in the invariant culture. Any other
                    ' layout makes ParseExact throw, which stops the whole read.
                    currentItem.EntranceDate = DateTime.ParseExact(CStr(EnteringReader("dateen")).Split("T"c)(0) & "T" & GetValueOrDefault(EnteringReader("timeen"), "00:00"), "dd.MM.yyyyTHH:mm", System.Globalization.CultureInfo.InvariantCulture)

                    currentItem.CarNumber = GetValueOrDefault(EnteringReader("ncar"), "")
                    currentItem.TIR = GetValueOrDefault(EnteringReader("ntir"), "")
                    currentItem.Transporter = GetValueOrDefault(EnteringReader("new1"), "")
                    currentItem.Сorrect = GetValueOrDefault(EnteringReader("posted"), "")
                    currentItem.CorrectDate = GetValueOrDefault(EnteringReader("postdate"), "")
                Else
                    ' All three lists are created here, so code that reads the item can add to
                    ' them without null checks.
                    currentItem = New wellaTraWebService.SVHProcessItem With {
                        .Recivers = New List(Of wellaTraWebService.SVHProcessItem.ReciverItem),
                        .Status = New List(Of wellaTraWebService.SVHProcessItem.StatusItem),
                        .StorageInfo = New List(Of wellaTraWebService.SVHProcessItem.StorageInfoItem)
                        }
                    _outData.Add(CStr(EnteringReader("id")), currentItem)

                    Dim currentReciver As wellaTraWebService.SVHProcessItem.ReciverItem = New wellaTraWebService.SVHProcessItem.ReciverItem
                    currentReciver.INN = GetValueOrDefault(EnteringReader("inn"), "")
                    currentReciver.Email = GetValueOrDefault(EnteringReader("email"), "")
                    currentReciver.Name = GetValueOrDefault(EnteringReader("name"), "")
                    currentReciver.AgreementID = GetValueOrDefault(EnteringReader("ndog"), "")
                    currentReciver.CorrectDate = GetValueOrDefault(EnteringReader("postdate"), "")

                    ' Date falls back to Date.MinValue when postdate is null, while the string
                    ' fields fall back to empty text.
                    currentItem.Date = GetValueOrDefault(EnteringReader("postdate"), Date.MinValue)
                    currentItem.PassID = CInt(If(EnteringReader("id"), 0))

                    currentItem.PassPrintID = GetValueOrDefault(EnteringReader("nid"), "")

                    currentItem.EntranceDate = DateTime.ParseExact(CStr(EnteringReader("dateen")).Split("T"c)(0) & "T" & GetValueOrDefault(EnteringReader("timeen"), "00:00"), "dd.MM.yyyyTHH:mm", System.Globalization.CultureInfo.InvariantCulture)

                    currentItem.CarNumber = GetValueOrDefault(EnteringReader("ncar"), "")
                    currentItem.TIR = GetValueOrDefault(EnteringReader("ntir"), "")
                    currentItem.Transporter = GetValueOrDefault(EnteringReader("new1"), "")
                    currentItem.Сorrect = GetValueOrDefault(EnteringReader("posted"), "")
                    currentItem.CorrectDate = GetValueOrDefault(EnteringReader("postdate"), "")
                    currentItem.Recivers.Add(currentReciver)
                    ' A new item starts with exactly one entry status, dated at the parsed
                    ' entrance time.
                    currentItem.Status.Add(New wellaTraWebService.SVHProcessItem.StatusItem With {
                                      .Status = wellaTraWebService.Enum_SVH_ProcessStatus.Въезд,
                                      .Date = currentItem.EntranceDate
                                      })
                End If
            End While
            ' The reader is closed so the caller's open connection can run further commands, since
            ' a connection allows only one open reader at a time.
            EnteringReader.Close()
        End Sub


        ''' <summary>
        ''' Runs the same query over the same date window with the same per-row mapping as
        ''' SVHFindContactData, adding to or refreshing items in the caller's dictionary.
        ''' </summary>
        Private Shared Sub SVHFindEneringData(ByRef _outData As Dictionary(Of String, wellaTraWebService.SVHProcessItem),
                                              ByRef connection As SqlClient.SqlConnection,
                                              ByRef _dbConfig As AltaSVHDatabaseConfig,
                                              ByRef _traceInfo As String)
            Dim cmdGetEnteringInfo As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHGetEnteringInfo, connection)
            cmdGetEnteringInfo.Parameters.AddWithValue("@pd", _dbConfig.LastCheckDate)
            cmdGetEnteringInfo.Parameters.AddWithValue("@lcd", _dbConfig.LastCheckDateTo)
            cmdGetEnteringInfo.CommandTimeout = 120
            _traceInfo &= vbNewLine & "Q_AltaSVHGetEnteringInfo"
            _traceInfo &= vbNewLine & "Дата Запроса" & _dbConfig.LastCheckDate
            _traceInfo &= vbNewLine & "Дата Запроса по" & _dbConfig.LastCheckDateTo
            Dim EnteringReader As SqlClient.SqlDataReader = cmdGetEnteringInfo.ExecuteReader()
            _traceInfo &= vbNewLine & "Чтение данных охраны"
            While EnteringReader.Read()
                Dim currentItem As wellaTraWebService.SVHProcessItem
                ' An existing item only has its pass fields overwritten, so its receivers and
                ' statuses stay as they were.
                If _outData.ContainsKey(CStr(EnteringReader("id"))) Then
                    currentItem = _outData.Item(CStr(EnteringReader("id")))

                    currentItem.PassID = CInt(If(EnteringReader("id"), 0))

                    currentItem.PassPrintID = GetValueOrDefault(EnteringReader("nid"), "")

                    ' Entrance time is built from the date part of dateen plus timeen and must
                    ' match dd.MM.yyyyTHH:mm, or the read throws.
                    currentItem.EntranceDate = DateTime.ParseExact(CStr(EnteringReader("dateen")).Split("T"c)(0) & "T" & GetValueOrDefault(EnteringReader("timeen"), "00:00"), "dd.MM.yyyyTHH:mm", System.Globalization.CultureInfo.InvariantCulture)

                    currentItem.CarNumber = GetValueOrDefault(EnteringReader("ncar"), "")
                    currentItem.TIR = GetValueOrDefault(EnteringReader("ntir"), "")
                    currentItem.Transporter = GetValueOrDefault(EnteringReader("new1"), "")
                    currentItem.Сorrect = GetValueOrDefault(EnteringReader("posted"), "")
                    currentItem.CorrectDate = GetValueOrDefault(EnteringReader("postdate"), "")
                Else
                    currentItem = New wellaTraWebService.SVHProcessItem With {
                        .Recivers = New List(Of wellaTraWebService.SVHProcessItem.ReciverItem),
                        .Status = New List(Of wellaTraWebService.SVHProcessItem.StatusItem),
                        .StorageInfo = New List(Of wellaTraWebService.SVHProcessItem.StorageInfoItem)
                        }
                    ' New items are registered under the text form of id before their fields are
                    ' filled.
                    _outData.Add(CStr(EnteringReader("id")), currentItem)

                    Dim currentReciver As wellaTraWebService.SVHProcessItem.ReciverItem = New wellaTraWebService.SVHProcessItem.ReciverItem
                    currentReciver.INN = GetValueOrDefault(EnteringReader("inn"), "")
                    currentReciver.Email = GetValueOrDefault(EnteringReader("email"), "")
                    currentReciver.Name = GetValueOrDefault(EnteringReader("name"), "")
                    currentReciver.AgreementID = GetValueOrDefault(EnteringReader("ndog"), "")
                    currentReciver.CorrectDate = GetValueOrDefault(EnteringReader("postdate"), "")

                    currentItem.Date = GetValueOrDefault(EnteringReader("postdate"), Date.MinValue)
                    currentItem.PassID = CInt(If(EnteringReader("id"), 0))

                    currentItem.PassPrintID = GetValueOrDefault(EnteringReader("nid"), "")

                    currentItem.EntranceDate = DateTime.ParseExact(CStr(EnteringReader("dateen")).Split("T"c)(0) & "T" & GetValueOrDefault(EnteringReader("timeen"), "00:00"), "dd.MM.yyyyTHH:mm", System.Globalization.CultureInfo.InvariantCulture)

                    currentItem.CarNumber = GetValueOrDefault(EnteringReader("ncar"), "")
                    currentItem.TIR = GetValueOrDefault(EnteringReader("ntir"), "")
                    currentItem.Transporter = GetValueOrDefault(EnteringReader("new1"), "")
                    currentItem.Сorrect = GetValueOrDefault(EnteringReader("posted"), "")
                    currentItem.CorrectDate = GetValueOrDefault(EnteringReader("postdate"), "")
                    currentItem.Recivers.Add(currentReciver)
                    ' Only newly created items get the entry status, dated at EntranceDate.
                    currentItem.Status.Add(New wellaTraWebService.SVHProcessItem.StatusItem With {
                                      .Status = wellaTraWebService.Enum_SVH_ProcessStatus.Въезд,
                                      .Date = currentItem.EntranceDate
                                      })
                End If
            End While
            ' Closing the reader frees the shared connection for the caller's next command.
            EnteringReader.Close()
        End Sub

    End Class

End Namespace
