Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Data.Config
    ''' <summary>
    ''' Конфигурация приложения
    ''' </summary>
    ''' <remarks>02-03-2013</remarks>
    <Serializable()>
    Public Class AppConfig
        Implements INotifyPropertyChanged
        Implements ICloneable

#Region "Наименование баз"
        ''' <summary>
        ''' Наименование клиента можно изменить и базы будут перемещаться в соответствующий Folder
        ''' </summary>
        Private _mClietnName As String = ""

        ''' <summary>
        ''' Периодичность проверки соединения
        ''' </summary>
        Private _mServiceCheckPeriod As Integer = 15

        ''' <summary>
        ''' К какому проекту относится пакет
        ''' </summary>
        ''' <remarks>15-06-2015</remarks>
        Private _mBetaProject As Boolean = False

        ''' <summary>
        ''' Информация подключении к базам
        ''' </summary>
        Private WithEvents _mDataBases As New ObservableCollection(Of AltaDatabaseConfig)

        ''' <summary>
        ''' Информация подключении к базам 1С
        ''' </summary>
        ''' <remarks>03-04-2017</remarks>
        Private WithEvents _mOneSDataBases As New ObservableCollection(Of OneSDatabaseConfig)

        ''' <summary>
        ''' Информация подключении к базам Алтэкс СВХ
        ''' </summary>
        ''' <remarks>07-10-2013</remarks>
        Private WithEvents _mAltaSVHSDataBases As New ObservableCollection(Of AltaSVHDatabaseConfig)

        ''' <summary>
        ''' Информация подключении к базам Алтэкс полигон
        ''' </summary>
        ''' <remarks>27-03-2016</remarks>
        Private WithEvents _mAltaEDDataBases As New ObservableCollection(Of AltaEDDatabaseConfig)

        ''' <summary>
        ''' Информация подключении к базам Алтэкс импорт
        ''' </summary>
        ''' <remarks>21-08-2013</remarks>
        Private WithEvents _mAltaImportDataBases As New ObservableCollection(Of AltaImportDatabaseConfig)

#End Region

        ''' <summary>
        ''' Информация по лицензии поставщика
        ''' </summary>
        Private _mLicense As New LicDataItem

        ''' <summary>
        ''' Идентификатор поставщика
        ''' </summary>
        Private _mOrgSKEY As String = ""

        ''' <summary>
        ''' Ключ договора
        ''' </summary>
        Private _mConractSKEY As String = ""

        ''' <summary>
        ''' Тип активации
        ''' </summary>
        Private _ActivationType As ActivationTypes = ActivationTypes.Auto

        ''' <summary>
        ''' Была ли изменена информация о базах данных пользователя
        ''' </summary>
        ''' <remarks>11-12-2012</remarks>
        Private _mIsModify As Boolean = False

#Region "Свойства"

        ''' <summary>
        ''' Наименование клиента можно изменить и базы будут перемещаться в соответствующий Folder
        ''' </summary>
        Public Property ClietnName As String
            Get
                Return _mClietnName
            End Get
            Set(value As String)
                ' Notifying only on a real change stops IsModify from being set when the same
                ' value is assigned again.
                If _mClietnName <> value Then
                    _mClietnName = value
                    NotifyPropertyChanged("ClietnName")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Периодичность проверки соединения
        ''' </summary>
        Public Property ServiceCheckPeriod As Integer
            Get
                Return _mServiceCheckPeriod
            End Get
            Set(value As Integer)
                If _mServiceCheckPeriod <> value Then
                    _mServiceCheckPeriod = value
                    NotifyPropertyChanged("ServiceCheckPeriod")
                End If
            End Set
        End Property

        ''' <summary>
        ''' К какому проекту относится пакет
        ''' </summary>
        ''' <remarks>15-06-2015</remarks>
        Public Property BetaProject As Boolean
            Get
                Return _mBetaProject
            End Get
            Set(value As Boolean)
                If _mBetaProject <> value Then
                    _mBetaProject = value
                    NotifyPropertyChanged("BetaProject")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Информация подключении к базам Алтэкс
        ''' </summary>
        Public Property DataBases As ObservableCollection(Of AltaDatabaseConfig)
            Get
                Return _mDataBases
            End Get
            Set(value As ObservableCollection(Of AltaDatabaseConfig))
                ' ObservableCollection.Equals compares references, so a different collection
                ' holding the same items still counts as a change. Assigning the WithEvents field
                ' moves the CollectionChanged handler to the new collection.
                If Not _mDataBases.Equals(value) Then
                    _mDataBases = value
                    NotifyPropertyChanged("DataBases")
                    ' DatabaseAll is built from this collection, so its listeners are notified
                    ' too.
                    NotifyPropertyChanged("DatabaseAll")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Информация подключении к базам 1С
        ''' </summary>
        ''' <remarks>03-04-2017</remarks>
        Public Property OneSDataBases As ObservableCollection(Of OneSDatabaseConfig)
            Get
                Return _mOneSDataBases
            End Get
            Set(value As ObservableCollection(Of OneSDatabaseConfig))
                ' The reference check and handler move work the same way as for DataBases.
                If Not _mOneSDataBases.Equals(value) Then
                    _mOneSDataBases = value
                    NotifyPropertyChanged("OneSDataBases")
                    NotifyPropertyChanged("DatabaseAll")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Информация подключении к базам СВХ
        ''' </summary>
        ''' <remarks>07-10-2013</remarks>
        Public Property AltaSVHSDataBases As ObservableCollection(Of AltaSVHDatabaseConfig)
            Get
                Return _mAltaSVHSDataBases
            End Get
            Set(value As ObservableCollection(Of AltaSVHDatabaseConfig))
                If Not _mAltaSVHSDataBases.Equals(value) Then
                    _mAltaSVHSDataBases = value
                    NotifyPropertyChanged("AltaSVHSDataBases")
                    NotifyPropertyChanged("DatabaseAll")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Информация подключении к базам Алтэкс полигон
        ''' </summary>
        ''' <remarks>27-03-2016</remarks>
        Public Property AltaEDDataBases As ObservableCollection(Of AltaEDDatabaseConfig)
            Get
                Return _mAltaEDDataBases
            End Get
            Set(value As ObservableCollection(Of AltaEDDatabaseConfig))
                If Not _mAltaEDDataBases.Equals(value) Then
                    _mAltaEDDataBases = value
                    NotifyPropertyChanged("AltaEDDataBases")
                    NotifyPropertyChanged("DatabaseAll")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Информация подключении к базам Алтэкс импорт
        ''' </summary>
        ''' <remarks>21-08-2013</remarks>
        Public Property AltaImportDataBases As ObservableCollection(Of AltaImportDatabaseConfig)
            Get
                Return _mAltaImportDataBases
            End Get
            Set(value As ObservableCollection(Of AltaImportDatabaseConfig))
                If Not _mAltaImportDataBases.Equals(value) Then
                    _mAltaImportDataBases = value
                    NotifyPropertyChanged("AltaImportDataBases")
                    NotifyPropertyChanged("DatabaseAll")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Информация подключении к базам Алтэкс СВХ и полигон
        ''' </summary>
        ''' <remarks>27-03-2016</remarks>
        Public Property DatabaseAll As ObservableCollection(Of DatabaseConfig)
            Get
                ' A new collection is built on every read. Adding to or removing from the result
                ' never changes the source lists. Example: 2 Alta bases and 1 1C base give 3
                ' items, with the Alta ones first.
                Dim tmp As New ObservableCollection(Of DatabaseConfig)
                For Each items In {DataBases, OneSDataBases, AltaSVHSDataBases, AltaEDDataBases, AltaImportDataBases}
                    For Each itm In items
                        ' This throws InvalidCastException for any item that does not derive from
                        ' DatabaseConfig.
                        tmp.Add(DirectCast(itm, DatabaseConfig))
                    Next
                Next
                Return tmp
            End Get
            Set(value As ObservableCollection(Of DatabaseConfig))
                ' Пустой сеттер, иначе не проходит клонирование ClonableExtensions.CloneJson(SharedObject.AppConfig)
            End Set
        End Property

        ''' <summary>
        ''' Информация по лицензии поставщика
        ''' </summary>
        Public Property License As LicDataItem
            Get
                Return _mLicense
            End Get
            Set(value As LicDataItem)
                ' This compares references. Changing members of the current License object is not
                ' reported here and does not set IsModify.
                If Not _mLicense Is value Then
                    _mLicense = value
                    NotifyPropertyChanged("License")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Идентификатор поставщика
        ''' </summary>
        Public Property MOrkSKEY As String
            Get
                Return _mOrgSKEY
            End Get
            Set(value As String)
                ' The API reads this value through the delegate set in Application.aj.
                If value <> _mOrgSKEY Then
                    _mOrgSKEY = value
                    NotifyPropertyChanged("MOrkSKEY")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Ключ договора
        ''' </summary>
        Public Property ConractSKEY As String
            Get
                Return _mConractSKEY
            End Get
            Set(value As String)
                If _mConractSKEY <> value Then
                    _mConractSKEY = value
                    NotifyPropertyChanged("ConractSKEY")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Тип активации
        ''' </summary>
        Public Property ActivationType As ActivationTypes
            Get
                Return _ActivationType
            End Get
            Set(value As ActivationTypes)
                ' Every assignment raises the event and sets IsModify, even when the value is the
                ' same.
                _ActivationType = value
                NotifyPropertyChanged("ActivationType")
            End Set
        End Property

        ''' <summary>
        ''' Была ли изменена информация о базах данных пользователя
        ''' </summary>
        ''' <remarks>11-12-2012</remarks>
        Public Property IsModify As Boolean
            Get
                ' Only items in DataBases are checked. Items in the other lists do not affect the
                ' result. Setting False does not clear item flags, so the getter can still return
                ' True afterwards.
                For Each itm In DataBases
                    If itm.IsModify Then
                        Return True
                    End If
                Next
                Return _mIsModify
            End Get
            Set(value As Boolean)
                _mIsModify = value
            End Set
        End Property

