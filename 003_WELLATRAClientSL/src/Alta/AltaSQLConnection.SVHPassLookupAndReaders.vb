' Looks up pass and consignment data for a customs temporary-storage warehouse database and turns
' stored message blobs into XML documents. The lookups run prepared SQL text from SQLRequest on a
' connection the caller supplies. SVHGetEdMsgsGTD opens its own connection and reads messages for
' a date range. Every step appends to a ByRef _traceInfo string, so one trace follows a whole
' chain of calls, including the recursive fallback in GetPassItem. GetValueOrDefault and
' GetValueFromDB carry out the column conversions for all of the readers.
Imports WELLATRA.Client.SL.wellaTraWebService
Imports WELLATRA.Client.SL.Data.Config
Imports WELLATRA.Client.SL.API
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Text
Imports Newtonsoft.Json

Namespace Alta
Partial Public Class AltaSQLConnection

#Region "AltaSVH TRIP HALL"
    ''' <summary>
    ''' Gets the pass ID for a consignment. A DBNull scalar becomes the default 0, which converts to
    ''' the string "0". If the query returns no row, ExecuteScalar gives Nothing, which is not
    ''' DBNull, so Nothing is returned.
    ''' </summary>
    Private Shared Function SVHGetPassIDBiConsignmentID(ByRef _sq As SqlConnection, cid As String, Optional ByRef _traceInfo As String = "") As String
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

        Dim sqlCom = New SqlCommand(SQLRequest.Q_AltaSVHGetPassIDByConsigmentID, _sq)
        Try
            sqlCom.Parameters.AddWithValue("@cid", cid)
            Dim passId As String = GetValueOrDefault(Of String)(sqlCom.ExecuteScalar, 0)
            sqlCom.Dispose()
            Return passId
        Catch ex As Exception
            _traceInfo &= vbNewLine & "ТЕКСТ Запроса" & sqlCom.CommandText
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when the scalar equals "*". A DBNull value becomes "0", and an empty
    ''' result becomes Nothing, which compares like "". Both give False.
    ''' </summary>
    Private Shared Function SVHGetFlagINTOBiConsignmentID(ByRef _sq As SqlConnection, cid As String, Optional ByRef _traceInfo As String = "") As Boolean
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

        Dim sqlCom = New SqlCommand(SQLRequest.Q_AltaSVHGetFlagIntoByConsigmentID, _sq)
        Try
            sqlCom.Parameters.AddWithValue("@cid", cid)
            Dim param As String = GetValueOrDefault(Of String)(sqlCom.ExecuteScalar, 0)
            sqlCom.Dispose()

            Return param = "*"
        Catch ex As Exception
            _traceInfo &= vbNewLine & "ТЕКСТ Запроса" & sqlCom.CommandText
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads every message row between LastCheckDate and LastCheckDateTo and maps each one through
    ''' getEdDocItem. It uses a connection created and disposed here, not one supplied by the
    ''' caller.
    ''' </summary>
    Private Shared Function SVHGetEdMsgsGTD(_dbConfig As AltaSVHDatabaseConfig, Optional ByRef _traceInfo As String = "") As List(Of EdDocsXMLResponce)
        If Not LibSecurity.IS Then Throw New Exception("Ошибка компиляции")

        Dim EDBlobDB As String = ""
        Using sq As New SqlClient.SqlConnection(_dbConfig.ConServer)
            CreateLoadMarker(sq, _traceInfo, "ED2Msgs")
            _traceInfo &= vbNewLine & "Структура в поряке"

            Dim msgs As New List(Of EdDocsXMLResponce)

            ' The blob-database placeholder in the query text is replaced with EDBlobDB before the
            ' command is built.
            Dim sqlCom = New SqlCommand(SQLRequest.Q_AltaSVHGetGTDEDmsg.Replace("[#EDBlobDB#]", EDBlobDB), sq)
            Try
                sqlCom.Parameters.AddWithValue("@pd", _dbConfig.LastCheckDate)
                sqlCom.Parameters.AddWithValue("@pdt", _dbConfig.LastCheckDateTo)
                ' Allows up to 120 seconds for the date-range query before the command times out.
                sqlCom.CommandTimeout = 120
                _traceInfo &= vbNewLine & "ТЕКСТ Запроса" & sqlCom.CommandText
                _traceInfo &= vbNewLine & "Дата Запроса" & _dbConfig.LastCheckDate

                ' Opens the connection only if it is not already open, so this works whatever
                ' state CreateLoadMarker left it in.
                If Not sq.State = ConnectionState.Open Then sq.Open()
                Dim reader As SqlDataReader = sqlCom.ExecuteReader()
                While reader.Read
                    msgs.Add(getEdDocItem(reader, reader, 0))
                End While
                reader.Close()

            Catch ex As Exception
                _traceInfo &= vbNewLine & "ТЕКСТ Запроса" & sqlCom.CommandText
                Throw ex
            End Try


            Return msgs
        End Using
    End Function

    ''' <summary>
    ''' Builds one pass item either from its pass ID or, failing that, from its consignment ID. The
    ''' first branch is taken when pid is blank. Otherwise the pass lookup runs first and falls back
    ''' to a consignment lookup by recursion. The result is Nothing only when pid is given, no pass
    ''' row matches, and cid is empty.
    ''' </summary>
    Private Shared Function GetPassItem(ByRef _sq As SqlConnection, pid As String, cid As String, Optional ByRef _traceInfo As String = "") As SVHProcessItem
        _traceInfo &= vbNewLine & "Препуск не анйден в текущей выборке получаем дополнительную информацию"
        _traceInfo &= vbNewLine & "ИД пропуска" & pid
        _traceInfo &= vbNewLine & "ИД накладной" & cid
        ' The lists start out empty so that callers can add receivers, statuses and storage
        ' entries without checking for Nothing.
        Dim newPass As New SVHProcessItem With {.Recivers = New List(Of SVHProcessItem.ReciverItem), .Status = New List(Of SVHProcessItem.StatusItem), .StorageInfo = New List(Of SVHProcessItem.StorageInfoItem)}

        Dim SQLCom As SqlCommand
        Dim found As Boolean = False
        If String.IsNullOrWhiteSpace(pid) Then
            If String.IsNullOrWhiteSpace(cid) Then Throw New Exception("Номер пропуска и номер накланой пустой не возможно определить информацию для пропуска")
            'Теперь Входная накладная по номеру накладной
            Dim SQLCom2 As New SqlCommand(SQLRequest.Q_AltaSVHGetEnteringInfoByConsignmentID, _sq)
            SQLCom2.Parameters.AddWithValue("@cid", cid)
            Try
                _traceInfo &= vbNewLine & "ПОИСК по накладной"
                Dim dr2 As SqlDataReader = SQLCom2.ExecuteReader
                While dr2.Read
                    found = True
                    newPass.PassPrintID = GetValueOrDefault(dr2("nid"), "")
                    ' GetValueFromDB turns a Date into ISO "O" text. Splitting on "T" keeps only
                    ' the yyyy-MM-dd part, which is then joined with rtime, or with "00:00" when
                    ' rtime is null, to match the exact format below.
                    _traceInfo &= vbNewLine & "rdate " & GetValueFromDB(Of String)(dr2, "rdate").Split("T"c)(0) & "T" & GetValueOrDefault(dr2("rtime"), "00:00")
                    newPass.EntranceDate = Date.ParseExact(GetValueFromDB(Of String)(dr2, "rdate").Split("T"c)(0) & "T" & GetValueOrDefault(dr2("rtime"), "00:00"), "yyyy-MM-ddTHH:mm", System.Globalization.CultureInfo.InvariantCulture)
                    newPass.CarNumber = GetValueOrDefault(dr2("ncar"), "")
                    newPass.TIR = ""
                    newPass.Transporter = GetValueOrDefault(dr2("new1"), "")
                    newPass.Сorrect = GetValueOrDefault(dr2("posted"), "")
                    newPass.CorrectDate = GetValueOrDefault(dr2("postdate"), "")
                    ' Only the first matching row is used.
                    Exit While
                End While
                dr2.Close()
                SQLCom2.Dispose()
            Catch ex As SqlClient.SqlException
                _traceInfo &= vbNewLine & "ТЕКСТ Запроса" & SQLCom2.CommandText
                Dim sex As SqlException = ex
                ' Walks the InnerException chain and records every nested SqlException before
                ' rethrowing. Exceptions that are not SqlException are not caught here and add
                ' nothing to the trace.
                Do While sex IsNot Nothing
                    _traceInfo &= "====================SQL EXCEPTION===================="
                    _traceInfo &= vbNewLine & sex.ToString
                    _traceInfo &= "--------------------SQL EXCEPTION--------------------"
                    sex = TryCast(sex.InnerException, SqlException)
                Loop
                Throw ex
            End Try
            _traceInfo &= vbNewLine & "Пропуск добавлен по накладной"
            ' This branch returns an item whether or not a row was read. PassID is set to the
            ' first six characters of cid, so "ABCDEFGH" gives "ABCDEF", and a shorter cid is kept
            ' whole.
            newPass.PassID_Prefix = NonePassPrefix
            newPass.PassID = Left(cid, 6)
            _traceInfo &= vbNewLine & JsonConvert.SerializeObject(newPass)
            Return newPass
        Else
            _traceInfo &= vbNewLine & "ПОИСК по пропуску"
            'Сначала Входной
            SQLCom = New SqlCommand(SQLRequest.Q_AltaSVHGetEnteringInfoByPassID, _sq)
            SQLCom.Parameters.AddWithValue("@pid", pid)
            newPass.PassID = pid
            Try
                Dim dr As SqlDataReader = SQLCom.ExecuteReader
                While dr.Read
                    found = True
                    newPass.PassPrintID = GetValueOrDefault(dr("nid"), "")
                    _traceInfo &= vbNewLine & " dateen " & GetValueFromDB(Of String)(dr, "dateen").Split("T"c)(0) & "T" & GetValueOrDefault(dr("timeen"), "00:00")
                    newPass.EntranceDate = Date.ParseExact(GetValueFromDB(Of String)(dr, "dateen").Split("T"c)(0) & "T" & GetValueOrDefault(dr("timeen"), "00:00"), "yyyy-MM-ddTHH:mm", System.Globalization.CultureInfo.InvariantCulture)
                    newPass.CarNumber = GetValueOrDefault(dr("ncar"), "")
                    newPass.TIR = GetValueOrDefault(dr("ntir"), "")
                    newPass.Transporter = GetValueOrDefault(dr("new1"), "")
                    newPass.Сorrect = GetValueOrDefault(dr("posted"), "")
                    newPass.CorrectDate = GetValueOrDefault(dr("postdate"), "")
                    _traceInfo &= vbNewLine & "Пропуск добавлен"
                    Exit While
                End While
                dr.Close()
                SQLCom.Dispose()
                ' If no pass row matched, execution continues to the consignment fallback below.
                If found Then
                    Return newPass
                End If
            Catch ex As SqlClient.SqlException
                _traceInfo &= vbNewLine & "ТЕКСТ Запроса" & SQLCom.CommandText
                Dim sex As SqlException = ex
                Do While sex IsNot Nothing
                    _traceInfo &= "====================SQL EXCEPTION===================="
                    _traceInfo &= vbNewLine & sex.ToString
                    _traceInfo &= "--------------------SQL EXCEPTION--------------------"
                    sex = TryCast(sex.InnerException, SqlException)
                Loop
                Throw ex
            End Try

            'Теперь Входная накладную если вдруг не найдена
            If Not String.IsNullOrEmpty(cid) Then
                ' Recursing with an empty pid forces the consignment branch, and the same trace
                ' string is passed along.
                Return GetPassItem(_sq, "", cid, _traceInfo)
            End If
            _traceInfo &= vbNewLine & "Пропуск НЕ ОБНАРУЖЕН"
            Return Nothing
        End If
    End Function

