Imports WELLATRA.Client.SL.Alta
Imports System.Xml.Serialization
Imports System.Collections.Concurrent
Imports System.ComponentModel.DataAnnotations
Imports System.Data.SqlClient
Imports WELLATRA.Client.SL.Data.Config
Imports WELLATRA.Client.SL.Services.ExchangeTypes.Tools.Operations
Imports WELLATRA.Client.SL.Services.ExchangeTypes.ExchangeMessages.AltaSVH
Imports WELLATRA.Client.SL.wellaTraWebService
Imports System.ServiceModel
Imports System.ServiceModel.Description
Imports System.Xml
Imports System.Xml.Xsl

Namespace Alta
Partial Public Class AltaSQLConnection
    Partial Public Class Temp
    End Class

    Public Class EdDocsXMLResponce
        ''' <summary>Парсинг документа с ответами из ГТД</summary>

        Public Property msg As XmlDocument = New XmlDocument
        Public Property docGuid As String = ""                  'GUID  |1
        Public Property RecordModifyDateTimeString As String = "" 'Дата+Время |2
        ''' <summary>
        ''' Nothing on a DateTime gives DateTime.MinValue, not a null, so "not set" has to be
        ''' checked against MinValue.
        ''' </summary>
        Public Property RecordModifyDateTime As DateTime = Nothing 'Дата+Время |2
        Public Property InOutDateTime As String = "" '        | Дата передачи для формы 3
        Public Property PreparationDateTime As String = "" '  |-  -Для пассажиров  - если нужно отметить дату и время фактического пересечения границы..
        Public Property Result As String = "" '               |7 - Результат
        Public Property MessageType As String = ""             ' |9 тип ответного сообщения
        ''' <summary>
        ''' A fresh instance is created by default, so its fields can be read without a null check
        ''' unless something assigns Nothing.
        ''' </summary>
        Public Property UserIdentify As UserIdentifyType = New UserIdentifyType '|10
        Public Property Sender As String = "GTD" 'Отправитель документа      '|11
        Public Property RegNumber As String = "" 'Рег номер формы 3    '        |-
        ''' <summary>
        ''' Each read re-parses InOutDateTime with the current culture. The default empty string
        ''' throws FormatException, and Nothing throws ArgumentNullException, so set InOutDateTime
        ''' before reading this.
        ''' </summary>
        Public ReadOnly Property InOutDate As DateTime 'Дата-время
            Get

                Return DateTime.Parse(InOutDateTime)
            End Get
        End Property

        Public Property IsOneTimeRequest As Boolean = False

        Public Class UserIdentifyType
            Public Property Nick As String = "" 'TAKI_PASS                 '|| 1 Номер пассажира
            Public Property IP As String = "" 'IP_Address               ' | 2 IP - адрес рабочей станции(если известен)
            Public Property Host As String = "" ' Host_Name                  '|   3 Наименование хоста рабочей станции(если известно)
            Public Property NameDS As String = "" 'NAME_DS   '  | 4 Наименование ДП/ЛВП
        End Class


    End Class
End Class
End Namespace
