Imports System.IO

Public Class fileManager

    ''' <summary>
    ''' fData holds what PlGetFile returned and stays empty if the download failed.
    ''' </summary>
    Public Event PlFileEditRequest(ByVal fPath As String, ByVal fData As String, ByVal ftype As Integer, ByVal isReadOnly As Boolean, ByVal ProjectList() As String)
    ''' <summary>
    ''' ExecuteAppAction raises this once PlRemoveFile reports that the delete took place.
    ''' </summary>
    Public Event PlFileRemoved(ByVal fPath)

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Public Methods"
    'Method: PlActivate -> This method "Activates" the control for use
    Public Sub PlActivate(ByVal IpAddress As String, ByVal UserName As String, ByVal Password As String, ByVal Connected As Boolean, ByVal Gplftp As EnterpriseDT.Net.Ftp.FTPClient)
        LastIpAddress = IpAddress
        LastUserName = UserName
        LastPassword = Password
        IsConnected = Connected
        ftp = Gplftp
        ' initcontrol chooses between connect and disconnect by IsConnected, so IsConnected has to
        ' be set before this call.
        Call initcontrol()
    End Sub

    'Method: PlConnection -> This method will establish connection to the
    '       remote GPL server using the IP address, username and password
    'Params: mode = connect (true) or disconnect (false)
    '        ipAddress = the IP address of the remote server - 192.168.0.101
    '        userName = username for logging onto the remote server - may be empty
    '        userPassword = password (provide empty string if user has no password)
    Public Sub PlConnection(ByVal Mode As Boolean, ByVal IpAddress As String, ByVal UserName As String, ByVal UserPassword As String)
        Try
            If Mode = True Then
                LastIpAddress = IpAddress
                LastUserName = UserName
                LastPassword = UserPassword
                ' Clears the tree first so a reconnect does not add the top-level entries a second
                ' time.
                Call Me.tvFTP.Nodes.Clear()
                Call getGPLDirectory("", Nothing)
                IsConnected = True
            Else
                IsConnected = False
            End If
        Catch
            IsConnected = False
        End Try
        ' Runs in both modes; when not connected it clears the tree and disables it and the
        ' toolbar buttons.
        Call setConditionals()
    End Sub

    'Method: PlDeactivate -> This method deactivates the plugins
    Public Sub PlDeactivate()
        Call Me.tvFTP.Nodes.Clear()
        IsConnected = False
        ' IsConnected is False here, so initcontrol takes the disconnect path and leaves the
        ' control disabled.
        Call initcontrol()
    End Sub

    'Method: PlGetFile -> This method will attempt to retrieve a file from
    '       the user defined GPL controller
    'Params: filePath = the full path and filename of the file to retrieve
    '        fileData = referrence to variable where the file data will be stored
    Public Sub PlGetFile(ByVal FilePath As String, ByRef FileData As String)
