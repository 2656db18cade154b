' Lists a remote FTP directory and turns each listing line into a typed entry. GetDirectories uses
' the shared ftp client, logs in again with LastUserName and LastPassword, requests a full
' listing, splits each line with dirEntryToArray and builds pDirEntry items. The client and
' credentials must be set before calling. If the listing fails, the caller gets Nothing.
Imports System.IO
Imports EnterpriseDT.Net.Ftp
Module modMain
    Public ftp As FTPClient

    Public IsDebugOn As Boolean = True
    Public IsConnected As Boolean = False
    Public LastIpAddress As String = ""
    ''' <summary>
    ''' GetDirectories reuses this and LastPassword for its login on every call.
    ''' </summary>
    Public LastUserName As String = ""
    Public LastPassword As String = ""
    Public RootBase As String = ""
    Public Enum Resource As Int32
        PClocal = 0
        RemoteFlash = 1
        RemoteMemory = 2
        PFileLocal = 3
        PFileFlash = 4
        PFileMemory = 5
        CFileLocal = 6
        CFileFlash = 7
        CFileMemory = 8
        RemoteFTP = 9
    End Enum

    Public Class pDirEntry
        Public EntryName As String
        Public EntryType As String = "unknown"
        Public EntrySize As Integer = 0
        Public EntryAttrib As Integer = 0
    End Class

    Public Class PSystemIO
        Public Function GetDirectories(ByVal Path As String) As ArrayList
            Try
                Dim iLoginCount As Integer = 0
                Try
                    ' Login errors are swallowed, so a session that is already logged in still
                    ' goes on to the listing.
                    ftp.Login(LastUserName, LastPassword)
                    ftp.ConnectMode = FTPConnectMode.ACTIVE
                    ftp.TransferType = FTPTransferType.ASCII
                Catch ex As System.Exception
                End Try

                Dim sResult() As String = Nothing
                ' The True flag asks for full listing lines, whose first token is the permission
                ' string.
                sResult = ftp.Dir(Path, True)


                Dim aDirectories As New ArrayList
                Dim sDirEntry As String
                For Each sDirEntry In sResult
                    If sDirEntry.Length <> 0 Then
                        Console.WriteLine(sDirEntry)
                        Dim aResult() As String = Me.dirEntryToArray(sDirEntry)
                        ' Only the last token is taken as the name, so a name containing spaces
                        ' keeps only its last word. For example, "drwxr-xr-x 2 u g 512 docs" gives
                        ' the name "docs".
                        Dim sEntryName As String = aResult(UBound(aResult))
                        If sEntryName <> "." AndAlso sEntryName <> ".." AndAlso aResult.Length <> 0 Then
                            Dim dirEntry As New pDirEntry
                            Dim sEntryInfo As String = aResult(0)
                            Console.WriteLine(sEntryInfo)
                            ' A leading "d" marks a directory. Every other first character,
                            ' including that of links, counts as rwfile.
                            If sEntryInfo.Substring(0, 1) = "d" Then
                                dirEntry.EntryType = "dir"
                            Else
                                dirEntry.EntryType = "rwfile"
                            End If
                            dirEntry.EntryName = sEntryName
                            aDirectories.Add(dirEntry)
                        End If
                    End If
                Next
                Return aDirectories
            Catch ex As FTPException
                MessageBox.Show(ex.Message & ":" & ex.ReplyCode, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As Exception
            End Try
        End Function
        Private Function dirEntryToArray(ByVal dirEntry As String) As String()
            Dim i As Integer = 0
            Dim aRst(0), aEntry(0) As String
            If dirEntry.Length Then
                ' Splitting on single spaces leaves empty tokens wherever spaces repeat, and the
                ' loop below drops them.
                aEntry = dirEntry.Split(CChar(" "))
                For i1 As Integer = 0 To UBound(aEntry)
                    If aEntry(i1).Length Then
                        ' The array grows by one slot for each kept token.
                        ReDim Preserve aRst(i)
                        aRst(i) = aEntry(i1)
                        i = i + 1
                    End If
                Next
            End If

            Return aRst
        End Function
    End Class


End Module
