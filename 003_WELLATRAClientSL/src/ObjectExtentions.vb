' JSON round-trip helpers built on Json.NET. The depth-limited overload pairs the depth-counting
' writer with the resolver that filters properties.
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports System.IO

Public Module ObjectExtentions

    <Extension()>
    Public Function Serilize(obj As Object) As String
        Return JsonConvert.SerializeObject(obj)
    End Function

    <Extension()>
    Public Function Serilize(obj As Object, maxDepth As Integer) As String
        Using stringWriter As New StringWriter()
            Using jsonWriter As CustomJsonTextWriter = New CustomJsonTextWriter(stringWriter)
                ' The lambda reads the writer's live depth on each property check. With maxDepth
                ' 1, the root object is at depth 1 and its properties are written. A nested object
                ' raises the depth to 2, so its properties fail the check and it comes out as {}.
                Dim contractResolver As New CustomContractResolver(Function() jsonWriter.CurrentDepth <= maxDepth)
                Dim jsonSerializer As JsonSerializer = New JsonSerializer() With {.ContractResolver = contractResolver}

                jsonSerializer.Serialize(jsonWriter, obj)
            End Using

            ' This is read after the inner Using has disposed the JSON writer, which has flushed
            ' its output into the StringWriter by then.
            Return stringWriter.ToString()
        End Using
    End Function

    <Extension()>
    Public Function DeSerilize(Of T)(obj As String) As T
        Return JsonConvert.DeserializeObject(Of T)(obj)
    End Function

    <Extension()>
    Public Function DeSerilize(Of T)(obj As String, ByVal ananymusType As T) As T
        ' The sample instance only supplies the shape for Json.NET. Its values are not used.
        Return JsonConvert.DeserializeAnonymousType(obj, ananymusType)
    End Function

End Module
