' Handles several parts of the editor form: loading syntax definitions, keeping the status bar in
' step with the current document, exchanging breakpoints with the controller, switching documents,
' creating tool windows and wiring their panels. GPLTrackCurrent is the shared state behind most
' of it, because the status bar, the breakpoint calls and the project tree all read the tracked
' item it points to. When a document is activated, the outgoing document is cached if modified,
' then editor and GPLTrackCurrent are rebound and UpdateStatusBar runs. Breakpoints are exchanged
' through gComm only while GPLCOMM is active and the current file's origin is controller memory,
' converting between zero-based editor lines and one-based controller lines. InitControls(False)
' creates the panels that twInitialize docks and that PlActivateControl feeds with connection
' objects.
#Region " Imports "

Imports System
Imports System.Net
Imports System.Net.Sockets
Imports System.IO
Imports System.Drawing.Printing
Imports System.Collections.Generic

Imports ActiproSoftware.Shared
Imports ActiproSoftware.Shared.Drawing
Imports ActiproSoftware.UIStudio
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Products.SyntaxEditor
Imports ActiproSoftware.UIStudio.Dialogs
Imports ActiproSoftware.UIStudio.Bars

Imports PEdit.Globals

Imports Pftp
Imports Pproject
Imports System.Xml
Imports System.Windows.Forms
Imports System.Drawing
Imports ActiproSoftware.UIStudio.TabStrip

Imports TcpGplEdit.Communications
Imports ActiproSoftware.UIStudio.Bars.Ribbon


#End Region

Partial Public Class pEdit
    Inherits System.Windows.Forms.Form

