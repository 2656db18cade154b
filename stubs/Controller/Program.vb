' Stand-in for the robot controller running GPL: takes commands on 127.0.0.1:1402 and sends events on 127.0.0.1:1403.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program
    Private ReadOnly EventClients As New List(Of NetworkStream)
    Private Controller As GplController

    Sub Main(ByVal args As String())
        Dim disk As String = Environment.GetEnvironmentVariable("CONTROLLER_DISK")
        If args.Length > 0 Then disk = args(0)
        If String.IsNullOrEmpty(disk) Then disk = "/tmp/controller-disk"
        Controller = New GplController(disk, AddressOf SendEvent)

        Dim events As New TcpListener(IPAddress.Loopback, 1403)
        events.Start()
        Dim eventThread As New Thread(Sub() AcceptEvents(events))
        eventThread.IsBackground = True
        eventThread.Start()

        Dim commands As New TcpListener(IPAddress.Loopback, 1402)
        commands.Start()
        Console.WriteLine("Controller on 127.0.0.1:1402 (commands) and 1403 (events), disk " & disk)
        Do
            Dim client As TcpClient = commands.AcceptTcpClient()
            Dim clientThread As New Thread(Sub() Serve(client))
            clientThread.IsBackground = True
            clientThread.Start()
        Loop
    End Sub

    ' One line a command; a blank line (the client's keep-alive) gets no answer.
    Private Sub Serve(ByVal client As TcpClient)
        Dim strm As NetworkStream = client.GetStream()
        Dim reader As New StreamReader(strm, Encoding.ASCII)
        Try
            Do
                Dim line As String = reader.ReadLine()
                If line Is Nothing Then Exit Do
                If line.Trim.Length > 0 Then
                    Dim reply As Byte() = Encoding.ASCII.GetBytes(Controller.Execute(line.Trim))
                    strm.Write(reply, 0, reply.Length)
                End If
            Loop
        Catch ex As IOException
        End Try
        client.Close()
    End Sub

    ' Event clients only read; each is dropped when it closes its end.
    Private Sub AcceptEvents(ByVal listener As TcpListener)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim strm As NetworkStream = client.GetStream()
            SyncLock EventClients
                EventClients.Add(strm)
            End SyncLock
            Dim watch As New Thread(Sub() WatchEventClient(client, strm))
            watch.IsBackground = True
            watch.Start()
        Loop
    End Sub

    Private Sub WatchEventClient(ByVal client As TcpClient, ByVal strm As NetworkStream)
        Dim buffer(255) As Byte
        Try
            Do While strm.Read(buffer, 0, buffer.Length) > 0
            Loop
        Catch ex As IOException
        End Try
        SyncLock EventClients
            EventClients.Remove(strm)
        End SyncLock
        client.Close()
    End Sub

    Private Sub SendEvent(ByVal text As String)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(text & vbCrLf)
        SyncLock EventClients
            For Each strm As NetworkStream In EventClients.ToArray()
                Try
                    strm.Write(bytes, 0, bytes.Length)
                Catch ex As Exception
                    EventClients.Remove(strm)
                End Try
            Next
        End SyncLock
    End Sub
End Module
