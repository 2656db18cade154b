' Drag-and-drop between two project trees, the local tree tvProjects and the remote-memory tree
' tvMemory, plus menu, keyboard and timer handlers that mostly forward to ExecuteAppAction. Each
' node's Tag holds a Resource value. The DragOver handlers compare the source and target Resource
' to choose Copy or None, and the DragDrop handlers repeat that check before calling copyProject
' or copyComponent. Before copying, PlSaveAll is raised so the host can save open files or cancel.
' The branch is then rebuilt with BuildTreeView and the menus refreshed with setConditionals. The
' isCopyActive flag blocks drags on tvMemory and new drags from tvProjects while a copy runs, and
' a timer probes the FTP session and deactivates the link when the probe fails.
Imports EnterpriseDT.Net.Ftp
Imports EnterpriseDT.Util.Debug
Partial Public Class PreciseProject
    Inherits System.Windows.Forms.UserControl

#Region " Private Declarations "

    ''' <summary>
    ''' Actions passed to ExecuteAppAction and GplCommand; the numbering starts at FileRefresh = 0
    ''' and rises by one, so FileEdit is 1 and ProjectCopy is 17.
    ''' </summary>
    Private Enum AppAction
        FileRefresh = 0
        FileEdit
        FileNewItem
        FileRemove
        FileNewProject
        FileLoadProject
        FileCompile
        FileUnloadProject
        FileProperties
        FileSelectProject
        FileSetProjectPath
        FileSetProjectPathHistory
        FileImport
        FileExport
        FileSaveMemory
        MemorySaveFlash
        MemorySavePC
        ProjectCopy
    End Enum

    Public Delegate Sub PlComErrEventHandler()
    ''' <summary>
    ''' Stt is ByRef so the handler can report a result back to the raiser.
    ''' </summary>
    Public Delegate Sub PlFileCloseRequestEventHandler(ByVal sFile As String, ByVal origin As Integer, ByVal isDebug As Boolean, ByRef Stt As Boolean)
    Public Delegate Sub PlFileEditRequestEventHandler(ByVal sFile As String, ByVal fData As String, ByVal origin As Integer, ByVal isDebug As Boolean, ByVal projectList() As String)
    Public Delegate Sub PlLoadedProjectsEventHandler(ByVal LoadedProjects() As String)
    Public Delegate Sub PlNodeSelectedEventHandler(ByVal selNode As TreeNode)
    Public Delegate Sub PlOutputInfoEventHandler(ByVal Message As String, ByVal Clear As Boolean)
    Public Delegate Sub PlProjectHistoryEventHandler(ByVal PrimaryFolder As String, ByVal FolderHistory() As String)
    ''' <summary>
    ''' Cancel is ByRef: the drop handlers pass False and skip the copy if a handler sets it to
    ''' True.
    ''' </summary>
    Public Delegate Sub PlSaveAllEventHandler(ByRef Cancel As Boolean)
    ''' <summary>
    ''' Raised after a drop onto empty space in tvMemory, carrying the name of the copied project.
    ''' </summary>
    Public Delegate Sub PlSelectProjectRequestEventHandler(ByVal ProjectName As String)
    Public Delegate Sub plProjectUnloadedEventHandler(ByVal ProjectName As String)


#End Region

#Region " Windows Form Designer generated code "

#End Region

