' Holds one process record exchanged with a web service as plain data. The outer SVHProcessItem
' carries scalar values plus five arrays of nested FreightClaimItem, ReciverItem, StatusItem,
' StorageExitInfoItem and StorageInfoItem objects. Every class keeps each value in a private
' field, exposes it through a DataMember property, and raises PropertyChanged from the setter only
' when its change test passes, so bound views refresh after an assignment. On read, the data
' contract serializer fills the fields directly and keeps unknown elements in ExtensionData, then
' writes them back out on the next send. Each nested item raises its own events, and the outer
' class never subscribes to them.
Option Strict On
Option Explicit On

Imports System

Namespace wellaTraWebService
    
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.SerializableAttribute()>  _
    Partial Public Class SVHProcessItem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Marked NonSerialized so binary (Serializable) formatting skips it. The data contract
        ''' path reaches this value through the ExtensionData property instead, which is how unknown
        ''' elements survive a read-then-write round trip.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a binary stream that lacks this field still deserialize, leaving the
        ''' string as Nothing. A missing element in a data contract message also leaves it Nothing,
        ''' so callers must expect Nothing as well as empty text.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CarNumberField As String
        
        ''' <summary>
        ''' Kept as String, unlike the Date fields around it. Whatever text the service sends is
        ''' stored unparsed, and no date format is checked here.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CorrectDateField As String
        
        ''' <summary>
        ''' Date is a value type, so when the element is absent this stays at Date.MinValue
        ''' (midnight, 1 January of year 1) rather than Nothing. Readers cannot tell a missing date
        ''' from that value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DateField As Date
        
        ''' <summary>
        ''' Defaults to Date.MinValue when not sent, the same as the other Date fields.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EntranceDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ExitCorrectionDateField As Date
        
        ''' <summary>
        ''' No ordering between EntranceDate, ExitDate and ExitCorrectionDate is enforced anywhere
        ''' in this class; any Date value is accepted independently.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ExitDateField As Date
        
        ''' <summary>
        ''' Stays Nothing when the element is absent, while an element present with no children
        ''' gives an empty array. Loops over FreightClaimInfo need a Nothing check first.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FreightClaimInfoField() As SVHProcessItem.FreightClaimItem
        
        ''' <summary>
        ''' Integer default is 0 when the element is absent, so 0 cannot be told apart from "not
        ''' supplied".
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PassIDField As Integer
        
        ''' <summary>
        ''' Stored separately from PassIDField. Nothing in this class joins the prefix and the
        ''' number.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PassID_PrefixField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PassPrintIDField As String
        
        ''' <summary>
        ''' The element name follows the property name Recivers exactly as spelled. Renaming the
        ''' property changes the wire contract with the service.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReciversField() As SVHProcessItem.ReciverItem
        
        ''' <summary>
        ''' Array order is kept exactly as the message delivered it. Nothing here sorts the
        ''' StatusItem entries by their Date.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StatusField() As SVHProcessItem.StatusItem
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StorageExitInfoField() As SVHProcessItem.StorageExitInfoItem
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StorageInfoField() As SVHProcessItem.StorageInfoItem
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TIRField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransporterField As String
        
        ''' <summary>
        ''' The first character of this identifier is not the same character as the C in
        ''' CorrectDateField. Searches or bindings typed with a plain C will not match it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private СorrectField As String
        
        ''' <summary>
        ''' Browsable(false) hides this member from property grids and designers. The setter raises
        ''' no PropertyChanged because the serializer assigns it during reads, and UI should not
        ''' react to it.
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
        ''' DataMember without a Name uses the property name as the XML element name. With no Order
        ''' given, the serializer writes members in ordinal alphabetical order, so a rename also
        ''' moves the element's position.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CarNumber() As String
            Get
                Return Me.CarNumberField
            End Get
            Set
                ' Strings are compared by reference, not by content. Assigning a second String
                ' instance holding the same text, e.g. "A12" built at runtime, still stores it and
                ' raises the event, while assigning the same instance or Nothing over Nothing does
                ' not.
                If (Object.ReferenceEquals(Me.CarNumberField, value) <> true) Then
                    Me.CarNumberField = value
                    ' Raised after the field is stored, so handlers that read CarNumber see the
                    ' new value.
                    Me.RaisePropertyChanged("CarNumber")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' A String despite the name, so any text is accepted and passed through without parsing or
        ''' validation.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CorrectDate() As String
            Get
                Return Me.CorrectDateField
            End Get
            Set
                ' Uses the same reference test as the other String setters, so equal text in a
                ' different instance still counts as a change.
                If (Object.ReferenceEquals(Me.CorrectDateField, value) <> true) Then
                    Me.CorrectDateField = value
                    Me.RaisePropertyChanged("CorrectDate")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Brackets are needed because Date is a Visual Basic keyword. The serialized element and
        ''' the property name passed to the event are both plain "Date".
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property [Date]() As Date
            Get
                Return Me.DateField
            End Get
            Set
                ' Date.Equals compares ticks only and ignores Kind. Changing a value from Local to
                ' Utc with the same ticks therefore counts as no change: the field keeps the old
                ' Kind and no event fires.
                If (Me.DateField.Equals(value) <> true) Then
                    Me.DateField = value
                    Me.RaisePropertyChanged("Date")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property EntranceDate() As Date
            Get
                Return Me.EntranceDateField
            End Get
            Set
                ' Value comparison, so assigning a Date equal to the stored one, such as
                ' Date.MinValue on a fresh instance, raises nothing.
                If (Me.EntranceDateField.Equals(value) <> true) Then
                    Me.EntranceDateField = value
                    Me.RaisePropertyChanged("EntranceDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ExitCorrectionDate() As Date
            Get
                Return Me.ExitCorrectionDateField
            End Get
            Set
                ' Holds its own value. Setting ExitDate does not update ExitCorrectionDate, and
                ' setting this does not update ExitDate.
                If (Me.ExitCorrectionDateField.Equals(value) <> true) Then
                    Me.ExitCorrectionDateField = value
                    Me.RaisePropertyChanged("ExitCorrectionDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ExitDate() As Date
            Get
                Return Me.ExitDateField
            End Get
            Set
                ' Same tick-based comparison as the other Date setters. Only a different instant
                ' triggers the event.
                If (Me.ExitDateField.Equals(value) <> true) Then
                    Me.ExitDateField = value
                    Me.RaisePropertyChanged("ExitDate")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Notification covers replacing the whole array only. Editing an element in place raises
        ''' that element's own PropertyChanged, not this one.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FreightClaimInfo() As SVHProcessItem.FreightClaimItem()
            Get
                Return Me.FreightClaimInfoField
            End Get
            Set
                ' Arrays are compared by reference. If a caller resizes or edits the current array
                ' and assigns the same reference back, the test is False and no event fires;
                ' binding refreshes require a new array instance.
                If (Object.ReferenceEquals(Me.FreightClaimInfoField, value) <> true) Then
                    Me.FreightClaimInfoField = value
                    Me.RaisePropertyChanged("FreightClaimInfo")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Kept as Integer on the wire, so values outside the Int32 range in a message fail
        ''' deserialization rather than being stored.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PassID() As Integer
            Get
                Return Me.PassIDField
            End Get
            Set
                ' Integer.Equals compares values. Setting 42 when 42 is stored does nothing, while
                ' setting 43 stores it and raises "PassID".
                If (Me.PassIDField.Equals(value) <> true) Then
                    Me.PassIDField = value
                    Me.RaisePropertyChanged("PassID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Plain text. No format or length rule is applied before storing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PassID_Prefix() As String
            Get
                Return Me.PassID_PrefixField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PassID_PrefixField, value) <> true) Then
                    Me.PassID_PrefixField = value
                    Me.RaisePropertyChanged("PassID_Prefix")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Held as String, so any leading zeros or letters in the printed identifier are kept as
        ''' sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PassPrintID() As String
            Get
                Return Me.PassPrintIDField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PassPrintIDField, value) <> true) Then
                    Me.PassPrintIDField = value
                    Me.RaisePropertyChanged("PassPrintID")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Same reference test as the other array properties. Rebinding happens only when a
        ''' different ReciverItem array is assigned.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Recivers() As SVHProcessItem.ReciverItem()
            Get
                Return Me.ReciversField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ReciversField, value) <> true) Then
                    Me.ReciversField = value
                    Me.RaisePropertyChanged("Recivers")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Each StatusItem carries its own Date and status value. This property just swaps the
        ''' array, and the entries are not checked for duplicates.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Status() As SVHProcessItem.StatusItem()
            Get
                Return Me.StatusField
            End Get
            Set
                If (Object.ReferenceEquals(Me.StatusField, value) <> true) Then
                    Me.StatusField = value
                    Me.RaisePropertyChanged("Status")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Replacing StorageExitInfo does not change StorageInfo; the two arrays are set and
        ''' notified independently.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StorageExitInfo() As SVHProcessItem.StorageExitInfoItem()
            Get
                Return Me.StorageExitInfoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.StorageExitInfoField, value) <> true) Then
                    Me.StorageExitInfoField = value
                    Me.RaisePropertyChanged("StorageExitInfo")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing is stored in or read from StorageExitInfo when this array changes.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StorageInfo() As SVHProcessItem.StorageInfoItem()
            Get
                Return Me.StorageInfoField
            End Get
            Set
                If (Object.ReferenceEquals(Me.StorageInfoField, value) <> true) Then
                    Me.StorageInfoField = value
                    Me.RaisePropertyChanged("StorageInfo")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Stored as opaque text; no parsing or validation takes place.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TIR() As String
            Get
                Return Me.TIRField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TIRField, value) <> true) Then
                    Me.TIRField = value
                    Me.RaisePropertyChanged("TIR")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' A single String. No lookup against receivers or any other list happens here.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Transporter() As String
            Get
                Return Me.TransporterField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TransporterField, value) <> true) Then
                    Me.TransporterField = value
                    Me.RaisePropertyChanged("Transporter")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The property name's first character differs from the C in CorrectDate. Any binding path
        ''' or reflection lookup must use this exact spelling, since the serializer also uses it as
        ''' the element name.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Сorrect() As String
            Get
                Return Me.СorrectField
            End Get
            Set
                If (Object.ReferenceEquals(Me.СorrectField, value) <> true) Then
                    Me.СorrectField = value
                    ' The string passed here matches the property's own spelling. A handler
                    ' comparing against "Correct" typed with a plain C would never match it.
                    Me.RaisePropertyChanged("Сorrect")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Visual Basic backs this event with a hidden PropertyChangedEvent delegate field. That
        ''' field is Nothing until a handler is added with AddHandler or WithEvents.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so subclasses and other Partial declarations of this class can raise the
        ''' event. Every setter above calls it with its own property name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate into a local first means a handler removed on another thread
            ' between the test and the call cannot turn the call into a Nothing invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the delegate is Nothing, and the method returns without doing
            ' anything.
            If (Not (propertyChanged) Is Nothing) Then
                ' Sender is Me, and a new PropertyChangedEventArgs is built on each call, so
                ' handlers can tell which property changed from PropertyName.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
        
        <System.Diagnostics.DebuggerStepThroughAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem.FreightClaimItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
         System.SerializableAttribute()>  _
        Partial Public Class FreightClaimItem
            Inherits Object
            Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
            
            ''' <summary>
            ''' Each FreightClaimItem keeps its own extension data. Unknown elements inside one
            ''' claim stay with that claim object, not with the outer record.
            ''' </summary>
            <System.NonSerializedAttribute()>  _
            Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
            
            ''' <summary>
            ''' Same name as fields in other nested classes, but no link between them is kept or
            ''' checked.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ConsignmentIDField As String
            
            ''' <summary>
            ''' Text, not a Date. It is stored exactly as received.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private CorrectDateField As String
            
            ''' <summary>
            ''' Opaque String. No format is checked before it is stored.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DO1NumberField As String
            
            ''' <summary>
            ''' Left at Date.MinValue when the claim element has no date.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DateField As Date
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private FreightClaimIDField As String
            
            ''' <summary>
            ''' Held as text, so leading zeros or letters in the printed identifier are preserved.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private FreightClaimPrintIDField As String
            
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
            Public Property ConsignmentID() As String
                Get
                    Return Me.ConsignmentIDField
                End Get
                Set
                    ' Reference comparison: a new String instance with the same text still raises
                    ' "ConsignmentID".
                    If (Object.ReferenceEquals(Me.ConsignmentIDField, value) <> true) Then
                        Me.ConsignmentIDField = value
                        Me.RaisePropertyChanged("ConsignmentID")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property CorrectDate() As String
                Get
                    Return Me.CorrectDateField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.CorrectDateField, value) <> true) Then
                        Me.CorrectDateField = value
                        Me.RaisePropertyChanged("CorrectDate")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property DO1Number() As String
                Get
                    Return Me.DO1NumberField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.DO1NumberField, value) <> true) Then
                        Me.DO1NumberField = value
                        Me.RaisePropertyChanged("DO1Number")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property [Date]() As Date
                Get
                    Return Me.DateField
                End Get
                Set
                    ' Tick comparison, so a Kind-only difference with the same ticks is ignored
                    ' and the old Kind is kept.
                    If (Me.DateField.Equals(value) <> true) Then
                        Me.DateField = value
                        Me.RaisePropertyChanged("Date")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property FreightClaimID() As String
                Get
                    Return Me.FreightClaimIDField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.FreightClaimIDField, value) <> true) Then
                        Me.FreightClaimIDField = value
                        Me.RaisePropertyChanged("FreightClaimID")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property FreightClaimPrintID() As String
                Get
                    Return Me.FreightClaimPrintIDField
                End Get
                Set
                    ' Same reference test as the other String setters of this class.
                    If (Object.ReferenceEquals(Me.FreightClaimPrintIDField, value) <> true) Then
                        Me.FreightClaimPrintIDField = value
                        Me.RaisePropertyChanged("FreightClaimPrintID")
                    End If
                End Set
            End Property
            
            ''' <summary>
            ''' An event separate from the outer SVHProcessItem's event. Subscribers to the outer
            ''' record are not told when a claim's fields change.
            ''' </summary>
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
            
            ''' <summary>
            ''' Raises the event only for this claim object. It has the same Nothing guard and local
            ''' copy as the outer class's method.
            ''' </summary>
            Protected Sub RaisePropertyChanged(ByVal propertyName As String)
                Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
                ' Nothing when no one has subscribed to this particular claim.
                If (Not (propertyChanged) Is Nothing) Then
                    propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
                End If
            End Sub
        End Class
        
        <System.Diagnostics.DebuggerStepThroughAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem.ReciverItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
         System.SerializableAttribute()>  _
        Partial Public Class ReciverItem
            Inherits Object
            Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
            
            ''' <summary>
            ''' Unknown elements of a single receiver entry survive a read-then-write cycle through
            ''' this field.
            ''' </summary>
            <System.NonSerializedAttribute()>  _
            Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private AgreementIDField As String
            
            ''' <summary>
            ''' A Date, unlike CorrectDate. It defaults to Date.MinValue when not sent.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ConsignmentDateField As Date
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ConsignmentIDField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ConsignmentPrintIDField As String
            
            ''' <summary>
            ''' The element name is spelled ContanerNumber as it stands. Renaming it changes what
            ''' the service receives.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ContanerNumberField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private CorrectDateField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DateField As Date
            
            ''' <summary>
            ''' Kept as any text; this class does no address format check.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private EmailField As String
            
            ''' <summary>
            ''' Stored as String, so any leading zeros in the sent value are kept rather than being
            ''' lost to numeric conversion.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private INNField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private NameField As String
            
            ''' <summary>
            ''' Independent of the outer SVHProcessItem.PassID. Changing one does not change the
            ''' other.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private PassIDField As Integer
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private PassID_PrefixField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private TIRField As String
            
            ''' <summary>
            ''' Defaults to Date.MinValue, so a receiver whose transit has no date reports that
            ''' value rather than Nothing.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private TransitCompliteDateField As Date
            
            ''' <summary>
            ''' Its first character differs from the C in CorrectDateField, the same as in the outer
            ''' class.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private СorrectField As String
            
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
            Public Property AgreementID() As String
                Get
                    Return Me.AgreementIDField
                End Get
                Set
                    ' Reference comparison, as with every String setter here.
                    If (Object.ReferenceEquals(Me.AgreementIDField, value) <> true) Then
                        Me.AgreementIDField = value
                        Me.RaisePropertyChanged("AgreementID")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property ConsignmentDate() As Date
                Get
                    Return Me.ConsignmentDateField
                End Get
                Set
                    ' Tick comparison. Reassigning the same instant with a different Kind neither
                    ' stores it nor raises the event.
                    If (Me.ConsignmentDateField.Equals(value) <> true) Then
                        Me.ConsignmentDateField = value
                        Me.RaisePropertyChanged("ConsignmentDate")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property ConsignmentID() As String
                Get
                    Return Me.ConsignmentIDField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.ConsignmentIDField, value) <> true) Then
                        Me.ConsignmentIDField = value
                        Me.RaisePropertyChanged("ConsignmentID")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property ConsignmentPrintID() As String
                Get
                    Return Me.ConsignmentPrintIDField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.ConsignmentPrintIDField, value) <> true) Then
                        Me.ConsignmentPrintIDField = value
                        Me.RaisePropertyChanged("ConsignmentPrintID")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property ContanerNumber() As String
                Get
                    Return Me.ContanerNumberField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.ContanerNumberField, value) <> true) Then
                        Me.ContanerNumberField = value
                        Me.RaisePropertyChanged("ContanerNumber")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property CorrectDate() As String
                Get
                    Return Me.CorrectDateField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.CorrectDateField, value) <> true) Then
                        Me.CorrectDateField = value
                        Me.RaisePropertyChanged("CorrectDate")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property [Date]() As Date
                Get
                    Return Me.DateField
                End Get
                Set
                    If (Me.DateField.Equals(value) <> true) Then
                        Me.DateField = value
                        Me.RaisePropertyChanged("Date")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property Email() As String
                Get
                    Return Me.EmailField
                End Get
                Set
                    ' Any string, including Nothing or empty text, is accepted. Only a different
                    ' reference counts as a change.
                    If (Object.ReferenceEquals(Me.EmailField, value) <> true) Then
                        Me.EmailField = value
                        Me.RaisePropertyChanged("Email")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property INN() As String
                Get
                    Return Me.INNField
                End Get
                Set
                    ' No length or digit check is made. The value is stored and announced whenever
                    ' the reference differs.
                    If (Object.ReferenceEquals(Me.INNField, value) <> true) Then
                        Me.INNField = value
                        Me.RaisePropertyChanged("INN")
                    End If
                End Set
            End Property
            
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
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property PassID() As Integer
                Get
                    Return Me.PassIDField
                End Get
                Set
                    ' Value comparison: 0 assigned to a fresh item raises nothing because 0 is
                    ' already stored.
                    If (Me.PassIDField.Equals(value) <> true) Then
                        Me.PassIDField = value
                        Me.RaisePropertyChanged("PassID")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property PassID_Prefix() As String
                Get
                    Return Me.PassID_PrefixField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.PassID_PrefixField, value) <> true) Then
                        Me.PassID_PrefixField = value
                        Me.RaisePropertyChanged("PassID_Prefix")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property TIR() As String
                Get
                    Return Me.TIRField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.TIRField, value) <> true) Then
                        Me.TIRField = value
                        Me.RaisePropertyChanged("TIR")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property TransitCompliteDate() As Date
                Get
                    Return Me.TransitCompliteDateField
                End Get
                Set
                    ' An independent Date. It is not compared with ConsignmentDate or Date before
                    ' being stored.
                    If (Me.TransitCompliteDateField.Equals(value) <> true) Then
                        Me.TransitCompliteDateField = value
                        Me.RaisePropertyChanged("TransitCompliteDate")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property Сorrect() As String
                Get
                    Return Me.СorrectField
                End Get
                Set
                    ' Same reference test as the other strings in this class.
                    If (Object.ReferenceEquals(Me.СorrectField, value) <> true) Then
                        Me.СorrectField = value
                        ' The name string keeps the property's own first character, so handlers
                        ' must compare against that exact spelling.
                        Me.RaisePropertyChanged("Сorrect")
                    End If
                End Set
            End Property
            
            ''' <summary>
            ''' Separate from the outer record's event. Each receiver announces only its own
            ''' changes.
            ''' </summary>
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
            
            ''' <summary>
            ''' A per-receiver copy of the same guarded raise used in every class here.
            ''' </summary>
            Protected Sub RaisePropertyChanged(ByVal propertyName As String)
                Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
                If (Not (propertyChanged) Is Nothing) Then
                    propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
                End If
            End Sub
        End Class
        
        <System.Diagnostics.DebuggerStepThroughAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem.StatusItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
         System.SerializableAttribute()>  _
        Partial Public Class StatusItem
            Inherits Object
            Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
            
            ''' <summary>
            ''' Each status entry carries its own extension data.
            ''' </summary>
            <System.NonSerializedAttribute()>  _
            Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DateField As Date
            
            ''' <summary>
            ''' The enum's zero value is what remains when the element is missing from the message.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private StatusField As Enum_SVH_ProcessStatus
            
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
            Public Property [Date]() As Date
                Get
                    Return Me.DateField
                End Get
                Set
                    ' Tick comparison, so identical instants with different Kind raise nothing.
                    If (Me.DateField.Equals(value) <> true) Then
                        Me.DateField = value
                        Me.RaisePropertyChanged("Date")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property Status() As Enum_SVH_ProcessStatus
                Get
                    Return Me.StatusField
                End Get
                Set
                    ' Equals on an enum compares the underlying values. Assigning the value
                    ' already held raises nothing.
                    If (Me.StatusField.Equals(value) <> true) Then
                        Me.StatusField = value
                        Me.RaisePropertyChanged("Status")
                    End If
                End Set
            End Property
            
            ''' <summary>
            ''' Subscribers to the Status array on the outer record do not get this event. They must
            ''' subscribe to each StatusItem.
            ''' </summary>
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
            
            ''' <summary>
            ''' Raises only for this status entry, with the same local copy and Nothing guard as
            ''' elsewhere.
            ''' </summary>
            Protected Sub RaisePropertyChanged(ByVal propertyName As String)
                Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
                If (Not (propertyChanged) Is Nothing) Then
                    propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
                End If
            End Sub
        End Class
        
        <System.Diagnostics.DebuggerStepThroughAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem.StorageExitInfoItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
         System.SerializableAttribute()>  _
        Partial Public Class StorageExitInfoItem
            Inherits Object
            Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
            
            ''' <summary>
            ''' Keeps unknown elements of one exit entry for the write back.
            ''' </summary>
            <System.NonSerializedAttribute()>  _
            Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
            
            ''' <summary>
            ''' Decimal keeps the exact value sent, and defaults to 0 when absent.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private BalanceField As Decimal
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ConsignmentIDField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private CorrectDateField As String
            
            ''' <summary>
            ''' Opaque String, stored without any check.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DO1NumberField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DateField As Date
            
            ''' <summary>
            ''' Stored independently; this class never derives Balance from Debit or checks that
            ''' they agree.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DebitField As Decimal
            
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
            Public Property Balance() As Decimal
                Get
                    Return Me.BalanceField
                End Get
                Set
                    ' Decimal.Equals compares numeric value, not scale. Assigning 1.00 when 1.0 is
                    ' stored counts as equal, so the field keeps 1.0 and no event fires.
                    If (Me.BalanceField.Equals(value) <> true) Then
                        Me.BalanceField = value
                        Me.RaisePropertyChanged("Balance")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property ConsignmentID() As String
                Get
                    Return Me.ConsignmentIDField
                End Get
                Set
                    ' Reference comparison, the same as every other String setter.
                    If (Object.ReferenceEquals(Me.ConsignmentIDField, value) <> true) Then
                        Me.ConsignmentIDField = value
                        Me.RaisePropertyChanged("ConsignmentID")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property CorrectDate() As String
                Get
                    Return Me.CorrectDateField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.CorrectDateField, value) <> true) Then
                        Me.CorrectDateField = value
                        Me.RaisePropertyChanged("CorrectDate")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property DO1Number() As String
                Get
                    Return Me.DO1NumberField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.DO1NumberField, value) <> true) Then
                        Me.DO1NumberField = value
                        Me.RaisePropertyChanged("DO1Number")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property [Date]() As Date
                Get
                    Return Me.DateField
                End Get
                Set
                    ' Tick comparison, as in the other Date setters.
                    If (Me.DateField.Equals(value) <> true) Then
                        Me.DateField = value
                        Me.RaisePropertyChanged("Date")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property Debit() As Decimal
                Get
                    Return Me.DebitField
                End Get
                Set
                    ' Value comparison: setting 0 on a new item does nothing, while setting 5.5
                    ' stores it and raises "Debit".
                    If (Me.DebitField.Equals(value) <> true) Then
                        Me.DebitField = value
                        Me.RaisePropertyChanged("Debit")
                    End If
                End Set
            End Property
            
            ''' <summary>
            ''' Raised only for this exit entry, never for the outer record.
            ''' </summary>
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
            
            ''' <summary>
            ''' The same guarded raise pattern as the outer class, scoped to this entry.
            ''' </summary>
            Protected Sub RaisePropertyChanged(ByVal propertyName As String)
                Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
                If (Not (propertyChanged) Is Nothing) Then
                    propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
                End If
            End Sub
        End Class
        
        <System.Diagnostics.DebuggerStepThroughAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem.StorageInfoItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
         System.SerializableAttribute()>  _
        Partial Public Class StorageInfoItem
            Inherits Object
            Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
            
            ''' <summary>
            ''' Holds unknown elements of one storage entry between reading and writing.
            ''' </summary>
            <System.NonSerializedAttribute()>  _
            Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
            
            ''' <summary>
            ''' AreaID and PlaceID are separate strings. No lookup or pairing between them is made
            ''' here.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private AreaIDField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ConsignmentIDField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private CorrectDateField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DO1NumberField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DateField As Date
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private PlaceIDField As String
            
            ''' <summary>
            ''' Integer with no range check. Any Int32 is accepted, and 0 is what remains when the
            ''' element is absent.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private TypeField As Integer
            
            ''' <summary>
            ''' Opaque text, stored as sent.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private WTSUsageField As String
            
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
            Public Property AreaID() As String
                Get
                    Return Me.AreaIDField
                End Get
                Set
                    ' Reference comparison: equal text in a different String instance still raises
                    ' "AreaID".
                    If (Object.ReferenceEquals(Me.AreaIDField, value) <> true) Then
                        Me.AreaIDField = value
                        Me.RaisePropertyChanged("AreaID")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property ConsignmentID() As String
                Get
                    Return Me.ConsignmentIDField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.ConsignmentIDField, value) <> true) Then
                        Me.ConsignmentIDField = value
                        Me.RaisePropertyChanged("ConsignmentID")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property CorrectDate() As String
                Get
                    Return Me.CorrectDateField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.CorrectDateField, value) <> true) Then
                        Me.CorrectDateField = value
                        Me.RaisePropertyChanged("CorrectDate")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property DO1Number() As String
                Get
                    Return Me.DO1NumberField
                End Get
                Set
                    If (Object.ReferenceEquals(Me.DO1NumberField, value) <> true) Then
                        Me.DO1NumberField = value
                        Me.RaisePropertyChanged("DO1Number")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property [Date]() As Date
                Get
                    Return Me.DateField
                End Get
                Set
                    ' Ticks only: a Kind-only difference is treated as no change.
                    If (Me.DateField.Equals(value) <> true) Then
                        Me.DateField = value
                        Me.RaisePropertyChanged("Date")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property PlaceID() As String
                Get
                    Return Me.PlaceIDField
                End Get
                Set
                    ' Same reference test as the other String setters.
                    If (Object.ReferenceEquals(Me.PlaceIDField, value) <> true) Then
                        Me.PlaceIDField = value
                        Me.RaisePropertyChanged("PlaceID")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property Type() As Integer
                Get
                    Return Me.TypeField
                End Get
                Set
                    ' Value comparison: assigning the number already held raises nothing, while
                    ' any different Integer is stored and announced.
                    If (Me.TypeField.Equals(value) <> true) Then
                        Me.TypeField = value
                        Me.RaisePropertyChanged("Type")
                    End If
                End Set
            End Property
            
            <System.Runtime.Serialization.DataMemberAttribute()>  _
            Public Property WTSUsage() As String
                Get
                    Return Me.WTSUsageField
                End Get
                Set
                    ' Any string, including Nothing, is accepted whenever its reference differs
                    ' from the stored one.
                    If (Object.ReferenceEquals(Me.WTSUsageField, value) <> true) Then
                        Me.WTSUsageField = value
                        Me.RaisePropertyChanged("WTSUsage")
                    End If
                End Set
            End Property
            
            ''' <summary>
            ''' Each StorageInfoItem has its own subscribers; the outer record's event does not
            ''' relay these changes.
            ''' </summary>
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
            
            ''' <summary>
            ''' The last copy of the guarded raise. A handler removed mid-call cannot cause a
            ''' Nothing invoke because of the local copy.
            ''' </summary>
            Protected Sub RaisePropertyChanged(ByVal propertyName As String)
                Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
                If (Not (propertyChanged) Is Nothing) Then
                    ' Sender is this storage entry, so a handler shared across many entries can
                    ' tell which one changed.
                    propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
                End If
            End Sub
        End Class
        
    End Class
    
End Namespace
