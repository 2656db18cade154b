' Holds shared state and helpers that read, write, list, create and delete files and folders,
' either on the local PC or on a controller reached over FTP. Dispatchers such as PutFile,
' GetFile, GetFileDirectory, RemoveFile, AddFolder and RemoveFolder choose the side from the
' Resource value they are given. Each FTP operation uses the one module-level ftp client: it logs
' in again with userName and userPassword, sets passive mode (and binary in most cases) and then
' acts. File transfers pass through a local temporary file named gpl.tmp in the current directory.
' FTP reply 550 is retried after short sleeps, and other exceptions go to CheckForTimeout, which
' can reconnect and tell the caller to loop again.
Imports PacManager.PfileDef
Imports System.IO
Imports EnterpriseDT.Net.Ftp
Imports System.Windows.Forms
Module ProjectModuleMain

    ''' <summary>
    ''' The single FTP client shared by every remote helper in this module. It is not created here;
    ''' connect only replaces its host and reconnects it.
    ''' </summary>
    Public ftp As FTPClient
    Public PCProjectPath As String = ""
    ''' <summary>
    ''' Declared with upper bound 5, so it holds six entries, indices 0 to 5.
    ''' </summary>
    Public PcProjectHistory(5) As String
    ''' <summary>
    ''' Read once, when the module is initialized. A later change of the current directory does not
    ''' update it, although gpl.tmp is always resolved against the current directory.
    ''' </summary>
    Public PcAppDir As String = Directory.GetCurrentDirectory
    ''' <summary>
    ''' Set to True by connect when it succeeds, and to False by connect failures and by
    ''' CheckForTimeout when a timeout is detected.
    ''' </summary>
    Public isConnected As Boolean = False
    ''' <summary>
    ''' The host that CheckForTimeout passes to connect when the user agrees to reconnect.
    ''' </summary>
    Public ipAddress As String = ""


    Public IsDebugOn As Boolean = True
    ''' <summary>
    ''' These credentials are sent on every ftp.Login call in this module, once per attempt.
    ''' </summary>
    Public userName As String = "Anonymous"
    Public userPassword As String = ""
    Public GPLcomm As TcpGplEdit.Communications
    Public dlgStt2 As New dlgStatus
    ''' <summary>
    ''' One parsed line of an FTP listing. GetFTPDirectories fills only EntryName and EntryType,
    ''' setting the type to "dir" or "rwfile", so EntrySize and EntryAttrib keep their defaults of
    ''' 0.
    ''' </summary>
    Public Class pDirEntry
        Public EntryName As String
        Public EntryType As String = "unknown"
        Public EntrySize As Integer = 0
        Public EntryAttrib As Integer = 0
    End Class
    Public Enum NodeType
        Unknown = 0
        PCRoot = 1
        RemoteRoot = 2
        Controller = 3
        Robot = 4
        Calibration = 5
        Motor = 6
    End Enum

    ''' <summary>
    ''' Each instance gets its own new ControllerDef, not a shared one.
    ''' </summary>
    Public Class TvTagID
        Public ResourceType As Resource
        Public NodeType As NodeType
        Public Path As String = ""
        Public RobNum As Integer = 0
        Public MotorNum As Integer = 0
        Public Controller As New ControllerDef
    End Class

    ''' <summary>
    ''' Each dispatcher below switches on this value. A value other than these two matches no Case,
    ''' so the dispatcher does nothing and returns its default: Nothing or False.
    ''' </summary>
    Public Enum Resource
        PClocal = 0
        RemoteConfig = 1
    End Enum

    Public ImportType As Resource

    Public PacDefFileName As String = "controller.pad"
    ''' <summary>
    ''' Holds PacFileDefObject items that GetDataIDDef scans in insertion order.
    ''' </summary>
    Public PacDefLUT As New ArrayList()

    ''' <summary>
    ''' Cache of ControllerDef objects keyed by their File path, compared without regard to case. It
    ''' is filled only by GetConfigRef.
    ''' </summary>
    Public CDefCache As New ArrayList()
    ''' <summary>
    ''' The result grows by one slot per child through ReDim Preserve. A node with no children
    ''' leaves ArrList undimensioned, so Nothing is returned rather than an empty array.
    ''' </summary>
    Public Function GetChildList(ByVal ParentNode As TreeNode) As String()
        Dim Node As TreeNode
        Dim intNum As Integer = 0
        Dim ArrList() As String
        For Each Node In ParentNode.Nodes
            ReDim Preserve ArrList(intNum)
            ArrList(intNum) = Node.Text
            intNum += 1
        Next
        Return ArrList
    End Function

    'Used to put a file either locally on the PC or remotely to the controller
    Public Sub PutFile(ByVal mode As Resource, ByVal Fpath As String, ByVal FName As String, ByVal FData As String)
        Dim objWriter As StreamWriter
        Select Case mode
            Case Resource.PClocal
                objWriter = File.CreateText(Fpath + FName)
                ' When FData is not Nothing, the trailing line ending is trimmed and exactly one
                ' CrLf is appended. Nothing writes an empty file.
                If Not FData Is Nothing Then
                    FData = FData.TrimEnd(ControlChars.CrLf)
                    FData &= ControlChars.CrLf
                End If
                objWriter.Write(FData)
                objWriter.Close()
            Case Resource.RemoteConfig
                FtpPutFile(Fpath, FName, CType(FData, String))
                ' A 200 ms pause follows every remote upload before control returns.
                System.Threading.Thread.Sleep(200)
        End Select
    End Sub
    ''' <summary>
    ''' Searches the cache linearly with a case-insensitive match, so "A.pad" and "a.pad" return the
    ''' same object. On a miss, a new ControllerDef holding only this path is added and returned.
    ''' Later calls with the same path then share and mutate that one instance.
    ''' </summary>
    Public Function GetConfigRef(ByVal pathName As String) As ControllerDef
        Dim Cdef As ControllerDef
        For Each Cdef In CDefCache
            If Cdef.File.ToLower = pathName.ToLower Then
                Return Cdef
            End If
        Next
        Dim newCdef As New ControllerDef
        newCdef.File = pathName
        CDefCache.Add(newCdef)
        'Return the reference from the cahce
        Return newCdef
    End Function

    'Get the contents of  a file either from the PC or the controller
    Public Sub GetFile(ByVal mode As Resource, ByVal FPath As String, ByRef FData As String)
        Dim objReader As StreamReader
        Select Case mode
            Case Resource.PClocal
                Try
                    objReader = File.OpenText(FPath)
                    FData = objReader.ReadToEnd()
                    objReader.Close()
                Catch objE As Exception
                    ' The reader may be Nothing if OpenText itself threw, for example on a missing
                    ' file.
                    If Not objReader Is Nothing Then
                        objReader.Close()
                    End If
                    FData = ""
                End Try
            Case Resource.RemoteConfig
                FData = FtpGetFile(FPath)
        End Select
        If Not FData Is Nothing Then
            FData = FData.TrimEnd(ControlChars.CrLf)
        End If

    End Sub
    ''' <summary>
    ''' Returns the first match, walking the files in PacDefLUT order and each file's DataIDs in
    ''' order. A duplicate ID in a later file is never reached. Returns Nothing when no file defines
    ''' the ID.
    ''' </summary>
    Public Function GetDataIDDef(ByVal DataID As Integer) As DataIDDef
        Dim DFiledef As PacFileDefObject
        Dim DID As DataIDDef
        For Each DFiledef In PacDefLUT
            For Each DID In DFiledef.DataIDs
                If DID.DataID = DataID Then
                    Return DID
                End If
            Next
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Returns the paths as Directory.GetDirectories gives them, combined with Path, rather than
    ''' bare names as GetPcFileList does. On any error it shows a message and returns Nothing.
    ''' </summary>
    Public Function GetPcDirList(ByVal Path As String) As String()
        Dim DirList() As String

        Try
            DirList = Directory.GetDirectories(Path)
        Catch objE As Exception
            MessageBox.Show(objE.Message, "Directory Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return DirList
    End Function

    'Get a pc file
    Public Function GetPcFileList(ByVal WildCard As String, ByVal Path As String) As String()
        Dim FileList() As String
        Dim i As Integer
        Try
            FileList = Directory.GetFiles(Path, WildCard)
        Catch objE As Exception
            MessageBox.Show(objE.Message, "Directory Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        If FileList Is Nothing Then
            Return FileList
        End If
        For i = 0 To FileList.Length - 1
            Dim pathParts() As String = FileList(i).Split(New Char() {"\"c, "/"c})
            FileList(i) = pathParts(pathParts.Length - 1)
        Next
        Return FileList
    End Function

    ''' <summary>
    ''' Trailing backslashes are trimmed first, then trailing forward slashes, and the last segment
    ''' is returned. For example, "C:\proj\robot1\" gives "robot1" and "cfg/motor2" gives "motor2".
    ''' </summary>
    Public Function GetNameFromPath(ByVal PathOrFile As String) As String
        Dim pathNme As String = ""
        Dim PathParts As String()
        PathOrFile = PathOrFile.TrimEnd("\"c)
        PathOrFile = PathOrFile.TrimEnd("/"c)
        PathParts = PathOrFile.Split(New Char() {"\"c, "/"c})
        pathNme = PathParts(PathParts.Length - 1)
        Return pathNme
    End Function
    Public Function GetRobNameFromNode(ByVal tvNode As TreeNode) As String
        If tvNode Is Nothing Then
            Return ""
        End If
        ' Takes the text before the first colon and returns only its last character. For example,
        ' "Robot 2: arm" gives "2". Text without a colon is used whole.
        Dim strParts1 As String() = tvNode.Text.Split(":")
        Dim strRobName As String = strParts1(0).Substring(strParts1(0).Length - 1, 1)
        Return strRobName
    End Function
    ''' <summary>
    ''' Returns the names of file entries at Path on the controller. If login fails and no reconnect
    ''' is chosen, a message is shown and Nothing is returned. When the listing has no files, the
    ''' result is still a one-element array whose element is Nothing, because objReturn starts with
    ''' bound 0.
    ''' </summary>
    Public Function GetFldFileDirectory(ByVal Path As String) As String()
        Dim DirList As New ArrayList
        Dim eRetry As Boolean
        Dim objE As Exception
        Dim objDirEntry As pDirEntry
        Dim cnt As Integer
        Try
            ' The loop runs again only when CheckForTimeout reports a reconnect. A successful
            ' login leaves by Exit Do, and any other failure reaches Exit Function.
            Do
                Try
                    Console.WriteLine(ftp.Timeout)
                    ftp.Login(userName, userPassword)
                    Exit Do
                Catch objE
                    eRetry = False
                    ' In a Catch block, Err describes the caught exception, which is what
                    ' CheckForTimeout inspects.
                    CheckForTimeout(Err, eRetry)
                    If eRetry = True Then
                        Continue Do
                    End If
                    MessageBox.Show(objE.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                Exit Function
            Loop
            ftp.ConnectMode = FtpConnectMode.PASV
            ftp.TransferType = FtpTransferType.BINARY
            Dim dirObjects As New ArrayList()

            DirList = GetFTPDirectories(Path)
            If DirList Is Nothing Then
                Exit Function
            End If
            Dim objReturn(0) As String
            cnt = 0

            If DirList.Count > 0 Then
                For Each objDirEntry In DirList
                    ' GetFTPDirectories only ever sets "rwfile" or "dir", so the "rofile" test
                    ' never matches entries from it.
                    If objDirEntry.EntryType = "rwfile" Or objDirEntry.EntryType = "rofile" Then
                        ReDim Preserve objReturn(cnt)
                        objReturn(cnt) = objDirEntry.EntryName
                        cnt += 1
                    End If
                Next
            End If
            Return objReturn

        Catch objE
            MessageBox.Show(objE.Message, "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Both branches return bare names. The PC side uses the "*.*" pattern, and the remote side
    ''' keeps only file entries, not folders.
    ''' </summary>
    Public Function GetFileDirectory(ByVal origin As Resource, ByVal pPath As String) As String()
        Dim FileList() As String
        Select Case origin
            Case Resource.RemoteConfig
                FileList = GetFldFileDirectory(pPath)
            Case Resource.PClocal
                FileList = GetPcFileList("*.*", pPath)
        End Select
        Return FileList
    End Function

    ''' <summary>
    ''' Copies inStr into a new array, dropping empty strings and entries that are a lone Cr or a
    ''' lone Lf. For example, {"a", "", vbCr, "b"} gives {"a", "b"}. The ReDim replaces the
    ''' reference taken from inStr, so the input array is not touched. If nothing is kept, outStr is
    ''' a one-element array holding Nothing. Every entry must be non-Nothing, because .Length is
    ''' read on each one.
    ''' </summary>
    Public Sub CollapsString(ByVal inStr() As String, ByRef outStr() As String)
        Dim cnt As Integer
        Dim iStr As String
        outStr = inStr
        cnt = 0
        ReDim outStr(cnt)
        For Each iStr In inStr
            If (iStr.Length > 0) AndAlso (Not (iStr = ControlChars.Cr)) AndAlso (Not (iStr = ControlChars.Lf)) Then
                ReDim Preserve outStr(cnt)
                outStr(cnt) = iStr
                cnt += 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Works like GetFldFileDirectory but keeps "dir" entries. A failed login with no reconnect
    ''' returns Nothing without any message. The "." and ".." entries are already removed by
    ''' GetFTPDirectories.
    ''' </summary>
    Public Function GetFldProjectList(ByVal Path As String) As String()
        Dim DirList As New ArrayList
        Dim eRetry As Boolean
        Dim objE As Exception
        Dim objDirEntry As pDirEntry
        Dim cnt As Integer
        Try
            Do
                Try
                    Console.WriteLine(ftp.Timeout)
                    ftp.Login(userName, userPassword)
                    Exit Do
                Catch objE
                    eRetry = False
                    CheckForTimeout(Err, eRetry)
                    If eRetry = True Then
                        Continue Do
                    End If
                End Try
                Exit Function
            Loop

            ftp.ConnectMode = FtpConnectMode.PASV
            ftp.TransferType = FtpTransferType.BINARY
            Dim dirObjects As New ArrayList()

            DirList = GetFTPDirectories(Path)
            'Dirlist schudk be loades with a list of the pac
            'file names and directories
            If DirList Is Nothing Then
                Exit Function
            End If
            Dim objReturn(0) As String
            cnt = 0

            If DirList.Count > 0 Then
                For Each objDirEntry In DirList
                    If objDirEntry.EntryType = "dir" Then
                        ReDim Preserve objReturn(cnt)
                        objReturn(cnt) = objDirEntry.EntryName
                        cnt += 1
                    End If
                Next
            End If
            Return objReturn
        Catch objE
            MessageBox.Show(objE.Message, "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Acts only when Er.Number is 5. It then marks the link down and asks the user whether to
    ''' reconnect. On Yes it calls connect and sets eRetry to True even if connect failed, so the
    ''' caller's next attempt may fail and prompt again. Any other error number leaves eRetry False.
    ''' </summary>
    Private Sub CheckForTimeout(ByRef Er As ErrObject, ByRef eRetry As Boolean)
        Dim eMsg As String
        eRetry = False
        If Er.Number = 5 Then
            'Connection Timed_Out
            'prompt the user to see if they wish to re_connect
            isConnected = False
            eMsg = "You connection to the controller has timmed out." + ControlChars.CrLf
            eMsg += "Would you like to re-connect to the controller?"
            If MessageBox.Show(eMsg, "Connection Timeout", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                'Reconnect to Controller
                connect(ipAddress)
                eRetry = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' QuitImmediately drops any existing session before the host is set and Connect is called. No
    ''' login is done here, because every helper logs in on its own. Failures are reported, and
    ''' isConnected is set to False instead of raising an error.
    ''' </summary>
    Private Sub connect(ByVal host As String)
        Application.DoEvents()  ' Allow our form to refresh
        ' Connect to the FTP server.
        Try
            ftp.QuitImmediately()
            ftp.RemoteHost = host
            ftp.Connect()
            ftp.ConnectMode = FtpConnectMode.PASV
            ftp.TransferType = FtpTransferType.BINARY
            isConnected = True
        Catch objE As FTPException
            MessageBox.Show(objE.Message & ":" & objE.ReplyCode, "Remote Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isConnected = False
        Catch objE As Exception
            MessageBox.Show(objE.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isConnected = False
        End Try
    End Sub
    ''' <summary>
    ''' Lists Path with ftp.Dir in full form. Each line is split into space-separated tokens: the
    ''' last token becomes the name and the first character of the first token decides the type. A
    ''' line starting "drwxr-xr-x" and ending "robot1" becomes a "dir" entry named robot1. A name
    ''' containing spaces keeps only its last word. Errors show a message and return Nothing.
    ''' </summary>
    Public Function GetFTPDirectories(ByVal Path As String) As ArrayList
        Try
            ' Get the list of files automatically.
            Dim dir() As String
            Dim entry As String
            Dim arr() As String
            Dim name As String
            Dim objDirEntry As pDirEntry
            Dim entryType As String
            Dim cnt As Integer
            cnt = 0
            Try
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FtpConnectMode.PASV
                ftp.TransferType = FtpTransferType.BINARY
            Catch
            End Try
            dir = ftp.Dir(Path, True)
            Dim dirObjects As New ArrayList()
            For Each entry In dir
                If entry.Length() = 0 Then Continue For
                Console.WriteLine(entry)
                arr = dirEntryToArray(entry)
                name = arr(arr.Length() - 1)
                If name = "." OrElse name = ".." Then Continue For
                If arr.Length() = 0 Then Continue For
                objDirEntry = New pDirEntry
                entryType = arr(0)
                Console.WriteLine(entryType)
                ' linux has d for directories, and - for files
                If entryType.Substring(0, 1) = "d" Then
                    objDirEntry.EntryType = "dir"
                Else
                    objDirEntry.EntryType = "rwfile"
                End If
                objDirEntry.EntryName = name
                dirObjects.Add(objDirEntry)
            Next entry
            GetFTPDirectories = dirObjects
        Catch objE As Exception
            MessageBox.Show(objE.Message, "Directory Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ' Takes the ftp client directory listing and separates each item into a 
    ' string array.
    '
    ' @param dirEntry Directory listing item for a file.
    Private Function dirEntryToArray(ByVal dirEntry As String) As String()
        Dim arr(0) As String
        If dirEntry.Length() = 0 Then Return arr
        Dim tmp() As String = dirEntry.Split(" "c)
        Dim i As Integer
        Dim len As Integer = 0
        For i = 0 To tmp.Length() - 1
            If tmp(i).Length() = 0 Then Continue For
            ReDim Preserve arr(len)
            arr(len) = tmp(i)
            len += 1
        Next i
        dirEntryToArray = arr
    End Function
    ''' <summary>
    ''' Returns the file text without trailing CR/LF, or "" when the transfer fails with an error
    ''' that is not an FTP reply. FTP replies are thrown, reply 550 after the third try.
    ''' </summary>
    Public Function FtpGetFile(ByVal FilePath As String) As String
        Dim FData As String = ""
        Dim Fname As String
        Dim iRetry As Integer = 0

        Do
            Try
                Dim reader As StreamReader
                Fname = FilePath
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FtpConnectMode.PASV
                ftp.TransferType = FtpTransferType.BINARY

                ' The download overwrites gpl.tmp, the same local file that FtpPutFile uploads
                ' from, so two transfers at once would clash.
                ftp.Get("gpl.tmp", Fname)
                ' Display the document.
                reader = File.OpenText("gpl.tmp")
                FData = reader.ReadToEnd
                ' Close the reader.
                reader.Close()
                FData = FData.TrimEnd(ControlChars.CrLf)
                Return FData
            Catch objE As FTPException
                ' Reply 550 is tried three times in all, with 750 ms between tries. The third, and
                ' any other reply, is rethrown to the caller.
                If objE.ReplyCode = 550 Then
                    iRetry += 1
                    If iRetry < 3 Then
                        System.Threading.Thread.Sleep(750)
                    Else
                        Throw objE
                    End If
                Else
                    Throw objE
                End If
            Catch objE As System.Exception
                ' After a reconnect the 550 counter restarts from zero. Without a reconnect the
                ' loop exits and FData, still "", is returned.
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    iRetry = 0
                Else
                    Exit Do
                End If
            End Try
        Loop
        Return FData
    End Function


    ''' <summary>
    ''' Returns True once the helper returns, not when deletion is confirmed, since both helpers
    ''' report their own errors. False comes only from an exception that escapes a helper, or from
    ''' an unknown origin.
    ''' </summary>
    Public Function RemoveFile(ByVal origin As Resource, ByVal fileName As String) As Boolean
        Try
            Select Case origin
                Case Resource.PClocal
                    Call PcRemoveFile(fileName, False)
                    Return True
                Case Resource.RemoteConfig
                    Call FtpRemoveFile(fileName, False)
                    Return True
            End Select
        Catch objE As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' FtpAddFolder rethrows a third 550 reply, and that exception is turned into False here.
    ''' </summary>
    Public Function AddFolder(ByVal origin As Resource, ByVal filePath As String) As Boolean
        Try
            Select Case origin
                Case Resource.PClocal
                    Return PcAddFolder(filePath)
                Case Resource.RemoteConfig
                    Return FtpAddFolder(filePath)
            End Select
        Catch objE As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' CreateDirectory builds any missing parent folders and does not fail when the folder already
    ''' exists, so True is returned in that case too.
    ''' </summary>
    Public Function PcAddFolder(ByVal filePath As String) As Boolean

        Try
            Directory.CreateDirectory(filePath)
            Return True
        Catch objE As Exception
            Return False  'object can not be instantiated
        End Try
    End Function
    ''' <summary>
    ''' A third 550 from FtpRemoveFolder is caught here as False. Failures on the PC side are shown
    ''' by PcRemoveFolder itself, and True is still returned.
    ''' </summary>
    Public Function RemoveFolder(ByVal origin As Resource, ByVal folderName As String) As Boolean
        Try
            Select Case origin
                Case Resource.PClocal
                    Call PcRemoveFolder(folderName, False)
                    Return True
                Case Resource.RemoteConfig
                    Call FtpRemoveFolder(folderName, False)
                    Return True
            End Select
        Catch objE As Exception
            Return False
        End Try

    End Function
    Public Sub PcRemoveFolder(ByVal folderName As String, ByVal promptUser As Boolean)
        Try
            ' Directory.Delete without the recursive flag fails on a folder that is not empty, and
            ' that failure ends up in the message box.
            Directory.Delete(folderName)
        Catch objFileNotFoundException As Exception
            MessageBox.Show(objFileNotFoundException.Message, "Error Removing Folder", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' A trailing "/" is trimmed before MkDir, so "cfg/new/" becomes "cfg/new". Reply 550 is tried
    ''' three times with 500 ms between tries, and the third is rethrown. Any other FTP reply
    ''' returns False without a message. Other errors go to the timeout check, where a reconnect
    ''' resets the count and loops again.
    ''' </summary>
    Public Function FtpAddFolder(ByVal foldername As String) As Boolean
        Dim iRetry As Integer = 0
        Do
            Try
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FtpConnectMode.PASV
                ftp.TransferType = FtpTransferType.BINARY
                foldername = foldername.TrimEnd("/")
                ftp.MkDir(foldername)
                Return True
            Catch objE As FTPException
                If objE.ReplyCode = 550 Then
                    iRetry += 1
                    If iRetry < 3 Then
                        System.Threading.Thread.Sleep(500)
                    Else
                        Throw objE
                    End If
                Else
                    Exit Do
                End If
            Catch objE As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    iRetry = 0
                Else
                    MessageBox.Show(objE.Message, "Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Do
                End If
            End Try
        Loop
        Return False
    End Function
    ''' <summary>
    ''' Uses the same retry pattern as FtpAddFolder. Any FTP reply other than 550 ends the loop
    ''' silently, so the caller cannot tell whether the folder was removed.
    ''' </summary>
    Public Sub FtpRemoveFolder(ByVal folderName As String, ByVal promptUser As Boolean)
        Dim iRetry As Integer = 0
        Application.DoEvents()  ' Allow our form to refresh
        ' Routine for removing a folder through FTP
        Do
            Try
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FtpConnectMode.PASV
                ftp.TransferType = FtpTransferType.BINARY
                ftp.RmDir(folderName)
                Exit Do
            Catch objE As FTPException
                If objE.ReplyCode = 550 Then
                    iRetry += 1
                    If iRetry < 3 Then
                        System.Threading.Thread.Sleep(500)
                    Else
                        Throw objE
                    End If
                Else
                    Exit Do
                End If
            Catch objE As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    iRetry = 0
                Else
                    MessageBox.Show(objE.Message, "Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Do
                End If
            End Try
        Loop
    End Sub
    ''' <summary>
    ''' The text goes to gpl.tmp through WriteLine, so one line terminator follows the trimmed data,
    ''' and that file is then uploaded to Fname. Non-550 FTP errors and other errors ask the user
    ''' whether to retry, pausing 1 s before each retry, and these retries have no limit. A No
    ''' answer ends the loop without raising an error.
    ''' </summary>
    Public Sub FtpPutFile(ByVal FilePath As String, ByVal FileName As String, ByVal FileData As String)
        Dim objFile As System.IO.StreamWriter
        Dim Fname As String
        Dim iRetry As Integer = 0
        Dim rslt As DialogResult

        Do
            Try
                ' FilePath must end with a separator because it is joined to FileName directly.
                Fname = FilePath & FileName
                objFile = File.CreateText("gpl.tmp")
                FileData = FileData.TrimEnd(ControlChars.CrLf)
                objFile.WriteLine(FileData)
                objFile.Close()
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FtpConnectMode.PASV
                ftp.TransferType = FtpTransferType.BINARY
                ftp.Put("gpl.tmp", Fname)
                Exit Do
            Catch ftpE As FTPException
                objFile.Close()
                ' Reply 550 is tried three times in all. The third is rethrown to the caller.
                If ftpE.ReplyCode = 550 Then
                    iRetry += 1
                    If iRetry < 3 Then
                        Console.WriteLine("FtpPutFile: Retry")
                        System.Threading.Thread.Sleep(750)
                        Continue Do
                    Else
                        Throw ftpE
                    End If
                Else

                    rslt = MessageBox.Show(ftpE.Message & " :" & ftpE.ReplyCode _
                                        & ControlChars.CrLf & "Retry Operation ?", _
                                        "File Transfer Error", _
                                         MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Error)
                    If rslt = DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)
                        Continue Do
                    End If
                End If
                iRetry = 0
                Exit Do
            Catch objE As Exception
                If Not objFile Is Nothing Then
                    objFile.Close()
                End If
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    iRetry = 0
                Else
                    rslt = MessageBox.Show(objE.Message _
                                        + ControlChars.CrLf + "Retry Operation ?", _
                                        "File Transfer Error", _
                                         MessageBoxButtons.YesNo, _
                                        MessageBoxIcon.Error)
                    If rslt = DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)
                    Else
                        Exit Do
                    End If
                End If

            End Try
        Loop

    End Sub
    ''' <summary>
    ''' Prompts first only when promptUser is True. File.Delete does not throw for a file that does
    ''' not exist. On an error, Retry loops again, while Abort and Ignore both end the loop.
    ''' </summary>
    Public Sub PcRemoveFile(ByVal FilePath As String, ByVal promptUser As Boolean)
        Do
            Try
                If promptUser Then
                    Dim promptMsg As String = "This will remove the file from the controller" + ControlChars.CrLf
                    promptMsg &= "permanetly and cannot be undone." + ControlChars.CrLf
                    promptMsg &= "Are you sure you want to remove the file:" + ControlChars.CrLf
                    promptMsg &= FilePath + "?"
                    If MessageBox.Show(promptMsg, "Are you sure?", MessageBoxButtons.YesNo, _
                            MessageBoxIcon.Exclamation) <> DialogResult.Yes Then
                        ' Exit sub if the user pressed NO.
                        Exit Sub
                    End If
                End If
                File.Delete(FilePath)
                Exit Do
            Catch objE As Exception
                ' Err.Description carries the message of the exception just caught.
                Dim dR As DialogResult = MessageBox.Show(Err.Description, "Delete Failed", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Error)
                If dR = DialogResult.Retry Then
                    Continue Do
                ElseIf dR = DialogResult.Abort Then
                    Exit Do
                End If

            End Try
            Exit Do
        Loop
100:
    End Sub

    ''' <summary>
    ''' Logs in and sets passive mode on every attempt, but never sets the transfer type. Because
    ''' the prompt is inside the loop, a retry after reconnect asks the user again. Replies 257 and
    ''' 550 are treated as finished after a 750 ms pause with no message, so a missing file passes
    ''' silently. Other replies are shown and end the loop.
    ''' </summary>
    Public Sub FtpRemoveFile(ByVal FilePath As String, ByVal promptUser As Boolean)
        Application.DoEvents()  ' Allow our form to refresh
        ' Routine for removing a file through FTP
        Do
            Try
                Dim FName As String
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FtpConnectMode.PASV
                FName = FilePath
                If promptUser Then
                    Dim promptMsg As String = "This will remove the file from the controller" + ControlChars.CrLf
                    promptMsg &= "permanetly and cannot be undone." + ControlChars.CrLf
                    promptMsg &= "Are you sure you want to remove the file:" + ControlChars.CrLf
                    promptMsg &= FName + "?"
                    If MessageBox.Show(promptMsg, "Are you sure?", MessageBoxButtons.YesNo, _
                            MessageBoxIcon.Exclamation) <> DialogResult.Yes Then
                        ' Exit sub if the user pressed NO.
                        Exit Sub
                    End If
                End If
                ftp.Delete(FName)
                Exit Do
            Catch objE As FTPException
                If objE.ReplyCode = 257 Or objE.ReplyCode = 550 Then
                    System.Threading.Thread.Sleep(750)
                    Exit Do
                Else
                    MessageBox.Show(objE.Message & ":" & objE.ReplyCode, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Do
                End If
            Catch objE As System.Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err, eRetry)
                If eRetry Then
                    ' Each reconnect loops again with no cap on attempts, so only the user's
                    ' answer to the timeout prompt ends the cycle.
                    Continue Do
                Else
                    MessageBox.Show(objE.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Do
                End If
            End Try
        Loop
    End Sub
End Module
