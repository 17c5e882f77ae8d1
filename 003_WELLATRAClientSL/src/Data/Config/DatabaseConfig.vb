Imports System.Security.Cryptography
Imports System.ComponentModel
Imports WELLATRA.Client.SL.CryptoLibrary
Namespace Data.Config

    Public Class AltaImportDatabaseConfig
        Inherits DatabaseConfig
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Public ReadOnly Property EDODirOutcome As String
            Get
                ' Example: EDODir "C:\EDO" gives "C:\EDO\Outcome". An empty EDODir gives
                ' "\Outcome".
                Return EDODir & "\Outcome"
            End Get
        End Property
        Public ReadOnly Property EDODirSended As String
            Get
                Return EDODir & "\Sended"
            End Get
        End Property
        Public ReadOnly Property EDODirErr As String
            Get
                Return EDODir & "\Error"
            End Get
        End Property
        Private _mEDODir As String = ""
        Public Property EDODir As String
            Get
                Return _mEDODir
            End Get
            Set(value As String)
                ' Assigning the same value raises nothing and leaves IsModify unchanged.
                If _mEDODir <> value Then
                    _mEDODir = value
                    NotifyPropertyChanged("EDODir")
                End If
            End Set
        End Property
        Public Sub New()
            MyBase.New()
            ' Uses AltaED, so Type reports this config as Alta document exchange.
            Type = DataBaseTypes.AltaED
        End Sub
        Private Sub NotifyPropertyChanged(ByVal propertyName As String)
            IsModify = True
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
        Private Sub NotifyConnectionChange()
            NotifyPropertyChanged("ConServer")
            NotifyPropertyChanged("ConServerEncript")
        End Sub

    End Class
    Public Class AltaEDDatabaseConfig
        Inherits AltaCommoneDatabaseConfig
        Public Sub New()
            MyBase.New()
            Type = DataBaseTypes.AltaED
        End Sub
    End Class
    Public Class AltaSVHDatabaseConfig
        Inherits AltaCommoneDatabaseConfig
        Public Sub New()
            MyBase.New()
            Type = DataBaseTypes.AltaSVH
        End Sub
    End Class
    ''' <summary>
    ''' Shared base of the Alta, Alta document exchange and Alta SVH configs. Each subclass only
    ''' sets Type.
    ''' </summary>
    Public Class AltaCommoneDatabaseConfig
        Inherits DatabaseConfig
        Implements System.ComponentModel.INotifyPropertyChanged, ICloneable
        Public TempList_requests As New List(Of wellaTraWebService.ServerRequestsItem)
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Private _mName As String = ""
        Public Property Name As String
            Get
                Return _mName
            End Get
            Set(value As String)
                If _mName <> value Then
                    _mName = value
                    NotifyPropertyChanged("Name")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Detail is stored in ConDBName, so setting it also raises the ConDBName and connection
        ''' notifications.
        ''' </summary>
        Public Overrides Property Detail As String
            Get
                Return ConDBName
            End Get
            Set(value As String)
                ConDBName = value
            End Set
        End Property
        Private _mDataBaseID As String = ""
        Public Property DataBaseID As String
            Get
                Return _mDataBaseID
            End Get
            Set(value As String)
                If _mDataBaseID <> value Then
                    _mDataBaseID = value
                    NotifyPropertyChanged("DataBaseID")
                End If
            End Set
        End Property
        Private _mConServerName As String = ""
        Public Property ConServerName As String
            Get
                Return _mConServerName
            End Get
            Set(value As String)
                If _mConServerName <> value Then
                    _mConServerName = value
                    NotifyPropertyChanged("ConServerName")
                    ' Connection fields also notify ConServer and ConServerEncript, so bound views
                    ' of the derived strings refresh.
                    NotifyConnectionChange()
                End If
            End Set
        End Property
        Private _mConDBName As String = ""
        Public Property ConDBName As String
            Get
                Return _mConDBName
            End Get
            Set(value As String)
                If _mConDBName <> value Then
                    _mConDBName = value
                    NotifyPropertyChanged("ConDBName")
                    NotifyConnectionChange()
                End If
            End Set
        End Property
        Private _mConServerUserID As String = ""
        Public Property ConServerUserID As String
            Get
                Return _mConServerUserID
            End Get
            Set(value As String)
                If _mConServerUserID <> value Then
                    _mConServerUserID = value
                    NotifyPropertyChanged("ConServerUserID")
                    NotifyConnectionChange()
                End If
            End Set
        End Property
        Private _mConServerIntegratedSequrity As Boolean = False
        Public Property ConServerIntegratedSequrity As Boolean
            Get
                Return _mConServerIntegratedSequrity
            End Get
            Set(value As Boolean)
                If _mConServerIntegratedSequrity <> value Then
                    _mConServerIntegratedSequrity = value
                    NotifyPropertyChanged("ConServerIntegratedSequrity")
                    NotifyConnectionChange()
                End If
            End Set
        End Property

        Private _mTrustedConnection As Boolean = False
        Public Property TrustedConnection As Boolean
            Get
                Return _mTrustedConnection
            End Get
            Set(value As Boolean)
                If _mTrustedConnection <> value Then
                    _mTrustedConnection = value
                    NotifyPropertyChanged("TrustedConnection")
                    NotifyConnectionChange()
                End If
            End Set
        End Property

        ''' <summary>
        ''' Does not affect ConServer, which always writes Persist Security Info=false, so it raises
        ''' no connection notification.
        ''' </summary>
        Private _mPersistSecurityInfo As Boolean = False
        Public Property PersistSecurityInfo As Boolean
            Get
                Return _mPersistSecurityInfo
            End Get
            Set(value As Boolean)
                If _mPersistSecurityInfo <> value Then
                    _mPersistSecurityInfo = value
                    NotifyPropertyChanged("PersistSecurityInfo")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Holds the encrypted form. Plain text goes in through ConServerPasswordCript and comes
        ''' out through ConServerPasswordDerypt.
        ''' </summary>
        Private _mConServerPassword As String = ""
        Public Property ConServerPassword As String
            Get
                Return _mConServerPassword
            End Get
            Set(value As String)
                If _mConServerPassword <> value Then
                    _mConServerPassword = value
                    NotifyPropertyChanged("ConServerPassword")
                    NotifyConnectionChange()
                End If
            End Set
        End Property
        ''' <summary>
        ''' Plain-text view of the password: reading decrypts, writing encrypts.
        ''' </summary>
        Public Property ConServerPasswordCriptDecript As String
            Get
                Return ConServerPasswordDerypt
            End Get
            Set(value As String)
                ConServerPasswordCript = value
            End Set
        End Property
        Public WriteOnly Property ConServerPasswordCript As String
            Set(value As String)
                ' The key name must match the one in ConServerPasswordDerypt. If the two differ,
                ' stored passwords cannot be read back. This setter raises only ConServerPassword,
                ' not ConServer or ConServerEncript.
                Dim psscr = (New SimplyCryptAES()).Encrypt(value, "conpasswordcert")
                If psscr <> _mConServerPassword Then
                    _mConServerPassword = psscr
                    NotifyPropertyChanged("ConServerPassword")
                End If
            End Set
        End Property
        Public ReadOnly Property ConServerPasswordDerypt As String
            Get
                Return (New SimplyCryptAES()).Decrypt(ConServerPassword, "conpasswordcert")
            End Get
        End Property
        Public ReadOnly Property ConServer As String
            Get
                ' Integrated Security takes precedence over Trusted_Connection, which takes
                ' precedence over User ID/Password. For example, with ConServerName "SRV",
                ' ConDBName "Base" and user "sa", both flags false, the result is "Data
                ' Source=SRV;Initial Catalog=Base;Persist Security Info=false;User
                ' ID=sa;Password=" followed by the decrypted password.
                Return "Data Source=" & ConServerName & ";Initial Catalog=" & ConDBName & ";Persist Security Info=false" & If(ConServerIntegratedSequrity, ";Integrated Security=true", If(TrustedConnection, ";Trusted_Connection=True", ";User ID=" & ConServerUserID & ";Password=" & ConServerPasswordDerypt))
            End Get
        End Property
        Public Property ConServerEncript As String
            Get
                ' Same layout as ConServer, but the password is always nine asterisks, whatever
                ' its length. The setter discards its value; the text is always rebuilt from the
                ' fields.
                Return "Data Source=" & ConServerName & ";Initial Catalog=" & ConDBName & ";Persist Security Info=false" & If(ConServerIntegratedSequrity, ";Integrated Security=true", If(TrustedConnection, ";Trusted_Connection=True", ";User ID=" & ConServerUserID & ";Password=*********"))
            End Get
            Set(value As String)
            End Set
        End Property
        ''' <summary>
        ''' Defaults to one week before the instance was created.
        ''' </summary>
        Private _mLastCheckDate As Date = Now.AddDays(-7)
        Public Property LastCheckDate As Date
            Get
                ' Nothing for a Date is DateTime.MinValue. Reading replaces it with a date seven
                ' days back, without raising PropertyChanged or setting IsModify.
                If _mLastCheckDate = Nothing Then _mLastCheckDate = Now.AddDays(-7)
                Return _mLastCheckDate
            End Get
            Set(value As Date)
                If _mLastCheckDate <> value Then
                    _mLastCheckDate = value
                    NotifyPropertyChanged("LastCheckDate")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Defaults to the creation time and has no fallback when Nothing.
        ''' </summary>
        Private _mLastCheckDateTo As Date = Now
        Public Property LastCheckDateTo As Date
            Get
                Return _mLastCheckDateTo
            End Get
            Set(value As Date)
                If _mLastCheckDateTo <> value Then
                    _mLastCheckDateTo = value
                    NotifyPropertyChanged("LastCheckDateTo")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Every notified change marks the config modified.
        ''' </summary>
        Private Sub NotifyPropertyChanged(ByVal propertyName As String)
            IsModify = True
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
        Private Sub NotifyConnectionChange()
            NotifyPropertyChanged("ConServer")
            NotifyPropertyChanged("ConServerEncript")
        End Sub

        ''' <summary>
        ''' MemberwiseClone is shallow. The clone keeps the same Id, shares the TempList_requests
        ''' list, and starts with the original's PropertyChanged subscribers.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return Me.MemberwiseClone
        End Function
    End Class

    Public Class AltaDatabaseConfig
        Inherits AltaCommoneDatabaseConfig

        Public Sub New()
            MyBase.New()
            Type = DataBaseTypes.Alta
        End Sub
    End Class
    Public Class OneSDatabaseConfig
        Inherits DatabaseConfig
        Implements INotifyPropertyChanged, ICloneable

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Private _mName As String = ""
        Public Property Name As String
            Get
                Return _mName
            End Get
            Set(value As String)
                If _mName <> value Then
                    _mName = value
                    NotifyPropertyChanged("Name")
                End If
            End Set
        End Property

        Private _mDetail As String = ""
        Public Overrides Property Detail As String
            Get
                Return _mDetail
            End Get
            Set(value As String)
                If _mDetail <> value Then
                    _mDetail = value
                    NotifyPropertyChanged("Detail")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Goes through the setter, so the new key is notified and marks the config modified.
        ''' </summary>
        Public Sub GenerateNewKey()
            SecretKey = SimplyCryptAES.CreateRandomPassword(10, "", "!@$?_-")
        End Sub

        Private _mSecretKey As String = ""
        Public Property SecretKey As String
            Get
                ' When the key is empty or whitespace, a new one is generated on first read. This
                ' bypasses the setter, so no notification is raised and IsModify stays False. A
                ' fresh instance gets a different key each time.
                If String.IsNullOrWhiteSpace(_mSecretKey) Then _mSecretKey = SimplyCryptAES.CreateRandomPassword(10, "", "!@$?_-")
                Return _mSecretKey
            End Get
            Set(value As String)
                If _mSecretKey <> value Then
                    _mSecretKey = value
                    NotifyPropertyChanged("SecretKey")
                End If
            End Set
        End Property

        Public Sub New()
            MyBase.New()
            Type = DataBaseTypes.OneS
        End Sub

        Private Sub NotifyPropertyChanged(ByVal propertyName As String)
            IsModify = True
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub

        ''' <summary>
        ''' The copy keeps the same Id and SecretKey.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return MemberwiseClone()
        End Function

    End Class


    ''' <summary>
    ''' Subclasses declare their own Name, which hides this one. Code holding a DatabaseConfig
    ''' reference reads this property, not theirs.
    ''' </summary>
    Public Class DatabaseConfig
        ''' <summary>
        ''' A new Guid per instance; Clone copies it.
        ''' </summary>
        Property Id As Guid = Guid.NewGuid
        Property Name As String = ""
        Overridable Property Detail As String = ""
        Property Type As DataBaseTypes = DataBaseTypes.Alta
        ''' <summary>
        ''' Set by subclass change notifications and cleared by SharedObject.Save and Load.
        ''' </summary>
        Property IsModify As Boolean = False
        Public ReadOnly Property DataBaseTypeString As String
            Get
                Select Case Type
                    Case DataBaseTypes.Alta
                        Return "Альта"
                    Case DataBaseTypes.OneS
                        Return "1С:Предприятие"
                    Case DataBaseTypes.AltaSVH
                        Return "Альта СВХ"
                    Case DataBaseTypes.AltaED
                        Return "Альта документооборот"
                    Case Else
                        ' Falls back to the enum member name.
                        Return Type.ToString
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Values follow declaration order: Alta=0, OneS=1, AltaSVH=2, AltaED=3. Inserting a member
        ''' before AltaED shifts the later values.
        ''' </summary>
        Public Enum DataBaseTypes
            Alta
            OneS
            AltaSVH
            AltaED
            ''' <summary>
            ''' AltaImport shares the value of AltaED. Type cannot tell the two apart, and either
            ''' one reports "Альта документооборот".
            ''' </summary>
            AltaImport = AltaED
        End Enum
    End Class

End Namespace
