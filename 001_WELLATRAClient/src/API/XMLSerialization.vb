' Reads and writes values in XML nodes addressed by XPath and creates missing elements on demand.
' A path prefixed with ens: is first rewritten by xPathExta into local-name() steps, so it matches
' elements whatever their namespace. The getters return a default, or throw a given message, when
' nothing matches. SetXMLNodeValue and AppendNode build a missing branch with GetOrCreateXMLNode
' and then call themselves again with the rewritten path.
Imports System.Text.RegularExpressions
Imports System.ComponentModel

Namespace API
Public Class XMLSerialization

    ''' <summary>
    ''' Never returns Nothing: a missing attribute gives _defReturn, or an empty string when that is
    ''' Nothing too.
    ''' </summary>
    Public Shared Function GetXMLAttributeValue(_node As Xml.XmlNode, _atrName As String, Optional _defReturn As String = Nothing) As String
        If _node.Attributes.GetNamedItem(_atrName) IsNot Nothing Then
            Return _node.Attributes.GetNamedItem(_atrName).Value
        Else
            Return If(_defReturn Is Nothing, "", _defReturn)
        End If
    End Function

    Public Shared Function GetXMLNodeValue(_node As Xml.XmlNode, _atrName As String, Optional _defReturn As String = Nothing, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As String
        ' Rewrites _atrName in place, so both lookups below use the local-name() form.
        xPathExta(_atrName)
        If _node.SelectSingleNode(_atrName) IsNot Nothing Then
            If _AsText Then
                Return _node.SelectSingleNode(_atrName).InnerText
            Else
                Return _node.SelectSingleNode(_atrName).InnerXml
            End If
        Else
            ' ThrowError wins over the default; only when it is Nothing does a missing node yield
            ' _defReturn or an empty string.
            If ThrowError IsNot Nothing Then
                Throw New Exception(ThrowError)
            End If
            Return If(_defReturn Is Nothing, "", _defReturn)
        End If
    End Function

    Public Shared Function GetXMLNodeValue(Of T)(_node As Xml.XmlNode, _atrName As String, _defReturn As T, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As T
        ' This call runs first so that a ThrowError message still throws for a missing node; the
        ' lookup below decides whether the default applies.
        Dim _value As String = GetXMLNodeValue(_node, _atrName, Nothing, _AsText, ThrowError)
        If _node.SelectSingleNode(xPathExta(_atrName)) Is Nothing Then
            Return _defReturn
        End If
        ' For DateTime targets, a value of 11 or more characters whose 11th character is a dot
        ' loses just that character.
        If ((GetType(T) Is GetType(DateTime)) Or (GetType(T) Is GetType(DateTime?))) Then
            If _value.Length >= 11 Then
                If Mid(_value, 11, 1) = "." Then
                    'если дата содержит милисекунды, удаляем их
                    _value = Left(_value, 10) + Mid(_value, 12, _value.Length - 11)
                End If
            End If
        End If

        ' ConvertFromString uses the current culture; a value it rejects is retried with the
        ' invariant culture, and if that fails too the default is returned instead of throwing.
        Try
            Try
                Return CType(TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(_value), T)
            Catch ex As Exception
            End Try
            Return CType(TypeDescriptor.GetConverter(GetType(T)).ConvertFromInvariantString(_value), T)
        Catch ex As Exception
            Return _defReturn
        End Try
    End Function

    ''' <summary>
    ''' Returns the value from the first node in the list that contains the path. With ThrowError
    ''' set, the first node lacking the path throws and later nodes are never tried.
    ''' </summary>
    Public Shared Function GetXMLNodeValue(_node As Xml.XmlNodeList, _atrName As String, Optional _defReturn As String = Nothing, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As String
        For Each iNode As Xml.XmlNode In _node
            Dim iNodeValue As String = GetXMLNodeValue(iNode, _atrName, Nothing, _AsText, ThrowError)
            If iNode.SelectSingleNode(xPathExta(_atrName)) IsNot Nothing Then
                Return iNodeValue
            End If
        Next
        Return If(_defReturn Is Nothing, "", _defReturn)
    End Function

    Public Shared Function GetOrCreateXMLNode(_node As Xml.XmlNode, _atrName As String) As Xml.XmlNode
        ' This copy, without ens:, is the path that gets split into steps; the regex below also
        ' strips the local-name wrappers that the recursive call passes in.
        Dim _atrNameAsIs As String = _atrName
        _atrNameAsIs = _atrNameAsIs.Replace("ens:", "")
        xPathExta(_atrName)
        Dim _return As Xml.XmlNode = _node.SelectSingleNode(_atrName)
        If _return IsNot Nothing Then
            Return _return
        End If

        Dim matches = System.Text.RegularExpressions.Regex.Matches(_atrNameAsIs.Replace("*[local-name()='", "").Replace("']", ""), "\/*[:\w\[\]\,\d=@'""]+")
        Dim _nodeTextToAppend As String = ""
        Dim _nodeTextToAppend2 As String = ""
        Dim _pNode As Xml.XmlNode = _node
        Dim _pNodeText As String = ""
        Dim _pNodeToAppend As New ArrayList
        For i As Integer = 0 To matches.Count - 1
            Dim _nodeName As String = matches(i).Value
            _nodeName = _nodeName.Replace("/", "")
            _nodeName = _nodeName.Replace(" ", "")
            If _nodeName.Split(":").Count > 1 Then
                Dim _parts() As String = _nodeName.Split(":")
                Dim ns As String = _parts(0)
                _nodeName = _parts(1)
            End If

            Dim filterCollection = System.Text.RegularExpressions.Regex.Matches(_nodeName, "@[\w\d]+=[\w\d""']+\,{0,1}")
            For Each iItem As Match In filterCollection
                _nodeName = _nodeName.Replace(iItem.Value, "")
            Next

            ' For a/b/c the steps come out as a, /b and /c. The probe path grows one step at a
            ' time from _node, and the last step found becomes the parent _pNode.
            _pNodeText += IIf(matches(i).Value.StartsWith("/"), "/", "") + "*[local-name()='" + _nodeName + "']"

            Dim _existingNode As Xml.XmlNode = _node.SelectSingleNode(_pNodeText)

            If _existingNode Is Nothing Then
                ' Missing steps keep their prefix and @name=value filters, which the loop below
                ' turns into an element name and attributes.
                _pNodeToAppend.Add(matches(i).Value)
            Else
                _pNode = _existingNode
            End If
        Next
        For Each inode As String In _pNodeToAppend
            Dim ns As String = ""
            inode = inode.Replace("/", "")
            inode = inode.Replace(" ", "")
            If inode.Split(":").Count > 1 Then
                Dim _parts() As String = inode.Split(":")
                ns = _parts(0)
                inode = _parts(1)
            End If

            Dim xmlNodeAttributes As String = ""
            Dim filterCollection = System.Text.RegularExpressions.Regex.Matches(inode, "@[\w\d]+=[\w\d""']+\,{0,1}")
            For Each iItem As Match In filterCollection
                ' For b[@id='1'] the filter becomes the attribute text id='1' and the element name
                ' becomes b.
                xmlNodeAttributes += Regex.Replace(iItem.Value, "[\[\]@\,]", "") + " "
                inode = inode.Replace(iItem.Value, "")
            Next
            inode = inode.Replace("[", "")
            inode = inode.Replace("]", "")
            _nodeTextToAppend += "<" + If(Not String.IsNullOrEmpty(ns), ns + ":", "") + inode + " " + xmlNodeAttributes + ">"
            _nodeTextToAppend2 = "</" + If(Not String.IsNullOrEmpty(ns), ns + ":", "") + inode + ">" + _nodeTextToAppend2
        Next
        ' Opening tags nest in order and closing tags in reverse, so with _node holding only a and
        ' the path a/b/c, the fragment <b ><c ></c></b> is appended under a.
        _pNode.CreateNavigator.AppendChild(_nodeTextToAppend + _nodeTextToAppend2)


        ' The rewritten path is looked up again to return the created node.
        Return GetOrCreateXMLNode(_node, _atrName)
    End Function

    Public Shared Function SetXMLNodeValue(_node As Xml.XmlNode, _atrName As String, _value As String, Optional _createIfNotExist As Boolean = True, Optional _asText As Boolean = True) As Boolean
        Dim _atrNameAsIs As String = _atrName
        xPathExta(_atrName)
        Dim _cNode As Xml.XmlNode = _node.SelectSingleNode(_atrName)

        If _cNode IsNot Nothing Then
            If _asText Then
                _cNode.InnerText = _value
            Else
                _cNode.InnerXml = _value
            End If
            Return True
        Else
            If _createIfNotExist Then
                ' The original path goes to GetOrCreateXMLNode. The recursive call uses the
                ' rewritten path, which xPathExta leaves unchanged, and its result is ignored.
                Call GetOrCreateXMLNode(_node, _atrNameAsIs)
                Call SetXMLNodeValue(_node, _atrName, _value, _createIfNotExist, _asText)
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Shared Function AppendNode(_node As Xml.XmlNode, _atrName As String, _value As String, Optional _createIfNotExist As Boolean = True) As Boolean
        Dim _atrNameAsIs As String = _atrName
        xPathExta(_atrName)
        Dim _cNode As Xml.XmlNode = _node.SelectSingleNode(_atrName)

        If _cNode IsNot Nothing Then
            With _cNode
                ' The value is added as markup, not text, so it must be an XML fragment; the
                ' existing content is reparsed together with it.
                .InnerXml = .InnerXml + _value
            End With
            Return True
        Else
            If _createIfNotExist Then
                Call GetOrCreateXMLNode(_node, _atrNameAsIs)
                Call AppendNode(_node, _atrName, _value, True)
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Whitespace-only text passes; only Nothing and an empty string throw.
    ''' </summary>
    Public Shared Function ThrowErrorOnNullValue(_value As String, _errorMessage As String) As String
        If _value Is Nothing Then
            Throw New Exception(_errorMessage)
        ElseIf _value.Length = 0 Then
            Throw New Exception(_errorMessage)
        End If
        Return _value
    End Function

    Public Shared Function xPathExta(ByRef _xpath As String, Optional _where As String = "")
        ' в dVB.NET 2010 только так можно обратиться к неймспейсу по умолчанию для файл анализируемый
        If _xpath.StartsWith("ens:") Then
            _xpath = _xpath.Substring(4)
            _xpath = Regex.Replace(_xpath, "(([0-z]+\[.*\])|(\*\[.*\])|([0-z]+))", AddressOf xPathExtraPreMatch)
        End If
        Return _xpath + _where
    End Function

    Private Shared Function xPathExtraPreMatch(ByVal m As Match) As String
        Dim parts() As String = m.Value.Split(":")
        Return "*[local-name()='" + parts.Last() + "']"
    End Function

End Class

Public Class XMLDoc
    Inherits Xml.XmlDocument

End Class
End Namespace
