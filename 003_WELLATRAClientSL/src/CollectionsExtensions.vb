' Builds a DataTable from any sequence by reflection. Each public instance property of T becomes
' one column, named after the property, and each item becomes one row whose values are read in the
' same property order as the columns. The table takes T's simple type name.
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Reflection

Public Module CollectionsExtensions

    ''' <summary>
    ''' Создание таблицы данных из структуры Generic
    ''' </summary>
    ''' <typeparam name="T">Базовая сущность, представление (класс)</typeparam>
    ''' <param name="items">Итерируемая коллекция объектов</param>
    ''' <returns>Табличное представление данных, создаваемое на основании коллекции объектов</returns>
    <Extension()>
    Public Function ToDataTable(Of T)(ByVal items As IEnumerable(Of T)) As DataTable
        Dim dataTable As New DataTable(GetType(T).Name)
        Dim Props = GetType(T).GetProperties(BindingFlags.Public Or
                                         BindingFlags.Instance)
        For Each prop As System.Reflection.PropertyInfo In Props
            Dim type As Type = prop.PropertyType

            ' A DataColumn cannot hold a Nullable(Of X) type, so such properties get a column of X
            ' instead: an Integer? property makes an Integer column.
            If (type.IsGenericType AndAlso
                type.GetGenericTypeDefinition() _
                .Equals(GetType(Nullable(Of )))) Then
                type = New NullableConverter(type).UnderlyingType()
            End If

            dataTable.Columns.Add(prop.Name, type)
        Next

        For Each item As T In items
            ' Props is read once and reused, so the value order always matches the column order.
            Dim values As Object() = New Object(Props.Length - 1) {}
            For i As Integer = 0 To Props.Length - 1
                values(i) = Props(i).GetValue(item, Nothing)
            Next i
            dataTable.Rows.Add(values)
        Next item
        Return dataTable
    End Function

End Module
