' Stand-in for the robot controller running GPL: its state (projects in memory, threads, breakpoints,
' data ids, error log, power) and the commands of port 1402, answered as <DATA>..</DATA><STATUS>..</STATUS>.
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Public Class GplController
    ' Event codes as the editor reads them (Globals.EventType).
    Private Const EventPower As Integer = 0
    Private Const EventThread As Integer = 1
    Private Const EventError As Integer = 2
    Private Const EventOutput As Integer = 3
    ' Memory is handed out in 16 KB blocks; the system keeps 128 of the 1024.
    Private Const BlockSize As Integer = 16384
    Private Const TotalBlocks As Integer = 1024
    Private Const SystemBlocks As Integer = 128

    Private ReadOnly Disk As String
    Private ReadOnly SendEvent As Action(Of String)
    Private ReadOnly Threads As New List(Of GplThread)
    Private ReadOnly Breaks As New List(Of BreakPoint)
    Private ReadOnly Errors As New List(Of String)
    Private ReadOnly DataIds As New SortedDictionary(Of Integer, DataId)
    Private ReadOnly Ticker As System.Threading.Timer
    Private PowerOn As Boolean = False
    Private LastPowerState As Integer
    Private BreakNumber As Integer = 0

    Private Shared ReadOnly SubLine As New Regex("^\s*((Public|Private|Shared|Friend)\s+)*(Sub|Function)\s+(\w+)", RegexOptions.IgnoreCase)
    Private Shared ReadOnly EndLine As New Regex("^\s*End\s+(Sub|Function)\b", RegexOptions.IgnoreCase)
    Private Shared ReadOnly ForLine As New Regex("^\s*For\s+(\w+)\s*=\s*(.+?)\s+To\s+(.+)$", RegexOptions.IgnoreCase)

    Private Class GplThread
        Public Name, Project, State, StatusText, Process, File As String
        Public StatusCode, ProcLine, Line As Integer
        Public Lines As String()
        Public Events As Boolean
        Public LastState As String = ""
        Public Vars As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    End Class

    Private Class BreakPoint
        Public Number, ProcLine, Line, Hits As Integer
        Public Project, Process, File As String
    End Class

    Private Class DataId
        Public Description, Value As String
        Public IsString As Boolean
    End Class

    Private Class Project
        Public Name As String
        Public Start As String = "Main"
        Public Files As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
    End Class

    Private Class GplError : Inherits Exception
        Public Code As Integer
        Public Sub New(ByVal code As Integer, ByVal text As String)
            MyBase.New(text)
            Me.Code = code
        End Sub
    End Class

    Public Sub New(ByVal diskFolder As String, ByVal eventSender As Action(Of String))
        Disk = diskFolder
        SendEvent = eventSender
        Directory.CreateDirectory(Path.Combine(Disk, "GPL"))
        AddId(104, "Software major version", "4")
        AddId(105, "Software minor version", "2")
        AddId(109, "Controller serial number", "10417")
        AddId(200, "Operating mode 1 GPL", "1")
        AddId(202, "Startup load project", "0")
        AddId(203, "Startup compile project", "0")
        AddId(205, "Auto start project", "0")
        AddId(206, "Startup project", "", True)
        AddId(213, "Home robot", "0")
        AddId(234, "Power state", "7")
        AddId(241, "Power enable", "0")
        AddId(460, "Web start page", "0")
        AddId(601, "System speed", "50")
        AddId(901, "Save configuration to flash", "0")
        AddId(1700, "Pending prompt", "", True)
        AddId(2800, "Robot homed", "0")
        AddId(3504, "Joint angles", "0.000,90.000,90.000,0.000,0.000,0.000")
        AddId(3506, "Cartesian location", "400.000,0.000,300.000,0.000,90.000,180.000")
        ' Values saved by "PC 901" are read back as a controller reads its flash at boot.
        If File.Exists(SavedIds()) Then
            For Each entry As String In File.ReadAllLines(SavedIds())
                Dim parts As String() = entry.Split(New Char() {"="c}, 2)
                If parts.Length = 2 AndAlso DataIds.ContainsKey(CInt(parts(0))) Then DataIds(CInt(parts(0))).Value = parts(1)
            Next
        End If
        LastPowerState = PowerState()
        Ticker = New System.Threading.Timer(AddressOf Tick, Nothing, 200, 200)
    End Sub

    Private Sub AddId(ByVal id As Integer, ByVal description As String, ByVal value As String, Optional ByVal isString As Boolean = False)
        Dim item As New DataId
        item.Description = description
        item.Value = value
        item.IsString = isString
        DataIds(id) = item
    End Sub

    Private Function SavedIds() As String
        Return Path.Combine(Disk, "flash", "config", "DataIds.txt")
    End Function

    Public Function Execute(ByVal line As String) As String
        SyncLock Me
            Dim answer As String
            Try
                answer = Reply(Run(line), 0, "Success")
            Catch ex As GplError
                LogError("0", ex.Code, ex.Message)
                answer = Reply("", ex.Code, ex.Message)
            Catch ex As Exception
                Console.WriteLine(line & ": " & ex.ToString())
                LogError("0", -299, "*System error*")
                answer = Reply("", -299, "*System error*")
            End Try
            Notify()
            Return answer
        End SyncLock
    End Function

    Private Shared Function Reply(ByVal data As String, ByVal code As Integer, ByVal text As String) As String
        Return "<DATA>" & data & "</DATA>" & vbCrLf & "<STATUS>" & code & ",""" & text & """</STATUS>" & vbCrLf
    End Function

    Private Function Run(ByVal line As String) As String
        Dim m As Match = Regex.Match(line, "^(\S+)\s*(.*)$")
        Dim cmd As String = m.Groups(1).Value.ToLower
        Dim arg As String = m.Groups(2).Value.Trim
        If cmd.StartsWith("pc(") Then Return PutDataId(line)
        Select Case cmd
            Case "memory" : Return Memory()
            Case "load" : Return Load(arg)
            Case "unload" : Return Unload(arg)
            Case "compile"
                Compile(FindProject(arg))
                Return ""
            Case "start" : Return Start(arg)
            Case "break" : Return BreakThreads(arg)
            Case "step" : Return StepThread(arg)
            Case "continue" : Return ContinueThreads(arg)
            Case "stop" : Return StopThreads(arg)
            Case "softestop" : Return SoftEstop()
            Case "pd" : Return GetDataId(arg)
            Case "errorlog" : Return ErrorLog(arg)
            Case "dir" : Return DirList(arg)
            Case "show", "set"
                Dim sm As Match = Regex.Match(arg, "^(\S+)\s*(.*)$")
                Select Case cmd & " " & sm.Groups(1).Value.ToLower
                    Case "show thread" : Return ShowThread(sm.Groups(2).Value.Trim)
                    Case "show break" : Return ShowBreaks()
                    Case "show stack" : Return ShowStack(sm.Groups(2).Value.Trim)
                    Case "show variable" : Return ShowVariable(sm.Groups(2).Value.Trim)
                    Case "show dio" : Return CInt(Val(sm.Groups(2).Value)) & ":0"
                    Case "set thread" : Return SetThread(sm.Groups(2).Value.Trim)
                    Case "set break" : Return SetBreak(sm.Groups(2).Value.Trim)
                    Case "set nobreak" : Return ClearBreaks(sm.Groups(2).Value.Trim)
                End Select
        End Select
        Throw New GplError(-201, "*Unknown command*")
    End Function

    ' Sends the power event when the power state moved and a thread event for each thread whose state moved.
    Private Sub Notify()
        If PowerState() <> LastPowerState Then
            LastPowerState = PowerState()
            SendEvent("<E>" & EventPower & "</E>")
        End If
        For Each t As GplThread In Threads
            If t.State <> t.LastState Then
                t.LastState = t.State
                If t.Events Then SendEvent("<E>" & EventThread & "," & t.Name & ",<STATUS>0," & StateNumber(t.State) & "</STATUS></E>")
            End If
        Next
    End Sub

    Private Shared Function StateNumber(ByVal state As String) As Integer
        Return Array.IndexOf(New String() {"idle", "running", "paused", "error"}, state)
    End Function

    Private Sub LogError(ByVal thread As String, ByVal code As Integer, ByVal text As String)
        Errors.Insert(0, Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "," & thread & "," & code & "," & text)
        SendEvent("<E>" & EventError & "," & thread & ",<STATUS>0," & Errors.Count & "</STATUS></E>")
    End Sub

    Private Function PowerState() As Integer
        If Not PowerOn Then Return 7
        If Threads.Exists(Function(t) t.State = "running") Then Return 21
        Return 20
    End Function

#Region "Projects"
    ' The controller ignores case in file names; the folder on this machine does not.
    Private Shared Function Resolve(ByVal folder As String, ByVal name As String) As String
        If Not Directory.Exists(folder) Then Return Nothing
        For Each entry As String In Directory.GetFileSystemEntries(folder)
            If Path.GetFileName(entry).ToLower = name.ToLower Then Return entry
        Next
        Return Nothing
    End Function

    Private Function DiskPath(ByVal controllerPath As String) As String
        Dim folder As String = Disk
        For Each part As String In controllerPath.Replace("\", "/").Split("/"c)
            If part.Length > 0 AndAlso Not folder Is Nothing Then folder = Resolve(folder, part)
        Next
        Return folder
    End Function

    ' Projects in memory are the folders of GPL/ (the editor also copies projects there by FTP).
    Private Function FindProject(ByVal name As String) As String
        Dim folder As String = Nothing
        If name.Length > 0 Then folder = Resolve(Path.Combine(Disk, "GPL"), name)
        If folder Is Nothing OrElse Not Directory.Exists(folder) Then Throw New GplError(-301, "*Project not loaded*")
        Return folder
    End Function

    Private Function Load(ByVal arg As String) As String
        Dim folder As String = DiskPath(arg)
        If arg.Length = 0 OrElse folder Is Nothing OrElse Not Directory.Exists(folder) Then Throw New GplError(-302, "*Project not found*")
        Dim target As String = Path.Combine(Disk, "GPL", Path.GetFileName(folder))
        Directory.CreateDirectory(target)
        For Each source As String In Directory.GetFiles(folder)
            File.Copy(source, Path.Combine(target, Path.GetFileName(source)), True)
        Next
        Return ""
    End Function

    Private Function Unload(ByVal arg As String) As String
        Dim folder As String = FindProject(arg)
        Dim name As String = Path.GetFileName(folder).ToLower
        For Each t As GplThread In Threads.FindAll(Function(x) x.Project.ToLower = name)
            If t.Events Then SendEvent("<E>" & EventThread & "," & t.Name & ",<STATUS>0,0</STATUS></E>")
            Threads.Remove(t)
        Next
        Breaks.RemoveAll(Function(b) b.Project.ToLower = name)
        Directory.Delete(folder, True)
        Return ""
    End Function

    ' Reads the project file and its sources; a project without sources does not compile.
    Private Function Compile(ByVal folder As String) As Project
        ' Only the start and source entries of the project file are read and no statement is
        ' parsed, so a source with syntax errors still compiles in this stub, unlike on a real GPL
        ' controller.
        Dim proj As New Project
        proj.Name = Path.GetFileName(folder)
        For Each gpr As String In Directory.GetFiles(folder)
            If gpr.ToLower.EndsWith(".gpr") Then
                For Each entry As String In File.ReadAllLines(gpr)
                    Dim m As Match = Regex.Match(entry, "^\s*(\w+)\s*=\s*""?([^""]*)""?\s*$")
                    If m.Groups(1).Value.ToLower = "projectstart" AndAlso m.Groups(2).Value.Length > 0 Then proj.Start = m.Groups(2).Value
                    If m.Groups(1).Value.ToLower = "projectsource" Then
                        Dim source As String = Resolve(folder, m.Groups(2).Value)
                        If source Is Nothing Then Throw New GplError(-304, "*File not found* " & m.Groups(2).Value)
                        proj.Files(Path.GetFileName(source)) = File.ReadAllLines(source)
                    End If
                Next
            End If
        Next
        If proj.Files.Count = 0 Then Throw New GplError(-303, "*Project has no files*")
        Return proj
    End Function

    Private Function Memory() As String
        Dim used As Integer = SystemBlocks
        For Each f As String In Directory.GetFiles(Path.Combine(Disk, "GPL"), "*", SearchOption.AllDirectories)
            used += CInt(Math.Max(1, Math.Ceiling(New FileInfo(f).Length / BlockSize)))
        Next
        used += Threads.Count
        Dim mb As Double = BlockSize / 1048576.0
        Return "Memory" & vbCrLf &
            String.Format(CultureInfo.InvariantCulture, "Free: {0:0.00}MB, blocks: {1}", (TotalBlocks - used) * mb, TotalBlocks - used) & vbCrLf &
            String.Format(CultureInfo.InvariantCulture, "Used: {0:0.00}MB, blocks: {1}", used * mb, used)
    End Function

    Private Function DirList(ByVal arg As String) As String
        Dim folder As String = DiskPath(arg)
        If folder Is Nothing OrElse Not Directory.Exists(folder) Then Throw New GplError(-304, "*File not found*")
        Dim names As New List(Of String)
        For Each entry As String In Directory.GetFileSystemEntries(folder)
            names.Add(Path.GetFileName(entry))
        Next
        names.Sort()
        Return String.Join(vbCrLf, names.ToArray())
    End Function
#End Region

#Region "Threads"
    ' Threads named like their project; an empty name means all threads.
    Private Function Targets(ByVal name As String) As List(Of GplThread)
        If name.Length = 0 Then Return New List(Of GplThread)(Threads)
        Dim found As List(Of GplThread) = Threads.FindAll(Function(t) t.Name.ToLower = name.ToLower)
        If found.Count = 0 Then Throw New GplError(-401, "*Thread not found*")
        Return found
    End Function

    Private Function Start(ByVal arg As String) As String
        Dim words As New List(Of String)(arg.ToLower.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
        If words.Count = 0 Then Throw New GplError(-202, "*Invalid argument*")
        Dim proj As Project = Compile(FindProject(words(0)))
        Dim t As GplThread = Threads.Find(Function(x) x.Name.ToLower = proj.Name.ToLower)
        If Not t Is Nothing AndAlso t.State <> "idle" Then Throw New GplError(-403, "*Thread already active*")
        If t Is Nothing Then
            t = New GplThread
            Threads.Add(t)
        End If
        t.Name = proj.Name
        t.Project = proj.Name
        t.Process = ""
        For Each source As KeyValuePair(Of String, String()) In proj.Files
            For i As Integer = 1 To source.Value.Length
                Dim m As Match = SubLine.Match(source.Value(i - 1))
                If m.Success AndAlso t.Process.Length = 0 AndAlso m.Groups(4).Value.ToLower = proj.Start.ToLower Then
                    t.Process = m.Groups(4).Value
                    t.File = source.Key
                    t.Lines = source.Value
                    t.ProcLine = i
                End If
            Next
        Next
        If t.Process.Length = 0 Then
            Threads.Remove(t)
            Throw New GplError(-305, "*Undefined procedure* " & proj.Start)
        End If
        t.Line = NextStatement(t.Lines, t.ProcLine)
        t.Vars.Clear()
        t.StatusCode = 0
        t.StatusText = "Success"
        t.Events = words.Contains("-event")
        t.State = "running"
        If words.Contains("-break") OrElse Not BreakAt(t) Is Nothing Then t.State = "paused"
        Return ""
    End Function

    Private Function BreakThreads(ByVal arg As String) As String
        For Each t As GplThread In Targets(arg)
            If t.State = "running" Then
                t.State = "paused"
            ElseIf arg.Length > 0 Then
                Throw New GplError(-404, "*Thread not running*")
            End If
        Next
        Return ""
    End Function

    Private Function StepThread(ByVal arg As String) As String
        Dim name As String = arg.Split(" "c)(0)
        If name.StartsWith("-") Then name = ""
        For Each t As GplThread In Targets(name)
            If t.State = "paused" OrElse t.State = "error" Then
                t.State = "paused"
                t.StatusCode = 0
                t.StatusText = "Success"
                StepLine(t)
                ' The thread ran for the step: its state event follows, as after a break.
                t.LastState = "running"
            ElseIf name.Length > 0 Then
                Throw New GplError(-402, "*Thread not paused*")
            End If
        Next
        Return ""
    End Function

    Private Function ContinueThreads(ByVal arg As String) As String
        Dim name As String = arg.Split(" "c)(0)
        If name.StartsWith("-") Then name = ""
        For Each t As GplThread In Targets(name)
            If t.State = "paused" OrElse t.State = "error" Then
                t.State = "running"
                t.StatusCode = 0
                t.StatusText = "Success"
            ElseIf name.Length > 0 AndAlso t.State = "idle" Then
                Throw New GplError(-402, "*Thread not paused*")
            End If
        Next
        Return ""
    End Function

    Private Function StopThreads(ByVal arg As String) As String
        If arg.ToLower = "-a" Then arg = ""
        For Each t As GplThread In Targets(arg)
            t.State = "idle"
        Next
        Return ""
    End Function

    ' Power goes off and running threads stop on an error.
    Private Function SoftEstop() As String
        PowerOn = False
        DataIds(241).Value = "0"
        For Each t As GplThread In Threads
            If t.State = "running" Then
                t.State = "error"
                t.StatusCode = -503
                t.StatusText = "*Soft E-Stop*"
            End If
        Next
        LogError("0", -503, "*Soft E-Stop*")
        Return ""
    End Function

    Private Function ShowThread(ByVal arg As String) As String
        Dim lines As New List(Of String)
        For Each t As GplThread In Targets(arg)
            ' A thread that was stopped or has ended reads as NotRunning in the client.
            Dim state As String = If(t.State = "idle", "notrunning", t.State)
            If arg.Length = 0 Then
                lines.Add(t.Name & "," & state)
            Else
                lines.Add(t.Name & "," & state & "," & t.StatusCode & ",""" & t.StatusText & """," & t.Project & "," & t.Process & "," & t.ProcLine & "," & t.File & "," & t.Line)
            End If
        Next
        Return String.Join(vbCrLf, lines.ToArray())
    End Function

    Private Function SetThread(ByVal arg As String) As String
        Dim m As Match = Regex.Match(arg, "-line\s+(\d+)", RegexOptions.IgnoreCase)
        For Each t As GplThread In Targets(arg.Split(" "c)(0))
            If m.Success Then
                Dim n As Integer = CInt(m.Groups(1).Value)
                If t.Lines Is Nothing OrElse n < 1 OrElse n > t.Lines.Length Then Throw New GplError(-202, "*Invalid argument*")
                t.Line = n
            End If
        Next
        Return ""
    End Function

    ' One frame a thread that is not idle: frame,project,process,procline,file,fileline,framesize.
    Private Function ShowStack(ByVal arg As String) As String
        Dim m As Match = Regex.Match(arg, "^([^\[]*)(?:\[(\d+)\])?$")
        Dim lines As New List(Of String)
        For Each t As GplThread In Targets(m.Groups(1).Value.Trim)
            If m.Groups(2).Success AndAlso (CInt(m.Groups(2).Value) <> 0 OrElse t.State = "idle") Then Throw New GplError(-601, "*Invalid stack frame*")
            If t.State <> "idle" Then lines.Add("0," & t.Project & "," & t.Process & "," & t.ProcLine & "," & t.File & "," & t.Line & "," & (16 + 8 * t.Vars.Count))
        Next
        Return String.Join(vbCrLf, lines.ToArray())
    End Function

    ' "thread frame name [name...]": one value a line.
    Private Function ShowVariable(ByVal arg As String) As String
        Dim m As Match = Regex.Match(arg, "^(?:(\S+)\s+)?(-?\d+)\s+(.+)$")
        If Not m.Success Then Throw New GplError(-202, "*Invalid argument*")
        Dim t As GplThread = Targets(m.Groups(1).Value).Find(Function(x) x.State <> "idle")
        If t Is Nothing OrElse CInt(m.Groups(2).Value) <> 0 Then Throw New GplError(-601, "*Invalid stack frame*")
        Dim values As New List(Of String)
        For Each name As String In m.Groups(3).Value.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If Not t.Vars.ContainsKey(name) Then Throw New GplError(-602, "*Undefined symbol* " & name)
            values.Add(t.Vars(name))
        Next
        Return String.Join(vbCrLf, values.ToArray())
    End Function

    ' Running threads move on one line a tick.
    Private Sub Tick(ByVal state As Object)
        ' A running thread advances just one line per 200 ms tick in this stub, far slower than a
        ' real controller runs GPL code.
        SyncLock Me
            For Each t As GplThread In Threads.ToArray()
                If t.State = "running" Then
                    StepLine(t)
                    If t.State = "running" AndAlso Not BreakAt(t) Is Nothing Then
                        BreakAt(t).Hits += 1
                        t.State = "paused"
                    End If
                End If
            Next
            Notify()
        End SyncLock
    End Sub

    Private Shared Function NextStatement(ByVal lines As String(), ByVal n As Integer) As Integer
        Do
            n += 1
        Loop While n < lines.Length AndAlso (lines(n - 1).Trim.Length = 0 OrElse lines(n - 1).Trim.StartsWith("'"))
        Return n
    End Function

    ' Runs the thread's current line (Dim, assignment, For/Next, Do/Loop, Console.WriteLine) and moves on;
    ' the End Sub of its procedure ends the thread.
    Private Sub StepLine(ByVal t As GplThread)
        ' Statements other than those listed, such as If or Select, match no branch here and only
        ' move the thread to the next line, whereas a real controller executes them.
        Dim text As String = t.Lines(t.Line - 1).Trim
        Dim nextLine As Integer = NextStatement(t.Lines, t.Line)
        Dim m As Match = Regex.Match(text, "^Dim\s+(\w+)(?:\s+As\s+(\w+))?(?:\s*=\s*(.+))?$", RegexOptions.IgnoreCase)
        If EndLine.IsMatch(text) OrElse t.Line >= t.Lines.Length Then
            t.State = "idle"
            Return
        ElseIf m.Success Then
            If m.Groups(3).Success Then
                t.Vars(m.Groups(1).Value) = Eval(t, m.Groups(3).Value)
            ElseIf m.Groups(2).Value.ToLower = "string" Then
                t.Vars(m.Groups(1).Value) = ""
            ElseIf m.Groups(2).Value.ToLower = "boolean" Then
                t.Vars(m.Groups(1).Value) = "False"
            Else
                t.Vars(m.Groups(1).Value) = "0"
            End If
        ElseIf ForLine.IsMatch(text) Then
            m = ForLine.Match(text)
            t.Vars(m.Groups(1).Value) = Eval(t, m.Groups(2).Value)
        ElseIf Regex.IsMatch(text, "^Next\b", RegexOptions.IgnoreCase) Then
            For i As Integer = t.Line - 1 To t.ProcLine Step -1
                m = ForLine.Match(t.Lines(i - 1))
                If m.Success Then
                    ' The loop variable always grows by 1 here: with "For i = 1 To 10 Step 2" the
                    ' To part evaluates to "10 Step 2", Val reads 10, and the Step clause has no
                    ' effect, unlike GPL's For.
                    t.Vars(m.Groups(1).Value) = CStr(Val(t.Vars(m.Groups(1).Value)) + 1)
                    If Val(t.Vars(m.Groups(1).Value)) <= Val(Eval(t, m.Groups(3).Value)) Then nextLine = NextStatement(t.Lines, i)
                    Exit For
                End If
            Next
        ElseIf Regex.IsMatch(text, "^Loop$", RegexOptions.IgnoreCase) Then
            For i As Integer = t.Line - 1 To t.ProcLine Step -1
                If t.Lines(i - 1).Trim.ToLower = "do" Then
                    nextLine = NextStatement(t.Lines, i)
                    Exit For
                End If
            Next
        ElseIf Regex.IsMatch(text, "^Console\.WriteLine\((.*)\)$", RegexOptions.IgnoreCase) Then
            Dim output As String = Eval(t, Regex.Match(text, "^Console\.WriteLine\((.*)\)$", RegexOptions.IgnoreCase).Groups(1).Value) & vbCrLf
            If t.Events Then SendEvent("<E>" & EventOutput & "," & t.Name & ",<L>" & output.Length & "</L>" & output & "</E>")
        ElseIf Regex.IsMatch(text, "^\w+\s*=") Then
            m = Regex.Match(text, "^(\w+)\s*=\s*(.*)$")
            t.Vars(m.Groups(1).Value) = Eval(t, m.Groups(2).Value)
        End If
        t.Line = nextLine
    End Sub

    ' Joins string literals, variables and other terms separated by "&".
    Private Shared Function Eval(ByVal t As GplThread, ByVal expr As String) As String
        ' Only "&" joins terms here, and arithmetic, comparisons and calls are not evaluated, so a
        ' term such as a + 1 is copied as text unless it is exactly a variable name, unlike a real
        ' GPL expression.
        Dim result As String = ""
        For Each m As Match In Regex.Matches(expr, """([^""]*)""|[^&""]+")
            Dim term As String = m.Value.Trim
            If m.Groups(1).Success Then
                result &= m.Groups(1).Value
            ElseIf t.Vars.ContainsKey(term) Then
                result &= t.Vars(term)
            Else
                result &= term
            End If
        Next
        Return result
    End Function
