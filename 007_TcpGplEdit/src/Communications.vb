Option Strict On
Option Explicit On 

Imports System
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Text
Imports System.Threading


''' <summary>
''' GPL Communications Class.  This class contains all the communication tools
''' between the host computer and the GPL system.  This class is designed to enable
''' a GUI to be controled and send/receive commands from the GPL system.  The class
''' also allows a gui to recieve and synchronize events from the GPL system.
''' </summary>
Public Class Communications

    'communication timer
    Private WithEvents ComTimer As New System.Windows.Forms.Timer
    Private gplEventPort As Integer = 1402

    'Class Events
    ''' <summary>
    ''' The Class Fires this event to wake the GUI key areas of the application requiring a GUI 
    ''' update. Merely an event that fires when the software is in a transaction with the GPL System.  
    ''' When a command is sent and resulting status returned the software enters a transaction and the 
    ''' event is fired (set to true).  If no transaction is active the software is not in a transaction and
    ''' the Event is false.
    ''' </summary>
    ''' <remarks>This event indicates when the software is in communication with the GPL System</remarks>
    Public Event GplCommTransaction()

    'Class Properties
    ''' <summary>
    ''' The software connection gets an event from the GPL System.
    ''' When true events are pooling from the GPL System.  Events can be sent
    ''' by the GPL System to indicate the status of various threads and/or events from
    ''' GPL processes.  They are not required and need not be on. When OnGplEvents is set to 
    ''' "TRUE" the "format" of each event can be found in "EventClientClass.GPLEventObj.GPLEventBuffer"
    ''' </summary>
    ''' <remarks>This event indicates when the software is in communication with the GPL System</remarks>
    Public ReadOnly Property IsEvents() As Boolean
        Get
            Return ModuleMain.isEvents
        End Get
    End Property

    'Public Functions
    ''' <summary>
    ''' This method "connects" the software to the GPL controller.
    ''' When "connection" occurs (should be at start of software, the first thing done).
    ''' If a connection is not requested, the software will not access the GPL system.
    ''' If communication with the GPL system does not occur within twenty seconds, any pending command 
    ''' will generate a "Communication Error".  The GPL system will "read" connections in this 
    ''' manner in the order of their reception.  There is only one connection allowed to controls 
    ''' settings at a time so the connection should not be open a great deal.
    ''' </summary>
    ''' <param name="IpAddress">The IP address of the GPL system to communicate with.</param>
    ''' <param name="Port">The port number of the GPL system to communicate with.</param>
    ''' <returns>True if the connection succeeded or False if it did not.</returns>
    ''' <remarks>As manufactured the GPL system does not have a preset IP address.
    ''' Appropriate documentation should be used to map the GPL Systems IP address to 
    ''' the port provided.  Setting the IP address most likely should not be done with
    ''' this software.</remarks>
    Public Function Connect(ByVal IpAddress As String, ByVal Port As String) As Boolean

        'Connects to the GPL controller.
        'inputs:
        'ipaddr = the ip address to communicate with as a string
        'port   = the port number as a string
        'outputs:
        'true   = connection succeeded
        'false  = connection failed

        Try
            ' When already connected nothing is reopened and True is returned. Connect never
            ' returns False, because every failure below is rethrown.
            If isConnected = False Then
                ComTimer.Interval = 20000          '20sec
                ' Clearing ComTimedOut here is the only thing that lifts the block CheckConnection
                ' puts on commands after a keep-alive failure.
                ComTimedOut = False
                EventTimer.Interval = 200
                EventTimer.Enabled = True
                Client = New GPLTcpClient
                ' NoDelay turns off Nagle buffering, so each short command line is sent at once
                ' instead of being held for more data.
                Client.NoDelay = True
                Client.GplSetConnection()
                ' IPAddress.Parse accepts only a numeric address. A host name throws
                ' FormatException, which is rethrown below after the state is reset.
                Dim addr As System.Net.IPAddress = System.Net.IPAddress.Parse(IpAddress)
                ' The port string must convert to an integer; a non-numeric value throws
                ' InvalidCastException.
                Client.Connect(addr, CType(Port, Integer))
                NetStrm = Client.GetStream
                ' The StreamReader buffers ahead of what it returns, so every reply must be read
                ' through RdStrm. Reading NetStrm directly could miss bytes the reader has already
                ' taken.
                RdStrm = New StreamReader(Client.GetStream)
                isConnected = True
                LastIPAddress = IpAddress
                LastPort = Port
                GplEvents = New EventClientClass()
                GplEvents.StartClientThread()
                ' The keep-alive timer starts only once the event client is running.
                ComTimer.Enabled = True
                RaiseEvent GplCommTransaction()
            End If
        Catch err As Exception
            ' The state is reset so IPAddress and PortAddress report empty and a later Connect
            ' tries again from scratch.
            isConnected = False
            EventTimer.Enabled = False
            DisConnect()
            LastIPAddress = ""
            LastPort = ""
            Throw err
        End Try

        Return isConnected

    End Function

    ''' <summary>
    ''' This function disconnects the software from the GPL system.  It is 
    ''' provided as a convenience in case a lost connection is detected in
    ''' the software operation.
    ''' </summary>
    ''' <remarks>In the event of corrupt data in the stream the software may become lost.
    ''' This provides a "quick" way to disconnect to allow a reconnect.  It must be
    ''' called or the GPL System will become confused about connections.</remarks>
    Public Function DisConnect() As Boolean

        'Disconnects from the GPL controller.

        Try
            Client.GplClearConnection()
            Client.Close()
            Client = Nothing
            GplEvents.StopClientThread()
            GplEvents.DisConnect()
            isConnected = False
        Catch err As Exception
            isConnected = False
        End Try
        ' The keep-alive timer is stopped even when the steps above fail. The function always
        ' returns False.
        ComTimer.Enabled = False
        Return False

    End Function


    'Logging
    ''' <summary>
    ''' When this event gets fired (set to True) this class will toggle an event that allows
    ''' the outputting of messages send by the software to the GPL system.  All messages send
    ''' by the software are passed to the event GplLogSendMessage.    It is up though to the
    ''' GUI to decide how to log those messges should logging be desired.
    ''' </summary>
    ''' <remarks>This property really turns on and off the ability to get an event 
    ''' when sending a message to the GPL System.  When this is set to "True"
    ''' the software will fire an event "GplLogSendMessage" which can be trapped in
    ''' the GUI and is passed as the message.</remarks>
    Public Event GplLogSendMessage(ByVal Message As String)

    ''' <summary>
    ''' When this event gets fired (set to True) this class will toggle an event that allows
    ''' the outputting of messages recieved by the software from the GPL system.  All 
    ''' messages sent by the GPL System to the software (both asynchonous (unsolicited) and 
    ''' synchronous messages (solicited responses to commands)) are passed to the event 
    ''' GplLogRecieveMessage.   It is up though to the GUI to decide how to log those messges 
    ''' should logging be desired.  The GPL system may from time to time give overly complete
    ''' information as messages.  This allows logging and the review of the data (in the event
    ''' of problems).
    ''' </summary>
    ''' <remarks>This property really turns on and off the ability to get an event 
    ''' when recieving a message from the GPL System.  When this is set to "True"
    ''' the software will fire an event "GplLogRecieveMessage" which can be trapped in
    ''' the GUI and is passed as the message.  Both synchronous and asynchronous messages
    ''' fire this event.</remarks>
    Public Event GplLogRecieveMessage(ByVal Message As String)


    'Command Send
    ''' <summary>
    ''' This is one of the important function calls that allow the GUI to communicate
    ''' with the GPL system.  This function allows sending of a command and returns
    ''' a simple object as the results.  The function does not look at data returned
    ''' but does look at the status attached to the command on success or failure.
    ''' </summary>
    ''' <param name="OutData">The command to send.  The status and data are contained
    ''' in the return from the function.</param>
    ''' <returns>A MessageObj is returned which contains the data from a command and the 
    ''' command status.  You check for success of the command using objValid field.</returns>
    ''' <remarks>This function is a way to send generic commands to the GPL system. The status returned
    ''' is available to see if the command succeeded or failed but it up to the 
    ''' caller to look and see if the command returned its expected result without error.</remarks>
    Public Function SendCmd(ByVal OutData As String) As MessageObj

        'outputs generic output data to the gpl controller.  No data is expected
        'when a cmd is issued. Only a cmd status is returned.
        'inputs:
        'outdata = string data that will be sent to the controller
        'outputs:
        'a message object that contains status of the command

        Dim retData As MessageObj
        Dim bWrtBuffer As Byte()
        ' CheckConnection comes first so that a keep-alive failure surfaces as GPLMessageException
        ' rather than the plain "Not Connected" exception.
        CheckConnection()
        If isConnected = False Then Throw New Exception("Not Connected to Controller")
        ' The timer is stopped for the exchange and restarted afterwards. Re-enabling a Windows
        ' Forms timer restarts its interval, so a keep-alive is sent only after 20 seconds with no
        ' command.
        ComTimer.Enabled = False
        ' Commands go out as ASCII; Encoding.ASCII replaces any character outside that range with
        ' "?".
        bWrtBuffer = Encoding.ASCII.GetBytes(OutData & CRLF)
        If IsLoggingEnabled = True Then
            RaiseEvent GplLogSendMessage((OutData & CRLF))
        End If
        NetStrm.Write(bWrtBuffer, 0, bWrtBuffer.Length)
        retData = New MessageObj
        ' An empty command still writes a bare CRLF, but no reply is read. The returned MessageObj
        ' is empty, with objValid False and status code 0.
        If OutData.Length > 0 Then
            retData = ReadMessageObject()
        End If
        ComTimer.Enabled = True
        RaiseEvent GplCommTransaction()
        Return retData

    End Function

    'Control Functions
    ''' <summary>
    ''' Gets the status of the memory on the GPL System.  The code can be used to 
    ''' either just flash ram or indicate that a command failed or that the unit is in 
    ''' a diagnostic mode (actually don't have the latter yet.)  The two possible memory
    ''' pools are flash ram and normal memory.  The exact addresses and/or size of the
    ''' pools will NOT be returned as these could change at any time.  
    ''' </summary>
    ''' <returns>The memory status of the GPL system</returns>
    ''' <remarks>This function is necessary as a "go back" message whenever something
    ''' gets "loaded" as the amount of space used and available is short.</remarks>
    Public Function GetMemoryStatus() As MemoryStatusObj

        'Gets the memory status of the GPL controller.
        'inputs:
        'none
        'outputs:
        'returns a new memorystatus object filled in.

        Dim retData As New MessageObj
        Dim retMemory As New MemoryStatusObj
        Dim cmdStr As String

        cmdStr = "memory"
        Try
            retData = SendCmd(cmdStr)
            retMemory.objRawMessage = retData.objRawMessage
            retMemory.objStatusCode = retData.objStatusCode
            retMemory.objStatusDesc = retData.objStatusDesc
            'if successful
            If retMemory.objStatusCode = 0 Then
                Dim rawArr As String()
                Dim rawParamArr As Char()
                Dim firstHalf As String()
                Dim sndHalf As String()

                rawArr = retData.objData.Split(New Char() {ControlChars.Cr})
                rawParamArr = New Char() {","c, ":"c}
                ' Each line is split on both ',' and ':', and fields 1 and 3 are taken. "a:
                ' 12.5MB, b: 40" gives 12.5 and 40.
                firstHalf = rawArr(1).Split(rawParamArr)
                sndHalf = rawArr(2).Split(rawParamArr)
                ' Lowering first lets the trim remove "MB", "Mb" or "mb" alike. Only the letters m
                ' and b are trimmed, so any other unit makes CSng throw.
                retMemory.objTotalFree = CSng(firstHalf(1).ToLower.Trim(New Char() {"m"c, "b"c}))
                retMemory.objNumberFree = CInt(firstHalf(3))
                retMemory.objTotalUsed = CSng(sndHalf(1).ToLower.Trim(New Char() {"m"c, "b"c}))
                retMemory.objNumberUsed = CInt(sndHalf(3))

            End If
        Catch err As Exception
            ' A parse failure is swallowed only when the command itself reported a negative
            ' status; otherwise it is rethrown. An exception from SendCmd leaves retData at its
            ' default code 0 and is therefore rethrown.
            If retData.objStatusCode < 0 Then
                retMemory.objStatusCode = retData.objStatusCode
                retMemory.objStatusDesc = retData.objStatusDesc
            Else
                Throw err
            End If
        End Try

        Return retMemory

    End Function

    'DataID
    ''' <summary>
    ''' Writes the value of a DataID to the GPL system.
    ''' </summary>
    ''' <param name="DataID">The DataID to write.  It is filled in with the
    ''' answer of the GPL system.</param>
    Public Sub DataIdPut(ByRef DataID As DataIDObj)

        Dim cmdPrefix As String = "PC"
        CheckConnection()
        ' ID 0 is rejected before anything is written.
        If DataID.objDataID = 0 Then Throw New Exception("ID not valid")
        If isConnected = False Then Throw New Exception("Not Connected")
        ComTimer.Enabled = False
        Dim bWrtBuffer As Byte()
        Dim retData As MessageObj
        Dim OutString As String
        ' Array index 0 sends the value bare, and any other index wraps it in double quotes. ID
        ' 100, units 1 and 2, index 0 and value 5 give PC(100,1,2,0)=5.
        If DataID.objArrayIdx = 0 Then
            OutString = cmdPrefix & "(" & DataID.objDataID.ToString & "," & DataID.objDataUnit1.ToString & "," & DataID.objDataUnit2.ToString & "," & DataID.objArrayIdx.ToString & ")=" & DataID.objDataValue & CRLF
        Else
            OutString = cmdPrefix & "(" & DataID.objDataID.ToString & "," & DataID.objDataUnit1.ToString & "," & DataID.objDataUnit2.ToString & "," & DataID.objArrayIdx.ToString & ")=" & ControlChars.Quote & DataID.objDataValue & ControlChars.Quote & CRLF
        End If
        bWrtBuffer = Encoding.ASCII.GetBytes(OutString)
        If IsLoggingEnabled = True Then
            RaiseEvent GplLogSendMessage(OutString)
        End If
        Try
            NetStrm.Write(bWrtBuffer, 0, bWrtBuffer.Length)
        Catch se As SocketException
            DataID.objStatusCode = se.ErrorCode
            DataID.objStatusDesc = se.Message
            Console.WriteLine(se.ErrorCode)
            DisConnect()
            RaiseEvent GplCommError()
            Exit Sub
        Catch err As Exception
            DataID.objStatusCode = -999
            DataID.objStatusDesc = err.Message
            DisConnect()
            RaiseEvent GplCommError()
            Exit Sub
        End Try
        retData = New MessageObj
        retData = ReadMessageObject()
        ' The ByRef argument is replaced with a new object built from the reply. Fields the caller
        ' set are not kept, and other references to the old object see no change.
        DataID = DecodeDataID(retData)
        ComTimer.Enabled = True
        RaiseEvent GplCommTransaction()

    End Sub

    ''' <summary>
    ''' Reads the value of a DataID from the GPL system.
    ''' </summary>
    ''' <param name="DataId">The DataID to read.  It is filled in with the
    ''' answer of the GPL system.</param>
    Public Sub DataIdGet(ByRef DataId As DataIDObj)

        Dim cmdPrefix As String = "PD"
        CheckConnection()
        If DataId.objDataID = 0 Then Throw New Exception("ID not valid")
        If isConnected = False Then Throw New Exception("Not connected")
        Dim OutString As String
        Dim bWrtBuffer As Byte()
        Dim retData As MessageObj
        Try
            ComTimer.Enabled = False
            ' ID 100, units 1 and 2, and index 0 give "PD 100,1,2,0".
            OutString = cmdPrefix & " " & DataId.objDataID.ToString & "," & DataId.objDataUnit1.ToString & "," & DataId.objDataUnit2.ToString & "," & DataId.objArrayIdx.ToString & CRLF
            bWrtBuffer = Encoding.ASCII.GetBytes(OutString)
            If IsLoggingEnabled = True Then
                RaiseEvent GplLogSendMessage(OutString)
            End If
            NetStrm.Write(bWrtBuffer, 0, bWrtBuffer.Length)
            retData = New MessageObj
            retData = ReadMessageObject()
            ' Only a valid reply replaces the caller's object; otherwise just the status fields of
            ' the existing object are updated.
            If retData.objValid = True Then
                DataId = DecodeDataID(retData)
            Else
                DataId.objStatusCode = retData.objStatusCode
                DataId.objStatusDesc = retData.objStatusDesc
            End If
            ComTimer.Enabled = True
            RaiseEvent GplCommTransaction()
        Catch err As Exception
            DisConnect()
            RaiseEvent GplCommError()
            Throw err
        End Try

    End Sub

    'FileIo
    'Directory ops
    ''' <summary>
    ''' Gets a list of files and directories from a path specified in the command line
    ''' of flash.  Flash is a normal directory structure hierachy.  The system software,
    ''' GPL software, data, calibration and configuration files can be stored here whether
    ''' archived (*.tar file) or in normal text format.
    ''' </summary>
    ''' <param name="Path">Text string indicating what flash sub-directory to "look" 
    ''' into.  If root ("c:") is given you get a list of all sub-directories in the 
    ''' root directory.</param>
    ''' <returns>Returns a "string array" indicating what files/directories are in the
    ''' specified path.</returns>
    Public Function GetDirList(ByVal Path As String) As DirObj
        Dim dirArray As New ArrayList
        Dim retDir As New DirObj
        Dim dirCmd As String
        Dim parseCmd As String
        Dim sendIdx As Integer
        Dim retData As New MessageObj
        Dim outLines As String()
        Dim sepArr As Char()


        ' The path is wrapped in backslashes: Path "flash" sends dir \flash\.
        dirCmd = "dir \"
        parseCmd = Path & "\"

        Try
            retData = SendCmd(dirCmd & parseCmd)
        Catch err As Exception
            Throw err
        End Try

        retDir.objData = retData.objData
        retDir.objRawMessage = retData.objRawMessage
        retDir.objStatusCode = retData.objStatusCode
        retDir.objStatusDesc = retData.objStatusDesc
        retDir.objValid = retData.objValid
        ' An empty reply returns with objDir left Nothing, so callers must test for Nothing before
        ' reading it.
        If retDir.objData.Length = 0 Then
            Return retDir
        End If
        sepArr = New Char() {ControlChars.Lf}
        ' Entries are one per LF line. The outer CR, LF and spaces are trimmed from the whole text
        ' first, and each entry is trimmed again to drop its trailing CR.
        outLines = retDir.objData.Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}).Split(sepArr)
        For sendIdx = 0 To outLines.Length - 1
            ReDim Preserve retDir.objDir(sendIdx)
            retDir.objDir(sendIdx) = outLines(sendIdx).Trim
        Next

        Return retDir

    End Function

    'Thread Fx
    ''' <summary>
    ''' Stops all threads specified by a Project.  Really only works if a "specific"
    ''' project is named.
    ''' </summary>
    ''' <param name="ProjectName">The name of the "project" that is loaded and
    ''' contains a thread.</param>
    ''' <returns>Returns an instance of CmdStatus that contains a single 
    ''' "results" that indicates what thread names were stopped due to the command.</returns>
    Public Function UnloadProject(ByVal ProjectName As String) As CmdStatus

        'Causes a project to be unloaded.
        'inputs:
        'progName  = the name of the project to unload as a string
        'outputs:
        'cmdStatus object containing the result of the operation.

        Dim retData As New MessageObj
        Dim retStatus As CmdStatus
        Dim strLen As String
        Dim strResult As String
        Dim bWrtBuffer As Byte()

        CheckConnection()
        ' The empty-name check must come before Substring(0, 1), which throws on an empty string.
        ' A Nothing name throws NullReferenceException here.
        If ProjectName.Length = 0 Then Throw New Exception("Project Name not valid")
        If isConnected = False Then Throw New Exception("Not connected")
        ComTimer.Enabled = False

        strLen = ProjectName.Substring(0, 1)
        Dim strEnd As String
        strEnd = ProjectName.Substring(1, (ProjectName.Length - 1))
        strResult = ProjectName
        Dim OutString As String
        ' The name is sent exactly as given, without the case change that RunProject and
        ' LoadProject apply.
        OutString = "UNLOAD " & strResult & CRLF
        bWrtBuffer = Encoding.ASCII.GetBytes(OutString)
        If IsLoggingEnabled = True Then
            RaiseEvent GplLogSendMessage(OutString)
        End If
        NetStrm.Write(bWrtBuffer, 0, bWrtBuffer.Length)
        retData = New MessageObj()
        retData = ReadMessageObject()
        retStatus = New CmdStatus()
        retStatus.objResults = retData.objData
        retStatus.objStatusCode = retData.objStatusCode
        retStatus.objStatusDesc = retData.objStatusDesc
        retStatus.objValid = retData.objValid
        ComTimer.Enabled = True
        RaiseEvent GplCommTransaction()

        Return retStatus

    End Function
	''' <summary>
    ''' Starts a project.  Really only works if a "specific" project is named.
    ''' </summary>
    ''' <param name="ProjectName">The name of the "project" that is to be loaded and
    ''' have a thread started</param>
    ''' <returns>Returns an instance of CmdStatus that contains information about the
    ''' loaded project.</returns>
    Public Function RunProject(ByVal ProjectName As String) As CmdStatus

        'runs a project.....
        'inputs:
        'progName = the current program name as a string
        'outputs:
        'returns a cmdStatus object filled in

        Dim bWrtBuffer As Byte()
        Dim strLen As String
        Dim strArr As String

        CheckConnection()
        If ProjectName.Length = 0 Then Throw New Exception("Project Name not valid")
        If isConnected = False Then Throw New Exception("Not connected")
        ComTimer.Enabled = False
        strLen = ProjectName.Substring(0, 1)
        Dim strEnd As String
        strEnd = ProjectName.Substring(1, (ProjectName.Length - 1))
        ' The first letter is upper-cased and the rest lower-cased, so "myPROJ" is sent as
        ' "Myproj".
        strArr = strLen.ToUpper & strEnd.ToLower
        Dim OutString As String
        ' This overload always asks for events with -event.
        OutString = "Start " & strArr & " -event" & CRLF
        bWrtBuffer = Encoding.ASCII.GetBytes(OutString)
        If IsLoggingEnabled = True Then
            RaiseEvent GplLogSendMessage(OutString)
        End If
        Try
            NetStrm.Write(bWrtBuffer, 0, bWrtBuffer.Length)
            Dim tmpData As MessageObj
            tmpData = New MessageObj
            Dim retData As CmdStatus
            tmpData = ReadMessageObject()
            retData = New CmdStatus()
            retData.objResults = tmpData.objData
            retData.objStatusCode = tmpData.objStatusCode
            retData.objStatusDesc = tmpData.objStatusDesc
            retData.objValid = tmpData.objValid
            ComTimer.Enabled = True
            RaiseEvent GplCommTransaction()
            Return retData
        Catch err As Exception
            DisConnect()
            RaiseEvent GplCommError()
            Throw err
        End Try

    End Function
    ''' <summary>
    ''' Starts a project.  Really only works if a "specific" project is named.
    ''' </summary>
    ''' <param name="ProjectName">The name of the "project" that is to be loaded and
    ''' have a thread started</param>
    ''' <param name="TName">The name of the thread to start.  If empty (0 length string)
    ''' all threads will be started in the project.</param>
    ''' <param name="Break">Indicates DO begin in debugger mode</param>
    ''' <param name="TEvent">Indicates DO begin producing the GPL events (described elsewhere)</param>
    ''' <param name="StackSize"> The stack size is to be changed from the default 512 bytes.</param>
    ''' <param name="Trace">Does sending of the the thread start status message 
    ''' (maybe defaults to False))</param>
    ''' <returns>Returns an instance of CmdStatus that contains information about the
    ''' loaded project.</returns>
    Public Function RunProject(ByVal ProjectName As String, ByVal TName As String, ByVal Break As Boolean, ByVal TEvent As Boolean, ByVal StackSize As Integer, ByVal Trace As Boolean) As CmdStatus

        'runs a project.....
        'inputs:
        'progName = the current program name as a string
        'outputs:
        'returns a cmdStatus object filled in

        Dim bWrtBuffer As Byte()
        Dim strLen As String
        Dim strArr As String

        CheckConnection()
        If ProjectName.Length = 0 Then Throw New Exception("Project Name not valid")
        If isConnected = False Then Throw New Exception("Not connected")
        ComTimer.Enabled = False
        strLen = ProjectName.Substring(0, 1)
        Dim strEnd As String
        strEnd = ProjectName.Substring(1, (ProjectName.Length - 1))
        strArr = strLen.ToUpper & strEnd.ToLower
        Dim OutString As String
        Dim FullCmdString As String = ""
        ' Switches are appended in the order -break, -event, -stack, -trace, each followed by a
        ' space. Break with StackSize 1024 gives "Start Myproj -break -stack 1024 ".
        If Break = True Then
            FullCmdString += "-break "
        End If
        If TEvent = True Then
            FullCmdString += "-event "
        End If
        ' A StackSize of zero or less omits -stack.
        If StackSize > 0 Then
            FullCmdString += "-stack " & StackSize.ToString & " "
        End If
        If Trace = True Then
            FullCmdString += "-trace "
        End If
        OutString = "Start " & strArr & " " & FullCmdString & CRLF
        bWrtBuffer = Encoding.ASCII.GetBytes(OutString)
        If IsLoggingEnabled = True Then
            RaiseEvent GplLogSendMessage(OutString)
        End If
        Try
            NetStrm.Write(bWrtBuffer, 0, bWrtBuffer.Length)
            Dim tmpData As MessageObj
            tmpData = New MessageObj
            Dim retData As CmdStatus
            tmpData = ReadMessageObject()
            retData = New CmdStatus
            retData.objResults = tmpData.objData
            retData.objStatusCode = tmpData.objStatusCode
            retData.objStatusDesc = tmpData.objStatusDesc
            retData.objValid = tmpData.objValid
            ComTimer.Enabled = True
            RaiseEvent GplCommTransaction()
            Return retData
        Catch err As Exception
            DisConnect()
            RaiseEvent GplCommError()
            Throw err
        End Try

    End Function

    'operation complete
    ''' <summary>
    ''' Function compiles a "project" e.g. make sure that all references are available at run-time.  
    ''' Provides the same general functionality for .GPLX projects as runproject() provides for .GPLM projects.
    ''' </summary>
    ''' <param name="ProjectName">Sets the name of the project file to be compiled.
    ''' Variable memory will persist (e.g. the old variable values will not be lost) 
    ''' and should be compatable with the changes being made.</param>
    ''' <returns>cmdStatus object containing the result of the operation.</returns>
    Public Function CompileProject(ByVal ProjectName As String) As CmdStatus
        'inputs:
        '   projectName = the name of the project (.GPLx file) to compile as a string
        'outputs:
        '   cmdstatus object containing the result of the operation.
        Dim retStatus As CmdStatus
        CheckConnection()
        If ProjectName.Length = 0 Then Throw New Exception("Project Name not valid")
        If isConnected = False Then Throw New Exception("Not connected")
        ComTimer.Enabled = False
        Dim bWrtBuffer As Byte()
        Dim strLen As String = ProjectName.Substring(0, 1)
        Dim strEnd As String = ProjectName.Substring(1, (ProjectName.Length - 1))
        Dim strResult As String = ProjectName
        ' The name is sent as given, with no case change.
        Dim OutString As String = "COMPILE " & strResult & CRLF
        bWrtBuffer = Encoding.ASCII.GetBytes(OutString)
        If IsLoggingEnabled = True Then
            RaiseEvent GplLogSendMessage(OutString)
        End If
        NetStrm.Write(bWrtBuffer, 0, bWrtBuffer.Length)
        Dim retData As MessageObj = New MessageObj()
        retData = ReadMessageObject()
        retStatus = New CmdStatus()
        retStatus.objResults = retData.objData
        retStatus.objStatusCode = retData.objStatusCode
        retStatus.objStatusDesc = retData.objStatusDesc
        retStatus.objValid = retData.objValid
        ComTimer.Enabled = True
        RaiseEvent GplCommTransaction()
        Return retStatus
    End Function

    'comm operation complete
    ''' <summary>
    ''' Function loads a project into active memory.  Basically loads a .TAR file 
    ''' (if it is not already loaded) and "makes" the project available for general use.
    ''' That means the UNLOAD, RUNPROJECT and COMPILE commands can now find and use the
    ''' specified project.
    ''' </summary>
    ''' <param name="FlashPath">String specifying the "flash" path of the project.  
    ''' Basically this is typically the directory structure relative to the
    ''' c-drive.</param>
    ''' <param name="ProjectName">Sets the name of the project file to load.  This
    ''' does NOT include the extension typically .tar in most instances.</param>
    ''' <returns>cmdStatus object containing the result of the operation.</returns>
    Public Function LoadProject(ByVal FlashPath As String, ByVal ProjectName As String) As CmdStatus


        'Loads a project
        'inputs:
        'filename   = the name of the project to load as a string
        'flashPath  = the flash path matching the project name
        'outputs:
        'cmdstatus object containing the result of the operation.

        Dim bWrtBuffer As Byte()
        Dim retStatus As CmdStatus
        Dim strLen As String
        Dim strArr As String

        CheckConnection()
        If FlashPath.Length = 0 Then Throw New Exception("Flash Path not valid")
        If ProjectName.Length = 0 Then Throw New Exception("Project Name not valid")
        If isConnected = False Then Throw New Exception("Not connected")
        ComTimer.Enabled = False
        strLen = ProjectName.Substring(0, 1)
        Dim strEnd As String
        strEnd = ProjectName.Substring(1, (ProjectName.Length - 1))
        strArr = strLen.ToUpper & strEnd.ToLower
        Dim OutString As String
        ' FlashPath and the name are joined with no separator, so FlashPath must end with one.
        ' "\flash\" and "proj" send Load \flash\Proj.
        OutString = "Load " & FlashPath & strArr & CRLF
        bWrtBuffer = Encoding.ASCII.GetBytes(OutString)
        If IsLoggingEnabled = True Then
            RaiseEvent GplLogSendMessage(OutString)
        End If
        NetStrm.Write(bWrtBuffer, 0, bWrtBuffer.Length)
        Dim retData As MessageObj = New MessageObj()
        retData = ReadMessageObject()
        retStatus = New CmdStatus()
        retStatus.objResults = retData.objData
        retStatus.objStatusCode = retData.objStatusCode
        retStatus.objStatusDesc = retData.objStatusDesc
        retStatus.objValid = retData.objValid
        ComTimer.Enabled = True
        RaiseEvent GplCommTransaction()
        Return retStatus

    End Function

    ''' <summary>
    ''' Generic Setting function. Operation set/show function between the software and the
    ''' GPL system.   It is a way to interrupt the run-time interpreter of GPL commands. The  
    ''' set command both controls the debugging environment and also allows some of the behaviour 
    ''' parameters of the GPL run-time intepreter to be modified.
    ''' </summary>
    ''' <param name="Switch">Which switch to set (thread, dio, break, nobreak)</param>
    ''' <param name="SwitchArg">Array with the arguements to be set.</param>
    ''' <returns>MessageObject instance containing the result of
    ''' the set operation</returns>
    Public Function GplSet(ByVal Switch As Switch, ByVal SwitchArg As String) As MessageObj
        Dim retData As New MessageObj
        Dim retString As String
        Dim paramString As String
        Select Case Switch
            Case Switch.Thread
                paramString = "Thread " & SwitchArg
            Case Switch.DIO
            Case Switch.Break
                paramString = "Break " & SwitchArg
            Case Switch.NoBreak
                paramString = "Nobreak " & SwitchArg
        End Select
        retString = "Set " & paramString

        Try
            retData = SendCmd(retString)
        Catch err As Exception
            Throw err
        End Try

        Return retData

    End Function

    ''' <summary>
    ''' Generic Setting function. Operation show function between the software and the
    ''' GPL system.   The Show function allows communication with the GPL system by
    ''' setting proper indicator Boolean values according to the information required.
    ''' </summary>
    ''' <param name="Switch">Which switch to show (thread, dio, break, variable, stack)</param>
    ''' <param name="SwitchArg">Array with the arguements to be shown.</param>
    ''' <returns>MessageObject instance containing the result of
    ''' the show operation</returns>
    Public Function GplShow(ByVal Switch As Switch, ByVal SwitchArg As String) As MessageObj
        Dim retData As New MessageObj
        Dim retString As String
        Dim paramString As String
        Select Case Switch
            Case Switch.Thread
                paramString = "Thread " & SwitchArg
            Case Switch.DIO
                paramString = "Dio " & SwitchArg
            Case Switch.Break
                paramString = "Break " & SwitchArg
            Case Switch.Variable
                paramString = "Variable " & SwitchArg
            Case Switch.Stack
                paramString = "Stack " & SwitchArg
        End Select
        retString = "Show " & paramString

        Try
            retData = SendCmd(retString)
        Catch err As Exception
            Throw err
        End Try

        Return retData

    End Function

    'mid level calls for gplshow/set


    'ThreadControl
    ''' <summary>
    ''' Sets the control of a thread.   Whether the thread logs the run of
    ''' lines in a thread (lines per second).   The SET THREAD command set parameters.
    ''' </summary>
    ''' <param name="threadName">The thread (or all by empty string) thread(s) to
    ''' apply this status to.   
    ''' </param>
    ''' <param name="lineNumber">If a line number in the project's process code
    ''' is given when the TRACE switch is specified, a trace message will be given 
    ''' whenever that line is executed.</param>
    ''' <param name="Trace">Specifies if a trace message should be logged if the 
    ''' thread is being controlled.</param>
    ''' <returns>A message object with the status of the command.</returns>
    Public Function ThreadSet(ByVal threadName As String, ByVal lineNumber As Integer, ByVal Trace As Boolean) As MessageObj

        Dim tmpThreadParam As String
        tmpThreadParam = threadName
        If lineNumber > 0 Then
            tmpThreadParam &= " -line " & lineNumber.ToString
        End If
        If Trace = True Then
            tmpThreadParam &= " -trace"
        Else
            tmpThreadParam &= " -notrace"
        End If
        Dim retVal As MessageObj = Me.GplSet(Switch.Thread, tmpThreadParam)

        Return retVal

    End Function

    ''' <summary>
    ''' Gets the thread status from the GPL controller. Returns data in a 
    ''' ThreadStatusObj file.
    ''' </summary>
    ''' <param name="ThreadName">Specifies the thread whose status is to be
    ''' shown by the command.</param>
    ''' <returns>A ThreadStatusObj</returns>
    Public Function ThreadShow(ByVal ThreadName As String) As ThreadStatusObj

        'Gets the current status of a thread
        'inputs:
        'cmd = show name as a string
        'outputs:
        'a filled in threadstatusobj

        Dim retThread As New ThreadStatusObj
        Dim retData As New MessageObj
        Dim thName As String
        Dim tokArr As Char()
        Dim strArr As String()
        Dim idx As Integer
        Dim lcStt As String
        Dim currAddress As Integer

        thName = ThreadName
        retData = Me.GplShow(Switch.Thread, thName)
        retThread.objData = retData.objData
        retThread.objRawMessage = retData.objRawMessage
        retThread.objStatusCode = retData.objStatusCode
        retThread.objStatusDesc = retData.objStatusDesc
        retThread.objValid = retData.objValid
        tokArr = New Char() {ControlChars.Cr, ","c}
        ' The reply is split on both CR and comma, so the fields of one thread and the lines of a
        ' list end up in one flat array.
        strArr = retData.objData.Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}).Split(tokArr)
        For idx = 0 To strArr.Length - 1
            strArr(idx) = strArr(idx).Trim(New Char() {ControlChars.Cr, ControlChars.Lf, ControlChars.Cr, " "c})
        Next
        ' A named thread with enough fields is read by position using TMess. An empty name, or a
        ' short reply, is read as a list of name and state pairs.
        If ThreadName.Length > 0 And strArr.Length >= 9 Then
            retThread.objThreadName = strArr(CType(TMess.ThreadName, Integer))
            ' A state word that names no state leaves objThreadState at its default, Idle.
            lcStt = strArr(CType(TMess.ThreadState, Integer)).ToLower
            If lcStt = "idle" Then
                retThread.objThreadState = ThreadStatusObj.ThreadState.Idle
            ElseIf lcStt = "running" Then
                retThread.objThreadState = ThreadStatusObj.ThreadState.Running
            ElseIf lcStt = "paused" Then
                retThread.objThreadState = ThreadStatusObj.ThreadState.Paused
            ElseIf lcStt = "error" Then
                retThread.objThreadState = ThreadStatusObj.ThreadState.ThreadError
            Else
                ' Any other state word is matched to the state of that name, so "stopped" gives Stopped.
                For Each stName As String In [Enum].GetNames(GetType(ThreadStatusObj.ThreadState))
                    If stName.ToLower = lcStt Then retThread.objThreadState = CType([Enum].Parse(GetType(ThreadStatusObj.ThreadState), stName), ThreadStatusObj.ThreadState)
                Next
            End If
            retThread.objThreadStatus = CInt(strArr(CType(TMess.StatusCode, Integer)))
            ' The status string arrives quoted, and the quotes are trimmed.
            retThread.objThreadStatusString = strArr(CType(TMess.StatusString, Integer)).Trim(New Char() {""""c})
            retThread.objProjectName = strArr(CType(TMess.ProjectName, Integer))
            retThread.objProcessName = strArr(CType(TMess.ProcessName, Integer))
            retThread.objProcessLine = CInt(strArr(CType(TMess.ProcessLine, Integer)))
            retThread.objFileName = strArr(CType(TMess.FileName, Integer))
            retThread.objLineNumber = CInt(strArr(CType(TMess.FileLine, Integer)))
        Else
            ' The "/" here is floating-point division and CInt rounds half to even. Six fields
            ' (three pairs) give an upper bound of 2 and so three slots.
            ReDim retThread.objThreadList(CInt((strArr.Length - 2) / 2))
            ReDim retThread.objThreadStt(CInt((strArr.Length - 2) / 2))
            currAddress = 0
            For idx = 0 To strArr.Length - 1 Step 2
                ' Empty names are skipped without advancing currAddress, so unused trailing slots
                ' stay Nothing with state Idle.
                If strArr(idx).Length > 0 Then
                    retThread.objThreadList(currAddress) = strArr(idx)
                    lcStt = strArr(idx + 1).ToLower
                    If lcStt = "idle" Then
                        retThread.objThreadStt(currAddress) = ThreadStatusObj.ThreadState.Idle
                    ElseIf lcStt = "running" Then
                        retThread.objThreadStt(currAddress) = ThreadStatusObj.ThreadState.Running
                    ElseIf lcStt = "paused" Then
                        retThread.objThreadStt(currAddress) = ThreadStatusObj.ThreadState.Paused
                    ElseIf lcStt = "error" Then
                        retThread.objThreadStt(currAddress) = ThreadStatusObj.ThreadState.ThreadError
                    Else
                        For Each stName As String In [Enum].GetNames(GetType(ThreadStatusObj.ThreadState))
                            If stName.ToLower = lcStt Then retThread.objThreadStt(currAddress) = CType([Enum].Parse(GetType(ThreadStatusObj.ThreadState), stName), ThreadStatusObj.ThreadState)
                        Next
                    End If
                    currAddress += 1
                End If
            Next
        End If

        Return retThread

    End Function


    'ThreadOps
    ''' <summary>
    ''' This command (in general terms) both allows the stepping of a thread when
    ''' it is in debugger mode and when a thread is stepped it runs the indicated
    ''' lines in the program.  A step operation sets a one time semaphore  "debugstep" 
    ''' so that sequential steps will cause the command selected to be executed.  What 
    ''' specifically happens depends somewhat on the currentline of the "processcode."  
    ''' </summary>
    ''' <param name="ThreadName">The Thread to be stepped</param>
    ''' <param name="StepFlag">What kind of step operation should be performed.</param>
    ''' <param name="SkipErrors">Should errors be skipped during step. 
    ''' Error skips restart the thread in debugging mode.
    ''' </param>
    ''' <returns>A message object that provides the STATUS</returns>
    Public Function ThreadStep(ByVal ThreadName As String, ByVal StepFlag As StepFlags, ByVal SkipErrors As Boolean) As MessageObj

        'Executes a step command in the indicated thread.
        Dim retMe As MessageObj
        Dim stepcmd As String
        Dim stepArgStr As String

        stepArgStr = ThreadName
        Select Case StepFlag
            Case StepFlags.StepInto
                stepArgStr &= " -" & "into"
            Case StepFlags.StepNoError
                stepArgStr &= " -" & "noerror"
            Case StepFlags.StepOut
                stepArgStr &= " -" & "out"
            Case StepFlags.StepOver
                stepArgStr &= " -" & "over"
            ' StepNext adds no switch and sends just Step and the thread name.
            Case StepFlags.StepNext
        End Select
        ' -noerror is added for SkipErrors only when the flag has not already added it, so it is
        ' never sent twice. StepOver with SkipErrors gives Step t1 -over -noerror.
        If ((SkipErrors = True) And (StepFlag <> StepFlags.StepNoError)) Then stepArgStr &= " -" & "noerror"
        stepcmd = "Step " & stepArgStr
        retMe = Me.SendCmd(stepcmd)
        Return retMe

    End Function

    ''' <summary>
    ''' Continue a thread specified by this function.  It is used in the same way that "AA"
    ''' was used in the older VB6 system.   Does a "CONTINUE" of a specified thread.
    ''' </summary>
    ''' <param name="ThreadName">To "Continue".  A empty string or 0 length string 
    ''' indicates that all threads are to be continued.</param>
    ''' <param name="NoError">Basically clears the error on error threads and allows
    ''' the indicated thread to be continued as instructed.</param>
    ''' <returns>A message object filed in with the STATUS for the results of the
    ''' command.</returns>
    Public Function ThreadContinue(ByVal ThreadName As String, ByVal NoError As Boolean) As MessageObj

        Dim Continuecmd As String
        Dim ContinueArgStr As String

        ContinueArgStr = ThreadName
        If NoError = True Then
            ContinueArgStr &= " -noerror"
        End If
        Continuecmd = "Continue " & ContinueArgStr
        Return Me.SendCmd(Continuecmd)

    End Function

    ''' <summary>
    ''' Sends a BREAK command for the specified thread.
    ''' </summary>
    ''' <param name="ThreadName">Specifies the thread on command to BREAK.</param>
    ''' <returns>A message object file in with the STATUS of the command sent.</returns>
    Public Function ThreadBreak(ByVal ThreadName As String) As MessageObj

        'Causes the indicated thread to break.
        'inputs:
        'threadName   = the thread to break as a string
        'outputs:
        'returns a message object containing the response of the cmd.

        Dim Breakcmd As String
        Dim BreakArgStr As String
        BreakArgStr = ThreadName
        Breakcmd = "Break " & BreakArgStr
        Return Me.SendCmd(Breakcmd)


    End Function

    'Simulating an "operator's stop" of a thread(s).
    ''' <summary>
    ''' Simulates and operator request to stop a thread.  In the previous VB6 version this 
    ''' acted as if the operator hit the stop button.  The requested thread is "stopped"
    ''' and the thread is removed from the list of available threads.
    ''' </summary>
    ''' <param name="ThreadName">Thread to stop with command</param>
    ''' <returns>A message object filled in with the STATUS of the command.</returns>
    Public Function ThreadStop(ByVal ThreadName As String) As MessageObj

        'Causes the indicated thread to stop.
        'inputs:
        'threadName   = the thread to stop as a string
        'outputs:
        'returns a message object containing the response of the cmd.

        Dim Stopcmd As String
        Dim StopArgStr As String

        StopArgStr = ThreadName
        Stopcmd = "Stop " & StopArgStr

        Return Me.SendCmd(Stopcmd)

    End Function

    ''' <summary>
    ''' Shutsdown communications between the GPL system and the hardware.
    ''' All outputs are turned off, all axis of motion are bought to a controlled halt.
    ''' This effectively shuts the entire system "down" except for the control software.
    ''' </summary>
    ''' <returns>A message object filled in with the STATUS results.</returns>
    Public Function SoftEstop() As MessageObj

        'sends softestop command to gpl controller.

        Return Me.SendCmd("softestop")

    End Function

    ''' <summary>
    ''' Stop all currently loaded threads.   Simulates what the "STOP" button
    ''' would accomplish in the older VB6 motion control software.
    ''' </summary>
    ''' <returns>A message object containing the STATUS results.</returns>
    Public Function ThreadStopAll() As MessageObj

        'Causes all threads to stop.
        'outputs:
        'return a message object containing the response of the cmd.

        Return Me.SendCmd("Stop -a")

    End Function


    'Breakpoint Show/.....

    ''' <summary>
    ''' Gets a listing of (at the moment) all the breakpoints currently 
    ''' set in all projects.  Thus you can remotely debug a project.
    ''' </summary>
    ''' <returns>Returns the list of break points in a object.</returns>
    Public Function BreakPointShow() As BreakPointObj

        'gets the break points as an array.......
        'inputs:
        'none
        'outputs:
        'breakpointobjs in an array list

        Dim bList As New ArrayList
        Dim tokArr As Char()
        Dim cmdStr As String
        Dim idx As Integer
        Dim retBreaks As New BreakPointObj
        Dim tStr As String()
        Dim retMessage As New MessageObj

        cmdStr = ""
        retMessage = Me.GplShow(Switch.Break, cmdStr)
        retBreaks.objData = retMessage.objData
        retBreaks.objRawMessage = retMessage.objRawMessage
        retBreaks.objStatusCode = retMessage.objStatusCode
        retBreaks.objStatusDesc = retMessage.objStatusDesc
        retBreaks.objValid = retMessage.objValid
        ' An empty reply leaves every array Nothing.
        If retBreaks.objData.Length <> 0 Then
            tokArr = New Char() {ControlChars.Lf}
            Dim tempArr() As String
            tempArr = retBreaks.objData.Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}).Split(tokArr)
            For idx = 0 To tempArr.Length - 1
                Dim sepArr() As Char
                sepArr = New Char() {","c}
                ' Each LF line is read as seven comma fields: number, project, process, process
                ' line, file, file line and hit count. Fewer fields throw
                ' IndexOutOfRangeException. Text fields are trimmed and numbers are converted with
                ' CInt.
                tStr = tempArr(idx).Split(sepArr)
                ' Each array grows by one per line with ReDim Preserve, so all seven keep the same
                ' length.
                ReDim Preserve retBreaks.objBreakNumber(idx)
                retBreaks.objBreakNumber(idx) = CInt(tStr(0))
                ReDim Preserve retBreaks.objProjectName(idx)
                retBreaks.objProjectName(idx) = tStr(1).Trim
                ReDim Preserve retBreaks.ObjProcessName(idx)
                retBreaks.ObjProcessName(idx) = tStr(2).Trim
                ReDim Preserve retBreaks.ObjProcessLine(idx)
                retBreaks.ObjProcessLine(idx) = CInt(tStr(3))
                ReDim Preserve retBreaks.ObjFileName(idx)
                retBreaks.ObjFileName(idx) = tStr(4).Trim
                ReDim Preserve retBreaks.ObjFileLine(idx)
                retBreaks.ObjFileLine(idx) = CInt(tStr(5))
                ReDim Preserve retBreaks.ObjHitCount(idx)
                retBreaks.ObjHitCount(idx) = CInt(tStr(6))
            Next
        End If

        Return retBreaks

    End Function

    ''' <summary>
    ''' Returns information about the frames on the stack for a given 
    ''' thread (or threads).  Useful in basic debugging to find the 
    ''' thread being debugged or simply to find out WHY a thread 
    ''' stopped.
    ''' </summary>
    ''' <param name="ThreadName">Name of the thread(s) to give stack 
    ''' information.  Zero length string or empty string means all 
    ''' threads.
    ''' </param>
    ''' <param name="FrameNumber">Selects the framenumber of the 
    ''' stack to obtain information.  Negative number (-1) implies 
    ''' ALL stack frames in the calling chain.
    ''' </param>
    ''' <returns>An array list of what is happening in the thread(s). 
    ''' The information is tightly coupled with the information shown 
    ''' in the application GPLDEBUG.GPLX</returns>
    Public Function StackShow(ByVal ThreadName As String, ByVal FrameNumber As Integer) As StackObj

        'inputs     :
        'threadname = empty for all, or a thread name
        'frameNum   = -1 for all frames or the frame number
        'outputs    :
        'returns the description of what is on the stack as a array

        Dim frameList As New ArrayList
        Dim tokArr As Char()
        Dim cmdStr As String
        Dim idx As Integer
        Dim retStack As New StackObj
        Dim tmpArr() As String
        Dim tStr As String()
        Dim retMessage As New MessageObj

        cmdStr = ThreadName
        ' A frame index is appended only for a named thread and a frame of zero or more: "t1" and
        ' 2 send Show Stack t1[2]. An empty name or a negative frame asks for all frames.
        If ThreadName.Length <> 0 AndAlso FrameNumber >= 0 Then
            cmdStr &= "[" & FrameNumber.ToString & "]"
        End If
        retMessage = Me.GplShow(Switch.Stack, cmdStr)
        retStack.objData = retMessage.objData
        retStack.objRawMessage = retMessage.objRawMessage
        retStack.objStatusCode = retMessage.objStatusCode
        retStack.objStatusDesc = retMessage.objStatusDesc
        retStack.objValid = retMessage.objValid
        If retStack.objData.Length <> 0 Then
            tokArr = New Char() {ControlChars.Lf}
            tmpArr = retStack.objData.Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}).Split(tokArr)
            For idx = 0 To tmpArr.Length - 1
                Dim sepArr As Char()
                sepArr = New Char() {","c}
                ' Each line has seven comma fields in the same layout as a breakpoint line, with
                ' frame size last.
                tStr = tmpArr(idx).Split(sepArr)
                ReDim Preserve retStack.objFrameNumber(idx)
                retStack.objFrameNumber(idx) = CInt(tStr(0))
                ReDim Preserve retStack.objProjectName(idx)
                retStack.objProjectName(idx) = tStr(1).Trim
                ReDim Preserve retStack.objProcessName(idx)
                retStack.objProcessName(idx) = tStr(2).Trim
                ReDim Preserve retStack.objProcessLine(idx)
                retStack.objProcessLine(idx) = CInt(tStr(3))
                ReDim Preserve retStack.objFileName(idx)
                retStack.objFileName(idx) = tStr(4).Trim
                ReDim Preserve retStack.objFileLine(idx)
                retStack.objFileLine(idx) = CInt(tStr(5))
                ReDim Preserve retStack.objFrameSize(idx)
                retStack.objFrameSize(idx) = CInt(tStr(6))
            Next
        End If

        Return retStack

    End Function

    'digital
    Public Function DIOShow(ByVal DIOAddress As Integer, ByRef errStt As Integer) As Integer
        Dim cmdStr As String
        Dim strArr As String()
        Dim retMessage As New MessageObj
        Dim retValue As Integer

        ' errStt is 0 on success, -9999 for an empty reply and -99999 for an invalid one. The
        ' empty test comes first, so an empty invalid reply reports -9999.
        errStt = 0
        retValue = -1
        cmdStr = DIOAddress.ToString
        retMessage = Me.GplShow(Switch.DIO, cmdStr)
        If (retMessage.objData.Length = 0) Then
            errStt = -9999
        Else
            If retMessage.objValid = False Then
                errStt = -99999
            Else
                ' The value is the text after the first colon, so "x:1" gives 1. Without a colon
                ' the result is -1 while errStt stays 0.
                strArr = retMessage.objData.Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}).Split(New Char() {":"c})
                If (strArr.Length > 1) Then
                    retValue = CInt(strArr(1))
                Else
                    retValue = -1
                End If
            End If
        End If

        Return retValue
    End Function

    'variable
    ''' <summary>
    ''' gets the value of a variable from a gpl program.
    ''' </summary>
    ''' <param name="threadName">thread name or "" for all threads</param>
    ''' <param name="variableName">variable name (any in the specified frame)</param>
    ''' <param name="frameNum">Frame number to extract the variable from</param>
    ''' <returns></returns>
    Public Function VariableShow(ByVal threadName As String, ByVal variableName As String, ByVal frameNum As Integer) As VariableObj

        'gets the value of a variable from a gpl program.
        'inputs:
        'threadName  = thread name or "" for all threads
        'variableName= variable name (any in the specified frame)
        'frameNum    = frame number to extract the variable from
        'outputs:
        'the value of the variable

        Dim tokArr As Char()
        Dim cmdStr As String
        Dim idx As Integer
        Dim retVal As New VariableObj
        Dim retMessage As New MessageObj
        Dim retStr As String()

        ' Thread, frame and variable are sent separated by spaces: "t1", 0 and "count" send Show
        ' Variable t1 0 count.
        cmdStr = threadName & " " & frameNum.ToString & " " & variableName
        retMessage = Me.GplShow(Switch.Variable, cmdStr)
        retVal.objData = retMessage.objData
        retVal.objRawMessage = retMessage.objRawMessage
        retVal.objStatusCode = retMessage.objStatusCode
        retVal.objStatusDesc = retMessage.objStatusDesc
        retVal.objValid = retMessage.objValid

        'the variable has to exist
        If retVal.objData.Length <> 0 Then
            tokArr = New Char() {ControlChars.Lf}
            retStr = retVal.objData.Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}).Split(tokArr)
            ' Each LF line becomes one value. Lines are not trimmed individually, so all but the
            ' last may keep a trailing CR.
            For idx = 0 To retStr.Length - 1
                ReDim Preserve retVal.objVariableValue(idx)
                retVal.objVariableValue(idx) = retStr(idx)
            Next
        End If

        Return retVal

    End Function

    'comm operation complete
    ''' <summary>
    ''' Gets the error messages from a controller. 
    ''' </summary>
    ''' <param name="ErrSelect">What class of messages to access</param>
    ''' <param name="Value">Index into which messages to list.</param>
    ''' <returns>Lists of the error messages from the controller.</returns>
    Public Function GetErrorMessages(ByVal ErrSelect As String, ByVal Value As Integer) As ErrorObj

        'gets the error messages from a controller.

        Dim retList As New ArrayList
        Dim tokArr() As Char
        Dim cmdStr1, cmdStr2 As String
        Dim idx As Integer
        Dim retError As New ErrorObj
        Dim retData As New MessageObj
        Dim dataArr() As String

        cmdStr1 = "ErrorLog "
        ' ErrSelect and Value are joined with a comma: "sel" and 3 send ErrorLog sel,3.
        cmdStr2 = ErrSelect & "," & Value.ToString
        Try
            retData = Me.SendCmd(cmdStr1 & cmdStr2)
        Catch err As Exception
            Throw err
        End Try
        retError.objData = retData.objData
        retError.objRawMessage = retData.objRawMessage
        retError.objStatusCode = retData.objStatusCode
        retError.objStatusDesc = retData.objStatusDesc
        retError.objValid = retData.objValid
        If retError.objData.Length <> 0 Then
            tokArr = New Char() {ControlChars.Lf}
            dataArr = retError.objData.Trim(New Char() {ControlChars.Cr, ControlChars.Lf, " "c}).Split(tokArr)
            For idx = 0 To dataArr.Length - 1
                Dim sepArr() As Char
                Dim errArr() As String
                sepArr = New Char() {","c}
                errArr = dataArr(idx).Split(sepArr)
                ReDim Preserve retError.objErrorDate(idx)
                retError.objErrorDate(idx) = errArr(0).Trim
                ReDim Preserve retError.objErrorThread(idx)
                ' All four arrays are grown on every row so they keep the same length.
                ReDim Preserve retError.objErrorNumber(idx)
                ReDim Preserve retError.objErrorDescription(idx)
                ' A row whose second field is "msg" is a plain message: the date is replaced with
                ' "GPL: ", the thread is "0", the number is 0 and the text is field 2. Other rows
                ' carry thread, number and text in fields 1 to 3.
                If errArr(1).Trim.ToLower = "msg" Then
                    retError.objErrorDate(idx) = "GPL: "
                    retError.objErrorThread(idx) = CType(0, String)
                    retError.objErrorNumber(idx) = 0
                    retError.objErrorDescription(idx) = errArr(2).Trim
                Else
                    retError.objErrorThread(idx) = errArr(1).Trim
                    retError.objErrorNumber(idx) = CInt(errArr(2).Trim)
                    retError.objErrorDescription(idx) = errArr(3).Trim
                End If
            Next
        End If

        Return retError

    End Function

    Public Function DecodeMessage(ByVal MessageIn As String) As MessageObj

        'General purpose data object encoding tool.
        'inputs:
        'messageIn  = the message to be converted into datacode and statuscode
        'outputs    :
        'the Messageobject filled in.

        Dim retMessage As MessageObj
        Dim dataStr As String
        Dim tmpStr As String
        Dim dataIdxLast As Integer
        Dim dataIdxFirst As Integer
        Dim statIdxLast As Integer
        Dim statIdxFirst As Integer
        Dim statParams As String()

        retMessage = New MessageObj

        'you must at least have one character  
        If MessageIn Is Nothing OrElse MessageIn.Length = 0 Then
            'return the empty object
        Else
            retMessage.objRawMessage = MessageIn

            ' InStr is 1-based and returns 0 when the tag is absent. Adding the tag length minus
            ' one turns the hit into the 0-based index of the first character after "<DATA>". For
            ' "<DATA>ab</DATA>" InStr gives 1, so dataIdxFirst is 6.
            dataIdxFirst = InStr(MessageIn, "<DATA>") + 5
            ' Subtracting one gives the 0-based index of the "<" that opens the closing tag, so
            ' Substring(first, last - first) takes exactly the text between the tags. In the
            ' example InStr gives 9, so this is 8 and Substring(6, 2) is "ab". A missing closing
            ' tag makes this -1.
            dataIdxLast = InStr(MessageIn, "</DATA>") - 1
            ' The same arithmetic applies to the eight-character "<STATUS>" tag: the 0-based start
            ' of the status text is the 1-based hit plus 7.
            statIdxFirst = InStr(MessageIn, "<STATUS>") + 7
            statIdxLast = InStr(MessageIn, "</STATUS>") - 1
            If (dataIdxFirst <= 0) Or (dataIdxLast <= 0) Or (statIdxFirst <= 0) Or (statIdxLast <= 0) Then
                Console.WriteLine(MessageIn)
                Throw New Exception("Message Format Error")
            Else
                dataStr = MessageIn.Substring(dataIdxFirst, (dataIdxLast - dataIdxFirst))
                tmpStr = MessageIn.Substring(statIdxFirst, (statIdxLast - statIdxFirst))

                retMessage.objData = dataStr
                ' The status text is a code and a quoted description separated by a comma.
                ' 0,"Done" gives code 0 and description Done with the quotes trimmed. objValid is
                ' set only here, so it means the reply was framed and parsed, not that the command
                ' succeeded.
                statParams = tmpStr.Split(","c)
                If statParams.Length > 1 Then
                    retMessage.objStatusCode = CInt(statParams(0))
                    retMessage.objStatusDesc = statParams(1).Trim(""""c)
                    retMessage.objValid = True
                Else
                    retMessage.objStatusCode = -999
                    retMessage.objStatusDesc = "Message Format Error"
                End If

            End If
        End If

        Return retMessage

    End Function

    ''' <summary>
    ''' Converts a message object returned for a DataID request into a DataIDObj.
    ''' </summary>
    ''' <param name="inMessageObj">The message returned by the controller.</param>
    ''' <returns>The DataIDObj filled in.</returns>
    Private Function DecodeDataID(ByVal inMessageObj As MessageObj) As DataIDObj

        Dim dataArr As String()
        Dim retDataID As New DataIDObj

        ' The result starts invalid and becomes valid only when a '=' was found and the key
        ' parsed.
        retDataID.objIsValid = False
        If Not inMessageObj Is Nothing Then
            retDataID.objStatusCode = inMessageObj.objStatusCode
            retDataID.objStatusDesc = inMessageObj.objStatusDesc
            ' Any invalid message, whatever the cause, is reported as -999 with a timeout
            ' description. This matches the status ReadMessageObject sets on read failures.
            If inMessageObj.objValid = False Then
                retDataID.objStatusCode = -999
                retDataID.objStatusDesc = "*Communication Timeout*"
            Else
                Dim descLast As Integer
                Dim idArr As String()
                Dim descFirst As Integer
                ' The reply is expected as id,unit1,unit2,index,"description" = value. Splitting
                ' on '=' puts the key part in element 0 and the value in element 1.
                dataArr = inMessageObj.objData.Split(New Char() {"="c})
                If dataArr.Length > 1 Then
                    retDataID.objDataValue = dataArr(1).Trim(New Char() {""""c, " "c, ControlChars.Cr, ControlChars.Lf})
                    ' descFirst is the 1-based position of the opening quote, which is also the
                    ' 0-based index of the first description character. descLast is the 0-based
                    ' index of the closing quote. For 100,1,2,0,"Speed" these are 11 and 16, and
                    ' Substring(11, 5) is Speed.
                    descFirst = InStr(dataArr(0), """")
                    descLast = InStr(descFirst + 1, dataArr(0), """") - 1
                    retDataID.objDataIDdescription = dataArr(0).Substring(descFirst, (descLast - descFirst))
                    ' Only the first four comma fields are read as numbers; the description
                    ' follows them. A non-numeric field throws from CInt.
                    idArr = dataArr(0).Split(New Char() {","c})
                    retDataID.objDataID = CInt(idArr(0))
                    retDataID.objDataUnit1 = CInt(idArr(1))
                    retDataID.objDataUnit2 = CInt(idArr(2))
                    retDataID.objArrayIdx = CInt(idArr(3))
                    If IsNumeric(retDataID.objDataValue) Then
                        retDataID.objIsString = False
                    End If
                    retDataID.objIsValid = True
                Else
                    retDataID.objIsValid = False
                End If
            End If
        End If

        Return retDataID

    End Function

    ''' <summary>
    ''' This does the actual work...
    ''' </summary>
    ''' <returns>MessageObject containing the data and status of the 
    ''' message object.</returns>
    ''' <remarks>Read message is a "difficult" function just because of 
    ''' problems related to fact that the controller is "dumb".  What
    ''' really happens here is that a controller transaction takes place 
    ''' but the messages are "bungled" in various fashion with  
    ''' statii "missing", "incomplete" and so forth.  Thus this 
    ''' function is designed to "try" to read from byte buffer from the 
    ''' "controller".  By putting this here it all handled in one place
    ''' (you hope) and no one need worry about such issues.</remarks>
    Public Function ReadMessageObject() As MessageObj

        'Reads from the synchronous stream.
        'outputs:
        'a messageobject object is returned.

        Dim rdString As String = ""
        Dim retVal As New MessageObj

        Try
            'a better way to read things...this might be slower but it is more secure...
            'in that it returns only a full "message " <data>...</status>.
            Dim validData As Integer = 0
            Dim delarr(2) As Char
            Dim IdxStart As Integer
            ' Lines before the one holding "<data>" (in any case) are discarded. Any text the
            ' controller sends ahead of a reply is never returned or logged.
            Do
                ' ReadLine strips the line ending, so CRLF is put back to keep the line breaks
                ' that callers later split on. A closed connection ends the read as a failure.
                If RdStrm.EndOfStream Then Throw New IOException("Connection closed by the controller")
                rdString = RdStrm.ReadLine & CRLF
                IdxStart = InStr(rdString.ToLower, "<data>")
            Loop Until (IdxStart <> 0)
            ' Mid is 1-based, so this keeps the line from the "<" of the tag onward and drops
            ' whatever preceded it on that line.
            rdString = Mid(rdString, IdxStart)
            ' Lines are appended until "</status>" appears anywhere in the accumulated text. The
            ' reply is returned only as a whole DATA/STATUS block.
            Do
                If RdStrm.EndOfStream Then Throw New IOException("Connection closed by the controller")
                rdString &= RdStrm.ReadLine & CRLF
            Loop Until InStr(rdString.ToLower, "</status>") <> 0
            retVal.objRawMessage = rdString
        Catch se As SocketException
            rdString = ""
            retVal.objValid = False
            retVal.objStatusCode = -999
            retVal.objStatusDesc = "Communication Timeout"
            DisConnect()
            RaiseEvent GplCommError()
        Catch ex As Exception
            rdString = ""
            retVal.objValid = False
            retVal.objStatusCode = -999
            retVal.objStatusDesc = "Communication Timeout"
            DisConnect()
            RaiseEvent GplCommError()
        End Try
        ' An empty rdString means the read failed above, and retVal keeps its -999 status.
        If rdString.Length > 0 Then
            ' DecodeMessage runs outside the Try above. A reply with a missing closing tag
            ' therefore throws "Message Format Error" to the command's caller while the connection
            ' stays open. Only a decoded reply is passed to the receive log.
            retVal = DecodeMessage(rdString)
            If IsLoggingEnabled = True Then
                RaiseEvent GplLogRecieveMessage(rdString)
            End If
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Every command ends with CR LF, and ReadMessageObject adds it back after each line it reads.
    ''' </summary>
    Private Const CRLF As String = ControlChars.CrLf

    ''' <summary>
    ''' General purpose message object class to store 
    ''' information that comes as "&lt;DATA&gt;data&lt;/DATA&gt; &lt;STATUS&gt;...,ERROR&lt;/STATUS&gt;"
    ''' messages.   Nearly every "communication" with the GPL controller is structured 
    ''' to use this class.   
    ''' </summary>
    ''' <remarks>The class actually does not make the determination of what 
    ''' status codes and messages "mean" but does set the basic status code number
    ''' to zero for any normal command.   The determination of what
    ''' all the various error codes mean resides in the "error.xml" file of the
    ''' GPL Controller application.</remarks>
    Public Class MessageObj
        ''' <summary>
        ''' A new MessageObj has code 0 but objValid False. Code 0 alone does not mean a reply
        ''' arrived, so check objValid.
        ''' </summary>
        Public objData As String = ""
        Public objStatusCode As Integer = 0
        Public objStatusDesc As String = ""
        ''' <summary>
        ''' Indicated if the message is valid or not.
        ''' </summary>
        ''' <remarks>Invalid does NOT indicate an "error" status
        ''' but rather that exectuion of the command "worked" was 
        ''' recieved or possible (if just defining) accepted.  In 
        ''' any case it is not necessarily (or usually) an "error" 
        ''' status. 
        ''' </remarks>
        Public objValid As Boolean = False
        ''' <summary>
        ''' This holds the full text from the opening data tag through the closing status tag, with
        ''' CRLF line ends.
        ''' </summary>
        Public objRawMessage As String = ""
    End Class

    ''' <summary>
    ''' Structure stores the DataObj that can be manipulated
    ''' by the GPL application.   It requires the special
    ''' XML file definition to work.   That is sent to the 
    ''' GPL system at application start and and on each use.
    ''' </summary>
    Public Class DataIDObj
        ''' <summary>
        ''' An objDataID of 0 is refused by DataIdPut and DataIdGet.
        ''' </summary>
        Public objDataID As Integer = 0
        Public objDataUnit1 As Integer = 0
        Public objDataUnit2 As Integer = 0
        ''' <summary>
        ''' Index 0 makes DataIdPut send the value unquoted.
        ''' </summary>
        Public objArrayIdx As Integer = 0
        Public objDataIDdescription As String = ""
        Public objDataValue As String = ""
        Public objStatusCode As Integer = 0
        Public objStatusDesc As String = ""
        Public objIsString As Boolean = False
        Public objIsValid As Boolean = False
    End Class

    ''' <summary>
    ''' Structure stores the memory status of the GPL system in 
    ''' containging a CmdStatus and data derived from the memory command.
    ''' </summary>
    Public Class MemoryStatusObj
        Public objTotalFree As Single
        Public objTotalUsed As Single
        Public objNumberFree As Integer
        Public objNumberUsed As Integer
        Public objStatusCode As Integer = 0
        Public objStatusDesc As String = ""
        Public objIsValid As Boolean = False
        Public objRawMessage As String = ""
    End Class

    ''' <summary>
    ''' Structure contains information about the current state
    ''' of the "thread" threads controlled by the "processes"
    ''' defined in a project.   It also contains the "status" of
    ''' If any error.
    ''' </summary>
    Public Class ThreadStatusObj : Inherits MessageObj
        ''' <summary>
        ''' Name of the thread.
        ''' </summary>
        Public objThreadName As String
        ''' <summary>
        ''' Current execution state of the thread (idle, running, paused, error...).
        ''' </summary>
        Public objThreadState As ThreadState
        ''' <summary>
        ''' Project name the thread is running in.
        ''' </summary>
        Public objProjectName As String
        ''' <summary>
        ''' The process name the thread is running.
        ''' </summary>
        Public objProcessName As String
        ''' <summary>
        ''' The line number the process code is on in the 
        ''' project file.  It is NOT the current line number
        ''' of the executing thread in the file.   For that
        ''' look in objLineNumber.
        ''' </summary>
        Public objProcessLine As Integer
        ''' <summary>
        ''' The file name of the GPL or assembler file
        ''' with executing code.
        ''' </summary>
        Public objFileName As String
        ''' <summary>
        ''' The file line number of the GPL or assembler file
        ''' for the currently executing line.
        ''' </summary>
        Public objLineNumber As Integer
        ''' <summary>
        ''' The status of the thread given as a code.
        ''' </summary>
        ''' <remarks>Goes with a string conversion of the
        ''' error code that is NOT the GPL error code (what
        ''' is returned by it's own status code) but the 
        ''' "system 0 defined (422 by default) code".
        ''' </remarks>
        Public objThreadStatus As Integer
        ''' <summary>
        ''' The string representation of the above error code.
        ''' </summary>
        Public objThreadStatusString As String

        Public objThreadList As String()
        Public objThreadStt As ThreadState()

        ''' <summary>
        ''' Idle is 0, so it is also the value left when a state word is not recognised.
        ''' </summary>
        Public Enum ThreadState
            Idle = 0
            Running = 1
            Paused = 2
            ThreadError = 3
            Dead = 4
            KeyDelay = 5
            Stopped = 6
            debugPaused = 7
            errorPaused = 8
            undefined = 9
            tsstClear = 10
            tsstError = 11
            NotRunning = 12
            ThreadComplete = 13
        End Enum

    End Class

    ''' <summary>
    ''' Object contains information about the "breakpoints" 
    ''' (as derived from the .GPLM file)
    ''' </summary>
    Public Class BreakPointObj : Inherits MessageObj

        Public objBreakNumber As Integer()
        Public objProjectName As String()
        Public ObjProcessName As String()
        Public ObjProcessLine As Integer()
        Public ObjFileName As String()
        Public ObjFileLine As Integer()
        Public ObjHitCount As Integer()

    End Class

    ''' <summary>
    ''' Lists information about the stack for a given thread.
    ''' </summary>
    Public Class StackObj : Inherits MessageObj

        Public objFrameNumber As Integer()
        Public objProjectName As String()
        Public objProcessName As String()
        Public objProcessLine As Integer()
        Public objFileName As String()
        Public objFileLine As Integer()
        Public objFrameSize As Integer()

    End Class

    Public Class ErrorObj : Inherits MessageObj

        Public objErrorDate As String()
        Public objErrorThread As String()
        Public objErrorNumber As Integer()
        Public objErrorDescription As String()

    End Class

    ''' <summary>
    ''' Class "inherits" the status and success indicators from the standard MessageObj
    ''' and adds information about a specific command.
    ''' </summary>
    Public Class DirObj
        Inherits MessageObj
        ''' <summary>
        ''' Directory opbject.
        ''' </summary>
        Public objDir As String()
    End Class

    ''' <summary>
    ''' Class contains the information about a VARIABLE.  This really can be
    ''' more than one variable.  Vars are de-lineated with a space.
    ''' </summary>
    Public Class VariableObj : Inherits MessageObj
        ''' <summary>
        ''' The name of the variable can be a single name or many (string).
        ''' </summary>
        Public objVariableName As String
        ''' <summary>
        ''' The type of the variable.
        ''' </summary>
        Public objVariableType As String
        ''' <summary>
        ''' The value of the variable expressed as
        ''' a string.
        ''' </summary>
        Public objVariableValue As String()
    End Class

    ''' <summary>
    ''' StepNext sends no switch; the others map to -into, -over, -out and -noerror.
    ''' </summary>
    Public Enum StepFlags
        StepNext = 0
        StepInto = 1
        StepOver = 2
        StepOut = 3
        StepNoError = 4
    End Enum

    Public Enum Switch
        Thread = 0
        DIO = 1
        Break = 2
        NoBreak = 3
        SysWatch = 4
        Variable = 5
        Stack = 6
    End Enum

    ''' <summary>
    ''' These are field positions in a single-thread Show Thread reply after it is split on CR and
    ''' comma.
    ''' </summary>
    Private Enum TMess
        ThreadName = 0
        ThreadState = 1
        StatusCode = 2
        StatusString = 3
        ProjectName = 4
        ProcessName = 5
        ProcessLine = 6
        FileName = 7
        FileLine = 8
    End Enum

    Private Sub ComTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ComTimer.Tick

        'handles the communication timoeout callback and the error that results from that event
        'inputs:
        'sender = the sender of the event
        'e      = the eventargs
        'outputs: none

        If ComKeepAlive = True Then
            ' A bare CRLF is written and no reply is read.
            Try
                Console.WriteLine("KeepAlive Ping Start")
                Dim bWrtBuffer As Byte()
                bWrtBuffer = Encoding.ASCII.GetBytes(CRLF)
                NetStrm.Write(bWrtBuffer, 0, bWrtBuffer.Length)
                Console.WriteLine("KeepAlive Ping End")
            Catch err As Exception
                isConnected = False
                ' ComTimedOut stays set until the next Connect, so from now on every command that
                ' calls CheckConnection throws GPLMessageException.
                ComTimedOut = True     'just aborted...
                ComTimer.Enabled = False
                DisConnect()
            End Try
        Else
            ' Without keep-alive the tick only logs, and the timer keeps running.
            Console.WriteLine("Communication Timeout")
        End If

    End Sub

    Public ReadOnly Property IsActive() As Boolean

        'Returns if the communication with the GPL controller is active.
        'inputs: none
        'outputs:
        'returns a boolean indicating if active

        Get
            ' This is True from a successful Connect until DisConnect runs, including the
            ' DisConnect done after a read or keep-alive failure.
            Return isConnected
        End Get

    End Property

    Public ReadOnly Property IsEventsActive() As Boolean

        'Returns if the events run loop is active.
        'inputs: none
        'outputs:
        'returns a boolean indicating if active

        Get
            Return IsEvents
        End Get

    End Property

    'Communication Stuff
    ''' <summary>
    ''' Gets the IP address of the controller
    ''' </summary>
    Public ReadOnly Property IPAddress() As String

        'Returns the ip address of the controller that is currenlty connected to.
        'inputs: none
        'outputs:
        'returns the IP Address as a string

        Get
            ' This is empty after a failed Connect; DisConnect does not clear it.
            Return LastIPAddress
        End Get

    End Property

    ''' <summary>
    ''' Gets the Port address for the currently connected controller
    ''' </summary>
    Public ReadOnly Property PortAddress() As String

        'Returns the port address of the controller that is currenlty connected to.
        'inputs: none
        'outputs:
        'returns the port number as a string

        Get
            Return LastPort
        End Get

    End Property

    ''' <summary>
    ''' Gets or sets if the communication timer keeps the connection alive.
    ''' </summary>
    Public Property KeepAlive() As Boolean
        Get
            Return ComKeepAlive
        End Get
        Set(ByVal Value As Boolean)
            ' The value is read on each ComTimer tick, so a change takes effect on the next
            ' 20-second interval.
            ComKeepAlive = Value
        End Set
    End Property

    Private Sub CheckConnection()

        'checks the "connection" on some of the operations calls and throws and exception
        'if it is not connected.
        'inputs: none
        'outputs: none

        If ComTimedOut = True Then
            ' Only the keep-alive failure flag is checked here; the isConnected test is left to
            ' each caller.
            Dim gpsExc As New GPLMessageException()
            gpsExc.GPLErrorType = GPLMessageException.ExceptionType.CommunicationTimeout
            Throw gpsExc
        End If

    End Sub

    ''' <summary>
    ''' objResults holds the reply's data text unparsed.
    ''' </summary>
    Public Class CmdStatus
        Public objStatusCode As Integer = 0
        Public objStatusDesc As String = ""
        Public objValid As Boolean = False
        Public objResults As String = ""
    End Class


    Public Class GPLMessageException : Inherits System.ApplicationException

        Public Enum ExceptionType
            CommunicationTimeout = 0
            MessageFormatError = 1
        End Enum

        Private messageType As ExceptionType
        Public Property GPLErrorType() As ExceptionType
            Get
                ' Both named cases and any other value return the stored value unchanged.
                Select Case messageType
                    Case ExceptionType.CommunicationTimeout
                        Return ExceptionType.CommunicationTimeout
                    Case ExceptionType.MessageFormatError
                        Return ExceptionType.MessageFormatError
                    Case Else
                        Return messageType
                End Select
            End Get
            Set(ByVal Value As ExceptionType)
                messageType = Value
            End Set
        End Property

        ''' <summary>
        ''' The message text is "Communication Timeout" for every ExceptionType, so use GPLErrorType
        ''' to tell them apart.
        ''' </summary>
        Public Overrides ReadOnly Property Message() As String
            Get
                Return "Communication Timeout"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Fires when a communication error occurs and the connection has been closed.
    ''' </summary>
    Public Event GplCommError()

    Public Function BreakPointSet(ByVal projectName As String, ByVal fileName As String, ByVal lineNumber As Integer) As MessageObj

        'sets a break point in a project
        'parameters:
        'projectName    = name of the project
        'fileName       = name of the file
        'lineNumber     = the line number in the file or 0 for an unconditional break
        'outputs        :
        'a messageObject containing the result of the operation.

        Dim retVal As MessageObj
        Dim setBreakStr3 As String
        setBreakStr3 = projectName
        ' The quoted file name is followed directly by the line number with no space: "p",
        ' "main.gpl" and 12 send Set Break p "main.gpl"12. A negative line sends 0.
        setBreakStr3 &= " " & ControlChars.Quote & fileName & ControlChars.Quote
        If lineNumber >= 0 Then
            setBreakStr3 &= lineNumber.ToString
        Else
            setBreakStr3 &= "0"
        End If
        retVal = Me.GplSet(Switch.Break, setBreakStr3)

        Return retVal

    End Function

    ''' <summary>
    ''' clears an existing break point
    ''' </summary>
    ''' <param name="projectName">the project name</param>
    ''' <param name="fileName">the file name</param>
    ''' <param name="lineNumber">the line number (-1) for all</param>
    ''' <returns>a messageObject containing the result of the operation.</returns>
    Public Function BreakPointClear(ByVal projectName As String, ByVal fileName As String, ByVal lineNumber As Integer) As MessageObj

        'clear a breakpoint
        'parameters:
        'projectName    = name of the project
        'fileName       = name of the file
        'lineNumber     = the line number in the file or 0 for an unconditional break
        'outputs        :
        'a messageObject containing the result of the operation.

        Dim retVal As MessageObj
        Dim clrBrkStr As String

        clrBrkStr = projectName
        ' An empty file name is left out, and a negative line number is left out, so only the
        ' parts given are sent.
        If fileName.Length > 0 Then
            clrBrkStr &= " " & ControlChars.Quote & fileName & ControlChars.Quote
        End If
        If lineNumber >= 0 Then
            clrBrkStr &= lineNumber.ToString
        End If
        retVal = Me.GplSet(Switch.NoBreak, clrBrkStr)

        Return retVal

    End Function

    'event client
    Private WithEvents GplEvents As EventClientClass

    'synchronous buffer
    Private WithEvents EventTimer As New System.Windows.Forms.Timer
    Private IsLoggingEnabled As Boolean = False

    ''' <summary>
    ''' Fires when and event is present.  Happens starting from the
    ''' GUI thread.   
    ''' </summary>
    ''' <param name="EventObject">The GPL Event object</param>
    ''' <remarks>In essence, all THIS does is run the main loop to watch for things to come
    ''' along an will self start when a connection to the GPL system happens.   MAKE SURE
    ''' you have connected and logged on to the controller or it just wastes processor
    ''' time!</remarks>
    Public Event OnGplEvents(ByVal EventObject As EventClientClass.GPLEventObj)
    ''' <summary>
    ''' This only queues the event. OnGplEvents is raised later from EventTimer, a Windows Forms
    ''' timer that ticks on the UI thread.
    ''' </summary>
    Private Sub GplEvents_AsyncMess(ByVal MessObj As EventClientClass.GPLEventObj) Handles GplEvents.AsyncMess

        'deals with async events and makes them syncrhonous
        'so that the GUI can deal with them...
        'inputs:
        'MessObj = the message object
        'outputs: none

        'first just toss the object into the "synchronous" buffer for later spoofing!
        SyncEventBuffer.Add(MessObj)

    End Sub

    Private Sub EventTimer_Tick1(ByVal sender As Object, ByVal e As EventArgs) Handles EventTimer.Tick

        'deals with the PROPER messages asynchronously.  that is when a message from the "asynchronous" buffer arrives
        'the software fires the event for each buffered message
        'inputs:
        'sender = the sender of the event
        'e      = the eventargs
        'outputs: none

        If SyncEventBuffer.Count > 0 Then
            ' The timer is stopped while the buffer drains, so a handler that pumps messages
            ' cannot start a second drain inside the first.
            EventTimer.Enabled = False
            Do While (SyncEventBuffer.Count > 0)
                Dim currObj As EventClientClass.GPLEventObj
                currObj = CType(SyncEventBuffer(0), EventClientClass.GPLEventObj)
                ' Handlers run here on the UI thread, one event at a time, in arrival order.
                RaiseEvent OnGplEvents(currObj)
                ' Remove takes out the first equal entry, which is the one just raised.
                SyncEventBuffer.Remove(currObj)
            Loop
            EventTimer.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' When this is set, GplLogSendMessage and GplLogRecieveMessage are raised synchronously on the
    ''' thread sending the command, so handlers delay each exchange.
    ''' </summary>
    Public Property EnableMessageLogging() As Boolean
        Get
            Return IsLoggingEnabled
        End Get
        Set(ByVal Value As Boolean)
            IsLoggingEnabled = Value
        End Set
    End Property

End Class
