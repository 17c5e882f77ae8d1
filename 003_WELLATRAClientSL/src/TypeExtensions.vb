' Finds types in the executing assembly that inherit from a given base type. The subclass test
' also matches generic base classes by their definition, so the type arguments are ignored.
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json

Public Module TypeExtensions

    <Extension()>
    Public Function GetDerivedTypes(baseType As Type) As List(Of Type)
        Dim _types = System.Reflection.Assembly.GetExecutingAssembly().GetTypes()
        Dim derivedTypes As New List(Of Type)
        For Each t In _types
            ' This calls the module's own IsSubclassOf below, not Type.IsSubclassOf, so generic
            ' bases are matched as well.
            If IsSubclassOf(t, baseType) Then
                derivedTypes.Add(t)
            End If
        Next
        Return derivedTypes
    End Function

    <Extension()>
    Public Function IsSubclassOf(type As Type,
                                 baseType As Type) As Boolean
        ' A type is not counted as a subclass of itself.
        If type Is Nothing OrElse
           baseType Is Nothing OrElse
           type Is baseType Then

            Return False
        End If

        ' If neither type is generic, the framework test decides. If only the derived type is
        ' generic, the code goes on to the manual walk.
        If Not baseType.IsGenericType Then
            If Not type.IsGenericType Then
                Return type.IsSubclassOf(baseType)
            End If
        Else
            ' Normalising to the definition makes Base(Of String) match a class that inherits
            ' Base(Of Integer), since both become Base(Of ).
            baseType = baseType.GetGenericTypeDefinition()
        End If

        type = type.BaseType

        Dim objectType = GetType(Object)

        ' The walk stops before Object, so Object is never reported as a matching base.
        Do While type IsNot objectType AndAlso
                 type IsNot Nothing

            Dim currentType = If(type.IsGenericType,
                 type.GetGenericTypeDefinition(), type)

            If baseType Is currentType Then
                Return True
            End If

            type = type.BaseType
        Loop

        Return False
    End Function

End Module
