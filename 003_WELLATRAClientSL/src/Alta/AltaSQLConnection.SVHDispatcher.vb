' Rebuilds the recipient (consignment) lists and the dispatching status of pass records gathered
' in a shared dictionary keyed by pass ID, reading dispatcher data from the SVH database over an
' open SqlConnection. SVHFindDispetcherData gathers pass IDs from a date-range query plus queued
' svhdatarequest entries, then re-queries each pass and replaces its recipients.
' SVHFindDispetcherInfoByNullPassIDData handles rows without a pass ID by resolving the pass from
' the consignment ID. Both create missing passes through GetPassItem, let a non-empty tcmr
' override the pass TIR, and raise a single Диспетчеризация status to the latest recipient date,
' appending progress to the caller's ByRef trace string.
Imports System.Data.Linq
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports WELLATRA.Client.SL.Alta
Imports WELLATRA.Client.SL.wellaTraWebService
Imports WELLATRA.Client.SL.Data.Config
Imports WELLATRA.Client.SL.API
Imports Newtonsoft.Json
Imports Ionic.Zip

Namespace Alta
Partial Public Class AltaSQLConnection

#Region "Для СВХ"

    ''' <summary>
    ''' Fills _outData for passes that dispatchers edited between LastCheckDate and LastCheckDateTo.
    ''' Each listed pass is re-read by ID, and an existing entry has its recipients cleared and
    ''' rebuilt from that read, so repeated runs do not duplicate recipients. A pass that
    ''' GetPassItem cannot find is logged, reported through appsWebApi and skipped, and the rest of
    ''' the batch carries on.
    ''' </summary>
    Private Shared Sub SVHFindDispetcherData(ByRef _outData As Dictionary(Of String, SVHProcessItem), _
                                     ByRef connection As SqlConnection, ByRef _dbConfig As AltaSVHDatabaseConfig, ByRef _traceInfo As String)
        _traceInfo &= vbCrLf & "Составление списка по пропускам редактируемым диспетчерами"

        ''чтение данных из таблицы TempSVH_Сlose_RegContainers - данные поступают в эту таблицу от работы службы по передаче со сторожки
        Dim comm As New SqlCommand(SQLRequest.Q_AltaSVHGetDispetcherInfo, connection)
        ' @pd and @lcd bound the check window from the config; the null-pass query below binds the
        ' same pair.
        comm.Parameters.AddWithValue("@pd", _dbConfig.LastCheckDate)
        comm.Parameters.AddWithValue("@lcd", _dbConfig.LastCheckDateTo)
        ' Two-minute timeout, also used for each per-pass query.
        comm.CommandTimeout = 120
        _traceInfo &= vbCrLf & "Q_AltaSVHGetDispetcherInfo"
        _traceInfo &= vbCrLf & "Дата Запроса" & _dbConfig.LastCheckDate
        Dim da As New SqlDataAdapter(comm)
        Dim rets As New DataTable
        da.Fill(rets)

        ' Queued requests become extra rows: each data string is wrapped in an elem root so
        ' fragments with several top-level nodes still parse, and only those whose data/func text,
        ' lowercased, equals svhdatarequest are kept. A malformed data string makes XElement.Parse
        ' throw and stops the whole method.
        For Each elem In (From a In _dbConfig.TempList_requests Select b = XElement.Parse("<elem>" & a.data & "</elem>") Where b.Elements(XName.Get("data", "")).Elements(XName.Get("func", "")).Select(Function(e) e.Value.ToString.ToLower).FirstOrDefault = "svhdatarequest")
            Dim row = rets.NewRow
            ' Only the propusk column is filled, taken from the first data/passID element.
            row("propusk") = elem.Elements(XName.Get("data", "")).Elements(XName.Get("passID", "")).Select(Function(e) e.Value).FirstOrDefault
            rets.Rows.Add(row)
        Next

        For Each row In rets.Rows
            ' Rows whose pass ID is empty or whitespace are ignored.
            If String.IsNullOrWhiteSpace(GetValueOrDefault(Of String)(row("propusk"), "")) Then
            Else
                ' Each pass is re-read by ID so that its current set of consignments replaces what
                ' the dictionary held.
                comm = New SqlCommand(SQLRequest.Q_AltaSVHGetDispetcherInfoByPassID, connection)
                comm.Parameters.AddWithValue("@pid", CStr(row("propusk")))
                comm.CommandTimeout = 120
                _traceInfo &= vbCrLf & "ТЕКСТ Запроса" & comm.CommandText
                _traceInfo &= vbCrLf & "Q_AltaSVHGetDispetcherInfoByPassID"

                Dim da2 As New SqlDataAdapter(comm)
                Dim ret As New DataTable
                da2.Fill(ret)

                ' An empty result leaves any existing entry for this pass untouched, recipients
                ' included.
                If ret.Rows.Count > 0 Then
                    Dim item As SVHProcessItem
                    ' A pass already in the dictionary keeps its entry; only its recipient list is
                    ' reset before rows are re-added.
                    If (_outData.ContainsKey(CStr(row("propusk")))) Then
                        item = _outData.Item(CStr(row("propusk")))
                        item.Recivers.Clear()
                    Else
                        'Если пропуска не найдено в выходной коллекции, то создаем пустой пропуск, чтобы работать с ним, как со всеми остальными
                        item = GetPassItem(connection, CStr(row("propusk")), "", _traceInfo)
                        ' A pass that cannot be found is logged and reported, then skipped with
                        ' Continue For before anything is added to the dictionary.
                        If item Is Nothing Then
                            StringsExtentions.AddTextLine(_traceInfo, "ОШИБКА ПРОПУСК НЕ НАЙДЕН - ПРОПУСКАЕМ", False)
                            appsWebApi.TraceErrorDirectly(New Exception("Не найден пропуск к отгрузке - строчка пропущена"), "")
                            Continue For
                        End If
                        ' New entries are keyed through FindPassID with an empty consignment ID;
                        ' the null-pass method calls the same helper with a consignment ID
                        ' instead.
                        _outData.Add(FindPassID(CStr(row("propusk")), ""), item)
                    End If

                    _traceInfo &= vbCrLf & "Чтение накладных"

                    For Each rowON In ret.Rows
                        _traceInfo &= vbCrLf & JsonConvert.SerializeObject(rowON)
                        Dim new_subRows_detail As New SVHProcessItem.ReciverItem
                        ' The date column is cut at its first T and joined with uved_time, or
                        ' 00:00 when that is empty, then parsed exactly as dd.MM.yyyyTHH:mm with
                        ' the invariant culture, so a date part in dd.MM.yyyy form plus time 14:30
                        ' gives that day at 14:30; any other layout throws FormatException.
                        new_subRows_detail.Date = DateTime.ParseExact(CStr(rowON("date")).Split("T"c)(0) & "T" & GetValueOrDefault(Of String)(rowON("uved_time"), "00:00"), "dd.MM.yyyyTHH:mm", CultureInfo.InvariantCulture)
                        new_subRows_detail.INN = GetValueOrDefault(Of String)(rowON("inn"), "")
                        new_subRows_detail.ConsignmentID = GetValueOrDefault(Of String)(rowON("ids"), "")
                        new_subRows_detail.ConsignmentPrintID = GetValueOrDefault(Of String)(rowON("sub_id"), "")
                        new_subRows_detail.ConsignmentDate = GetValueOrDefault(Of DateTime)(rowON("sub_date"), DateTime.MinValue)

                        new_subRows_detail.Email = GetValueOrDefault(Of String)(rowON("email"), "")
                        new_subRows_detail.Name = GetValueOrDefault(Of String)(rowON("name"), "")
                        new_subRows_detail.AgreementID = GetValueOrDefault(Of String)(rowON("ndog"), "")
                        new_subRows_detail.CorrectDate = GetValueOrDefault(Of String)(rowON("postdate"), "")
                        ' Recipients take their pass identity from the dictionary item, not from
                        ' the query row.
                        new_subRows_detail.PassID = item.PassID
                        new_subRows_detail.PassID_Prefix = item.PassID_Prefix

                        new_subRows_detail.ContanerNumber = GetValueOrDefault(Of String)(rowON("nkont"), "")
                        new_subRows_detail.TIR = GetValueOrDefault(Of String)(rowON("tir"), "")

                        Dim TCMRDB = GetValueOrDefault(Of String)(rowON("tcmr"), "")
                        ' A non-empty tcmr replaces the pass TIR; over several rows the last
                        ' non-empty value wins, and an empty one keeps the previous TIR.
                        item.TIR = If(Not String.IsNullOrEmpty(TCMRDB), TCMRDB, item.TIR)

                        ' Transit completion is parsed in the same way from tr_end_date and
                        ' tr_end_time, and only when the date is not DBNull.
                        If Not IsDBNull(rowON("tr_end_date")) Then
                            new_subRows_detail.TransitCompliteDate = DateTime.ParseExact(CStr(rowON("tr_end_date")).Split("T"c)(0) & "T" & GetValueOrDefault(Of String)(rowON("tr_end_time"), "00:00"), "dd.MM.yyyyTHH:mm", CultureInfo.InvariantCulture)
                        End If
                        item.Recivers.Add(new_subRows_detail)

                        'Диспетчеризация
                        'Устанавливаем для всего пропуска
                        Dim process_event = (From el In item.Status Where el.Status = Enum_SVH_ProcessStatus.Диспетчеризация Take 1 Select el).FirstOrDefault
                        If process_event Is Nothing Then
                            process_event = New SVHProcessItem.StatusItem With {.Status = Enum_SVH_ProcessStatus.Диспетчеризация}
                            item.Status.Add(process_event)
                        End If
                        ' The status date only moves forward, so it ends at the latest recipient
                        ' date; recipients at 10:00 and 12:00 give 12:00 in either row order.
                        If process_event.Date < new_subRows_detail.Date Then
                            process_event.Date = new_subRows_detail.Date
                        End If
                    Next
                End If
                ' The per-pass adapter is disposed once its rows are processed.
                da2.Dispose()
            End If
        Next
        da.Dispose()
    End Sub

    ''' <summary>
    ''' По полю nabor таблицы TempSVH_Close_RegContainers c tir is null 
    ''' </summary>
    ''' <param name="_outData"></param>
    ''' <param name="connection"></param>
    ''' <param name="_dbConfig"></param>
    ''' <remarks></remarks>
    Private Shared Sub SVHFindDispetcherInfoByNullPassIDData(ByRef _outData As Dictionary(Of String, SVHProcessItem), _
                                     ByRef connection As SqlConnection, ByRef _dbConfig As AltaSVHDatabaseConfig, ByRef _traceInfo As String)
        ' Handles rows of the null-pass query, where the pass has to be derived from the
        ' consignment ID. Unlike SVHFindDispetcherData, a pass that GetPassItem cannot resolve
        ' throws and abandons the remaining rows, and transit completion dates are not read.
        _traceInfo &= vbCrLf & "============================= обработка нулевых пропусков ==============================="

        Dim comm As New SqlCommand(SQLRequest.Q_AltaSVHGetDispetcherInfoByNullPassID, connection)
        comm.Parameters.AddWithValue("@pd", _dbConfig.LastCheckDate)
        comm.Parameters.AddWithValue("@lcd", _dbConfig.LastCheckDateTo)
        comm.CommandTimeout = 120
        _traceInfo &= vbCrLf & "Q_AltaSVHGetDispetcherInfoByNullPassID"
        _traceInfo &= vbCrLf & "Дата Запроса" & _dbConfig.LastCheckDate
        _traceInfo &= vbCrLf & "Дата Запроса" & _dbConfig.LastCheckDateTo
        Dim da As New SqlDataAdapter(comm)
        Dim ret As New DataTable
        da.Fill(ret)
        ' Passes whose recipients this query already rebuilds, so later rows of the same pass add to them.
        Dim rebuilt As New HashSet(Of String)
        For Each rowON In ret.Rows
            ' Rows whose f_into is * are skipped entirely.
            If (GetValueOrDefault(Of String)(rowON("f_into"), "") = "*") Then
                Continue For
            End If

            Dim new_subRows_detail As New SVHProcessItem.ReciverItem
            ' Here the part of the date before T is expected as yyyy-MM-dd, unlike the dd.MM.yyyy
            ' layout of the per-pass query; uved_time still falls back to 00:00.
            new_subRows_detail.Date = DateTime.ParseExact(GetValueFromDB(Of String)(rowON, "date").Split("T"c)(0) & "T" & GetValueOrDefault(Of String)(rowON("uved_time"), "00:00"), "yyyy-MM-ddTHH:mm", CultureInfo.InvariantCulture)
            new_subRows_detail.INN = GetValueOrDefault(Of String)(rowON("inn"), "")
            new_subRows_detail.ConsignmentID = GetValueOrDefault(Of String)(rowON("ids"), "")
            new_subRows_detail.ConsignmentPrintID = GetValueOrDefault(Of String)(rowON("sub_id"), "")
            new_subRows_detail.ConsignmentDate = GetValueOrDefault(Of DateTime)(rowON("sub_date"), DateTime.MinValue)

            new_subRows_detail.Email = GetValueOrDefault(Of String)(rowON("email"), "")
            new_subRows_detail.Name = GetValueOrDefault(Of String)(rowON("name"), "")
            new_subRows_detail.AgreementID = GetValueOrDefault(Of String)(rowON("ndog"), "")
            new_subRows_detail.CorrectDate = GetValueOrDefault(Of String)(rowON("postdate"), "")
            Dim item As SVHProcessItem
            ' The key comes from the consignment ID alone, so every row of one consignment lands
            ' in the same dictionary entry.
            Dim pass_id = FindPassID("", new_subRows_detail.ConsignmentID)
            If (_outData.ContainsKey(pass_id)) Then
                item = _outData.Item(pass_id)
                ' HashSet.Add returns True only the first time, so a pass that was already in the
                ' dictionary, for example from SVHFindDispetcherData, is cleared once, and later
                ' rows for it accumulate instead of wiping each other.
                If rebuilt.Add(pass_id) Then item.Recivers.Clear()
            Else
                'Если пропуска не найдено в выходной коллекции, то создаем пустой пропуск, чтобы работать с ним, как со всеми остальными
                item = GetPassItem(connection, "", new_subRows_detail.ConsignmentID, _traceInfo)
                If item Is Nothing Then
                    Throw New Exception("Пропуск не найден")
                End If
                _outData.Add(pass_id, item)
                ' A newly created pass is marked as rebuilt, so a later row for it does not clear
                ' the recipient added here.
                rebuilt.Add(pass_id)
            End If

            new_subRows_detail.PassID = item.PassID
            new_subRows_detail.PassID_Prefix = item.PassID_Prefix
            new_subRows_detail.ContanerNumber = GetValueOrDefault(Of String)(rowON("nkont"), "")
            new_subRows_detail.TIR = GetValueOrDefault(Of String)(rowON("tir"), "")
            Dim TCMRDB = GetValueOrDefault(Of String)(rowON("tcmr"), "")
            ' Same TIR rule as the per-pass method: the last non-empty tcmr wins.
            item.TIR = If(Not String.IsNullOrEmpty(TCMRDB), TCMRDB, item.TIR)
            item.Recivers.Add(new_subRows_detail)

            Dim process_event = (From el In item.Status Where el.Status = Enum_SVH_ProcessStatus.Диспетчеризация Take 1 Select el).FirstOrDefault
            If process_event Is Nothing Then
                process_event = New SVHProcessItem.StatusItem With {.Status = Enum_SVH_ProcessStatus.Диспетчеризация}
                item.Status.Add(process_event)
            End If
            ' As in the per-pass method, the single dispatching status ends at the latest
            ' recipient date.
            If process_event.Date < new_subRows_detail.Date Then
                process_event.Date = new_subRows_detail.Date
            End If
        Next

    End Sub

#End Region 'Для СВХ

End Class
End Namespace
