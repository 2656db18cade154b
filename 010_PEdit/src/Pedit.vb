Imports ActiproSoftware.DockableWindow
Imports ActiproSoftware.SyntaxEditor

Partial Public Class pEdit
    Inherits System.Windows.Forms.Form

#Region " Controls "

    ''' <summary>
    ''' Every control below is Friend WithEvents, so any code in the assembly can reach it and
    ''' handlers bind through Handles clauses. Assigning a new instance to one of these fields
    ''' detaches those handlers from the old object and attaches them to the new one.
    ''' </summary>
    Friend WithEvents TimerAutoRefresh As System.Windows.Forms.Timer
    ''' <summary>
    ''' A ToolBarButton raises no Click event of its own. Presses arrive through the owning
    ''' ToolBar's ButtonClick event, where the button is matched by reference against e.Button.
    ''' Replacing a button object therefore changes which branch matches it.
    ''' </summary>
    Friend WithEvents tbAutoRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents ilGplComm As System.Windows.Forms.ImageList
    Friend WithEvents tbStepOut As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' A MenuItem raises its own Click event, so, unlike the toolbar buttons, a Handles clause can
    ''' name this field directly. A command offered both here and on a toolbar needs both paths
    ''' wired.
    ''' </summary>
    Friend WithEvents debugStepOutMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' MenuItem.Checked only draws a check mark and is tied to no other state, so a toggle shown
    ''' here stays correct only if code sets it each time that state changes.
    ''' </summary>
    Friend WithEvents toolStackMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' All four timers are System.Windows.Forms.Timer, so Tick runs on the UI thread and may touch
    ''' controls directly. Ticks are posted as window messages, so a slow handler or a busy UI
    ''' thread delays them rather than queuing a burst.
    ''' </summary>
    Friend WithEvents TimerHeartBeat As System.Windows.Forms.Timer
    ''' <summary>
    ''' Setting Enabled to False on a MenuItem greys it out and stops its Click from being raised.
    ''' Disabling a parent item also blocks its whole submenu.
    ''' </summary>
    Friend WithEvents toolRobotControlMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A MenuItem whose Text is a single hyphen is drawn as a separator line and is never clicked,
    ''' so numbered items like this one act as separators or commands depending only on their Text.
    ''' </summary>
    Friend WithEvents MenuItem12 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem13 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' StatusBarPanel text is shown only while the owning StatusBar has ShowPanels set to True;
    ''' otherwise the bar displays its own Text instead.
    ''' </summary>
    Friend WithEvents heartbeat As System.Windows.Forms.StatusBarPanel
    ''' <summary>
    ''' Items inside a ContextMenu raise Click exactly as main-menu items do, so an item keeps its
    ''' Handles bindings wherever it is shown.
    ''' </summary>
    Friend WithEvents cmDebugCompileOnlyMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A Label never takes focus. When UseMnemonic is True, its access key moves focus to the next
    ''' control in tab order instead.
    ''' </summary>
    Friend WithEvents lblProject As System.Windows.Forms.Label
    Friend WithEvents cmDebugStopAllMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem14 As System.Windows.Forms.MenuItem
    Friend WithEvents lblThread As System.Windows.Forms.Label
    Friend WithEvents MenuItem15 As System.Windows.Forms.MenuItem
    Friend WithEvents debugStopAllMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' SelectedIndexChanged fires when code changes the selection as well as when the user picks an
    ''' entry. SelectedIndex is -1 while nothing is chosen or the list is empty, so handlers must
    ''' tolerate both cases.
    ''' </summary>
    Friend WithEvents cbThreads As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A ToolBarButton whose Style is Separator only draws a gap and never arrives as e.Button in
    ''' ButtonClick.
    ''' </summary>
    Friend WithEvents tbDebugSeperate As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmDebugStartMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents fileOpenMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents fileMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents cmDebugStartBreakMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents fileSaveMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents debugToggleBreakMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ContextMenu appears either on a right-click over a control whose ContextMenu property
    ''' points to it, or through an explicit Show(control, point) call. Its Popup event fires before
    ''' each display, which is the point where item states can be refreshed.
    ''' </summary>
    Friend WithEvents cmDebug As System.Windows.Forms.ContextMenu
    Friend WithEvents fileSeparatorMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents debugStepOverMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents debugClearBreakMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents FileImportExportMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents debugStepIntoMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' MenuItems nested under another MenuItem live in that parent's MenuItems collection. Their
    ''' Index is zero-based within that parent, not across the whole menu.
    ''' </summary>
    Friend WithEvents FileImportProjectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents FileExportProjectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents toolLayoutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents toolLoadDefaultLayout As System.Windows.Forms.MenuItem
    Friend WithEvents debugStartMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem17 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A dialog instance kept as a field remembers its last selection, so the next ShowDialog
    ''' starts from the previously chosen folder unless SelectedPath is reset.
    ''' </summary>
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents robPanic As System.Windows.Forms.ToolBarButton
    Friend WithEvents debugStartBreakMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents helpProductActivationMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents debugMenu As System.Windows.Forms.MenuItem
    Friend WithEvents WebLoginMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents debugStart As System.Windows.Forms.ToolBarButton
    Friend WithEvents WebOperatorMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents WebPendantMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents viewObjectbrowser As System.Windows.Forms.MenuItem
    Friend WithEvents WebStartupMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Interval is in milliseconds and must be at least 1, so a value of 0 or below throws
    ''' ArgumentOutOfRangeException. Tick fires only while Enabled is True, which Start and Stop set
    ''' and clear.
    ''' </summary>
    Friend WithEvents TimerBlinkIE As System.Windows.Forms.Timer
    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents debugClearModule As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A StatusBarPanel whose AutoSize is Spring shares the bar's leftover width with the other
    ''' Spring panels, Contents sizes the panel to its text, and None keeps Width fixed.
    ''' </summary>
    Friend WithEvents fileCache As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MenuItem10 As System.Windows.Forms.MenuItem
    Friend WithEvents viewMenu As System.Windows.Forms.MenuItem
    Friend WithEvents toolPendantMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents toolConsoleMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' As with cbThreads, changing Items or SelectedIndex from code raises the same events as a
    ''' user choice, so a refill can trigger handlers mid-update.
    ''' </summary>
    Friend WithEvents cbLoadedProject As System.Windows.Forms.ComboBox
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents toolThreadMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents debugClearAll As System.Windows.Forms.MenuItem
    Friend WithEvents fileSaveAsHtmlMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents fileSaveAsRtfMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents debugToggle As System.Windows.Forms.MenuItem
    Friend WithEvents filePrintMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' One ContextMenu object can be assigned to several controls at once, and its SourceControl
    ''' property reports which control opened it.
    ''' </summary>
    Friend WithEvents cmBreakPoints As System.Windows.Forms.ContextMenu
    Friend WithEvents debugBreakPoint As System.Windows.Forms.ToolBarButton
    Friend WithEvents filePageSetupMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents filePrintPreviewMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents fileExitMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbGoto As System.Windows.Forms.ToolBarButton
    Friend WithEvents editMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbStepOver As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' A MainMenu is displayed only after it is assigned to the form's Menu property, and a form
    ''' shows at most one MainMenu at a time.
    ''' </summary>
    Friend WithEvents mainMenu As System.Windows.Forms.MainMenu
    Friend WithEvents editUndoMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbStepInto As System.Windows.Forms.ToolBarButton
    Friend WithEvents editRedoMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents editSeparatorMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbPause As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbStop As System.Windows.Forms.ToolBarButton
    Friend WithEvents editCutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents tbStart As System.Windows.Forms.ToolBarButton
    Friend WithEvents ilDebug As System.Windows.Forms.ImageList
    Friend WithEvents editCopyMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' tbDebug and toolBar are separate ToolBars, each with its own ButtonClick. A handler can
    ''' match e.Button only against buttons in the Buttons collection of the toolbar that raised the
    ''' event.
    ''' </summary>
    Friend WithEvents tbDebug As System.Windows.Forms.ToolBar
    Friend WithEvents editPasteMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents toolOutputMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem7 As System.Windows.Forms.MenuItem
    Friend WithEvents editDeleteMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents PreferecnesMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editSeparator2MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editIndentMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editOutdentMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editCommentSelectionMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editUncommentSelectionMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents toolProjectMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' HelpProvider is an extender. Help text, keywords or topics set per control through
    ''' SetHelpString, SetHelpKeyword and SetShowHelp are shown when F1 is pressed while that
    ''' control has focus.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents editMakeUppercaseMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editMakeLowercaseMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents helpContentsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editDeleteHorizontalWhitespaceMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents fileSetIpMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editSeparator3MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editMarkLineModificationsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editSeparator4MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents toolConfigMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents fileDisconnectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents fileConnectMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editBookmarksMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents toolsFileManagerMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editToggleBookmarkMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' StatusBarPanel.Text is not bound to any data, so a panel keeps showing its last value until
    ''' code writes a new one.
    ''' </summary>
    Friend WithEvents fileModified As System.Windows.Forms.StatusBarPanel
    Friend WithEvents fileInfoPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents languagePanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents EditLineNumberMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents languageGPLMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents menuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents editNextBookmarkMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents IlControls As System.Windows.Forms.ImageList
    Friend WithEvents editPreviousBookmarkMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editClearBookmarksMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents searchMenu As System.Windows.Forms.MenuItem
    Friend WithEvents searchFindMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents searchBar1MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents searchIncrementalSearchMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents searchReverseIncrementalSearchMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents searchBar2MenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Stopping a Windows Forms timer inside its own Tick handler prevents further ticks, which
    ''' turns a repeating timer into a one-shot delay.
    ''' </summary>
    Friend WithEvents TimerSplash As System.Windows.Forms.Timer
    Friend WithEvents searchGoToLineMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editClearBookmarksButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents outliningMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents outliningHideSelectionMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editNextBookmarkButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents outliningToggleOutliningExpansionMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents outliningToggleAllOutliningMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents outliningStopOutliningMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents outliningStopHidingCurrentMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents outliningStartAutomaticOutliningMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editPreviousBookmarkButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents languageMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editToggleBookmarkButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents languageReparseDocumentMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents separator6 As System.Windows.Forms.ToolBarButton
    Friend WithEvents editUncommentSelectionButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents languageCustomMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents editCommentSelectionButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents toolsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents separator5 As System.Windows.Forms.ToolBarButton
    Friend WithEvents editIndentButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents editOutdentButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents windowMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents separator4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents windowSplitHorizontallyMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents windowSplitVerticallyMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents windowSplitFourWayMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents windowNoSplitsMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents helpMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents helpAboutMenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Panels appear in the order of the Panels collection, not the order in which these fields are
    ''' declared.
    ''' </summary>
    Friend WithEvents statusBar As System.Windows.Forms.StatusBar
    Friend WithEvents editRedoButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents positionPanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents editUndoButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents messagePanel As System.Windows.Forms.StatusBarPanel
    Friend WithEvents separator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents editDeleteButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents editPasteButton As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' A toolbar button whose Enabled is False is drawn greyed and is not reported through
    ''' ButtonClick.
    ''' </summary>
    Friend WithEvents editCopyButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents editCutButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents separator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents filePrintPreviewButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents filePrintButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents separator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents fileSaveButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents fileOpenButton As System.Windows.Forms.ToolBarButton
    Friend WithEvents fileNewButton As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' DWManager comes from the imported ActiproSoftware.DockableWindow namespace, the same
    ''' namespace that supplies DWToolWindow, the type of every tw field below.
    ''' </summary>
    Friend WithEvents DWM As ActiproSoftware.DockableWindow.DWManager
    ''' <summary>
    ''' Declaration order has no effect on layout. Docking and overlap follow the order of the
    ''' form's Controls collection.
    ''' </summary>
    Friend WithEvents toolBar As System.Windows.Forms.ToolBar
    Friend WithEvents imageList As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Both file dialogs are reused across calls, so FileName and the current filter persist
    ''' between openings unless they are cleared first.
    ''' </summary>
    Friend WithEvents saveFileDialog As System.Windows.Forms.SaveFileDialog
    ''' <summary>
    ''' ShowDialog returns DialogResult.Cancel when the user backs out, and FileName then keeps its
    ''' earlier value, so callers must test the result before reading FileName.
    ''' </summary>
    Friend WithEvents openFileDialog As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' The undo and redo drop-down menus each have exactly five item fields. Showing more than five
    ''' entries would need MenuItems created at run time.
    ''' </summary>
    Friend WithEvents redoName5MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents redoName4MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents redoName3MenuItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Undo and redo entries sit in two separate ContextMenu objects, so their items never share a
    ''' parent or an index range.
    ''' </summary>
    Friend WithEvents undoNames As System.Windows.Forms.ContextMenu
    Friend WithEvents redoName2MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents redoName1MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents redoNames As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Field names count from 1, while each item's Index within its parent menu is zero-based.
    ''' </summary>
    Friend WithEvents undoName1MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents undoName2MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents undoName5MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents undoName3MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents undoName4MenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents fileNewMenuItem As System.Windows.Forms.MenuItem

    ''' <summary>
    ''' An IContainer disposes every component that was added to it when the container itself is
    ''' disposed. Objects never added to it are not covered by that disposal.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#End Region

