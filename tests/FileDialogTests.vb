Imports System.Runtime.ExceptionServices
Imports Microsoft.Win32

''' <summary>
''' Each test drives a real dialog form: Run finds the visible FileDialog while ShowDialog blocks
''' and plays the user's part on it.
''' </summary>
Public Class FileDialogTests
    ''' <summary>
    ''' Index 0 keeps *.txt and gives Save the .txt extension; index 1 keeps *.* and gives none, as
    ''' Path.GetExtension returns .* which contains an asterisk.
    ''' </summary>
    Private Const TextFilter As String = "Text files|*.txt|All files|*.*"

    ''' <summary>
    ''' Shows a dialog and, once it is up, does to its form what a user would. Whatever the user
    ''' step leaves open is closed, and what it threw is thrown here.
    ''' </summary>
    Private Function Run(ByVal show As Func(Of DialogResult), ByVal user As Action(Of FileDialog)) As DialogResult
        Dim failure As ExceptionDispatchInfo = Nothing
        ' ShowDialog blocks until the form closes, so the user step runs from a timer tick inside
        ' the dialog's message loop.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   ' Stopped at once so the step runs only one time.
                                   timer.Stop()
                                   Dim form As FileDialog = Application.OpenForms.OfType(Of FileDialog)().Single(Function(f) f.Visible)
                                   Try
                                       user(form)
                                   Catch ex As Exception
                                       ' An exception in a Tick handler would surface in the
                                       ' message loop rather than in the test, so it is kept and
                                       ' rethrown after ShowDialog returns, with its original
                                       ' stack.
                                       failure = ExceptionDispatchInfo.Capture(ex)
                                   End Try
                                   ' Closing ends ShowDialog even when the step left the dialog
                                   ' open.
                                   form.Close()
                               End Sub
        timer.Start()
        Dim result As DialogResult = show()
        If failure IsNot Nothing Then failure.Throw()
        Return result
    End Function

    <Fact>
    Public Sub OpenListsTheFilteredFilesAndReturnsTheChosenOnes()
        Using folder As New TempFolder("a.txt", "b.txt", "c.log")
            Dim dialog As New OpenFileDialog With {.Filter = TextFilter}
            Assert.Equal(DialogResult.OK, Run(AddressOf dialog.ShowDialog, Sub(form)
                                                                               form.browser.ExpTree.SelectFolder(folder.Path)
                                                                               Assert.Equal({"a.txt", "b.txt"}, Names(form.browser.ExpList))
                                                                               form.btnAccept.PerformClick()
                                                                               ' Accept with nothing chosen and an empty name box
                                                                               ' returns early, so DialogResult stays None and the
                                                                               ' dialog stays up.
                                                                               Assert.Equal(DialogResult.None, form.DialogResult)
                                                                               SelectItems(form.browser.ExpList, "b.txt")
                                                                               ' Choosing a file in the list writes its display
                                                                               ' name into the box.
                                                                               Assert.Equal("b.txt", form.txtFileName.Text)
                                                                               form.btnAccept.PerformClick()
                                                                           End Sub))
            Assert.Equal(folder.Item("b.txt"), dialog.FileName)
            dialog.Multiselect = True
            ' The second run relies on the dialog still showing the folder chosen in the first.
            Run(AddressOf dialog.ShowDialog, Sub(form)
                                                 SelectItems(form.browser.ExpList, "a.txt", "b.txt")
                                                 form.btnAccept.PerformClick()
                                             End Sub)
            Assert.Equal({folder.Item("a.txt"), folder.Item("b.txt")}, dialog.FileNames)
        End Using
    End Sub

    <Fact>
    Public Sub SaveAppendsTheActiveFiltersExtensionToTheTypedName()
        Using folder As New TempFolder()
            Dim dialog As New SaveFileDialog With {.Filter = TextFilter}
            Assert.Equal(DialogResult.OK, Run(AddressOf dialog.ShowDialog, Sub(form)
                                                                               form.browser.ExpTree.SelectFolder(folder.Path)
                                                                               form.txtFileName.Text = "report"
                                                                               form.btnAccept.PerformClick()
                                                                           End Sub))
            ' report has no extension and filter 0 is active, so DefaultExtension gives .txt and
            ' the result is report.txt in the shown folder.
            Assert.Equal(folder.Item("report.txt"), dialog.FileName)
            Run(AddressOf dialog.ShowDialog, Sub(form)
                                                 form.cboFilter.SelectedIndex = 1
                                                 form.txtFileName.Text = "notes"
                                                 form.btnAccept.PerformClick()
                                             End Sub)
            ' Under filter 1 the pattern *.* yields no extension, so notes keeps its typed name,
            ' and SelectedFilterIndex reports the filter left active.
            Assert.Equal(folder.Item("notes"), dialog.FileName)
            Assert.Equal(1, dialog.SelectedFilterIndex)
        End Using
    End Sub

    <Fact>
    Public Sub CancelReturnsCancel()
        Dim dialog As New OpenFileDialog
        Assert.Equal(DialogResult.Cancel, Run(AddressOf dialog.ShowDialog, Sub(form) form.btnCancel.PerformClick()))
        Assert.Equal("", dialog.FileName)
    End Sub

    <Fact>
    Public Sub StateSavedToAFileOrTheRegistryLoadsIntoANewDialog()
        Using folder As New TempFolder()
            Dim dialog As New OpenFileDialog With {.ViewStyle = ExpListView.Details}
            Run(AddressOf dialog.ShowDialog, Sub(form) form.browser.ExpTree.SelectFolder(folder.Path))
            ' The state goes to an XML file and to a registry key, then each is loaded into a
            ' fresh dialog through the same asserts.
            dialog.SaveState(folder.Item("state.xml"))
            Dim key As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\ExplorerControlsTest")
            dialog.SaveState(key)
            For Each load As Action(Of OpenFileDialog) In {Sub(d As OpenFileDialog) d.LoadState(folder.Item("state.xml")), Sub(d As OpenFileDialog) d.LoadState(key)}
                Dim loaded As New OpenFileDialog
                load(loaded)
                Assert.Equal(ExpListView.Details, loaded.ViewStyle)
                ' The folder is read back through SaveState's Folder column.
                Assert.Equal(folder.Path, loaded.SaveState().Tables(0).Rows(0)("Folder"))
            Next
            Registry.CurrentUser.DeleteSubKeyTree("Software\ExplorerControlsTest")
        End Using
    End Sub

    <Fact>
    Public Sub AnUnusableSavedValueIsSkippedOrThrownOn()
        Dim state As DataSet = New OpenFileDialog().SaveState()
        state.Tables(0).Rows(0)("View") = "Sideways"
        ' Width is set as the string 700, which CInt turns into 700; the View name matches no
        ' ExpListView value, so Enum.Parse throws ArgumentException.
        state.Tables(0).Rows(0)("Width") = "700"
        Dim dialog As New OpenFileDialog
        dialog.LoadState(state)
        ' Without the flag Width, read before View, still loads.
        Assert.Equal(700, CInt(dialog.SaveState().Tables(0).Rows(0)("Width")))
        ' With throwOnError the View failure propagates as ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() dialog.LoadState(state, True))
    End Sub
End Class
