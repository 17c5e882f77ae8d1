' Defines plain data classes for the messages a client and server exchange, grouped by nesting
' under container classes. MessageBase carries a message-type string, and MessageBaseListData adds
' a Data list that its constructor creates. The OneS group extends the base with three version
' strings and holds a bill record with service rows plus a date-range request. The AltaSVH group
' holds contact, pass, registration and exit-pass records, and each pass record owns a list of
' nested partion records. None of the classes has behaviour beyond defaults, and every list
' property starts as an empty list, so callers can add items without a null check.
Imports System.Collections.Generic

Namespace Services.ExchangeTypes
Public Class ExchangeMessages

    Public Class MessageBase

        ''' <summary>
        ''' Starting msgType as an empty string means a message built here never carries a null type
        ''' unless one is assigned later.
        ''' </summary>
        Public Sub New()
            msgType = ""
        End Sub

        Public Property msgType As String

    End Class


    ''' <summary>
    ''' Fixes the element type to String. Construction runs through the generic constructor and the
    ''' base constructor, so Data is allocated and msgType is empty.
    ''' </summary>
    Public Class MessageBaseListData
        Inherits MessageBaseListData(Of String)

    End Class

    ''' <summary>
    ''' Generic list payload. The MessageBase constructor runs first, and then this one allocates
    ''' Data.
    ''' </summary>
    Public Class MessageBaseListData(Of T)
        Inherits MessageBase

        Public Sub New()
            ' Allocating Data here lets callers Add at once. The public setter can still replace
            ' it, including with Nothing.
            Data = New List(Of T)
        End Sub

        Public Property Data As List(Of T)
    End Class

    Public Class OneS
        Public Class OneSMessageBase
            Inherits MessageBase

            ''' <summary>
            ''' All three version strings start empty rather than null, matching how the base treats
            ''' msgType.
            ''' </summary>
            Public Sub New()
                Configuration = ""
                ConfigurationVersion = ""
                ModuleVersion = ""
            End Sub

            Public Property Configuration As String
            Public Property ConfigurationVersion As String
            Public Property ModuleVersion As String

        End Class

        ''' <summary>
        ''' BillObject does not inherit MessageBase, so it has no msgType. ID, Date and the nullable
        ''' AgreementDate keep their type defaults until set, and the string fields start as
        ''' Nothing.
        ''' </summary>
        Public Class BillObject
            Public Property ContragentINN As String
            Public Property ContragentKPP As String
            Public Property ContragentName As String
            Public Property ContragentID As Guid
            Public Property CompanyINN As String
            Public Property AgreementID As String
            Public Property AgreementName As String
            Public Property AgreementNumber As String
            Public Property AgreementDate As Date?
            ''' <summary>
            ''' The auto-property initializer creates the list for each new BillObject, so Service
            ''' starts empty, not null.
            ''' </summary>
            Public Property Service As New List(Of ServiceRow)

            Public Property ID As Guid
            Public Property [Date] As Date
            Public Property Number As String

            ''' <summary>
            ''' Price and Count are Decimal. No total or rounding is computed here, so any
            ''' arithmetic on a row is left to the code that uses it.
            ''' </summary>
            Public Class ServiceRow
                Public Property ID As Guid
                Public Property Price As Decimal
                Public Property Count As Decimal
                Public Property Name As String
                Public Property FullName As String
                Public Property Code As String
            End Class
        End Class

        ''' <summary>
        ''' Start and End are independent properties, and nothing here enforces that Start precedes
        ''' End.
        ''' </summary>
        Public Class DTListRequest
            Inherits OneSMessageBase

            Public Property Start As DateTime
            Public Property [End] As DateTime

        End Class

        ''' <summary>
        ''' Adds no members, so it carries only msgType and the three version strings from
        ''' OneSMessageBase.
        ''' </summary>
        Public Class DTCreateScript
            Inherits OneSMessageBase

        End Class
    End Class

    Public Class AltaSVH

        ''' <summary>
        ''' Adds nothing to MessageBase. The record classes that follow inherit neither this class
        ''' nor MessageBase.
        ''' </summary>
        Public Class AltaSVHMessageBase
            Inherits MessageBase

        End Class

        ''' <summary>
        ''' Обмен клиент-сервер: Контрагент.
        ''' Обмен сервер-клиент: Подтверждение загрузки и ID синхронизации.
        ''' </summary>
        Public Class AltaContact
            Public Property WELLATRA_ID As Guid
            Public Property contact As Integer
            ''' <summary>
            ''' type, country and address1 start with fixed preset values, while the other strings
            ''' start empty. A contact built without assignments therefore still has non-null text
            ''' fields.
            ''' </summary>
            Public Property type As Integer = 1
            Public Property inn As String = ""
            Public Property name As String = ""
            Public Property notes As String = ""
            Public Property email As String = ""
            Public Property country As String = "643"
            Public Property address1 As String = "РОССИЯ"
            Public Property man As String = ""
            Public Property ndog As String = ""

        End Class

        ''' <summary>
        ''' Обмен клиент-сервер: Пропуск + пратии.
        ''' Обмен сервер-клиент: Подтверждение загрузки и ID синхронизации.
        ''' </summary>
        Public Class ALtaPass
            Public Property WELLATRA_ID As Guid
            Public Property WELLATRA_ReciverINN As String
            Public Property id As String
            Public Property nid As Integer
            Public Property dateen As DateTime
            Public Property timeen As String
            Public Property truck As String
            Public Property trailer As String
            Public Property ncar As String
            Public Property ntir As String
            Public Property dtir As Date?
            Public Property goods As String
            Public Property new1 As String
            Public Property drv_man As String
            Public Property contact As Integer
            Public Property rec As String
            Public Property aim As String
            Public Property area_id As String
            Public Property pplace As String
            ''' <summary>
            ''' area_id_n has no storage of its own: it reads and writes area_id. Both names expose
            ''' one value, so setting either changes both, and whichever setter runs last decides
            ''' it.
            ''' </summary>
            Public Property area_id_n As String
                Get
                    Return area_id
                End Get
                Set(value As String)
                    area_id = value
                End Set
            End Property
            ''' <summary>
            ''' pplace_n works the same way, aliasing pplace through its getter and setter.
            ''' </summary>
            Public Property pplace_n As String
                Get
                    Return pplace
                End Get
                Set(value As String)
                    pplace = value
                End Set
            End Property
            Public Property f_tent As String
            Public Property f_plomb As String
            Public Property f_radio As String
            ''' <summary>
            ''' posted defaults to True, and postdate takes the local time when the instance is
            ''' created, not when the pass is sent.
            ''' </summary>
            Public Property posted As Boolean = True
            Public Property postdate As DateTime = Now()

            Public Property WELLATRA_Partion As New List(Of Partion)

            ''' <summary>
            ''' This Partion is distinct from the classes of the same name inside
            ''' AltaPassRegistration and ALtaPassOut, so code outside must qualify it with its
            ''' containing class.
            ''' </summary>
            Public Class Partion
                Public Property WELLATRA_ReciverINN As String
                Public Property main_id As String
                Public Property sub_id As String
                Public Property sub_tp As String
                Public Property sub_date As String
                Public Property trec As Integer
                Public Property tname As String

            End Class

        End Class

        ''' <summary>
        ''' Unlike the contact and pass records, nothing here has an initializer. Strings start as
        ''' Nothing and numbers start at zero, except the list properties.
        ''' </summary>
        Public Class AltaPassRegistration
            Public Property WELLATRA_ReciverINN As String
            Public Property WELLATRA_id As Guid
            Public Property id As String
            Public Property propusk As String
            Public Property pnid As Integer
            Public Property [date] As DateTime
            Public Property uved_time As String
            Public Property uved_type As String
            Public Property nlic As String
            Public Property truck As String
            Public Property trailer As String
            Public Property ncar As String
            Public Property car_type As String
            Public Property tcmr_tp As String
            Public Property tcmr As String
            Public Property tcmr_date As Date?
            Public Property new1 As String
            Public Property drv_man As String
            Public Property drv_man_post As String
            Public Property contact As Integer
            Public Property rec As String
            Public Property iarea_id As String
            Public Property iplace As String

            ''' <summary>
            ''' Starts empty, and each partion carries its own goods in WELLATRA_Goods.
            ''' </summary>
            Public Property WELLATRA_Partion As New List(Of Partion)

            ''' <summary>
            ''' Each partion repeats summary fields such as tnved, goods, price, packs and weight
            ''' alongside its own WELLATRA_Goods list. Nothing here keeps the two consistent.
            ''' </summary>
            Public Class Partion
                Public Property WELLATRA_ReciverINN As String
                Public Property WELLATRA_Goods As New List(Of Good)

                Public Property main_id As String
                Public Property sub_id As String
                Public Property sub_tp As String
                Public Property receiver As Integer
                Public Property rname As String
                Public Property cmr_tp As String
                Public Property cmr As String
                Public Property cmr_date As Date?
                Public Property key_id As String
                Public Property ids As String
                Public Property guid_sub As Guid

                Public Property tnved As String
                Public Property goods As String

                Public Property price As Decimal
                Public Property curr As String
                Public Property packs As Integer
                Public Property weight As Decimal
                Public Property price_f As Decimal
                Public Property packs_f As Integer
                Public Property weight_f As Decimal

            End Class

            ''' <summary>
            ''' Good is declared beside Partion, not inside it, yet it is used only through
            ''' Partion.WELLATRA_Goods. It shares the names main_id, key_id and ids with Partion,
            ''' but nothing here links those values.
            ''' </summary>
            Public Class Good
                Public Property main_id As String
                Public Property key_id As String
                Public Property ids As String

                ''' <summary>
                ''' type_doc is preset to a fixed string, so each new Good carries it unless a
                ''' caller overwrites it.
                ''' </summary>
                Public Property type_doc As String = "ИНВ"
                Public Property nltir As Integer
                Public Property invtnved As String
                Public Property igoods As String
                Public Property invprice As Decimal
                Public Property invcurr As String
                Public Property invpacks As Integer
                Public Property invweight As Decimal
            End Class

        End Class

        ''' <summary>
        ''' Обмен клиент-сервер: Пропуск.
        ''' Обмен сервер-клиент: Подтверждение загрузки и ID синхронизации.
        ''' </summary>
        Public Class ALtaPassOut
            ''' <summary>
            ''' Mirrors ALtaPass for the exit side, with dateex and timeex in place of the entry
            ''' fields. id_ent is an extra string field with no link to any entry record here.
            ''' </summary>
            Public Property WELLATRA_ID As Guid
            Public Property WELLATRA_ReciverINN As String
            Public Property id As String
            Public Property id_ent As String
            Public Property nid As Integer
            Public Property dateex As DateTime
            Public Property timeex As String
            Public Property truck As String
            Public Property trailer As String
            Public Property ncar As String
            Public Property ndoc As String
            ''' <summary>
            ''' Same defaults as ALtaPass: posted is True, and postdate is the local time of
            ''' construction.
            ''' </summary>
            Public Property posted As Boolean = True
            Public Property postdate As DateTime = Now()

            Public Property WELLATRA_Partion As New List(Of Partion)

            ''' <summary>
            ''' A reduced partion with only identifiers and ndoc. Its ndoc is separate from the
            ''' record-level ndoc, so the two can differ.
            ''' </summary>
            Public Class Partion
                Public Property WELLATRA_ReciverINN As String
                Public Property main_id As String
                Public Property sub_id As String
                Public Property ids As String
                Public Property ndoc As String

            End Class

        End Class

    End Class

End Class
End Namespace
