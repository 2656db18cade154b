Imports System.IO
Imports System.Net.Sockets
Imports TcpGplEdit
Imports TcpGplEdit.Communications
Imports Xunit

' Each job of the controller client against the stand-in controller (stubs/start-stand-ins.sh).
Public Class CommunicationsTests
    Implements IDisposable

    ' One client for all tests, as the editor holds one: its event timer lives as long as it does.
    Private Shared ReadOnly Disk As String = If(Environment.GetEnvironmentVariable("CONTROLLER_DISK"), "/tmp/controller-disk")
    Private Shared ReadOnly Comm As Communications = NewClient()

    Private Shared Function NewClient() As Communications
        Try
            Using probe As New TcpClient("127.0.0.1", 1402)
            End Using
        Catch ex As SocketException
            Dim root As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until File.Exists(Path.Combine(root, "GuidanceTools.slnx"))
                ' TrimEnd makes GetDirectoryName step to the parent. For example, "/a/b/bin/"
                ' becomes "/a/b/bin" and then "/a/b".
                root = Path.GetDirectoryName(root.TrimEnd("/"c))
            Loop
            Dim start As New ProcessStartInfo("bash", Path.Combine(root, "stubs", "start-stand-ins.sh"))
            ' Without the shell, bash runs as a direct child process, and WaitForExit holds the
            ' tests until the script has returned.
            start.UseShellExecute = False
            Process.Start(start).WaitForExit()
        End Try
        ' A project of these tests' own on the controller's flash, so that others editing theirs cannot disturb them.
        Dim folder As String = Path.Combine(Disk, "flash", "projects", "Commtest")
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "Project.gpr"), "ProjectBegin" & vbCrLf & "ProjectName=""Commtest""" & vbCrLf & "ProjectStart=""Main""" & vbCrLf & "ProjectSource=""Main.gpl""" & vbCrLf & "ProjectEnd" & vbCrLf)
        File.WriteAllText(Path.Combine(folder, "Main.gpl"), "Module Main" & vbCrLf & "    Public Sub Main" & vbCrLf & "        Dim count As Integer" & vbCrLf &
            "        For count = 1 To 3" & vbCrLf & "            Console.WriteLine(""Count "" & count)" & vbCrLf & "        Next count" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf)
        Return New Communications
    End Function

    Public Sub New()
        ' xUnit makes a new instance for each test, so each test starts connected. Tests that
        ' disconnect on their own are reconnected by the next constructor.
        Comm.Connect("127.0.0.1", "1402")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Comm.IsActive AndAlso Directory.Exists(Path.Combine(Disk, "GPL", "Commtest")) Then Comm.UnloadProject("Commtest")
        Comm.DisConnect()
    End Sub

    Private Shared Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        ' The limit is five seconds, polled every 20 ms. DoEvents lets the client's timer-driven
        ' work run on this thread, and the last call to condition means a condition met at the
        ' deadline still counts.
        Dim until As Date = Now.AddSeconds(5)
        Do Until condition() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Return condition()
    End Function

    Private Shared Sub StartProject(ByVal break As Boolean)
        ' The load uses "commtest" and the run uses "Commtest", so the name is expected to match
        ' without regard to case.
        Assert.Equal(0, Comm.LoadProject("\flash\projects\", "commtest").objStatusCode)
        Assert.Equal(0, Comm.RunProject("Commtest", "Commtest", break, True, 0, False).objStatusCode)
    End Sub

    <Fact>
    Public Sub ConnectBringsUpTheEventLinkAndDisconnectTakesBothDown()
        Assert.True(Comm.IsActive)
        ' The event link comes up after Connect returns, so it is waited for rather than read
        ' once.
        Assert.True(WaitFor(Function() Comm.IsEventsActive))
        Comm.DisConnect()
        Assert.False(Comm.IsActive)
        ' A surviving event thread would reconnect to 1403 and set this again.
        Assert.False(WaitFor(Function() Comm.IsEventsActive))
    End Sub

    <Fact>
    Public Sub ConsoleCommandGetsItsReplyAndABlankLineNone()
        Dim msg As MessageObj = Comm.SendCmd("")
        ' A blank command comes back marked invalid, while a real one comes back valid, with
        ' status 0 and the listing in objData.
        Assert.False(msg.objValid)
        msg = Comm.SendCmd("dir \flash\")
        Assert.True(msg.objValid)
        Assert.Equal(0, msg.objStatusCode)
        Assert.Contains("projects", msg.objData)
    End Sub

    <Fact>
    Public Sub ProjectLoadsCompilesRunsAndUnloads()
        Assert.Equal(0, Comm.LoadProject("\flash\projects\", "commtest").objStatusCode)
        Assert.True(File.Exists(Path.Combine(Disk, "GPL", "Commtest", "Main.gpl")))
        Assert.Equal(0, Comm.CompileProject("Commtest").objStatusCode)
        Assert.Equal(0, Comm.RunProject("Commtest").objStatusCode)
        Assert.Equal(ThreadStatusObj.ThreadState.Running, Comm.ThreadShow("Commtest").objThreadState)
        Assert.Equal(0, Comm.UnloadProject("Commtest").objStatusCode)
        ' Unloading removes the project's folder under GPL again.
        Assert.False(Directory.Exists(Path.Combine(Disk, "GPL", "Commtest")))
    End Sub

    <Fact>
    Public Sub ThreadStatusAndListShowTheStartedThread()
        StartProject(True)
        Dim th As ThreadStatusObj = Comm.ThreadShow("Commtest")
        Assert.Equal(ThreadStatusObj.ThreadState.Paused, th.objThreadState)
        Assert.Equal("Main.gpl", th.objFileName)
        Assert.Equal(3, th.objLineNumber)
        Dim list As ThreadStatusObj = Comm.ThreadShow("")
        ' objThreadList and objThreadStt are parallel arrays, so the name's index also picks out
        ' its state.
        Dim index As Integer = Array.IndexOf(list.objThreadList, "Commtest")
        Assert.True(index >= 0)
        Assert.Equal(ThreadStatusObj.ThreadState.Paused, list.objThreadStt(index))
    End Sub

    <Fact>
    Public Sub StepContinueBreakAndStopDriveTheThread()
        StartProject(True)
        Assert.Equal(0, Comm.ThreadStep("Commtest", StepFlags.StepOver, True).objStatusCode)
        Assert.Equal(4, Comm.ThreadShow("Commtest").objLineNumber)
        Comm.ThreadContinue("Commtest", True)
        Assert.Equal(ThreadStatusObj.ThreadState.Running, Comm.ThreadShow("Commtest").objThreadState)
        Comm.ThreadBreak("Commtest")
        Assert.Equal(ThreadStatusObj.ThreadState.Paused, Comm.ThreadShow("Commtest").objThreadState)
        Comm.ThreadStop("Commtest")
        Assert.Equal(ThreadStatusObj.ThreadState.NotRunning, Comm.ThreadShow("Commtest").objThreadState)
        Comm.RunProject("Commtest")
        Comm.SoftEstop()
        ' A soft e-stop leaves the running thread in ThreadError until ThreadStopAll brings it
        ' back to NotRunning.
        Assert.Equal(ThreadStatusObj.ThreadState.ThreadError, Comm.ThreadShow("Commtest").objThreadState)
        Comm.ThreadStopAll()
        Assert.Equal(ThreadStatusObj.ThreadState.NotRunning, Comm.ThreadShow("Commtest").objThreadState)
    End Sub

    <Fact>
    Public Sub BreakpointIsSetShownHitAndCleared()
        Assert.Equal(0, Comm.LoadProject("\flash\projects\", "Commtest").objStatusCode)
        Assert.Equal(0, Comm.BreakPointSet("Commtest", "Main.gpl", 5).objStatusCode)
        Dim shown As BreakPointObj = Comm.BreakPointShow()
        Assert.Equal("Commtest", shown.objProjectName(0))
        Assert.Equal(5, shown.ObjFileLine(0))
        Comm.RunProject("Commtest")
        Assert.True(WaitFor(Function() Comm.ThreadShow("Commtest").objThreadState = ThreadStatusObj.ThreadState.Paused))
        Assert.Equal(5, Comm.ThreadShow("Commtest").objLineNumber)
        Comm.BreakPointClear("Commtest", "", -1)
        ' The empty file name and -1 clear the project's breakpoints, and the show that follows
        ' returns no break numbers.
        Assert.Null(Comm.BreakPointShow().objBreakNumber)
    End Sub

    <Fact>
    Public Sub StackShowsTheThreadsFrame()
        StartProject(True)
        Dim stack As StackObj = Comm.StackShow("Commtest", -1)
        Assert.Equal("Main", stack.objProcessName(0))
        Assert.Equal("Main.gpl", stack.objFileName(0))
        Assert.Equal(3, stack.objFileLine(0))
    End Sub

    <Fact>
    Public Sub VariableShowsTheValueTheThreadGaveIt()
        StartProject(True)
        Comm.ThreadStep("Commtest", StepFlags.StepOver, True)
        Comm.ThreadStep("Commtest", StepFlags.StepOver, True)
        Assert.Equal("1", Comm.VariableShow("Commtest", "count", 0).objVariableValue(0))
    End Sub

    <Fact>
    Public Sub MemoryStatusFollowsTheLoadedProjects()
        Dim before As MemoryStatusObj = Comm.GetMemoryStatus()
        Comm.LoadProject("\flash\projects\", "Commtest")
        Dim after As MemoryStatusObj = Comm.GetMemoryStatus()
        Assert.Equal(0, after.objStatusCode)
        ' Loading the project should raise the memory used and lower the count free.
        Assert.True(after.objTotalUsed > before.objTotalUsed)
        Assert.True(after.objNumberFree < before.objNumberFree)
    End Sub

    <Fact>
    Public Sub DataIdPutIsReadBack()
        Dim speed As New DataIDObj
        ' 601 is the ID whose description is expected to read "System speed"; the value put is
        ' read back through a fresh object.
        speed.objDataID = 601
        speed.objDataUnit1 = -1
        speed.objDataValue = "75"
        Comm.DataIdPut(speed)
        Dim read As New DataIDObj
        read.objDataID = 601
        read.objDataUnit1 = -1
        Comm.DataIdGet(read)
        Assert.True(read.objIsValid)
        Assert.Equal("75", read.objDataValue)
        Assert.Equal("System speed", read.objDataIDdescription)
    End Sub

    <Fact>
    Public Sub ErrorLogListsAFailedCommandUntilCleared()
        ' Clearing first makes the later count of one error belong to the bogus command alone.
        Comm.GetErrorMessages("-clear", -1)
        Assert.True(Comm.SendCmd("Bogus").objStatusCode < 0)
        Dim log As ErrorObj = Comm.GetErrorMessages("", 10)
        Assert.Equal(1, log.objErrorNumber.Length)
        Assert.Equal("*Unknown command*", log.objErrorDescription(0))
        ' The clear's error event is let in before the disconnect aborts the event thread, which Mono
        ' can fail to do while the thread is taking an event in.
        Dim errorEvent As Boolean = False
        ' OrElse keeps the flag set once an event with code 2 has been seen, whatever events
        ' follow.
        Dim handler As OnGplEventsEventHandler = Sub(e) errorEvent = errorEvent OrElse e.EventCode = 2
        AddHandler Comm.OnGplEvents, handler
        Comm.GetErrorMessages("-clear", -1)
        Assert.Null(Comm.GetErrorMessages("", 10).objErrorDate)
        ' The result is ignored; the wait only gives the error event time to arrive.
        WaitFor(Function() errorEvent)
        RemoveHandler Comm.OnGplEvents, handler
    End Sub

    <Fact>
    Public Sub EventsArriveThroughOnGplEvents()
        Dim seen As New List(Of EventClientClass.GPLEventObj)
        Dim handler As OnGplEventsEventHandler = Sub(e) seen.Add(e)
        AddHandler Comm.OnGplEvents, handler
        ' The Finally removes the handler even when an assertion fails, so the shared client does
        ' not keep feeding a finished test's list.
        Try
            Assert.True(WaitFor(Function() Comm.IsEventsActive))
            ' The project starts without a break, so it runs straight into its output.
            StartProject(False)
            ' The editor's numbering: 1 thread state, 3 output.
            Assert.True(WaitFor(Function() seen.Exists(Function(e) e.EventCode = 1 AndAlso e.EventThread = "Commtest")))
            Assert.True(WaitFor(Function() seen.Exists(Function(e) e.EventCode = 3 AndAlso e.EventData = "Count 1" & vbCrLf)))
        Finally
            RemoveHandler Comm.OnGplEvents, handler
        End Try
    End Sub

    <Fact>
    Public Sub CommandEndsWhenTheControllerClosesTheConnection()
        Comm.DisConnect()
        ' Port 0 lets the system choose a free port, which is read back from LocalEndpoint for
        ' Connect.
        Dim listener As New TcpListener(Net.IPAddress.Loopback, 0)
        listener.Start()
        Comm.Connect("127.0.0.1", CStr(CType(listener.LocalEndpoint, Net.IPEndPoint).Port))
        ' The accepted connection is closed at once, so the controller's side has gone before any
        ' command is sent.
        listener.AcceptTcpClient().Close()
        listener.Stop()
        ' Running the command on a task turns a hang into a failed five-second Wait instead of a
        ' stalled test run.
        Dim reply As Threading.Tasks.Task(Of MessageObj) = Threading.Tasks.Task.Run(Function() Comm.SendCmd("memory"))
        Assert.True(reply.Wait(5000))
        ' A connection closed by the other side ends the command with status -999 and leaves the
        ' client inactive.
        Assert.Equal(-999, reply.Result.objStatusCode)
        Assert.False(Comm.IsActive)
    End Sub
End Class
