' Stand-in for WMI (System.Management), which Mono does not implement. It answers only the three
' WMI classes the project queries (Win32_OperatingSystem, Win32_ComputerSystemProduct,
' Win32_ComputerSystem) from this machine's own facts: /etc/machine-id, /sys/class/dmi/id/* and
' the host name. Only the members the project calls are here.
Imports System.IO

Namespace Global.System.Management

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Private ReadOnly _query As String

        Public Sub New(queryString As String)
            _query = queryString
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim className = _query.Substring(_query.ToLower().LastIndexOf(" from ") + 6).Trim()
            Dim values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            Select Case className.ToLower()
                Case "win32_operatingsystem"
                    values("RegisteredUser") = Environment.MachineName
                    values("SerialNumber") = MachineId()
                    values("InstallDate") = InstallDate()
                Case "win32_computersystemproduct"
                    values("UUID") = If(ReadFact("/sys/class/dmi/id/product_uuid"), New Guid(MachineId()).ToString().ToUpper())
                Case "win32_computersystem"
                    values("Manufacturer") = If(ReadFact("/sys/class/dmi/id/sys_vendor"), "")
                    values("Model") = If(ReadFact("/sys/class/dmi/id/product_name"), "")
                Case Else
                    Throw New ManagementException("Invalid class " & className)
            End Select
            Return New ManagementObjectCollection(New ManagementObject(values))
        End Function

        Private Shared Function ReadFact(path As String) As String
            Try
                Dim text = File.ReadAllText(path).Trim()
                Return If(text = "", Nothing, text)
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Private Shared Function MachineId() As String
            Dim id = If(ReadFact("/etc/machine-id"), ReadFact("/var/lib/dbus/machine-id"))
            If id Is Nothing Then Throw New ManagementException("No machine id on this machine")
            Return id
        End Function

        ' WMI's CIM_DATETIME form of the time the machine id was written.
        Private Shared Function InstallDate() As String
            Return File.GetLastWriteTimeUtc("/etc/machine-id").ToString("yyyyMMddHHmmss") & ".000000+000"
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable, IDisposable

        Private ReadOnly _items As ManagementObject()

        Friend Sub New(ParamArray items As ManagementObject())
            _items = items
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObject
        Private ReadOnly _values As Dictionary(Of String, Object)

        Friend Sub New(values As Dictionary(Of String, Object))
            _values = values
        End Sub

        Default Public ReadOnly Property Item(propertyName As String) As Object
            Get
                Return Properties(propertyName).Value
            End Get
        End Property

        Public ReadOnly Property Properties(propertyName As String) As PropertyData
            Get
                If Not _values.ContainsKey(propertyName) Then Throw New ManagementException("Not found " & propertyName)
                Return New PropertyData(_values(propertyName))
            End Get
        End Property
    End Class

    Public Class PropertyData
        Public ReadOnly Property Value As Object

        Friend Sub New(value As Object)
            Me.Value = value
        End Sub
    End Class

    Public Class ManagementException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
