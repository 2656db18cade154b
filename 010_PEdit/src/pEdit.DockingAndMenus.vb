' Handles the editor form's docking windows, menus, toolbar, controller link logging, web pages
' and a blinking document icon. Most menu handlers only pass an AppAction or debugAction value on
' to ExecuteAppAction or ExecuteDebugAction. Docking manager events use the first character of a
' window key to tell what kind of document or tool window is involved. GetToolWindowChild maps
' tool window keys to panel controls, and LayoutLoaded then initializes each tool window. Shared
' state lives in Globals: the tracked file list and current file, controller version, window
' sizes, logging flag and blink counters.
Option Explicit On 

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing
Imports System.Drawing.Drawing2D

Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.DockableWindow
Imports License.vb

Partial Public Class pEdit
    Inherits System.Windows.Forms.Form

#Region "Enumtation"
    ''' <summary>
    ''' Members after None take the next integers, so Custom is 1 and GPL is 2.
    ''' </summary>
    Private Enum Language
        None = 0
        Custom
        GPL

    End Enum
    ''' <summary>
    ''' Tool window kinds passed to twInitialize; DWM_LayoutLoaded initializes all nine of them in
    ''' this declared order.
    ''' </summary>
    Private Enum twType As Integer
        FTP
        ProjectManager
        Output
        Threads
        Console
        Pendant
        ObjectBrowser
        Stack
        Robot
    End Enum
    ''' <summary>
    ''' Commands passed to ExecuteDebugAction; none has an explicit value, so they run from 0 for
    ''' debugStepInto up to 14 for debugAutoRefresh.
    ''' </summary>
    Public Enum debugAction
        debugStepInto
        debugStepOver
        debugStepOut
        debugStepGoto
        debugStop
        debugPause
        debugContinue
        debugStart
        debugStartBreak
        debugSwitch
        debugToolbar
        debugToolbarShow
        debugToolbarHide
        debugOpenDebugger
        debugAutoRefresh
    End Enum

    ''' <summary>
    ''' Commands run through ExecuteAppAction by menu handlers and events; members take consecutive
    ''' values from 0 in declared order, so inserting one shifts every later value.
    ''' </summary>
    Private Enum AppAction
        FileNew
        FileOpen
        FilePageSetup
        FilePrint
        FilePrintPreview
        FileSave
        FileSavePrompt
        FileSaveAsHtml
        FileSaveAsRtf

        FileConnect
        FileDisconnect
        FileSetIp
        FilePreferences

        FilePanic
        FileImportProject
        FileExportProject

        EditCut
        EditCopy
        EditPaste
        EditDelete
        EditUndo
        EditRedo
        EditIndent
        EditOutdent
        EditCommentSelection
        EditUncommentSelection
        EditMakeLowercase
        EditMakeUppercase
        EditDeleteHorizontalWhitespace
        EditToggleBookmark
        EditNextBookmark
        EditPreviousBookmark
        EditClearBookmarks

        EditSelectAll

        OutliningHideSelection
        OutliningToggleOutliningExpansion
        OutliningToggleAllOutlining
        OutliningStopOutlining
        OutliningStopHidingCurrent
        OutliningStartAutomaticOutlining

        ToolsHighlightingStyleEditor
        ToolsSingleLineModeDemo


        WindowNoSplits
        WindowSplitFourWay
        WindowSplitHorizontally
        WindowSplitVertically

        HelpContents
        DebugStart
        debugStartBreak
        debugToggleBreakpoint
        debugClearAll
        debugClearModule
        debugCompile
    End Enum
#End Region

    ''' <summary>
    ''' Margin glyph for the current execution line: a yellow arrow drawn over a wider dark blue
    ''' one, so a blue border shows around the yellow.
    ''' </summary>
    Class GPLDebugIndicator
        Inherits LineIndicator
        Public Sub New(ByVal name As String, ByVal priority As Integer)
            MyBase.New(name, priority)
        End Sub

        Protected Overrides Sub DrawGlyph(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle)
            ' One filled arrow cap is shared by both pens, and GDI+ scales cap sizes by pen width,
            ' so the 5-pixel line gets a larger arrowhead than the 3-pixel line inside it.
            Dim arrowCap As New AdjustableArrowCap(3, 2, True)

            Dim myLinePen As New Pen(Color.DarkBlue, 5)
            myLinePen.CustomEndCap = arrowCap
            ' The dark blue line runs from X+2 to X+15 at 8 pixels below the top; the yellow line
            ' starts one pixel later and ends two pixels earlier, leaving blue visible at both
            ' ends.
            g.DrawLine(myLinePen, bounds.X + 2, bounds.Y + 8, bounds.X + 15, bounds.Y + 8)

            Dim myLinePen2 As New Pen(Color.Yellow, 3)
            myLinePen2.CustomEndCap = arrowCap
            g.DrawLine(myLinePen2, bounds.X + 3, bounds.Y + 8, bounds.X + 13, bounds.Y + 8)

        End Sub
    End Class
    ' Display priority of the breakpoint glyph; the debug arrow (priority 10) draws over it.
    Enum BreakPointIndicators
        BreakPoint = 5
    End Enum
    ''' <summary>
    ''' Margin glyph for a breakpoint line: a filled circle inside the glyph bounds.
    ''' </summary>
    Class GPLBreakPointIndicator
        Inherits LineIndicator
        Public Sub New(ByVal name As String, ByVal priority As Integer)
            MyBase.New(name, priority)
        End Sub

        Protected Overrides Sub DrawGlyph(ByVal g As System.Drawing.Graphics, ByVal bounds As System.Drawing.Rectangle)
            ' Inset by 2 pixels on each edge: for 16x16 bounds at (0,0) the circle is filled in
            ' the rectangle (2,2,12,12).
            Dim x As Integer = bounds.X + 2
            Dim y As Integer = bounds.Y + 2
            Dim width As Integer = bounds.Width - 4
            Dim height As Integer = bounds.Height - 4


            Dim myLinePen2 As New Pen(Color.DarkBlue, 1)
            Dim rect As New Rectangle(x, y, width, height)
            Dim brushBlue As New SolidBrush(Color.DarkBlue)
            Dim brushDarkBlue As New SolidBrush(Color.Blue)

            g.FillEllipse(brushDarkBlue, rect)

        End Sub

    End Class


