Imports System.Xml
Namespace Services.ExchangeTypes
Public Class Libs
    ''' <summary>
    ''' Organisation data read from a declaration. Every field starts as an empty string, so a value
    ''' that is never read stays "" rather than Nothing.
    ''' </summary>
    Public Class Participator
        ''' <summary>
        ''' инн организации
        ''' </summary>
        ''' <remarks>09.07.2016</remarks>
        Public INN As String = ""

        ''' <summary>
        ''' полное наименование организации
        ''' </summary>
        ''' <remarks>09.07.2016</remarks>
        Public NAME As String = ""

        ''' <summary>
        ''' кпп организации
        ''' </summary>
        ''' <remarks>09.07.2016</remarks>
        Public KPP As String = ""

        ''' <summary>
        ''' почтовый индекс адреса организации
        ''' </summary>
        ''' <remarks>09.07.2016</remarks>
        Public PostCode As String = ""

        ''' <summary>
        ''' код страны организации
        ''' </summary>
        ''' <remarks>09.07.2016</remarks>
        Public CountryCode As String = ""

        ''' <summary>
        ''' Преобразует XML в Объект
        ''' </summary>
        ''' <param name="_xml">XML организации, должен прийти элемент "Declarant"</param>
        ''' <returns>Экземпляр класса</returns>
        ''' <remarks>09.07.2016</remarks>
        Protected Friend Shared Function XMLToObject(ByRef _xml As XmlElement) As Participator
            Dim result As Participator
            Dim declarantXml As XmlElement
            ' When the flag is "1", the data come from the element at "//ESADout_CUDeclarant"
            ' instead of this one. A missing flag defaults to "0". The found element goes through
            ' the same checks again.
            If _xml.GetXMLNodeValue("ens:./DeclarantEqualFlag", "0", False, Nothing) = "1" Then 'Если Заявитель равен Декларанту
                declarantXml = CType(_xml.SelectSingleNodeExtra("ens://ESADout_CUDeclarant", ""), XmlElement)
                result = XMLToObject(declarantXml)
            ElseIf _xml.GetXMLNodeValue("ens:./EqualIndicator", "0", False, Nothing) = "1" Then
                declarantXml = CType(_xml.SelectSingleNodeExtra("ens://ESADout_CUDeclarant", ""), XmlElement)
                result = XMLToObject(declarantXml)
            Else
                ' Neither flag is "1", so the fields are read from this element itself.
                result = New Participator
                result.INN = _xml.GetXMLNodeValue("ens:./RFOrganizationFeatures/INN", "", False, Nothing)
                result.KPP = _xml.GetXMLNodeValue("ens:./RFOrganizationFeatures/KPP", "", False, Nothing)
                ' Unlike the other fields, the name is read with the third argument True.
                result.NAME = _xml.GetXMLNodeValue("ens:./OrganizationName", "", True, Nothing)
                result.PostCode = _xml.GetXMLNodeValue("ens:./Address/PostalCode", "", False, Nothing)
                result.CountryCode = _xml.GetXMLNodeValue("ens:./Address/CountryCode", "", False, Nothing)
            End If

            Return result
        End Function
    End Class

End Class
End Namespace
