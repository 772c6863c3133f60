' Stand-in for Silverlight's rich text (RichTextBox, System.Windows.Documents), its formatting values and
' the clipboard: a document of characters, each with its own formatting, read and written as Xaml.
Imports <xmlns="http://schemas.microsoft.com/winfx/2006/xaml/presentation">
Imports System.Windows.Documents

Namespace Global.System.Windows

    Public Class DependencyProperty
        Public Shared ReadOnly UnsetValue As New Object()
        Friend ReadOnly Name As String
        Friend ReadOnly Values As Object() ' the first is the default

        Friend Sub New(ByVal Name As String, ByVal ParamArray Values As Object())
            Me.Name = Name
            Me.Values = Values
        End Sub

        ' The value named by a Xaml attribute; Nothing gives the default.
        Friend Function Parse(ByVal Text As String) As Object
            Return If(Text Is Nothing, Values(0), Values.Skip(1).First(Function(Value) Value.ToString() = Text))
        End Function
    End Class

    Public Enum FontWeight
        Normal
        Bold
    End Enum

    Public Class FontWeights
        Public Const Normal As FontWeight = FontWeight.Normal, Bold As FontWeight = FontWeight.Bold
    End Class

    Public Enum FontStyle
        Normal
        Italic
    End Enum

    Public Class FontStyles
        Public Const Normal As FontStyle = FontStyle.Normal, Italic As FontStyle = FontStyle.Italic
    End Class

    ' The stand-in knows one decoration.
    Public Class TextDecorationCollection
        Public Overrides Function ToString() As String
            Return "Underline"
        End Function
    End Class

    Public Class TextDecorations
        Public Shared ReadOnly Underline As New TextDecorationCollection()
    End Class

    Public Class Clipboard
        Private Shared Held As String = ""

        ''' <summary>
        ''' Stores any text at once, unlike Silverlight, which allows clipboard access only in a
        ''' user-initiated event and may ask the user's permission first.
        ''' </summary>
        Public Shared Sub SetText(ByVal text As String)
            Held = text
        End Sub

        Public Shared Function ContainsText() As Boolean
            Return Held <> ""
        End Function

        Public Shared Function GetText() As String
            Return Held
        End Function
    End Class

End Namespace

Namespace Global.System.Windows.Input
    Public Class TextCompositionEventArgs
        Inherits RoutedEventArgs
        Public Property Text As String
    End Class
End Namespace

Namespace Global.System.Windows.Documents

    Public Class Inline
        Public Shared ReadOnly FontWeightProperty As New DependencyProperty("FontWeight", FontWeights.Normal, FontWeights.Bold)
        Public Shared ReadOnly FontStyleProperty As New DependencyProperty("FontStyle", FontStyles.Normal, FontStyles.Italic)
        Public Shared ReadOnly TextDecorationsProperty As New DependencyProperty("TextDecorations", Nothing, TextDecorations.Underline)
        Friend Shared ReadOnly Properties As DependencyProperty() = {FontWeightProperty, FontStyleProperty, TextDecorationsProperty}
    End Class

    ' A character of the document with its value of each of Inline.Properties.
    Friend Class Letter
        Friend ReadOnly Character As Char
        Friend ReadOnly Format As Object() = Inline.Properties.Select(Function(P) P.Values(0)).ToArray()

        Friend Sub New(ByVal Character As Char)
            Me.Character = Character
        End Sub
    End Class

    Public Class TextPointer
        Friend ReadOnly Offset As Integer

        Friend Sub New(ByVal Offset As Integer)
            Me.Offset = Offset
        End Sub
    End Class

    Public Class TextSelection
        Private ReadOnly Letters As List(Of Letter)
        Private Start, Length As Integer

        Friend Sub New(ByVal Letters As List(Of Letter))
            Me.Letters = Letters
        End Sub

        Private Function Selected() As List(Of Letter)
            Return Letters.GetRange(Start, Length)
        End Function

        ' Setting replaces the selection with plain text and leaves the caret after it.
        Public Property Text As String
            Get
                Return New String(Selected().Select(Function(L) L.Character).ToArray())
            End Get
            Set(ByVal value As String)
                Letters.RemoveRange(Start, Length)
                Letters.InsertRange(Start, value.Select(Function(C) New Letter(C)))
                Start += value.Length
                Length = 0
            End Set
        End Property

        Public Sub [Select](ByVal anchorPosition As TextPointer, ByVal movingPosition As TextPointer)
            Start = Math.Min(anchorPosition.Offset, movingPosition.Offset)
            Length = Math.Abs(movingPosition.Offset - anchorPosition.Offset)
        End Sub

        ' The value all selected characters share, else UnsetValue.
        Public Function GetPropertyValue(ByVal formattingProperty As DependencyProperty) As Object
            Dim Index = Array.IndexOf(Inline.Properties, formattingProperty)
            Dim Values = Selected().Select(Function(L) L.Format(Index)).Distinct().ToList()
            Return If(Values.Count = 1, Values(0), DependencyProperty.UnsetValue)
        End Function

        Public Sub ApplyPropertyValue(ByVal formattingProperty As DependencyProperty, ByVal value As Object)
            Dim Index = Array.IndexOf(Inline.Properties, formattingProperty)
            For Each L In Selected()
                L.Format(Index) = value
            Next
        End Sub
    End Class

