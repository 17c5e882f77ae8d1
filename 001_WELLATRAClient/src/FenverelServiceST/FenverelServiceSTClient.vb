Option Strict On
Option Explicit On


Namespace FenverelServiceST
    
    ''' <summary>
    ''' Argument of OneSProductUse. All members are strings, and any left unset are sent as nil
    ''' elements, so the service sees Nothing rather than an empty string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.OneSProductUseMessage", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTOneSProductUseMessage
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' The leading underscore is part of the wire name _CK, because DataMember takes the
        ''' property name, and removing it breaks the match.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _CKField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _OKField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private _PKField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private commandField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private configField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private configVersionField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private dataField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private idField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private softwareVersionField As String
        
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
        Public Property command() As String
            Get
                Return Me.commandField
            End Get
            Set
                If (Object.ReferenceEquals(Me.commandField, value) <> true) Then
                    Me.commandField = value
                    Me.RaisePropertyChanged("command")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property config() As String
            Get
                Return Me.configField
            End Get
            Set
                If (Object.ReferenceEquals(Me.configField, value) <> true) Then
                    Me.configField = value
                    Me.RaisePropertyChanged("config")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property configVersion() As String
            Get
                Return Me.configVersionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.configVersionField, value) <> true) Then
                    Me.configVersionField = value
                    Me.RaisePropertyChanged("configVersion")
                End If
            End Set
        End Property
        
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
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                If (Object.ReferenceEquals(Me.idField, value) <> true) Then
                    Me.idField = value
                    Me.RaisePropertyChanged("id")
                End If
            End Set
        End Property
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property softwareVersion() As String
            Get
                Return Me.softwareVersionField
            End Get
            Set
                If (Object.ReferenceEquals(Me.softwareVersionField, value) <> true) Then
                    Me.softwareVersionField = value
                    Me.RaisePropertyChanged("softwareVersion")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Returned by OneSProductUse. Name and Namespace must match the service's contract: the class
    ''' name may change, these strings may not. code, data and text stay Nothing when the reply
    ''' omits them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="IFenverelServiceST.OneSProductUseResponce", [Namespace]:="http://schemas.datacontract.org/2004/07/Apps"),  _
     System.SerializableAttribute()>  _
    Public Class IFenverelServiceSTOneSProductUseResponce
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private codeField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private dataField As String
        
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private textField As String
        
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
        Public Property code() As String
            Get
                Return Me.codeField
            End Get
            Set
                If (Object.ReferenceEquals(Me.codeField, value) <> true) Then
                    Me.codeField = value
                    Me.RaisePropertyChanged("code")
                End If
            End Set
        End Property
        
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
        
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property text() As String
            Get
                Return Me.textField
            End Get
            Set
                If (Object.ReferenceEquals(Me.textField, value) <> true) Then
                    Me.textField = value
                    Me.RaisePropertyChanged("text")
                End If
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Each method forwards to Channel, which opens on first use. After a communication failure the
    ''' channel is Faulted and every later call throws, so a faulted client must be aborted and
    ''' replaced, not reused.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class FenverelServiceSTClient
        Inherits System.ServiceModel.ClientBase(Of IFenverelServiceST)
        Implements IFenverelServiceST
        
        ''' <summary>
        ''' Reads the client endpoint for IFenverelServiceST from the application config, and throws
        ''' InvalidOperationException when the config has none or more than one for this contract.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' endpointConfigurationName must equal the name of a client endpoint in config.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' remoteAddress replaces only the configured address, while binding and behaviors still
        ''' come from config.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Needs no config entry, because the caller supplies the binding and address whole.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Keys and values come back as Object, so callers must cast them to the types the service
        ''' put in.
        ''' </summary>
        Public Function GetContracts(ByVal _message As String) As System.Collections.Generic.Dictionary(Of Object, Object) Implements IFenverelServiceST.GetContracts
            Return MyBase.Channel.GetContracts(_message)
        End Function
        
        ''' <summary>
        ''' GetTimeToken, V2 and V3 map to separate service operations, so changing one signature
        ''' leaves the others untouched.
        ''' </summary>
        Public Function GetTimeToken() As String Implements IFenverelServiceST.GetTimeToken
            Return MyBase.Channel.GetTimeToken
        End Function
        
        Public Function GetTimeTokenV2(ByVal GK As String) As String Implements IFenverelServiceST.GetTimeTokenV2
            Return MyBase.Channel.GetTimeTokenV2(GK)
        End Function
        
        Public Function GetTimeTokenV3(ByVal GK As String) As String Implements IFenverelServiceST.GetTimeTokenV3
            Return MyBase.Channel.GetTimeTokenV3(GK)
        End Function
        
        ''' <summary>
        ''' Guids travel in standard string form, and Guid.Empty is sent as a value, not as a
        ''' missing one.
        ''' </summary>
        Public Function ActivateProduct(ByVal UID As System.Guid, ByVal OrgSKEY As String, ByVal ProjectSKEY As String, ByVal ContSKEY As System.Guid) As IFenverelServiceSTActivateProductResponse Implements IFenverelServiceST.ActivateProduct
            Return MyBase.Channel.ActivateProduct(UID, OrgSKEY, ProjectSKEY, ContSKEY)
        End Function
        
        Public Function UseProduct(ByVal _data As String) As String Implements IFenverelServiceST.UseProduct
            Return MyBase.Channel.UseProduct(_data)
        End Function
        
        Public Function UseProductHidden(ByVal _data As IFenverelServiceSTUseProductMessage) As IFenverelServiceSTUseProductResponce Implements IFenverelServiceST.UseProductHidden
            Return MyBase.Channel.UseProductHidden(_data)
        End Function
        
        Public Sub TraceInfo(ByVal _caller As String, ByVal _event As String, ByVal obj_ As String) Implements IFenverelServiceST.TraceInfo
            MyBase.Channel.TraceInfo(_caller, _event, obj_)
        End Sub
        
        Public Sub traceErr(ByVal __caller As String, ByVal _comp As String, ByVal _ex As String) Implements IFenverelServiceST.traceErr
            MyBase.Channel.traceErr(__caller, _comp, _ex)
        End Sub
        
        Public Sub TraceErrV2(ByVal __caller As String, ByVal _ex As String) Implements IFenverelServiceST.TraceErrV2
            MyBase.Channel.TraceErrV2(__caller, _ex)
        End Sub
        
        Public Sub traceLog(ByVal __caller As String, ByVal _comp As String, ByVal _ex As String) Implements IFenverelServiceST.traceLog
            MyBase.Channel.traceLog(__caller, _comp, _ex)
        End Sub
        
        Public Function CheckForUpdate(ByVal _caller As String) As IFenverelServiceSTUpdateInfo Implements IFenverelServiceST.CheckForUpdate
            Return MyBase.Channel.CheckForUpdate(_caller)
        End Function
        
        Public Function CheckForUpdateV2(ByVal _data As IFenverelServiceSTUpdateInfoData) As IFenverelServiceSTUpdateInfo Implements IFenverelServiceST.CheckForUpdateV2
            Return MyBase.Channel.CheckForUpdateV2(_data)
        End Function
        
        ''' <summary>
        ''' Returns a Single, not a status object, and the service defines its meaning.
        ''' </summary>
        Public Function SESSendMessage(ByVal _OK As String, ByVal _CK As String, ByVal _PK As String, ByVal _m As IFenverelServiceSTMessageBody) As Single Implements IFenverelServiceST.SESSendMessage
            Return MyBase.Channel.SESSendMessage(_OK, _CK, _PK, _m)
        End Function
        
        Public Function OneSProductUse(ByVal _data As IFenverelServiceSTOneSProductUseMessage) As IFenverelServiceSTOneSProductUseResponce Implements IFenverelServiceST.OneSProductUse
            Return MyBase.Channel.OneSProductUse(_data)
        End Function
        
        Public Function SVH_ProductUse(ByVal _data As String) As String Implements IFenverelServiceST.SVH_ProductUse
            Return MyBase.Channel.SVH_ProductUse(_data)
        End Function
        
        Public Function GetProjectNews(ByVal _data As String) As String Implements IFenverelServiceST.GetProjectNews
            Return MyBase.Channel.GetProjectNews(_data)
        End Function
    End Class
End Namespace
