#Region " Imports "

Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports System.Resources
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.DockableWindow
Imports System.Threading
Imports System.Web.UI

#End Region

Partial Public Class pEdit
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(pEdit))
        Me.mainMenu = New System.Windows.Forms.MainMenu()
        Me.fileMenuItem = New System.Windows.Forms.MenuItem()
        Me.fileNewMenuItem = New System.Windows.Forms.MenuItem()
        Me.fileOpenMenuItem = New System.Windows.Forms.MenuItem()
        Me.fileSaveMenuItem = New System.Windows.Forms.MenuItem()
        Me.fileSeparatorMenuItem = New System.Windows.Forms.MenuItem()
        Me.fileSetIpMenuItem = New System.Windows.Forms.MenuItem()
        Me.fileConnectMenuItem = New System.Windows.Forms.MenuItem()
        Me.fileDisconnectMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.PreferecnesMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.fileSaveAsHtmlMenuItem = New System.Windows.Forms.MenuItem()
        Me.fileSaveAsRtfMenuItem = New System.Windows.Forms.MenuItem()
        Me.FileImportExportMenuItem = New System.Windows.Forms.MenuItem()
        Me.FileImportProjectMenuItem = New System.Windows.Forms.MenuItem()
        Me.FileExportProjectMenuItem = New System.Windows.Forms.MenuItem()
        Me.menuItem2 = New System.Windows.Forms.MenuItem()
        Me.filePrintMenuItem = New System.Windows.Forms.MenuItem()
        Me.filePageSetupMenuItem = New System.Windows.Forms.MenuItem()
        Me.filePrintPreviewMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.fileExitMenuItem = New System.Windows.Forms.MenuItem()
        Me.editMenuItem = New System.Windows.Forms.MenuItem()
        Me.editUndoMenuItem = New System.Windows.Forms.MenuItem()
        Me.editRedoMenuItem = New System.Windows.Forms.MenuItem()
        Me.editSeparatorMenuItem = New System.Windows.Forms.MenuItem()
        Me.editCutMenuItem = New System.Windows.Forms.MenuItem()
        Me.editCopyMenuItem = New System.Windows.Forms.MenuItem()
        Me.editPasteMenuItem = New System.Windows.Forms.MenuItem()
        Me.editDeleteMenuItem = New System.Windows.Forms.MenuItem()
        Me.editSeparator2MenuItem = New System.Windows.Forms.MenuItem()
        Me.editIndentMenuItem = New System.Windows.Forms.MenuItem()
        Me.editOutdentMenuItem = New System.Windows.Forms.MenuItem()
        Me.editCommentSelectionMenuItem = New System.Windows.Forms.MenuItem()
        Me.editUncommentSelectionMenuItem = New System.Windows.Forms.MenuItem()
        Me.editMakeUppercaseMenuItem = New System.Windows.Forms.MenuItem()
        Me.editMakeLowercaseMenuItem = New System.Windows.Forms.MenuItem()
        Me.editDeleteHorizontalWhitespaceMenuItem = New System.Windows.Forms.MenuItem()
        Me.EditLineNumberMenuItem = New System.Windows.Forms.MenuItem()
        Me.editSeparator3MenuItem = New System.Windows.Forms.MenuItem()
        Me.editMarkLineModificationsMenuItem = New System.Windows.Forms.MenuItem()
        Me.editSeparator4MenuItem = New System.Windows.Forms.MenuItem()
        Me.editBookmarksMenuItem = New System.Windows.Forms.MenuItem()
        Me.editToggleBookmarkMenuItem = New System.Windows.Forms.MenuItem()
        Me.editNextBookmarkMenuItem = New System.Windows.Forms.MenuItem()
        Me.editPreviousBookmarkMenuItem = New System.Windows.Forms.MenuItem()
        Me.editClearBookmarksMenuItem = New System.Windows.Forms.MenuItem()
        Me.viewMenu = New System.Windows.Forms.MenuItem()
        Me.toolLayoutMenuItem = New System.Windows.Forms.MenuItem()
        Me.toolLoadDefaultLayout = New System.Windows.Forms.MenuItem()
        Me.MenuItem17 = New System.Windows.Forms.MenuItem()
        Me.toolProjectMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.toolsFileManagerMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem11 = New System.Windows.Forms.MenuItem()
        Me.toolConsoleMenuItem = New System.Windows.Forms.MenuItem()
        Me.toolOutputMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem12 = New System.Windows.Forms.MenuItem()
        Me.viewObjectbrowser = New System.Windows.Forms.MenuItem()
        Me.toolStackMenuItem = New System.Windows.Forms.MenuItem()
        Me.toolRobotControlMenuItem = New System.Windows.Forms.MenuItem()
        Me.toolThreadMenuItem = New System.Windows.Forms.MenuItem()
        Me.toolPendantMenuItem = New System.Windows.Forms.MenuItem()
        Me.debugMenu = New System.Windows.Forms.MenuItem()
        Me.debugStartBreakMenuItem = New System.Windows.Forms.MenuItem()
        Me.debugStartMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.debugStepIntoMenuItem = New System.Windows.Forms.MenuItem()
        Me.debugStepOverMenuItem = New System.Windows.Forms.MenuItem()
        Me.debugStepOutMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.debugStopAllMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.debugToggleBreakMenuItem = New System.Windows.Forms.MenuItem()
        Me.debugClearBreakMenuItem = New System.Windows.Forms.MenuItem()
        Me.searchMenu = New System.Windows.Forms.MenuItem()
        Me.searchFindMenuItem = New System.Windows.Forms.MenuItem()
        Me.searchBar1MenuItem = New System.Windows.Forms.MenuItem()
        Me.searchIncrementalSearchMenuItem = New System.Windows.Forms.MenuItem()
        Me.searchReverseIncrementalSearchMenuItem = New System.Windows.Forms.MenuItem()
        Me.searchBar2MenuItem = New System.Windows.Forms.MenuItem()
        Me.searchGoToLineMenuItem = New System.Windows.Forms.MenuItem()
        Me.outliningMenuItem = New System.Windows.Forms.MenuItem()
        Me.outliningHideSelectionMenuItem = New System.Windows.Forms.MenuItem()
        Me.outliningToggleOutliningExpansionMenuItem = New System.Windows.Forms.MenuItem()
        Me.outliningToggleAllOutliningMenuItem = New System.Windows.Forms.MenuItem()
        Me.outliningStopOutliningMenuItem = New System.Windows.Forms.MenuItem()
        Me.outliningStopHidingCurrentMenuItem = New System.Windows.Forms.MenuItem()
        Me.outliningStartAutomaticOutliningMenuItem = New System.Windows.Forms.MenuItem()
        Me.languageMenuItem = New System.Windows.Forms.MenuItem()
        Me.languageReparseDocumentMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.languageCustomMenuItem = New System.Windows.Forms.MenuItem()
        Me.languageGPLMenuItem = New System.Windows.Forms.MenuItem()
        Me.toolsMenuItem = New System.Windows.Forms.MenuItem()
        Me.toolConfigMenuItem = New System.Windows.Forms.MenuItem()
        Me.WebLoginMenuItem = New System.Windows.Forms.MenuItem()
        Me.WebOperatorMenuItem = New System.Windows.Forms.MenuItem()
        Me.WebPendantMenuItem = New System.Windows.Forms.MenuItem()
        Me.WebStartupMenuItem = New System.Windows.Forms.MenuItem()
        Me.windowMenuItem = New System.Windows.Forms.MenuItem()
        Me.windowSplitHorizontallyMenuItem = New System.Windows.Forms.MenuItem()
        Me.windowSplitVerticallyMenuItem = New System.Windows.Forms.MenuItem()
        Me.windowSplitFourWayMenuItem = New System.Windows.Forms.MenuItem()
        Me.windowNoSplitsMenuItem = New System.Windows.Forms.MenuItem()
        Me.helpMenuItem = New System.Windows.Forms.MenuItem()
        Me.helpContentsMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.helpAboutMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.helpProductActivationMenuItem = New System.Windows.Forms.MenuItem()
        Me.statusBar = New System.Windows.Forms.StatusBar()
        Me.heartbeat = New System.Windows.Forms.StatusBarPanel()
        Me.positionPanel = New System.Windows.Forms.StatusBarPanel()
        Me.languagePanel = New System.Windows.Forms.StatusBarPanel()
        Me.fileCache = New System.Windows.Forms.StatusBarPanel()
        Me.fileInfoPanel = New System.Windows.Forms.StatusBarPanel()
        Me.fileModified = New System.Windows.Forms.StatusBarPanel()
        Me.messagePanel = New System.Windows.Forms.StatusBarPanel()
        Me.DWM = New ActiproSoftware.DockableWindow.DWManager()
        Me.IlControls = New System.Windows.Forms.ImageList(Me.components)
        Me.openFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.undoNames = New System.Windows.Forms.ContextMenu()
        Me.undoName1MenuItem = New System.Windows.Forms.MenuItem()
        Me.undoName2MenuItem = New System.Windows.Forms.MenuItem()
        Me.undoName3MenuItem = New System.Windows.Forms.MenuItem()
        Me.undoName4MenuItem = New System.Windows.Forms.MenuItem()
        Me.undoName5MenuItem = New System.Windows.Forms.MenuItem()
        Me.redoNames = New System.Windows.Forms.ContextMenu()
        Me.redoName1MenuItem = New System.Windows.Forms.MenuItem()
        Me.redoName2MenuItem = New System.Windows.Forms.MenuItem()
        Me.redoName3MenuItem = New System.Windows.Forms.MenuItem()
        Me.redoName4MenuItem = New System.Windows.Forms.MenuItem()
        Me.redoName5MenuItem = New System.Windows.Forms.MenuItem()
        Me.saveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.imageList = New System.Windows.Forms.ImageList(Me.components)
        Me.toolBar = New System.Windows.Forms.ToolBar()
        Me.fileNewButton = New System.Windows.Forms.ToolBarButton()
        Me.fileOpenButton = New System.Windows.Forms.ToolBarButton()
        Me.fileSaveButton = New System.Windows.Forms.ToolBarButton()
        Me.separator1 = New System.Windows.Forms.ToolBarButton()
        Me.filePrintButton = New System.Windows.Forms.ToolBarButton()
        Me.filePrintPreviewButton = New System.Windows.Forms.ToolBarButton()
        Me.separator2 = New System.Windows.Forms.ToolBarButton()
        Me.editCutButton = New System.Windows.Forms.ToolBarButton()
        Me.editCopyButton = New System.Windows.Forms.ToolBarButton()
        Me.editPasteButton = New System.Windows.Forms.ToolBarButton()
        Me.editDeleteButton = New System.Windows.Forms.ToolBarButton()
        Me.separator3 = New System.Windows.Forms.ToolBarButton()
        Me.editUndoButton = New System.Windows.Forms.ToolBarButton()
        Me.editRedoButton = New System.Windows.Forms.ToolBarButton()
        Me.separator4 = New System.Windows.Forms.ToolBarButton()
        Me.editOutdentButton = New System.Windows.Forms.ToolBarButton()
        Me.editIndentButton = New System.Windows.Forms.ToolBarButton()
        Me.separator5 = New System.Windows.Forms.ToolBarButton()
        Me.editCommentSelectionButton = New System.Windows.Forms.ToolBarButton()
        Me.editUncommentSelectionButton = New System.Windows.Forms.ToolBarButton()
        Me.separator6 = New System.Windows.Forms.ToolBarButton()
        Me.editToggleBookmarkButton = New System.Windows.Forms.ToolBarButton()
        Me.editPreviousBookmarkButton = New System.Windows.Forms.ToolBarButton()
        Me.editNextBookmarkButton = New System.Windows.Forms.ToolBarButton()
        Me.editClearBookmarksButton = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.robPanic = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton2 = New System.Windows.Forms.ToolBarButton()
        Me.debugBreakPoint = New System.Windows.Forms.ToolBarButton()
        Me.cmBreakPoints = New System.Windows.Forms.ContextMenu()
        Me.debugToggle = New System.Windows.Forms.MenuItem()
        Me.MenuItem18 = New System.Windows.Forms.MenuItem()
        Me.debugClearModule = New System.Windows.Forms.MenuItem()
        Me.debugClearAll = New System.Windows.Forms.MenuItem()
        Me.debugStart = New System.Windows.Forms.ToolBarButton()
        Me.cmDebug = New System.Windows.Forms.ContextMenu()
        Me.cmDebugStartMenuItem = New System.Windows.Forms.MenuItem()
        Me.cmDebugStartBreakMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem14 = New System.Windows.Forms.MenuItem()
        Me.cmDebugCompileOnlyMenuItem = New System.Windows.Forms.MenuItem()
        Me.MenuItem13 = New System.Windows.Forms.MenuItem()
        Me.cmDebugStopAllMenuItem = New System.Windows.Forms.MenuItem()
        Me.TimerSplash = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.tbDebug = New System.Windows.Forms.ToolBar()
        Me.tbStart = New System.Windows.Forms.ToolBarButton()
        Me.tbPause = New System.Windows.Forms.ToolBarButton()
        Me.tbStop = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton3 = New System.Windows.Forms.ToolBarButton()
        Me.tbStepInto = New System.Windows.Forms.ToolBarButton()
        Me.tbStepOver = New System.Windows.Forms.ToolBarButton()
        Me.tbStepOut = New System.Windows.Forms.ToolBarButton()
        Me.tbGoto = New System.Windows.Forms.ToolBarButton()
        Me.tbDebugSeperate = New System.Windows.Forms.ToolBarButton()
        Me.tbAutoRefresh = New System.Windows.Forms.ToolBarButton()
        Me.ilDebug = New System.Windows.Forms.ImageList(Me.components)
        Me.cbLoadedProject = New System.Windows.Forms.ComboBox()
        Me.cbThreads = New System.Windows.Forms.ComboBox()
        Me.lblThread = New System.Windows.Forms.Label()
        Me.lblProject = New System.Windows.Forms.Label()
        Me.TimerHeartBeat = New System.Windows.Forms.Timer(Me.components)
        Me.ilGplComm = New System.Windows.Forms.ImageList(Me.components)
        Me.TimerAutoRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TimerBlinkIE = New System.Windows.Forms.Timer(Me.components)
        CType(Me.heartbeat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.positionPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.languagePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fileCache, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fileInfoPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fileModified, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.messagePanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'mainMenu
        '
        Me.mainMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.fileMenuItem, Me.editMenuItem, Me.viewMenu, Me.debugMenu, Me.searchMenu, Me.outliningMenuItem, Me.languageMenuItem, Me.toolsMenuItem, Me.windowMenuItem, Me.helpMenuItem})
        '
        'fileMenuItem
        '
        Me.fileMenuItem.Index = 0
        Me.fileMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.fileNewMenuItem, Me.fileOpenMenuItem, Me.fileSaveMenuItem, Me.fileSeparatorMenuItem, Me.fileSetIpMenuItem, Me.fileConnectMenuItem, Me.fileDisconnectMenuItem, Me.MenuItem3, Me.PreferecnesMenuItem, Me.MenuItem7, Me.fileSaveAsHtmlMenuItem, Me.fileSaveAsRtfMenuItem, Me.FileImportExportMenuItem, Me.menuItem2, Me.filePrintMenuItem, Me.filePageSetupMenuItem, Me.filePrintPreviewMenuItem, Me.MenuItem1, Me.fileExitMenuItem})
        Me.fileMenuItem.Text = "&File"
        '
        'fileNewMenuItem
        '
        Me.fileNewMenuItem.Index = 0
        Me.fileNewMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        Me.fileNewMenuItem.Text = "&New Project"
        '
        'fileOpenMenuItem
        '
        Me.fileOpenMenuItem.Enabled = False
        Me.fileOpenMenuItem.Index = 1
        Me.fileOpenMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        Me.fileOpenMenuItem.Text = "&Open..."
        Me.fileOpenMenuItem.Visible = False
        '
        'fileSaveMenuItem
        '
        Me.fileSaveMenuItem.Index = 2
        Me.fileSaveMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        Me.fileSaveMenuItem.Text = "&Save"
        '
        'fileSeparatorMenuItem
        '
        Me.fileSeparatorMenuItem.Index = 3
        Me.fileSeparatorMenuItem.Text = "-"
        '
        'fileSetIpMenuItem
        '
        Me.fileSetIpMenuItem.Index = 4
        Me.fileSetIpMenuItem.Text = "Set IP Address"
        Me.fileSetIpMenuItem.Visible = False
        '
        'fileConnectMenuItem
        '
        Me.fileConnectMenuItem.Index = 5
        Me.fileConnectMenuItem.Text = "Connect"
        '
        'fileDisconnectMenuItem
        '
        Me.fileDisconnectMenuItem.Index = 6
        Me.fileDisconnectMenuItem.Text = "Disconnect"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 7
        Me.MenuItem3.Text = "-"
        '
        'PreferecnesMenuItem
        '
        Me.PreferecnesMenuItem.Index = 8
        Me.PreferecnesMenuItem.Text = "Preferences"
        '
        'MenuItem7
        '
        Me.MenuItem7.Index = 9
        Me.MenuItem7.Text = "-"
        '
        'fileSaveAsHtmlMenuItem
        '
        Me.fileSaveAsHtmlMenuItem.Index = 10
        Me.fileSaveAsHtmlMenuItem.Text = "Save as HTML"
        '
        'fileSaveAsRtfMenuItem
        '
        Me.fileSaveAsRtfMenuItem.Index = 11
        Me.fileSaveAsRtfMenuItem.Text = "Save as RTF"
        '
        'FileImportExportMenuItem
        '
        Me.FileImportExportMenuItem.Index = 12
        Me.FileImportExportMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileImportProjectMenuItem, Me.FileExportProjectMenuItem})
        Me.FileImportExportMenuItem.Text = "Import / Export"
        Me.FileImportExportMenuItem.Visible = False
        '
        'FileImportProjectMenuItem
        '
        Me.FileImportProjectMenuItem.Index = 0
        Me.FileImportProjectMenuItem.Text = "Import project to PC folder"
        '
        'FileExportProjectMenuItem
        '
        Me.FileExportProjectMenuItem.Index = 1
        Me.FileExportProjectMenuItem.Text = "Export project from PC folder"
        '
        'menuItem2
        '
        Me.menuItem2.Index = 13
        Me.menuItem2.Text = "-"
        '
        'filePrintMenuItem
        '
        Me.filePrintMenuItem.Index = 14
        Me.filePrintMenuItem.Text = "&Print..."
        '
        'filePageSetupMenuItem
        '
        Me.filePageSetupMenuItem.Index = 15
        Me.filePageSetupMenuItem.Text = "Page Se&tup..."
        '
        'filePrintPreviewMenuItem
        '
        Me.filePrintPreviewMenuItem.Index = 16
        Me.filePrintPreviewMenuItem.Text = "Print Previe&w..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 17
        Me.MenuItem1.Text = "-"
        '
        'fileExitMenuItem
        '
        Me.fileExitMenuItem.Index = 18
        Me.fileExitMenuItem.Text = "E&xit"
        '
        'editMenuItem
        '
        Me.editMenuItem.Index = 1
        Me.editMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.editUndoMenuItem, Me.editRedoMenuItem, Me.editSeparatorMenuItem, Me.editCutMenuItem, Me.editCopyMenuItem, Me.editPasteMenuItem, Me.editDeleteMenuItem, Me.editSeparator2MenuItem, Me.editIndentMenuItem, Me.editOutdentMenuItem, Me.editCommentSelectionMenuItem, Me.editUncommentSelectionMenuItem, Me.editMakeUppercaseMenuItem, Me.editMakeLowercaseMenuItem, Me.editDeleteHorizontalWhitespaceMenuItem, Me.EditLineNumberMenuItem, Me.editSeparator3MenuItem, Me.editMarkLineModificationsMenuItem, Me.editSeparator4MenuItem, Me.editBookmarksMenuItem})
        Me.editMenuItem.Text = "&Edit"
        '
        'editUndoMenuItem
        '
        Me.editUndoMenuItem.Enabled = False
        Me.editUndoMenuItem.Index = 0
        Me.editUndoMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlZ
        Me.editUndoMenuItem.Text = "&Undo"
        '
        'editRedoMenuItem
        '
        Me.editRedoMenuItem.Enabled = False
        Me.editRedoMenuItem.Index = 1
        Me.editRedoMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftZ
        Me.editRedoMenuItem.Text = "&Redo"
        '
        'editSeparatorMenuItem
        '
        Me.editSeparatorMenuItem.Index = 2
        Me.editSeparatorMenuItem.Text = "-"
        '
        'editCutMenuItem
        '
        Me.editCutMenuItem.Index = 3
        Me.editCutMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.editCutMenuItem.Text = "Cu&t"
        '
        'editCopyMenuItem
        '
        Me.editCopyMenuItem.Index = 4
        Me.editCopyMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.editCopyMenuItem.Text = "&Copy"
        '
        'editPasteMenuItem
        '
        Me.editPasteMenuItem.Index = 5
        Me.editPasteMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.editPasteMenuItem.Text = "&Paste"
        '
        'editDeleteMenuItem
        '
        Me.editDeleteMenuItem.Index = 6
        Me.editDeleteMenuItem.Text = "&Delete"
        '
        'editSeparator2MenuItem
        '
        Me.editSeparator2MenuItem.Index = 7
        Me.editSeparator2MenuItem.Text = "-"
        '
        'editIndentMenuItem
        '
        Me.editIndentMenuItem.Index = 8
        Me.editIndentMenuItem.Text = "Indent"
        '
        'editOutdentMenuItem
        '
        Me.editOutdentMenuItem.Index = 9
        Me.editOutdentMenuItem.Text = "Outdent"
        '
        'editCommentSelectionMenuItem
        '
        Me.editCommentSelectionMenuItem.Index = 10
        Me.editCommentSelectionMenuItem.Text = "Comment Selection"
        '
        'editUncommentSelectionMenuItem
        '
        Me.editUncommentSelectionMenuItem.Index = 11
        Me.editUncommentSelectionMenuItem.Text = "Uncomment Selection"
        '
        'editMakeUppercaseMenuItem
        '
        Me.editMakeUppercaseMenuItem.Index = 12
        Me.editMakeUppercaseMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlShiftU
        Me.editMakeUppercaseMenuItem.Text = "Make Uppercase"
        '
        'editMakeLowercaseMenuItem
        '
        Me.editMakeLowercaseMenuItem.Index = 13
        Me.editMakeLowercaseMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlU
        Me.editMakeLowercaseMenuItem.Text = "Make Lowercase"
        '
        'editDeleteHorizontalWhitespaceMenuItem
        '
        Me.editDeleteHorizontalWhitespaceMenuItem.Index = 14
        Me.editDeleteHorizontalWhitespaceMenuItem.Text = "Delete Horizontal Whitespace"
        '
        'EditLineNumberMenuItem
        '
        Me.EditLineNumberMenuItem.Index = 15
        Me.EditLineNumberMenuItem.Text = "Toggle Line Numbering"
        '
        'editSeparator3MenuItem
        '
        Me.editSeparator3MenuItem.Index = 16
        Me.editSeparator3MenuItem.Text = "-"
        '
        'editMarkLineModificationsMenuItem
        '
        Me.editMarkLineModificationsMenuItem.Checked = True
        Me.editMarkLineModificationsMenuItem.Index = 17
        Me.editMarkLineModificationsMenuItem.Text = "Mark Line Modifications"
        '
        'editSeparator4MenuItem
        '
        Me.editSeparator4MenuItem.Index = 18
        Me.editSeparator4MenuItem.Text = "-"
        '
        'editBookmarksMenuItem
        '
        Me.editBookmarksMenuItem.Index = 19
        Me.editBookmarksMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.editToggleBookmarkMenuItem, Me.editNextBookmarkMenuItem, Me.editPreviousBookmarkMenuItem, Me.editClearBookmarksMenuItem})
        Me.editBookmarksMenuItem.Text = "Bookmarks"
        '
        'editToggleBookmarkMenuItem
        '
        Me.editToggleBookmarkMenuItem.Index = 0
        Me.editToggleBookmarkMenuItem.Text = "Toggle Bookmark"
        '
        'editNextBookmarkMenuItem
        '
        Me.editNextBookmarkMenuItem.Index = 1
        Me.editNextBookmarkMenuItem.Text = "Next Bookmark"
        '
        'editPreviousBookmarkMenuItem
        '
        Me.editPreviousBookmarkMenuItem.Index = 2
        Me.editPreviousBookmarkMenuItem.Text = "Previous Bookmark"
        '
        'editClearBookmarksMenuItem
        '
        Me.editClearBookmarksMenuItem.Index = 3
        Me.editClearBookmarksMenuItem.Text = "Clear Bookmarks"
        '
        'viewMenu
        '
        Me.viewMenu.Index = 2
        Me.viewMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.toolLayoutMenuItem, Me.MenuItem17, Me.toolProjectMenuItem, Me.MenuItem10, Me.toolsFileManagerMenuItem, Me.MenuItem11, Me.toolConsoleMenuItem, Me.toolOutputMenuItem, Me.MenuItem12, Me.viewObjectbrowser, Me.toolStackMenuItem, Me.toolRobotControlMenuItem, Me.toolThreadMenuItem, Me.toolPendantMenuItem})
        Me.viewMenu.Text = "&View"
        '
        'toolLayoutMenuItem
        '
        Me.toolLayoutMenuItem.Index = 0
        Me.toolLayoutMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.toolLoadDefaultLayout})
        Me.toolLayoutMenuItem.Text = "Window Layout"
        '
        'toolLoadDefaultLayout
        '
        Me.toolLoadDefaultLayout.Index = 0
        Me.toolLoadDefaultLayout.Text = "Load Default Layout"
        '
        'MenuItem17
        '
        Me.MenuItem17.Index = 1
        Me.MenuItem17.Text = "-"
        '
        'toolProjectMenuItem
        '
        Me.toolProjectMenuItem.Index = 2
        Me.toolProjectMenuItem.Text = "Project Manager"
        '
        'MenuItem10
        '
        Me.MenuItem10.Index = 3
        Me.MenuItem10.Text = "-"
        '
        'toolsFileManagerMenuItem
        '
        Me.toolsFileManagerMenuItem.Index = 4
        Me.toolsFileManagerMenuItem.Text = "File Manager"
        '
        'MenuItem11
        '
        Me.MenuItem11.Index = 5
        Me.MenuItem11.Text = "-"
        '
        'toolConsoleMenuItem
        '
        Me.toolConsoleMenuItem.Index = 6
        Me.toolConsoleMenuItem.Text = "Console"
        '
        'toolOutputMenuItem
        '
        Me.toolOutputMenuItem.Index = 7
        Me.toolOutputMenuItem.Text = "GPL Output"
        '
        'MenuItem12
        '
        Me.MenuItem12.Index = 8
        Me.MenuItem12.Text = "-"
        '
        'viewObjectbrowser
        '
        Me.viewObjectbrowser.Index = 9
        Me.viewObjectbrowser.Text = "Object Browser"
        '
        'toolStackMenuItem
        '
        Me.toolStackMenuItem.Index = 10
        Me.toolStackMenuItem.Text = "Program Stack"
        '
        'toolRobotControlMenuItem
        '
        Me.toolRobotControlMenuItem.Index = 11
        Me.toolRobotControlMenuItem.Text = "Robot Control"
        '
        'toolThreadMenuItem
        '
        Me.toolThreadMenuItem.Index = 12
        Me.toolThreadMenuItem.Text = "Threads"
        '
        'toolPendantMenuItem
        '
        Me.toolPendantMenuItem.Index = 13
        Me.toolPendantMenuItem.Text = "Virtual Pendant"
        Me.toolPendantMenuItem.Visible = False
        '
        'debugMenu
        '
        Me.debugMenu.Index = 3
        Me.debugMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.debugStartBreakMenuItem, Me.debugStartMenuItem, Me.MenuItem4, Me.debugStepIntoMenuItem, Me.debugStepOverMenuItem, Me.debugStepOutMenuItem, Me.MenuItem15, Me.debugStopAllMenuItem, Me.MenuItem8, Me.debugToggleBreakMenuItem, Me.debugClearBreakMenuItem})
        Me.debugMenu.Text = "Debug"
        '
        'debugStartBreakMenuItem
        '
        Me.debugStartBreakMenuItem.Index = 0
        Me.debugStartBreakMenuItem.Shortcut = System.Windows.Forms.Shortcut.ShiftF5
        Me.debugStartBreakMenuItem.Text = "Start with Break"
        '
        'debugStartMenuItem
        '
        Me.debugStartMenuItem.Index = 1
        Me.debugStartMenuItem.Shortcut = System.Windows.Forms.Shortcut.F5
        Me.debugStartMenuItem.Text = "Start"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "-"
        '
        'debugStepIntoMenuItem
        '
        Me.debugStepIntoMenuItem.Index = 3
        Me.debugStepIntoMenuItem.Shortcut = System.Windows.Forms.Shortcut.F11
        Me.debugStepIntoMenuItem.Text = "Step Into"
        '
        'debugStepOverMenuItem
        '
        Me.debugStepOverMenuItem.Index = 4
        Me.debugStepOverMenuItem.Shortcut = System.Windows.Forms.Shortcut.F10
        Me.debugStepOverMenuItem.Text = "Step Over"
        '
        'debugStepOutMenuItem
        '
        Me.debugStepOutMenuItem.Index = 5
        Me.debugStepOutMenuItem.Shortcut = System.Windows.Forms.Shortcut.ShiftF11
        Me.debugStepOutMenuItem.Text = "Step Out"
        '
        'MenuItem15
        '
        Me.MenuItem15.Index = 6
        Me.MenuItem15.Text = "-"
        '
        'debugStopAllMenuItem
        '
        Me.debugStopAllMenuItem.Index = 7
        Me.debugStopAllMenuItem.Text = "Stop All"
        '
        'MenuItem8
        '
        Me.MenuItem8.Index = 8
        Me.MenuItem8.Text = "-"
        '
        'debugToggleBreakMenuItem
        '
        Me.debugToggleBreakMenuItem.Index = 9
        Me.debugToggleBreakMenuItem.Text = "Toggle Break Point"
        '
        'debugClearBreakMenuItem
        '
        Me.debugClearBreakMenuItem.Index = 10
        Me.debugClearBreakMenuItem.Text = "Clear All Break Points"
        '
        'searchMenu
        '
        Me.searchMenu.Index = 4
        Me.searchMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.searchFindMenuItem, Me.searchBar1MenuItem, Me.searchIncrementalSearchMenuItem, Me.searchReverseIncrementalSearchMenuItem, Me.searchBar2MenuItem, Me.searchGoToLineMenuItem})
        Me.searchMenu.Text = "&Search"
        '
        'searchFindMenuItem
        '
        Me.searchFindMenuItem.Index = 0
        Me.searchFindMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlF
        Me.searchFindMenuItem.Text = "&Find/Replace..."
        '
        'searchBar1MenuItem
        '
        Me.searchBar1MenuItem.Index = 1
        Me.searchBar1MenuItem.Text = "-"
        '
        'searchIncrementalSearchMenuItem
        '
        Me.searchIncrementalSearchMenuItem.Index = 2
        Me.searchIncrementalSearchMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlI
        Me.searchIncrementalSearchMenuItem.Text = "&Incremental Search"
        '
        'searchReverseIncrementalSearchMenuItem
        '
        Me.searchReverseIncrementalSearchMenuItem.Index = 3
        Me.searchReverseIncrementalSearchMenuItem.Text = "&Reverse Incremental Search"
        '
        'searchBar2MenuItem
        '
        Me.searchBar2MenuItem.Index = 4
        Me.searchBar2MenuItem.Text = "-"
        '
        'searchGoToLineMenuItem
        '
        Me.searchGoToLineMenuItem.Index = 5
        Me.searchGoToLineMenuItem.Shortcut = System.Windows.Forms.Shortcut.CtrlG
        Me.searchGoToLineMenuItem.Text = "&Go To Line..."
        '
        'outliningMenuItem
        '
        Me.outliningMenuItem.Index = 5
        Me.outliningMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.outliningHideSelectionMenuItem, Me.outliningToggleOutliningExpansionMenuItem, Me.outliningToggleAllOutliningMenuItem, Me.outliningStopOutliningMenuItem, Me.outliningStopHidingCurrentMenuItem, Me.outliningStartAutomaticOutliningMenuItem})
        Me.outliningMenuItem.Text = "Outlining"
        '
        'outliningHideSelectionMenuItem
        '
        Me.outliningHideSelectionMenuItem.Index = 0
        Me.outliningHideSelectionMenuItem.Text = "Hide Selection"
        '
        'outliningToggleOutliningExpansionMenuItem
        '
        Me.outliningToggleOutliningExpansionMenuItem.Index = 1
        Me.outliningToggleOutliningExpansionMenuItem.Text = "Toggle Outlining Expansion"
        '
        'outliningToggleAllOutliningMenuItem
        '
        Me.outliningToggleAllOutliningMenuItem.Index = 2
        Me.outliningToggleAllOutliningMenuItem.Text = "Toggle All Outlining"
        '
        'outliningStopOutliningMenuItem
        '
        Me.outliningStopOutliningMenuItem.Index = 3
        Me.outliningStopOutliningMenuItem.Text = "Stop Outlining"
        '
        'outliningStopHidingCurrentMenuItem
        '
        Me.outliningStopHidingCurrentMenuItem.Index = 4
        Me.outliningStopHidingCurrentMenuItem.Text = "Stop Hiding Current"
        '
        'outliningStartAutomaticOutliningMenuItem
        '
        Me.outliningStartAutomaticOutliningMenuItem.Index = 5
        Me.outliningStartAutomaticOutliningMenuItem.Text = "Start Automatic Outlining"
        '
        'languageMenuItem
        '
        Me.languageMenuItem.Index = 6
        Me.languageMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.languageReparseDocumentMenuItem, Me.MenuItem5, Me.languageCustomMenuItem, Me.languageGPLMenuItem})
        Me.languageMenuItem.Text = "&Language"
        Me.languageMenuItem.Visible = False
        '
        'languageReparseDocumentMenuItem
        '
        Me.languageReparseDocumentMenuItem.Index = 0
        Me.languageReparseDocumentMenuItem.Text = "Reparse Document"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 1
        Me.MenuItem5.Text = "-"
        '
        'languageCustomMenuItem
        '
        Me.languageCustomMenuItem.Index = 2
        Me.languageCustomMenuItem.Text = "Custom..."
        '
        'languageGPLMenuItem
        '
        Me.languageGPLMenuItem.Index = 3
        Me.languageGPLMenuItem.Text = "GPL"
        '
        'toolsMenuItem
        '
        Me.toolsMenuItem.Index = 7
        Me.toolsMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.toolConfigMenuItem})
        Me.toolsMenuItem.Text = "&Tools"
        '
        'toolConfigMenuItem
        '
        Me.toolConfigMenuItem.Index = 0
        Me.toolConfigMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.WebLoginMenuItem, Me.WebOperatorMenuItem, Me.WebPendantMenuItem, Me.WebStartupMenuItem})
        Me.toolConfigMenuItem.Text = "Web Interface"
        '
        'WebLoginMenuItem
        '
        Me.WebLoginMenuItem.Index = 0
        Me.WebLoginMenuItem.Text = "Log in screen"
        '
        'WebOperatorMenuItem
        '
        Me.WebOperatorMenuItem.Index = 1
        Me.WebOperatorMenuItem.Text = "Operator Panel"
        '
        'WebPendantMenuItem
        '
        Me.WebPendantMenuItem.Index = 2
        Me.WebPendantMenuItem.Text = "Virtual Penant"
        '
        'WebStartupMenuItem
        '
        Me.WebStartupMenuItem.Index = 3
        Me.WebStartupMenuItem.Text = "Startup Configuration"
        '
        'windowMenuItem
        '
        Me.windowMenuItem.Index = 8
        Me.windowMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.windowSplitHorizontallyMenuItem, Me.windowSplitVerticallyMenuItem, Me.windowSplitFourWayMenuItem, Me.windowNoSplitsMenuItem})
        Me.windowMenuItem.Text = "&Window"
        '
        'windowSplitHorizontallyMenuItem
        '
        Me.windowSplitHorizontallyMenuItem.Index = 0
        Me.windowSplitHorizontallyMenuItem.RadioCheck = True
        Me.windowSplitHorizontallyMenuItem.Text = "Split &Horizontally"
        '
        'windowSplitVerticallyMenuItem
        '
        Me.windowSplitVerticallyMenuItem.Index = 1
        Me.windowSplitVerticallyMenuItem.RadioCheck = True
        Me.windowSplitVerticallyMenuItem.Text = "Split &Vertically"
        '
        'windowSplitFourWayMenuItem
        '
        Me.windowSplitFourWayMenuItem.Index = 2
        Me.windowSplitFourWayMenuItem.RadioCheck = True
        Me.windowSplitFourWayMenuItem.Text = "Split &Four-Way"
        '
        'windowNoSplitsMenuItem
        '
        Me.windowNoSplitsMenuItem.Checked = True
        Me.windowNoSplitsMenuItem.Index = 3
        Me.windowNoSplitsMenuItem.RadioCheck = True
        Me.windowNoSplitsMenuItem.Text = "&No Splits"
        '
        'helpMenuItem
        '
        Me.helpMenuItem.Index = 9
        Me.helpMenuItem.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.helpContentsMenuItem, Me.MenuItem6, Me.helpAboutMenuItem, Me.MenuItem9, Me.helpProductActivationMenuItem})
        Me.helpMenuItem.Text = "&Help"
        '
        'helpContentsMenuItem
        '
        Me.helpContentsMenuItem.Index = 0
        Me.helpContentsMenuItem.Text = "Contents"
        '
        'MenuItem6
        '
        Me.MenuItem6.Index = 1
        Me.MenuItem6.Text = "-"
        '
        'helpAboutMenuItem
        '
        Me.helpAboutMenuItem.Index = 2
        Me.helpAboutMenuItem.Text = "&About GDE"
        '
        'MenuItem9
        '
        Me.MenuItem9.Index = 3
        Me.MenuItem9.Text = "-"
        '
        'helpProductActivationMenuItem
        '
        Me.helpProductActivationMenuItem.Index = 4
        Me.helpProductActivationMenuItem.Text = "Product Activation"
        '
        'statusBar
        '
        Me.statusBar.Location = New System.Drawing.Point(0, 624)
        Me.statusBar.Name = "statusBar"
        Me.statusBar.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.heartbeat, Me.positionPanel, Me.languagePanel, Me.fileCache, Me.fileInfoPanel, Me.fileModified, Me.messagePanel})
        Me.statusBar.ShowPanels = True
        Me.statusBar.Size = New System.Drawing.Size(992, 21)
        Me.statusBar.TabIndex = 4
        '
        'heartbeat
        '
        Me.heartbeat.ToolTipText = "Communications Indicator"
        Me.heartbeat.Width = 30
        '
        'positionPanel
        '
        Me.positionPanel.Width = 150
        '
        'languagePanel
        '
        Me.languagePanel.Width = 50
        '
        'fileCache
        '
        Me.fileCache.ToolTipText = "Cache Indicator"
        Me.fileCache.Width = 120
        '
        'fileInfoPanel
        '
        Me.fileInfoPanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.fileInfoPanel.Width = 569
        '
        'fileModified
        '
        Me.fileModified.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.fileModified.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.fileModified.ToolTipText = "If selected document is modified"
        Me.fileModified.Width = 10
        '
        'messagePanel
        '
        Me.messagePanel.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.messagePanel.Text = "Ready"
        Me.messagePanel.Width = 47
        '
        'DWM
        '
        Me.DWM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DWM.ImageList = Me.IlControls
        Me.DWM.Location = New System.Drawing.Point(0, 56)
        Me.DWM.Name = "DWM"
        Me.DWM.Size = New System.Drawing.Size(992, 568)
        Me.DWM.TabIndex = 5
        Me.DWM.Text = "DwManager1"
        '
        'IlControls
        '
        Me.IlControls.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.IlControls.ImageSize = New System.Drawing.Size(16, 16)
        Me.IlControls.ImageStream = CType(resources.GetObject("IlControls.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IlControls.TransparentColor = System.Drawing.Color.Transparent
        '
        'undoNames
        '
        Me.undoNames.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.undoName1MenuItem, Me.undoName2MenuItem, Me.undoName3MenuItem, Me.undoName4MenuItem, Me.undoName5MenuItem})
        '
        'undoName1MenuItem
        '
        Me.undoName1MenuItem.Index = 0
        Me.undoName1MenuItem.Text = "Undo1"
        '
        'undoName2MenuItem
        '
        Me.undoName2MenuItem.Index = 1
        Me.undoName2MenuItem.Text = "Undo2"
        '
        'undoName3MenuItem
        '
        Me.undoName3MenuItem.Index = 2
        Me.undoName3MenuItem.Text = "Undo3"
        '
        'undoName4MenuItem
        '
        Me.undoName4MenuItem.Index = 3
        Me.undoName4MenuItem.Text = "Undo4"
        '
        'undoName5MenuItem
        '
        Me.undoName5MenuItem.Index = 4
        Me.undoName5MenuItem.Text = "Undo5"
        '
        'redoNames
        '
        Me.redoNames.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.redoName1MenuItem, Me.redoName2MenuItem, Me.redoName3MenuItem, Me.redoName4MenuItem, Me.redoName5MenuItem})
        '
        'redoName1MenuItem
        '
        Me.redoName1MenuItem.Index = 0
        Me.redoName1MenuItem.Text = "Redo1"
        '
        'redoName2MenuItem
        '
        Me.redoName2MenuItem.Index = 1
        Me.redoName2MenuItem.Text = "Redo2"
        '
        'redoName3MenuItem
        '
        Me.redoName3MenuItem.Index = 2
        Me.redoName3MenuItem.Text = "Redo3"
        '
        'redoName4MenuItem
        '
        Me.redoName4MenuItem.Index = 3
        Me.redoName4MenuItem.Text = "Redo4"
        '
        'redoName5MenuItem
        '
        Me.redoName5MenuItem.Index = 4
        Me.redoName5MenuItem.Text = "Redo5"
        '
        'imageList
        '
        Me.imageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.imageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imageList.ImageStream = CType(resources.GetObject("imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'toolBar
        '
        Me.toolBar.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.toolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.fileNewButton, Me.fileOpenButton, Me.fileSaveButton, Me.separator1, Me.filePrintButton, Me.filePrintPreviewButton, Me.separator2, Me.editCutButton, Me.editCopyButton, Me.editPasteButton, Me.editDeleteButton, Me.separator3, Me.editUndoButton, Me.editRedoButton, Me.separator4, Me.editOutdentButton, Me.editIndentButton, Me.separator5, Me.editCommentSelectionButton, Me.editUncommentSelectionButton, Me.separator6, Me.editToggleBookmarkButton, Me.editPreviousBookmarkButton, Me.editNextBookmarkButton, Me.editClearBookmarksButton, Me.ToolBarButton1, Me.robPanic, Me.ToolBarButton2, Me.debugBreakPoint, Me.debugStart})
        Me.toolBar.DropDownArrows = True
        Me.toolBar.ImageList = Me.imageList
        Me.toolBar.Location = New System.Drawing.Point(0, 0)
        Me.toolBar.Name = "toolBar"
        Me.toolBar.ShowToolTips = True
        Me.toolBar.Size = New System.Drawing.Size(992, 28)
        Me.toolBar.TabIndex = 10
        '
        'fileNewButton
        '
        Me.fileNewButton.ImageIndex = 0
        Me.fileNewButton.Tag = "FileNew"
        Me.fileNewButton.ToolTipText = "New Project"
        '
        'fileOpenButton
        '
        Me.fileOpenButton.Enabled = False
        Me.fileOpenButton.ImageIndex = 1
        Me.fileOpenButton.Tag = "FileOpen"
        Me.fileOpenButton.ToolTipText = "Open Document"
        Me.fileOpenButton.Visible = False
        '
        'fileSaveButton
        '
        Me.fileSaveButton.ImageIndex = 2
        Me.fileSaveButton.Tag = "FileSave"
        Me.fileSaveButton.ToolTipText = "Save Document"
        '
        'separator1
        '
        Me.separator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'filePrintButton
        '
        Me.filePrintButton.ImageIndex = 3
        Me.filePrintButton.Tag = "FilePrint"
        Me.filePrintButton.ToolTipText = "Print"
        '
        'filePrintPreviewButton
        '
        Me.filePrintPreviewButton.ImageIndex = 4
        Me.filePrintPreviewButton.Tag = "FilePrintPreview"
        Me.filePrintPreviewButton.ToolTipText = "Print Preview"
        '
        'separator2
        '
        Me.separator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editCutButton
        '
        Me.editCutButton.ImageIndex = 5
        Me.editCutButton.Tag = "EditCut"
        Me.editCutButton.ToolTipText = "Cut"
        '
        'editCopyButton
        '
        Me.editCopyButton.ImageIndex = 6
        Me.editCopyButton.Tag = "EditCopy"
        Me.editCopyButton.ToolTipText = "Copy"
        '
        'editPasteButton
        '
        Me.editPasteButton.ImageIndex = 7
        Me.editPasteButton.Tag = "EditPaste"
        Me.editPasteButton.ToolTipText = "Paste"
        '
        'editDeleteButton
        '
        Me.editDeleteButton.ImageIndex = 8
        Me.editDeleteButton.Tag = "EditDelete"
        Me.editDeleteButton.ToolTipText = "Delete"
        '
        'separator3
        '
        Me.separator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editUndoButton
        '
        Me.editUndoButton.DropDownMenu = Me.undoNames
        Me.editUndoButton.Enabled = False
        Me.editUndoButton.ImageIndex = 9
        Me.editUndoButton.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.editUndoButton.Tag = "EditUndo"
        Me.editUndoButton.ToolTipText = "Undo"
        '
        'editRedoButton
        '
        Me.editRedoButton.DropDownMenu = Me.redoNames
        Me.editRedoButton.Enabled = False
        Me.editRedoButton.ImageIndex = 10
        Me.editRedoButton.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.editRedoButton.Tag = "EditRedo"
        Me.editRedoButton.ToolTipText = "Redo"
        '
        'separator4
        '
        Me.separator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editOutdentButton
        '
        Me.editOutdentButton.ImageIndex = 11
        Me.editOutdentButton.Tag = "EditOutdent"
        Me.editOutdentButton.ToolTipText = "Outdent"
        '
        'editIndentButton
        '
        Me.editIndentButton.ImageIndex = 12
        Me.editIndentButton.Tag = "EditIndent"
        Me.editIndentButton.ToolTipText = "Indent"
        '
        'separator5
        '
        Me.separator5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editCommentSelectionButton
        '
        Me.editCommentSelectionButton.ImageIndex = 13
        Me.editCommentSelectionButton.Tag = "EditCommentSelection"
        Me.editCommentSelectionButton.ToolTipText = "Comment Selection"
        '
        'editUncommentSelectionButton
        '
        Me.editUncommentSelectionButton.ImageIndex = 14
        Me.editUncommentSelectionButton.Tag = "EditUncommentSelection"
        Me.editUncommentSelectionButton.ToolTipText = "Uncomment Selection"
        '
        'separator6
        '
        Me.separator6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'editToggleBookmarkButton
        '
        Me.editToggleBookmarkButton.ImageIndex = 15
        Me.editToggleBookmarkButton.Tag = "EditToggleBookmark"
        Me.editToggleBookmarkButton.ToolTipText = "Toggle Bookmark"
        '
        'editPreviousBookmarkButton
        '
        Me.editPreviousBookmarkButton.ImageIndex = 16
        Me.editPreviousBookmarkButton.Tag = "EditPreviousBookmark"
        Me.editPreviousBookmarkButton.ToolTipText = "Previous Bookmark"
        '
        'editNextBookmarkButton
        '
        Me.editNextBookmarkButton.ImageIndex = 17
        Me.editNextBookmarkButton.Tag = "EditNextBookmark"
        Me.editNextBookmarkButton.ToolTipText = "Next Bookmark"
        '
        'editClearBookmarksButton
        '
        Me.editClearBookmarksButton.ImageIndex = 18
        Me.editClearBookmarksButton.Tag = "EditClearBookmarks"
        Me.editClearBookmarksButton.ToolTipText = "Clear Bookmarks"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'robPanic
        '
        Me.robPanic.ImageIndex = 22
        Me.robPanic.Tag = "FilePanic"
        Me.robPanic.ToolTipText = "Disable Robot Power"
        '
        'ToolBarButton2
        '
        Me.ToolBarButton2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'debugBreakPoint
        '
        Me.debugBreakPoint.DropDownMenu = Me.cmBreakPoints
        Me.debugBreakPoint.ImageIndex = 20
        Me.debugBreakPoint.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.debugBreakPoint.Tag = "debugToggleBreakpoint"
        Me.debugBreakPoint.ToolTipText = "Break Points"
        '
        'cmBreakPoints
        '
        Me.cmBreakPoints.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.debugToggle, Me.MenuItem18, Me.debugClearModule, Me.debugClearAll})
        '
        'debugToggle
        '
        Me.debugToggle.Index = 0
        Me.debugToggle.Text = "Toggle Break Point"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 1
        Me.MenuItem18.Text = "-"
        '
        'debugClearModule
        '
        Me.debugClearModule.Index = 2
        Me.debugClearModule.Text = "Clear Module Break Points"
        '
        'debugClearAll
        '
        Me.debugClearAll.Index = 3
        Me.debugClearAll.Text = "Clear All Break Points"
        '
        'debugStart
        '
        Me.debugStart.DropDownMenu = Me.cmDebug
        Me.debugStart.Enabled = False
        Me.debugStart.ImageIndex = 21
        Me.debugStart.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.debugStart.Tag = "DebugStart"
        Me.debugStart.ToolTipText = "Compile and Run"
        '
        'cmDebug
        '
        Me.cmDebug.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.cmDebugStartMenuItem, Me.cmDebugStartBreakMenuItem, Me.MenuItem14, Me.cmDebugCompileOnlyMenuItem, Me.MenuItem13, Me.cmDebugStopAllMenuItem})
        '
        'cmDebugStartMenuItem
        '
        Me.cmDebugStartMenuItem.Index = 0
        Me.cmDebugStartMenuItem.Text = "Start"
        '
        'cmDebugStartBreakMenuItem
        '
        Me.cmDebugStartBreakMenuItem.Index = 1
        Me.cmDebugStartBreakMenuItem.Text = "Start with Break"
        '
        'MenuItem14
        '
        Me.MenuItem14.Index = 2
        Me.MenuItem14.Text = "-"
        '
        'cmDebugCompileOnlyMenuItem
        '
        Me.cmDebugCompileOnlyMenuItem.Index = 3
        Me.cmDebugCompileOnlyMenuItem.Text = "Compile Only"
        '
        'MenuItem13
        '
        Me.MenuItem13.Index = 4
        Me.MenuItem13.Text = "-"
        '
        'cmDebugStopAllMenuItem
        '
        Me.cmDebugStopAllMenuItem.Index = 5
        Me.cmDebugStopAllMenuItem.Text = "Stop All"
        '
        'TimerSplash
        '
        Me.TimerSplash.Interval = 2000
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "H:\Projects\Vendor mHelp\VendorHelp\VendorHelp.chm"
        '
        'tbDebug
        '
        Me.tbDebug.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbDebug.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbStart, Me.tbPause, Me.tbStop, Me.ToolBarButton3, Me.tbStepInto, Me.tbStepOver, Me.tbStepOut, Me.tbGoto, Me.tbDebugSeperate, Me.tbAutoRefresh})
        Me.tbDebug.DropDownArrows = True
        Me.tbDebug.ImageList = Me.ilDebug
        Me.tbDebug.Location = New System.Drawing.Point(0, 28)
        Me.tbDebug.Name = "tbDebug"
        Me.tbDebug.ShowToolTips = True
        Me.tbDebug.Size = New System.Drawing.Size(992, 28)
        Me.tbDebug.TabIndex = 11
        Me.tbDebug.Visible = False
        '
        'tbStart
        '
        Me.tbStart.ImageIndex = 0
        Me.tbStart.Tag = "debugContinue"
        Me.tbStart.ToolTipText = "Continue Execution"
        '
        'tbPause
        '
        Me.tbPause.ImageIndex = 1
        Me.tbPause.Tag = "debugPause"
        Me.tbPause.ToolTipText = "Break"
        '
        'tbStop
        '
        Me.tbStop.ImageIndex = 2
        Me.tbStop.Tag = "debugStop"
        Me.tbStop.ToolTipText = "Stop All"
        '
        'ToolBarButton3
        '
        Me.ToolBarButton3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbStepInto
        '
        Me.tbStepInto.ImageIndex = 3
        Me.tbStepInto.Tag = "debugStepInto"
        Me.tbStepInto.ToolTipText = "Step Into"
        '
        'tbStepOver
        '
        Me.tbStepOver.ImageIndex = 5
        Me.tbStepOver.Tag = "debugStepOver"
        Me.tbStepOver.ToolTipText = "Step Over"
        '
        'tbStepOut
        '
        Me.tbStepOut.ImageIndex = 4
        Me.tbStepOut.Tag = "debugStepOut"
        Me.tbStepOut.ToolTipText = "Step Out"
        '
        'tbGoto
        '
        Me.tbGoto.ImageIndex = 6
        Me.tbGoto.Tag = "debugStepGoto"
        Me.tbGoto.ToolTipText = "Goto Line"
        '
        'tbDebugSeperate
        '
        Me.tbDebugSeperate.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbAutoRefresh
        '
        Me.tbAutoRefresh.ImageIndex = 7
        Me.tbAutoRefresh.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.tbAutoRefresh.Tag = "debugAutoRefresh"
        Me.tbAutoRefresh.ToolTipText = "Automatic Debug Cursor"
        Me.tbAutoRefresh.Visible = False
        '
        'ilDebug
        '
        Me.ilDebug.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ilDebug.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilDebug.ImageStream = CType(resources.GetObject("ilDebug.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilDebug.TransparentColor = System.Drawing.Color.Transparent
        '
        'cbLoadedProject
        '
        Me.cbLoadedProject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLoadedProject.Enabled = False
        Me.cbLoadedProject.Location = New System.Drawing.Point(635, 4)
        Me.cbLoadedProject.Name = "cbLoadedProject"
        Me.cbLoadedProject.Size = New System.Drawing.Size(150, 21)
        Me.cbLoadedProject.Sorted = True
        Me.cbLoadedProject.TabIndex = 12
        '
        'cbThreads
        '
        Me.cbThreads.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbThreads.Enabled = False
        Me.cbThreads.Location = New System.Drawing.Point(250, 32)
        Me.cbThreads.Name = "cbThreads"
        Me.cbThreads.Size = New System.Drawing.Size(150, 21)
        Me.cbThreads.TabIndex = 13
        Me.cbThreads.Visible = False
        '
        'lblThread
        '
        Me.lblThread.Location = New System.Drawing.Point(208, 34)
        Me.lblThread.Name = "lblThread"
        Me.lblThread.Size = New System.Drawing.Size(40, 16)
        Me.lblThread.TabIndex = 14
        Me.lblThread.Text = "Thread"
        Me.lblThread.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblThread.Visible = False
        '
        'lblProject
        '
        Me.lblProject.Location = New System.Drawing.Point(592, 5)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.Size = New System.Drawing.Size(40, 16)
        Me.lblProject.TabIndex = 15
        Me.lblProject.Text = "Project"
        Me.lblProject.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TimerHeartBeat
        '
        Me.TimerHeartBeat.Interval = 200
        '
        'ilGplComm
        '
        Me.ilGplComm.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilGplComm.ImageStream = CType(resources.GetObject("ilGplComm.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilGplComm.TransparentColor = System.Drawing.Color.Transparent
        '
        'TimerAutoRefresh
        '
        Me.TimerAutoRefresh.Enabled = True
        Me.TimerAutoRefresh.Interval = 500
        '
        'TimerBlinkIE
        '
        Me.TimerBlinkIE.Interval = 150
        '
        'pEdit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(992, 645)
        Me.Controls.Add(Me.cbLoadedProject)
        Me.Controls.Add(Me.cbThreads)
        Me.Controls.Add(Me.DWM)
        Me.Controls.Add(Me.tbDebug)
        Me.Controls.Add(Me.toolBar)
        Me.Controls.Add(Me.lblProject)
        Me.Controls.Add(Me.lblThread)
        Me.Controls.Add(Me.statusBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mainMenu
        Me.Name = "pEdit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GPL Development Environment"
        CType(Me.heartbeat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.positionPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.languagePanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fileCache, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fileInfoPanel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fileModified, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.messagePanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
