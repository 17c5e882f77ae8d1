' Defines exchange types. Participator.XMLToObject builds a participant's INN, KPP, name, postal
' code and country code from a declaration XML element. When the element signals that it equals
' the declarant, the data is taken instead from the document's ESADout_CUDeclarant element through
' a recursive call on that element.
Imports WELLATRA.Client.Service.API
Imports WELLATRA.Client.SL.API
#Region "Основные классы сервиса"
Namespace Services.ExchangeTypes

    Public Class Libs

        Public Class Participator
            Public INN As String = ""
            Public NAME As String = ""
            Public KPP As String = ""
            Public PostCode As String = ""
            Public CountryCode As String = ""
            Protected Friend Shared Function XMLToObject(ByRef _xml As Xml.XmlElement) As Participator
                ' Both flags default to "0" when absent, so only an explicit "1" redirects; for
                ' example, an element with EqualIndicator 1 returns the declarant's INN and name.
                If _xml.GetXMLNodeValue("ens:./DeclarantEqualFlag", "0", False, Nothing) = "1" Then
                    Dim _xmlElement As Xml.XmlElement = _xml.SelectSingleNodeExtra("ens://ESADout_CUDeclarant", "")
                    Return Participator.XMLToObject(_xmlElement)
                ElseIf _xml.GetXMLNodeValue("ens:./EqualIndicator", "0", False, Nothing) = "1" Then
                    Dim _xmlElement As Xml.XmlElement = _xml.SelectSingleNodeExtra("ens://ESADout_CUDeclarant", "")
                    Return Participator.XMLToObject(_xmlElement)
                Else
                    ' Otherwise every field is read from this element, and each missing one stays
                    ' empty.
                    Dim _result As New Participator
                    _result.INN = _xml.GetXMLNodeValue("ens:./RFOrganizationFeatures/INN", "", False, Nothing)
                    _result.KPP = _xml.GetXMLNodeValue("ens:./RFOrganizationFeatures/KPP", "", False, Nothing)
                    _result.NAME = _xml.GetXMLNodeValue("ens:./OrganizationName", "", True, Nothing)
                    _result.PostCode = _xml.GetXMLNodeValue("ens:./Address/PostalCode", "", False, Nothing)
                    _result.CountryCode = _xml.GetXMLNodeValue("ens:./Address/CountryCode", "", False, Nothing)
                    Return _result
                End If
            End Function
        End Class

    End Class


End Namespace
#End Region
