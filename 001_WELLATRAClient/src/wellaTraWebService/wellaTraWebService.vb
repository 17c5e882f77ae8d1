' Declares the data contracts exchanged with the remote plugin service: a plugin message with a
' message type, the client data that GetBills sends, and a response contract with no members of
' its own. Each class keeps one private field per property. A setter stores a new value and raises
' PropertyChanged only when it differs, compared by reference for strings and arrays and by Equals
' for dates. IExtensibleDataObject lets DataContractSerializer keep unrecognised members in
' ExtensionData, so they survive a read-then-write round trip. The contract Name and Namespace
' attributes set the names used on the wire.
Option Strict Off
Option Explicit On

Imports System.Runtime.Serialization

Namespace wellaTraWebService
    
    ''' <summary>
    ''' The KnownType list lets DataContractSerializer accept the three listed contracts where a
    ''' PluginMessage is declared; DebuggerStepThrough makes the debugger step over these members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PluginMessage", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute(),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESSendBillClientData)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesForAltaClientData)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESClientData))>  _
    Public Class PluginMessage
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps extension data out of formatter-based serialization of this
        ''' Serializable class; DataContractSerializer reaches it through the ExtensionData property
        ''' instead.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets formatter-based deserialization accept a stream in which this field
        ''' is absent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private msgTypeField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataMember puts the property on the wire under its own name. Json.NET also treats
        ''' DataContract members as opt-in, so ExtensionData, which lacks the attribute, is not
        ''' written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property msgType() As String
            Get
                Return Me.msgTypeField
            End Get
            Set
                ' Reference comparison means an equal string held in a different instance still
                ' raises PropertyChanged, while the same instance does not.
                If (Object.ReferenceEquals(Me.msgTypeField, value) <> true) Then
                    Me.msgTypeField = value
                    Me.RaisePropertyChanged("msgType")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent with no subscribers does nothing.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' The dotted contract name, not the class name, is what DataContractSerializer writes and
    ''' expects.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.MakeServicesOnDeclarationRise.ClientData", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute()>  _
    Public Class AutomationsMakeServicesOnDeclarationRiseClientData
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' GetBills sets a one-element array when an INN part is present; otherwise it stays
        ''' Nothing and serializes as null.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private INNsField() As String
        
        ''' <summary>
        ''' Date is a value type, so an unset date is Date.MinValue rather than absent; GetBills
        ''' leaves it that way when fewer than four parts arrive.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastReciveDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReciveToDateField As Date
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property INNs() As String()
            Get
                Return Me.INNsField
            End Get
            Set
                ' A new array with the same INNs still counts as a change, because only references
                ' are compared.
                If (Object.ReferenceEquals(Me.INNsField, value) <> true) Then
                    Me.INNsField = value
                    Me.RaisePropertyChanged("INNs")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LastReciveDate() As Date
            Get
                Return Me.LastReciveDateField
            End Get
            Set
                ' Equals compares the stored value, so assigning the same moment again raises
                ' nothing.
                If (Me.LastReciveDateField.Equals(value) <> true) Then
                    Me.LastReciveDateField = value
                    Me.RaisePropertyChanged("LastReciveDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ReciveToDate() As Date
            Get
                Return Me.ReciveToDateField
            End Get
            Set
                If (Me.ReciveToDateField.Equals(value) <> true) Then
                    Me.ReciveToDateField = value
                    Me.RaisePropertyChanged("ReciveToDate")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' With no data members of its own, any content the server sends for this contract ends up in
    ''' ExtensionData.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.MakeServicesOnDeclarationRise.ClientDataResponce", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute()>  _
    Public Class AutomationsMakeServicesOnDeclarationRiseClientDataResponce
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
