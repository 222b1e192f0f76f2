''' <summary>
''' A form with an AdvancedFileSelector, its list pane shown, and two buttons that show an
''' OpenFileDialog and a SaveFileDialog. What each does is written to the console.
''' </summary>
Public Class Example
    Inherits Form

    Private WithEvents selector As New AdvancedFileSelector
    Private WithEvents openButton As New Button
    Private WithEvents saveButton As New Button
    ''' <summary>
    ''' Multiselect lets FileNames hold every chosen path, and the Filter string alternates a label
    ''' and its pattern, split by "|".
    ''' </summary>
    Private ReadOnly openDialog As New OpenFileDialog With {.Filter = "Text files|*.txt|All files|*.*", .Multiselect = True}
    Private ReadOnly saveDialog As New SaveFileDialog With {.Filter = "Text files|*.txt|All files|*.*"}

    Public Sub New()
        Text = "ExplorerControls example"
        ClientSize = New Drawing.Size(720, 300)
        selector.SelectionMode = SelectionModes.Advanced
        ' The selector fills the top 260 pixels of the 300-pixel-high client area, which leaves
        ' the strip below it for the buttons at y 266.
        selector.SetBounds(0, 0, 720, 260)
        openButton.Text = "Open..."
        openButton.SetBounds(8, 266, 100, 26)
        saveButton.Text = "Save..."
        saveButton.SetBounds(116, 266, 100, 26)
        Controls.AddRange(New Control() {selector, openButton, saveButton})
    End Sub

    Private Sub selector_FilesAdded(ByVal sender As Object, ByVal e As ExpList.ExpListItemsAddedEventArgs) Handles selector.FilesAdded
        Console.WriteLine("FilesAdded:")
        ' This prints the selector's current SelectedFiles, not the items carried in e.
        For Each item As ExpListItem In selector.SelectedFiles
            Console.WriteLine("  " & item.CShItem.Path)
        Next
    End Sub

    Private Sub openButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles openButton.Click
        ' ShowDialog's DialogResult prints as its name, such as OK or Cancel, and FileNames is
        ' joined with commas whatever that result is.
        Console.WriteLine("Open: " & openDialog.ShowDialog().ToString() & " " & String.Join(", ", openDialog.FileNames))
    End Sub

    Private Sub saveButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles saveButton.Click
        Console.WriteLine("Save: " & saveDialog.ShowDialog().ToString() & " " & saveDialog.FileName)
    End Sub

    Public Shared Sub Main()
        Application.Run(New Example)
    End Sub
End Class
