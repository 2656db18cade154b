' Runs a background reader that keeps a TCP connection to port 1403 at the last used address and
' collects event messages delimited by <E> and </E>, which may span several lines. Each message is
' decoded into a GPLEventObj and queued in the shared synchronized event buffer. StartClientThread
' launches ClientEventStart, which calls ConnectEvents and reads lines; on end of stream it calls
' DisConnect and loops to reconnect. Connection state is shared through the module flag isEvents
' and module streams, so ConnectEvents builds a new client only while isEvents is False.
' StopClientThread forcibly ends the reader and clears that flag.
Option Compare Text
Imports System.IO
Imports System.Net

Public Class EventClientClass
    ''' <summary>
    ''' Holds one decoded event: DecodeMessage always sets RawMessage, then fills EventCode plus
    ''' EventThread, EventData or the status pair depending on which tags the message carries,
    ''' leaving the rest at their defaults.
    ''' </summary>
    Public Class GPLEventObj
        Public RawMessage As String
        Public StatusString As String
        Public StatusCode As Integer
        Public EventCode As GPLEvents
        Public EventThread As String
        Public EventData As String
        Public EventValid As Boolean = False
        ''' <summary>
        ''' Codes come from CInt on message text, so a number outside these members is stored
        ''' unchanged in EventCode.
        ''' </summary>
        Public Enum GPLEvents
            Nop = 0
            EventPowerState = 1
            EventThreadState = 2
            EventAsyncStatus = 3
            EventOutput = 4
        End Enum
    End Class

    Public Delegate Sub AsyncMessEventHandler(ByVal MessObj As GPLEventObj)
    Public Event AsyncMess As AsyncMessEventHandler
    ''' <summary>
    ''' Created anew by each connecting ConnectEvents call and set to Nothing by DisConnect.
    ''' </summary>
    Private EventClient As GPLTcpClient
    Private ClientThread As Threading.Thread

    Sub StartClientThread()
        ClientThread = New Threading.Thread(AddressOf ClientEventStart)
        ClientThread.Name = "GPLEvents"
        ClientThread.Priority = Threading.ThreadPriority.BelowNormal
        ClientThread.Start()
    End Sub

    ''' <summary>
    ''' Interrupts and aborts the reader, then repeats both every 200 ms while it is still alive,
    ''' giving up after 20 tries (about 4 seconds); isEvents is cleared whether or not the thread
    ''' stopped.
    ''' </summary>
    Sub StopClientThread()
        Dim cnt As Integer = 0
        Console.WriteLine("Interrupting Event Thread")
        ClientThread.Interrupt()
        Console.WriteLine("Abort Request Event Thread")
        ClientThread.Abort()
        While Not ClientThread Is Nothing And ClientThread.IsAlive And cnt < 20
            ClientThread.Interrupt()
            ClientThread.Abort()
            Console.WriteLine(cnt & ":Request Stop Event Thread")
            Threading.Thread.Sleep(200)
            cnt += 1
        End While

        isEvents = False
    End Sub

    ''' <summary>
    ''' Returns True at once without reconnecting when isEvents is already set. On failure the
    ''' partly built client is closed and the exception rethrown, which ends ClientEventStart.
    ''' </summary>
    Private Function ConnectEvents(ByVal IpAddress As String, ByVal Port As String) As Boolean
        Try
            If Not isEvents Then

                EventClient = New GPLTcpClient()
                EventClient.NoDelay = True
                EventClient.GplSetConnection()
                EventClient.ReceiveBufferSize = 128
                Dim GPIP As IPAddress = System.Net.IPAddress.Parse(IpAddress)

                EventClient.Connect(GPIP, CInt(Port))
                NetEventStrm = EventClient.GetStream()
                isEvents = True
            End If

        Catch ex As Exception
            isEvents = False
            EventClient.Close()
            Throw ex
        End Try

        ConnectEvents = isEvents
    End Function

    Function DisConnect() As Boolean
        Try
            EventClient.Close()
            EventClient.GplClearConnection()
            EventClient = Nothing
            isEvents = False

        Catch ex As Exception
            isEvents = False
        End Try

    End Function

    Private Sub ClientEventStart()
        Try
            ' LastIPAddress must hold a parseable address before the thread starts. Each outer
            ' pass reconnects after a dropped stream, because DisConnect clears isEvents.
            While (ConnectEvents(LastIPAddress, 1403))
                RdEventStrm = New StreamReader(EventClient.GetStream())
                While (True)
                    Dim Temp As String = RdEventStrm.ReadLine()
                    ' ReadLine returns Nothing at end of stream; leaving the inner loop lets the
                    ' outer loop reconnect.
                    If Temp Is Nothing Then
                        Console.WriteLine("Event: No Message Timeout")
                        DisConnect()
                        Exit While
                    Else
                        ' Text before the opening tag is dropped, and lines with no opening tag
                        ' are ignored.
                        Dim MessStart As Integer = InStr(Temp.ToLower(), "<e>")
                        If MessStart > 0 Then
                            Dim StrTmp As String
                            Temp = Mid(Temp, MessStart)
                            ' Following lines are appended with CRLF until one contains the
                            ' closing tag; an end of stream while waiting is handled like a
                            ' timeout.
                            If InStr(Temp.ToLower(), "</e>") = 0 Then
                                Do
                                    StrTmp = RdEventStrm.ReadLine()
                                    If StrTmp Is Nothing Then Exit Do
                                    Temp &= vbCrLf & StrTmp
                                Loop Until InStr(StrTmp.ToLower(), "</e>") <> 0
                                If StrTmp Is Nothing Then
                                    Console.WriteLine("Event: No Message Timeout")
                                    DisConnect()
                                    Exit While
                                End If
                            End If
                            Dim EventObj As GPLEventObj = DecodeMessage(Temp)

                            ' Blocks the reader while more than 10 events are queued; it resumes
                            ' only after something else removes items from the buffer.
                            While SyncEventBuffer.Count > 10
                                Threading.Thread.Sleep(10)
                            End While

                            SyncEventBuffer.Add(EventObj)
                        End If
                    End If
                End While
            End While
        Catch ex As Exception
            ' Any failure, including a format or CInt error thrown by DecodeMessage, ends the
            ' thread after disconnecting, with no reconnect.
            Console.WriteLine(ex.Message)
            DisConnect()

        End Try
    End Sub

    ''' <summary>
    ''' Tags are matched case-sensitively here, so only upper-case tags are recognised even though
    ''' the reader found the start tag regardless of case. A Nothing or empty input returns an
    ''' object with default fields (EventCode Nop).
    ''' </summary>
    Private Function DecodeMessage(ByVal MessageIn As String) As GPLEventObj
        Dim strt As Integer
        Dim Ending As Integer
        Dim EventObj As New GPLEventObj()

        If Not MessageIn Is Nothing Then
            If MessageIn.Length <> 0 Then
                EventObj.RawMessage = MessageIn
                ' InStr positions are 1-based, so adding the tag length minus one gives the
                ' 0-based Substring index just after an opening tag, and subtracting 1 from a
                ' closing tag gives the 0-based index of its '<'.
                strt = InStr(MessageIn, "<E>", CompareMethod.Binary)
                If strt > 0 Then strt += 2
                Ending = InStr(MessageIn, "</E>", CompareMethod.Binary)
                Dim Ndata As Integer = InStr(MessageIn, "<L>", CompareMethod.Binary)
                If Ndata > 0 Then Ndata += 2
                Dim NdataEnd As Integer = InStr(MessageIn, "</L>", CompareMethod.Binary)
                If NdataEnd > 0 Then NdataEnd -= 1
                Dim Nstatus As Integer = InStr(MessageIn, "<STATUS>", CompareMethod.Binary)
                If Nstatus > 0 Then Nstatus += 7
                Dim NstatusEnd As Integer = InStr(MessageIn, "</STATUS>", CompareMethod.Binary)
                If NstatusEnd > 0 Then NstatusEnd -= 1
                If strt > 0 And Ending > 0 Then
                    Dim Temp As String = MessageIn.Substring(strt, 1)
                    Dim SubString As String
                    Dim SubStrings() As String
                    Dim DataStr As String
                    Dim DataSize As Integer
                    Dim DataMem As String
                    Dim DataMemStrings() As String
                    Dim DataMemStr As String
                    Dim ValueStr() As String
                    ' A status block takes precedence over a data block. Example:
                    ' "<E>3,Main<STATUS>-1,Err</STATUS></E>" gives header "3,Main", so EventCode
                    ' 3, EventThread "Main", StatusCode -1 and StatusString "Err".
                    If Not Nstatus = 0 Then
                        DataMem = MessageIn.Substring(Nstatus, NstatusEnd - Nstatus)
                        EventObj.StatusCode = CInt(DataMem.Split(",")(0))
                        SubString = MessageIn.Substring(strt, Nstatus - 8 - strt)
                        SubStrings = SubString.Split(",")
                        EventObj.EventCode = CInt(SubStrings(0))
                        EventObj.EventThread = SubStrings(1)

                        DataMemStr = MessageIn.Substring(Nstatus, NstatusEnd - Nstatus)
                        DataMemStrings = DataMemStr.Split(",")
                        EventObj.StatusCode = CInt(DataMemStrings(0))
                        EventObj.StatusString = DataMemStrings(1)

                    ElseIf Not Ndata = 0 Then
                        ' The <L> value is the length of the payload after </L>. Example:
                        ' "<E>4,T<L>3</L>abc</E>" gives DataSize 3, EventData "abc", EventCode 4
                        ' and EventThread "T".
                        DataSize = CInt(MessageIn.Substring(Ndata, NdataEnd - Ndata))
                        DataStr = MessageIn.Substring((NdataEnd + 4), DataSize)
                        EventObj.EventData = DataStr
                        SubString = MessageIn.Substring(strt, Ndata - 3 - strt)
                        SubStrings = SubString.Split(",")
                        EventObj.EventCode = CInt(SubStrings(0))
                        EventObj.EventThread = SubStrings(1)
                    Else
                        ' With neither block, only the one character after <E> is read, so
                        ' "<E>1</E>" gives EventCode 1 and "<E>12</E>" also gives 1.
                        ValueStr = Temp.Split(",")
                        If ValueStr.Length > 0 Then
                            EventObj.EventCode = CInt(ValueStr(0))
                        Else
                            Throw New Exception("Message Format Error")
                        End If
                    End If
                Else
                    ' A message lacking either upper-case <E> or </E> is echoed to the console and
                    ' rejected.
                    Console.WriteLine(MessageIn)
                    Throw New Exception("Message Format Error")
                End If

            End If
        End If
        Return EventObj
    End Function

End Class
