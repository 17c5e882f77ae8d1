' Defines the SOAP data types and client proxy for the remote plugin web service.
' PluginRequestsItem carries a payload string, its target plugin and a payload kind from TypeType.
' Every property setter stores the value and then raises PropertyChanged with the property's name.
' WebServiceClient builds on ClientBase and forwards plugInCall to its channel, which
' WebServiceSoapChannel types as both the service contract and a client channel.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace wellaTraWebService
    
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.CodeQuality", "CA1726")>  _
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://webservices.example/WebServices")>  _
    Partial Public Class PluginRequestsItem
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the payload text; CalculatorService puts a JSON-serialized request here.
        ''' </summary>
        Private dataField As String
        
        ''' <summary>
        ''' CalculatorService always sets "1002" here.
        ''' </summary>
        Private pluginIDField As String
        
        ''' <summary>
        ''' CalculatorService never sets this, so it keeps the enum's zero value, JSON.
        ''' </summary>
        Private typeTypeField As TypeType
        
        ''' <remarks/>
        Public Property data() As String
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
                ' Raised after the field is stored, so handlers that read the property see the new
                ' value. It is raised even when the value has not changed.
                Me.RaisePropertyChanged("data")
            End Set
        End Property
        
        ''' <remarks/>
        Public Property pluginID() As String
            Get
                Return Me.pluginIDField
            End Get
            Set
                Me.pluginIDField = value
                Me.RaisePropertyChanged("pluginID")
            End Set
        End Property
        
        ''' <remarks/>
        Public Property typeType() As TypeType
            Get
                Return Me.typeTypeField
            End Get
            Set
                Me.typeTypeField = value
                Me.RaisePropertyChanged("typeType")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Copies the event's delegate to a local before the null test, so a handler removed
        ''' between the test and the call cannot leave a null to invoke.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the hidden field Visual Basic generates for the
            ' PropertyChanged event.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://webservices.example/WebServices")>  _
    Public Enum TypeType
        
        '''<remarks/>
        JSON
        
        '''<remarks/>
        XML
        
        '''<remarks/>
        RAW
    End Enum
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://webservices.example/WebServices")>  _
    Partial Public Class AutomationsPluginsRunDirectoryClientData
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private pluginIDField As String
        
        Private PathField As String
        
        ''' <summary>
        ''' Backing field of _msgType; its change notification uses the name "_msgType", underscore
        ''' included.
        ''' </summary>
        Private _msgTypeField As String
        
        ''' <remarks/>
        Public Property pluginID() As String
            Get
                Return Me.pluginIDField
            End Get
            Set
                Me.pluginIDField = value
                Me.RaisePropertyChanged("pluginID")
            End Set
        End Property
        
        ''' <remarks/>
        Public Property Path() As String
            Get
                Return Me.PathField
            End Get
            Set
                Me.PathField = value
                Me.RaisePropertyChanged("Path")
            End Set
        End Property
        
        ''' <remarks/>
        Public Property _msgType() As String
            Get
                Return Me._msgTypeField
            End Get
            Set
                Me._msgTypeField = value
                ' The text passed must equal the property name exactly for bound listeners to
                ' match it.
                Me.RaisePropertyChanged("_msgType")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.1")>  _
    Public Interface WebServiceSoapChannel
        Inherits WELLATRA.Client.SL.wellaTraWebService.IWebService, System.ServiceModel.IClientChannel
    End Interface
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class WebServiceClient
        Inherits System.ServiceModel.ClientBase(Of WELLATRA.Client.SL.wellaTraWebService.IWebService)
        Implements WELLATRA.Client.SL.wellaTraWebService.IWebService
        
        ''' <summary>
        ''' Takes binding and address from the single endpoint for this contract in the
        ''' application's configuration.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' The given address replaces the one in the named configuration endpoint, while that
        ''' endpoint's binding is kept.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code, with no configuration lookup.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        '''<remarks/>
        Public Function plugInCall(ByVal user As String, ByVal ClientInfoItem As String, ByVal requestData As String) As String Implements WELLATRA.Client.SL.wellaTraWebService.IWebService.plugInCall
            ' ClientBase creates the channel on first access. The three strings pass through
            ' unchanged, so the caller must apply any encryption such as CalculatorService's
            ' EncodeData.
            Return MyBase.Channel.plugInCall(user, ClientInfoItem, requestData)
        End Function
    End Class
End Namespace
