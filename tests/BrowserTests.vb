''' <summary>
''' Checks Browser on real folders through its ExpTree and ExpList. NewBrowser shows one and selects
''' a TempFolder in its tree, after which the tests read the list's items, columns and context menu.
''' Menu entries are picked by index and the list's On... methods are named to Raise, so the tests
''' rest on the menu's order and on those method names.
''' </summary>
Public Class BrowserTests
    ''' <summary>
    ''' A shown browser showing the folder.
    ''' </summary>
    Private Function NewBrowser(ByVal folder As TempFolder) As Browser
        Dim browser As Browser = Shown(New Browser)
        browser.ExpTree.SelectFolder(folder.Path)
        Return browser
    End Function

    <Fact>
    Public Sub RootDirectoryShowsTheHomeSubfoldersAndHiddenOnesOnlyWhenAsked()
        Dim home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        ' The plain and dot-named folders are made in the real Personal folder and removed in
        ' Finally even when an assert fails.
        Dim visible As String = Path.Combine(home, "ExplorerControlsTest")
        Dim hidden As String = Path.Combine(home, ".ExplorerControlsTest")
        Directory.CreateDirectory(visible)
        Directory.CreateDirectory(hidden)
        Try
            Dim browser As Browser = Shown(New Browser)
            browser.RootDirectory = ExpTree.StartDir.Personal
            browser.ShowHiddenFiles = False
            Dim root As TreeNode = browser.ExpTree.Nodes(0)
            Assert.Equal(home, CType(root.Tag, CShItem).Path)
            Assert.Contains("ExplorerControlsTest", root.Nodes.Cast(Of TreeNode).Select(Function(node) node.Text))
            ' With hidden files off the dot-named folder is left out of the root's children;
            ' turning them on lists it.
            Assert.DoesNotContain(".ExplorerControlsTest", root.Nodes.Cast(Of TreeNode).Select(Function(node) node.Text))
            browser.ShowHiddenFiles = True
            Assert.Contains(".ExplorerControlsTest", browser.ExpTree.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(node) node.Text))
            browser.RootDirectory = ExpTree.StartDir.MyComputer
            ' MyComputer puts a root node first whose path is the root of the current directory's
            ' drive.
            Assert.Equal(Path.GetPathRoot(Environment.CurrentDirectory), CType(browser.ExpTree.Nodes(0).Tag, CShItem).Path)
        Finally
            Directory.Delete(visible)
            Directory.Delete(hidden)
        End Try
    End Sub

    <Fact>
    Public Sub StartUpDirectorySelectsItsFolderAndFillsTheList()
        Dim browser As Browser = Shown(New Browser)
        browser.StartUpDirectory = ExpTree.StartDir.Personal
        Dim home As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        Assert.Equal(home, CType(browser.ExpTree.SelectedNode.Tag, CShItem).Path)
        Assert.Equal(home, browser.ExpList.Folder.Path)
        browser.StartUpDirectory = ExpTree.StartDir.None
        ' StartDir.None leaves the first root node selected.
        Assert.Same(browser.ExpTree.Nodes(0), browser.ExpTree.SelectedNode)
    End Sub

    <Fact>
    Public Sub ColumnMenuShowsAndHidesColumnsUnlessChangesAreBarred()
        Using folder As New TempFolder("a.txt")
            Dim list As ExpList = NewBrowser(folder).ExpList
            Dim sizeEntry As ToolStripItem = list.ContextMenuStrip.Items(1)
            ' The test expects menu entry 1 to hide column 1 on the first click: three columns
            ' remain and column 1 then shows Type details.
            sizeEntry.PerformClick()
            Assert.Equal(3, CType(list, ListView).Columns.Count)
            Assert.Equal(3, list.Items(0).SubItems.Count)
            Assert.Equal(ExpList.ColumnDetail.Type, list.Columns(1).Detail)
            sizeEntry.PerformClick()
            ' A second click brings the column back at the end, index 3, rather than at index 1;
            ' entry 0 stays disabled.
            Assert.Equal("1 KB", list.Items(0).SubItems(3).Text)
            Assert.False(list.ContextMenuStrip.Items(0).Enabled)
            list.AllowColumnChanges = False
            ' With AllowColumnChanges off the click leaves all four columns.
            sizeEntry.PerformClick()
            Assert.Equal(4, list.Columns.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SortingByAColumnAndAgainReverses()
        Using folder As New TempFolder("zsub/x", "a.txt", "b.txt")
            ' a.txt is made 5000 characters long so column 1 orders it after b.txt; the folder
            ' stays first on the first click, and the second click reverses the whole list, folder
            ' included.
            File.WriteAllText(folder.Item("a.txt"), New String("x"c, 5000))
            Dim list As ExpList = NewBrowser(folder).ExpList
            Assert.Equal({"zsub", "a.txt", "b.txt"}, Names(list))
            Raise(list, "OnColumnClick", New ColumnClickEventArgs(1))
            Assert.Equal({"zsub", "b.txt", "a.txt"}, Names(list))
            Raise(list, "OnColumnClick", New ColumnClickEventArgs(1))
            Assert.Equal({"a.txt", "b.txt", "zsub"}, Names(list))
        End Using
    End Sub

    <Fact>
    Public Sub RenamingAnItemRenamesItOnDiskAndAnEmptyNameIsCancelled()
        Using folder As New TempFolder("a.txt")
            Dim list As ExpList = NewBrowser(folder).ExpList
            Dim rename As New LabelEditEventArgs(0, "b.txt")
            ' A label edit renames the file on disk and repoints the item's CShItem to the new
            ' path.
            Raise(list, "OnAfterLabelEdit", rename)
            Assert.False(rename.CancelEdit)
            Assert.True(File.Exists(folder.Item("b.txt")))
            Assert.Equal(folder.Item("b.txt"), list.Items(0).CShItem.Path)
            Dim empty As New LabelEditEventArgs(0, " ")
            Raise(list, "OnAfterLabelEdit", empty)
            ' A blank name cancels the edit and the file keeps its name.
            Assert.True(empty.CancelEdit)
            Assert.True(File.Exists(folder.Item("b.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub NewFolderIsMadeInTheFolderShownAndAdded()
        Using folder As New TempFolder()
            Dim list As ExpList = NewBrowser(folder).ExpList
            Dim added As New List(Of String)
            AddHandler list.ItemsAdded, Sub(sender, e) added.AddRange(Paths(e.Items))
            Dim newFolderEntry As ToolStripItem = list.ContextMenuStrip.Items(5)
            ' Two clicks make New Folder and then New Folder (2), each reported through
            ' ItemsAdded.
            newFolderEntry.PerformClick()
            newFolderEntry.PerformClick()
            Assert.Equal({folder.Item("New Folder"), folder.Item("New Folder (2)")}, added)
            Assert.True(Directory.Exists(folder.Item("New Folder (2)")))
            list.AllowNewFolders = False
            ' AllowNewFolders off hides the menu entry.
            Assert.False(newFolderEntry.Available)
        End Using
    End Sub
End Class
