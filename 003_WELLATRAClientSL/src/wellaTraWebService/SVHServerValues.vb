' Linked into 001: CommonClientSettings is the one of the part that compiles this file.
Namespace wellaTraWebService
    '''<summary>
    '''Server side data 
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SVHServerValues", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.SerializableAttribute()>  _
    Public Class SVHServerValues
        Inherits CommonClientSettings
    End Class
End Namespace
