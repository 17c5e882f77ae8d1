' Chainable helpers that change a NameValueCollection in place and return the same instance.
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json

Public Module NameValueCollectionExtensions
    <Extension()>
    Public Function RemoveElem(ByVal value As Specialized.NameValueCollection, ByVal key As String) As Specialized.NameValueCollection
        If value.AllKeys.Contains(key) Then
            value.Remove(key)
        End If
        Return value
    End Function

    <Extension()>
    Public Function AddElem(ByVal item As Specialized.NameValueCollection, ByVal key As String, value As Object) As Specialized.NameValueCollection
        ' Null or whitespace values are ignored, so an existing entry keeps its old value.
        If value IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(value) Then
            If Not item.AllKeys.Contains(key) Then
                item.Add(key, value)
            Else
                ' The indexer replaces the stored value, whereas Add on an existing key would
                ' append a second value to it.
                item(key) = value
            End If
        End If
        Return item
    End Function

End Module
