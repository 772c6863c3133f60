' Rich text editor whose public changed flag starts false and becomes true at the first text input
' event.
Imports System.Windows.Controls

Public Class DocumentEditor
    Inherits RichTextBox

    Public FileChanged As Boolean

    Public Sub New()
        FileChanged = False
    End Sub

    Private Sub DocumentEditor_TextInput(sender As Object, e As System.Windows.Input.TextCompositionEventArgs) Handles Me.TextInput
        If FileChanged = False Then
            FileChanged = True
        End If
    End Sub
End Class
