' Defines the two message types exchanged with the FenverelServiceST service: one carries a beta
' flag and a key for update information, the other carries a message body, title and email
' address. Both are written and read by the data contract serializer under the contract names set
' in their attributes. Members that the service sends but these classes don't declare are kept in
' ExtensionData and sent back unchanged. Each setter raises PropertyChanged only when the stored
' value actually changes.
Option Strict On
Option Explicit On


Namespace FenverelServiceST
    
    ''' <summary>
    ''' The serializer matches this type by the contract Name and Namespace, not by the class name,
    ''' so renaming the class is harmless but editing either attribute value breaks matching with
    ''' the service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.UpdateInfoData", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTUpdateInfoData
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Keeps unknown incoming members for round-tripping; NonSerialized keeps it out of binary
        ''' serialization, which the Serializable attribute otherwise enables.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets binary deserialization of data without this field succeed, leaving
        ''' the flag False.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private betaField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private keyField As String
        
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
        Public Property beta() As Boolean
            Get
                Return Me.betaField
            End Get
            Set
                ' Compared by value, so setting True when it is already True raises no event.
                If (Me.betaField.Equals(value) <> true) Then
                    Me.betaField = value
                    Me.RaisePropertyChanged("beta")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property key() As String
            Get
                Return Me.keyField
            End Get
            Set
                ' ReferenceEquals compares string instances, not text, so assigning an equal but
                ' distinct string still stores it and raises PropertyChanged, while assigning
                ' Nothing over Nothing does nothing.
                If (Object.ReferenceEquals(Me.keyField, value) <> true) Then
                    Me.keyField = value
                    Me.RaisePropertyChanged("key")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The sender is always Me; with no handler attached, RaiseEvent does nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Same pattern as the update type; the contract Name given here is what the service must use
    ''' for this message.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.MessageBody", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTMessageBody
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' The three string fields start as Nothing, and OptionalField keeps them Nothing when
        ''' binary data lacks them.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BodyField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TitleField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private emailField As String
        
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
        ''' With no Name given, the member is written under the property name, and matching is
        ''' case-sensitive, so Body, Title and email must keep exactly this casing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Body() As String
            Get
                Return Me.BodyField
            End Get
            Set
                If (Object.ReferenceEquals(Me.BodyField, value) <> true) Then
                    Me.BodyField = value
                    Me.RaisePropertyChanged("Body")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Title() As String
            Get
                Return Me.TitleField
            End Get
            Set
                If (Object.ReferenceEquals(Me.TitleField, value) <> true) Then
                    Me.TitleField = value
                    Me.RaisePropertyChanged("Title")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                ' An email change raises PropertyChanged("email") with the same lower-case name as
                ' the property.
                If (Object.ReferenceEquals(Me.emailField, value) <> true) Then
                    Me.emailField = value
                    Me.RaisePropertyChanged("email")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Bound listeners receive the property name exactly as passed, so each name must match its
        ''' property's casing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
