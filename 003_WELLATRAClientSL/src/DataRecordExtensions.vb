Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports System.Data.SqlClient

Public Module DataRecordExtensions

    ''' <summary>
    ''' Проверка на наличие поля в полученном наборе данных
    ''' </summary>
    ''' <param name="dr">Целевой набор даных, который анализируется</param>
    ''' <param name="columnName">Имя колонки</param>
    <Extension()>
    Public Function HasColumn(dr As IDataRecord, columnName As String) As Boolean
        ' A linear scan on each call, comparing names case-insensitively with the invariant
        ' culture.
        For i As Integer = 0 To dr.FieldCount - 1
            If dr.GetName(i).Equals(columnName, StringComparison.InvariantCultureIgnoreCase) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Получение безопасного значения 
    ''' </summary>
    ''' <param name="dr">Исходный набор данных</param>
    ''' <param name="columnName">Имя Колонки  с данными</param>
    ''' <param name="defvalue">Значение по-умолчанию</param>
    <Extension()>
    Public Function GetValue(dr As IDataRecord, columnName As String, Optional ByVal defvalue As String = "") As Object
        ' A column holding NULL returns DBNull. The default is returned only when the column is
        ' absent.
        If dr.HasColumn(columnName) Then
            Return dr(columnName)
        Else
            Return defvalue
        End If
    End Function
    

End Module