#End Region

#Region "Страшные стремные функции"

    'Наверняка есть неверно написанные
    Private Shared Function GetXMLDocument(ByRef dataReader As SqlDataReader, Optional zip As Integer = 0) As XmlDocument
        ' The message body comes from column "msg". The zip column decides whether it is inflated,
        ' and the zip argument is used when that value comes back as Nothing.
        Dim file As Byte() = CType(dataReader("msg"), Byte())
        Dim zipMode As Integer = CInt(If(dataReader.GetValue("zip", Nothing), zip))

        Dim nXMLDoc As New XmlDocument
        ' With no resolver, external DTDs or entities are not fetched while loading.
        nXMLDoc.XmlResolver = Nothing
        Dim cleanString As String = ""
        Try
            ' The text is prepared in order. Compressed data is inflated first. Leading bytes
            ' before the first '<' are dropped, then the bytes are decoded as UTF-8. Any leading
            ' characters before '<' are trimmed again. Finally every character that is neither
            ' ASCII nor Cyrillic is removed.
            cleanString = Regex.Replace(TrimData(Encoding.UTF8.GetString(TrimBiteData(If(zipMode > 0, Zlib.DecompressZlib(New IO.MemoryStream(file)), file)))), "[^\u0000-\u007F\p{IsCyrillic}]", String.Empty, RegexOptions.Multiline)
            nXMLDoc.LoadXml(cleanString)

        Catch ex As Exception
            Try
                ' The second attempt gives the same cleaned text to the LoadXmlExt extension.
                nXMLDoc.LoadXmlExt(Regex.Replace(TrimData(Encoding.UTF8.GetString(TrimBiteData(If(zipMode > 0, Zlib.DecompressZlib(New IO.MemoryStream(file)), file)))), "[^\u0000-\u007F\p{IsCyrillic}]", String.Empty, RegexOptions.Multiline))
            Catch ex2 As Exception
                Dim resStr = Regex.Replace(TrimData(Encoding.UTF8.GetString(TrimBiteData(If(zipMode > 0, Zlib.DecompressZlib(New IO.MemoryStream(file)), file)))), "[^\u0000-\u007F\p{IsCyrillic}]", String.Empty, RegexOptions.Multiline)
                ' The first exception is reported together with the cleaned text, then the second
                ' one is thrown.
                API.appsWebApi.TraceErrorDirectly(ex, resStr)
                Throw ex2
            End Try

        End Try
        Return nXMLDoc
    End Function

    ''' <summary>
    ''' Removes characters one at a time until a '&lt;' comes first. Text that contains no '&lt;'
    ''' ends up empty.
    ''' </summary>
    Private Shared Function TrimData(str As String) As String
        Do Until str.Length = 0
            If str.Substring(0, 1) = "<" Then Exit Do
            str = str.Substring(1)
        Loop
        Return str
    End Function

    ''' <summary>
    ''' Does the same on raw bytes, skipping until byte 60 ('&lt;') comes first. Input with no such
    ''' byte ends up as an empty array.
    ''' </summary>
    Private Shared Function TrimBiteData(str As Byte()) As Byte()
        Do Until str.Length = 0
            If str(0) = 60 Then Exit Do ' "<"
            str = str.Skip(1).ToArray
        Loop
        Return str
    End Function

