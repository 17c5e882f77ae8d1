' Adds three generic SqlDataReader extensions that read a column through GetSqlValue and turn SQL
' nulls into Nothing. They differ only in type constraint and return type. Def returns T's default
' value, Val returns an empty Nullable(Of T) for structures, and Ref returns a null reference for
' classes.
Option Explicit On

Imports System.Data.SqlClient

Public Module SqlDataReaderExtensions

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Def(Of T)(r As SqlDataReader, ord As Integer) As T
        ' GetSqlValue returns the provider's SqlTypes value, whose IsNull flag marks a database
        ' null. DBNull is checked first in case that is what comes back instead.
        Dim value = r.GetSqlValue(ord)
        If value Is DBNull.Value Then
            ' For a value-type T, Nothing here means the default value, such as 0, so a null
            ' column can't be told apart from a real zero. Val avoids this.
            Return Nothing
        End If
        Dim sqlNullable As System.Data.SqlTypes.INullable = CType(value, System.Data.SqlTypes.INullable)
        If sqlNullable.IsNull Then
            Return Nothing
        Else
            Return CType(value, T)
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Val(Of T As Structure)(r As SqlDataReader, ord As Integer) As T?
        Dim value = r.GetSqlValue(ord)
        If value Is DBNull.Value Then
            Return Nothing
        End If
        Dim sqlNullable As System.Data.SqlTypes.INullable = CType(value, System.Data.SqlTypes.INullable)
        If sqlNullable.IsNull Then
            Return Nothing
        Else
            Return CType(value, T)
        End If
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function Ref(Of T As Class)(r As SqlDataReader, ord As Integer) As T
        Dim value = r.GetSqlValue(ord)
        If value Is DBNull.Value Then
            Return Nothing
        End If
        Dim sqlNullable As System.Data.SqlTypes.INullable = CType(value, System.Data.SqlTypes.INullable)
        If sqlNullable.IsNull Then
            Return Nothing
        Else
            Return CType(value, T)
        End If
    End Function

End Module
