Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Text.RegularExpressions

Public Module SQLCommandExtensions

    ''' <summary>
    ''' Заполняет заявленные параметры команды данными из зарегистрированного объекта
    ''' </summary>
    ''' <param name="command">Управляющая команда (обязательно содя</param>
    ''' <param name="obj">Целевой объект, который содержит необходимые значения</param>
    ''' <param name="ConvertToDBNull">Параметр устанаваливается в случае, если поддерживаются нуллевые значения (ПРИ ПРОВЕРКЕ _isexist не будет корректно работать)</param>
    ''' <returns>Статус работы процедуры</returns>
    <Extension>
    Public Function FillParameters(ByRef command As SqlCommand, obj As Object, Optional ConvertToDBNull As Boolean = False) As Boolean

        ' Matches '@' followed by word characters.
        Dim _r As New Regex("\@\w*")

        Dim _type = obj.GetType
        Dim _properties = _type.GetProperties
        ' Properties whose names start with "WELLATRA_" are never bound here, and the commands
        ' below leave them out too.
        Dim _prepearedProperties = From PP In _properties
                                   Where Not PP.Name.StartsWith("WELLATRA_")
                                   Select PP.Name
        For Each match As Match In _r.Matches(command.CommandText)

            Dim matchString As String = match.Value.Remove(0, 1)

            ' The comparison with property names ignores case, since the generated commands
            ' below are lowercased. A placeholder used twice is bound once.
            If _prepearedProperties.Contains(matchString, StringComparer.OrdinalIgnoreCase) AndAlso Not command.Parameters.Contains(match.Value) Then
                Dim _valueA = _type.GetProperty(matchString, BindingFlags.IgnoreCase Or BindingFlags.Public Or BindingFlags.Instance).GetValue(obj, Nothing)

                If ConvertToDBNull Then
                    If TypeOf _valueA Is Boolean Then
                        ' False becomes DBNull, so false and null are stored alike. True stays
                        ' True.
                        _valueA = If(_valueA = False, DBNull.Value, True)
                    End If

                    If ConvertToDBNull Then
                        ' A parameter whose value is Nothing is treated by ADO.NET as not
                        ' supplied, so Nothing is passed as DBNull instead.
                        _valueA = If(_valueA IsNot Nothing, _valueA, DBNull.Value)
                    End If

                    If ConvertToDBNull AndAlso TypeOf _valueA Is String Then
                        ' Empty or whitespace strings are stored as NULL.
                        If String.IsNullOrWhiteSpace(_valueA) Then _valueA = DBNull.Value
                    End If
                End If


                ' The parameter name keeps the '@' exactly as it appears in the text. Its SQL type
                ' is inferred from the value.
                command.Parameters.AddWithValue(match.Value, _valueA)
            End If
        Next

        ' Always returns True.
        Return True


    End Function

    <Extension>
    Public Function UniversalInsertCommand(ByRef command As SqlCommand, obj As Object, tableName As String) As String
        Dim _type = obj.GetType
        Dim _properties = _type.GetProperties
        Dim _prepearedProperties = From PP In _properties
                                   Where Not PP.Name.StartsWith("WELLATRA_")
                                   Select PP.Name
        ' Example: properties Id and Name give "insert into t  (id,name) values (@id,@name)".
        Dim _valueStrings = String.Join(",", _prepearedProperties)
        Dim _values = String.Join(",", From F In _prepearedProperties
                                       Select "@" + F)

        ' The whole statement, table name included, is lowercased.
        Return String.Format("insert into {0}  ({1}) values ({2})", tableName, _valueStrings, _values).ToLower

    End Function
    <Extension>
    Public Function UniversalUpdateCommand(ByRef command As SqlCommand, obj As Object, tableName As String, keyField As String) As String
        Dim _type = obj.GetType
        Dim _properties = _type.GetProperties

        Dim _prepearedProperties = From PP In _properties
                                   Where Not PP.Name.StartsWith("WELLATRA_") AndAlso PP.Name.ToLower <> keyField.ToLower
                                   Select PP.Name + "=" + "@" + PP.Name
        Dim _valueStrings = String.Join(",", _prepearedProperties)
        Return String.Format("update {0} Set {1} where {2}=@{3}", tableName, _valueStrings, keyField, keyField).ToLower

    End Function

    <Extension>
    Public Function UniversalDeleteCommand(ByRef command As SqlCommand, obj As Object, tableName As String, wherecond As String) As String
        ' wherecond is inserted as given and then lowercased with the rest, including any literals
        ' it contains.
        Return String.Format("delete from {0} where {1}", tableName, wherecond).ToLower

    End Function


End Module
