' Code-behind for a tabbed rich-text editor page: each tab is a DocumentTab whose Editor holds the
' document, and the file, clipboard and formatting handlers all act on whichever tab
' SelectedDocument points to. That field is set only by TabCell_SelectionChanged, so adding a tab
' and then selecting it is what makes it the target of later button clicks. Documents are loaded
' from and saved to files as the editor's XAML text, and UpdateButtons disables the
' document-dependent buttons whenever no tab is selected.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Text

Partial Public Class MainPage
    Inherits UserControl

#Region "Properties"
    ''' <summary>
    ''' Current target of every document command; kept in step with TabCell's selection by
    ''' TabCell_SelectionChanged, and Nothing when the tab control has no selected item.
    ''' </summary>
    Private SelectedDocument As DocumentTab = Nothing
#End Region

    Public Sub New()
        InitializeComponent()

        ' Main tab
        Dim NewTab As New DocumentTab
        NewTab.Header = "New Document"

        TabCell.Items.Add(NewTab)
        ' Selecting the tab raises SelectionChanged, which sets SelectedDocument and enables the
        ' buttons for it.
        TabCell.SelectedItem = NewTab
    End Sub

#Region "File Manager"

    'events handling

#Region "New File"
    Private Sub NewButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles NewButton.Click
        ' Create a new tab
        Dim NewTab As New DocumentTab
        NewTab.Header = "New Document"

        TabCell.Items.Add(NewTab)
        ' Setting SelectedItem runs TabCell_SelectionChanged, so SelectedDocument refers to this
        ' new tab once this line returns; OpenButton_Click relies on that.
        TabCell.SelectedItem = NewTab

        ' Move focus to editor
        NewTab.Editor.Focus()
    End Sub
#End Region

#Region "Open file"
    Private Sub OpenButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles OpenButton.Click
        Dim Dialog As New OpenFileDialog()
        Dialog.Filter = "Supported Documents(.xaml)|*.xaml;|All Files(*.*)|*.*"
        If Dialog.ShowDialog() Then
            ' The comparison is exact, so "notes.xaml" is loaded but "notes.XAML" or a file picked
            ' under "All Files" with another extension falls to the empty Else and nothing
            ' happens.
            If Dialog.File.Extension = ".xaml" Then
                ' Reuses the New handler to create and select a fresh tab, so the file opens in
                ' its own tab rather than replacing the current one.
                NewButton_Click(Nothing, Nothing)
                SelectedDocument.Header = Dialog.File.Name
                Using Reader As StreamReader = Dialog.File.OpenText
                    ' The whole file is read as text and handed to the editor as XAML markup,
                    ' mirroring how SaveButton_Click writes it.
                    SelectedDocument.Editor.Xaml = Reader.ReadToEnd
                End Using
            Else

            End If
        End If

    End Sub
#End Region

#Region "Close file"
    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles CloseButton.Click
        TabCell.Items.Remove(SelectedDocument)
    End Sub
#End Region

#Region "Save File"
    Private Sub SaveButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles SaveButton.Click
        Dim Dialog As New SaveFileDialog()
        Dialog.Filter = "Supported Documents(.xaml)|*.xaml"
        If Dialog.ShowDialog() Then
            Using FileOut As Stream = Dialog.OpenFile()
                Dim Encoding As New UTF8Encoding()
                ' The editor's XAML markup is encoded as UTF-8; GetBytes adds no byte-order mark,
                ' so the file holds only the markup bytes.
                Dim DataToWrite As Byte() = Encoding.GetBytes(SelectedDocument.Editor.Xaml)
                FileOut.Write(DataToWrite, 0, DataToWrite.Length)
                FileOut.Close()
            End Using
        End If
    End Sub
#End Region

#Region "Print"
    Private Sub PrintButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles PrintButton.Click
        Dim Document As New PrintDocument()
        ' HasMorePages is never set, so the job prints one page showing the editor as it is
        ' currently laid out.
        AddHandler Document.PrintPage, Sub(PrintSender, Args) Args.PageVisual = SelectedDocument.Editor
        ' The tab header, such as the opened file's name, becomes the print job's document name.
        Document.Print(SelectedDocument.Header)
    End Sub
#End Region

#End Region

#Region "Document editing"

#Region "Undo"
    Private Sub UndoButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
    End Sub
#End Region

#Region "Redo"
    Private Sub RedoButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
    End Sub
#End Region

#Region "Cut"
    Private Sub CutButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles CutButton.Click
        ' The clipboard is only written when some text is selected; the selection is cleared in
        ' either case.
        If SelectedDocument.Editor.Selection.Text.Length > 0 Then
            Clipboard.SetText(SelectedDocument.Editor.Selection.Text)
        End If
        SelectedDocument.Editor.Selection.Text = ""
        ' Returns focus to the editor so the caret and selection remain usable after the toolbar
        ' click.
        SelectedDocument.Editor.Focus()
    End Sub
#End Region

#Region "Copy"
    Private Sub CopyButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles CopyButton.Click
        Clipboard.SetText(SelectedDocument.Editor.Selection.Text)
        SelectedDocument.Editor.Focus()
    End Sub
#End Region

#Region "Paste"
    Private Sub PasteButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles PasteButton.Click
        ' Only plain text is pasted, replacing the current selection or inserting at the caret
        ' when nothing is selected.
        If Clipboard.ContainsText Then
            SelectedDocument.Editor.Selection.Text = Clipboard.GetText
        End If
        SelectedDocument.Editor.Focus()
    End Sub
