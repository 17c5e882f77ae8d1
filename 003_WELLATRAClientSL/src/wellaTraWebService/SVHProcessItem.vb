' Describes the data exchanged with a web service for one process record. A top-level item holds
' scalar values and five lists of nested detail records. Every class pairs private fields with
' public properties. Each setter stores a value only when it counts as different and then raises
' PropertyChanged, so bound views can refresh. Strings and lists count as different when the
' reference changes; value types count as different when Equals says so. Each class also keeps
' unrecognised incoming data in ExtensionData so it can travel back to the service.
Option Strict On
Option Explicit On


Namespace wellaTraWebService
    
    ''' <summary>
    ''' The serializer matches this type by the Name and Namespace given here, not by the VB class
    ''' name. Renaming the class leaves the wire format alone, but editing either string stops
    ''' incoming data from binding to it. Serializable lets the same type also pass through
    ''' field-based formatters, which use the field attributes below. DebuggerStepThrough makes the
    ''' debugger skip these accessors when stepping.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute()>  _
    Public Class SVHProcessItem
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds elements the data contract did not recognise, so they survive a round trip back to
        ''' the service. NonSerialized keeps it out of field-based serialization, so only the data
        ''' contract path carries this bag.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets a field-based formatter read a stream that lacks this field without
        ''' failing; the field then keeps its default, Nothing for a string. Every data field in
        ''' this file carries it, and only the extension data field does not.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CarNumberField As String
        
        ''' <summary>
        ''' Kept as text, unlike the Date-typed fields that follow, so no parsing or date validation
        ''' happens here. Whatever string arrives is stored unchanged.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CorrectDateField As String
        
        ''' <summary>
        ''' Date is a value type, so when it is absent it sits at midnight on 1 January of year 1
        ''' rather than Nothing. A missing date cannot be told apart from that value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private DateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private EntranceDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ExitCorrectionDateField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ExitDateField As Date
        
        ''' <summary>
        ''' The first of five detail lists. The constructor creates all five empty, so an item made
        ''' with New returns a usable list from each until a caller assigns Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private FreightClaimInfoField As System.Collections.Generic.List(Of SVHProcessItem.FreightClaimItem)
        
        ''' <summary>
        ''' Integer defaults to 0, so an item whose data lacks this member reports PassID as 0.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PassIDField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PassID_PrefixField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PassPrintIDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ReciversField As System.Collections.Generic.List(Of SVHProcessItem.ReciverItem)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StatusField As System.Collections.Generic.List(Of SVHProcessItem.StatusItem)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StorageExitInfoField As System.Collections.Generic.List(Of SVHProcessItem.StorageExitInfoItem)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private StorageInfoField As System.Collections.Generic.List(Of SVHProcessItem.StorageInfoItem)
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TIRField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TransporterField As String
        
        ''' <summary>
        ''' The first letter of this name is the Cyrillic С, not the Latin C. The property and the
        ''' string passed to RaisePropertyChanged use the same character, and the wire element takes
        ''' the property's name. Retyping it with a Latin C would change the serialized name and the
        ''' notified name.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private СorrectField As String
        
        ''' <summary>
        ''' Each of the five assignments goes through a property setter. The field is still Nothing
        ''' and the new list is a different reference, so every setter raises PropertyChanged. No
        ''' handler can be attached yet inside the constructor, so these raises reach nobody. None
        ''' of the assignments reads another, so their order carries no meaning.
        ''' </summary>
        Public Sub New()
            Me.Recivers = New System.Collections.Generic.List(Of SVHProcessItem.ReciverItem)()
            Me.Status = New System.Collections.Generic.List(Of SVHProcessItem.StatusItem)()
            Me.StorageInfo = New System.Collections.Generic.List(Of SVHProcessItem.StorageInfoItem)()
            Me.FreightClaimInfo = New System.Collections.Generic.List(Of SVHProcessItem.FreightClaimItem)()
            Me.StorageExitInfo = New System.Collections.Generic.List(Of SVHProcessItem.StorageExitInfoItem)()
        End Sub
        
        ''' <summary>
        ''' Unlike the data properties, this setter neither compares values nor raises
        ''' PropertyChanged, so replacing the bag notifies no listener.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' DataMember without a Name makes the property name the element name on the wire. No Order
        ''' is given, so the serializer writes members in ordinal alphabetical order, which is also
        ''' the order of the fields above.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CarNumber() As String
            Get
                Return Me.CarNumberField
            End Get
            Set
                ' Strings are compared by reference, not by content. Assigning the same instance
                ' does nothing, and Nothing over Nothing does nothing. A string built at runtime
                ' with equal text is a different instance, for example "A" & "B" while the field
                ' holds another "AB", so it counts as a change and raises the event.
                If (Object.ReferenceEquals(Me.CarNumberField, value) = false) Then
                    Me.CarNumberField = value
                    ' The name must match the property name exactly, or listeners filtering on
                    ' this property will miss the change; RaisePropertyChanged passes it through
                    ' unchecked.
                    Me.RaisePropertyChanged("CarNumber")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property CorrectDate() As String
            Get
                Return Me.CorrectDateField
            End Get
            Set
                ' The comparison is by reference, so an equal date string read again from the
                ' service still raises an event here.
                If (Object.ReferenceEquals(Me.CorrectDateField, value) = false) Then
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
                ' Dates are compared with Equals, which looks only at the tick count. Setting the
                ' same instant with a different Kind, say Utc instead of Local with identical
                ' ticks, counts as no change, so the field keeps its old Kind and no event fires.
                If (Me.DateField.Equals(value) = false) Then
                    Me.DateField = value
                    ' Listeners see the plain name Date; the brackets in the declaration only
                    ' escape the VB keyword.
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
                ' On a new item the field already holds the minimum date, so assigning that same
                ' value stays silent and raises nothing.
                If (Me.EntranceDateField.Equals(value) = false) Then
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
                ' A one-tick difference counts as a change and raises the event; there is no
                ' rounding to seconds or days.
                If (Me.ExitCorrectionDateField.Equals(value) = false) Then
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
                ' No ordering is enforced between this and EntranceDate; an exit date earlier than
                ' the entrance date is stored as given.
                If (Me.ExitDateField.Equals(value) = false) Then
                    Me.ExitDateField = value
                    Me.RaisePropertyChanged("ExitDate")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property FreightClaimInfo() As System.Collections.Generic.List(Of SVHProcessItem.FreightClaimItem)
            Get
                Return Me.FreightClaimInfoField
            End Get
            Set
                ' Only a new list reference counts as a change. Calling Add or Remove on the
                ' current list raises nothing here, so listeners learn of list edits only when a
                ' different list instance is assigned.
                If (Object.ReferenceEquals(Me.FreightClaimInfoField, value) = false) Then
                    ' The list is stored as passed, not copied, so later edits made through the
                    ' caller's own reference appear in this item.
                    Me.FreightClaimInfoField = value
                    Me.RaisePropertyChanged("FreightClaimInfo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PassID() As Integer
            Get
                Return Me.PassIDField
            End Get
            Set
                ' Compared by value: setting 5 twice raises once, and setting 0 after 5 raises
                ' like any other change.
                If (Me.PassIDField.Equals(value) = false) Then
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
                ' Stored independently of PassID; nothing here joins the prefix and the number or
                ' checks that they agree.
                If (Object.ReferenceEquals(Me.PassID_PrefixField, value) = false) Then
                    Me.PassID_PrefixField = value
                    Me.RaisePropertyChanged("PassID_Prefix")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PassPrintID() As String
            Get
                Return Me.PassPrintIDField
            End Get
            Set
                ' Text, not an integer, so leading zeros or letters are kept exactly as given.
                If (Object.ReferenceEquals(Me.PassPrintIDField, value) = false) Then
                    Me.PassPrintIDField = value
                    Me.RaisePropertyChanged("PassPrintID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Recivers() As System.Collections.Generic.List(Of SVHProcessItem.ReciverItem)
            Get
                Return Me.ReciversField
            End Get
            Set
                ' Nothing is accepted and notified like any other reference. After that the getter
                ' returns Nothing, and code that iterates or adds to the list would throw until a
                ' list is assigned again.
                If (Object.ReferenceEquals(Me.ReciversField, value) = false) Then
                    Me.ReciversField = value
                    Me.RaisePropertyChanged("Recivers")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Status() As System.Collections.Generic.List(Of SVHProcessItem.StatusItem)
            Get
                Return Me.StatusField
            End Get
            Set
                ' Entries keep whatever order the data or the caller supplies; nothing here sorts
                ' them by date or removes duplicates.
                If (Object.ReferenceEquals(Me.StatusField, value) = false) Then
                    Me.StatusField = value
                    Me.RaisePropertyChanged("Status")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StorageExitInfo() As System.Collections.Generic.List(Of SVHProcessItem.StorageExitInfoItem)
            Get
                Return Me.StorageExitInfoField
            End Get
            Set
                ' Replacing the list with one that holds the same elements still raises the event,
                ' because only the list reference is compared.
                If (Object.ReferenceEquals(Me.StorageExitInfoField, value) = false) Then
                    Me.StorageExitInfoField = value
                    Me.RaisePropertyChanged("StorageExitInfo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property StorageInfo() As System.Collections.Generic.List(Of SVHProcessItem.StorageInfoItem)
            Get
                Return Me.StorageInfoField
            End Get
            Set
                ' Items within this list are separate objects with their own events; the parent
                ' hears only when this list reference is swapped.
                If (Object.ReferenceEquals(Me.StorageInfoField, value) = false) Then
                    Me.StorageInfoField = value
                    Me.RaisePropertyChanged("StorageInfo")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TIR() As String
            Get
                Return Me.TIRField
            End Get
            Set
                ' Free text with no length or format check; an empty string and Nothing are
                ' different references, so switching between them raises an event.
                If (Object.ReferenceEquals(Me.TIRField, value) = false) Then
                    Me.TIRField = value
                    Me.RaisePropertyChanged("TIR")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Transporter() As String
            Get
                Return Me.TransporterField
            End Get
            Set
                ' Same reference rule as the other strings: reassigning the same text read a
                ' second time from the service counts as a change.
                If (Object.ReferenceEquals(Me.TransporterField, value) = false) Then
                    Me.TransporterField = value
                    Me.RaisePropertyChanged("Transporter")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Сorrect() As String
            Get
                Return Me.СorrectField
            End Get
            Set
                ' Raises with the Cyrillic-initial name, which listeners must match character for
                ' character.
                If (Object.ReferenceEquals(Me.СorrectField, value) = false) Then
                    Me.СorrectField = value
                    Me.RaisePropertyChanged("Сorrect")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' One event serves every property of this item, with Me as sender and the property name in
        ''' the arguments. Nested items raise their own separate events, so a change inside a list
        ''' element never reaches handlers on this parent.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so derived types can notify for their own members. RaiseEvent does nothing
        ''' when no handler is attached, so setters call it without checking. Handlers run
        ''' synchronously, before the setter returns.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
        
        ''' <summary>
        ''' One entry of FreightClaimInfo. Its wire name is the parent's contract name plus a dotted
        ''' suffix, and binding uses that string, not the VB nesting. With no constructor, a new
        ''' instance starts with every string as Nothing and its Date at the minimum value.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem.FreightClaimItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
         System.SerializableAttribute(),  _
         System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Class FreightClaimItem
            Inherits Object
            Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
            
            ''' <summary>
            ''' Each nested class keeps its own bag, so data the contract does not recognise is
            ''' retained per list element as well as on the parent.
            ''' </summary>
            <System.NonSerializedAttribute()>  _
            Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
            
            ''' <summary>
            ''' Stored as text; no link to any receiver's ConsignmentID is checked here, so any
            ''' value, or none, is kept.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ConsignmentIDField As String
            
            ''' <summary>
            ''' Text again, as on the parent, so no date conversion takes place at this level.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private CorrectDateField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DO1NumberField As String
            
            ''' <summary>
            ''' Defaults to the minimum date when absent, as no constructor sets it.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DateField As Date
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private FreightClaimIDField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private FreightClaimPrintIDField As String
            
            ''' <summary>
            ''' Plain store without notification, matching the parent's ExtensionData.
            ''' </summary>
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
                    ' Reference comparison: equal text arriving as a new instance still raises
                    ' ConsignmentID.
                    If (Object.ReferenceEquals(Me.ConsignmentIDField, value) = false) Then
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
                    ' Comparing by reference means two items with the same CorrectDate text each
                    ' raise their own event; the items do not share anything.
                    If (Object.ReferenceEquals(Me.CorrectDateField, value) = false) Then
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
                    ' The name is used as it stands, with a digit inside, both as the wire element
                    ' and as the notified property name.
                    If (Object.ReferenceEquals(Me.DO1NumberField, value) = false) Then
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
                    ' Tick-only Equals as on the parent: a Kind change at the same ticks is
                    ' ignored.
                    If (Me.DateField.Equals(value) = false) Then
                        Me.DateField = value
                        ' Notifies under the unbracketed name Date, as in every class here.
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
                    ' No uniqueness check exists across FreightClaimInfo; two entries may hold the
                    ' same FreightClaimID.
                    If (Object.ReferenceEquals(Me.FreightClaimIDField, value) = false) Then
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
                    ' Kept separate from FreightClaimID; nothing here derives one from the other.
                    If (Object.ReferenceEquals(Me.FreightClaimPrintIDField, value) = false) Then
                        Me.FreightClaimPrintIDField = value
                        Me.RaisePropertyChanged("FreightClaimPrintID")
                    End If
                End Set
            End Property
            
            ''' <summary>
            ''' This event belongs to the single freight claim entry; handlers on the parent or on
            ''' the list are not invoked by it.
            ''' </summary>
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
            
            ''' <summary>
            ''' Same pattern as the parent's helper: it raises only to handlers attached to this
            ''' instance.
            ''' </summary>
            Protected Sub RaisePropertyChanged(ByVal propertyName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End Sub
        End Class
        
        ''' <summary>
        ''' One entry of Recivers, bound on the wire by its dotted contract name. The class has the
        ''' most fields of the nested types. With no constructor, strings start as Nothing, dates at
        ''' the minimum value and PassID at 0.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem.ReciverItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
         System.SerializableAttribute(),  _
         System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Class ReciverItem
            Inherits Object
            Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
            
            <System.NonSerializedAttribute()>  _
            Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
            
            ''' <summary>
            ''' Plain text with no format check, like every string member here.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private AgreementIDField As String
            
            ''' <summary>
            ''' A value-type date separate from Date and TransitCompliteDate; none of the three is
            ''' compared to the others.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ConsignmentDateField As Date
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ConsignmentIDField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ConsignmentPrintIDField As String
            
            ''' <summary>
            ''' The name is used as it stands; renaming it would also rename the element on the
            ''' wire.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ContanerNumberField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private CorrectDateField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DateField As Date
            
            ''' <summary>
            ''' Stored as given with no address validation; an invalid string is kept.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private EmailField As String
            
            ''' <summary>
            ''' Text, so leading zeros are preserved where a numeric type would drop them.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private INNField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private NameField As String
            
            ''' <summary>
            ''' Separate from the parent's PassID; nothing keeps the two in step.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private PassIDField As Integer
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private PassID_PrefixField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private TIRField As String
            
            ''' <summary>
            ''' Value-type date; when absent it holds the minimum value, which reads the same as an
            ''' explicitly sent minimum date.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private TransitCompliteDateField As Date
            
            ''' <summary>
            ''' Also begins with the Cyrillic С, matching the parent's member of the same spelling.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private СorrectField As String
            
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
                    ' Reference comparison: assigning Nothing over a value raises the event, and
                    ' assigning Nothing again does not.
                    If (Object.ReferenceEquals(Me.AgreementIDField, value) = false) Then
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
                    ' Equal tick counts mean no change, even if one value came from local time and
                    ' one from UTC with the same ticks.
                    If (Me.ConsignmentDateField.Equals(value) = false) Then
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
                    If (Object.ReferenceEquals(Me.ConsignmentIDField, value) = false) Then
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
                    ' Independent of ConsignmentID; the two are never compared or derived from
                    ' each other.
                    If (Object.ReferenceEquals(Me.ConsignmentPrintIDField, value) = false) Then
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
                    If (Object.ReferenceEquals(Me.ContanerNumberField, value) = false) Then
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
                    If (Object.ReferenceEquals(Me.CorrectDateField, value) = false) Then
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
                    If (Me.DateField.Equals(value) = false) Then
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
                    ' Changing only letter case gives different text and a different instance, so
                    ' it raises the event.
                    If (Object.ReferenceEquals(Me.EmailField, value) = false) Then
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
                    If (Object.ReferenceEquals(Me.INNField, value) = false) Then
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
                    ' Listeners receive the name Name, which is also the element name in the
                    ' serialized data.
                    If (Object.ReferenceEquals(Me.NameField, value) = false) Then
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
                    ' Value comparison on Integer; negative numbers are accepted, as no range
                    ' check exists.
                    If (Me.PassIDField.Equals(value) = false) Then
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
                    If (Object.ReferenceEquals(Me.PassID_PrefixField, value) = false) Then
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
                    If (Object.ReferenceEquals(Me.TIRField, value) = false) Then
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
                    ' Setting the value it already holds is silent, so listeners cannot use this
                    ' event to detect a repeated completion report.
                    If (Me.TransitCompliteDateField.Equals(value) = false) Then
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
                    If (Object.ReferenceEquals(Me.СorrectField, value) = false) Then
                        Me.СorrectField = value
                        ' The notified name carries the Cyrillic first letter, as on the parent.
                        Me.RaisePropertyChanged("Сorrect")
                    End If
                End Set
            End Property
            
            ''' <summary>
            ''' Per-receiver event; the parent's Recivers notification fires only when the whole
            ''' list is replaced.
            ''' </summary>
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
            
            Protected Sub RaisePropertyChanged(ByVal propertyName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End Sub
        End Class
        
        ''' <summary>
        ''' One entry of the parent's Status list, pairing a date with an Enum_SVH_ProcessStatus
        ''' value. Both are value types, so a new instance starts at the minimum date and at the
        ''' enum value 0, even if no enum member has value 0.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem.StatusItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
         System.SerializableAttribute(),  _
         System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Class StatusItem
            Inherits Object
            Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
            
            <System.NonSerializedAttribute()>  _
            Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DateField As Date
            
            ''' <summary>
            ''' Stored as the enum type. A numeric value that matches no named member is still held
            ''' as received.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private StatusField As Enum_SVH_ProcessStatus
            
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
                    ' Tick-only comparison, as elsewhere; several entries may share one date
                    ' without conflict.
                    If (Me.DateField.Equals(value) = false) Then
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
                    ' Enum Equals compares the underlying numbers, so re-setting the same status
                    ' raises nothing.
                    If (Me.StatusField.Equals(value) = false) Then
                        Me.StatusField = value
                        Me.RaisePropertyChanged("Status")
                    End If
                End Set
            End Property
            
            ''' <summary>
            ''' Belongs to a single status entry; adding entries to the parent's list raises nothing
            ''' on either object.
            ''' </summary>
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
            
            Protected Sub RaisePropertyChanged(ByVal propertyName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End Sub
        End Class
        
        ''' <summary>
        ''' One entry of StorageExitInfo, with two Decimal amounts alongside text identifiers and a
        ''' date. Decimals start at 0 and strings at Nothing, as there is no constructor.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem.StorageExitInfoItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
         System.SerializableAttribute(),  _
         System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Class StorageExitInfoItem
            Inherits Object
            Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
            
            <System.NonSerializedAttribute()>  _
            Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
            
            ''' <summary>
            ''' Decimal keeps exact base-ten values, so amounts such as 0.1 are stored without
            ''' binary rounding.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private BalanceField As Decimal
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private ConsignmentIDField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private CorrectDateField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DO1NumberField As String
            
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DateField As Date
            
            ''' <summary>
            ''' No relation to Balance is computed or checked anywhere in this class.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private DebitField As Decimal
            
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
                    ' Decimal Equals compares numeric value, not scale. With 1.0 stored, assigning
                    ' 1.00 counts as equal, so no event fires and the field keeps 1.0 with its
                    ' single decimal place.
                    If (Me.BalanceField.Equals(value) = false) Then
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
                    ' Reference check on the identifier text, as in the other nested types.
                    If (Object.ReferenceEquals(Me.ConsignmentIDField, value) = false) Then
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
                    If (Object.ReferenceEquals(Me.CorrectDateField, value) = false) Then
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
                    ' Strings stay as given; no trimming or case folding happens before comparison
                    ' or storage.
                    If (Object.ReferenceEquals(Me.DO1NumberField, value) = false) Then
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
                    ' A date-only value and a value with a time of day differ in ticks, so
                    ' switching between them raises Date.
                    If (Me.DateField.Equals(value) = false) Then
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
                    ' Any Decimal, including negatives and zero, is stored. A change from 0 to
                    ' 0.00 is treated as equal, so no event fires.
                    If (Me.DebitField.Equals(value) = false) Then
                        Me.DebitField = value
                        Me.RaisePropertyChanged("Debit")
                    End If
                End Set
            End Property
            
            ''' <summary>
            ''' Handlers attached here hear about Balance and Debit changes of this one entry only.
            ''' </summary>
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
            
            Protected Sub RaisePropertyChanged(ByVal propertyName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End Sub
        End Class
        
        ''' <summary>
        ''' One entry of StorageInfo, holding text identifiers, a date and an Integer Type. As with
        ''' the other nested types, there is no constructor, so members start at their defaults.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="SVH.ProcessItem.StorageInfoItem", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
         System.SerializableAttribute(),  _
         System.Diagnostics.DebuggerStepThroughAttribute()>  _
        Public Class StorageInfoItem
            Inherits Object
            Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
            
            <System.NonSerializedAttribute()>  _
            Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
            
            ''' <summary>
            ''' Free text; no lookup against PlaceID or any list is made here.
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
            ''' Integer with no range check; its default is 0 when the data omits it.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private TypeField As Integer
            
            ''' <summary>
            ''' The name is used as it stands; the value is opaque text stored as given.
            ''' </summary>
            <System.Runtime.Serialization.OptionalFieldAttribute()>  _
            Private WTSUsageField As String
            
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
                    ' Reference comparison, so a freshly read but identical AreaID still notifies.
                    If (Object.ReferenceEquals(Me.AreaIDField, value) = false) Then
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
                    If (Object.ReferenceEquals(Me.ConsignmentIDField, value) = false) Then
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
                    If (Object.ReferenceEquals(Me.CorrectDateField, value) = false) Then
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
                    If (Object.ReferenceEquals(Me.DO1NumberField, value) = false) Then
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
                    If (Me.DateField.Equals(value) = false) Then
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
                    ' Setting an empty string when the field is Nothing raises the event, as the
                    ' references differ.
                    If (Object.ReferenceEquals(Me.PlaceIDField, value) = false) Then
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
                    ' Compared by value: 3 then 3 again is silent, and any other Integer raises
                    ' Type.
                    If (Me.TypeField.Equals(value) = false) Then
                        Me.TypeField = value
                        ' Listeners see the name Type; no keyword escaping was needed here, unlike
                        ' Date.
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
                    ' The last member in alphabetical order for this class, and so the last
                    ' element written for it.
                    If (Object.ReferenceEquals(Me.WTSUsageField, value) = false) Then
                        Me.WTSUsageField = value
                        Me.RaisePropertyChanged("WTSUsage")
                    End If
                End Set
            End Property
            
            ''' <summary>
            ''' A separate event per storage entry, independent of the parent's StorageInfo
            ''' notification.
            ''' </summary>
            Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
            
            ''' <summary>
            ''' Identical in behaviour to the other helpers, but each class has its own, so none of
            ''' them can raise another object's event.
            ''' </summary>
            Protected Sub RaisePropertyChanged(ByVal propertyName As String)
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End Sub
        End Class
        
    End Class
    
End Namespace
