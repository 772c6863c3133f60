Imports System.Windows.Controls
Imports Silverlight
Imports Xunit

' All tests in one class: they share the clipboard, the console and the open windows.
Public Class DocumentSpaceTests
    Private Const AllEnabled = "Buttons: NewButton, OpenButton, SaveButton, PrintButton, CloseButton, CutButton, CopyButton, PasteButton, SelectAllButton, BoldButton, ItalicButton, UnderlineButton, AboutButton"

    Public Sub New()
        Plugin.Start(New DocumentSpace.App())
    End Sub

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

End Class
