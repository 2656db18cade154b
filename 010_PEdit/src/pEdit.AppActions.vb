' Carries out the editor's menu and toolbar actions and the saving and connection work they
' trigger. ExecuteAppAction routes each action to the syntax editor, a tool window panel or a
' helper in this class, and most cases act on the form-wide editor and on GPLTrackCurrent, which
' describes the document being edited. GplSaveDocument picks where the current text goes from that
' document's origin, then refreshes its cache entry. InitConnections opens or closes both
' controller connections. Before disconnecting, it calls ClearOnlineEditors, whose result can
' cancel the disconnect.
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml
Imports System.IO
Imports System.Management
Imports Microsoft.Win32

Imports ActiproSoftware
Imports ActiproSoftware.Shared
Imports ActiproSoftware.Products
Imports ActiproSoftware.Shared.Principal
Imports ActiproSoftware.UIStudio
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.DockableWindow

Imports Pftp
Imports FtpClient
Imports GPL
Imports DEV


Partial Public Class pEdit
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Each action needs one matching Case, and an action with no Case does nothing. Most edit
    ''' cases first check that an editor exists, so they are harmless when no document is open.
    ''' </summary>
    Private Sub ExecuteAppAction(ByVal action As PEdit.AppAction)

        Select Case action


            Case PEdit.AppAction.DebugStart
                StartProject(False, False)

            Case PEdit.AppAction.debugStartBreak
                StartProject(False, True)

            Case PEdit.AppAction.debugCompile
                StartProject(True, False)

            ' Any exception from clearing or redrawing breakpoints is swallowed, so a failed clear
            ' gives no feedback. The redraw uses the current document's name, path and origin.
            Case PEdit.AppAction.debugClearAll
                Try
                    BreakPointClearAll()
                    BreakPointsUpdate(GPLTrackCurrent.FileName, GPLTrackCurrent.Path, GPLTrackCurrent.OriginIs)
                Catch ex As Exception

                End Try

            Case PEdit.AppAction.debugClearModule
                Try
                    BreakPointClear(GPLTrackCurrent.FileName, CStr(-1))
                    BreakPointsUpdate(GPLTrackCurrent.FileName, GPLTrackCurrent.Path, GPLTrackCurrent.OriginIs)
                Catch ex As Exception

                End Try

            ' The caret line is zero-based. Adding one and then subtracting one again hands
            ' BreakPointToggle the zero-based line, so a caret on the first line passes 0.
            Case PEdit.AppAction.debugToggleBreakpoint
                Dim lineNumber As Integer
                Try
                    lineNumber = editor.Caret.Position.Line + 1
                    BreakPointToggle(lineNumber - 1)
                Catch ex As Exception

                End Try

            ' The object browser window is activated before its panel is asked to open help, so
            ' the help appears in a visible window.
            Case PEdit.AppAction.HelpContents
                If twObjectBrowser.Active = False Then
                    twObjectBrowser.Activate()
                End If
                plObjectBrowser.GPLOpenHelp()

            ' The robot window is brought forward first so the panel whose power is being disabled
            ' is on screen.
            Case PEdit.AppAction.FilePanic
                If twRobot.Active = False Then
                    twRobot.Activate()
                End If
                plRobotControl.GPLDisablePower()

            ' InitConnections takes IsConnected by reference and sets it back to False if the
            ' connection fails. The version, project, thread, title and configuration refreshes
            ' below still run, but they see the corrected flag.
            Case PEdit.AppAction.FileConnect
                IsConnected = True
                InitConnections(IsConnected)
                GetControllerVersion()
                UpdateProjectList()
                UpdateThreadList()
                UpdateTitleDisplay()
                CheckConfiguration()

            ' If the user cancels the disconnect, InitConnections sets IsConnected back to True,
            ' so the refreshes that follow reflect a connection that is still open.
            Case PEdit.AppAction.FileDisconnect
                IsConnected = False
                InitConnections(IsConnected)
                UpdateProjectList()
                UpdateThreadList()
                UpdateTitleDisplay()

            ' Preferences and the IP address setting share one dialog. Nothing is saved or
            ' refreshed unless the dialog returns OK. After saving, message logging is re-applied
            ' from LogComEnabled and the toolbar is rebuilt.
            Case PEdit.AppAction.FilePreferences, PEdit.AppAction.FileSetIp
                Dim dlg As dlgPreferences = New dlgPreferences
                Dim UserResponse As DialogResult
                UserResponse = dlg.ShowDialog()
                If UserResponse = DialogResult.OK Then
                    SavePreferences(FilePreferences)
                    RefreshControl(twType.ProjectManager)
                    RefreshControl(twType.FTP)
                    GPLCOMM.EnableMessageLogging = LogComEnabled
                    UpdateToolbar()
                End If

            Case PEdit.AppAction.FileExportProject

                ExportProject()

            Case PEdit.AppAction.FileImportProject

                ImportProject()

            Case PEdit.AppAction.EditClearBookmarks
                If Me.editor IsNot Nothing Then
                    Me.editor.Document.Indicators.Clear(BookmarkIndicator.DefaultName)
                End If

            Case PEdit.AppAction.EditCommentSelection
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.CommentLines("'")
                End If

            Case PEdit.AppAction.EditCopy
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.CopyToClipboard()
                End If

            Case PEdit.AppAction.EditSelectAll
                Me.editor.SelectedView.Selection.SelectAll()


            Case PEdit.AppAction.EditCut
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.CutToClipboard()
                End If

            Case PEdit.AppAction.EditDelete
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.Delete()
                End If

            Case PEdit.AppAction.EditDeleteHorizontalWhitespace
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.DeleteHorizontalWhitespace()
                End If

            Case PEdit.AppAction.EditIndent
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.Indent()
                End If

            Case PEdit.AppAction.EditMakeLowercase
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.ChangeCharacterCasing(System.Windows.Forms.CharacterCasing.Lower)
                End If

            Case PEdit.AppAction.EditMakeUppercase
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.ChangeCharacterCasing(System.Windows.Forms.CharacterCasing.Upper)
                End If

            Case PEdit.AppAction.EditNextBookmark
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.GotoNextLineIndicator(BookmarkIndicator.DefaultName)
                End If

            Case PEdit.AppAction.EditOutdent
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.Outdent()
                End If

            Case PEdit.AppAction.EditPaste
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.PasteFromClipboard()
                End If

            Case PEdit.AppAction.EditPreviousBookmark
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.GotoPreviousLineIndicator(BookmarkIndicator.DefaultName)
                End If

            Case PEdit.AppAction.EditRedo
                If Me.editor IsNot Nothing Then
                    Me.editor.Document.UndoRedo.Redo()
                End If

            ' The bookmark line is taken from the end of the selection. A line that already has a
            ' bookmark loses it, and any other line gets a new one, so repeating the action
            ' returns the line to how it was.
            Case PEdit.AppAction.EditToggleBookmark
                If Me.editor IsNot Nothing Then
                    If Me.editor.Document.Lines(Me.editor.SelectedView.Selection.EndPosition.Line).Indicators.Contains(BookmarkIndicator.DefaultName) = True Then
                        Me.editor.Document.Lines(Me.editor.SelectedView.Selection.EndPosition.Line).Indicators.Clear(BookmarkIndicator.DefaultName)
                    Else
                        Me.editor.Document.Indicators.Add(New BookmarkIndicator, Me.editor.SelectedView.Selection.EndPosition.Line)
                    End If
                End If

            Case PEdit.AppAction.EditUncommentSelection
                If Me.editor IsNot Nothing Then
                    Me.editor.SelectedView.UncommentLines("'")
                End If

            Case PEdit.AppAction.EditUndo
                If Me.editor IsNot Nothing Then
                    Me.editor.Document.UndoRedo.Undo()
                End If

            Case PEdit.AppAction.FileNew
                If twProject.Active = True Then
                    plProject.GPLCreateNewProject()
                End If

            ' The dialog opens at the current document's path when one exists. Any result other
            ' than Cancel opens the chosen file in a new editor marked as a local PC file. The
            ' track entry that gplNewEditor leaves in GPLTrackCurrent is then marked unmodified
            ' after the load.
            Case PEdit.AppAction.FileOpen
                openFileDialog.Filter = "All Documents (*.*)|*.*|GPL Documents (*.gpl)|*.gpl"
                If GPLTrackCurrent IsNot Nothing Then
                    openFileDialog.FileName = GPLTrackCurrent.Path
                End If

                Dim docTitle As String
                Dim isOpen As Boolean
                If openFileDialog.ShowDialog <> DialogResult.Cancel Then
                    docTitle = GetFileNameFromPath(openFileDialog.FileName)
                    isOpen = False
                    If isOpen = False Then
                        gplNewEditor(docTitle, openFileDialog.FileName, Globals.Resource.PClocal, isOpen)
                        editor.Document.LoadFile(openFileDialog.FileName)
                        fileInfoPanel.Text = openFileDialog.FileName
                        GPLTrackCurrent.IsModified = False
                    End If
                End If


            ' Binding the dialog to the editor's print document means the page settings chosen
            ' here are used by later Print and Print Preview actions.
            Case PEdit.AppAction.FilePageSetup
                Dim objPageSetup As New System.Windows.Forms.PageSetupDialog
                objPageSetup.Document = Me.editor.PrintSettings.PrintDocument
                objPageSetup.ShowDialog(Me)


            ' The printed document title is the full path of the current document, not just its
            ' file name.
            Case PEdit.AppAction.FilePrint
                If Me.editor Is Nothing = False Then
                    Me.editor.PrintSettings.DocumentTitle = GPLTrackCurrent.Path
                    Me.editor.Print(True)
                End If

            Case PEdit.AppAction.FilePrintPreview
                If Me.editor Is Nothing = False Then
                    Me.editor.PrintSettings.DocumentTitle = GPLTrackCurrent.Path
                    Me.editor.PrintPreview()
                End If

            ' Save and save-with-prompt differ only in the flag passed to GplSaveDocument. Both do
            ' nothing when no document is tracked.
            Case PEdit.AppAction.FileSave
                If GPLTrackCurrent Is Nothing Then
                    Exit Sub
                End If
                GplSaveDocument(False)

            Case PEdit.AppAction.FileSavePrompt
                If GPLTrackCurrent Is Nothing Then
                    Exit Sub
                End If
                GplSaveDocument(True)

            Case PEdit.AppAction.FileSaveAsHtml
                ' The export is always written to export.html beside the executable, replacing any
                ' earlier export. Process.Start then opens it with the program associated with the
                ' file type; where none opens it, the error is shown and the editor goes on.
                Dim Path As String = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + "\export.html"
                Me.editor.Document.SaveFileAsHtml(Path, CType(0, ActiproSoftware.SyntaxEditor.HtmlExportType), CType(1, ActiproSoftware.SyntaxEditor.LineEndStyle))
                Try
                    System.Diagnostics.Process.Start(Path)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Open " & Path, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            ' Works like the HTML export but writes export.rtf, using the editor's current font
            ' for the RTF text.
            Case PEdit.AppAction.FileSaveAsRtf
                Dim Path As String = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath) + "\export.rtf"
                Me.editor.Document.SaveFileAsRtf(Path, Me.editor.Font, CType(1, ActiproSoftware.SyntaxEditor.LineEndStyle))
                Try
                    System.Diagnostics.Process.Start(Path)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Open " & Path, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            ' Turns the selection into a new outlining node. The selection start is moved to just
            ' past the node's end before the node is collapsed, so the selection no longer starts
            ' inside the hidden text.
            Case PEdit.AppAction.OutliningHideSelection
                Dim node As OutliningNode = Me.editor.SelectedView.CreateOutliningNodeFromSelection(Nothing)
                If node IsNot Nothing Then
                    Me.editor.SelectedView.Selection.StartOffset = (node.EndOffset + 1)
                    node.Expanded = False
                End If

            Case PEdit.AppAction.OutliningStartAutomaticOutlining
                Me.editor.Document.Outlining.Mode = OutliningMode.Automatic

            ' Existing nodes are cleared before switching to manual mode, and the refresh then
            ' redraws the editor without them.
            Case PEdit.AppAction.OutliningStopOutlining
                Me.editor.Document.Outlining.Clear()
                Me.editor.Document.Outlining.Mode = OutliningMode.Manual
                Me.editor.RefreshOutlining()

            ' Only the node containing the caret is removed. Its start and end offsets are
            ' captured before the removal, so the refresh covers exactly the text that node
            ' spanned.
            Case PEdit.AppAction.OutliningStopHidingCurrent
                Dim node As OutliningNode = Me.editor.Document.Outlining.RootNode.FindNodeRecursive(Me.editor.Caret.Offset)
                If node IsNot Nothing Then
                    Dim region As New ActiproSoftware.Drawing.Range(node.StartOffset, node.EndOffset)
                    Me.editor.Document.Outlining.Remove(node, False)
                    Me.editor.RefreshOutlining(region.Min, region.Max)
                End If

            ' One state decides whether everything is collapsed or expanded. By default that is
            ' the state of the first top-level node. A node at the caret overrides it, or failing
            ' that, a node at the character just before the caret. With no nodes at all, nothing
            ' happens.
            Case PEdit.AppAction.OutliningToggleAllOutlining
                Dim expanded As Boolean = True
                Dim node As OutliningNode
                If Me.editor.Document.Outlining.RootNode.Count > 0 Then
                    expanded = Me.editor.Document.Outlining.RootNode(0).Expanded
                    node = Me.editor.Document.Outlining.RootNode.FindNodeRecursive(Me.editor.Caret.Offset)
                    If node IsNot Nothing Then
                        expanded = node.Expanded
                    Else
                        If Me.editor.Caret.Offset > 0 Then
                            node = Me.editor.Document.Outlining.RootNode.FindNodeRecursive(Me.editor.Caret.Offset - 1)
                            If Not (node Is Nothing) Then
                                expanded = node.Expanded
                            End If
                        End If
                    End If

                    If expanded = True Then
                        Me.editor.Document.Outlining.RootNode.CollapseDescendants()
                    Else
                        Me.editor.Document.Outlining.RootNode.ExpandDescendants()
                    End If

                End If

            ' Checking one offset back lets the toggle still work when the caret sits just after a
            ' node's last character. At offset 0 there is no earlier character to try.
            Case PEdit.AppAction.OutliningToggleOutliningExpansion
                Dim node As OutliningNode = Me.editor.Document.Outlining.RootNode.FindNodeRecursive(Me.editor.Caret.Offset)
                If node IsNot Nothing Then
                    node.ToggleExpansion()
                Else
                    If Me.editor.Caret.Offset > 0 Then
                        node = Me.editor.Document.Outlining.RootNode.FindNodeRecursive(Me.editor.Caret.Offset - 1)
                        If Not (node Is Nothing) Then
                            node.ToggleExpansion()
                        End If
                    End If
                End If

            Case PEdit.AppAction.ToolsHighlightingStyleEditor

            Case PEdit.AppAction.ToolsSingleLineModeDemo
                Dim singleLineModeForm As New SingleLineModeForm(Me.languagePath)
                singleLineModeForm.ShowDialog(Me)


            ' Every split action first sets the split type, then uses positions to add or remove
            ' splits. A position of 0 removes a split, and half the client size adds a centred
            ' one. For example, a client height of 601 gives CInt(300.5), which rounds to even and
            ' yields 300.
            Case PEdit.AppAction.WindowNoSplits, PEdit.AppAction.WindowSplitFourWay, PEdit.AppAction.WindowSplitHorizontally, PEdit.AppAction.WindowSplitVertically
                If Me.editor Is Nothing Then Exit Sub
                Me.editor.SplitType = CType(3, ActiproSoftware.SyntaxEditor.SyntaxEditorSplitType)
                Select Case action
                    Case PEdit.AppAction.WindowNoSplits
                        If Me.editor.HasHorizontalSplit Then Me.editor.HorizontalSplitPosition = 0
                        If Me.editor.HasVerticalSplit Then Me.editor.VerticalSplitPosition = 0
                    Case PEdit.AppAction.WindowSplitFourWay
                        If Not Me.editor.HasHorizontalSplit Then Me.editor.HorizontalSplitPosition = CInt(Me.editor.ClientRectangle.Height / 2)
                        If Not Me.editor.HasVerticalSplit Then Me.editor.VerticalSplitPosition = CInt(Me.editor.ClientRectangle.Width / 2)
                    Case PEdit.AppAction.WindowSplitHorizontally
                        If Me.editor.HasVerticalSplit Then Me.editor.VerticalSplitPosition = 0
                        If Not Me.editor.HasHorizontalSplit Then Me.editor.HorizontalSplitPosition = CInt(Me.editor.ClientRectangle.Height / 2)
                    Case PEdit.AppAction.WindowSplitVertically
                        If Me.editor.HasHorizontalSplit Then Me.editor.HorizontalSplitPosition = 0
                        If Not Me.editor.HasVerticalSplit Then Me.editor.VerticalSplitPosition = CInt(Me.editor.ClientRectangle.Width / 2)
                End Select
                ' Exactly one of the four split menu items ends up checked, whatever splits were
                ' present before.
                Me.windowNoSplitsMenuItem.Checked = (action = PEdit.AppAction.WindowNoSplits)
                Me.windowSplitFourWayMenuItem.Checked = (action = PEdit.AppAction.WindowSplitFourWay)
                Me.windowSplitHorizontallyMenuItem.Checked = (action = PEdit.AppAction.WindowSplitHorizontally)
                Me.windowSplitVerticallyMenuItem.Checked = (action = PEdit.AppAction.WindowSplitVertically)

        End Select


    End Sub

    ''' <summary>
    ''' Gets the text to save from the current document, writes it to the place its origin names,
    ''' then rebuilds the document's cache entry. Prompt asks for confirmation first. Answering No
    ''' leaves IsModified as it was, but the cache is still refreshed below.
    ''' </summary>
    Private Sub GplSaveDocument(ByVal Prompt As Boolean)
        Dim File As String = ""
        Dim FileName As String
        Dim Cache As New CacheObjectList
        Dim gplline, parts() As String

        ' Editor documents save their whole text. Transform documents ask the object editor for
        ' text keyed by the file name up to its first dot, so "Cell.gpl" becomes "Cell". Any other
        ' control type leaves File empty.
        Select Case GPLTrackCurrent.ControlType
            Case ControlType.Editor
                File = editor.Document.Text
            Case ControlType.Transform
                gplline = GPLTrackCurrent.FileName
                parts = gplline.Split(".")
                File = objectEditor.GplText(parts(0))
        End Select
        ' The origin picks the target. FTP files go through the file manager. Flash and memory
        ' origins go through the project panel, which gets the origin as an integer. Local origins
        ' are written to disk here.
        Select Case GPLTrackCurrent.OriginIs
            Case Globals.Resource.RemoteFTP
                Dim mstr As String = "Update file on GPL controller?"
                If Prompt = True Then
                    If MessageBox.Show(mstr, "Update file on controller", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        plFileManager.PlPutFile(GPLTrackCurrent.Path, File)
                        GPLTrackCurrent.IsModified = False
                    End If
                Else
                    plFileManager.PlPutFile(GPLTrackCurrent.Path, File)
                    GPLTrackCurrent.IsModified = False
                End If
            Case Globals.Resource.RemoteFlash, Globals.Resource.PFileFlash, Globals.Resource.CFileFlash
                Dim mstr As String = "Update file on GPL controller?"
                If Prompt = True Then
                    If MessageBox.Show(mstr, "Update file on controller", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        plProject.GPLSaveFiles(CInt(GPLTrackCurrent.OriginIs), GPLTrackCurrent.Path, "", File)
                        GPLTrackCurrent.IsModified = False
                    End If
                Else
                    plProject.GPLSaveFiles(CInt(GPLTrackCurrent.OriginIs), GPLTrackCurrent.Path, "", File)
                    GPLTrackCurrent.IsModified = False
                End If
            ' Answering No to the local prompt leaves the Select early, so nothing is written, but
            ' the cache update after the Select still runs.
            Case Globals.Resource.PClocal, Globals.Resource.PFileLocal, Globals.Resource.CFileLocal
                Dim mstr As String
                If Prompt = True Then
                    mstr = "Update file on PC?"
                    If MessageBox.Show(mstr, "Update file on PC", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                        Exit Select
                    End If
                End If
                saveFileDialog.Filter = "All Documents (*.*)|*.*|C# Documents (*.cs)|*.cs|SQL Documents (*.sql)|*.sql|XML Documents (*.xml)|*.xml"
                If GPLTrackCurrent IsNot Nothing Then
                    saveFileDialog.FileName = GPLTrackCurrent.Path
                End If

                ' OrElse short-circuits, so a document that already has a path is saved there
                ' without showing the dialog. The dialog's FileName was preset to that path above,
                ' which is why the code can always use saveFileDialog.FileName.
                If GPLTrackCurrent.Path.Length <> 0 OrElse saveFileDialog.ShowDialog <> DialogResult.Cancel Then
                    Dim newEdit As New ActiproSoftware.SyntaxEditor.SyntaxEditor
                    ' Trailing carriage returns and line feeds are stripped and one newline is
                    ' added back. So "x" & vbCrLf & vbCrLf is saved as "x" & vbCrLf, and text with
                    ' no final newline gains one.
                    File = File.TrimEnd(ControlChars.Cr, ControlChars.Lf)
                    File &= ControlChars.NewLine
                    ' The text is written through a separate, unshown editor instance, so the
                    ' visible editor's document, caret and undo history are not touched by the
                    ' save.
                    newEdit.Text = File
                    newEdit.Document.SaveFile(saveFileDialog.FileName, CType(1, ActiproSoftware.SyntaxEditor.LineEndStyle))
                    Try
                        ' Recolours the existing line modification marks in the visible editor.
                        ' Any failure is ignored because the file has already been written.
                        editor.Document.ChangeLineModificationMarkColor(editor.Document.LineModificationMarkingColor, Color.Lime)
                    Catch
                    End Try

                    ' The track entry, the document tab and the info panel all take the name
                    ' actually saved to, which differs from the old one only when the dialog was
                    ' shown.
                    GPLTrackCurrent.Path = saveFileDialog.FileName
                    GPLTrackCurrent.FileName = GetFileNameFromPath(saveFileDialog.FileName)
                    GPLTrackCurrent.IsModified = False
                    DWM.ActiveDocument.Text = GetFileNameFromPath(saveFileDialog.FileName)
                    fileInfoPanel.Text = saveFileDialog.FileName
                End If
            Case Globals.Resource.RemoteMemory, Globals.Resource.PFileMemory, Globals.Resource.CFileMemory
                Dim mstr As String = "Update Memory on GPL controller?"
                If Prompt = True Then
                    If MessageBox.Show(mstr, "Update memory on controller", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        plProject.GPLSaveFiles(CInt(GPLTrackCurrent.OriginIs), GPLTrackCurrent.Path, "", File)
                        GPLTrackCurrent.IsModified = False
                    End If
                Else
                    plProject.GPLSaveFiles(CInt(GPLTrackCurrent.OriginIs), GPLTrackCurrent.Path, "", File)
                    GPLTrackCurrent.IsModified = False
                End If
            Case Else
                MessageBox.Show(CInt(GPLTrackCurrent.OriginIs) & " is not implemented")
        End Select
        ' Runs after every origin branch, including declined prompts and unknown origins. The
        ' cache entry copies the current track fields and stores the public objects found by
        ' parsing the saved text.
        Cache.FileName = GPLTrackCurrent.FileName
        Cache.ControlType = GPLTrackCurrent.ControlType
        Cache.IsModified = GPLTrackCurrent.IsModified
        Cache.OriginIs = GPLTrackCurrent.OriginIs
        Cache.Path = GPLTrackCurrent.Path
        Cache.TagName = GPLTrackCurrent.TagName
        FileName = GetModuleName(GPLTrackCurrent.FileName)
        Cache.GPLObject = CacheReturnPublicObjects(File)
        CacheAddFile(Cache, GPLTrackCurrent, Nothing)
        UpdateStatusBar()
    End Sub

    ''' <summary>
    ''' The project window is activated before the import so the project panel is visible while it
    ''' runs.
    ''' </summary>
    Private Sub ImportProject()
        If twProject.Active = False Then twProject.Activate()
        plProject.GPLImportProject()
    End Sub

    ''' <summary>
    ''' As with import, the project window is made active before the panel exports the project.
    ''' </summary>
    Private Sub ExportProject()
        If twProject.Active = False Then twProject.Activate()
        plProject.GPLExportProject()
    End Sub

    ''' <summary>
    ''' The flag passed in becomes False when connecting fails and True again when the user cancels
    ''' the disconnect; it decides whether active tool windows are enabled or disabled at the end.
    ''' Connecting shows a status dialog. Disconnecting first closes controller-resident editors.
    ''' </summary>
    Private Sub InitConnections(ByRef IsConnected As Boolean)
        Dim Results As Boolean
        Dim f As dlgStatus = New dlgStatus

        ' The status dialog is shown, and DoEvents lets it paint before the blocking connect call
        ' starts.
        If IsConnected = True Then

            Try
                Me.plOutput.GPLOutputAppend("Attempting to connect to controller: " + IpAddress & ControlChars.CrLf)
                f.SetStatus = "Establishing connection to GPL." & ControlChars.CrLf & "Please Stand By ..."
                f.Owner = Me
                f.Show()
                Application.DoEvents()
                ' The command connection goes to port "1402" on the configured address. Only if it
                ' succeeds is the file-transfer connection opened and logged into on the same
                ' host, and thread information read.
                If GPLCOMM.Connect(IpAddress, "1402") = True Then
                    GPLCOMM.KeepAlive = True
                    GPLFTP.RemoteHost = IpAddress
                    GPLFTP.Connect()
                    GPLFTP.Login("", "")
                    GetThreadInfo(True)
                    Me.plOutput.GPLOutputAppend("Connected" & ControlChars.CrLf)
                Else
                    Me.plOutput.GPLOutputAppend("Connection Failed" & ControlChars.CrLf)
                    MessageBox.Show("The connection attempt has failed.  Please check the IP address and cable connection.", "Connection Failure", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    IsConnected = False
                End If


            Catch ex As Exception
                ' Any exception while connecting clears the flag and tears down both connections.
                ' Errors during that teardown are ignored, since either connection may never have
                ' opened.
                MessageBox.Show(ex.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                IsConnected = False
                Try
                    GPLCOMM.DisConnect()
                    GPLFTP.QuitImmediately()
                Catch
                End Try
            End Try
            ' The status dialog is closed on every connect outcome, because both the success and
            ' failure paths reach this line.
            f.Close()

        Else
            Try
                ' Results comes back True only when every controller-resident editor was handled
                ' without a Cancel. Only then are both connections closed.
                ClearOnlineEditors(Results)
                If Results = True Then
                    GPLCOMM.DisConnect()
                    GPLFTP.QuitImmediately()
                Else
                    MessageBox.Show("Disconnect Cancelled.", "Operation Cancelled", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    IsConnected = True
                    ' A cancelled disconnect jumps past the tool window loops, so the windows keep
                    ' their current enabled state and only the toolbar is refreshed.
                    GoTo UpdateControls
                End If
            Catch
            End Try


        End If

        ' Each active tool window is switched to match the final connection state, found by its
        ' key. Inactive windows are left alone.
        If IsConnected = False Then
            Dim w As DWToolWindow
            For Each w In DWM.ToolWindows
                If w.Active = True Then
                    PlActivateControl(w.Key, False)
                End If
            Next w
        ElseIf IsConnected = True Then
            Dim w As DWToolWindow

            For Each w In DWM.ToolWindows
                If w.Active = True Then
                    PlActivateControl(w.Key, True)
                End If
            Next w
        End If
' Every path through the method reaches this label, so the toolbar always reflects the final
' connection state.
UpdateControls:
        UpdateToolbar()
    End Sub

    ''' <summary>
    ''' Closes every open document whose origin is CFileMemory or CFileFlash and removes its track
    ''' entry, asking to save unsaved ones first. Okay ends True when the list runs out or is empty,
    ''' and False when the user chooses Cancel.
    ''' </summary>
    Private Sub ClearOnlineEditors(ByRef Okay As Boolean)
        Dim gpltrack As Globals.GPLTrackItem
        Dim lcv As Integer = 0
        Dim done = False
        Dim saveAs As String
        Dim response As System.Windows.Forms.DialogResult

        Okay = False

        While done = False
            If GPLTrackList Is Nothing = True Then
                Okay = True
                Exit Sub
            End If
            If GPLTrackList.Count = 0 Then
                Okay = True
                Exit Sub
            End If

            ' lcv indexes the track list. After an entry is removed, the scan restarts at 0
            ' because the list has shifted. Otherwise lcv moves forward until it reaches Count.
            ' For example, with [local, flash, local], the flash entry at index 1 is removed and
            ' the two local entries are then scanned again from the start.
            gpltrack = CType(GPLTrackList.Item(0 + lcv), GPLTrackItem)

            If gpltrack.OriginIs = Globals.Resource.CFileMemory Or gpltrack.OriginIs = Globals.Resource.CFileFlash Then
                Dim Key As String
                Dim doc As DWDocumentWindow
                Dim saveType As String
                Dim codeEdit As GEdit
                Dim parts() As String

                Key = gpltrack.TagName

                ' The matching document is found by comparing the track entry's TagName with each
                ' document key.
                For Each doc In DWM.Documents
                    If doc.Key = Key Then
                        If gpltrack.IsModified = True Then
                            response = MessageBox.Show("File: " & gpltrack.FileName & " is not saved.  Would you like to save this first ?", "Save File ?", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                            If response = System.Windows.Forms.DialogResult.Yes Then

                                ' The first character of the document key chooses how the text is
                                ' read. "t" reads from a motion object editor and EPrefix from a
                                ' code editor. For the "t" case this reassigns the form-level
                                ' objectEditor, which GplSaveDocument also reads.
                                saveType = doc.Key.Substring(0, 1)


                                If saveType = "t" Then
                                    objectEditor = CType(doc.Child, GplMotionObjectEdit)
                                    parts = gpltrack.FileName.Split(".")
                                    saveAs = objectEditor.GplText(parts(0))
                                ElseIf saveType = EPrefix Then
                                    codeEdit = CType(doc.Child, GEdit)
                                    saveAs = codeEdit.SyntaxEditor1.Document.Text
                                End If

                                plProject.GPLSaveFiles(gpltrack.OriginIs, gpltrack.Path, "", saveAs)
                            End If

                            ' Cancel stops at once with Okay False, leaving this entry and all
                            ' later ones in the list. Answering No drops through, discarding the
                            ' changes.
                            If response = System.Windows.Forms.DialogResult.Cancel Then
                                Okay = False
                                Exit Sub
                            End If
                        End If
                        gpltrack.IsModified = False
                        doc.Hide()
                        Exit For
                    End If
                Next

                ' The entry is removed even when no open document matched its key. If the list
                ' still has entries, the scan restarts. If it is now empty, the index check ends
                ' the loop.
                GPLTrackList.Remove(gpltrack)
                lcv = 0

                If GPLTrackList.Count > 0 Then
                    GoTo cont
                End If

            End If
            lcv += 1
            If lcv >= GPLTrackList.Count Then
                done = True
            End If
cont:

        End While
        Okay = True
    End Sub


End Class
