' Turns a customs declaration XML document into an object graph: a Body with header data and
' participants, and one GTDPartialItem for each declared goods position, holding its goods, taxes
' and presented documents. Convert.Alta.XMLToObject walks the document once, reading values
' through the GetXMLNodeValue and SelectNodesExtra helpers with a default for each missing node.
' It splits each position's total customs and invoice cost over that position's goods. For each
' position it calls GetCargoPoddonWeightFromXML to pull a pallet weight out of free text. A ByRef
' debug string passes through both methods and collects a trace of the weight parsing.
Imports WELLATRA.Client.SL.Libs
Imports WELLATRA.Client.SL.CryptoLibrary
Imports System.Text.RegularExpressions
Namespace Services.ExchangeTypes
Friend Class GTD

    ''' <summary>
    ''' Shared code lists that nothing in this file reads; both entries of CMRSeaTransportType also
    ''' appear here, so that list is a subset of this one.
    ''' </summary>
    Friend Shared CMRCodeType() As String = {"02015",
                                                     "02011",
                                                     "02012",
                                                     "02013",
                                                     "02016",
                                                     "02017"}

    Friend Shared CMRSeaTransportType() As String = {"02011",
                                                     "02012"}
 

    ''' <summary>
    ''' Header of one declaration as filled by Convert.Alta.XMLToObject; every GTDPartialItem hangs
    ''' off GoodsPartial.
    ''' </summary>
    Class Body
        Public Number As String = ""
        Public Declarant As Libs.Participator = Nothing
        Public Finantial As Libs.Participator = Nothing
        Public Consignor As Libs.Participator = Nothing
        Public Consignee As Libs.Participator = Nothing
        Public CustCostCurrencyCode As String = ""
        Public WarehouseLicence As String = ""
        Public ContractCurrency As String = ""
        Public ContractCurrencyRate As Double = 0
        Public DeliveryTermsStringCode As String = ""
        Public DeliveryPlace As String = ""
        Public DeliveryTransferPlace As String = ""
        Public GoodsPartial As New List(Of GTDPartialItem)
        ''' <summary>
        ''' Set to a new random value from SimplyCryptAES each time a Body is constructed;
        ''' XMLToObject never overwrites it.
        ''' </summary>
        Public hash As String = SimplyCryptAES.CreateRandomPassword(25, "", "!@$?_-")
        ''' <summary>
        ''' Only a constructor default: XMLToObject replaces it with the CustomsProcedure node, or
        ''' with "" when that node is missing.
        ''' </summary>
        Public CustomsProcedure As String = "ИМ"
        Public ReleaseDate As Date = Date.MinValue
        ''' <summary>
        ''' The default 99 falls into the Case Else branch of ReleseDescription, so an unparsed Body
        ''' reports the refused-or-annulled text.
        ''' </summary>
        Public ReleaseCode As Integer = 99
        Public CustomCode As String = ""
        ''' <summary>
        ''' Codes up to 10 give an empty text, 11 to 39 the restricted-release text, and any other
        ''' value the refused-or-annulled text.
        ''' </summary>
        Public ReadOnly Property ReleseDescription() As String
            Get
                Select Case ReleaseCode
                    Case Is <= 10 : Return ""
                    Case 11 To 39 : Return "Выпуск с ограничениями"
                    Case Else : Return "Выпуск отказан или анулирован"
                End Select
            End Get
        End Property
    End Class

    ''' <summary>
    ''' One declared goods position; its Goods, Taxes and Docs lists come from the child nodes of
    ''' one ESADout_CUGoods element.
    ''' </summary>
    Class GTDPartialItem
        Public Number As Integer = 0
        Public Taxes As New List(Of TaxItem)
        Public Goods As New List(Of GoodItem)
        Public Docs As New List(Of DocItem)
        Public Property GrossWeight As Decimal = 0
        Public Property PakageQuantity As Decimal = 0
        Public Property PalletQuantity As Decimal = 0
        Public Property PalletWeight As Decimal = 0
        Public Property CustomStatus As String = ""
        ''' <summary>
        ''' Stays 99 when XMLToObject finds no GTDOutGoodsResolution matching this position's
        ''' Number.
        ''' </summary>
        Public Property CustomStatusCode As Integer = 99
        Public Property TNVED As String = ""
    End Class

    Class TaxItem
        Public Code As String
        Public Amount As Decimal
        Public Rate As Decimal
        Public Currency As String
        Public PaymentCode As String
    End Class

    Class DocItem
        Public DocNumber As String
        Public DocDate As Date
        Public Type As String
    End Class

    Class GoodItem
        Public Property Article As String = ""
        Public Property CustomCost As Decimal = 0
        Public Property InvoiceCost As Decimal = 0
        Public Property Quantity As Decimal = 0
        Public Property Name As String = ""
        Public Property CountryCode As String = ""
        Public Property MeasureUnitQualifierCode As String = ""
    End Class

    Class Convert
        Class Alta
            ''' <summary>
            ''' Builds a Body from a parsed document; missing nodes become the defaults passed to
            ''' GetXMLNodeValue, so absent data gives empty or zero fields rather than errors.
            ''' </summary>
            Public Shared Function XMLToObject(ByVal fileXML As Xml.XmlDocument, Optional ByRef debug As String = "") As Body
                Dim ret As New Body
                Dim NumberCustom As String = fileXML.GetXMLNodeValue("ens://GTDID/CustomsCode", "-", False, Nothing)
                ' "-" is a sentinel default that marks the CustomsCode node as missing, so the
                ' number must come from document comments instead.
                If NumberCustom <> "-" Then
                    ' Joins the customs code, the registration date as ddMMyy and the declaration
                    ' number with slashes; a missing registration date falls back to the current
                    ' date.
                    ret.Number = NumberCustom + "/" + fileXML.GetXMLNodeValue(Of Date)("ens://GTDID/RegistrationDate", Now, False, Nothing).ToString("ddMMyy") + "/" + fileXML.GetXMLNodeValue("ens://GTDID/GTDNumber", "", False, Nothing)
                Else
                    ' Reads comment nodes directly under the document as key=value pairs, such as
                    ' ND=...; ToDictionary needs distinct keys, and text after a second "=" is
                    ' dropped.
                    Dim keyValueNumber As Dictionary(Of String, String) = (From XC As Xml.XmlComment In fileXML.SelectNodes("comment()")
                                                                           Select XC.Value.Split("=")
                                                                           ).ToDictionary(Function(m) m(0), Function(n) If(n.Count > 1, n(1), ""))
                    If keyValueNumber.ContainsKey("ND") Then
                        ret.Number = keyValueNumber("ND")
                    End If
                End If

                ret.WarehouseLicence = fileXML.GetXMLNodeValue("ens://GoodsLocationWarehouse/PrDocumentNumber", "", False, Nothing)

                ret.ContractCurrency = fileXML.GetXMLNodeValue("ens://ESADout_CUMainContractTerms/ContractCurrencyCode", "", False, Nothing)
                ' The rate is read as Decimal, then widened to the Double field.
                ret.ContractCurrencyRate = System.Convert.ToDouble(fileXML.GetXMLNodeValue(Of Decimal)("ens://ESADout_CUMainContractTerms/ContractCurrencyRate", 0, False, Nothing))
                ret.DeliveryPlace = fileXML.GetXMLNodeValue("ens://ESADout_CUMainContractTerms/CUESADDeliveryTerms/DeliveryPlace", "", False, Nothing)
                ret.DeliveryTermsStringCode = fileXML.GetXMLNodeValue("ens://ESADout_CUMainContractTerms/CUESADDeliveryTerms/DeliveryTermsStringCode", "", False, Nothing)
                ret.DeliveryTransferPlace = fileXML.GetXMLNodeValue("ens://ESADout_CUMainContractTerms/CUESADDeliveryTerms/TransferPlace", "", False, Nothing)
                ret.CustCostCurrencyCode = fileXML.GetXMLNodeValue("ens://ESADout_CUGoodsShipment/CustCostCurrencyCode", "RUB", False, Nothing)
                ret.CustomsProcedure = fileXML.GetXMLNodeValue("ens://CustomsProcedure", "", False, Nothing)

                ' Joins a date-only string and a time-only string into one ISO-style text, which
                ' VB converts back to a Date on assignment; when both nodes are missing the result
                ' is Date.MinValue.
                ret.ReleaseDate = fileXML.GetXMLNodeValue(Of Date)("ens://GTDOutResolution/DateInf", Date.MinValue, False, Nothing).ToString("yyyy-MM-dd") + "T" + fileXML.GetXMLNodeValue(Of Date)("ens://GTDOutResolution/TimeInf", Date.MinValue, False, Nothing).ToString("HH:mm:ss")
                ' When the CustomsCode node is missing, this holds the "-" sentinel.
                ret.CustomCode = NumberCustom.Trim
                ret.ReleaseCode = fileXML.GetXMLNodeValue(Of Integer)("ens://GTDOutResolution/DecisionCode", 99, False, Nothing)

                ret.Consignee = Libs.Participator.XMLToObject(fileXML.SelectSingleNodeExtra("ens://ESADout_CUConsignee", ""))
                ret.Consignor = Libs.Participator.XMLToObject(fileXML.SelectSingleNodeExtra("ens://ESADout_CUConsignor", ""))
                ret.Finantial = Libs.Participator.XMLToObject(fileXML.SelectSingleNodeExtra("ens://ESADout_CUFinancialAdjustingResponsiblePerson", ""))
                ret.Declarant = Libs.Participator.XMLToObject(fileXML.SelectSingleNodeExtra("ens://ESADout_CUDeclarant", ""))


                ' A For Each over a PLINQ query runs the body on the enumerating thread, but
                ' without AsOrdered the order of GoodsPartial may differ from document order.
                For Each positionXML As Xml.XmlNode In fileXML.SelectNodesExtra("ens://ESADout_CUGoods").AsParallel
                    Dim goods As New List(Of GoodItem)
                    Dim countQuantity As Decimal = 0
                    Dim PoddonCargoCost As Decimal = 0
                    Dim PoddonInvoiceCost As Decimal = 0
                    Dim PoddonCargoCostTotal As Decimal = positionXML.GetXMLNodeValue(Of Decimal)("ens:./CustomsCost", 0, False, Nothing)
                    Dim PoddonInvoiceCostTotal As Decimal = positionXML.GetXMLNodeValue(Of Decimal)("ens:./InvoicedCost", 0, False, Nothing)

                    Dim gtdPartialItem As New GTDPartialItem
                    ret.GoodsPartial.Add(gtdPartialItem)
                    gtdPartialItem.Number = positionXML.GetXMLNodeValue(Of Integer)("ens:./GoodsNumeric", 0, False, Nothing)
                    ' A PakagePartQuantity of 1 zeroes the package count, which then falls back to
                    ' the pallet quantity below.
                    gtdPartialItem.PakageQuantity = If(positionXML.GetXMLNodeValue(Of Decimal)("ens:.//PakagePartQuantity", 0, False, Nothing) = 1, 0, positionXML.GetXMLNodeValue(Of Decimal)("ens:.//PakageQuantity", 0, False, Nothing))
                    gtdPartialItem.GrossWeight = positionXML.GetXMLNodeValue(Of Decimal)("ens:./GrossWeightQuantity", 0, False, Nothing)
                    gtdPartialItem.PalletQuantity = positionXML.GetXMLNodeValue(Of Decimal)("ens:.//PalleteInformation/PalleteQuantity", 0, False, Nothing)
                    ' Passes the position's gross weight so the helper returns the pallet weight
                    ' alone: the parsed total minus the cargo.
                    gtdPartialItem.PalletWeight = GetCargoPoddonWeightFromXML(positionXML.GetXMLNodeValue(Of String)("ens:.//PalleteInformation/PalleteDescription", "", False, Nothing), gtdPartialItem.GrossWeight, debug)
                    gtdPartialItem.TNVED = positionXML.GetXMLNodeValue(Of String)("ens:./GoodsTNVEDCode", "", False, Nothing)

                    ' Must run after PalletQuantity is set, because a zero package count is
                    ' replaced by the pallet count.
                    gtdPartialItem.PakageQuantity = If(gtdPartialItem.PakageQuantity = 0, gtdPartialItem.PalletQuantity, gtdPartialItem.PakageQuantity)

                    ' Picks the goods resolution whose nested GoodsNumeric text equals this
                    ' position's Number.
                    Dim xmlResolution As Xml.XmlNode = positionXML.SelectSingleNodeExtra("ens://GTDOutGoodsResolution", $"[.//*[local-name()='GoodsNumeric' and text()='{ gtdPartialItem.Number}' ]]")

                    If xmlResolution IsNot Nothing Then
                        gtdPartialItem.CustomStatusCode = xmlResolution.GetXMLNodeValue(Of Integer)("ens:.//DecisionCode", 99, False, Nothing)
                        gtdPartialItem.CustomStatus = xmlResolution.GetXMLNodeValue(Of String)("ens:.//ResolutionDescription", "", False, Nothing)
                    End If

                    Dim country_code As String = positionXML.GetXMLNodeValue("ens:./OriginCountryCode", "", False, Nothing)
                    For Each goodsDescriptionXML As Xml.XmlNode In positionXML.SelectNodesExtra("ens:./GoodsGroupDescription")
                        For Each groupQuantityXML As Xml.XmlNode In goodsDescriptionXML.SelectNodesExtra("ens:./GoodsGroupInformation")
                            Dim goodItem As New GoodItem
                            goodItem.Name = goodsDescriptionXML.GetXMLNodeValue("ens:./GoodsDescription", "", False, Nothing)
                            ' Group descriptions shorter than two characters are replaced by the
                            ' position-level GoodsDescription.
                            If goodItem.Name.Count < 2 Then goodItem.Name = positionXML.GetXMLNodeValue("ens:./GoodsDescription", "", False, Nothing)
                            ' A missing quantity counts as 1, so each group still takes a share of
                            ' the cost split below.
                            goodItem.Quantity = groupQuantityXML.GetXMLNodeValue(Of Decimal)("ens:./GoodsGroupQuantity/GoodsQuantity", 1, False, Nothing)
                            goodItem.MeasureUnitQualifierCode = groupQuantityXML.GetXMLNodeValue("ens:./GoodsGroupQuantity/MeasureUnitQualifierCode", "", False, Nothing)
                            goodItem.CountryCode = country_code
                            gtdPartialItem.Goods.Add(goodItem)
                            goods.Add(goodItem)
                            countQuantity += goodItem.Quantity
                        Next
                    Next
                    ' Unit prices are rounded to cents, and a zero total quantity is divided by 1
                    ' instead of 0.
                    PoddonCargoCost = Math.Round(PoddonCargoCostTotal / If(countQuantity = 0, 1, countQuantity), 2)
                    PoddonInvoiceCost = Math.Round(PoddonInvoiceCostTotal / If(countQuantity = 0, 1, countQuantity), 2)
                    For Each goodItem As GoodItem In goods
                        ' Each good gets its unit price times its quantity, capped by what
                        ' remains, so rounding up never spends more than the total. Example: a
                        ' total of 200 over three goods of quantity 1 gives a unit price of 66.67;
                        ' the goods get 66.67, 66.67 and then min(66.66, 66.67) = 66.66.
                        goodItem.CustomCost = Math.Min(PoddonCargoCostTotal, PoddonCargoCost * goodItem.Quantity)
                        goodItem.InvoiceCost = Math.Min(PoddonInvoiceCostTotal, PoddonInvoiceCost * goodItem.Quantity)
                        PoddonCargoCostTotal -= goodItem.CustomCost
                        PoddonInvoiceCostTotal -= goodItem.InvoiceCost
                    Next
                    ' The leftover is added to the last good, so the goods always sum to the
                    ' position total. Example: 100 over three goods gives 33.33 each, and the 0.01
                    ' left raises the last to 33.34. If the position has no goods, its costs go
                    ' nowhere.
                    Dim fGoodItem As GoodItem = goods.LastOrDefault
                    If fGoodItem IsNot Nothing Then
                        fGoodItem.CustomCost += PoddonCargoCostTotal
                        fGoodItem.InvoiceCost += PoddonInvoiceCostTotal
                    End If

                    For Each paymentXML As Xml.XmlNode In positionXML.SelectNodesExtra("ens:./ESADout_CUCustomsPaymentCalculation")
                        gtdPartialItem.Taxes.Add(New TaxItem With {.Code = paymentXML.GetXMLNodeValue(Of String)("ens:./PaymentModeCode", "", False, Nothing),
                                                            .Amount = paymentXML.GetXMLNodeValue(Of Decimal)("ens:./PaymentAmount", 0, False, Nothing),
                                                            .Rate = paymentXML.GetXMLNodeValue(Of Decimal)("ens:./Rate", 0, False, Nothing),
                                                            .Currency = paymentXML.GetXMLNodeValue(Of String)("ens:./PaymentCurrencyCode", "", False, Nothing),
                                                            .PaymentCode = paymentXML.GetXMLNodeValue(Of String)("ens:./PaymentCode", "", False, Nothing)
                                                            })
                    Next
                    For Each docXML As Xml.XmlNode In positionXML.SelectNodesExtra("ens:./ESADout_CUPresentedDocument")
                        gtdPartialItem.Docs.Add(New DocItem With {.DocNumber = docXML.GetXMLNodeValue(Of String)("ens:./PrDocumentNumber", "", False, Nothing),
                                                            .DocDate = docXML.GetXMLNodeValue(Of Date)("ens:./PrDocumentDate", Date.MinValue, False, Nothing),
                                                            .Type = docXML.GetXMLNodeValue(Of String)("ens:./PresentedDocumentModeCode", "", False, Nothing)
                                                            })
                    Next

                Next




                Return ret
            End Function

            ''' <summary>
            ''' Loads the text into a new XmlDocument through InnerXml, so malformed XML throws
            ''' here, before any field is read.
            ''' </summary>
            Public Shared Function XMLToObject(ByVal XMLstring As String, Optional ByRef debug As String = "") As Body
                Dim ret As New Xml.XmlDocument
                ret.InnerXml = XMLstring
                Return XMLToObject(ret, debug)
            End Function

            ''' <summary>
            ''' Reads a weight that includes the pallet from a lowercased description and returns it
            ''' minus _cargoWeigt. It tries a pattern needing " с " before "поддон", then a looser
            ''' pattern needing only "поддон", and returns 0 when the text is blank or neither
            ''' pattern yields a number.
            ''' </summary>
            Private Shared Function GetCargoPoddonWeightFromXML(ByVal _xmlPlaceDescription As String, Optional ByVal _cargoWeigt As Decimal = 0, Optional ByRef debug As String = "") As Decimal
                If String.IsNullOrWhiteSpace(_xmlPlaceDescription) Then Return 0
                Dim Cu As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
                debug.AddTextLine("separator " + Cu.NumberFormat.NumberDecimalSeparator, False)
                debug.AddTextLine("Информация р поддоне " + _xmlPlaceDescription, False)
                debug.AddTextLine("Регекс (?:(?:вес)*(?:\D)*(?: с )(?:\D)*(?:поддон)(?:\D)*(?:вес)*(?:\W)*)((?:\d)*[\.\,]*(?:\d)*)", False)
                ' Example: "вес с поддоном 520,5" with a cargo weight of 500 captures "520,5",
                ' which parses to 520.5, so the method returns 20.5.
                Dim regec = Regex.Match(_xmlPlaceDescription.ToLower, "(?:(?:вес)*(?:\D)*(?: с )(?:\D)*(?:поддон)(?:\D)*(?:вес)*(?:\W)*)((?:\d)*[\.\,]*(?:\d)*)", RegexOptions.Compiled)
                If regec.Success Then
                    ' Groups(0) is the whole match, which contains letters and fails TryParse; the
                    ' number comes from the capture group. That group can also be empty, because
                    ' every part of it is optional.
                    For Each m In regec.Groups
                        Dim Res As Decimal = 0
                        ' Turns either "." or "," into the current culture's decimal separator, so
                        ' the culture-sensitive TryParse accepts both spellings.
                        Dim RepValue As String = Regex.Replace(m.Value.ToString, "(\.|\,)", Cu.NumberFormat.NumberDecimalSeparator)
                        debug.AddTextLine(" value " + RepValue, False)
                        If Decimal.TryParse(RepValue, Res) Then
                            debug.AddTextLine(" ok ", False)
                            ' A result can be negative when the description states less than the
                            ' gross weight.
                            Return Res - _cargoWeigt
                        End If
                    Next
                Else
                    debug.AddTextLine("Not founded", False)
                End If
                debug.AddTextLine("regex 2", False)
                ' Also reached when the first pattern matched but none of its groups parsed as a
                ' number.
                Dim regec2 = Regex.Match(_xmlPlaceDescription.ToLower, "(?:вес)*(?:поддон(?:\D)*(?:вес)*)(?:\D)*((?:\d)*[\.\,]*(?:\d)*)", RegexOptions.Compiled)
                If regec2.Success Then
                    For Each m In regec2.Groups
                        Dim Res As Decimal = 0
                        Dim RepValue As String = Regex.Replace(m.Value.ToString, "(\.|\,)", Cu.NumberFormat.NumberDecimalSeparator)
                        debug.AddTextLine(" value " + RepValue, False)
                        If Decimal.TryParse(RepValue, Res) Then
                            debug.AddTextLine(" ok ", False)
                            Return Res - _cargoWeigt
                        End If
                    Next
                Else
                    debug.AddTextLine("Not founde-2d", False)
                End If
                ' Neither pattern gave a parseable number, so no pallet weight is recorded.
                Return 0
            End Function
        End Class
    End Class
End Class
End Namespace
