Imports WELLATRA.Client.API
Imports WELLATRA.Client.SL

''' <summary>
''' Activation of this PC: the licence server (apps service, ActivateProduct) answers for the
''' organisation and contract kept in the settings, and SequrityCenter checks the serial it
''' returns against this PC and the date.
''' </summary>
Public Class ASC

    Friend Shared Function Activate(orgSKEY As String, contSKEY As Guid) As FenverelServiceST.IFenverelServiceSTActivateProductResponse
        Using apps = appsWebApi.getConnection()
            Return apps.ActivateProduct(SharedObject.PCGuid, orgSKEY, "YOUR_UPDATE_PROJECT_ID", contSKEY)
        End Using
    End Function

    ''' <summary>
    ''' True when activated. Date.MinValue stands for the server's date. Messages are shown only
    ''' when showMessage is True.
    ''' </summary>
    Public Shared Function ValidActivationSilence(showMessage As Boolean, [date] As Date) As Boolean
        Dim cfg = SharedObject.AppConfig
        Dim contract As Guid
        If cfg Is Nothing OrElse String.IsNullOrEmpty(cfg.MOrkSKEY) OrElse Not Guid.TryParse(cfg.ConractSKEY, contract) Then Return False
        If [date] = Date.MinValue Then [date] = Application.CurrentDate()
        Try
            Dim r = Activate(cfg.MOrkSKEY, contract)
            If r.IsError Then
                If showMessage Then MsgBox(r.ErrorText)
                Return False
            End If
            ' AP is the licence period (0 year, 1 half-year, 2 quarter, 3 month), PID the product.
            Return SequrityCenter.SerialIsValid([date], r.SN, CInt(r.AP), "", r.PID, showMessage)
        Catch ex As Exception
            If showMessage Then MsgBox(ex.Message)
            Return False
        End Try
    End Function
End Class
