' Stand-in for the apps service (the project's contract IFenverelServiceST, at
' /Service/AppsService.svc and /Service/FenverelServiceST.svc): logs traces to traces.log, gives
' its own clock in the time tokens, answers update checks from updates/ and, as the licence
' server, refuses every licence and activation operation.

<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single, ConcurrencyMode:=ConcurrencyMode.Multiple, AddressFilterMode:=AddressFilterMode.Any)>
Public Class AppsService
    Implements IFenverelServiceST

    ' The key placeholders the clients use for the same exchanges: 003 API/appsWebApi.vb (traces,
    ' time tokens V2/V3, usage) and 001 Application.CurrentDate (GetTimeToken).
    Private Const TraceKey As String = "TRACE_KEY_PLACEHOLDER"
    Private Const TimeRequestKey As String = "TIME_REQUEST_KEY_PLACEHOLDER"
    Private Const TimeResponseKey As String = "TIME_RESPONSE_KEY_PLACEHOLDER"
    Private Const UsageKey As String = "USAGE_KEY_PLACEHOLDER"
    Private Const TimeTokenKey As String = "<time-token-key>"

    Private Const Refusal As String = "Лицензия не выдана: сервер лицензий отказал"

    Private ReadOnly _store As Store

    Public Sub New(store As Store)
        _store = store
    End Sub

    ''' <summary>The text decrypted with the key, or as it came when it was not encrypted with it.</summary>
    Private Shared Function Open(text As String, key As String) As String
        Try
            Return New SimplyCryptAES().Decrypt(text, key)
        Catch ex As Exception
            Return text
        End Try
    End Function

    Public Function GetTimeToken() As String Implements IFenverelServiceST.GetTimeToken
        Dim time = Date.Now.ToString("s")
        _store.Log("GetTimeToken -> " & time)
        Return New SimplyCryptAES().Encrypt(time, TimeTokenKey)
    End Function

    Public Function GetTimeTokenV2(GK As String) As String Implements IFenverelServiceST.GetTimeTokenV2
        Return TimeToken("GetTimeTokenV2", GK, Date.Now)
    End Function

    Public Function GetTimeTokenV3(GK As String) As String Implements IFenverelServiceST.GetTimeTokenV3
        Return TimeToken("GetTimeTokenV3", GK, Date.UtcNow)
    End Function

    ''' <summary>
    ''' The client's stamp comes encrypted with the request key; the time goes back encrypted with
    ''' the response key followed by that stamp, as appsWebApi.GetSrvT/GetSrvTUTC decrypt it.
    ''' </summary>
    Private Function TimeToken(op As String, GK As String, time As Date) As String
        Dim stamp = New SimplyCryptAES().Decrypt(GK, TimeRequestKey)
        Dim text = time.ToString("s")
        _store.Log(op & " stamp=" & stamp & " -> " & text)
        Return New SimplyCryptAES().Encrypt(text, TimeResponseKey & stamp)
    End Function

    Public Sub traceErr(__caller As String, _comp As String, _ex As String) Implements IFenverelServiceST.traceErr
        _store.Log("traceErr caller=" & __caller & " comp=" & Open(_comp, TraceKey) & vbLf & _ex)
    End Sub

    Public Sub TraceErrV2(__caller As String, _ex As String) Implements IFenverelServiceST.TraceErrV2
        _store.Log("TraceErrV2 caller=" & Open(__caller, TraceKey) & vbLf & _ex)
    End Sub

    Public Sub traceLog(__caller As String, _comp As String, _ex As String) Implements IFenverelServiceST.traceLog
        _store.Log("traceLog caller=" & __caller & " comp=" & Open(_comp, TraceKey) & vbLf & _ex)
    End Sub

    Public Sub TraceInfo(_caller As String, _event As String, obj_ As String) Implements IFenverelServiceST.TraceInfo
        _store.Log("TraceInfo caller=" & _caller & " event=" & _event & vbLf & obj_)
    End Sub

    Public Function CheckForUpdate(_caller As String) As IFenverelServiceSTUpdateInfo Implements IFenverelServiceST.CheckForUpdate
        _store.Log("CheckForUpdate caller=" & _caller)
        Return NewestUpdate(False)
    End Function

    Public Function CheckForUpdateV2(_data As IFenverelServiceSTUpdateInfoData) As IFenverelServiceSTUpdateInfo Implements IFenverelServiceST.CheckForUpdateV2
        _store.Log("CheckForUpdateV2 key=" & _data?.key & " beta=" & _data?.beta)
        Return NewestUpdate(_data IsNot Nothing AndAlso _data.beta)
    End Function

    ''' <summary>
    ''' The package of updates/ (and updates/beta/ for a beta check) with the highest version in
    ''' its name, with the address where this program serves it; Nothing when there is none.
    ''' </summary>
    Private Function NewestUpdate(beta As Boolean) As IFenverelServiceSTUpdateInfo
        Dim best As Version = Nothing
        Dim bestName As String = Nothing
        For Each d In If(beta, {"", "beta"}, {""})
            Dim dir = Path.Combine(_store.Root, "updates", d)
            If Not Directory.Exists(dir) Then Continue For
            For Each f In Directory.GetFiles(dir)
                Dim v As Version = Nothing
                If Version.TryParse(Path.GetFileNameWithoutExtension(f), v) AndAlso (best Is Nothing OrElse v > best) Then
                    best = v
                    bestName = If(d = "", "", d & "/") & Path.GetFileName(f)
                End If
            Next
        Next
        If best Is Nothing Then Return Nothing
        Dim via = OperationContext.Current.IncomingMessageProperties.Via
        Return New IFenverelServiceSTUpdateInfo With {.Ver = best.ToString(), .Uri = via.GetLeftPart(UriPartial.Authority) & "/updates/" & Uri.EscapeUriString(bestName)}
    End Function

    ' The licence server: every licence and activation operation is refused.

    Public Function UseProduct(_data As String) As String Implements IFenverelServiceST.UseProduct
        Dim message = JsonConvert.DeserializeObject(Of IFenverelServiceSTUseProductMessage)(New SimplyCryptAES().Decrypt(_data, UsageKey))
        _store.Log("UseProduct refused: " & JsonConvert.SerializeObject(message))
        Dim answer As New IFenverelServiceSTUseProductResponce With {.IsError = True, .ErrorText = Refusal, .LeftUseage = 0}
        Return New SimplyCryptAES().Encrypt(JsonConvert.SerializeObject(answer), UsageKey & message._GK)
    End Function

    Public Function UseProductHidden(_data As IFenverelServiceSTUseProductMessage) As IFenverelServiceSTUseProductResponce Implements IFenverelServiceST.UseProductHidden
        _store.Log("UseProductHidden refused: " & JsonConvert.SerializeObject(_data))
        Return New IFenverelServiceSTUseProductResponce With {.IsError = True, .ErrorText = Refusal, .LeftUseage = 0}
    End Function

    Public Function ActivateProduct(UID As Guid, OrgSKEY As String, ProjectSKEY As String, ContSKEY As Guid) As IFenverelServiceSTActivateProductResponse Implements IFenverelServiceST.ActivateProduct
        _store.Log("ActivateProduct refused: UID=" & UID.ToString() & " Org=" & OrgSKEY & " Project=" & ProjectSKEY & " Cont=" & ContSKEY.ToString())
        Return New IFenverelServiceSTActivateProductResponse With {.IsError = True, .ErrorText = Refusal}
    End Function

    Public Function OneSProductUse(_data As IFenverelServiceSTOneSProductUseMessage) As IFenverelServiceSTOneSProductUseResponce Implements IFenverelServiceST.OneSProductUse
        _store.Log("OneSProductUse refused: " & JsonConvert.SerializeObject(_data))
        Throw New FaultException(Refusal)
    End Function

    Public Function SVH_ProductUse(_data As String) As String Implements IFenverelServiceST.SVH_ProductUse
        _store.Log("SVH_ProductUse refused: " & _data)
        Throw New FaultException(Refusal)
    End Function

    ' Not called by the project.

    Public Function GetContracts(_message As String) As Dictionary(Of Object, Object) Implements IFenverelServiceST.GetContracts
        Throw New NotSupportedException("GetContracts of the apps service is not called by the project")
    End Function

    Public Function SESSendMessage(_OK As String, _CK As String, _PK As String, _m As IFenverelServiceSTMessageBody) As Single Implements IFenverelServiceST.SESSendMessage
        Throw New NotSupportedException("SESSendMessage is not called by the project")
    End Function

    Public Function GetProjectNews(_data As String) As String Implements IFenverelServiceST.GetProjectNews
        Throw New NotSupportedException("GetProjectNews is not called by the project")
    End Function
End Class