#Region "Public Functions and Handles"
    'Load XML
    Private Sub LoadXmlLanguageDefinition(ByVal lang As Language)
        ' Enable / Disable Menu Items
        editCommentSelectionButton.Enabled = True
        editCommentSelectionMenuItem.Enabled = True
        editUncommentSelectionButton.Enabled = True
        editUncommentSelectionMenuItem.Enabled = True

        ' Any failure in the load falls through to the outer Catch, which reverts to plain text;
        ' the comment menu items enabled above stay enabled even then.
        Try
            Dim CustomLang As String

            ' Load custom language definition
            ' The DefaultInstance input to LoadLanguageFromXml must match the InstanceName defined in the XML definition file.
            Select Case lang

                ' Both branches build a base path without extension, and ".xml" is appended to it
                ' for the actual load.
                Case Language.Custom, Language.GPL

                    ' Load custom language definition
                    ' The DefaultInstance input to LoadLanguageFromXml must match the InstanceName defined in the XML definition file.

                    If lang = Language.Custom Then
                        openFileDialog.Filter = "XML Language Definitions (*.xml)|*.xml"
                        ' Cancelling returns before any load or reset, so the current language
                        ' stays as it was.
                        If openFileDialog.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                            Return
                        End If

                        ' Drops the last four characters so ".xml" can be added back uniformly;
                        ' for example "C:\langs\my.xml" becomes "C:\langs\my" and is loaded as
                        ' "C:\langs\my.xml".
                        CustomLang = openFileDialog.FileName.Substring(0, openFileDialog.FileName.Length - 4)
                    Else
                        ' No separator is inserted between the parts, so GPLAppPath and
                        ' languagePath must carry their own trailing separators to form a valid
                        ' path.
                        CustomLang = GPLAppPath & Me.languagePath & "GPL"
                    End If

                    System.Console.WriteLine("Load from XML: " & CustomLang & ".xml")

                    ' The timing is only written to the console and has no effect on the load.
                    Dim startTime As Date = Date.Now()
                    editor.Document.LoadLanguageFromXml(CustomLang & ".xml", 0)
                    System.Console.WriteLine("Load complete: " & Date.Now().Subtract(startTime).ToString())

                    'This logic can be used as a gauge to load comments or any other type of 
                    'addon dialog if there is an provision of modification/addition of commands
                    'in the GPL commands.

                    Dim _strCopyRight As String

                    Try
                        _strCopyRight = editor.Document.Language.Properties.Item("Copyright").Value
                        System.Console.WriteLine(_strCopyRight)
                    Catch ex As Exception
                    End Try


                ' Any other language value reverts the editor to plain text.
                Case Else
                    ' Reset language to plain text
                    editor.Document.ResetLanguage()

            End Select

        Catch ex As Exception

            ' Unexpected error
            System.Console.WriteLine("AN EXCEPTION OCCURRED WHILE LOADING A LANGUAGE DEFINITION:")
            System.Console.WriteLine(ex.Message)
            ' Definition errors are reported by message only; the stack trace is printed just for
            ' other, unexpected exceptions.
            If Not TypeOf ex Is InvalidLanguageDefinitionException Then
                System.Console.WriteLine(ex.StackTrace)
            End If
            ' Leaves the editor in plain-text mode so it ends in a known state after a failed
            ' load.
            editor.Document.ResetLanguage()

        End Try

    End Sub

    ' Update Status Bar
    Private Sub UpdateStatusBar()
        ' Img stays Nothing when OriginIs matches none of the three cases, which clears the panel
        ' icon.
        Dim Img As System.Drawing.Icon

        ' With no current document, the Else branch blanks the panels, disables saving and resets
        ' StatusIsModified.
        If GPLTrackCurrent Is Nothing = False Then

            ' Set File Path
            fileInfoPanel.Text = GPLTrackCurrent.Path

            ' An icon error is reported but does not stop the modified-state update below.
            Try
                Select Case GPLTrackCurrent.OriginIs

                    Case Resource.CFileFlash
                        Img = iconFlash

                    Case Resource.CFileLocal
                        Img = iconLocal

                    Case Resource.CFileMemory
                        Img = iconMemory
                End Select

                fileInfoPanel.Icon = Img

            Catch ex As Exception
                MessageBox.Show(ex.Message, "Status Bar Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try

            ' StatusIsModified holds the last state shown, so the text, save controls and title
            ' are only rewritten on a change; for example going from unmodified to modified shows
            ' "YES", enables save and stores True, and the next call with True skips this block.
            If StatusIsModified <> GPLTrackCurrent.IsModified Then
                ' Set Modified
                If GPLTrackCurrent.IsModified Then
                    fileModified.Text = "Modified: YES"
                    fileSaveButton.Enabled = True
                    fileSaveMenuItem.Enabled = True
                Else
                    fileSaveButton.Enabled = False
                    fileModified.Text = "Modified: No"
                    fileSaveMenuItem.Enabled = False
                End If

                ' Storing the shown state is what keeps the next call from repeating the update.
                StatusIsModified = GPLTrackCurrent.IsModified
                UpdateDocumentTitle(GPLTrackCurrent.IsModified)

            End If
        Else
            ' Resetting StatusIsModified to False here means a modified document that later
            ' becomes current will differ from it and re-enable saving.
            fileSaveButton.Enabled = False
            fileSaveMenuItem.Enabled = False
            StatusIsModified = False
            fileModified.Text = "none"
            fileInfoPanel.Text = "none"
            fileInfoPanel.Icon = Nothing
        End If

    End Sub

#Region "BreakPoint Functions, Routines and Variables"

    'Set Breakpoint on the currently displayed Syntax Editor
    Private Sub BreakPointsUpdate(ByVal fileName As String, ByVal filepath As String, ByVal fileType As Integer)
        ' Rebuilds the editor's breakpoint indicators for one file from the list the controller
        ' reports.
        Dim TcpObject As BreakPointObj
        Dim bError As Boolean = False
        Dim t As Integer
        ' Acts only while connected and when the current document comes from controller memory;
        ' otherwise existing indicators are left untouched.
        If GPLCOMM.IsActive = True Then
            If GPLTrackCurrent.OriginIs = Resource.CFileMemory Then
                ' The returned object carries parallel arrays indexed together: project name, file
                ' name and line for each breakpoint.
                TcpObject = gComm.BreakPointShow()

                bError = False

                ' Indicators are cleared before anything is checked, so an empty controller list
                ' leaves the editor with no breakpoints shown.
                editor.Document.Indicators.Clear()

                ' The project name comes from the filepath argument, not from the current
                ' document's path.
                Dim strProjName As String = GetProjectName(filepath)
                Dim LineNumber As Integer
                Dim BpIndicator As GPLBreakPointIndicator

                ' A missing line array means there are no breakpoints; the cleared editor is the
                ' result.
                If TcpObject.ObjProcessLine Is Nothing Then
                    Return
                End If

                ' The loop bound comes from ObjProcessLine, so the project, file and line arrays
                ' must be at least as long.
                For t = 0 To TcpObject.ObjProcessLine.Length - 1
                    ' Project and file names are compared case-insensitively.
                    If TcpObject.objProjectName(t).ToLower = strProjName.ToLower Then
                        If TcpObject.ObjFileName(t).ToLower = fileName.ToLower Then
                            LineNumber = TcpObject.ObjFileLine(t) - 1
                            BpIndicator = New GPLBreakPointIndicator("break" & LineNumber, BreakPointIndicators.BreakPoint)
                            editor.Document.Indicators.Add(BpIndicator, LineNumber)
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the controller answers with a non-negative status; not connected, a
    ''' non-memory document, a negative status or an exception all give False, and errors are shown
    ''' to the user.
    ''' </summary>
    Public Function BreakPointSet(ByVal FileName As String, ByVal LineNumber As String) As Boolean

        Dim LineNumInc As Integer
        Dim TcpObject As MessageObj
        Try
            If GPLCOMM.IsActive = True Then
                If GPLTrackCurrent.OriginIs = Resource.CFileMemory Then

                    ' The project is taken from the current document's path, so FileName is
                    ' expected to belong to that project.
                    Dim projName As String = GetProjectName(GPLTrackCurrent.Path)

                    ' Converts the zero-based editor line to the controller's one-based line, e.g.
                    ' "11" becomes 12; a non-numeric string throws and is handled by the Catch.
                    LineNumInc = (CDbl(LineNumber)) + 1

                    TcpObject = gComm.BreakPointSet(projName, FileName, LineNumInc)
                    ' A negative status code means the controller refused; its description is
                    ' shown.
                    If TcpObject.objStatusCode < 0 Then
                        MessageBox.Show(TcpObject.objStatusDesc, "Error setting break point", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Break Point Set Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    Public Sub BreakPointClearAll()
        Dim tcpObject As MessageObj
        Try
            If GPLCOMM.IsActive = True Then
                tcpObject = gComm.BreakPointClear("", "", 0)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Break Point Clear Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same guards and line conversion as BreakPointSet, but returns nothing and does not
    ''' report the controller's status.
    ''' </summary>
    Public Sub BreakPointClear(ByVal FileName As String, ByVal LineNumber As String)
        Dim TcpObject As MessageObj
        Dim lineNumberIncrement As Integer
        Try
            If GPLCOMM.IsActive = True Then
                If GPLTrackCurrent.OriginIs = Resource.CFileMemory Then

                    Dim projName As String = GetProjectName(GPLTrackCurrent.Path)


                    ' Same zero-to-one-based conversion as when setting, e.g. "11" becomes 12.
                    lineNumberIncrement = (CDbl(LineNumber)) + 1
                    TcpObject = gComm.BreakPointClear(projName, FileName, lineNumberIncrement)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Break Point Clear Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    ' Handle active document changed
    Private Sub DWM_ActiveDocumentChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DWM.ActiveDocumentChanged


        ' Without a new active document or a tracked outgoing document there is nothing to cache
        ' or switch.
        If DWM.ActiveDocument Is Nothing Then
            Return
        ElseIf GPLTrackCurrent Is Nothing Then
            Return
        End If

        ' User selected a new document, update status bar accordingly
        Dim prefix As String = DWM.ActiveDocument.Key.Substring(0, 1)
        ' Until the Select on the prefix below, GPLTrackCurrent and editor still refer to the
        ' outgoing document, so the text and cache entry built here describe that document.
        Dim eText As String = ""

        ' Text is captured according to the outgoing document's control type; debugger and unknown
        ' types yield empty text.
        Select Case GPLTrackCurrent.ControlType

            Case ControlType.Editor
                eText = editor.Document.Text

            Case ControlType.Transform
                Dim mName As String = GetModuleName(GPLTrackCurrent.FileName)
                ' Transform editor text is fetched by the module name derived from the file name.
                eText = objectEditor.GplText(mName)

            Case ControlType.Debugger
                eText = ""

            Case Else
                eText = ""


        End Select

        ' Add everything

        Dim localCache As Globals.CacheObjectList

        ' Only a modified outgoing document is cached, as a copy of its tracking fields plus the
        ' public definitions parsed from its text; any failure is swallowed so the switch still
        ' proceeds.
        If GPLTrackCurrent.IsModified = True Then
            Try
                localCache = New Globals.CacheObjectList
                localCache.FileName = GPLTrackCurrent.FileName
                localCache.ControlType = GPLTrackCurrent.ControlType
                localCache.IsModified = GPLTrackCurrent.IsModified
                localCache.OriginIs = GPLTrackCurrent.OriginIs
                localCache.Path = GPLTrackCurrent.Path
                localCache.TagName = GPLTrackCurrent.TagName
                ' Get public definitions
                localCache.GPLObject = CacheReturnPublicObjects(eText)
                CacheAddFile(localCache, GPLTrackCurrent, Nothing)
            Catch ex As Exception

            End Try
        End If


        ' The first character of the document key selects the kind of window; for "w" or an
        ' unmatched prefix, GPLTrackCurrent keeps pointing at the outgoing document.
        Select Case prefix

            Case EPrefix
                ' Syntax Editor
                extEditor = DWM.ActiveDocument.Child
                ' Rebinding editor makes later menu and breakpoint actions act on the newly active
                ' syntax editor.
                editor = extEditor.SyntaxEditor1
                ' GPLTrackCurrent must be reassigned before UpdateStatusBar so the status bar
                ' reads the new document.
                GPLTrackCurrent = GetTrackReference(DWM.ActiveDocument.Key)
                UpdateStatusBar()

            Case "w"


            Case "t"
                ' Transform Editor
                objectEditor = DWM.ActiveDocument.Child
                GPLTrackCurrent = GetTrackReference(DWM.ActiveDocument.Key)
                UpdateStatusBar()


        End Select

        ' Update w/ new ptrackitem document
        If twProject.Active = True Then

            ' Highlights the current document's node in the project tree, but only while the
            ' project window is active.
            plProject.GPLSelectNode(CInt(GPLTrackCurrent.OriginIs), GPLTrackCurrent.Path)

        End If


    End Sub

    ' File Menu

    ' Load GPL Language
    Private Sub languageGPLMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles languageGPLMenuItem.Click
        ' Loads the GPL definition from the application's language folder; no file dialog is
        ' shown.
        LoadXmlLanguageDefinition(Language.GPL)
    End Sub

    ' Edit Menu

    ' Toggle Line Numbering
    Private Sub EditLineNumberMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditLineNumberMenuItem.Click
        ' editor is Nothing until a syntax editor document has been activated.
        If editor Is Nothing Then
            Return
        End If

        If editor.LineNumberMarginVisible = True Then
            editor.LineNumberMarginVisible = False
        Else
            editor.LineNumberMarginVisible = True
        End If

    End Sub

    ' Tools Menu

    ' Show / Activate File Manager
    Private Sub toolsFileManagerMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolsFileManagerMenuItem.Click
        ' The FTP type maps to the "ControlResource" window that hosts the file manager panel.
        twInitialize(twType.FTP, True)
    End Sub

    ' Create Tool Window
    Private Sub twInitialize(ByVal ToolType As twType, ByVal Activate As Boolean)
        ' Each case reuses the tool window with the given key or creates it around the matching
        ' panel, then activates it if asked; the keys must match the names handled in
        ' PlActivateControl.
        Try
            Select Case ToolType

                Case twType.FTP

                    ' localize twFileManager, then plFileManager
                    If DWM.ToolWindows.IndexOf("ControlResource") >= 0 Then

                        ' Reusing the existing window keeps one tool window per key, so repeated
                        ' menu clicks do not create duplicates.
                        twFileManager = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ControlResource"))


                    Else
                        twFileManager = DWM.CreateToolWindow("ControlResource", "Controller Resource", 2, plFileManager)
                    End If

                    ' With Activate False the call only ensures that the window exists.
                    If Activate Then
                        twFileManager.Activate()
                    End If


                ' The output window hosts plOutput, which plPostInformationEvent writes to.
                Case twType.Output
                    If DWM.ToolWindows.IndexOf("ControlOutput") >= 0 Then

                        twOutput = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ControlOutput"))

                    Else

                        twOutput = DWM.CreateToolWindow("ControlOutput", "GPL Output", 8, plOutput)
                    End If

                    If Activate Then
                        twOutput.Activate()
                    End If

                ' The project manager window holds the twProject reference that the
                ' document-change handler checks before selecting a tree node.
                Case twType.ProjectManager
                    If DWM.ToolWindows.IndexOf("ControlProject") >= 0 Then
                        twProject = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ControlProject"))
                    Else
                        twProject = DWM.CreateToolWindow("ControlProject", "Project Manager", 3, plProject)
                    End If

                    If Activate Then
                        twProject.Activate()
                    End If

                Case twType.Threads

                    If DWM.ToolWindows.IndexOf("ControlThreads") >= 0 Then
                        twThreads = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ControlThreads"))
                    Else
                        twThreads = DWM.CreateToolWindow("ControlThreads", "Threads", 9, plThreads)
                    End If

                    If Activate Then
                        twThreads.Activate()
                    End If

                Case twType.Console

                    If DWM.ToolWindows.IndexOf("ControlConsole") >= 0 Then
                        twConsole = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ControlConsole"))
                    Else
                        twConsole = DWM.CreateToolWindow("ControlConsole", "Console", 10, plConsole)
                    End If

                    If Activate Then
                        twConsole.Activate()
                    End If

                Case twType.Pendant

                    If DWM.ToolWindows.IndexOf("ControlPendant") >= 0 Then

                        twPendant = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ControlPendant"))

                    Else

                        twPendant = DWM.CreateToolWindow("ControlPendant", "Virtual Pendant", 11, plPendant)

                    End If

                    If Activate Then
                        twPendant.Activate()
                    End If

                Case twType.ObjectBrowser

                    If DWM.ToolWindows.IndexOf("ControlObjectBrowser") >= 0 Then

                        twObjectBrowser = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ControlObjectBrowser"))

                    Else

                        twObjectBrowser = DWM.CreateToolWindow("ControlObjectBrowser", "GPL Object Browser", 12, plObjectBrowser)

                    End If

                    If Activate Then
                        twObjectBrowser.Activate()
                    End If

                Case twType.Stack

                    If DWM.ToolWindows.IndexOf("ControlStack") >= 0 Then

                        twStack = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ControlStack"))

                    Else

                        twStack = DWM.CreateToolWindow("ControlStack", "Stack", 13, plStack)

                    End If

                    If Activate Then
                        twStack.Activate()
                    End If

                Case twType.Robot

                    If DWM.ToolWindows.IndexOf("ControlRobot") >= 0 Then
                        twRobot = DWM.ToolWindows.Item(DWM.ToolWindows.IndexOf("ControlRobot"))
                    Else
                        twRobot = DWM.CreateToolWindow("ControlRobot", "Robot Control", 14, plRobotControl)
                    End If

                    If Activate Then

                        twRobot.Activate()

                    End If

                ' Unlisted tool types return without creating anything.
                Case Else
                    Return


            End Select

        Catch ex As Exception
            ' Creation errors are shown and the tool window reference keeps its previous value.
            MessageBox.Show(ex.Message, "ToolWindow Error", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    ' Show / Activate Project Manager
    Private Sub toolProjectMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolProjectMenuItem.Click
        twInitialize(twType.ProjectManager, True)
    End Sub

    Private Sub toolOutputMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolOutputMenuItem.Click
        twInitialize(twType.Output, True)
    End Sub

#End Region

#Region "Pedit Private Events"
    ''' <summary>
    ''' ControlName is a tool window key; activation hands the panel the current connection, FTP and
    ''' project state, and deactivation releases it. Unknown names are ignored and every exception
    ''' is swallowed.
    ''' </summary>
    Private Sub PlActivateControl(ByVal ControlName As String, ByVal doActivate As Boolean)

        Dim threadName As String
        Dim objBrowser As SyntaxEditor
        Try
            If doActivate Then

                Select Case ControlName
                    Case "ControlResource"
                        ' The file manager is given the last user name and password held in
                        ' Globals together with the FTP connection.
                        plFileManager.PlActivate(IpAddress, Globals.LastUserName, Globals.LastPassword, IsConnected, GPLFTP)

                    Case "ControlProject"
                        plProject.GPLActivate(projectFolder, projectFolderHistory, IpAddress, GPLCOMM, GPLFTP, IsConnected)

                    Case "ControlOutput"
                        plOutput.GPLActivate(GPLCOMM, IsConnected)

                    Case "ControlThreads"
                        plThreads.GPLActivate(GPLCOMM, IsConnected)

                    Case "ControlConsole"
                        plConsole.GPLActivate(GPLCOMM, IsConnected)

                    Case "ControlPendant"
                        plPendant.GPLActivate(GPLCOMM, IsConnected)

                    Case "ControlRobot"
                        plRobotControl.GPLActivate(GPLCOMM, IsConnected)

                    Case "ControlStack"
                        ' The stack panel works on the thread selected in the toolbar's thread
                        ' combo, so that combo's text determines what it shows.
                        threadName = GetSelectedName(cbThreads.Text)
                        plStack.GPLActivate(GPLCOMM, threadName, IsConnected)

                    Case "ControlObjectBrowser"

                        objBrowser = New SyntaxEditor

                        ' The object browser receives the editor's reflection image list, the GPL
                        ' keyword set and the application path.
                        plObjectBrowser.GPLActivate(SyntaxEditor.ReflectionImageList, GPLkeywords, GPLAppPath)

                End Select
            Else

                Select Case ControlName
                    Case "ControlResource"
                        plFileManager.PlDeactivate()
                    Case "ControlProject"
                        plProject.GPLDeactivate()
                    Case "ControlOutput"
                        plOutput.GPLDeactivate()
                    Case "ControlThreads"
                        plThreads.GPLDeactivate()
                    Case "ControlConsole"
                        plConsole.GPLDeactivate()
                    Case "ControlPendant"
                        plPendant.GPLDeactivate()
                    Case "ControlRobot"
                        plRobotControl.GPLDeactivate()
                    Case "ControlStack"
                        plStack.GPLDeactivate()
                    Case "ControlObjectBrowser"
                        plObjectBrowser.GPLDeactivate()

                End Select
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only the project manager is refreshed, by re-activating it with the current state; every
    ''' other type, FTP included, does nothing.
    ''' </summary>
    Private Sub RefreshControl(ByVal ToolWindow As twType)
        Select Case ToolWindow

            Case twType.FTP


            Case twType.ProjectManager
                plProject.GPLActivate(projectFolder, projectFolderHistory, IpAddress, GPLCOMM, GPLFTP, IsConnected)

        End Select
    End Sub

    ''' <summary>
    ''' Finds the first dock-manager child whose text is "(workspace)" in any case and loads
    ''' "pa.png" from the working directory as its background; a missing or unreadable file is
    ''' ignored.
    ''' </summary>
    Private Sub InitBackground()
        For Each WrkWindow As Control In Me.DWM.Controls
            If WrkWindow.Text.ToLower() = "(workspace)" Then
                Try
                    Dim ctrlImg As Bitmap = New Bitmap("pa.png")
                    WrkWindow.BackgroundImage = ctrlImg
                Catch
                End Try
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' With cleanup True every panel is disposed; with False, missing panels are created and their
    ''' events routed to this form.
    ''' </summary>
    Private Sub InitControls(ByVal cleanup As Boolean)

        If cleanup Then

            ' Disposal does not set the fields to Nothing, so a later call with False will not
            ' recreate these panels.
            plFileManager.Dispose()
            plProject.Dispose()
            plOutput.Dispose()
            plThreads.Dispose()
            plConsole.Dispose()
            plPendant.Dispose()
            plObjectBrowser.Dispose()
            plRobotControl.Dispose()
            plStack.Dispose()
            plDebugEval.Dispose()
        Else
            If plFileManager Is Nothing Then
                plFileManager = New fileManager
            End If

            ' AddHandler runs on every call with False, even for panels that already existed, so
            ' each further call subscribes the handlers again.
            AddHandler plFileManager.PlFileEditRequest, AddressOf Me.plFileEditEvent

            If plProject Is Nothing Then
                plProject = New PreciseProject
            End If

            ' File edit requests from both the file manager and the project panel end in
            ' plFileEditEvent.
            AddHandler plProject.PlFileEditRequest, AddressOf Me.plFileEditEvent
            AddHandler plProject.PlOutputInfo, AddressOf Me.plProjectOutputEvent
            AddHandler plProject.PlNodeSelected, AddressOf Me.PlNodeSelectedEvent
            AddHandler plProject.PlFileCloseRequest, AddressOf Me.plFileCloseEvent
            AddHandler plProject.PlSelectProjectRequest, AddressOf Me.plSelectProjectEvent
            AddHandler plProject.plProjectUnloaded, AddressOf Me.plProjectUnloaded
            AddHandler plProject.PlSaveAll, AddressOf Me.PlSaveAllEvent
            AddHandler plProject.PlProjectHistory, AddressOf Me.plProjectHistory

            If plOutput Is Nothing Then
                plOutput = New GplOutput
            End If

            If plThreads Is Nothing Then
                plThreads = New GplThreading
            End If

            ' The threads and stack panels both route their open-at-line requests to
            ' plOpenFileAtEvent.
            AddHandler plThreads.GPLOpenAtLine, AddressOf Me.plOpenFileAtEvent

            If plConsole Is Nothing Then
                plConsole = New GplConsole
            End If

            If plPendant Is Nothing Then
                plPendant = New GplWebPendant
            End If


            If plObjectBrowser Is Nothing Then
                plObjectBrowser = New GPL.ObjectBrowser
            End If

            If plRobotControl Is Nothing Then
                plRobotControl = New GplRobot
            End If
            AddHandler plRobotControl.GplPromptActive, AddressOf Me.PlPromptActiveEvent

            If plStack Is Nothing Then
                plStack = New GplStack
            End If

            AddHandler plStack.GPLOpenAtLine, AddressOf Me.plOpenFileAtEvent

            If plDebugEval Is Nothing Then
                plDebugEval = New dlgEvaluate
            End If

            AddHandler plDebugEval.GPLDebugEvalItem, AddressOf Me.GPLDebugEvalEvent


        End If

    End Sub

    ''' <summary>
    ''' With initialize True the label and combo controls are added to the toolbars; their positions
    ''' are recomputed on every call.
    ''' </summary>
    Private Sub InitToolbar(ByVal initialize As Boolean)
        If initialize Then
            toolBar.Controls.Add(lblProject)
            toolBar.Controls.Add(cbLoadedProject)
            tbDebug.Controls.Add(lblThread)
            tbDebug.Controls.Add(cbThreads)
        End If
        lblProject.Location = New Point(debugStart.Rectangle.X + debugStart.Rectangle.Width, debugStart.Rectangle.Y + 4)
        ' The combo is offset by an estimated 8 pixels per label character; a label of 8
        ' characters places it 64 pixels past the label's start.
        cbLoadedProject.Location = New Point(debugStart.Rectangle.X + debugStart.Rectangle.Width + (lblProject.Text.Length * 8), debugStart.Rectangle.Y + 2)

        ' The thread label and combo are anchored to the right edge of the debug toolbar
        ' separator, as the project ones are to debugStart.
        lblThread.Location = New Point(tbDebugSeperate.Rectangle.X + tbDebugSeperate.Rectangle.Width, tbDebugSeperate.Rectangle.Y + 4)
        cbThreads.Location = New Point(tbDebugSeperate.Rectangle.X + tbDebugSeperate.Rectangle.Width + (lblThread.Text.Length * 8), tbDebugSeperate.Rectangle.Y + 2)

        ' UpdateToolbar runs after positioning, on both first setup and later calls.
        UpdateToolbar()

    End Sub

    ''' <summary>
    ''' Project messages go to the output window and activate it by default.
    ''' </summary>
    Private Sub plProjectOutputEvent(ByVal Message As String, ByVal Clear As Boolean)
        plPostInformationEvent(Message, Clear)
    End Sub

    Private Sub PlNodeSelectedEvent(ByVal selNode As System.Windows.Forms.TreeNode)

    End Sub

    ''' <summary>
    ''' Output is written only if the output window is active, so with ActivateControl False and the
    ''' window inactive the message is dropped; Clear True replaces the content and False appends.
    ''' twOutput must already exist.
    ''' </summary>
    Private Sub plPostInformationEvent(ByVal MessageInfo As String, ByVal Clear As Boolean, Optional ByVal ActivateControl As Boolean = True)
        If ActivateControl Then
            twOutput.Activate()
        End If
        If twOutput.Active Then
            If Clear Then
                plOutput.GPLOutputSet(MessageInfo)
            Else
                plOutput.GPLOutputAppend(MessageInfo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancel is the inverse of the save result, so a failed or aborted save tells the project
    ''' panel to cancel its operation.
    ''' </summary>
    Private Sub PlSaveAllEvent(ByRef Cancel As Boolean)
        Dim savestatus As Boolean

        SaveAllEditors(savestatus)

        If savestatus = True Then
            Cancel = False
        Else
            Cancel = True
        End If

    End Sub

    ''' <summary>
    ''' Finds the tracked document matching name, full path and origin, hides its window and drops
    ''' it from GPLTrackList.
    ''' </summary>
    Private Sub plFileCloseEvent(ByVal Path As String, ByVal ftype As Integer, ByVal isDebug As Boolean, ByRef Status As Boolean)
        Dim docTag As String
        Dim fileName As String = GetFileNameFromPath(Path)
        Dim docItem As GPLTrackItem
        Dim docFound As Boolean
        Dim docAlreadyExists As Boolean = False
        docFound = False

        Dim dwmk As ActiproSoftware.DockableWindow.DWDocumentWindow
        For Each docItem In GPLTrackList
            ' Asterisks are trimmed from both ends of the tracked name before comparing, so a
            ' tracked "main.gpl*" matches "main.gpl"; names and paths are compared
            ' case-insensitively, origin exactly.
            If fileName.ToLower = docItem.FileName.ToLower.Trim("*"c) Then
                If docItem.Path.ToLower = Path.ToLower Then
                    If ftype = docItem.OriginIs Then
                        docFound = True
                        docTag = docItem.TagName
                        ' The first matching tracked item wins.
                        Exit For
                    End If
                End If
            End If
        Next

        If docFound Then
            ' Find docitem by tagname
            For Each dwmk In DWM.Documents
                If dwmk.Key = docTag Then
                    ' The window is hidden rather than closed, and the tracked item is removed
                    ' only when a window with its tag is found.
                    dwmk.Hide()
                    GPLTrackList.Remove(docItem)

                    Exit For
                End If
            Next

        End If

        ' GPLTrackCurrent is not changed here, so if the closed document was current the status
        ' bar still shows it.
        UpdateStatusBar()
    End Sub

#End Region


End Class