#Region " Members "

	''' <summary>
	''' A class-level Dim is Private, so these members are reachable only from pEdit's own code,
	''' unlike the Friend controls above. Each pl panel has a matching tw tool window field, except
	''' plDebugEval, which has none.
	''' </summary>
	Dim plFileManager									As Pftp.fileManager
	''' <summary>
	''' These Dim fields start as Nothing and stay so until assigned, so any member access on a
	''' panel before it exists throws NullReferenceException.
	''' </summary>
	Dim plProject										As Pproject.PreciseProject
    ''' <summary>
    ''' Because these fields lack WithEvents, no Handles clause can bind their events and
    ''' subscription needs AddHandler. A handler added that way stays attached to the old object
    ''' after the field is reassigned unless RemoveHandler is called first.
    ''' </summary>
    Dim plOutput										As GplOutput
    Dim plThreads                                       As GplThreading
    Dim plConsole                                       As GplConsole
	Dim plPendant										As GplWebPendant
    Dim plObjectBrowser                                 As GPL.ObjectBrowser
    Dim plRobotControl                                  As GplRobot
	Dim plStack											As GplStack
	''' <summary>
	''' plDebugEval is typed as dlgEvaluate. It is the one panel field with no DWToolWindow partner
	''' among the tw fields.
	''' </summary>
	Dim plDebugEval										As dlgEvaluate
	''' <summary>
	''' Like the pl fields, each DWToolWindow field is Nothing until assigned and is not WithEvents,
	''' so its events also need AddHandler.
	''' </summary>
	Dim twFileManager     As DWToolWindow
	Dim twProject         As DWToolWindow
	Dim twOutput          As DWToolWindow
    Dim twThreads         As DWToolWindow
    Dim twConsole         As DWToolWindow
    Dim twPendant         As DWToolWindow
	Dim twObjectBrowser   As DWToolWindow
    ''' <summary>
    ''' twRobot is the only tw field whose suffix differs from its pl counterpart. It sits in the
    ''' same eighth position as plRobotControl in the two lists.
    ''' </summary>
    Dim twRobot           As DWToolWindow
	Dim twStack           As DWToolWindow
#End Region

End Class
