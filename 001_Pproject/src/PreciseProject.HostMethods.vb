Imports System.IO
Imports System.Windows.Forms

Imports ftp = EnterpriseDT.Net.Ftp
Imports EnterpriseDT.Net.Ftp
Imports System.Threading

Imports dt = EnterpriseDT.Net

Partial Public Class PreciseProject
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(PreciseProject))
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.tbNewProject = New System.Windows.Forms.ToolBarButton
        Me.tbNewItem = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.tbSaveMemory = New System.Windows.Forms.ToolBarButton
        Me.cmMemory = New System.Windows.Forms.ContextMenu
        Me.MemoryRemove = New System.Windows.Forms.MenuItem
        Me.MemorySaveFlash = New System.Windows.Forms.MenuItem
        Me.MemorySavePC = New System.Windows.Forms.MenuItem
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
        Me.lblMemory = New System.Windows.Forms.Label
        Me.pbGplMemory = New System.Windows.Forms.ProgressBar
        Me.tvMemory = New System.Windows.Forms.TreeView
        Me.cmToolbar = New System.Windows.Forms.ContextMenu
        Me.FileSelectProject = New System.Windows.Forms.MenuItem
        Me.FileProperties = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.FileSetProjectPath = New System.Windows.Forms.MenuItem
        Me.FileRecentProjects = New System.Windows.Forms.MenuItem
        Me.FileHistory1 = New System.Windows.Forms.MenuItem
        Me.FileHistory2 = New System.Windows.Forms.MenuItem
        Me.FileHistory3 = New System.Windows.Forms.MenuItem
        Me.FileHistory4 = New System.Windows.Forms.MenuItem
        Me.FileHistory5 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.FileImport = New System.Windows.Forms.MenuItem
        Me.FileExport = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.FileEdit = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.FileNewProject = New System.Windows.Forms.MenuItem
        Me.FileNewItem = New System.Windows.Forms.MenuItem
        Me.FileRemove = New System.Windows.Forms.MenuItem
        Me.FileCopyProject = New System.Windows.Forms.MenuItem
        Me.MenuItem2 = New System.Windows.Forms.MenuItem
        Me.FileLoad = New System.Windows.Forms.MenuItem
        Me.FileCompile = New System.Windows.Forms.MenuItem
        Me.MenuItem6 = New System.Windows.Forms.MenuItem
        Me.FileRefresh = New System.Windows.Forms.MenuItem
        Me.tvProjects = New System.Windows.Forms.TreeView
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.TimerKeepAlive = New System.Windows.Forms.Timer(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.pnlMemory.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolBar1
        '
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbNewProject, Me.tbNewItem, Me.ToolBarButton1, Me.tbSaveMemory, Me.tbEdit, Me.ToolBarButton2, Me.tbRemoveItem, Me.tbLoad, Me.tbCompile, Me.ToolBarButton3, Me.tbProperties, Me.ToolBarButton4, Me.tbRefresh})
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
        Me.tbNewProject.ToolTipText = "New Project"
        '
        'tbNewItem
        '
        Me.tbNewItem.ImageIndex = 3
        Me.tbNewItem.Tag = "FileNewItem"
        Me.tbNewItem.ToolTipText = "Add Item To Project"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbSaveMemory
        '
        Me.tbSaveMemory.DropDownMenu = Me.cmMemory
        Me.tbSaveMemory.ImageIndex = 9
        Me.tbSaveMemory.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbSaveMemory.Tag = "FileSaveMemory"
        Me.tbSaveMemory.ToolTipText = "Save Memory To:"
        '
        'cmMemory
        '
        Me.cmMemory.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MemoryRemove, Me.MemorySaveFlash, Me.MemorySavePC})
        '
        'MemoryRemove
        '
        Me.MemoryRemove.Index = 0
        Me.MemoryRemove.Text = "Delete from memory"
        Me.MemoryRemove.Visible = False
        '
        'MemorySaveFlash
        '
        Me.MemorySaveFlash.Index = 1
        Me.MemorySaveFlash.Text = "Save to Flash"
        '
        'MemorySavePC
        '
        Me.MemorySavePC.Index = 2
        Me.MemorySavePC.Text = "Save to PC"
        '
        'tbEdit
        '
        Me.tbEdit.ImageIndex = 1
        Me.tbEdit.Tag = "FileEdit"
        Me.tbEdit.ToolTipText = "Edit File"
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
        '
        'ToolBarButton4
        '
        Me.ToolBarButton4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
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
        Me.pnlMemory.Controls.Add(Me.lblMemory)
        Me.pnlMemory.Controls.Add(Me.pbGplMemory)
        Me.pnlMemory.Controls.Add(Me.tvMemory)
        Me.pnlMemory.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlMemory.Location = New System.Drawing.Point(0, 49)
        Me.pnlMemory.Name = "pnlMemory"
        Me.pnlMemory.Size = New System.Drawing.Size(280, 159)
        Me.pnlMemory.TabIndex = 2
        Me.pnlMemory.Visible = False
        '
        'lblLoaded
        '
        Me.lblLoaded.Location = New System.Drawing.Point(8, 8)
        Me.lblLoaded.Name = "lblLoaded"
        Me.lblLoaded.Size = New System.Drawing.Size(100, 16)
        Me.lblLoaded.TabIndex = 5
        Me.lblLoaded.Text = "Loaded Projects"
        Me.lblLoaded.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblMemory
        '
        Me.lblMemory.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblMemory.Location = New System.Drawing.Point(8, 128)
        Me.lblMemory.Name = "lblMemory"
        Me.lblMemory.Size = New System.Drawing.Size(144, 16)
        Me.lblMemory.TabIndex = 1
        Me.lblMemory.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pbGplMemory
        '
        Me.pbGplMemory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbGplMemory.Location = New System.Drawing.Point(8, 144)
        Me.pbGplMemory.Maximum = 13
        Me.pbGplMemory.Name = "pbGplMemory"
        Me.pbGplMemory.Size = New System.Drawing.Size(264, 8)
        Me.pbGplMemory.TabIndex = 0
        '
        'tvMemory
        '
        Me.tvMemory.AllowDrop = True
        Me.tvMemory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvMemory.ContextMenu = Me.cmToolbar
        Me.tvMemory.HideSelection = False
        Me.tvMemory.ImageList = Me.ImageList1
        Me.tvMemory.Location = New System.Drawing.Point(0, 24)
        Me.tvMemory.Name = "tvMemory"
        Me.tvMemory.Size = New System.Drawing.Size(280, 104)
        Me.tvMemory.Sorted = True
        Me.tvMemory.TabIndex = 4
        '
        'cmToolbar
        '
        Me.cmToolbar.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileSelectProject, Me.FileProperties, Me.MenuItem5, Me.FileSetProjectPath, Me.FileRecentProjects, Me.MenuItem4, Me.FileImport, Me.FileExport, Me.MenuItem8, Me.FileEdit, Me.MenuItem1, Me.FileNewProject, Me.FileNewItem, Me.FileRemove, Me.FileCopyProject, Me.MenuItem2, Me.FileLoad, Me.FileCompile, Me.MenuItem6, Me.FileRefresh})
        '
        'FileSelectProject
        '
        Me.FileSelectProject.Index = 0
        Me.FileSelectProject.Text = "Select Project"
        '
        'FileProperties
        '
        Me.FileProperties.Index = 1
        Me.FileProperties.Text = "Set Project Start Method"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 2
        Me.MenuItem5.Text = "-"
        '
        'FileSetProjectPath
        '
        Me.FileSetProjectPath.Index = 3
        Me.FileSetProjectPath.Text = "Set PC Project Path"
        '
        'FileRecentProjects
        '
        Me.FileRecentProjects.Index = 4
        Me.FileRecentProjects.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileHistory1, Me.FileHistory2, Me.FileHistory3, Me.FileHistory4, Me.FileHistory5})
        Me.FileRecentProjects.Text = "Recent Project Paths"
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
        Me.MenuItem4.Index = 5
        Me.MenuItem4.Text = "-"
        '
        'FileImport
        '
        Me.FileImport.Index = 6
        Me.FileImport.Text = "Import Project"
        '
        'FileExport
        '
        Me.FileExport.Index = 7
        Me.FileExport.Text = "Export Project"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 8
        Me.MenuItem8.Text = "-"
        '
        'FileEdit
        '
        Me.FileEdit.Index = 9
        Me.FileEdit.Text = "E&dit"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 10
        Me.MenuItem1.Text = "-"
        '
        'FileNewProject
        '
        Me.FileNewProject.Index = 11
        Me.FileNewProject.Text = "&New Project"
        '
        'FileNewItem
        '
        Me.FileNewItem.Index = 12
        Me.FileNewItem.Text = "Add New Item"
        '
        'FileRemove
        '
        Me.FileRemove.Index = 13
        Me.FileRemove.Text = "D&elete"
        '
        'FileCopyProject
        '
        Me.FileCopyProject.Index = 14
        Me.FileCopyProject.Text = "Copy Project"
        '
        'MenuItem2
        '
        Me.MenuItem2.Index = 15
        Me.MenuItem2.Text = "-"
        '
        'FileLoad
        '
        Me.FileLoad.Index = 16
        Me.FileLoad.Text = "Load Project to controller memory"
        '
        'FileCompile
        '
        Me.FileCompile.Index = 17
        Me.FileCompile.Text = "Compile Project"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 18
        Me.MenuItem6.Text = "-"
        '
        'FileRefresh
        '
        Me.FileRefresh.Index = 19
        Me.FileRefresh.Text = "Refresh"
        '
        'tvProjects
        '
        Me.tvProjects.AllowDrop = True
        Me.tvProjects.ContextMenu = Me.cmToolbar
        Me.tvProjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tvProjects.HideSelection = False
        Me.tvProjects.ImageList = Me.ImageList1
        Me.tvProjects.Location = New System.Drawing.Point(0, 211)
        Me.tvProjects.Name = "tvProjects"
        Me.tvProjects.Size = New System.Drawing.Size(280, 213)
        Me.tvProjects.Sorted = True
        Me.tvProjects.TabIndex = 3
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 208)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(280, 3)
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
        'PreciseProject
        '
        Me.Controls.Add(Me.tvProjects)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.pnlMemory)
        Me.Controls.Add(Me.cbView)
        Me.Controls.Add(Me.ToolBar1)
        Me.Name = "PreciseProject"
        Me.Size = New System.Drawing.Size(280, 424)
        Me.pnlMemory.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' Hands the host's project path, path history, controller address, communications object and
    ''' FTP client to this control. They become the shared fields that the tree, drag and file
    ''' methods read. The history array is kept by reference, so initControl's replacement of
    ''' Nothing slots with "" also changes the host's array.
    ''' </summary>
    Public Sub GPLActivate(ByVal pcPrPath As String, ByVal pcPrHistory As String(), ByVal ipAddr As String, _
                       ByRef gCom As TcpGplEdit.Communications, ByVal fCom As ftp.FTPClient, ByVal isConn As Boolean)

        PCProjectPath = pcPrPath
        PcProjectHistory = pcPrHistory
        isConnected = isConn

        ipAddress = ipAddr
        GPLcomm = gCom
        ftp = fCom

        ' The fields above must be set first, since the tree rebuild reads them.
        Me.initControl()

        If isConnected = True Then
            ' The keep-alive timer runs only while connected; its interval is 20 s.
            Me.TimerKeepAlive.Enabled = True
        End If

        ' Drag and copy handlers exit at once while this flag is True, so clearing it here lets
        ' dragging start again after activation.
        isCopyActive = False
    End Sub

    ''' <summary>
    ''' Also called by the keep-alive timer when the controller is inactive or the FTP check fails.
    ''' GPLcomm and ftp stay assigned, so only isConnected and the timer change before the rebuild.
    ''' </summary>
    Public Sub GPLDeactivate()

        isConnected = False

        Me.TimerKeepAlive.Enabled = False
        ' With isConnected cleared, the rebuild shows only the PC root and hides the memory panel.
        Me.initControl()
    End Sub

    ''' <summary>
    ''' Passes the arguments to SelectNode in the other order, file name first.
    ''' </summary>
    Public Sub GPLSelectNode(ByVal Origin As Integer, ByVal FileName As String)
        SelectNode(FileName, Origin)
    End Sub

    Public Function GPLGetFile(ByVal origin As Integer, ByVal filePath As String) As String
        Dim source As String

        ' Returns whatever GetFile leaves in source, which starts as Nothing.
        GetFile(origin, filePath, source)

        Return source
    End Function

    ''' <summary>
    ''' Mode is handed unchanged to PutFile, along with the folder, file name and text.
    ''' </summary>
    Public Sub GPLSaveFiles(ByVal Mode As Integer, ByVal sPath As String, ByVal sFile As String, ByVal fData As String)
        ' GPLActivate must have run first, or GPLcomm is Nothing here.
        If GPLcomm.IsActive = False Then
            MessageBox.Show("GDE is not able to save this file because it is not connected to the controller.", "Connection not available", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Try
            PutFile(Mode, sPath, sFile, fData)

        Catch ex As Exception
            ' Errors are shown to the user, not rethrown, so the caller cannot tell that the save
            ' failed.
            MessageBox.Show(ex.Message + ": " + ex.Source, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Function GPLGetLoadedProjects() As String()

        Return Me.getLoadedProjects()
    End Function

    ''' <summary>
    ''' Builds the full path of the selected node by joining its location's base path, its parent
    ''' project name and its own text.
    ''' </summary>
    Public Function PlGetSelectedPath() As String
        Dim a As Integer
        Dim sName As String
        Dim sSrc As String
        Dim MyNode As TreeNode

        ' A selection in the project tree takes precedence over one in the memory tree.
        If Me.tvProjects.SelectedNode IsNot Nothing Then
            MyNode = Me.tvProjects.SelectedNode

        Else
            MyNode = Me.tvMemory.SelectedNode
        End If


        ' An empty string means neither tree has a selection.
        If MyNode Is Nothing Then Return ""

        ' Node tags must convert to Integer; the placeholder nodes tagged "dummy" would make CInt
        ' throw.
        a = CInt(MyNode.Tag)

        ' Root nodes and any other tag match no case and return Nothing, not "".
        Select Case CType(a, Resource)
            Case Resource.PFileLocal, Resource.CFileLocal
                sName = MyNode.Parent.Text
                ' PCProjectPath must end in a backslash, as names are appended directly, e.g.
                ' "C:\Proj\" & "Demo" & "\" & "Main".
                sSrc = PCProjectPath & sName & "\" & MyNode.Text
                Return sSrc

            Case Resource.PFileFlash, Resource.CFileFlash
                sName = MyNode.Parent.Text
                ' Controller paths use "/" separators, unlike the PC branch.
                sSrc = FldProjectPath & sName & "/" & MyNode.Text
                Return sSrc

            Case Resource.PFileMemory, Resource.CFileMemory
                ' A top-level memory project node has no parent, so its path is only
                ' MemProjectPath followed by the project name, e.g. MemProjectPath & "Demo".
                If MyNode.Parent Is Nothing Then Return MemProjectPath & MyNode.Text
                sName = MyNode.Parent.Text
                sSrc = MemProjectPath & sName & "/" & MyNode.Text
                Return sSrc

        End Select
    End Function

    ''' <summary>
    ''' These wrappers let the host run actions whose enum is private to this class.
    ''' </summary>
    Public Sub GPLCreateNewProject()
        Me.ExecuteAppAction(PreciseProject.AppAction.FileNewProject)
    End Sub

    Public Sub GPLImportProject()
        Me.ExecuteAppAction(PreciseProject.AppAction.FileImport)
    End Sub

    Public Sub GPLExportProject()
        Me.ExecuteAppAction(PreciseProject.AppAction.FileExport)
    End Sub

    ''' <summary>
    ''' Reads one file from controller memory and asks the host to open it with isDebug True.
    ''' aReturn is never assigned, so the project list argument is Nothing.
    ''' </summary>
    Public Sub GPLDebugMemoryFile(ByVal ProjectName As String, ByVal FileName As String)
        Dim sSrcCode As String
        Dim aReturn() As String

        Dim strProjectName As String = ProjectName
        ' e.g. project "Demo" and file "Main.gpl" give MemProjectPath & "Demo/Main.gpl".
        Dim sCurPath As String = MemProjectPath & strProjectName & "/" & FileName

        sSrcCode = ""

        ' If GetFile throws, no edit request is raised. The error from it or from a handler is
        ' shown instead.
        Try
            GetFile(Resource.CFileMemory, sCurPath, sSrcCode)

            RaiseEvent PlFileEditRequest(sCurPath, sSrcCode, Resource.CFileMemory, True, aReturn)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error reading memory", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both trees, makes the history safe for string use, then sets up components and
    ''' refreshes command states from the project tree's selection, in that order.
    ''' </summary>
    Private Sub initControl()
        Dim ip As Integer

        Me.InitTreeview()

        ' PcProjectHistory must hold at least six entries; Nothing slots become "" so later string
        ' use never meets Nothing.
        For ip = 0 To 5
            If PcProjectHistory(ip) Is Nothing Then PcProjectHistory(ip) = ""
        Next
        InitComponents()
        Me.setConditionals(Me.tvProjects.SelectedNode, True)
    End Sub


    ''' <summary>
    ''' Clears both trees, then adds the PC root and, when connected, the flash root and one node
    ''' per project in memory. Finally it checks for the flash project folder and creates it if it
    ''' is not there.
    ''' </summary>
    Private Sub InitTreeview()
        Dim aUnits() As String
        Dim bUnits As Boolean
        Dim RemoteFile As String

        tvProjects.BeginUpdate()
        tvProjects.Nodes.Clear()
        tvMemory.Nodes.Clear()

        Dim nTmp As New TreeNode
        nTmp.Tag = "dummy"

        'local projects

        Dim pcProjects As String

        ' Every branch assigns PCProjectPath unchanged, so the root label always shows the full
        ' path. PCProjectPath must not be Nothing here.
        If PCProjectPath.Length > 15 Then
            Dim aDirs() As String = PCProjectPath.Split("\")
            If aDirs.Length > 1 Then
                pcProjects = PCProjectPath
            Else
                pcProjects = PCProjectPath
            End If
        Else
            pcProjects = PCProjectPath
        End If

        Dim pnRoot As New TreeNode
        pnRoot.ImageIndex = 3
        pnRoot.SelectedImageIndex = 3
        ' Drag rules, SelectFileNode and PlGetSelectedPath all decide what a node is from this
        ' Resource tag.
        pnRoot.Tag = Resource.PClocal
        pnRoot.Text = "PC Local: " & pcProjects
        tvProjects.Nodes.Add(pnRoot)

        ' A placeholder child makes the tree show an expand marker before any projects under this
        ' root are listed.
        pnRoot.Nodes.Add(nTmp)

        Me.UpdateMemoryStatus()

        'remote projects
        If isConnected Then
            ' The memory panel is shown only while connected. The else branch below hides it.
            pnlMemory.Visible = True

            'remote flash
            Dim fnRoot As New TreeNode
            fnRoot.ImageIndex = 4
            fnRoot.SelectedImageIndex = 4
            fnRoot.Tag = Resource.RemoteFlash
            fnRoot.Text = "GPL Flash: " & FldProjectPath
            tvProjects.Nodes.Add(fnRoot)

            ' This placeholder has no tag, unlike the "dummy"-tagged one under the PC root.
            fnRoot.Nodes.Add(New TreeNode)

            'remote memory
            Dim sProjNames() As String
            GetProjectList(Resource.RemoteMemory, sProjNames)

            Dim strTmp As String

            'fill the memory tree
            If Not (sProjNames Is Nothing) Then
                For Each strTmp In sProjNames

                    ' A Nothing entry ends the whole fill, so later names are not added and
                    ' PlLoadedProjects is not raised.
                    If strTmp Is Nothing Then GoTo ESCAPE1

                    Dim tnMTmp As New TreeNode
                    tnMTmp.ImageIndex = 1
                    tnMTmp.SelectedImageIndex = 1
                    ' The PFileMemory tag lets the drag rules treat this node as a project, so
                    ' components can be dropped onto it.
                    tnMTmp.Tag = Resource.PFileMemory


                    aUnits = strTmp.Split("\")
                    ' Only the part after the last backslash is shown, e.g. "a\b\Demo" gives
                    ' "Demo".
                    tnMTmp.Text = aUnits(aUnits.Length - 1)

                    tvMemory.Nodes.Add(tnMTmp)
                    tnMTmp.Nodes.Add(New TreeNode)
                Next

                ' The host receives the names as listed, backslash parts included, not the
                ' shortened node texts.
                RaiseEvent PlLoadedProjects(sProjNames)
            End If
' Reached after the loop or after an early exit on a Nothing name. The flash check below runs in
' both cases.
ESCAPE1:
            ' The standby state covers the flash listing and any folder creation, and is cleared
            ' after them.
            Me.PleaseStandBy(True, Me.tvProjects)

            If isConnected Then

                ' Lists the entries in the flash folder named by FldName so the project folder can
                ' be looked for among them.
                aUnits = GetFldProjectList(FldName)
                bUnits = False

                If Not aUnits Is Nothing Then

                    If aUnits.Length > 0 Then
                        For Each RemoteFile In aUnits
                            ' The scan stops at the first Nothing entry.
                            If RemoteFile = Nothing Then Exit For

                            ' FldProjectFolder must be lowercase for this test to match.
                            If RemoteFile.ToLower() = FldProjectFolder Then
                                bUnits = True
                                Exit For
                            End If
                        Next
                    End If

                    ' The flash project folder is created only when a listing came back and lacked
                    ' it; a Nothing listing creates nothing.
                    If bUnits = False Then
                        FtpAddFolder(FldProjectPath)
                    End If
                End If

            End If

            Me.PleaseStandBy(False, Me.tvProjects)
        Else
            pnlMemory.Visible = False
        End If

        ' Ends the update begun before the nodes were cleared, so the project tree redraws once
        ' with all its roots.
        tvProjects.EndUpdate()
        tvMemory.EndUpdate()

    End Sub

End Class
