' Stand-in for Silverlight's application model (System.Windows): no rendering, only state and events.
Imports <xmlns:x="http://schemas.microsoft.com/winfx/2006/xaml">
Imports System.Windows.Controls

Namespace Global.System.Windows

    Public Class Application
        Public Event Startup(ByVal sender As Object, ByVal e As StartupEventArgs)
        Public Event [Exit](ByVal sender As Object, ByVal e As EventArgs)
        Public Event UnhandledException(ByVal sender As Object, ByVal e As ApplicationUnhandledExceptionEventArgs)

        ''' <summary>
        ''' Can be set any number of times here, while Silverlight lets RootVisual be set only once.
        ''' </summary>
        Public Property RootVisual As UIElement

        Friend Sub RaiseStartup()
            RaiseEvent Startup(Me, New StartupEventArgs())
        End Sub

        Friend Sub RaiseExit()
            RaiseEvent [Exit](Me, EventArgs.Empty)
        End Sub

        Friend Sub RaiseUnhandledException(ByVal e As ApplicationUnhandledExceptionEventArgs)
            RaiseEvent UnhandledException(Me, e)
        End Sub

        ' Builds the tree of the embedded .xaml named by the uri onto component.
        Public Shared Sub LoadComponent(ByVal component As Object, ByVal resourceLocator As Uri)
            Using Stream = component.GetType().Assembly.GetManifestResourceStream(IO.Path.GetFileName(resourceLocator.OriginalString))
                Build(component, XElement.Load(Stream))
            End Using
        End Sub

        ''' <summary>
        ''' Reads only x:Name and Content, skips property elements and all other attributes, and
        ''' makes only System.Windows.Controls types, throwing for any other, unlike Silverlight's
        ''' parser, which applies every attribute.
        ''' </summary>
        Private Shared Sub Build(ByVal Element As Object, ByVal Markup As XElement)
            If Markup.@x:Name IsNot Nothing Then CType(Element, FrameworkElement).Name = Markup.@x:Name
            If Markup.@Content IsNot Nothing Then CType(Element, ContentControl).Content = Markup.@Content
            For Each ChildMarkup In Markup.Elements().Where(Function(c) Not c.Name.LocalName.Contains("."))
                Dim Child = Activator.CreateInstance(GetType(Control).Assembly.GetType("System.Windows.Controls." & ChildMarkup.Name.LocalName, True))
                Build(Child, ChildMarkup)
                If TypeOf Element Is Panel Then CType(Element, Panel).Children.Add(Child) Else CType(Element, ContentControl).Content = Child
            Next
        End Sub
    End Class

    Public Class StartupEventArgs
        Inherits EventArgs
    End Class

    Public Class RoutedEventArgs
        Inherits EventArgs
    End Class

    Public Class ApplicationUnhandledExceptionEventArgs
        Inherits EventArgs
        Public Property ExceptionObject As Exception
        Public Property Handled As Boolean
    End Class

    Public Class UIElement
        Public Event TextInput(ByVal sender As Object, ByVal e As Input.TextCompositionEventArgs)

        Friend Sub RaiseTextInput(ByVal e As Input.TextCompositionEventArgs)
            RaiseEvent TextInput(Me, e)
        End Sub
    End Class

    Public Class FrameworkElement
        Inherits UIElement
        Public Property Name As String = ""

        Public Function FindName(ByVal name As String) As Object
            Return Tree().FirstOrDefault(Function(Element) Element.Name = name)
        End Function

        ' The elements shown inside this one.
        Friend Overridable Function Parts() As IEnumerable
            Return {}
        End Function

        Friend Function Tree() As IEnumerable(Of FrameworkElement)
            Return {Me}.Concat(Parts().OfType(Of FrameworkElement).SelectMany(Function(Part) Part.Tree()))
        End Function
    End Class

End Namespace
