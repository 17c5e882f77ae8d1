' Defines the data contracts a client uses to exchange messages with a web service through the
' DataContractSerializer. Each class pairs private backing fields with public properties marked
' DataMember, so the wire shape comes from the properties and their contract names. Each setter
' assigns and raises PropertyChanged only when the incoming value differs from the stored one, so
' bound views refresh only on real changes. Classes that inherit PluginMessage rely on that base
' type for change notification. The other classes implement INotifyPropertyChanged and
' IExtensibleDataObject themselves, so elements they don't declare are kept and sent back on the
' next call.
Option Strict On
Option Explicit On


Namespace wellaTraWebService
    
    ''' <summary>
    ''' Message carrying the BillDate, BillNumber, DOCID, IDS and INNs values, sent as the contract
    ''' "Automations.ExportImportServicesFromONES.SendBillClientData". The wire name is set in the
    ''' attribute, not taken from the class name, so the class can be renamed freely while changing
    ''' Name or Namespace breaks matching with the service. It inherits PluginMessage, whose
    ''' RaisePropertyChanged each setter calls. DebuggerStepThrough makes the debugger step over
    ''' these members.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.ExportImportServicesFromONES.SendBillClientData", [Namespace]:="http://sche"& _ 
        "mas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute()>  _
    Public Class AutomationsExportImportServicesFromONESSendBillClientData
        Inherits WELLATRA.Client.wellaTraWebService.PluginMessage
        
        ''' <summary>
        ''' OptionalField lets the Serializable formatter path read an older stream that lacks this
        ''' field without failing; the field then keeps its default of Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillDateField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillNumberField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DOCIDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IDSField As String
        
        ''' <summary>
        ''' Holds an array reference, not a copy, so the caller and this object share the same
        ''' elements.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private INNsField() As String
        
        '''<summary>
        '''Gets or sets the BillDate value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BillDate() As String
            Get
                Return Me.BillDateField
            End Get
            Set
                ' Compares references, not text: if the field holds "A" and a different String
                ' instance that also reads "A" is assigned, the check is true, the field is
                ' replaced and the event fires anyway; assigning the same instance, or Nothing
                ' over Nothing, does nothing.
                If (Object.ReferenceEquals(Me.BillDateField, value) <> true) Then
                    Me.BillDateField = value
                    ' Raised after the assignment, so a handler that reads BillDate back already
                    ' sees the new value.
                    Me.RaisePropertyChanged("BillDate")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the BillNumber value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BillNumber() As String
            Get
                Return Me.BillNumberField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillNumberField, value) <> true) Then
                    Me.BillNumberField = value
                    Me.RaisePropertyChanged("BillNumber")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the DOCID value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DOCID() As String
            Get
                Return Me.DOCIDField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DOCIDField, value) <> true) Then
                    Me.DOCIDField = value
                    Me.RaisePropertyChanged("DOCID")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the IDS value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IDS() As String
            Get
                Return Me.IDSField
            End Get
            Set
                If (Object.ReferenceEquals(Me.IDSField, value) <> true) Then
                    Me.IDSField = value
                    Me.RaisePropertyChanged("IDS")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the INNs value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property INNs() As String()
            Get
                Return Me.INNsField
            End Get
            Set
                ' Only a new array reference counts as a change: writing INNs(0) = "x" into the
                ' existing array raises no event, while assigning a fresh array with the same
                ' contents does.
                If (Object.ReferenceEquals(Me.INNsField, value) <> true) Then
                    Me.INNsField = value
                    Me.RaisePropertyChanged("INNs")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Message with the ALTA_ID, Data, ErrorMsg and Id values. Data and ErrorMsg are typed Object,
    ''' so the serializer can only write or read their runtime types if it knows them; the KnownType
    ''' list below supplies those types, including the arrays and the two Dictionary forms. Putting
    ''' a value of a type not on this list, and not otherwise known to the serializer, into Data or
    ''' ErrorMsg makes serialization fail, so any new payload type needs its own KnownType entry
    ''' here.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.ExportImportServicesForAlta.ClientData", [Namespace]:="http://schemas.data"& _ 
        "contract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute(),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Sys_wellaTra_ServerRequestRequestStatusTypes)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Sys_wellaTra_ServerRequestRequestTypes)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Enum_SVH_ProcessStatus)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsMakeServicesOnDeclarationRiseClientData)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsMakeServicesOnDeclarationRiseClientDataResponce)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESClientData)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(PluginMessage)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESClientDataResponce)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESSendBillClientData)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ClientInfoItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ServerRequestsItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(PluginRequestsItem)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(Item)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(ClientDataItem)),  _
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
    Public Class AutomationsExportImportServicesForAltaClientData
        Inherits WELLATRA.Client.wellaTraWebService.PluginMessage
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ALTA_IDField As String
        
        ''' <summary>
        ''' Can hold any type on the KnownType list; readers must check and cast the runtime type,
        ''' because Option Strict forbids late-bound member access on Object.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DataField As Object
        
        ''' <summary>
        ''' Typed Object like Data, so the same known-type rule applies to whatever is stored here.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorMsgField As Object
        
        ''' <summary>
        ''' Starts as Guid.Empty; setting Id to Guid.Empty on a fresh instance therefore raises no
        ''' event.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As System.Guid
        
        '''<summary>
        '''Gets or sets the ALTA_ID value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ALTA_ID() As String
            Get
                Return Me.ALTA_IDField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ALTA_IDField, value) <> true) Then
                    Me.ALTA_IDField = value
                    Me.RaisePropertyChanged("ALTA_ID")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the Data value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Data() As Object
            Get
                Return Me.DataField
            End Get
            Set
                ' For an Object field, value types arrive boxed: assigning the Integer 5 twice
                ' creates two separate boxes, ReferenceEquals returns False, and the event fires
                ' both times even though the number is unchanged.
                If (Object.ReferenceEquals(Me.DataField, value) <> true) Then
                    Me.DataField = value
                    Me.RaisePropertyChanged("Data")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the ErrorMsg value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrorMsg() As Object
            Get
                Return Me.ErrorMsgField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrorMsgField, value) <> true) Then
                    Me.ErrorMsgField = value
                    Me.RaisePropertyChanged("ErrorMsg")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the Id value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As System.Guid
            Get
                Return Me.IdField
            End Get
            Set
                ' Guid is a value type, so Equals compares the 16 bytes; assigning an identical
                ' Guid leaves the field alone and raises nothing.
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Message holding INNs together with the two dates LastReciveDate and ReciveToDate, sent as
    ''' "Automations.ExportImportServicesFromONES.ClientData" in the Plugin data contract namespace.
    ''' The change checks follow the same rules as the classes above: array by reference, dates by
    ''' value.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.ExportImportServicesFromONES.ClientData", [Namespace]:="http://schemas.data"& _ 
        "contract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute()>  _
    Public Class AutomationsExportImportServicesFromONESClientData
        Inherits WELLATRA.Client.wellaTraWebService.PluginMessage
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private INNsField() As String
        
        ''' <summary>
        ''' Until set, this holds Date.MinValue, and the serializer writes that value as it is.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastReciveDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReciveToDateField As Date
        
        '''<summary>
        '''Gets or sets the INNs value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property INNs() As String()
            Get
                Return Me.INNsField
            End Get
            Set
                If (Object.ReferenceEquals(Me.INNsField, value) <> true) Then
                    Me.INNsField = value
                    Me.RaisePropertyChanged("INNs")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the LastReciveDate value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LastReciveDate() As Date
            Get
                Return Me.LastReciveDateField
            End Get
            Set
                ' Date.Equals compares ticks only and ignores Kind: a Utc and a Local value with
                ' equal ticks count as equal, so switching only the Kind neither updates the field
                ' nor raises the event.
                If (Me.LastReciveDateField.Equals(value) <> true) Then
                    Me.LastReciveDateField = value
                    Me.RaisePropertyChanged("LastReciveDate")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the ReciveToDate value.
        '''</summary>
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
    End Class
    
    ''' <summary>
    ''' Contract "Automations.ExportImportServicesFromONES.ClientDataResponce" declares no data
    ''' members and inherits Object instead of PluginMessage, so it carries its own notification and
    ''' extension support. On deserialization every element the service sends ends up in
    ''' ExtensionData, and it is written back out unchanged when the object is serialized again.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.ExportImportServicesFromONES.ClientDataResponce", [Namespace]:="http://sche"& _ 
        "mas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute()>  _
    Public Class AutomationsExportImportServicesFromONESClientDataResponce
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps the extension data out of the Serializable formatter path; only the
        ''' DataContractSerializer fills and reads it through the ExtensionData property.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' VB stores this event's delegate in the hidden PropertyChangedEvent field that
        ''' RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The setter stores whatever it is given with no change check and no event, because the
        ''' serializer sets this itself.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copies the delegate to a local before the null test, so a handler removed on another
            ' thread between the test and the call can't leave a Nothing delegate to invoke.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Describes a client by Application, Culture, DatabaseID, Description, Id, LastSyncDate and
    ''' System, in the WELLATRA.Web.Services contract namespace. The class declares a property named
    ''' System, so inside it an unqualified System.X would resolve to that String property. Every
    ''' framework reference here is therefore prefixed with Global., and dropping that prefix breaks
    ''' compilation.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     Global.System.Runtime.Serialization.DataContractAttribute(Name:="ClientInfoItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Service"& _ 
        "s"),  _
     Global.System.SerializableAttribute()>  _
    Public Class ClientInfoItem
        Inherits Object
        Implements Global.System.Runtime.Serialization.IExtensibleDataObject, Global.System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same round-trip storage as the other classes; NonSerialized keeps it out of the
        ''' Serializable formatter.
        ''' </summary>
        <Global.System.NonSerializedAttribute()>  _
        Private extensionDataField As Global.System.Runtime.Serialization.ExtensionDataObject
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ApplicationField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CultureField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DatabaseIDField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DescriptionField As String
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As Global.System.Guid
        
        ''' <summary>
        ''' Defaults to Date.MinValue until the service or the caller sets it.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastSyncDateField As Date
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SystemField As String
        
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the Application value.
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Application() As String
            Get
                Return Me.ApplicationField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ApplicationField, value) <> true) Then
                    Me.ApplicationField = value
                    Me.RaisePropertyChanged("Application")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the Culture value.
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Culture() As String
            Get
                Return Me.CultureField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CultureField, value) <> true) Then
                    Me.CultureField = value
                    Me.RaisePropertyChanged("Culture")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the DatabaseID value.
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property DatabaseID() As String
            Get
                Return Me.DatabaseIDField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DatabaseIDField, value) <> true) Then
                    Me.DatabaseIDField = value
                    Me.RaisePropertyChanged("DatabaseID")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the Description value.
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Description() As String
            Get
                Return Me.DescriptionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.DescriptionField, value) <> true) Then
                    Me.DescriptionField = value
                    Me.RaisePropertyChanged("Description")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the Id value.
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As Global.System.Guid
            Get
                Return Me.IdField
            End Get
            Set
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the LastSyncDate value.
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LastSyncDate() As Date
            Get
                Return Me.LastSyncDateField
            End Get
            Set
                ' Like the other Date setters this compares ticks only, so the Kind of the stored
                ' value stays unchanged when only the Kind differs.
                If (Me.LastSyncDateField.Equals(value) <> true) Then
                    Me.LastSyncDateField = value
                    Me.RaisePropertyChanged("LastSyncDate")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the System value.
        '''</summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property System() As String
            Get
                Return Me.SystemField
            End Get
            Set
                ' Reference comparison as in the other String setters; the event name "System" is
                ' the property name, not the namespace.
                If (Object.ReferenceEquals(Me.SystemField, value) <> true) Then
                    Me.SystemField = value
                    Me.RaisePropertyChanged("System")
                End If
            End Set
        End Property
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Global. is needed here too, because the property named System would otherwise shadow
            ' the namespace inside this method.
            Dim handler As Global.System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Request record with data, id, status and type in the WELLATRA.Web.Services namespace. The
    ''' lower-case property names are also the wire element names, since DataMember sets no Name, so
    ''' renaming a property changes the contract. status and type use two enum types that are also
    ''' on the KnownType list above.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ServerRequestsItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web."& _ 
        "Services"),  _
     System.SerializableAttribute()>  _
    Public Class ServerRequestsItem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private dataField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As System.Guid
        
        ''' <summary>
        ''' An enum field starts at the member with underlying value zero, whether or not that value
        ''' is named in the enum.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private statusField As Sys_wellaTra_ServerRequestRequestStatusTypes
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private typeField As Sys_wellaTra_ServerRequestRequestTypes
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the data value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property data() As String
            Get
                Return Me.dataField
            End Get
            Set
                If (Object.ReferenceEquals(Me.dataField, value) <> true) Then
                    Me.dataField = value
                    Me.RaisePropertyChanged("data")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the id value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As System.Guid
            Get
                Return Me.idField
            End Get
            Set
                If (Me.idField.Equals(value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the status value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property status() As Sys_wellaTra_ServerRequestRequestStatusTypes
            Get
                Return Me.statusField
            End Get
            Set
                ' Enum Equals compares the underlying values, so assigning the current status
                ' again leaves it as is and raises nothing.
                If (Me.statusField.Equals(value) <> true) Then
                    Me.statusField = value
                    Me.RaisePropertyChanged("status")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the type value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property type() As Sys_wellaTra_ServerRequestRequestTypes
            Get
                Return Me.typeField
            End Get
            Set
                If (Me.typeField.Equals(value) <> true) Then
                    Me.typeField = value
                    Me.RaisePropertyChanged("type")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Same snapshot-then-invoke pattern as the other RaisePropertyChanged methods, so it holds
        ''' up if handlers are detached concurrently.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Pairs a pluginID string with a data string, both compared by reference in their setters. As
    ''' in the other self-contained classes, elements the service adds beyond these two are kept in
    ''' ExtensionData.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PluginRequestsItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Se"& _ 
        "rvices"),  _
     System.SerializableAttribute()>  _
    Public Class PluginRequestsItem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private dataField As String
        
        ''' <summary>
        ''' No format is enforced; whatever string is assigned, including Nothing, is sent as it is.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private pluginIDField As String
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the data value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property data() As String
            Get
                Return Me.dataField
            End Get
            Set
                If (Object.ReferenceEquals(Me.dataField, value) <> true) Then
                    Me.dataField = value
                    Me.RaisePropertyChanged("data")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Gets or sets the pluginID value.
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property pluginID() As String
            Get
                Return Me.pluginIDField
            End Get
            Set
                If (Object.ReferenceEquals(Me.pluginIDField, value) <> true) Then
                    Me.pluginIDField = value
                    Me.RaisePropertyChanged("pluginID")
                End If
            End Set
        End Property
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Name and Value string pair. It and its array form Item() are both on the KnownType list, so
    ''' either can be carried in the Object-typed Data field.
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Without Name on DataMember, the element on the wire is called Name, exactly like the
        ''' property.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Name() As String
            Get
                Return Me.NameField
            End Get
            Set
                If (Object.ReferenceEquals(Me.NameField, value) <> true) Then
                    Me.NameField = value
                    Me.RaisePropertyChanged("Name")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Inside this setter, value is the setter's parameter, not the property, because VB names
        ''' are case-insensitive.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.ValueField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ValueField, value) <> true) Then
                    Me.ValueField = value
                    Me.RaisePropertyChanged("Value")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Invokes the snapshot, so each subscriber gets the property name that changed, such as
        ''' "Name" or "Value".
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
