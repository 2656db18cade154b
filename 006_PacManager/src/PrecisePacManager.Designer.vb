Partial Class PrecisePacManager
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

    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cbView As System.Windows.Forms.ComboBox
    Friend WithEvents tbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents IlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents tbEdit As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbNewItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbNewProject As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbRemoveItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmToolbar As System.Windows.Forms.ContextMenu
    Friend WithEvents FileRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents tbLoad As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbCompile As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbProperties As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents pnlMemory As System.Windows.Forms.Panel
    Friend WithEvents lblLoaded As System.Windows.Forms.Label
    Friend WithEvents TimerKeepAlive As System.Windows.Forms.Timer
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents FileSetProjectPath As System.Windows.Forms.MenuItem
    Friend WithEvents tvPcConfig As System.Windows.Forms.TreeView
    Friend WithEvents tvFlashConfig As System.Windows.Forms.TreeView
    Friend WithEvents FileImportMotor As System.Windows.Forms.MenuItem
    Friend WithEvents FileExportMotor As System.Windows.Forms.MenuItem
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents FileRecentProjects As System.Windows.Forms.MenuItem
    Friend WithEvents FileHistory1 As System.Windows.Forms.MenuItem
    Friend WithEvents FileHistory2 As System.Windows.Forms.MenuItem
    Friend WithEvents FileHistory3 As System.Windows.Forms.MenuItem
    Friend WithEvents FileHistory4 As System.Windows.Forms.MenuItem
    Friend WithEvents FileHistory5 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tbSaveConfig As System.Windows.Forms.ToolBarButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PrecisePacManager))
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbNewProject = New System.Windows.Forms.ToolBarButton
        Me.tbNewItem = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbSaveConfig = New System.Windows.Forms.ToolBarButton
        Me.tbEdit = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton
        Me.tbRemoveItem = New System.Windows.Forms.ToolBarButton
        Me.tbLoad = New System.Windows.Forms.ToolBarButton
        Me.tbCompile = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton
        Me.tbProperties = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton4 = New System.Windows.Forms.ToolBarButton
        Me.tbRefresh = New System.Windows.Forms.ToolBarButton
        Me.IlToolBar = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.cbView = New System.Windows.Forms.ComboBox
        Me.pnlMemory = New System.Windows.Forms.Panel
        Me.lblLoaded = New System.Windows.Forms.Label
        Me.tvFlashConfig = New System.Windows.Forms.TreeView
        Me.cmToolbar = New System.Windows.Forms.ContextMenu
        Me.FileSetProjectPath = New System.Windows.Forms.MenuItem
        Me.FileRecentProjects = New System.Windows.Forms.MenuItem
        Me.FileHistory1 = New System.Windows.Forms.MenuItem
        Me.FileHistory2 = New System.Windows.Forms.MenuItem
        Me.FileHistory3 = New System.Windows.Forms.MenuItem
        Me.FileHistory4 = New System.Windows.Forms.MenuItem
        Me.FileHistory5 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.FileImportMotor = New System.Windows.Forms.MenuItem
        Me.FileExportMotor = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.FileRefresh = New System.Windows.Forms.MenuItem
        Me.tvPcConfig = New System.Windows.Forms.TreeView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.TimerKeepAlive = New System.Windows.Forms.Timer(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.pnlMemory.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbNewProject, Me.tbNewItem, Me.ToolBarButton1, Me.tbSaveConfig, Me.tbEdit, Me.ToolBarButton2, Me.tbRemoveItem, Me.tbLoad, Me.tbCompile, Me.ToolBarButton3, Me.tbProperties, Me.ToolBarButton4, Me.tbRefresh})
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.IlToolBar
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(280, 28)
        Me.ToolBar1.TabIndex = 0
        '
        'tbNewProject
        '
        Me.tbNewProject.ImageIndex = 2
        Me.tbNewProject.Tag = "FileNewProject"
        Me.tbNewProject.ToolTipText = "New Configuration"
        Me.tbNewProject.Visible = False
        '
        'tbNewItem
        '
        Me.tbNewItem.Enabled = False
        Me.tbNewItem.ImageIndex = 3
        Me.tbNewItem.Tag = "FileNewItem"
        Me.tbNewItem.ToolTipText = "Add Item To Configuration"
        Me.tbNewItem.Visible = False
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton1.Visible = False
        '
        'tbSaveConfig
        '
        Me.tbSaveConfig.ImageIndex = 9
        Me.tbSaveConfig.Tag = "FileSaveConfiguration"
        Me.tbSaveConfig.ToolTipText = "Save Memory To:"
        '
        'tbEdit
        '
        Me.tbEdit.ImageIndex = 1
        Me.tbEdit.Tag = "FileEdit"
        Me.tbEdit.ToolTipText = "Edit File"
        Me.tbEdit.Visible = False
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbRemoveItem
        '
        Me.tbRemoveItem.ImageIndex = 4
        Me.tbRemoveItem.Tag = "FileRemove"
        Me.tbRemoveItem.ToolTipText = "Delete Project Or Component"
        '
        'tbLoad
        '
        Me.tbLoad.ImageIndex = 5
        Me.tbLoad.Tag = "FileLoadProject"
        Me.tbLoad.ToolTipText = "Load Project"
        Me.tbLoad.Visible = False
        '
        'tbCompile
        '
        Me.tbCompile.ImageIndex = 7
        Me.tbCompile.Tag = "FileCompile"
        Me.tbCompile.ToolTipText = "Compile Project"
        Me.tbCompile.Visible = False
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbProperties
        '
        Me.tbProperties.ImageIndex = 8
        Me.tbProperties.Tag = "FileProperties"
        Me.tbProperties.ToolTipText = "Project Properties"
        Me.tbProperties.Visible = False
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.ToolBarButton4.Visible = False
        '
        'tbRefresh
        '
        Me.tbRefresh.ImageIndex = 0
        Me.tbRefresh.Tag = "FileRefresh"
        Me.tbRefresh.ToolTipText = "Refresh View"
        '
        'IlToolBar
        '
        Me.IlToolBar.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.IlToolBar.ImageSize = New System.Drawing.Size(16, 16)
        Me.IlToolBar.ImageStream = CType(resources.GetObject("IlToolBar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IlToolBar.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'cbView
        '
        Me.cbView.Dock = System.Windows.Forms.DockStyle.Top
        Me.cbView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbView.Items.AddRange(New Object() {"View local projects on pc", "View remote projects on flash", "View remote projects in memory", "View All available projects"})
        Me.cbView.Location = New System.Drawing.Point(0, 28)
        Me.cbView.Name = "cbView"
        Me.cbView.Size = New System.Drawing.Size(280, 21)
        Me.cbView.TabIndex = 1
        Me.cbView.Visible = False
        '
        'pnlMemory
        '
        Me.pnlMemory.Controls.Add(Me.lblLoaded)
        Me.pnlMemory.Controls.Add(Me.tvFlashConfig)
        Me.pnlMemory.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMemory.Location = New System.Drawing.Point(0, 49)
        Me.pnlMemory.Name = "pnlMemory"
        Me.pnlMemory.Size = New System.Drawing.Size(280, 159)
        Me.pnlMemory.TabIndex = 2
        '
        'lblLoaded
        '
        Me.lblLoaded.Location = New System.Drawing.Point(8, 8)
        Me.lblLoaded.Name = "lblLoaded"
        Me.lblLoaded.Size = New System.Drawing.Size(144, 16)
        Me.lblLoaded.TabIndex = 5
        Me.lblLoaded.Text = "Controller Configuration"
        Me.lblLoaded.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'tvFlashConfig
        '
        Me.tvFlashConfig.AllowDrop = True
        Me.tvFlashConfig.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tvFlashConfig.ContextMenu = Me.cmToolbar
        Me.tvFlashConfig.HideSelection = False
        Me.tvFlashConfig.ImageList = Me.ImageList1
        Me.tvFlashConfig.Location = New System.Drawing.Point(0, 24)
        Me.tvFlashConfig.Name = "tvFlashConfig"
        Me.tvFlashConfig.Size = New System.Drawing.Size(280, 136)
        Me.tvFlashConfig.Sorted = True
        Me.tvFlashConfig.TabIndex = 4
        '
        'cmToolbar
        '
        Me.cmToolbar.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileSetProjectPath, Me.FileRecentProjects, Me.MenuItem4, Me.FileImportMotor, Me.FileExportMotor, Me.MenuItem8, Me.FileRefresh})
        '
        'FileSetProjectPath
        '
        Me.FileSetProjectPath.Index = 0
        Me.FileSetProjectPath.Text = "Set PC Library Path"
        '
        'FileRecentProjects
        '
        Me.FileRecentProjects.Index = 1
        Me.FileRecentProjects.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileHistory1, Me.FileHistory2, Me.FileHistory3, Me.FileHistory4, Me.FileHistory5})
        Me.FileRecentProjects.Text = "Recent Library Paths"
        '
        'FileHistory1
        '
        Me.FileHistory1.Index = 0
        Me.FileHistory1.Text = "History1"
        '
        'FileHistory2
        '
        Me.FileHistory2.Index = 1
        Me.FileHistory2.Text = "History2"
        '
        'FileHistory3
        '
        Me.FileHistory3.Index = 2
        Me.FileHistory3.Text = "History3"
        '
        'FileHistory4
        '
        Me.FileHistory4.Index = 3
        Me.FileHistory4.Text = "History4"
        '
        'FileHistory5
        '
        Me.FileHistory5.Index = 4
        Me.FileHistory5.Text = "History5"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "-"
        '
        'FileImportMotor
        '
        Me.FileImportMotor.Index = 3
        Me.FileImportMotor.Text = "Import Motor Definition"
        '
        'FileExportMotor
        '
        Me.FileExportMotor.Index = 4
        Me.FileExportMotor.Text = "Export Motor Definition"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 5
        Me.MenuItem8.Text = "-"
        '
        'FileRefresh
        '
        Me.FileRefresh.Index = 6
        Me.FileRefresh.Text = "Refresh"
        '
        'tvPcConfig
        '
        Me.tvPcConfig.AllowDrop = True
        Me.tvPcConfig.ContextMenu = Me.cmToolbar
        Me.tvPcConfig.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvPcConfig.HideSelection = False
        Me.tvPcConfig.ImageList = Me.ImageList1
        Me.tvPcConfig.Location = New System.Drawing.Point(0, 210)
        Me.tvPcConfig.Name = "tvPcConfig"
        Me.tvPcConfig.Size = New System.Drawing.Size(280, 214)
        Me.tvPcConfig.Sorted = True
        Me.tvPcConfig.TabIndex = 3
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.ControlText
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 208)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(280, 2)
        Me.Splitter1.TabIndex = 5
        Me.Splitter1.TabStop = False
        '
        'TimerKeepAlive
        '
        Me.TimerKeepAlive.Interval = 20000
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.Description = "Select new project path"
        '
        'PrecisePacManager
        '
        Me.Controls.Add(Me.tvPcConfig)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlMemory)
        Me.Controls.Add(Me.cbView)
        Me.Controls.Add(Me.ToolBar1)
        Me.Name = "PrecisePacManager"
        Me.Size = New System.Drawing.Size(280, 424)
        Me.pnlMemory.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
