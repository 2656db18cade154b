<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GplOutput
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ilToolbar As System.Windows.Forms.ImageList
    Friend WithEvents tbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents reOutput As System.Windows.Forms.RichTextBox
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents cmClearMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents cmCopyMenuItem As System.Windows.Forms.MenuItem

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GplOutput))
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbRefresh = New System.Windows.Forms.ToolBarButton
        Me.ilToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.reOutput = New System.Windows.Forms.RichTextBox
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.cmClearMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.cmCopyMenuItem = New System.Windows.Forms.MenuItem
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbRefresh})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ilToolbar
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(440, 28)
        Me.ToolBar1.TabIndex = 0
        Me.ToolBar1.Visible = False
        '
        'tbRefresh
        '
        Me.tbRefresh.ImageIndex = 0
        Me.tbRefresh.Tag = "FileRefresh"
        '
        'ilToolbar
        '
        Me.ilToolbar.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ilToolbar.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilToolbar.ImageStream = CType(resources.GetObject("ilToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilToolbar.TransparentColor = System.Drawing.Color.Transparent
        '
        'reOutput
        '
        Me.reOutput.ContextMenu = Me.ContextMenu1
        Me.reOutput.DetectUrls = False
        Me.reOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.reOutput.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.reOutput.Location = New System.Drawing.Point(0, 28)
        Me.reOutput.Name = "reOutput"
        Me.reOutput.ReadOnly = True
        Me.reOutput.Size = New System.Drawing.Size(440, 156)
        Me.reOutput.TabIndex = 1
        Me.reOutput.Text = ""
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmClearMenuItem, Me.MenuItem2, Me.cmCopyMenuItem})
        '
        'cmClearMenuItem
        '
        Me.cmClearMenuItem.Index = 0
        Me.cmClearMenuItem.Text = "Clear"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 1
        Me.MenuItem2.Text = "-"
        '
        'cmCopyMenuItem
        '
        Me.cmCopyMenuItem.Index = 2
        Me.cmCopyMenuItem.Text = "Copy"
        '
        'GplOutput
        '
        Me.Controls.Add(Me.reOutput)
        Me.Controls.Add(Me.ToolBar1)
        Me.Name = "GplOutput"
        Me.Size = New System.Drawing.Size(440, 184)
        Me.ResumeLayout(False)

    End Sub

End Class
