Imports System.IO

''' <summary>
''' One file or folder of the file system, made from its path. Items sort folders first, then by
''' name ignoring case.
''' </summary>
Public Class CShItem
    Implements IComparable

    Private ReadOnly m_info As FileSystemInfo

    Public Sub New(ByVal path As String)
        If Directory.Exists(path) Then
            m_info = New DirectoryInfo(path)
        Else
            m_info = New FileInfo(path)
        End If
    End Sub

    ''' <summary>
    ''' The full path.
    ''' </summary>
    Public ReadOnly Property Path() As String
        Get
            Return m_info.FullName
        End Get
    End Property

    ''' <summary>
    ''' The name shown for the item; a root folder, which has no name, shows its path.
    ''' </summary>
    Public ReadOnly Property DisplayName() As String
        Get
            If m_info.Name = "" Then Return m_info.FullName
            Return m_info.Name
        End Get
    End Property

    Public ReadOnly Property IsFolder() As Boolean
        Get
            Return TypeOf m_info Is DirectoryInfo
        End Get
    End Property

    Public ReadOnly Property IsHidden() As Boolean
        Get
            Return (m_info.Attributes And FileAttributes.Hidden) = FileAttributes.Hidden
        End Get
    End Property

    ''' <summary>
    ''' A file's size in bytes; 0 for a folder.
    ''' </summary>
    Public ReadOnly Property Length() As Long
        Get
            If IsFolder Then Return 0
            Return CType(m_info, FileInfo).Length
        End Get
    End Property

    Public ReadOnly Property TypeName() As String
        Get
            If IsFolder Then Return My.Resources.ControlStrings.FolderType
            Return String.Format(My.Resources.ControlStrings.FileType, m_info.Extension.TrimStart("."c).ToUpper()).Trim()
        End Get
    End Property

    Public ReadOnly Property LastWriteTime() As Date
        Get
            Return m_info.LastWriteTime
        End Get
    End Property

    ''' <summary>
    ''' The folder's direct subfolders, as CShItems.
    ''' </summary>
    Public Function GetDirectories() As ArrayList
        Return New ArrayList(Array.ConvertAll(Directory.GetDirectories(Path), Function(folder As String) New CShItem(folder)))
    End Function

    ''' <summary>
    ''' The folder's direct files, as CShItems.
    ''' </summary>
    Public Function GetFiles() As ArrayList
        Return New ArrayList(Array.ConvertAll(Directory.GetFiles(Path), Function(file As String) New CShItem(file)))
    End Function

    Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
        Dim other As CShItem = CType(obj, CShItem)
        If IsFolder <> other.IsFolder Then Return If(IsFolder, -1, 1)
        Return String.Compare(DisplayName, other.DisplayName, StringComparison.OrdinalIgnoreCase)
    End Function
End Class