#Region "Property Variables"
    '
    '   These variables control the form - Gui interface.
    '   They take care of what and when to display for the user.

#End Region
#Region "Docking Window Environment Manager Events"

    ''' <summary>
    ''' Runs as a document window closes. For editor and target files it clears the status panel and
    ''' drops the window's item from GPLTrackList. For web and help windows it disposes the embedded
    ''' browser control first.
    ''' </summary>
    Private Sub DWM_DocumentWindowClosing(ByVal sender As Object, ByVal e As ActiproSoftware.DockableWindow.DWDocumentWindowEventArgs) Handles DWM.DocumentWindowClosing
        Dim window, tagname As String
        Dim node As Globals.GPLTrackItem
        Dim gItem As Globals.GPLTrackItem
        '
        'When Closing a Internt browserwindow, it wants to save the browser document. Webbrowser doesn't allow to SaveAS
        'so, we do the next bit becasue when it closes it does displays a modal msgbox.
        '
        '
        window = e.DocumentWindow.Key.Substring(0, 1)
        ' The first character of the closing window's key tells which kind of window it is,
        ' so new document kinds need a distinct key prefix to be handled here.
        Select Case window
            ' Removes the first track item whose TagName equals the window key. Exit For right
            ' after Remove keeps the loop from continuing over the list it just changed. A key
            ' with no match leaves the list as it was.
            Case Globals.EPrefix
                fileInfoPanel.Text = ""
                fileInfoPanel.Icon = Nothing
                'Remove GPL FILE FROM lIST
                tagname = CType(e.DocumentWindow, ActiproSoftware.DockableWindow.DWWindowBase).Key
                For Each gItem In Globals.GPLTrackList
                    If gItem.TagName = tagname Then
                        Globals.GPLTrackList.Remove(gItem)
                        Exit For
                    End If
                Next
            ' Target files get the same cleanup as editor files, matched on the full window key.
            Case "t"
                fileInfoPanel.Text = ""
                fileInfoPanel.Icon = Nothing
                'Remove Target FILE FROM lIST
                tagname = CType(e.DocumentWindow, ActiproSoftware.DockableWindow.DWWindowBase).Key
                For Each gItem In Globals.GPLTrackList
                    If gItem.TagName = tagname Then
                        Globals.GPLTrackList.Remove(gItem)
                        Exit For
                    End If
                Next
            ' The browser is found by comparing each child control's ToString, in lower case, with
            ' the ActiveX browser type name. Only the first match is disposed, and DoEvents pumps
            ' pending messages before the close goes on.
            Case "w", "h"
                'Again surpress messagebox try Incube name
                Try
                    For Each Control As Control In CType(e.DocumentWindow, ActiproSoftware.DockableWindow.DWWindowBase).Child.Controls
                        If Control.ToString().ToLower() = "axshdocvw.axwebbrowser" Then

                            Control.Dispose()
                            Application.DoEvents()
                            Exit For
                        End If
                    Next

                Catch ex As Exception
                    ' A failure while disposing is only shown to the user. Nothing is rethrown and
                    ' the close is not stopped.
                    MessageBox.Show("An error occured while trying to close the Web Interface. " + ex.Message, "Error Closing Web Interface", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
        End Select
    End Sub

    '***************************************
    '   DWM_DocumentContainerCloseButtonClicked
    '       Asks to save files before closing
    Private Sub DWM_DocumentContainerCloseButtonClicked(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DWM.DocumentContainerCloseButtonClicked
        ' Reads the active document's key rather than using the sender, so the save prompt
        ' concerns whichever document is active when the container's close button is clicked. This
        ' handler never cancels e.
        Dim window As String
        window = Me.DWM.ActiveDocument.Key.Substring(0, 1)
        '
        '   Work out what we are saving
        '
        Select Case window
            ' The modified check uses GPLTrackCurrent, not the item matching the window key, so it
            ' relies on GPLTrackCurrent following the active document.
            Case Globals.EPrefix, "t"
                If Globals.GPLTrackCurrent.IsModified Then
                    '
                    ' Need to save file
                    '
                    ExecuteAppAction(AppAction.FileSavePrompt)
                End If
            ' Web windows and every other kind close without a save prompt.
            Case "w"
            Case Else
        End Select
        '
    End Sub
    ''' <summary>
    ''' Deactivation and activation (DWM_ToolWindowActivated below) both pass the tool window key to
    ''' PlActivateControl and differ only in the flag.
    ''' </summary>
    Private Sub DWM_ToolWindowDeactivated(ByVal sender As Object, ByVal e As ActiproSoftware.DockableWindow.DWToolWindowEventArgs) Handles DWM.ToolWindowDeactivated
        PlActivateControl(e.ToolWindow.Key, False)
    End Sub

    ''' <summary>
    ''' Supplies the hosted control for a tool window by key. Each known key maps to one panel
    ''' field, so adding a tool window needs a key here as well as a twType member. An unknown key
    ''' gets a label that shows that key.
    ''' </summary>
    Private Sub DWM_GetToolWindowChild(ByVal sender As Object, ByVal e As ActiproSoftware.DockableWindow.DWGetChildEventArgs) Handles DWM.GetToolWindowChild
        '
        '
        Dim placeHolder As Label
        '
        '   When Toolwindow is activated or loaded up it asks pEdit for suitable placeholders
        '
        Select Case e.Key

            Case "ControlResource"
                e.Control = plFileManager
            Case "ControlProject"
                e.Control = plProject
            Case "ControlOutput"
                e.Control = plOutput
            Case "ControlThreads"
                e.Control = plThreads
            Case "ControlConsole"
                e.Control = plConsole
            Case "ControlPendant"
                e.Control = plPendant
            Case "ControlObjectBrowser"
                e.Control = plObjectBrowser
            Case "ControlStack"
                e.Control = plStack
            Case "ControlRobot"
                e.Control = plRobotControl
            Case Else
                placeHolder = New Label
                placeHolder.BackColor = SystemColors.Window
                placeHolder.ForeColor = SystemColors.WindowText
                placeHolder.Text = "No child control found for selected toolwindow '" & e.Key & "'."
                e.Control = placeHolder
        End Select
    End Sub

    ''' <summary>
    ''' All nine calls pass False and share one Try. If one fails, the ones after it are skipped,
    ''' and the error goes only to the console.
    ''' </summary>
    Private Sub DWM_LayoutLoaded(ByVal sender As Object, ByVal e As System.EventArgs) Handles DWM.LayoutLoaded
        '
        '   This happens after LayoutLoaded
        '
        '   We need to do this after toolwindows have been docked - else it screws up the layout....
        Try

            twInitialize(twType.FTP, False)
            twInitialize(twType.Output, False)
            twInitialize(twType.ProjectManager, False)
            twInitialize(twType.Threads, False)
            twInitialize(twType.Console, False)
            twInitialize(twType.Pendant, False)
            twInitialize(twType.ObjectBrowser, False)
            twInitialize(twType.Stack, False)
            twInitialize(twType.Robot, False)
        Catch ex As Exception
            Console.WriteLine("Layout Loading Error " & ex.Message)
        End Try
    End Sub

    Private Sub DWM_ToolWindowActivated(ByVal sender As Object, ByVal e As ActiproSoftware.DockableWindow.DWToolWindowEventArgs) Handles DWM.ToolWindowActivated
        PlActivateControl(e.ToolWindow.Key, True)
    End Sub


