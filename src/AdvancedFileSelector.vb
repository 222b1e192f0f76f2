' Pairs a file browser (m_browser) with a list of chosen items (m_expList) and moves items between
' them. The Add button, or activating a file in the browser, copies browser items into the list,
' and the two remove buttons take them out again. The list's ItemsAdded handler drops repeated
' paths unless AllowDoubles is set, replaces added folders with their files when FilesOnly is set,
' and then raises FilesAdded. Most properties forward to one or both child controls so that
' settings like Filter and ShowHiddenFiles stay in step. SelectionMode shows or hides Panel2 of
' SplitContainer1, and Lock and Unlock share the saved context menu in m_contextMenu.
Imports System.Drawing.Design
Imports System.Security.Permissions
Imports System.Collections.Generic
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
''' <summary>
'''Advanced FileSelector with a list of selected files
''' </summary>
<ClassInterface(ClassInterfaceType.None), _
DefaultEvent("FilesAdded")> _
Public Class AdvancedFileSelector
    Inherits UserControl


    ''' <summary>
    ''' Runs InitializeComponent first because the tooltips and the saved menu read child controls
    ''' that it creates.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        tips.SetToolTip(btnAdd, My.Resources.ControlStrings.Add)
        tips.SetToolTip(btnRemove, My.Resources.ControlStrings.RemoveNS)
        tips.SetToolTip(m_removeAllButton, My.Resources.ControlStrings.RemoveAll)
        ' Captures the list's menu as assigned in the designer, so Unlock has a menu to restore
        ' even if Lock never found one.
        m_contextMenu = m_expList.ContextMenuStrip
    End Sub
    ''' <summary>
    ''' SelectionModeChanged is raised by ChangeSelectionMode after the new mode has been stored and
    ''' the panel updated.
    ''' </summary>
    Public Delegate Sub SelectionModeChangedHandler(ByVal sender As Object, ByVal e As SelectionModeChangedEventArgs)
    Public Event SelectionModeChanged As SelectionModeChangedHandler

    ''' <summary>
    ''' FilesAdded is raised only at the end of the list's ItemsAdded handler, after duplicates and
    ''' folders have been dealt with, and it passes on the list's own event args.
    ''' </summary>
    Public Event FilesAdded As ExpList.ItemsAddedEventHandler
    Protected Overridable Sub OnFilesAdded(ByVal e As ExpList.ExpListItemsAddedEventArgs)
        RaiseEvent FilesAdded(Me, e)
    End Sub
    <Browsable(False)> _
    Public ReadOnly Property ExpList() As ExpList
        Get
            Return m_expList
        End Get
    End Property
    <Browsable(False)> _
Public ReadOnly Property Browser() As Browser
        Get
            Return m_browser
        End Get
    End Property
    <Browsable(False)> _