' CheckForTimeout jumps back here after reconnecting. connect opens a new session, so every pass
' has to log in and set the modes again.
RETRY:
        Try
            ' Tree paths come from FullPath, which joins node texts with "\"; RootBase goes in
            ' front of that path.
            Dim rPath As String = RootBase & FilePath
            ftp.Login(LastUserName, LastPassword)
            ftp.ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.ACTIVE
            ftp.TransferType = EnterpriseDT.Net.Ftp.FTPTransferType.BINARY
            ' Downloads into gpl.tmp in the working directory, replacing it, and then reads it
            ' back as text.
            ftp.Get("gpl.tmp", rPath)
            Dim FileReader As StreamReader = File.OpenText("gpl.tmp")
            FileData = FileReader.ReadToEnd
            FileReader.Close()
        Catch ex As Exception
            Dim eRetry As Boolean = False
            ' Inside a Catch block Err() describes the exception just caught.
            Me.CheckForTimeout(Err(), eRetry)
            If eRetry = True Then
                GoTo RETRY
            Else
                MessageBox.Show(ex.Message, "Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    'Method: PlPutFile -> This method will attempt to upload a file to the
    '       user specified GPL controller
    'Params: filePath = the full path and file name where the file will be installed
    '            linux format - /path/to/file.ext
    '        fileData = the entire file to a string variable
    Public Sub PlPutFile(ByVal FilePath As String, ByVal FileData As String)
RETRY:
        Try
            Dim rPath As String = RootBase & FilePath
            ftp.Login(LastUserName, LastPassword)
            ftp.ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.ACTIVE
            ftp.TransferType = EnterpriseDT.Net.Ftp.FTPTransferType.BINARY
            ' WriteLine adds a line break, so the uploaded file is FileData followed by CR LF.
            Dim fileWriter As StreamWriter = File.CreateText("gpl.tmp")
            fileWriter.WriteLine(FileData)
            fileWriter.Close()
            ftp.Put("gpl.tmp", rPath)
        Catch ex As Exception
            Dim eRetry As Boolean = False
            Me.CheckForTimeout(Err(), eRetry)
            If eRetry = True Then
                GoTo RETRY
            Else
                MessageBox.Show(ex.Message, "Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Try
    End Sub

    'Method: PlRemoveFile -> This method will attempt to remove a file
    '        from the user specified GPL Controller
    'Params: filePath = the full path and filename of the file to remove
    '          in linux format - /path/to/project.dir/projectfile.ext
    Public Function PlRemoveFile(ByVal FilePath As String) As Boolean
RETRY:
        Try
            ftp.Login(LastUserName, LastPassword)
            ftp.ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.ACTIVE
            Dim rPath As String = RootBase & FilePath
            ' The prompt sits inside the Try after the login, so a retry after a reconnect asks
            ' the user again.
            Dim Msg As String = "This will remove the file from the controller" & vbCrLf
            Msg &= "permanetly and cannot be undone." & vbCrLf
            Msg &= "Are you sure you want to remove the file:" & vbCrLf
            Msg &= rPath & "?"
            Dim r As DialogResult
            r = MessageBox.Show(Msg, "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If r = DialogResult.Yes Then
                ftp.Delete(rPath)
                Return True
            End If
        Catch ex As EnterpriseDT.Net.Ftp.FTPException
            ' A reply code of 257 is taken as a completed delete and shows no message.
            If ex.ReplyCode = 257 Then
                'we have successfully deleted the file
                Return True
            Else
                Dim eRetry As Boolean = False
                Me.CheckForTimeout(Err(), eRetry)
                If eRetry = True Then
                    GoTo RETRY
                Else
                    MessageBox.Show(ex.Message, "Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End If
        End Try
    End Function
#End Region

#Region "Public Properties"
    'Property: IsConnectedToGPL returns GPL server connection status
    'Mode: Read-Only
    Public ReadOnly Property IsConnectedToGPL() As Boolean
        Get
            Return IsConnected
        End Get
    End Property
#End Region

#Region "Private Methods"
    'Method: initcontrol -> This method initializes the control to the user
    'Params: none
    Private Sub initcontrol()
        If IsConnected = True Then
            Call PlConnection(True, LastIpAddress, LastUserName, LastPassword)
        Else
            Call PlConnection(False, "", "", "")
        End If
        Call setConditionals()
    End Sub

    'Method: setConditionals -> This method sets conditional elements
    Private Sub setConditionals()
        If IsConnected = True Then
            Me.tbPreview.Enabled = True
            Me.tbEdit.Enabled = True
            Me.tvFTP.Enabled = True
        Else
            Me.tbPreview.Enabled = False
            Me.tbEdit.Enabled = False
            Me.tvFTP.Nodes.Clear()
            Me.tvFTP.Enabled = False
        End If
    End Sub

    'Method: connect -> This method is used to connect to the GP Controller
    '                   once a connection is established, the boolean variable
    '                   IsConnected is set to true
    Private Sub connect(ByVal host As String)
        Try
            Call displayMessage("Connecting, Please stand by ...", True)
            ' Closes any earlier session first so the host can be set and a new connection opened.
            ftp.QuitImmediately()
            ftp.RemoteHost = host
            Call ftp.Connect()
            Call displayMessage("Connection complete", False)
            IsConnected = True
        Catch ex As Exception
            Call displayMessage(ex.Message, False)
            ' A failed connect disables the control and clears the tree.
            Call PlDeactivate()
        End Try
    End Sub
#End Region

#Region "File and Directory Methods"
    'Method: getGPLDirectory -> This method emulates the DIR command on the GP Controller
    '       and loads the directories and files found under root into the tree view
    'Params: root -> the path to list, passed as string by value
    '        tNode -> the parent tree node, Nothing for the top level
    Private Sub getGPLDirectory(ByVal root As String, ByVal tNode As System.Windows.Forms.TreeNode)
        Dim li As pDirEntry
        Dim dirList As New ArrayList

        Try
            ' Gives the listing path a trailing "\", e.g. "Scripts" becomes "Scripts\". An empty
            ' root lists ".", the top level.
            If root.Length <> 0 Then
                If root.Substring(root.Length - 1, 1) <> "\" Then
                    root = root & "\"
                End If
            Else
                root = "."
            End If
RETRY:
            Try
                ' Only login failures are offered a reconnect; errors from the listing itself go
                ' to the outer Catch and only show a message.
                Call ftp.Login(LastUserName, LastPassword)
            Catch e As Exception
                Dim eRetry As Boolean = False
                Me.CheckForTimeout(Err(), eRetry)
                If eRetry = True Then
                    GoTo RETRY
                Else
                    MessageBox.Show(e.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            End Try
            ftp.ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.ACTIVE
            ' Listings use ASCII, while every file transfer sets BINARY.
            ftp.TransferType = EnterpriseDT.Net.Ftp.FTPTransferType.ASCII
            Dim dirClass As New PSystemIO
            dirList = dirClass.GetDirectories(root)
            If IsDebugOn = True And dirList.Count > 0 Then
                For Each li In dirList
                    Call displayMessage(li.EntryName & li.EntryType, False)
                Next
                Call displayMessage("---", False)
            End If
        Catch ex As Exception
            Call displayMessage(ex.Message & Err().Number, False)
            MessageBox.Show(ex.Message, "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        'first sort out the dirs nodes
        Call Me.RemoveChildOfNode(tNode)
        ' An empty listing leaves the expanded folder with no children.
        If dirList.Count = 0 Then Exit Sub
        ' Two passes over the same list, folders first and files second, so folders sit above
        ' files within each level.
        For Each li In dirList
            Dim dirNode As New System.Windows.Forms.TreeNode
            Select Case li.EntryType
                Case "rofile", "rwfile"
                    'dont add, files need to be handeled separatly
                Case "dir"
                    dirNode.ImageIndex = 0
                    dirNode.SelectedImageIndex = 0
                    dirNode.Tag = li.EntryType
                    dirNode.Text = li.EntryName
                    If tNode Is Nothing Then
                        Me.tvFTP.Nodes.Add(dirNode)
                        If dirNode.Tag = "dir" Then
                            ' The "dummy" child only makes the folder show an expand box;
                            ' tvFTP_BeforeExpand lists the folder, and RemoveChildOfNode drops the
                            ' dummy before the real entries go in.
                            dirNode.Nodes.Add("dummy")
                        End If
                    Else
                        Call tNode.Nodes.Add(dirNode)
                        If dirNode.Tag = "dir" Then
                            dirNode.Nodes.Add("dummy")
                        End If
                    End If
            End Select
        Next
        'Finally get all the files
        For Each li In dirList
            Dim fileNode As New System.Windows.Forms.TreeNode
            Select Case li.EntryType
                Case "rwfile", "rofile"
                    fileNode.ImageIndex = Me.GetImageIndex(li.EntryName)
                    fileNode.SelectedImageIndex = Me.GetImageIndex(li.EntryName)
                    fileNode.Tag = li.EntryType
                    fileNode.Text = li.EntryName
                Case "dir"
                    'directory has already been added so get the next entry
                    Continue For
                Case Else
                    Continue For
            End Select
            If tNode Is Nothing Then
                Me.tvFTP.Nodes.Add(fileNode)
                If fileNode.Tag = "dir" Then
                    fileNode.Nodes.Add("dummy")
                End If
            Else
                Call tNode.Nodes.Add(fileNode)
                If fileNode.Tag = "dir" Then
                    fileNode.Nodes.Add("dummy")
                End If
            End If
        Next
    End Sub

    'Method: GetImageIndex -> This method returns the image index from the image list
    'Params: Pass in the FileName, the routine will select the image based on file type
    'Returns: Integer - index of correct image referrenced in image list
    Private Function GetImageIndex(ByVal FileName As String) As Integer
        ' Only the text after the last dot counts, in any case: "Main.GPL" gives 3, "a.tar.gz"
        ' gives 1, and a name with no dot gives 1. The values index ilTreeView, where folders use
        ' 0.
        Dim FExt() As String = FileName.Split("."c)
        If FExt.Length > 1 Then
            Select Case FExt(FExt.Length - 1).ToLower
                Case "gif", "jpg", "jpeg", "png"
                    Return 2
                Case "htm", "html", "js", "css", "asp"
                    Return 5
                Case "gp", "gpl", "pl"
                    Return 3
                Case "txt"
                    Return 4
                Case Else
                    Return 1
            End Select
        Else
            Return 1
        End If
    End Function

    'Method: CheckForTimeout -> Checks for timmed out connection
    'Params: Er = Current error object
    '        eRetry = Set to true if connection re-established
    Private Sub CheckForTimeout(ByRef Er As ErrObject, ByRef eRetry As Boolean)
        eRetry = False
        ' Only error number 5 is treated as a timeout. Any other error returns with eRetry False
        ' and no prompt.
        If Er.Number = 5 Then
            Dim msg As String = "You connection to the controller has timmed out." & vbCrLf
            msg &= "Would you like to re-connect to the controller?"
            If MessageBox.Show(msg, "Connection Timeout", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Call connect(LastIpAddress)
                eRetry = True
            Else
                ' Declining disconnects the control, clears the tree and disables it.
                Call PlDeactivate()
            End If
        End If
    End Sub

    'Method: RemoveChildOfNode -> This method is used to clear expandable child nodes
    '                             as well as un-expandable nodes
    Private Sub RemoveChildOfNode(ByRef cNode As System.Windows.Forms.TreeNode)
        If cNode Is Nothing Then Exit Sub
        Dim iloop As Integer
        For iloop = 0 To cNode.Nodes.Count - 1
            ' Always removes index 0, because each removal shifts the rest down; indexing by iloop
            ' would skip every other child. The count is read once before the loop starts.
            cNode.Nodes(0).Remove()
        Next
    End Sub
#End Region

#Region "Utility Functions"
    'Method: displayMessage -> displays low level trace messages to the Output
    '        displays low level error messages, for debugging and tracing ftp
    '        commands and transactions
    Private Sub displayMessage(ByVal message As String, ByVal clear As Boolean)
        ' With debugging off nothing is written or cleared.
        If IsDebugOn = False Then Exit Sub
        If clear = True Then
            Me.txtDebug.Text = ""
            ' Lets the cleared box repaint before the blocking connect that follows.
            Application.DoEvents()
        End If
        Me.txtDebug.AppendText(message & vbCrLf)
    End Sub
#End Region

#Region "Treeview Actions"
    'Method: tvFTP_BeforeExpand -> used to load next level sub tree directory
    Private Sub tvFTP_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvFTP.BeforeExpand
        Dim path As String
        Select Case e.Node.Tag
            Case "file"
            Case "dir"
                ' FullPath joins the node texts with "\", e.g. "Project\Sub", and getGPLDirectory
                ' lists that path below this node.
                path = e.Node.FullPath
                Call Me.getGPLDirectory(path, e.Node)
        End Select
    End Sub

    'Method: tvFTP_DoubleClick -> This method handles what happens when the user
    '                             double clicks on a file in the tree view
    Private Sub tvFTP_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvFTP.DoubleClick
        If tvFTP.SelectedNode Is Nothing Then Exit Sub
        Select Case tvFTP.SelectedNode.Tag
            Case "dir" 'do nothing
            Case Else
                Call ExecuteAppAction(AppAction.FileEdit)
        End Select
    End Sub
#End Region

#Region "File Actions"
    'Method: gplPreviewFile -> This method gets a file from the controller
    '                          and displays it in a popup window
    Private Sub gplPreviewFile(ByVal sNode As System.Windows.Forms.TreeNode)
        Select Case tvFTP.SelectedNode.Tag
            Case "dir"
                MessageBox.Show("The selection is not a file", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Case Else
                Dim fData As String
RETRY:
                Try
                    Dim rPath As String = tvFTP.SelectedNode.FullPath
                    ftp.Login(LastUserName, LastPassword)
                    ftp.ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.ACTIVE
                    ftp.TransferType = EnterpriseDT.Net.Ftp.FTPTransferType.BINARY
                    ftp.Get("tmpfile.txt", rPath)
                    Dim FileReader As StreamReader = File.OpenText("tmpfile.txt")
                    fData = FileReader.ReadToEnd
                    FileReader.Close()
                Catch ex As Exception
                    Dim eRetry As Boolean = False
                    Me.CheckForTimeout(Err(), eRetry)
                    If eRetry = True Then
                        GoTo RETRY
                    Else
                        ' Unless the user reconnected, a failed preview deactivates the control.
                        Me.PlDeactivate()
                        Exit Sub
                    End If
                End Try
                Dim q As New QuickView()
                q.txtView.Text = fData
                q.ShowDialog()
        End Select
    End Sub
#End Region

#Region "FileManager Menu and Toobar Event Handlers"
    ''' <summary>
    ''' The names must match the toolbar button Tag strings ("FileEdit", "FilePreview"), because
    ''' ToolBar1_ButtonClick turns the Tag into a value with Enum.Parse. A Tag that matches no name
    ''' throws and is shown as a Toolbar Button Error.
    ''' </summary>
    Private Enum AppAction
        FileEdit
        FilePreview
        FileRemove
        FileConnect
    End Enum

    Private Sub ExecuteAppAction(ByVal action As AppAction)
        Select Case action
            Case AppAction.FileEdit
                Dim rPath As String = tvFTP.SelectedNode.FullPath
                Dim fData As String = ""
                Call PlGetFile(rPath, fData)
                ' The type RemoteFTP, isReadOnly False and no project list are fixed for every edit request.
                RaiseEvent PlFileEditRequest(rPath, fData, Resource.RemoteFTP, False, Nothing)
            Case AppAction.FilePreview
                gplPreviewFile(tvFTP.SelectedNode)
            Case AppAction.FileRemove
                If Not PlRemoveFile(tvFTP.SelectedNode.FullPath) Then Exit Select
                RaiseEvent PlFileRemoved(tvFTP.SelectedNode.FullPath)
                Dim ndx As System.Windows.Forms.TreeNode
                ndx = tvFTP.SelectedNode
                ' Selects the parent before removing so the selection stays on the folder; a
                ' top-level node is removed without choosing a new selection.
                If Not ndx.Parent Is Nothing Then tvFTP.SelectedNode = ndx.Parent
                ndx.Remove()
            Case AppAction.FileConnect
                Call PlConnection(True, LastIpAddress, LastUserName, LastPassword)
        End Select
    End Sub

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Try
            Dim action As AppAction
            action = CType([Enum].Parse(GetType(AppAction), e.Button.Tag.ToString), AppAction)
            Call ExecuteAppAction(action)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub tvFTP_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvFTP.MouseDown
        ' Makes a right click select the node under the pointer before the context menu acts. Over
        ' an empty area GetNodeAt returns Nothing and the selection is cleared, so the menu does
        ' nothing.
        Me.tvFTP.SelectedNode = Me.tvFTP.GetNodeAt(e.X, e.Y)
    End Sub

    Private Sub cmEditMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmEditMenuItem.Click
        If tvFTP.SelectedNode Is Nothing Then Exit Sub
        ExecuteAppAction(AppAction.FileEdit)
    End Sub

    Private Sub cmRemoveMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmRemoveMenuItem.Click
        If tvFTP.SelectedNode Is Nothing Then Exit Sub
        ExecuteAppAction(AppAction.FileRemove)
    End Sub

    Private Sub cmPreviewMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmPreviewMenuItem.Click
        If tvFTP.SelectedNode Is Nothing Then Exit Sub
        ExecuteAppAction(AppAction.FilePreview)
    End Sub
#End Region

End Class
