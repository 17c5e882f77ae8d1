Imports System.ServiceModel
Imports Newtonsoft.Json
Imports ICSharpCode.SharpZipLib.GZip
Imports System.IO.Compression
Namespace API
    Public Class XMLSerialization
        Public Shared Function GetXMLAttributeValue(_node As Xml.XmlNode, _atrName As String, Optional _defReturn As String = Nothing) As String
            If (_node.Attributes.GetNamedItem(_atrName) IsNot Nothing) Then
                Return _node.Attributes.GetNamedItem(_atrName).Value
            Else
                Return If(_defReturn Is Nothing, "", _defReturn)
            End If
        End Function
        Public Shared Function GetXMLNodeValue(_node As Xml.XmlNode, _atrName As String, Optional _defReturn As String = Nothing, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As String
            xPathExta(_atrName, "")
            If _node.SelectSingleNode(_atrName) IsNot Nothing Then
                If _AsText Then
                    Return _node.SelectSingleNode(_atrName).InnerText
                Else
                    Return _node.SelectSingleNode(_atrName).InnerXml
                End If
            Else
                If ThrowError IsNot Nothing Then Throw New Exception(ThrowError)
                Return If(_defReturn Is Nothing, "", _defReturn)
            End If

        End Function
        Public Shared Function GetXMLNodeValue(Of T)(_node As Xml.XmlNode, _atrName As String, _defReturn As T, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As T

            Dim res = GetXMLNodeValue(_node, _atrName, Nothing, _AsText, ThrowError)
            If _node.SelectSingleNode(xPathExta(_atrName, "")) Is Nothing Then Return _defReturn




            If (GetType(T) Is GetType(DateTime) Or GetType(T) Is GetType(DateTime?)) Then
                If res.Length >= 11 AndAlso Mid(res, 11, 1) = "." Then
                    res = Left(res, 10) & Mid(res, 12, res.Length - 11)
                End If
            End If

            Try
                Try
                    Return ComponentModel.TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(res)
                Catch ex As Exception
                End Try
                Return ComponentModel.TypeDescriptor.GetConverter(GetType(T)).ConvertFromInvariantString(res)
            Catch ex As Exception
                Return _defReturn
            End Try

        End Function

        Public Shared Function GetXMLNodeValue(_node As Xml.XmlNodeList, _atrName As String, Optional _defReturn As String = Nothing, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As String
            For Each itm As Xml.XmlNode In _node
                Dim res = GetXMLNodeValue(itm, _atrName, Nothing, _AsText, Nothing)
                If itm.SelectSingleNode(xPathExta(_atrName, "")) IsNot Nothing Then Return res
            Next
            If ThrowError IsNot Nothing Then Throw New Exception(ThrowError)
            Return If(_defReturn Is Nothing, "", _defReturn)
        End Function
        Public Shared Function GetOrCreateXMLNode(_node As Xml.XmlNode, _atrName As String) As Xml.XmlNode
            Dim tmpAtr = _atrName
            tmpAtr = tmpAtr.Replace("ens:", "")
            xPathExta(_atrName, "")
            Dim Nd = _node.SelectSingleNode(_atrName)
            If Nd IsNot Nothing Then Return Nd


            Dim cleanName = tmpAtr.Replace("*[local-name()='", "")
            cleanName = cleanName.Replace("']", "")
            Dim Elements = System.Text.RegularExpressions.Regex.Matches(cleanName, "\/*[:\w\[\]\,\d=@'""]+")
            Dim openingTags As String = ""

            Dim closingTags As String = ""
            Dim parentNode As Xml.XmlNode
            parentNode = _node
            Dim tmpatrName As String = ""
            Dim NotExArr As New ArrayList
            For i = 0 To Elements.Count - 1
                Dim current = Elements(i).Value
                Dim nsp = ""
                current = current.Replace("/", "")
                current = current.Replace(" ", "")
                If current.Split(":").Count > 1 Then
                    Dim itms = current.Split(":")
                    nsp = itms(0)
                    current = itms(1)
                End If
                Dim attributes = System.Text.RegularExpressions.Regex.Matches(current, "@[\w\d]+=[\w\d""']+\,{0,1}")
                For Each attr As System.Text.RegularExpressions.Match In attributes
                    current = current.Replace(attr.Value, "")
                Next
                tmpatrName += (If(Elements(i).Value.StartsWith("/"), "/", "") & "*[local-name()='" & current & "']")
                If _node.SelectSingleNode(tmpatrName) Is Nothing Then
                    NotExArr.Add(Elements(i).Value)
                Else
                    parentNode = _node.SelectSingleNode(tmpatrName)
                End If


            Next
            For Each itm As String In NotExArr
                Dim current = itm
                Dim nsp = ""
                current = current.Replace("/", "")
                current = current.Replace(" ", "")
                If current.Split(":").Count > 1 Then
                    Dim itms = current.Split(":")
                    nsp = itms(0)
                    current = itms(1)
                End If
                Dim AttribStr = ""
                Dim attributes = System.Text.RegularExpressions.Regex.Matches(current, "@[\w\d]+=[\w\d""']+\,{0,1}")
                For Each attr As System.Text.RegularExpressions.Match In attributes
                    AttribStr += System.Text.RegularExpressions.Regex.Replace(attr.Value, "[\[\]@\,]", "") & " "
                    current = current.Replace(attr.Value, "")
                Next
                current = current.Replace("[", "")
                current = current.Replace("]", "")
                openingTags += "<" & If(Not String.IsNullOrEmpty(nsp), nsp & ":", "") & current & " " & AttribStr & ">"
                closingTags = "</" & If(Not String.IsNullOrEmpty(nsp), nsp & ":", "") & current & ">" & closingTags
            Next


            parentNode.CreateNavigator().AppendChild(openingTags & closingTags)
            Return GetOrCreateXMLNode(_node, _atrName)
        End Function

        Public Shared Function SetXMLNodeValue(_node As Xml.XmlNode, _atrName As String, _value As String, Optional _createIfNotExist As Boolean = True, Optional _asText As Boolean = True) As Boolean
            Dim tmpAtr = _atrName
            xPathExta(_atrName, "")
            If _node.SelectSingleNode(_atrName) IsNot Nothing Then
                If _asText Then
                    _node.SelectSingleNode(_atrName).InnerText = _value
                Else
                    _node.SelectSingleNode(_atrName).InnerXml = _value
                End If
                Return True
            Else
                If _createIfNotExist Then
                    GetOrCreateXMLNode(_node, tmpAtr)
                    SetXMLNodeValue(_node, _atrName, _value, _createIfNotExist, _asText)
                    Return True
                End If
            End If
            Return False
        End Function
        Public Shared Function AppendNode(_node As Xml.XmlNode, _atrName As String, _value As String, Optional _createIfNotExist As Boolean = True) As Boolean
            Dim tmpAtr = _atrName
            xPathExta(_atrName, "")
            If _node.SelectSingleNode(_atrName) IsNot Nothing Then
                _node.SelectSingleNode(_atrName).InnerXml += _value
                Return True
            Else
                If _createIfNotExist Then
                    GetOrCreateXMLNode(_node, tmpAtr)
                    AppendNode(_node, _atrName, _value, True)
                    Return True
                End If
            End If
            Return False
        End Function
        Public Shared Function ThrowErrorOnNullValue(_value As String, _errorMessage As String) As String
            If _value Is Nothing Then Throw New Exception(_errorMessage)
            If _value.Length = 0 Then Throw New Exception(_errorMessage)
            Return _value
        End Function
        Public Shared Function xPathExta(ByRef _xpath As String, Optional _where As String = "") As Object
            If _xpath.StartsWith("ens:") Then
                _xpath = _xpath.Substring(4)
                _xpath = System.Text.RegularExpressions.Regex.Replace(_xpath, "(([0-z]+\[.*?\])|(\*\[.*?\])|([0-z]+))", AddressOf xPathExtraPreMatch)
            End If
            Return _xpath & _where
        End Function
        Private Shared Overloads Function xPathExtraPreMatch(ByVal m As System.Text.RegularExpressions.Match) As String
            xPathExtraPreMatch = m.Value
            Dim p = If(m.Value.StartsWith("*"), -1, m.Value.IndexOf("["))
            Dim tmp = If(p < 0, m.Value, m.Value.Substring(0, p)).Split(":")
            xPathExtraPreMatch = "*[local-name()='" & tmp.Last & "']" & If(p < 0, "", m.Value.Substring(p))
        End Function
    End Class

    Public Class XMLDoc
        Inherits System.Xml.XmlDocument
    End Class
End Namespace
