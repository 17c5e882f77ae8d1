' Declares the client-side WCF contract for a remote service, along with two enums that some
' replies carry. The IWebService interface lists each operation that a proxy or ChannelFactory can
' call. Every operation is request-reply over SOAP, and the server dispatches it by its Action and
' ReplyAction strings, so these strings, the contract names and the parameter names must stay
' identical to the service's. Most operations exchange plain strings or Booleans. LDG returns
' Object, and its list of known types tells the serializer which concrete types may arrive in that
' slot. The enums go on the wire by member name under a fixed data-contract namespace.
Imports System.ServiceModel
Imports System.ServiceModel.Description

Namespace wellaTraWebService
''' <summary>
''' ConfigurationName is the contract name that a client endpoint in the application configuration
''' must give; changing it here without changing the configuration makes the endpoint lookup fail.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
 System.ServiceModel.ServiceContractAttribute(ConfigurationName:="wellaTraWebService.IWebService")> _
Public Interface IWebService
	''' <summary>
	''' Each operation's Action and ReplyAction follow one pattern: the contract namespace, then the
	''' interface name, then the operation name, with Response appended for the reply. The
	''' Dictionary(Of Object, Object) reply has untyped keys and values, and the known-type list
	''' declared on LDG applies only to LDG, not to this operation.
	''' </summary>
	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/GetContracts", ReplyAction:="http://tempuri.org/IWebService/GetContractsResponse")> _
	Function GetContracts(ByVal _message As String) As System.Collections.Generic.Dictionary(Of Object, Object)

	''' <summary>
	''' The Stream is the only body parameter, which WCF requires for a streamed message body;
	''' whether it is actually streamed or buffered depends on the binding's transfer mode.
	''' </summary>
	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/LoadData", ReplyAction:="http://tempuri.org/IWebService/LoadDataResponse")> _
	Sub LoadData(ByVal _message As System.IO.Stream)

	''' <summary>
	''' Declared as a Sub without IsOneWay, so the call is still request-reply: the caller waits for
	''' the empty reply, and server faults surface as exceptions. The same holds for every other Sub
	''' here.
	''' </summary>
	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/LoadEdDoc", ReplyAction:="http://tempuri.org/IWebService/LoadEdDocResponse")> _
	Sub LoadEdDoc(ByVal _di As String, ByVal _mt As String, ByVal _message As String)

	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/LD", ReplyAction:="http://tempuri.org/IWebService/LDResponse")> _
	Function LD(ByVal _message As String) As Boolean

	''' <summary>
	''' Because the reply is typed as Object, the serializer can only resolve runtime types listed
	''' here. Arrays are separate types from their elements, so Item and Item() each need an entry.
	''' A reply holding an unlisted type fails deserialization on the client, even if the class
	''' exists in this project.
	''' </summary>
	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/LDG", ReplyAction:="http://tempuri.org/IWebService/LDGResponse")>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(Sys_wellaTra_ServerRequestRequestStatusTypes))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(Sys_wellaTra_ServerRequestRequestTypes))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(Enum_SVH_ProcessStatus))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(AutomationsMakeServicesOnDeclarationRiseClientData))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(AutomationsMakeServicesOnDeclarationRiseClientDataResponce))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESClientData))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(PluginMessage))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESClientDataResponce))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESSendBillClientData))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(AutomationsExportImportServicesForAltaClientData))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(ClientInfoItem))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(ServerRequestsItem))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(PluginRequestsItem))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(Item))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(ClientDataItem))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(Item()))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(CommonClientSettings))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHProcessItem))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHProcessItem.FreightClaimItem()))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHProcessItem.FreightClaimItem))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHProcessItem.ReciverItem()))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHProcessItem.ReciverItem))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHProcessItem.StatusItem()))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHProcessItem.StatusItem))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHProcessItem.StorageExitInfoItem()))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHProcessItem.StorageExitInfoItem))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHProcessItem.StorageInfoItem()))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHProcessItem.StorageInfoItem))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(SVHServerValues))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(GetEDCodesList))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(GetEDAttachementDocsCodesResult))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(ServerRequestsItem()))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(Byte()))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(String()))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(System.Collections.Generic.Dictionary(Of Object, Object)))>
	<System.ServiceModel.ServiceKnownTypeAttribute(GetType(System.Collections.Generic.Dictionary(Of String, String)))>
	Function LDG(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Object

	''' <summary>
	''' SVHLoadA through SVHLoadD share one signature of three strings returning a Boolean and
	''' differ only in their action names, so the method chosen is what decides which server
	''' operation runs.
	''' </summary>
	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/SVHLoadA", ReplyAction:="http://tempuri.org/IWebService/SVHLoadAResponse")> _
	Function SVHLoadA(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean

	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/SVHLoadB", ReplyAction:="http://tempuri.org/IWebService/SVHLoadBResponse")> _
	Function SVHLoadB(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean

	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/SVHLoadC", ReplyAction:="http://tempuri.org/IWebService/SVHLoadCResponse")> _
	Function SVHLoadC(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean

	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/SVHLoadD", ReplyAction:="http://tempuri.org/IWebService/SVHLoadDResponse")> _
	Function SVHLoadD(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean

	''' <summary>
	''' The reply type is declared here rather than as Object, so SVHServerValues deserializes
	''' without relying on LDG's known-type list.
	''' </summary>
	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/SVHGetServerValues", ReplyAction:="http://tempuri.org/IWebService/SVHGetServerValuesResponse")> _
	Function SVHGetServerValues(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As SVHServerValues

	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/GetEDCodes", ReplyAction:="http://tempuri.org/IWebService/GetEDCodesResponse")> _
	Function GetEDCodes(ByVal _mk As String, ByVal _sk As String) As GetEDCodesList

	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/GetEDAttachementDocsCodes", ReplyAction:="http://tempuri.org/IWebService/GetEDAttachementDocsCodesResponse")> _
	Function GetEDAttachementDocsCodes(ByVal _mk As String, ByVal _sk As String) As GetEDAttachementDocsCodesResult

	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/GetSettings", ReplyAction:="http://tempuri.org/IWebService/GetSettingsResponse")> _
	Function GetSettings(ByVal _message As String) As String

	''' <summary>
	''' A Nothing reply from the server arrives as Nothing, while an empty array arrives as a
	''' zero-length array, so callers must handle both cases.
	''' </summary>
	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/GetServerRequests", ReplyAction:="http://tempuri.org/IWebService/GetServerRequestsResponse")> _
	Function GetServerRequests(ByVal _di As String, ByVal _mt As String, ByVal _message As String) As ServerRequestsItem()

	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/SetServerRequestsResult", ReplyAction:="http://tempuri.org/IWebService/SetServerRequestsResultResponse")> _
	Sub SetServerRequestsResult(ByVal _di As String, ByVal _mt As String, ByVal _message As String)

	''' <summary>
	''' The method name also supplies the default operation name used for the request and reply body
	''' wrapper elements. Renaming it, even changing only its case, changes those elements while the
	''' Action stays the same.
	''' </summary>
	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/plugInCall", ReplyAction:="http://tempuri.org/IWebService/plugInCallResponse")> _
	Function plugInCall(ByVal _di As String, ByVal _mt As String, ByVal _message As String) As String


	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/ClientStatus", ReplyAction:="http://tempuri.org/IWebService/ClientStatusResponse")> _
	Sub ClientStatus(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String)

	<System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IWebService/SendMessage", ReplyAction:="http://tempuri.org/IWebService/SendMessageResponse")> _
	Sub SendMessage(ByVal _di As String, ByVal _mt As String, ByVal _message As String)

End Interface
''' <summary>
''' Name and Namespace must match the server's data contract exactly. The dotted Name maps this
''' top-level enum onto a type that the service names that way.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 System.Runtime.Serialization.DataContractAttribute(Name:="Sys_wellaTra_ServerRequest.RequestStatusTypes", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.DataBase")> _
Public Enum Sys_wellaTra_ServerRequestRequestStatusTypes

	''' <summary>
	''' EnumMemberAttribute without a Value puts the member name on the wire, so members are matched
	''' by name and the numbers matter only for local casts and comparisons. A value the server
	''' sends that has no member here fails deserialization.
	''' </summary>
	<System.Runtime.Serialization.EnumMemberAttribute()> _
	Processing = 0

	<System.Runtime.Serialization.EnumMemberAttribute()> _
	Err = 1

	<System.Runtime.Serialization.EnumMemberAttribute()> _
	Complite = 2

	<System.Runtime.Serialization.EnumMemberAttribute()> _
	None = 3

	<System.Runtime.Serialization.EnumMemberAttribute()> _
	Canceled = 4

	<System.Runtime.Serialization.EnumMemberAttribute()> _
	CompliteNotFound = 5
End Enum

''' <summary>
''' Uses the same data-contract namespace as the status enum. Both enums are registered as known
''' types on LDG, so either can arrive boxed in its Object reply.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"), _
 System.Runtime.Serialization.DataContractAttribute(Name:="Sys_wellaTra_ServerRequest.RequestTypes", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.DataBase")> _
Public Enum Sys_wellaTra_ServerRequestRequestTypes

	''' <summary>
	''' The brackets escape the identifier so it doesn't clash with the System namespace; the
	''' serialized member name is still System.
	''' </summary>
	<Global.System.Runtime.Serialization.EnumMemberAttribute()> _
	[System] = 0

	<Global.System.Runtime.Serialization.EnumMemberAttribute()> _
	Declaration = 1

	<Global.System.Runtime.Serialization.EnumMemberAttribute()> _
	DBConnection = 2
End Enum
End Namespace
