' Defines the data types exchanged with a remote service, named for product activation, product
' use, update information and a message body. Each class is a plain property bag: the
' data-contract serializer reads and writes every property marked DataMember. Each such setter
' stores the new value and raises PropertyChanged only when it differs from the stored one, by
' reference for strings and by value for Boolean and Integer, so bound UI can follow edits.
' Elements the service sends that match no member are kept in ExtensionData, so an instance that
' is read in and written out again carries them through. The classes share no state and need no
' call order.
Option Strict On
Option Explicit On


Namespace FenverelServiceST
    
    ''' <summary>
    ''' Messages match this type by the Name and Namespace in its DataContract attribute, not by the
    ''' .NET class name, so renaming the class is harmless but changing either attribute value stops
    ''' it matching the service. No member sets an Order, so the serializer writes members in
    ''' ordinal name order: AP, ErrorText, IsError, PID, SN.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.ActivateProductResponse", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTActivateProductResponse
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Only the ExtensionData property fills or reads this field. NonSerialized keeps it out of
        ''' the field-based formats that the Serializable attribute enables.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets field-based formatters read streams that lack this field, leaving it
        ''' Nothing instead of failing; the Boolean field below is left False in the same way.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private APField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorTextField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IsErrorField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PIDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SNField As String
        
        ''' <summary>
        ''' Browsable(false) hides this from property grids. Unlike the data members, its setter
        ''' stores without comparing and raises no PropertyChanged.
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
        ''' With no Name on DataMember, the element is called AP exactly. It is not required, so a
        ''' message without it leaves AP as Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property AP() As String
            Get
                Return Me.APField
            End Get
            Set
                ' Compares references, not text. Assigning a different String instance with the
                ' same content still stores it and raises PropertyChanged. Assigning the same
                ' instance, or Nothing over Nothing, does nothing.
                If (Object.ReferenceEquals(Me.APField, value) <> true) Then
                    Me.APField = value
                    Me.RaisePropertyChanged("AP")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrorText() As String
            Get
                Return Me.ErrorTextField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrorTextField, value) <> true) Then
                    Me.ErrorTextField = value
                    Me.RaisePropertyChanged("ErrorText")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' IsError and ErrorText are separate members and nothing here ties one to the other. An
        ''' absent IsError element reads as False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsError() As Boolean
            Get
                Return Me.IsErrorField
            End Get
            Set
                ' Boolean Equals compares values, so setting False over False raises nothing; only
                ' a flip from False to True, or back, raises "IsError".
                If (Me.IsErrorField.Equals(value) <> true) Then
                    Me.IsErrorField = value
                    Me.RaisePropertyChanged("IsError")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PID() As String
            Get
                Return Me.PIDField
            End Get
            Set
                If (Object.ReferenceEquals(Me.PIDField, value) <> true) Then
                    Me.PIDField = value
                    Me.RaisePropertyChanged("PID")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property SN() As String
            Get
                Return Me.SNField
            End Get
            Set
                If (Object.ReferenceEquals(Me.SNField, value) <> true) Then
                    Me.SNField = value
                    Me.RaisePropertyChanged("SN")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' VB's RaiseEvent does nothing when no handler is attached. Setters called while the
        ''' serializer builds a fresh instance therefore run without notifying anyone.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a derived class can signal its own properties. Handlers run synchronously
        ''' inside the setter, on the thread that assigned the value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Ordinal ordering puts the underscore names after the capitalised ones: PreviosValue,
    ''' UseNumber, _CK, _GK, _OK, _PK, _SK. This holds because '_' sorts after 'Z' but before
    ''' lowercase letters.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.UseProductMessage", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTUseProductMessage
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' When the element is missing, the field stays 0, which cannot be told apart from a 0 the
        ''' service actually sent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PreviosValueField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UseNumberField As Integer
        
        ''' <summary>
        ''' The five string fields below follow one pattern; each stays Nothing when its element is
        ''' absent.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _CKField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _GKField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _OKField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _PKField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _SKField As String
        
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
        ''' The element name is PreviosValue as spelled. Changing the spelling here changes the name
        ''' on the wire, and the service would no longer match it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PreviosValue() As Integer
            Get
                Return Me.PreviosValueField
            End Get
            Set
                ' Integer Equals compares values: writing 5 over 5 raises nothing, while 5 to 6
                ' raises PropertyChanged with "PreviosValue".
                If (Me.PreviosValueField.Equals(value) <> true) Then
                    Me.PreviosValueField = value
                    Me.RaisePropertyChanged("PreviosValue")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property UseNumber() As Integer
            Get
                Return Me.UseNumberField
            End Get
            Set
                If (Me.UseNumberField.Equals(value) <> true) Then
                    Me.UseNumberField = value
                    Me.RaisePropertyChanged("UseNumber")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The leading underscore is part of the element name _CK. The string passed to
        ''' RaisePropertyChanged must equal the property name exactly, or bindings will not refresh.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _CK() As String
            Get
                Return Me._CKField
            End Get
            Set
                If (Object.ReferenceEquals(Me._CKField, value) <> true) Then
                    Me._CKField = value
                    Me.RaisePropertyChanged("_CK")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _GK() As String
            Get
                Return Me._GKField
            End Get
            Set
                If (Object.ReferenceEquals(Me._GKField, value) <> true) Then
                    Me._GKField = value
                    Me.RaisePropertyChanged("_GK")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _OK() As String
            Get
                Return Me._OKField
            End Get
            Set
                If (Object.ReferenceEquals(Me._OKField, value) <> true) Then
                    Me._OKField = value
                    Me.RaisePropertyChanged("_OK")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _PK() As String
            Get
                Return Me._PKField
            End Get
            Set
                If (Object.ReferenceEquals(Me._PKField, value) <> true) Then
                    Me._PKField = value
                    Me.RaisePropertyChanged("_PK")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _SK() As String
            Get
                Return Me._SKField
            End Get
            Set
                If (Object.ReferenceEquals(Me._SKField, value) <> true) Then
                    Me._SKField = value
                    Me.RaisePropertyChanged("_SK")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' The contract name keeps the spelling UseProductResponce, and matching uses that exact
    ''' string. Members are written as ErrorText, IsError, LeftUseage.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.UseProductResponce", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTUseProductResponce
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorTextField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IsErrorField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private LeftUseageField As Integer
        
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
        ''' This has the same shape as ErrorText in the activation response, but the two classes are
        ''' separate contracts and cannot stand in for each other.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property ErrorText() As String
            Get
                Return Me.ErrorTextField
            End Get
            Set
                If (Object.ReferenceEquals(Me.ErrorTextField, value) <> true) Then
                    Me.ErrorTextField = value
                    Me.RaisePropertyChanged("ErrorText")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property IsError() As Boolean
            Get
                Return Me.IsErrorField
            End Get
            Set
                If (Me.IsErrorField.Equals(value) <> true) Then
                    Me.IsErrorField = value
                    Me.RaisePropertyChanged("IsError")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' No range check: whatever Integer the service sends, including a negative, is stored as
        ''' is, and an absent element gives 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property LeftUseage() As Integer
            Get
                Return Me.LeftUseageField
            End Get
            Set
                If (Me.LeftUseageField.Equals(value) <> true) Then
                    Me.LeftUseageField = value
                    Me.RaisePropertyChanged("LeftUseage")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Members are written in the order Uri, then Ver. Uri is a plain String, so nothing here
    ''' checks that it parses as a URI.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.UpdateInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTUpdateInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Both string fields stay Nothing if their elements are missing from the message.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UriField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private VerField As String
        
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
        Public Property Uri() As String
            Get
                Return Me.UriField
            End Get
            Set
                If (Object.ReferenceEquals(Me.UriField, value) <> true) Then
                    Me.UriField = value
                    Me.RaisePropertyChanged("Uri")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Ver() As String
            Get
                Return Me.VerField
            End Get
            Set
                If (Object.ReferenceEquals(Me.VerField, value) <> true) Then
                    Me.VerField = value
                    Me.RaisePropertyChanged("Ver")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' The lowercase names beta and key are also the element names. Element names are
    ''' case-sensitive, so an element named Beta or Key would not fill these.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.UpdateInfoData", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTUpdateInfoData
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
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
                ' The same value rule as IsError applies: only a real change of the Boolean raises
                ' "beta".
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
                If (Object.ReferenceEquals(Me.keyField, value) <> true) Then
                    Me.keyField = value
                    Me.RaisePropertyChanged("key")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Ordinal ordering puts email last, as Body, Title, email, because lowercase letters sort
    ''' after every uppercase letter.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.MessageBody", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTMessageBody
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private BodyField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TitleField As String
        
        ''' <summary>
        ''' The value is stored exactly as given; no format check happens in this class.
        ''' </summary>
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
                If (Object.ReferenceEquals(Me.emailField, value) <> true) Then
                    Me.emailField = value
                    Me.RaisePropertyChanged("email")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The event field starts empty on every new instance, including those the serializer
        ''' creates, so subscribers must attach after the object exists.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The name passed in is not checked against the real properties; a misspelt name raises
        ''' the event, but no binding reacts to it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
