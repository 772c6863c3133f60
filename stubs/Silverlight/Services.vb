' Stand-in for Silverlight's file dialogs, dispatcher and browser page.
Namespace System.Windows
    Public Class Deployment
        Public Shared ReadOnly Property Current As New Deployment()
        Public ReadOnly Property Dispatcher As New Threading.Dispatcher()
    End Class
End Namespace
Namespace System.Windows.Threading
    Public Class Dispatcher
        Public Sub BeginInvoke(ByVal a As Action)
        End Sub
    End Class
End Namespace
Namespace System.Windows.Browser
    Public Class HtmlPage
        Public Shared ReadOnly Property Window As New HtmlWindow()
    End Class
    Public Class HtmlWindow
        Public Function Eval(ByVal code As String) As Object
        End Function
    End Class
End Namespace
Namespace System.Windows.Controls
    Public Class OpenFileDialog
        Public Property Filter As String
        Public Property File As IO.FileInfo
        Public Function ShowDialog() As Boolean?
        End Function
    End Class
    Public Class SaveFileDialog
        Public Property Filter As String
        Public Function ShowDialog() As Boolean?
        End Function
        Public Function OpenFile() As IO.Stream
        End Function
    End Class
End Namespace
