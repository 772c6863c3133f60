Imports System.IO
Imports System.Windows
Imports DocumentSpace
Imports Silverlight
Imports Xunit

' All tests in one class: they share the clipboard, the console and the open windows.
Public Class DocumentSpaceTests
    ''' <summary>
    ''' The page's Buttons line from Screen with every button enabled; the disabled expectation
    ''' further down is derived from it.
    ''' </summary>
    Private Const AllEnabled = "Buttons: NewButton, OpenButton, SaveButton, PrintButton, CloseButton, CutButton, CopyButton, PasteButton, SelectAllButton, BoldButton, ItalicButton, UnderlineButton, AboutButton"

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each one starts, through the constructor, with
    ''' its own App.
    ''' </summary>
    Private ReadOnly Program As New App()

    Public Sub New()
        Plugin.Start(Program)
    End Sub

    ''' <summary>
    ''' FindName returns Object, so SelectedItem is resolved at run time before the cast to
    ''' DocumentTab.
    ''' </summary>
    Private Function Shown() As DocumentTab
        Return CType(Program.RootVisual, MainPage).FindName("TabCell").SelectedItem
    End Function

    ''' <summary>
    ''' Keeps what follows the Section's opening tag, less its closing tag: a Split count of 2 cuts
    ''' only at the first '&gt;', so &lt;Section …&gt;&lt;Paragraph&gt;&lt;Run Text="Hi"
    ''' /&gt;&lt;/Paragraph&gt;&lt;/Section&gt; gives &lt;Paragraph&gt;&lt;Run Text="Hi"
    ''' /&gt;&lt;/Paragraph&gt;.
    ''' </summary>
    Private Function Paragraphs() As String
        Return Shown().Editor.Xaml.Split(">"c, 2)(1).Replace("</Section>", "")
    End Function

#Region "Tabs"
    <Fact>
    Public Sub StartShowsOneSelectedDocument()
        Assert.StartsWith(AllEnabled & vbLf & "TabCell: 1 New Document (selected)" & vbLf, Plugin.Screen())
    End Sub

    <Fact>
    Public Sub NewAddsATabAndSelectsIt()
        Plugin.Click("NewButton")
        Assert.Contains("TabCell: 1 New Document | 2 New Document (selected)", Plugin.Screen())
    End Sub

    <Fact>
    Public Sub TabSelectsByHeader()
        Plugin.Click("NewButton")
        Plugin.Tab(1)
        Assert.Contains("TabCell: 1 New Document (selected) | 2 New Document", Plugin.Screen())
    End Sub

    <Fact>
    Public Sub CloseSelectsTheTabInItsPlaceElseTheOneBefore()
        Plugin.Click("NewButton")
        Plugin.Click("NewButton")
        Plugin.Tab(2)
        ' With three tabs and the middle one selected, TabControl's rule for a removed selected
        ' item picks index Math.Min(1, 1), the former third tab; closing that one picks
        ' Math.Min(1, 0), the first.
        Plugin.Click("CloseButton")
        Assert.Contains("TabCell: 1 New Document | 2 New Document (selected)", Plugin.Screen())
        Plugin.Click("CloseButton")
        Assert.Contains("TabCell: 1 New Document (selected)" & vbLf, Plugin.Screen())
    End Sub

    <Fact>
    Public Sub ClosingTheLastTabDisablesTheDocumentButtons()
        Plugin.Click("CloseButton")
        ' Each name followed by a comma gets (disabled), which leaves out AboutButton as the last
        ' one; New and Open are then put back, so only those three stay enabled.
        Dim Disabled = AllEnabled.Replace("Button,", "Button (disabled),").Replace("NewButton (disabled)", "NewButton").Replace("OpenButton (disabled)", "OpenButton")
        Assert.StartsWith(Disabled & vbLf & "TabCell: " & vbLf, Plugin.Screen())
        Plugin.Click("NewButton")
        Assert.StartsWith(AllEnabled, Plugin.Screen())
    End Sub