#End Region

    ''' <summary>
    ''' Converts a column value to T and returns _def for DBNull or when conversion fails. A Decimal
    ''' is converted from text with '.' replaced by ','. For example, "12.5" becomes "12,5" before
    ''' CType parses it under the current culture. A Date requested as String comes back as ISO
    ''' round-trip text.
    ''' </summary>
    Friend Shared Function GetValueOrDefault(Of T)(_v As Object, _def As T) As T
        If IsDBNull(_v) Then
            Return _def
        Else
            Try
                If GetType(T) Is GetType(Decimal) Then Return CType(CObj(CStr(_v).Replace(".", ",")), T)
                If TypeOf _v Is Date And GetType(T) Is GetType(String) Then Return CType(CObj(CDate(_v).ToString("O")), T)
                Return CType(_v, T)
            Catch ex As Exception
                Return _def
            End Try
        End If
    End Function

    ''' <summary>
    ''' Uses the same conversions as GetValueOrDefault but is strict. It throws, naming the column,
    ''' when the value is DBNull or cannot be converted. _r is indexed late-bound, so it works with
    ''' any object that has a string indexer, such as a reader or a row.
    ''' </summary>
    Friend Shared Function GetValueFromDB(Of T)(_r As Object, prop As String) As T
        Dim value As Object = _r(prop)
        If IsDBNull(value) Then Throw New Exception(String.Format("Свойство {0} объекта datarow содержит DBNULL хотя по коду должно быть заполнено.", prop))
        Try
            If GetType(T) Is GetType(Decimal) Then Return CType(CObj(CStr(value).Replace(".", ",")), T)
            If TypeOf value Is Date And GetType(T) Is GetType(String) Then Return CType(CObj(CDate(value).ToString("O")), T)
            Return CType(value, T)
        Catch ex As Exception
            Throw New Exception(String.Format("Свойство {0} объекта datarow не может быть сконвертирована в заданный тип.", prop))
        End Try
    End Function

End Class
End Namespace
