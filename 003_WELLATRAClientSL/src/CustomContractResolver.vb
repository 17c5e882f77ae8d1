' Lets one parameterless callback decide, during serialization, whether any property is written at
' all, so the decision can follow outside state such as how deep the writer is.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Serialization
Imports System.Reflection

Public Class CustomContractResolver
    Inherits DefaultContractResolver

    Private ReadOnly _includeProperty As Func(Of Boolean)

    Public Sub New(includeProperty As Func(Of Boolean))
        _includeProperty = includeProperty
    End Sub

    Protected Overrides Function CreateProperty(member As MemberInfo, memberSerialization As MemberSerialization) As JsonProperty
        Dim propertyContract As JsonProperty = MyBase.CreateProperty(member, memberSerialization)
        Dim old As Predicate(Of Object) = propertyContract.ShouldSerialize
        ' The callback is checked first and any condition the base resolver already set is kept,
        ' so a property is written only when both agree.
        propertyContract.ShouldSerialize = (Function(obj) _includeProperty.Invoke() AndAlso (old Is Nothing OrElse old(obj)))
        Return propertyContract
    End Function
End Class