#End Region

#Region "Editing"
    <Fact>
    Public Sub TypingMarksTheDocumentChanged()
        Assert.False(Shown().Editor.FileChanged)
        Plugin.Type("Hi")
        Assert.True(Shown().Editor.FileChanged)
        Assert.Equal("<Paragraph><Run Text=""Hi"" /></Paragraph>", Paragraphs())
    End Sub

    <Fact>
    Public Sub CutMovesTheSelectionToTheClipboardAndAnEmptyOneLeavesIt()
        Plugin.Type("Hello world")
        Plugin.Select(0, 5)
        Plugin.Click("CutButton")
        Assert.Equal("Hello", Clipboard.GetText())
        ' The cut above took characters 0 to 5, Hello; an empty selection must leave the clipboard
        ' as it is.
        Plugin.Select(0, 0)
        Plugin.Click("CutButton")
        Assert.Equal("Hello", Clipboard.GetText())
        Assert.Equal("<Paragraph><Run Text="" world"" /></Paragraph>", Paragraphs())
    End Sub

    <Fact>
    Public Sub CopyThenPasteReplacesTheSelection()
        Plugin.Type("ab")
        Plugin.Select(0, 1)
        Plugin.Click("CopyButton")
        Assert.Equal("a", Clipboard.GetText())
        ' Selects the b, so pasting the copied a over it gives aa.
        Plugin.Select(1, 2)
        Plugin.Click("PasteButton")
        Assert.Equal("<Paragraph><Run Text=""aa"" /></Paragraph>", Paragraphs())
    End Sub

    <Fact>
    Public Sub SelectAllSelectsTheWholeDocument()
        Plugin.Type("ab")
        Plugin.Click("SelectAllButton")
        Assert.Equal("ab", Shown().Editor.Selection.Text)
    End Sub

    <Theory>
    <InlineData("BoldButton", "FontWeight=""Bold""")>
    <InlineData("ItalicButton", "FontStyle=""Italic""")>
    <InlineData("UnderlineButton", "TextDecorations=""Underline""")>
    Public Sub FormattingTurnsOnThenOffAndResetsAMixedSelection(ByVal Button As String, ByVal Attribute As String)
        ' Formatting ab sets it apart from ' cd', so the Xaml getter writes two Runs; once all
        ' five characters match again, they merge into the one Run of Plain.
        Dim Formatted = $"<Paragraph><Run Text=""ab"" {Attribute} /><Run Text="" cd"" /></Paragraph>", Plain = "<Paragraph><Run Text=""ab cd"" /></Paragraph>"
        Plugin.Type("ab cd")
        ' Select, click, and the document that follows: on, empty selection, off, on again, mixed.
        For Each [Step] In {(0, 2, Formatted), (1, 1, Formatted), (0, 2, Plain), (0, 2, Formatted), (0, 5, Plain)}
            Plugin.Select([Step].Item1, [Step].Item2)
            ' On the last step ab is formatted and ' cd' is not, a mix the stub's GetPropertyValue
            ' reports as UnsetValue, and the expected Plain means the click clears the format from
            ' all five characters.
            Plugin.Click(Button)
            Assert.Equal([Step].Item3, Paragraphs())
        Next
    End Sub
#End Region

