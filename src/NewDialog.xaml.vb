' Child window that closes with a true result on OK and a false one on Cancel, so callers can tell
' which button dismissed it.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class NewDialog
    Inherits ChildWindow

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles OKButton.Click
        Me.DialogResult = True
    End Sub

    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles CancelButton.Click
        Me.DialogResult = False
    End Sub
End Class
