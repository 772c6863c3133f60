' Tab page that creates its own editor and shows it as the tab's content.
Imports System.Windows.Controls

Public Class DocumentTab
    Inherits TabItem

    Public WithEvents Editor As DocumentEditor

    Public Sub New()
        Editor = New DocumentEditor()
        Me.Content = Editor
    End Sub
End Class
