' Manages GPL editor projects stored on the local PC or on a controller reached over FTP, in
' either its flash folder or its memory folder. Each public wrapper switches on a Resource value.
' Local members go to System.IO calls and Flash or Memory members go to the Ftp helpers. A project
' folder holds a Project.gpr text file. EncodeProjectStream writes it as marker lines and
' key="value" lines, and DecodeProjectStream parses it back into the shared ProjectDefinition.
' Each FTP helper logs in on the shared client with the stored credentials and moves data through
' a local gpl.tmp file. When a non-FTP error occurs, the helpers call CheckForTimeout, which can
' reconnect and ask the caller to retry.
Imports TcpGplEdit
Imports System
Imports EnterpriseDT.Net.Ftp

Module ProjectModuleMain
    ''' <summary>
    ''' Shared client for every remote operation. Each helper logs in again before it acts, and
    ''' connect points the client at a new host.
    ''' </summary>
    Public ftp As FTPClient
    Public GPLcomm As Communications

    ''' <summary>
    ''' Status dialog whose text the FTP and listing methods set before blocking work;
    ''' GetFileDirectory also shows it.
    ''' </summary>
    Public dlgStt As New dlgStatus

    ''' <summary>
    ''' The dispatchers group these members by storage: members ending in Local use the PC disk, and
    ''' those ending in Flash or Memory use FTP under FldProjectPath or MemProjectPath.
    ''' </summary>
    Public Enum Resource
        PClocal         '0
        RemoteFlash
        RemoteMemory
        PFileLocal
        PFileFlash
        PFileMemory
        CFileLocal
        CFileFlash
        CFileMemory
        RemoteFTP
    End Enum
    ''' <summary>
    ''' Six slots, indices 0 to 5.
    ''' </summary>
    Public PcProjectHistory(5) As String
    Public PCProjectPath As String = ""
    Public FldProjectFolder As Object = "projects"
    Public FldName As String = "/flash/"
    ''' <summary>
    ''' Built once when the module starts, so later changes to FldName or FldProjectFolder do not
    ''' update it. The default value is "/flash/projects/".
    ''' </summary>
    Public FldProjectPath As String = FldName & FldProjectFolder & "/"
    Public MemProjectPath As String = "/GPL/"

    ''' <summary>
    ''' ProjectName plus this extension gives the file name "Project.gpr", which every project
    ''' folder is read from and written to.
    ''' </summary>
    Public ProjectExtension As String = ".gpr"
    Public ProjectName As String = "Project"
    ''' <summary>
    ''' Holds the last project read. GetPcComponentList and GetFldComponentList replace it, and
    ''' AddComponent and RemoveComponent encode it back to disk, so whatever was loaded last is what
    ''' gets written.
    ''' </summary>
    Public ProjectDefinition As New ProjectDef
    ''' <summary>
    ''' Set by connect and cleared by CheckForTimeout when a timeout is detected.
    ''' </summary>
    Public isConnected As Boolean = False
    ''' <summary>
    ''' Host that CheckForTimeout reconnects to.
    ''' </summary>
    Public ipAddress As String = ""
    Public IsDebugOn As Boolean = True
    ''' <summary>
    ''' Template list that InitComponents fills and ComponentLookup searches by extension.
    ''' </summary>
    Public ComponentItems As New ArrayList
    Public userName As String = "Anonymous"
    Public userPassword As String = ""
    Public ImportType As Resource

    ' Adds the standard component items
    Public Sub InitComponents()
        ' Cleared first so that calling this again does not add duplicate templates.
        ComponentItems.Clear()
        Dim compObject As New Component

        compObject.FileExtension = ".gpl"
        compObject.FileName = "Main"
        compObject.FileIconIndex = 0    ' Set to the correct icon index
        ' Starts as Nothing, which VB string concatenation treats as empty. The finished template
        ' is a "Module GPL" block that wraps an empty "Public Sub MAIN".
        Dim fileData As String
        fileData += "Module GPL" + vbCrLf
        fileData += "    Public Sub " + compObject.FileName.ToUpper + vbCrLf + vbCrLf
        fileData += "    End Sub " + vbCrLf
        fileData += "End Module"
        compObject.FileData = fileData
        compObject.ItemDescription = "Code File"
        compObject.ItemInformation = "GPL language file that contains callable methods."
        ComponentItems.Add(compObject)

        compObject = New Component
        compObject.FileExtension = ".gpo"
        compObject.FileName = "GModule"
        compObject.FileIconIndex = 0    ' Set to the correct icon index
        ' The object template's data is a single comment line holding the current date and time,
        ' formatted for the current culture.
        compObject.FileData = "'" + Now
        compObject.ItemDescription = "Motion Objects"
        compObject.ItemInformation = "Global objects consist of Locations, Profiles and Frames."
        ComponentItems.Add(compObject)
    End Sub

    ''' <summary>
    ''' Matching ignores leading dots and letter case, so "gpl", ".gpl" and ".GPL" all find the
    ''' ".gpl" template. The first match is copied field by field into CompObject, which is created
    ''' when it is Nothing. This keeps the list entry itself from being edited by the caller. If the
    ''' extension is empty or nothing matches, CompObject is left unchanged.
    ''' </summary>
    Public Sub ComponentLookup(ByVal ComponentExtension As String, ByVal Components As ArrayList, ByRef CompObject As Component)
        Dim compItem As Component
        Dim compDefault As String = ComponentExtension
        If compDefault.Length = 0 Then Exit Sub
        For Each compItem In Components
            If compItem.FileExtension.TrimStart(".").ToLower = compDefault.TrimStart(".").ToLower Then
                If CompObject Is Nothing Then CompObject = New Component
                CompObject.FileData = compItem.FileData
                CompObject.FileExtension = compItem.FileExtension
                CompObject.FileHeader = compItem.FileHeader
                CompObject.FileIconIndex = compItem.FileIconIndex
                CompObject.FileName = compItem.FileName
                CompObject.ItemDescription = compItem.ItemDescription
                CompObject.ItemInformation = compItem.ItemInformation
                Exit Sub
            End If
        Next
    End Sub

    ' Adds the project folder to the project File List
    Public Sub GetProjectList(ByVal Mode As Resource, ByRef ProjectFiles() As String)
        ' Modes not listed below leave this one-element array, whose only entry is Nothing.
        ReDim ProjectFiles(0)
        Select Case Mode
            Case Resource.PClocal, Resource.PFileLocal
                ' The local branch yields full folder paths, while the FTP branches yield bare
                ' folder names.
                ProjectFiles = GetPcProjectList(PCProjectPath)
            Case Resource.RemoteFlash, Resource.PFileFlash
                dlgStt.SetStatus = "Retrieving Project List." + vbCrLf + "Please Stand By ..."
                ' Lets the status text repaint before the blocking FTP listing.
                Application.DoEvents()
                ' Can be Nothing if the login or the listing fails.
                ProjectFiles = GetFldProjectList(FldProjectPath)
            Case Resource.RemoteMemory, Resource.PFileMemory
                dlgStt.SetStatus = "Retrieving Project List." + vbCrLf + "Please Stand By ..."
                Application.DoEvents()
                ProjectFiles = GetFldProjectList(MemProjectPath)
        End Select
    End Sub

    ' Returns the string names of tree nodes
    Public Function GetChildList(ByVal ParentNode As TreeNode) As String()
        Dim Item As TreeNode
        Dim index As Integer = 0
        Dim ItemList() As String
        For Each Item In ParentNode.Nodes
            ReDim Preserve ItemList(index)
            ItemList(index) = Item.Text
            index += 1
        Next
        Return ItemList
    End Function

    ' Used to add a new component to the project.
    Public Function AddComponent(ByVal mode As Resource, ByVal ProjectPath As String, ByVal ProjectFile As String, ByVal ProjectFolder As String, ByVal NewComponent As String) As Boolean
        Dim ComponentList(0) As String
        ' Besides returning the names, this reloads ProjectDefinition, so the encode step below
        ' keeps the project name and start read from disk.
        ComponentList = GetComponentList(mode, ProjectPath)
        ' Nothing comes back for modes GetComponentList does not handle and for a failed FTP read.
        If ComponentList Is Nothing Then Return False

        ' Make sure the component name doesn't already exist
        Dim compName As String
        For Each compName In ComponentList
            ' Slots can be Nothing: the empty placeholder slot, or entries cleared by
            ' RemoveComponent.
            If Not compName Is Nothing Then
                If compName.ToLower = NewComponent.ToLower Then
                    MessageBox.Show("Component name already exist.", "Name Conflict", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            End If
        Next

        ' Grows by one slot. For example, {"Main.gpl"} becomes {"Main.gpl", NewComponent}. If the
        ' list was the one-slot placeholder, slot 0 stays Nothing and the encoder skips it.
        ReDim Preserve ComponentList(ComponentList.Length)
        ComponentList(ComponentList.Length - 1) = NewComponent
        ProjectDefinition.ProjectSource = ComponentList

        Dim projectStream As String = EncodeProjectStream(ProjectDefinition)

        Try
            ' Local write errors, and FtpPutFile's rethrow after repeated 550 replies, land in the
            ' handler below.
            PutFile(mode, ProjectPath, ProjectFile + ProjectExtension, projectStream)
            Return True
        Catch e As Exception
            MessageBox.Show(e.Message, "File Write Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return False
    End Function

    ' Removes the specified component
    Public Function RemoveComponent(ByVal cNode As TreeNode) As Boolean
        Dim mode As Resource = CType(cNode.Parent.Tag, Resource)
        Dim parentName As String = cNode.Parent.Text
        Dim Path As String
        Select Case mode
            Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                Path = FldProjectPath + parentName + "/"
            Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                Path = PCProjectPath + parentName + "\"
            Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                Path = MemProjectPath + parentName + "/"
        End Select


        Dim ComponentList(0) As String
        ' Reloads ProjectDefinition from the project file before it is edited.
        ComponentList = GetComponentList(mode, Path)
        If ComponentList Is Nothing Then Return False

        Dim index As Integer
        For index = 0 To (ComponentList.Length - 1)
            If Not ComponentList(index) Is Nothing Then
                If ComponentList(index).ToLower = cNode.Text.ToLower Then
                    ComponentList(index) = Nothing
                End If
            End If
        Next

        ProjectDefinition.ProjectSource = ComponentList
        ' The project name written back is taken from the tree node, replacing the decoded name.
        ProjectDefinition.ProjectName = cNode.Parent.Text
        Dim projectStream As String = EncodeProjectStream(ProjectDefinition)

        Try
            PutFile(mode, Path, ProjectName + ProjectExtension, projectStream)
            Return True
        Catch e As Exception
            MessageBox.Show(e.Message, "File Write Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ' Wraps the FTPTransfer and PCTransfer methods
    Public Sub PutFile(ByVal mode As Resource, ByVal Fpath As String, ByVal FName As String, ByVal FData As String)
        Dim writer As System.IO.StreamWriter
        Select Case mode
            Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                ' Creates the file, or overwrites it if it exists. Fpath must end with a separator
                ' because the name is appended directly.
                writer = System.IO.File.CreateText(Fpath + FName)
                If Not FData Is Nothing Then
                    FData = FData.TrimEnd(vbCrLf.ToCharArray)
                    FData += vbCrLf
                End If
                writer.Write(FData)
                writer.Close()
            Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                FtpPutFile(Fpath, FName, FData)
                Application.DoEvents()
                System.Threading.Thread.Sleep(400)
                Application.DoEvents()
            Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                FtpPutFile(Fpath, FName, FData)
        End Select

    End Sub

    ' Returns a list of files in the project folder
    Public Sub GetFileList(ByVal mode As Resource, ByVal ProjectFolder As String, ByRef Files() As String)
        ReDim Files(0)
        Select Case mode
            Case Resource.PFileLocal
                Try
                    Dim Path As String = PCProjectPath + ProjectFolder + "\"
                    Files = GetPcComponentList(ProjectName + ProjectExtension, Path)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error reading file", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Case Resource.PFileFlash
                Try
                    Dim Path As String = FldProjectPath + ProjectFolder + "/"
                    Files = GetFldComponentList(ProjectName + ProjectExtension, Path)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error reading file", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Case Resource.PFileMemory
                Try
                    Dim Path As String = MemProjectPath + ProjectFolder + "/"
                    Files = GetFldComponentList(ProjectName + ProjectExtension, Path)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error reading file", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
        End Select
    End Sub

    ' Returns the project file
    Public Sub GetFile(ByVal mode As Resource, ByVal FPath As String, ByRef FData As String)
        Select Case mode
            Case Resource.PFileLocal, Resource.CFileLocal
                Dim reader As System.IO.StreamReader = System.IO.File.OpenText(FPath)
                FData = reader.ReadToEnd
                reader.Close()
            Case Resource.PFileFlash, Resource.CFileFlash
                FData = FtpGetFile(FPath)
            Case Resource.PFileMemory, Resource.CFileMemory
                FData = FtpGetFile(FPath)
        End Select

        If Not FData Is Nothing Then
            FData = FData.TrimEnd(vbCrLf.ToCharArray)
        End If
    End Sub

    ' Gets all PC project folders
    Public Function GetPcProjectList(ByVal Path As String) As String()
        Try
            ' GetDirectories returns full paths, not bare folder names; Mono writes them with "/",
            ' which become "\" for the callers that split on it. On error the message is
            ' shown and Nothing is returned.
            Dim dirList As String() = System.IO.Directory.GetDirectories(Path)
            Return Array.ConvertAll(dirList, Function(d As String) d.Replace("/", "\"))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Directory Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ' Retrieves a list of PC based files located in the current project folder
    Public Function GetPcFileDirectory(ByVal WildCard As String, ByVal Path As String) As String()
        Dim folderList As String()
        Try
            folderList = System.IO.Directory.GetFiles(Path, WildCard)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Directory Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return folderList
        End Try

        ' Strip path off files
        Dim i As Integer
        For i = 0 To (folderList.Length - 1)
            ' Splits on both separator kinds and keeps the last piece, so "C:\proj\Main.gpl" gives
            ' "Main.gpl".
            Dim items() As String = folderList(i).Split("\/".ToCharArray)
            folderList(i) = items(items.Length - 1)
        Next

        Return folderList
    End Function

    ' Gets the name from a string containing a file path
    Public Function GetNameFromPath(ByVal PathOrFile As String) As String
        Dim strName As String = ""
        Dim items() As String
        Dim trimmed As String = PathOrFile.TrimEnd("\")
        trimmed = trimmed.TrimEnd("/")
        items = trimmed.Split("\/".ToCharArray)
        strName = items(items.Length - 1)
        Return strName
    End Function

    ' Retrieves a list of files located in the controller folder
    Public Function GetFldFileDirectory(ByVal Path As String) As String()
        Dim results As New ArrayList
        Dim index As Integer
        Dim proFiles() As String
        Dim retry As Boolean
        Try
RetryOperation:
            Try
                ' Diagnostic output only.
                Console.WriteLine(ftp.Timeout)
                ftp.Login(userName, userPassword)
            Catch loginEx As Exception
                retry = False
                ' Err holds the error information of the exception just caught, and
                ' CheckForTimeout reads its number.
                CheckForTimeout(Err, retry)
                ' Jumps back into the login Try. The jump repeats for as long as the user accepts
                ' a reconnect.
                If retry Then GoTo RetryOperation
                MessageBox.Show(loginEx.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Function
            End Try
            ftp.ConnectMode = FTPConnectMode.PASV
            ftp.TransferType = FTPTransferType.BINARY

            Dim dirInfo As New ArrayList
            results = GetFTPDirectories(Path)
            If results Is Nothing Then Exit Function

            Dim cEntry As pDirEntry
            ' Allocated up front so an empty folder returns one Nothing slot instead of Nothing.
            ReDim proFiles(0)
            index = 0
            If results.Count > 0 Then
                For Each cEntry In results
                    If cEntry.EntryType = "rwfile" Or cEntry.EntryType = "rofile" Then
                        ReDim Preserve proFiles(index)
                        proFiles(index) = cEntry.EntryName
                        index += 1
                    End If
                Next
            End If
            Return proFiles

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ' Wraps the FTPTransfer and PCTransfer methods
    Public Function GetFileDirectory(ByVal origin As Resource, ByVal pPath As String) As String()
        dlgStt.SetStatus = "Please Stand By ..."
        dlgStt.Show()
        Select Case origin
            Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                Return GetFldFileDirectory(pPath)
            Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                Return GetPcFileDirectory("*.*", pPath)
            Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                Return GetFldFileDirectory(pPath)
        End Select

    End Function

    ' Returns the list of components in the project
    Public Function GetComponentList(ByVal mode As Resource, ByVal ProjectPath As String) As String()
        Select Case mode
            Case Resource.PClocal, Resource.PFileLocal
                Return GetPcComponentList(ProjectName + ProjectExtension, ProjectPath)
            Case Resource.RemoteFlash, Resource.PFileFlash
                Return GetFldComponentList(ProjectName + ProjectExtension, ProjectPath)
            Case Resource.RemoteMemory, Resource.PFileMemory
                Return GetFldComponentList(ProjectName + ProjectExtension, ProjectPath)
        End Select

    End Function

    ''' <summary>
    ''' Path must end with a separator. ProjectSource is reset to a one-slot placeholder before the
    ''' read. If the read fails, callers get that placeholder rather than names left over from an
    ''' earlier project.
    ''' </summary>
    Public Function GetPcComponentList(ByVal Projectfile As String, ByVal Path As String) As String()
        Dim TempArray(0) As String
        ProjectDefinition.ProjectSource = TempArray
        Try
            Dim reader As System.IO.StreamReader = System.IO.File.OpenText(Path + Projectfile)
            Dim lineEntry As String = ""
            lineEntry = reader.ReadToEnd

            reader.Close()

            ' The argument is passed ByRef, so the module's ProjectDefinition is replaced by the
            ' newly decoded object.
            DecodeProjectStream(lineEntry, ProjectDefinition)

            Return ProjectDefinition.ProjectSource

        Catch e As Exception
            MessageBox.Show(e.Message, "Directory Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return ProjectDefinition.ProjectSource
    End Function

    ''' <summary>
    ''' ProjectSource is cleared to Nothing first, so an FTP failure returns Nothing, unlike the PC
    ''' version's one-slot array. FtpGetFile rethrows FTP errors, and they are reported here.
    ''' </summary>
    Public Function GetFldComponentList(ByVal Projectfile As String, ByVal Path As String) As String()
        ProjectDefinition.ProjectSource = Nothing
        Try
            Dim lineEntry As String = FtpGetFile(Path + Projectfile)
            DecodeProjectStream(lineEntry, ProjectDefinition)

            Return ProjectDefinition.ProjectSource
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Flash Disk Read Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return ProjectDefinition.ProjectSource
    End Function

    ''' <summary>
    ''' Copies the non-empty lines, skipping any that are a lone CR or LF. For example, {"a", "",
    ''' CR, "b"} becomes {"a", "b"}. If no line qualifies, outStr is a single Nothing slot.
    ''' </summary>
    Public Sub CollapsString(ByVal inStr() As String, ByRef outStr() As String)
        Dim lindex As Integer = 0
        Dim Line As String
        ReDim outStr(lindex)
        For Each Line In inStr
            If Line.Length > 0 Then
                If Line <> vbCr AndAlso Line <> vbLf Then
                    ReDim Preserve outStr(lindex)
                    outStr(lindex) = Line
                    lindex += 1
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The output is, in order: the ProjectDate line, the ProjectBegin marker, the ProjectName and
    ''' ProjectStart lines, one ProjectSource line per non-Nothing entry, and the ProjectEnd marker.
    ''' Every line ends in CRLF.
    ''' </summary>
    Public Function EncodeProjectStream(ByVal ProjectObject As ProjectDef) As String
        Dim dataStream As String
        ' Starts as Nothing, which VB concatenation treats as empty.
        dataStream += ProjectObject.ProjectDate + vbCrLf
        dataStream += ProjectObject.ProjectBegin + vbCrLf
        dataStream += "ProjectName=" + """" + ProjectObject.ProjectName + """" + vbCrLf
        dataStream += "ProjectStart=" + """" + ProjectObject.ProjectStart + """" + vbCrLf

        ' Now dump the source lists
        If Not ProjectObject.ProjectSource Is Nothing Then
            If ProjectObject.ProjectSource.Length > 0 Then
                Dim index As Integer
                For index = 0 To (ProjectObject.ProjectSource.Length - 1)
                    ' Skipping Nothing slots is what drops placeholder slots and entries cleared
                    ' by RemoveComponent from the file.
                    If Not ProjectObject.ProjectSource(index) Is Nothing Then
                        dataStream += "ProjectSource=" + """" + ProjectObject.ProjectSource(index) + """" + vbCrLf
                    End If
                Next
            End If
        End If

        dataStream += ProjectObject.ProjectEnd + vbCrLf
        Return dataStream
    End Function

    ''' <summary>
    ''' Splits on LF and trims CR and spaces from each line, so files with CRLF or LF endings both
    ''' parse. The caller's object is always replaced by a new ProjectDef. Keys that are absent keep
    ''' that object's defaults, and its own ProjectBegin and ProjectEnd values are the markers
    ''' searched for. If no begin marker is found, the caller gets the bare defaults with a one-slot
    ''' placeholder list.
    ''' </summary>
    Public Sub DecodeProjectStream(ByVal dataStream As String, ByRef ProjectObject As ProjectDef)
        Dim lines() As String = dataStream.Split(CChar(vbLf))
        If lines.Length = 0 Then Exit Sub
        ProjectObject = Nothing
        ProjectObject = New ProjectDef
        Dim Elements(0) As String
        ProjectObject.ProjectSource = Elements

        Dim foundBegin As Boolean = False
        Dim index As Integer
        For index = 0 To (lines.Length - 1)
            If lines(index).Trim(CType(vbCr & " ", Char())).ToLower = ProjectObject.ProjectBegin.ToLower Then
                foundBegin = True
                Exit For
            End If
        Next

        If foundBegin Then
            ' Scanning restarts at the second line whatever line the marker was found on. With the
            ' encoder's layout, that line is the begin marker.
            index = 1
            Dim sCnt As Integer = 0
            For index = index To (lines.Length - 1)
                ' Begin stripping definitions
                If InStr(lines(index), "=") Then
                    ' Only the text between the first and second "=" is kept, with spaces and
                    ' quotes trimmed from its ends. For example, ProjectSource="Main.gpl" gives
                    ' Main.gpl, while a value written as "a=b" comes back as a.
                    Dim items() As String = lines(index).Trim(CType(vbCr & " ", Char())).Split("=".ToCharArray)
                    If ProjectObject.ProjectSource Is Nothing Then
                        ReDim ProjectObject.ProjectSource(0)
                    End If
                    ' Keys match without case, and unknown keys are ignored.
                    Select Case items(0).ToLower
                        Case "projectsource"
                            ' The first source overwrites placeholder slot 0 and each later one
                            ' adds a slot, so two ProjectSource lines give an array of length 2.
                            ReDim Preserve ProjectObject.ProjectSource(sCnt)
                            ProjectObject.ProjectSource(sCnt) = items(1).Trim(" """.ToCharArray)
                            sCnt += 1
                        Case "projectname"
                            ProjectObject.ProjectName = items(1).Trim(" """.ToCharArray)
                        Case "projectstart"
                            ProjectObject.ProjectStart = items(1).Trim(" """.ToCharArray)
                        Case "projectdate"
                            ProjectObject.ProjectDate = items(1).Trim(" """.ToCharArray)
                        Case Else
                            'unknown tag
                    End Select
                End If
                ' Checked after the key parse of the same line. Lines after the end marker are
                ' ignored.
                If lines(index).Trim(CType(vbCr & " ", Char())).ToLower = ProjectObject.ProjectEnd.ToLower Then
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same login and listing flow as GetFldFileDirectory, but it keeps only "dir" entries, giving
    ''' project folder names. Here a failed login without a reconnect returns Nothing with no
    ''' message.
    ''' </summary>
    Public Function GetFldProjectList(ByVal Path As String) As String()
        Dim results As New ArrayList
        Dim index As Integer
        Dim proFolders() As String
        Dim retry As Boolean
        Try
RetryOperation:
            Try
                Console.WriteLine(ftp.Timeout)
                ftp.Login(userName, userPassword)
            Catch loginEx As Exception
                retry = False
                CheckForTimeout(Err, retry)
                If retry Then GoTo RetryOperation
                Exit Function
            End Try
            ftp.ConnectMode = FTPConnectMode.PASV
            ftp.TransferType = FTPTransferType.BINARY

            Dim dirInfo As New ArrayList
            results = GetFTPDirectories(Path)
            If results Is Nothing Then Exit Function

            Dim cEntry As pDirEntry
            ReDim proFolders(0)
            index = 0
            If results.Count > 0 Then
                For Each cEntry In results
                    If cEntry.EntryType = "dir" Then
                        ReDim Preserve proFolders(index)
                        proFolders(index) = cEntry.EntryName
                        index += 1
                    End If
                Next
            End If
            Return proFolders

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ' Checks the exception for a timeout event 
    Private Sub CheckForTimeout(ByRef Er As ErrObject, ByRef eRetry As Boolean)
        eRetry = False
        If Er.Number = 5 Then
            isConnected = False
            Dim errMsg As String = "You connection to the controller has timmed out." + vbCrLf
            errMsg += "Would you like to re-connect to the controller?"
            Select Case MessageBox.Show(errMsg, "Connection Timeout", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                Case DialogResult.Yes
                    connect(ipAddress)
                    eRetry = True
                Case DialogResult.No
            End Select
        End If
    End Sub

    ' Connects to the desired target and opens the file
    Private Sub connect(ByVal host As String)
        Application.DoEvents()
        Try
            ftp.QuitImmediately()
            ftp.RemoteHost = host
            ftp.Connect()
            ftp.ConnectMode = FTPConnectMode.PASV
            ftp.TransferType = FTPTransferType.BINARY
            isConnected = True
        Catch fe As FTPException
            MessageBox.Show(fe.Message + ":" & fe.ReplyCode, "Remote Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isConnected = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isConnected = False
        End Try
    End Sub

    ''' <summary>
    ''' Lists Path and turns each listing line into a pDirEntry. A listing failure is shown and
    ''' yields Nothing.
    ''' </summary>
    Public Function GetFTPDirectories(ByVal Path As String) As ArrayList
        Try
            Dim rCounter As Integer = 0
            Try
                ' A failed login is swallowed. A real connection problem then surfaces from Dir
                ' and is reported by the outer handler.
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
            Catch
                ' Don't really need to handle this
            End Try

            Dim dirList() As String
            ' Requests the full listing. Each line is split on runs of spaces: the first field is
            ' read as the permission mask and the last field as the name.
            dirList = ftp.Dir(Path, True)

            Dim dirEntries As New System.Collections.ArrayList
            Dim cLine As String
            For Each cLine In dirList
                If cLine.Length = 0 Then Continue For
                System.Console.WriteLine(cLine)
                Dim items() As String = dirEntryToArray(cLine)
                ' Only the last field is kept, so a name that contains spaces keeps only its final
                ' word.
                Dim fName As String = items(items.Length - 1)
                If fName = "." OrElse fName = ".." Then Continue For
                If items.Length = 0 Then Continue For
                Dim dirEnt As New pDirEntry
                Dim mask As String = items(0)
                System.Console.WriteLine(mask)
                ' A mask starting with "d" marks a folder. For example, "drw-rw-rw- 1 0 0 512
                ' Demo" becomes a "dir" entry named Demo. Every other entry becomes "rwfile", so
                ' "rofile" is never produced here.
                If mask.Substring(0, 1) = "d" Then
                    dirEnt.EntryType = "dir"
                Else
                    dirEnt.EntryType = "rwfile"
                End If
                dirEnt.EntryName = fName
                dirEntries.Add(dirEnt)
            Next
            Return dirEntries
        Catch e As Exception
            MessageBox.Show(e.Message, "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Runs of spaces are collapsed, so "a  b   c" gives {"a", "b", "c"}. An empty string gives a
    ''' single Nothing slot.
    ''' </summary>
    Private Function dirEntryToArray(ByVal dirEntry As String) As String()
        'This function takes  a dir entry and converts it 
        'to a string array with bits of the dir seperated
        'by byandle, size, attrib, created and name
        Dim Line() As String
        Dim index As Integer = 0
        Dim xy As Integer
        Dim Temp(0) As String
        ReDim Line(0)
        If Not dirEntry.Length = 0 Then
            Line = dirEntry.Split(CType(" ", Char()))
            For xy = 0 To Line.Length - 1
                If Not Line(xy).Length = 0 Then
                    ReDim Preserve Temp(index)
                    Temp(index) = Line(xy)
                    index = index + 1
                End If
            Next
        End If
        Return Temp
    End Function

    ''' <summary>
    ''' Downloads the remote file into gpl.tmp in the current directory, reads it back, and returns
    ''' it without trailing CR and LF characters. gpl.tmp is shared with FtpPutFile, and each
    ''' transfer overwrites it. For a non-FTP error, a reconnect accepted through CheckForTimeout
    ''' restarts the loop with the retry count cleared. Otherwise the error is rethrown.
    ''' </summary>
    Public Function FtpGetFile(ByVal FilePath As String) As String
        Dim fileData As String = ""
        Dim retVal As String
        Dim RetryCount As Integer = 0
        dlgStt.SetStatus = "Retrieving file: " + FilePath + vbCrLf + "Please Stand By ..."
        Do While True
            Try
                Dim rPath As String = FilePath


                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
                ' The local target comes first and the remote path second.
                ftp.Get("gpl.tmp", rPath)

                Dim reader As System.IO.StreamReader = System.IO.File.OpenText("gpl.tmp")
                fileData = reader.ReadToEnd
                reader.Close()
                fileData = fileData.TrimEnd(vbCrLf.ToCharArray)
                retVal = fileData
                Return retVal

            Catch ex As FTPException
                ' Reply 550 is retried for up to three attempts, 750 ms apart, and the third
                ' failure is rethrown. Any other FTP reply is rethrown at once.
                If ex.ReplyCode = 550 Then
                    RetryCount += 1
                    If RetryCount < 3 Then
                        System.Threading.Thread.Sleep(750)
                    Else
                        Throw ex
                    End If
                Else
                    Throw ex
                End If
            Catch ex As Exception

                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    RetryCount = 0
                Else
                    Throw ex
                End If

            End Try
        Loop
        Return fileData
    End Function

    ''' <summary>
    ''' Always passes promptUser as False, so nothing is confirmed. Both helpers report their own
    ''' errors in dialogs instead of throwing, so True means a helper returned, not that the file is
    ''' gone. Unlisted modes return False.
    ''' </summary>
    Public Function RemoveFile(ByVal origin As Resource, ByVal fileName As String) As Boolean
        Try
            Select Case origin
                Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                    PcRemoveFile(fileName, False)
                    Return True
                Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                    FtpRemoveFile(fileName, False)
                    Return True
                Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                    FtpRemoveFile(fileName, False)
                    Return True
            End Select
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The FTP branch can throw after repeated 550 replies. The handler here turns that into False.
    ''' </summary>
    Public Function AddFolder(ByVal origin As Resource, ByVal filePath As String) As Boolean
        Try
            Select Case origin
                Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                    Return PcAddFolder(filePath)
                Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                    Return FtpAddFolder(filePath)
                Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                    Return FtpAddFolder(filePath)
            End Select
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function PcAddFolder(ByVal filePath As String) As Boolean
        Try
            ' Also creates any missing parent folders, and succeeds when the folder already
            ' exists.
            System.IO.Directory.CreateDirectory(filePath)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only PClocal, the Remote modes and the PFile modes are handled, so the CFile modes return
    ''' False. A 550 rethrow from FtpRemoveFolder also becomes False.
    ''' </summary>
    Public Function RemoveFolder(ByVal origin As Resource, ByVal folderName As String) As Boolean
        Try
            Select Case origin
                Case Resource.PClocal, Resource.PFileLocal
                    PcRemoveFolder(folderName, False)
                    Return True
                Case Resource.RemoteFlash, Resource.PFileFlash
                    FtpRemoveFolder(folderName, False)
                    Return True
                Case Resource.RemoteMemory, Resource.PFileMemory
                    FtpRemoveFolder(folderName, False)
                    Return True
            End Select
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub PcRemoveFolder(ByVal folderName As String, ByVal promptUser As Boolean)
        Try
            ' Without the recursive flag, this fails on a folder that still has contents, and the
            ' failure is shown below.
            System.IO.Directory.Delete(folderName)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Removing Folder", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The trailing "/" is trimmed, so "/flash/projects/Demo/" is created as
    ''' "/flash/projects/Demo". Reply 550 is retried for up to three attempts, 500 ms apart, and the
    ''' third failure is rethrown. Any other FTP reply ends the loop and returns False without a
    ''' message. Non-FTP errors go through the timeout check.
    ''' </summary>
    Public Function FtpAddFolder(ByVal foldername As String) As Boolean
        Dim RetryCount As Integer = 0

        dlgStt.SetStatus = "Creating Folder: " + foldername + vbCrLf + "Please Stand By ..."
        Application.DoEvents()

        Do While True
            Try
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
                foldername = foldername.TrimEnd("/")
                ftp.MkDir(foldername)
                Return True
            Catch e As FTPException
                If e.ReplyCode = 550 Then
                    RetryCount += 1
                    If RetryCount < 3 Then
                        System.Threading.Thread.Sleep(500)
                    Else
                        Throw e
                    End If
                Else
                    Exit Do
                End If
            Catch ex As Exception

                Dim retry As Boolean = False
                CheckForTimeout(Err, retry)
                If retry Then
                    RetryCount = 0
                Else
                    MessageBox.Show(ex.Message, "Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Do
                End If
            End Try

        Loop
        Return False

    End Function

    ''' <summary>
    ''' Success falls through to the Exit Do at the end of the loop. Reply 550 is retried for up to
    ''' three attempts, 500 ms apart, and then rethrown. Other FTP replies end the loop silently,
    ''' and a non-FTP error retries only after an accepted reconnect.
    ''' </summary>
    Public Sub FtpRemoveFolder(ByVal folderName As String, ByVal promptUser As Boolean)
        Dim RetryCount As Integer = 0
        dlgStt.SetStatus = "Removing Folder: " + folderName + vbCrLf + "Please Stand By ..."
        Application.DoEvents()

        Do While True
            Try
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
                ftp.RmDir(folderName)
            Catch ex As FTPException
                If ex.ReplyCode = 550 Then
                    RetryCount += 1
                    If RetryCount < 3 Then
                        System.Threading.Thread.Sleep(500)
                        Continue Do
                    Else
                        Throw ex
                    End If
                Else
                    Exit Do
                End If
            Catch ex As Exception
                Dim retry As Boolean = False
                CheckForTimeout(Err, retry)
                If retry Then
                    RetryCount = 0
                    Continue Do
                Else
                    MessageBox.Show(ex.Message, "Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Do
                End If
            End Try
            Exit Do
        Loop

    End Sub

    ' Writes the file to the controllers flash folders
    Public Sub FtpPutFile(ByVal Filepath As String, ByVal FileName As String, ByVal FileData As String)
        Dim newGPLfile As System.IO.StreamWriter
        Dim RetryCount As Integer = 0
        dlgStt.SetStatus = "Writing file: " + Filepath + FileName + vbCrLf + "Please Stand By ..."
        Application.DoEvents()
        Do While True
            Try
                ' Creates a the temp file
                Dim file As String = Filepath + FileName

                ' Overwrites the shared temp file in the current working directory. It is
                ' rewritten on every retry.
                newGPLfile = System.IO.File.CreateText("gpl.tmp")
                FileData = FileData.TrimEnd(vbCrLf.ToCharArray)
                newGPLfile.WriteLine(FileData)
                newGPLfile.Close()

                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
                ' The local source comes first and the remote target second.
                ftp.Put("gpl.tmp", file)
            Catch ex As FTPException
                ' The writer was already closed before the upload; closing it again is harmless.
                newGPLfile.Close()
                ' Reply 550 is retried for up to three attempts, 750 ms apart, and the third
                ' failure is rethrown to the caller. Other FTP replies ask the user whether to
                ' retry after a 1 second pause.
                If ex.ReplyCode = 550 Then
                    RetryCount += 1
                    If RetryCount < 3 Then
                        Console.WriteLine("FtpPutFile: Retry")
                        System.Threading.Thread.Sleep(750)
                        Continue Do
                    Else
                        Throw ex
                    End If
                Else
                    If MessageBox.Show(ex.Message & " :" & ex.ReplyCode & vbCrLf & "Retry Operation ?", "File Transfer Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)   ' retry
                        Continue Do
                    End If
                End If
                RetryCount = 0
            Catch ex As Exception
                If Not newGPLfile Is Nothing Then newGPLfile.Close()
                Dim retry As Boolean = False
                ' A reconnect accepted here retries without asking a second time.
                CheckForTimeout(Err, retry)
                If retry Then
                    RetryCount = 0
                    Continue Do
                Else
                    If MessageBox.Show(ex.Message & vbCrLf & "Retry Operation ?", "File Transfer Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)   ' retry
                        Continue Do
                    Else
                        Exit Do
                    End If
                End If
            End Try
            ' Reached after a successful Put or when no retry is chosen. Apart from a repeated 550
            ' reply, errors are reported in dialogs here, not thrown to the caller.
            Exit Do
        Loop
    End Sub

    ''' <summary>
    ''' With promptUser set, the file is deleted only after a Yes. On failure, Retry jumps back to
    ''' the Retry label and asks again if promptUser is set. Abort and Ignore both end the sub. No
    ''' error leaves this method.
    ''' </summary>
    Public Sub PcRemoveFile(ByVal FilePath As String, ByVal promptUser As Boolean)
Retry:
        Try
            If promptUser Then
                Dim msg As String = "This will remove the file from the controller" + vbCrLf
                msg += "permanetly and cannot be undone." + vbCrLf
                msg += "Are you sure you want to remove the file:" + vbCrLf
                msg += FilePath + "?"
                If MessageBox.Show(msg, "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                    System.IO.File.Delete(FilePath)
                End If
            Else
                System.IO.File.Delete(FilePath)
            End If
        Catch
            Select Case MessageBox.Show(Err.Description, "Delete Failed", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Error)
                Case DialogResult.Retry
                    GoTo Retry
                Case DialogResult.Abort
                    GoTo Rtn
            End Select
        End Try
Rtn:
    End Sub

    Public Sub FtpRemoveFile(ByVal FilePath As String, ByVal promptUser As Boolean)
        ' Exits the function if the user chooses not to delete anything
        dlgStt.SetStatus = "Removing file: " + FilePath + vbCrLf + "Please Stand By ..."
        Application.DoEvents()
        Do While True
            Try
                ' Logs in before asking, so the login happens even when the user declines.
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                Dim delFile As String = FilePath
                If promptUser Then
                    Dim msg As String = "This will remove the file from the controller" + vbCrLf
                    msg += "permanetly and cannot be undone." + vbCrLf
                    msg += "Are you sure you want to remove the file:" + vbCrLf
                    msg += delFile + "?"
                    If MessageBox.Show(msg, "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                        ftp.Delete(delFile)
                    End If
                Else
                    ftp.Delete(delFile)
                End If
            Catch ex As FTPException
                ' For replies 257 and 550, the code shows a waiting status and pauses 750 ms. The
                ' loop still ends at the Exit Do below, so the delete is not repeated. Only an
                ' accepted reconnect through CheckForTimeout re-runs it.
                If ex.ReplyCode = 257 Or ex.ReplyCode = 550 Then
                    dlgStt.SetStatus = "System Waiting .... "
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(750)
                Else
                    MessageBox.Show(ex.Message & ":" & ex.ReplyCode, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    Continue Do
                Else
                    MessageBox.Show(ex.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            End Try
            Exit Do
        Loop

    End Sub

    ''' <summary>
    ''' One parsed listing line. GetFTPDirectories sets EntryType to "dir" or "rwfile" and sets the
    ''' name; the size and attribute fields keep their zero defaults.
    ''' </summary>
    Public Class pDirEntry
        Public EntryName As String
        Public EntryType As String = "unknown"
        Public EntrySize As Int32 = 0
        Public EntryAttrib As Int32 = 0
    End Class

End Module
