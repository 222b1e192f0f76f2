Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Whether a FileDialog opens files or saves one.
''' </summary>
Public Enum DialogType
    Open
    Save
End Enum

''' <summary>
''' The form behind OpenFileDialog and SaveFileDialog: a Browser above a file-name box and the
''' filters.
''' </summary>
Public Class FileDialog
    Private Shared ReadOnly StateNames As String() = {"Width", "Height", "View", "Folder"}

    Private m_type As DialogType
    Private m_filter As String = ""
    Private m_filterIndex As Integer = -1
    Private ReadOnly m_patterns As New List(Of String())
    Private m_append As Boolean = True
    Private m_selectedItems As CShItem() = New CShItem() {}

    Public Sub New()
        InitializeComponent()
        lblFileName.Text = My.Resources.ControlStrings.FileNameLabel
        btnCancel.Text = My.Resources.ControlStrings.Cancel
        browser.ExpList.MultiSelect = False
        AddHandler browser.ExpList.SelectedIndexChanged, AddressOf List_SelectedIndexChanged
        Type = DialogType.Open
    End Sub

    ''' <summary>
    ''' The caption and the accept button say Open or Save.
    ''' </summary>
    Public Property Type() As DialogType
        Get
            Return m_type
        End Get
        Set(ByVal value As DialogType)
            m_type = value
            Text = My.Resources.ControlStrings.ResourceManager.GetString(value.ToString())
            btnAccept.Text = Text
        End Set
    End Property

    ''' <summary>
    ''' Descriptions and patterns in pairs, as in "Text files|*.txt|All files|*.*"; the patterns of
    ''' one filter are split by ";".
    ''' </summary>
    Public Property Filter() As String
        Get
            Return m_filter
        End Get
        Set(ByVal value As String)
            m_filter = value
            cboFilter.Items.Clear()
            m_patterns.Clear()
            Dim parts As String() = If(value, "").Split("|"c)
            For i As Integer = 0 To parts.Length - 2 Step 2
                cboFilter.Items.Add(parts(i))
                m_patterns.Add(parts(i + 1).Split(";"c))
            Next
            SelectFilter()
        End Set
    End Property

    ''' <summary>
    ''' The chosen filter, zero-based; -1 takes the first.
    ''' </summary>
    Public Property SelectedFilterIndex() As Integer
        Get
            Return cboFilter.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            m_filterIndex = value
            SelectFilter()
        End Set
    End Property

    Public Property StartUpDirectory() As ExpTree.StartDir
        Get
            Return browser.StartUpDirectory
        End Get
        Set(ByVal value As ExpTree.StartDir)
            browser.StartUpDirectory = value
        End Set
    End Property

    Public Property RootDirectory() As ExpTree.StartDir
        Get
            Return browser.RootDirectory
        End Get
        Set(ByVal value As ExpTree.StartDir)
            browser.RootDirectory = value
        End Set
    End Property

    Public Property ShowHiddenFiles() As Boolean
        Get
            Return browser.ShowHiddenFiles
        End Get
        Set(ByVal value As Boolean)
            browser.ShowHiddenFiles = value
        End Set
    End Property

    Public Property Multiselect() As Boolean
        Get
            Return browser.ExpList.MultiSelect
        End Get
        Set(ByVal value As Boolean)
            browser.ExpList.MultiSelect = value
        End Set
    End Property

    ''' <summary>
    ''' When saving, a name with no extension gets the first extension of the active filter.
    ''' </summary>
    Public Property Append() As Boolean
        Get
            Return m_append
        End Get
        Set(ByVal value As Boolean)
            m_append = value
        End Set
    End Property

    Public ReadOnly Property SelectedItems() As CShItem()
        Get
            Return m_selectedItems
        End Get
    End Property

    Public ReadOnly Property SelectedItem() As CShItem
        Get
            If m_selectedItems.Length = 0 Then Return Nothing
            Return m_selectedItems(0)
        End Get
    End Property

    Public ReadOnly Property FileNames() As String()
        Get
            Return Array.ConvertAll(m_selectedItems, Function(item As CShItem) item.Path)
        End Get
    End Property

    Public ReadOnly Property FileName() As String
        Get
            If SelectedItem Is Nothing Then Return ""
            Return SelectedItem.Path
        End Get
    End Property

    Private Sub SelectFilter()
        If cboFilter.Items.Count = 0 Then
            browser.Filter = Nothing
        ElseIf m_filterIndex >= 0 AndAlso m_filterIndex < cboFilter.Items.Count Then
            cboFilter.SelectedIndex = m_filterIndex
        Else
            cboFilter.SelectedIndex = 0
        End If
    End Sub

    Private Sub cboFilter_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboFilter.SelectedIndexChanged
        If cboFilter.SelectedIndex >= 0 Then browser.Filter = m_patterns(cboFilter.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Files chosen in the list put their names in the file-name box.
    ''' </summary>
    Private Sub List_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim names As List(Of String) = ChosenFiles().ConvertAll(Function(file As CShItem) file.DisplayName)
        If names.Count > 0 Then txtFileName.Text = String.Join("; ", names.ToArray())
    End Sub

    ''' <summary>
    ''' The files chosen in the list; folders are left out.
    ''' </summary>
    Private Function ChosenFiles() As List(Of CShItem)
        Dim files As New List(Of CShItem)
        For Each item As ExpListItem In browser.SelectedListItems
            If Not item.CShItem.IsFolder Then files.Add(item.CShItem)
        Next
        Return files
    End Function

    Private Sub btnAccept_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAccept.Click
        Accept()
    End Sub

    Private Sub browser_FileActivate(ByVal sender As Object, ByVal e As ExpList.ExpListItemEventArgs) Handles browser.FileActivate
        Accept()
    End Sub

    ''' <summary>
    ''' Open takes the files chosen in the list, else the file the box names in the folder shown;
    ''' Save takes the name in the box. With no name the dialog stays open.
    ''' </summary>
    Private Sub Accept()
        Dim items As New List(Of CShItem)
        If m_type = DialogType.Open Then items = ChosenFiles()
        If items.Count = 0 Then
            Dim name As String = txtFileName.Text.Trim()
            If name = "" OrElse browser.ExpList.Folder Is Nothing Then Return
            If m_type = DialogType.Save AndAlso m_append AndAlso Not Path.HasExtension(name) Then name &= DefaultExtension()
            items.Add(New CShItem(Path.Combine(browser.ExpList.Folder.Path, name)))
        End If
        m_selectedItems = items.ToArray()
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' The extension of the active filter's first pattern: "*.txt" gives ".txt", "*.*" none.
    ''' </summary>
    Private Function DefaultExtension() As String
        If cboFilter.SelectedIndex < 0 Then Return ""
        Dim extension As String = Path.GetExtension(m_patterns(cboFilter.SelectedIndex)(0))
        If extension.Contains("*") Then Return ""
        Return extension
    End Function

    ''' <summary>
    ''' One table of one row: the form's width and height, the browser's View and the folder shown.
    ''' </summary>
    Public Function SaveState() As DataSet
        Dim state As New DataSet("FileDialogState")
        Dim table As DataTable = state.Tables.Add("State")
        For Each name As String In StateNames
            table.Columns.Add(name)
        Next
        Dim folder As String = ""
        If browser.ExpList.Folder IsNot Nothing Then folder = browser.ExpList.Folder.Path
        table.Rows.Add(Width, Height, browser.View.ToString(), folder)
        Return state
    End Function

    Public Sub SaveState(ByVal regKey As RegistryKey)
        Dim row As DataRow = SaveState().Tables(0).Rows(0)
        For Each name As String In StateNames
            regKey.SetValue(name, row(name))
        Next
    End Sub

    Public Sub LoadState(ByVal xmlFile As String)
        Dim state As New DataSet
        state.ReadXml(xmlFile)
        LoadState(state, False)
    End Sub

    Public Sub LoadState(ByVal savedState As DataSet, ByVal throwOnError As Boolean)
        Dim row As DataRow = Nothing
        If savedState.Tables.Count > 0 AndAlso savedState.Tables(0).Rows.Count > 0 Then row = savedState.Tables(0).Rows(0)
        LoadValues(Function(name As String) If(row IsNot Nothing AndAlso row.Table.Columns.Contains(name), row(name), Nothing), throwOnError)
    End Sub

    Public Sub LoadState(ByVal savedState As RegistryKey, ByVal throwOnError As Boolean)
        LoadValues(Function(name As String) savedState.GetValue(name), throwOnError)
    End Sub

    ''' <summary>
    ''' Puts each saved value back. A missing or unusable value is skipped, or thrown on when
    ''' throwOnError is True.
    ''' </summary>
    Private Sub LoadValues(ByVal savedValue As Func(Of String, Object), ByVal throwOnError As Boolean)
        For Each name As String In StateNames
            Try
                Dim value As Object = savedValue(name)
                If value Is Nothing OrElse IsDBNull(value) Then Throw New ArgumentException("No saved value for " & name)
                Select Case name
                    Case "Width"
                        Width = CInt(value)
                    Case "Height"
                        Height = CInt(value)
                    Case "View"
                        browser.View = CType([Enum].Parse(GetType(ExpListView), CStr(value)), ExpListView)
                    Case "Folder"
                        If Not browser.ExpTree.SelectFolder(CStr(value)) Then Throw New DirectoryNotFoundException(CStr(value))
                End Select
            Catch ex As Exception When Not throwOnError
            End Try
        Next
    End Sub
End Class