#Region "Files"
    Private ReadOnly Folder As String = Directory.CreateTempSubdirectory().FullName

    Private Sub ClickAndAnswer(ByVal Button As String, ByVal FileName As String)
        ' Queues the line the file dialog reads from the console: an empty name makes ShowDialog
        ' return False, as Cancel does; any other names a file in Folder.
        Console.SetIn(New StringReader(If(FileName = "", "", Path.Combine(Folder, FileName)) & vbLf))
        Plugin.Click(Button)
    End Sub

    <Fact>
    Public Sub SaveThenOpenRoundTrips()
        Plugin.Type("Hi" & vbLf & "there")
        Plugin.Select(0, 2)
        Plugin.Click("BoldButton")
        ClickAndAnswer("SaveButton", "a.xaml")
        Dim Saved = Shown().Editor.Xaml
        ' The saved file must hold exactly the editor's Xaml as UTF-8 bytes, with no byte order
        ' mark.
        Assert.Equal(Text.Encoding.UTF8.GetBytes(Saved), File.ReadAllBytes(Path.Combine(Folder, "a.xaml")))
        ClickAndAnswer("OpenButton", "a.xaml")
        Assert.Contains("TabCell: 1 New Document | 2 a.xaml (selected)", Plugin.Screen())
        Assert.Equal(Saved, Shown().Editor.Xaml)
    End Sub

    <Fact>
    Public Sub OpenIgnoresOtherExtensionsAndCancelDoesNothing()
        File.WriteAllText(Path.Combine(Folder, "a.txt"), "text")
        ClickAndAnswer("OpenButton", "a.txt")
        ClickAndAnswer("OpenButton", "")
        ClickAndAnswer("SaveButton", "")
        Assert.Contains("TabCell: 1 New Document (selected)" & vbLf, Plugin.Screen())
        Assert.Equal({"a.txt"}, Directory.GetFiles(Folder).Select(AddressOf Path.GetFileName))
    End Sub

    <Fact>
    Public Sub ABadDocumentIsReportedAndTheProgramGoesOn()
        File.WriteAllText(Path.Combine(Folder, "bad.xaml"), "not xaml")
        Dim Errors As New StringWriter()
        ' HtmlWindow.Eval writes its script to Console.Error, so capturing it shows the error
        ' report the application sends to the page through Eval.
        Console.SetError(Errors)
        ClickAndAnswer("OpenButton", "bad.xaml")
        Assert.StartsWith("throw new Error(""Unhandled Error in Silverlight Application ", Errors.ToString())
        ' Opening with FileShare.None fails while any other stream on the file is open, so this
        ' checks that the failed open closed it.
        File.Open(Path.Combine(Folder, "bad.xaml"), FileMode.Open, FileAccess.Read, FileShare.None).Close()
        Plugin.Click("NewButton")
        Assert.Contains("| 3 New Document (selected)", Plugin.Screen())
    End Sub
#End Region

#Region "Print and dialogs"
    <Fact>
    Public Sub PrintPrintsTheTextUnderTheHeader()
        Plugin.Type("Page one")
        Dim Printed As New StringWriter()
        Console.SetOut(Printed)
        Plugin.Click("PrintButton")
        ' A single header followed by the text shows HasMorePages was False after the first page.
        Assert.Equal("New Document, page 1:" & vbLf & "Page one" & vbLf, Printed.ToString())
    End Sub

    <Fact>
    Public Sub AboutShowsNameAndVersionAndOKClosesIt()
        Plugin.Click("AboutButton")
        ' Screen lists each open ChildWindow after the page, under its type name, with its own
        ' Buttons line and labels.
        Assert.Contains("[AboutDialog]" & vbLf & "Buttons: OKButton" & vbLf & "TitleLabel: DocumentSpace" & vbLf & "VersionLabel: 1.0.0.0" & vbLf, Plugin.Screen())
        Plugin.Click("OKButton")
        Assert.DoesNotContain("[AboutDialog]", Plugin.Screen())
    End Sub

    <Fact>
    Public Sub NewDialogOKAndCancelSetTheResultAndClose()
        For Each Answer In {("OKButton", True), ("CancelButton", False)}
            Dim Dialog As New NewDialog()
            ' Show adds the dialog to Plugin.Windows, where Click finds its buttons; setting
            ' DialogResult removes it again.
            Dialog.Show()
            Plugin.Click(Answer.Item1)
            Assert.Equal(Answer.Item2, Dialog.DialogResult)
            Assert.DoesNotContain("[NewDialog]", Plugin.Screen())
        Next
    End Sub
#End Region

End Class
