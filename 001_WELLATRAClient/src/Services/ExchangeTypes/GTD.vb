' Turns a customs declaration XML into a Body object, with one GTDPartialItem per declared goods
' item, each holding its goods lines, taxes and presented documents. The public entry is
' Convert.Alta.XMLToObject, which takes either an XmlDocument or raw XML text. It reads the header
' fields first, then the four participants, and then walks the goods items in document order. For
' each item it matches the release decision by item number and spreads the item's total customs
' and invoice cost over its goods lines by quantity. Pallet weight is pulled out of free text by
' GetCargoPoddonWeightFromXML.
Imports System.Text.RegularExpressions
Imports System.Xml
Imports WELLATRA.Client.CryptoLibrary.SimplyCryptAES

Namespace Services.ExchangeTypes
    Friend Class GTD

        ''' <summary>
        ''' Shared arrays, so every caller reads and writes the same instance; changing an element
        ''' here changes it for all users of GTD.
        ''' </summary>
        Friend Shared CMRCodeType() As String = New String() {"02015", "02011", "02012", "02013", "02016", "02017"}
        Friend Shared CMRSeaTransportType() As String = New String() {"02011", "02012"}

        ''' <summary>
        ''' Declaration header plus its goods items; XMLToObject in Convert.Alta fills every field,
        ''' replacing most of the defaults below.
        ''' </summary>
        Public Class Body
            Public Number As String = "" '№ ДТ
            Public Declarant As Libs.Participator = Nothing
            Public Finantial As Libs.Participator = Nothing
            Public Consignor As Libs.Participator = Nothing
            Public Consignee As Libs.Participator = Nothing
            Public CustCostCurrencyCode As String = "" 'Валюта контрактной стоимости
            Public WarehouseLicence As String = "" 'Разрешитего обькта/свидетельства выдоваемых ЛИЦЕНЗИОННЫМ отделом
            Public ContractCurrency As String = ""
            Public ContractCurrencyRate As Double = 0
            Public DeliveryTermsStringCode As String = "" 'Условия поставки
            Public DeliveryPlace As String = "" 'Место поставки
            Public DeliveryTransferPlace As String = "" 'Место передачи
            Public GoodsPartial As List(Of GTDPartialItem) = New List(Of GTDPartialItem)

            ''' <summary>
            ''' Each new Body gets its own value from CreateRandomPassword when it is constructed,
            ''' not when it is parsed.
            ''' </summary>
            Public hash As String = CreateRandomPassword(25, "", "!@$?_-")
            ''' <summary>
            ''' Defaults to "ИМ" only for a Body built by hand; XMLToObject overwrites it with the
            ''' document value or an empty string.
            ''' </summary>
            Public CustomsProcedure As String = "ИМ"
            Public ReleaseDate As DateTime = Nothing
            ''' <summary>
            ''' 99 is the value kept when no decision code is present, and ReleseDescription maps it
            ''' to the refused or annulled text.
            ''' </summary>
            Public ReleaseCode As Integer = 99
            Public CustomCode As String = ""

            ''' <summary>
            ''' Maps ReleaseCode by range. Codes up to 10 give an empty string, 11 to 39 give the
            ''' restricted-release text, and anything else gives the refused or annulled text. For
            ''' example, 25 gives the restricted text and the default 99 gives the refused text.
            ''' </summary>
            Public ReadOnly Property ReleseDescription As String
                Get
                    Select Case Me.ReleaseCode
                        Case Is <= 10
                            Return ""
                        Case 11 To 39
                            Return "Выпуск с ограничениями"
                        Case Else
                            Return "Выпуск отказан или анулирован"
                    End Select
                End Get
            End Property
        End Class

        ''' <summary>
        ''' One declared goods item. Number is its position number in the declaration, and it is
        ''' also the key used to find its per-item release decision.
        ''' </summary>
        Public Class GTDPartialItem
            Public Number As Integer = 0
            Public Taxes As List(Of TaxItem) = New List(Of TaxItem)
            Public Goods As List(Of GoodItem) = New List(Of GoodItem)
            Public Docs As List(Of DocItem) = New List(Of DocItem)

            Public Property GrossWeight As Decimal = 0
            Public Property PakageQuantity As Decimal = 0
            Public Property PalletQuantity As Decimal = 0
            Public Property PalletWeight As Decimal = 0
            Public Property CustomStatus As String = ""
            ''' <summary>
            ''' Left at 99 with an empty CustomStatus when no matching per-item resolution is found
            ''' in the XML.
            ''' </summary>
            Public Property CustomStatusCode As Integer = 99
            Public Property TNVED As String = ""

        End Class

        Public Class TaxItem
            Public Code As String 'Вид платежа
            Public Amount As Decimal 'Сумма платежа в валюте
            Public Rate As Decimal 'Ставка таможенной пошлины процентах
            Public Currency As String
            Public PaymentCode As String
        End Class

        Public Class DocItem
            Public DocNumber As String 'N документа
            Public DocDate As DateTime 'Дата документа
            Public Type As String 'Код вида предоставляемого документа
        End Class

        ''' <summary>
        ''' One goods line inside an item. CustomCost and InvoiceCost are this line's share of the
        ''' item totals, not unit prices.
        ''' </summary>
        Public Class GoodItem
            Public Property Article As String = "" 'Номер товарной позиции
            Public Property CustomCost As Decimal = 0.00 'Таможенная стоимость в рублях
            Public Property InvoiceCost As Decimal = 0.00 'Цена товара в валюте инвойса 
            Public Property Quantity As Decimal = 0 'Количество позиций в счете фактуре или количество товара в кг
            Public Property Name As String = "" 'название товара
            Public Property CountryCode As String = ""
            Public Property MeasureUnitQualifierCode As String = ""
        End Class

        Public Class Convert

            Public Class Alta
                ''' <summary>
                ''' Builds a Body from a parsed declaration. Header fields are read first, then the
                ''' participants, then each goods item with its goods lines, cost split, taxes and
                ''' documents. Absent values fall back to the defaults passed to GetXMLNodeValue.
                ''' Trace text from pallet parsing is passed through debug.
                ''' </summary>
                Public Shared Function XMLToObject(ByVal fileXML As XmlDocument, Optional ByRef debug As String = "") As Body
                    Dim result As New Body

                    ' "-" is a sentinel for a missing customs code. It selects the numbering
                    ' branch below, and it also ends up in CustomCode.
                    Dim CustomsCode As String = fileXML.GetXMLNodeValue("ens://GTDID/CustomsCode", "-", False, Nothing)
                    If CustomsCode <> "-" Then
                        ' Number is built as customs code, registration date formatted ddMMyy and
                        ' declaration number, joined with "/". When the registration date is
                        ' absent, the current date is used instead.
                        result.Number = CustomsCode & "/" & fileXML.GetXMLNodeValue(Of Date)("ens://GTDID/RegistrationDate", Now, False, Nothing).ToString("ddMMyy") & "/" & (fileXML.GetXMLNodeValue("ens://GTDID/GTDNumber", "", False, Nothing))
                    Else
                        ' Otherwise, the top-level XML comments are read as key=value pairs. A
                        ' comment without "=" gets an empty value. With several "=", only the text
                        ' between the first and second one is kept.
                        Dim commts As IEnumerable(Of String()) = fileXML.SelectNodes("comment()").Cast(Of Object).Select(Function(a) DirectCast(a, XmlComment)).Select(Function(a) (a.Value.Split("="c)))
                        ' ToDictionary raises an exception if two comments carry the same key.
                        Dim paramsList = commts.ToDictionary(Function(m) m(0), Function(n) If(n.Count > 1, n(1), ""))

                        ' A comment such as "ND=abc" makes Number "abc". Without an ND key, Number
                        ' stays empty.
                        If paramsList.ContainsKey("ND") Then
                            result.Number = paramsList("ND")
                        End If
                    End If

                    result.WarehouseLicence = fileXML.GetXMLNodeValue("ens://GoodsLocationWarehouse/PrDocumentNumber", "", False, Nothing)
                    result.ContractCurrency = fileXML.GetXMLNodeValue("ens://ESADout_CUMainContractTerms/ContractCurrencyCode", "", False, Nothing)
                    ' Read as Decimal and converted to Double, with 0 when the rate is absent.
                    result.ContractCurrencyRate = System.Convert.ToDouble(fileXML.GetXMLNodeValue(Of Decimal)("ens://ESADout_CUMainContractTerms/ContractCurrencyRate", 0, False, Nothing))
                    result.DeliveryPlace = fileXML.GetXMLNodeValue("ens://ESADout_CUMainContractTerms/CUESADDeliveryTerms/DeliveryPlace", "", False, Nothing)
                    result.DeliveryTermsStringCode = fileXML.GetXMLNodeValue("ens://ESADout_CUMainContractTerms/CUESADDeliveryTerms/DeliveryTermsStringCode", "", False, Nothing)
                    result.DeliveryTransferPlace = fileXML.GetXMLNodeValue("ens://ESADout_CUMainContractTerms/CUESADDeliveryTerms/TransferPlace", "", False, Nothing)
                    result.CustCostCurrencyCode = fileXML.GetXMLNodeValue("ens://ESADout_CUGoodsShipment/CustCostCurrencyCode", "RUB", False, Nothing)
                    result.CustomsProcedure = fileXML.GetXMLNodeValue("ens://CustomsProcedure", "", False, Nothing)
                    ' Takes the date part of DateInf and the time part of TimeInf, joins them as
                    ' yyyy-MM-ddTHH:mm:ss and parses the result with CDate.
                    result.ReleaseDate = CDate(fileXML.GetXMLNodeValue(Of DateTime)("ens://GTDOutResolution/DateInf", Nothing, False, Nothing).ToString("yyyy-MM-dd") & "T" & fileXML.GetXMLNodeValue(Of DateTime)("ens://GTDOutResolution/TimeInf", Nothing, False, Nothing).ToString("HH:mm:ss"))
                    ' When the customs code was absent, this stores the "-" sentinel, not an empty
                    ' string.
                    result.CustomCode = CustomsCode.Trim
                    result.ReleaseCode = fileXML.GetXMLNodeValue(Of Integer)("ens://GTDOutResolution/DecisionCode", 99, False, Nothing)
                    ' Each participant is parsed by Libs.Participator from its own subtree.
                    result.Consignee = Libs.Participator.XMLToObject(CType(fileXML.SelectSingleNodeExtra("ens://ESADout_CUConsignee", ""), XmlElement))
                    result.Consignor = Libs.Participator.XMLToObject(CType(fileXML.SelectSingleNodeExtra("ens://ESADout_CUConsignor", ""), XmlElement))
                    result.Finantial = Libs.Participator.XMLToObject(CType(fileXML.SelectSingleNodeExtra("ens://ESADout_CUFinancialAdjustingResponsiblePerson", ""), XmlElement))
                    result.Declarant = Libs.Participator.XMLToObject(CType(fileXML.SelectSingleNodeExtra("ens://ESADout_CUDeclarant", ""), XmlElement))
                    ' AsOrdered keeps document order, so GoodsPartial lists items in the order
                    ' they appear in the file.
                    For Each goodXML As XmlNode In fileXML.SelectNodesExtra("ens://ESADout_CUGoods").AsParallel.AsOrdered

                        Dim goodsPartial As New List(Of GoodItem)
                        Dim goodQuantity As Decimal = 0

                        Dim partialCustomsCost As Decimal = 0.00
                        Dim partialInvoiceCost As Decimal = 0.00

                        ' Item totals. Below they are split across the goods lines and then
                        ' consumed as running remainders.
                        Dim partialCustomsCostAll = goodXML.GetXMLNodeValue(Of Decimal)("ens:./CustomsCost", 0.00, False, Nothing)
                        Dim partialInvoiceCostAll = goodXML.GetXMLNodeValue(Of Decimal)("ens:./InvoicedCost", 0.00, False, Nothing)

                        Dim OGDtovar As New GTDPartialItem
                        ' The item is added before it is filled, and the later assignments change
                        ' this same referenced object.
                        result.GoodsPartial.Add(OGDtovar)

                        OGDtovar.Number = goodXML.GetXMLNodeValue(Of Integer)("ens:./GoodsNumeric", 0, False, Nothing)
                        ' A PakagePartQuantity of 1 forces the package count to 0. That lets the
                        ' pallet count replace it a few steps later.
                        OGDtovar.PakageQuantity = If(goodXML.GetXMLNodeValue(Of Decimal)("ens:.//PakagePartQuantity", 0, False, Nothing) = 1, 0, goodXML.GetXMLNodeValue(Of Decimal)("ens:.//PakageQuantity", 0, False, Nothing))
                        OGDtovar.GrossWeight = goodXML.GetXMLNodeValue(Of Decimal)("ens:./GrossWeightQuantity", 0, False, Nothing)
                        OGDtovar.PalletQuantity = goodXML.GetXMLNodeValue(Of Decimal)("ens:.//PalleteInformation/PalleteQuantity", 0, False, Nothing)
                        ' Must follow the GrossWeight assignment, because the pallet weight is the
                        ' parsed weight minus that gross weight.
                        OGDtovar.PalletWeight = GetCargoPoddonWeightFromXML(goodXML.GetXMLNodeValue(Of String)("ens:.//PalleteInformation/PalleteDescription", "", False, Nothing), OGDtovar.GrossWeight, debug)
                        OGDtovar.TNVED = goodXML.GetXMLNodeValue(Of String)("ens:./GoodsTNVEDCode", "", False, Nothing)
                        ' Falls back to the pallet count when no package count was taken.
                        OGDtovar.PakageQuantity = If(OGDtovar.PakageQuantity = 0, OGDtovar.PalletQuantity, OGDtovar.PakageQuantity)

                        ' The filter picks the resolution whose nested GoodsNumeric text equals
                        ' this item's number, so decisions are matched by number and not by
                        ' position.
                        Dim OGDtovarXML = goodXML.SelectSingleNodeExtra("ens://GTDOutGoodsResolution", String.Format("[.//*[local-name()='GoodsNumeric' and text()='{0}' ]]", OGDtovar.Number))

                        If OGDtovarXML IsNot Nothing Then
                            OGDtovar.CustomStatusCode = OGDtovarXML.GetXMLNodeValue(Of Integer)("ens:.//DecisionCode", 99, False, Nothing)
                            OGDtovar.CustomStatus = OGDtovarXML.GetXMLNodeValue(Of String)("ens:.//ResolutionDescription", "", False, Nothing)
                        End If

                        ' The origin country is read once per item and copied to every goods line
                        ' of that item.
                        Dim goodGroupOriginCountry = goodXML.GetXMLNodeValue("ens:./OriginCountryCode", "", False, Nothing)
                        For Each goodGroupInfo As XmlNode In goodXML.SelectNodesExtra("ens:./GoodsGroupDescription")
                            For Each goodGroupInfoAll As XmlNode In goodGroupInfo.SelectNodesExtra("ens:./GoodsGroupInformation")

                                Dim good = New GoodItem

                                good.Name = goodGroupInfo.GetXMLNodeValue("ens:./GoodsDescription", "", False, Nothing)
                                ' Names shorter than two characters are replaced by the item-level
                                ' description.
                                If good.Name.Count() < 2 Then good.Name = goodXML.GetXMLNodeValue("ens:./GoodsDescription", "", False, Nothing)
                                ' A missing quantity counts as 1, so the line still takes a share
                                ' of the cost.
                                good.Quantity = goodGroupInfoAll.GetXMLNodeValue(Of Decimal)("ens:./GoodsGroupQuantity/GoodsQuantity", 1, False, Nothing)
                                good.MeasureUnitQualifierCode = goodGroupInfoAll.GetXMLNodeValue("ens:./GoodsGroupQuantity/MeasureUnitQualifierCode", "", False, Nothing)
                                good.CountryCode = goodGroupOriginCountry

                                OGDtovar.Goods.Add(good)
                                ' goodsPartial holds the same objects as OGDtovar.Goods, so the
                                ' costs set below also appear on the item's goods.
                                goodsPartial.Add(good)
                                goodQuantity += good.Quantity
                            Next
                        Next

                        ' This is the unit share rounded to cents, and a zero total quantity
                        ' divides by 1. For example, a total of 100.00 over three lines of
                        ' quantity 1 gives 33.33.
                        partialCustomsCost = Math.Round(partialCustomsCostAll / If(goodQuantity = 0, 1, goodQuantity), 2)
                        partialInvoiceCost = Math.Round(partialInvoiceCostAll / If(goodQuantity = 0, 1, goodQuantity), 2)

                        For Each good In goodsPartial
                            ' Math.Min stops a line from taking more than what remains. With
                            ' 200.00 over three units, the unit share is 66.67, so the lines get
                            ' 66.67, 66.67 and then min(66.66, 66.67) = 66.66.
                            good.CustomCost = Math.Min(partialCustomsCostAll, partialCustomsCost * good.Quantity)
                            good.InvoiceCost = Math.Min(partialInvoiceCostAll, partialInvoiceCost * good.Quantity)

                            ' The totals shrink into remainders, so after the loop they hold only
                            ' the rounding residue.
                            partialCustomsCostAll -= good.CustomCost
                            partialInvoiceCostAll -= good.InvoiceCost
                        Next

                        ' The residue goes to the last line, so the lines sum exactly to the item
                        ' total. In the 100.00 example, 0.01 is left and the third line becomes
                        ' 33.34. An item with no goods lines keeps no cost at all.
                        Dim normalizeGoodItem = goodsPartial.LastOrDefault
                        If normalizeGoodItem IsNot Nothing Then
                            normalizeGoodItem.CustomCost += partialCustomsCostAll
                            normalizeGoodItem.InvoiceCost += partialInvoiceCostAll
                        End If

                        ' Each payment calculation under the item becomes one TaxItem, with empty
                        ' or zero values for absent fields.
                        For Each gtdTaxXML As XmlNode In goodXML.SelectNodesExtra("ens:./ESADout_CUCustomsPaymentCalculation")
                            Dim gtdTax = New TaxItem

                            gtdTax.Code = gtdTaxXML.GetXMLNodeValue(Of String)("ens:./PaymentModeCode", "", False, Nothing)
                            gtdTax.Amount = gtdTaxXML.GetXMLNodeValue(Of Decimal)("ens:./PaymentAmount", 0, False, Nothing)
                            gtdTax.Rate = gtdTaxXML.GetXMLNodeValue(Of Decimal)("ens:./Rate", 0, False, Nothing)
                            gtdTax.Currency = gtdTaxXML.GetXMLNodeValue(Of String)("ens:./PaymentCurrencyCode", "", False, Nothing)
                            gtdTax.PaymentCode = gtdTaxXML.GetXMLNodeValue(Of String)("ens:./PaymentCode", "", False, Nothing)
                            OGDtovar.Taxes.Add(gtdTax)
                        Next

                        For Each gtdDoc As XmlNode In goodXML.SelectNodesExtra("ens:./ESADout_CUPresentedDocument")
                            Dim padeliveryDocument = New DocItem

                            padeliveryDocument.DocNumber = gtdDoc.GetXMLNodeValue(Of String)("ens:./PrDocumentNumber", "", False, Nothing)
                            ' A missing date leaves DocDate at DateTime's default value.
                            padeliveryDocument.DocDate = gtdDoc.GetXMLNodeValue(Of Date)("ens:./PrDocumentDate", Nothing, False, Nothing)
                            padeliveryDocument.Type = gtdDoc.GetXMLNodeValue(Of String)("ens:./PresentedDocumentModeCode", "", False, Nothing)
                            OGDtovar.Docs.Add(padeliveryDocument)
                        Next
                    Next


                    Return result
                End Function

                ''' <summary>
                ''' Parses raw XML text and hands the document to the XmlDocument overload.
                ''' Malformed text makes InnerXml throw before any field is read.
                ''' </summary>
                Public Shared Function XMLToObject(ByVal XMLstring As String, Optional ByRef debug As String = "") As Body
                    Dim fileXML As New XmlDocument
                    ' With no resolver, external DTDs or entities referenced in the text are not
                    ' fetched while the text is parsed.
                    fileXML.XmlResolver = Nothing
                    fileXML.InnerXml = XMLstring
                    Return XMLToObject(fileXML, debug)
                End Function

                ''' <summary>
                ''' Pulls a weight number out of a pallet description and returns it minus the
                ''' item's gross weight. The text is lowercased first, and two patterns are tried in
                ''' turn. For example, "вес с поддоном 520.5" with a gross weight of 500 returns
                ''' 20.5. When the text is blank or nothing parses, the result is 0.
                ''' </summary>
                Private Shared Function GetCargoPoddonWeightFromXML(ByVal _xmlPlaceDescription As String, Optional ByVal _cargoWeigt As Decimal = 0, Optional ByRef debug As String = "") As Decimal
                    If Not String.IsNullOrWhiteSpace(_xmlPlaceDescription) Then
                        Dim cul = Globalization.CultureInfo.CurrentCulture
                        debug.AddTextLine("separator " & cul.NumberFormat.NumberDecimalSeparator, False)
                        debug.AddTextLine("Информация р поддоне " & _xmlPlaceDescription, False)


                        debug.AddTextLine("Регекс (?:(?:вес)*(?:\D)*(?: с )(?:\D)*(?:поддон)(?:\D)*(?:вес)*(?:\W)*)((?:\d)*\.*(?:\d)*)", False)
                        ' The first pattern needs " с " before "поддон" and captures the digits
                        ' that follow as group 1.
                        Dim f As Match = Regex.Match(_xmlPlaceDescription.ToLower, "(?:(?:вес)*(?:\D)*(?: с )(?:\D)*(?:поддон)(?:\D)*(?:вес)*(?:\W)*)((?:\d)*\.*(?:\d)*)", RegexOptions.Compiled)

                        If f.Success Then
                            ' Group 0 is the whole match and usually fails to parse because it
                            ' contains letters. In that case group 1, the captured number, is the
                            ' one returned.
                            For Each fp In f.Groups
                                Dim poddonTemp As Decimal = 0.0
                                ' Dots and commas are both replaced with the current culture's
                                ' decimal separator, so "520.5" and "520,5" parse alike under any
                                ' culture.
                                Dim value = Regex.Replace(fp.Value.ToString(), "(\.|\,)", cul.NumberFormat.NumberDecimalSeparator)
                                debug.AddTextLine(" value " & value, False)
                                If Decimal.TryParse(value, poddonTemp) Then
                                    debug.AddTextLine(" ok ", False)
                                    ' Returns on the first group that parses, and the second
                                    ' pattern is then skipped.
                                    Return poddonTemp - _cargoWeigt
                                End If
                            Next

                        Else
                            debug.AddTextLine("Not founded", False)
                        End If

                        debug.AddTextLine("regex 2", False)
                        ' The fallback pattern drops the " с " requirement and takes the first
                        ' number after "поддон".
                        Dim f2 As Match = Regex.Match(_xmlPlaceDescription.ToLower, "(?:вес)*(?:поддон(?:\D)*(?:вес)*)(?:\D)*((?:\d)*\.*(?:\d)*)", RegexOptions.Compiled)
                        If f2.Success Then
                            For Each fp In f2.Groups
                                Dim poddonTemp As Decimal = 0.0
                                Dim value = Regex.Replace(fp.Value.ToString(), "(\.|\,)", cul.NumberFormat.NumberDecimalSeparator)
                                debug.AddTextLine(" value " & value, False)
                                If Decimal.TryParse(value, poddonTemp) Then
                                    debug.AddTextLine(" ok ", False)
                                    Return poddonTemp - _cargoWeigt
                                End If
                            Next
                        Else
                            debug.AddTextLine("Not founde-2d", False)
                        End If


                    End If

                    ' Reached for blank text, no match, or matches whose groups hold no parsable
                    ' number, such as an empty capture.
                    Return 0.00

                End Function
            End Class

        End Class
    End Class


End Namespace
