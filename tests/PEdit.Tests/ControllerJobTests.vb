Imports System.IO
Imports System.Reflection
Imports ActiproSoftware.SyntaxEditor
Imports PEdit
Imports TcpGplEdit
Imports Xunit

' The editor's controller jobs, each started from the main window against the stand-in controller and the FTP server,
' at the address the user sets with File > Set IP Address (the preferences): 127.0.0.1.
Public Class ControllerJobTests
    Private Shared ReadOnly Disk As String = If(Environment.GetEnvironmentVariable("CONTROLLER_DISK"), "/tmp/controller-disk")
    ' Lines: 3 Dim, 4 count = 5, 5 WriteLine, 6-8 a loop that runs until stopped.
    Private Const Program As String = "Module Main" & vbLf & "    Public Sub Main" & vbLf & "        Dim count As Integer" & vbLf &
        "        count = 5" & vbLf & "        Console.WriteLine(""Count "" & count)" & vbLf & "        Do" & vbLf &
        "            count = 6" & vbLf & "        Loop" & vbLf & "    End Sub" & vbLf & "End Module" & vbLf

    Private Shared Sub StartStandIns()
        Try
            ' A successful connect proves the port is listening, and the Using block closes the
            ' probe at once.
            Using c As New Net.Sockets.TcpClient("127.0.0.1", 1402)
            End Using
            Using c As New Net.Sockets.TcpClient("127.0.0.1", 21)
            End Using
        Catch
            ' Climbs from the build output folder, one parent per pass, until it reaches the
            ' folder holding GuidanceTools.slnx, where the stubs folder sits.
            Dim repo As String = AppDomain.CurrentDomain.BaseDirectory
            While Not File.Exists(Path.Combine(repo, "GuidanceTools.slnx"))
                repo = Path.GetDirectoryName(repo.TrimEnd("/"c))
            End While
            ' Waits for the script itself to exit before the test goes on to connect.
            Process.Start("bash", Path.Combine(repo, "stubs/start-stand-ins.sh")).WaitForExit()
        End Try
    End Sub

    ' A project on the controller's flash as the editor writes one: Project.gpr naming Main.gpl.
    Private Shared Sub MakeProject(ByVal name As String)
        ' CreateDirectory keeps a folder that already exists, and the writes overwrite both files,
        ' so a rerun starts from the same content.
        Dim folder As String = Path.Combine(Disk, "flash/projects", name)
        Directory.CreateDirectory(folder)
        ' Project.gpr is written with CR LF endings while Main.gpl keeps Program's LF endings.
        File.WriteAllText(Path.Combine(folder, "Project.gpr"), "ProjectBegin" & vbCrLf & "ProjectName=""" & name & """" & vbCrLf &
                          "ProjectStart=""Main""" & vbCrLf & "ProjectSource=""Main.gpl""" & vbCrLf & "ProjectEnd" & vbCrLf)
        File.WriteAllText(Path.Combine(folder, "Main.gpl"), Program)
    End Sub

    ' Sets the address in the preferences with File > Set IP Address.
    Private Shared Sub SetAddress(ByVal frm As pEdit, ByVal answers As ModalAnswerer, ByVal address As String)
        ' OnDialog is set before the click because the menu item shows the preferences dialog
        ' modally and the answerer fills it in when it appears.
        answers.OnDialog = Sub(f)
                               f.Controls.Find("txtIPAddress", True)(0).Text = address
                               Press(f, "btnApply")
                           End Sub
        frm.fileSetIpMenuItem.PerformClick()
    End Sub

    ' The preferences file that File > Set IP Address saves beside the program, taken away after the run.
    Private Shared Sub DropPreferences()
        File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Preferences.gpr"))
    End Sub

    ''' <summary>
    ''' Finds the named control anywhere under the form; no match fails at the index and a control
    ''' that is not a Button fails at the cast.
    ''' </summary>
    Private Shared Sub Press(ByVal f As Form, ByVal button As String)
        CType(f.Controls.Find(button, True)(0), Button).PerformClick()
    End Sub

    ' Starts the editor, sets the address, connects with File > Connect and hands the window on; the projects named
    ' are made on the flash first and taken away from the controller (memory, threads, flash) at the end.
    Private Shared Sub Connected(ByVal use As Action(Of pEdit, ModalAnswerer), ByVal ParamArray projects() As String)
        StartStandIns()
        ' A trial started two days ago, so the licence check at start-up finds days left.
        StoreTrialStart(Now.AddDays(-2))
        ' Written before the editor starts, so the projects are already on the flash when it
        ' connects.
        For Each p As String In projects
            MakeProject(p)
        Next
        Try
            Dim ran As Boolean = False
            ' The callback runs with the main window shown; the connect dialog is answered with
            ' Connect and OnDialog is cleared afterwards so no later dialog in the job gets
            ' pressed.
            StartupTests.RunMain(DialogResult.No, Sub(frm, answers)
                                                      SetAddress(frm, answers, "127.0.0.1")
                                                      answers.OnDialog = Sub(f) Press(f, "btnConnect")
                                                      frm.fileConnectMenuItem.PerformClick()
                                                      answers.OnDialog = Nothing
                                                      use(frm, answers)
                                                      ' The job may change the answer, as the disconnect
                                                      ' test does with Yes; putting back No means whatever
                                                      ' the window asks while closing gets the answer
                                                      ' RunMain was given.
                                                      answers.Answer = DialogResult.No
                                                      ran = True
                                                  End Sub)
            ' ran stays False if the window closes or RunMain returns before calling back, so an
            ' early exit fails the test instead of passing silently.
            Assert.True(ran, "the editor closed before the job ran")
        Finally
            ' Runs even after a failed assertion, so one test's projects and preferences never
            ' reach the next.
            DropPreferences()
            For Each p As String In projects
                ' Each UNLOAD goes through Ask on a fresh connection, independent of whatever
                ' state the editor's own connection was left in.
                Ask("UNLOAD " & p)
            Next
            For Each p As String In projects
                ' Both the flash copy and the GPL copy that disconnect saves to are removed, each
                ' only if present, so a project that never reached the GPL folder does not throw.
                For Each folder As String In {Path.Combine(Disk, "flash/projects", p), Path.Combine(Disk, "GPL", p)}
                    If Directory.Exists(folder) Then Directory.Delete(folder, True)
                Next
            Next
        End Try
    End Sub

    ' One request to the controller on a connection of the test's own (the client's Communications keeps its state per process).
    Friend Shared Function Ask(ByVal request As String) As String
        ' The request goes out as one ASCII line ending in CR LF.
        Using c As New Net.Sockets.TcpClient("127.0.0.1", 1402), reader As New StreamReader(c.GetStream())
            Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(request & vbCrLf)
            c.GetStream().Write(bytes, 0, bytes.Length)
            Dim reply As String = ""
            ' The reply is read line by line, each rejoined with LF, until a line containing
            ' </STATUS> has arrived; a reply of one DATA line and one STATUS line returns as two
            ' lines.
            Do Until reply.Contains("</STATUS>")
                reply &= reader.ReadLine() & vbLf
            Loop
            Return reply
        End Using
    End Function

    ''' <summary>
    ''' Reads a member by name whether public or not, field first and then property; used for panels
    ''' the window keeps private, such as plProject and plOutput.
    ''' </summary>
    Private Shared Function Field(Of T)(ByVal owner As Object, ByVal name As String) As T
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim f As FieldInfo = owner.GetType().GetField(name, flags)
        If f IsNot Nothing Then Return CType(f.GetValue(owner), T)
        ' A name that matches no field reaches here, and one that matches no property either ends
        ' in an exception.
        Return CType(owner.GetType().GetProperty(name, flags).GetValue(owner), T)
    End Function

    ''' <summary>
    ''' Invokes a protected On... method directly, which raises the event as real input would
    ''' without needing a visible window or mouse; the method is looked up by e's runtime type.
    ''' </summary>
    Friend Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {e.GetType()}, Nothing).Invoke(c, New Object() {e})
    End Sub

    ''' <summary>
    ''' Polls done every 20 ms while pumping the message loop, so handlers and timers on this thread
    ''' keep running; the default 5 seconds is about 250 polls.
    ''' </summary>
    Friend Shared Sub WaitFor(ByVal done As Func(Of Boolean), Optional ByVal seconds As Integer = 5)
        Dim until As Date = Now.AddSeconds(seconds)
        ' A timeout returns quietly, leaving the assertion that follows to report the failure.
        Do Until done() OrElse Now > until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ' The project manager's tree ("tvProjects" or "tvMemory"): the node at "GPL Flash/Name/Main.gpl", each part matched
    ' by its start, expanded on the way and selected with the mouse as the user does; then the context menu entry.
    Private Shared Sub ProjectMenu(ByVal frm As pEdit, ByVal tree As String, ByVal treePath As String, ByVal entry As String)
        ' The tree lives inside the project panel, which is reached through Field because the
        ' window does not expose it.
        Dim tv As TreeView = CType(Field(Of Control)(frm, "plProject").Controls.Find(tree, True)(0), TreeView)
        Dim nodes As TreeNodeCollection = tv.Nodes
        Dim found As TreeNode = Nothing
        For Each part As String In treePath.Split("/"c)
            ' First node in tree order whose text begins with the part, so a node text with
            ' anything after the name still matches; each level is expanded before its children
            ' are searched.
            found = nodes.Cast(Of TreeNode).First(Function(n) n.Text.StartsWith(part))
            found.Expand()
            nodes = found.Nodes
        Next
        Dim r As Rectangle = found.Bounds
        ' A left press at the node's left edge, half-way down its height, lets the tree's own hit
        ' test select the node, then OnClick follows as after a real click.
        Raise(tv, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + r.Height \ 2, 0))
        Raise(tv, "OnClick", EventArgs.Empty)
        ' Nothing as entry stops at the selection, which the callers use to choose the target of
        ' File > New, Import or Export.
        If entry IsNot Nothing Then tv.ContextMenu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = entry).PerformClick()
        Application.DoEvents()
    End Sub

    ' Loads a flash project into the controller's memory from the project manager and picks it in the Project drop-down.
    Private Shared Sub LoadProject(ByVal frm As pEdit, ByVal name As String)
        ProjectMenu(frm, "tvProjects", "GPL Flash/" & name, "Load Project to controller memory")
        ' OnDropDown refills the loaded-project list first, and OnSelectionChangeCommitted acts on
        ' the pick; setting SelectedItem alone does not raise SelectionChangeCommitted.
        Raise(frm.cbLoadedProject, "OnDropDown", EventArgs.Empty)
        frm.cbLoadedProject.SelectedItem = frm.cbLoadedProject.Items.Cast(Of String).First(Function(s) s.StartsWith(name))
        Raise(frm.cbLoadedProject, "OnSelectionChangeCommitted", EventArgs.Empty)
    End Sub

    Private Shared Function Editor(ByVal frm As pEdit) As SyntaxEditor
        ' The active document's child must be a GEdit; any other document type fails at the cast.
        Return CType(frm.DWM.ActiveDocument.Child, GEdit).SyntaxEditor1
    End Function

    ' The one-based line of the current-line (debug) indicator in the active editor, 0 without one.
    Friend Shared Function DebugLine(ByVal frm As pEdit) As Integer
        Dim ed As SyntaxEditor = Editor(frm)
        ' Document lines are zero-based, hence i + 1; the first line carrying the debug indicator
        ' wins.
        For i As Integer = 0 To ed.Document.Lines.Count - 1
            If ed.Document.Lines(i).Indicators.Contains("debug") Then Return i + 1
        Next
        Return 0
    End Function

    Private Shared Function Output(ByVal frm As pEdit) As String
        ' The whole text of the output panel's rich text box, read afresh on each call.
        Return Field(Of Control)(frm, "plOutput").Controls.Find("reOutput", True)(0).Text
    End Function

    Private Shared Sub Debug(ByVal frm As pEdit, ByVal button As ToolBarButton)
        ' A ToolBarButton has no PerformClick, so the toolbar's protected OnButtonClick is invoked
        ' with the button, and DoEvents lets the handler's queued work run.
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.tbDebug, {New ToolBarButtonClickEventArgs(button)})
        Application.DoEvents()
    End Sub

    ' Starts Cj project with break: paused on its first statement, the memory file opened at that line.
    Private Shared Sub StartWithBreak(ByVal frm As pEdit, ByVal name As String)
        LoadProject(frm, name)
        frm.debugStartBreakMenuItem.PerformClick()
        ' The document check comes first, so DebugLine never looks for an editor that is not open
        ' yet.
        WaitFor(Function() frm.DWM.ActiveDocument IsNot Nothing AndAlso DebugLine(frm) = 3)
    End Sub

    <Fact>
    Public Sub ConnectsToTheAddressSetAndDisconnectSavesEachEditedFileToItsOwnPath()
        ' Both projects are loaded and their Main.gpl files opened from the memory tree, so two
        ' edited files are open when the disconnect asks about saving.
        Connected(Sub(frm, answers)
                      ' The title carries the address that SetAddress put in the preferences.
                      Assert.Contains("Connected: 10417, 127.0.0.1", frm.Text)
                      Assert.Contains("Connected", Output(frm))
                      LoadProject(frm, "Cjsave")
                      LoadProject(frm, "Cjsave2")
                      ProjectMenu(frm, "tvMemory", "Cjsave/Main.gpl", "E&dit")
                      Editor(frm).Document.Text = "' first" & vbCrLf & Program
                      ProjectMenu(frm, "tvMemory", "Cjsave2/Main.gpl", "E&dit")
                      Editor(frm).Document.Text = "' second" & vbCrLf & Program
                      ' Cancelled at the question whether to save, the disconnect leaves the editor connected.
                      answers.Answer = DialogResult.Cancel
                      frm.fileDisconnectMenuItem.PerformClick()
                      ' Yes to the same question saves each edited file and completes the
                      ' disconnect, so the title no longer shows Connected.
                      answers.Answer = DialogResult.Yes
                      Assert.Contains("Connected: 10417", frm.Text)
                      frm.fileDisconnectMenuItem.PerformClick()
                      Assert.DoesNotContain("Connected", frm.Text)
                      ' Each saved file starts with its own marker, so neither save was written to
                      ' the other project's path.
                      Assert.StartsWith("' first", File.ReadAllText(Path.Combine(Disk, "GPL/Cjsave/Main.gpl")))
                      Assert.StartsWith("' second", File.ReadAllText(Path.Combine(Disk, "GPL/Cjsave2/Main.gpl")))
                  End Sub, "Cjsave", "Cjsave2")
    End Sub

    <Fact>
    Public Sub AWrongAddressEndsInTheConnectionFailureMessage()
        StartStandIns()
        StoreTrialStart(Now.AddDays(-2))
        Dim answers As ModalAnswerer = StartupTests.RunMain(DialogResult.No, Sub(frm, a)
                                                                                 ' A different loopback address, on which the connect
                                                                                 ' is expected to fail.
                                                                                 SetAddress(frm, a, "127.0.0.2")
                                                                                 Dim shown As Integer = 0
                                                                                 ' The first connect dialog is pressed Connect; any
                                                                                 ' later showing of it is cancelled, so the menu
                                                                                 ' click returns instead of retrying.
                                                                                 a.OnDialog = Sub(f)
                                                                                                  shown += 1
                                                                                                  f.Tag = Nothing
                                                                                                  Press(f, If(shown = 1, "btnConnect", "btnCancel"))
                                                                                              End Sub
                                                                                 frm.fileConnectMenuItem.PerformClick()
                                                                                 ' After the failure the title reads Offline.
                                                                                 Assert.Contains("* Offline *", frm.Text)
                                                                             End Sub)
        ' Not in a Finally, so a failing assertion inside the callback leaves the preferences file
        ' behind.
        DropPreferences()
        ' RunMain returns the answerer, so the messages it answered can still be read after the
        ' window has closed.
        Assert.Contains(answers.Seen, Function(s) s.StartsWith("Connection Error: "))
    End Sub

    <Fact>
    Public Sub FilesOpenFromBothManagersAndSaveBackAndFileNewMakesAProject()
        Connected(Sub(frm, answers)
                      ' Opened from the project manager, the file matches Program apart from
                      ' trailing whitespace.
                      ProjectMenu(frm, "tvProjects", "GPL Flash/Cjfiles/Main.gpl", "E&dit")
                      Assert.Equal(Program.TrimEnd(), Editor(frm).Document.Text.TrimEnd())
                      Editor(frm).Document.Text = "' from the project manager" & vbCrLf & Program
                      ' Save writes back to the flash copy of the project.
                      frm.fileSaveMenuItem.PerformClick()
                      Assert.StartsWith("' from the project manager", File.ReadAllText(Path.Combine(Disk, "flash/projects/Cjfiles/Main.gpl")))

                      frm.toolsFileManagerMenuItem.PerformClick()
                      ' The file manager shows the controller disk as a tree, walked by exact text
                      ' from the flash root, each level expanded before its children are searched.
                      Dim tv As TreeView = Field(Of Control)(frm, "plFileManager").Controls.OfType(Of TreeView)().First()
                      Dim node As TreeNode = tv.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "flash")
                      For Each part As String In {"projects", "Cjfiles", "Project.gpr"}
                          node.Expand()
                          node = node.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = part)
                      Next
                      tv.SelectedNode = node
                      tv.ContextMenu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = "Edit File").PerformClick()
                      ' The document opened from the file manager is titled with the bare file
                      ' name.
                      Assert.Equal("Project.gpr", frm.DWM.ActiveDocument.Text)
                      Editor(frm).Document.Text = Editor(frm).Document.Text.Replace("ProjectEnd", "' from the file manager" & vbCrLf & "ProjectEnd")
                      frm.fileSaveMenuItem.PerformClick()
                      Assert.Contains("' from the file manager", File.ReadAllText(Path.Combine(Disk, "flash/projects/Cjfiles/Project.gpr")))

                      ' Connected made Cjnew on the flash; it is removed here so File > New must
                      ' create it, and Connected's cleanup still removes the new one.
                      Directory.Delete(Path.Combine(Disk, "flash/projects/Cjnew"), True)
                      ' The project window is shown and its GPL Flash root selected without a menu
                      ' entry, so File > New acts at the flash root; the answer names the project
                      ' and picks flash.
                      frm.toolProjectMenuItem.PerformClick()
                      ProjectMenu(frm, "tvProjects", "GPL Flash", Nothing)
                      answers.OnDialog = Sub(f)
                                             f.Controls.Find("txtProjectName", True)(0).Text = "Cjnew"
                                             CType(f.Controls.Find("rbFlash", True)(0), RadioButton).Checked = True
                                             Press(f, "btnAdd")
                                         End Sub
                      frm.fileNewMenuItem.PerformClick()
                      Assert.True(File.Exists(Path.Combine(Disk, "flash/projects/Cjnew/Project.gpr")))
                  End Sub, "Cjfiles", "Cjnew")
    End Sub

    <Fact>
    Public Sub ImportAndExportFromTheFileMenuCopyAProjectInAndOut()
        ' Unique temp folders for each run; the import source's last folder, Cjimport, names the
        ' project to import.
        Dim outside As String = Path.Combine(Path.GetTempPath(), "cj-export-" & Guid.NewGuid.ToString("N"))
        Dim source As String = Path.Combine(Path.GetTempPath(), "cj-import-" & Guid.NewGuid.ToString("N"), "Cjimport")
        Directory.CreateDirectory(outside)
        Directory.CreateDirectory(source)
        File.WriteAllText(Path.Combine(source, "Project.gpr"), "ProjectBegin" & vbCrLf & "ProjectName=""Cjimport""" & vbCrLf & "ProjectSource=""Main.gpl""" & vbCrLf & "ProjectEnd" & vbCrLf)
        File.WriteAllText(Path.Combine(source, "Main.gpl"), Program)
        Try
            Connected(Sub(frm, answers)
                          ' pick prepares the next dialog: the project panel's folder browser gets
                          ' its path and the dialog is closed with OK, so the menu handler reads
                          ' the chosen folder.
                          Dim pick = Sub(folder As String)
                                         answers.OnDialog = Sub(f)
                                                                Field(Of FolderBrowserDialog)(Field(Of Object)(frm, "plProject"), "FolderBrowserDialog1").SelectedPath = folder
                                                                f.DialogResult = DialogResult.OK
                                                            End Sub
                                     End Sub
                          ' Connected made Cjimport on the flash; it is removed so the import
                          ' itself has to write it.
                          Directory.Delete(Path.Combine(Disk, "flash/projects/Cjimport"), True)
                          ProjectMenu(frm, "tvProjects", "GPL Flash", Nothing)
                          pick(source)
                          frm.FileImportProjectMenuItem.PerformClick()
                          ' The wait allows for a copy that finishes after the menu click has
                          ' returned.
                          WaitFor(Function() File.Exists(Path.Combine(Disk, "flash/projects/Cjimport/Main.gpl")))
                          Assert.Equal(Program.TrimEnd(), File.ReadAllText(Path.Combine(Disk, "flash/projects/Cjimport/Main.gpl")).TrimEnd())

                          ' Export acts on the project selected in the tree, here Cjexport, made
                          ' by Connected.
                          ProjectMenu(frm, "tvProjects", "GPL Flash/Cjexport", Nothing)
                          pick(outside)
                          frm.FileExportProjectMenuItem.PerformClick()
                          WaitFor(Function() File.Exists(Path.Combine(outside, "Cjexport/Main.gpl")))
                          Assert.Equal(Program.TrimEnd(), File.ReadAllText(Path.Combine(outside, "Cjexport/Main.gpl")).TrimEnd())
                      End Sub, "Cjimport", "Cjexport")
        Finally
            Directory.Delete(outside, True)
            ' The parent of source is the unique import folder, so the whole temporary tree is
            ' removed.
            Directory.Delete(Path.GetDirectoryName(source), True)
        End Try
    End Sub

    <Fact>
    Public Sub CompileRunAndStartWithBreakShowTheThread()
        Connected(Sub(frm, answers)
                      LoadProject(frm, "Cjrun")
                      ' Compile only reports its project and a success status in the output panel
                      ' without running it.
                      frm.cmDebugCompileOnlyMenuItem.PerformClick()
                      Assert.Contains("Compile Project: Cjrun", Output(frm))
                      Assert.Contains("Status: 0:Success", Output(frm))
                      frm.debugStartMenuItem.PerformClick()
                      ' Count 5 is printed by the program's WriteLine; the endless loop after it
                      ' keeps the thread running so its state can be read.
                      WaitFor(Function() Output(frm).Contains("Count 5"))
                      Assert.Contains("Count 5", Output(frm))
                      ' The threads list fills on drop-down with entries of the form project -
                      ' state.
                      Raise(frm.cbThreads, "OnDropDown", EventArgs.Empty)
                      Assert.Contains("Cjrun - Running", frm.cbThreads.Items.Cast(Of String))
                      ' Stop all ends the running thread before the same project is started again
                      ' with a break.
                      frm.debugStopAllMenuItem.PerformClick()
                      frm.debugStartBreakMenuItem.PerformClick()
                      WaitFor(Function() frm.DWM.ActiveDocument IsNot Nothing AndAlso DebugLine(frm) = 3)
                      Assert.Equal("Cjrun - Paused", frm.cbThreads.SelectedItem)
                      Assert.Equal("Main.gpl", frm.DWM.ActiveDocument.Text)
                      Assert.Equal(3, DebugLine(frm))
                  End Sub, "Cjrun")
    End Sub

    <Fact>
    Public Sub SteppingContinuePauseStopAndSetNextLineMoveTheCurrentLine()
        Connected(Sub(frm, answers)
                      StartWithBreak(frm, "Cjstep")
                      ' From the Dim, step over reaches count = 5, the fourth line.
                      Debug(frm, frm.tbStepOver)
                      WaitFor(Function() DebugLine(frm) = 4)
                      Assert.Equal(4, DebugLine(frm))
                      ' With no calls in Main, step into and step out each advance one line here,
                      ' to the WriteLine and then to Do.
                      Debug(frm, frm.tbStepInto)
                      WaitFor(Function() DebugLine(frm) = 5)
                      Assert.Equal(5, DebugLine(frm))
                      Debug(frm, frm.tbStepOut)
                      WaitFor(Function() DebugLine(frm) = 6)
                      Assert.Equal(6, DebugLine(frm))
                      ' GoToLine is zero-based, so 3 puts the caret on the fourth line, count = 5;
                      ' set next line moves the current line there without running, so it is read
                      ' with no wait.
                      Editor(frm).SelectedView.GoToLine(3)
                      Debug(frm, frm.tbGoto)
                      Assert.Equal(4, DebugLine(frm))
                      ' Continue runs the thread into the loop; the wait asks the controller
                      ' itself until the thread's line is 6 or more.
                      Debug(frm, frm.tbStart)
                      WaitFor(Function() GPLCOMM.ThreadShow("Cjstep").objLineNumber >= 6)
                      Debug(frm, frm.tbPause)
                      WaitFor(Function() DebugLine(frm) >= 6)
                      Assert.Equal("Cjstep - Paused", frm.cbThreads.SelectedItem)
                      ' Pausing inside the loop can land on any of its three lines, 6 to 8.
                      Assert.InRange(DebugLine(frm), 6, 8)
                      Debug(frm, frm.tbStop)
                      ' A stopped thread reads as NotRunning, which leaves its file editable with no current line.
                      WaitFor(Function() CStr(frm.cbThreads.SelectedItem) = "Cjstep - NotRunning" AndAlso Not Editor(frm).Document.ReadOnly)
                      Assert.Equal("Cjstep - NotRunning", frm.cbThreads.SelectedItem)
                      Assert.False(Editor(frm).Document.ReadOnly)
                      Assert.Equal(0, DebugLine(frm))
                  End Sub, "Cjstep")
    End Sub

    <Fact>
    Public Sub BreakpointsAreSetFromTheMarginAndToggleAndCleared()
        ' Asks the controller for its breakpoint lines; Nothing means none are set.
        Dim breaks = Function() GPLCOMM.BreakPointShow().ObjFileLine
        Connected(Sub(frm, answers)
                      LoadProject(frm, "Cjbreak")
                      ProjectMenu(frm, "tvMemory", "Cjbreak/Main.gpl", "E&dit")
                      Dim ed As SyntaxEditor = Editor(frm)
                      Dim margin As Control = ed.Controls.Cast(Of Control).First(Function(c) c.GetType().Name = "MarginPanel")
                      Dim box As RichTextBox = ed.Controls.OfType(Of RichTextBox)().First()
                      Raise(margin, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 5, box.GetPositionFromCharIndex(box.GetFirstCharIndexFromLine(3)).Y + 2, 0))
                      ed.SelectedView.GoToLine(4)
                      frm.debugToggleBreakMenuItem.PerformClick()
                      Assert.Equal({4, 5}, breaks().OrderBy(Function(n) n))
                      Assert.True(ed.Document.Lines(3).Indicators.Contains("break3") AndAlso ed.Document.Lines(4).Indicators.Contains("break4"))
                      ' Clearing the module removes both; a toggle then sets one on the caret line
                      ' again, which clear breakpoint removes.
                      frm.debugClearModule.PerformClick()
                      Assert.Null(breaks())
                      frm.debugToggleBreakMenuItem.PerformClick()
                      frm.debugClearBreakMenuItem.PerformClick()
                      Assert.Null(breaks())
                  End Sub, "Cjbreak")
    End Sub

    <Fact>
    Public Sub EvaluateAndQuickInfoShowAVariableWhilePaused()
        Connected(Sub(frm, answers)
                      StartWithBreak(frm, "Cjeval")
                      ' Two step overs leave the thread on the WriteLine, after count = 5 has run,
                      ' so count holds 5.
                      Debug(frm, frm.tbStepOver)
                      WaitFor(Function() DebugLine(frm) = 4)
                      Debug(frm, frm.tbStepOver)
                      WaitFor(Function() DebugLine(frm) = 5)
                      Dim g As GEdit = CType(frm.DWM.ActiveDocument.Child, GEdit)
                      ' The offset is taken in Program and used in the editor, which holds the
                      ' same text.
                      Dim at As Integer = Program.IndexOf("count = 5")
                      g.SyntaxEditor1.Controls.OfType(Of RichTextBox)().First().Select(at, 5)
                      g.EditorEvaluatorMenuItem.PerformClick()
                      Dim eval As dlgEvaluate = Application.OpenForms.OfType(Of dlgEvaluate)().First()
                      Assert.Equal("5", eval.txtResult.Text)
                      ' The mouse rests one character into count.
                      Assert.Equal("5", EditorJobTests.QuickInfo(g.SyntaxEditor1, at + 1))
                  End Sub, "Cjeval")
    End Sub

    <Fact>
    Public Sub TheThreadAndProjectDropDownsOpenTheEditorAtThePausedLine()
        Connected(Sub(frm, answers)
                      StartWithBreak(frm, "Cjdrop")
                      Debug(frm, frm.tbStepOver)
                      WaitFor(Function() DebugLine(frm) = 4)
                      ' Each document is closed before the selection, so it is the drop-down
                      ' itself that reopens Main.gpl at the paused line.
                      frm.DWM.ActiveDocument.Close()
                      Raise(frm.cbThreads, "OnDropDown", EventArgs.Empty)
                      frm.cbThreads.SelectedItem = "Cjdrop - Paused"
                      Raise(frm.cbThreads, "OnSelectionChangeCommitted", EventArgs.Empty)
                      Assert.Equal("Main.gpl", frm.DWM.ActiveDocument.Text)
                      Assert.Equal(4, DebugLine(frm))
                      frm.DWM.ActiveDocument.Close()
                      ' The loaded-project combo still holds Cjdrop from LoadProject, so
                      ' committing it reopens the file.
                      Raise(frm.cbLoadedProject, "OnSelectionChangeCommitted", EventArgs.Empty)
                      Assert.Equal("Main.gpl", frm.DWM.ActiveDocument.Text)
                      Assert.Equal(4, DebugLine(frm))
                  End Sub, "Cjdrop")
    End Sub

    <Fact>
    Public Sub ThePanicButtonTurnsTheRobotPowerOff()
        ' The data value is set to 1 first, so reading 0 afterwards shows the panic button changed
        ' it.
        Dim power As New Communications.DataIDObj With {.objDataID = 241, .objDataUnit1 = -1, .objDataValue = 1}
        Connected(Sub(frm, answers)
                      GPLCOMM.DataIdPut(power)
                      GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm.toolBar, {New ToolBarButtonClickEventArgs(frm.robPanic)})
                  End Sub)
        ' Read over the test's own connection after the editor has closed; the DATA element must
        ' end in 0.
        Assert.Contains(" = 0</DATA>", Ask("PD 241,-1,0,0"))
    End Sub
End Class
