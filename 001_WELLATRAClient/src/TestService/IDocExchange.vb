' Declares a small client WCF contract with two request-reply operations. DoWork sends an empty
' request and waits for an empty reply, and GetWork returns a string.
Option Strict On
Option Explicit On


Namespace TestService
    
    ''' <summary>
    ''' The endpoint's contract setting in the client configuration must match this
    ''' ConfigurationName exactly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="TestService.IDocExchange")>  _
    Public Interface IDocExchange
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDocExchange/DoWork", ReplyAction:="http://tempuri.org/IDocExchange/DoWorkResponse")>  _
        Sub DoWork()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IDocExchange/GetWork", ReplyAction:="http://tempuri.org/IDocExchange/GetWorkResponse")>  _
        Function GetWork() As String
    End Interface
    
End Namespace
