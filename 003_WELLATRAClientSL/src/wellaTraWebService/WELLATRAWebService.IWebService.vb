' Defines the contract a client channel uses to call the remote wellaTra web service, plus two
' enums that mirror server-side data contracts. Each operation is bound to a fixed SOAP action URI
' under the tempuri.org namespace, so a call reaches the right server routine only while these
' strings match the service's own contract. Most operations send plain strings and get back
' strings, flags, lists or dedicated result types. LDG returns Object, so its attribute list names
' every runtime type the serializer may meet in a reply, and the two enums are among those types.
#Region "Imports"
Imports WELLATRA.Client.SL.wellaTraWebService
Imports System.Runtime.Serialization
Imports System.IO
Imports System.ServiceModel
Imports System.ServiceModel.Channels
#End Region


Namespace wellaTraWebService
    ''' <summary>
    ''' ConfigurationName ties the interface to the endpoint's contract entry in client
    ''' configuration, so changing it breaks the endpoint lookup unless the configuration changes
    ''' with it.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCode("System.ServiceModel", "4.0.0.0")> _
    <ServiceContract(ConfigurationName:="wellaTraWebService.IWebService")> _
    Public Interface IWebService

        ''' <summary>
        ''' Action and ReplyAction are given explicitly, so renaming a VB method leaves the wire
        ''' name unchanged, while editing these URIs makes the message miss its server operation.
        ''' The reply is a dictionary of Object keys and values, so it can carry only types the
        ''' serializer already knows; the known-type list below applies to LDG alone.
        ''' </summary>
        <OperationContract(Action:="http://tempuri.org/IWebService/GetContracts", ReplyAction:="http://tempuri.org/IWebService/GetContractsResponse")> _
        Function GetContracts(_message As String) As Dictionary(Of Object, Object)

        ''' <summary>
        ''' A lone Stream parameter makes the raw stream the whole message body, and streamed
        ''' transfer requires it to stay the only parameter, so no further arguments can be added
        ''' here.
        ''' </summary>
        <OperationContract(Action:="http://tempuri.org/IWebService/LoadData", ReplyAction:="http://tempuri.org/IWebService/LoadDataResponse")> _
        Sub LoadData(_message As Stream)

        ''' <summary>
        ''' This is declared as a Sub but is not one-way: the ReplyAction means the caller still
        ''' waits for an empty reply, so server faults surface at the call site.
        ''' </summary>
        <OperationContract(Action:="http://tempuri.org/IWebService/LoadEdDoc", ReplyAction:="http://tempuri.org/IWebService/LoadEdDocResponse")> _
        Sub LoadEdDoc(_di As String, _mt As String, _message As String)

        <OperationContract(Action:="http://tempuri.org/IWebService/LD", ReplyAction:="http://tempuri.org/IWebService/LDResponse")> _
        Function LD(_message As String) As Boolean

        ''' <summary>
        ''' The declared return is Object, so the serializer cannot infer what comes back. Every
        ''' concrete type the server may return has to be listed, including each List(Of T) and
        ''' Dictionary variant, because a generic instantiation is a distinct type to the
        ''' serializer. Otherwise, deserializing the reply fails, so a new server result type needs
        ''' a matching attribute here.
        ''' </summary>
        <OperationContract(Action:="http://tempuri.org/IWebService/LDG", ReplyAction:="http://tempuri.org/IWebService/LDGResponse")> _
        <ServiceKnownType(GetType(Sys_wellaTra_ServerRequestRequestStatusTypes))> _
        <ServiceKnownType(GetType(Sys_wellaTra_ServerRequestRequestTypes))> _
        <ServiceKnownType(GetType(Enum_SVH_ProcessStatus))> _
        <ServiceKnownType(GetType(AutomationsMakeServicesOnDeclarationRiseClientData))> _
        <ServiceKnownType(GetType(AutomationsMakeServicesOnDeclarationRiseClientDataResponce))> _
        <ServiceKnownType(GetType(AutomationsExportImportServicesFromONESClientData))> _
        <ServiceKnownType(GetType(PluginMessage))> _
        <ServiceKnownType(GetType(AutomationsExportImportServicesFromONESClientDataResponce))> _
        <ServiceKnownType(GetType(AutomationsExportImportServicesFromONESSendBillClientData))> _
        <ServiceKnownType(GetType(AutomationsExportImportServicesForAltaClientData))> _
        <ServiceKnownType(GetType(ClientInfoItem))> _
        <ServiceKnownType(GetType(ServerRequestsItem))> _
        <ServiceKnownType(GetType(PluginRequestsItem))> _
        <ServiceKnownType(GetType(Item))> _
        <ServiceKnownType(GetType(ClientDataItem))> _
        <ServiceKnownType(GetType(List(Of Item)))> _
        <ServiceKnownType(GetType(CommonClientSettings))> _
        <ServiceKnownType(GetType(SVHProcessItem))> _
        <ServiceKnownType(GetType(List(Of SVHProcessItem.FreightClaimItem)))> _
        <ServiceKnownType(GetType(SVHProcessItem.FreightClaimItem))> _
        <ServiceKnownType(GetType(List(Of SVHProcessItem.ReciverItem)))> _
        <ServiceKnownType(GetType(SVHProcessItem.ReciverItem))> _
        <ServiceKnownType(GetType(List(Of SVHProcessItem.StatusItem)))> _
        <ServiceKnownType(GetType(SVHProcessItem.StatusItem))> _
        <ServiceKnownType(GetType(List(Of SVHProcessItem.StorageExitInfoItem)))> _
        <ServiceKnownType(GetType(SVHProcessItem.StorageExitInfoItem))> _
        <ServiceKnownType(GetType(List(Of SVHProcessItem.StorageInfoItem)))> _
        <ServiceKnownType(GetType(SVHProcessItem.StorageInfoItem))> _
        <ServiceKnownType(GetType(SVHServerValues))> _
        <ServiceKnownType(GetType(GetEDCodesList))> _
        <ServiceKnownType(GetType(GetEDAttachementDocsCodesResult))> _
        <ServiceKnownType(GetType(List(Of ServerRequestsItem)))> _
        <ServiceKnownType(GetType(Byte()))> _
        <ServiceKnownType(GetType(List(Of String)))> _
        <ServiceKnownType(GetType(Dictionary(Of Object, Object)))> _
        <ServiceKnownType(GetType(Dictionary(Of String, String)))> _
        Function LDG(_mk As String, _mt As String, _sk As String) As Object

        ''' <summary>
        ''' The four SVHLoad operations share one signature and differ only in their action URIs, so
        ''' the server chooses the routine by action alone; swapping an Action string silently swaps
        ''' which routine runs.
        ''' </summary>
        <OperationContract(Action:="http://tempuri.org/IWebService/SVHLoadA", ReplyAction:="http://tempuri.org/IWebService/SVHLoadAResponse")> _
        Function SVHLoadA(_mk As String, _mt As String, _sk As String) As Boolean

        <OperationContract(Action:="http://tempuri.org/IWebService/SVHLoadB", ReplyAction:="http://tempuri.org/IWebService/SVHLoadBResponse")> _
        Function SVHLoadB(_mk As String, _mt As String, _sk As String) As Boolean

        <OperationContract(Action:="http://tempuri.org/IWebService/SVHLoadC", ReplyAction:="http://tempuri.org/IWebService/SVHLoadCResponse")> _
        Function SVHLoadC(_mk As String, _mt As String, _sk As String) As Boolean

        <OperationContract(Action:="http://tempuri.org/IWebService/SVHLoadD", ReplyAction:="http://tempuri.org/IWebService/SVHLoadDResponse")> _
        Function SVHLoadD(_mk As String, _mt As String, _sk As String) As Boolean

        ''' <summary>
        ''' The result is typed as SVHServerValues, so this operation needs no known-type attribute
        ''' even though the same type is also listed on LDG.
        ''' </summary>
        <OperationContract(Action:="http://tempuri.org/IWebService/SVHGetServerValues", ReplyAction:="http://tempuri.org/IWebService/SVHGetServerValuesResponse")> _
        Function SVHGetServerValues(_mk As String, _mt As String, _sk As String) As SVHServerValues

        <OperationContract(Action:="http://tempuri.org/IWebService/GetEDCodes", ReplyAction:="http://tempuri.org/IWebService/GetEDCodesResponse")> _
        Function GetEDCodes(_mk As String, _sk As String) As GetEDCodesList

        <OperationContract(Action:="http://tempuri.org/IWebService/GetEDAttachementDocsCodes", ReplyAction:="http://tempuri.org/IWebService/GetEDAttachementDocsCodesResponse")> _
        Function GetEDAttachementDocsCodes(_mk As String, _sk As String) As GetEDAttachementDocsCodesResult

        <OperationContract(Action:="http://tempuri.org/IWebService/GetSettings", ReplyAction:="http://tempuri.org/IWebService/GetSettingsResponse")> _
        Function GetSettings(_message As String) As String

        <OperationContract(Action:="http://tempuri.org/IWebService/GetServerRequests", ReplyAction:="http://tempuri.org/IWebService/GetServerRequestsResponse")> _
        Function GetServerRequests(_di As String, _mt As String, _message As String) As List(Of ServerRequestsItem)

        <OperationContract(Action:="http://tempuri.org/IWebService/SetServerRequestsResult", ReplyAction:="http://tempuri.org/IWebService/SetServerRequestsResultResponse")> _
        Sub SetServerRequestsResult(_di As String, _mt As String, _message As String)

        <OperationContract(Action:="http://tempuri.org/IWebService/plugInCall", ReplyAction:="http://tempuri.org/IWebService/plugInCallResponse")> _
        Function plugInCall(_di As String, _mt As String, _message As String) As String

        <OperationContract(Action:="http://tempuri.org/IWebService/ClientStatus", ReplyAction:="http://tempuri.org/IWebService/ClientStatusResponse")> _
        Sub ClientStatus(_mk As String, _mt As String, _sk As String)

        <OperationContract(Action:="http://tempuri.org/IWebService/SendMessage", ReplyAction:="http://tempuri.org/IWebService/SendMessageResponse")> _
        Sub SendMessage(_di As String, _mt As String, _message As String)
    End Interface

    ''' <summary>
    ''' Name and Namespace must match the server's data contract exactly, including the dot in the
    ''' name, or values of this enum fail to deserialize.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")> _
    <DataContract(Name:="Sys_wellaTra_ServerRequest.RequestStatusTypes", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.DataBase")> _
    Public Enum Sys_wellaTra_ServerRequestRequestStatusTypes As Integer
        ''' <summary>
        ''' The data contract serializer writes enum members by name, not by number. Renaming a
        ''' member therefore breaks the exchange even when its integer stays the same. A status the
        ''' server sends without a matching member here also fails to deserialize, so each new
        ''' server state needs a member added.
        ''' </summary>
        <EnumMember()> _
        Processing = 0
        <EnumMember()> _
        Err = 1
        <EnumMember()> _
        Complite = 2
        <EnumMember()> _
        None = 3
        <EnumMember()> _
        Canceled = 4
        <EnumMember()> _
        CompliteNotFound = 5
    End Enum

    ''' <summary>
    ''' The same contract rules apply as for the status enum, so System, Declaration and
    ''' DBConnection must keep these exact spellings to round-trip.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")> _
    <DataContract(Name:="Sys_wellaTra_ServerRequest.RequestTypes", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.DataBase")> _
    Public Enum Sys_wellaTra_ServerRequestRequestTypes As Integer
        <EnumMember()> _
        System = 0
        <EnumMember()> _
        Declaration = 1
        <EnumMember()> _
        DBConnection = 2
    End Enum
End Namespace
