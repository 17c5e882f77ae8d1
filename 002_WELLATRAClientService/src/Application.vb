' Holds application-wide identity values, wires the web-API delegates, and maps a warehouse
' goods-out XML message into a flat XElement. StartUP runs once through the shared field
' initializer and again through aj. So the delegates are set when Application's shared state first
' initializes and again after the security check. The Warhouse sub reads one WHGoodOut node from
' the response message. It then appends header values, a Consignee block and one gd element per
' good to the caller's result element.
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports WELLATRA.Client.Service.API
Imports WELLATRA.Client.SL

Public Class Application
    Public Shared Property CompanyName As String = "PELROBEX"
    Protected Friend Shared Property ApplicationName As String = "wellaTraClient"
    ''' <summary>
    ''' The initializer forces StartUP to run during the class's shared initialization, before any
    ''' shared member of Application is first used.
    ''' </summary>
    Private Shared _startUp = StartUP()
    Protected Friend Shared Function StartUP()
        ' Both are lambdas, so the key and the PC GUID are read from SharedObject at each call
        ' rather than captured now, and later calls see a reloaded config.
        appsWebApi.MOrkSKEY = Function() SharedObject.AppConfig.MOrkSKEY
        appsWebApi.Source = Function() SharedObject.PCGuid.ToString
        Return 1
    End Function

    Private Shared _pid As Boolean = False
    ''' <summary>
    ''' Returns 1 whether or not _pid is set, so aj always hands back 1.
    ''' </summary>
    Protected Friend Shared Function PID()
        If _pid = True Then

        Else

        End If
        Return 1
    End Function
    ''' <summary>
    ''' Called by LibSecurity once its check passes: sets the web-API delegates (StartUP) and goes
    ''' through the PID guard.
    ''' </summary>
    Protected Friend Shared Function aj()
        StartUP()
        Return PID()
    End Function


End Class

Class wellaTraCustomsEDU

    Class Warhouse
        ''' <summary>
        ''' Appends to _result in place, and every missing value becomes an empty string through the
        ''' "" default. For example, a WHGoodOut with two GoodInfo nodes, where the first has one
        ''' TransportDoc, yields a GG holding two gd elements, the first ending with one td(nm, dt,
        ''' t).
        ''' </summary>
        Protected Friend Shared Sub XML_GetWHGoodOutPELROBEXObject(ByRef _result As XElement, ByRef _item As SL.Alta.AltaSQLConnection.EdDocsXMLResponce)
            ' Looks up the first WHGoodOut at any depth in the message; every later path is
            ' relative to it.
            Dim _xml As Xml.XmlNode = _item.msg.SelectSingleNodeExtra("ens://WHGoodOut", "")
            _result.Add(New XElement("DT", _xml.GetXMLNodeValue("ens:./ProduceDocuments/PrDocumentNumber", "", False, Nothing)))
            _result.Add(New XElement("SendDate", _xml.GetXMLNodeValue("ens:./SendDate", "", False, Nothing)))
            _result.Add(New XElement("SendTime", _xml.GetXMLNodeValue("ens:./SendTime", "", False, Nothing)))
            _result.Add(New XElement("ReleaseDate", _xml.GetXMLNodeValue("ens:./ReleaseDate", "", False, Nothing)))
            _result.Add(New XElement("comment", _xml.GetXMLNodeValue("ens:./Comments", "", False, Nothing)))

            Dim _consignee As New XElement("Consignee")
            With _consignee
                ' The // paths accept INN, KPP and OrganizationName at any depth under Consignee.
                .Add(New XElement("INN", _xml.GetXMLNodeValue("ens:./DeliveryGoods/Consignee//INN", "", False, Nothing)))
                .Add(New XElement("KPP", _xml.GetXMLNodeValue("ens:./DeliveryGoods/Consignee//KPP", "", False, Nothing)))
                .Add(New XElement("Name", _xml.GetXMLNodeValue("ens:./DeliveryGoods/Consignee//OrganizationName", "", False, Nothing)))
            End With
            _result.Add(_consignee)


            Dim Gg As New XElement("GG", "")
            For Each _goodInfo As Xml.XmlNode In _xml.SelectNodesExtra("ens:./DeliveryGoods/GoodInfo")
                Dim _gd As New XElement("gd")
                With _gd
                    .Add(New XElement("TNVED", _goodInfo.GetXMLNodeValue("ens:./GoodsTNVEDCode", "", False, Nothing)))
                    .Add(New XElement("InvoiceCost", _goodInfo.GetXMLNodeValue("ens:./InvoiceCost", "", False, Nothing)))
                    .Add(New XElement("CurrencyCode", _goodInfo.GetXMLNodeValue("ens:./CurrencyCode", "", False, Nothing)))
                    .Add(New XElement("GoodsQuantity", _goodInfo.GetXMLNodeValue("ens:./BruttoVolQuant/GoodsQuantity", "", False, Nothing)))
                    .Add(New XElement("GoodsQuantityQC", _goodInfo.GetXMLNodeValue("ens:./BruttoVolQuant/MeasureUnitQualifierCode", "", False, Nothing)))
                    .Add(New XElement("GoodsUnitQuantity", _goodInfo.GetXMLNodeValue("ens:./MeasureQuantity/GoodsQuantity", "", False, Nothing)))
                    .Add(New XElement("GoodsUnitQuantityQC", _goodInfo.GetXMLNodeValue("ens:./MeasureQuantity/MeasureUnitQualifierCode", "", False, Nothing)))
                    ' td elements follow the seven scalar fields inside the same gd, one per
                    ' TransportDoc.
                    For Each _TransportDoc As Xml.XmlNode In _goodInfo.SelectNodesExtra("ens:./TransportDoc")
                        .Add(New XElement("td", New XElement("nm", _TransportDoc.GetXMLNodeValue("ens:./PrDocumentName", "", False, Nothing)), New XElement("dt", _TransportDoc.GetXMLNodeValue("ens:./PrDocumentNumber", "", False, Nothing)), New XElement("t", _TransportDoc.GetXMLNodeValue("ens:./PrDocumentDate", "", False, Nothing))))
                    Next
                End With
                Gg.Add(_gd)
            Next
            _result.Add(Gg)

        End Sub


    End Class
End Class
