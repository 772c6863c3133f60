Imports System.Windows
Imports System.Windows.Controls
Imports DocumentSpace
Imports Silverlight
Imports Xunit

' All tests in one class: they share the clipboard, the console and the open windows.
Public Class DocumentSpaceTests
    Private Const AllEnabled = "Buttons: NewButton, OpenButton, SaveButton, PrintButton, CloseButton, CutButton, CopyButton, PasteButton, SelectAllButton, BoldButton, ItalicButton, UnderlineButton, AboutButton"

    Private ReadOnly Program As New App()

    Public Sub New()
        Plugin.Start(Program)
    End Sub

    Private Function Shown() As DocumentTab
        Return CType(Program.RootVisual, MainPage).FindName("TabCell").SelectedItem
    End Function

    Private Function Paragraphs() As String
        Return Shown().Editor.Xaml.Split(">"c, 2)(1).Replace("</Section>", "")
    End Function

#Region "Tabs"
    <Fact>
    Public Sub StartShowsOneSelectedDocument()
        Assert.Equal(AllEnabled & vbLf & "TabCell: 1 New Document (selected)", Plugin.Screen().Split(vbLf & "Editor")(0))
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
        Plugin.Click("CloseButton")
        Assert.Contains("TabCell: 1 New Document | 2 New Document (selected)", Plugin.Screen())
        Plugin.Click("CloseButton")
        Assert.Contains("TabCell: 1 New Document (selected)" & vbLf, Plugin.Screen())
    End Sub

    <Fact>
    Public Sub ClosingTheLastTabDisablesTheDocumentButtons()
        Plugin.Click("CloseButton")
        Assert.StartsWith("Buttons: NewButton, OpenButton, SaveButton (disabled), PrintButton (disabled), CloseButton (disabled), CutButton (disabled), CopyButton (disabled), PasteButton (disabled), SelectAllButton (disabled), BoldButton (disabled), ItalicButton (disabled), UnderlineButton (disabled), AboutButton" & vbLf & "TabCell: " & vbLf, Plugin.Screen())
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
        Plugin.Type("ab cd")
        Plugin.Select(0, 2)
        Plugin.Click(Button)
        Assert.Equal($"<Paragraph><Run Text=""ab"" {Attribute} /><Run Text="" cd"" /></Paragraph>", Paragraphs())
        Plugin.Select(1, 1)
        Plugin.Click(Button)
        Assert.Equal($"<Paragraph><Run Text=""ab"" {Attribute} /><Run Text="" cd"" /></Paragraph>", Paragraphs())
        Plugin.Select(0, 2)
        Plugin.Click(Button)
        Assert.Equal("<Paragraph><Run Text=""ab cd"" /></Paragraph>", Paragraphs())
        Plugin.Select(0, 2)
        Plugin.Click(Button)
        Plugin.Select(0, 5)
        Plugin.Click(Button)
        Assert.Equal("<Paragraph><Run Text=""ab cd"" /></Paragraph>", Paragraphs())
    End Sub
#End Region

End Class
