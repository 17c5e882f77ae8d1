' WPF Page subclass adding help-link and caption strings, both defaulting to empty.
Imports System.Windows.Controls

Public Class xPage
    Inherits Page
    Public Property HelpLink As String = ""
    Public Property Caption As String = ""

End Class
