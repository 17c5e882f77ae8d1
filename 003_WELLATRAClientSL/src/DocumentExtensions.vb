Imports System.ComponentModel
Imports System.Globalization
Imports System.Linq.Expressions
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Linq

Public Module DocumentExtensions

#Region "Extensions"

    <Extension()>
    Public Function ToDictionary(_value As DataRow) As Dictionary(Of String, Object)
        ' Keys are the table's column names, which are unique in a DataTable, so no duplicate key
        ' arises. Null cells come through as DBNull.Value, not Nothing.
        Return _value.Table.Columns.Cast(Of DataColumn).ToDictionary(Function(m) m.ColumnName, Function(m) _value.Item(m.ColumnName))
    End Function

    <Extension()>
    Public Function ToNullIfTooEarlyForDb(_value As Date) As Date?
        ' The test is strictly greater, so a value equal to the SqlDateTime minimum also returns
        ' Nothing, as does Date.MinValue.
        If _value > CType(SqlTypes.SqlDateTime.MinValue, Date) Then
            Return _value
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Работаем аналогично GetValue в обычном классе Dictionary, только здесь есть второй необязательный параметр, 
    ''' содержащий значение по умолчанию, которое будет возвращено, если ключ не найден
    ''' </summary>
    ''' <param name="_dict">Объявленный словарь</param>
    ''' <param name="_key">Ключ словаря</param>
    ''' <param name="_defautlValue">Значение по умолчанию (если в словаре по ключу не будет найдено соответсвий)</param>
    <Extension()>
    Public Function getValue(Of T1, T2)(ByVal _dict As Dictionary(Of T1, T2), ByVal _key As T1, Optional ByVal _defautlValue As T2 = Nothing) As T2
        ' A missing key returns the default, which is Nothing unless the caller passes one.
        If _dict.ContainsKey(_key) Then
            Return _dict.Item(_key)
        End If
        Return _defautlValue
    End Function

    <Extension()>
    Public Function ToStartOfTheDay(_value As DateTime) As DateTime
        ' Hours, minutes, seconds and their fractions are subtracted, so 14:35:20.123 becomes
        ' 00:00:00 on the same date. Kind is unchanged.
        _value = _value.AddTicks((_value.Ticks Mod TimeSpan.TicksPerMinute) * -1)
        _value = _value.AddMinutes(_value.Minute * -1)
        _value = _value.AddHours(_value.Hour * -1)
        Return _value
    End Function

    <Extension()>
    Public Function ToEndOfTheday(_value As DateTime) As DateTime
        ' This is midnight plus one day minus one second, so 14:35:20 gives 23:59:59 on the same
        ' date.
        Return _value.ToStartOfTheDay.AddDays(1).AddSeconds(-1)
    End Function
    ''' <summary>
    ''' Возвращает строковое значение для вывода денежных значений с валютой
    ''' </summary>
    ''' <param name="_value">Денежное значение</param>
    ''' <param name="memberName">Значение валюты (по умолчанию берется РУБ)</param>
    ''' <param name="NullFormat">Значение необходимо формировать в случаем, если первый параметр содержит нулевое значение (если не задано, то вернется пустая строка)</param>
    <Extension()>
    Public Function toCurrencyString(_value As Decimal, Optional ByVal memberName As String = Nothing, Optional ByVal NullFormat As String = Nothing) As String
        ' String comparison with = treats Nothing and "" as equal, so an empty code also falls
        ' back to RUB.
        If memberName = Nothing Then : memberName = [Enum].GetName(GetType(Iso4217), Iso4217.RUB) : End If
        ' Zero uses NullFormat only when one is given. Otherwise zero is formatted like any other
        ' amount.
        If NullFormat IsNot Nothing AndAlso _value = 0 Then : Return NullFormat : End If

        memberName = Trim(memberName)
        Dim _cultures = CultureInfo.GetCultures(CultureTypes.SpecificCultures)
        ' This scans specific cultures for the first region whose ISO code matches exactly, with
        ' case significant.
        Dim cinfos = From _i In _cultures Select d = New RegionInfo(_i.Name) Where d.ISOCurrencySymbol = memberName Take 1
        Dim regionINfo = (From d In cinfos Select d).FirstOrDefault

        If regionINfo IsNot Nothing Then
            ' N uses the current culture, so 1234.5 under en-US shows as "1,234.50" followed by
            ' the symbol of the first matching region.
            Return String.Format("{1:N} {0}", regionINfo.CurrencySymbol, _value)
        Else
            ' With no matching region, the trimmed code itself is shown after the number.
            Return String.Format("{1:N} {0}", memberName, _value)
        End If
    End Function

    ''' <summary>
    ''' Сортировка IQueryable
    ''' </summary>
    ''' <typeparam name="T">Query.First.GetType</typeparam>
    ''' <param name="query">Query</param>
    ''' <param name="memberName">Наименование сортируемого поля</param>
    ''' <returns></returns>
    <Extension()>
    Public Function OrderBy(Of T)(query As IQueryable(Of T), memberName As String) As IOrderedQueryable(Of T)
        Dim parameters = New ParameterExpression() {Expression.Parameter(GetType(T), "")}
        ' memberName must name a public instance property of T, with case significant. Otherwise
        ' propInfo is Nothing and the next statement throws.
        Dim propInfo = GetType(T).GetProperty(memberName)

        ' This builds a Queryable.OrderBy call with the lambda x => x.Property, so the provider
        ' can translate it. Nothing is sorted until the query runs.
        Return CType(query.Provider.CreateQuery(
                        Expression.Call(
                            GetType(Queryable), "OrderBy", New Type() {GetType(T), propInfo.PropertyType},
                            {query.Expression, _
                            Expression.Lambda(Expression.[Property](parameters(0), propInfo), parameters)}
                        ) _
                    ), IOrderedQueryable(Of T))
    End Function

    <Extension()>
    Public Function OrderByDescending(Of T)(query As IQueryable(Of T), memberName As String) As IOrderedQueryable(Of T)
        Dim parameters = New ParameterExpression() {Expression.Parameter(GetType(T), "")}

        ' The same rule as in OrderBy applies: an unknown name leaves propInfo Nothing.
        Dim propInfo = GetType(T).GetProperty(memberName)

        Return CType(query.Provider.CreateQuery(
                    Expression.Call(
                        GetType(Queryable), "OrderByDescending", New Type() {GetType(T), propInfo.PropertyType},
                        {query.Expression, _
                         Expression.Lambda(Expression.[Property](parameters(0), propInfo), parameters)}
                    ) _
                ), IOrderedQueryable(Of T))
    End Function
    ''' <summary>
    ''' Вовращает дату в формате короткой записи, если дата не равно Nothing, иначе тире
    ''' </summary>
    ''' <param name="_data">Дата</param>
    ''' <returns>String</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function ToShortDateString(_data As Date?) As String
        ' The short date pattern comes from the current culture.
        If _data.HasValue Then : Return _data.Value.ToShortDateString : End If
        Return "-"
    End Function

    <Extension()>
    Public Function ToXmlDocument(xDocument As XDocument) As XmlDocument
        Dim xmlDocument As New XmlDocument()
        Using xmlReader As XmlReader = xDocument.CreateReader()
            xmlDocument.Load(xmlReader)
        End Using
        ' Elements without a namespace under a default-namespaced parent get xmlns="" when
        ' converted. Without it, setting InnerXml reparses the whole document, so those elements
        ' take the enclosing default namespace.
        xmlDocument.InnerXml = xmlDocument.InnerXml.Replace("xmlns=""""", "")
        Return xmlDocument
    End Function

    <Extension()>
    Public Sub LoadXmlExt(xmlDocument As XmlDocument, _content As String)
        ' LoadXml rejects a start tag that repeats an attribute, so repeats are removed first.
        xmlDocument.LoadXml(RemoveDublicateAttributeRaw(_content))
    End Sub

    ''' <summary>
    ''' Удаление дубликатов атрибутов из xml строки. В .Net при создании xml, атрибуты продублированные повторяются
    ''' </summary>
    ''' <param name="_content">Проверяемая строка</param>
    ''' <remarks>На входе xmlDocument.InnerXml или Xml-строка</remarks>
    ''' <returns>XML строка после обработки</returns>
    ''' <remarks>http://codereview.stackexchange.com/questions/31191/self-made-xml-parser-dom-with-regexp-vb-net</remarks>
    <Extension()>
    Public Function RemoveDublicateAttributeRaw(_content As Object) As String
        Dim _c = _content
        Dim ReNodeBodyR As String = "(<[^\/][^>]*?>)"
        Dim ReAtribusR As String = "([\w:]+)=['\w\S""]+[^>]"

        ' Only start tags match, since closing tags begin with "</".
        For Each m As Match In Regex.Matches(_content, ReNodeBodyR)
            Dim _item = m.Value
            Dim _rep = m.Value
            For Each ms As Match In Regex.Matches(_item, ReAtribusR)
                ' An attribute is removed when its name occurs again later in the tag as an
                ' attribute name, so the last occurrence is kept: <a x="1" x="2"> becomes <a x="2">.
                _rep = Regex.Replace(_rep, "(" & Regex.Escape(ms.Value) & ")(?=(\s|.)*(?<=\s)" & Regex.Escape(ms.Value.Split("=")(0)) & "=)", "")
            Next
            If _item <> _rep Then
                ' String.Replace changes every identical tag text in the content, not only this
                ' match.
                _c = _c.Replace(_item, _rep)
            End If
        Next
        Return _c
    End Function

    <Extension()>
    Public Function ToXDocument(xmlDocument As XmlDocument) As XDocument
        Using nodeReader As New XmlNodeReader(xmlDocument)
            ' Nodes before the root element, such as the declaration or leading comments, are
            ' skipped.
            nodeReader.MoveToContent()
            Return XDocument.Load(nodeReader)
        End Using
    End Function

    <Extension()>
    Public Sub ImportAndAppend(xmlDocument As XmlNode, _node As XmlNode)
        ' A document can hold only one element, so the node goes under its root element, which
        ' must exist. ImportNode is needed because a node from another document cannot be appended
        ' directly.
        If xmlDocument.NodeType = XmlNodeType.Document Then
            Dim N As XmlNode = CType(xmlDocument, XmlDocument).ImportNode(_node, True)
            CType(xmlDocument, XmlDocument).DocumentElement.AppendChild(N)
        Else
            Dim n As XmlNode = xmlDocument.OwnerDocument.ImportNode(_node, True)
            xmlDocument.AppendChild(n)
        End If
    End Sub

    <Extension()>
    Public Sub ImportAndAppend(xmlDocument As XmlNode, _node As String)
        ' Setting InnerXml reparses all children, so earlier references to child nodes no longer
        ' point into the tree. The markup must be a well-formed fragment.
        xmlDocument.InnerXml &= _node
    End Sub
    ''' <summary>
    ''' Поиск списка XMLElememt в XML-ноде
    ''' </summary>
    ''' <param name="xmlDocument">Корневая нода, по которой производить поиск</param>
    ''' <param name="_path">Текстовое выражение Xpath</param>
    ''' <returns></returns>
    <Extension()>
    Public Function SelectNodesExtra(xmlDocument As XmlNode, _path As String) As XmlNodeList
        Return xmlDocument.SelectNodes(API.XMLSerialization.xPathExta(_path, ""))
    End Function

    <Extension()>
    Public Function SelectSingleNodeExtra(xmlDocument As XmlNode, _path As String, Optional _where As String = "") As XmlNode
        Return xmlDocument.SelectSingleNode(API.XMLSerialization.xPathExta(_path, _where))
    End Function

    ''' <summary>
    ''' Вызов Xmlserialization.GetXMLNodeValue в виде метода расширения класса XmlNode
    ''' </summary>
    ''' <param name="xmlDocument"></param>
    ''' <param name="_atrName"></param>
    ''' <param name="_defReturn"></param>
    ''' <param name="_AsText"></param>
    ''' <param name="ThrowError"></param>
    ''' <returns>Возвращает строковое значение ноды. Попытка привести тип</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function GetXMLNodeValue(xmlDocument As XmlNode, _atrName As String, Optional _defReturn As String = Nothing, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As String
        Return API.XMLSerialization.GetXMLNodeValue(xmlDocument, _atrName, _defReturn, _AsText, ThrowError)
    End Function

    ''' <summary>
    ''' Вызов Xmlserialization.GetXMLNodeValue(Of T) в виде метода расширения класса XmlNode с возвратом значения заданного типа
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="xmlDocument"></param>
    ''' <param name="_atrName"></param>
    ''' <param name="_defReturn"></param>
    ''' <param name="_AsText"></param>
    ''' <param name="ThrowError"></param>
    ''' <returns>Возаращает значение ноды, приведенное к заданному типу</returns>
    ''' <remarks></remarks>
    <Extension()>
    Public Function GetXMLNodeValue(Of T)(xmlDocument As XmlNode, _atrName As String, _defReturn As T, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As T
        Return API.XMLSerialization.GetXMLNodeValue(Of T)(xmlDocument, _atrName, _defReturn, _AsText, ThrowError)
    End Function
    ''' <summary>
    ''' Возвращает список значений указанного элемента xml, по указанному в _atrName xpath. При передаче неверного xpath возвращается пустой список
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="_node">Искомая node</param>
    ''' <param name="_atrName">xpath</param>
    ''' <param name="_defReturn">Вовращаемое значение по умолчанию. Устанавливается, если объявлена внутренним Exception и значение -Nothing-</param>
    ''' <param name="_AsText">Возвращать как текст внутреннего выражения значени ноды (innerText), если False, то innerXml</param>
    ''' <param name="ThrowError"></param>
    ''' <returns>Список полученных полей нужного типа</returns>
    ''' <example>var allNnumber = XmlNode.GetXMLNodeValues(Of Integer)("item")</example>
    ''' <remarks></remarks>
    <Extension()>
    Public Function GetXMLNodeValues(Of T)(_node As XmlNode, _atrName As String, Optional _defReturn As String = Nothing, Optional _AsText As Boolean = False, Optional ThrowError As String = Nothing) As List(Of T)
        API.XMLSerialization.xPathExta(_atrName, "")
        Dim rst = From _elem In _node.SelectNodes(_atrName).Cast(Of Object)() Select _elem
        Dim rt = rst.Select(Function(m As Object) As Object
                                If m IsNot Nothing Then
                                    Dim d As String = ""
                                    If _AsText Then
                                        d = m.InnerText
                                    Else
                                        d = m.InnerXml
                                    End If
                                    Try
                                        Try
                                            ' The current culture is tried first, so "1,5" reads
                                            ' as a Decimal under a comma-decimal culture. The
                                            ' invariant form is the fallback.
                                            Return TypeDescriptor.GetConverter(GetType(T)).ConvertFromString(d)
                                        Catch ex As Exception
                                        End Try
                                        Return TypeDescriptor.GetConverter(GetType(T)).ConvertFromInvariantString(d)
                                    Catch ex As Exception
                                        Return CType(CObj(_defReturn), T)
                                    End Try
                                Else
                                    Return If(_defReturn, "")
                                End If
                            End Function).ToList
        Return rt.Cast(Of T)().ToList
    End Function

    <Extension()>
    Public Function GetXElement(xmlDocument As XmlNode, _atrName As String) As XElement
        Dim rst As XElement = Nothing
        ' Any failure reading or parsing the value yields Nothing instead of an exception.
        Try
            rst = XElement.Parse(API.XMLSerialization.GetXMLNodeValue(xmlDocument, _atrName, Nothing, False, Nothing))
        Catch
            rst = Nothing
        End Try
        Return rst
    End Function

    <Extension()>
    Public Function ToXmlNode(element As XElement) As XmlNode
        Dim node As XmlNode
        Using reader As XmlReader = element.CreateReader()
            Dim doc As New XmlDocument()
            doc.Load(reader)
            node = doc.FirstChild
            ' The node is detached, but its OwnerDocument is still this temporary document. A
            ' caller must import it before appending it elsewhere.
            doc.RemoveChild(node)
            Return node
        End Using

    End Function

    <Extension()>
    Public Function toXElement(element As XmlNode) As XElement
        Dim doc As New XDocument()
        Using writer As XmlWriter = doc.CreateWriter()
            element.WriteTo(writer)
        End Using
        Return doc.Root
    End Function
#End Region

End Module
