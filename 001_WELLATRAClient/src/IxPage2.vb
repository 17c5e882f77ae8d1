''' <summary>
''' Requires implementers to expose a readable and writable Caption string.
''' </summary>
Public Interface IxPage2
    Property Caption As String
End Interface
