Imports System.ComponentModel
Imports System.IO

''' <summary>
''' The view styles of an ExpList, with ListView's View values.
''' </summary>
Public Enum ExpListView
    LargeIcon = View.LargeIcon
    Details = View.Details
    SmallIcon = View.SmallIcon
    List = View.List
    Tile = View.Tile
End Enum

''' <summary>
''' One item of an ExpList. Its text is the display name of its CShItem, its subitems the details
''' of the list's columns.
''' </summary>
Public Class ExpListItem
    Inherits ListViewItem

    Private m_item As CShItem

    Public Sub New(ByVal item As CShItem)
        MyBase.New(item.DisplayName)
        m_item = item
    End Sub

    Public Property CShItem() As CShItem
        Get
            Return m_item
        End Get
        Friend Set(ByVal value As CShItem)
            m_item = value
        End Set
    End Property
End Class

''' <summary>
''' The list of files and folders, a ListView whose items are ExpListItems.
''' </summary>
<DefaultEvent("ItemsAdded")> _
Public Class ExpList
    Inherits ListView

    ''' <summary>
    ''' The detail of a CShItem that a column shows.
    ''' </summary>
    Public Enum ColumnDetail
        Name
        Size
        Type
        DateModified
    End Enum

    Public Delegate Sub ItemsAddedEventHandler(ByVal sender As Object, ByVal e As ExpListItemsAddedEventArgs)
    ''' <summary>
    ''' Raised by Items.Add and Items.AddRange, after the items are in the list.
    ''' </summary>
    Public Event ItemsAdded As ItemsAddedEventHandler

    Private ReadOnly m_items As ExpListItemCollection
    Private ReadOnly m_columns As ExpListColumnCollection
    Private ReadOnly m_menu As New ContextMenuStrip
    Private ReadOnly m_newFolderEntry As ToolStripMenuItem
    Private m_folder As CShItem
    Private m_filter As String()
    Private m_showHiddenFiles As Boolean = True
    Private m_allowColumnChanges As Boolean = True
    Private m_allowNewFolders As Boolean = True
    Private m_sortable As Boolean = True
    Private m_sortColumn As Integer = -1
    Private m_sortDescending As Boolean

    Public Sub New()
        For Each detail As ColumnDetail In [Enum].GetValues(GetType(ColumnDetail))
            Dim entry As New ToolStripMenuItem(DetailTitle(detail), Nothing, AddressOf ColumnEntry_Click)
            entry.Tag = detail
            m_menu.Items.Add(entry)
        Next
        m_menu.Items.Add(New ToolStripSeparator)
        m_newFolderEntry = New ToolStripMenuItem(My.Resources.ControlStrings.NewFolder, Nothing, AddressOf NewFolderEntry_Click)
        m_menu.Items.Add(m_newFolderEntry)
        ContextMenuStrip = m_menu
        m_items = New ExpListItemCollection(Me)
        m_columns = New ExpListColumnCollection(Me)
        For Each detail As ColumnDetail In [Enum].GetValues(GetType(ColumnDetail))
            m_columns.Add(New ExpListColumn(detail))
        Next
        LabelEdit = True
    End Sub

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Shadows ReadOnly Property Items() As ExpListItemCollection
        Get
            Return m_items
        End Get
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public Shadows ReadOnly Property Columns() As ExpListColumnCollection
        Get
            Return m_columns
        End Get
    End Property

    <DefaultValue(GetType(ExpListView), "LargeIcon")> _
    Public Shadows Property View() As ExpListView
        Get
            Return CType(MyBase.View, ExpListView)
        End Get
        Set(ByVal value As ExpListView)
            MyBase.View = CType(value, System.Windows.Forms.View)
        End Set
    End Property

    ''' <summary>
    ''' The folder that FillExpList last showed with clear set; Nothing until then.
    ''' </summary>
    <Browsable(False)> _
    Public ReadOnly Property Folder() As CShItem
        Get
            Return m_folder
        End Get
    End Property

    ''' <summary>
    ''' Patterns such as "*.txt"; FillExpList leaves out the files that match none. Nothing or an
    ''' empty array shows every file.
    ''' </summary>
    <DefaultValue(CType(Nothing, Object))> _
    Public Property Filter() As String()
        Get
            Return m_filter
        End Get
        Set(ByVal value As String())
            m_filter = value
            Refill()
        End Set
    End Property

    <DefaultValue(True)> _
    Public Property ShowHiddenFiles() As Boolean
        Get
            Return m_showHiddenFiles
        End Get
        Set(ByVal value As Boolean)
            m_showHiddenFiles = value
            Refill()
        End Set
    End Property

    <DefaultValue(True)> _
    Public Property AllowColumnChanges() As Boolean
        Get
            Return m_allowColumnChanges
        End Get
        Set(ByVal value As Boolean)
            m_allowColumnChanges = value
            UpdateMenu()
        End Set
    End Property

    <DefaultValue(True)> _
    Public Property AllowNewFolders() As Boolean
        Get
            Return m_allowNewFolders
        End Get
        Set(ByVal value As Boolean)
            m_allowNewFolders = value
            UpdateMenu()
        End Set
    End Property

    <DefaultValue(True)> _
    Public Property AllowRename() As Boolean
        Get
            Return LabelEdit
        End Get
        Set(ByVal value As Boolean)
            LabelEdit = value
        End Set
    End Property

    <DefaultValue(True)> _
    Public Property Sortable() As Boolean
        Get
            Return m_sortable
        End Get
        Set(ByVal value As Boolean)
            m_sortable = value
        End Set
    End Property

    ''' <summary>
    ''' Adds the folder's subfolders and files through Items.AddRange, so ItemsAdded is raised.
    ''' With clear set the list is emptied first and shows that folder from then on.
    ''' </summary>
    Public Sub FillExpList(ByVal folder As CShItem, ByVal clear As Boolean)
        If clear Then
            m_items.Clear()
            m_folder = folder
            UpdateMenu()
        End If
        Dim shown As New ArrayList
        For Each item As CShItem In folder.GetDirectories()
            If m_showHiddenFiles OrElse Not item.IsHidden Then shown.Add(item)
        Next
        For Each item As CShItem In folder.GetFiles()
            If (m_showHiddenFiles OrElse Not item.IsHidden) AndAlso MatchesFilter(item.DisplayName) Then shown.Add(item)
        Next
        shown.Sort()
        m_items.AddRange(CType(shown.ToArray(GetType(CShItem)), CShItem()))
    End Sub

    Private Sub Refill()
        If m_folder IsNot Nothing Then FillExpList(m_folder, True)
    End Sub

    ''' <summary>
    ''' "*.*" matches every name, as "*" does.
    ''' </summary>
    Private Function MatchesFilter(ByVal name As String) As Boolean
        If m_filter Is Nothing OrElse m_filter.Length = 0 Then Return True
        For Each pattern As String In m_filter
            If pattern = "*.*" OrElse name.ToLower() Like pattern.ToLower() Then Return True
        Next
        Return False
    End Function

    Private Shared Function DetailTitle(ByVal detail As ColumnDetail) As String
        Return My.Resources.ControlStrings.ResourceManager.GetString(detail.ToString())
    End Function

    Private Shared Function DetailText(ByVal item As CShItem, ByVal detail As ColumnDetail) As String
        Select Case detail
            Case ColumnDetail.Size
                If item.IsFolder Then Return ""
                Return Format(Math.Ceiling(item.Length / 1024), "#,##0") & " KB"
            Case ColumnDetail.Type
                Return item.TypeName
            Case ColumnDetail.DateModified
                Return item.LastWriteTime.ToString("g")
        End Select
        Return item.DisplayName
    End Function

    ''' <summary>
    ''' The item's text stays its name; subitem i shows the detail of column i.
    ''' </summary>
    Private Sub ShowDetails(ByVal item As ExpListItem)
        Do While item.SubItems.Count > 1
            item.SubItems.RemoveAt(1)
        Loop
        For i As Integer = 1 To m_columns.Count - 1
            item.SubItems.Add(DetailText(item.CShItem, m_columns(i).Detail))
        Next
    End Sub

    Private Sub ShowColumns()
        MyBase.Columns.Clear()
        For Each column As ExpListColumn In m_columns
            MyBase.Columns.Add(DetailTitle(column.Detail), If(column.Detail = ColumnDetail.Name, 180, 100))
        Next
        For Each item As ExpListItem In MyBase.Items
            ShowDetails(item)
        Next
        UpdateMenu()
    End Sub

    ''' <summary>
    ''' The column entries are checked for the columns shown; the Name column cannot be taken away.
    ''' </summary>
    Private Sub UpdateMenu()
        For Each entry As ToolStripItem In m_menu.Items
            If TypeOf entry.Tag Is ColumnDetail Then
                CType(entry, ToolStripMenuItem).Checked = FindColumn(CType(entry.Tag, ColumnDetail)) IsNot Nothing
                entry.Enabled = m_allowColumnChanges AndAlso CType(entry.Tag, ColumnDetail) <> ColumnDetail.Name
            End If
        Next
        m_newFolderEntry.Visible = m_allowNewFolders AndAlso m_folder IsNot Nothing
        m_menu.Items(m_menu.Items.Count - 2).Visible = m_newFolderEntry.Visible
    End Sub

    Private Function FindColumn(ByVal detail As ColumnDetail) As ExpListColumn
        For Each column As ExpListColumn In m_columns
            If column.Detail = detail Then Return column
        Next
        Return Nothing
    End Function

    Private Sub ColumnEntry_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim detail As ColumnDetail = CType(CType(sender, ToolStripItem).Tag, ColumnDetail)
        Dim column As ExpListColumn = FindColumn(detail)
        If column Is Nothing Then
            m_columns.Add(New ExpListColumn(detail))
        Else
            m_columns.Remove(column)
        End If
    End Sub

    ''' <summary>
    ''' Makes "New Folder" in the folder shown, numbered when that name is taken, and adds it.
    ''' </summary>
    Private Sub NewFolderEntry_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim name As String = My.Resources.ControlStrings.NewFolder
        Dim newPath As String = Path.Combine(m_folder.Path, name)
        Dim number As Integer = 2
        Do While Directory.Exists(newPath) OrElse File.Exists(newPath)
            newPath = Path.Combine(m_folder.Path, String.Format("{0} ({1})", name, number))
            number += 1
        Loop
        Directory.CreateDirectory(newPath)
        m_items.Add(New CShItem(newPath))
    End Sub

    ''' <summary>
    ''' Renames the file or folder on disk; an empty name or a failed rename cancels the edit.
    ''' </summary>
    Protected Overrides Sub OnAfterLabelEdit(ByVal e As LabelEditEventArgs)
        MyBase.OnAfterLabelEdit(e)
        If e.Label Is Nothing OrElse e.CancelEdit Then Return
        Dim item As ExpListItem = CType(MyBase.Items(e.Item), ExpListItem)
        Dim newPath As String = Path.Combine(Path.GetDirectoryName(item.CShItem.Path), e.Label)
        Try
            If e.Label.Trim() = "" Then
                e.CancelEdit = True
            ElseIf item.CShItem.IsFolder Then
                Directory.Move(item.CShItem.Path, newPath)
            Else
                File.Move(item.CShItem.Path, newPath)
            End If
        Catch ex As IOException
            e.CancelEdit = True
        Catch ex As UnauthorizedAccessException
            e.CancelEdit = True
        End Try
        If e.CancelEdit Then Return
        item.CShItem = New CShItem(newPath)
        ShowDetails(item)
    End Sub

    ''' <summary>
    ''' A click on a column's header sorts by that column, a second click the other way round.
    ''' </summary>
    Protected Overrides Sub OnColumnClick(ByVal e As ColumnClickEventArgs)
        MyBase.OnColumnClick(e)
        If Not m_sortable Then Return
        m_sortDescending = e.Column = m_sortColumn AndAlso Not m_sortDescending
        m_sortColumn = e.Column
        ListViewItemSorter = New ItemComparer(m_columns(e.Column).Detail, m_sortDescending)
    End Sub

    ''' <summary>
    ''' Dragging selected items out of the list carries their paths as a FileDrop.
    ''' </summary>
    Protected Overrides Sub OnItemDrag(ByVal e As ItemDragEventArgs)
        MyBase.OnItemDrag(e)
        Dim paths As New List(Of String)
        For Each item As ExpListItem In SelectedItems
            paths.Add(item.CShItem.Path)
        Next
        DoDragDrop(New DataObject(DataFormats.FileDrop, paths.ToArray()), DragDropEffects.Copy)
    End Sub

    Protected Overrides Sub OnDragEnter(ByVal e As DragEventArgs)
        MyBase.OnDragEnter(e)
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Files dropped on the list are added through Items.AddRange.
    ''' </summary>
    Protected Overrides Sub OnDragDrop(ByVal e As DragEventArgs)
        MyBase.OnDragDrop(e)
        Dim paths As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
        If paths IsNot Nothing Then m_items.AddRange(Array.ConvertAll(paths, Function(p As String) New CShItem(p)))
    End Sub

    ''' <summary>
    ''' Orders items by one detail, then in CShItem order.
    ''' </summary>
    Private Class ItemComparer
        Implements IComparer

        Private ReadOnly m_detail As ColumnDetail
        Private ReadOnly m_descending As Boolean

        Public Sub New(ByVal detail As ColumnDetail, ByVal descending As Boolean)
            m_detail = detail
            m_descending = descending
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim a As CShItem = CType(x, ExpListItem).CShItem
            Dim b As CShItem = CType(y, ExpListItem).CShItem
            Dim result As Integer
            Select Case m_detail
                Case ColumnDetail.Size
                    result = a.Length.CompareTo(b.Length)
                Case ColumnDetail.Type
                    result = String.Compare(a.TypeName, b.TypeName, StringComparison.OrdinalIgnoreCase)
                Case ColumnDetail.DateModified
                    result = a.LastWriteTime.CompareTo(b.LastWriteTime)
            End Select
            If result = 0 Then result = a.CompareTo(b)
            Return If(m_descending, -result, result)
        End Function
    End Class

    ''' <summary>
    ''' The list's items as ExpListItems.
    ''' </summary>
    Public Class ExpListItemCollection
        Implements IEnumerable

        Private ReadOnly m_owner As ExpList

        Friend Sub New(ByVal owner As ExpList)
            m_owner = owner
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return m_owner.BaseItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ExpListItem
            Get
                Return CType(m_owner.BaseItems(index), ExpListItem)
            End Get
        End Property

        Public Sub Add(ByVal item As CShItem)
            AddRange(New CShItem() {item})
        End Sub

        Public Sub AddRange(ByVal items As CShItem())
            m_owner.AddItems(items)
        End Sub

        Public Sub Remove(ByVal item As ExpListItem)
            m_owner.BaseItems.Remove(item)
        End Sub

        Public Sub Clear()
            m_owner.BaseItems.Clear()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_owner.BaseItems.GetEnumerator()
        End Function
    End Class

    Private ReadOnly Property BaseItems() As ListViewItemCollection
        Get
            Return MyBase.Items
        End Get
    End Property

    ''' <summary>
    ''' Adds an ExpListItem for each CShItem, then raises ItemsAdded with them. Nothing is raised
    ''' for an empty array.
    ''' </summary>
    Private Sub AddItems(ByVal items As CShItem())
        If items.Length = 0 Then Return
        Dim added(items.Length - 1) As ExpListItem
        For i As Integer = 0 To items.Length - 1
            added(i) = New ExpListItem(items(i))
            ShowDetails(added(i))
        Next
        MyBase.Items.AddRange(added)
        RaiseEvent ItemsAdded(Me, New ExpListItemsAddedEventArgs(added))
    End Sub

    ''' <summary>
    ''' One detail column; it can be made with no arguments, as the designer's CollectionEditor does.
    ''' </summary>
    Public Class ExpListColumn
        Private m_detail As ColumnDetail

        Public Sub New()
        End Sub

        Public Sub New(ByVal detail As ColumnDetail)
            m_detail = detail
        End Sub

        <DefaultValue(GetType(ColumnDetail), "Name")> _
        Public Property Detail() As ColumnDetail
            Get
                Return m_detail
            End Get
            Set(ByVal value As ColumnDetail)
                m_detail = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The detail columns. Adding or removing one updates the ListView's columns and the items'
    ''' subitems.
    ''' </summary>
    Public Class ExpListColumnCollection
        Inherits CollectionBase

        Private ReadOnly m_owner As ExpList

        Friend Sub New(ByVal owner As ExpList)
            m_owner = owner
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As ExpListColumn
            Get
                Return CType(List(index), ExpListColumn)
            End Get
        End Property

        Public Function Add(ByVal column As ExpListColumn) As Integer
            Return List.Add(column)
        End Function

        Public Sub Remove(ByVal column As ExpListColumn)
            List.Remove(column)
        End Sub

        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            m_owner.ShowColumns()
        End Sub

        Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
            m_owner.ShowColumns()
        End Sub

        Protected Overrides Sub OnSetComplete(ByVal index As Integer, ByVal oldValue As Object, ByVal newValue As Object)
            m_owner.ShowColumns()
        End Sub

        Protected Overrides Sub OnClearComplete()
            m_owner.ShowColumns()
        End Sub
    End Class

    Public Class ExpListItemsAddedEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' The items just added, in an array of their own.
        ''' </summary>
        Public ReadOnly Items As ExpListItem()
        Public Sub New(ByVal items As ExpListItem())
            Me.Items = items
        End Sub
    End Class

    Public Class ExpListItemEventArgs
        Inherits EventArgs
        Public ReadOnly CShItem As CShItem
        Public Sub New(ByVal item As CShItem)
            CShItem = item
        End Sub
    End Class
End Class