#End Region

#Region "Breakpoints"
    Private Function BreakAt(ByVal t As GplThread) As BreakPoint
        Return Breaks.Find(Function(b) b.Project.ToLower = t.Project.ToLower AndAlso b.File.ToLower = t.File.ToLower AndAlso b.Line = t.Line)
    End Function

    ' Project "File.gpl"line
    Private Function SetBreak(ByVal arg As String) As String
        Dim m As Match = Regex.Match(arg, "^(\S+)\s+""([^""]+)""\s*(\d+)$")
        If Not m.Success Then Throw New GplError(-202, "*Invalid argument*")
        Dim proj As Project = Compile(FindProject(m.Groups(1).Value))
        If Not proj.Files.ContainsKey(m.Groups(2).Value) Then Throw New GplError(-304, "*File not found* " & m.Groups(2).Value)
        Dim lines As String() = proj.Files(m.Groups(2).Value)
        Dim b As New BreakPoint
        b.Project = proj.Name
        b.File = m.Groups(2).Value
        b.Line = CInt(m.Groups(3).Value)
        If b.Line < 1 OrElse b.Line > lines.Length Then Throw New GplError(-202, "*Invalid argument*")
        If Breaks.Exists(Function(x) x.Project = b.Project AndAlso x.File.ToLower = b.File.ToLower AndAlso x.Line = b.Line) Then Return ""
        b.Process = ""
        For i As Integer = b.Line To 1 Step -1
            If SubLine.IsMatch(lines(i - 1)) Then
                b.Process = SubLine.Match(lines(i - 1)).Groups(4).Value
                b.ProcLine = i
                Exit For
            End If
        Next
        BreakNumber += 1
        b.Number = BreakNumber
        Breaks.Add(b)
        Return ""
    End Function

    ' [Project] ["File.gpl"][line]: what is left out matches all; line 0 matches all lines.
    Private Function ClearBreaks(ByVal arg As String) As String
        Dim m As Match = Regex.Match(arg, "^(\D\S*)?\s*(?:""([^""]*)"")?\s*(\d*)$")
        If Not m.Success Then Throw New GplError(-202, "*Invalid argument*")
        Dim line As Integer = CInt(Val(m.Groups(3).Value))
        Breaks.RemoveAll(Function(b) (m.Groups(1).Value.Length = 0 OrElse b.Project.ToLower = m.Groups(1).Value.ToLower) AndAlso
                             (m.Groups(2).Value.Length = 0 OrElse b.File.ToLower = m.Groups(2).Value.ToLower) AndAlso
                             (line = 0 OrElse b.Line = line))
        Return ""
    End Function

    Private Function ShowBreaks() As String
        Dim lines As New List(Of String)
        For Each b As BreakPoint In Breaks
            lines.Add(b.Number & "," & b.Project & "," & b.Process & "," & b.ProcLine & "," & b.File & "," & b.Line & "," & b.Hits)
        Next
        Return String.Join(vbCrLf, lines.ToArray())
    End Function