Public ReadOnly Property AddFilesButton() As Button
        Get
            Return btnAdd
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property RemoveFilesButton() As Button
        Get
            Return btnRemove
        End Get
    End Property
    <Browsable(False)> _
    Public ReadOnly Property RemoveAllButton() As FlatButton
        Get
            Return m_removeAllButton
        End Get
    End Property
    ''' <summary>
    ''' Checked in two places: by the Add button before adding, and by the ItemsAdded handler after
    ''' adding.
    ''' </summary>
    Private m_allowDoubles As Boolean = False
    <Category("Behavior")> _
    <Description("Allow the same file to be added to the list twice.")> _
    <DefaultValue(False)> _
    Public Property AllowDoubles() As Boolean
        Get
            Return m_allowDoubles
        End Get
        Set(ByVal value As Boolean)
            m_allowDoubles = value
        End Set
    End Property
    ''' <summary>
    ''' The getter reads only the list, but the setter writes both the list and the browser.
    ''' </summary>
    <Category("Behavior")> _
     <Description("Add hidden files to the list.")> _
    <DefaultValue(True)> _
    Public Property ShowHiddenFiles() As Boolean
        Get
            Return m_expList.ShowHiddenFiles
        End Get
        Set(ByVal value As Boolean)

            m_expList.ShowHiddenFiles = value
            m_browser.ShowHiddenFiles = value
        End Set
    End Property
    ''' <summary>
    ''' Only ChangeSelectionMode writes this field, and the property setter always goes through it,
    ''' so the panel state and the event follow every assignment.
    ''' </summary>
    Private _selectionMode As SelectionModes = SelectionModes.Regular
    <Category("Behavior")> _
    <Description("Choose the selection mode.")> _
    <DefaultValueAttribute(SelectionModes.Regular)> _
    Public Property SelectionMode() As SelectionModes
        Get
            Return _selectionMode
        End Get
        Set(ByVal value As SelectionModes)
            ChangeSelectionMode(value)
        End Set
    End Property
    <Category("Behavior")> _
    <Description("Allow Drag and Drop to select files.")> _
    <DefaultValue(True)> _
    Public Property AllowDragDrop() As Boolean
        Get
            Return m_expList.AllowDrop
        End Get
        Set(ByVal value As Boolean)
            m_expList.AllowDrop = value
        End Set
    End Property
    <Category("Behavior")> _
    <Description("Startup directory for the browser."), _
    DefaultValue(GetType(ExpTree.StartDir), "None")> _
    Public Property StartUpDirectory() As ExpTree.StartDir
        Get
            Return m_browser.StartUpDirectory
        End Get
        Set(ByVal value As ExpTree.StartDir)
            m_browser.StartUpDirectory = value
        End Set
    End Property

    <Category("Behavior")> _
    <Description("Root directory for the browser."), _
    DefaultValue(GetType(ExpTree.StartDir), "None")> _
    Public Property RootDirectory() As ExpTree.StartDir
        Get
            Return m_browser.RootDirectory
        End Get
        Set(ByVal value As ExpTree.StartDir)
            m_browser.RootDirectory = value
        End Set
    End Property
    ''' <summary>
    ''' The same array is given to both the list and the browser, and the getter returns the list's
    ''' copy of the reference.
    ''' </summary>
    <Category("Behavior")> _
    <Description("Filters the file types shown.")> _
    <DefaultValueAttribute(CType(Nothing, Object))> _
    Public Property Filter() As String()
        Get
            Return m_expList.Filter
        End Get
        Set(ByVal value As String())
            m_expList.Filter = value
            m_browser.Filter = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the chosen-file list's Items, not the browser's current selection.
    ''' </summary>
    <Browsable(False)> _
 Public ReadOnly Property SelectedFiles() As ExpList.ExpListItemCollection
        Get
            Return m_expList.Items
        End Get
    End Property

    ''' <summary>
    ''' Content serialization makes the designer write out the column items themselves rather than
    ''' the collection reference.
    ''' </summary>
    <EditorAttribute(GetType(CollectionEditor), GetType(UITypeEditor)), _
    DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content), _
    Category("Behavior")> _
    Public ReadOnly Property BrowserColumns() As ExpList.ExpListColumnCollection
        Get
            Return m_browser.Columns
        End Get
    End Property
    <EditorAttribute(GetType(CollectionEditor), GetType(UITypeEditor)), _
    DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Content), _
    Category("Behavior")> _
    Public ReadOnly Property ExpListColumns() As ExpList.ExpListColumnCollection
        Get
            Return m_expList.Columns
        End Get
    End Property
    <Category("Behavior")> _
    <Description("Determines ExpList View Style."), _
    DefaultValue(GetType(ExpListView), "LargeIcon")> _
    Public Property BrowserView() As ExpListView
        Get
            Return m_browser.View
        End Get
        Set(ByVal value As ExpListView)
            m_browser.View = value
        End Set
    End Property
    <Category("Behavior")> _
    <Description("Determines ExpList View Style."), _
    DefaultValue(GetType(ExpListView), "LargeIcon")> _
    Public Property ExpListView() As ExpListView
        Get
            Return m_expList.View
        End Get
        Set(ByVal value As ExpListView)
            m_expList.View = value
        End Set
    End Property

    ''' <summary>
    ''' The getter reports only the browser's value, so changing one child directly through the
    ''' Browser or ExpList property can make it disagree with the list.
    ''' </summary>
    <Category("Behavior")> _
