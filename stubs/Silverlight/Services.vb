' Stand-in for Silverlight's file dialogs (they ask on the console), dispatcher, browser page and printer.
Namespace Global.System.Windows

    Public Class Deployment
        Public Shared ReadOnly Property Current As New Deployment()
        Public ReadOnly Property Dispatcher As New Threading.Dispatcher()
    End Class

End Namespace

Namespace Global.System.Windows.Threading

    ' The host runs the queue after each input.
    Public Class Dispatcher
        Friend ReadOnly Queue As New Queue(Of Action)

        Public Sub BeginInvoke(ByVal a As Action)
            Queue.Enqueue(a)
        End Sub
    End Class

End Namespace

Namespace Global.System.Windows.Browser

    Public Class HtmlPage
        Public Shared ReadOnly Property Window As New HtmlWindow()
    End Class

    ' Writes the script where the browser's console would show it.
    Public Class HtmlWindow
        Public Function Eval(ByVal code As String) As Object
            Console.Error.WriteLine(code)
            Return Nothing
        End Function
    End Class

End Namespace

Namespace Global.System.Windows.Controls

    ' Asks the host's user for a file name; an empty line is Cancel.
    Public MustInherit Class FileDialog
        Public Property Filter As String
        Public Property File As IO.FileInfo

        Public Function ShowDialog() As Boolean?
            Console.WriteLine($"{Me.GetType().Name} ({Filter}): file name?")
            Dim Name = Console.ReadLine()
            If Name = "" Then Return False
            File = New IO.FileInfo(Name)
            Return True
        End Function
    End Class

    Public Class OpenFileDialog
        Inherits FileDialog
    End Class

    Public Class SaveFileDialog
        Inherits FileDialog

        Public Function OpenFile() As IO.Stream
            Return File.Create()
        End Function
    End Class

End Namespace

Namespace Global.System.Windows.Printing

    Public Class PrintPageEventArgs
        Inherits EventArgs
        Public Property PageVisual As UIElement
        Public Property HasMorePages As Boolean
    End Class

    ' Prints each page to standard output: the document name and page number, then a RichTextBox's text.
    Public Class PrintDocument
        Public Event PrintPage As EventHandler(Of PrintPageEventArgs)

        Public Sub Print(ByVal documentName As String)
            Dim Page = 0, Args As PrintPageEventArgs
            Do
                Page += 1
                Args = New PrintPageEventArgs()
                RaiseEvent PrintPage(Me, Args)
                Console.WriteLine($"{documentName}, page {Page}:")
                If TypeOf Args.PageVisual Is Controls.RichTextBox Then Console.WriteLine(String.Concat(CType(Args.PageVisual, Controls.RichTextBox).Letters.Select(Function(L) L.Character)))
            Loop While Args.HasMorePages
        End Sub
    End Class

End Namespace
