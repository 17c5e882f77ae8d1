Imports System.Windows
Imports WELLATRA.Client.SL

''' <summary>
''' Activation through the licence server: the organisation and contract keys go to
''' ASC.Activate with this PC's id; only when the server consents are they kept in the settings.
''' </summary>
Public Class ActivationWindow

    Private Sub ActivationWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If SharedObject.AppConfig IsNot Nothing Then
            tbOrgSKEY.Text = SharedObject.AppConfig.MOrkSKEY
            tbContSKEY.Text = SharedObject.AppConfig.ConractSKEY
        End If
    End Sub

    Private Sub btnActivate_Click(sender As Object, e As RoutedEventArgs) Handles btnActivate.Click
        Dim contract As Guid
        If Not Guid.TryParse(tbContSKEY.Text.Trim, contract) Then
            Call (New DialogWindow).ShowMessage("Ключ договора указан неверно.", "Активация", DialogWindow.type.Danger)
            Exit Sub
        End If
        Try
            Dim r = ASC.Activate(tbOrgSKEY.Text.Trim, contract)
            If r.IsError Then
                Call (New DialogWindow).ShowMessage(r.ErrorText, "Активация", DialogWindow.type.Danger)
                Exit Sub
            End If
        Catch ex As Exception
            Call (New DialogWindow).ShowMessage(ex.Message, "Активация", DialogWindow.type.Danger)
            Exit Sub
        End Try
        SharedObject.AppConfig.MOrkSKEY = tbOrgSKEY.Text.Trim
        SharedObject.AppConfig.ConractSKEY = contract.ToString
        SharedObject.AppConfig.ActivationType = Data.Config.AppConfig.ActivationTypes.Auto
        SharedObject.Save()
        DialogResult = True
    End Sub
End Class
