Partial Class fileManager
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(fileManager))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbEdit = New System.Windows.Forms.ToolBarButton
        Me.tbSeperate = New System.Windows.Forms.ToolBarButton
        Me.tbPreview = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.tvFTP = New System.Windows.Forms.TreeView
        Me.cmOptions = New System.Windows.Forms.ContextMenu
        Me.cmEditMenuItem = New System.Windows.Forms.MenuItem
        Me.cmPreviewMenuItem = New System.Windows.Forms.MenuItem
        Me.cmRemoveMenuItem = New System.Windows.Forms.MenuItem
        Me.ilTreeView = New System.Windows.Forms.ImageList(Me.components)
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.txtDebug = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbEdit, Me.tbSeperate, Me.tbPreview})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ImageList1
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(256, 28)
        Me.ToolBar1.TabIndex = 0
        '
        'tbEdit
        '
        Me.tbEdit.ImageIndex = 0
        Me.tbEdit.Tag = "FileEdit"
        Me.tbEdit.ToolTipText = "Edit File"
        '
        'tbSeperate
        '
        Me.tbSeperate.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbPreview
        '
        Me.tbPreview.ImageIndex = 1
        Me.tbPreview.Tag = "FilePreview"
        Me.tbPreview.ToolTipText = "Preview File"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'tvFTP
        '
        Me.tvFTP.ContextMenu = Me.cmOptions
        Me.tvFTP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvFTP.ImageList = Me.ilTreeView
        Me.tvFTP.Location = New System.Drawing.Point(0, 31)
        Me.tvFTP.Name = "tvFTP"
        Me.tvFTP.Size = New System.Drawing.Size(256, 273)
        Me.tvFTP.TabIndex = 1
        '
        'cmOptions
        '
        Me.cmOptions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmEditMenuItem, Me.cmPreviewMenuItem, Me.cmRemoveMenuItem})
        '
        'cmEditMenuItem
        '
        Me.cmEditMenuItem.Index = 0
        Me.cmEditMenuItem.Text = "Edit File"
        '
        'cmPreviewMenuItem
        '
        Me.cmPreviewMenuItem.Index = 1
        Me.cmPreviewMenuItem.Text = "Preview File"
        '
        'cmRemoveMenuItem
        '
        Me.cmRemoveMenuItem.Index = 2
        Me.cmRemoveMenuItem.Text = "Remove File"
        '
        'ilTreeView
        '
        Me.ilTreeView.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilTreeView.ImageStream = CType(resources.GetObject("ilTreeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilTreeView.TransparentColor = System.Drawing.Color.Transparent
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 28)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(256, 3)
        Me.Splitter1.TabIndex = 2
        Me.Splitter1.TabStop = False
        '
        'txtDebug
        '
        Me.txtDebug.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtDebug.Location = New System.Drawing.Point(0, 304)
        Me.txtDebug.Multiline = True
        Me.txtDebug.Name = "txtDebug"
        Me.txtDebug.ReadOnly = True
        Me.txtDebug.Size = New System.Drawing.Size(256, 64)
        Me.txtDebug.TabIndex = 3
        Me.txtDebug.Text = ""
        '
        'fileManager
        '
        Me.Controls.Add(Me.tvFTP)
        Me.Controls.Add(Me.txtDebug)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Name = "fileManager"
        Me.Size = New System.Drawing.Size(256, 368)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents txtDebug As System.Windows.Forms.TextBox
    Friend WithEvents ilTreeView As System.Windows.Forms.ImageList
    Friend WithEvents tvFTP As System.Windows.Forms.TreeView
    Friend WithEvents tbEdit As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbPreview As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbSeperate As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmOptions As System.Windows.Forms.ContextMenu
    Friend WithEvents cmEditMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents cmPreviewMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents cmRemoveMenuItem As System.Windows.Forms.MenuItem

End Class
