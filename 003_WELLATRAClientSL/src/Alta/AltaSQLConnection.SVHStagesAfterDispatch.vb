' Fills a shared dictionary of SVHProcessItem pass records from the SVH database with receivers
' found by pass id, storage placements, exits, freight claims and storage exits. Each method runs
' its queries on the caller's open connection, changes the items in _outData in place and appends
' progress to _traceInfo. The date-window queries take LastCheckDate as @pd and LastCheckDateTo as
' @lcd. FindPassID turns each row into a key: the pass id, or else a key built from the
' consignment id. When no item has that key yet, GetPassItem loads one and it is added, so later
' rows and later steps reuse it.
Imports WELLATRA.Client.SL.Data.Alta
Imports WELLATRA.Client.SL.wellaTraWebService
Imports Newtonsoft.Json

Namespace Alta
    Partial Public Class AltaSQLConnection

        ''' <summary>
        ''' Gives each pass that has a positive PassID, but no receiver with a consignment id, one
        ''' receiver per pre-consignment row found for that pass. New receivers have an empty
        ''' ConsignmentID and copy Date, CorrectDate, PassID and PassID_Prefix from the pass. A pass
        ''' the query returns no rows for keeps its receiver list unchanged.
        ''' </summary>
        Private Shared Sub SVHFindPreConsigmentByPassIDData(ByRef _outData As Dictionary(Of String, SVHProcessItem), ByRef connection As SqlClient.SqlConnection, ByRef _dbConfig As Data.Config.AltaSVHDatabaseConfig, ByRef _traceInfo As String)
            _traceInfo &= vbCrLf & "ППБД"
            ' Only item contents change inside the loop, never the dictionary, so enumerating
            ' _outData does not fail. An empty receiver list satisfies the first test, and a list
            ' whose receivers all lack ConsignmentID satisfies the second; each pass is still
            ' visited once per call.
            For Each obj In (From m In _outData Where (m.Value.Recivers.Count = 0 Or m.Value.Recivers.All(Function(mn) String.IsNullOrEmpty(mn.ConsignmentID))) And m.Value.PassID > 0)

                ' One query per qualifying pass, with the numeric PassID as @pid.
                Dim command2 As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHGetPreConsigmentByPassID, connection)
                command2.Parameters.AddWithValue("@pid", obj.Value.PassID)
                _traceInfo &= vbCrLf & "Q_AltaSVHGetPreConsigmentByPassID"
                _traceInfo &= vbCrLf & "Дата Запроса " & Str(obj.Value.PassID)
                Dim table As New DataTable
                Dim adapter As New SqlClient.SqlDataAdapter(command2)
                adapter.Fill(table)
                For Each row In table.Rows()
                    Dim ri As New SVHProcessItem.ReciverItem

                    ri.Date = obj.Value.Date
                    ri.INN = GetValueOrDefault(row("inn"), "")
                    ri.ConsignmentID = ""
                    ri.ConsignmentPrintID = GetValueOrDefault(row("sub_id"), "")
                    ri.ConsignmentDate = GetValueOrDefault(row("sub_date"), DateTime.MinValue)
                    ri.Email = GetValueOrDefault(row("email"), "")
                    ri.Name = GetValueOrDefault(row("name"), "")
                    ri.AgreementID = GetValueOrDefault(row("ndog"), "")
                    ri.CorrectDate = obj.Value.CorrectDate
                    ri.PassID = obj.Value.PassID
                    ri.PassID_Prefix = obj.Value.PassID_Prefix
                    obj.Value.Recivers.Add(ri)
                Next
                adapter.Dispose()
                command2.Dispose()
            Next
        End Sub

        ''' <summary>
        ''' Adds a StorageInfoItem to the pass of each storage row in the check window. Rows with
        ''' neither date_wh nor date_v are only traced, and consignments for which
        ''' SVHGetFlagINTOBiConsignmentID returns True are skipped. If a pass cannot be loaded, the
        ''' whole call stops with an exception, and items already added to _outData stay there.
        ''' </summary>
        Private Shared Sub SVHFindStorageData(ByRef _outData As Dictionary(Of String, SVHProcessItem), ByRef connection As SqlClient.SqlConnection, ByRef _dbConfig As Data.Config.AltaSVHDatabaseConfig, ByRef _traceInfo As String)
            _traceInfo &= vbCrLf & "ИнформацияОПомещении"
            Dim command2 As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHGetStorageInfo, connection)
            command2.Parameters.AddWithValue("@pd", _dbConfig.LastCheckDate)
            command2.Parameters.AddWithValue("@lcd", _dbConfig.LastCheckDateTo)
            command2.CommandTimeout = 120
            _traceInfo &= vbCrLf & "Q_AltaSVHGetStorageInfo"
            _traceInfo &= vbCrLf & "Дата Запроса" & CStr(_dbConfig.LastCheckDate)
            Dim adapter As New SqlClient.SqlDataAdapter(command2)
            Dim table As New DataTable
            adapter.Fill(table)
            For Each row In table.Rows()
                ' A row needs at least one of the two dates, because the item date is parsed from
                ' one of them below.
                If (row("date_wh") Is Nothing Or IsDBNull(row("date_wh"))) AndAlso (row("date_v") Is Nothing Or IsDBNull(row("date_v"))) Then
                    _traceInfo &= vbCrLf & "date_wh is null "
                    _traceInfo &= vbCrLf & "date_v is null"
                Else

                    Dim consigmentid As String = GetValueOrDefault(row("ids"), "")
                    If SVHGetFlagINTOBiConsignmentID(connection, consigmentid, _traceInfo) Then
                        Continue For
                    End If
                    Dim passid As String = SVHGetPassIDBiConsignmentID(connection, consigmentid, _traceInfo)
                    _traceInfo &= vbCrLf & "Поиск в массиве по ключам:"
                    _traceInfo &= vbCrLf & passid & "|" & consigmentid
                    ' With both ids blank the row is dumped as JSON before FindPassObject, which
                    ' then fails on a Nothing key, so the trace shows the offending row.
                    If String.IsNullOrEmpty(passid) And String.IsNullOrEmpty(consigmentid) Then
                        _traceInfo &= vbCrLf & JsonConvert.SerializeObject(row)
                    End If

                    ' The key added below is the same one FindPassObject looks up, so a pass
                    ' loaded for one row is found again for every later row of the same pass.
                    Dim obj As SVHProcessItem = FindPassObject(_outData, passid, consigmentid)
                    If obj Is Nothing Then

                        obj = GetPassItem(connection, passid, consigmentid, _traceInfo)
                        If (obj Is Nothing) Then
                            Throw New Exception("Пропуск не найден")
                        End If
                        _outData.Add(FindPassID(passid, consigmentid), obj)
                    End If

                    Dim ri As New SVHProcessItem.StorageInfoItem

                    ri.ConsignmentID = consigmentid
                    ri.AreaID = GetValueOrDefault(row("area_id"), "")
                    ri.CorrectDate = GetValueOrDefault(row("postdate"), "")
                    ri.DO1Number = GetValueOrDefault(row("ndo1"), "")
                    ri.PlaceID = GetValueOrDefault(row("place"), "")
                    ri.WTSUsage = GetValueOrDefault(row("into_svh"), "")
                    _traceInfo &= vbCrLf & "ConsigmentID " & consigmentid
                    ' Type 0 rows are dated by date_v and Type 1 rows by date_wh. Reaching the
                    ' branch where date_wh is missing means date_v is present, because the outer
                    ' check already dropped rows lacking both.
                    If row("date_wh") Is Nothing Or IsDBNull(row("date_wh")) Then
                        _traceInfo &= vbCrLf & "date_wh is null "
                        If row("date_v") Is Nothing Or IsDBNull(row("date_v")) Then
                            _traceInfo &= vbCrLf & "date_v is null"
                        End If
                        ri.Type = 0
                        ' Only the text before the first "T" of date_v is kept and joined with
                        ' timedo1, with "00:00" as the fallback passed to GetValueOrDefault. The
                        ' result is parsed as dd.MM.yyyyTHH:mm in the invariant culture, so a
                        ' timedo1 of "09:15" gives that day at 09:15. Text in any other layout
                        ' makes ParseExact throw FormatException.
                        ri.Date = DateTime.ParseExact((CStr(row("date_v")).Split("T"c)(0) & "T" & GetValueOrDefault(row("timedo1"), "00:00")), "dd.MM.yyyyTHH:mm", System.Globalization.CultureInfo.InvariantCulture)
                    Else
                        _traceInfo &= vbCrLf & "date_wh isnot null "
                        ri.Type = 1

                        ' A present time_wh takes priority over timedo1; with neither present, the
                        ' time is 00:00.
                        If row("time_wh") IsNot Nothing And Not IsDBNull(row("time_wh")) Then
                            _traceInfo &= vbCrLf & "date_wh is null "
                            ri.Date = DateTime.ParseExact((CStr(row("date_wh")).Split("T"c)(0) & "T" & GetValueOrDefault(row("time_wh"), "00:00")), "dd.MM.yyyyTHH:mm", System.Globalization.CultureInfo.InvariantCulture)
                        Else
                            ri.Date = DateTime.ParseExact((CStr(row("date_wh")).Split("T"c)(0) & "T" & GetValueOrDefault(row("timedo1"), "00:00")), "dd.MM.yyyyTHH:mm", System.Globalization.CultureInfo.InvariantCulture)
                        End If
                    End If

                    obj.StorageInfo.Add(ri)
                End If
            Next
            command2.Dispose()
            adapter.Dispose()
        End Sub

        ''' <summary>
        ''' Records the exit date and its correction date on the pass of each exit row in the
        ''' window. An existing pass loses every receiver already gathered for it. Unlike the other
        ''' steps, a pass that GetPassItem cannot load just skips the row instead of throwing.
        ''' </summary>
        Private Shared Sub SVHFindExitData(ByRef _outData As Dictionary(Of String, SVHProcessItem), ByRef connection As SqlClient.SqlConnection, ByRef _dbConfig As Data.Config.AltaSVHDatabaseConfig, ByRef _traceInfo As String)
            _traceInfo &= vbCrLf & "==================================================== обработка 3 =============================================="

            Dim command2 As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHGetExitInfo, connection)
            command2.Parameters.AddWithValue("@pd", _dbConfig.LastCheckDate)
            command2.Parameters.AddWithValue("@lcd", _dbConfig.LastCheckDateTo)
            command2.CommandTimeout = 120
            _traceInfo &= vbCrLf & "Q_AltaSVHGetExitInfo"
            _traceInfo &= vbCrLf & "Дата Запроса" & CStr(_dbConfig.LastCheckDate)
            Dim adapter As New SqlClient.SqlDataAdapter(command2)
            Dim table As New DataTable
            adapter.Fill(table)
            For Each row In table.Rows()

                Dim obj As SVHProcessItem
                ' id_ent is used as the key as it stands. FindPassID returns a non-blank pass id
                ' unchanged, so the key added below equals the one looked up here.
                If _outData.ContainsKey(row("id_ent")) Then
                    obj = _outData.Item(row("id_ent"))
                    obj.Recivers.Clear()
                Else

                    obj = GetPassItem(connection, row("id_ent"), "", _traceInfo)
                    If obj Is Nothing Then
                        Continue For
                    End If
                    _outData.Add(FindPassID(row("id_ent"), ""), obj)
                End If

                ' Built from dateex plus timeex, or 00:00 without a time. A missing postdate gives
                ' DateTime.MinValue for the correction date.
                obj.ExitDate = DateTime.ParseExact((CStr(row("dateex")).Split("T"c)(0) & "T" & GetValueOrDefault(row("timeex"), "00:00")), "dd.MM.yyyyTHH:mm", System.Globalization.CultureInfo.InvariantCulture)
                obj.ExitCorrectionDate = GetValueOrDefault(row("postdate"), DateTime.MinValue)
            Next
            command2.Dispose()
            adapter.Dispose()
        End Sub

        ''' <summary>
        ''' Adds a FreightClaimItem for each freight claim row in the window. Each row's JSON is
        ''' collected in addTraceInfo and written to _traceInfo only if something fails, after which
        ''' the exception is thrown again. Unlike the storage steps, rows are not filtered by
        ''' SVHGetFlagINTOBiConsignmentID.
        ''' </summary>
        Private Shared Sub SVHFindFreightClaimData(ByRef _outData As Dictionary(Of String, SVHProcessItem), ByRef connection As SqlClient.SqlConnection, ByRef _dbConfig As Data.Config.AltaSVHDatabaseConfig, ByRef _traceInfo As String)
            _traceInfo &= vbCrLf & "==================================================== обработка 4 =============================================="
            Dim addTraceInfo As String = ""
            Try

                Dim command2 As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHGetFreightClaimInfo, connection)
                command2.Parameters.AddWithValue("@pd", _dbConfig.LastCheckDate)
                command2.Parameters.AddWithValue("@lcd", _dbConfig.LastCheckDateTo)
                command2.CommandTimeout = 120
                _traceInfo &= vbCrLf & "Q_AltaSVHGetFreightClaimInfo"
                _traceInfo &= vbCrLf & "Дата Запроса" & CStr(_dbConfig.LastCheckDate)
                Dim adapter As New SqlClient.SqlDataAdapter(command2)
                Dim table As New DataTable
                adapter.Fill(table)
                For Each row In table.Rows()
                    addTraceInfo.AddTextLine(JsonConvert.SerializeObject(row), True)

                    Dim consigmentid As String = GetValueOrDefault(row("key_id"), "")
                    ' key_id holds the consignment id from which the pass id is resolved.
                    Dim passid As String = SVHGetPassIDBiConsignmentID(connection, consigmentid, _traceInfo)
                    Dim obj As SVHProcessItem = FindPassObject(_outData, passid, consigmentid)
                    If obj Is Nothing Then

                        obj = GetPassItem(connection, passid, consigmentid, _traceInfo)
                        If (obj Is Nothing) Then
                            Throw New Exception("Пропуск не найден")
                        End If
                        _outData.Add(FindPassID(passid, consigmentid), obj)
                    End If

                    ' A claim without ddate stops the whole step, naming its ndo1. The check runs
                    ' after the pass lookup, so a pass loaded for that row remains in _outData.
                    If GetValueOrDefault(row("ddate"), "") = "" Then
                        Throw New Exception("Не заполнена дата в коммерческом акте к ДО " + row("ndo1"))
                    End If
                    Dim ri As New SVHProcessItem.FreightClaimItem
                    ri.ConsignmentID = consigmentid
                    ri.CorrectDate = row("postdate")
                    ' Same date layout as the storage dates, with atime supplying the time or
                    ' 00:00.
                    ri.Date = DateTime.ParseExact((CStr(row("ddate")).Split("T"c)(0) & "T" & GetValueOrDefault(row("atime"), "00:00")), "dd.MM.yyyyTHH:mm", System.Globalization.CultureInfo.InvariantCulture)
                    ri.DO1Number = row("ndo1")
                    ri.FreightClaimID = row("id")
                    ri.FreightClaimPrintID = row("kakt")
                    obj.FreightClaimInfo.Add(ri)

                Next
                command2.Dispose()
                adapter.Dispose()
            Catch ex As Exception
                ' The per-row JSON reaches the trace only on failure, so a successful run keeps
                ' the trace short.
                _traceInfo.AddTextLine(addTraceInfo, False)
                Throw ex
            End Try
        End Sub

        ''' <summary>
        ''' Adds StorageExitInfoItem records in two stages. The first query lists consignments
        ''' (key_id) with storage exits in the window. Each consignment not flagged by
        ''' SVHGetFlagINTOBiConsignmentID is then queried again with its id as the only parameter,
        ''' and every returned row becomes one item. A pass is looked up or loaded only when that
        ''' second query returns rows, so consignments without exit rows never add passes.
        ''' </summary>
        Private Shared Sub SVHFindStorageExitData(ByRef _outData As Dictionary(Of String, SVHProcessItem), ByRef connection As SqlClient.SqlConnection, ByRef _dbConfig As Data.Config.AltaSVHDatabaseConfig, ByRef _traceInfo As String)
            _traceInfo &= vbCrLf & "==================================================== обработка 5 =============================================="
            Dim command2 As New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHGetStorageExitInfo, connection)
            command2.Parameters.AddWithValue("@pd", _dbConfig.LastCheckDate)
            command2.Parameters.AddWithValue("@lcd", _dbConfig.LastCheckDateTo)

            command2.CommandTimeout = 120
            _traceInfo &= vbCrLf & "Q_AltaSVHGetStorageExitInfo"
            _traceInfo &= vbCrLf & "Дата Запроса" & CStr(_dbConfig.LastCheckDate)
            Dim adapter As New SqlClient.SqlDataAdapter(command2)
            Dim table As New DataTable
            adapter.Fill(table)
            ' The first command and adapter are disposed as soon as the table is filled, and the
            ' command2 variable is reused for each per-consignment query below.
            adapter.Dispose()
            command2.Dispose()
            For Each row In table.Rows()

                Dim consigmentid As String = GetValueOrDefault(row("key_id"), "")
                If SVHGetFlagINTOBiConsignmentID(connection, consigmentid, _traceInfo) Then
                    Continue For
                End If

                command2 = New SqlClient.SqlCommand(SQLRequest.Q_AltaSVHGetStorageExitInfoByConsigmentID, connection)
                command2.Parameters.AddWithValue("@pid", consigmentid)
                command2.CommandTimeout = 120
                _traceInfo &= vbCrLf & "Q_AltaSVHGetStorageExitInfoByConsigmentID"
                Dim adapter2 As New SqlClient.SqlDataAdapter(command2)
                Dim table2 As New DataTable
                adapter2.Fill(table2)
                If table2.Rows.Count > 0 Then

                    Dim passid As String = SVHGetPassIDBiConsignmentID(connection, consigmentid, _traceInfo)
                    Dim obj As SVHProcessItem = FindPassObject(_outData, passid, consigmentid)
                    If obj Is Nothing Then
                        _traceInfo &= vbCrLf & "Пропуск не найден "
                        obj = GetPassItem(connection, passid, consigmentid, _traceInfo)
                        If (obj Is Nothing) Then
                            Throw New Exception("Пропуск не найден")
                        End If
                        _outData.Add(FindPassID(passid, consigmentid), obj)
                    End If

                    For Each row2 In table2.Rows
                        Dim ri2 As New SVHProcessItem.StorageExitInfoItem
                        ri2.ConsignmentID = consigmentid
                        ri2.CorrectDate = row2("postdate")
                        ' Date text comes from date_v and the time from timeout, or 00:00 when
                        ' timeout is missing.
                        ri2.Date = DateTime.ParseExact((CStr(row2("date_v")).Split("T"c)(0) & "T" & GetValueOrDefault(row2("timeout"), "00:00")), "dd.MM.yyyyTHH:mm", System.Globalization.CultureInfo.InvariantCulture)

                        ri2.DO1Number = row2("ndo1")
                        ' A missing g35ost or g35out counts as zero.
                        ri2.Balance = GetValueOrDefault(row2("g35ost"), New Decimal(0))
                        ri2.Debit = GetValueOrDefault(row2("g35out"), New Decimal(0))

                        obj.StorageExitInfo.Add(ri2)
                    Next
                End If
                adapter2.Dispose()
                command2.Dispose()
                table2.Dispose()
            Next
        End Sub

        ''' <summary>
        ''' Returns the item stored under the key FindPassID builds, or Nothing when no item has
        ''' that key. When both ids are blank the key is Nothing, and Dictionary.ContainsKey throws
        ''' ArgumentNullException for a Nothing key.
        ''' </summary>
        Private Shared Function FindPassObject(ByRef _data As Dictionary(Of String, SVHProcessItem), passid As String, cid As String) As SVHProcessItem
            Dim _passid As String = FindPassID(passid, cid)
            Return If(_data.ContainsKey(_passid), _data.Item(_passid), Nothing)
        End Function
        ''' <summary>
        ''' A non-blank pass id is used as is. Otherwise the key is NonePassPrefix plus at most the
        ''' first six characters of the consignment id, so "ABC1234567" gives NonePassPrefix &amp;
        ''' "ABC123" and "AB" gives NonePassPrefix &amp; "AB". Consignments sharing their first six
        ''' characters therefore share one item. With both ids blank the result is Nothing.
        ''' </summary>
        Private Shared Function FindPassID(passid As String, cid As String) As String
            Return If(Not String.IsNullOrWhiteSpace(passid), passid, If(Not String.IsNullOrWhiteSpace(cid), NonePassPrefix & Left(cid, Math.Min(6, cid.Length)), Nothing))
        End Function


    End Class
End Namespace
