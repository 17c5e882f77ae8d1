Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization
Public Class CustomJsonTextWriter
    Inherits JsonTextWriter
    Public Sub New(textWriter As System.IO.TextWriter)
        MyBase.New(textWriter)
    End Sub
    Public Property CurrentDepth As Integer

    Public Overrides Sub WriteStartObject()
        CurrentDepth += 1
        MyBase.WriteStartObject()
    End Sub

    Public Overrides Sub WriteEndObject()
        CurrentDepth -= 1
        MyBase.WriteEndObject()
    End Sub
End Class

Public Class CustomContractResolver
    Inherits DefaultContractResolver

    ' private field to store the function which determines whether
    ' this property should be included or not
    ' it's in the form of a method that returns true or false
    ' indicating whether this property should be serialized
    Private ReadOnly _includeProperty As Func(Of Boolean)

    Public Sub New(includeProperty As Func(Of Boolean))
        ' stores the function determining whether to include this property
        ' in the serialized object graph as a private field (created above)
        Me._includeProperty = includeProperty
    End Sub

    Protected Overrides Function CreateProperty(member As System.Reflection.MemberInfo, memberSerialization As MemberSerialization) As JsonProperty
        ' gets a reference to JsonProperty iVal, which represents 
        '(in JsonSerialization) a public field or readable property
        Dim iVal = MyBase.CreateProperty(member, memberSerialization)

        ' keeps the property's own ShouldSerialize predicate, if it has one
        Dim instanceShouldSerialize = iVal.ShouldSerialize

        ' overrides the ShouldSerialize predicate so we can implement our own logic
        iVal.ShouldSerialize = _
            Function(obj)
                ' first run our custom logic, stored as a Function in _includeProperty, 
                ' followed by the instance's ShouldSerialize if it specifies one
                Return _includeProperty() AndAlso _
                        (instanceShouldSerialize Is Nothing OrElse _
                         instanceShouldSerialize(obj))
            End Function

        ' return the property object so that it can be processed by the serializer
        Return iVal
    End Function
End Class
