Option Strict On
Imports System.Windows.Forms.Control
Imports ExplorerControls.ExpList
Partial Class AdvancedFileSelector
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tips As System.Windows.Forms.ToolTip
    Friend WithEvents m_expList As ExpList
    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdvancedFileSelector))
        Me.tips = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.m_browser = New ExplorerControls.Browser()
        Me.flExpListTitle = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblExpListTitle = New System.Windows.Forms.Label()
        Me.m_expList = New ExplorerControls.ExpList()
        Me.m_removeAllButton = New ExplorerControls.FlatButton()
        Me.btnAdd = New System.Windows.Forms.Button()
        Me.btnRemove = New System.Windows.Forms.Button()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.flExpListTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel1.Controls.Add(Me.m_browser)
        Me.SplitContainer1.Panel1MinSize = 350
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Panel2.Controls.Add(Me.flExpListTitle)
        Me.SplitContainer1.Panel2.Controls.Add(Me.m_expList)
        Me.SplitContainer1.Panel2.Controls.Add(Me.m_removeAllButton)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnAdd)
        Me.SplitContainer1.Panel2.Controls.Add(Me.btnRemove)
        Me.SplitContainer1.Panel2MinSize = 0
        Me.SplitContainer1.Size = New System.Drawing.Size(697, 260)
        Me.SplitContainer1.SplitterDistance = 350
        Me.SplitContainer1.TabIndex = 5
        '
        'm_browser
        '
        Me.m_browser.AllowColumnReorder = False
        Me.m_browser.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_browser.BackColor = System.Drawing.SystemColors.Control
        Me.m_browser.FileOpenOnActivate = False
        Me.m_browser.Location = New System.Drawing.Point(3, 3)
        Me.m_browser.Name = "m_browser"
        Me.m_browser.Size = New System.Drawing.Size(344, 257)
        Me.m_browser.TabIndex = 0
        Me.m_browser.TileSize = New System.Drawing.Size(200, 80)
        Me.m_browser.View = ExplorerControls.ExpListView.Details
        '
        'flExpListTitle
        '
        Me.flExpListTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flExpListTitle.Controls.Add(Me.lblExpListTitle)
        Me.flExpListTitle.Location = New System.Drawing.Point(48, 4)
        Me.flExpListTitle.Name = "flExpListTitle"
        Me.flExpListTitle.Size = New System.Drawing.Size(287, 19)
        Me.flExpListTitle.TabIndex = 7
        '
        'lblExpListTitle
        '
        Me.lblExpListTitle.AutoSize = True
        Me.lblExpListTitle.Location = New System.Drawing.Point(3, 0)
        Me.lblExpListTitle.Name = "lblExpListTitle"
        Me.lblExpListTitle.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblExpListTitle.Size = New System.Drawing.Size(0, 13)
        Me.lblExpListTitle.TabIndex = 0
        Me.lblExpListTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'm_expList
        '
        Me.m_expList.AllowColumnReorder = True
        Me.m_expList.AllowDrop = True
        Me.m_expList.AllowNewFolders = False
        Me.m_expList.AllowRename = False
        Me.m_expList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.m_expList.AutoArrange = False
        Me.m_expList.BackColor = System.Drawing.Color.White
        Me.m_expList.FullRowSelect = True
        Me.m_expList.Location = New System.Drawing.Point(48, 24)
        Me.m_expList.Name = "m_expList"
        Me.m_expList.ShowItemToolTips = True
        Me.m_expList.Size = New System.Drawing.Size(287, 234)
        Me.m_expList.TabIndex = 1
        Me.m_expList.UseCompatibleStateImageBehavior = False
        '
        'm_removeAllButton
        '
        Me.m_removeAllButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(119, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(119, Byte), Integer))
        Me.m_removeAllButton.HighlightColor = System.Drawing.Color.Silver
        Me.m_removeAllButton.HighlightHoverColor = System.Drawing.Color.Gray
        Me.m_removeAllButton.HoverColor = System.Drawing.Color.DarkGray
        Me.m_removeAllButton.Image = CType(resources.GetObject("m_removeAllButton.Image"), System.Drawing.Image)
        Me.m_removeAllButton.Location = New System.Drawing.Point(3, 178)
        Me.m_removeAllButton.Name = "m_removeAllButton"
        Me.m_removeAllButton.Size = New System.Drawing.Size(40, 40)
        Me.m_removeAllButton.TabIndex = 4
        Me.m_removeAllButton.UseVisualStyleBackColor = False
        Me.m_removeAllButton.Visible = False
        '
        'btnAdd
        '
        Me.btnAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAdd.FlatAppearance.BorderSize = 0
        Me.btnAdd.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Gray
        Me.btnAdd.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.btnAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAdd.Image = Global.ExplorerControls.My.Resources.Images.btnAdd
        Me.btnAdd.Location = New System.Drawing.Point(3, 87)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(40, 40)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRemove.FlatAppearance.BorderSize = 0
        Me.btnRemove.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Gray
        Me.btnRemove.FlatAppearance.MouseOverBackColor = System.Drawing.Color.DarkGray
        Me.btnRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemove.Image = Global.ExplorerControls.My.Resources.Images.btnRemove
        Me.btnRemove.Location = New System.Drawing.Point(2, 133)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(40, 40)
        Me.btnRemove.TabIndex = 6
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'AdvancedFileSelector
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "AdvancedFileSelector"
        Me.Size = New System.Drawing.Size(697, 260)
        Me.SplitContainer1.Panel2Collapsed = True
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.flExpListTitle.ResumeLayout(False)
        Me.flExpListTitle.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents m_removeAllButton As ExplorerControls.FlatButton
    Friend WithEvents flExpListTitle As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblExpListTitle As System.Windows.Forms.Label
    Friend WithEvents m_browser As Browser
End Class
