' Start page shown with the main menu visible and no sub-menu buttons. The constructor only loads
' the XAML, sets the caption and raises MenuChanged with itself as sender.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports System.Data.SqlClient
Public Class PageMain : Inherits xPage : Implements IxPage

    Public Property onPageClose As Action Implements IxPage.onPageClose
    Public Event MenuChanged(sender As Object) Implements IxPage.MenuChanged
    Public Event Notification As IxPage.NotificationEventHandler Implements IxPage.Notification
    Public Property MenuMainHide As Boolean = False Implements IxPage.MenuMainHide
    Public Property MenuSub As New List(Of UIElement) Implements IxPage.MenuSub

    Sub New()
        InitializeComponent()

        Me.Caption = "Приступая к работе"

        RaiseEvent MenuChanged(Me)
    End Sub
End Class
