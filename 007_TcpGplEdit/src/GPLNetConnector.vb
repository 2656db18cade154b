' Holds program-wide connection state and a TcpClient subclass with socket helpers. The module's
' streams, flags, last address and event queue are shared between the event reader in
' EventClientClass and other code. GPLTcpClient adds shutdown-then-dispose, no-routing and
' receive-timeout helpers, the last two logging socket errors to the console instead of throwing.
Imports System.IO
Imports System.Net.Sockets

Module ModuleMain
    Public Client As GPLTcpClient
    Public NetStrm As NetworkStream
    Public NetEventStrm As NetworkStream
    Public RdStrm As StreamReader
    Public RdEventStrm As StreamReader

    Public isConnected As Boolean = False
    Public isEvents As Boolean = False

    Public EventBuffer As New ArrayList
    ''' <summary>
    ''' The synchronized wrapper shares storage with EventBuffer; only calls made through the
    ''' wrapper take its lock.
    ''' </summary>
    Public SyncEventBuffer As ArrayList = ArrayList.Synchronized(EventBuffer)

    Public LastIPAddress As String = ""
    Public LastPort As String = ""
    Public ComKeepAlive As Boolean = False
    Public ComTimedOut As Boolean = False
End Module

Public Class GPLTcpClient
    Inherits TcpClient
    Public Sub GplClearConnection()
        If Me.Active Then 'If connected is true then 
            Me.Client.Shutdown(SocketShutdown.Both) 'disallow both sending & recieving data on this object.
        End If
        Me.Dispose(True)
    End Sub

    Public Sub GplSetConnection()
        Try
            Me.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.DontRoute, 1)
        Catch ex As SocketException
            Console.WriteLine(ex.ToString())
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Time_ms is the socket receive timeout in milliseconds; 0 or -1 waits indefinitely.
    ''' </summary>
    Public Sub GplSetRecvTimeout(ByVal Time_ms As Integer)
        Try
            Me.Client.SetSocketOption(SocketOptionLevel.Socket, _
                        SocketOptionName.ReceiveTimeout, _
                        Time_ms)
        Catch ex As SocketException
            Console.WriteLine(ex.ToString())
        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
    End Sub

End Class
