' Stand-in for the Silverlight browser plug-in: starts the application, feeds it the commands read from
' standard input and prints its screen as text.
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

Public Class Plugin
    Friend Shared ReadOnly Windows As New List(Of ChildWindow)
    Private Shared Current As Application

    Public Shared Sub Start(ByVal app As Application)
        Current = app
        Route(AddressOf app.RaiseStartup)
    End Sub

    Public Shared Sub Run(ByVal app As Application)
        Start(app)
        Console.WriteLine(Screen())
        Dim Line = Console.ReadLine()
        Do Until Line Is Nothing OrElse Line = "quit"
            Console.WriteLine("> " & Line)
            Dim Verb = Line.Split(" "c)(0), Rest = Line.Substring(Math.Min(Line.Length, Verb.Length + 1))
            Dim Numbers = Rest.Split(" "c).Select(Function(Word) CInt(Val(Word))).ToArray()
            Select Case Verb
                Case "click" : Click(Rest)
                Case "tab" : Tab(Numbers(0))
                Case "type" : [Type](Rest)
                Case "select" : [Select](Numbers(0), Numbers.Last())
                Case Else : Console.WriteLine("Commands: click NAME, tab N, type TEXT, select FROM TO, quit")
            End Select
            Console.WriteLine(Screen())
            Line = Console.ReadLine()
        Loop
        Route(AddressOf app.RaiseExit)
    End Sub

    ' Clicks a button of the topmost open ChildWindow, else of the page.
    Public Shared Sub Click(ByVal name As String)
        Dim Target = TryCast(If(Windows.LastOrDefault(), Page()).FindName(name), Button)
        If Target Is Nothing Then
            Console.WriteLine($"There is no button {name}.")
        ElseIf Not Target.IsEnabled Then
            Console.WriteLine($"{name} is disabled.")
        Else
            Route(AddressOf Target.RaiseClick)
        End If
    End Sub

    ' Clicks the header of tab number (1 the first).
    Public Shared Sub Tab(ByVal number As Integer)
        Dim Tabs = Page().Tree().OfType(Of TabControl).First()
        If number < 1 OrElse number > Tabs.Items.Count Then
            Console.WriteLine($"There is no tab {number}.")
        Else
            Route(Sub() Tabs.SelectedItem = Tabs.Items(number - 1))
        End If
    End Sub

    ' Types into the shown editor: replaces its selection and raises TextInput.
    Public Shared Sub [Type](ByVal text As String)
        Dim Editor = ShownEditor()
        If Editor IsNot Nothing Then
            Route(Sub()
                      Editor.Selection.Text = text
                      Editor.RaiseTextInput(New Input.TextCompositionEventArgs With {.Text = text})
                  End Sub)
        End If
    End Sub

    ' Selects the characters from to to (counted from 0) in the shown editor.
    Public Shared Sub [Select](ByVal from As Integer, ByVal [to] As Integer)
        Dim Editor = ShownEditor()
        If Editor Is Nothing OrElse Math.Min(from, [to]) < 0 OrElse Math.Max(from, [to]) > Editor.Letters.Count Then
            Console.WriteLine($"There is no text from {from} to {[to]}.")
        Else
            Editor.Selection.Select(New TextPointer(from), New TextPointer([to]))
        End If
    End Sub

    Private Shared Function ShownEditor() As RichTextBox
        Dim Editor = Page().Tree().OfType(Of RichTextBox).FirstOrDefault()
        If Editor Is Nothing Then Console.WriteLine("There is no editor.")
        Return Editor
    End Function

    Private Shared Function Page() As FrameworkElement
        Return CType(Current.RootVisual, FrameworkElement)
    End Function

    ' Runs an input, then the dispatcher's queue; an exception that escapes goes to Application.UnhandledException.
    Private Shared Sub Route(ByVal Work As Action)
        Try
            Work()
        Catch Ex As Exception
            Dim Args As New ApplicationUnhandledExceptionEventArgs With {.ExceptionObject = Ex}
            Current.RaiseUnhandledException(Args)
            ' An exception left unhandled prints itself and ends the whole process with exit code
            ' 1, where the real plug-in reports the error to the hosting page.
            If Not Args.Handled Then
                Console.Error.WriteLine(Ex)
                Environment.Exit(1)
            End If
        End Try
        Dim Queue = Deployment.Current.Dispatcher.Queue
        ' Work queued through Dispatcher.BeginInvoke runs here, on the same thread, one item per
        ' recursive Route call, only after the current input has finished and before the screen is
        ' printed; the real Silverlight dispatcher runs it later from the UI thread's message
        ' loop.
        If Queue.Count > 0 Then Route(Queue.Dequeue())
    End Sub

    Public Shared Function Screen() As String
        Dim Lines As New StringBuilder()
        For Each Window In {Page()}.Concat(Windows)
            If TypeOf Window Is ChildWindow Then Lines.AppendLine($"[{Window.GetType().Name}]")
            Dim Elements = Window.Tree().ToList()
            Lines.AppendLine("Buttons: " & String.Join(", ", Elements.OfType(Of Button).Select(Function(B) B.Name & If(B.IsEnabled, "", " (disabled)"))))
            For Each Element In Elements
                If TypeOf Element Is TabControl Then
                    Dim Tabs = CType(Element, TabControl)
                    Lines.AppendLine(Element.Name & ": " & String.Join(" | ", Tabs.Items.Cast(Of TabItem).Select(Function(T, I) $"{I + 1} {T.Header}" & If(T Is Tabs.SelectedItem, " (selected)", ""))))
                ElseIf TypeOf Element Is RichTextBox Then
                    Lines.AppendLine("Editor: " & CType(Element, RichTextBox).Xaml)
                ElseIf TypeOf Element Is Label Then
                    Lines.AppendLine($"{Element.Name}: {CType(Element, Label).Content}")
                ElseIf TypeOf Element Is TextBox Then
                    Lines.AppendLine($"{Element.Name}: {CType(Element, TextBox).Text}")
                End If
            Next
        Next
        Return Lines.ToString()
    End Function
End Class
