Imports Newtonsoft.Json
Public Module ClonableExtensions
    '''<summary>
    ''' Создает копию объекта с помощью сериализации и десериализации в/из JSON
    ''' </summary>
    ''' <typeparam name="T">Тип объекта, который должен клонироваться.</typeparam>
    ''' <param name="source">Объект, для которого создается копия.</param>
    ''' <returns>Копия объекта типа T.</returns>
    <Runtime.CompilerServices.Extension()>
    Public Function CloneJson(Of T)(source As T) As T
        ' Ссылка на исходный объект
        If ReferenceEquals(source, Nothing) Then
            ' Nothing in gives Nothing out, and no serialization is done.
            Return Nothing
        End If

        ' With Replace, deserialization creates new collections instead of adding to ones the
        ' constructor already filled. Adding would duplicate their items.
        Dim jSettings As New JsonSerializerSettings
        'При клонировании коллекций элемент клонируется созданием нового экземпляра
        jSettings.ObjectCreationHandling = ObjectCreationHandling.Replace

        ' Only members that Json.NET both writes and can set again survive the copy.
        Return JsonConvert.DeserializeObject(Of T)(JsonConvert.SerializeObject(source), jSettings)

    End Function
End Module
