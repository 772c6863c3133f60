' Displays the assembly's name and version, then closes with a true result when OK is clicked.
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class AboutDialog
    Inherits ChildWindow

    Public Sub New()
        InitializeComponent()
        ' Parses the assembly's full display name so its simple name and version can be read
        ' separately.
        Dim Info As New AssemblyName(GetType(AboutDialog).Assembly.FullName)
        TitleLabel.Content = Info.Name
        VersionLabel.Content = Info.Version.ToString()
    End Sub

    Private Sub OKButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles OKButton.Click
        Me.DialogResult = True
    End Sub
End Class
