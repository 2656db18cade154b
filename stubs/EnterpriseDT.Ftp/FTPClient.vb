' Stands in for the edtFTPnet client (EnterpriseDT.Net.Ftp); FluentFTP does the FTP work.
Imports System.IO
Imports System.Net.Sockets

Namespace EnterpriseDT.Net.Ftp

    Public Enum FTPConnectMode
        ACTIVE
        PASV
    End Enum

    Public Enum FTPTransferType
        ASCII
        BINARY
    End Enum

    Public Class FTPException
        Inherits ApplicationException

        Private code As Integer

        Public Sub New(ByVal message As String, ByVal replyCode As Integer)
            MyBase.New(message)
            code = replyCode
        End Sub

        Public ReadOnly Property ReplyCode() As Integer
            Get
                Return code
            End Get
        End Property
    End Class

    Public Class FTPClient
        Private client As FluentFTP.FtpClient
        Private user As String = ""

        Public Property RemoteHost() As String = ""
        ''' <summary>
        ''' Timeout is stored here but never handed to the FluentFTP client, so setting it changes
        ''' nothing in this stub, whereas edtFTPnet applies it to its control and data sockets.
        ''' </summary>
        Public Property Timeout() As Integer = 0
        Public Property ConnectMode() As FTPConnectMode = FTPConnectMode.PASV
        Public Property TransferType() As FTPTransferType = FTPTransferType.ASCII

        ' Opens the session; edtFTPnet logs in later with Login, FluentFTP logs in here anonymously.
        Public Sub Connect()
            client = New FluentFTP.FtpClient(RemoteHost, "anonymous", "")
            Run(Sub() client.Connect())
            user = "anonymous"
        End Sub

        ' "" and "Anonymous" are anonymous logins; the same user again keeps the session.
        Public Sub Login(ByVal userName As String, ByVal password As String)
            If userName = "" OrElse userName.ToLower() = "anonymous" Then userName = "anonymous"
            If client Is Nothing Then Throw New SocketException(SocketError.NotConnected)
            If userName = user AndAlso client.IsConnected Then Exit Sub
            client.Credentials = New System.Net.NetworkCredential(userName, password)
            Run(Sub()
                    client.Disconnect()
                    client.Connect()
                End Sub)
            user = userName
        End Sub

        Public Sub QuitImmediately()
            If client Is Nothing Then Exit Sub
            Try
                client.Dispose()
            Catch
            End Try
            client = Nothing
            user = ""
        End Sub

        Public Function Dir() As String()
            Return Dir("", False)
        End Function

        ' full gives the server's "ls -l" lines, otherwise the names alone.
        Public Function Dir(ByVal path As String, ByVal full As Boolean) As String()
            Dim lines As New List(Of String)
            Setup()
            Run(Sub()
                    If full Then
                        For Each item As FluentFTP.FtpListItem In client.GetListing(Remote(path), FluentFTP.FtpListOption.ForceList)
                            lines.Add(item.Input)
                        Next
                    Else
                        lines.AddRange(client.GetNameListing(Remote(path)))
                    End If
                End Sub)
            Return lines.ToArray()
        End Function

        Public Sub [Get](ByVal localPath As String, ByVal remotePath As String)
            Setup()
            Run(Sub()
                    If client.DownloadFile(localPath, Remote(remotePath)) = FluentFTP.FtpStatus.Failed Then
                        ' A failed download gets the fixed reply code 550 here, whatever the
                        ' server actually answered, unlike edtFTPnet, which reports the server's
                        ' own reply code.
                        Throw New FTPException("Download failed: " & remotePath, 550)
                    End If
                End Sub)
        End Sub

        Public Sub Put(ByVal localPath As String, ByVal remotePath As String)
            Setup()
            Run(Sub()
                    ' As with downloads, a failed upload always gets reply code 550 rather than
                    ' the code the server sent.
                    If client.UploadFile(localPath, Remote(remotePath)) = FluentFTP.FtpStatus.Failed Then
                        Throw New FTPException("Upload failed: " & remotePath, 550)
                    End If
                End Sub)
        End Sub

        Public Sub Delete(ByVal remotePath As String)
            Command("DELE " & Remote(remotePath))
        End Sub

        Public Sub MkDir(ByVal remotePath As String)
            Command("MKD " & Remote(remotePath))
        End Sub

        Public Sub RmDir(ByVal remotePath As String)
            Command("RMD " & Remote(remotePath))
        End Sub

        ' The controller took paths written with "\".
        Private Function Remote(ByVal path As String) As String
            Return path.Replace("\", "/")
        End Function

        Private Sub Setup()
            If client Is Nothing Then Throw New SocketException(SocketError.NotConnected)
            If ConnectMode = FTPConnectMode.PASV Then
                client.Config.DataConnectionType = FluentFTP.FtpDataConnectionType.PASV
            Else
                client.Config.DataConnectionType = FluentFTP.FtpDataConnectionType.PORT
            End If
            If TransferType = FTPTransferType.BINARY Then
                client.Config.DownloadDataType = FluentFTP.FtpDataType.Binary
                client.Config.UploadDataType = FluentFTP.FtpDataType.Binary
                client.Config.ListingDataType = FluentFTP.FtpDataType.Binary
            Else
                client.Config.DownloadDataType = FluentFTP.FtpDataType.ASCII
                client.Config.UploadDataType = FluentFTP.FtpDataType.ASCII
                client.Config.ListingDataType = FluentFTP.FtpDataType.ASCII
            End If
        End Sub

        Private Sub Command(ByVal line As String)
            If client Is Nothing Then Throw New SocketException(SocketError.NotConnected)
            Dim reply As FluentFTP.FtpReply
            Run(Sub() reply = client.Execute(line))
            If Not reply.Success Then Throw New FTPException(reply.Message, CInt(reply.Code))
        End Sub

        ' A refusal becomes an FTPException with the server's code; a lost connection a SocketException.
        Private Sub Run(ByVal work As Action)
            Try
                work()
            Catch ex As Exception
                Dim e As Exception = ex
                Do While e IsNot Nothing
                    If TypeOf e Is FTPException OrElse TypeOf e Is SocketException OrElse TypeOf e Is TimeoutException Then Throw e
                    If TypeOf e Is FluentFTP.Exceptions.FtpCommandException Then
                        Dim c As FluentFTP.Exceptions.FtpCommandException = e
                        Throw New FTPException(c.Message, CInt(c.CompletionCode))
                    End If
                    If TypeOf e Is FluentFTP.Exceptions.FtpAuthenticationException Then
                        Dim a As FluentFTP.Exceptions.FtpAuthenticationException = e
                        Throw New FTPException(a.Message, CInt(a.CompletionCode))
                    End If
                    e = e.InnerException
                Loop
                If TypeOf ex Is IOException OrElse TypeOf ex Is ObjectDisposedException Then Throw New SocketException(SocketError.ConnectionReset)
                Throw
            End Try
        End Sub
    End Class

End Namespace
