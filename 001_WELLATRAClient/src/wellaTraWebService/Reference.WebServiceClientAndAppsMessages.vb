' Defines the client-side data contracts and the WCF proxy for two remote services. The
' wellaTraWebService classes carry code dictionaries and flags, and WebServiceClient passes each
' IWebService call to a channel that ClientBase opens. The FenverelServiceST classes describe the
' request and reply shapes exchanged under that contract namespace. DataContractSerializer matches
' each class by the Name and Namespace in its DataContract attribute and each member by its
' property name, and it fills values through the property setters. Every data-member setter raises
' PropertyChanged only when the stored value changes: by reference for strings and dictionaries,
' and by value for dates, Booleans and integers.
Option Strict On
Option Explicit On

Imports System

Namespace wellaTraWebService
    
    ''' <summary>
    ''' The serializer matches the reply against the Name and Namespace strings here, not the VB
    ''' class name. Codes is the only member declared in this class; RaisePropertyChanged and any
    ''' further state come from CommonClientSettings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="GetEDCodesList", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.SerializableAttribute()>  _
    Public Class GetEDCodesList
        Inherits WELLATRA.Client.wellaTraWebService.CommonClientSettings
        
        ''' <summary>
        ''' OptionalField lets the Serializable formatter path accept data that lacks this field and
        ''' leave it Nothing. DataContractSerializer goes through the Codes property instead.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodesField As System.Collections.Generic.Dictionary(Of String, String)
        
        ''' <summary>
        ''' With no Name given, the wire element is "Codes". Renaming the property changes the
        ''' element the serializer looks for, and because IsRequired defaults to False, a mismatch
        ''' leaves Codes as Nothing rather than failing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Codes() As System.Collections.Generic.Dictionary(Of String, String)
            Get
                Return Me.CodesField
            End Get
            Set
                ' The test is by reference. Assigning the same dictionary back after adding or
                ' removing entries raises no event, so listeners never hear of in-place edits;
                ' only a different dictionary instance triggers "Codes".
                If (Object.ReferenceEquals(Me.CodesField, value) <> true) Then
                    Me.CodesField = value
                    Me.RaisePropertyChanged("Codes")
                End If
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Unlike GetEDCodesList, this class derives straight from Object, so it carries its own
    ''' extension-data buffer and its own PropertyChanged plumbing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="GetEDAttachementDocsCodesResult", [Namespace]:="http://schemas.datacontract.org/2004/07/WELLATRA.Web.Services"),  _
     System.SerializableAttribute()>  _
    Public Class GetEDAttachementDocsCodesResult
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' NonSerialized keeps the unknown-element buffer out of the Serializable formatter path.
        ''' DataContractSerializer reaches it through ExtensionData and uses it to carry elements it
        ''' does not recognise through a receive-and-resend round trip.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private CodesField As System.Collections.Generic.Dictionary(Of String, String)
        
        ''' <summary>
        ''' Date is a value type. If the reply omits _data, the field keeps Date.MinValue (1/1/0001
        ''' 00:00:00), and callers can tell an omitted date from a real one only by that value.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _dataField As Date
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _isAllowedField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _pkField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _skField As String
        
        ''' <summary>
        ''' Browsable(False) hides the buffer from property grids. Its setter deliberately raises no
        ''' PropertyChanged, because the serializer assigns it during every deserialization.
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
        Public Property Codes() As System.Collections.Generic.Dictionary(Of String, String)
            Get
                Return Me.CodesField
            End Get
            Set
                If (Object.ReferenceEquals(Me.CodesField, value) <> true) Then
                    Me.CodesField = value
                    Me.RaisePropertyChanged("Codes")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The wire element name is the property name itself, "_data", leading underscore included,
        ''' so the underscore must stay for the service reply to bind.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _data() As Date
            Get
                Return Me._dataField
            End Get
            Set
                ' Date.Equals compares only Ticks and ignores Kind. Assigning 10:00 Utc over 10:00
                ' Local therefore counts as unchanged: the field keeps the old Kind and no event
                ' fires.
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
                ' The field starts False. Setting False on a fresh object raises nothing, and
                ' setting True then raises "_isAllowed" exactly once.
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
                ' For strings the check is reference identity, not content. A second "ABC" built
                ' at run time is a different instance, so assigning it raises "_pk" even though
                ' the text is the same; reassigning the same interned literal raises nothing.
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
        
        ''' <summary>
        ''' Handlers run synchronously inside the setter. An exception thrown by a handler escapes
        ''' from the property assignment, including one made by the serializer while it reads a
        ''' reply.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' With no subscribers, VB's RaiseEvent does nothing, so assignments during
        ''' deserialization, before anyone has attached, just store the value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Each member forwards unchanged to Channel, which ClientBase creates and opens on first use.
    ''' After that the endpoint can no longer be reconfigured. CommunicationException,
    ''' TimeoutException and FaultException reach the caller directly from these methods. A faulted
    ''' instance cannot be reused: it must be aborted rather than closed, and then replaced with a
    ''' new client.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class WebServiceClient
        Inherits System.ServiceModel.ClientBase(Of WELLATRA.Client.wellaTraWebService.IWebService)
        Implements WELLATRA.Client.wellaTraWebService.IWebService
        
        ''' <summary>
        ''' Uses the configured client endpoint whose contract is IWebService. Construction fails
        ''' when the configuration has none, or more than one, such endpoint.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects an endpoint entry by its name attribute. This is needed when several entries
        ''' share the IWebService contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding and behaviours of the named entry but replaces its address. The string
        ''' is parsed into an EndpointAddress, so malformed text throws before any call is made.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Binding and address come entirely from code, so this overload needs no client endpoint
        ''' section in configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Keys and values arrive typed as Object. Their concrete types depend on what the contract
        ''' lets the serializer resolve, so callers must test and cast each entry.
        ''' </summary>
        Public Function GetContracts(ByVal _message As String) As System.Collections.Generic.Dictionary(Of Object, Object) Implements WELLATRA.Client.wellaTraWebService.IWebService.GetContracts
            Return MyBase.Channel.GetContracts(_message)
        End Function
        
        ''' <summary>
        ''' The stream becomes the message body and is read from its current position while the call
        ''' sends. Rewind it first if it has already been read.
        ''' </summary>
        Public Sub LoadData(ByVal _message As System.IO.Stream) Implements WELLATRA.Client.wellaTraWebService.IWebService.LoadData
            MyBase.Channel.LoadData(_message)
        End Sub
        
        Public Sub LoadEdDoc(ByVal _di As String, ByVal _mt As String, ByVal _message As String) Implements WELLATRA.Client.wellaTraWebService.IWebService.LoadEdDoc
            MyBase.Channel.LoadEdDoc(_di, _mt, _message)
        End Sub
        
        Public Function LD(ByVal _message As String) As Boolean Implements WELLATRA.Client.wellaTraWebService.IWebService.LD
            Return MyBase.Channel.LD(_message)
        End Function
        
        ''' <summary>
        ''' The result is typed as Object, so its runtime type is whatever the serializer resolved
        ''' from the reply. Check it before casting.
        ''' </summary>
        Public Function LDG(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Object Implements WELLATRA.Client.wellaTraWebService.IWebService.LDG
            Return MyBase.Channel.LDG(_mk, _mt, _sk)
        End Function
        
        ''' <summary>
        ''' SVHLoadA through SVHLoadD take the same three strings and each returns the service's
        ''' Boolean. Nothing in this proxy orders or links these calls.
        ''' </summary>
        Public Function SVHLoadA(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean Implements WELLATRA.Client.wellaTraWebService.IWebService.SVHLoadA
            Return MyBase.Channel.SVHLoadA(_mk, _mt, _sk)
        End Function
        
        Public Function SVHLoadB(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean Implements WELLATRA.Client.wellaTraWebService.IWebService.SVHLoadB
            Return MyBase.Channel.SVHLoadB(_mk, _mt, _sk)
        End Function
        
        Public Function SVHLoadC(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean Implements WELLATRA.Client.wellaTraWebService.IWebService.SVHLoadC
            Return MyBase.Channel.SVHLoadC(_mk, _mt, _sk)
        End Function
        
        Public Function SVHLoadD(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As Boolean Implements WELLATRA.Client.wellaTraWebService.IWebService.SVHLoadD
            Return MyBase.Channel.SVHLoadD(_mk, _mt, _sk)
        End Function
        
        Public Function SVHGetServerValues(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) As WELLATRA.Client.wellaTraWebService.SVHServerValues Implements WELLATRA.Client.wellaTraWebService.IWebService.SVHGetServerValues
            Return MyBase.Channel.SVHGetServerValues(_mk, _mt, _sk)
        End Function
        
        ''' <summary>
        ''' The returned GetEDCodesList can carry Codes as Nothing when the reply omits that
        ''' element, so test it before enumerating.
        ''' </summary>
        Public Function GetEDCodes(ByVal _mk As String, ByVal _sk As String) As WELLATRA.Client.wellaTraWebService.GetEDCodesList Implements WELLATRA.Client.wellaTraWebService.IWebService.GetEDCodes
            Return MyBase.Channel.GetEDCodes(_mk, _sk)
        End Function
        
        ''' <summary>
        ''' On the result, an omitted _data reads as Date.MinValue, an omitted _isAllowed reads as
        ''' False, and omitted strings or dictionaries read as Nothing.
        ''' </summary>
        Public Function GetEDAttachementDocsCodes(ByVal _mk As String, ByVal _sk As String) As WELLATRA.Client.wellaTraWebService.GetEDAttachementDocsCodesResult Implements WELLATRA.Client.wellaTraWebService.IWebService.GetEDAttachementDocsCodes
            Return MyBase.Channel.GetEDAttachementDocsCodes(_mk, _sk)
        End Function
        
        Public Function GetSettings(ByVal _message As String) As String Implements WELLATRA.Client.wellaTraWebService.IWebService.GetSettings
            Return MyBase.Channel.GetSettings(_message)
        End Function
        
        ''' <summary>
        ''' An array-valued reply can deserialize to Nothing as well as to an empty array, so
        ''' callers should handle both before looping.
        ''' </summary>
        Public Function GetServerRequests(ByVal _di As String, ByVal _mt As String, ByVal _message As String) As WELLATRA.Client.wellaTraWebService.ServerRequestsItem() Implements WELLATRA.Client.wellaTraWebService.IWebService.GetServerRequests
            Return MyBase.Channel.GetServerRequests(_di, _mt, _message)
        End Function
        
        ''' <summary>
        ''' Takes the same three-string shape as GetServerRequests. The proxy passes it through
        ''' without relating the two calls.
        ''' </summary>
        Public Sub SetServerRequestsResult(ByVal _di As String, ByVal _mt As String, ByVal _message As String) Implements WELLATRA.Client.wellaTraWebService.IWebService.SetServerRequestsResult
            MyBase.Channel.SetServerRequestsResult(_di, _mt, _message)
        End Sub
        
        Public Function plugInCall(ByVal _di As String, ByVal _mt As String, ByVal _message As String) As String Implements WELLATRA.Client.wellaTraWebService.IWebService.plugInCall
            Return MyBase.Channel.plugInCall(_di, _mt, _message)
        End Function
        
        Public Sub ClientStatus(ByVal _mk As String, ByVal _mt As String, ByVal _sk As String) Implements WELLATRA.Client.wellaTraWebService.IWebService.ClientStatus
            MyBase.Channel.ClientStatus(_mk, _mt, _sk)
        End Sub
        
        ''' <summary>
        ''' A Sub still blocks until the reply arrives unless IWebService marks the operation
        ''' one-way. Transport failures surface here like any other call.
        ''' </summary>
        Public Sub SendMessage(ByVal _di As String, ByVal _mt As String, ByVal _message As String) Implements WELLATRA.Client.wellaTraWebService.IWebService.SendMessage
            MyBase.Channel.SendMessage(_di, _mt, _message)
        End Sub
    End Class
End Namespace

Namespace FenverelServiceST
    
    ''' <summary>
    ''' The DataContract Name and Namespace are what must match the service, not the class name. The
    ''' dotted wire name "IFenverelServiceST.ActivateProductResponse" maps to this class, so
    ''' renaming the class is harmless, but editing either string breaks deserialization of replies.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.ActivateProductResponse", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTActivateProductResponse
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same role as the other extension buffers: unknown reply elements are held here so they
        ''' survive a resend, and the Serializable formatter path skips them.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private APField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ErrorTextField As String
        
        ''' <summary>
        ''' The class does not tie ErrorText to IsError, so a reply can carry either one without the
        ''' other.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private IsErrorField As Boolean
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PIDField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private SNField As String
        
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
        Public Property AP() As String
            Get
                Return Me.APField
            End Get
            Set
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
        ''' An omitted IsError element leaves the Boolean default False, so a reply that lacks the
        ''' flag reads the same as one that sends False.
        ''' </summary>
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
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Sent to the service as a request body. Because EmitDefaultValue defaults to True, every
    ''' member is written even when unset: integers go out as 0 and Nothing strings as nil elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.UseProductMessage", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTUseProductMessage
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' The wire element name is taken from the property spelling "PreviosValue", so that
        ''' spelling must stay exactly as it is for the service to bind it.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private PreviosValueField As Integer
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private UseNumberField As Integer
        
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
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property PreviosValue() As Integer
            Get
                Return Me.PreviosValueField
            End Get
            Set
                ' On a new object both integers are already 0, so assigning 0 raises no event;
                ' assigning 5 raises "PreviosValue" once.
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
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property _CK() As String
            Get
                Return Me._CKField
            End Get
            Set
                ' _CK, _GK, _OK, _PK and _SK each bind by their exact underscored name. Leaving
                ' one unset sends a nil element rather than omitting it.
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
    ''' The wire name "IFenverelServiceST.UseProductResponce" in the attribute must match the
    ''' service character for character; only the VB class name is free to change.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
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
        
        ''' <summary>
        ''' An omitted LeftUseage reads as 0, which cannot be told apart from an explicit 0 in the
        ''' reply.
        ''' </summary>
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
    ''' Carries two plain strings with no parsing or validation. Whatever text the reply holds is
    ''' stored unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.UpdateInfo", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTUpdateInfo
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' The address is held as a String rather than a System.Uri, so malformed text deserializes
        ''' without error and fails only when a caller parses it.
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
        
        ''' <summary>
        ''' Inside this class the property name Uri hides the System.Uri type, so code added here
        ''' must write System.Uri to reach the type.
        ''' </summary>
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
        
        ''' <summary>
        ''' Protected, so a derived class can raise notifications for members it adds. The name
        ''' passed becomes PropertyChangedEventArgs.PropertyName, and it must match the property
        ''' exactly for binding listeners to react.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