<Description("Allow the user to change the available columns by activating the ColumnHeaderContextMenu."), _
    DefaultValue(True)> _
    Public Property AllowColumnChanges() As Boolean
        Get
            Return m_browser.AllowColumnChanges
        End Get
        Set(ByVal value As Boolean)
            m_browser.AllowColumnChanges = value
            m_expList.AllowColumnChanges = value
        End Set
    End Property
    <Category("Behavior")> _
   <Description("Allow the user to rename files and folders."), _
    DefaultValue(True)> _
    Public Property AllowRename() As Boolean
        Get
            Return m_browser.AllowRename
        End Get
        Set(ByVal value As Boolean)
            m_browser.AllowRename = value
            m_expList.AllowRename = value
        End Set
    End Property
    <Category("Behavior")> _
 <Description("Allow the user to create new folders."), _
    DefaultValue(True)> _
    Public Property AllowNewFolders() As Boolean
        Get
            Return m_browser.AllowNewFolders
        End Get
        Set(ByVal value As Boolean)
            m_browser.AllowNewFolders = value
        End Set
    End Property
    <Category("Behavior")> _
<Description("Determines whether ExpList columns can be reordered by the user."), _
    DefaultValue(True)> _
    Public Property AllowColumnReorder() As Boolean
        Get
            Return m_browser.AllowColumnReorder
        End Get
        Set(ByVal value As Boolean)
            m_browser.AllowColumnReorder = value
            m_expList.AllowColumnReorder = value
        End Set
    End Property
    ''' <summary>
    ''' Read by the ItemsAdded handler to decide whether added folders are expanded into files.
    ''' </summary>
    Private m_filesOnly As Boolean = True
    <Category("Behavior")> _
 <Description("Determines whether only files can be selected."), _
    DefaultValue(True)> _
    Public Property FilesOnly() As Boolean
        Get
            Return m_filesOnly
        End Get
        Set(ByVal value As Boolean)
            m_filesOnly = value
        End Set
    End Property
    ''' <summary>
    ''' Read by AddFilesFromFolder to choose between the folder's direct files and FillExpList.
    ''' </summary>
    Private m_subFolders As Boolean = True
    <Description("Determines whether subfolders will be searched when adding files from a folder."), _
