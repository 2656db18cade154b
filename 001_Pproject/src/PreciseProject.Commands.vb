' Manages two project trees on this user control: tvProjects holds PC and flash locations with
' their projects, and tvMemory lists memory projects at its root. Mouse-down selects the node
' under the pointer, raises PlNodeSelected and sets ImportType. Click clears the other tree's
' selection and calls SetConditionals to enable toolbar and menu items. Double-click and menu
' clicks go through ExecuteAppAction. NewProject and ImportProject write project folders, and
' Editfile reads a file and hands it on through PlFileEditRequest. isCopyActive and isConnected
' are shared flags that block or limit these actions.
Imports TcpGplEdit
Imports System.IO


Partial Public Class PreciseProject
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Shows the new-project dialog and, on OK, creates the project on the chosen location. The
    ''' steps are: create the folder, write the project file, add a tree node, then optionally add
    ''' Main.gpl and GModule.gpo from the componentItems templates. Each location branch below sets
    ''' CDrive, BuildNode and ProjectPath, and every later step uses them.
    ''' </summary>
    Public Sub NewProject()
        'this is a wrapper function for toolbar and menu copy functions
        'the copy functions may call NewProject first to create target location
        '   on list box.

        Dim dlgNewProject As New dlgAddProject
        Dim ProjectRoot As Resource
        Dim ProjectPath As String
        Dim BuildNode As TreeNode
        Dim NewProjectNode As TreeNode
        Dim NewProjectDef As ProjectDef
        Dim CDrive As Resource
        Dim ProjectNameString As String = ""

        'see if dialog wants to check current connect
        dlgNewProject.IsOnLine = isConnected 'set initial check state
        ' Paired with the EndUpdate calls at the end of the method, which run whether or not the
        ' dialog returns OK.
        tvProjects.BeginUpdate()
        If dlgNewProject.ShowDialog() = DialogResult.OK Then
            Dim NewProjectName As String = dlgNewProject.GetFileName
            Dim NewProjectAtRoot As Boolean = False

            'get the type of list base to create the project in
            ProjectNameString = ""
            ' Memory projects go at the root of tvMemory, so BuildNode stays Nothing and
            ' NewProjectAtRoot is set. For example, the name "Demo" gives MemProjectPath &
            ' "Demo/".
            If (dlgNewProject.IsMemory) Then
                CDrive = Resource.PFileMemory
                ' For flash and PC, the node that SelectFileNode selects is read back as BuildNode
                ' and becomes the parent of the new project node.
                SelectFileNode(tvMemory, Resource.RemoteMemory, "", "")
                BuildNode = Nothing
                NewProjectAtRoot = True
                ProjectPath = MemProjectPath & NewProjectName & "/"
            ElseIf (dlgNewProject.IsFlash) Then
                CDrive = Resource.PFileFlash
                SelectFileNode(tvProjects, Resource.RemoteFlash, "", "")
                BuildNode = tvProjects.SelectedNode
                ProjectPath = FldProjectPath & NewProjectName & "/"
            ElseIf (dlgNewProject.IsPC) Then
                CDrive = Resource.PFileLocal
                SelectFileNode(tvProjects, Resource.PClocal, "", "")
                BuildNode = tvProjects.SelectedNode
                ' PC paths are joined with a backslash, while flash and memory paths use a forward
                ' slash.
                ProjectPath = PCProjectPath & NewProjectName & "\"
            End If

            'Creat the directory

            AddFolder(CDrive, ProjectPath)

            'Create project file for the folder. Project File is required

            NewProjectDef = New ProjectDef
            ' The encoded ProjectDef is written under the name ProjectName & ProjectExtension, so
            ' every project folder holds a project file with the same name.
            NewProjectDef.ProjectDate = Now
            NewProjectDef.ProjectName = NewProjectName
            ProjectNameString = EncodeProjectStream(NewProjectDef)
            PutFile(CDrive, ProjectPath, ProjectName & ProjectExtension, ProjectNameString)

            'update treeview with new project


            NewProjectNode = New TreeNode
            ' The node's Tag holds the drive kind. SetConditionals, Editfile and the double-click
            ' handlers read this Tag, and they tell a project folder from a file by the lack of a
            ' "." in its Text.
            NewProjectNode.ImageIndex = 1
            NewProjectNode.SelectedImageIndex = 1
            NewProjectNode.Tag = CDrive
            NewProjectNode.Text = NewProjectName

            ' Only one tree keeps a selection at a time, so the other tree's selection is cleared
            ' before the node is added.
            If BuildNode Is Nothing Then
                tvProjects.SelectedNode = Nothing
                tvMemory.Nodes.Add(NewProjectNode)
            Else
                tvMemory.SelectedNode = Nothing
                BuildNode.Nodes.Add(NewProjectNode)
            End If


            ' Memory projects are root nodes, so CheckParent is False. In tvProjects a root node
            ' is a location, so CheckParent is True there and would disable most items for a root
            ' node.
            If NewProjectAtRoot Then
                tvMemory.SelectedNode = NewProjectNode
                tvProjects.SelectedNode = Nothing
                SetConditionals(tvMemory.SelectedNode, False)
            Else
                tvProjects.SelectedNode = NewProjectNode
                tvMemory.SelectedNode = Nothing
                SetConditionals(tvProjects.SelectedNode, True)
            End If


            ' Searches componentItems for the first template whose extension is ".gpl", ignoring
            ' case. hTemp records a real match, because a loop that finishes without Exit For
            ' leaves myItem on the last item.
            If dlgNewProject.IncludeCodeModule Then
                Dim myItem As New Component
                Dim myData As String
                Dim myName As String
                Dim hTemp As Boolean

                Dim temp1 As String = ProjectName
                Dim temp2 = NewProjectNode.Tag

                hTemp = False
                For Each myItem In componentItems
                    If myItem.FileExtension.ToLower = ".gpl" Then
                        hTemp = True
                        Exit For
                    End If
                Next
                If Not myItem Is Nothing And hTemp Then
                    ' The template header gets a creation timestamp and is placed in front of the
                    ' template data to form the new file's content.
                    myItem.FileHeader = "'Created: " & Now & vbCrLf

                    myData = myItem.FileHeader & myItem.FileData
                    myName = "Main.gpl"

                    ' AddComponent must succeed before the file is written and the project node's
                    ' children are rebuilt. temp2 is the node Tag, which is the drive kind.
                    If AddComponent(CInt(temp2), ProjectPath, temp1, NewProjectNode.Text, myName) Then
                        PutFile(CInt(NewProjectNode.Tag), ProjectPath, myName, myData)
                        BuildTreeView(NewProjectNode, CInt(NewProjectNode.Tag))
                    End If
                End If
            End If
            ' Same steps as the code-module block, but it matches ".gpo" templates and writes
            ' GModule.gpo.
            If dlgNewProject.IncludeObjectModule Then
                Dim myItem As New Component
                Dim myData As String
                Dim myName As String
                Dim hTemp As Boolean

                Dim temp1 As String = ProjectName
                Dim temp2 = NewProjectNode.Tag

                hTemp = False
                For Each myItem In componentItems
                    If myItem.FileExtension.ToLower = ".gpo" Then
                        hTemp = True
                        Exit For
                    End If
                Next
                If Not myItem Is Nothing And hTemp Then
                    myItem.FileHeader = "'Created: " & Now & vbCrLf
                    myData = myItem.FileHeader & myItem.FileData
                    myName = "GModule.gpo"
                    If AddComponent(CInt(temp2), ProjectPath, temp1, NewProjectNode.Text, myName) Then
                        PutFile(CInt(NewProjectNode.Tag), ProjectPath, myName, myData)

                        BuildTreeView(NewProjectNode, CInt(NewProjectNode.Tag))
                    End If
                End If
            End If

            ' Expands the new project node so any added module files show under it.
            If Not (NewProjectNode Is Nothing) Then
                NewProjectNode.Expand()
            End If

            'This is an internal call from LINK to change project
            '   when a new memory folder is added
            If CDrive = Resource.PFileMemory Then
                'update toolbar
                RaiseEvent PlSelectProjectRequest(NewProjectNode.Text)
            End If
        End If
        ' Both trees end their update here, on the OK path and the cancel path alike.
        tvProjects.EndUpdate()
        tvMemory.EndUpdate()
    End Sub

    ''' <summary>
    ''' Copies a project folder from the PC into PCProjectPath under the folder's own name. Only the
    ''' folder's top-level files are copied, since GetFiles is not recursive. The folder must exist
    ''' and contain a file named project.gpr, or an error box is shown and nothing is copied.
    ''' </summary>
    Private Sub ImportProject(ByVal PcProjectFolder As String)
        Dim ProjectFiles() As String
        Dim myFound As Boolean
        Dim projectName As String
        Dim filePathSource As String
        Dim filePathDest As String
        Dim fileName As String
        Dim filePath As String
        Dim searchStr As String
        Dim rtn As DialogResult
        Dim errMessage As String

        If Not (Directory.Exists(PcProjectFolder)) Then
            errMessage = "The project you are attempting to copy appears to be corrupt." & vbCrLf
            errMessage &= "It is required that you drag only the top level folder of a GPL project to copy it." & vbCrLf
            errMessage &= "The folder contents must contain the project files."
            MessageBox.Show(errMessage, "Invalid Project Folder", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Try
            'get all file names of projects on pc
            'projects are not really considered projects unless we find *.gpr file
            ProjectFiles = Directory.GetFiles(PcProjectFolder)
            'below is for security to validate that project is at least recognizable
            myFound = False
            For Each filePath In ProjectFiles
                ' The path is lowercased first, so a file named "Project.GPR" also counts as the
                ' project file.
                fileName = GetNameFromPath(filePath.ToLower)
                If fileName = "project.gpr" Then
                    myFound = True
                    Exit For
                End If
            Next

            If Not (myFound) Then
                errMessage = "The project you are attempting to copy appears to be corrupt." & vbCrLf
                errMessage &= "It is required that you drag only the top level folder of a GPL project to copy it." & vbCrLf
                errMessage &= "The folder contents must contain the project files."
                MessageBox.Show(errMessage, "Invalid Project Folder", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            ' For example, "C:\Work\Demo" gives projectName "Demo" and the destination
            ' PCProjectPath & "Demo\".
            projectName = GetNameFromPath(PcProjectFolder)
            'Break apart the project name at the start of the last slash.
            filePathSource = PcProjectFolder & "\"
            filePathDest = PCProjectPath & projectName & "\"
            ' CreateDirectory does not fail when the folder already exists, so importing over an
            ' existing project goes on to the per-file prompts.
            Directory.CreateDirectory(filePathDest)

            ' For each file that already exists: Yes replaces it, No skips it, and Cancel stops
            ' the whole copy. Files copied before Cancel stay in place.
            For Each filePath In ProjectFiles
                fileName = GetNameFromPath(filePath)
                If System.IO.File.Exists(filePathDest & fileName) Then
                    searchStr = filePathDest & fileName & vbCrLf
                    searchStr &= "already exist. "
                    searchStr &= " Overwrite file?"
                    rtn = MessageBox.Show(searchStr, "File Exist!", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    If rtn = DialogResult.Yes Then
                        ' The old file is deleted first because File.Copy without the overwrite
                        ' flag throws when the destination exists.
                        System.IO.File.Delete(filePathDest & fileName)
                        System.IO.File.Copy(filePathSource & fileName, filePathDest & fileName)
                    ElseIf rtn = DialogResult.Cancel Then
                        ' Exit Try leaves the loop, so no more files are copied.
                        Exit Try
                    Else
                    End If
                Else
                    System.IO.File.Copy(filePathSource & fileName, filePathDest & fileName)
                End If
            Next

        Catch Ex As Exception
            ' Any I/O failure ends the import at that file and shows the exception text. Files
            ' copied earlier remain.
            MessageBox.Show(Ex.Message, "File Copy Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Resolves the project from the tvMemory selection: a root node is the project itself, and a
    ''' child node gives its parent's text. The name is then raised through PlSelectProjectRequest.
    ''' If nothing is selected in tvMemory, an error box is shown instead.
    ''' </summary>
    Private Sub SelectProject()
        'Pass this selection to toolbar or menu
        'It will call select project function

        Dim SelectedProject As String
        SelectedProject = ""
        If tvMemory.SelectedNode IsNot Nothing Then
            If tvMemory.SelectedNode.Parent Is Nothing Then
                SelectedProject = tvMemory.SelectedNode.Text
            Else
                SelectedProject = tvMemory.SelectedNode.Parent.Text
            End If
        End If
        If SelectedProject.Length = 0 Then
            MessageBox.Show("No project selected", "Select Project", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If
        RaiseEvent PlSelectProjectRequest(SelectedProject)
    End Sub

    ''' <summary>
    ''' Splits on every period and keeps only the first two pieces. For example, "main.gpl" gives
    ''' "main" and "gpl", while "a.b.txt" gives "a" and "b". With no period, ExtensionOut is left as
    ''' it was.
    ''' </summary>
    Private Sub GetFileInfo(ByVal FileNameIn As String, ByRef FileNameOut As String, ByRef ExtensionOut As String)
        'assumes two values sepparated by period; ex. "file.txt"
        Dim Pieces() As String
        Pieces = FileNameIn.Split("."c)
        FileNameOut = Pieces(0)
        If Pieces.Length > 1 Then
            ExtensionOut = Pieces(1)
        End If
    End Sub

    ''' <summary>
    ''' Reads the selected file and raises PlFileEditRequest with its path, content, drive kind and
    ''' the list of sibling files. The selection in tvProjects wins over tvMemory. The selected node
    ''' must have a parent, whose text is used as the project name.
    ''' </summary>
    Private Sub Editfile()
        Dim CDrive As Resource
        Dim SelectedNode As TreeNode
        If Not tvProjects.SelectedNode Is Nothing Then
            SelectedNode = tvProjects.SelectedNode
        Else
            SelectedNode = tvMemory.SelectedNode
        End If
        ' The Tag picks the branch below, and the branch decides which base path and separator are
        ' used.
        CDrive = CInt(SelectedNode.Tag)

        Select Case CDrive
            Case Resource.PFileLocal, Resource.CFileLocal
                Dim Project As String
                Dim RelativeFilePath As String
                Dim FullFilePath As String
                Dim FileData As String
                Dim ProjectFiles() As String

                Project = SelectedNode.Parent.Text
                ' For example, the project "Demo" and the file "Main.gpl" give PCProjectPath &
                ' "Demo\Main.gpl".
                RelativeFilePath = PCProjectPath & Project & "\" & SelectedNode.Text
                FullFilePath = RelativeFilePath
                FileData = ""
                ProjectFiles = GetChildList(tvProjects.SelectedNode.Parent)
                Try
                    ' If GetFile throws, the edit request is not raised and the error is shown
                    ' instead.
                    GetFile(CDrive, RelativeFilePath, FileData)
                    RaiseEvent PlFileEditRequest(FullFilePath, FileData, CDrive, False, ProjectFiles)
                Catch Ex As Exception
                    System.Windows.Forms.MessageBox.Show(Ex.Message, "Error reading file", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            Case Resource.PFileFlash, Resource.CFileFlash
                Dim Project As String
                Dim RelativeFilePath As String
                Dim FullFilePath As String
                Dim FileData As String
                Dim ProjectFiles() As String

                Project = SelectedNode.Parent.Text
                ' Flash paths use a forward slash under FldProjectPath.
                RelativeFilePath = FldProjectPath & Project & "/" & SelectedNode.Text
                FullFilePath = RelativeFilePath
                FileData = ""
                ProjectFiles = GetChildList(tvProjects.SelectedNode.Parent)
                Try
                    GetFile(CDrive, RelativeFilePath, FileData)
                    RaiseEvent PlFileEditRequest(FullFilePath, FileData, CDrive, False, ProjectFiles)
                Catch Ex As Exception
                    System.Windows.Forms.MessageBox.Show(Ex.Message, "Error reading file", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            Case Resource.PFileMemory, Resource.CFileMemory
                Dim Project As String
                Dim RelativeFilePath As String
                Dim FullFilePath As String
                Dim FileData As String
                Dim ProjectFiles() As String

                Project = SelectedNode.Parent.Text
                RelativeFilePath = MemProjectPath & Project & "/" & SelectedNode.Text
                FullFilePath = RelativeFilePath
                FileData = ""

                ' Memory files take their sibling list from tvMemory, while the two branches above
                ' read it from tvProjects.
                ProjectFiles = GetChildList(tvMemory.SelectedNode.Parent)
                Try
                    GetFile(CDrive, RelativeFilePath, FileData)
                    RaiseEvent PlFileEditRequest(FullFilePath, FileData, CDrive, False, ProjectFiles)
                Catch Ex As Exception
                    System.Windows.Forms.MessageBox.Show(Ex.Message, "Error reading memory", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Selects the node under the pointer on mouse-down, so the Click and DoubleClick handlers that
    ''' follow see that node. Clicking empty space leaves no selection.
    ''' </summary>
    Private Sub tvProjects_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvProjects.MouseDown
        'add manual selection code since mouse down happens before before click...

        tvProjects.SelectedNode = tvProjects.GetNodeAt(e.X, e.Y)

        'If doing a copy action, we need to know the selected item location
        RaiseEvent PlNodeSelected(tvProjects.SelectedNode)

        ' Marks the PC tree as the source for a later import or copy.
        ImportType = Resource.PClocal
    End Sub

    ''' <summary>
    ''' Opens a file for editing only when no copy is running, the node is not a root, its text
    ''' contains a "." and its Tag is one of the six file kinds.
    ''' </summary>
    Private Sub tvProjects_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvProjects.DoubleClick
        Dim myTag As Object

        'Edit file will get a copy of the item and display for editting
        'any changes can be save based on original location

        If isCopyActive Then Exit Sub 'no editing file if busy copying
        If tvProjects.SelectedNode Is Nothing Then Exit Sub
        If InStr(tvProjects.SelectedNode.Text, ".") = 0 Then Exit Sub
        If tvProjects.SelectedNode.Parent Is Nothing Then Exit Sub

        myTag = tvProjects.SelectedNode.Tag
        ' myTag is an Object, so it is compared late-bound against each Resource value.
        If myTag = Resource.PFileFlash OrElse _
            myTag = Resource.PFileLocal OrElse _
            myTag = Resource.PFileMemory OrElse _
            myTag = Resource.CFileFlash OrElse _
            myTag = Resource.CFileLocal OrElse _
            myTag = Resource.CFileMemory _
            Then
            ExecuteAppAction(AppAction.FileEdit)
        Else
            MessageBox.Show("This node cannot be edited directly.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Enables toolbar buttons from the node's kind and then mirrors them onto the menu. The cases
    ''' are: no node disables almost everything; a root node with CheckParent set does the same;
    ''' otherwise the Tag and the presence of a "." in the text decide. Being disconnected then
    ''' turns off Load and Select Project whatever the branch chose.
    ''' </summary>
    Private Sub setConditionals(ByVal cNode As TreeNode, ByVal CheckParent As Boolean)
#Region "Disable Toolbar"
        'This function is called to set your conditonals
        'there should not be anything within the buttons if you disable
        'them on every call to this function just to be safe...

        If cNode Is Nothing Then
            tbEdit.Enabled = False
            tbNewItem.Enabled = False
            tbRemoveItem.Enabled = False
            tbLoad.Enabled = False
            tbCompile.Enabled = False
            tbProperties.Enabled = False
            tbSaveMemory.Enabled = False
            tbRefresh.Enabled = True
            FileSelectProject.Enabled = False

        ElseIf CheckParent And cNode.Parent Is Nothing Then

            tbEdit.Enabled = False
            tbNewItem.Enabled = False
            tbRemoveItem.Enabled = False
            tbLoad.Enabled = False
            tbCompile.Enabled = False
            tbProperties.Enabled = False
            tbSaveMemory.Enabled = False
            tbRefresh.Enabled = True
            FileSelectProject.Enabled = False

        Else
            Select Case cNode.Tag
                ' Location nodes allow new item and remove. This branch does not assign tbCompile,
                ' tbSaveMemory or FileSelectProject, so those keep their previous state.
                Case Resource.PClocal, Resource.RemoteFlash, _
                    Resource.RemoteMemory

                    tbEdit.Enabled = False
                    tbNewItem.Enabled = True
                    tbRemoveItem.Enabled = True
                    tbLoad.Enabled = False
                    tbRefresh.Enabled = False
                    tbProperties.Enabled = False
                    tbRefresh.Enabled = True

                Case Resource.PFileFlash, Resource.PFileLocal, _
                Resource.PFileMemory, Resource.CFileFlash, _
                Resource.CFileLocal, Resource.CFileMemory

                    ' A node without a "." is treated as a project folder, and one with a "." as a
                    ' file.
                    If InStr(cNode.Text, ".") = 0 Then
                        'is project folder
                        tbEdit.Enabled = False
                        tbNewItem.Enabled = True
                        tbRemoveItem.Enabled = True
                        tbRefresh.Enabled = True
                        tbProperties.Enabled = True
                        ' Only memory projects can be selected as the current project, and only
                        ' they can be compiled or saved to memory. Load is offered for flash and
                        ' PC projects.
                        If cNode.Tag = Resource.PFileMemory Then
                            FileSelectProject.Enabled = True
                        Else
                            FileSelectProject.Enabled = False
                        End If

                        'not sure if we need to be seelcted to procedd
                        'this is not vital function so can be on remote ops
                        If cNode.Tag = Resource.PFileFlash Or _
                            cNode.Tag = Resource.PFileLocal Then

                            tbLoad.Enabled = True
                        Else
                            tbLoad.Enabled = False
                        End If

                        If cNode.Tag = Resource.PFileMemory Then
                            tbCompile.Enabled = True
                            tbSaveMemory.Enabled = True
                        Else
                            tbCompile.Enabled = False
                            tbSaveMemory.Enabled = False
                        End If

                    Else
                        'is component
                        tbEdit.Enabled = True
                        tbNewItem.Enabled = False
                        tbRemoveItem.Enabled = True
                        tbRefresh.Enabled = True
                        tbLoad.Enabled = False
                        tbCompile.Enabled = False
                        tbProperties.Enabled = False
                        tbSaveMemory.Enabled = False
                    End If

                Case Else
                    tbEdit.Enabled = False
                    tbNewItem.Enabled = False
                    tbRemoveItem.Enabled = False
                    tbRefresh.Enabled = True
                    tbLoad.Enabled = False
                    tbCompile.Enabled = False
                    tbProperties.Enabled = False
                    tbSaveMemory.Enabled = False
            End Select
            ' This check runs after the Select Case, so being offline always overrides what that
            ' case enabled.
            If isConnected = False Then
                tbLoad.Enabled = False
                FileSelectProject.Enabled = False
            End If
        End If


        'we are either not connected or the options dont allow certain buttons
        'a new project folder op can always be performed
        tbNewProject.Enabled = True


#End Region

#Region "Disable Menu"
        ' The menu copies the toolbar state, so the toolbar section above must run first.
        FileEdit.Enabled = tbEdit.Enabled
        FileNewProject.Enabled = tbNewProject.Enabled
        FileNewItem.Enabled = tbNewItem.Enabled
        FileRemove.Enabled = tbRemoveItem.Enabled
        FileRefresh.Enabled = tbRefresh.Enabled
        FileLoad.Enabled = tbLoad.Enabled
        FileCompile.Enabled = tbCompile.Enabled
        FileProperties.Enabled = tbProperties.Enabled


        ' Copy Project follows New Item, so it is available wherever new items can be added.
        FileCopyProject.Enabled = FileNewItem.Enabled

        'check for an active editor or pclocal before disabling items
        If tvProjects.SelectedNode IsNot Nothing Then 'local
            FileImport.Enabled = True
            If tvProjects.SelectedNode.Parent IsNot Nothing Then
                FileExport.Enabled = True
            Else
                FileExport.Enabled = False
            End If
        ElseIf tvMemory.SelectedNode IsNot Nothing Then
            FileImport.Enabled = True
            FileExport.Enabled = True
        Else
            If isConnected Then
                FileImport.Enabled = True
                FileExport.Enabled = True
            Else
                FileImport.Enabled = False
                FileExport.Enabled = False

            End If

        End If

#End Region
    End Sub


    ''' <summary>
    ''' Each menu handler below only forwards its action to ExecuteAppAction.
    ''' </summary>
    Private Sub FileEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileEdit.Click
        ExecuteAppAction(AppAction.FileEdit)
    End Sub

    Private Sub FileNewProject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileNewProject.Click
        ExecuteAppAction(AppAction.FileNewProject)
    End Sub

    Private Sub FileNewItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileNewItem.Click
        ExecuteAppAction(AppAction.FileNewItem)
    End Sub

    Private Sub FileRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileRemove.Click
        ExecuteAppAction(AppAction.FileRemove)
    End Sub


    Private Sub FileRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileRefresh.Click
        ExecuteAppAction(AppAction.FileRefresh)
    End Sub

    Private Sub FileLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileLoad.Click
        ExecuteAppAction(AppAction.FileLoadProject)
    End Sub

    Private Sub FileUnload_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteAppAction(AppAction.FileUnloadProject)
    End Sub


    Private Sub FileCompile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileCompile.Click
        ExecuteAppAction(AppAction.FileCompile)
    End Sub

    Private Sub FileProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileProperties.Click
        ExecuteAppAction(AppAction.FileProperties)
    End Sub


    ''' <summary>
    ''' Clicking tvProjects hands the selection over to this tree and recomputes the enabled items,
    ''' with root nodes treated as locations.
    ''' </summary>
    Private Sub tvProjects_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvProjects.Click
        If isCopyActive Then Exit Sub
        tvMemory.SelectedNode = Nothing
        SetConditionals(tvProjects.SelectedNode, True)
    End Sub

    ''' <summary>
    ''' Docks the StandBy label over the given tree so it cannot be clicked while data is awaited,
    ''' and shows a wait cursor. Passing False removes the label and restores the default cursor.
    ''' </summary>
    Private Sub PleaseStandBy(ByVal Active As Boolean, ByRef TV As TreeView)

        'We cannot let the user select something new from a list if we are expecitng some return data,
        'so a stand-by label is placed over the list they are waiting on.

        If Active Then
            With StandBy '(see form design)
                .BorderStyle = BorderStyle.None
                .Dock = DockStyle.Fill
                .Text = "Please Stand By ..."
                .TextAlign = ContentAlignment.MiddleCenter
                ' A new Font based on the tree's font is built on every activation.
                .Font = New Font(TV.Font, FontStyle.Regular)
            End With
            TV.Controls.Add(StandBy)
            StandBy.BringToFront()

            StandBy.Cursor = Cursors.WaitCursor
            Cursor.Current = Cursors.WaitCursor
            ' Pumping messages here lets the label and the tree repaint before the caller starts a
            ' blocking call.
            Application.DoEvents() 'try to kick the label and treeview refreshes
            Application.DoEvents() 'try to kick the label and treeview refreshes
        Else
            StandBy.Cursor = Cursors.Default
            TV.Controls.Remove(StandBy)
            Cursor.Current = Cursors.Default
        End If

    End Sub


    ''' <summary>
    ''' Shows free memory as the filled part of the bar. The bar maximum is free plus used. For
    ''' example, 30 free and 70 used give a maximum of 100 and a value of 30. When disconnected, the
    ''' bar is disabled, reset to 0 and the label is cleared.
    ''' </summary>
    Private Sub UpdateMemoryStatus()
        Dim Free As Integer
        Dim MemoryStat As TcpGplEdit.Communications.MemoryStatusObj
        pbGplMemory.Enabled = isConnected
        If isConnected Then
            MemoryStat = New Communications.MemoryStatusObj
            MemoryStat = GPLcomm.GetMemoryStatus
            Free = CInt(MemoryStat.objTotalFree)
            pbGplMemory.Maximum = CInt(MemoryStat.objTotalFree + MemoryStat.objTotalUsed)
            pbGplMemory.Value = Free
            lblMemory.Text = "Free Memory: " & MemoryStat.objTotalFree.ToString & "Mb"
        Else
            pbGplMemory.Value = 0
            lblMemory.Text = ""

        End If
    End Sub

    ''' <summary>
    ''' Children are rebuilt through BuildTreeView on every expand, so the tree reflects current
    ''' content. Expanding is cancelled while a copy is running.
    ''' </summary>
    Private Sub tvMemory_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvMemory.BeforeExpand
        If isCopyActive Then
            e.Cancel = True
            Exit Sub
        End If
        BuildTreeView(e.Node, CInt(e.Node.Tag))
    End Sub

    Private Sub tvMemory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvMemory.Click
        'need to wait untill after selections change before perforing action
        'One options, grab text from nodes? Setup events and see what tag is selected.
        'set global vars to the node selected? Need to know which tree control the select
        'node was from and which node.

        'to disable selection, need to preprocess in node selection the selection of the
        'form...

        If isCopyActive Then Exit Sub
        tvProjects.SelectedNode = Nothing
        ' Memory nodes are checked with CheckParent False, because root nodes in this tree are
        ' projects rather than locations.
        SetConditionals(tvMemory.SelectedNode, False)
    End Sub

    ''' <summary>
    ''' Double-clicking a root memory node selects that project. Double-clicking a child file with a
    ''' "." in its name and one of the six file Tags opens it for editing. A child without a "." is
    ''' ignored.
    ''' </summary>
    Private Sub tvMemory_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvMemory.DoubleClick
        Dim myTag As Object
        If isCopyActive Then Exit Sub
        If tvMemory.SelectedNode Is Nothing Then Exit Sub
        If tvMemory.SelectedNode.Parent Is Nothing Then
            ExecuteAppAction(AppAction.FileSelectProject)
            Exit Sub
        End If

        'allow to egde files only for files.
        If InStr(tvMemory.SelectedNode.Text, ".") = 0 Then Exit Sub

        myTag = tvMemory.SelectedNode.Tag
        If myTag = Resource.PFileFlash OrElse _
            myTag = Resource.PFileLocal OrElse _
            myTag = Resource.PFileMemory OrElse _
            myTag = Resource.CFileFlash OrElse _
            myTag = Resource.CFileLocal OrElse _
            myTag = Resource.CFileMemory _
        Then 'allow these options
            ExecuteAppAction(AppAction.FileEdit)
        Else
            MessageBox.Show("This node cannot be edited directly.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Like tvProjects_MouseDown, but marks memory as the import source.
    ''' </summary>
    Private Sub tvMemory_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvMemory.MouseDown
        tvMemory.SelectedNode = tvMemory.GetNodeAt(e.X, e.Y)

        'If doing a copy action, we need to know the selected item location
        RaiseEvent PlNodeSelected(tvMemory.SelectedNode)

        'just in case the selection is changed so... there sould be some
        'error checking from the next call
        ImportType = Resource.PFileMemory
    End Sub

    ''' <summary>
    ''' Returns the text of each root node in tvMemory, growing the array by one per node. Callers
    ''' get Nothing when the control is disconnected or when tvMemory has no root nodes.
    ''' </summary>
    Private Function getLoadedProjects() As String()
        Dim LoadedProjects() As String
        If isConnected Then
            Dim Count As Integer
            Count = 0
            For Each Node As TreeNode In tvMemory.Nodes
                ReDim Preserve LoadedProjects(Count)
                LoadedProjects(Count) = Node.Text
                Count += 1
            Next
            Return LoadedProjects
        Else
            Return LoadedProjects
        End If
    End Function

    ''' <summary>
    ''' Splits FullName into a project and a file, clears both trees' selections, and then selects
    ''' the matching node in the tree that Origin names. An Origin other than the three component
    ''' kinds leaves nothing selected.
    ''' </summary>
    Private Sub SelectNode(ByVal FullName As String, ByVal Origin As Integer)
        'Optional: Limit selection based on project file types. If other file, select project
        '   and open edit view at the same time.

        Dim C As Resource
        ' The Integer origin is assigned directly to the Resource enum.
        C = Origin
        Dim project As String
        Dim file As String

        ' GetProjectFile is always called with PClocal here, whatever the origin.
        GetProjectFile(FullName, Resource.PClocal, project, file)

        tvProjects.SelectedNode = Nothing
        tvMemory.SelectedNode = Nothing

        Select Case C
            Case Resource.CFileFlash
                SelectFileNode(tvProjects, Resource.RemoteFlash, project, file)
                ' CheckParent is False in each case, so the located node is judged by its Tag even
                ' if it turns out to be a root.
                SetConditionals(tvProjects.SelectedNode, False)

            Case Resource.CFileLocal
                SelectFileNode(tvProjects, Resource.PClocal, project, file)
                SetConditionals(tvProjects.SelectedNode, False)

            Case Resource.CFileMemory
                SelectFileNode(tvMemory, Resource.RemoteMemory, project, file)
                SetConditionals(tvMemory.SelectedNode, False)

        End Select

    End Sub

End Class
