' Drives the GPL debugger from the editor form. ExecuteDebugAction turns each debug toolbar action
' into a GPLCOMM thread command (break, step, continue, set line, stop all or run project) and
' then refreshes the thread, project and toolbar views. To show where a thread has stopped,
' debugUpdateDebugger and the two debugOpenDebugger overloads search GPLTrackList for an open
' in-memory file of the thread's project, lock that editor read-only with a grey background and
' move the debug cursor. If no such document is open, the file is loaded through the project
' panel. EditorClearDebug undoes the lock when debugging stops. Most of these paths act on the
' thread selected in cbThreads, so callers select it first.
Imports TcpGplEdit.Communications
Imports Pproject.PreciseProject
Imports GplThreading
Imports GplStack

Imports ActiproSoftware.Shared
Imports ActiproSoftware.Shared.UI
Imports ActiproSoftware.SyntaxEditor


Partial Public Class pEdit
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region


#Region "Private GPL Debug Functions"


    ''' <summary>
    ''' Every failed controller command jumps to G_Err, which shows the status code and description
    ''' from msg. Exceptions are shown in their own message box.
    ''' </summary>
    Private Sub ExecuteDebugAction(ByVal action As debugAction)
        Dim msg As New MessageObj()
        Dim cmd As CmdStatus
        Dim th_name As String = ""
        Dim proj_name As String = ""
        Dim thread As ThreadStatusObj
        Dim LineNumber As Integer
        Dim retry As Integer

        ' Both names are read once here, so each case acts on the selections as they were on
        ' entry, even if a case later changes the combo boxes.
        th_name = GetSelectedName(cbThreads.SelectedItem)
        proj_name = GetSelectedName(cbLoadedProject.SelectedItem)

        Try
            Select Case action
                Case debugAction.debugPause
                    msg = GPLCOMM.ThreadBreak(th_name)

                    If msg.objStatusCode <> 0 Then GoTo G_Err

                Case debugAction.debugStartBreak
                    cmd = New CmdStatus()
                    ' On success the thread list is refreshed first so the new thread exists in
                    ' cbThreads before it is selected and opened in the debugger.
                    cmd = GPLCOMM.RunProject(proj_name, proj_name, True, True, 0, False)
                    If cmd.objStatusCode = 0 Then
                        UpdateThreadList()
                        ' Selects the thread named like the loaded project, so
                        ' debugOpenDebugger below reads that thread.
                        SelectComboBoxName(cbThreads, proj_name)
                        debugOpenDebugger("", 0)
                    Else
                        MessageBox.Show(cmd.objStatusCode & ": " & cmd.objStatusDesc, "Debug Start Error", _
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If


                Case debugAction.debugStepOut
                    msg = GPLCOMM.ThreadStep(th_name, StepFlags.StepOut, True)
                    If msg.objStatusCode <> 0 Then GoTo G_Err

                Case debugAction.debugStepInto
                    msg = GPLCOMM.ThreadStep(th_name, StepFlags.StepInto, True)
                    If msg.objStatusCode <> 0 Then GoTo G_Err

                ' With no thread selected, or a selected thread that is NotRunning, the request
                ' becomes a full DebugStart instead and returns here. Only a live thread is sent
                ' ThreadContinue and then redrawn.
                Case debugAction.debugContinue
                    Dim test As String = GetSelectedName(cbThreads.SelectedItem)
                    If test.Length >= 0 Then
                        If test.Length = 0 Then
                            ExecuteAppAction(AppAction.DebugStart)
                            Exit Sub
                        Else
                            thread = GetThreadObject(False, test)
                            If thread.objThreadState = ThreadStatusObj.ThreadState.NotRunning Then
                                ExecuteAppAction(AppAction.DebugStart)
                                Exit Sub
                            End If
                        End If
                    End If
                    msg = GPLCOMM.ThreadContinue(th_name, False)
                    If msg.objStatusCode <> 0 Then GoTo G_Err
                    debugUpdateDebugger(th_name)

                Case debugAction.debugStepOver
                    msg = GPLCOMM.ThreadStep(th_name, StepFlags.StepOver, True)
                    If msg.objStatusCode <> 0 Then GoTo G_Err

                Case debugAction.debugStepGoto
                    LineNumber = editor.Caret.Position.Line + 1

                    msg = GPLCOMM.ThreadSet(th_name, LineNumber, False)
                    If msg.objStatusCode <> 0 Then GoTo G_Err
                    ' After the thread has moved, its info is reread and the debugger is reopened
                    ' through this same method so the cursor follows the new line. The threads
                    ' panel is refreshed only when it is showing.
                    GetThreadInfo(True)
                    ExecuteDebugAction(debugAction.debugOpenDebugger)
                    If twThreads.Active Then plThreads.GPLRefreshThreads()


                Case debugAction.debugStop
                    ' Code -752 is retried. SoftEstop is sent at most once, on the first retry.
                    ' ThreadStopAll runs at most four times (retry 0 to 3) before the loop gives
                    ' up and reports the last status through G_Err.
                    retry = 0
                    Try
                        While True
                            msg = GPLCOMM.ThreadStopAll()
                            Select Case msg.objStatusCode
                                Case -752 'CmdNoActiveThreads
                                    If retry >= 3 Then Exit While
                                    If SoftEstopActive And retry = 0 Then
                                        msg = GPLCOMM.SoftEstop()
                                    End If
                                    retry += 1
                                Case 0
                                    ' Status 0 skips the error report and goes straight to the
                                    ' shared refresh below.
                                    GoTo G_Continue
                                Case Else
                                    GoTo G_Err
                            End Select

                        End While
                        GoTo G_Err

                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Debug Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

' An exception inside the stop loop is shown and also lands here, so the thread, project and
' toolbar views are refreshed either way. Editors locked for debugging are unlocked.
G_Continue:
                    GetThreadInfo(True)
                    UpdateThreadList()
                    ' After the stop, the project and toolbar views are rebuilt, the debug lock is
                    ' cleared from editors, and the stack panel is emptied if it is active.
                    UpdateProjectList()
                    UpdateDebugToolBar()
                    EditorClearDebug()

                    If twStack.Active Then plStack.GPLThreadClear()
                    Exit Sub

                Case debugAction.debugSwitch
                    Exit Sub


                Case debugAction.debugToolbar
                    ' Visibility is read before UpdateDebugToolBar. When the toolbar is hidden at
                    ' that point, the thread list is filled and the thread named like the loaded
                    ' project is selected in advance.
                    Dim tb As Boolean = tbDebug.Visible
                    If tb = False Then
                        UpdateThreadList()
                        Dim selection As String = GetSelectedName(cbLoadedProject.SelectedItem)
                        SelectComboBoxName(cbThreads, selection)
                    End If

                    UpdateDebugToolBar()

                    ' The thread combo and its label follow the toolbar's visibility after the
                    ' update. Auto refresh is always switched off by this action.
                    cbThreads.Visible = tbDebug.Visible
                    lblThread.Visible = tbDebug.Visible

                    GPLDebugRefresh = False
                    tbAutoRefresh.Pushed = False

                Case debugAction.debugToolbarShow
                    UpdateThreadList()
                    Dim selection As String = GetSelectedName(cbLoadedProject.SelectedItem)
                    SelectComboBoxName(cbThreads, selection)
                    UpdateDebugToolBar()

                Case debugAction.debugToolbarHide
                    UpdateDebugToolBar()

                Case debugAction.debugOpenDebugger
                    debugUpdateDebugger(GetSelectedName(cbThreads.SelectedItem))

                ' Visual Basic cases do not fall through, so debugStart does nothing here. Only
                ' debugAutoRefresh toggles the refresh flag and the button state.
                Case debugAction.debugStart
                Case debugAction.debugAutoRefresh
                    GPLDebugRefresh = Not GPLDebugRefresh
                    tbAutoRefresh.Pushed = GPLDebugRefresh

            End Select
            ' The normal path ends here so that the G_Err report below runs only when reached by
            ' GoTo.
            Exit Sub


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Debug Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Exit Sub

G_Err:
        MessageBox.Show(msg.objStatusCode & ": " & msg.objStatusDesc, "Debug Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Sub


    ''' <summary>
    ''' Only documents whose key begins with EPrefix are treated as GEdit wrappers. Of those, only
    ''' editors left read-only by the debug view are unlocked, stripped of "debug" indicators and
    ''' set back to white.
    ''' </summary>
    Private Sub EditorClearDebug()
        Dim item As ActiproSoftware.DockableWindow.DWDocumentWindow
        For Each item In Me.DWM.Documents
            If item.Key.Substring(0, 1) = EPrefix Then
                Dim wrap As GEdit = DirectCast(item.Child, GEdit)
                If wrap.SyntaxEditor1.Document.ReadOnly Then
                    wrap.SyntaxEditor1.Document.ReadOnly = False
                    wrap.SyntaxEditor1.Document.Indicators.Clear("debug")
                    wrap.SyntaxEditor1.BackColor = Color.White
                End If
            End If
        Next

    End Sub


    ''' <summary>
    ''' With FileNameOverride empty, the file and line come from the selected thread's status. With
    ''' it set, the thread still supplies the project and state, but the given file and 1-based line
    ''' are used.
    ''' </summary>
    Private Sub debugOpenDebugger(ByVal FileNameOverride As String, ByVal LineNumberOverride As Integer)
        Dim th_name As String
        th_name = GetSelectedName(cbThreads.SelectedItem)

        If th_name Is Nothing Then Exit Sub
        If th_name.Length = 0 Then Exit Sub

        Dim th As New ThreadStatusObj()
        th = GPLCOMM.ThreadShow(th_name)

        Dim FileName As String
        If th.objStatusCode = 0 Then

            ' Only the text after the first dot is taken as the extension, so "Main.gpo" yields
            ' "gpo" and a name without a dot yields "".
            If FileNameOverride.Length > 0 Then FileName = FileNameOverride Else FileName = th.objFileName
            Dim proj_name As String = th.objProjectName

            Dim val As String() = FileName.Split(".")
            Dim extension As String
            If val.Length > 1 Then
                extension = val(1)
            Else
                extension = ""
            End If

            If extension.ToLower() = "gpo" Then
                MessageBox.Show("The thread has stopped inside of code generated by the Object Editor.  This can only be resolved by changing properties in the Object Editor.", "Object Editor Code Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ElseIf th.objThreadState <> ThreadStatusObj.ThreadState.ThreadComplete Then
                If twProject.Active = False Then twProject.Activate()
                plProject.GPLDebugMemoryFile(proj_name, FileName)

                If FileNameOverride.Length > 0 Then
                    EditorSetDebugCursor(LineNumberOverride - 1)
                Else
                    EditorSetDebugCursor(th.objLineNumber - 1)
                End If
            End If

        Else
            MessageBox.Show(th.objStatusCode & ": " & th.objStatusDesc)
        End If

    End Sub

    ''' <summary>
    ''' Returns the text before the first dot, so "Main.gpl" gives "Main". A name without a dot
    ''' gives "".
    ''' </summary>
    Private Function GetModuleName(ByVal FileName As String) As String
        Dim val As String() = FileName.Split(".")
        If val.Length > 1 Then
            GetModuleName = val(0)
        Else
            GetModuleName = ""
        End If
    End Function

    ''' <summary>
    ''' The folder holding the file, after splitting on / or \. "\GPL\Demo\Main.gpl" splits into "",
    ''' "GPL", "Demo", "Main.gpl" and gives "Demo", as "/flash/projects/Demo/Main.gpl" does. Fewer
    ''' than three segments give "".
    ''' </summary>
    Private Function GetProjectName(ByVal Path As String) As String
        Dim val As String() = Path.Split(New [Char]() {"/"c, "\"c})
        If val.Length > 2 Then
            GetProjectName = val(val.Length - 2)
        Else
            GetProjectName = ""
        End If
    End Function

    ''' <summary>
    ''' Scans backward for the last / or \ and returns everything before it, so "\GPL\Demo\Main.gpl"
    ''' gives "\GPL\Demo". If no separator is found, the loop ends without a Return and the function
    ''' yields Nothing.
    ''' </summary>
    Private Function GetProjectPath(ByVal Path As String) As String
        For startpos As Integer = Path.Length - 1 To 0 Step -1
            Dim ch As String
            ch = Path.Substring(startpos, 1)
            Select Case ch
                Case "\", "/"
                    Return Path.Substring(0, startpos)
            End Select
        Next
    End Function

    ''' <summary>
    ''' Uses GetThreadObject instead of ThreadShow. Failures go to the console only, so auto refresh
    ''' can call this repeatedly without raising dialogs.
    ''' </summary>
    Private Sub debugUpdateDebugger(ByVal ThreadName As String)

        If ThreadName Is Nothing Then Exit Sub
        If ThreadName.Length = 0 Then Exit Sub
        Dim th As New ThreadStatusObj()
        th = GetThreadObject(False, ThreadName)

        If th.objStatusCode = 0 Then

            Dim KeyResult As String

            Dim val As String() = th.objFileName.Split(".")
            ' Threads stopped in a .gpo file are skipped here without any message.
            If val.Length < 2 OrElse val(1).ToLower <> "gpo" Then

                Dim FileName, ProjectName As String
                Dim IsOpen As Boolean
                FileName = th.objFileName
                ProjectName = th.objProjectName

                IsOpen = False
                Dim item As GPLTrackItem
                For Each item In GPLTrackList
                    ' A tracked item matches when its name, with '*' trimmed from both ends,
                    ' equals the thread's file ignoring case, it came from memory, and the folder
                    ' from its path names the thread's project. So "*Main.gpl" under
                    ' "/flash/projects/Demo/" matches Main.gpl in project Demo.
                    If FileName.ToLower = item.FileName.ToLower.Trim("*"c) AndAlso _
                        item.OriginIs = Resource.CFileMemory AndAlso _
                            GetProjectName(item.Path).ToLower = ProjectName.ToLower Then
                        IsOpen = True
                        KeyResult = item.TagName
                        Exit For
                    End If
                Next

                If IsOpen = True Then
                    Dim doc As ActiproSoftware.DockableWindow.DWDocumentWindow
                    For Each doc In Me.DWM.Documents
                        If doc.Key = KeyResult Then
                            'make appropriate changes to make editor non-editable
                            '  get window object fromkey
                            '  set window activation to true
                            doc.Activate()
                            Dim wrap As GEdit = DirectCast(doc.Child, GEdit)
                            wrap.Focus()
                            ' The matching editor is locked and greyed only if it is still
                            ' editable, so repeated refreshes leave it unchanged.
                            If wrap.SyntaxEditor1.Document.ReadOnly = False Then
                                wrap.SyntaxEditor1.Document.ReadOnly = True
                                wrap.SyntaxEditor1.BackColor = Color.LightGray
                            End If

                            ' Without auto refresh, the thread state decides the view. NotRunning
                            ' unlocks the editor field and clears its indicators, ThreadComplete
                            ' only clears the indicators, and any other state moves the cursor.
                            ' With auto refresh on, the cursor always moves.
                            If GPLDebugRefresh = False Then
                                Select Case th.objThreadState
                                    Case ThreadStatusObj.ThreadState.NotRunning
                                        editor.Document.Indicators.Clear("debug")
                                        editor.Document.ReadOnly = False
                                        editor.BackColor = Color.White
                                    Case ThreadStatusObj.ThreadState.ThreadComplete
                                        editor.Document.Indicators.Clear("debug")
                                    Case Else
                                        Call EditorSetDebugCursor(th.objLineNumber - 1)
                                End Select
                            Else
                                EditorSetDebugCursor(th.objLineNumber - 1)
                            End If
                            Exit Sub
                        End If
                    Next

                Else
                    'if it is not open, lets activate the file
                    If th.objThreadState <> ThreadStatusObj.ThreadState.NotRunning Then
                        ' A file that is not open is loaded only for a thread that is running or
                        ' stopped, never for one that is NotRunning.
                        debugOpenDebugger("", 0)
                    End If
                End If
            End If

        Else
            Console.WriteLine("debugUpdateDebugger Error " & th.objStatusDesc)
        End If

    End Sub


    ''' <summary>
    ''' Unlike the two-argument overload, this one is given the project, file and 1-based line
    ''' directly instead of reading them from a thread. It uses the same GPLTrackList match to find
    ''' an open editor.
    ''' </summary>
    Private Sub debugOpenDebugger(ByVal ProjectName As String, ByVal FileName As String, ByVal FileLine As Integer)

        If ProjectName Is Nothing Then Exit Sub
        If ProjectName.Length = 0 Then Exit Sub

        Dim KeyResult As String
        Dim doProject As String

        Dim IsOpen As Boolean
        Dim doFileName As String = FileName
        doProject = ProjectName

        IsOpen = False
        Dim item As GPLTrackItem
        For Each item In GPLTrackList
            If doFileName.ToLower = item.FileName.ToLower.Trim("*"c) AndAlso _
                item.OriginIs = Resource.CFileMemory AndAlso _
                    GetProjectName(item.Path).ToLower = doProject.ToLower Then
                IsOpen = True
                KeyResult = item.TagName
                Exit For
            End If
        Next

        If IsOpen = True Then
            Dim doc As ActiproSoftware.DockableWindow.DWDocumentWindow
            For Each doc In DWM.Documents
                If doc.Key = KeyResult Then
                    'If file is already open, activate it.
                    'make appropriate changes to make editor non-editable
                    '  get window object fromkey
                    '  set window activation to true
                    doc.Activate()
                    Dim wrap As GEdit = DirectCast(doc.Child, GEdit)
                    wrap.Focus()
                    If wrap.SyntaxEditor1.Document.ReadOnly = False Then
                        wrap.SyntaxEditor1.Document.ReadOnly = True
                        wrap.SyntaxEditor1.BackColor = Color.LightGray
                    End If
                    Call EditorSetDebugCursor(FileLine - 1)
                    Exit Sub
                End If
            Next


        Else
            'if it is not open, lets activate the file
            debugOpenDebugger(FileName, FileLine)
        End If



    End Sub

#End Region

End Class