#End Region

#Region "Методы"
        Private Sub NotifyPropertyChanged(ByVal propertyName As String)
            ' Every notification marks the config as modified, including those from collection
            ' changes. The flag is set before the event, so handlers already see IsModify True.
            IsModify = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
#End Region

#Region "Реализации интерфейсов"

        ''' <summary>
        ''' Событие изменения свойств объекта
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Клонирование объекта
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone

            ' MemberwiseClone is shallow: the copy shares the collections, License and
            ' PropertyChanged subscribers with the original. CloneJson makes an independent copy.
            Return MemberwiseClone()

        End Function

#End Region

        Public Enum ActivationTypes
            ''' <summary>
            ''' Auto is the value a new config starts with.
            ''' </summary>
            Auto
            Manual
            Server
        End Enum

        ''' <summary>
        ''' Следит за изменением коллекции и вызвает у нее метод, который говорит об изменении объекта AppConfig
        ''' </summary>
        ''' <param name="sender"></param>
        ''' <param name="e"></param>
        Private Sub _mDataBases_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _mDataBases.CollectionChanged
            ' This fires only when membership changes (add, remove, replace, move, reset). Edits
            ' to an item's own properties do not reach this handler.
            NotifyPropertyChanged("DataBases")
            NotifyPropertyChanged("DatabaseAll")
        End Sub

        Private Sub _mOneSDataBases_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _mOneSDataBases.CollectionChanged
            NotifyPropertyChanged("OneSDataBases")
            NotifyPropertyChanged("DatabaseAll")
        End Sub

        Private Sub _mAltaSVHSDataBases_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _mAltaSVHSDataBases.CollectionChanged
            NotifyPropertyChanged("AltaSVHSDataBases")
            NotifyPropertyChanged("DatabaseAll")
        End Sub

        Private Sub _mAltaEDDataBases_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _mAltaEDDataBases.CollectionChanged
            NotifyPropertyChanged("AltaEDDataBases")
            NotifyPropertyChanged("DatabaseAll")
        End Sub

        Private Sub _mAltaImportDataBases_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _mAltaImportDataBases.CollectionChanged
            NotifyPropertyChanged("AltaImportDataBases")
            NotifyPropertyChanged("DatabaseAll")
        End Sub

    End Class
End Namespace
