Partial Class GplThreading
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

    '*******************************************
    '
    'Win Defined Code
    '
    '*******************************************

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents tbMain As System.Windows.Forms.ToolBar
    Friend WithEvents lvThreads As System.Windows.Forms.ListView
    Friend WithEvents chThreadName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ilToolbar As System.Windows.Forms.ImageList
    Friend WithEvents chState As System.Windows.Forms.ColumnHeader
    Friend WithEvents chStatusCode As System.Windows.Forms.ColumnHeader
    Friend WithEvents chProjectName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents chLine As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmThread As System.Windows.Forms.ContextMenu
    Friend WithEvents gotoMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbRefresh As System.Windows.Forms.ToolBarButton
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GplThreading))
        Me.tbMain = New System.Windows.Forms.ToolBar
        Me.tbRefresh = New System.Windows.Forms.ToolBarButton
        Me.ilToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.lvThreads = New System.Windows.Forms.ListView
        Me.chThreadName = New System.Windows.Forms.ColumnHeader
        Me.chState = New System.Windows.Forms.ColumnHeader
        Me.chStatusCode = New System.Windows.Forms.ColumnHeader
        Me.chProjectName = New System.Windows.Forms.ColumnHeader
        Me.chFile = New System.Windows.Forms.ColumnHeader
        Me.chLine = New System.Windows.Forms.ColumnHeader
        Me.cmThread = New System.Windows.Forms.ContextMenu
        Me.gotoMenuItem = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'tbMain
        '
        Me.tbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbRefresh})
        Me.tbMain.DropDownArrows = True
        Me.tbMain.ImageList = Me.ilToolbar
        Me.tbMain.Location = New System.Drawing.Point(0, 0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.ShowToolTips = True
        Me.tbMain.Size = New System.Drawing.Size(640, 28)
        Me.tbMain.TabIndex = 0
        '
        'tbRefresh
        '
        Me.tbRefresh.ImageIndex = 0
        Me.tbRefresh.Tag = "FileRefresh"
        Me.tbRefresh.ToolTipText = "Refresh"
        '
        'ilToolbar
        '
        Me.ilToolbar.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ilToolbar.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilToolbar.ImageStream = CType(resources.GetObject("ilToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilToolbar.TransparentColor = System.Drawing.Color.Transparent
        '
        'lvThreads
        '
        Me.lvThreads.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chThreadName, Me.chState, Me.chStatusCode, Me.chProjectName, Me.chFile, Me.chLine})
        Me.lvThreads.ContextMenu = Me.cmThread
        Me.lvThreads.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvThreads.GridLines = True
        Me.lvThreads.Location = New System.Drawing.Point(0, 28)
        Me.lvThreads.Name = "lvThreads"
        Me.lvThreads.Size = New System.Drawing.Size(640, 252)
        Me.lvThreads.TabIndex = 1
        Me.lvThreads.View = System.Windows.Forms.View.Details
        '
        'chThreadName
        '
        Me.chThreadName.Text = "Thread Name"
        Me.chThreadName.Width = 90
        '
        'chState
        '
        Me.chState.Text = "State"
        Me.chState.Width = 83
        '
        'chStatusCode
        '
        Me.chStatusCode.Text = "Last Status"
        Me.chStatusCode.Width = 194
        '
        'chProjectName
        '
        Me.chProjectName.Text = "Project"
        '
        'chFile
        '
        Me.chFile.Text = "File"
        Me.chFile.Width = 93
        '
        'chLine
        '
        Me.chLine.Text = "Line Number"
        Me.chLine.Width = 83
        '
        'cmThread
        '
        Me.cmThread.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.gotoMenuItem})
        '
        'gotoMenuItem
        '
        Me.gotoMenuItem.Index = 0
        Me.gotoMenuItem.Text = "Goto"
        '
        'GplThreading
        '
        Me.Controls.Add(Me.lvThreads)
        Me.Controls.Add(Me.tbMain)
        Me.Name = "GplThreading"
        Me.Size = New System.Drawing.Size(640, 280)
        Me.ResumeLayout(False)

    End Sub
End Class
