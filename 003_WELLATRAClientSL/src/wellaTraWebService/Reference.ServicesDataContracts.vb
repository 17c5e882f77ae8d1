' Holds the data contracts that a service client sends to and receives from the web service, for
' serialization by DataContractSerializer under one shared contract namespace. Each class stores
' its values in private backing fields and exposes them through DataMember properties. Each setter
' raises PropertyChanged only when the guard sees a different value or reference. Each class also
' carries an ExtensionDataObject, so members this client does not know about survive a round trip
' of receiving and sending back. ClientDataItem wraps a list of Item name/value pairs and an
' Object-typed Param, whose runtime type has to be one of its KnownType entries. GetEDCodesList
' inherits CommonClientSettings and its change notification, while GetEDAttachementDocsCodesResult
' declares the same members itself without that base class.
Namespace wellaTraWebService
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these accessors. The DataContract Name and
    ''' Namespace fix the name on the wire apart from the CLR name. Serializable together with
    ''' OptionalField lets field-based serializers read streams that lack some fields.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ServerRequestsItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.SerializableAttribute()>  _
    Public Class ServerRequestsItem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' DataContractSerializer fills this through IExtensibleDataObject with any incoming
        ''' elements it could not match to a DataMember, and writes them out again when serializing.
        ''' NonSerialized keeps it out of field-based serialization that honours
        ''' SerializableAttribute.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' DataMember members are not IsRequired, so an incoming message without this element still
        ''' deserializes and leaves the field Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private dataField As String
        
        ''' <summary>
        ''' An id absent from the incoming data stays Guid.Empty. Callers cannot tell a missing id
        ''' from an explicitly empty one.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As System.Guid
        
        ''' <summary>
        ''' When the element is absent, this holds the enum value whose underlying number is zero,
        ''' whether or not the enum gives that number a name.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private statusField As Sys_wellaTra_ServerRequestRequestStatusTypes
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private typeField As Sys_wellaTra_ServerRequestRequestTypes
        
        ''' <summary>
        ''' Browsable(false) hides this from property grids. The setter stores without notification
        ''' because the serializer assigns it during deserialization.
        ''' </summary>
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
        Public Property data() As String
            Get
                Return Me.dataField
            End Get
            Set
                ' ReferenceEquals compares object identity, not text. Assigning a different String
                ' instance with the same characters still stores it and raises PropertyChanged.
                ' Reassigning the same instance, or Nothing over Nothing, raises nothing.
                If (Object.ReferenceEquals(Me.dataField, value) <> true) Then
                    Me.dataField = value
                    Me.RaisePropertyChanged("data")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As System.Guid
            Get
                Return Me.idField
            End Get
            Set
                ' Guid.Equals compares the value, so assigning a separately built Guid with the
                ' same value changes nothing and raises no event.
                If (Me.idField.Equals(value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property status() As Sys_wellaTra_ServerRequestRequestStatusTypes
            Get
                Return Me.statusField
            End Get
            Set
                ' Enum Equals compares type and underlying value, so assigning the current status
                ' again is silent.
                If (Me.statusField.Equals(value) <> true) Then
                    Me.statusField = value
                    Me.RaisePropertyChanged("status")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property type() As Sys_wellaTra_ServerRequestRequestTypes
            Get
                Return Me.typeField
            End Get
            Set
                ' Same value comparison as status. A type equal to the stored one leaves the field
                ' and its listeners untouched.
                If (Me.typeField.Equals(value) <> true) Then
                    Me.typeField = value
                    Me.RaisePropertyChanged("type")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Each class declares its own event, so subscribers must attach to the specific instance
        ''' whose properties they watch.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' RaiseEvent does nothing when no handler is attached, so setters can call this
        ''' unconditionally. Handlers run synchronously before the setter returns. It is Protected
        ''' so derived contracts can raise notifications for their own members.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Pairs a plugin identifier with a data string and follows the same guarded-setter and
    ''' extension-data pattern as ServerRequestsItem.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PluginRequestsItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.SerializableAttribute()>  _
    Public Class PluginRequestsItem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private dataField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pluginIDField As String
        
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
        Public Property data() As String
            Get
                Return Me.dataField
            End Get
            Set
                ' Identity comparison, so equal text held in a new string instance still counts as
                ' a change.
                If (Object.ReferenceEquals(Me.dataField, value) <> true) Then
                    Me.dataField = value
                    Me.RaisePropertyChanged("data")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property pluginID() As String
            Get
                Return Me.pluginIDField
            End Get
            Set
                ' Same identity guard as data. Setting pluginID to Nothing when it already holds
                ' Nothing raises no event.
                If (Object.ReferenceEquals(Me.pluginIDField, value) <> true) Then
                    Me.pluginIDField = value
                    Me.RaisePropertyChanged("pluginID")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' A single Name/Value string pair. ClientDataItem.Functions carries lists of these, and
    ''' ClientDataItem also lists Item and List(Of Item) as known types.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Item", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.SerializableAttribute()>  _
    Public Class Item
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private NameField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ValueField As String
        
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
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                ' Identity guard. Two separately read strings with equal text still cause a store
                ' and a notification.
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.ValueField
            End Get
            Set
                ' Inside this Set block, the lowercase value binds to the implicit setter
                ' parameter rather than the Value property, because VB resolves the local name
                ' first. Reading the property here would need Me.Value.
                If (Object.ReferenceEquals(Me.ValueField, value) <> true) Then
                    Me.ValueField = value
                    Me.RaisePropertyChanged("Value")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<summary>
    '''Clients common data object
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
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
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.List(Of Item))),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(CommonClientSettings)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.List(Of SVHProcessItem.FreightClaimItem))),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.FreightClaimItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.List(Of SVHProcessItem.ReciverItem))),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.ReciverItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.List(Of SVHProcessItem.StatusItem))),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.StatusItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.List(Of SVHProcessItem.StorageExitInfoItem))),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.StorageExitInfoItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.List(Of SVHProcessItem.StorageInfoItem))),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHProcessItem.StorageInfoItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHServerValues)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(GetEDCodesList)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(GetEDAttachementDocsCodesResult)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.List(Of ServerRequestsItem))),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.List(Of String))),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.Dictionary(Of Object, Object))),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(System.Collections.Generic.Dictionary(Of String, String))),  _
     System.SerializableAttribute()>  _
    Public Class ClientDataItem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' ClientDataItem's extension data keeps unknown incoming members so that sending the same
        ''' instance back to the service includes them again.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' When the element is missing, Functions stays Nothing rather than becoming an empty list,
        ''' so readers have to check for Nothing before iterating.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FunctionsField As System.Collections.Generic.List(Of Item)
        
        ''' <summary>
        ''' Param is typed Object, so the serializer records the runtime type in the XML and accepts
        ''' only types it knows. The class's KnownType list supplies those: enums, payload classes,
        ''' settings classes, SVHProcessItem and its nested item lists, and several generic lists
        ''' and dictionaries. For example, a List(Of String) in Param serializes because it is
        ''' listed, while a List(Of Integer) is not listed and makes serialization fail.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ParamField As Object
        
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
        Public Property Functions() As System.Collections.Generic.List(Of Item)
            Get
                Return Me.FunctionsField
            End Get
            Set
                ' Only replacing the list raises PropertyChanged. Adding or removing Items on the
                ' list already held changes its contents without any notification.
                If (Object.ReferenceEquals(Me.FunctionsField, value) <> true) Then
                    Me.FunctionsField = value
                    Me.RaisePropertyChanged("Functions")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Param() As Object
            Get
                Return Me.ParamField
            End Get
            Set
                ' A value type assigned to Param is boxed into a new object each time, so
                ' ReferenceEquals is false. Setting Param to 5 twice therefore raises
                ' PropertyChanged twice.
                If (Object.ReferenceEquals(Me.ParamField, value) <> true) Then
                    Me.ParamField = value
                    Me.RaisePropertyChanged("Param")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<summary>
    '''Settings Master
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="CommonClientSettings", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(SVHServerValues)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(GetEDCodesList)),  _
     System.SerializableAttribute()>  _
    Public Class CommonClientSettings
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The KnownType entries for SVHServerValues and GetEDCodesList let instances of those
        ''' types travel wherever a member is declared as CommonClientSettings. For GetEDCodesList,
        ''' which inherits this class, the type name written on the wire tells the reader which
        ''' class to build.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' An absent element leaves the default Date, midnight of 1/1/0001, which callers cannot
        ''' tell apart from an explicit value of that date.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _dataField As Date
        
        ''' <summary>
        ''' An absent element deserializes as False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _isAllowedField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _pkField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _skField As String
        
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
        Public Property _data() As Date
            Get
                Return Me._dataField
            End Get
            Set
                ' Date.Equals compares ticks only and ignores Kind. Assigning the same ticks with
                ' a different Kind therefore counts as no change, and the new Kind is not stored.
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
                ' Boolean comparison. Only a flip between True and False stores the value and
                ' raises the event.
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
                ' Identity guard, as with the other strings. Equal text in a different instance
                ' still replaces the field.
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
                ' Same identity rule as _pk. Listeners may receive a notification even when the
                ' visible text is unchanged.
                If (Object.ReferenceEquals(Me._skField, value) <> true) Then
                    Me._skField = value
                    Me.RaisePropertyChanged("_sk")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Overridable access through Protected lets GetEDCodesList raise Codes changes on this
        ''' same event, so one subscription covers the inherited members and Codes.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<summary>
    '''Server Data for Trade Info
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="GetEDCodesList", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.SerializableAttribute()>  _
    Public Class GetEDCodesList
        Inherits WELLATRA.Client.SL.wellaTraWebService.CommonClientSettings
        
        ''' <summary>
        ''' GetEDCodesList has no ExtensionData or event of its own and uses the base class's.
        ''' DataContractSerializer writes the base members first, in ordinal order _data,
        ''' _isAllowed, _pk, _sk, and then Codes.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodesField As System.Collections.Generic.Dictionary(Of String, String)
        
        ''' <summary>
        ''' Codes may be Nothing when the element is absent. Adding or changing keys in the
        ''' dictionary already held raises nothing, and only assigning a different dictionary
        ''' notifies.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Codes() As System.Collections.Generic.Dictionary(Of String, String)
            Get
                Return Me.CodesField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CodesField, value) <> true) Then
                    Me.CodesField = value
                    ' Calls the inherited protected method, so the notification goes to handlers
                    ' attached to the base class's PropertyChanged event.
                    Me.RaisePropertyChanged("Codes")
                End If
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Server Data for Trade Info
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="GetEDAttachementDocsCodesResult", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.SerializableAttribute()>  _
    Public Class GetEDAttachementDocsCodesResult
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' GetEDAttachementDocsCodesResult declares the same members as GetEDCodesList directly
        ''' instead of inheriting them. An instance is therefore not a CommonClientSettings and
        ''' cannot be used where that type is expected. With no base class, ordinal sorting puts
        ''' uppercase Codes before the underscore members, so its wire order is Codes, _data,
        ''' _isAllowed, _pk, _sk.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Stays Nothing if the incoming message has no Codes element, and an empty dictionary on
        ''' the wire yields an empty, non-Nothing instance.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodesField As System.Collections.Generic.Dictionary(Of String, String)
        
        ''' <summary>
        ''' Defaults to midnight of 1/1/0001 when absent, as in CommonClientSettings.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _dataField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _isAllowedField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _pkField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _skField As String
        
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
        Public Property Codes() As System.Collections.Generic.Dictionary(Of String, String)
            Get
                Return Me.CodesField
            End Get
            Set
                ' Identity guard. Only a different dictionary reference stores and notifies, and
                ' in-place edits stay silent.
                If (Object.ReferenceEquals(Me.CodesField, value) <> true) Then
                    Me.CodesField = value
                    Me.RaisePropertyChanged("Codes")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _data() As Date
            Get
                Return Me._dataField
            End Get
            Set
                ' Ticks-only comparison, so a value differing only in Kind is treated as
                ' unchanged.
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
                ' Separate string instances with equal text still trigger the store and the event.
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
        ''' This class has its own notification method and event, independent of
        ''' CommonClientSettings, because it does not inherit from it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
