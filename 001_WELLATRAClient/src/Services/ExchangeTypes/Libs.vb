' Converts a participant XML element into a Participator with INN, KPP, name, postal code and
' country code. When the element's DeclarantEqualFlag or EqualIndicator reads "1", the values come
' from the ESADout_CUDeclarant element instead, through a recursive call.
Imports System.Xml
Imports WELLATRA.Client.Services.ExchangeTypes
Imports System.Drawing.Image

Namespace Services.ExchangeTypes
Public Class Libs

Public Class Participator
    Public INN As String = ""
    Public NAME As String = ""
    Public KPP As String = ""
    Public PostCode As String = ""
    Public CountryCode As String = ""

    Protected Friend Shared Function XMLToObject(ByRef _xml As XmlElement) As Libs.Participator
        Dim _r As Libs.Participator

        ' Either flag set to "1" redirects to the declarant element; the two checks lead to the
        ' same recursive call.
        If _xml.GetXMLNodeValue("ens:./DeclarantEqualFlag", "0") = "1" Then
            _r = XMLToObject(_xml.SelectSingleNodeExtra("ens://ESADout_CUDeclarant", ""))
        ElseIf _xml.GetXMLNodeValue("ens:./EqualIndicator", "0") = "1" Then
            _r = XMLToObject(_xml.SelectSingleNodeExtra("ens://ESADout_CUDeclarant", ""))
        Else
            ' When neither flag is "1", each field is read from the element's own organization and
            ' address children.
            _r = New Libs.Participator

            _r.INN = _xml.GetXMLNodeValue("ens:./RFOrganizationFeatures/INN")
            _r.KPP = _xml.GetXMLNodeValue("ens:./RFOrganizationFeatures/KPP")
            _r.NAME = _xml.GetXMLNodeValue("ens:./OrganizationName", "", True)
            _r.PostCode = _xml.GetXMLNodeValue("ens:./Address/PostalCode")
            _r.CountryCode = _xml.GetXMLNodeValue("ens:./Address/CountryCode")
        End If


        Return _r
    End Function
End Class

End Class

End Namespace
