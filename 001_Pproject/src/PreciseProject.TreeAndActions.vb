' Shows the controller's projects in two tree views and carries out the toolbar's project and file
' actions. tvProjects holds the PC and remote flash branches, and tvMemory holds the remote memory
' projects. BuildTreeView fills a node's children according to a Resource mode, and expanding a
' tvProjects node rebuilds it from that node's Tag. Toolbar clicks become AppAction values that
' run through ExecuteAppAction, whose cases end at the shared UpdateStatus label. isCopyActive is
' set during copy, import, export and remove work, and while it is True both expansion and new
' actions are refused.
Option Explicit On 

Imports TcpGplEdit

Partial Public Class PreciseProject
    Inherits System.Windows.Forms.UserControl

#Region " Component Designer generated code "

#End Region

#Region "Global Variables"

#End Region
#Region "Treeview Functions"

    ''' <summary>
    ''' Mode decides what is listed. RemoteMemory clears tvMemory and rebuilds its root project
    ''' list, ignoring tvNode. PClocal and RemoteFlash list projects under tvNode, and the PFile
    ''' modes list the component files of the project named by tvNode.Text. Project nodes get a Tag
    ''' that names the mode their own expansion will use, so the tree is filled one level at a time.
    ''' </summary>
    Private Sub BuildTreeView(ByVal tvNode As TreeNode, ByVal Mode As Resource)
        Dim Dir(), dirPtr, procList(), prManifest, fileList1(), fileList2(), fileList3(), File, fileName() As String
        Dim Node As TreeNode
        Select Case Mode
            Case Resource.RemoteMemory
                tvMemory.Nodes.Clear()
                ' Dir is handed in unset and may come back Nothing, hence the check that follows.
                GetProjectList(Resource.RemoteMemory, Dir)
                'must be in Memory Mode therefore get a list of projects
                If Not Dir Is Nothing Then
                    For Each dirPtr In Dir
                        ' The first Nothing entry ends the listing, and any names after it are not
                        ' shown.
                        If dirPtr Is Nothing Then Exit For
                        Node = New TreeNode
                        Node.ImageIndex = 1
                        Node.SelectedImageIndex = 1
                        Node.Tag = Resource.PFileMemory
                        ' The shown name is the last backslash-separated segment, so
                        ' "C:\Work\Motor" displays as "Motor". A path that uses only forward
                        ' slashes stays whole here, unlike the file cases further down, which
                        ' split on both separators.
                        fileName = dirPtr.Split("\")
                        Node.Text = fileName(fileName.Length - 1)
                        tvMemory.Nodes.Add(Node)
                        ' This empty child only gives the project an expand marker.
                        ' RemoveChildOfNode discards it when the node is expanded and really
                        ' filled.
                        Node.Nodes.Add(New TreeNode)
                    Next
                End If
            Case Resource.PClocal, Resource.RemoteFlash
                RemoveChildOfNode(tvNode)
                GetProjectList(Mode, procList)
                If Not procList Is Nothing Then
                    For Each prManifest In procList
                        If prManifest Is Nothing Then Exit For
                        Node = New TreeNode
                        Node.ImageIndex = 1
                        Node.SelectedImageIndex = 1
                        ' The project node's Tag must be the matching PFile mode, because
                        ' expanding the node passes that Tag straight back into BuildTreeView.
                        Select Case Mode
                            Case Resource.PClocal
                                Node.Tag = Resource.PFileLocal
                            Case Resource.RemoteFlash
                                Node.Tag = Resource.PFileFlash
                            Case Resource.RemoteMemory
                                Node.Tag = Resource.PFileMemory
                        End Select
                        fileName = prManifest.Split("\")
                        Node.Text = fileName(fileName.Length - 1)
                        tvNode.Nodes.Add(Node)
                        Node.Nodes.Add(New TreeNode)
                    Next
                End If
            Case Resource.PFileLocal
                RemoveChildOfNode(tvNode)
                ' The project name is the node's own text, so the node passed in must be a project
                ' node.
                GetFileList(Mode, tvNode.Text, fileList1)
                If Not fileList1 Is Nothing Then
                    ' File nodes get no placeholder child, so they are leaves. Their
                    ' SelectedImageIndex (8 local, 7 flash, 6 memory) tells the storage apart when
                    ' a file is selected.
                    For Each File In fileList1
                        If File Is Nothing Then Exit For
                        Node = New TreeNode
                        Node.ImageIndex = 2
                        Node.SelectedImageIndex = 8
                        Node.Tag = Resource.CFileLocal
                        fileName = File.Split("\")
                        Node.Text = fileName(fileName.Length - 1)
                        tvNode.Nodes.Add(Node)
                    Next
                End If
            Case Resource.PFileFlash
                RemoveChildOfNode(tvNode)
                GetFileList(Mode, tvNode.Text, fileList2)
                If Not fileList2 Is Nothing Then
                    For Each File In fileList2
                        If File Is Nothing Then Exit For
                        Node = New TreeNode
                        Node.ImageIndex = 2
                        Node.SelectedImageIndex = 7
                        Node.Tag = Resource.CFileFlash
                        ' Remote file names may use either separator, so both are split on. For
                        ' example "proj/Main" shows as "Main".
                        fileName = File.Split(New Char() {"\"c, "/"c})
                        Node.Text = fileName(fileName.Length - 1)
                        tvNode.Nodes.Add(Node)
                    Next
                End If
            Case Resource.PFileMemory
                RemoveChildOfNode(tvNode)
                GetFileList(Mode, tvNode.Text, fileList3)
                If Not fileList3 Is Nothing Then
                    For Each File In fileList3
                        If File Is Nothing Then Exit For
                        Node = New TreeNode
                        Node.ImageIndex = 2
                        Node.SelectedImageIndex = 6
                        Node.Tag = Resource.CFileMemory
                        fileName = File.Split(New Char() {"\"c, "/"c})
                        Node.Text = fileName(fileName.Length - 1)
                        tvNode.Nodes.Add(Node)
                    Next
                End If
        End Select

        ' if connection is lostm disconect automatically and swich to PC view
        If isConnected = False Then
            ' Only modes that touch the remote device trigger the lost-connection path. A PClocal
            ' rebuild while disconnected is left as is, but the others raise PlComErr and reset
            ' the view with InitTreeview.
            Select Case Mode
                Case Resource.RemoteFlash, Resource.RemoteMemory, Resource.PFileFlash, Resource.PFileMemory, Resource.CFileFlash, Resource.CFileMemory
                    RaiseEvent PlComErr()
                    Call InitTreeview()
            End Select
        End If

        ' Runs after every rebuild, including one that was reset by the lost-connection path.
        Call UpdateMemoryStatus()

    End Sub

    ''' <summary>
    ''' Removes item 0 once for every child, because the collection shifts down after each removal.
    ''' Stepping through increasing indexes would skip every other child and then run out of range.
    ''' A node with no children gives a loop from 0 to -1, which does not run. Any exception is
    ''' swallowed, leaving the remaining children in place.
    ''' </summary>
    Private Sub RemoveChildOfNode(ByRef cNode As TreeNode)
        'this function has to remove all children from the current treenode
        If cNode Is Nothing Then Exit Sub
        Dim cTotal As Integer
        Try
            cTotal = cNode.Nodes.Count - 1
            For index As Integer = 0 To cTotal
                cNode.Nodes.Item(0).Remove()                      'remove child from project
            Next
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' While a copy is running the expansion is cancelled, so the tree is not rebuilt in the middle
    ''' of the transfer. Otherwise the node's Tag, read as a Resource, picks how its children are
    ''' listed.
    ''' </summary>
    Private Sub tvProjects_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvProjects.BeforeExpand
        If isCopyActive = True Then
            e.Cancel = True
            Exit Sub
        End If
        BuildTreeView(e.Node, CType(e.Node.Tag, Resource))
    End Sub

#End Region
#Region "Toolbar Button Click"

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Try
            'run the ProjectAction for this button on toolbar
            Dim currentAppButton As AppAction = CType([Enum].Parse(GetType(AppAction), e.Button.Tag.ToString()), AppAction)
            ExecuteAppAction(currentAppButton)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isCopyActive = False
        End Try
    End Sub


    ''' <summary>
    ''' Dispatches one AppAction. Every case falls through to UpdateStatus, or jumps there by GoTo,
    ''' so the status refresh and the clearing of isCopyActive happen once for each action. The
    ''' early exit below skips that cleanup, so the flag stays set.
    ''' </summary>
    Private Sub ExecuteAppAction(ByVal action As AppAction)
        Dim panel, procNode As TreeNode
        Dim currRun As Integer
        Dim currResource As Resource
        If isCopyActive Then Exit Sub                   'exit if file is still being copied
        Select Case action
            Case AppAction.FileRefresh
                Call InitTreeview()
                Call setConditionals(tvProjects.SelectedNode, True)
            Case AppAction.FileImport
                FolderBrowserDialog1.Description = "Select a project folder to import."
                If (FolderBrowserDialog1.ShowDialog() = DialogResult.OK) Then
                    ' Import and export give the tvMemory selection priority. The new-item,
                    ' remove, properties and copy actions instead prefer the tvProjects selection.
                    If tvMemory.SelectedNode Is Nothing Then
                        panel = tvProjects.SelectedNode
                    Else
                        panel = tvMemory.SelectedNode
                    End If
                    isCopyActive = True                             '% *** NOT flag the ProjectView events to exit during import
                    Call copyProjectFromDisk(FolderBrowserDialog1.SelectedPath, panel)
                    currResource = panel.Tag
                    ' Even when the target picked in tvProjects is not memory, an ImportType of
                    ' RemoteMemory sends the refresh to the memory tree.
                    If tvMemory.SelectedNode Is Nothing And ImportType = Resource.RemoteMemory Then
                        currResource = Resource.RemoteMemory
                    End If
                    ' When connected, the flash root sits at index 0 and the PC root at index 1.
                    ' When offline, the PC root is index 0, so currRun picks the PC branch in both
                    ' cases.
                    currRun = 0
                    If isConnected Then
                        currRun = 1
                    End If
                    Select Case currResource
                        Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                            BuildTreeView(tvProjects.Nodes(0), Resource.RemoteFlash)
                            tvProjects.Nodes(0).Expand()
                        Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                            BuildTreeView(tvProjects.Nodes(currRun), Resource.PClocal)
                            tvProjects.Nodes(currRun).Expand()
                        Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                            ' In RemoteMemory mode the node argument is ignored, because the whole
                            ' memory tree is cleared and rebuilt.
                            BuildTreeView(tvMemory.SelectedNode, Resource.RemoteMemory)
                        Case Else
                            BuildTreeView(tvMemory.SelectedNode, Resource.RemoteMemory)
                    End Select
                End If
            Case AppAction.FileExport
                FolderBrowserDialog1.Description = "Select a top level folder to export the selected project."
                If (FolderBrowserDialog1.ShowDialog() = DialogResult.OK) Then
                    If tvMemory.SelectedNode Is Nothing Then
                        procNode = tvProjects.SelectedNode
                    Else
                        procNode = tvMemory.SelectedNode
                    End If
                    isCopyActive = True                             '% *** NOT flag the ProjectView events to exit during import
                    ' The trailing backslash lets the export routine append folder names directly.
                    Call copyProject2Disk(procNode, FolderBrowserDialog1.SelectedPath & "\")
                End If
            Case AppAction.FileSetProjectPath
                ' Records the current path in the history before the user can replace it.
                UpdateHistoryIndex(PCProjectPath)
                FolderBrowserDialog1.SelectedPath = PCProjectPath
                If (FolderBrowserDialog1.ShowDialog() = DialogResult.OK) Then
                    ' Project paths are later built by plain concatenation. For example "D:\Work"
                    ' becomes "D:\Work\", so project "Motor" resolves to "D:\Work\Motor\".
                    PCProjectPath = FolderBrowserDialog1.SelectedPath & "\"
                    Call UpdateHistoryIndex(PCProjectPath)
                    ' The nested call runs its own UpdateStatus cleanup before control returns
                    ' here to reselect the PC root.
                    Call ExecuteAppAction(AppAction.FileRefresh)
                    Call setConditionals(tvProjects.SelectedNode, True)
                    tvMemory.SelectedNode = Nothing
                    currRun = 0
                    If isConnected = True Then
                        currRun = 1
                    Else
                        currRun = 0
                    End If
                    tvProjects.SelectedNode = tvProjects.Nodes(currRun)
                    tvProjects.SelectedNode.Expand()
                End If
            Case AppAction.FileSetProjectPathHistory
                ' Does the same refresh and reselection as after a path change, but without a
                ' dialog and without touching the history.
                Call ExecuteAppAction(AppAction.FileRefresh)
                Call setConditionals(tvProjects.SelectedNode, True)
                tvMemory.SelectedNode = Nothing
                currRun = 0
                If isConnected = True Then
                    currRun = 1
                Else
                    currRun = 0
                End If
                tvProjects.SelectedNode = tvProjects.Nodes(currRun)
                tvProjects.SelectedNode.Expand()
            Case AppAction.FileEdit
                Call Editfile()

            Case AppAction.FileNewItem
                'get project and component type
                Dim extensions() As String
                Dim compName, compExtension As String, pname, ProjPath As String
                ' Flash and memory project paths end in "/" and local ones in "\". Any other kind
                ' of selected node gets an error message and goes straight to the cleanup.
                If Not tvProjects.SelectedNode Is Nothing Then
                    panel = tvProjects.SelectedNode
                Else
                    panel = tvMemory.SelectedNode
                End If
                currResource = CType(panel.Tag, Resource)
                Select Case currResource
                    Case Resource.PFileFlash
                        ProjPath = FldProjectPath & panel.Text & "/"
                    Case Resource.PFileLocal
                        ProjPath = PCProjectPath & panel.Text & "\"
                    Case Resource.PFileMemory
                        ProjPath = MemProjectPath & panel.Text & "/"
                    Case Else
                        MessageBox.Show("Selected item is not a compatible project item", "Selection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        GoTo UpdateStatus
                End Select
                ' The listing of the project directory is handed to the add-item dialog through
                ' FileListCompare.
                extensions = GetFileDirectory(panel.Tag, ProjPath)
                Dim dlgAddItem As New dlgAddItem
                dlgAddItem.FileListCompare = extensions
                Select Case dlgAddItem.ShowDialog()
                    Case DialogResult.OK
                        Dim oc As Component = dlgAddItem.GetComponentObject
                        ' The file name joins the component's name and extension, and the content
                        ' written is its header followed by its data.
                        compName = oc.FileName & oc.FileExtension
                        pname = ProjectName
                        compExtension = oc.FileHeader & oc.FileData
                        ' The file is written and the project rebuilt only when AddComponent
                        ' reports success. Rebuilding with the project's PFile Tag lists its files
                        ' again.
                        If AddComponent(CType(panel.Tag, Resource), ProjPath, pname, panel.Text, compName) Then
                            Call PutFile(panel.Tag, ProjPath, compName, compExtension)
                            Call BuildTreeView(panel, panel.Tag)
                            panel.Expand()
                        End If
                End Select
            Case AppAction.FileNewProject
                Call NewProject()
            Case AppAction.FileSelectProject
                Call SelectProject()
            Case AppAction.FileRemove
                ' The flag and the status dialog set here are both undone at UpdateStatus. Type
                ' records whether the selection came from tvProjects (True) or from tvMemory
                ' (False).
                isCopyActive = True
                dlgStt.SetStatus = "Please Stand By ..."
                dlgStt.Show()
                Dim Type As Boolean, compPath, prjItem As String
                Dim myNode As TreeNode
                Dim myTag As Resource
                Type = True
                If Not tvProjects.SelectedNode Is Nothing Then
                    myNode = tvProjects.SelectedNode
                Else
                    myNode = tvMemory.SelectedNode
                    Type = False
                End If
                If myNode Is Nothing Then
                    MessageBox.Show("No project or file selected", "Not selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    GoTo UpdateStatus
                End If
                myTag = CType(myNode.Tag, Resource)
                ' prjItem is the folder of the owning project. A component uses its parent's text,
                ' and a memory project uses its own. For example, component "Main" of memory
                ' project "Motor" gives MemProjectPath & "Motor/", and then compPath
                ' MemProjectPath & "Motor/Main".
                Select Case myTag
                    Case Resource.PFileFlash, Resource.CFileFlash
                        prjItem = FldProjectPath & myNode.Parent.Text & "/"
                    Case Resource.PFileLocal, Resource.CFileLocal
                        prjItem = PCProjectPath & myNode.Parent.Text & "\"
                    Case Resource.CFileMemory
                        prjItem = MemProjectPath & myNode.Parent.Text & "/"
                    Case Resource.PFileMemory
                        prjItem = MemProjectPath & myNode.Text & "/"
                    Case Else
                        MessageBox.Show("No project or file selected", "Not selected", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        GoTo UpdateStatus
                End Select
                Select Case myTag
                    Case Resource.CFileLocal, Resource.CFileFlash, Resource.CFileMemory
                        ' After confirmation, the component is removed from the project first.
                        ' Only if that succeeds is its file deleted, its editor closed through
                        ' PlFileCloseRequest, and the parent project relisted.
                        If MessageBox.Show("This will remove the selected component. " & vbCrLf & vbCrLf & "Are you sure? ", "Remove component?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.OK Then
                            If RemoveComponent(myNode) Then
                                compPath = prjItem & myNode.Text
                                Call RemoveFile(myTag, compPath)
                                RaiseEvent PlFileCloseRequest(compPath, myTag, False, False)
                                Call BuildTreeView(myNode.Parent, myNode.Parent.Tag)
                            End If
                        End If
                    Case Resource.PFileLocal, Resource.PFileFlash, Resource.PFileMemory
                        ' A project in tvProjects is removed through RemoveProject, and its node
                        ' only when that succeeds. A memory project is unloaded through GplCommand
                        ' instead, a close request is raised for each of its files, and
                        ' setConditionals is skipped.
                        If Type = True Then
                            If RemoveProject(myNode) Then
                                myNode.Remove()
                            End If
                        Else
                            GplCommand(AppAction.FileUnloadProject)
                            For Each panel In myNode.Nodes
                                RaiseEvent PlFileCloseRequest(prjItem & panel.Text, Resource.CFileMemory, False, False)
                            Next
                            GoTo UpdateStatus
                        End If
                End Select
                Call setConditionals(myNode, Type)
            Case AppAction.FileLoadProject
                ' Load, compile and unload are passed straight to GplCommand.
                GplCommand(action)
            Case AppAction.FileCompile
                GplCommand(action)
            Case AppAction.FileUnloadProject
                GplCommand(action)
            Case AppAction.FileProperties
                Dim ld As Boolean = True
                If Not tvProjects.SelectedNode Is Nothing Then
                    panel = tvProjects.SelectedNode
                Else
                    panel = tvMemory.SelectedNode
                End If
                ProjectProperties(panel)
            Case AppAction.MemorySaveFlash
                Dim flgCancel As Boolean = False
                ' Handlers of PlSaveAll set flgCancel to True to stop the save. Otherwise a
                ' detached node tagged RemoteFlash serves as the copy target for the selected
                ' memory project.
                RaiseEvent PlSaveAll(flgCancel)
                Dim newNode As TreeNode, sTag As Resource
                If flgCancel = False Then
                    newNode = New TreeNode
                    sTag = Resource.RemoteFlash
                    newNode.Tag = sTag
                    isCopyActive = True
                    Call copyProject(tvMemory.SelectedNode, newNode)
                End If
            Case AppAction.MemorySavePC
                Dim flgCancel As Boolean = False
                RaiseEvent PlSaveAll(flgCancel)
                Dim newNode As TreeNode, sTag As Resource
                If flgCancel = False Then
                    newNode = New TreeNode
                    ' Same as the flash save, but the target node is tagged PClocal, so the memory
                    ' project is copied to the PC.
                    sTag = Resource.PClocal
                    newNode.Tag = sTag
                    isCopyActive = True
                    Call copyProject(tvMemory.SelectedNode, newNode)
                End If

            Case AppAction.ProjectCopy
                Try
                    isCopyActive = True
                    ' PlSaveAll reports failure by setting this flag to True. Exit Select then
                    ' leaves for UpdateStatus without copying.
                    Dim saveFiels As Boolean = False                'cancel all operations if unhandeled error
                    RaiseEvent PlSaveAll(saveFiels)      'save all files if open and changed
                    If saveFiels = True Then Exit Select           'exit if error occured
                    Dim psrcNode As TreeNode
                    Dim ofl As Boolean = True                    'project must be open for this action
                    If Not tvProjects.SelectedNode Is Nothing Then
                        psrcNode = tvProjects.SelectedNode
                    Else
                        psrcNode = tvMemory.SelectedNode
                    End If
                    Dim dlg As New dlgAddProject
                    dlg.IsOnLine = isConnected
                    ' Proposes the source name with "_cpy" added, so "Motor" is offered as
                    ' "Motor_cpy".
                    dlg.SetProjectName = psrcNode.Text & "_cpy"
                    dlg.SetTitle = "Copy Project As"
                    If dlg.ShowDialog = DialogResult.OK Then
                        Dim pdestNode As New TreeNode
                        pdestNode.Text = dlg.GetFileName()
                        pdestNode.Tag = dlg.GetResourceType()
                        Call copyProjectAs(psrcNode, pdestNode, dlg.GetFileName())
                        ' Rather than rebuilding the whole branch, a fresh project node is added
                        ' to the tree that matches the destination resource. It gets a placeholder
                        ' child and is selected and expanded. In tvProjects that expansion lists
                        ' the copied files through BeforeExpand.
                        Dim newpNode As New TreeNode
                        newpNode.ImageIndex = 1
                        newpNode.SelectedImageIndex = 1
                        newpNode.Tag = pdestNode.Tag
                        newpNode.Text = pdestNode.Text
                        Select Case CType(pdestNode.Tag, Resource)
                            Case Resource.PFileFlash
                                tvMemory.SelectedNode = Nothing
                                tvProjects.Nodes(0).Nodes.Add(newpNode)
                                newpNode.Nodes.Add(New TreeNode)
                                tvProjects.SelectedNode = newpNode
                                newpNode.Expand()
                            Case Resource.PFileLocal
                                tvMemory.SelectedNode = Nothing
                                Dim srcInt As Integer
                                If isConnected Then
                                    srcInt = 1
                                Else
                                    srcInt = 0
                                End If
                                tvProjects.Nodes(srcInt).Nodes.Add(newpNode)
                                tvProjects.Nodes(srcInt).Expand()
                                newpNode.Nodes.Add(New TreeNode)
                                newpNode.Expand()
                                tvProjects.SelectedNode = newpNode
                            Case Resource.PFileMemory
                                tvProjects.SelectedNode = Nothing
                                tvMemory.Nodes.Add(newpNode)
                                tvMemory.SelectedNode = newpNode
                                newpNode.Nodes.Add(New TreeNode)
                                newpNode.Expand()
                        End Select
                    End If
                Catch ex As Exception
                    ' A copy failure is only reported, and execution still continues to
                    ' UpdateStatus.
                    MessageBox.Show(ex.Message & " " & ex.Source, "Copy Error", MessageBoxButtons.OK)
                End Try
            Case AppAction.FileSaveMemory
                Dim tlbarloc As Point
                tlbarloc = New Point
                ' Opens cmMemory just under the tbSaveMemory button, at its left edge and bottom.
                ' For example, a button at Y 0 with a height of 22 puts the menu at Y 22.
                tlbarloc.X = tbSaveMemory.Rectangle.X
                tlbarloc.Y = tbSaveMemory.Rectangle.Y + tbSaveMemory.Rectangle.Height
                cmMemory.Show(Me, tlbarloc)
        End Select
' Shared exit, reached by falling out of the Select or through GoTo. It refreshes the memory
' status, ends updates on both trees, hides the status dialog and clears isCopyActive.
UpdateStatus:
        Call UpdateMemoryStatus()       'update status display
        tvProjects.EndUpdate()
        tvMemory.EndUpdate()
        dlgStt.Hide()
        isCopyActive = False
    End Sub

    ''' <summary>
    ''' Keeps a five-entry most-recent list. A path already present, compared without regard to
    ''' case, changes nothing and raises no event. Otherwise entries 0 to 3 move down one slot, the
    ''' old entry 4 is dropped, and the new path goes first. For example A,B,C,D,E plus F gives
    ''' F,A,B,C,D. PcProjectHistory must have at least five slots.
    ''' </summary>
    Private Sub UpdateHistoryIndex(ByVal PathSelect As String)
        For Each SrcPath As String In PcProjectHistory
            If PathSelect.ToLower() = SrcPath.ToLower() Then Exit Sub
        Next
        For ListIndex As Integer = 4 To 1 Step -1
            PcProjectHistory(ListIndex) = PcProjectHistory(ListIndex - 1)
        Next
        PcProjectHistory(0) = PathSelect
        RaiseEvent PlProjectHistory(PathSelect, PcProjectHistory)
    End Sub


    ''' <summary>
    ''' The node must be a project node, since only the three PFile tags produce a project path.
    ''' GetComponentList runs for that project before ProjectDefinition is shown in the dialog.
    ''' </summary>
    Private Sub ProjectProperties(ByVal tvNode As TreeNode)
        Dim rtag As Resource = tvNode.Tag
        Dim projectPath, dName, extension As String
        Dim dlg As dlgProperties
        Dim binaryStr As Object
        dName = tvNode.Text
        Select Case rtag
            Case Resource.PFileFlash
                projectPath = FldProjectPath & dName & "/"
            Case Resource.PFileLocal
                projectPath = PCProjectPath & dName & "\"
            Case Resource.PFileMemory
                projectPath = MemProjectPath & dName & "/"
        End Select
        GetComponentList(rtag, projectPath)
        dlg = New dlgProperties
        dlg.GplSetProperties(ProjectDefinition)

        ' Only the start method is taken back from the dialog. The whole definition is re-encoded
        ' and written as ProjectName & ProjectExtension in the project folder, and a write failure
        ' is shown rather than thrown.
        If dlg.ShowDialog() = DialogResult.OK Then
            ProjectDefinition.ProjectStart = dlg.GplGetStartMethod()
            binaryStr = EncodeProjectStream(ProjectDefinition)
            Try
                extension = ProjectName & ProjectExtension
                PutFile(rtag, projectPath, extension, binaryStr)
            Catch fexep As Exception
                MessageBox.Show(fexep.Message, "File Write Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
#End Region

End Class
