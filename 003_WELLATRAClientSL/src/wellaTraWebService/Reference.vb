' Defines the message and record types that the client serializes to and from a web service with
' the data contract serializer; none of them does more than store values and raise change
' notifications. PluginMessage is the shared base that carries msgType, and three request classes
' extend it, while the other classes stand alone. Each class keeps every value in a private
' backing field, and its setter raises PropertyChanged only when the new value differs: by
' reference for objects, by Equals for Guid and Date. Incoming XML that a contract does not
' declare is kept in ExtensionData, so it survives being read and written back. The KnownType
' lists decide which concrete runtime types the serializer accepts in place of a declared base
' type or Object member.
Namespace wellaTraWebService
    
    ''' <summary>
    ''' On the wire this type is known by the dotted Name given here, not by the class name, so the
    ''' class can be renamed freely but changing Name breaks matching with the service. The
    ''' DataContract attribute takes precedence over Serializable for the data contract serializer,
    ''' and DebuggerStepThrough makes the debugger step over these accessors. This class has the
    ''' same three members as the ExportImportServicesFromONES request but does not inherit
    ''' PluginMessage, so it carries no msgType and cannot be passed where a PluginMessage is
    ''' declared.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.MakeServicesOnDeclarationRise.ClientData", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute()>  _
    Public Class AutomationsMakeServicesOnDeclarationRiseClientData
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The serializer fills this with any incoming elements the contract does not declare and
        ''' writes them back out when the same instance is serialized again. NonSerialized keeps it
        ''' out of the formatters that honour the Serializable attribute, which see only the
        ''' declared fields.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets formatters that honour Serializable read older payloads that lack
        ''' this field without throwing. The field then keeps its default: Nothing for the list, and
        ''' Date.MinValue for the dates below.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private INNsField As System.Collections.Generic.List(Of String)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastReciveDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReciveToDateField As Date
        
        ''' <summary>
        ''' Browsable(False) hides the extension bag from property grids and designers. Unlike the
        ''' data members, the setter stores the reference as given and raises no PropertyChanged.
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
        
        ''' <summary>
        ''' The setter compares references, so adding items to or removing them from the list
        ''' already assigned changes what gets serialized without raising PropertyChanged. Bound
        ''' views only hear about a change when a new list is assigned.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property INNs() As System.Collections.Generic.List(Of String)
            Get
                Return Me.INNsField
            End Get
            Set
                ' ReferenceEquals makes two cases silent: assigning Nothing over Nothing, and
                ' assigning the same instance again. A different list instance always raises the
                ' event, even if its items are identical.
                If (Object.ReferenceEquals(Me.INNsField, value) <> true) Then
                    Me.INNsField = value
                    Me.RaisePropertyChanged("INNs")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' A Date member that is never assigned holds Date.MinValue and is still written out,
        ''' because the DataMember attribute leaves EmitDefaultValue at its default of True.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LastReciveDate() As Date
            Get
                Return Me.LastReciveDateField
            End Get
            Set
                ' Date.Equals compares Ticks and ignores Kind. A value with the same Ticks but a
                ' different Kind therefore counts as no change: the stored Kind stays, and no
                ' event is raised.
                If (Me.LastReciveDateField.Equals(value) <> true) Then
                    Me.LastReciveDateField = value
                    Me.RaisePropertyChanged("LastReciveDate")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing in this class relates this value to LastReciveDate. No ordering between the two
        ''' dates is checked, and each is sent exactly as assigned.
        ''' </summary>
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
        
        ''' <summary>
        ''' Handlers run synchronously inside the property setter that changed the value, on
        ''' whichever thread made the assignment.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The sub is protected, so only this class and its subclasses can raise the event.
        ''' RaiseEvent does nothing when no handler is attached, which is why the setters need no
        ''' null check. Each caller passes the property name as a string literal, so renaming a
        ''' property without updating its literal leaves listeners watching the old name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<summary>
    '''Ответ от сервера Automations.MakeServicesOnDeclarationRise.ClientData
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.MakeServicesOnDeclarationRise.ClientDataResponce", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute()>  _
    Public Class AutomationsMakeServicesOnDeclarationRiseClientDataResponce
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' This response contract declares no data members, so everything the service returns under
        ''' this name lands in ExtensionData. A caller can forward or re-serialize the response but
        ''' cannot read individual values through typed properties.
        ''' </summary>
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
    
    ''' <summary>
    ''' This is the base for the three message types named in the KnownType attributes. Listing them
    ''' here lets the serializer accept a subclass instance, tagged with its own contract name,
    ''' wherever a PluginMessage member or parameter is declared. A subclass missing from this list
    ''' fails to serialize through a PluginMessage reference.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="PluginMessage", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESSendBillClientData)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesForAltaClientData)),  _
     System.Runtime.Serialization.KnownTypeAttribute(GetType(AutomationsExportImportServicesFromONESClientData)),  _
     System.SerializableAttribute()>  _
    Public Class PluginMessage
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Subclasses declare no extension bag of their own, so unknown elements in any subclass
        ''' payload are kept in this one field.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' msgType is the only member the base defines. The serializer writes base-class members
        ''' before subclass members, so msgType always comes before a subclass's own elements.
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
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property msgType() As String
            Get
                Return Me.msgTypeField
            End Get
            Set
                ' The comparison is by reference, so assigning a different string object with the
                ' same text still raises PropertyChanged. Identical string literals are interned,
                ' so assigning the same literal twice is silent.
                If (Object.ReferenceEquals(Me.msgTypeField, value) <> true) Then
                    Me.msgTypeField = value
                    Me.RaisePropertyChanged("msgType")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Subclasses declare no event of their own. Their setters raise this one through the
        ''' inherited RaisePropertyChanged, so one subscription on a PluginMessage reference sees
        ''' changes to both base and subclass members.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<summary>
    '''Импорт и экспорт услуг. Данные полученные из ЭД ОНЭС
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.ExportImportServicesFromONES.SendBillClientData", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute()>  _
    Public Class AutomationsExportImportServicesFromONESSendBillClientData
        Inherits PluginMessage
        
        ''' <summary>
        ''' Every member of this subclass is text or a list of text. They are written after msgType
        ''' in ordinal name order: BillDate, BillNumber, DOCID, IDS, INNs. BillDate is held as a
        ''' plain string, so nothing here parses it or checks its format.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillDateField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BillNumberField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DOCIDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IDSField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private INNsField As System.Collections.Generic.List(Of String)
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property BillDate() As String
            Get
                Return Me.BillDateField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BillDateField, value) <> true) Then
                    Me.BillDateField = value
                    Me.RaisePropertyChanged("BillDate")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Like every string member here, assigning Nothing to a member that is already Nothing
        ''' raises no event, while assigning an empty string over Nothing does.
        ''' </summary>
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
        '''ЭДО (Основание) - 21274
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
        '''ИДС - Идентификатор строки в ЭДО (Основание) - 20807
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
        
        ''' <summary>
        ''' The list is stored by reference. A caller that keeps the list it assigned and edits it
        ''' later changes what this message will serialize.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property INNs() As System.Collections.Generic.List(Of String)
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
    End Class
    
    '''<summary>
    '''Синхронизация услуги между клиентом и сервером
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.ExportImportServicesForAlta.ClientData", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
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
    Public Class AutomationsExportImportServicesForAltaClientData
        Inherits PluginMessage
        
        ''' <summary>
        ''' This class adds four members, written after msgType as ALTA_ID, Data, ErrorMsg, Id. The
        ''' long KnownType list exists because Data and ErrorMsg are typed Object. The serializer
        ''' must record each value's runtime type, and only the listed types, plus the primitives it
        ''' already knows, can be written or read in those members.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ALTA_IDField As String
        
        ''' <summary>
        ''' A value assigned here must be a primitive or one of the listed known types, or
        ''' serialization fails with a SerializationException. A generic collection matches only
        ''' when its exact closed type is listed. For example, List(Of String) passes while List(Of
        ''' Integer) fails.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DataField As Object
        
        ''' <summary>
        ''' ErrorMsg is typed Object like Data, so an error may arrive as a string or as any listed
        ''' known type. Check the runtime type before casting.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorMsgField As Object
        
        ''' <summary>
        ''' The field defaults to Guid.Empty, and that value is serialized unless the caller sets
        ''' another.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IdField As System.Guid
        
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
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Data() As Object
            Get
                Return Me.DataField
            End Get
            Set
                ' Reference comparison also applies to boxed values. Assigning the Integer 5 twice
                ' boxes it into two separate objects, so each assignment raises PropertyChanged
                ' even though the value is unchanged.
                If (Object.ReferenceEquals(Me.DataField, value) <> true) Then
                    Me.DataField = value
                    Me.RaisePropertyChanged("Data")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Сообщение об ошибке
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
        '''Идентификатор заявки
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As System.Guid
            Get
                Return Me.IdField
            End Get
            Set
                ' Guid.Equals compares the full value, so only a different identifier raises the
                ' event. Assigning Guid.Empty to a fresh instance raises nothing.
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
    End Class
    
    '''<summary>
    '''Импорт и экспорт услуг. Сообщение запроса
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.ExportImportServicesFromONES.ClientData", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute()>  _
    Public Class AutomationsExportImportServicesFromONESClientData
        Inherits PluginMessage
        
        ''' <summary>
        ''' This class carries the same three members as the MakeServicesOnDeclarationRise client
        ''' data type. It differs in having its own contract name and a msgType inherited from
        ''' PluginMessage, so the two cannot stand in for each other on the wire.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private INNsField As System.Collections.Generic.List(Of String)
        
        ''' <summary>
        ''' Nothing in this class assigns a starting value, so a new instance holds Date.MinValue
        ''' here and sends it unless the caller sets the property.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastReciveDateField As Date
        
        ''' <summary>
        ''' This field also starts at Date.MinValue. No code in this class substitutes the current
        ''' time, so a caller that leaves it unset sends Date.MinValue.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReciveToDateField As Date
        
        '''<summary>
        '''Список ИНН серверного профиля
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property INNs() As System.Collections.Generic.List(Of String)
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
        '''Импортировать данные, начиная после даты. Значение по королю DateTime.MinValue
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LastReciveDate() As Date
            Get
                Return Me.LastReciveDateField
            End Get
            Set
                If (Me.LastReciveDateField.Equals(value) <> true) Then
                    Me.LastReciveDateField = value
                    Me.RaisePropertyChanged("LastReciveDate")
                End If
            End Set
        End Property
        
        '''<summary>
        '''Импортировать данные, начиная до даты. Значение по королю DateTime.Now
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
    
    '''<summary>
    '''Ответ от сервера Automations.ExportImportServicesFromONES.ClientData
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Automations.ExportImportServicesFromONES.ClientDataResponce", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Plugin"),  _
     System.SerializableAttribute()>  _
    Public Class AutomationsExportImportServicesFromONESClientDataResponce
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Like the other response type, this class declares no members, so whatever the service
        ''' returns is reachable only through ExtensionData.
        ''' </summary>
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
    
    '''<summary>
    '''wellaTra Client Info
    '''</summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="ClientInfoItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.SerializableAttribute()>  _
    Public Class ClientInfoItem
        Inherits Object
        Implements Global.System.Runtime.Serialization.IExtensibleDataObject, Global.System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Every type in this class is written with the Global prefix because the class has a
        ''' member named System. Inside the class, an unqualified System would resolve to that
        ''' String property rather than to the namespace, and these declarations would not resolve.
        ''' </summary>
        <Global.System.NonSerializedAttribute()>  _
        Private extensionDataField As Global.System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' The contract namespace of this class ends in Services rather than Plugin, so the
        ''' serializer treats it as a separate schema from the message classes. Its members are
        ''' written in ordinal name order: Application, Culture, DatabaseID, Description, Id,
        ''' LastSyncDate, System.
        ''' </summary>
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
        ''' The field starts at Date.MinValue and is serialized as that value when never set.
        ''' Nothing in this class updates it on its own.
        ''' </summary>
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LastSyncDateField As Date
        
        <Global.System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SystemField As String
        
        <Global.System.ComponentModel.BrowsableAttribute(false)>  _
        Public Property ExtensionData() As Global.System.Runtime.Serialization.ExtensionDataObject Implements Global.System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Application() As String
            Get
                Return Me.ApplicationField
            End Get
            Set
                ' Two equal strings built at run time, for example by concatenation, are different
                ' objects. Assigning one over the other raises PropertyChanged even though the
                ' text is the same.
                If (Object.ReferenceEquals(Me.ApplicationField, value) <> true) Then
                    Me.ApplicationField = value
                    Me.RaisePropertyChanged("Application")
                End If
            End Set
        End Property
        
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
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Id() As Global.System.Guid
            Get
                Return Me.IdField
            End Get
            Set
                ' As with the other Guid member, comparison uses Equals, so re-assigning the same
                ' identifier raises nothing.
                If (Me.IdField.Equals(value) <> true) Then
                    Me.IdField = value
                    Me.RaisePropertyChanged("Id")
                End If
            End Set
        End Property
        
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LastSyncDate() As Date
            Get
                Return Me.LastSyncDateField
            End Get
            Set
                If (Me.LastSyncDateField.Equals(value) <> true) Then
                    Me.LastSyncDateField = value
                    Me.RaisePropertyChanged("LastSyncDate")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The element name is taken from the property, because the DataMember attribute sets no
        ''' Name. Renaming the property would rename the element the service expects.
        ''' </summary>
        <Global.System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property System() As String
            Get
                Return Me.SystemField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SystemField, value) <> true) Then
                    Me.SystemField = value
                    Me.RaisePropertyChanged("System")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New Global.System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
