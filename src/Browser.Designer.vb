Partial Class Browser
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.split = New System.Windows.Forms.SplitContainer()
        Me.tree = New ExplorerControls.ExpTree()
        Me.list = New ExplorerControls.ExpList()
        Me.split.Panel1.SuspendLayout()
        Me.split.Panel2.SuspendLayout()
        Me.split.SuspendLayout()
        Me.SuspendLayout()
        '
        'split
        '
        Me.split.Dock = System.Windows.Forms.DockStyle.Fill
        Me.split.Location = New System.Drawing.Point(0, 0)
        Me.split.Name = "split"
        Me.split.Panel1.Controls.Add(Me.tree)
        Me.split.Panel2.Controls.Add(Me.list)
        Me.split.Size = New System.Drawing.Size(344, 257)
        Me.split.SplitterDistance = 130
        Me.split.TabIndex = 0
        '
        'tree
        '
        Me.tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tree.HideSelection = False
        Me.tree.Name = "tree"
        Me.tree.TabIndex = 0
        '
        'list
        '
        Me.list.AllowColumnReorder = True
        Me.list.Dock = System.Windows.Forms.DockStyle.Fill
        Me.list.Name = "list"
        Me.list.TabIndex = 1
        Me.list.UseCompatibleStateImageBehavior = False
        '
        'Browser
        '
        Me.Controls.Add(Me.split)
        Me.Name = "Browser"
        Me.Size = New System.Drawing.Size(344, 257)
        Me.split.Panel1.ResumeLayout(False)
        Me.split.Panel2.ResumeLayout(False)
        Me.split.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents split As System.Windows.Forms.SplitContainer
    Friend WithEvents tree As ExplorerControls.ExpTree
    Friend WithEvents list As ExplorerControls.ExpList
End Class
