' Period keys, period boundaries, machine fingerprints and serial-number checks for licensing. A
' period id (0 year, 1 half-year, 2 quarter, 3 month) plus a date becomes a "!XX:n-yyyy!" key
' through GetPeriodString and an end moment through GetExpireDate. SerialIsValid joins these with
' the hardware hash from GeneratPCNumber, a product GUID and the post string, and
' ValidateRegistration hashes them into the expected key. The other helpers turn keys into
' readable Russian labels, give period start and end dates from a year and sub-period index, and
' split an imported "|" separated serial record.
Imports Microsoft.VisualBasic
Imports System
Imports System.Management
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports System.Net.NetworkInformation

Namespace API
''' <summary>
''' ComVisible(False) keeps this all-Shared helper class hidden from COM clients.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class SequrityCenter

    ''' <summary>
    ''' Half-year is chosen by calendar quarter: quarters 1–2 give 1 and 3–4 give 2. For 2011-11-15
    ''' the ids 0–3 give "!YR:0-2011!", "!HY:2-2011!", "!QL:4-2011!" and "!MH:11-2011!". Any other
    ''' id returns "".
    ''' </summary>
    Protected Friend Shared Function GetPeriodString(ByVal PeriodId As Integer, ByVal _date As DateTime) As String
        Dim str As String = ""

        Select Case PeriodId

            Case 0 ' Year !YR:0-2011!
                str = "!YR:0-" & _date.Year & "!"

            Case 1 ' Half-year !HY:2-2011!
                If DatePart(DateInterval.Quarter, _date) < 3 Then
                    str = "!HY:1-" & _date.Year & "!"
                Else
                    str = "!HY:2-" & _date.Year & "!"
                End If


            Case 2 ' Quarter !QL:4-2011!
                str = "!QL:" & DatePart(DateInterval.Quarter, _date) & "-" & _date.Year & "!"

            Case 3 ' Month !MH:11-2011!
                str = "!MH:" & DatePart(DateInterval.Month, _date) & "-" & _date.Year & "!"
        End Select

        Return str
    End Function

    Protected Friend Shared Function GetHumanPeriodString(ByVal _periodString As String) As String
        Dim str As String = ""

        ' Eleven characters is the length of the shortest key, such as "!YR:0-2011!" or
        ' "!MH:1-2011!". Shorter input, or an unknown prefix, yields "".
        If _periodString.Length < 11 Then
            Return str
        End If

        Select Case Left(_periodString, 4)
            Case "!YR:" ' Year
                ' Mid is 1-based, so characters 7–10 of "!YR:0-2011!" are "2011". This fixed slice
                ' only fits keys with a one-digit sub-period.
                str = "Год " & Mid(_periodString, 7, 4)

            Case "!HY:" ' Half-year
                Select Case Left(_periodString.Replace("!HY:", ""), 1)
                    Case "1"
                        str = "1 полугодие " & Mid(_periodString, 7, 4)
                    Case "2"
                        str = "2 полугодие " & Mid(_periodString, 7, 4)
                End Select

            Case "!QL:" ' Quarter !QL:4-2011!
                Select Case Left(_periodString.Replace("!QL:", ""), 1)
                    Case "1"
                        str = "1 Квартал " & Mid(_periodString, 7, 4)
                    Case "2"
                        str = "2 Квартал " & Mid(_periodString, 7, 4)
                    Case "3"
                        str = "3 Квартал " & Mid(_periodString, 7, 4)
                    Case "4"
                        str = "4 Квартал " & Mid(_periodString, 7, 4)
                End Select

            Case "!MH:" ' Month !MH:11-2011!
                ' Month keys can have two digits, so they are split instead of sliced.
                ' "!MH:11-2011!" gives "11-2011!", then m = "11" and y = "2011" once the trailing
                ' "!" is removed.
                Dim m As String = _periodString.Split(":")(1).Split("-")(0)
                Dim y As String = _periodString.Split(":")(1).Split("-")(1).Replace("!", "")
                ' The strings are converted to integers implicitly. The month name comes from the
                ' current culture.
                str = (New DateTime(y, m, 1)).ToString("MMMM yyyy")
        End Select

        Return str
    End Function

    ''' <summary>
    ''' Gives the same period as GetPeriodString but as display text. For a year it is only the
    ''' number, and for a month it is the culture month name followed by the year.
    ''' </summary>
    Protected Friend Shared Function GetPeriodStringDescription(ByVal PeriodId As Integer, ByVal _date As DateTime) As String
        Dim str As String = ""

        Select Case PeriodId

            Case 0 ' Year
                str = _date.Year

            Case 1 ' Half-year
                If DatePart(DateInterval.Quarter, _date) < 3 Then
                    str = "1 полугодие " & _date.Year
                Else
                    str = "2 полугодие " & _date.Year
                End If

            Case 2 ' Quarter !QL:4-2011!
                str = DatePart(DateInterval.Quarter, _date) & " квартал " & _date.Year

            Case 3 ' Month !MH:11-2011!
                str = _date.ToString("MMMM") & " " & _date.Year
        End Select

        Return str
    End Function

    ''' <summary>
    ''' Returns the last millisecond of the period that holds _date. Example for quarter with
    ''' 2011-11-15: quarter 4 gives 1 Dec, plus one month gives 1 Jan 2012, minus a day gives 31
    ''' Dec. The closing steps then give 2011-12-31 23:59:59.999.
    ''' </summary>
    Protected Friend Shared Function GetExpireDate(ByVal PeriodId As Integer, ByVal _date As DateTime) As DateTime
        Dim retDate As DateTime = DateTime.MinValue

        Select Case PeriodId
            Case 0 ' Year
                retDate = New DateTime(_date.Year + 1, 1, 1).AddDays(-1)

            Case 1 ' Half-year !HY:2-2011!
                If DatePart(DateInterval.Quarter, _date) < 3 Then
                    retDate = New DateTime(_date.Year, 7, 1).AddDays(-1)
                Else
                    retDate = New DateTime(_date.Year + 1, 1, 1).AddDays(-1)
                End If

            Case 2 ' Quarter !QL:4-2011!
                retDate = New DateTime(_date.Year, DatePart(DateInterval.Quarter, _date) * 3, 1)
                retDate = retDate.AddMonths(1)
                retDate = retDate.AddDays(-1)

            Case 3 ' Month !MH:11-2011!
                retDate = New DateTime(_date.Year, DatePart(DateInterval.Month, _date), 1)
                retDate = retDate.AddMonths(1)
                retDate = retDate.AddDays(-1)
        End Select
        ' Adding one day and subtracting one millisecond moves the date-only end to the last
        ' instant of that day. Every period therefore ends just before midnight.
        retDate = retDate.AddDays(1)
        retDate = retDate.AddMilliseconds(-1)

        Return retDate
    End Function

    ''' <summary>
    ''' SubPeriodId is zero-based: a half-year of 0 is the first half and any other value is the
    ''' second. Quarters are 0–3 and months 0–11. Example: quarter 1 in 2011 starts 1 Apr, plus
    ''' three months is 1 Jul, minus a day is 30 Jun, so the result is 2011-06-30 23:59:59.999.
    ''' </summary>
    Protected Friend Shared Function GetExpireDate(ByVal PeriodId As Integer, ByVal SubPeriodId As Integer, ByVal _year As Integer) As DateTime
        Dim retDate As DateTime = DateTime.MinValue

        Select Case PeriodId
            Case 0 ' Year
                retDate = New DateTime(_year + 1, 1, 1).AddDays(-1)

            Case 1 ' Half-year
                If SubPeriodId = 0 Then
                    retDate = New DateTime(_year, 7, 1).AddDays(-1)
                Else
                    retDate = New DateTime(_year + 1, 1, 1).AddDays(-1)
                End If

            Case 2 ' Quarter
                retDate = New DateTime(_year, (SubPeriodId * 3) + 1, 1)
                retDate = retDate.AddMonths(3)
                retDate = retDate.AddDays(-1)

            Case 3 ' Month
                retDate = New DateTime(_year, SubPeriodId + 1, 1)
                retDate = retDate.AddMonths(1)
                retDate = retDate.AddDays(-1)
        End Select
        retDate = retDate.AddDays(1)
        retDate = retDate.AddMilliseconds(-1)

        Return retDate
    End Function


    ''' <summary>
    ''' This is the start partner of the three-argument GetExpireDate and uses the same zero-based
    ''' SubPeriodId. The result is always midnight on the first day of the period.
    ''' </summary>
    Protected Friend Shared Function GetStartDate(ByVal PeriodId As Integer, ByVal SubPeriodId As Integer, ByVal _year As Integer) As DateTime
        Dim retDate As DateTime = DateTime.MinValue

        Select Case PeriodId
            Case 0 ' Year
                retDate = New DateTime(_year, 1, 1)

            Case 1 ' Half-year
                If SubPeriodId = 0 Then
                    retDate = New DateTime(_year, 1, 1)
                Else
                    retDate = New DateTime(_year, 7, 1)
                End If

            Case 2 ' Quarter
                retDate = New DateTime(_year, (SubPeriodId * 3) + 1, 1)

            Case 3 ' Month
                retDate = New DateTime(_year, SubPeriodId + 1, 1)
        End Select

        Return retDate
    End Function

  
    Protected Friend Shared Function GetStartDate(ByVal PeriodId As Integer, ByVal _date As DateTime) As DateTime
        Dim retDate As DateTime = DateTime.MinValue
        Select Case PeriodId
            Case 0 ' Year
                retDate = New DateTime(_date.Year, 1, 1)

            Case 1 ' Half-year !HY:2-2011!
                If DatePart(DateInterval.Quarter, _date) < 3 Then
                    retDate = New DateTime(_date.Year, 1, 1)
                Else
                    retDate = New DateTime(_date.Year, 7, 1)
                End If

            Case 2 ' Quarter !QL:4-2011!
                ' The quarter's last month minus two months gives its first month. For November,
                ' quarter 4 gives month 12, and going back two months gives 1 Oct.
                retDate = New DateTime(_date.Year, DatePart(DateInterval.Quarter, _date) * 3, 1).AddMonths(-2)

            Case 3 ' Month !MH:11-2011!
                retDate = New DateTime(_date.Year, DatePart(DateInterval.Month, _date), 1)
        End Select
        Return retDate
    End Function
    ''' <summary>
    ''' Validates against this machine's own fingerprint.
    ''' </summary>
    Protected Friend Shared Function SerialIsValid(ByVal _date As DateTime, ByVal _serialNumber As String, ByVal _serialDatePeriod As Integer, ByVal _post As String, ByVal _progUID As String, Optional ByVal ShowMessage As Boolean = True) As Boolean
        Return SerialIsValid(GeneratPCNumber, _date, _serialNumber, _serialDatePeriod, _post, _progUID, ShowMessage)
    End Function
    ''' <summary>
    ''' The virtual-machine refusal and its message appear whatever ShowMessage is. ShowMessage only
    ''' controls the expiry warning.
    ''' </summary>
    Protected Friend Shared Function SerialIsValid(ByVal _PCNumber As String, ByVal _date As DateTime, ByVal _serialNumber As String, ByVal _serialDatePeriod As Integer, ByVal _post As String, ByVal _progUID As String, Optional ByVal ShowMessage As Boolean = True) As Boolean

        If IsVirtualPC() And Not _post.Contains("IsAllowRunOnVirtualPC") Then
            MsgBox("Для корректной работе программы ее необходимо установить на физическую машина, запуск на виртуальной машине не возможен.")
            Return False
        End If

        ' A caller-supplied _PCNumber is kept only when the post string contains
        ' "IsAnyPCInLocalNetwork". Otherwise the local fingerprint replaces it.
        If Not _post.Contains("IsAnyPCInLocalNetwork") Then
            _PCNumber = GeneratPCNumber()
        Else

        End If

        Dim StrPeriod As String = ""
        Dim ExpireDate As DateTime = DateTime.MinValue

        ' The period key and the expiry both come from the same period id and date. A serial
        ' therefore matches only while _date falls in the period the key was issued for.
        StrPeriod = SequrityCenter.GetPeriodString(_serialDatePeriod, _date)
        ExpireDate = SequrityCenter.GetExpireDate(_serialDatePeriod, _date)

        Dim IsValidCurentSerial As Boolean = SequrityCenter.ValidateRegistration(StrPeriod, _PCNumber, New Guid(_progUID), _post, _serialNumber)

        If ExpireDate <> DateTime.MinValue And IsValidCurentSerial And ShowMessage Then
            ' The warning appears when _date is within 15 days of the period's last moment. For
            ' example, 20 Dec with a quarterly serial falls in that window. The shown count uses
            ' _date with its time removed.
            If Math.Abs(DateDiff(DateInterval.Day, ExpireDate, _date)) <= 15 Then
                MsgBox("Лицензия на текущий серийный номер истекает через " & Math.Abs(DateDiff(DateInterval.Day, ExpireDate, DateTime.Parse(_date.ToShortDateString))) & " день(дней).")
            End If
        End If

        Return IsValidCurentSerial
    End Function

    ''' <summary>
    ''' The result is a 32-character upper-case hex MD5 of this machine's traits. The fields are
    ''' hashed in a fixed order as UTF-8: adapter Id, MAC, Windows serial, registered owner (skipped
    ''' when empty), install date and product UUID. Changing the order, encoding or the set of
    ''' fields changes every fingerprint, and serials issued for the old value would stop matching.
    ''' </summary>
    Protected Friend Shared Function GeneratPCNumber() As String
        Dim retVal As String
        Dim Device_Id As String = ""
        Dim MAC_Address As String = ""
        Dim Win_Serial As String = ""
        Dim Win_Registered_Owner As String = ""
        Dim Win_Install_Date As String = ""
        Dim Machine_Guid As String = ""
        Dim Secret_Key As String = "<PC_SECRET_KEY>"

        Dim As_Network_Interface() As System.Net.NetworkInformation.NetworkInterface = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        ' Only the first interface in the list returned is used.
        For Each oNetworkAdapter As System.Net.NetworkInformation.NetworkInterface In As_Network_Interface
            Device_Id = oNetworkAdapter.Id
            MAC_Address = oNetworkAdapter.GetPhysicalAddress.ToString
            Exit For
        Next

        Dim oMosWin32OperationgSystem As New ManagementObjectSearcher("Select * from Win32_OperatingSystem")
        Dim oBaseInfo As ManagementObject
        ' If several objects come back, the last one's values are kept.
        For Each oBaseInfo In oMosWin32OperationgSystem.Get()
            Win_Registered_Owner = TryCast(oBaseInfo.Properties("RegisteredUser").Value, String)
            Win_Serial = TryCast(oBaseInfo.Properties("SerialNumber").Value, String)
            Win_Install_Date = TryCast(oBaseInfo.Properties("InstallDate").Value, String)
        Next

        oMosWin32OperationgSystem = New ManagementObjectSearcher("Select * from Win32_ComputerSystemProduct")
        For Each oBaseInfo In oMosWin32OperationgSystem.Get()
            Machine_Guid = TryCast(oBaseInfo.Properties("UUID").Value, String)
        Next

        Dim ResiveData As MD5 = MD5.Create()
        Dim HashData As Byte()
        Dim MyData As New List(Of Byte)

        MyData.AddRange(Encoding.UTF8.GetBytes(Device_Id))

        MyData.AddRange(Encoding.UTF8.GetBytes(MAC_Address))
        MyData.AddRange(Encoding.UTF8.GetBytes(Win_Serial))
        If Not String.IsNullOrEmpty(Win_Registered_Owner) Then
            MyData.AddRange(Encoding.UTF8.GetBytes(Win_Registered_Owner))
        End If
        MyData.AddRange(Encoding.UTF8.GetBytes(Win_Install_Date))
        MyData.AddRange(Encoding.UTF8.GetBytes(Machine_Guid))

        HashData = ResiveData.ComputeHash(MyData.ToArray)

        retVal = String.Concat(Array.ConvertAll(HashData, Function(b) b.ToString("X2")))

        Return retVal
    End Function

    ''' <summary>
    ''' DebuggerHidden keeps the debugger from stepping into this method.
    ''' </summary>
    <DebuggerHidden()> _
    Protected Friend Shared Function IsVirtualPC() As Boolean

        Using searcher As New ManagementObjectSearcher("Select * from Win32_ComputerSystem")
            Using info = searcher.Get()
                For Each PCSysInfo As Object In info
                    ' Lower-casing makes the checks case-insensitive. The manufacturer must equal
                    ' "microsoft corporation" exactly, while "vmware" and, in the model, "virtual"
                    ' only need to appear somewhere. The first matching object returns True.
                    Dim Manufacturer As String = PCSysInfo("Manufacturer").ToString.ToLower

                    If Manufacturer = "microsoft corporation" OrElse Manufacturer.Contains("vmware") OrElse PCSysInfo("Model").ToString.ToLower().Contains("virtual") Then
                        Return True
                    End If
                Next
            End Using
        End Using


        Return False
    End Function

    ''' <summary>
    ''' The properties have no As clause, so each one is typed Object.
    ''' </summary>
    Structure SerialImporter
        Public Property Serial
        Public Property Period
        Public Property AddObj
        Public Property MachineGUID
    End Structure

    ''' <summary>
    ''' SecretKey receives the PC number, with its hyphens removed before hashing. The hash input
    ''' is: post, period key, PC number, the product GUID's raw bytes, then an internal constant.
    ''' </summary>
    <DebuggerHidden()> _
    Protected Shared Function ValidateRegistration(ByVal PeroidKey As String, ByVal SecretKey As String, ByVal productId As Guid, ByVal _Post As String, ByVal registrationKey As String) As Boolean
        Dim Secret_Key As String = "<REGISTRATION_SECRET_KEY>"
        Dim ResiveData As MD5 = MD5.Create()
        Dim HashData As Byte()

        Dim MyData As New List(Of Byte)
        Dim retKey As String


        Try
            MyData.AddRange(Encoding.UTF8.GetBytes(_Post))
            MyData.AddRange(Encoding.UTF8.GetBytes(PeroidKey))
            MyData.AddRange(Encoding.UTF8.GetBytes(SecretKey.Replace("-", "")))
            MyData.AddRange(productId.ToByteArray)
            MyData.AddRange(Encoding.UTF8.GetBytes(Secret_Key))

            HashData = ResiveData.ComputeHash(MyData.ToArray)

            retKey = String.Concat(Array.ConvertAll(HashData, Function(b) b.ToString("X2")))
            ' The 32 hex digits are parsed as a GUID and printed back in hyphenated 8-4-4-4-12
            ' form, upper-cased, with the digit order unchanged. registrationKey must match this
            ' form exactly, since the comparison is case-sensitive.
            Return (New Guid(retKey)).ToString().ToUpper().Equals(registrationKey)
        Finally
            ' The MD5 instance is disposed even when hashing or the GUID parse throws. Such an
            ' exception still reaches the caller.
            ResiveData.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' _str is untyped, so Split is late-bound. The expected layout is
    ''' Period|MachineGUID|Serial|AddObj.
    ''' </summary>
    Friend Shared Function GetFromInportString(ByVal _str) As SerialImporter
        Dim rtStr As New SerialImporter
        Try
            Dim Arr As String() = _str.Split("|")
            rtStr.Period = Arr(0)
            rtStr.MachineGUID = Arr(1)
            rtStr.Serial = Arr(2)
            rtStr.AddObj = Arr(3)
        Catch ex As Exception

        End Try
        Return rtStr
    End Function
End Class
End Namespace