#End Region
#Region "Menu Functions and Events"

    ''' <summary>
    ''' Both a size change and any mouse release on the toolbar rerun InitToolbar(False).
    ''' </summary>
    Private Sub toolBar_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolBar.SizeChanged
        InitToolbar(False)
    End Sub

    Private Sub toolBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles toolBar.MouseUp
        InitToolbar(False)
    End Sub

    ''' <summary>
    ''' Compile-only goes through the application actions, while the two Stop All items below go
    ''' through ExecuteDebugAction with debugStop.
    ''' </summary>
    Private Sub cmDebugCompileOnlyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmDebugCompileOnlyMenuItem.Click

        ExecuteAppAction(AppAction.debugCompile)

    End Sub

    Private Sub cmDebugStopAllMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmDebugStopAllMenuItem.Click

        ExecuteDebugAction(debugAction.debugStop)


    End Sub

    Private Sub debugStopAllMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles debugStopAllMenuItem.Click

        ExecuteDebugAction(debugAction.debugStop)

    End Sub
    ''' <summary>
    ''' Passes the text the GPL editor wants evaluated to GPLOpenEvalEvent unchanged.
    ''' </summary>
    Private Sub extEditor_GPLEditorEvaluator(ByVal Selection As String) Handles extEditor.GPLEditorEvaluator


        GPLOpenEvalEvent(Selection)


    End Sub
    Private Sub FileImportProjectMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileImportProjectMenuItem.Click

        ExecuteAppAction(AppAction.FileImportProject)

    End Sub

    Private Sub FileExportProjectMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileExportProjectMenuItem.Click

        ExecuteAppAction(AppAction.FileExportProject)

    End Sub

    ''' <summary>
    ''' Restores the default window size before loading the default layout. The layout path is the
    ''' application path, layout folder and default layout name joined with no separators added.
    ''' </summary>
    Private Sub toolLoadDefaultLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles toolLoadDefaultLayout.Click

        Me.Width = Globals.WinDefWidth
        Me.Height = Globals.WinDefHeight

        LoadLayout(Globals.GPLAppPath + Globals.GPLlayoutFolder + Globals.GPLlayoutDefault)

    End Sub

    ''' <summary>
    ''' After the modal registration dialog closes, the activation state is checked again so the
    ''' menus match any new activation.
    ''' </summary>
    Private Sub helpProductActivationMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles helpProductActivationMenuItem.Click
        Dim dlgReg As New dlgRegister
        dlgReg.ShowDialog()
        SetActivationState()
    End Sub

    ''' <summary>
    ''' The Select reads Globals.GDE_Activated after it has been passed to GDS_RemainingTime. A
    ''' value of 0 disables every top-level menu and the toolbar and hides every tool window, then
    ''' turns back on only the Help menu and its activation item. For -1 or any other value this
    ''' method changes nothing and re-enables nothing.
    ''' </summary>
    Private Sub SetActivationState()
        Dim actKey As New License.vb.Key
        actKey.GDS_RemainingTime(Globals.GDE_Activated, False)
        Dim mItem As System.Windows.Forms.MenuItem
        Dim tWin As ActiproSoftware.DockableWindow.DWToolWindow
        Select Case Globals.GDE_Activated
            Case 0
                For Each mItem In mainMenu.MenuItems
                    mItem.Enabled = False
                Next
                toolBar.Enabled = False
                For Each tWin In DWM.ToolWindows
                    tWin.Hide()
                Next
                helpMenuItem.Enabled = True
                helpProductActivationMenuItem.Enabled = True
            Case -1
        End Select
    End Sub