End Namespace

Namespace Global.System.Windows.Controls

    Public Class RichTextBox
        Inherits Control
        Friend ReadOnly Letters As New List(Of Letter) ' a line feed separates paragraphs
        Public ReadOnly Property Selection As TextSelection

        Public Sub New()
            Selection = New TextSelection(Letters)
        End Sub

        Public ReadOnly Property ContentStart As TextPointer
            Get
                Return New TextPointer(0)
            End Get
        End Property

        Public ReadOnly Property ContentEnd As TextPointer
            Get
                Return New TextPointer(Letters.Count)
            End Get
        End Property

        ' A Section of Paragraphs, each of Runs of like-formatted characters.
        Public Property Xaml As String
            Get
                ' Writes only the three known formatting properties, and only where they differ
                ' from the default, unlike Silverlight, whose Xaml also carries attributes such as
                ' font family and size.
                Dim Paragraph As New XElement(GetXmlNamespace() + "Paragraph")
                Dim Section As New XElement(GetXmlNamespace() + "Section", Paragraph)
                Dim Run As XElement = Nothing, Before As Letter = Nothing
                For Each L In Letters
                    If L.Character = vbLf Then
                        Paragraph = New XElement(GetXmlNamespace() + "Paragraph")
                        Section.Add(Paragraph)
                        Run = Nothing
                    ElseIf Run IsNot Nothing AndAlso L.Format.SequenceEqual(Before.Format) Then
                        Run.@Text &= L.Character
                    Else
                        Run = New XElement(GetXmlNamespace() + "Run", New XAttribute("Text", L.Character))
                        For I = 0 To Inline.Properties.Length - 1
                            If Not Equals(L.Format(I), Inline.Properties(I).Values(0)) Then Run.SetAttributeValue(Inline.Properties(I).Name, L.Format(I))
                        Next
                        Paragraph.Add(Run)
                    End If
                    Before = L
                Next
                Return Section.ToString(SaveOptions.DisableFormatting)
            End Get
            Set(ByVal value As String)
                Dim Section = XElement.Parse(value)
                If Section.Name <> GetXmlNamespace() + "Section" Then Throw New FormatException("Not a Section: " & Section.Name.ToString())
                Dim Read As New List(Of Letter)
                ' Reads only Paragraph and Run elements and drops others, such as Bold, Span or
                ' LineBreak, which Silverlight would load.
                For Each Paragraph In Section.<Paragraph>
                    Read.Add(New Letter(vbLf))
                    For Each Run In Paragraph.<Run>
                        For Each C In Run.@Text
                            Dim L As New Letter(C)
                            For I = 0 To Inline.Properties.Length - 1
                                L.Format(I) = Inline.Properties(I).Parse(Run.Attribute(Inline.Properties(I).Name)?.Value)
                            Next
                            Read.Add(L)
                        Next
                    Next
                Next
                Letters.Clear()
                Letters.AddRange(Read.Skip(1))
                Selection.Select(ContentStart, ContentStart)
            End Set
        End Property
    End Class

End Namespace
