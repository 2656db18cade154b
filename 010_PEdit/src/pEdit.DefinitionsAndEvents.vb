' Handles events of the main editor form for a GPL controller: it works out what an identifier in
' the editor refers to, keeps the thread and project combo boxes and the debugger panes in step
' with the controller, animates a status-bar activity light, and opens controller web pages in
' document windows. Definition lookup runs a chain of token-stream searches (the current
' procedure, top-of-file declarations, the enclosing module, then procedures after a Public
' keyword) and falls back to a project cache. When a variable turns out to be of a class, it
' rewrites the dotted name and repeats. Controller traffic arrives through gComm: each transaction
' stamps Globals.GPLheartbeatTime, which the heartbeat timer reads on every tick, and GPL events
' are acted on only when raised on the thread named GPLMain. Browser document windows are re-keyed
' by the title-change handler, so later requests for the same page find the open window instead of
' creating another.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Microsoft.Win32
Imports System.Data.OleDb
Imports System.Reflection

Imports TcpGplEdit
Imports GPL
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.WinUICore
Imports ActiproSoftware.DockableWindow

Partial Public Class pEdit
    Inherits System.Windows.Forms.Form

#Region " Events "

    ''' <summary>
    ''' Resolves FullName, a name that may be dotted as variable.member, and does so only when the
    ''' document language key is GPL; for any other language it returns with ReturnDefName and
    ''' ReturnDesc empty and ReturnOffset at -1. ReturnFile and Resource are written only once the
    ''' cache stage is reached, so on an earlier hit they keep whatever the caller passed in. When a
    ''' source declaration is found, ReturnOffset carries the start offset of the declaring token.
    ''' </summary>
    Private Sub editor_GetDefinition(ByVal FullName As String, ByVal StartOffset As Integer, ByRef ReturnDefName As String, ByRef ReturnDesc As String, ByRef ReturnFile As String, ByRef Resource As Integer, ByRef ReturnOffset As Integer)
        ' new solution reads everything up to (and not including) the dot
        ' returns the dim of the word and for each type of word a definition
        ' objects
        ' variables
        ' module level toens
        ' users control tokens
        ' functions & Subrouctine tokens
        ' exclude searching for any true object (without a dim).
        Try
            Dim Parts() As String
            Dim ReturnName As String
            Dim CacheDefName As String
            ReturnDefName = "" : ReturnDesc = "" : ReturnOffset = -1

            Dim menu As IntelliPromptMemberList = editor.IntelliPrompt.MemberList
            ' redo allows exactly one restart from the source scans: the first time a variable's
            ' declared class is found, the lookup starts over with the rewritten name; after that,
            ' a further class match jumps ahead to the next stage instead.
            Dim redo As Boolean = False
            If editor.Document.Language.Key = "GPL" Then
' Restart point for that first class match; the outer loop also repeats on its own whenever the
' cache stage rewrites FullName to a different class.
RedoLookup:
                Do While FullName.Length > 0
                    menu.ImageList = ActiproSoftware.SyntaxEditor.SyntaxEditor.ReflectionImageList
                    menu.Clear()

                    ' Without a loaded keyword table, the whole lookup is abandoned and the
                    ' outputs keep their initial values.
                    If Globals.GPLkeywords Is Nothing Then Exit Do
                    ' Matches the whole FullName case-insensitively and ignores keywords whose
                    ' Output is empty. A keyword in the gpl group is described by its bare name;
                    ' any other is described as group plus display text, e.g. group Robot with
                    ' display Move(x) gives Robot.Move(x).
                    For Each keyword As GPL.Keyword In Globals.GPLkeywords
                        If keyword.Name.ToLower = FullName.ToLower And keyword.Output.Length > 0 Then
                            If keyword.MemberOf.ToLower = "gpl" Then
                                ReturnDesc = keyword.Name
                                ReturnDefName = keyword.Name
                                Exit Sub
                            Else
                                ReturnDesc = keyword.MemberOf + "." + keyword.Display
                                ReturnDefName = keyword.Name
                                Exit Sub
                            End If
                        End If
                    Next

                    ' The stream is taken at the token under the end of the selection and then
                    ' moved to StartOffset, so the backward scan begins at the caller's offset.
                    Dim stream As TokenStream = editor.Document.GetTokenStream(editor.Document.Tokens.IndexOf(editor.SelectedView.Selection.EndOffset - 1))
                    stream.Position = StartOffset

                    ' Stage one walks backward from StartOffset through the current procedure.
                    ' Reaching a Sub or Function keyword means the header was passed without a
                    ' matching Dim, so control drops to the top-of-file declaration search.
                    Do While stream.Position > 0
                        Dim token As Token = stream.ReadReverse()

                        Select Case token.Key
                            Case "IdentifierToken", "NativeTypeToken"
                            Case "ReservedWordToken", "SubReservedWordToken"
                                If token.Text.ToLower = "sub" OrElse token.Text.ToLower = "function" Then
                                    Exit Do
                                ElseIf token.Text.ToLower = "dim" Then
                                    'Process the ReturnDefName
                                    ReturnOffset = token.StartOffset
                                    ' The position just after reading Dim backward is saved; if
                                    ' this Dim declares some other name, the backward scan resumes
                                    ' from here.
                                    Dim savePoint As Integer = stream.Position
                                    ' Only Parts(0) is compared with declared names and only
                                    ' Parts(1) is carried over, so for a.b.c the rewritten name
                                    ' keeps b and drops c.
                                    Parts = FullName.Split(".")

                                    Do While stream.Position > 0
                                        token = stream.Read()
                                        Select Case token.Key.ToLower
                                            Case "endofdocumenttoken"
                                                GoTo SearchDeclarations
                                            Case Else
                                                ' A token equal to the variable name starts the hunt
                                                ' for its As clause; the first identifier or class
                                                ' name after As becomes the new FullName.
                                                If token.Text.ToLower = Parts(0).ToLower Then
                                                    Do While stream.Position > 0
                                                        token = stream.Read()
                                                        Select Case token.Key
                                                            Case "EndOfDocumentToken"
                                                                GoTo SearchDeclarations
                                                            Case Else
                                                                If token.Text.ToLower = "as" Then
                                                                    'Move to the append statement
                                                                    Do While stream.Position > 0
                                                                        token = stream.Read()
                                                                        Select Case token.Key
                                                                            Case "IdentifierToken", "ClassNameToken"
                                                                                ' Example: FullName r.Move with Dim r As Robot
                                                                                ' becomes Robot.Move, and on the first such match
                                                                                ' the lookup restarts at the keyword check with that
                                                                                ' name.
                                                                                FullName = token.Text
                                                                                'Go check for parts...
                                                                                If Parts.Length > 1 Then FullName += "." & Parts(1)
                                                                                If redo Then
                                                                                    GoTo SearchDeclarations
                                                                                Else
                                                                                    redo = True
                                                                                    GoTo RedoLookup
                                                                                End If
                                                                            ' A native type ends the lookup at once: with
                                                                            ' FullName n and Dim n As Integer, both outputs
                                                                            ' become Integer and ReturnOffset stays at the Dim.
                                                                            Case "NativeTypeToken"
                                                                                FullName = token.Text
                                                                                'Go check for parts...
                                                                                If Parts.Length > 1 Then FullName += "." & Parts(1)
                                                                                ReturnDefName = FullName
                                                                                ReturnDesc = FullName
                                                                                Exit Sub
                                                                            Case "EndOfDocumentToken"
                                                                                GoTo SearchDeclarations
                                                                        End Select
                                                                    Loop
                                                                End If
                                                        End Select
                                                    Loop
                                                End If
                                                ' An As reached without meeting the variable name
                                                ' means this Dim declared something else, so the
                                                ' position is restored and the backward scan carries
                                                ' on.
                                                If token.Text.ToLower = "as" Then
                                                    stream.Position = savePoint
                                                    Exit Do
                                                End If
                                        End Select
                                    Loop
                                Else
                                    ReturnOffset = 0
                                End If
                            Case Else
                                ' Any token other than identifiers, native types and the reserved
                                ' words above clears an offset recorded from an earlier Dim.
                                ReturnOffset = 0
                        End Select
                    Loop

' Stage two reads forward from the top of the document through declarations made before the first
' Sub or Function. It treats Dim, Private and Public as declaration keywords and matches only the
' first segment of FullName.
SearchDeclarations:
                    'Use the same search for the variables in the declaration area of your script file, top down search
                    'look for each of the reserved words above or the And/Period code. When you see one verify that you see
                    'as immediately following it. BTW you need to read the dim statement if present beforehead
                    stream.Position = 1
                    ' The offset is cleared so that a value left from stage one cannot survive
                    ' into this stage.
                    ReturnOffset = 0
                    Do While stream.Position > 0
                        Dim token As Token = stream.Read()
                        Select Case token.Key
                            Case "EndOfDocumentToken"
                                ReturnOffset = 0
                                Exit Do
                            Case "IdentifierToken", "NativeTypeToken"
                            Case "ReservedWordToken", "SubReservedWordToken", "FunctionReservedWordToken"
                                If token.Text.ToLower = "sub" OrElse token.Text.ToLower = "function" Then
                                    Exit Do
                                ElseIf token.Text.ToLower = "dim" Or token.Text.ToLower = "private" Or token.Text.ToLower = "public" Then
                                    'Process the ReturnDefName
                                    ReturnOffset = token.StartOffset
                                    Dim savePoint As Integer = stream.Position
                                    Do While stream.Position > 0
                                        token = stream.Read()
                                        Select Case token.Key.ToLower
                                            Case "endofdocumenttoken"
                                                GoTo SearchCache
                                            Case Else
                                                ' A Sub or Function met while reading a declaration
                                                ' ends this stage and moves to the module search.
                                                If token.Text.ToLower = "sub" OrElse token.Text.ToLower = "function" Then
                                                    GoTo SearchModule
                                                ElseIf token.Text.ToLower = FullName.Split("."c)(0).ToLower Then
                                                    Do While stream.Position > 0
                                                        token = stream.Read()
                                                        Select Case token.Key
                                                            Case "EndOfDocumentToken"
                                                                GoTo SearchCache
                                                            Case Else
                                                                If token.Text.ToLower = "as" Then
                                                                    'Move to the append statement
                                                                    Do While stream.Position > 0
                                                                        token = stream.Read()
                                                                        Select Case token.Key
                                                                            ' Unlike the procedure stage, a native type also
                                                                            ' triggers the retry here. The member is kept as
                                                                            ' there.
                                                                            Case "IdentifierToken", "ClassNameToken", "NativeTypeToken"
                                                                                ' Parts is split again here because stage one may
                                                                                ' not have split the name, or may have split an
                                                                                ' earlier value of FullName.
                                                                                Parts = FullName.Split(".")
                                                                                FullName = token.Text
                                                                                If Parts.Length > 1 Then FullName += "." & Parts(1)
                                                                                If redo Then
                                                                                    GoTo SearchCache
                                                                                Else
                                                                                    redo = True
                                                                                    GoTo RedoLookup
                                                                                End If
                                                                            Case "EndOfDocumentToken"
                                                                                GoTo SearchModule
                                                                        End Select
                                                                    Loop
                                                                End If
                                                        End Select
                                                    Loop
                                                End If
                                                ' As in stage one, an As for a different name
                                                ' restores the saved position and continues the
                                                ' forward scan after that declaration keyword.
                                                If token.Text.ToLower = "as" Then
                                                    stream.Position = savePoint
                                                    Exit Do
                                                End If
                                        End Select
                                    Loop
                                End If
                            Case Else
                                ReturnOffset = 0
                        End Select
                    Loop

' Stage three looks backward from StartOffset for a Module keyword; only if one is found are the
' procedure headers after it, up to End Module, compared with FullName.
SearchModule:
                    'Read back to the reserved word module. Then read up to the end module reserved word or eof token
                    'If neither of these tokens are found then ignore the var dim statement. 
                    'Otherwise, match the variable in the same way we did above. Only break out when a sub/function/module word is found

                    'Set streams position back to the current StartOffSet location since we clobbered it
                    'look for "namespace.classname.Method(variable)"
                    stream.Position = StartOffset
                    ReturnOffset = 0
                    ' Scope records whether a Module keyword lies before StartOffset; reaching the
                    ' document start without one leaves it False, and the module pass is skipped.
                    Dim Scope As Boolean = False
                    Dim foundDim As Boolean
                    'read every token back-wards until we run into a ModuleReservedWordToken
                    Do While stream.Position > 0
                        Dim token As Token = stream.ReadReverse()
                        Select Case token.Key
                            Case "ModuleReservedWordToken"
                                Scope = True
                                Exit Do
                            Case "EndOfDocumentToken"
                                'Incomplete scoping, so skip this step
                        End Select
                    Loop
                    If Scope Then
                        'Second we assume we found module scoping variablesand so we now look forward beginning where we ended
                        'in the scoping read to look for the declaration of this object
                        foundDim = False
                        ' The forward read starts where the backward read stopped, i.e. at the
                        ' Module keyword, and stops at End Module or the end of the document.
                        Do While stream.Position > 0
                            Dim token As Token = stream.Read()
                            Select Case token.Key
                                Case "EndOfDocumentToken", "EndModuleReservedWordToken"
                                    Exit Do
                                Case "IdentifierToken", "NativeTypeToken"
                                Case "SubReservedWordToken", "FunctionReservedWordToken"
                                    'Process the ReturnDefName
                                    Dim subName As String = token.Text
                                    ReturnOffset = token.StartOffset
                                    Do While stream.Position > 0
                                        token = stream.Read()
                                        Select Case token.Key
                                            Case "IdentifierToken"
                                                subName += token.Text
                                                ' Here the whole FullName, not its first segment,
                                                ' must equal the procedure name, compared
                                                ' case-insensitively.
                                                If token.Text.ToLower = FullName.ToLower Then
                                                    'Read to: LineTerminatorToken, CommentStartToken, or EndOfDocumentToken
                                                    Do While stream.Position > 0
                                                        token = stream.Read()
                                                        Select Case token.Key
                                                            Case "LineTerminatorToken", "CommentStartToken"
                                                                ReturnDefName = subName
                                                                ReturnDesc = subName
                                                                Exit Sub
                                                            ' Reaching the end of the document before a line end
                                                            ' counts as not found and clears the outputs this
                                                            ' stage sets.
                                                            Case "EndOfDocumentToken"
                                                                ReturnDefName = ""
                                                                ReturnDesc = ""
                                                                ReturnOffset = 0
                                                                Exit Sub
                                                            Case Else
                                                                subName += token.Text
                                                        End Select
                                                    Loop
                                                End If
                                            ' A header line that ends without the name matching
                                            ' returns control to the module scan for the next
                                            ' header.
                                            Case "EndOfDocumentToken", "LineTerminatorToken"
                                                ReturnOffset = 0
                                                Exit Do
                                            Case Else
                                                subName += token.Text
                                        End Select
                                    Loop
                                Case Else
                                    ReturnOffset = 0
                            End Select
                        Loop
                    End If


                    'Third we assume not found, and dim var is at the topmost layer of the script.
                    stream.Position = 1
                    ReturnOffset = 0
                    foundDim = False
                    Do While stream.Position > 0
                        Dim token As Token = stream.Read()
                        Select Case token.Key
                            Case "ReservedWordToken"
                                If token.Text.ToLower = "public" Then
                                    Do While stream.Position > 0
                                        token = stream.Read()
                                        Select Case token.Key
                                            Case "EndOfDocumentToken"
                                                GoTo SearchCache
                                            Case "IdentifierToken", "NativeTypeToken"
                                            Case "SubReservedWordToken", "FunctionReservedWordToken"
                                                'Process the ReturnDefName
                                                Dim subName As String = token.Text
                                                ReturnOffset = token.StartOffset
                                                Do While stream.Position > 0
                                                    token = stream.Read()
                                                    Select Case token.Key
                                                        Case "IdentifierToken"
                                                            subName += token.Text
                                                            If token.Text.ToLower = FullName.ToLower Then
                                                                'Read to: LineTerminatorToken, CommentStartToken, or EndOfDocumentToken
                                                                Do While stream.Position > 0
                                                                    token = stream.Read()
                                                                    Select Case token.Key
                                                                        Case "LineTerminatorToken", "CommentStartToken"
                                                                            ReturnDefName = subName
                                                                            ReturnDesc = subName
                                                                            Exit Sub
                                                                        Case "EndOfDocumentToken"
                                                                            ReturnDefName = ""
                                                                            ReturnDesc = ""
                                                                            ReturnOffset = 0
                                                                            Exit Sub
                                                                        Case Else
                                                                            subName += token.Text
                                                                    End Select
                                                                Loop
                                                            End If
                                                        Case "EndOfDocumentToken", "LineTerminatorToken"
                                                            ReturnOffset = 0
                                                            Exit Do
                                                        Case Else
                                                            subName += token.Text
                                                    End Select
                                                Loop
                                            Case Else
                                                ReturnOffset = 0
                                        End Select
                                    Loop
                                End If
                            Case "EndOfDocumentToken"
                                Exit Do
                        End Select
                    Loop

SearchCache:
                    ' Stage five asks the project cache about the first segment of FullName. The
                    ' query is scoped to the current track's project name, path and origin.
                    ReturnOffset = 0
                    'Provide the cache list with project info so that the search is focused
                    'rather than trying to resolve v2.junk when we are in v1 for example
                    Dim CacheList As New Globals.CacheProjectList
                    CacheList.ProjectName = GetProjectName(Globals.GPLTrackCurrent.Path)
                    CacheList.ProjectPath = GetProjectPath(Globals.GPLTrackCurrent.Path)
                    CacheList.ProjectType = Globals.GPLTrackCurrent.OriginIs

                    'Lookup to see if this is a class type FullName
                    'ret: PublicName, DisplayName (Net/FullURL, ie Web.WebControls.TextArea, y, 2, 520)
                    Parts = FullName.Split(".")
                    ReturnName = Parts(0)
                    Dim objReturn As String = ""
                    Dim Location As Integer = 0
                    ' CacheSearchForLocation fills the file, the resource location, the definition
                    ' name and the offset; the file and location are passed straight back to the
                    ' caller.
                    Globals.CacheSearchForLocation(CacheList, ReturnName, objReturn, Location, CacheDefName, ReturnOffset)
                    Resource = Location
                    ReturnFile = objReturn

                    ' A negative offset marks a variable the cache resolved itself: its magnitude
                    ' is the offset and CacheDefName is the answer, e.g. -120 returns offset 120
                    ' with that name.
                    If ReturnOffset < 0 Then
                        'Cache read our variable and returned a name location in the definition name field
                        'only read this field. And ignore the classname/filename fields.
                        ReturnOffset = Math.Abs(ReturnOffset)
                        ReturnDefName = CacheDefName
                        ReturnDesc = CacheDefName
                        Exit Sub
                    ElseIf CacheDefName Is Nothing OrElse CacheDefName.Length <= 0 Then
                        'Not a fully describable object, may be a language construct, or a variable ready not falling under the above schemas.
                        Exit Sub
                    ElseIf CacheDefName.ToLower = ReturnName.ToLower AndAlso Parts.Length <= 2 Then
                        'The cache gave back the same class name, so another pass would find nothing new.
                        Exit Sub
                    Else
                        ' Reached when the cache named a class for the first segment. An empty
                        ' definition name, or the same name back with at most two parts, has
                        ' already ended the lookup. Otherwise FullName becomes that class plus the
                        ' member, e.g. r.Move with r cached as Robot gives Robot.Move, and the
                        ' outer loop runs every stage again.
                        If Parts.Length > 1 Then
                            FullName = CacheDefName & "." & Parts(1)
                        Else
                            FullName = CacheDefName
                        End If
                        'We have determined that this is a class with a method/property/variable following
                        'based on the 2 above searches. Feed class.sub/function/var to cache read lookup
                    End If
                Loop
            End If
        Catch ex As Exception
            ' Errors are only logged, so the caller receives whatever outputs were set before the
            ' failure.
            Console.WriteLine("GetDef Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the thread list each time the drop-down opens and sets the box background back to
    ''' white.
    ''' </summary>
    Private Sub cbThreads_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbThreads.DropDown
        UpdateThreadList()
        cbThreads.BackColor = Color.White
    End Sub

    Private Sub cbThreads_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbThreads.SelectionChangeCommitted
        ' Only acts while connected: the chosen thread is reselected by name, the debugger is
        ' opened on it and, if the stack window is active, its stack is reloaded. Focus moves to
        ' the toolbar whether or not a connection exists.
        If Globals.IsConnected Then
            ' Used to update the Threads Window being VIEWed. Does not reflect the active thread
            'when notified by the controller that a thread has changed state
            Dim ThreadName As String
            ThreadName = GetSelectedName(cbThreads.SelectedItem)
            ' An empty name means no usable selection, so nothing is opened.
            If ThreadName.Length > 0 Then
                SelectComboBoxName(cbThreads, ThreadName)
                ExecuteDebugAction(debugAction.debugOpenDebugger)
                If twStack.Active Then
                    plStack.GPLUpdateStack(ThreadName)
                End If
            End If
        End If
        toolBar.Focus()
    End Sub

    Private Sub cbLoadedProject_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbLoadedProject.SelectionChangeCommitted
        Dim threads As New ArrayList
        Dim ProjectName As String = GetSelectedName(cbLoadedProject.SelectedItem)
        If ProjectName.Length > 0 Then
            SelectComboBoxName(cbLoadedProject, ProjectName)
            ' Finds the first thread of the chosen project, with project names compared
            ' case-insensitively, that is paused or stopped on an error, and makes it the current
            ' debug thread. Threads of other projects, threads in other states and threads without
            ' a project name are passed over.
            threads = GetThreadInfo(False)
            For Each ThreadInfo As Communications.ThreadStatusObj In threads
                If Not ThreadInfo.objProjectName Is Nothing AndAlso ThreadInfo.objProjectName.ToLower = ProjectName.ToLower AndAlso (ThreadInfo.objThreadState = Communications.ThreadStatusObj.ThreadState.Paused Or ThreadInfo.objThreadState = Communications.ThreadStatusObj.ThreadState.ThreadError) Then
                    UpdateDebugToolBar()
                    SelectComboBoxName(cbThreads, ThreadInfo.objThreadName)
                    Dim ThreadName As String = GetSelectedName(cbThreads.SelectedItem)
                    If ThreadName.Length > 0 Then
                        ExecuteDebugAction(debugAction.debugOpenDebugger)
                    End If
                    If twStack.Active Then
                        plStack.GPLUpdateStack(ThreadName)
                    End If
                    Exit For
                End If
            Next
            ' The toolbar is refreshed after the scan whether or not a thread was found; nothing
            ' happens at all when no project name was selected.
            UpdateDebugToolBar()
            toolBar.Focus()
        End If
    End Sub

    Private Sub InitHeartBeat()
        ' Places a 16 by 16 image label near the left edge of the status bar, starting on image 0
        ' of ilGplComm, the image the heartbeat timer shows when idle.
        lblHeartbeat.Width = 16
        lblHeartbeat.Height = 16
        lblHeartbeat.Location = New Point(5, 3)
        lblHeartbeat.BorderStyle = BorderStyle.None
        lblHeartbeat.FlatStyle = FlatStyle.Flat
        lblHeartbeat.ImageList = ilGplComm
        lblHeartbeat.ImageIndex = 0
        statusBar.Controls.Add(lblHeartbeat)
    End Sub

    Private Sub gComm_GplCommTransaction() Handles gComm.GplCommTransaction
        ' Each controller transaction stamps the time in seconds since midnight and starts the
        ' animation timer; the tick handler stops the timer itself once transactions stop.
        Globals.GPLheartbeatTime = DateAndTime.Timer
        TimerHeartBeat.Enabled = True
    End Sub

    Private Sub TimerHeartBeat_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerHeartBeat.Tick
        Dim tick As Double
        tick = DateAndTime.Timer
        'Have we seen a heartbeat within the last 2 seconds?
        If tick - Globals.GPLheartbeatTime < 2 Then
            'Yes, update the lightning/heartbeat animation
            Globals.GPLtoggle += 1
            ' With GPLtoggle starting at 0, successive ticks show images 1 through 7 and then 1
            ' again, because the counter resets to 0 right after 7 is shown. Image 0 appears only
            ' once no transaction has been seen for two seconds, and the timer then disables
            ' itself until the next transaction.
            lblHeartbeat.ImageIndex = Globals.GPLtoggle
            If Globals.GPLtoggle = 7 Then Globals.GPLtoggle = 0
        Else
            'No, reset and stop the heartbeat
            lblHeartbeat.ImageIndex = 0
            Globals.GPLtoggle = 0
            TimerHeartBeat.Enabled = False
        End If
    End Sub

    Private Sub editor_IntelliPromptMemberListClosing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles editor.IntelliPromptMemberListClosing
        ' When automatic browser help is on, the selected member-list text is passed with
        ' Globals.LastTypeObject to the object browser, but only while that window is active.
        If Globals.AutoBrowserHelp Then
            Dim keyword As String
            keyword = editor.IntelliPrompt.MemberList.SelectedItem.Text
            If twObjectBrowser.Active Then
                plObjectBrowser.GPLShowObject(Globals.LastTypeObject, keyword)
            End If
        End If
    End Sub

    Private Sub CreateWebBrowserDocument()
        ' Opens the controller's root page at Globals.IpAddress in a new document window; the
        ' title-change handler later replaces the window's key with the page URL.
        Dim newWebBrowser As WebBrowser = New WebBrowser
        AddHandler newWebBrowser.TitleChange, AddressOf Me.webBrowser_TitleChange
        newWebBrowser.Navigate(Globals.IpAddress)
        Dim newDocumentWindow As DWDocumentWindow = DWM.CreateDocumentWindow("w", "Controller Configuration", 4, newWebBrowser)
        newDocumentWindow.Activate()
        newWebBrowser.Focus()
    End Sub

    Private Sub CreateWebBrowserDocument(ByVal URL As String)
        ' The same URL, compared case-insensitively, requested again within 10 seconds is ignored;
        ' e.g. two requests 3 seconds apart yield one window, and the time of the first stays
        ' recorded.
        If lastURL.ToLower = URL.ToLower AndAlso DateAndTime.Timer - lastURLTime < 10 Then
            Exit Sub
        Else
            lastURL = URL
            lastURLTime = DateAndTime.Timer
        End If

        ' An open document whose key contains the URL is reused: it is stored in Globals.IEDoc,
        ' Globals.Ecounter is reset and TimerBlinkIE is started, instead of a second browser being
        ' created.
        For Each dwDoc As DWDocumentWindow In DWM.Documents
            If InStr(dwDoc.Key.ToLower, URL.ToLower) > 0 Then
                Globals.IEDoc = dwDoc
                Globals.Ecounter = 0
                TimerBlinkIE.Enabled = True
                Exit Sub
            End If
        Next

        Dim newWebBrowser As WebBrowser = New WebBrowser
        AddHandler newWebBrowser.TitleChange, AddressOf Me.webBrowser_TitleChange
        ' New pages are addressed relative to the controller's address, joined with a slash.
        newWebBrowser.Navigate(Globals.IpAddress & "/" & URL)

        Dim newDocumentWindow As DWDocumentWindow = DWM.CreateDocumentWindow("w", "Controller Configuration", 4, newWebBrowser)
        newDocumentWindow.Activate()
        newWebBrowser.Focus()
    End Sub

    Private Sub webBrowser_TitleChange(ByVal sender As Object, ByVal e As WebBrowserEventArgs)
        Dim dwd As DWDocumentWindow
        ' Keys each browser document by its current URL and titles it with the page name; this
        ' lets CreateWebBrowserDocument(URL) find an already open page by substring match on the
        ' key.
        For Each dwd In DWM.Documents
            If dwd.Child Is e.WebBrowser Then
                dwd.Key = e.WebBrowser.LocationURL
                dwd.Text = e.WebBrowser.LocationName
                Exit For
            End If
        Next
    End Sub

    Private Function GetFileNameFromPath(ByVal pathName As String) As String
        ' Takes the last segment after either slash kind, e.g. C:\proj/main.gpl gives main.gpl; a
        ' path ending in a separator gives an empty string, and a path without separators comes
        ' back whole.
        Dim strPath() As String = pathName.Split("/"c, "\"c)
        Return strPath(UBound(strPath))
    End Function

    Private Sub GPLEvents(ByVal eObject As TcpGplEdit.EventClientClass.GPLEventObj) Handles gComm.OnGplEvents
        ' This method is the event handler from the EventClient Queue
        ' that processes event objects as they arrive for the GPL Controller
        ' GPL is server-push on message arrival rather than polling.

        If Thread.CurrentThread.Name = "GPLMain" Then
            ' A negative status code drops the event without any handling.
            If eObject.StatusCode >= 0 Then
                Select Case eObject.EventCode
                    Case Globals.EventType.eventError
                        'If the Robot Control Panel is in view, Request that it be updated.
                        If twRobot.Active Then plRobotControl.GPLUpdateErrorList()
                    Case Globals.EventType.eventOutput
                        'Display the text line to the user
                        Dim outString As String = eObject.EventData
                        plPostInformationEvent(outString, False, False)
                    Case Globals.EventType.eventPowerState
                        If twRobot.Active Then plRobotControl.GPLRefresh()
                    Case Globals.EventType.eventThread
                        Dim threads As New ArrayList
                        ' Thread info is fetched first; the thread list and debug toolbar are
                        ' rebuilt only when it returns entries, while the threads pane, the
                        ' stepping state and the project list are refreshed regardless.
                        threads = GetThreadInfo(True)
                        If threads.Count > 0 Then
                            UpdateThreadList()
                            UpdateDebugToolBar()
                        End If
                        If twThreads.Active Then
                            plThreads.GPLRefreshThreads()
                        End If
                        'update step over/into functionality
                        debugUpdateDebugger(GetSelectedName(cbThreads.SelectedItem))
                        UpdateProjectList()
                        If tbDebug.Visible Then UpdateThreadList()
                        Dim ThreadName As String
                        ThreadName = GetSelectedName(cbThreads.Text)
                        If ThreadName Is Nothing Then
                            ThreadName = ""
                        End If
                        ' A thread counts as running in any state other than undefined or stopped,
                        ' so a paused thread keeps the stack pane filled. The check reads
                        ' Globals.ThreadInfo and is skipped when no thread info came back, which
                        ' leads to the stack pane being cleared.
                        Dim bIsThreadRunning As Boolean = False
                        If threads.Count > 0 Then
                            For Each ThreadStatus As Communications.ThreadStatusObj In Globals.ThreadInfo
                                If Not ThreadStatus.objThreadState = Communications.ThreadStatusObj.ThreadState.undefined _
                                    And Not ThreadStatus.objThreadState = Communications.ThreadStatusObj.ThreadState.stopped Then
                                    bIsThreadRunning = True
                                    Exit For
                                End If
                            Next
                        End If
                        If bIsThreadRunning Then
                            If twStack.Active Then
                                plStack.GPLUpdateStack(ThreadName)
                            End If
                        Else
                            If twStack.Active Then plStack.GPLThreadClear()
                        End If
                End Select
            End If
        Else
            Console.WriteLine("Illegal Thread Request")
        End If
    End Sub

    Private Function GetTrackReference(ByVal TagID As String) As Globals.GPLTrackItem
        ' Returns the first entry in Globals.GPLTrackList whose TagName equals TagID exactly
        ' (case-sensitive), or Nothing when no entry matches or the list is empty; the item
        ' created here is replaced by the loop variable and is never returned.
        Dim CurTrack As Globals.GPLTrackItem = New Globals.GPLTrackItem
        Dim bFound As Boolean = False
        For Each CurTrack In Globals.GPLTrackList
            If CurTrack.TagName = TagID Then
                bFound = True
                Exit For
            End If
        Next
        If bFound Then Return CurTrack
        Return Nothing
    End Function

#End Region

#Region " Declarations "

#End Region

End Class
