Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A new folder under the temp path holding the named files (each holds its own name), removed on
''' Dispose.
''' </summary>
Friend Class TempFolder
    Implements IDisposable

    Public ReadOnly Path As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())

    Public Sub New(ByVal ParamArray names As String())
        Directory.CreateDirectory(Path)
        For Each name As String In names
            Directory.CreateDirectory(IO.Path.GetDirectoryName(Item(name)))
            File.WriteAllText(Item(name), name)
        Next
    End Sub

    Public Function Item(ByVal name As String) As String
        Return IO.Path.Combine(Path, name)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Path, True)
    End Sub
End Class

Friend Module Helpers
    ''' <summary>
    ''' Puts the control on a shown form, as a program does.
    ''' </summary>
    Public Function Shown(Of T As Control)(ByVal control As T) As T
        Dim form As New Form
        form.Controls.Add(control)
        form.Show()
        Application.DoEvents()
        Return control
    End Function

    ''' <summary>
    ''' Calls a control's protected On... method, as the user's mouse or keyboard does.
    ''' </summary>
    Public Sub Raise(ByVal control As Control, ByVal method As String, ByVal e As EventArgs)
        control.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, New Object() {e})
    End Sub

    Public Function Paths(ByVal items As IEnumerable) As String()
        Return items.Cast(Of ExpListItem)().Select(Function(item) item.CShItem.Path).ToArray()
    End Function

    Public Function Names(ByVal list As ListView) As String()
        Return list.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text).ToArray()
    End Function

    Public Sub SelectItems(ByVal list As ListView, ByVal ParamArray names As String())
        For Each item As ListViewItem In list.Items
            item.Selected = names.Contains(item.Text)
        Next
    End Sub
End Module
