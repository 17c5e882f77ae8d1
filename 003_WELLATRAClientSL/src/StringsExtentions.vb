''' <summary>
''' String extension methods: XML text escaping and unescaping through a throwaway XmlDocument node,
''' fixed-size splitting, safe left truncation, and appending timestamped lines to a log string held
''' by reference.
''' </summary>
Public Module StringsExtentions

    <System.Runtime.CompilerServices.Extension()> _
    Public Function XmlEscape(unescaped As String) As String
        Dim doc As New Xml.XmlDocument()
        Dim node As Xml.XmlNode = doc.CreateElement("root")
        ' Setting InnerText and reading InnerXml makes the XML writer do the escaping: "a<b&c"
        ' becomes "a&lt;b&amp;c".
        node.InnerText = unescaped
        Return node.InnerXml
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function XmlUnescape(escaped As String) As String
        Dim doc As New Xml.XmlDocument()
        Dim node As Xml.XmlNode = doc.CreateElement("root")
        ' The input is parsed as markup, so malformed XML throws. Any child elements are flattened
        ' into their concatenated text.
        node.InnerXml = escaped
        Return node.InnerText
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function SplitInParts(s As String, partLength As Integer) As IEnumerable(Of String)
        Dim i As Integer = 0
        Dim result = New List(Of String)()
        While i < s.Length
            ' The final part is shorter when the length isn't a multiple: "abcdefg" with 3 gives
            ' "abc", "def", "g".
            result.Add(s.Substring(i, Math.Min(partLength, s.Length - i)))
            i += partLength
        End While
        Return result
    End Function

    ''' <summary>
    ''' Получить подстроку указанной размерности ("ПЕРВАЯ ЧЕТВЁРТАЯ" -> "ПЕРВ")
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function LeftMax(s As String, maxLengh As Integer) As String
        ' "abcdef" with 4 gives "abcd"; "ab" with 4 gives "ab".
        Return Left(s, Math.Min(maxLengh, s.Length))
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddTextLine(ByRef s As String, Text As String, Optional AddTime As Boolean = False) As String
        ' Because s is ByRef, the caller's variable is updated as well as returned. A newline is
        ' always added first, so text that starts empty begins with a blank line. The time prefix
        ' uses a 24-hour clock.
        s = s & vbNewLine & If(AddTime, DateAndTime.Now.ToString("dd.MM.yyyy HH:mm") & ">  ", "") & Text
        Return s
    End Function

    <System.Runtime.CompilerServices.Extension()> _
    Public Function AddTextLineWithTime(ByRef s As String, Text As String) As String
        Return s.AddTextLine(Text, True)
    End Function


End Module
