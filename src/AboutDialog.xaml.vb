Imports System.Windows
Imports System.Windows.Controls

Partial Public Class AboutDialog
    Inherits ChildWindow

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Setting DialogResult closes the ChildWindow and reports True to its caller.
    ''' </summary>
    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles OKButton.Click
        Me.DialogResult = True
    End Sub
End Class
