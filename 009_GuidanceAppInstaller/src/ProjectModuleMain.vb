Imports TcpGplEdit
Imports System.Threading
Imports System.Windows.Forms
Imports EnterpriseDT.Net.Ftp


''' <summary> Global module for TCP/IP FTP communication with the robot </summary>
Module ProjectModuleMain

    Public gProcess As GuidanceInstall
    Public GPLComm As Communications
    Public isConnected As Boolean = False
    Public ipAddress As String = ""
    ''' <summary>
    ''' One FTPClient is shared by every remote routine here, so each one logs in again and resets
    ''' the transfer modes before its own command.
    ''' </summary>
    Public ftp As New EnterpriseDT.Net.Ftp.FTPClient()
    Public ReadCommand As Boolean = True

    Public IsDebugOn As Boolean = True

    ''' <summary>
    ''' The modes fall into three groups: PC, controller flash and controller memory. The IO
    ''' routines switch on the group, and RemoteFTP matches no case in any of them, so such calls
    ''' fall through to their defaults.
    ''' </summary>
    Public Enum Resource As Integer
        PClocal ' = 0
        RemoteFlash ' = 1
        RemoteMemory  ' = 2
        PFileLocal ' = 3
        PFileFlash '= 4
        PFileMemory ' = 5
        CFileLocal  ' = 6
        CFileFlash  ' = 7
        CFileMemory  ' = 8
        RemoteFTP   ' = 9
    End Enum

    '=============================================================================== General IO
    ' Purpose:  -- add a file to one of the Resources, outbound or inbound
    ' Inputs:   -- Resource specifies the location to read the file from
    '           -- FPath is the path or directory name for the file
    '           -- FName is the name of the new file to put
    '           -- FData is a string containing the data to put in the new file
    ' Returns:
    ' Calls:
    ' Modification history:
    ' 3-6-08   Added a check to remove extra cr/lf from end of file when saving
    '================================================================================ PutFile()
    Sub PutFile(ByVal mode As Resource, ByVal Fpath As String, ByVal FName As String, ByVal FData As String)

        ' Local modes open Fpath + FName directly, so Fpath must end with a separator. Remote
        ' modes hand the data to FtpPutFile.
        Select Case mode
            Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                Dim sw As IO.StreamWriter
                sw = IO.File.CreateText(Fpath + FName)

                ' make sure we only save one cr/lf at the end of the file
                If FData IsNot Nothing Then
                    ' Trailing CR and LF characters are stripped and exactly one CrLf is added
                    ' back, so "abc" & CrLf & CrLf is saved as "abc" & CrLf. Nothing FData writes
                    ' an empty file.
                    FData = FData.TrimEnd(ControlChars.Cr, ControlChars.Lf)
                    FData &= ControlChars.CrLf
                End If

                sw.Write(FData)
                sw.Close()
            Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                FtpPutFile(Fpath, FName, FData)

                ' Only flash writes pause 400 ms, with messages pumped on both sides so the window
                ' keeps repainting during the wait.
                Windows.Forms.Application.DoEvents()
                Thread.Sleep(400)
                Windows.Forms.Application.DoEvents()
            Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                FtpPutFile(Fpath, FName, FData)
        End Select

    End Sub
    '======================================================================================= GetFile
    Sub GetFile(ByVal mode As Resource, ByVal FPath As String, ByRef FData As String)
        Dim sr As IO.StreamReader

        ' PClocal and the Remote modes match no case, so FData keeps its incoming value and is
        ' still trimmed below.
        Select Case mode
            Case Resource.PFileLocal, Resource.CFileLocal
                ' For local reads FPath is the full file path, not path and name given separately
                ' as in PutFile.
                sr = IO.File.OpenText(FPath)
                FData = sr.ReadToEnd()
                sr.Close()
            Case Resource.PFileFlash, Resource.CFileFlash
                FData = FtpGetFile(FPath)
            Case Resource.PFileMemory, Resource.CFileMemory
                FData = FtpGetFile(FPath)

        End Select
        ' The result never ends in CR or LF. PutFile adds one CrLf back on save, so a load and
        ' save round trip does not add blank lines.
        If FData IsNot Nothing Then
            ' make sure we only have one cr/lf at the end of the file,
            ' if someone edits and saves a file, it could have multiple lf/cr
            FData = FData.TrimEnd(ControlChars.Cr, ControlChars.Lf)
        End If
    End Sub

    '========================== PC Directory Routines =========================================
    ' Purpose:  -- gives a list of sub-folders for the specified path
    '=============================================== GetPcDirectoryList()
    Function GetPcDirectoryList(ByVal Path As String) As String()
        ' On any error the message is shown and Nothing is returned, so callers must test for
        ' Nothing. Entries are full paths.
        Try
            Return IO.Directory.GetDirectories(Path)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Directory Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return Nothing
    End Function

    '=============================================== GetPcFileDirectory
    ' Purpose:  -- gives a list of all files in the current path
    Function GetPcFileDirectory(ByVal WildCard As String, ByVal Path As String) As String()
        Dim s() As String = Nothing
        Try
            ' get a directory listing of files
            s = IO.Directory.GetFiles(Path, WildCard)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Directory Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try

        ' pare off the path and filename is any
        For i As Integer = 0 To s.Length - 1
            Dim b() As String = s(i).Split("\"c, "/"c)
            s(i) = b(b.Length - 1)
        Next

        Return s
    End Function

    '================================================================= GetNameFromPath
    ' Purpose:  -- returns just the filename at the end of a path or filepath    
    Function GetNameFromPath(ByVal PathOrFile As String) As String
        Dim Fname As String = ""
        ' Trailing slashes are removed first so a folder path yields its last folder name, so
        ' "/flash/proj/" gives "proj".
        PathOrFile = PathOrFile.TrimEnd("\"c)
        PathOrFile = PathOrFile.TrimEnd("/"c)

        Dim s() As String
        Dim splitchar(1) As Char
        splitchar(0) = "\"c
        splitchar(1) = "/"c
        s = PathOrFile.Split(splitchar)

        Fname = s(s.Length - 1)
        Return Fname
    End Function

    '=============================================================== GetPathfromName
    ' Purpose:  -- return the path from a filename or path    
    Function GetPathFromName(ByVal PathOrFile As String) As String
        Dim Path As String = ""
        Dim splitchar(1) As Char
        PathOrFile = PathOrFile.TrimEnd("\"c)
        PathOrFile = PathOrFile.TrimEnd("/"c)

        splitchar(0) = "\"c
        splitchar(1) = "/"c

        Dim s() As String
        Dim i As Integer
        s = PathOrFile.Split(splitchar)

        Path = ""
        ' Every segment but the last is rejoined with backslashes and always ends in one, so
        ' "a/b/c.txt" gives "a\b\". A bare name gives "".
        If s.Length > 1 Then
            For i = 0 To s.Length - 2
                Path &= s(i) & "\"
            Next i
        End If

        Return Path
    End Function

    '====================================================================================================== GetFTPFileDirectory
    ' Purpose:  -- gets a list of files in the current FTP Server path
    '           -- the specified path should not be a leading or trailing '/' or '\'
    Function GetFldFileDirectory(ByVal Path As String) As String()

        Dim dirList As New ArrayList
        Try
            ' Login is repeated only when CheckForTimeout reconnects after the user agrees. Any
            ' other failure shows the message and returns Nothing.
            While (True)
                Try
                    Console.WriteLine(ftp.Timeout)
                    ftp.Login(userName, userPassword)
                    Exit While
                Catch ex As Exception
                    Dim eRetry As Boolean = False
                    CheckForTimeout(Err(), eRetry)

                    If eRetry Then Continue While
                    MessageBox.Show(ex.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Function
                End Try
            End While

            ftp.ConnectMode = FTPConnectMode.PASV
            ftp.TransferType = FTPTransferType.BINARY

            ' get a directory listing of files
            Dim dl As New ArrayList
            dirList = GetFTPDirectories(Path)

            ' FileList starts with one empty slot, so a folder with no files returns a one-element
            ' array holding Nothing, not an empty array.
            Dim FileList(0) As String
            Dim i As Integer = 0
            ' A Nothing list from GetFTPDirectories throws here and lands in the outer Catch,
            ' which shows a message and returns Nothing.
            If dirList.Count > 0 Then
                For Each entry As pDirEntry In dirList
                    ' GetFTPDirectories only produces "dir" or "rwfile", so the "rofile" test
                    ' never matches entries built there.
                    If entry.EntryType = "rwfile" Or entry.EntryType = "rofile" Then
                        ReDim Preserve FileList(i)
                        FileList(i) = entry.EntryName
                        i += 1
                    End If
                Next
            End If
            Return FileList

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return Nothing
    End Function

    '====================================================== GetFileDirectory
    ' Purpose:  -- get a list of files from one of the Resource areas, based on the mode specified
    Function GetFileDirectory(ByVal origin As Resource, ByVal pPath As String) As String()
        dlgStt.SetStatus = "Please Stand By ..."
        Dim Files() As String = Nothing
        ' RemoteFTP matches no case and returns Nothing.
        Select Case origin
            Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash
                Files = GetFldFileDirectory(pPath)
            Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                Files = GetPcFileDirectory("*.*", pPath)
            Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                Files = GetFldFileDirectory(pPath)
        End Select
        Return Files
    End Function


    '====================================================================================================== GetProjList()        
    Function GetFldProjectList(ByVal Path As String) As String()

        Dim dirList As New ArrayList
        Try

            ' Same login retry as GetFldFileDirectory, but a declined or failed login returns
            ' Nothing without a message.
            While (True)
                Try
                    Console.WriteLine(ftp.Timeout)
                    ftp.Login(userName, userPassword)
                    Exit While
                Catch ex As Exception
                    Dim eRetry As Boolean = False
                    CheckForTimeout(Err(), eRetry)

                    If eRetry Then Continue While
                    Exit Function
                End Try
            End While

            ftp.ConnectMode = FTPConnectMode.PASV
            ftp.TransferType = FTPTransferType.BINARY

            Dim dl As New ArrayList
            dirList = GetFTPDirectories(Path)

            ' if the directory list is nothing, an error probably occured
            If dirList Is Nothing Then
                Exit Function
            End If

            ' As with FileList, no folders yields one element holding Nothing.
            Dim ProjList(0) As String
            Dim i As Integer = 0
            If dirList.Count > 0 Then
                For Each entry As pDirEntry In dirList
                    If entry.EntryType = "dir" Then
                        ReDim Preserve ProjList(i)
                        ProjList(i) = entry.EntryName
                        i += 1
                    End If
                Next
            End If
            Return ProjList

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Communication Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return Nothing
    End Function

    '======================= Global dealing with timeout issue ================================
    Private Sub CheckForTimeout(ByRef Er As ErrObject, ByRef eRetry As Boolean)
        Dim msg As String

        eRetry = False
        ' if a Timeout occurs, the value of Err() will change, let's ask the host if they want to 
        ' re-connect
        Select Case Er.Number
            Case 5
                ' Cleared before asking so the flag stays False when the user declines.
                isConnected = False

                msg = "You connection to the controller has timmed out." & ControlChars.CrLf
                msg &= "Would you like to re-connect to the controller?"
                If MessageBox.Show(msg, "Connection Timeout", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    connect(ipAddress)
                    eRetry = True
                End If
        End Select
    End Sub

    Private Sub connect(ByVal host As String)

        System.Windows.Forms.Application.DoEvents()
        Try
            ' Any old session is dropped first so the shared client can be pointed at the host
            ' again.
            ftp.QuitImmediately()
            ftp.RemoteHost = host
            ftp.Connect()

            ftp.ConnectMode = FTPConnectMode.PASV
            ftp.TransferType = FTPTransferType.BINARY
            ' Only Connect is done here. The login happens later, inside each FTP routine.
            isConnected = True

        Catch fe As FTPException
            MessageBox.Show(fe.Message + ":" & fe.ReplyCode, "Remote Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isConnected = False
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isConnected = False
        End Try
    End Sub

    '================================================================================ GetFTPDirectories
    Function GetFTPDirectories(ByVal Path As String) As ArrayList

        Try
            Dim et As Integer = 0

            ' Login failures are swallowed because the callers shown log in just before. A real
            ' connection problem surfaces from Dir below.
            Try
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
            Catch ex As Exception
            End Try

            ' The full listing returns raw server lines, which are parsed below by splitting on
            ' spaces.
            Dim dirlist() As String = ftp.Dir(Path, True)
            Dim dirEntries As New ArrayList

            For Each de As String In dirlist
                ' eliminate any blank lines
                If de.Length = 0 Then Continue For

                Console.WriteLine(de)

                ' break up the directory entry into an array
                Dim dea() As String = dirEntryToArray(de)

                ' handle the filename last on the line
                ' if the filename is a single dot, skip it
                Dim fname As String = dea(dea.Length - 1)
                If fname = "." Then Continue For
                If fname = ".." Then Continue For

                ' if there are no elements, skip it
                If dea.Length = 0 Then Continue For

                ' parse each line into a pDirEntry: Type, Name, Size, Attribute ,DateTime
                Dim dirEntry As New pDirEntry
                ' Only the first character of the permission field is read: "d" marks a folder and
                ' everything else is recorded as "rwfile". Size and attributes stay 0.
                Dim atts As String = dea(0)

                Console.WriteLine(atts)
                If atts.Substring(0, 1) = "d" Then
                    dirEntry.EntryType = "dir"
                Else
                    dirEntry.EntryType = "rwfile"
                End If

                dirEntry.EntryName = fname

                ' Add to the end of the arraylist
                dirEntries.Add(dirEntry)

            Next

            Return dirEntries

        Catch ex As Exception
        End Try

        ' Any error returns Nothing, which callers must test before use.
        Return Nothing
    End Function

    ' convert a string of multiple characters to display into a array of strings
    Private Function dirEntryToArray(ByVal dirEntry As String) As String()

        Dim xNum As Integer = 0
        Dim n As Integer

        ' split the directory entry into the various attributes
        Dim ArrayDir(0) As String
        Dim SplitAt(0) As String
        ' Runs of spaces give empty fields from Split, and these are dropped, so "drwx  1 a" gives
        ' {"drwx","1","a"}. An empty line returns one element holding Nothing.
        If dirEntry.Length <> 0 Then
            SplitAt = dirEntry.Split(CChar(" "))

            For n = 0 To SplitAt.Length - 1
                If SplitAt(n).Length = 0 Then Continue For
                ReDim Preserve ArrayDir(xNum)
                ArrayDir(xNum) = SplitAt(n)
                xNum = xNum + 1
            Next
        End If

        Return ArrayDir

    End Function

    '=============================================================== FTP RELATED ROUTINES ====

    '### Reads file from v+ controller at 192.168.0.10:2429 and returns it as a
    '### string.  The V+ file system is controlled by v+ server running on the 
    '### controller.
    Function FtpGetFile(ByVal FilePath As String) As String
        Dim C As Integer = 0

        ' The remote file is always downloaded to gpl.tmp in the current directory and read back,
        ' overwriting that local file on every call.
        Const strFileFromVPLUS As String = "gpl.tmp"

        dlgStt.SetStatus = "Retrieving file: " & FilePath & ControlChars.CrLf & "Please Stand By ..."

        ' its possible that a PUT finished after the last GET, and we may not be able to open
        ' the remote file (Error 550, Permission denied) so retry the file get for a little while
        While (True)
            Try
                ' Download a file to this host
                Dim srcfilename As String = FilePath
                Dim sr As IO.StreamReader
                Dim d As String = ""

                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
                ftp.Get(strFileFromVPLUS, srcfilename)

                ' read that file to get the contents
                sr = IO.File.OpenText(strFileFromVPLUS)

                ' read the entire file for easy parsing
                d = sr.ReadToEnd()
                sr.Close()
                d = d.TrimEnd(ControlChars.Cr, ControlChars.Lf)

                Return d

            Catch ex As EnterpriseDT.Net.Ftp.FTPException
                'ERROR 550 Permission Denied - once the out of memory is fixed, this is no longer a problem
                ' at this point we can't get write the file so let try again after some time.
                If ex.ReplyCode = 550 Then
                    C += 1
                    If C < 3 Then
                        System.Threading.Thread.Sleep(750)
                        Continue While
                    End If
                End If
                ' The third 550 reply, and any other FTP reply, is passed to the caller.
                Throw ex
            Catch ex2 As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err(), eRetry)

                If eRetry Then
                    ' The 550 counter restarts after a reconnect.
                    C = 0
                    Continue While
                End If

                ' Non-FTP errors without a reconnect are passed to the caller.
                Throw ex2
            End Try
        End While

        Return ""
    End Function

    '======================================================================== RemoveFile()
    ' Purpose:  -- removes a file from the selected resource
    ' Inputs:   -- origin specifies the resource to delete from
    '           -- fileName is the name of the file to delete
    Function RemoveFile(ByVal origin As Resource, ByVal fileName As String) As Boolean
        ' The helpers show their own errors and do not throw, so True means the delete was issued,
        ' not that the file is gone.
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
        Return False
    End Function

    '============================================================================ AddFolder()
    ' Purpose:  -- adds a new folder to the specified resource
    Function AddFolder(ByVal origin As Resource, ByVal filePath As String) As Boolean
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
        Return False
    End Function
    '========================================================================== PcAddFolder()
    Function PcAddFolder(ByVal filePath As String) As Boolean
        Try
            IO.Directory.CreateDirectory(filePath)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '========================================================================= RemoveFolder()
    Function RemoveFolder(ByVal origin As Resource, ByVal folderName As String) As Boolean
        Try
            ' CFile modes match no case here and return False.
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
        Return False
    End Function
    '========================================================================== PcRemoveFolder()
    Sub PcRemoveFolder(ByVal folderName As String, ByVal promptUser As Boolean)
        Try
            ' The delete is not recursive, so a folder that still holds entries fails. The error
            ' is shown, not thrown.
            IO.Directory.Delete(folderName)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Removing Folder", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '========================================================================== FtpAddFolder()
    Function FtpAddFolder(ByVal foldername As String) As Boolean
        Dim C As Integer = 0

        dlgStt.SetStatus = "Creating Folder: " & foldername & ControlChars.CrLf & "Please Stand By ..."
        Application.DoEvents()
        ' its possible that a PUT finished after the last GET, and we may not be able to open
        ' the remote file (Error 550, Permission denied) so retry the file get for a little while
        While (True)
            Try
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY

                foldername = foldername.TrimEnd("/"c, "\"c)
                ftp.MkDir(foldername)
                Return True

            Catch ex As EnterpriseDT.Net.Ftp.FTPException
                'ERROR 550 Permission Denied - once the out of memory is fixed, this is no longer a problem
                ' at this point we can't get write the file so let try again after some time.
                If ex.ReplyCode = 550 Then
                    C += 1
                    If C < 1 Then
                        System.Threading.Thread.Sleep(500)
                        Continue While
                    Else
                        Throw ex
                    End If
                End If
                Exit While
            Catch ex2 As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err(), eRetry)
                If eRetry Then
                    C = 0
                    Continue While
                End If

                MessageBox.Show(ex2.Message, "Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Exit While

            End Try
        End While

        Return False
    End Function

    '========================================================================== FtpRemoveFolder()
    Sub FtpRemoveFolder(ByVal folderName As String, ByVal promptUser As Boolean)
        Dim C As Integer = 0

        dlgStt.SetStatus = "Removing Folder: " & folderName & ControlChars.CrLf & "Please Stand By ..."
        Application.DoEvents()
        ' its possible that a PUT finished after the last GET, and we may not be able to open
        ' the remote file (Error 550, Permission denied) so retry the file get for a little while
        While (True)
            Try
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY

                ftp.RmDir(folderName)

                Exit While

            Catch ex As EnterpriseDT.Net.Ftp.FTPException
                'ERROR 550 Permission Denied - once the out of memory is fixed, this is no longer a problem
                ' at this point we can't get write the file so let try again after some time.
                If ex.ReplyCode = 550 Then
                    C += 1
                    If C < 3 Then
                        System.Threading.Thread.Sleep(500)
                        Continue While
                    Else
                        Throw ex
                    End If
                End If
                ' Other FTP errors end the loop without a message.
                Exit While
            Catch ex2 As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err(), eRetry)
                If eRetry Then
                    C = 0
                    Continue While
                End If

                MessageBox.Show(ex2.Message, "Transfer Error", MessageBoxButtons.OK, MessageBoxIcon.Error)

                Exit While

            End Try
        End While

    End Sub

    '### Writes file given path, name, mode into v+ file system.  Caller
    '### waits until operation sucessfully completes, otherwise throws and exception.
    '### copy local text file to remote /gpl dir, create/overwrite existing file    
    Sub FtpPutFile(ByVal FilePath As String, ByVal FileName As String, ByVal FileData As String)

        Dim C As Integer = 0
        Dim sw As IO.StreamWriter = Nothing

        dlgStt.SetStatus = "Writing file: " & FilePath & FileName & ControlChars.CrLf & "Please Stand By ..."
        Application.DoEvents()
        ' its possible that a PUT finished after the last GET, and we may not be able to open
        ' the remote file (Error 550, Permission denied) so retry the file get for a little while
        While (True)
            Try
                Dim srcfilename As String = FilePath & FileName

                ' write the string to a local file
                sw = IO.File.CreateText("gpl.tmp")

                ' make sure we only write out one cr / lf pair
                FileData = FileData.TrimEnd(ControlChars.Cr, ControlChars.Lf)
                ' WriteLine adds back exactly one line ending after the trim.
                sw.WriteLine(FileData)
                sw.Close()

                ' save the local file to remote (FTP) server
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
                ftp.Put("gpl.tmp", srcfilename)
                Exit While

            Catch ex As EnterpriseDT.Net.Ftp.FTPException
                sw.Close()
                'ERROR 550 Permission Denied - once the out of memory is fixed, this is no longer a problem
                ' at this point we can't get write the file so let try again after some time.
                If ex.ReplyCode = 550 Then
                    C += 1
                    If C < 3 Then
                        Console.WriteLine("FtpPutFile: Retry")
                        System.Threading.Thread.Sleep(750)
                        Continue While
                    End If
                Else
                    ' Other FTP errors let the user retry after a 1 s pause. Answering No passes
                    ' the error to the caller.
                    If MessageBox.Show(ex.Message + " :" & ex.ReplyCode & ControlChars.CrLf & "Retry Operation ?", "File Transfer Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)
                        Continue While
                    End If
                End If

                Throw ex
            Catch ex2 As Exception
                If sw IsNot Nothing Then sw.Close()
                Dim eretry As Boolean

                eretry = False
                ' A reconnect restarts the 550 counter and repeats the upload.
                CheckForTimeout(Err(), eretry)
                If eretry Then
                    C = 0
                    Continue While
                End If

                If MessageBox.Show(ex2.Message & ControlChars.CrLf & "Retry Operation ?", "File Transfer Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                    Console.WriteLine("FtpPutfile: Retry")
                    System.Threading.Thread.Sleep(1000)
                    Continue While
                End If
            End Try
            Exit While
        End While
    End Sub
    '### Reads file from v+ controller at 192.168.0.10:2429 and stores it
    '### under the given local name.  The V+ file system is controlled by v+ server running on the 
    '### controller.  Because the file size is variable, file reads may 
    '### return partial packets of data.  This routine will block until all the
    '### data has been read into the buffer.
    Function FtpGetDirect(ByVal LocalName As String, ByVal RemoteName As String) As Integer
        ' Returns 0 on success and -1 on any FTP error. Other errors are rethrown unless the user
        ' reconnects.
        Dim strFileFromVPLUS As String = ""
        Dim C As Integer = 0
        Dim RetReply As Integer = 0

        ' its possible that a PUT finished after the last GET, and we may not be able to open
        ' the remote file (Error 550, Permission denied) so retry the file get for a little while

        While (True)
            Try
                ' Download a file to this host
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                ftp.TransferType = FTPTransferType.BINARY
                ftp.Get(LocalName, RemoteName)

                RetReply = 0

            Catch ex As EnterpriseDT.Net.Ftp.FTPException
                RetReply = -1

                'ERROR 550 Permission Denied - once the out of memory is fixed, this is no longer a problem
                ' at this point we can't get write the file so let try again after some time.
                If ex.ReplyCode = 550 Then
                    C += 1
                    If C < 1 Then
                        System.Threading.Thread.Sleep(750)
                        Continue While
                    End If
                End If
            Catch ex2 As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err(), eRetry)

                If eRetry Then
                    C = 0
                    Continue While
                End If

                RetReply = -1

                Throw ex2
            End Try

            Exit While
        End While

        Return RetReply

    End Function

    '### Writes file given path, name, mode into v+ file system.  Caller
    '### waits until operation sucessfully completes, otherwise throws and exception.
    '### copy local text file to remote /gpl dir, create/overwrite existing file    
    Sub FtpPutDirect(ByVal SrcPath As String, ByVal DestPath As String, ByVal FileName As String)

        Dim C As Integer = 0

        dlgStt.SetStatus = "Writing file: " & SrcPath & FileName & ControlChars.CrLf & "Please Stand By ..."
        Application.DoEvents()
        ' its possible that a PUT finished after the last GET, and we may not be able to open
        ' the remote file (Error 550, Permission denied) so retry the file get for a little while
        While (True)
            Try
                ' save the local file to remote (FTP) server
                ftp.Login(userName, userPassword)
                ftp.Put(SrcPath & FileName, DestPath & FileName)
                Exit While

            Catch ex As EnterpriseDT.Net.Ftp.FTPException
                'ERROR 550 Permission Denied - once the out of memory is fixed, this is no longer a problem
                ' at this point we can't get write the file so let try again after some time.
                If ex.ReplyCode = 550 Then
                    C += 1
                    If C < 3 Then
                        Console.WriteLine("FtpPutFile: Retry")
                        System.Threading.Thread.Sleep(750)
                        Continue While
                    End If
                Else
                    If MessageBox.Show(ex.Message + " :" & ex.ReplyCode & ControlChars.CrLf & "Retry Operation ?", "File Transfer Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)
                        Continue While
                    End If
                End If

                Throw
            Catch ex2 As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err(), eRetry)
                If eRetry Then
                    C = 0
                    Continue While
                End If

                If MessageBox.Show(ex2.Message & ControlChars.CrLf & "Retry Operation ?", "File Transfer Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                    Console.WriteLine("FtpPutfile: Retry")
                    System.Threading.Thread.Sleep(1000)
                    Continue While
                End If
                Throw
            End Try
            Exit While
        End While
    End Sub

    '### Writes file given path, name, mode into v+ file system.  Caller
    '### waits until operation sucessfully completes, otherwise throws and exception.
    '### copy local text file to remote /gpl dir, create/overwrite existing file    
    Sub FtpPutDirect(ByVal SrcName As String, ByVal DestName As String)

        Dim C As Integer = 0

        ' its possible that a PUT finished after the last GET, and we may not be able to open
        ' the remote file (Error 550, Permission denied) so retry the file get for a little while
        While (True)
            Try
                ' save the local file to remote (FTP) server
                ftp.Login(userName, userPassword)
                ftp.Put(SrcName, DestName)
                Exit While

            Catch ex As EnterpriseDT.Net.Ftp.FTPException
                'ERROR 550 Permission Denied - once the out of memory is fixed, this is no longer a problem
                ' at this point we can't get write the file so let try again after some time.
                If ex.ReplyCode = 550 Then
                    C += 1
                    If C < 1 Then
                        Console.WriteLine("FtpPutFile: Retry")
                        System.Threading.Thread.Sleep(200)
                        Continue While
                    End If
                Else
                    If MessageBox.Show(ex.Message + " :" & ex.ReplyCode & ControlChars.CrLf & "Retry Operation ?", "File Transfer Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                        Console.WriteLine("FtpPutfile: Retry")
                        System.Threading.Thread.Sleep(1000)
                        Continue While
                    End If
                End If

                Throw
            Catch ex2 As Exception
                Dim eRetry As Boolean = False
                CheckForTimeout(Err(), eRetry)
                If eRetry Then
                    C = 0
                    Continue While
                End If

                If MessageBox.Show(ex2.Message & ControlChars.CrLf & "Retry Operation ?", "File Transfer Error", MessageBoxButtons.YesNo, MessageBoxIcon.Error) = Windows.Forms.DialogResult.Yes Then
                    Console.WriteLine("FtpPutfile: Retry")
                    System.Threading.Thread.Sleep(1000)
                    Continue While
                End If
                Throw
            End Try
            Exit While
        End While
    End Sub

    Sub PcRemoveFile(ByVal FilePath As String, ByVal promptUser As Boolean)

        ' Retry runs the whole attempt again, including the confirmation prompt. Abort and Ignore
        ' both leave the loop.
        While (True)
            Try
                If promptUser = True Then
                    Dim msg As String = ""
                    msg &= "This will remove the file from the controller" & ControlChars.CrLf
                    msg &= "permanetly and cannot be undone." & ControlChars.CrLf
                    msg &= "Are you sure you want to remove the file:" & ControlChars.CrLf
                    msg &= FilePath & "?"

                    ' A No answer deletes nothing and is not reported to the caller.
                    If (MessageBox.Show(msg, "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes) Then
                        IO.File.Delete(FilePath)
                    End If
                Else
                    IO.File.Delete(FilePath)
                End If
                Exit While

            Catch
                Dim selection As DialogResult
                selection = MessageBox.Show(Err.Description, "Delete Failed", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Error)
                If selection = DialogResult.Retry Then
                    Continue While
                ElseIf selection = DialogResult.Abort Then
                    Exit While
                End If
            End Try
            Exit While
        End While

    End Sub

    Sub FtpRemoveFile(ByVal FilePath As String, ByVal promptUser As Boolean)
        dlgStt.SetStatus = "Removing file: " & FilePath & ControlChars.CrLf & "Please Stand By ..."

        Application.DoEvents()

        While (True)
            Try
                ftp.Login(userName, userPassword)
                ftp.ConnectMode = FTPConnectMode.PASV
                Dim FileName As String = FilePath

                If promptUser = True Then
                    Dim msg As String = ""
                    msg &= "This will remove the file from the controller" & ControlChars.CrLf
                    msg &= "permanetly and cannot be undone." & ControlChars.CrLf
                    msg &= "Are you sure you want to remove the file:" & ControlChars.CrLf
                    msg &= FileName & "?"

                    If (MessageBox.Show(msg, "Are you sure?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes) Then
                        ftp.Delete(FileName)
                    End If
                Else
                    ftp.Delete(FileName)
                End If
                Exit While

            Catch ex As EnterpriseDT.Net.Ftp.FTPException
                ' Reply 257 or 550 ends quietly with the status set to waiting, so the caller is
                ' not told the delete did not happen. Other FTP errors are shown and end the loop.
                If ex.ReplyCode = 257 Or ex.ReplyCode = 550 Then
                    dlgStt.SetStatus = "System Waiting .... "
                    Application.DoEvents()
                    Exit While
                Else
                    MessageBox.Show(ex.Message + ":" & ex.ReplyCode, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Catch ex As Exception
                Dim eRetry As Boolean = False

                CheckForTimeout(Err(), eRetry)
                ' After a reconnect the whole attempt repeats, including the confirmation prompt.
                If eRetry Then Continue While

                MessageBox.Show(ex.Message, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Exit While
        End While

    End Sub

    ' -------------------------------------------------------------------------------------------------------------
    Class pDirEntry
        ''' <summary>
        ''' GetFTPDirectories fills only EntryName and EntryType, with EntryType set to "dir" or
        ''' "rwfile". "unknown" remains only on entries built elsewhere.
        ''' </summary>
        Public EntryName As String
        Public EntryType As String = "unknown"
        Public EntrySize As Integer = 0
        Public EntryAttrib As Integer = 0
    End Class

    ''' <summary>
    ''' Every FTP login in this module uses these two fields.
    ''' </summary>
    Public userName As String = "Anonymous"
    Public userPassword As String = ""
    ''' <summary>
    ''' One status dialog is shared by all routines. Each SetStatus repaints it and pumps messages.
    ''' </summary>
    Public dlgStt As New dlgStatus()
    Public isInstallOk As Boolean = False
    Public isInstallCancel As Boolean = False
    ''' <summary>
    ''' Captured once when the module starts, with a trailing backslash so names can be appended
    ''' directly.
    ''' </summary>
    Public AppPath As String = IO.Directory.GetCurrentDirectory() & "\"

End Module