DefaultValue(True)> _
    <Category("Behavior")> _
    Public Property SubFolders() As Boolean
        Get
            Return m_subFolders
        End Get
        Set(ByVal value As Boolean)
            m_subFolders = value
        End Set
    End Property
    <Category("Appearance")> _
    <Description("Set title for the exp list panel")> _
    Public Property ExpListTitle() As String
        Get
            Return lblExpListTitle.Text
        End Get
        Set(ByVal value As String)
            lblExpListTitle.Text = value
        End Set
    End Property

    <Category("Appearance")> _
    <Description("")> _
    Public Property ExpRightToLeft() As RightToLeft
        Get
            Return flExpListTitle.RightToLeft
        End Get
        Set(ByVal value As RightToLeft)
            flExpListTitle.RightToLeft = value
        End Set
    End Property
    ''' <summary>
    ''' For each selected browser item, unless doubles are allowed, scans the whole list for an
    ''' equal path; a match jumps to NextItem and skips the add. For example, with A and B selected
    ''' and B already listed, only A is added.
    ''' </summary>
    Private Sub addFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        For Each item As ExpListItem In m_browser.SelectedListItems
            If Not m_allowDoubles Then
                For Each dItem As ExpListItem In m_expList.Items
                    If dItem.CShItem.Path = item.CShItem.Path Then
                        GoTo NextItem
                    End If
                Next
            End If
            ' The ItemsAdded handler will check for doubles again after this add.
            m_expList.Items.Add(item.CShItem)
NextItem:
        Next
    End Sub

    ''' <summary>
    ''' Removes every highlighted entry of the chosen-file list, leaving the browser untouched.
    ''' </summary>
    Private Sub removeFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        Dim item As ExpListItem
        For Each item In m_expList.SelectedItems
            m_expList.Items.Remove(item)
        Next
    End Sub

    Private Sub removeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_removeAllButton.Click
        m_expList.Items.Clear()
    End Sub

    ''' <summary>
    ''' Adds without the path check done by the Add button, so duplicates from a file activation are
    ''' caught only by the ItemsAdded handler.
    ''' </summary>
    Private Sub fileBrowser_FileActivate(ByVal sender As Object, ByVal e As ExpList.ExpListItemEventArgs) Handles m_browser.FileActivate
        m_expList.Items.Add(e.CShItem)
    End Sub

    ''' <summary>
    ''' Works on the whole list first (duplicates), then only on the newly added items in e.Items
    ''' (folders).
    ''' </summary>
    Private Sub ExpList_ItemsAdded(ByVal sender As Object, ByVal e As ExpList.ExpListItemsAddedEventArgs) Handles m_expList.ItemsAdded
        Me.Cursor = Cursors.WaitCursor
        If Not m_allowDoubles Then
            ' Paths are recorded in list order, so the first occurrence stays and later ones are
            ' collected. For example, paths X, Y, X put only the third item in doubleItems.
            ' Removal waits until after the index loop so the loop's indices are not shifted
            ' mid-pass.
            Dim itemNames As ArrayList = New ArrayList
            Dim doubleItems As ArrayList = New ArrayList
            For i As Integer = 0 To m_expList.Items.Count - 1
                ' Empty slots in the list are skipped and contribute no path.
                If Not m_expList.Items(i) Is Nothing Then
                    Dim item As ExpListItem = m_expList.Items(i)
                    If itemNames.IndexOf(item.CShItem.Path) > -1 Then
                        doubleItems.Add(item)
                    End If
                    itemNames.Add(item.CShItem.Path)
                End If
            Next
            Dim removeItem As ExpListItem
            For Each removeItem In doubleItems
                m_expList.Items.Remove(removeItem)
            Next
        End If

        ' Each added folder is replaced by its contents and the folder entry itself is taken out
        ' of the list.
        If m_filesOnly Then
            Dim item As ExpListItem
            For Each item In e.Items
                If item.CShItem.IsFolder Then
                    AddFilesFromFolder(item.CShItem)
                    m_expList.Items.Remove(item)
                End If
            Next
        End If
        ' The cursor is restored before FilesAdded is raised, so subscribers run with the normal
        ' cursor.
        Me.Cursor = Cursors.Default
        OnFilesAdded(e)
    End Sub
    ''' <summary>
    ''' Without SubFolders, only the folder's direct files from GetFiles are added, sorted by
    ''' ArrayList.Sort and converted to a CShItem array for AddRange. An empty folder adds nothing.
    ''' With SubFolders, the work is handed to the list's FillExpList.
    ''' </summary>
    Private Sub AddFilesFromFolder(ByVal folder As CShItem)
        If Not m_subFolders Then
            Dim files As ArrayList = folder.GetFiles
            If files.Count > 0 Then
                files.Sort()
                m_expList.Items.AddRange(CType(files.ToArray(GetType(CShItem)), CShItem()))
            End If
        Else
            m_expList.FillExpList(folder, False)
        End If
    End Sub
    ''' <summary>
    ''' Holds the list's context menu while Lock has it removed. It is written by the constructor
    ''' and by Lock, and read by Unlock.
    ''' </summary>
    Private m_contextMenu As ContextMenuStrip
    ''' <summary>
    ''' The current menu is stored before it is cleared so Unlock can restore it. A second Lock finds
    ''' no menu and keeps the one already stored.
    ''' </summary>
    Public Sub Lock()
        ' Only the chosen-file list is locked; the browser keeps its column, sort and menu
        ' settings.
        m_expList.AllowColumnReorder = False
        m_expList.AllowColumnChanges = False
        m_expList.Sortable = False
        If m_expList.ContextMenuStrip IsNot Nothing Then m_contextMenu = m_expList.ContextMenuStrip
        m_expList.ContextMenuStrip = Nothing
    End Sub
    Public Sub Unlock()
        ' Each flag is set to True regardless of its value before Lock. A False set earlier
        ' through AllowColumnReorder or AllowColumnChanges is therefore overwritten.
        m_expList.AllowColumnReorder = True
        m_expList.Sortable = True
        m_expList.AllowColumnChanges = True
        m_expList.ContextMenuStrip = m_contextMenu
    End Sub
    ''' <summary>
    ''' Every mode other than Regular shows Panel2. The event is raised on every call, even when the
    ''' mode has not changed.
    ''' </summary>
    Public Sub ChangeSelectionMode(ByVal NewMode As SelectionModes)
        If NewMode = SelectionModes.Regular Then
            SplitContainer1.Panel2Collapsed = True
        Else
            SplitContainer1.Panel2Collapsed = False
        End If
        _selectionMode = NewMode
        RaiseEvent SelectionModeChanged(Me, New SelectionModeChangedEventArgs(_selectionMode))
    End Sub
End Class

''' <summary>
''' Carries the new mode to SelectionModeChanged subscribers as a public field set once in the
''' constructor.
''' </summary>
Public Class SelectionModeChangedEventArgs
    Inherits System.EventArgs
    Public SelectionMode As SelectionModes
    Public Sub New(ByVal mode As SelectionModes)
        SelectionMode = mode
    End Sub
End Class
