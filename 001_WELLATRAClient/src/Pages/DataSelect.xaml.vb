' A page that lists any collection in a DataGrid, lets the user narrow it with a search box, and
' returns the chosen row in Result when OK is pressed. The Data setter wraps the source in a
' CollectionViewSource; cw_Filter decides row visibility each time a text change refreshes the
' view.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Reflection

Namespace Pages
    Public Class DataSelect
        Inherits Page

        Dim WithEvents cw As New CollectionViewSource()

        Public Property Data() As Object
            Set(value As Object)
                ' Dictionary rows are key/value pairs whose Key column is dropped during column
                ' generation. Only the value column remains, so a header adds nothing.
                If TypeOf value Is IDictionary Then
                    Me.DataGrid.HeadersVisibility = Controls.DataGridHeadersVisibility.None
                Else
                    Me.DataGrid.HeadersVisibility = Controls.DataGridHeadersVisibility.Column
                End If

                ' Because cw is WithEvents, assigning a new source moves the Filter handler to it,
                ' so filtering applies to the new view.
                cw = New CollectionViewSource With {.Source = value}
                Me.DataGrid.ItemsSource = cw.View

            End Set
            Get
                ' Returns the filtered view, not the object that was assigned.
                Return Me.DataGrid.ItemsSource
            End Get
        End Property

        Public Property Result() As Object = Nothing

        Private Sub BTN_OK_Click(sender As Object, e As RoutedEventArgs) Handles BTN_OK.Click
            ' The page must be hosted in a window shown with ShowDialog, because setting
            ' DialogResult requires a modal window.
            Dim currentWindow As Window = Window.GetWindow(Me)
            ' With no row selected, Result is Nothing while DialogResult is still True.
            Me.Result = Me.DataGrid.SelectedItem
            currentWindow.DialogResult = True
            currentWindow.Close()
        End Sub

        Private Sub DataGrid_AutoGeneratingColumn(sender As Object, e As DataGridAutoGeneratingColumnEventArgs) Handles DataGrid.AutoGeneratingColumn
            ' For a dictionary this removes the Key column; for other rows it hides any Key or ID
            ' property.
            If e.PropertyName = "Key" Or e.PropertyName = "ID" Then
                e.Cancel = True
            End If
        End Sub

        Private Sub tbSearch_TextChanged(sender As Object, e As TextChangedEventArgs) Handles tbSearch.TextChanged
            ' Refresh reruns cw_Filter for every item. Selecting the first remaining row then lets
            ' OK take the top match.
            cw.View.Refresh()

            If Me.DataGrid.HasItems Then
                Me.DataGrid.SelectedIndex = 0
            End If
        End Sub

        Private Sub tbSearch_TextInput(sender As Object, e As Windows.Input.TextCompositionEventArgs) Handles tbSearch.TextInput
            Me.DataGrid.ItemsSource = cw.View
        End Sub

        Private Sub cw_Filter(sender As Object, e As FilterEventArgs) Handles cw.Filter
            If tbSearch.Text.Length = 0 Then
                e.Accepted = True
            Else
                ' A row matches if any property's text contains the search text, ignoring case.
                ' The properties are those the grid shows (a row view's columns, no indexers).
                ' Properties that are Nothing never match.
                Dim props As ComponentModel.PropertyDescriptorCollection = ComponentModel.TypeDescriptor.GetProperties(e.Item)
                For Each prop As ComponentModel.PropertyDescriptor In props
                    Dim value As Object = prop.GetValue(e.Item)
                    ' Example: the search "ab" matches a value whose text is "xABy", because both
                    ' sides are lowered before Contains.
                    If value IsNot Nothing AndAlso value.ToString().ToLower.Contains(Me.tbSearch.Text.ToLower) Then
                        e.Accepted = True
                        Return
                    End If
                Next
                e.Accepted = False
            End If
        End Sub

    End Class
End Namespace
