' Checks this program's licences by binding a serial number to a machine fingerprint, a licence
' period and a product GUID. The period helpers turn either a date or a period/sub-period pair
' into a tagged period string, a readable label, and the first or last moment of that period.
' SerialIsValid builds the period string and expiry date for a given date. It then fingerprints
' the machine with GeneratPCNumber unless the options string allows any PC, and refuses virtual
' machines unless allowed. Finally it passes everything to ValidateRegistration, which recomputes
' the expected key with MD5 and compares it. GetFromInportString unpacks a pipe-separated import
' string into a SerialImporter.
Imports System.Net.NetworkInformation
Imports System.Text
Imports System.Management
Imports System.IO
Imports System.Security.Cryptography

Namespace API
''' <summary>
''' Класс обеспечивающий безопасность.
''' Методы проверки лицензий и серийный номеров, хеширования и кодирования.
''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.InteropServices.ComVisible(False)>
Friend Class SequrityCenter

#Region "Sertificat"

        ''' <summary>
        ''' Holds the four parts of an import string; the properties are untyped, so they hold
        ''' whatever strings GetFromInportString assigns.
        ''' </summary>
        Public Structure SerialImporter
            Public Property Serial
            Public Property Period
            Public Property AddObj
            Public Property MachineGUID
        End Structure

    ''' <summary>
    ''' Parts must come in the order period|machine GUID|serial|extra. Parts after a missing one
    ''' stay Nothing because the exception is swallowed, while parts already read stay set. For
    ''' example, "a|b" fills Period and MachineGUID only.
    ''' </summary>
    Friend Shared Function GetFromInportString(_str) As SequrityCenter.SerialImporter
        Dim ret As New SequrityCenter.SerialImporter
        Try
            Dim props As String() = _str.Split("|")
            ret.Period = props(0)
            ret.MachineGUID = props(1)
            ret.Serial = props(2)
            ret.AddObj = props(3)
        Catch ex As Exception

        End Try
        Return ret
    End Function

        ''' <summary>
        ''' Возвращет период действия лицензии в котором находится заданная дата
        ''' </summary>
        ''' <param name="PeriodId"> 0-Year, 1-Half-Year, 2-Quart, 3-Month</param>
        ''' <param name="_date"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
    Protected Friend Shared Function GetPeriodString(ByVal PeriodId As Integer, ByVal _date As Date) As String
        Dim ret As String = ""
        ' Builds the tag that ValidateRegistration hashes, so the exact text matters. For a date
        ' in May 2023 the tags are "!YR:0-2023!", "!HY:1-2023!", "!QL:2-2023!" and "!MH:5-2023!",
        ' with the month not zero-padded. An unknown PeriodId gives an empty string.
        Select Case PeriodId

            Case 0
                ret = "!YR:0-" & _date.Year & "!"
            Case 1
                ' Quarters 1 and 2 fall in the first half-year, and quarters 3 and 4 fall in the
                ' second.
                If DatePart(DateInterval.Quarter, _date) < 3 Then
                    ret = "!HY:" & "1-" & _date.Year & "!"
                Else
                    ret = "!HY:" & "2-" & _date.Year & "!"
                End If
            Case 2
                ret = "!QL:" & DatePart(DateInterval.Quarter, _date) & "-" & _date.Year & "!"
            Case 3
                ret = "!MH:" & DatePart(DateInterval.Month, _date) & "-" & _date.Year & "!"

        End Select
        Return ret
    End Function

        ''' <summary>
        ''' Получение текстового представления периода лицензий
        ''' </summary>
        ''' <param name="_periodString"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
    Protected Friend Shared Function GetHumanPeriodString(ByVal _periodString As String) As String
        Dim ret As String = ""
        ' Eleven characters is the length of the shortest tag, such as "!MH:1-2023!". Shorter
        ' input yields an empty label.
        If _periodString.Length < 11 Then
            Return ret
        End If
        Select Case Left(_periodString, 4)
            Case "!YR:"
                ' The year is read from characters 7–10, which works because year, half-year and
                ' quarter tags always have a one-digit sub-period before the dash.
                ret = "Год " & Mid(_periodString, 7, 4)
            Case "!HY:"
                Select Case Left(_periodString.Replace("!HY:", ""), 1)
                    Case "1"
                        ret = "1 полугодие " & Mid(_periodString, 7, 4)
                    Case "2"
                        ret = "2 полугодие " & Mid(_periodString, 7, 4)
                End Select
            Case "!QL:"
                Select Case Left(_periodString.Replace("!QL:", ""), 1)
                    Case "1"
                        ret = "1 Квартал " & Mid(_periodString, 7, 4)
                    Case "2"
                        ret = "2 Квартал " & Mid(_periodString, 7, 4)
                    Case "3"
                        ret = "3 Квартал " & Mid(_periodString, 7, 4)
                    Case "4"
                        ret = "4 Квартал " & Mid(_periodString, 7, 4)
                End Select
            Case "!MH:"
                ' Month tags may have two digits, so the fixed-position Mid read is not used here.
                ' For "!MH:12-2023!", the part after ":" is "12-2023!", which gives month "12" and
                ' year "2023" once "!" is stripped. The month name comes from the current culture.
                Dim m As String = _periodString.Split(":")(1).Split("-")(0)
                Dim y As Integer = _periodString.Split(":")(1).Split("-")(1).Replace("!", "")
                ret = (New DateTime(y, m, 1).ToString("MMMM yyyy"))
        End Select
        Return ret
    End Function
        ''' <summary>
        ''' Возвращает пользователю понятное описание периода
        ''' </summary>
        ''' <param name="PeriodId"></param>
        ''' <param name="_date"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
    Protected Friend Shared Function GetPeriodStringDescription(ByVal PeriodId As Integer, ByVal _date As Date) As String
        Dim ret As String = ""
        ' Produces the readable counterpart of GetPeriodString for the same PeriodId and date.
        ' Month names follow the current culture, and an unknown PeriodId gives an empty string.
        Select Case PeriodId

            Case 0
                ret = _date.Year & ""
            Case 1
                If DatePart(DateInterval.Quarter, _date) < 3 Then
                    ret = "1 полугодие " & _date.Year & ""
                Else
                    ret = "2 полугодие " & _date.Year & ""
                End If
            Case 2
                ret = DatePart(DateInterval.Quarter, _date) & " квартал " & _date.Year & ""
            Case 3
                ret = _date.ToString("MMMM") & " " & _date.Year & ""

        End Select
        Return ret
    End Function

        ''' <summary>
        ''' Возвращает последний день периода
        ''' </summary>
        ''' <param name="PeriodId"></param>
        ''' <param name="_date"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
    Protected Friend Shared Function GetExpireDate(ByVal PeriodId As Integer, ByVal _date As Date) As DateTime
        Dim ret As DateTime = DateTime.MinValue
        Dim d As DateTime
        Select Case PeriodId

            Case 0
                ' Each case finds the first day of the next period and steps back one day. The
                ' code after the Select then moves to the last millisecond of that day.
                d = New DateTime(_date.Year + 1, 1, 1)
                ret = d.AddDays(-1)
            Case 1
                If DatePart(DateInterval.Quarter, _date) < 3 Then
                    d = New DateTime(_date.Year, 7, 1)
                    ret = d.AddDays(-1)
                Else
                    d = New DateTime(_date.Year + 1, 1, 1)
                    ret = d.AddDays(-1)
                End If
            Case 2
                ' Quarter times 3 gives the quarter's last month. For 15 May, quarter 2 gives 1
                ' June; adding a month and subtracting a day gives 30 June.
                d = New DateTime(_date.Year, DatePart(DateInterval.Quarter, _date) * 3, 1)
                d = d.AddMonths(1)
                ret = d.AddDays(-1)
            Case 3
                d = New DateTime(_date.Year, DatePart(DateInterval.Month, _date), 1)
                d = d.AddMonths(1)
                ret = d.AddDays(-1)

        End Select
        ' Turns the last day at 00:00 into 23:59:59.999 of that day, so every moment of the final
        ' day compares as inside the period.
        d = ret.AddDays(1)
        Return d.AddMilliseconds(-1)

    End Function

        ''' <summary>
        ''' </summary>
        ''' <param name="PeriodId">0-год, 1-полугодие, 2-квартал, 3-месяц</param>
        ''' <param name="SubPeriodId"></param>
        ''' <param name="_year">соответстующее значение года например 1-кв. 2003 год. 
        ''' <remarks>последний день подпериода в 23:59:59</remarks>
        ''' </param>
        ''' <returns>Дата последнего дня периода</returns>
        ''' <remarks>Подсчет произволится согласно спецификации:
        ''' Квартал - 3 месяца (Например: 1-кв. 2003 год. )
        ''' Полугодие - 6 месяцев (Например: 1-п. 2003 год. от 1 января до 1 июля - на первые 6 месяцев)
        ''' Месяц - календарный 30 дневный месяц т.е. календарный месяц для текущей даты оставшееся количество месяцев 
        ''' Год - календарный 365 дневный год, отсчет с текущего дня . 
        '''</remarks>
    Protected Friend Shared Function GetExpireDate(ByVal PeriodId As Integer, ByVal SubPeriodId As Integer, ByVal _year As Integer) As DateTime
        Dim ret As DateTime = DateTime.MinValue
        Dim d As DateTime
        ' SubPeriodId is zero-based. For half-years, 0 means the first half and any other value
        ' means the second. Quarters use 0–3 and months use 0–11.
        Select Case PeriodId

            Case 0
                d = New DateTime(_year + 1, 1, 1)
                ret = d.AddDays(-1)
            Case 1
                If SubPeriodId = 0 Then
                    'Первое полугодие
                    d = New DateTime(_year, 7, 1)
                    ret = d.AddDays(-1)
                Else
                    'Второе полугодие
                    d = New DateTime(_year + 1, 1, 1)
                    ret = d.AddDays(-1)
                End If
            Case 2
                ' For quarter index 2 in 2003: the start is 1 July, adding three months gives 1
                ' October, and stepping back a day gives 30 September, which becomes 23:59:59.999
                ' below.
                d = New DateTime(_year, SubPeriodId * 3 + 1, 1)
                d = d.AddMonths(3)
                ret = d.AddDays(-1)
            Case 3
                d = New DateTime(_year, SubPeriodId + 1, 1)
                d = d.AddMonths(1)
                ret = d.AddDays(-1)

        End Select
        d = ret.AddDays(1)
        Return d.AddMilliseconds(-1)
    End Function
        ''' <summary>
        ''' Возвращает первый день периода
        ''' </summary>
        ''' <param name="PeriodId">0-год, 1-полугодие, 2-квартал, 3-месяц</param>
        ''' <param name="SubPeriodId"></param>
        ''' <param name="_year">соответстующее значение года например 1-кв. 2003 год. 
        ''' <remarks>первый день подпериода в 00:00:00 </remarks>
        ''' </param>
        ''' <returns>Дата первого дня периода</returns>
        ''' <remarks></remarks>
    Protected Friend Shared Function GetStartDate(ByVal PeriodId As Integer, ByVal SubPeriodId As Integer, ByVal _year As Integer) As DateTime
        Dim ret As DateTime = DateTime.MinValue
        ' Mirrors the SubPeriodId version of GetExpireDate and returns midnight of the first day.
        ' An unknown PeriodId returns DateTime.MinValue.
        Select Case PeriodId
            Case 0
                ret = New DateTime(_year, 1, 1)
            Case 1
                If SubPeriodId = 0 Then
                    'Первое полугодие
                    ret = New DateTime(_year, 1, 1)
                Else
                    'Второе полугодие
                    ret = New DateTime(_year, 7, 1)
                End If
            Case 2
                ret = New DateTime(_year, SubPeriodId * 3 + 1, 1)
            Case 3
                ret = New DateTime(_year, SubPeriodId + 1, 1)
        End Select
        Return ret
    End Function
        ''' <summary>
        ''' Возвращает первый день текущего периода
        ''' </summary>
        ''' <param name="PeriodId"></param>
        ''' <param name="_date"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
    Protected Friend Shared Function GetStartDate(ByVal PeriodId As Integer, ByVal _date As Date) As DateTime
        Dim ret As DateTime = DateTime.MinValue
        Select Case PeriodId

            Case 0
                ret = New DateTime(_date.Year, 1, 1)
            Case 1
                If DatePart(DateInterval.Quarter, _date) < 3 Then
                    ret = New DateTime(_date.Year, 1, 1)
                Else
                    ret = New DateTime(_date.Year, 7, 1)
                End If
            Case 2
                ' The quarter's last month minus two gives its first month. For 15 May, quarter 2
                ' gives 1 June, and going back two months gives 1 April.
                ret = (New DateTime(_date.Year, DatePart(DateInterval.Quarter, _date) * 3, 1)).AddMonths(-2)

            Case 3
                ret = New DateTime(_date.Year, DatePart(DateInterval.Month, _date), 1)

        End Select
        Return ret
    End Function

    ''' <summary>
    ''' Convenience overload that fingerprints the current machine and delegates to the full
    ''' overload.
    ''' </summary>
    Protected Friend Shared Function SerialIsValid(ByVal _date As DateTime, ByVal _serialNumber As String, ByVal _serialDatePeriod As Integer, ByVal _post As String, ByVal _progUID As String, ByVal Optional ShowMessage As Boolean = True) As Boolean

        SerialIsValid = SequrityCenter.SerialIsValid(GeneratPCNumber(), _date, _serialNumber, _serialDatePeriod, _post, _progUID, ShowMessage)
    End Function
    Protected Friend Shared Function SerialIsValid(ByVal _PCNumber As String, ByVal _date As DateTime, ByVal _serialNumber As String, ByVal _serialDatePeriod As Integer, ByVal _post As String, ByVal _progUID As String, ByVal Optional ShowMessage As Boolean = True) As Boolean

        ' Comparison binds tighter than Not, so this reads as "running on a virtual machine and
        ' the options lack IsAllowRunOnVirtualPC". The And evaluates both sides.
        If Not IsVirtualPC() = False And False = _post.Contains("IsAllowRunOnVirtualPC") Then
            MsgBox("Для корректной работе программы ее необходимо установить на физическую машина, запуск на виртуальной машине не возможен.")
            Return False
        End If
        ' Unless the options contain IsAnyPCInLocalNetwork, the caller's PC number is replaced by
        ' this machine's own fingerprint. This makes a key issued for another machine fail.
        If Not _post.Contains("IsAnyPCInLocalNetwork") Then
            _PCNumber = GeneratPCNumber()
        End If
        Dim res As Boolean = False
        Dim ExpireDate As DateTime = DateTime.MinValue
        Dim PeriodString As String
        PeriodString = GetPeriodString(_serialDatePeriod, _date)

        ExpireDate = GetExpireDate(_serialDatePeriod, _date)

        ' New Guid throws when _progUID is not a GUID string, and that exception is not caught
        ' here.
        res = ValidateRegistration(PeriodString, _PCNumber, New Guid(_progUID), _post, _serialNumber)

        ' Warns only for a valid key whose period ends within 15 days of _date. The day count in
        ' the message ignores the time part of _date.
        If Not Date.Compare(ExpireDate, DateTime.MinValue) = 0 And res = True Then
            If ShowMessage Then
                If Math.Abs(DateDiff(DateInterval.Day, ExpireDate, _date)) <= 15 Then
                    MsgBox("Лицензия на текущий серийный номер истекает через " & Math.Abs(DateDiff(DateInterval.Day, ExpireDate, Date.Parse(_date.ToShortDateString))) & " день(дней).")
                End If
            End If
        End If
        Return res
    End Function


    ''' <summary>
    ''' Функция генерации уникального номера компьютера на основе информации службы WMI
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Friend Shared Function GeneratPCNumber() As String
        Dim sNumber As String = ""
        Dim sNumberMAC As String = ""
        Dim strSerialNumber As String = ""
        Dim strUsername As String = ""
        Dim strInstallDate As String = ""
        Dim strUUID As String = ""

        ' Only the first interface that the OS lists contributes its Id and MAC. Any change in
        ' that order, or in the hashed inputs below, changes the fingerprint and with it every key
        ' validated against it.
        Dim nics = NetworkInterface.GetAllNetworkInterfaces
        For Each n In nics
            sNumber = n.Id
            sNumberMAC = n.GetPhysicalAddress.ToString
            Exit For
        Next

        Dim wnics As New ManagementObjectSearcher("Select * from Win32_OperatingSystem")
        ' If WMI returns several instances, the last one's values win.
        For Each o As ManagementObject In wnics.Get
            strUsername = TryCast(o.Properties("RegisteredUser").Value, String)
            strSerialNumber = TryCast(o.Properties("SerialNumber").Value, String)
            strInstallDate = TryCast(o.Properties("InstallDate").Value, String)
        Next
        wnics = New ManagementObjectSearcher("Select * from Win32_ComputerSystemProduct")
        For Each o As ManagementObject In wnics.Get
            strUUID = TryCast(o.Properties("UUID").Value, String)
        Next

        Dim _md As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()

        Dim hash As Byte()

        Dim bytesToBeHashed As New List(Of Byte)


        bytesToBeHashed.AddRange(Encoding.UTF8.GetBytes(sNumber))
        bytesToBeHashed.AddRange(Encoding.UTF8.GetBytes(sNumberMAC))
        bytesToBeHashed.AddRange(Encoding.UTF8.GetBytes(strSerialNumber))
        ' Only the user name is checked; when it is empty, it is left out instead of hashed.
        If Not String.IsNullOrEmpty(strUsername) Then
            bytesToBeHashed.AddRange(Encoding.UTF8.GetBytes(strUsername))
        End If
        bytesToBeHashed.AddRange(Encoding.UTF8.GetBytes(strInstallDate))
        bytesToBeHashed.AddRange(Encoding.UTF8.GetBytes(strUUID))

        hash = _md.ComputeHash(bytesToBeHashed.ToArray)
        ' The 16 MD5 bytes become 32 uppercase hex characters, which is the form passed to
        ' ValidateRegistration as the machine key.
        Return String.Concat(Array.ConvertAll(hash, Function(b As Byte) b.ToString("X2")))

    End Function

    ''' <summary>
    ''' Возвращает информацию о том, является ли главный компьютер виртуальным 
    ''' </summary>
    ''' <returns>true, если виртуальный, false если физический</returns>
    ''' <remarks></remarks>
    <DebuggerHidden>
    Protected Friend Shared Function IsVirtualPC() As Boolean
        Using mos As New ManagementObjectSearcher("Select * from Win32_ComputerSystem")
            Using moc As ManagementObjectCollection = mos.Get()

                ' Treats the machine as virtual when the manufacturer is exactly "microsoft
                ' corporation" or names a hypervisor vendor, or when the model contains "virtual".
                ' The comparisons are done in lower case.
                For Each mo As Object In moc
                    Dim mf = mo("Manufacturer").ToString.ToLower
                    If mf = "microsoft corporation" OrElse mf.Contains("vmware") OrElse mo("Model").ToString.ToLower.Contains("virtual") Then
                        Return True
                    End If
                Next
            End Using

        End Using
        Return False
    End Function

    ''' <summary>
    ''' Функция проверки лицензионного номера
    ''' </summary>
    ''' <param name="PeroidKey">Двоичный период лицензии на программу</param>
    ''' <param name="SecretKey">Уникальный ключ (номер) лицензий данного компьютера</param>
    ''' <param name="productId">Guid программы для которой проверяется лицензия </param>
    ''' <param name="registrationKey">Зарегистрированный ключ, направляется пользователю для последующей личных кредитований </param>
    ''' <returns>
    ''' ПРИМЕЧАНИЕ Параметры могут необходимомо передавать в определеенном порядке и количестве приведённом выше в описании
    ''' </returns>
    ''' <remarks></remarks>
    <DebuggerHidden>
    Protected Shared Function ValidateRegistration(ByVal PeroidKey As String, ByVal SecretKey As String, ByVal productId As Guid, ByVal _Post As String, ByVal registrationKey As String) As Boolean
        Dim globalSalt As String = "<LICENSE_SALT_PLACEHOLDER>"
        Dim hasher As MD5 = MD5.Create()
        Dim isValid As Boolean = False
        Try

            Dim bytesToBeHashed As New List(Of Byte)

            ' The hash input order is options, period tag, PC number without dashes, product GUID
            ' bytes, then the salt. Keys must be generated with the same order and encoding, or no
            ' key will match.
            bytesToBeHashed.AddRange(Encoding.UTF8.GetBytes(_Post))
            bytesToBeHashed.AddRange(Encoding.UTF8.GetBytes(PeroidKey))
            bytesToBeHashed.AddRange(Encoding.UTF8.GetBytes(SecretKey.Replace("-", "")))
            bytesToBeHashed.AddRange(productId.ToByteArray())
            bytesToBeHashed.AddRange(Encoding.UTF8.GetBytes(globalSalt))


            Dim hash As Byte() = hasher.ComputeHash(bytesToBeHashed.ToArray)

            ' The MD5 hex is parsed as a 32-digit GUID and printed back in dashed 8-4-4-4-12 form
            ' in upper case. The comparison is case-sensitive, so a key typed in lower case or
            ' without dashes is rejected.
            isValid = New Guid(String.Concat(Array.ConvertAll(hash, Function(b As Byte) b.ToString("X2")))).ToString().ToUpper.Equals(registrationKey)

        Finally : hasher.Dispose()
        End Try
        Return isValid
    End Function

#End Region


End Class
End Namespace
