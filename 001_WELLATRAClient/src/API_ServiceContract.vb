' Application startup for a WPF client, together with the page, frame and WCF contracts it uses.
' The constructor runs the library ID check, then ends other instances and wires the web API
' delegates, then registers autorun. Server time comes from a decrypted token, with local time as
' the fallback. Unhandled UI exceptions are written to a local file and also reported through the
' web API with the client ID.
Imports System.Data
Imports System.Management
Imports System.ServiceModel
Imports WELLATRA.Client.API
Imports WELLATRA.Client.SL
Imports WELLATRA.Client.SL.SharedObject
Imports Newtonsoft.Json

Partial Public Class Application
    Inherits System.Windows.Application

    Private Shared WELLATRAConnect As New CalculatorService

    ''' <summary>
    ''' The order matters: the ID check runs first, then instance cleanup and delegate wiring, and
    ''' autorun is registered last.
    ''' </summary>
    Public Sub New()
        CheckCompiler()
        al()
        TaskScheduler.CreateAutoRun()
    End Sub

    ''' <summary>
    ''' Within each opening tag, drops earlier copies of a repeated attribute and keeps the last
    ''' one. For example, &lt;a x="1" y="2" x="3"&gt; becomes &lt;a y="2" x="3"&gt;.
    ''' </summary>
    Public Shared Function RemoveDublicateAttributeRaw(_content) As String
        Dim new_content = _content
        Dim rgxNode = "(<[^>\/]*?>)"
        Dim rgxParam = "([\w:]+)=['\w\S""]+[^>]"
        Dim n = System.Text.RegularExpressions.Regex.Replace(_content, "(?<=\b\1:.*)\b(\w+):?", "")
        'http://stackoverflow.com/questions/8507888/regex-to-filter-out-particular-duplicate-attributes
        For Each smc As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(_content, rgxNode) 'перебираем все элементы с атрбутами
            Dim node_raw = smc.Value
            Dim newRaw = smc.Value
            For Each sm As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(node_raw, rgxParam) 'перебираем все атрибуты
                ' Removes this attribute text only when the same name followed by "=" appears
                ' later in the tag, not preceded by a word character or colon.
                newRaw = System.Text.RegularExpressions.Regex.Replace(newRaw, "(" & System.Text.RegularExpressions.Regex.Escape(sm.Value) & ")(?=[\s\S]*(?<![\w:])" & System.Text.RegularExpressions.Regex.Escape(sm.Value.Split("=")(0)) & "=)", "")
            Next
            ' Replaces every identical copy of the tag text in the whole content.
            new_content = new_content.Replace(node_raw, newRaw)

        Next
        Return new_content
    End Function

    ''' <summary>
    ''' If GetIDs returns any entry for the two library IDs, shows an error and requests shutdown.
    ''' Both libraries then receive myID through CID.
    ''' </summary>
    Protected Friend Shared Sub CheckCompiler()
        Dim ids As New Dictionary(Of String, Func(Of String))
        ids.Add("WELLATRA.Client.Service", Function() Client.Service.API.LibSecurity.ID())
        ids.Add("WELLATRA.Client.SL", Function() Client.SL.API.LibSecurity.ID)
        If Client.API.LibSecurity.GetIDs(ids, Client.API.LibSecurity.myID).Count > 0 Then
            MsgBox("Ошибка компиляции.")
            Application.Current.Shutdown()
        End If
        Client.SL.API.LibSecurity.CID(Client.API.LibSecurity.myID)
        Client.Service.API.LibSecurity.CID(Client.API.LibSecurity.myID)
    End Sub

    ''' <summary>
    ''' Only an exception falls back to Now. If the decrypted text does not parse, out_date keeps
    ''' its default value, Date.MinValue, and that value is returned.
    ''' </summary>
    Protected Friend Shared Function CurrentDate() As Date
        Try
            Dim out_date As Date
            Date.TryParse((New CryptoLibrary.SimplyCryptAES).Decrypt(appsWebApi.getConnection.GetTimeToken, "<time-token-key>"), out_date)
            Return out_date
        Catch ex As Exception

        End Try
        Return Now
    End Function
    Protected Friend Shared Property ApplicationName As String = "wellaTraClient"

    ''' <summary>
    ''' Kills every other process with this process's name, so only the current instance keeps
    ''' running.
    ''' </summary>
    Protected Friend Shared Sub al()
        For Each proc In System.Diagnostics.Process.GetProcessesByName(Process.GetCurrentProcess.ProcessName).Where(Function(p) p.Id <> Process.GetCurrentProcess.Id).Select(Function(p) p)
            proc.Kill()
        Next

        ' Assigns lambdas instead of values, so the config key and PC GUID are read each time
        ' appsWebApi calls them.
        appsWebApi.MOrkSKEY = Function() SL.SharedObject.AppConfig.MOrkSKEY
        appsWebApi.Source = Function() SL.SharedObject.PCGuid.ToString
        Return
    End Sub

    Private Sub Application_DispatcherUnhandledException(ByVal sender As Object, ByVal e As System.Windows.Threading.DispatcherUnhandledExceptionEventArgs) Handles Me.DispatcherUnhandledException
        If IO.Directory.Exists("C:\Temp") = False Then
            IO.Directory.CreateDirectory("C:\Temp")
        End If
        IO.File.AppendAllText("C:\Temp\error.txt", e.Exception.ToString)
        Dim GuidText As String = ""
        ' Adds a line break, the local timestamp and the license PC GUID to the report sent with
        ' the exception.
        GuidText = GuidText & vbCrLf & Now.ToString & "ID клиента " & SharedObject.AppConfig.License.PCGuid.ToString
        appsWebApi.TraceErrorDirectly(e.Exception, GuidText)
    End Sub

    Public Shared Property CompanyName = "PELROBEX"
End Class


''' <summary>
''' Contract for pages that expose submenu elements, a flag for hiding the main menu, a close
''' callback, and notification events.
''' </summary>
Public Interface IxPage

    Event MenuChanged(sender As Object)
    Property MenuMainHide As Boolean
    Property MenuSub As List(Of System.Windows.UIElement)

    Property onPageClose As System.Action

    Class NotificationMessage
        Property Caption As String = ""
        Property Text As String = ""
        Property Icon As System.Windows.Forms.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Info
    End Class

    Delegate Sub NotificationEventHandler(_nt As NotificationMessage)
    Event Notification As NotificationEventHandler

End Interface
Public Interface IFrameWindow
    ReadOnly Property Frame As System.Windows.Controls.Frame
End Interface



''' <summary>
''' WCF contract whose operations both take and return plain strings.
''' </summary>
<ServiceModel.ServiceContract(Namespace:="http://UE.Samples")>
Public Interface ICalculator
    <OperationContract()>
    Function GetBills(ByVal data As String) As String
    <ServiceModel.OperationContract()>
    Function GetDT(ByVal data As String) As String
End Interface
