Imports System.ComponentModel
Imports System.IO

''' <summary>
''' The folder tree of the Browser. It shows RootDirectory and the folders under it, loading a
''' node's subfolders when it is expanded. Each node's Tag is its CShItem.
''' </summary>
Public Class ExpTree
    Inherits TreeView

    ''' <summary>
    ''' The folders the tree can start from, with Environment.SpecialFolder's values.
    ''' </summary>
    Public Enum StartDir
        None = -1
        Desktop = Environment.SpecialFolder.Desktop
        MyComputer = Environment.SpecialFolder.MyComputer
        Personal = Environment.SpecialFolder.Personal
    End Enum

    Public Event FolderSelected(ByVal sender As Object, ByVal folder As CShItem)

    Private m_rootDirectory As StartDir = StartDir.None
    Private m_startUpDirectory As StartDir = StartDir.None
    Private m_showHiddenFiles As Boolean = True

    Public Sub New()
        LoadRoot()
        SelectStartUpDirectory()
    End Sub

    <DefaultValue(GetType(StartDir), "None")> _
    Public Property RootDirectory() As StartDir
        Get
            Return m_rootDirectory
        End Get
        Set(ByVal value As StartDir)
            m_rootDirectory = value
            LoadRoot()
            SelectStartUpDirectory()
        End Set
    End Property

    ''' <summary>
    ''' Setting it selects its folder; None selects the root.
    ''' </summary>
    <DefaultValue(GetType(StartDir), "None")> _
    Public Property StartUpDirectory() As StartDir
        Get
            Return m_startUpDirectory
        End Get
        Set(ByVal value As StartDir)
            m_startUpDirectory = value
            SelectStartUpDirectory()
        End Set
    End Property

    ''' <summary>
    ''' Hidden folders are left out of the tree when False. Setting it loads the tree again and
    ''' selects the folder that was selected.
    ''' </summary>
    <DefaultValue(True)> _
    Public Property ShowHiddenFiles() As Boolean
        Get
            Return m_showHiddenFiles
        End Get
        Set(ByVal value As Boolean)
            m_showHiddenFiles = value
            Dim selected As TreeNode = SelectedNode
            LoadRoot()
            If selected Is Nothing OrElse Not SelectFolder(CType(selected.Tag, CShItem)) Then SelectedNode = Nodes(0)
        End Set
    End Property

    ''' <summary>
    ''' Selects the folder with this path, expanding the tree down to it. Returns False when the
    ''' folder is not in the tree.
    ''' </summary>
    Public Function SelectFolder(ByVal path As String) As Boolean
        Dim target As String = FolderKey(IO.Path.GetFullPath(path))
        Dim node As TreeNode = Nodes(0)
        Do While node IsNot Nothing
            Dim nodePath As String = FolderKey(CType(node.Tag, CShItem).Path)
            If String.Equals(nodePath, target, StringComparison.OrdinalIgnoreCase) Then
                SelectedNode = node
                Return True
            End If
            If Not target.StartsWith(nodePath, StringComparison.OrdinalIgnoreCase) Then Return False
            LoadChildren(node)
            node.Expand()
            Dim nextNode As TreeNode = Nothing
            For Each child As TreeNode In node.Nodes
                If target.StartsWith(FolderKey(CType(child.Tag, CShItem).Path), StringComparison.OrdinalIgnoreCase) Then nextNode = child
            Next
            node = nextNode
        Loop
        Return False
    End Function

    Public Function SelectFolder(ByVal folder As CShItem) As Boolean
        Return SelectFolder(folder.Path)
    End Function

    ''' <summary>
    ''' The path with one separator at its end, so that a folder's key starts every path under it.
    ''' </summary>
    Private Shared Function FolderKey(ByVal path As String) As String
        Return path.TrimEnd(IO.Path.DirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' None, and a special folder that has no folder here (Mono gives MyComputer no path), stand
    ''' for the root of the file system.
    ''' </summary>
    Private Shared Function FolderPath(ByVal dir As StartDir) As String
        Dim folder As String = ""
        If dir <> StartDir.None Then folder = Environment.GetFolderPath(CType(dir, Environment.SpecialFolder))
        If Directory.Exists(folder) Then Return folder
        Return Path.GetPathRoot(Environment.CurrentDirectory)
    End Function

    Private Sub LoadRoot()
        Nodes.Clear()
        Dim root As TreeNode = MakeNode(New CShItem(FolderPath(m_rootDirectory)))
        Nodes.Add(root)
        LoadChildren(root)
        root.Expand()
    End Sub

    Private Sub SelectStartUpDirectory()
        If m_startUpDirectory = StartDir.None OrElse Not SelectFolder(FolderPath(m_startUpDirectory)) Then
            SelectedNode = Nodes(0)
        End If
    End Sub

    ''' <summary>
    ''' A node gets one empty child, so that it can be expanded, until its subfolders are loaded.
    ''' </summary>
    Private Function MakeNode(ByVal folder As CShItem) As TreeNode
        Dim node As New TreeNode(folder.DisplayName)
        node.Tag = folder
        node.Nodes.Add(New TreeNode())
        Return node
    End Function

    Private Sub LoadChildren(ByVal node As TreeNode)
        If node.Nodes.Count = 1 AndAlso node.Nodes(0).Tag Is Nothing Then
            node.Nodes.Clear()
            Dim folders As ArrayList = CType(node.Tag, CShItem).GetDirectories()
            folders.Sort()
            For Each folder As CShItem In folders
                If m_showHiddenFiles OrElse Not folder.IsHidden Then node.Nodes.Add(MakeNode(folder))
            Next
        End If
    End Sub

    Protected Overrides Sub OnBeforeExpand(ByVal e As TreeViewCancelEventArgs)
        LoadChildren(e.Node)
        MyBase.OnBeforeExpand(e)
    End Sub

    Protected Overrides Sub OnAfterSelect(ByVal e As TreeViewEventArgs)
        MyBase.OnAfterSelect(e)
        RaiseEvent FolderSelected(Me, CType(e.Node.Tag, CShItem))
    End Sub
End Class
