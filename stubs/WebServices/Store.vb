' Stand-in for the wellaTra web service and the apps service: the folder they work from.
' records/   one file per call, with its arguments and what the project's encoding wrapped, decoded
' requests/<client id>/*.json   server requests queued for a client (ServerRequestsItem as JSON),
'            moved to requests/<client id>/handed/ once handed out
' results/<client id>/   the results the client sent back, one file per request and status
' answers/<msgType>.xml  plugInCall answers kept by message type
' data/<operation>.json  the answers of the data operations (GetEDCodes, GetSettings, ...)
' updates/   update packages, named by their version (1.2.3.4.zip), served under /updates/
' traces.log the apps service's error traces, logs and time token requests

''' <summary>
''' The folder of the stand-in and the decoding of what the project's own code encodes.
''' </summary>
Public Class Store
    ''' <summary>The key placeholder that 002 CalculatorService.EncodeData and DeEncodeData share.</summary>
    Private Const SharedKey As String = "YOUR_SHARED_KEY"

    Public ReadOnly Root As String
    Private ReadOnly _lock As New Object
    Private _seq As Integer

    Public Sub New(root As String)
        Me.Root = Path.GetFullPath(root)
        For Each d In {"records", "requests", "results", "answers", "data", "updates"}
            Directory.CreateDirectory(Path.Combine(Me.Root, d))
        Next
    End Sub

    ''' <summary>
    ''' The reverse of CalculatorService.EncodeData, by the rule of its DeEncodeData: the last four
    ''' characters are the clear suffix, the key is the hour stamp, the suffix and the shared key;
    ''' the previous stamp is tried in minutes 0-9 and the next one after minute 40. Nothing when
    ''' the text was not encoded that way.
    ''' </summary>
    Public Shared Function DeEncode(data As String) As String
        If data Is Nothing OrElse data.Length <= 4 Then Return Nothing
        Dim ps = Right(data, 4)
        Dim body = Left(data, data.Length - 4)
        Dim stamps As New List(Of String) From {SimplyCryptAES.GetTimeStamp}
        If Now.ToUniversalTime.Minute < 10 Then
            stamps.Add(SimplyCryptAES.GetTimeStampPrev)
        ElseIf Now.ToUniversalTime.Minute > 40 Then
            stamps.Add(SimplyCryptAES.GetTimeStampNext)
        End If
        For Each stamp In stamps
            Try
                Return New SimplyCryptAES().Decrypt(body, stamp + ps + SharedKey)
            Catch ex As Exception
            End Try
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the call to records/ and returns each argument decoded where the project's encoding
    ''' wrapped it, else as it came. args holds name, value, name, value, ...
    ''' </summary>
    Public Function Record(op As String, ParamArray args() As String) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)
        Dim rec As New JObject From {{"operation", op}, {"time", Date.Now.ToString("o")}}
        For i = 0 To args.Length - 2 Step 2
            Dim decoded = DeEncode(args(i + 1))
            rec(args(i)) = args(i + 1)
            If decoded IsNot Nothing Then rec(args(i) & ".decoded") = decoded
            values(args(i)) = If(decoded, args(i + 1))
        Next
        Save(Path.Combine("records", Date.Now.ToString("yyyyMMdd-HHmmss-fff") & "-" & NextSeq() & "-" & op & ".json"), rec.ToString())
        Return values
    End Function

    ''' <summary>The first value that is a JSON object holding the given member, read as T.</summary>
    Public Shared Function ObjectOf(Of T As Class)(values As IEnumerable(Of String), member As String) As T
        For Each v In values
            Try
                Dim o = JObject.Parse(v)
                If o.ContainsKey(member) Then Return o.ToObject(Of T)()
            Catch ex As Exception
            End Try
        Next
        Return Nothing
    End Function

    ''' <summary>The client a call names: the ClientInfoItem among its decoded arguments.</summary>
    Public Shared Function ClientOf(values As Dictionary(Of String, String)) As ClientInfoItem
        Return ObjectOf(Of ClientInfoItem)(values.Values, "Id")
    End Function

    ''' <summary>
    ''' Hands out the requests queued for the client, oldest name first; each gets an id when its
    ''' file has none and moves to handed/.
    ''' </summary>
    Public Function TakeRequests(clientId As String) As List(Of ServerRequestsItem)
        Dim list As New List(Of ServerRequestsItem)
        Dim dir = Path.Combine(Root, "requests", clientId)
        If Not Directory.Exists(dir) Then Return list
        SyncLock _lock
            For Each f In Directory.GetFiles(dir, "*.json").OrderBy(Function(n) n, StringComparer.Ordinal)
                Dim item = JsonConvert.DeserializeObject(Of ServerRequestsItem)(File.ReadAllText(f))
                If item.id = Guid.Empty Then item.id = Guid.NewGuid()
                Directory.CreateDirectory(Path.Combine(dir, "handed"))
                File.WriteAllText(Path.Combine(dir, "handed", item.id.ToString() & ".json"), JsonConvert.SerializeObject(item, Formatting.Indented))
                File.Delete(f)
                list.Add(item)
            Next
        End SyncLock
        Return list
    End Function

    ''' <summary>The text of a file of the folder, Nothing when it is not there.</summary>
    Public Function ReadFile(ParamArray parts() As String) As String
        Dim f = Path.Combine({Root}.Concat(parts).ToArray())
        If File.Exists(f) Then Return File.ReadAllText(f)
        Return Nothing
    End Function

    ''' <summary>data/&lt;op&gt;.json read as T; Nothing when the folder holds no such file.</summary>
    Public Function ReadData(Of T)(op As String) As T
        Dim text = ReadFile("data", op & ".json")
        If text Is Nothing Then Return Nothing
        Return JsonConvert.DeserializeObject(Of T)(text)
    End Function

    Public Sub Save(relative As String, text As String)
        Dim f = Path.Combine(Root, relative)
        SyncLock _lock
            Directory.CreateDirectory(Path.GetDirectoryName(f))
            File.WriteAllText(f, text)
        End SyncLock
    End Sub

    Public Sub Log(line As String)
        SyncLock _lock
            File.AppendAllText(Path.Combine(Root, "traces.log"), Date.Now.ToString("o") & " " & line & Environment.NewLine)
        End SyncLock
    End Sub

    Public Function NextSeq() As String
        Return Threading.Interlocked.Increment(_seq).ToString("D5")
    End Function
End Class
