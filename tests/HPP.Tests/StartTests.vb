Imports Xunit

''' <summary>The start program, the HPP menu, help and the error report.</summary>
Public Class StartTests
    ''' <summary>
    ''' Flattens the whole menu tree and returns the first item whose text matches the caption
    ''' exactly, or Nothing when no item matches.
    ''' </summary>
    Private Shared Function Item(ByVal window As ArcMap.MainWindow, ByVal caption As String) As ToolStripMenuItem
        ' The lambda is declared as Nothing first so that its own body can call it recursively on
        ' each item's drop-down items.
        Dim all As Func(Of ToolStripItemCollection, IEnumerable(Of ToolStripMenuItem)) = Nothing
        ' Each item comes before its drop-down children, so the search is depth first.
        all = Function(items) items.OfType(Of ToolStripMenuItem)().SelectMany(Function(i) {i}.Concat(all(i.DropDownItems)))
        Return all(window.MenuBar.Items).FirstOrDefault(Function(i) i.Text = caption)
    End Function

    <Fact>
    Public Sub StartBuildsTheHppMenu()
        Using window As New ArcMap.MainWindow(TestData.App())
            ' The help item's owner is the HPP menu, so this finds the menu without needing its
            ' caption.
            Dim menu As ToolStripMenuItem = CType(Item(window, "Habitat Priority Planner Help").OwnerItem, ToolStripMenuItem)
            Dim items = menu.DropDownItems.OfType(Of ToolStripMenuItem)().ToList()
            Assert.Equal({"Classify Habitats...", "Habitat Analysis...", "Data Explorer...", "Habitat Priority Planner Help"}, items.Select(Function(i) i.Text))
            Assert.True(items.All(Function(i) i.Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub ClassifyHabitatsWithAnEmptyMapSaysSo()
        ' Dialogs records each modal window opened by the click; with no Answer given, it closes
        ' them.
        Using window As New ArcMap.MainWindow(TestData.App()), dialogs As New Dialogs()
            Item(window, "Classify Habitats...").PerformClick()
            ' All joins the recorded texts with line feeds, so this is a substring check.
            Assert.Contains("No layers found in the current map", dialogs.All)
        End Using
    End Sub

    <Fact>
    Public Sub HelpOpensTheShippedHelpPage()
        Using window As New ArcMap.MainWindow(TestData.App())
            Item(window, "Habitat Priority Planner Help").PerformClick()
            ' Single fails if no browser or more than one browser is open.
            Dim browser As MiniWebBrowser = Application.OpenForms.OfType(Of MiniWebBrowser)().Single()
            Assert.True(browser.Visible)
            ' Mono has no web browser engine, so the page itself is not drawn (see README).
            Assert.True(System.IO.File.Exists(System.IO.Path.Combine(AppUtil.getAppPath(), "help", "index.html")))
            browser.Hide()
        End Using
    End Sub

    <Fact>
    Public Sub ReportExceptionShowsSummaryAndDetails()
        Dim shown As String() = Nothing
        Using dialogs As New Dialogs()
            ' OnShown runs before the window is closed; ErrorReport reads the text box, presses
            ' Details, then reads the same box again, so shown(2) holds the details.
            dialogs.OnShown = Sub(window) shown = Dialogs.ErrorReport(window)
            AppUtil.reportException(New InvalidOperationException("layer is gone"), Nothing, "HPP Analysis Error", Nothing, "<settings>state</settings>")
        End Using
        ' shown was filled by the timer tick while the modal report was open.
        Assert.Equal("HPP Analysis Error", shown(0))
        Assert.Equal("layer is gone", shown(1))
        Assert.Contains("System.InvalidOperationException: layer is gone", shown(2))
        Assert.Contains("<settings>state</settings>", shown(2))
    End Sub
End Class
