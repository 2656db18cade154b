Imports System.IO
Imports System.Reflection
Imports PEdit
Imports PEdit.Tests.ControllerJobTests
Imports TcpGplEdit
Imports Xunit

' The controller's tool windows of the running editor, each opened from the View menu while connected to the stand-in
' controller at 127.0.0.1 (set with File > Set IP Address).
Public Class ToolWindowTests
    ''' <summary>
    ''' Folder that the controller serves as its disk, taken from CONTROLLER_DISK when set; the
    ''' tests write project files under its flash/projects folder and delete them there afterwards.
    ''' </summary>
    Private Shared ReadOnly Disk As String = If(Environment.GetEnvironmentVariable("CONTROLLER_DISK"), "/tmp/controller-disk")
    ' Lines: 3 Dim, 4 WriteLine, 5-7 a loop that runs until stopped.
    Private Const Program As String = "Module Main" & vbCrLf & "    Public Sub Main" & vbCrLf & "        Dim count As Integer" & vbCrLf &
        "        Console.WriteLine(""Hello "" & count)" & vbCrLf & "        Do" & vbCrLf & "            count = 6" & vbCrLf &
        "        Loop" & vbCrLf & "    End Sub" & vbCrLf & "End Module" & vbCrLf

    ' Starts the editor, connects it and loads the project named (made on the flash first) into the controller's
    ' memory; takes the project away again at the end.
    Private Shared Sub Connected(ByVal use As Action(Of pEdit, ModalAnswerer), Optional ByVal project As String = Nothing)
        ' Opening and at once closing a connection to port 1402 checks that a controller is
        ' listening; a refused connection throws, and the Catch branch starts the controller
        ' processes before the editor tries to connect.
        Try
            Using c As New Net.Sockets.TcpClient("127.0.0.1", 1402)
            End Using
        Catch
            ' Climbs from the test binaries folder one parent at a time until it reaches the
            ' folder holding GuidanceTools.slnx, from which the start script's path is built.
            Dim repo As String = AppDomain.CurrentDomain.BaseDirectory
            While Not File.Exists(Path.Combine(repo, "GuidanceTools.slnx"))
                ' TrimEnd is needed because the base directory ends in "/", and GetDirectoryName
                ' of "/a/b/" gives "/a/b", so without it the first step would stay in the same
                ' folder.
                repo = Path.GetDirectoryName(repo.TrimEnd("/"c))
            End While
            ' WaitForExit holds the test until the script has finished, so the editor does not try
            ' to connect before then.
            Process.Start("bash", Path.Combine(repo, "stubs/start-stand-ins.sh")).WaitForExit()
        End Try
        If project IsNot Nothing Then
            ' The project gets a Project.gpr naming Main as its start routine and Main.gpl as its
            ' source, and Main.gpl holds Program, so the line numbers asserted later refer to
            ' Program's lines.
            Directory.CreateDirectory(Path.Combine(Disk, "flash/projects", project))
            File.WriteAllText(Path.Combine(Disk, "flash/projects", project, "Project.gpr"), "ProjectBegin" & vbCrLf & "ProjectName=""" & project & """" & vbCrLf &
                              "ProjectStart=""Main""" & vbCrLf & "ProjectSource=""Main.gpl""" & vbCrLf & "ProjectEnd" & vbCrLf)
            File.WriteAllText(Path.Combine(Disk, "flash/projects", project, "Main.gpl"), Program)
        End If
        ' Set only on the last line of the callback, so it stays False when RunMain ends without
        ' the started window ever handing itself to the callback.
        Dim ran As Boolean = False
        ' A trial begun two days ago is still running, so the editor starts with its full menus
        ' and tool windows instead of the expired-trial layout.
        StoreTrialStart(Now.AddDays(-2))
        Try
            StartupTests.RunMain(DialogResult.No, Sub(frm, answers)
                                                      ' Each handler must be set before the menu click,
                                                      ' because the click shows a modal dialog and returns
                                                      ' only after the answerer's handler has filled the
                                                      ' address in and pressed Apply.
                                                      answers.OnDialog = Sub(f)
                                                                             f.Controls.Find("txtIPAddress", True)(0).Text = "127.0.0.1"
                                                                             CType(f.Controls.Find("btnApply", True)(0), Button).PerformClick()
                                                                         End Sub
                                                      frm.fileSetIpMenuItem.PerformClick()
                                                      ' The connect dialog is answered by pressing its
                                                      ' Connect button, which links the editor to the
                                                      ' controller at the address just set.
                                                      answers.OnDialog = Sub(f) CType(f.Controls.Find("btnConnect", True)(0), Button).PerformClick()
                                                      frm.fileConnectMenuItem.PerformClick()
                                                      ' Cleared so that dialogs shown inside use get only
                                                      ' the plain Answer, unless the test sets a handler
                                                      ' of its own.
                                                      answers.OnDialog = Nothing
                                                      ' The Load command takes the controller path with
                                                      ' backslashes; it loads the project written above
                                                      ' into the controller's memory.
                                                      If project IsNot Nothing Then GPLCOMM.SendCmd("Load \flash\projects\" & project)
                                                      use(frm, answers)
                                                      ' use may have changed Answer (the record test sets
                                                      ' Yes), so it goes back to No for any dialog shown
                                                      ' while the window closes.
                                                      answers.Answer = DialogResult.No
                                                      ran = True
                                                  End Sub)
            ' Fails the test when the window never came up, since the callback's own asserts would
            ' then never have run.
            Assert.True(ran, "the editor's window did not start")
        Finally
            ' Runs even when the test failed, so a project left loaded or on disk cannot affect
            ' the next test that uses the same name.
            If project IsNot Nothing Then
                ' A second Communications in this process would keep an event thread that takes the next
                ' editor's events, so the clean-up talks to the controller over a plain connection.
                ControllerJobTests.Ask("Stop " & project)
                ' After unloading, both the project's folder on flash and the GPL folder of the
                ' same name are removed if present.
                ControllerJobTests.Ask("UNLOAD " & project)
                For Each folder As String In {Path.Combine(Disk, "flash/projects", project), Path.Combine(Disk, "GPL", project)}
                    If Directory.Exists(folder) Then Directory.Delete(folder, True)
                Next
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Finds the tool window by its key and casts its child control; First throws when no window
    ''' has that key, and the cast throws when the child is of another type.
    ''' </summary>
    Private Shared Function Window(Of T As Control)(ByVal frm As pEdit, ByVal key As String) As T
        Return CType(frm.DWM.ToolWindows.First(Function(w) w.Key = key).Child, T)
    End Function

    ' A mouse click on the node, as the tree's MouseDown and Click handlers see it.
    Private Shared Sub ClickNode(ByVal tree As TreeView, ByVal node As TreeNode)
        ' Two pixels inside the node's top-left corner, so a hit test at that point lands on the
        ' node rather than on its edge.
        Dim at As Point = node.Bounds.Location + New Size(2, 2)
        Raise(tree, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, at.X, at.Y, 0))
        Raise(tree, "OnClick", EventArgs.Empty)
    End Sub

    ' Whether the button's caption is drawn: dark pixels inside its border.
    Private Shared Function ShowsCaption(ByVal b As Button) As Boolean
        ' Lets pending paint messages run first, so the screen shows the button as it is now and
        ' not as it was before the last change.
        Application.DoEvents()
        ' The bitmap is 8 pixels smaller than the button in each direction and copied from (4, 4),
        ' leaving out a 4-pixel band for the border; a 75x23 button gives a 67x15 capture.
        Using shot As New Bitmap(b.Width - 8, b.Height - 8), g As Graphics = Graphics.FromImage(shot)
            g.CopyFromScreen(b.PointToScreen(New Point(4, 4)), Point.Empty, shot.Size)
            ' Walks the pixels row by row: index i maps to x = i Mod width and y = i \ width, so i
            ' = 70 in a 67-wide capture is (3, 1); Any stops at the first pixel darker than 0.4
            ' brightness.
            Return Enumerable.Range(0, shot.Width * shot.Height).Any(Function(i) shot.GetPixel(i Mod shot.Width, i \ shot.Width).GetBrightness() < 0.4)
        End Using
    End Function

    ''' <summary>
    ''' SubItems(0) holds the item's own text, so the array starts with the first column and lines
    ''' up with the list's columns.
    ''' </summary>
    Private Shared Function Cells(ByVal item As ListViewItem) As String()
        Return item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text).ToArray()
    End Function

    <Fact>
    Public Sub ThreadsListFollowsThreadEventsAndGotoOpensTheThreadsLine()
        Connected(Sub(frm, answers)
                      frm.toolThreadMenuItem.PerformClick()
                      Dim threads As GplThreading = Window(Of GplThreading)(frm, "ControlThreads")
                      ' Kept as a function instead of a stored item so that every check reads the
                      ' list's current items and sees a row added or replaced after this line.
                      Dim row = Function() threads.lvThreads.Items.Cast(Of ListViewItem).FirstOrDefault(Function(i) i.Text = "Twthreads")
                      GPLCOMM.SendCmd("Start Twthreads -event")
                      ' Waits until the row exists and its state column reads Running before the
                      ' colour is checked.
                      WaitFor(Function() row() IsNot Nothing AndAlso row().SubItems(1).Text = "Running")
                      Assert.Equal(Color.LightGreen, row().BackColor)
                      GPLCOMM.SendCmd("Break Twthreads")
                      WaitFor(Function() row().SubItems(1).Text = "Paused")
                      Dim paused As String() = Cells(row())
                      ' The first five columns are compared; the sixth, kept in paused, holds the
                      ' line number checked after the goto.
                      Assert.Equal({"Twthreads", "Paused", "0, Success", "Twthreads", "Main.gpl"}, paused.Take(5))
                      ' Closing the active document, if one is open, means the goto must open
                      ' Main.gpl itself for the next assert to pass.
                      frm.DWM.ActiveDocument?.Close()
                      row().Selected = True
                      threads.gotoMenuItem.PerformClick()
                      Assert.Equal("Main.gpl", frm.DWM.ActiveDocument.Text)
                      ' The line the editor marks in the opened document must match the line
                      ' column of the paused row.
                      Assert.Equal(CInt(paused(5)), DebugLine(frm))
                  End Sub, "Twthreads")
    End Sub

    <Fact>
    Public Sub StackShowsTheSelectedThreadsFramesAndGotoOpensTheFrameLine()
        Connected(Sub(frm, answers)
                      GPLCOMM.SendCmd("Start Twstack -break -event")
                      ' Waits for the started thread to appear as paused in the editor's thread
                      ' list before selecting it.
                      WaitFor(Function() frm.cbThreads.Items.Contains("Twstack - Paused"))
                      frm.cbThreads.SelectedItem = "Twstack - Paused"
                      ' Setting SelectedItem in code does not raise SelectionChangeCommitted,
                      ' which WinForms raises only for user choices, so it is raised directly for
                      ' the editor to take the new thread.
                      Raise(frm.cbThreads, "OnSelectionChangeCommitted", EventArgs.Empty)
                      frm.toolStackMenuItem.PerformClick()
                      Dim stack As GplStack = Window(Of GplStack)(frm, "ControlStack")
                      ' Expected frame row of the selected thread; the file column is Main.gpl and
                      ' the line column is 3, Program's Dim line.
                      Assert.Equal({"0", "Twstack", "Main", "2", "Main.gpl", "3", "16"}, Cells(stack.lvStack.Items(0)))
                      frm.DWM.ActiveDocument?.Close()
                      stack.lvStack.Items(0).Selected = True
                      stack.gotoMenuItem.PerformClick()
                      Assert.Equal("Main.gpl", frm.DWM.ActiveDocument.Text)
                      Assert.Equal(3, DebugLine(frm))
                  End Sub, "Twstack")
    End Sub

    <Fact>
    Public Sub ConsoleSendsTheLineAtTheCaretAndShowsTheAnswerOrTheError()
        Connected(Sub(frm, answers)
                      frm.toolConsoleMenuItem.PerformClick()
                      Dim box As RichTextBox = Window(Of GplConsole)(frm, "ControlConsole").reConsole
                      ' With the caret at the end of the single line, Enter sends "memory"; the
                      ' reply is appended right after the command text, hence "memoryMemory" at
                      ' the start of the match.
                      box.Text = "memory"
                      box.SelectionStart = box.TextLength
                      Raise(box, "OnKeyPress", New KeyPressEventArgs(Chr(13)))
                      Assert.Matches("^memoryMemory\r?\nFree: .*MB, blocks: \d+\r?\nUsed: ", box.Text)
                      ' The second command goes on a new line, so only the line at the caret is
                      ' sent; the error is expected written into the box after it, not shown as a
                      ' dialog.
                      box.AppendText(vbCrLf & "bogus")
                      Raise(box, "OnKeyPress", New KeyPressEventArgs(Chr(13)))
                      Assert.Matches("\nbogus-201:\*Unknown command\*\r?\n$", box.Text)
                      Assert.Empty(answers.Seen.Where(Function(s) s.StartsWith("Console Error")))
                  End Sub)
    End Sub

    <Fact>
    Public Sub OutputShowsTheConnectMessagesAndTheControllersOutput()
        Connected(Sub(frm, answers)
                      ' Opening Output first creates its window, so it exists to receive text
                      ' while Console is in front.
                      frm.toolOutputMenuItem.PerformClick()
                      Dim output As RichTextBox = Window(Of GplOutput)(frm, "ControlOutput").reOutput
                      ' The program's output reaches Output while the Console tab is in front, and the text stays
                      ' across tab switches; each WriteLine ends its line.
                      frm.toolConsoleMenuItem.PerformClick()
                      GPLCOMM.SendCmd("Start Twoutput -event")
                      WaitFor(Function() output.Text.Contains("Hello 0"))
                      frm.toolOutputMenuItem.PerformClick()
                      ' The text begins with the messages written during the connect at startup,
                      ' followed by the program's line.
                      Assert.Matches("^Attempting to connect to controller: 127\.0\.0\.1\r?\nConnected", output.Text)
                      Assert.Matches("Hello 0\r?\n", output.Text)
                  End Sub, "Twoutput")
    End Sub

    <Fact>
    Public Sub RobotPanelShowsAndSetsPowerSpeedHomeAndErrors()
        ' Filled by DataIdGet while the editor is connected and checked only after the editor has
        ' closed, at the end of the test.
        Dim speed As New Communications.DataIDObj With {.objDataID = 601, .objDataUnit1 = -1}
        ' Power off and not homed, as after the controller's start.
        ControllerJobTests.Ask("PC(241,-1,0,0)=0")
        ControllerJobTests.Ask("PC(2800,1,0,0)=0")
        ' Clears the controller's error log, so the message box starts empty and the later match
        ' can only come from the bogus command.
        ControllerJobTests.Ask("ErrorLog -clear,-1")
        Connected(Sub(frm, answers)
                      frm.toolRobotControlMenuItem.PerformClick()
                      Dim robot As GplRobot = Window(Of GplRobot)(frm, "ControlRobot")
                      ' Laid out as designed: the message box ends above Clear, and the speed slider is inside the panel.
                      Assert.True(robot.txtError.Bottom < robot.btnClear.Top AndAlso robot.pnlSpeed.Bottom <= robot.ClientSize.Height)
                      Assert.Equal("Off: switch on wait", robot.lblStatus.Text)
                      Assert.Equal("Enable", robot.btnDisable.Text)
                      robot.btnDisable.PerformClick()
                      WaitFor(Function() robot.lblStatus.Text = "GPL ready", 7)
                      Assert.Equal("GPL ready", robot.lblStatus.Text)
                      Assert.Equal(Color.Aqua, robot.lblStatus.BackColor)
                      Assert.Equal("Disable", robot.btnDisable.Text)
                      ' Homing changes no power state, so only the 5 s poll shows it.
                      robot.btnHome.PerformClick()
                      WaitFor(Function() robot.btnHome.BackColor = Color.LightGreen, 7)
                      Assert.Equal(Color.LightGreen, robot.btnHome.BackColor)
                      ' Setting Value in code does not raise Scroll, which WinForms raises only
                      ' for user moves, so it is raised directly for the panel to send the new
                      ' speed.
                      robot.tkSpeed.Value = 80
                      Raise(robot.tkSpeed, "OnScroll", EventArgs.Empty)
                      GPLCOMM.DataIdGet(speed)
                      ' An unknown command gives error -201, which the panel is expected to show
                      ' in its message box.
                      GPLCOMM.SendCmd("bogus")
                      WaitFor(Function() robot.txtError.Text.Contains("-201,*Unknown command*"))
                      Assert.Contains("-201,*Unknown command* ", robot.txtError.Text)
                      ' Each of the three buttons must still show dark caption pixels after its
                      ' colours changed.
                      Assert.True({robot.btnHome, robot.btnDisable, robot.btnClear}.All(AddressOf ShowsCaption))
                      robot.btnClear.PerformClick()
                      ' After Clear the controller's error log reads back empty, and the message
                      ' box is then expected to empty too.
                      Assert.Equal("", GPLCOMM.SendCmd("ErrorLog ,10").objData)
                      WaitFor(Function() robot.txtError.Text = "")
                      Assert.Equal("", robot.txtError.Text)
                      robot.btnDisable.PerformClick()
                      WaitFor(Function() robot.btnDisable.Text = "Enable")
                      Assert.DoesNotContain(answers.Seen, Function(s) s.StartsWith("Error"))
                  End Sub)
        Assert.Equal("80", speed.objDataValue)
        ' Puts the value the test changed back to 50, so later tests find the same speed.
        ControllerJobTests.Ask("PC(601,-1,0,0)=50")
    End Sub

    <Fact>
    Public Sub RecordStoresTheRobotsPositionInTheSelectedLocation()
        Connected(Sub(frm, answers)
                      ' The private handler is reached through reflection; given the path of the
                      ' project's Places.gpo it opens that file, whose editor becomes the active
                      ' document.
                      Dim edit As MethodInfo = GetType(pEdit).GetMethod("plFileEditEvent", BindingFlags.NonPublic Or BindingFlags.Instance)
                      edit.Invoke(frm, {Path.Combine(Disk, "flash/projects/Twrecord/Places.gpo"), "", 1, False, New String() {}})
                      Dim objects As GplMotionObjectEdit = CType(frm.DWM.ActiveDocument.Child, GplMotionObjectEdit)
                      ' Selects the top node before Add, which shows a prompt answered with the
                      ' name pick.
                      ClickNode(objects.tvObjects, objects.tvObjects.Nodes(0))
                      answers.OnDialog = Sub(f)
                                             CType(f, dlgPrompt).txtPrompt.Text = "pick"
                                             CType(f, dlgPrompt).btnOK.PerformClick()
                                         End Sub
                      objects.btnAdd.PerformClick()
                      ' Clicking the newly selected node puts its location definition into the
                      ' property grid, read as place.
                      ClickNode(objects.tvObjects, objects.tvObjects.SelectedNode)
                      Dim place = CType(objects.PropertyGrid1.SelectedObject, GplMotionObjectEdit.MotionLocationDefinition)
                      Assert.Equal("pick", place.LocationName)
                      ' Record asks a question first; Yes lets it store the robot's position.
                      answers.Answer = DialogResult.Yes
                      objects.btnRecord.PerformClick()
                      ' Cartesian values recorded with the location's default type.
                      Assert.Equal({400.0F, 0.0F, 300.0F, 0.0F, 90.0F, 180.0F}, {place.X, place.Y, place.Z, place.Yaw, place.Pitch, place.Roll})
                      place.Type = GplMotionObjectEdit.LocationType.Angles
                      objects.btnRecord.PerformClick()
                      ' After switching to Angles, Record fills the joint angles, and X, 400 after
                      ' the first record, now reads 0.
                      Assert.Equal({0.0F, 90.0F, 90.0F, 0.0F, 0.0F, 0.0F, 0.0F}, {place.Angle01, place.Angle02, place.Angle03, place.Angle04, place.Angle05, place.Angle06, place.X})
                  End Sub, "Twrecord")
    End Sub

    ' A reply that cannot be read (no closing DATA tag) fails the stack and thread panels' request; their next refresh
    ' still asks the controller, here a listener of the test's own (on an address of its own) answering each request in
    ' turn, to which the running editor's client connects.
    <Fact>
    Public Sub StackAndThreadsPanelsRefreshAgainAfterAFailedRequest()
        Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Parse("127.0.0.2"), 0)
        listener.Start()
        ' Handed out one per non-empty request line, in arrival order; the two "<DATA>x" replies
        ' lack the closing tag.
        Dim replies As New Queue(Of String)({"<DATA>x", "<DATA>0, P, Main, 2, Main.gpl, 3, 16</DATA>", "<DATA></DATA>", "<DATA>x",
                                             "<DATA>T1, Paused, 0, ""ok"", P, Main, 2, Main.gpl, 3</DATA>"})
        Dim server As New Threading.Thread(Sub()
                                               ' Accepts the one client the editor opens; AutoFlush
                                               ' sends each reply at once instead of holding it in
                                               ' the writer's buffer.
                                               Using c As Net.Sockets.TcpClient = listener.AcceptTcpClient(), r As New StreamReader(c.GetStream()), w As New StreamWriter(c.GetStream()) With {.AutoFlush = True}
                                                   Dim line As String = r.ReadLine()
                                                   ' Stops when the client closes (ReadLine returns
                                                   ' Nothing) or no replies are left; empty lines take
                                                   ' no reply, and no further line is read after the
                                                   ' last reply, so the thread never blocks waiting for
                                                   ' one.
                                                   Do Until line Is Nothing OrElse replies.Count = 0
                                                       ' Each reply is followed by a status line, so every
                                                       ' request gets both parts.
                                                       If line <> "" Then w.WriteLine(replies.Dequeue() & vbCrLf & "<STATUS>0,""ok""</STATUS>")
                                                       If replies.Count > 0 Then line = r.ReadLine()
                                                   Loop
                                               End Using
                                           End Sub) With {.IsBackground = True}
        ' As a background thread it cannot keep the test process alive if the client never
        ' connects or never closes.
        server.Start()
        StoreTrialStart(Now.AddDays(-2))
        Try
            StartupTests.RunMain(DialogResult.No, Sub(frm, answers)
                                                      GPLCOMM.Connect("127.0.0.2", CStr(CType(listener.LocalEndpoint, Net.IPEndPoint).Port))
                                                      Try
                                                          Dim stack As New GplStack
                                                          stack.GPLActivate(GPLCOMM, "", True)
                                                          ' The first request gets an unreadable reply and
                                                          ' must throw; the second call gets the next reply
                                                          ' and fills the list, showing the failure did not
                                                          ' stop later refreshes.
                                                          Assert.ThrowsAny(Of Exception)(Sub() stack.GPLUpdateStack("T1"))
                                                          stack.GPLUpdateStack("T1")
                                                          Assert.Equal({"0", "P", "Main", "2", "Main.gpl", "3", "16"}, Cells(stack.lvStack.Items(0)))
                                                          Dim threads As New GplThreading
                                                          threads.GPLActivate(GPLCOMM, True)
                                                          Assert.ThrowsAny(Of Exception)(Sub() threads.GPLUpdateThread("T1"))
                                                          threads.GPLUpdateThread("T1")
                                                          Assert.Equal({"T1", "Paused", "0, ok"}, Cells(threads.lvThreads.Items(0)).Take(3))
                                                      Finally
                                                          ' Disconnects even when an assert fails, before the
                                                          ' editor's window is closed.
                                                          GPLCOMM.DisConnect()
                                                      End Try
                                                  End Sub)
        Finally
            ' Stops listening even when the run failed.
            listener.Stop()
        End Try
    End Sub

    <Fact>
    Public Sub WebPagesOpenDocumentsSentToTheControllersPages()
        Connected(Sub(frm, answers)
                      Dim pages As New List(Of String)
                      ' Each Web menu item opens its page as a new document, which becomes the
                      ' active one.
                      For Each item As MenuItem In {frm.WebLoginMenuItem, frm.WebOperatorMenuItem, frm.WebPendantMenuItem, frm.WebStartupMenuItem}
                          item.PerformClick()
                          Dim browser As WebBrowser = CType(frm.DWM.ActiveDocument.Child, WebBrowser)
                          ' Waits until the document's key equals the browser's location, after
                          ' which its text is read.
                          WaitFor(Function() frm.DWM.ActiveDocument.Key = browser.LocationURL)
                          pages.Add(frm.DWM.ActiveDocument.Text)
                      Next
                      ' Document texts are the host and page path without the scheme, in the menu
                      ' items' order.
                      Assert.Equal({"127.0.0.1/index.asp", "127.0.0.1/ROMDISK/web/Opr/master/masterfs.html", "127.0.0.1/ROMDISK/web/Opr/jog/jogfs.html",
                                    "127.0.0.1/ROMDISK/web/Sys/syssetup/setup/st_setup.asp"}, pages)
                      frm.toolPendantMenuItem.PerformClick()
                      ' The pendant tool window's address keeps the scheme and uses a path
                      ' different from the Web menu's jog page.
                      Assert.Equal("http://127.0.0.1/Sys/cps/jog/jogfs.html", Window(Of GplWebPendant)(frm, "ControlPendant").LocationURL)
                  End Sub)
    End Sub
End Class
