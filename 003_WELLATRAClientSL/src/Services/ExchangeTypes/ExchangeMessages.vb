' Plain data classes for messages exchanged with two outside systems: a string message type, list
' wrappers, and nested request, bill, contact and pass records. The classes only hold values; the
' only logic is the property initialisers and two aliasing properties on ALtaPass. Every nested
' list property starts as a new empty list, so callers can add rows without creating the list
' first. Each object of the pass types takes its own posting time when it is created.
Namespace Services.ExchangeTypes
    Public Class ExchangeMessages
        ''' <summary>
        ''' Root of every message type here; the type tag starts as an empty string, not Nothing.
        ''' </summary>
        Class MessageBase
            Public Property msgType As String = ""
        End Class

        ''' <summary>
        ''' The name without a type parameter is shorthand for the string form of the generic class
        ''' below; VB tells the two apart by their arity.
        ''' </summary>
        Public Class MessageBaseListData
            Inherits MessageBaseListData(Of String)

        End Class

        Class MessageBaseListData(Of T)
            Inherits MessageBase
            ''' <summary>
            ''' Starts as an empty list, so a new message serialises Data as empty rather than null.
            ''' The same holds for Service, WELLATRA_Partion and WELLATRA_Goods.
            ''' </summary>
            Public Property Data As New List(Of T)
        End Class
        Public Class OneS
            ''' <summary>
            ''' Adds three string fields to the message type tag, each starting as an empty string,
            ''' for every request sent to the OneS side.
            ''' </summary>
            Public Class OneSMessageBase
                Inherits MessageBase
                Public Property Configuration As String = ""
                Public Property ConfigurationVersion As String = ""
                Public Property ModuleVersion As String = ""
            End Class

            ''' <summary>
            ''' Most fields start at the type defaults: Guid.Empty for ContragentID and ID, and
            ''' DateTime.MinValue for Date. AgreementDate is the only nullable date here, so a
            ''' missing agreement date stays Nothing rather than becoming MinValue.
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
                Public Property AgreementDate As DateTime?
                Public Property Service As New List(Of ServiceRow)
                Public Property ID As Guid
                ''' <summary>
                ''' Date is a VB keyword, so the property name must be bracketed; callers still
                ''' write bill.Date.
                ''' </summary>
                Public Property [Date] As DateTime
                Public Property Number As String

                ''' <summary>
                ''' Price and Count are both Decimal, so fractional quantities are kept without
                ''' rounding. Nothing here combines them into a total.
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
            ''' Date is the same type as DateTime. Nothing here checks that Start comes before End.
            ''' </summary>
            Public Class DTListRequest
                Inherits OneSMessageBase

                Public Property Start As Date
                ''' <summary>
                ''' End is a VB keyword, so this name must also be bracketed.
                ''' </summary>
                Public Property [End] As Date

            End Class

            ''' <summary>
            ''' Declares no fields of its own; a request of this type carries only the message type
            ''' and the three inherited OneS strings.
            ''' </summary>
            Public Class DTCreateScript
                Inherits OneSMessageBase

            End Class
        End Class

        Class AltaSVH

            ''' <summary>
            ''' The empty constructor adds no behaviour beyond what the base class sets up, and none
            ''' of the pass or contact classes below inherit from this class.
            ''' </summary>
            Class AltaSVHMessageBase
                Inherits MessageBase
                Public Sub New()

                End Sub

            End Class

            ''' <summary>
            ''' Only type, country and address1 have non-empty defaults. A new contact counts as
            ''' type 1 until it is set, and its WELLATRA_ID is Guid.Empty.
            ''' </summary>
            Public Class AltaContact
                Public Property WELLATRA_ID As Guid
                Public Property contact As Int32
                Public Property type As Int32 = 1 '0-отправитель, 1-получ, 2-склад, 3-перевозчик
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
            ''' Three classes named Partion exist, one inside each pass type, and they have
            ''' different fields. Outside their own parent they must be named through it, for
            ''' example ALtaPass.Partion.
            ''' </summary>
            Class ALtaPass
                Public Property WELLATRA_ID As Guid
                Public Property WELLATRA_ReciverINN As String
                Public Property id As String
                Public Property nid As Int32
                ''' <summary>
                ''' The entry date and the entry time are kept apart: dateen is a Date, but timeen
                ''' is a free string that nothing here parses.
                ''' </summary>
                Public Property dateen As Date
                Public Property timeen As String
                Public Property truck As String
                Public Property trailer As String
                Public Property ncar As String
                Public Property ntir As String
                Public Property dtir As Date?
                Public Property goods As String
                Public Property new1 As String
                Public Property drv_man As String
                Public Property contact As Int32
                Public Property rec As String
                Public Property aim As String
                Public Property area_id As String
                Public Property pplace As String

                ''' <summary>
                ''' Reads and writes area_id itself, so both names always hold the same value.
                ''' Setting area_id_n to "A1" makes area_id return "A1" as well, and a serialiser
                ''' that writes every public property will output that value twice.
                ''' </summary>
                Public Property area_id_n() As String
                    Get
                        Return area_id
                    End Get
                    Set(ByVal value As String)
                        area_id = value
                    End Set
                End Property
                ''' <summary>
                ''' Aliases pplace in the same way area_id_n aliases area_id.
                ''' </summary>
                Public Property pplace_n() As String
                    Get
                        Return pplace
                    End Get
                    Set(ByVal value As String)
                        pplace = value
                    End Set
                End Property

                Public Property f_tent As String
                Public Property f_plomb As String
                Public Property f_radio As String

                ''' <summary>
                ''' Passes start as posted. Their postdate is the local clock at the moment the
                ''' object is built, because each instance runs this initialiser in its constructor.
                ''' </summary>
                Public Property posted As Boolean = True
                Public Property postdate As Date = Now()

                Public Property WELLATRA_Partion As New List(Of Partion)

                Public Class Partion
                    Public Property WELLATRA_ReciverINN As String
                    Public Property main_id As String
                    Public Property sub_id As String
                    Public Property sub_tp As String
                    Public Property sub_date As String
                    Public Property trec As Int32
                    Public Property tname As String
                End Class
            End Class

            ''' <summary>
            ''' Unlike the other pass types it has no posted or postdate fields, and its document
            ''' date is the bracketed keyword property date.
            ''' </summary>
            Class AltaPassRegistration
                Public Property WELLATRA_ReciverINN As String
                Public Property WELLATRA_id As Guid

                Public Property id As String
                Public Property propusk As String
                Public Property pnid As Int32
                Public Property [date] As Date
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
                Public Property contact As Int32
                Public Property rec As String
                Public Property iarea_id As String
                Public Property iplace As String

                Public Property WELLATRA_Partion As New List(Of Partion)

                ''' <summary>
                ''' Each partion holds its own goods list, so goods belong to a partion rather than
                ''' to the whole registration.
                ''' </summary>
                Public Class Partion
                    Public Property WELLATRA_ReciverINN As String
                    ''' <summary>
                    ''' Good is declared in the enclosing AltaPassRegistration, not in Partion; the
                    ''' bare name still resolves because VB searches the containing class.
                    ''' </summary>
                    Public Property WELLATRA_Goods As New List(Of Good)

                    Public Property main_id As String
                    Public Property sub_id As String
                    Public Property sub_tp As String
                    Public Property receiver As Int32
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
                    Public Property packs As Int32
                    Public Property weight As Decimal

                    ''' <summary>
                    ''' The _f fields are separate copies of price, packs and weight. Nothing here
                    ''' copies values between the two sets or checks that they match.
                    ''' </summary>
                    Public Property price_f As Decimal
                    Public Property packs_f As Int32
                    Public Property weight_f As Decimal
                    Public Property id_int As Integer


                End Class

                ''' <summary>
                ''' A new Good gets the document-type default shown below, and its numbers start at
                ''' zero.
                ''' </summary>
                Public Class Good
                    Public Property main_id As String
                    Public Property key_id As String
                    Public Property ids As String
                    Public Property type_doc As String = "ИНВ" 'Всегда ИНВ
                    Public Property nltir As Int32
                    Public Property invtnved As String
                    Public Property igoods As String
                    Public Property invprice As Decimal
                    Public Property invcurr As String
                    Public Property invpacks As Int32
                    Public Property invweight As Decimal
                    Public Property id_int As Integer

                End Class
            End Class

            ''' <summary>
            ''' Exit counterpart of ALtaPass. It repeats the same posted and postdate initialisers,
            ''' so a new exit pass is also posted at its construction time.
            ''' </summary>
            Class ALtaPassOut
                Public Property WELLATRA_ID As Guid
                Public Property WELLATRA_ReciverINN As String

                Public Property id As String
                ''' <summary>
                ''' Held as a plain string; nothing here links it to an ALtaPass object.
                ''' </summary>
                Public Property id_ent As String
                Public Property nid As Int32

                Public Property dateex As Date
                Public Property timeex As String
                Public Property truck As String
                Public Property trailer As String
                Public Property ncar As String
                Public Property ndoc As String

                Public Property posted As Boolean = True
                Public Property postdate As Date = Now()

                Public Property WELLATRA_Partion As New List(Of Partion)

                ''' <summary>
                ''' Carries only identifiers and a document number, with none of the goods or
                ''' receiver fields found in the registration partion.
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