#Region " Move Local Objects "
    ''' <summary>
    ''' Selects a file node by walking two or three tree levels, comparing node text
    ''' case-insensitively through ToLower.
    ''' </summary>
    Private Sub SelectFileNode(ByVal TV As TreeView, ByVal origin As Resource, ByVal ProjectName As String, ByVal ProjectFile As String)
        Dim LSNode As TreeNode 'local project
        Dim LMRNode As TreeNode 'local component
        Dim LFNode As TreeNode 'flash folder
        Dim RSNode As TreeNode 'remote project
        Dim RMRNode As TreeNode 'remote file
        Dim node As TreeNode

        ' Remote projects sit at the top level of the tree, so the project is found by text and
        ' the file is its direct child.
        If origin = Resource.RemoteMemory Then
            'we're looking for the remote project
            For Each node In TV.Nodes
                If node.Text.ToLower = ProjectName.ToLower Then
                    RSNode = node
                    Exit For
                End If
            Next
            If Not RSNode Is Nothing Then
                'ok we found the memory node, find the flash node
                RSNode.Expand()
                For Each node In RSNode.Nodes
                    If node.Text.ToLower = ProjectFile.ToLower Then
                        RMRNode = node
                        Exit For
                    End If
                Next
                If Not RMRNode Is Nothing Then TV.SelectedNode = RMRNode
            End If
        Else
            'we are looking for the local project
            For Each node In TV.Nodes
                ' Local roots are found by their Resource tag rather than by text, so the project
                ' is one level deeper than in the remote case.
                If node.Tag = origin Then
                    LSNode = node
                    Exit For
                End If
            Next
            If Not LSNode Is Nothing Then
                LSNode.Expand()
                For Each node In LSNode.Nodes
                    If node.Text.ToLower = ProjectName.ToLower Then
                        LMRNode = node
                        Exit For
                    End If
                Next
                ' If the project is found but the file is not, the selection is left unchanged.
                If Not LMRNode Is Nothing Then
                    LMRNode.Expand()
                    For Each node In LMRNode.Nodes
                        If node.Text.ToLower = ProjectFile.ToLower Then
                            LFNode = node
                            Exit For
                        End If
                    Next
                    If Not LFNode Is Nothing Then TV.SelectedNode = LFNode
                Else
                    ' If no project under the root matches, the root itself is selected.
                    TV.SelectedNode = LSNode
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Takes the last two path segments as project and file name, splitting on both backslash and
    ''' slash; for example, "C:\work\Demo\main.txt" gives ProjectName "Demo" and FileName
    ''' "main.txt".
    ''' </summary>
    Private Sub GetProjectFile(ByVal Path As String, ByVal origin As Resource, ByRef ProjectName As String, ByRef FileName As String)
        Dim filenames() As String = Path.Split(New Char() {"\"c, "/"c})
        If filenames Is Nothing Then Exit Sub
        If filenames.Length = 0 Then Exit Sub
        ProjectName = filenames(filenames.Length - 2)
        FileName = filenames(filenames.Length - 1)
    End Sub

    Private Sub tvProjects_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvProjects.ItemDrag
        If isCopyActive Then Exit Sub
        ' Top-level nodes have no parent, so when one is dragged no drag starts.
        If CType(e.Item, TreeNode).Parent Is Nothing Then Exit Sub
        ' The TreeNode itself is the drag payload, so the DragOver and DragDrop handlers read it
        ' back through the "System.Windows.Forms.TreeNode" format.
        Me.DoDragDrop(e.Item, DragDropEffects.Copy)
    End Sub
    ''' <summary>
    ''' Builds a message listing the drag data's formats, first the native ones (GetFormats(False))
    ''' and then those that include conversions (True), one per Chr(13) line, and shows it in a
    ''' message box.
    ''' </summary>
    Private Sub GetFormats2(ByVal e As System.Windows.Forms.DragEventArgs)
        Dim d As System.Windows.Forms.DataObject = New DataObject(e)
        Dim s() As String = d.GetFormats(False)
        Dim i As Integer
        Dim tBox As String = "The original format associated with the data is:" & Chr(13)
        For i = 0 To s.Length - 1
            tBox = tBox & s(i) & Chr(13)
        Next
        s = d.GetFormats(True)
        tBox = tBox & (Chr(13) & "The data format(s) and conversion format(s) associated with the data are:" & (Chr(13)))
        For i = 0 To s.Length - 1
            tBox = tBox & (s(i) & (Chr(13)))
        Next

        System.Windows.Forms.MessageBox.Show(tBox)

    End Sub
    ''' <summary>
    ''' Two drops are allowed: a project node (PFile*) onto a PC or remote root (PClocal,
    ''' RemoteFlash, RemoteMemory), and a component node (CFile*) onto a project node (PFile*).
    ''' </summary>
    Private Sub tvProjects_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvProjects.DragOver

        Dim targetNODE As TreeNode
        Dim targetNODEResource As Resource

        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then
            Dim sourceNODE As TreeNode
            Dim sourceNODEResource As Resource
            'screen to client
            Dim p As Point = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
            targetNODE = CType(sender, TreeView).GetNodeAt(p)
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then
                sourceNODE = e.Data.GetData("System.Windows.Forms.TreeNode")
                ' Hovering over empty space gives no target, so no drop is offered.
                If targetNODE Is Nothing Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
                targetNODEResource = targetNODE.Tag
                sourceNODEResource = sourceNODE.Tag
                If (sourceNODEResource = Resource.PFileLocal Or sourceNODEResource = Resource.PFileFlash Or sourceNODEResource = Resource.PFileMemory) And _
                    (targetNODEResource = Resource.PClocal Or targetNODEResource = Resource.RemoteFlash Or targetNODEResource = Resource.RemoteMemory) Then
                    e.Effect = DragDropEffects.Copy

                ElseIf (sourceNODEResource = Resource.CFileFlash Or sourceNODEResource = Resource.CFileLocal Or sourceNODEResource = Resource.CFileMemory) And _
                        (targetNODEResource = Resource.PFileFlash Or targetNODEResource = Resource.PFileLocal Or targetNODEResource = Resource.PFileMemory) Then
                    e.Effect = DragDropEffects.Copy

                Else
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
            End If

        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            'screen to client
            Dim p As Point = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
            targetNODE = CType(sender, TreeView).GetNodeAt(p)
            If targetNODE Is Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            targetNODEResource = targetNODE.Tag
            Select Case targetNODEResource
                Case Resource.PClocal, Resource.PFileLocal
                    e.Effect = DragDropEffects.Copy
                Case Else
                    e.Effect = DragDropEffects.None
            End Select

        End If

    End Sub
    ''' <summary>
    ''' Performs the drop that tvProjects_DragOver allowed, using the same Resource pairing rules.
    ''' </summary>
    Private Sub tvProjects_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvProjects.DragDrop
        Dim targetNODE As TreeNode
        Dim targetNODEResource As Resource
        Dim cancelled As Boolean

        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then
            Dim sourceNODE As TreeNode
            Dim sourceNODEResource As Resource

            Dim p As Point = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
            targetNODE = CType(sender, TreeView).GetNodeAt(p)
            'source node
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then
                sourceNODE = e.Data.GetData("System.Windows.Forms.TreeNode")
                targetNODEResource = targetNODE.Tag
                sourceNODEResource = sourceNODE.Tag

                'save anything which is open 
                cancelled = False
                ' Open files are saved first so the copy picks up their current content; a handler
                ' may set cancelled to abort the whole copy.
                RaiseEvent PlSaveAll(cancelled)
                If Not cancelled Then

                    If (sourceNODEResource = Resource.PFileLocal Or sourceNODEResource = Resource.PFileFlash Or sourceNODEResource = Resource.PFileMemory) And _
                        (targetNODEResource = Resource.PClocal Or targetNODEResource = Resource.RemoteFlash Or targetNODEResource = Resource.RemoteMemory) Then
                        copyProject(sourceNODE, targetNODE)

                    ElseIf (sourceNODEResource = Resource.CFileFlash Or sourceNODEResource = Resource.CFileLocal Or sourceNODEResource = Resource.CFileMemory) And _
                        (targetNODEResource = Resource.PFileFlash Or targetNODEResource = Resource.PFileLocal Or targetNODEResource = Resource.PFileMemory) Then
                        copyComponent(sourceNODE, targetNODE)

                    Else
                        e.Effect = DragDropEffects.None
                    End If

                End If

            End If

            ' Redrawing is suspended while the target branch is rebuilt, so the tree does not
            ' flicker node by node.
            tvProjects.BeginUpdate()
            Me.BuildTreeView(targetNODE, CType(targetNODE.Tag, Resource))
            ' The menu state is refreshed for whatever node is selected after the rebuild.
            setConditionals(tvProjects.SelectedNode, True)
            tvProjects.EndUpdate()
            tvMemory.EndUpdate()

        End If

        ' External file drops are imported one path at a time through ImportProject.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            Dim s() As String = e.Data.GetData(DataFormats.FileDrop)
            Dim fname As String
            For Each fname In s
                ImportProject(fname)
            Next
            'import project into pc
            Dim p As Point = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
            targetNODE = CType(sender, TreeView).GetNodeAt(p)
            ' After importing, the second top-level node is selected when connected and the first
            ' one otherwise, then it is rebuilt and expanded so the imported projects appear.
            If isConnected Then
                tvProjects.SelectedNode = tvProjects.Nodes(1)
            Else
                tvProjects.SelectedNode = tvProjects.Nodes(0)
            End If
            Me.BuildTreeView(tvProjects.SelectedNode, CType(tvProjects.SelectedNode.Tag, Resource))
            tvProjects.SelectedNode.Expand()
            setConditionals(tvProjects.SelectedNode, True)
        End If

    End Sub
    ''' <summary>
    ''' Drops onto the remote-memory tree; space with no node counts as a RemoteMemory target, so a
    ''' project can be dropped anywhere in the blank area.
    ''' </summary>
    Private Sub tvMemory_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvMemory.DragDrop
        Dim targetNODE As TreeNode
        Dim targetNODEResource As Resource
        Dim sourceNODE As TreeNode
        Dim sourceNODEResource As Resource
        Dim ProjectName As String = ""
        Dim cancelled As Boolean

        If isCopyActive Then Exit Sub

        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then

            Dim p As Point = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
            targetNODE = CType(sender, TreeView).GetNodeAt(p)

            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then
                'save anything which is open 
                cancelled = False
                RaiseEvent PlSaveAll(cancelled)
                If Not cancelled Then

                    sourceNODE = e.Data.GetData("System.Windows.Forms.TreeNode")
                    targetNODEResource = Resource.RemoteMemory
                    If Not targetNODE Is Nothing Then targetNODEResource = targetNODE.Tag

                    sourceNODEResource = sourceNODE.Tag

                    If (sourceNODEResource = Resource.PFileLocal Or sourceNODEResource = Resource.PFileFlash Or sourceNODEResource = Resource.PFileMemory) And _
                        (targetNODEResource = Resource.PClocal Or targetNODEResource = Resource.RemoteFlash Or targetNODEResource = Resource.RemoteMemory) Then
                        ' A project dragged from flash into memory is loaded with
                        ' GplCommand(FileLoadProject) instead of being copied, and ProjectName
                        ' stays empty in that case.
                        If sourceNODEResource = Resource.PFileFlash And targetNODEResource = Resource.RemoteMemory Then
                            GplCommand(AppAction.FileLoadProject)
                        Else
                            copyProject(sourceNODE, targetNODE)
                            ' The project name is kept so that, after a drop onto empty space,
                            ' PlSelectProjectRequest can ask the host to select the new project.
                            ProjectName = sourceNODE.Text
                        End If

                    ElseIf (sourceNODEResource = Resource.CFileFlash Or sourceNODEResource = Resource.CFileLocal Or sourceNODEResource = Resource.CFileMemory) And _
                        (targetNODEResource = Resource.PFileFlash Or targetNODEResource = Resource.PFileLocal Or targetNODEResource = Resource.PFileMemory) Then
                        copyComponent(sourceNODE, targetNODE)

                    Else
                        e.Effect = DragDropEffects.None
                    End If

                End If

            End If

            If e.Data.GetDataPresent(DataFormats.FileDrop, True) Then
                'import project into the pc

            End If
            tvMemory.EndUpdate()
            If Not targetNODE Is Nothing Then
                ' With a node under the pointer, that node's branch is rebuilt; otherwise a fresh
                ' empty node is rebuilt as RemoteMemory.
                Me.BuildTreeView(targetNODE, CType(targetNODE.Tag, Resource))
            Else
                Me.BuildTreeView(New TreeNode, Resource.RemoteMemory)
                RaiseEvent PlSelectProjectRequest(ProjectName)
            End If

            setConditionals(tvProjects.SelectedNode, True)
            tvMemory.EndUpdate()

        End If
    End Sub
    ''' <summary>
    ''' Stricter than the tvProjects rule: a project is accepted only when the target resolves to
    ''' RemoteMemory, including the blank area, and a component only onto a project node.
    ''' </summary>
    Private Sub tvMemory_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvMemory.DragOver
        Dim targetNODE As TreeNode
        Dim targetNODEResource As Resource

        If isCopyActive Then Exit Sub

        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then
            Dim sourceNODE As TreeNode
            Dim sourceNODEResource As Resource
            'screen to client
            Dim p As Point = CType(sender, TreeView).PointToClient(New Point(e.X, e.Y))
            targetNODE = CType(sender, TreeView).GetNodeAt(p)
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then
                sourceNODE = e.Data.GetData("System.Windows.Forms.TreeNode")
                sourceNODEResource = sourceNODE.Tag
                targetNODEResource = Resource.RemoteMemory
                If Not targetNODE Is Nothing Then targetNODEResource = targetNODE.Tag
                If (sourceNODEResource = Resource.PFileLocal Or sourceNODEResource = Resource.PFileFlash Or sourceNODEResource = Resource.PFileMemory) And _
                    (targetNODEResource = Resource.RemoteMemory) Then
                    e.Effect = DragDropEffects.Copy
                ElseIf (sourceNODEResource = Resource.CFileFlash Or sourceNODEResource = Resource.CFileLocal Or sourceNODEResource = Resource.CFileMemory) And _
                    (targetNODEResource = Resource.PFileFlash Or targetNODEResource = Resource.PFileLocal Or targetNODEResource = Resource.PFileMemory) Then
                    e.Effect = DragDropEffects.Copy
                Else
                    e.Effect = DragDropEffects.None
                End If
            End If

            ' An external file drop is marked Copy whatever node lies under the pointer.
            If e.Data.GetDataPresent(DataFormats.FileDrop, True) Then
                'accept drop data
                e.Effect = DragDropEffects.Copy

            End If

        End If
    End Sub

    Private Sub tvMemory_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvMemory.ItemDrag
        If isCopyActive Then Exit Sub
        ' Unlike tvProjects, this tree lets top-level nodes start a drag as well.
        Me.DoDragDrop(e.Item, DragDropEffects.Copy)
    End Sub
    Private Sub MemoryRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MemoryRemove.Click

        ExecuteAppAction(AppAction.FileUnloadProject)

    End Sub
    Private Sub MemorySaveFlash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MemorySaveFlash.Click
        ExecuteAppAction(AppAction.MemorySaveFlash)
    End Sub
    Private Sub MemorySavePC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MemorySavePC.Click
        ExecuteAppAction(AppAction.MemorySavePC)
    End Sub
    ''' <summary>
    ''' On each tick with an active link, a directory listing is sent over FTP to keep the session
    ''' open and to detect a dropped connection.
    ''' </summary>
    Private Sub TimerKeepAlive_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerKeepAlive.Tick
        'check the ftp connection
        If GPLcomm.IsActive Then
            Console.WriteLine("FTP KeepAlive")
            Try
                ftp.Dir()
            Catch ex As Exception
                ' A failed listing deactivates the link and then disconnects it.
                Console.WriteLine("FTP KeepAlive Failed" & ex.Message)
                GPLDeactivate()
                GPLcomm.DisConnect()
            End Try
        Else
            GPLDeactivate()
        End If
    End Sub
    Private Sub FileSelectProject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileSelectProject.Click
        ExecuteAppAction(AppAction.FileSelectProject)
    End Sub
    ''' <summary>
    ''' Shared by both trees: Delete removes an item only while the toolbar's remove button is
    ''' enabled, while Insert always starts a new project.
    ''' </summary>
    Private Sub tvMemory_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvProjects.KeyDown, tvMemory.KeyDown
        If tbRemoveItem.Enabled Then
            If e.KeyCode = Keys.Delete Then
                ExecuteAppAction(AppAction.FileRemove)
            End If
        End If
        If e.KeyCode = Keys.Insert Then
            ExecuteAppAction(AppAction.FileNewProject)
        End If
    End Sub
    Private Sub FileCopyProject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileCopyProject.Click
        ExecuteAppAction(AppAction.ProjectCopy)
    End Sub

    ''' <summary>
    ''' Before the menu opens, its items are enabled for the current selection, and the
    ''' recent-folder list is filled from PcProjectHistory.
    ''' </summary>
    Private Sub cmToolbar_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmToolbar.Popup
        Dim isLocalFolder As Boolean
        Dim sourceNode As TreeNode

        ' A selection in tvMemory takes priority, and isLocalFolder tells setConditionals which
        ' tree the node came from.
        If tvMemory.SelectedNode Is Nothing Then
            sourceNode = tvProjects.SelectedNode
            isLocalFolder = True
        Else
            sourceNode = tvMemory.SelectedNode
            isLocalFolder = False
        End If

        Me.setConditionals(sourceNode, isLocalFolder)

        Dim hCount As Integer = 0
        ' PcProjectHistory needs at least five non-Nothing entries here, and an empty entry hides
        ' its menu item.
        If PcProjectHistory(0).Length > 0 Then
            FileHistory1.Text = PcProjectHistory(0)
            FileHistory1.Visible = True
            hCount += 1
        Else
            FileHistory1.Visible = False
        End If
        If PcProjectHistory(1).Length > 0 Then
            FileHistory2.Text = PcProjectHistory(1)
            FileHistory2.Visible = True
            hCount += 1
        Else
            FileHistory2.Visible = False
        End If
        If PcProjectHistory(1).Length > 0 Then
            FileHistory2.Text = PcProjectHistory(1)
            FileHistory2.Visible = True
            hCount += 1
        Else
            FileHistory2.Visible = False
        End If
        If PcProjectHistory(2).Length > 0 Then
            FileHistory3.Text = PcProjectHistory(2)
            FileHistory3.Visible = True
            hCount += 1
        Else
            FileHistory3.Visible = False
        End If

        If PcProjectHistory(3).Length > 0 Then
            FileHistory4.Text = PcProjectHistory(3)
            FileHistory4.Visible = True
            hCount += 1
        Else
            FileHistory4.Visible = False
        End If
        If PcProjectHistory(4).Length > 0 Then
            FileHistory5.Text = PcProjectHistory(4)
            FileHistory5.Visible = True
            hCount += 1
        Else
            FileHistory5.Visible = False
        End If
        ' Recent Projects is enabled only if at least one history entry was shown.
        If hCount <> 0 Then
            FileRecentProjects.Enabled = True
        Else
            FileRecentProjects.Enabled = False
        End If
    End Sub

    Private Sub FileSetProjectPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileSetProjectPath.Click
        ExecuteAppAction(AppAction.FileSetProjectPath)
    End Sub

    Private Sub FileHistory1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileHistory1.Click
        ' PCProjectPath is set before the action runs so the action works on the chosen folder,
        ' and then the host is told the new primary folder and the history.
        PCProjectPath = PcProjectHistory(0)
        ExecuteAppAction(AppAction.FileSetProjectPathHistory)
        RaiseEvent PlProjectHistory(PCProjectPath, PcProjectHistory)
    End Sub

    Private Sub FileHistory2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileHistory2.Click
        PCProjectPath = PcProjectHistory(1)
        ExecuteAppAction(AppAction.FileSetProjectPathHistory)
        RaiseEvent PlProjectHistory(PCProjectPath, PcProjectHistory)
    End Sub

    Private Sub FileHistory3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileHistory3.Click
        PCProjectPath = PcProjectHistory(2)
        ExecuteAppAction(AppAction.FileSetProjectPathHistory)
        RaiseEvent PlProjectHistory(PCProjectPath, PcProjectHistory)
    End Sub
    Private Sub FileHistory4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileHistory4.Click
        PCProjectPath = PcProjectHistory(3)
        ExecuteAppAction(AppAction.FileSetProjectPathHistory)
        RaiseEvent PlProjectHistory(PCProjectPath, PcProjectHistory)
    End Sub

    Private Sub FileHistory5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileHistory5.Click
        PCProjectPath = PcProjectHistory(4)
        ExecuteAppAction(AppAction.FileSetProjectPathHistory)
        RaiseEvent PlProjectHistory(PCProjectPath, PcProjectHistory)
    End Sub

    Private Sub FileImport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileImport.Click
        ExecuteAppAction(AppAction.FileImport)
    End Sub

    Private Sub FileExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileExport.Click
        ExecuteAppAction(AppAction.FileExport)
    End Sub

    Private Sub tvMemory_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvMemory.AfterSelect

    End Sub
#End Region
End Class
