' Extension methods for reflection, NameValueCollection, dates, SQL commands, JSON, DataTable
' conversion, data records and strings, plus a shared file logger. The SQL helpers work as a pair:
' the Universal*Command functions build statement text from an object's public property names, and
' FillParameters binds each @name found in CommandText to the property of the same name. Logging
' keeps one shared StreamWriter that opens on the first write and stays open.
' ChangeSettingFilePath closes that writer so the next write reopens at the new path. Nothing is
' written until IsActivate is set to True.
Imports System.Runtime.CompilerServices
Imports System.IO
Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Windows
Imports Newtonsoft.Json

Public Module TypeExtensions
    ''' <summary>
    ''' Функция посика всех пронаследованных типов от базового
    ''' </summary>
    <Extension()>
    Function GetDerivedTypes(baseType As Type) As List(Of Type)
        ' Only the executing assembly is scanned, so derived types defined in other assemblies are
        ' not returned.
        Dim types() As Type = System.Reflection.Assembly.GetExecutingAssembly.GetTypes
        Dim derivedTypes As New List(Of Type)
        For Each t In types
            ' This resolves to the module's generic-aware IsSubclassOf below, so an open generic
            ' base such as List(Of ) also matches classes built on any closed List.
            If IsSubclassOf(t, baseType) Then derivedTypes.Add(t)
        Next
        Return derivedTypes
    End Function

    <Extension()>
    Function IsSubclassOf(type As [Type], baseType As [Type]) As Boolean
        ' A type never counts as its own subclass, and a Nothing on either side gives False.
        If type Is Nothing OrElse baseType Is Nothing OrElse type = baseType Then Return False

        If Not baseType.IsGenericType Then
            ' A generic type checked against a non-generic base skips the definition step and goes
            ' straight to the base-chain walk.
            If type.IsGenericType Then GoTo SkipToBase
            Return type.IsSubclassOf(baseType)
        End If

        ' Comparing open definitions means that for base List(Of String), a class inheriting
        ' List(Of Integer) matches: its base List(Of Integer) becomes List(Of T), which equals the
        ' base's definition.
        baseType = baseType.GetGenericTypeDefinition()
SkipToBase:
        ' The walk starts at the direct base, so the type itself is never compared.
        type = type.BaseType
        Dim objectType As Type = GetType(Object)

        ' The loop stops before reaching Object, so Object itself is never compared in this walk.
        While type <> objectType AndAlso type IsNot Nothing
            Dim curType As Type = If(type.IsGenericType, type.GetGenericTypeDefinition(), type)

            If curType = baseType Then
                Return True
            End If

            type = type.BaseType
        End While

        Return False
    End Function
End Module

Public Module NameValueCollectionExtensions
    <Extension>
    Public Function RemoveElem(value As Specialized.NameValueCollection, key As String) As Specialized.NameValueCollection
        ' The same collection is returned so calls can be chained.
        If value.AllKeys.Contains(key) Then
            value.Remove(key)
        End If
        Return value
    End Function
    <Extension>
    Public Function AddElem(item As Specialized.NameValueCollection, key As String, value As Object) As Specialized.NameValueCollection
        ' Nothing or blank values are skipped, so an existing entry under the key keeps its old
        ' value.
        If value IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(CStr(value)) Then
            If Not item.AllKeys.Contains(key) Then
                item.Add(key, CStr(value))
            Else
                ' The indexer replaces every value stored under the key instead of appending a
                ' second one.
                item(key) = CStr(value)
            End If
        End If

        Return item

    End Function
End Module

Public Module DateTimeExtensions

    <Extension()>
    Function FirstDayOfMonth(value As DateTime) As DateTime
        ' The time of day is dropped, so the result is midnight on day 1.
        Return New DateTime(value.Year, value.Month, 1)
    End Function

    <Extension()>
    Function LastDayOfMonth(value As DateTime) As DateTime
        ' DaysInMonth handles month length and leap years, so February of a leap year gives day
        ' 29, at midnight.
        Return New DateTime(value.Year, value.Month, DateTime.DaysInMonth(value.Year, value.Month))
    End Function

    ''' <summary>
    ''' Return the first day of the week that the specified
    ''' date is in. 
    ''' </summary>
    <Extension()>
    Function StartOfWeek(dt As DateTime, Optional _startOfWeek As DayOfWeek = DayOfWeek.Monday) As DateTime
        ' DayOfWeek runs from Sunday=0 to Saturday=6, and adding 7 keeps the sum non-negative
        ' before Mod. For a Sunday with a Monday start, (7 + 0 - 1) Mod 7 = 6, so the result is
        ' six days back; for a Wednesday it is (7 + 2) Mod 7 = 2.
        Dim diff As Integer = (7 + (dt.DayOfWeek - _startOfWeek)) Mod 7
        ' .Date drops the time, so the week starts at midnight.
        Return dt.AddDays(-1 * diff).Date

    End Function
    <Extension()>
    Function EndOfWeek(dt As DateTime, Optional _startOfWeek As DayOfWeek = DayOfWeek.Monday) As DateTime
        ' The result is midnight at the start of the following week, which works as an exclusive
        ' upper bound.
        Return StartOfWeek(dt, _startOfWeek).AddDays(7)
    End Function
    <Extension()>
    Function StartOfYear(dt As DateTime, Optional _startOfWeek As DayOfWeek = DayOfWeek.Monday) As DateTime
        ' The result is midnight on January 1 of the same year.
        Return New DateTime(dt.Year, 1, 1)
    End Function

End Module

Public Module SQLCommandExtensions
    <Extension()>
    Function FillParameters(ByRef command As SqlClient.SqlCommand, obj As Object, Optional ConvertToDBNull As Boolean = False) As Boolean
        ' The pattern matches @ followed by any word characters, wherever it appears in the text,
        ' including inside string literals. "@@ROWCOUNT" gives the matches "@" and "@ROWCOUNT",
        ' and each binds only if a property of that name exists.
        Dim SQLParamnames As New Regex("\@\w*")

        Dim t As Type = obj.GetType

        Dim props() As Reflection.PropertyInfo = t.GetProperties()
        ' Bindable names are the public properties of the runtime type, not of the declared type.
        Dim availablefileds = (From f In props Where Not f.Name.StartsWith("WELLATRA_") Select f.Name)

        For Each par As Match In SQLParamnames.Matches(command.CommandText)
            Dim parName As String = par.Value.Remove(0, 1)
            ' Names are matched case-sensitively against property names. Properties starting with
            ' WELLATRA_ are never bound.
            If availablefileds.Contains(parName) AndAlso Not command.Parameters.Contains(par.Value) Then
                Dim value = t.GetProperty(parName).GetValue(obj, Nothing)
                ' With ConvertToDBNull, False becomes NULL while True is kept, so a false flag is
                ' stored as NULL.
                If ConvertToDBNull AndAlso TypeOf value Is Boolean Then value = If(value = False, DBNull.Value, True)
                ' After the Boolean step, any Nothing becomes DBNull.
                If ConvertToDBNull Then value = If(value, DBNull.Value)
                ' Empty or whitespace-only strings are also sent as NULL when ConvertToDBNull is
                ' set.
                If ConvertToDBNull AndAlso TypeOf value Is String AndAlso String.IsNullOrWhiteSpace(value) Then value = DBNull.Value

                ' AddWithValue infers the SQL type from the runtime value.
                command.Parameters.AddWithValue(par.Value, value)
            End If

        Next

        ' The method only ever returns True; any failure surfaces as an exception.
        Return True
    End Function
    <Extension()>
    Function UniversalInsertCommand(ByRef command As SqlClient.SqlCommand, obj As Object, tableName As String) As String
        ' Only the text is built here; the command object is not changed. FillParameters binds the
        ' @names once this text is the command's CommandText.
        Dim t As Type = obj.GetType
        Dim props() As Reflection.PropertyInfo = t.GetProperties()
        ' Columns and @parameters are built from the same list in the same order, so each column
        ' lines up with its parameter. Properties starting with WELLATRA_ are left out.
        Dim availablefields = (From f In props Where Not f.Name.StartsWith("WELLATRA_") Select f.Name)

        Dim fieldsText = String.Join(",", availablefields)
        Dim variablesText = String.Join(",", (From f In availablefields Select "@" & f))

        ' Names keep their case, so each @parameter matches its property. Example: table Users with
        ' property Name gives "insert into Users  (Name) values (@Name)".
        Return $"insert into {tableName}  ({fieldsText}) values ({variablesText})"
    End Function
    <Extension()>
    Function UniversalUpdateCommand(ByRef command As SqlClient.SqlCommand, obj As Object, tableName As String, keyField As String) As String
        Dim t As Type = obj.GetType
        Dim props() As Reflection.PropertyInfo = t.GetProperties()

        ' The key column is left out of the Set list by a case-insensitive comparison. With
        ' keyField "Id" and properties Id and Name, the result is "update T Set Name=@Name where
        ' Id=@Id".
        Dim availablefields = (From f In props Where Not f.Name.StartsWith("WELLATRA_") AndAlso Not f.Name.ToLower = keyField.ToLower Select f.Name & "=@" & f.Name)
        Dim fieldsText = String.Join(",", availablefields)


        Return $"update {tableName} Set {fieldsText} where {keyField}=@{keyField}"


    End Function
    <Extension()>
    Function UniversalDeleteCommand(ByRef command As SqlClient.SqlCommand, obj As Object, tableName As String, wherecond As String) As String
        ' The whole statement is lower-cased, wherecond included, so any literal values inside the
        ' condition change case too.
        Return $"delete from {tableName} where {wherecond}".ToLower

    End Function
End Module

Public Module ObjectExtentions

    <Extension()>
    Function Serilize(obj As Object) As String
        ' This uses Newtonsoft's default settings, with no depth limit.
        Return JsonConvert.SerializeObject(obj)
    End Function

    <Extension()>
    Function Serilize(obj As Object, maxDepth As Integer) As String
        Using s As New StringWriter()
            Using s2 As New CustomJsonTextWriter(s)
                ' The lambda captures s2, so it reads the writer's depth at the moment the
                ' resolver calls it rather than a value fixed here.
                Dim contractResolver = New CustomContractResolver(Function() s2.CurrentDepth <= maxDepth)
                Dim serializer = New JsonSerializer() With {
                    .ContractResolver = contractResolver
                }

                serializer.Serialize(s2, obj)

            End Using

            Return s.ToString()

        End Using

    End Function

    <Extension()>
    Function DeSerilize(Of T)(obj As String) As T
        Return JsonConvert.DeserializeObject(Of T)(obj)
    End Function

    <Extension()>
    Function DeSerilize(Of T)(obj As String, ananymusType As T) As T
        ' The sample object only gives T its shape; its values are not used by Newtonsoft.
        Return JsonConvert.DeserializeAnonymousType(obj, ananymusType)
    End Function

End Module

Public Module CollectionsExtensions
    <Extension()>
    Public Function ToDataTable(Of T)(items As IEnumerable(Of T)) As DataTable
        ' The columns come from T's public instance properties, not from each item's runtime type.
        Dim dataTable As New DataTable(GetType(T).Name)
        Dim props = GetType(T).GetProperties(BindingFlags.Instance Or BindingFlags.Public)

        For Each prop In props
            Dim propType As Type = prop.PropertyType
            ' DataTable columns cannot be Nullable(Of X), so the underlying X is used for the
            ' column type.
            If propType.IsGenericType AndAlso propType.GetGenericTypeDefinition().Equals(GetType(Nullable(Of ))) Then
                propType = New ComponentModel.NullableConverter(propType).UnderlyingType
            End If

            dataTable.Columns.Add(prop.Name, propType)
        Next

        For Each item In items
            ' Values are filled in the same order as props, so each value lands in its matching
            ' column.
            Dim values(props.Length - 1) As Object
            For i As Integer = 0 To props.Length - 1
                values(i) = props(i).GetValue(item, Nothing)
            Next

            dataTable.Rows.Add(values)
        Next

        Return dataTable
    End Function

End Module

Public Module DataRecordExtensions
    <Extension()>
    Public Function HasColumn(dr As IDataRecord, columnName As String) As Boolean
        For i As Integer = 0 To dr.FieldCount - 1
            ' Names are compared case-insensitively, and every call scans the fields one by one.
            If dr.GetName(i).Equals(columnName, StringComparison.InvariantCultureIgnoreCase) Then
                Return True
            End If
        Next

        Return False
    End Function

    <Extension>
    Public Function GetValue(dr As IDataRecord, columnName As String, Optional defvalue As String = "") As Object
        ' A missing column returns defvalue, a String, instead of throwing. A present column
        ' returns its raw value, which may be DBNull.
        If dr.HasColumn(columnName) Then Return dr.Item(columnName) Else Return defvalue
    End Function

End Module
Public Module StringsExtentions

    <Extension()>
    Public Function XmlEscape(unescaped As String) As String
        Dim doc As New XmlDocument
        Dim node As XmlElement = doc.CreateElement("root")
        ' Assigning InnerText and reading InnerXml makes XmlDocument escape markup characters such
        ' as & and <.
        node.InnerText = unescaped
        Return node.InnerXml
    End Function

    <Extension()>
    Public Function XmlUnescape(escaped As String) As String
        Dim doc As New XmlDocument
        Dim node As XmlElement = doc.CreateElement("root")
        ' The input is parsed as XML, so malformed markup throws, and any elements in it keep only
        ' their text.
        node.InnerXml = escaped
        Return node.InnerText
    End Function

    <Extension()>
    Public Function SplitInParts(ByVal s As String, ByVal partLength As Integer) As IEnumerable(Of String)
        Dim i As Integer = 0
        Dim r As New List(Of String)
        While i < s.Length
            r.Add(s.Substring(i, Math.Min(partLength, s.Length - i)))
            i = i + partLength
        End While
        Return r
    End Function

    <Extension()>
    Function LeftMax(s As String, maxLengh As Integer) As String
        ' Strings shorter than maxLengh come back whole.
        Return Left(s, Math.Min(maxLengh, s.Length))
    End Function

    <Extension()>
    Public Function AddTextLine(ByRef s As String, Text As String, Optional AddTime As Boolean = False) As String
        ' Because s is ByRef, the caller's variable is extended as well as returned. vbCrLf always
        ' comes first, so text appended to an empty string starts with a line break.
        s += vbCrLf + If(AddTime, Now.ToString("dd.MM.yyyy HH:mm") & ">  ", "") & Text
        Return s
    End Function
    <Extension()>
    Public Function AddTextLineWithTime(ByRef s As String, Text As String) As String
        Return AddTextLine(s, Text, True)
    End Function


End Module

Public Module SqlDataReaderExtensions
    <Extension()> Public Function [Def](Of T)(ByVal r As Global.System.Data.SqlClient.SqlDataReader,
ByVal ord As Integer) As T
        ' GetSqlValue returns a SqlTypes value, and its INullable.IsNull detects SQL NULL. Def
        ' then yields T's default, which is Nothing for reference types and zero for numbers.
        Dim x = r.GetSqlValue(ord)
        If x Is System.DBNull.Value Then Return Nothing
        If DirectCast(x, Global.System.Data.SqlTypes.INullable).IsNull Then Dim z As T : Return z
        ' The conversion uses the CLR value from GetValue, not the SqlTypes wrapper.
        Return CType(r.GetValue(ord), T)
    End Function

    <Extension()> Public Function [Val](Of T As Structure)(ByVal r As Global.System.Data.SqlClient.SqlDataReader,
ByVal ord As Integer) As T?
        ' Returning T? lets callers tell a SQL NULL apart from a stored zero.
        Dim x = r.GetSqlValue(ord)
        If x Is System.DBNull.Value Then Return Nothing
        If DirectCast(x, Global.System.Data.SqlTypes.INullable).IsNull Then Dim z As T? : Return z
        Return New Nullable(Of T)(CType(r.GetValue(ord), T))
    End Function

    <Extension()> Public Function [Ref](Of T As Class)(ByVal r As Global.System.Data.SqlClient.SqlDataReader,
ByVal ord As Integer) As T
        Dim x = r.GetSqlValue(ord)
        If x Is System.DBNull.Value Then Return Nothing
        If DirectCast(x, Global.System.Data.SqlTypes.INullable).IsNull Then Dim z As T : Return z
        Return CType(r.GetValue(ord), T)
    End Function

End Module

Public Class Logging
    ''' <summary>
    ''' The path is computed once, when the class is first used, from the current directory and the
    ''' culture's short date, so the culture's date separators end up in the file name.
    ''' </summary>
    Protected Friend Shared SETTINGS_FILE_PATH As String = FileIO.FileSystem.CurrentDirectory & "\log\" & Now.ToShortDateString & ".log"

    Friend Shared IsActivate As Boolean = False

    Friend Shared fileWriter As IO.StreamWriter = Nothing
    ''' <summary>
    ''' Holds the objects passed to RegisterObjectToVisualUAC until they are unregistered.
    ''' </summary>
    Private Shared ObjList As New ArrayList

    Friend Shared Function SequrityWrite(_txt As String) As Boolean
        ' True is preset as the result; only an inactive logger or a caught exception returns
        ' False.
        SequrityWrite = True
        If Not IsActivate Then Return False

        If (Not FileIO.FileSystem.DirectoryExists(FileIO.FileSystem.GetFileInfo(SETTINGS_FILE_PATH).Directory.FullName)) Then
            IO.Directory.CreateDirectory(FileIO.FileSystem.GetFileInfo(SETTINGS_FILE_PATH).Directory.FullName)
        End If
        ' If the user declines elevation, a message is shown and the write is still attempted. If
        ' the user accepts, an elevated copy starts while this process carries on.
        If Not CheckFileAccessPermition() Then If Not RequestElevationForFileAccessPermition() Then MessageBox.Show("Не удалос сохранить данные в файл отладки.")


        Try
            If fileWriter Is Nothing Then
                fileWriter = FileIO.FileSystem.OpenTextFileWriter(SETTINGS_FILE_PATH, True, System.Text.Encoding.UTF8)
            End If

            ' Each line holds the short date, then a two-digit-year date and a 12-hour time with
            ' no AM/PM marker.
            fileWriter.WriteLine(Now.ToShortDateString & " " & Now.ToString("dd.MM.yy hh:mm:ss") & " >> " & _txt)
            ' Flushing every line means logged lines reach the file even if the process ends
            ' abruptly.
            fileWriter.Flush()
        Catch ex As Security.SecurityException
            MessageBox.Show("Отказ в доступе к файлу, убедитись что вы запустили пограмму с правами администратора", "Отказано в доступе", MessageBoxButton.OK, MessageBoxImage.Error)
            Return False
        Catch ex As UnauthorizedAccessException
            MessageBox.Show("Отказ в доступе к файлу(" & SETTINGS_FILE_PATH & "). " & vbLf & vbLf & "Убедитись, что вы запустили пограмму с правами администратора, или разместите файл отладки в каталоге программы или в любой другой зоне доверя.", "Отказано в доступе", MessageBoxButton.OK, MessageBoxImage.Error)
            Return False
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function

    Public Shared Sub ChangeSettingFilePath(_path As String)
        ' A missing file is created empty, and then the method calls itself once. On that second
        ' call the file exists, so the writer switch below runs.
        If Not IO.File.Exists(_path) Then
            If Not CheckFileAccessPermition(_path) Then If Not RequestElevationForFileAccessPermition(_path) Then MessageBox.Show("Не удалось сменить путь для файла настройки программы.") : Return
            Using IO.File.Create(_path)
            End Using
            ChangeSettingFilePath(_path)

            Return
        End If
        If fileWriter IsNot Nothing Then
            ' Closing the shared writer makes the next SequrityWrite open the new path in append
            ' mode.
            fileWriter.Dispose()
            fileWriter = Nothing
        End If
        SETTINGS_FILE_PATH = _path
        VisualFileAccessPermition()
    End Sub
    ''' <summary>
    ''' Изменяет путь настройки, при помощи стнадартного интерфейса SaveFileDialog
    ''' </summary>
    Public Shared Function RequestChangeSettingFilePath() As Boolean
        Using sfd As New Forms.SaveFileDialog
            sfd.Filter = "Файл отладки|*.log"
            sfd.FileName = Now.ToShortDateString & ".log"
            sfd.AutoUpgradeEnabled = True
            sfd.Title = "Выберите файл для сохранения"
            ' CreatePrompt asks before a file that does not exist is created. The method returns
            ' True only when the dialog ends with OK.
            sfd.CreatePrompt = True
            If sfd.ShowDialog = Forms.DialogResult.OK Then
                Logging.ChangeSettingFilePath(sfd.FileName)
                Return True

            End If
        End Using
        Return False
    End Function
    Public Shared Sub WhriteSysInfo()
        ' Each line goes through SequrityWrite, so nothing is recorded unless IsActivate is True.
        SequrityWrite("[INFO]")
        SequrityWrite("ProgVer=" & My.Application.Info.Version.ToString)
        SequrityWrite("Windows=" & My.Computer.Info.OSFullName)
        SequrityWrite("InstalledUICulture=" & My.Computer.Info.InstalledUICulture.Name)

        SequrityWrite("OSPlatform=" & My.Computer.Info.OSPlatform)
        SequrityWrite("OSVersion=" & My.Computer.Info.OSVersion)
        SequrityWrite("TotalPhysicalMemory=" & My.Computer.Info.TotalPhysicalMemory.ToString)
        SequrityWrite("TotalVirtualMemory=" & My.Computer.Info.TotalVirtualMemory.ToString)
        SequrityWrite("AvailablePhysicalMemory=" & My.Computer.Info.AvailablePhysicalMemory.ToString)
        SequrityWrite("AvailableVirtualMemory=" & My.Computer.Info.AvailableVirtualMemory.ToString)
        SequrityWrite("[LOG]")

    End Sub

    Public Shared Sub RegisterObjectToVisualUAC(ByRef _obj As Object)
        ObjList.Add(_obj)
        VisualFileAccessPermition()
    End Sub

    Public Shared Sub UnRegisterObjectToVisualUAC(ByRef _obj As Object)
        ObjList.Remove(_obj)
    End Sub

    Public Shared Sub VisualFileAccessPermition()
    End Sub

    Public Shared Function CheckFileAccessPermition(Optional _path As String = Nothing) As Boolean

        Try

            ' In VB, a String compared with Nothing is also equal when it is empty, so an empty
            ' path also falls back to the current log path.
            If _path = Nothing Then _path = SETTINGS_FILE_PATH

            Dim rules As Security.AccessControl.AuthorizationRuleCollection = Nothing
            ' A path with an extension is treated as a file. If that file exists, an access rule
            ' granting Write to the current user or one of their groups is required.
            If IO.Path.GetExtension(_path).Length > 0 Then
                If IO.File.Exists(_path) Then

                    rules = IO.File.GetAccessControl(_path).GetAccessRules(True, True, GetType(Security.Principal.SecurityIdentifier))

                    Dim fileResult As Boolean = False
                    For Each e As Security.AccessControl.FileSystemAccessRule In rules
                        If Security.Principal.WindowsIdentity.GetCurrent.Groups.Contains(e.IdentityReference) Or e.IdentityReference = Security.Principal.WindowsIdentity.GetCurrent.User Then
                            If e.FileSystemRights.HasFlag(Security.AccessControl.FileSystemRights.Write) Then
                                fileResult = True
                            End If
                        End If
                    Next

                    If Not fileResult Then Return False
                End If
            End If
            _path = IO.Path.GetDirectoryName(_path)
            If Not _path.EndsWith("\") Then _path &= "\"

            ' The added trailing backslash makes GetExtension return empty, so the directory's
            ' rules are read here.
            If Not IO.Path.GetExtension(_path).Length > 0 Then
                rules = IO.Directory.GetAccessControl(_path).GetAccessRules(True, True, GetType(Security.Principal.SecurityIdentifier))
            End If


            ' The first rule granting Write to the user or one of their groups decides True;
            ' otherwise the method falls through to False.
            For Each e As Security.AccessControl.FileSystemAccessRule In rules
                If Security.Principal.WindowsIdentity.GetCurrent.Groups.Contains(e.IdentityReference) Or e.IdentityReference = Security.Principal.WindowsIdentity.GetCurrent.User Then
                    If e.FileSystemRights.HasFlag(Security.AccessControl.FileSystemRights.Write) Then
                        Return True
                    End If
                End If
            Next
        Catch ex As Exception
            ' Any exception is reported, and the method then returns False.
            MessageBox.Show("Не удалось проверить разрешения на доступ к директории " & SETTINGS_FILE_PATH & ex.ToString)
        End Try
        Return False
    End Function

    Public Shared Function RequestElevationForFileAccessPermition(Optional _path As String = Nothing) As Boolean

        If MessageBox.Show("Отказано в доступе к файлу: " & If(_path = Nothing, SETTINGS_FILE_PATH, _path) & vbLf & vbLf _
                     & "Необходимо запустить программу от пользователя с более высокими привилегиями или разместить настроичный файл в доступном для данного пользователя месте." _
                     & vbLf & vbLf & "Хотите перезапустить программу с правами администратора?", "Внимание", MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.Yes Then

            ' This starts a new elevated instance of this assembly while the current process keeps
            ' running. True means only that the user chose to restart, not that access was
            ' granted.
            UACHelper.UACHelper.StartElevated(New ProcessStartInfo(Reflection.Assembly.GetExecutingAssembly.Location))
        Else
            Return False
        End If
        Return True

    End Function

End Class
