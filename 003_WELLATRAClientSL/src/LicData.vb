Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports WELLATRA.Client.SL.API
''' <summary>
''' The list is created in the constructor, so it is never Nothing after construction. Replacing
''' List raises no notification.
''' </summary>
<Serializable()> Public Class LicData
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Public Sub New()
        MyBase.New()
        List = New ObservableCollection(Of LicDataItem)
    End Sub
    Property List As ObservableCollection(Of LicDataItem)
    Private Sub NotifyPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub


End Class

<Serializable()> Public Class LicDataItem
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Private _mServerID As Guid = Guid.Empty
    Public Property ServerID As Guid
        Get
            Return _mServerID
        End Get
        Set(value As Guid)
            If _mServerID <> value Then
                _mServerID = value
                NotifyPropertyChanged("ServerID")
            End If
        End Set
    End Property
    Public ReadOnly Property PCGuid() As Guid
        Get
            ' Not held in a field, so it is recomputed on every read and is not part of the
            ' serialized state. Guid.Parse throws FormatException if the generated text is not
            ' a GUID.
            Return Guid.Parse(SequrityCenter.GeneratPCNumber)
        End Get
    End Property
    Private Sub NotifyPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<Bindable(True)> Public Class SharedObject
    ''' <summary>
    ''' Default store name used for the application's data.
    ''' </summary>
    <Bindable(True)> Public Shared Property AppNameDataStore As String = "wellaTraClient"
    Public Shared Property AppConfig As Data.Config.AppConfig = Nothing
    Public Shared ReadOnly Property PCGuid() As Guid
        Get
            Return Guid.Parse(SequrityCenter.GeneratPCNumber)
        End Get
    End Property

    Public Shared Sub Save()
        ' When LibSecurity.[IS] is False, Save and Load return without touching the file or
        ' IsModify.
        If Not LibSecurity.[IS] Then
            Exit Sub
        End If
        ' AppConfig must be set before saving. If the write throws, IsModify stays True.
        DataWorker(Of Data.Config.AppConfig).saveToExecutableFolder(AppConfig, True)
        AppConfig.IsModify = False
    End Sub

    Public Shared Sub Load()
        If Not LibSecurity.[IS] Then
            Exit Sub
        End If
        AppConfig = DataWorker(Of Data.Config.AppConfig).loadFromExecutableFolder(True)
        AppConfig.IsModify = False
    End Sub


End Class