#End Region
#Region "Communication"
    ''' <summary>
    ''' Received messages are logged with a "&lt;-, " prefix and sent ones below with "-&gt;, ", so
    ''' the direction can be told apart in the log. On a write failure the user is told and
    ''' LogComEnabled is cleared. This handler does not check that flag itself.
    ''' </summary>
    Private Sub gComm_GplLogRecieveMessage(ByVal Message As String) Handles gComm.GplLogRecieveMessage

        Try
            LogMessageToFile(Globals.LogFileName, "<-, " & Message)
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & "Logging Disabled", "Error logging data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            '
            '   There is a problem with the log file
            '   Turn off logging.
            '    
            Globals.LogComEnabled = False
        End Try

    End Sub

    Private Sub gComm_GplLogSendMessage(ByVal Message As String) Handles gComm.GplLogSendMessage


        Try
            LogMessageToFile(Globals.LogFileName, "->, " & Message)
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & "Logging Disabled", "Error logging data", MessageBoxButtons.OK, MessageBoxIcon.Error)
            '
            '   There is a problem with the log file
            '   Turn off logging.
            '    
            Globals.LogComEnabled = False
        End Try

    End Sub


    ''' <summary>
    ''' The message box is modal and owned by the form, so the disconnect action runs only after the
    ''' user dismisses it.
    ''' </summary>
    Private Sub gComm_GplCommError() Handles gComm.GplCommError
        Dim tmpMess As String = ""
        tmpMess += "There has been a critical communication error while connected to the controller." & vbCrLf
        tmpMess += "This failure will forced an automatic disconnect which could result in loss of" & vbCrLf
        tmpMess += "unsaved data."
        MessageBox.Show(Me, tmpMess, "Critical Communiaction Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        ExecuteAppAction(AppAction.FileDisconnect)
    End Sub


#End Region
#Region "Web Interface Functions"

    ''' <summary>
    ''' Opens the controller's web login page as a browser document.
    ''' </summary>
    Private Sub WebLoginMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebLoginMenuItem.Click
        CreateWebBrowserDocument("index.asp")
    End Sub

    ''' <summary>
    ''' The version string is parsed as a number and scaled by ten. "1.2" gives 12 and picks the
    ''' older page path, and "1.3" gives 13 and picks the newer one. CInt rounds half to even, so
    ''' "1.25" gives 12.5, which becomes 12. An empty version shows an error instead.
    ''' </summary>
    Private Sub WebOperatorMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebOperatorMenuItem.Click
        '
        '   Now use version control as new Router web interface has changed
        If Globals.GPLControllerVersion.Length > 0 Then
            Dim Versionint As Integer = CInt(CSng(Globals.GPLControllerVersion) * 10)
            Select Case Versionint
                Case Is <= 12
                    CreateWebBrowserDocument("Sys/cps/master/masterfs.html")
                Case Else
                    CreateWebBrowserDocument("ROMDISK/web/Opr/master/masterfs.html")       ' hard coded
            End Select
        Else
            MessageBox.Show("Could not determine version of controller", "Version Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same version-times-ten threshold of 12 to choose between the two setup page paths.
    ''' </summary>
    Private Sub WebDioMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '
        '   Now use version control as new Router web interface has changed
        If Globals.GPLControllerVersion.Length > 0 Then
            Dim Versionint As Integer = CInt(CSng(Globals.GPLControllerVersion) * 10)
            Select Case Versionint
                Case Is <= 12
                    CreateWebBrowserDocument("Sys/setup/st_setup.asp")
                Case Else
                    CreateWebBrowserDocument("ROMDISK/web/Sys/syssetup/setup/st_setup.asp")   ' hard coded
            End Select
        Else
            MessageBox.Show("Could not determine version of controller", "Version Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    ''' <summary>
    ''' Jog page chosen by the same version threshold, where 12 or below takes the older path.
    ''' </summary>
    Private Sub WebPendantMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebPendantMenuItem.Click
        '
        '   Now use version control as new Router web interface has changed
        If Globals.GPLControllerVersion.Length > 0 Then
            Dim Versionint As Integer = CInt(CSng(Globals.GPLControllerVersion) * 10)
            Select Case Versionint
                Case Is <= 12
                    CreateWebBrowserDocument("Sys/cps/jog/jogfs.html")
                Case Else
                    CreateWebBrowserDocument("ROMDISK/web/Opr/jog/jogfs.html")      ' hard coded
            End Select
        Else
            MessageBox.Show("Could not determine version of controller", "Version Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub


    ''' <summary>
    ''' Opens the same setup pages, with the same threshold, as WebDioMenuItem_Click.
    ''' </summary>
    Private Sub WebStartupMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebStartupMenuItem.Click
        '
        '   Now use version control as new Router web interface has changed
        If Globals.GPLControllerVersion.Length > 0 Then
            Dim Versionint As Integer = CInt(CSng(Globals.GPLControllerVersion) * 10)
            Select Case Versionint
                Case Is <= 12
                    CreateWebBrowserDocument("Sys/setup/st_setup.asp")
                Case Else
                    CreateWebBrowserDocument("ROMDISK/web/Sys/syssetup/setup/st_setup.asp")   ' hard coded
            End Select
        Else
            MessageBox.Show("Could not determine version of controller", "Version Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub


#End Region
#Region "Flashing Button"
    ''' <summary>
    ''' Each tick swaps IEDoc's image between index 15 and 4 while Ecounter is below 14. With
    ''' Ecounter at 0 that gives 14 swaps, and the fifteenth tick leaves index 4 and stops the
    ''' timer. The counter and toggle live in Globals, so Ecounter must be back below 14 for a later
    ''' blink to show. While IEDoc is Nothing the ticks do nothing, and any exception stops the
    ''' timer.
    ''' </summary>
    Private Sub TimerBlinkIE_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerBlinkIE.Tick
        Try
            If Not Globals.IEDoc Is Nothing Then
                If Globals.Ecounter < 14 Then
                    If Globals.EToggle Then
                        Globals.IEDoc.ImageIndex = 15
                    Else
                        Globals.IEDoc.ImageIndex = 4
                    End If
                    Globals.EToggle = Not Globals.EToggle
                    Globals.Ecounter += 1
                Else
                    Globals.IEDoc.ImageIndex = 4
                    TimerBlinkIE.Enabled = False
                End If
            End If

        Catch
            TimerBlinkIE.Enabled = False
        End Try
    End Sub
#End Region

    '
    '----------- Mouse EVents
    Private Sub fileMenuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles fileMenuItem.Popup

        ' Connect and Disconnect are enabled as opposites from GPLCOMM.IsActive at the moment the
        ' File menu opens, so only one of them can be chosen.
        If Globals.GPLCOMM.IsActive Then
            fileConnectMenuItem.Enabled = False
            fileDisconnectMenuItem.Enabled = True
        Else
            fileConnectMenuItem.Enabled = True
            fileDisconnectMenuItem.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Select-all runs through ExecuteAppAction like the other edit commands.
    ''' </summary>
    Private Sub EditorSelectAllMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ExecuteAppAction(AppAction.EditSelectAll)

    End Sub


    '****************************************************************
    '   extEditor_GPLEditorGotoDef
    '       Event from GPL Editor - Wants pEdit to find file and where *StrmPos)
    '       is
    Private Sub extEditor_GPLEditorGotoDef(ByVal FullName As String, ByVal StrmPos As Integer) Handles extEditor.GPLEditorGotoDef
        ' editor_GetDefinition fills the file name, type, snapshot path, resource and position for
        ' the name at StrmPos. An empty FileSnp means the definition lies in the open project: a
        ' positive FilePos selects from that offset, a negative one shows the name in the object
        ' browser, and zero does nothing. Otherwise the file is fetched and opened, then either
        ' the object editor is pointed at the name (.gpo) or the caret moves to FilePos.
        Dim MotionType As GplMotionObjectEdit.ObjectType
        Dim f As String = ""
        Dim FileType As String = ""
        Dim FileName As String = ""
        Dim FileData As String = ""
        Dim FilePos As Integer
        Dim resource As Globals.Resource
        Dim Sections() As String
        Dim FileSnp As String = ""

        ' The lookup runs before the FullName length test, so it is called even for an empty name.
        editor_GetDefinition(FullName, StrmPos, FileName, FileType, FileSnp, resource, FilePos)
        If FullName.Length > 0 Then

            If FileSnp.Length = 0 Then
                '
                '------ This part of the SearchRequest is the Project
                If FilePos > 0 Then
                    editor.SelectedView.Selection.StartOffset = FilePos
                ElseIf FilePos < 0 Then
                    If Not twObjectBrowser.Active = True Then
                        twObjectBrowser.Activate()
                    End If
                    ' For "A.B" the browser gets "A" and "B". A name with no dot passes an empty
                    ' second part, and any parts after the second are dropped.
                    Sections = FullName.Split(".")
                    Dim O1 As String = ""
                    Dim O2 As String = ""
                    O1 = Sections(0)
                    If Sections.Length > 1 Then O2 = Sections(1)
                    plObjectBrowser.GPLShowObject(O1, O2)
                End If

            Else

                ' The file text comes from the project panel for the resource and path, and it is
                ' opened through plFileEditEvent before any positioning.
                FileData = plProject.GPLGetFile(resource, FileSnp)
                '
                '   This extracts a filetype from the filename
                '
                Dim tmpFileName As String = GetFileNameFromPath(FileSnp)
                ' Only the text between the first and second dots counts as the type. "main.gpo"
                ' gives "gpo", "a.b.gpo" gives "b", and a name without a dot gives an empty type
                ' that falls to the caret branch.
                Dim Part() As String = tmpFileName.Split(".")
                If Part.Length > 1 Then
                    FileType = Part(1)
                Else
                    FileType = ""

                End If
                '
                '   Open the file
                '
                plFileEditEvent(FileSnp, FileData, resource, False, Nothing)


                '
                '
                '***   NOte that the SearchSource SHOULD BE the SearchFile
                '
                '*****
                '
                '   SearchRequest is a collection of strings in the form  
                '       PoseName.LocationName
                '       SubroutineName
                '           With input or and output signatures
                '

                ' if we click on a gpo motion, we automaticly set the ObjectEditor to the correct view
                ' FullName is the name we selected
                Select Case FileType.ToLower
                    Case Is = "gpo"

                        ' The text before the first dot of FileName, or its first two parts after
                        ' the GPL namespace, picks the object editor view, and a prefix that
                        ' matches no case leaves MotionType at its default value.
                        Dim part2() As String = FileName.Split(".")
                        ' "GPL.Location.X" becomes "GPL.Location" and picks the location root,
                        ' while "Location.X" matches the same case directly.
                        If part2.Length > 1 AndAlso part2(0).ToLower = "gpl" Then part2(0) &= "." & part2(1)
                        Select Case part2(0).ToLower
                            Case "gpl.location", "location"
                                MotionType = GplMotionObjectEdit.ObjectType.MotionLocationRoot
                            Case "gpl.profile", "profile"
                                MotionType = GplMotionObjectEdit.ObjectType.MotionProfileRoot
                            Case "gpl.frame", "frame"
                                MotionType = GplMotionObjectEdit.ObjectType.MotionFrameRoot
                        End Select

                        ' The object editor indexes to FullName, the selected name, not to the
                        ' file name.
                        objectEditor.GplIndexTo(MotionType, FullName)

                    Case Else

                        'position te cursor te motion (for .gpo there are no motions in file)
                        editor.Caret.Offset = FilePos

                End Select


            End If
        End If
    End Sub


    '
    '   DEBUGGING
    '       These enumerations represent numbers associated with 
    '       application functianality.  This makes debugging easier
    '
    '       Language is the language being developed
    '



    Private Sub pEdit_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' While WinIgnoreSize is set, resizes are not recorded, so a caller can keep programmatic
        ' size changes out of WinLastWidth and WinLastHeight.
        If Globals.WinIgnoreSize Then Exit Sub

        Globals.WinLastWidth = Me.Width
        Globals.WinLastHeight = Me.Height

    End Sub
    Private Sub editor_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles editor.Enter
    End Sub

    Private Sub debugClearModule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles debugClearModule.Click
        ExecuteAppAction(AppAction.debugClearModule)
    End Sub
End Class
