' Declares the client-side WCF contract for the remote service. A proxy or channel built from this
' interface turns each method call into a request message, identified by the operation's Action,
' and turns the reply back into the return value. The operations cover contract and token queries,
' product activation and use, tracing and logging, update checks, messaging and news retrieval.
' The numbered variants are separate operations on the wire, not overloads of one call.
Option Strict On
Option Explicit On


Namespace FenverelServiceST
    
    ''' <summary>
    ''' The client configuration looks up this contract's endpoint by ConfigurationName, so the
    ''' contract name given there must match this string exactly. GeneratedCodeAttribute marks the
    ''' interface as tool output, so hand edits may be lost when the reference is regenerated.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="FenverelServiceST.IFenverelServiceST")>  _
    Public Interface IFenverelServiceST
        
        ''' <summary>
        ''' The server dispatches each request by comparing its Action exactly. Each ReplyAction is
        ''' the same path with a Response suffix, and changing either string breaks the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/GetContracts", ReplyAction:="http://tempuri.org/IFenverelServiceST/GetContractsResponse")>  _
        Function GetContracts(ByVal _message As String) As System.Collections.Generic.Dictionary(Of Object, Object)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/GetTimeToken", ReplyAction:="http://tempuri.org/IFenverelServiceST/GetTimeTokenResponse")>  _
        Function GetTimeToken() As String
        
        ''' <summary>
        ''' GetTimeTokenV2 and GetTimeTokenV3 take the same single string, but each has its own
        ''' Action. The version suffix in the name, not the signature, decides which operation the
        ''' server runs.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/GetTimeTokenV2", ReplyAction:="http://tempuri.org/IFenverelServiceST/GetTimeTokenV2Response")>  _
        Function GetTimeTokenV2(ByVal GK As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/GetTimeTokenV3", ReplyAction:="http://tempuri.org/IFenverelServiceST/GetTimeTokenV3Response")>  _
        Function GetTimeTokenV3(ByVal GK As String) As String
        
        ''' <summary>
        ''' Parameters are sent as named message parts in declared order, so renaming a parameter
        ''' changes the request's wire format.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/ActivateProduct", ReplyAction:="http://tempuri.org/IFenverelServiceST/ActivateProductResponse")>  _
        Function ActivateProduct(ByVal UID As System.Guid, ByVal OrgSKEY As String, ByVal ProjectSKEY As String, ByVal ContSKEY As System.Guid) As IFenverelServiceSTActivateProductResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/UseProduct", ReplyAction:="http://tempuri.org/IFenverelServiceST/UseProductResponse")>  _
        Function UseProduct(ByVal _data As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/UseProductHidden", ReplyAction:="http://tempuri.org/IFenverelServiceST/UseProductHiddenResponse")>  _
        Function UseProductHidden(ByVal _data As IFenverelServiceSTUseProductMessage) As IFenverelServiceSTUseProductResponce
        
        ''' <summary>
        ''' These Subs set no IsOneWay, so each one is request-reply. The caller blocks until the
        ''' empty reply arrives, and a server fault surfaces as an exception at the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/TraceInfo", ReplyAction:="http://tempuri.org/IFenverelServiceST/TraceInfoResponse")>  _
        Sub TraceInfo(ByVal _caller As String, ByVal _event As String, ByVal obj_ As String)
        
        ''' <summary>
        ''' traceErr and traceLog keep lowercase names in their Action strings. Actions are compared
        ''' exactly, so these must not be recased to match the other methods.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/traceErr", ReplyAction:="http://tempuri.org/IFenverelServiceST/traceErrResponse")>  _
        Sub traceErr(ByVal __caller As String, ByVal _comp As String, ByVal _ex As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/TraceErrV2", ReplyAction:="http://tempuri.org/IFenverelServiceST/TraceErrV2Response")>  _
        Sub TraceErrV2(ByVal __caller As String, ByVal _ex As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/traceLog", ReplyAction:="http://tempuri.org/IFenverelServiceST/traceLogResponse")>  _
        Sub traceLog(ByVal __caller As String, ByVal _comp As String, ByVal _ex As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/CheckForUpdate", ReplyAction:="http://tempuri.org/IFenverelServiceST/CheckForUpdateResponse")>  _
        Function CheckForUpdate(ByVal _caller As String) As IFenverelServiceSTUpdateInfo
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/CheckForUpdateV2", ReplyAction:="http://tempuri.org/IFenverelServiceST/CheckForUpdateV2Response")>  _
        Function CheckForUpdateV2(ByVal _data As IFenverelServiceSTUpdateInfoData) As IFenverelServiceSTUpdateInfo
        
        ''' <summary>
        ''' The reply carries only a Single, so the caller gets one numeric value back rather than a
        ''' status object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/SESSendMessage", ReplyAction:="http://tempuri.org/IFenverelServiceST/SESSendMessageResponse")>  _
        Function SESSendMessage(ByVal _OK As String, ByVal _CK As String, ByVal _PK As String, ByVal _m As IFenverelServiceSTMessageBody) As Single
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/OneSProductUse", ReplyAction:="http://tempuri.org/IFenverelServiceST/OneSProductUseResponse")>  _
        Function OneSProductUse(ByVal _data As IFenverelServiceSTOneSProductUseMessage) As IFenverelServiceSTOneSProductUseResponce
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/SVH_ProductUse", ReplyAction:="http://tempuri.org/IFenverelServiceST/SVH_ProductUseResponse")>  _
        Function SVH_ProductUse(ByVal _data As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IFenverelServiceST/GetProjectNews", ReplyAction:="http://tempuri.org/IFenverelServiceST/GetProjectNewsResponse")>  _
        Function GetProjectNews(ByVal _data As String) As String
    End Interface
    
End Namespace