#End Region

#Region "Select All"
    Private Sub SelectAllButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles SelectAllButton.Click
        ' Spans the selection from the first to the last content position, covering the whole
        ' document.
        SelectedDocument.Editor.Selection.Select(SelectedDocument.Editor.ContentStart, SelectedDocument.Editor.ContentEnd)
        SelectedDocument.Editor.Focus()
    End Sub
#End Region

#End Region

#Region "Font Properties"

#Region "About"
    Private Sub AboutButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles AboutButton.Click
        Dim Dialog As New AboutDialog()
        Dialog.Show()
    End Sub
#End Region

#End Region

#Region "Document Selection"
    ''' <summary>
    ''' Single place where SelectedDocument changes; both branches refresh the buttons so their
    ''' enabled state always matches whether a tab is selected.
    ''' </summary>
    Private Sub TabCell_SelectionChanged(ByVal sender As Object, ByVal e As SelectionChangedEventArgs) Handles TabCell.SelectionChanged
        If TabCell.SelectedItem IsNot Nothing Then
            SelectedDocument = CType(TabCell.SelectedItem, DocumentTab)
            UpdateButtons()
        Else
            SelectedDocument = Nothing
            UpdateButtons()
        End If
    End Sub

#Region "Update Buttons"
    ''' <summary>
    ''' New, Open and About are left untouched so a document can still be created or opened after
    ''' the last tab is closed.
    ''' </summary>
    Private Sub UpdateButtons()
        If SelectedDocument IsNot Nothing Then
            CloseButton.IsEnabled = True
            SaveButton.IsEnabled = True
            PrintButton.IsEnabled = True

            CutButton.IsEnabled = True
            CopyButton.IsEnabled = True
            PasteButton.IsEnabled = True
            SelectAllButton.IsEnabled = True

            BoldButton.IsEnabled = True
            ItalicButton.IsEnabled = True
            UnderlineButton.IsEnabled = True
        Else
            CloseButton.IsEnabled = False
            SaveButton.IsEnabled = False
            PrintButton.IsEnabled = False

            CutButton.IsEnabled = False
            CopyButton.IsEnabled = False
            PasteButton.IsEnabled = False
            SelectAllButton.IsEnabled = False

            BoldButton.IsEnabled = False
            ItalicButton.IsEnabled = False
            UnderlineButton.IsEnabled = False
        End If
    End Sub
#End Region

#End Region

#Region "Toolbar"

#Region "Bold"
    Private Sub BoldButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles BoldButton.Click
        If SelectedDocument.Editor.Selection.Text.Length > 0 Then
            ' When the selection mixes weights, GetPropertyValue returns an unset marker rather
            ' than a FontWeight, so the TypeOf test fails and the whole selection becomes Normal;
            ' only a uniformly Normal selection becomes Bold, and any other weight, such as
            ' SemiBold, also resets to Normal.
            If TypeOf SelectedDocument.Editor.Selection.GetPropertyValue(Inline.FontWeightProperty) Is FontWeight AndAlso CType(SelectedDocument.Editor.Selection.GetPropertyValue(Inline.FontWeightProperty), FontWeight) = FontWeights.Normal Then
                SelectedDocument.Editor.Selection.ApplyPropertyValue(Inline.FontWeightProperty, FontWeights.Bold)
            Else
                SelectedDocument.Editor.Selection.ApplyPropertyValue(Inline.FontWeightProperty, FontWeights.Normal)
            End If
        End If
        SelectedDocument.Editor.Focus()
    End Sub
#End Region

#Region "Italic"
    Private Sub ItalicButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles ItalicButton.Click
        If SelectedDocument.Editor.Selection.Text.Length > 0 Then
            ' Same toggle rule as bold: a uniformly Normal selection turns Italic, while Italic,
            ' Oblique or mixed styles reset to Normal.
            If TypeOf SelectedDocument.Editor.Selection.GetPropertyValue(Inline.FontStyleProperty) Is FontStyle AndAlso CType(SelectedDocument.Editor.Selection.GetPropertyValue(Inline.FontStyleProperty), FontStyle) = FontStyles.Normal Then
                SelectedDocument.Editor.Selection.ApplyPropertyValue(Inline.FontStyleProperty, FontStyles.Italic)
            Else
                SelectedDocument.Editor.Selection.ApplyPropertyValue(Inline.FontStyleProperty, FontStyles.Normal)
            End If
        End If
        SelectedDocument.Editor.Focus()
    End Sub
#End Region

#Region "Underline"
    Private Sub UnderlineButton_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles UnderlineButton.Click
        If SelectedDocument.Editor.Selection.Text.Length > 0 Then
            ' Nothing means no decorations are applied across the selection, so it gets
            ' underlined; a mixed selection returns the unset marker, not Nothing, and has its
            ' decorations removed.
            If SelectedDocument.Editor.Selection.GetPropertyValue(Inline.TextDecorationsProperty) Is Nothing Then
                SelectedDocument.Editor.Selection.ApplyPropertyValue(Inline.TextDecorationsProperty, TextDecorations.Underline)
            Else
                SelectedDocument.Editor.Selection.ApplyPropertyValue(Inline.TextDecorationsProperty, Nothing)
            End If
        End If
        SelectedDocument.Editor.Focus()
    End Sub
#End Region

#End Region

End Class
