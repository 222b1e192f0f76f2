Imports System.ComponentModel

''' <summary>
''' A folder tree beside a file list. Selecting a folder in the tree fills the list with it;
''' activating a folder in the list opens it, activating a file raises FileActivate.
''' </summary>
<DefaultEvent("FileActivate")> _
Public Class Browser
    Inherits UserControl

    ''' <summary>
    ''' Raised only for a file, and before the file is opened, so handlers still get it when
    ''' FileOpenOnActivate is False.
    ''' </summary>
    Public Event FileActivate(ByVal sender As Object, ByVal e As ExpList.ExpListItemEventArgs)

    Private m_fileOpenOnActivate As Boolean = True

    ''' <summary>
    ''' The tree selects its first folder before this control handles its events, so the list is
    ''' filled with it here.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' With clear set, the list also records this folder, so Refill and its New Folder entry
        ' work from the start.
        list.FillExpList(CType(tree.SelectedNode.Tag, CShItem), True)
    End Sub

    <Browsable(False)> _
    Public ReadOnly Property ExpTree() As ExpTree
        Get
            Return tree
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property ExpList() As ExpList
        Get
            Return list
        End Get
    End Property

    ''' <summary>
    ''' The items in this collection are ExpListItems, so each can be cast to reach its CShItem.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property SelectedListItems() As ListView.SelectedListViewItemCollection
        Get
            Return list.SelectedItems
        End Get
    End Property

    <Category("Behavior"), Description("Open an activated file with the program the system gives it."), _
    DefaultValue(True)> _
    Public Property FileOpenOnActivate() As Boolean
        Get
            Return m_fileOpenOnActivate
        End Get
        Set(ByVal value As Boolean)
            m_fileOpenOnActivate = value
        End Set
    End Property

    ''' <summary>
    ''' ExpListView's values are ListView's View values, so the list converts between the two with a
    ''' plain cast.
    ''' </summary>
    <Category("Behavior"), DefaultValue(GetType(ExpListView), "LargeIcon")> _
    Public Property View() As ExpListView
        Get
            Return list.View
        End Get
        Set(ByVal value As ExpListView)
            list.View = value
        End Set
    End Property

    <Category("Behavior")> _
    Public Property TileSize() As Size
        Get
            Return list.TileSize
        End Get
        Set(ByVal value As Size)
            list.TileSize = value
        End Set
    End Property

    ''' <summary>
    ''' Content tells the designer to serialize the columns inside this read-only collection instead
    ''' of assigning a new collection.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Behavior")> _
    Public ReadOnly Property Columns() As ExpList.ExpListColumnCollection
        Get
            Return list.Columns
        End Get
    End Property

    <Category("Behavior"), DefaultValue(True)> _
    Public Property AllowColumnChanges() As Boolean
        Get
            Return list.AllowColumnChanges
        End Get
        Set(ByVal value As Boolean)
            list.AllowColumnChanges = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(True)> _
    Public Property AllowRename() As Boolean
        Get
            Return list.AllowRename
        End Get
        Set(ByVal value As Boolean)
            list.AllowRename = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(True)> _
    Public Property AllowNewFolders() As Boolean
        Get
            Return list.AllowNewFolders
        End Get
        Set(ByVal value As Boolean)
            list.AllowNewFolders = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(True)> _
    Public Property AllowColumnReorder() As Boolean
        Get
            Return list.AllowColumnReorder
        End Get
        Set(ByVal value As Boolean)
            list.AllowColumnReorder = value
        End Set
    End Property

    ''' <summary>
    ''' Setting it makes the list refill the folder it shows, if it shows one.
    ''' </summary>
    <Category("Behavior"), DefaultValue(CType(Nothing, Object))> _
    Public Property Filter() As String()
        Get
            Return list.Filter
        End Get
        Set(ByVal value As String())
            list.Filter = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(True)> _
    Public Property ShowHiddenFiles() As Boolean
        Get
            Return list.ShowHiddenFiles
        End Get
        Set(ByVal value As Boolean)
            ' The tree is set first. Its reload reselects a folder and, through FolderSelected,
            ' refills the list with the old setting. Setting the list last refills it again with
            ' the new one. The getter reads only the list.
            tree.ShowHiddenFiles = value
            list.ShowHiddenFiles = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(GetType(ExpTree.StartDir), "None")> _
    Public Property StartUpDirectory() As ExpTree.StartDir
        Get
            Return tree.StartUpDirectory
        End Get
        Set(ByVal value As ExpTree.StartDir)
            tree.StartUpDirectory = value
        End Set
    End Property

    <Category("Behavior"), DefaultValue(GetType(ExpTree.StartDir), "None")> _
    Public Property RootDirectory() As ExpTree.StartDir
        Get
            Return tree.RootDirectory
        End Get
        Set(ByVal value As ExpTree.StartDir)
            ' The tree reloads and selects its start-up folder, and the selection this makes
            ' raises FolderSelected, which refills the list.
            tree.RootDirectory = value
        End Set
    End Property

    Private Sub tree_FolderSelected(ByVal sender As Object, ByVal folder As CShItem) Handles tree.FolderSelected
        ' clear is True, so the list is emptied and this folder becomes the one it refills and
        ' makes new folders in.
        list.FillExpList(folder, True)
    End Sub

    Private Sub list_ItemActivate(ByVal sender As Object, ByVal e As EventArgs) Handles list.ItemActivate
        ' With nothing selected there is nothing to activate.
        If list.SelectedItems.Count = 0 Then Return
        ' When several items are selected, only the first one is handled.
        Dim item As CShItem = CType(list.SelectedItems(0), ExpListItem).CShItem
        If item.IsFolder Then
            ' The list changes through the tree: SelectFolder raises FolderSelected, which calls
            ' tree_FolderSelected. A folder outside the tree's root makes it return False and
            ' leaves both controls unchanged.
            tree.SelectFolder(item)
        Else
            RaiseEvent FileActivate(Me, New ExpList.ExpListItemEventArgs(item))
            ' Process.Start on a document path opens it through the shell with its associated
            ' program.
            If m_fileOpenOnActivate Then Process.Start(item.Path)
        End If
    End Sub
End Class
