' Copies, imports, exports and removes projects and single components across remote flash, remote
' memory, the local PC project folder and any PC folder, and runs compile, load and unload
' commands on projects in remote memory. Every project copy follows the same steps: it builds
' source and destination paths from tree node tags and names, and it scans the destination's
' project list for a name clash, comparing names case-insensitively and asking before overwriting.
' It then creates the destination folder, reads each component plus the project file with GetFile,
' and writes each with PutFile. Before each write, PlFileCloseRequest is raised for the target
' path. dlgStt is shown at the start of each project copy and hidden at the end, also when the
' user declines to overwrite.
Imports TcpGplEdit

Partial Public Class PreciseProject
    Inherits System.Windows.Forms.UserControl

#Region "Public Methods"

#Region "public"

    ''' <summary>
    ''' Copies a whole project from the store of sourceNode into the store of DestinationNode under
    ''' the same name; with no destination node the target is remote memory. sourceNode must be a
    ''' project node (PFileFlash, PFileLocal or PFileMemory) and DestinationNode a store node
    ''' (RemoteFlash, PClocal or RemoteMemory); any other tag shows a message and leaves that path
    ''' unset.
    ''' </summary>
    Overloads Sub copyProject(ByVal sourceNode As TreeNode, ByVal DestinationNode As TreeNode)

        Dim DestinationPath As String    ' New Path
        Dim sourcePath As String    ' Current Path

        dlgStt.SetStatus = "Please Stand By ..."
        ' Owning the status window by the parent form keeps it displayed above that form.
        dlgStt.Owner = Me.ParentForm
        dlgStt.Show()

        Try

            Dim sourceType As Resource = sourceNode.Tag
            Dim destinationType As Resource = Resource.RemoteMemory
            If Not DestinationNode Is Nothing Then destinationType = DestinationNode.Tag
            Dim sourceName As String = sourceNode.Text

            ' Flash and memory paths end in "/" and local PC paths in "\", e.g. project Demo on
            ' flash becomes FldProjectPath & "Demo/".
            Select Case sourceType
                Case Resource.PFileFlash
                    sourcePath = ProjectModuleMain.FldProjectPath & sourceNode.Text & "/"
                Case Resource.PFileLocal
                    sourcePath = ProjectModuleMain.PCProjectPath & sourceNode.Text & "\"
                Case Resource.PFileMemory
                    sourcePath = ProjectModuleMain.MemProjectPath & sourceNode.Text & "/"
                Case Else
                    MessageBox.Show("Destination path not located for " & sourceType.ToString)
            End Select

            ' The destination folder keeps the source project's name; only the root prefix changes
            ' with the target store.
            Select Case destinationType
                Case Resource.RemoteFlash
                    DestinationPath = ProjectModuleMain.FldProjectPath & sourceName & "/"
                Case Resource.PClocal
                    DestinationPath = ProjectModuleMain.PCProjectPath & sourceName & "\"
                Case Resource.RemoteMemory
                    DestinationPath = ProjectModuleMain.MemProjectPath & sourceName & "/"
                Case Else
                    MessageBox.Show("Destination path not located for " & sourceType.ToString)
            End Select

            ' GetProjectList fills projectList through its argument; a Nothing entry marks the end
            ' of the used part of the array, so the scan stops there.
            Dim projectList As String() = Nothing
            GetProjectList(destinationType, projectList)

            If projectList.Length > 0 Then
                For Each project As String In projectList
                    If project Is Nothing Then Exit For
                    ' Only the last "\"-separated segment is compared, and both sides are lowered,
                    ' so an entry ending in "\Demo" matches source name "demo".
                    Dim splits As String() = project.Split(New Char() {"\"c})
                    project = splits(splits.Length - 1)
                    ' Declining the overwrite leaves the Try block, so nothing is created or
                    ' copied and only dlgStt.Hide below still runs; answering Yes falls through
                    ' and existing files are overwritten one by one.
                    If project.ToLower = sourceName.ToLower AndAlso _
                            MessageBox.Show("Project Already Exists.  Click 'YES' to overwrite.", _
                                            "Overwrite Project?", MessageBoxButtons.YesNo, _
                                            MessageBoxIcon.Warning) = DialogResult.No Then Exit Try
                Next
            End If

            AddFolder(destinationType, DestinationPath)
            Dim componentList As String() = GetComponentList(sourceType, sourcePath)
            ' ReDim Preserve with the current Length as upper bound grows the array by one slot:
            ' three components (indices 0 to 2) become four, and index 3 receives the project file
            ' name so that file is copied with the components.
            ReDim Preserve componentList(componentList.Length)
            componentList(componentList.Length - 1) = ProjectName & ProjectExtension

            RaiseEvent PlOutputInfo("Transfering Project ... " & Now & vbCrLf, True)

            ' After the ReDim the list has at least one entry, so this check passes; the loop
            ' still stops at the first Nothing entry, and a Nothing ahead of the appended project
            ' file would skip it too.
            If componentList.Length > 0 Then
                For Each component As String In componentList
                    If component Is Nothing Then Exit For
                    RaiseEvent PlOutputInfo("Get <- " & sourcePath & component & vbCrLf, False)
                    Dim fileStream As String
                    GetFile(sourceType, sourcePath & component, fileStream)

                    ' Writes use component-file resource types, so each destination store type is
                    ' mapped to its file type; any other destination type is passed through as is.
                    Dim remoteType As Resource = Nothing
                    Select Case destinationType
                        Case Resource.RemoteFlash
                            remoteType = Resource.CFileFlash
                        Case Resource.RemoteMemory
                            remoteType = Resource.CFileMemory
                        Case Resource.PClocal
                            remoteType = Resource.CFileLocal
                        Case Else
                            remoteType = destinationType
                    End Select
                    Dim fileError As Boolean = False
                    ' Raised for every target path before PutFile overwrites it, giving listeners
                    ' the full path and the file resource type.
                    RaiseEvent PlFileCloseRequest(DestinationPath & component, remoteType, False, fileError)
                    RaiseEvent PlOutputInfo("Put -> " & DestinationPath & component & vbCrLf, False)
                    PutFile(remoteType, DestinationPath, component, fileStream)
                Next
            End If

        Catch ex As Exception
            ' A failure at any component stops the remaining ones; files already written stay in
            ' place, and the error is both logged to the output and shown.
            RaiseEvent PlOutputInfo("Error during transfer: " & ex.Message & "," & ex.Source & vbCrLf, False)
            MessageBox.Show(ex.Message, "Error during transfer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Reached on success, on a declined overwrite and after a caught error.
        dlgStt.Hide()

    End Sub

    ''' <summary>
    ''' Same copy as copyProject, but into DiskPcPath on the PC, with no output messages and no Try
    ''' block around the transfer. The overwrite check uses the project folders
    ''' already in DiskPcPath.
    ''' </summary>
    Overloads Sub copyProject2Disk(ByVal sourceNode As TreeNode, ByVal DiskPcPath As String)

        Dim sourcePath As String    ' Current Path

        dlgStt.SetStatus = "Please Stand By ..."
        ' Unlike copyProject, the status window is shown without an owner.
        dlgStt.Show()

        ' The target is fixed as PFileLocal, while sourceNode must be a project node whose tag
        ' selects the source root below.
        Dim sourceType As Resource = sourceNode.Tag
        Dim destinationType As Resource = Resource.PFileLocal
        Dim sourceName As String = sourceNode.Text

        Select Case sourceType
            Case Resource.PFileFlash
                sourcePath = ProjectModuleMain.FldProjectPath & sourceNode.Text & "/"
            Case Resource.PFileLocal
                sourcePath = ProjectModuleMain.PCProjectPath & sourceNode.Text & "\"
            Case Resource.PFileMemory
                sourcePath = ProjectModuleMain.MemProjectPath & sourceNode.Text & "/"
            Case Else
                MessageBox.Show("Source path not located for " & sourceType.ToString)
        End Select

        ' The project lands in its own folder below DiskPcPath, e.g. "D:\Backup\" and project Demo
        ' give "D:\Backup\Demo\", so DiskPcPath has to end in "\".
        Dim DiskProjectPath As String = DiskPcPath & sourceName & "\"

        Dim projectList As String() = Nothing
        projectList = GetPcProjectList(DiskPcPath)

        If projectList.Length > 0 Then
            For Each project As String In projectList
                If project Is Nothing Then Exit For
                Dim splits As String() = project.Split(New Char() {"\"c})
                project = splits(splits.Length - 1)
                ' Declining jumps to EndCopy, skipping folder creation and every file transfer.
                If project.ToLower = sourceName.ToLower AndAlso _
                        MessageBox.Show("Project Already Exists.  Click 'YES' to overwrite.", _
                                        "Overwrite Project?", MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Warning) = DialogResult.No Then GoTo EndCopy
            Next
        End If

        AddFolder(destinationType, DiskProjectPath)
        Dim componentList As String() = GetComponentList(sourceType, sourcePath)
        ReDim Preserve componentList(componentList.Length)
        componentList(componentList.Length - 1) = ProjectName & ProjectExtension

        If componentList.Length > 0 Then
            For Each component As String In componentList
                If component Is Nothing Then Exit For
                Dim fileStream As String
                GetFile(sourceType, sourcePath & component, fileStream)

                Dim remoteType As Resource = Nothing
                ' PFileLocal matches none of these cases, so remoteType stays PFileLocal through
                ' Case Else and files are written with the project-level local type.
                Select Case destinationType
                    Case Resource.RemoteFlash
                        remoteType = Resource.CFileFlash
                    Case Resource.RemoteMemory
                        remoteType = Resource.CFileMemory
                    Case Resource.PClocal
                        remoteType = Resource.CFileLocal
                    Case Else
                        remoteType = destinationType
                End Select

                Dim fileError As Boolean = False
                RaiseEvent PlFileCloseRequest(DiskProjectPath & component, remoteType, False, fileError)
                PutFile(remoteType, DiskProjectPath, component, fileStream)
            Next
        End If

EndCopy:
        dlgStt.Hide()

    End Sub

    ''' <summary>
    ''' Imports a project folder at diskPcPath into a remote or PC store, the reverse of
    ''' copyProject2Disk. The name that GetNameFromPath returns for diskPcPath becomes the project
    ''' name, and the folder is read as a PFileLocal source.
    ''' </summary>
    Overloads Sub copyProjectFromDisk(ByVal diskPcPath As String, ByVal DestinationNode As TreeNode)

        Dim DestinationPath As String ' New Path
        Dim sourcePath As String    ' Current Path

        dlgStt.SetStatus = "Please Stand By ..."
        dlgStt.Show()

        Dim sourceType As Resource = Resource.PFileLocal
        Dim destinationType As Resource = Resource.RemoteMemory

        ' While connected with ImportType PFileMemory, the import goes to remote memory whatever
        ' node is given; otherwise the node's tag, if any, picks the store, with RemoteMemory as
        ' the default.
        If isConnected Then
            If ImportType = Resource.PFileMemory Then
                destinationType = Resource.RemoteMemory
            Else
                If Not DestinationNode Is Nothing Then destinationType = DestinationNode.Tag
            End If
        Else
            If Not DestinationNode Is Nothing Then destinationType = DestinationNode.Tag
        End If

        Dim sourceName As String = GetNameFromPath(diskPcPath)

        ' A "\" is appended, so diskPcPath is expected without one; e.g. "D:\Backup\Demo" reads
        ' components as "D:\Backup\Demo\" followed by the component name.
        sourcePath = diskPcPath & "\"

        ' Store, project and component tags of one kind all resolve to the same root, so dropping
        ' on any node of a tree picks that tree's store; e.g. a CFileFlash node gives
        ' FldProjectPath & name & "/".
        Select Case destinationType
            Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                DestinationPath = ProjectModuleMain.FldProjectPath & sourceName & "/"
            Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                DestinationPath = ProjectModuleMain.PCProjectPath & sourceName & "\"
            Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                DestinationPath = ProjectModuleMain.MemProjectPath & sourceName & "/"
            Case Else
                MessageBox.Show("Destination path not located for " & sourceType.ToString)
        End Select

        Dim projectList As String() = Nothing
        GetProjectList(destinationType, projectList)

        If projectList.Length > 0 Then
            For Each project As String In projectList
                If project Is Nothing Then Exit For
                Dim splits As String() = project.Split(New Char() {"\"c})
                project = splits(splits.Length - 1)
                If project.ToLower = sourceName.ToLower AndAlso _
                        MessageBox.Show("Project Already Exists.  Click 'YES' to overwrite.", _
                                        "Overwrite Project?", MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Warning) = DialogResult.No Then GoTo EndCopy
            Next
        End If

        AddFolder(destinationType, DestinationPath)
        Dim componentList As String() = GetComponentList(sourceType, sourcePath)
        ReDim Preserve componentList(componentList.Length)
        componentList(componentList.Length - 1) = ProjectName & ProjectExtension

        If componentList.Length > 0 Then
            For Each component As String In componentList
                If component Is Nothing Then Exit For
                Dim fileStream As String
                GetFile(sourceType, sourcePath & component, fileStream)

                Dim remoteType As Resource = Nothing
                ' Only store tags are mapped; a project or component tag such as PFileMemory
                ' reaches PutFile unchanged.
                Select Case destinationType
                    Case Resource.RemoteFlash
                        remoteType = Resource.CFileFlash
                    Case Resource.RemoteMemory
                        remoteType = Resource.CFileMemory
                    Case Resource.PClocal
                        remoteType = Resource.CFileLocal
                    Case Else
                        remoteType = destinationType
                End Select

                Dim fileError As Boolean = False
                RaiseEvent PlFileCloseRequest(DestinationPath & component, remoteType, False, fileError)
                PutFile(remoteType, DestinationPath, component, fileStream)
            Next
        End If

EndCopy:
        dlgStt.Hide()

    End Sub

    ''' <summary>
    ''' Copies a project under the new name ProjectNameAs: files are read from the folder named by
    ''' sourceNode.Text, written to a folder named ProjectNameAs, and then the project file is
    ''' regenerated so it carries the new name.
    ''' </summary>
    Overloads Sub copyProjectAs(ByVal sourceNode As TreeNode, ByVal DestinationNode As TreeNode, ByVal ProjectNameAs As String)
        Dim DestinationPath As String ' New Path
        Dim sourcePath As String    ' Current Path
        ' Declared outside the loop because the project file rewrite after the loop reuses the
        ' type chosen in the last iteration.
        Dim remoteType As Resource

        Dim sourceType As Resource = sourceNode.Tag
        Dim destinationType As Resource = Resource.RemoteMemory
        If Not DestinationNode Is Nothing Then destinationType = DestinationNode.Tag

        dlgStt.SetStatus = "Please Stand By ..."
        dlgStt.Show()

        ' From here sourceName holds the new name, so the destination path and the overwrite check
        ' use ProjectNameAs, while sourcePath still uses the original node text.
        Dim sourceName As String = ProjectNameAs

        Select Case sourceType
            Case Resource.PFileFlash
                sourcePath = ProjectModuleMain.FldProjectPath & sourceNode.Text & "/"
            Case Resource.PFileLocal
                sourcePath = ProjectModuleMain.PCProjectPath & sourceNode.Text & "\"
            Case Resource.PFileMemory
                sourcePath = ProjectModuleMain.MemProjectPath & sourceNode.Text & "/"
            Case Else
                MessageBox.Show("Destination path not located for " & sourceType.ToString)
        End Select


        ' Project-level tags are accepted too, so a destination project node places the copy
        ' beside it in the same store; component tags fall to Case Else.
        Select Case destinationType
            Case Resource.RemoteFlash, Resource.PFileFlash
                DestinationPath = ProjectModuleMain.FldProjectPath & sourceName & "/"
            Case Resource.PClocal, Resource.PFileLocal
                DestinationPath = ProjectModuleMain.PCProjectPath & sourceName & "\"
            Case Resource.RemoteMemory, Resource.PFileMemory
                DestinationPath = ProjectModuleMain.MemProjectPath & sourceName & "/"
            Case Else
                MessageBox.Show("Destination path not located for " & sourceType.ToString)
        End Select

        Dim projectList As String() = Nothing
        GetProjectList(destinationType, projectList)

        If projectList.Length > 0 Then
            For Each project As String In projectList
                If project Is Nothing Then Exit For
                Dim splits As String() = project.Split(New Char() {"\"c})
                project = splits(splits.Length - 1)
                If project.ToLower = sourceName.ToLower AndAlso _
                        MessageBox.Show("Project Already Exists.  Click 'YES' to overwrite.", _
                                        "Overwrite Project?", MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Warning) = DialogResult.No Then GoTo EndCopy
            Next
        End If

        AddFolder(destinationType, DestinationPath)
        Dim componentList As String() = GetComponentList(sourceType, sourcePath)
        ReDim Preserve componentList(componentList.Length)
        componentList(componentList.Length - 1) = ProjectName & ProjectExtension

        If componentList.Length > 0 Then
            For Each component As String In componentList
                If component Is Nothing Then Exit For
                Dim fileStream As String
                GetFile(sourceType, sourcePath & component, fileStream)

                Select Case destinationType
                    Case Resource.RemoteFlash
                        remoteType = Resource.CFileFlash
                    Case Resource.RemoteMemory
                        remoteType = Resource.CFileMemory
                    Case Resource.PClocal
                        remoteType = Resource.CFileLocal
                    Case Else
                        remoteType = destinationType
                End Select

                Dim fileError As Boolean = False
                RaiseEvent PlFileCloseRequest(DestinationPath & component, remoteType, False, fileError)
                PutFile(remoteType, DestinationPath, component, fileStream)

            Next

            ' Rewrite the Project File
            Dim listComps(0) As String
            ' A fresh list is read without the appended project file name, so only the components
            ' go into ProjectSource.
            listComps = GetComponentList(sourceType, sourcePath)
            ' This changes the class's ProjectDefinition, which describes the copy once the method
            ' returns.
            ProjectDefinition.ProjectSource = listComps
            ProjectDefinition.ProjectName = sourceName

            Dim projectStream As String = EncodeProjectStream(ProjectDefinition)
            Try
                ' The encoded definition replaces the project file copied in the loop under the
                ' same file name; a failure here is reported, but the copied components remain.
                PutFile(remoteType, DestinationPath, ProjectName & ProjectExtension, projectStream)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "File Write Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End If

EndCopy:
        dlgStt.Hide()

    End Sub

    ''' <summary>
    ''' Copies one component file into another project: sourceNode is a component node (CFileFlash,
    ''' CFileLocal or CFileMemory) whose parent is its project, and destinationNode is a project
    ''' node (PFileFlash, PFileLocal or PFileMemory).
    ''' </summary>
    Overloads Sub copyComponent(ByVal sourceNode As TreeNode, ByVal destinationNode As TreeNode)

        Dim sourceType As Resource = sourceNode.Tag
        Dim destinationType As Resource = destinationNode.Tag

        Dim sourceComponent As String = sourceNode.Text
        Dim destinationComponent As String = destinationNode.Text

        Try

            ' Determine source path/project
            Dim sourcePath As String
            Select Case sourceType
                Case Resource.CFileFlash
                    ' The parent node's text names the project folder, e.g. component Main under
                    ' project Demo on flash is read from FldProjectPath & "Demo/Main".
                    sourcePath = ProjectModuleMain.FldProjectPath & sourceNode.Parent.Text & "/"
                Case Resource.CFileLocal
                    sourcePath = ProjectModuleMain.PCProjectPath & sourceNode.Parent.Text & "\"
                Case Resource.CFileMemory
                    sourcePath = ProjectModuleMain.MemProjectPath & sourceNode.Parent.Text & "/"
                Case Else
                    MessageBox.Show("Destination path not located for " & sourceType.ToString)
            End Select

            ' Get Source File Stream
            Dim sourceFileStream As String
            ' The source is read before the destination is resolved, so a read failure ends in the
            ' Catch before the destination project is touched.
            GetFile(sourceType, sourcePath & sourceComponent, sourceFileStream)

            ' Determine destination path/project
            Dim destinationPath As String
            Select Case destinationType
                Case Resource.PFileFlash
                    destinationPath = ProjectModuleMain.FldProjectPath & destinationNode.Text & "/"
                Case Resource.PFileLocal
                    destinationPath = ProjectModuleMain.PCProjectPath & destinationNode.Text & "\"
                Case Resource.PFileMemory
                    destinationPath = ProjectModuleMain.MemProjectPath & destinationNode.Text & "/"
                Case Else
                    MessageBox.Show("Destination path not located for " & destinationType.ToString)
            End Select

            ' AddComponent receives the destination project's path, ProjectName, the destination
            ' node text and the component name; the file is written only when it returns True,
            ' under the source component's name.
            If AddComponent(destinationType, destinationPath, ProjectName, destinationComponent, sourceComponent) Then
                ' Unlike the project copies, the write uses the destination's project-level tag
                ' directly, without mapping it to a component type.
                PutFile(destinationType, destinationPath, sourceComponent, sourceFileStream)
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error during transfer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

#End Region

#End Region

#Region "Private Methods"

    ' Load/Unload a project from memory
    Private Sub GplCommand(ByVal action As AppAction)

        Dim feedbackResult As New Communications.CmdStatus
        Dim projectText As String = ""
        ' An empty string stands for no selection, so Compile and Unload act on an empty name when
        ' the memory tree has nothing selected.
        If Not tvProjects.SelectedNode Is Nothing Then projectText = tvProjects.SelectedNode.Text
        Dim memoryText As String = ""
        If Not tvMemory.SelectedNode Is Nothing Then memoryText = tvMemory.SelectedNode.Text
        ' Flash loads read from this root, and the load message shows it for every source.
        Dim lclProjectPath As String = FldProjectPath
        Dim ShowOutput As Boolean = False
        Dim FeedbackMsg As String = ""

        Try
            Select Case action
                ' Compiles the project selected in the memory tree and sends its results, status
                ' code and description to the output as one message.
                Case AppAction.FileCompile
                    feedbackResult = GPLcomm.CompileProject(memoryText)
                    ShowOutput = True
                    FeedbackMsg = "Compile Project: " & memoryText & vbCrLf
                    Dim buildStatus As String
                    buildStatus = FeedbackMsg & feedbackResult.objResults & vbCrLf
                    buildStatus += "Status: " & feedbackResult.objStatusCode & ":" & feedbackResult.objStatusDesc & vbCrLf
                    RaiseEvent PlOutputInfo(buildStatus, ShowOutput)

                Case AppAction.FileLoadProject
                    Dim pResource As Resource
                    Dim projectNode As TreeNode = tvProjects.SelectedNode
                    pResource = projectNode.Tag
                    ' A flash or local component node is replaced by its parent project node, so a
                    ' load also works from a component selection.
                    If pResource = Resource.CFileFlash Then
                        projectNode = projectNode.Parent
                    ElseIf pResource = Resource.CFileLocal Then
                        projectNode = projectNode.Parent
                    End If
                    pResource = projectNode.Tag
                    projectText = projectNode.Text
                    FeedbackMsg = "Transfer to memory Project: " & lclProjectPath & projectText & vbCrLf
                    Dim selectedProject As String = projectText
                    Dim okToContinue As Boolean = False
                    ' Handlers get a chance to save open edits first; the load goes ahead only if
                    ' okToContinue is still False afterwards.
                    RaiseEvent PlSaveAll(okToContinue)
                    If okToContinue = False Then
                        ' Flash projects are loaded by the remote side from lclProjectPath; other
                        ' projects are copied file by file through copyProject with no destination
                        ' node, which targets RemoteMemory.
                        If pResource = Resource.PFileFlash Then
                            feedbackResult = GPLcomm.LoadProject(lclProjectPath, projectText)
                            ' A negative status code marks an error; it is shown, but the tree is
                            ' still rebuilt.
                            If feedbackResult.objStatusCode < 0 Then
                                MessageBox.Show(feedbackResult.objStatusCode & " " & feedbackResult.objStatusDesc, _
                                                "Error Loading Project", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        Else
                            copyProject(projectNode, Nothing)
                        End If
                        ' The memory tree is rebuilt after either route so the loaded project
                        ' appears, and then listeners are asked to select it by name.
                        BuildTreeView(New TreeNode, Resource.RemoteMemory)
                        RaiseEvent PlSelectProjectRequest(selectedProject)
                    End If

                Case AppAction.FileUnloadProject
                    Dim unloadMessage As String = "This will remove the project from memory and all files associated with it." & vbCrLf & vbCrLf
                    unloadMessage += "Are you sure you want to remove the project?"
                    Select Case MessageBox.Show(unloadMessage, "Remove Project?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                        Case DialogResult.Yes : ' Continue
                        ' Answering No leaves the Try block, skipping the unload, the rebuild and
                        ' the event.
                        Case DialogResult.No : Exit Try
                    End Select
                    FeedbackMsg = "Remove from memory Project: " & memoryText & vbCrLf
                    feedbackResult = GPLcomm.UnloadProject(memoryText)
                    If feedbackResult.objStatusCode < 0 Then
                        MessageBox.Show(feedbackResult.objStatusCode & " " & feedbackResult.objStatusDesc, _
                                        "Error Unloading Project", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    BuildTreeView(New TreeNode, Resource.RemoteMemory)
                    RaiseEvent plProjectUnloaded(memoryText)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Command Execution Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ' Runs after success, after a declined unload and after a caught error; a selection in the
        ' project tree takes precedence over the memory tree's.
        If Not tvProjects.SelectedNode Is Nothing Then
            setConditionals(tvProjects.SelectedNode, True)
        Else
            setConditionals(tvMemory.SelectedNode, False)
        End If

    End Sub

    ''' <summary>
    ''' Deletes a project folder and its files after confirmation, using the store given by sNode's
    ''' tag, and returns True only when the removal ran; it returns False when the user declines or
    ''' GetFileDirectory returns Nothing.
    ''' </summary>
    Public Function RemoveProject(ByVal sNode As TreeNode) As Boolean

        Dim RemovePath As String
        Dim pResource As Resource
        Dim RefreshTree As Boolean = False

        pResource = sNode.Tag

        Dim projName As String = sNode.Text

        Select Case pResource

            ' The node's own text names the folder, e.g. a PFileLocal node Demo gives
            ' PCProjectPath & "Demo\".
            Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                RemovePath = ProjectModuleMain.FldProjectPath & projName & "/"

            Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                RemovePath = ProjectModuleMain.PCProjectPath & projName & "\"

            Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                RemovePath = ProjectModuleMain.MemProjectPath & projName & "/"

        End Select

        Dim rpMessage As String = "This will remove the project folder and all files contained within it." & vbCrLf & vbCrLf
        rpMessage += "Are you sure you want to remove the project?"
        Select Case MessageBox.Show(rpMessage, "Remove Project?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            Case DialogResult.Yes : ' Continue
            Case DialogResult.No : GoTo EndRemove
        End Select


        ' Nothing entries in the returned list are skipped rather than ending the loop, unlike in
        ' the copy routines.
        Dim compList As String() = GetFileDirectory(pResource, RemovePath)

        If Not compList Is Nothing Then

            Dim comp As String
            For Each comp In compList
                If Not comp Is Nothing Then
                    ' Each file is deleted first, and then a close request for the same path is
                    ' raised so listeners learn of the removed path.
                    ProjectModuleMain.RemoveFile(pResource, RemovePath + comp)
                    Dim fileError As Boolean = False
                    Dim remoteType As Resource
                    ' Project tags map to their component file types and PClocal passes through;
                    ' every other tag, including RemoteFlash, RemoteMemory and all component tags,
                    ' becomes -1.
                    Select Case pResource
                        Case Resource.PFileLocal
                            remoteType = Resource.CFileLocal
                        Case Resource.PFileMemory
                            remoteType = Resource.CFileMemory
                        Case Resource.PClocal
                            remoteType = Resource.PClocal
                        Case Resource.PFileFlash
                            remoteType = Resource.CFileFlash
                        Case Else
                            remoteType = -1
                    End Select
                    RaiseEvent PlFileCloseRequest(RemovePath + comp, remoteType, False, fileError)
                End If
            Next

            ' The folder is removed only after its files; an empty but non-Nothing list still
            ' reaches here and returns True.
            RemoveFolder(pResource, RemovePath)
            Return (True)
        End If
EndRemove:
        Return (False)
    End Function

#End Region

End Class
