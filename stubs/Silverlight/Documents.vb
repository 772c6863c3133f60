' Stand-in for Silverlight's rich text (RichTextBox, System.Windows.Documents) and its formatting values.
Namespace System.Windows
    Public Class DependencyProperty
        Public Shared ReadOnly UnsetValue As New Object()
    End Class
    Public Enum FontWeight
        Normal
        Bold
    End Enum
    Public NotInheritable Class FontWeights
        Public Const Normal = FontWeight.Normal, Bold = FontWeight.Bold
    End Class
    Public Enum FontStyle
        Normal
        Italic
    End Enum
    Public NotInheritable Class FontStyles
        Public Const Normal = FontStyle.Normal, Italic = FontStyle.Italic
    End Class
    Public Class TextDecorationCollection
    End Class
    Public NotInheritable Class TextDecorations
        Public Shared ReadOnly Underline As New TextDecorationCollection()
    End Class
    Public NotInheritable Class Clipboard
        Public Shared Sub SetText(ByVal text As String)
        End Sub
        Public Shared Function ContainsText() As Boolean
        End Function
        Public Shared Function GetText() As String
        End Function
    End Class
End Namespace
Namespace System.Windows.Input
    Public Class TextCompositionEventArgs
    End Class
End Namespace
Namespace System.Windows.Documents
    Public Class TextPointer
    End Class
    Public Class Inline
        Public Shared ReadOnly FontWeightProperty, FontStyleProperty, TextDecorationsProperty As New DependencyProperty()
    End Class
    Public Class TextSelection
        Public Property Text As String = ""
        Public Sub [Select](ByVal anchorPosition As TextPointer, ByVal movingPosition As TextPointer)
        End Sub
        Public Function GetPropertyValue(ByVal formattingProperty As DependencyProperty) As Object
        End Function
        Public Sub ApplyPropertyValue(ByVal formattingProperty As DependencyProperty, ByVal value As Object)
        End Sub
    End Class
End Namespace
Namespace System.Windows.Controls
    Public Class RichTextBox
        Inherits Control
        Public Property Xaml As String = ""
        Public ReadOnly Property Selection As New Documents.TextSelection()
        Public ReadOnly Property ContentStart As Documents.TextPointer
        Public ReadOnly Property ContentEnd As Documents.TextPointer
    End Class
End Namespace
