' Stand-in for Silverlight's controls and its SDK's (System.Windows.Controls): they hold state and raise events, and draw nothing.
Imports System.Collections.ObjectModel

Namespace Global.System.Windows.Controls

    Public Class Control
        Inherits FrameworkElement
        Public Property IsEnabled As Boolean = True

        ''' <summary>
        ''' Returns IsEnabled and moves no focus, unlike Silverlight, which sets keyboard focus and
        ''' can return False for an enabled control, such as one not shown.
        ''' </summary>
        Public Function Focus() As Boolean
            Return IsEnabled
        End Function
    End Class

    Public Class ContentControl
        Inherits Control
        Public Property Content As Object

        Friend Overrides Function Parts() As IEnumerable
            Return {Content}
        End Function
    End Class

    Public Class UserControl
        Inherits ContentControl
    End Class

    Public Class Label
        Inherits ContentControl
    End Class

    Public Class Button
        Inherits ContentControl
        Public Event Click(ByVal sender As Object, ByVal e As RoutedEventArgs)

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, New RoutedEventArgs())
        End Sub
    End Class

    Public Class TextBox
        Inherits Control
        Public Property Text As String = ""
    End Class

    Public Class Panel
        Inherits FrameworkElement
        Public ReadOnly Property Children As New List(Of UIElement)

        Friend Overrides Function Parts() As IEnumerable
            Return Children
        End Function
    End Class

    Public Class Grid
        Inherits Panel
    End Class

    Public Class StackPanel
        Inherits Panel
    End Class

    Public Class TabItem
        Inherits ContentControl
        Public Property Header As Object
    End Class

    Public Class SelectionChangedEventArgs
        Inherits RoutedEventArgs
    End Class

    Public Class TabControl
        Inherits Control
        Public Event SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs)
        Public ReadOnly Property Items As New ObservableCollection(Of Object)
        Private Selected As Object

        ' Removing the selected item selects the one in its place, else the one before it.
        Public Sub New()
            AddHandler Items.CollectionChanged,
                Sub(sender, e)
                    If e.OldItems IsNot Nothing AndAlso e.OldItems.Contains(Selected) Then
                        SelectedItem = If(Items.Count = 0, Nothing, Items(Math.Min(e.OldStartingIndex, Items.Count - 1)))
                    End If
                End Sub
        End Sub

        Public Property SelectedItem As Object
            Get
                Return Selected
            End Get
            Set(ByVal value As Object)
                If value Is Selected Then Return
                Selected = value
                ' The arguments carry no added or removed items, unlike Silverlight's
                ' SelectionChangedEventArgs.
                RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs())
            End Set
        End Property

        ' Only the selected tab is shown.
        Friend Overrides Function Parts() As IEnumerable
            Return {Selected}
        End Function
    End Class

    Public Class ChildWindow
        Inherits ContentControl
        Private Result As Boolean?

        Public Sub Show()
            Silverlight.Plugin.Windows.Add(Me)
        End Sub

        Public Property DialogResult As Boolean?
            Get
                Return Result
            End Get
            Set(ByVal value As Boolean?)
                ' Closes the window without raising Closing or Closed events, unlike Silverlight's
                ' ChildWindow.
                Result = value
                Silverlight.Plugin.Windows.Remove(Me)
            End Set
        End Property
    End Class

End Namespace
