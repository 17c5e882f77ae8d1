' Extension helpers that convert data rows, dates and decimals into forms other code consumes,
' sort queryables by a property named at run time, and move XML between the XmlDocument/XmlNode
' and XDocument/XElement models. Most methods stand alone, with a few chains: LoadXmlExt cleans
' text through RemoveDublicateAttributeRaw before parsing, ToEndOfTheday builds on
' ToStartOfTheDay, and the path and value readers hand their work to XMLSerialization. No state is
' kept between calls.
Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports WELLATRA.Client.API

Public Module DocumentExtensions
    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToDictionary(_value As System.Data.DataRow) As Dictionary(Of String, Object)
        ' Keys are the table's column names and values are taken from this row by name, so a
        ' database null arrives as DBNull.Value rather than Nothing.
        Return _value.Table.Columns.Cast(Of DataColumn).ToDictionary(Of String, Object)(Function(m) m.ColumnName, Function(m) _value.Item(m.ColumnName))
    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToNullIfTooEarlyForDb(_value As DateTime) As Nullable(Of DateTime)
        ' The comparison is strict, so a value equal to the SQL Server datetime minimum
        ' (1753-01-01) also returns Nothing, as does DateTime.MinValue.
        If (_value > SqlTypes.SqlDateTime.MinValue) Then
            Return _value
        End If

        Return Nothing
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function getValue(Of T1, T2)(_dict As Dictionary(Of T1, T2), _key As T1, Optional _defautlValue As T2 = Nothing) As T2
        ' With no default given, a missing key yields Nothing, which is zero or false when T2 is a
        ' value type.
        If (_dict.ContainsKey(_key)) Then
            Return _dict(_key)
        End If

        Return _defautlValue
    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToStartOfTheDay(_value As Date) As Date
        ' Each step reads the field after the previous subtraction, so 14:35:20.500 becomes
        ' 00:00:00.500; milliseconds and ticks are left in place and Kind is preserved.
        _value = _value.AddSeconds(_value.Second * -1)
        _value = _value.AddMinutes(_value.Minute * -1)
        _value = _value.AddHours(_value.Hour * -1)
        Return _value
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToEndOfTheday(_value As Date) As Date
        ' One day after the start, minus a second, gives 23:59:59 of the same date, plus any
        ' milliseconds that ToStartOfTheDay left.
        Return ToStartOfTheDay(_value).AddDays(1).AddSeconds(-1)
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function toCurrencyString(_value As Decimal, Optional ByVal memberName As String = Nothing, Optional NullFormat As String = Nothing) As String
        ' VB string comparison treats an empty string as equal to Nothing, so both select the RUB
        ' member name as the currency code.
        If (memberName = Nothing) Then
            memberName = System.Enum.GetName(GetType(Iso4217), Iso4217.RUB)
        End If

        ' Zero is replaced by NullFormat only when the caller supplies one; otherwise zero is
        ' formatted like any other amount.
        If (NullFormat IsNot Nothing AndAlso _value = 0) Then Return NullFormat

        memberName = Trim(memberName)

        ' Builds a RegionInfo for every specific culture and takes the first whose ISO code
        ' matches, so the symbol comes from whichever region is found first; {1:N} formats the
        ' amount with the current culture, e.g. 1234.5 becomes "1,234.50" followed by that symbol.
        Dim _cultures As CultureInfo() = CultureInfo.GetCultures(CultureTypes.SpecificCultures)
        Dim _reg = From _i In _cultures Select r = New RegionInfo(_i.Name) Where r.ISOCurrencySymbol = memberName Take 1
        Dim _region = (From d In _reg Select d).FirstOrDefault
        If (_region IsNot Nothing) Then Return String.Format("{1:N} {0}", _region.CurrencySymbol, _value)

        ' An ISO code with no matching region is printed as is, e.g. "1,234.50 XYZ".
        Return String.Format("{1:N} {0}", memberName, _value)
    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Public Function OrderBy(Of T)(query As IQueryable(Of T), memberName As String) As IOrderedQueryable(Of T)
        ' Builds the lambda x => x.memberName and calls Queryable.OrderBy through the provider, so
        ' a database provider can translate the sort; memberName must match a public property
        ' exactly, because GetProperty returns Nothing otherwise and reading PropertyType then
        ' throws.
        Dim paramExpression = System.Linq.Expressions.Expression.Parameter(GetType(T), "")
        Dim propExpression = GetType(T).GetProperty(memberName)
        Return query.Provider.CreateQuery(System.Linq.Expressions.Expression.Call(GetType(Queryable), "OrderBy", New Type() {GetType(T), propExpression.PropertyType}, query.Expression, System.Linq.Expressions.Expression.Lambda(System.Linq.Expressions.Expression.Property(paramExpression, propExpression), New System.Linq.Expressions.ParameterExpression() {paramExpression})))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function OrderByDescending(Of T)(query As IQueryable(Of T), memberName As String) As IOrderedQueryable(Of T)
        ' Same as OrderBy but builds a Queryable.OrderByDescending call.
        Dim paramExpression = System.Linq.Expressions.Expression.Parameter(GetType(T), "")
        Dim propExpression = GetType(T).GetProperty(memberName)
        Return query.Provider.CreateQuery(System.Linq.Expressions.Expression.Call(GetType(Queryable), "OrderByDescending", New Type() {GetType(T), propExpression.PropertyType}, query.Expression, System.Linq.Expressions.Expression.Lambda(System.Linq.Expressions.Expression.Property(paramExpression, propExpression), New System.Linq.Expressions.ParameterExpression() {paramExpression})))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ToShortDateString(_data As Nullable(Of System.DateTime)) As String
        ' A missing date is shown as "-", and a present one uses the current culture's short date
        ' pattern.
        If (_data.HasValue AndAlso _data.HasValue) Then
            Return _data.Value.ToShortDateString
        End If

        Return "-"
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Function ToXmlDocument(xDocument As XDocument) As System.Xml.XmlDocument
        Dim xmlDocument As New System.Xml.XmlDocument()
        Using xmlReader = xDocument.CreateReader()
            xmlDocument.Load(xmlReader)
        End Using

        ' Reassigning InnerXml reparses the whole document; once the empty default-namespace
        ' declarations are stripped, those elements take the namespace of their nearest ancestor's
        ' default namespace.
        xmlDocument.InnerXml = xmlDocument.InnerXml.Replace("xmlns=""""", "")
        Return xmlDocument
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Sub LoadXmlExt(xmlDocument As System.Xml.XmlDocument, _content As String)
        ' XmlDocument.LoadXml rejects an element that repeats an attribute name, so the text is
        ' cleaned first.
        xmlDocument.LoadXml(RemoveDublicateAttributeRaw(_content))
    End Sub

    <Extension>
    Public Function RemoveDublicateAttributeRaw(_content As Object) As String
        ' _content is typed Object, so the Replace calls on this variable are late-bound and need
        ' a String at run time.
        Dim str_UNI_Attribute = _content
        ' tagPattern matches any tag that does not start with "</", up to its first ">";
        ' attrPattern captures name=value together with one following character.
        Dim tagPattern = "(<[^\/][^>]*?>)"
        Dim attrPattern = "([\w:]+)=['\w\S""]+[^>]"


        For Each tag As Match In Text.RegularExpressions.Regex.Matches(_content, tagPattern)
            Dim originTag = tag.Value
            Dim tagValue = tag.Value
            For Each attr As Match In Text.RegularExpressions.Regex.Matches(originTag, attrPattern)
                ' Removes an attribute's text when the same name followed by "=" appears later in
                ' the tag, so the last occurrence wins: <a x="1" x="2"> becomes <a x="2">.
                tagValue = Text.RegularExpressions.Regex.Replace(tagValue, "(" & Regex.Escape(attr.Value) & ")(?=[\s\S]*(?<![\w:])" & Regex.Escape(attr.Value.Split("=")(0)) & "=)", "")
            Next
            If originTag <> tagValue Then
                ' String.Replace changes every identical copy of the tag throughout the content,
                ' so later matches of the same tag find nothing left to replace.
                str_UNI_Attribute = str_UNI_Attribute.Replace(originTag, tagValue)
            End If
        Next
        Return str_UNI_Attribute
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Function ToXDocument(xmlDocument As System.Xml.XmlDocument) As XDocument
        Using nodeReader As New System.Xml.XmlNodeReader(xmlDocument)
            ' The reader is moved onto the root element before XDocument.Load reads from it.
            nodeReader.MoveToContent()
            Return XDocument.Load(nodeReader)
        End Using

    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Sub ImportAndAppend(xmlDocument As System.Xml.XmlNode, _node As System.Xml.XmlNode)
        Dim _impNode As Xml.XmlNode = Nothing

        ' A document has only one root element, so the imported copy goes under DocumentElement;
        ' ImportNode makes a deep copy because a node from another document cannot be appended
        ' directly.
        If xmlDocument.NodeType = Xml.XmlNodeType.Document Then
            _impNode = DirectCast(xmlDocument, Xml.XmlDocument).ImportNode(_node, True)
            DirectCast(xmlDocument, Xml.XmlDocument).DocumentElement.AppendChild(_impNode)
        Else
            _impNode = xmlDocument.OwnerDocument.ImportNode(_node, True)
            xmlDocument.AppendChild(_impNode)
        End If
    End Sub

    <System.Runtime.CompilerServices.Extension()> _
    Sub ImportAndAppend(xmlDocument As System.Xml.XmlNode, _node As String)
        ' The markup is appended as text and the node's children are reparsed, so child references
        ' obtained earlier no longer belong to it; on a document that already has a root, the
        ' result has two roots and fails to parse.
        xmlDocument.InnerXml = xmlDocument.InnerXml + _node
    End Sub

    <System.Runtime.CompilerServices.Extension()> _
    Function SelectNodesExtra(xmlDocument As System.Xml.XmlNode, _path As String) As System.Xml.XmlNodeList
        ' The path is rewritten by XMLSerialization.xPathExta before it is evaluated as XPath.
        Return xmlDocument.SelectNodes(XMLSerialization.xPathExta(_path))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Function SelectSingleNodeExtra(xmlDocument As System.Xml.XmlNode, _path As String, Optional _where As String = "") As System.Xml.XmlNode
        Return xmlDocument.SelectSingleNode(XMLSerialization.xPathExta(_path, _where))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Function GetXMLNodeValue(xmlDocument As System.Xml.XmlNode, _atrName As String, Optional _defReturn As String = Nothing, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As String
        Return XMLSerialization.GetXMLNodeValue(xmlDocument, _atrName, _defReturn, _AsText, ThrowError)
    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Function GetXMLNodeValue(Of T)(xmlDocument As System.Xml.XmlNode, _atrName As String, _defReturn As T, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As T
        Return XMLSerialization.GetXMLNodeValue(Of T)(xmlDocument, _atrName, _defReturn, _AsText, ThrowError)
    End Function


    <System.Runtime.CompilerServices.Extension()> _
    Public Function GetXMLNodeValues(Of T)(_node As Xml.XmlNode, _atrName As String, Optional _defReturn As String = Nothing, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As List(Of T)
        XMLSerialization.xPathExta(_atrName)
        ' Each node's InnerText (_AsText) or InnerXml is converted with the TypeDescriptor
        ' converter for T, first with the current culture and then with the invariant culture; if
        ' both fail, _defReturn is cast to T, e.g. "abc" as Integer with no default gives 0.
        Return (From _elem In _node.SelectNodes(_atrName) Select _elem).Select(Function(m)
                                                                                        If m IsNot Nothing Then
                                                                                            Dim _str As String = ""
                                                                                            If _AsText Then
                                                                                                _str = m.InnerText
                                                                                            Else
                                                                                                _str = m.InnerXml
                                                                                            End If
                                                                                            Try
                                                                                                Try
                                                                                                    Return System.ComponentModel.TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(_str)
                                                                                                Catch ex As Exception
                                                                                                End Try
                                                                                                Return System.ComponentModel.TypeDescriptor.GetConverter(GetType(T)).ConvertFromInvariantString(_str)
                                                                                            Catch ex2 As Exception
                                                                                                Return CType(CObj(_defReturn), T)
                                                                                            End Try
                                                                                        Else
                                                                                            Return If(_defReturn Is Nothing, String.Empty, _defReturn)
                                                                                        End If
                                                                                    End Function).ToList.Cast(Of T).ToList
    End Function



    <System.Runtime.CompilerServices.Extension()> _
    Function GetXElement(xmlDocument As System.Xml.XmlNode, _atrName As String) As XElement
        Try
            ' Any failure, including an absent value or non-XML text, returns Nothing instead of
            ' throwing.
            Return XElement.Parse(XMLSerialization.GetXMLNodeValue(xmlDocument, _atrName, Nothing, False, Nothing))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Function ToXmlNode(element As XElement) As XmlNode
        Using reader = element.CreateReader()
            Dim doc = New XmlDocument()
            doc.Load(reader)
            ' The loaded element is the document's first child; detaching it returns a parentless
            ' node that still belongs to the temporary document, so it must be imported before
            ' another document can use it.
            Dim FirstChild = doc.FirstChild
            doc.RemoveChild(FirstChild)
            Return FirstChild
        End Using
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Function toXElement(element As XmlNode) As XElement

        Dim doc As New XDocument()
        Using xmlWriter As XmlWriter = doc.CreateWriter()
            ' The node is written into the empty XDocument, and its root becomes the returned
            ' element.
            element.WriteTo(xmlWriter)
        End Using

        Return doc.Root
    End Function


End Module
