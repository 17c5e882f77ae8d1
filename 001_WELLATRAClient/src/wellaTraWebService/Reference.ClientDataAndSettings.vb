' Defines two data contracts that the client exchanges with a web service through the data
' contract serializer. ClientDataItem carries an array of Item under Functions and an untyped
' Param value, and CommonClientSettings carries a date, a Boolean flag and two strings. Both
' classes keep unrecognised incoming members in ExtensionData, so they survive a read and a later
' write. Each property setter raises PropertyChanged only when the stored value actually changes,
' which lets bound views refresh without extra events.
Option Strict On
Option Explicit On


Namespace wellaTraWebService
    
    ''' <summary>
    ''' The contract name and namespace here must match the service's contract exactly, or the
    ''' serializer will not map incoming elements onto this class. Because Param is typed Object,
    ''' each concrete type that may be stored in it has to appear in this KnownType list. A runtime
    ''' type that is not listed here or resolved some other way makes serialization fail with a
    ''' SerializationException. Array and dictionary forms are listed separately from their element
    ''' types because the serializer treats each one as a distinct type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClientDataItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Sys_wellaTra_ServerRequestRequestStatusTypes)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Sys_wellaTra_ServerRequestRequestTypes)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Enum_SVH_ProcessStatus)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsMakeServicesOnDeclarationRiseClientData)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsMakeServicesOnDeclarationRiseClientDataResponce)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESClientData)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(PluginMessage)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESClientDataResponce)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESSendBillClientData)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesForAltaClientData)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ClientInfoItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ServerRequestsItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(PluginRequestsItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Item)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Item())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CommonClientSettings)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.FreightClaimItem())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.FreightClaimItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.ReciverItem())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.ReciverItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.StatusItem())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.StatusItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.StorageExitInfoItem())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.StorageExitInfoItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.StorageInfoItem())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.StorageInfoItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHServerValues)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(GetEDCodesList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(GetEDAttachementDocsCodesResult)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ServerRequestsItem())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(String())),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.Dictionary(Of Object, Object))),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.Dictionary(Of String, String)))>  _
    Public Class ClientDataItem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps this field out of the binary serialization that
        ''' SerializableAttribute allows. The data contract serializer still fills and writes it
        ''' through the IExtensibleDataObject interface.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization succeed when an older payload lacks this
        ''' field. In that case the field stays Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FunctionsField() As Item
        
        ''' <summary>
        ''' The serializer writes a type hint with this value, and on reading it creates whichever
        ''' known type the hint names. Code that reads Param must therefore check or cast its
        ''' runtime type.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ParamField As Object
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The DataMember name defaults to the property name, so renaming this property changes the
        ''' wire contract.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Functions() As Item()
            Get
                Return Me.FunctionsField
            End Get
            Set
                ' This compares identity, not contents. Assigning a new array with the same
                ' elements still raises PropertyChanged, while assigning the same array instance
                ' raises nothing. Changing elements inside the current array never raises the
                ' event.
                If (Object.ReferenceEquals(Me.FunctionsField, value) <> true) Then
                    Me.FunctionsField = value
                    Me.RaisePropertyChanged("Functions")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Like Functions, this is emitted under its property name, and its value must be one of
        ''' the known types listed on the class.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Param() As Object
            Get
                Return Me.ParamField
            End Get
            Set
                ' The identity check means that two equal but separately boxed values count as a
                ' change. For example, setting Param to a newly boxed 5 when it already holds a
                ' different boxed 5 still raises the event.
                If (Object.ReferenceEquals(Me.ParamField, value) <> true) Then
                    Me.ParamField = value
                    Me.RaisePropertyChanged("Param")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Both setters call this after they store the new value, so handlers always read the
        ''' updated property.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The handler is copied to a local before the null check. If the last subscriber
            ' detaches between the check and the call, the invoke then uses the copy instead of
            ' failing on Nothing.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' The KnownType list here covers only the types the service may send in place of this settings
    ''' contract.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CommonClientSettings", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHServerValues)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(GetEDCodesList))>  _
    Public Class CommonClientSettings
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' When the payload omits this member, the field keeps the Date default, which is the
        ''' minimum date value. Callers cannot tell that apart from an explicitly sent minimum date.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _dataField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _isAllowedField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _pkField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _skField As String
        
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The DataMember names keep the leading underscore, so the wire elements are named _data,
        ''' _isAllowed, _pk and _sk exactly.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _data() As Date
            Get
                Return Me._dataField
            End Get
            Set
                ' Value-type properties compare with Equals instead of identity. Setting _data to
                ' the same date, or _isAllowed to True when it is already True, stores nothing and
                ' raises no event.
                If (Me._dataField.Equals(value) <> true) Then
                    Me._dataField = value
                    Me.RaisePropertyChanged("_data")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _isAllowed() As Boolean
            Get
                Return Me._isAllowedField
            End Get
            Set
                If (Me._isAllowedField.Equals(value) <> true) Then
                    Me._isAllowedField = value
                    Me.RaisePropertyChanged("_isAllowed")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _pk() As String
            Get
                Return Me._pkField
            End Get
            Set
                ' String properties compare references, not text. Assigning an equal string built
                ' separately, for example from deserialization or concatenation, still raises
                ' PropertyChanged for _pk, and the same rule applies to _sk below.
                If (Object.ReferenceEquals(Me._pkField, value) <> true) Then
                    Me._pkField = value
                    Me.RaisePropertyChanged("_pk")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _sk() As String
            Get
                Return Me._skField
            End Get
            Set
                If (Object.ReferenceEquals(Me._skField, value) <> true) Then
                    Me._skField = value
                    Me.RaisePropertyChanged("_sk")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' This duplicates the helper in ClientDataItem because each class implements
        ''' INotifyPropertyChanged on its own, with its own event backing field.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