#End Region

#Region "Data ids and error log"
    Private Function DataIdText(ByVal parts As String()) As String
        Dim item As DataId = DataIds(CInt(parts(0)))
        Dim value As String = item.Value
        If item.IsString Then value = """" & value & """"
        Return String.Join(",", parts) & ",""" & item.Description & """ = " & value
    End Function

    ' PD id,unit1,unit2,index
    Private Function GetDataId(ByVal arg As String) As String
        Dim parts As String() = (arg & ",0,0,0").Split(","c)
        ReDim Preserve parts(3)
        For i As Integer = 0 To 3
            parts(i) = CStr(CInt(Val(parts(i))))
        Next
        If Not DataIds.ContainsKey(CInt(parts(0))) Then Throw New GplError(-501, "*Unknown data ID*")
        If parts(0) = "234" Then DataIds(234).Value = CStr(PowerState())
        Return DataIdText(parts)
    End Function

    ' PC(id,unit1,unit2,index)=value
    Private Function PutDataId(ByVal line As String) As String
        Dim m As Match = Regex.Match(line, "^PC\((-?\d+),(-?\d+),(-?\d+),(-?\d+)\)\s*=\s*(.*)$", RegexOptions.IgnoreCase)
        If Not m.Success Then Throw New GplError(-202, "*Invalid argument*")
        Dim id As Integer = CInt(m.Groups(1).Value)
        Dim value As String = m.Groups(5).Value.Trim.Trim(""""c)
        If Not DataIds.ContainsKey(id) Then Throw New GplError(-501, "*Unknown data ID*")
        Select Case id
            Case 234
                Throw New GplError(-506, "*Data ID is read-only*")
            Case 601
                If Not IsNumeric(value) OrElse Val(value) < 1 OrElse Val(value) > 100 Then Throw New GplError(-505, "*Value out of range*")
            Case 241
                PowerOn = (Val(value) <> 0)
            Case 213
                If Val(value) <> 0 Then
                    If Not PowerOn Then Throw New GplError(-504, "*Robot power disabled*")
                    DataIds(2800).Value = "1"
                End If
            Case 901
                If Val(value) <> 0 Then
                    Dim saved As New List(Of String)
                    For Each item As KeyValuePair(Of Integer, DataId) In DataIds
                        saved.Add(item.Key & "=" & item.Value.Value)
                    Next
                    Directory.CreateDirectory(Path.GetDirectoryName(SavedIds()))
                    File.WriteAllLines(SavedIds(), saved.ToArray())
                End If
        End Select
        DataIds(id).Value = value
        DataIds(234).Value = CStr(PowerState())
        Return DataIdText(New String() {m.Groups(1).Value, m.Groups(2).Value, m.Groups(3).Value, m.Groups(4).Value})
    End Function

    ' ErrorLog select,count: newest first; "-clear" empties the log.
    Private Function ErrorLog(ByVal arg As String) As String
        Dim parts As String() = (arg & ",").Split(","c)
        Select Case parts(0).Trim.ToLower
            Case "-clear"
                Errors.Clear()
                ' The error event tells the editor's robot panel to read the log again.
                SendEvent("<E>" & EventError & ",0,<STATUS>0,0</STATUS></E>")
                Return ""
            Case ""
                Dim count As Integer = CInt(Val(parts(1)))
                If count < 0 OrElse count > Errors.Count Then count = Errors.Count
                Return String.Join(vbCrLf, Errors.GetRange(0, count).ToArray())
        End Select
        Throw New GplError(-202, "*Invalid argument*")
    End Function
#End Region

End Class
