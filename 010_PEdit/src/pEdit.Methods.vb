Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports ActiproSoftware.SyntaxEditor.Addons.Web
Imports ActiproSoftware.Products.SyntaxEditor
Imports System.Web
Imports System.IO
Imports PEdit.Globals
Imports PEdit.pEdit
Imports ActiproSoftware.DockableWindow
Imports ActiproSoftware.SyntaxEditor.Addons
Imports System.Drawing.Drawing2D
Imports System.Web.Services.Protocols
Imports TcpGplEdit


Partial Public Class pEdit
    Inherits System.Windows.Forms.Form

#Region " Variables and Objects "

    ' Controls...

    ' Defined objects...


    ' Defined variables


#End Region


#Region " Methods "

    ''' <summary>
    ''' Closes every tracked document and asks to save modified ones. Okay is False only when the
    ''' user cancels, including when the list is empty or Nothing.
    ''' </summary>
    Private Sub ClearAllEditors(ByRef Okay As Boolean)

        ' Loop through all editors and call user to save any files
        ' that have been modified

        Dim mydocwin As DWDocumentWindow
        Dim mydockey As String
        Dim mygpll As GPLTrackItem
        Dim does As DialogResult
        Dim i As Integer
        Dim mydkey As String
        Dim str As String
        Dim str2 As String
        Dim taba() As String
        Dim myeditor As GEdit
        Dim exitflag As Boolean

        Okay = False
        i = 0
        exitflag = False
        Do Until exitflag
            If GPLTrackList Is Nothing Then Okay = True : Exit Sub
            If GPLTrackList.Count = 0 Then Okay = True : Exit Sub

            mygpll = CType(GPLTrackList(0 + i), GPLTrackItem)
            mydkey = mygpll.TagName

            For Each mydocwin In DWM.Documents
                str = mydocwin.Key
                If str = mydkey Then
                    If mygpll.IsModified Then
                        str2 = "File: " + mygpll.Path + " is not saved.  Would you like to save this first ?"
                        does = MessageBox.Show(str2, "Save File ?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                        If does = DialogResult.Yes Then
                            ' save it ...
                            str = mydocwin.Key.Substring(0, 1)
                            Select Case str

                                Case "t" ' gpl transform object
                                    objectEditor = CType(mydocwin.Child, GplMotionObjectEdit)
                                    ' Only the part of the file name before the first dot is
                                    ' passed to the object editor, so "name.ext" gives "name".
                                    taba = mygpll.FileName.Split(".")
                                    mydockey = objectEditor(taba(0))

                                Case EPrefix ' gpl program
                                    myeditor = CType(mydocwin.Child, GEdit)
                                    mydockey = myeditor.SyntaxEditor1.Document.Text

                            End Select
                            plProject.GPLSaveFiles(mygpll.OriginIs, mygpll.Path, "", mydockey)
                        End If
                        If does = DialogResult.Cancel Then
                            Okay = False
                            Exit Sub
                        End If
                    End If
                    ' This is reached on Yes, on No and for an unmodified file, so answering No
                    ' discards the changes along with the window.
                    mygpll.IsModified = False

                    mydocwin.Hide()

                    Exit For
                End If
            Next

            ' Every pass removes the first tracked item, whether or not a window with its key was
            ' found, so the loop ends once the list is empty. A Cancel exits before this and
            ' leaves the current item and all later ones tracked, while the earlier ones are
            ' already removed.
            GPLTrackList.Remove(mygpll)

            i = 0
            If GPLTrackList.Count > 0 Then GoTo go_round_again

            ' didn't remove any items from the list...
            ' increment the counter and see if we moved through the whole list once
            i = i + 1
            If i > GPLTrackList.Count Then
                ' We didn't do anything with the whole list...  so exit loop
                exitflag = True
            End If

go_round_again:
        Loop

        Okay = True

    End Sub

    ''' <summary>
    ''' Offers to save each modified tracked document but leaves every window open. Okay is False
    ''' only on Cancel.
    ''' </summary>
    Private Sub SaveAllEditors(ByRef Okay As Boolean)

        ' Loop through all editors and call user to save any files
        ' that have been modified

        Dim mydocwin As DWDocumentWindow
        Dim mydockey As String
        Dim mygpll As GPLTrackItem
        Dim does As DialogResult
        Dim i As Integer
        Dim mydkey As String
        Dim str As String
        Dim str2 As String
        Dim taba() As String
        Dim myeditor As GEdit
        Dim exitflag As Boolean

        Okay = False
        i = 0
        exitflag = False

        If GPLTrackList Is Nothing Then Okay = True : Exit Sub
        If GPLTrackList.Count = 0 Then Okay = True : Exit Sub

        For Each mygpll In GPLTrackList
            mydkey = mygpll.TagName

            For Each mydocwin In DWM.Documents
                str = mydocwin.Key
                If str = mydkey Then
                    If mygpll.IsModified Then
                        str2 = "File: " + mygpll.Path + " is not saved.  Would you like to save this first ?"
                        does = MessageBox.Show(str2, "Save File ?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                        If does = DialogResult.Yes Then
                            ' save it ...
                            str = mydocwin.Key.Substring(0, 1)
                            Select Case str

                                Case "t" ' gpl transform object
                                    objectEditor = CType(mydocwin.Child, GplMotionObjectEdit)
                                    taba = mygpll.FileName.Split(".")
                                    mydockey = objectEditor(taba(0))

                                Case EPrefix ' gpl program
                                    myeditor = CType(mydocwin.Child, GEdit)
                                    mydockey = myeditor.SyntaxEditor1.Document.Text

                            End Select
                            plProject.GPLSaveFiles(mygpll.OriginIs, mygpll.Path, "", mydockey)
                            ' Rewriting the window text drops the trailing "*" that
                            ' UpdateDocumentTitle adds.
                            mydocwin.Text = mygpll.FileName
                            ' Only a Yes clears IsModified. A No leaves the file marked as
                            ' modified and its window open.
                            mygpll.IsModified = False
                        End If
                        ' Cancel stops at this file, and files already answered Yes stay saved.
                        If does = DialogResult.Cancel Then
                            Okay = False
                            Exit Sub
                        End If
                    End If
                    Exit For
                End If
            Next
        Next

        Okay = True

    End Sub

    ''' <summary>
    ''' Rebuilds the project combo box from the controller and reselects by name. When offline, it
    ''' only clears and disables the project and thread controls.
    ''' </summary>
    Private Sub UpdateProjectList()

        Dim item As String
        Dim loadedProjects() As String
        Dim threads() As String
        Dim states() As Communications.ThreadStatusObj.ThreadState
        Dim threadSt As Communications.ThreadStatusObj
        Dim threadStates As ArrayList
        Dim selName As String
        Dim displayName As String
        Dim found As Boolean
        Dim j As Integer

        ' Assign selName the name and state of the thread currently selected
        ' for the connected project.. Updates to the project list below will
        ' change the selected items based on a match of the combo box item 
        ' text to selName.
        If IsConnected Then
            ' Allow updates
            cbLoadedProject.Enabled = True
            lblProject.Enabled = True
            cbThreads.Enabled = True
            debugStart.Enabled = True
        Else
            ' When offline, both lists are emptied and disabled, and the sub exits before the
            ' controller is queried.
            cbLoadedProject.Items.Clear()
            ' Don't allow selections (read/write)
            cbLoadedProject.Enabled = False

            ' and change background color (looks nicer)
            cbLoadedProject.BackColor = Color.White
            lblProject.Enabled = False

            ' Similarly, don't allow updates to the controls on the debug
            ' toolbar.
            debugStart.Enabled = False

            cbThreads.Items.Clear()
            cbThreads.Enabled = False
            cbThreads.BackColor = Color.White
            ' Can't update project list when not connected so exit sub now
            Exit Sub
        End If

        ' Make sure project list is visible (avoids lost control)
        If twProject.Active = False Then twProject.Activate()

        ' Returns a list of the projects currently addressable in the 
        ' controller.  This list may be an array
        ' with zero or more projects returned as strings.
        loadedProjects = plProject.GPLGetLoadedProjects
        ' The selection is read before Items.Clear, which drops it. Only the text before the first
        ' "-" is kept, so the state suffix added below does not block the match.
        selName = GetSelectedName(cbLoadedProject.SelectedItem)

        cbLoadedProject.BeginUpdate()
        ' Clear the combo box
        cbLoadedProject.Items.Clear()

        ' If the list returned has some value, load those values into the 
        ' combobox
        If Not loadedProjects Is Nothing Then
            ' Load projects into the project combo box
            threadStates = New ArrayList
            ' This reads the cached thread list without querying the controller, so the states
            ' shown are only as current as the last refresh.
            threadStates = GetThreadInfo(False)
            item = ""
            For Each item In loadedProjects
                found = False
                For Each threadSt In threadStates
                    If Not threadSt.objProjectName Is Nothing Then
                        ' Specific program loaded to specific thread (in addition to just being 
                        ' registered with the OS.  Search for this value in the list of loaded
                        ' projects.  If found, add the thread status to the caption
                        ' Since this is being done with an ArrayList rather than through the
                        ' "AddItem" function we don't worry about the check against the whether
                        ' some combo box in the project control actually has the project in question 
                        ' selected.
                        If threadSt.objProjectName.ToLower = item.ToLower Then
                            ' Found a project name that matches one of the ones on the list
                            ' Add thread status to the item
                            displayName = item & " - " & threadSt.objThreadState.ToString
                            found = True
                            Exit For
                        End If
                    End If
                Next
                If found Then
                    cbLoadedProject.Items.Add(displayName)
                Else
                    cbLoadedProject.Items.Add(item)
                End If
            Next
            If (Not selName Is Nothing) AndAlso selName.Length > 0 Then
                ' We got some name in the box, so try to match it in the option collection
                ' If we find matching text, assign the value
                SelectComboBoxName(cbLoadedProject, selName)
            Else
                ' The project list had no name passed in from the toolbar combo box...
                ' Look at the threads available and check to see if we're working with
                ' a specific project (one that actually has a program assigned to it) 
                ' and if we do, check to see if that program is running
                ' and if it is, assign that program into the project list box.
                GetThreadList(threads, states)
                ' Threads and states are parallel arrays from one ThreadShow call, so states(j)
                ' belongs to threads(j). The first named thread not in tsstClear decides the selection,
                ' and the jump skips the first-project default.
                If threads.Length > 0 Then
                    For j = 0 To threads.Length - 1
                        If Not threads(j) Is Nothing AndAlso states(j) <> Communications.ThreadStatusObj.ThreadState.tsstClear Then
                            SelectComboBoxName(cbLoadedProject, threads(j))
                            GoTo done_with_selection
                        End If
                    Next
                End If
                ' Finally, if the selname is nothing, just select the first option
                If (Not loadedProjects Is Nothing) AndAlso loadedProjects.Length > 0 Then
                    SelectComboBoxName(cbLoadedProject, loadedProjects(0))
                End If
            End If
        End If

' Both paths reach EndUpdate from here, so the BeginUpdate above is always paired.
done_with_selection:

        cbLoadedProject.EndUpdate()
        ' The thread list is rebuilt after the project list, and UpdateThreadList in turn updates
        ' the debug toolbar.
        UpdateProjectStatus()

        UpdateThreadList()
    End Sub

    Private Sub UpdateToolbar()

        toolBar.Visible = Globals.ShowToolBar
        statusBar.Visible = Globals.ShowStatusBar
        If IsConnected Then
            ' The panic button is usable only while connected.
            robPanic.Enabled = True
        Else
            robPanic.Enabled = False
        End If

    End Sub

    Private Sub UpdateDebugToolBar()
        Dim selState As Communications.ThreadStatusObj.ThreadState
        Dim threadName As String
        If IsConnected = False Then
            ' Make control buttons inactive 
            ' Show/hide the thread combo box
            SetDebugToolBar(False)
            Exit Sub
        End If

        threadName = GetSelectedName(cbThreads.SelectedItem)
        If threadName Is Nothing Then
            SetDebugToolBar(False)
        ElseIf threadName.Length = 0 Then
            SetDebugToolBar(False)
        Else
            ' Get the thread state and configure toolbar buttons appropriately
            selState = GetSelectedState(threadName)
            Select Case selState
                Case Communications.ThreadStatusObj.ThreadState.tsstError, _
                     Communications.ThreadStatusObj.ThreadState.tsstClear
                    SetDebugToolBar(False)
                Case Else
                    SetDebugToolBar(True)
            End Select
        End If

    End Sub

    Private Sub SetDebugToolBar(ByVal State As Boolean)

        ' Show the toolstrip...
        If State <> tbDebug.Visible Then
            ' Visibility is written only when it changes. The thread combo box and its label are
            ' shown and hidden together with the debug toolbar.
            tbDebug.Visible = State
            cbThreads.Visible = State
            lblThread.Visible = State
        End If
    End Sub

    Private Function GetThreadInfo(ByVal Refresh As Boolean) As ArrayList
        ' Returns a collection of threadObjects from the GlobalVariable
        ' ThreadInfo.  If the refresh argument is set to false, uses
        ' this array list (from global), else runs the "Show" command
        ' on the globally defined port.s
        Dim statusObj As Communications.ThreadStatusObj
        Dim threadName As String
        Dim newStatus As Communications.ThreadStatusObj
        If Refresh Then
            ' The shared cache is cleared before the query. If ThreadShow throws, ThreadInfo keeps
            ' only the threads added before the failure, possibly none, and the error is not
            ' reported.
            ThreadInfo.Clear()
            ' update newStatus with the latest info from the COMM port...
            Try
                statusObj = GPLCOMM.ThreadShow("")
                For Each threadName In statusObj.objThreadList
                    ' The name list can hold trailing Nothing entries, and the first one ends the
                    ' scan.
                    If threadName Is Nothing Then GoTo done_with_thread_list
                    newStatus = New Communications.ThreadStatusObj
                    newStatus = GPLCOMM.ThreadShow(threadName)
                    ThreadInfo.Add(newStatus)
                Next
done_with_thread_list:
            Catch exp As Exception
                ' squash the message for now
            End Try

        End If

        ' Callers get the shared ThreadInfo list itself rather than a copy, so a later refresh
        ' changes what they hold.
        Return ThreadInfo
    End Function

    Private Function GetProjectInfo(ByVal Refresh As Boolean) As ArrayList
        ' Returns a collection of information about the loaded projects
        ' from the global variable ProjectInfo.  If the refresh argument 
        ' is set to false, uses this array list (from global), else runs
        ' the "Show" command on the globally defined port.s

        MessageBox.Show("Not implemented")

    End Function

    Private Function GetThreadObject(ByVal Refresh As Boolean, ByVal ThreadName As String) As Communications.ThreadStatusObj
        Dim item As Communications.ThreadStatusObj
        Dim found As Boolean

        ' Look through the array list ThreadInfo for a thread name
        ' that matches the select name.  If found, return the select
        ' item's ThreadState property
        found = False
        For Each item In ThreadInfo
            ' The name comparison is case-insensitive.
            If item.objThreadName.ToLower = ThreadName.ToLower Then
                found = True
                Exit For
            End If
        Next
        If found Then
            Return item
        End If
        ' default return (not found) value
        item = New Communications.ThreadStatusObj
        ' When no thread matches, a new object with objStatusCode -999 is returned instead of
        ' Nothing, so callers test that code.
        item.objStatusCode = -999
        Return item
    End Function

    Private Function GetSelectedName(ByVal Name As String) As String
        Dim result As Object
        Dim names() As String
        result = ""
        If (Not Name Is Nothing) Then
            ' Combo items have the form "name - state", and the part before the first "-" is
            ' returned trimmed, so "main - tsstClear" gives "main". A Nothing item gives "", and a
            ' name that itself contains "-" is cut at its first hyphen.
            names = Name.Split("-")
            If (Not names Is Nothing) And (names.Length > 0) Then
                result = names(0).Trim
            End If
        End If
        Return CType(result, String)
    End Function

    Private Function GetSelectedState(ByVal ThreadName As String) As Communications.ThreadStatusObj.ThreadState
        Dim mythreads As ArrayList = New ArrayList
        ' This reads the cache without refreshing. Names not found count as tsstError.
        mythreads = GetThreadInfo(False)

        For Each item As Communications.ThreadStatusObj In mythreads
            If item.objThreadName.ToLower = ThreadName.ToLower Then
                Return item.objThreadState
            End If
        Next

        ' default return (not found) value
        Return Communications.ThreadStatusObj.ThreadState.tsstError

    End Function

    Private Sub UpdateThreadList()

        Dim currentlySelectedThread As String
        Dim item As Communications.ThreadStatusObj
        cbThreads.BeginUpdate()
        ' Update the threads list
        ' And select the appropriate thread (based on current selection
        ' or, failing that, to the first entry in the list that is loaded
        ' with a program.  In some cases, it may be required to suppress
        ' changing selection (specifically when no controller is actively
        ' connected.
        If Not IsConnected Then
            cbThreads.Items.Clear()

        Else
            Try
                Dim mythreads As ArrayList = New ArrayList
                mythreads = GetThreadInfo(False)
                ' The selection is read before the list is cleared, which drops it.
                currentlySelectedThread = GetSelectedName(cbThreads.SelectedItem)

                ' Clear the collection...
                cbThreads.Items.Clear()
                ' add data combining name and state
                For Each item In mythreads
                    cbThreads.Items.Add(item.objThreadName & " - " & item.objThreadState.ToString)
                Next

                ' select the thread originally selected or the first one that is in-programming
                If (Not currentlySelectedThread Is Nothing) Then
                    ' select the originally selected item
                    SelectComboBoxName(cbThreads, currentlySelectedThread)
                End If
                ' When nothing could be reselected, or the reselected thread is cleared or in
                ' error, the first thread not in tsstClear is chosen. If none qualifies, the
                ' selection is left as it is.
                If cbThreads.SelectedItem Is Nothing Then
                    ' Find the first thread that is "in programming" and select it
                    For Each item In mythreads
                        If item.objThreadState <> Communications.ThreadStatusObj.ThreadState.tsstClear Then
                            SelectComboBoxName(cbThreads, item.objThreadName)
                            GoTo selected_one_by_choice_or_default
                        End If
                    Next
                Else
                    If CType(cbThreads.SelectedItem, String).Length > 0 Then
                        currentlySelectedThread = GetSelectedName(cbThreads.SelectedItem)
                        Dim selState As Communications.ThreadStatusObj.ThreadState = _
                            GetSelectedState(currentlySelectedThread)
                        If selState = Communications.ThreadStatusObj.ThreadState.tsstClear Or _
                            selState = Communications.ThreadStatusObj.ThreadState.tsstError Then
                            ' Find the first thread that is "in programming" and select it
                            For Each item In mythreads
                                If item.objThreadState <> Communications.ThreadStatusObj.ThreadState.tsstClear Then
                                    SelectComboBoxName(cbThreads, item.objThreadName)
                                    GoTo selected_one_by_choice_or_default
                                End If
                            Next
                        End If
                    End If
                End If
selected_one_by_choice_or_default:
                ' Any exception above skips this call and is ignored. EndUpdate still runs because
                ' it is outside the Try.
                UpdateDebugToolBar()
            Catch exp As Exception

            End Try

        End If


        cbThreads.EndUpdate()
    End Sub

    Private Sub GetThreadList(ByRef Threads() As String, ByRef States() As Communications.ThreadStatusObj.ThreadState)

        ' Threads and States are left unchanged when the controller is inactive or the query
        ' fails, so callers keep whatever they passed in.
        If Not GPLCOMM.IsActive Then Exit Sub
        Try
            Dim response As Communications.ThreadStatusObj = New Communications.ThreadStatusObj
            response = GPLCOMM.ThreadShow("")
            Threads = response.objThreadList
            States = response.objThreadStt
        Catch
            ' disregard the error at this level
        End Try
    End Sub

    Private Sub CheckConfiguration()

        ' If connected to a controller via ethernet, confirm that the 
        ' controller is set to GPL mode.  If not, prompt the operator
        ' to address this with a "would you like to adjust parameters so
        ' it will run GPL" message.  Details:
        ' controller is set to D1-200=1

        If Not gComm.IsActive Then Exit Sub
        Try
            Dim myMsg As String
            Dim fooId As Communications.DataIDObj = New Communications.DataIDObj
            ' Per the note above, data ID 200 equal to 1 means GPL mode, and any other value
            ' prompts. A value that CDbl cannot convert throws into the Catch, so no prompt
            ' appears.
            fooId.objDataID = 200
            gComm.DataIdGet(fooId)
            If CDbl(fooId.objDataValue) = 1 Then
                Exit Sub
            End If

            myMsg = "The connected controller is NOT in 'Guidance Programming Language' mode." + vbCrLf
            myMsg += "Would you like to open up the configuration page to change modes?"
            Dim result As DialogResult = MessageBox.Show(myMsg, "Not in GPL mode", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If result = DialogResult.Yes Then
                ' The menu handler is called directly with Nothing for sender and arguments.
                WebStartupMenuItem_Click(Nothing, Nothing)
            End If

        Catch
            ' ignore for now
        End Try

    End Sub

    Private Function GetControllerVersion() As String

        ' A new call to request the version information from the controller
        ' (GPLFW_VER and GPLFW_BLD)

        If gComm.IsActive Then
            Try
                Dim dataid As New Communications.DataIDObj
                dataid.objDataID = 104
                gComm.DataIdGet(dataid)
                ' The result is "<ID 104 value>.<ID 105 value>", so values 2 and 15 give "2.15". A
                ' failure on either read leaves GPLControllerVersion empty.
                GPLControllerVersion = dataid.objDataValue & "."
                dataid.objDataID = 105
                gComm.DataIdGet(dataid)
                GPLControllerVersion += dataid.objDataValue
            Catch
                GPLControllerVersion = ""
            End Try
            ' When gComm is inactive the function falls through and returns Nothing, leaving
            ' GPLControllerVersion unchanged.
            Return GPLControllerVersion
        End If

    End Function

    Private Sub UpdateTitleDisplay()
        ' Update the title of the window to show the connection status
        Dim msg As String = GPLFormTitle + " "

        If Not IsConnected Then
            msg += " * Offline *"
        Else
            Try
                Dim dataid As New Communications.DataIDObj
                dataid.objDataID = 109
                dataid.objDataUnit1 = 0
                ' Gets the machine serial number from the controller
                gComm.DataIdGet(dataid)
                ' If the serial number read throws, the title keeps only GPLFormTitle and shows
                ' neither Offline nor Connected.
                msg += "* Connected: " & dataid.objDataValue
                msg += ", " & gComm.IPAddress & " *"
            Catch
            End Try
        End If
        Me.Text = msg
    End Sub

    Private Sub UpdateDocumentTitle(ByVal IsModified As Boolean)

        ' This writes to the active document using GPLTrackCurrent's name, so both must refer to
        ' the same file.
        DWM.ActiveDocument.Text = GPLTrackCurrent.FileName
        If IsModified Then DWM.ActiveDocument.Text += "*"

    End Sub

    Private Sub gplNewEditor(ByVal titleName As String, ByVal titlePath As String, ByVal origin As Resource, ByRef found As Boolean)

        ' Open a program file in a new editor window, or bring the
        ' existing window to the front if the file is already open

        Dim docKey As String
        Dim newEditor As GEdit
        Dim imageIndex As DocImageIndex
        Dim docWindow As DWDocumentWindow
        Dim trackItem As GPLTrackItem
        Dim existingItem As GPLTrackItem
        Dim existingWindow As DWDocumentWindow
        Dim existingEditor As GEdit

        found = False
        For Each existingItem In GPLTrackList
            ' A file counts as already open when its name (ignoring "*"), path and origin all
            ' match. Name and path compare case-insensitively.
            If titleName.ToLower = existingItem.FileName.ToLower.Trim("*"c) AndAlso _
                existingItem.Path.ToLower = titlePath.ToLower AndAlso _
                origin = existingItem.OriginIs Then
                found = True
                docKey = existingItem.TagName
                Exit For
            End If
        Next

        ' If the tracked item has no window with its key, the search falls through and a second
        ' editor and track item are created for the same file.
        If found Then
            ' Already open, so just activate it
            For Each existingWindow In DWM.Documents
                If existingWindow.Key = docKey Then
                    existingWindow.Activate()
                    existingEditor = CType(existingWindow.Child, GEdit)
                    existingEditor.Focus()
                    Exit Sub
                End If
            Next
        End If

        ' found is True on return only when an existing window was activated.
        found = False
        newEditor = New GEdit
        newEditor.SyntaxEditor1.Document.Outlining.Mode = OutliningMode.Automatic
        newEditor.SyntaxEditor1.Document.AutoCaseCorrectEnabled = True
        newEditor.SyntaxEditor1.ContentDividersVisible = True
        newEditor.SyntaxEditor1.ContentDividerDashStyle = DashStyle.Dash
        newEditor.SyntaxEditor1.ContentDividerColor = Color.LightGray
        newEditor.SyntaxEditor1.Document.Outlining.Mode = OutliningMode.Automatic
        newEditor.SyntaxEditor1.Document.AutoCaseCorrectEnabled = True

        ' Track the new document
        trackItem = New GPLTrackItem
        ' The key's first character later tells the save code this is a program editor. Windows
        ' are looked up by this key.
        trackItem.TagName = EPrefix & Now.Ticks
        trackItem.FileName = titleName
        trackItem.Path = titlePath
        trackItem.OriginIs = origin
        GPLTrackList.Add(trackItem)
        GPLTrackCurrent = trackItem

        ' These WithEvents fields now point at the new editor, so handlers bound through them
        ' follow it and no longer see the previous editor.
        editor = newEditor.SyntaxEditor1
        extEditor = newEditor
        editor.LineNumberMarginVisible = True

        ' Pick the document icon based on where the file lives
        Select Case origin
            Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash, Resource.RemoteFTP
                imageIndex = DocImageIndex.FileFlash
            Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                imageIndex = DocImageIndex.FileLocal
            Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                imageIndex = DocImageIndex.FileMemory
            Case Else
                imageIndex = DocImageIndex.icnPrecise
        End Select

        docWindow = DWM.CreateDocumentWindow(trackItem.TagName, titleName, imageIndex, newEditor)
        LoadXmlLanguageDefinition(Language.GPL)
        docWindow.Activate()

    End Sub

    Private Sub gplNewObjectEditor(ByVal titleName As String, ByVal titlePath As String, ByVal origin As Resource, ByRef found As Boolean)

        ' Open an object file in a new object editor window, or bring the
        ' existing window to the front if the file is already open

        Dim imageIndex As DocImageIndex
        Dim docWindow As DWDocumentWindow
        Dim trackItem As GPLTrackItem
        Dim idx As Integer
        Dim newObjectEditor As GplMotionObjectEdit
        Dim docKey As String
        Dim existingItem As GPLTrackItem
        Dim existingWindow As DWDocumentWindow
        Dim existingEditor As GplMotionObjectEdit

        found = False
        For Each existingItem In GPLTrackList
            If titleName.ToLower = existingItem.FileName.ToLower.Trim("*"c) AndAlso _
                existingItem.Path.ToLower = titlePath.ToLower AndAlso _
                origin = existingItem.OriginIs Then
                found = True
                docKey = existingItem.TagName
                Exit For
            End If
        Next

        If found Then
            ' Already open, so just activate it
            For Each existingWindow In DWM.Documents
                If existingWindow.Key = docKey Then
                    existingWindow.Activate()
                    existingEditor = CType(existingWindow.Child, GplMotionObjectEdit)
                    ' Reactivating also repoints objectEditor at this window's editor.
                    objectEditor = CType(existingWindow.Child, GplMotionObjectEdit)
                    existingEditor.Focus()
                    Exit Sub
                End If
            Next
        End If

        found = False
        newObjectEditor = New GplMotionObjectEdit
        ' The handler marks GPLTrackCurrent as modified, which is not necessarily the editor
        ' raising the event.
        AddHandler newObjectEditor.GplObjectChanged, AddressOf GplObjectChangedEvent

        ' Track the new document
        trackItem = New GPLTrackItem
        ' The leading "t" tells the save code to read the content from the object editor.
        trackItem.TagName = "t" & Now.Ticks
        trackItem.FileName = titleName
        trackItem.Path = titlePath
        trackItem.OriginIs = origin
        trackItem.ControlType = ControlType.Transform
        GPLTrackList.Add(trackItem)
        GPLTrackCurrent = trackItem

        objectEditor = newObjectEditor

        ' Pick the document icon based on where the file lives
        Select Case origin
            Case Resource.RemoteFlash, Resource.PFileFlash, Resource.CFileFlash, Resource.RemoteFTP
                imageIndex = DocImageIndex.FileFlash
            Case Resource.PClocal, Resource.PFileLocal, Resource.CFileLocal
                imageIndex = DocImageIndex.FileLocal
            Case Resource.RemoteMemory, Resource.PFileMemory, Resource.CFileMemory
                imageIndex = DocImageIndex.FileMemory
            Case Else
                imageIndex = DocImageIndex.icnPrecise
        End Select

        idx = 0
        Try
            docWindow = DWM.CreateDocumentWindow(trackItem.TagName, titleName, imageIndex, newObjectEditor)
        Catch exp As Exception
        End Try
        docWindow.Activate()

    End Sub

    Private Sub plFileEditEvent(ByVal fPath As String, ByVal fData As String, ByVal fType As Integer, ByVal isReadOnly As Boolean, ByVal ProjectList() As String)

        ' Open the file's text in an editor, cache its public objects and show its breakpoints

        Dim fName As String = GetFileNameFromPath(fPath)
        Dim isOpen As Boolean
        Dim Cache As New Globals.CacheObjectList

        If fName.ToLower.EndsWith(".gpo") Then
            gplNewObjectEditor(fName, fPath, fType, isOpen)
            If isOpen Then Exit Sub
            objectEditor.GplText(GetModuleName(fName)) = fData
        Else
            gplNewEditor(fName, fPath, fType, isOpen)
            If isOpen Then Exit Sub
            editor.Document.Text = fData
            editor.Document.ReadOnly = isReadOnly
        End If
        fileInfoPanel.Text = fPath
        GPLTrackCurrent.IsModified = False

        Cache.FileName = GPLTrackCurrent.FileName
        Cache.ControlType = GPLTrackCurrent.ControlType
        Cache.OriginIs = GPLTrackCurrent.OriginIs
        Cache.Path = GPLTrackCurrent.Path
        Cache.TagName = GPLTrackCurrent.TagName
        Cache.GPLObject = CacheReturnPublicObjects(fData)
        CacheAddFile(Cache, GPLTrackCurrent, ProjectList)
        BreakPointsUpdate(fName, fPath, fType)
        UpdateStatusBar()

    End Sub

    Private Sub GplObjectChangedEvent()

        ' Mark the current document as modified
        If Not GPLTrackCurrent.IsModified Then
            ' Only the first change refreshes the status bar, because later changes find
            ' IsModified already set.
            GPLTrackCurrent.IsModified = True
            UpdateStatusBar()
        End If

    End Sub
#End Region


#Region " Events "

    Private Sub pEdit_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles Me.Layout

    End Sub

    Private Sub TimerSplash_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerSplash.Tick
        ' The timer is disabled first so this tick runs only once.
        TimerSplash.Enabled = False ' Timer aughhh!
        Global.SplashScreen.SplashScreen.CloseForm() ' Splash, splash, splash!!
        Dim myKey As License.vb.Key = New License.vb.Key
        Dim ActivationState As Boolean
        ' When this returns True, the activation page is shown and SetActivationState runs
        ' afterwards. The connect prompt opens only when it returns False and AutoPrompt is set.
        ActivationState = myKey.GDS_RemainingTime(GDE_Activated, True)
        If ActivationState = True Then
            ' Show the user the activation page
            helpProductActivationMenuItem_Click(New Object, New System.EventArgs)
            ' Looks like the user is sucessfully activated, activate thngs
            ' accordingly (i.e. expire trial period)
            SetActivationState()
        Else
            If AutoPrompt = True Then
                fileConnectMenuItem_Click(New Object, New System.EventArgs)
            End If
        End If
    End Sub
#End Region

End Class
