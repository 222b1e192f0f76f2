''' <summary>
''' Checks AdvancedFileSelector by acting on it as a user would: picking items in the Browser's list
''' or the selector's own ExpList, clicking its buttons, and naming the lists' On... methods to
''' Raise. NewSelector gives most tests a selector in Advanced mode on a TempFolder and logs every
''' FilesAdded into added, so an assert reads the latest report through added.Last(). The tests
''' cover adding, doubles, folder expansion, removal, drops, the two layout modes, locking and the
''' settings passed to both panes.
''' </summary>
Public Class AdvancedFileSelectorTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so added starts empty; each entry is a snapshot
    ''' of every SelectedFiles path when FilesAdded fired, not only the new ones.
    ''' </summary>
    Private ReadOnly added As New List(Of String())

    ''' <summary>
    ''' A shown selector with its list pane, its browser showing the folder; each FilesAdded is kept
    ''' in added.
    ''' </summary>
    Private Function NewSelector(ByVal folder As TempFolder) As AdvancedFileSelector
        Dim selector As AdvancedFileSelector = Shown(New AdvancedFileSelector)
        ' Advanced mode makes the selector's own ExpList pane visible, which the remove, drop and
        ' lock tests act on.
        selector.SelectionMode = SelectionModes.Advanced
        selector.Browser.ExpTree.SelectFolder(folder.Path)
        AddHandler selector.FilesAdded, Sub(sender, e) added.Add(Paths(selector.SelectedFiles))
        Return selector
    End Function

    <Fact>
    Public Sub AddCopiesTheChosenFilesOnceUnlessDoublesAreAllowed()
        Using folder As New TempFolder("a.txt", "b.txt")
            Dim selector As AdvancedFileSelector = NewSelector(folder)
            SelectItems(selector.Browser.ExpList, "a.txt", "b.txt")
            selector.AddFilesButton.PerformClick()
            selector.AddFilesButton.PerformClick()
            ' Two clicks with doubles barred leave each path once, and the test expects exactly
            ' two FilesAdded reports over both clicks.
            Assert.Equal({folder.Item("a.txt"), folder.Item("b.txt")}, Paths(selector.SelectedFiles))
            Assert.Equal(2, added.Count)
            selector.AllowDoubles = True
            selector.AddFilesButton.PerformClick()
            ' With AllowDoubles on, the third click appends a.txt and b.txt again: 2 + 2 = 4
            ' entries.
            Assert.Equal(4, selector.SelectedFiles.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ActivatingAFolderOpensItAndActivatingAFileAddsIt()
        Using folder As New TempFolder("sub/d.txt")
            Dim selector As AdvancedFileSelector = NewSelector(folder)
            SelectItems(selector.Browser.ExpList, "sub")
            ' Activating a folder opens it instead of adding it: the tree moves to sub and the
            ' browser's list then shows only d.txt.
            Raise(selector.Browser.ExpList, "OnItemActivate", EventArgs.Empty)
            Assert.Equal(folder.Item("sub"), CType(selector.Browser.ExpTree.SelectedNode.Tag, CShItem).Path)
            Assert.Equal({"d.txt"}, Names(selector.Browser.ExpList))
            SelectItems(selector.Browser.ExpList, "d.txt")
            Raise(selector.Browser.ExpList, "OnItemActivate", EventArgs.Empty)
            ' Activating a file adds it; nothing was added before, so the latest report holds just
            ' that one path.
            Assert.Equal({folder.Item("sub/d.txt")}, added.Last())
        End Using
    End Sub

    <Fact>
    Public Sub AnAddedFolderGivesItsFiles()
        Using folder As New TempFolder("dir/b.txt", "dir/A.txt", "dir/deep/c.txt")
            Dim selector As AdvancedFileSelector = NewSelector(folder)
            selector.SubFolders = False
            ' A folder added straight into SelectedFiles is replaced by its files; with SubFolders
            ' off only dir's own files come, A.txt before b.txt although b.txt was made first.
            selector.SelectedFiles.Add(New CShItem(folder.Item("dir")))
            Assert.Equal({folder.Item("dir/A.txt"), folder.Item("dir/b.txt")}, added.Last())
            selector.SelectedFiles.Clear()
            selector.SubFolders = True
            selector.SelectedFiles.Add(New CShItem(folder.Item("dir")))
            Assert.Equal({folder.Item("dir/A.txt"), folder.Item("dir/b.txt"), folder.Item("dir/deep/c.txt")}, added.Last())
            selector.FilesOnly = False
            ' With FilesOnly off the folder itself is kept, as the last path of the report, after
            ' the three files still in SelectedFiles.
            selector.SelectedFiles.Add(New CShItem(folder.Item("dir/deep")))
            Assert.Equal(folder.Item("dir/deep"), added.Last().Last())
        End Using
    End Sub

    <Fact>
    Public Sub RemoveTakesTheChosenFilesAndRemoveAllTheRest()
        Using folder As New TempFolder("a.txt", "b.txt", "c.txt")
            Dim selector As AdvancedFileSelector = NewSelector(folder)
            SelectItems(selector.Browser.ExpList, "a.txt", "b.txt", "c.txt")
            selector.AddFilesButton.PerformClick()
            SelectItems(selector.ExpList, "a.txt", "c.txt")
            ' Remove takes the items chosen in the selector's own ExpList, here a.txt and c.txt,
            ' leaving b.txt.
            selector.RemoveFilesButton.PerformClick()
            Assert.Equal({folder.Item("b.txt")}, Paths(selector.SelectedFiles))
            ' PerformClick does nothing on a button that cannot be selected, so RemoveAllButton is
            ' made visible first.
            selector.RemoveAllButton.Visible = True
            selector.RemoveAllButton.PerformClick()
            Assert.Equal(0, selector.SelectedFiles.Count)
        End Using
    End Sub

    <Fact>
    Public Sub DroppedFilesAreAdded()
        Using folder As New TempFolder("a.txt", "b.txt")
            Dim selector As AdvancedFileSelector = NewSelector(folder)
            Assert.True(selector.AllowDragDrop)
            Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, {folder.Item("a.txt"), folder.Item("b.txt")}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            Raise(selector.ExpList, "OnDragEnter", drop)
            Assert.Equal(DragDropEffects.Copy, drop.Effect)
            Raise(selector.ExpList, "OnDragDrop", drop)
            Assert.Equal({folder.Item("a.txt"), folder.Item("b.txt")}, added.Last())
        End Using
    End Sub

    <Fact>
    Public Sub SelectionModeCollapsesOrShowsTheListPane()
        Dim selector As AdvancedFileSelector = Shown(New AdvancedFileSelector)
        Dim modes As New List(Of SelectionModes)
        AddHandler selector.SelectionModeChanged, Sub(sender, e) modes.Add(e.SelectionMode)
        ' Before any mode is set the list pane is hidden.
        Assert.False(selector.ExpList.Visible)
        selector.SelectionMode = SelectionModes.Advanced
        Assert.True(selector.ExpList.Visible)
        ' In Advanced mode the Browser fills its parent but 6 pixels, and the list has a positive
        ' width that ends inside its own parent.
        Assert.Equal(selector.Browser.Parent.Width - 6, selector.Browser.Width)
        Assert.InRange(selector.ExpList.Right, selector.ExpList.Left + 1, selector.ExpList.Parent.Width)
        selector.SelectionMode = SelectionModes.Regular
        Assert.False(selector.ExpList.Visible)
        ' SelectionModeChanged is raised once per change, carrying the new mode.
        Assert.Equal(New SelectionModes() {SelectionModes.Advanced, SelectionModes.Regular}, modes.ToArray())
    End Sub

    <Fact>
    Public Sub LockStopsSortingAndTakesTheMenuUntilUnlock()
        Using folder As New TempFolder("a.txt", "bb.txt")
            Dim selector As AdvancedFileSelector = NewSelector(folder)
            Dim menu As ContextMenuStrip = selector.ExpList.ContextMenuStrip
            selector.SelectedFiles.AddRange({New CShItem(folder.Item("a.txt")), New CShItem(folder.Item("bb.txt"))})
            selector.Lock()
            ' While locked a header click leaves the added order, and the list has no context
            ' menu.
            Raise(selector.ExpList, "OnColumnClick", New ColumnClickEventArgs(0))
            Assert.Equal({"a.txt", "bb.txt"}, Names(selector.ExpList))
            Assert.Null(selector.ExpList.ContextMenuStrip)
            selector.Unlock()
            ' After Unlock two clicks on the first header leave bb.txt first, and the very same
            ' menu instance is back.
            Raise(selector.ExpList, "OnColumnClick", New ColumnClickEventArgs(0))
            Raise(selector.ExpList, "OnColumnClick", New ColumnClickEventArgs(0))
            Assert.Equal({"bb.txt", "a.txt"}, Names(selector.ExpList))
            Assert.Same(menu, selector.ExpList.ContextMenuStrip)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsReachBothPanes()
        Using folder As New TempFolder(".h.txt", "a.txt", "b.log")
            Dim selector As AdvancedFileSelector = NewSelector(folder)
            ' Hidden files off and a *.txt filter leave only a.txt: b.log fails the filter, and
            ' .h.txt, though it matches, is left out as hidden.
            selector.ShowHiddenFiles = False
            selector.Filter = {"*.txt"}
            Assert.Equal({"a.txt"}, Names(selector.Browser.ExpList))
            selector.BrowserView = ExpListView.Details
            selector.ExpListView = ExpListView.List
            ' BrowserView reaches the browser's list and ExpListView the selector's own; the casts
            ' read each control's WinForms ListView.View.
            Assert.Equal(View.Details, CType(selector.Browser.ExpList, ListView).View)
            Assert.Equal(View.List, CType(selector.ExpList, ListView).View)
            selector.AllowRename = False
            selector.AllowColumnReorder = False
            Assert.False(selector.Browser.ExpList.LabelEdit)
            Assert.False(selector.ExpList.AllowColumnReorder)
            selector.ExpListTitle = "Chosen"
            selector.ExpRightToLeft = RightToLeft.No
            Assert.Equal("Chosen", selector.ExpListTitle)
            Assert.Equal(RightToLeft.No, selector.ExpRightToLeft)
        End Using
    End Sub
End Class
