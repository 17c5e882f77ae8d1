Imports System.ServiceModel

''' <summary>
''' The contract 1C calls on http://127.0.0.1:8001/uesamples/calc. The name and namespace give the
''' SOAP actions http://UE.Samples/ICalculator/&lt;operation&gt;.
''' </summary>
<ServiceContract(Namespace:="http://UE.Samples")>
Public Interface ICalculator
    <OperationContract()>
    Function GetBills(ByVal data As String) As String
    <OperationContract()>
    Function GetDT(ByVal data As String) As String
    <OperationContract()>
    Function DoFunction(ByVal data As String) As String
End Interface
