' Wires the pEdit form's menus, toolbar and SyntaxEditor events to the editor's commands. Most
' click handlers pass one fixed AppAction or debugAction value to ExecuteAppAction or
' ExecuteDebugAction, so menus and toolbar buttons share one dispatch path. Toolbar buttons name
' their action in their Tag, which is parsed into an AppAction. Each Popup handler rebuilds check
' marks, visibility or undo/redo labels from the current editor document every time its menu
' opens, and returns early while editor is Nothing. The editor event handlers keep
' GPLTrackCurrent's IsModified and NumOfLines in step with the document, and drop breakpoint
' indicators whenever the line count changes.
Imports System.IO
Imports System.Security.Permissions
Imports System.Timers
Imports System.Xml.XPath
Imports ActiproSoftware.Shared
Imports ActiproSoftware.SyntaxEditor
Imports Microsoft.VisualBasic

Partial Public Class pEdit
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Variable Declarations "
    ''' <summary>
    ''' Declared WithEvents so that the Handles editor.* clauses below attach to whichever
    ''' SyntaxEditor instance is assigned here; until one is assigned, none of those handlers fire.
    ''' </summary>
    Private WithEvents editor As SyntaxEditor
    Private WithEvents extEditor As GEdit
    Private WithEvents objectEditor As GplMotionObjectEdit
    ''' <summary>
    ''' Set from Globals.GPLCOMM when the form is constructed, so it holds whatever that global
    ''' refers to at that moment.
    ''' </summary>
    Private WithEvents gComm As TcpGplEdit.Communications = Globals.GPLCOMM
#End Region

#Region " Menu Events "
    ''' <summary>
    ''' The edit handlers from here on each forward one AppAction value, so the behaviour of each
    ''' command lives in ExecuteAppAction rather than in the menu item.
    ''' </summary>
    Private Sub editClearBookmarksMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editClearBookmarksMenuItem.Click
        ExecuteAppAction(AppAction.EditClearBookmarks)
    End Sub

    Private Sub editCommentSelectionMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editCommentSelectionMenuItem.Click
        ExecuteAppAction(AppAction.EditCommentSelection)
    End Sub

    Private Sub editCopyMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editCopyMenuItem.Click
        ExecuteAppAction(AppAction.EditCopy)
    End Sub

    Private Sub editCutMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editCutMenuItem.Click
        ExecuteAppAction(AppAction.EditCut)
    End Sub

    Private Sub editDeleteHorizontalWhitespaceMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editDeleteHorizontalWhitespaceMenuItem.Click
        ExecuteAppAction(AppAction.EditDeleteHorizontalWhitespace)
    End Sub

    Private Sub editDeleteMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editDeleteMenuItem.Click
        ExecuteAppAction(AppAction.EditDelete)
    End Sub

    Private Sub editIndentMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editIndentMenuItem.Click
        ExecuteAppAction(AppAction.EditIndent)
    End Sub

    Private Sub editMakeLowercaseMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editMakeLowercaseMenuItem.Click
        ExecuteAppAction(AppAction.EditMakeLowercase)
    End Sub

    Private Sub editMakeUppercaseMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editMakeUppercaseMenuItem.Click
        ExecuteAppAction(AppAction.EditMakeUppercase)
    End Sub

    Private Sub editMarkLineModificationsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editMarkLineModificationsMenuItem.Click
        ' Flips the document's flag directly instead of going through ExecuteAppAction; the
        ' matching check mark is refreshed in editMenuItem_Popup when the menu next opens, not
        ' here.
        editor.Document.LineModificationMarkingEnabled = Not editor.Document.LineModificationMarkingEnabled
    End Sub

    Private Sub editMenuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles editMenuItem.Popup
        ' The Edit menu can open before an editor exists, so the check mark is only synced when
        ' there is a document to read.
        If Not editor Is Nothing Then
            editMarkLineModificationsMenuItem.Checked = editor.Document.LineModificationMarkingEnabled
        End If
    End Sub

    Private Sub editNextBookmarkMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editNextBookmarkMenuItem.Click
        ExecuteAppAction(AppAction.EditNextBookmark)
    End Sub

    Private Sub editOutdentMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editOutdentMenuItem.Click
        ExecuteAppAction(AppAction.EditOutdent)
    End Sub

    Private Sub editPasteMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editPasteMenuItem.Click
        ExecuteAppAction(AppAction.EditPaste)
    End Sub

    Private Sub editPreviousBookmarkMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editPreviousBookmarkMenuItem.Click
        ExecuteAppAction(AppAction.EditPreviousBookmark)
    End Sub

    Private Sub editRedoMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editRedoMenuItem.Click
        ExecuteAppAction(AppAction.EditRedo)
    End Sub

    Private Sub editToggleBookmarkMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editToggleBookmarkMenuItem.Click
        ExecuteAppAction(AppAction.EditToggleBookmark)
    End Sub

    Private Sub editUncommentSelectionMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editUncommentSelectionMenuItem.Click
        ExecuteAppAction(AppAction.EditUncommentSelection)
    End Sub

    Private Sub editUndoMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles editUndoMenuItem.Click
        ExecuteAppAction(AppAction.EditUndo)
    End Sub

    Private Sub fileExitMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fileExitMenuItem.Click
        ' Closing the main form goes through the normal form-closing path instead of ending the
        ' process directly.
        Me.Close()
    End Sub

    Private Sub fileNewMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fileNewMenuItem.Click
        ExecuteAppAction(AppAction.FileNew)
    End Sub

    Private Sub fileOpenMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fileOpenMenuItem.Click
        ExecuteAppAction(AppAction.FileOpen)
    End Sub

    Private Sub filePageSetupMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles filePageSetupMenuItem.Click
        ExecuteAppAction(AppAction.FilePageSetup)
    End Sub

    Private Sub filePrintMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles filePrintMenuItem.Click
        ExecuteAppAction(AppAction.FilePrint)
    End Sub

    Private Sub filePrintPreviewMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles filePrintPreviewMenuItem.Click
        ExecuteAppAction(AppAction.FilePrintPreview)
    End Sub

    Private Sub fileSaveMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fileSaveMenuItem.Click
        ExecuteAppAction(AppAction.FileSave)
    End Sub

    Private Sub fileSaveAsHtmlMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fileSaveAsHtmlMenuItem.Click
        ExecuteAppAction(AppAction.FileSaveAsHtml)
    End Sub

    Private Sub fileSaveAsRtfMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles fileSaveAsRtfMenuItem.Click
        ExecuteAppAction(AppAction.FileSaveAsRtf)
    End Sub

    Private Sub helpAboutMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles helpAboutMenuItem.Click
        ' Shown modally and disposed afterwards, because a form shown with ShowDialog is not
        ' disposed automatically when it closes.
        Dim aboutForm As New frmAbout
        aboutForm.ShowDialog()
        aboutForm.Dispose()
    End Sub

    Private Sub languageCustomMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles languageCustomMenuItem.Click
        ' Language switching goes through LoadXmlLanguageDefinition with a Language value instead
        ' of ExecuteAppAction.
        LoadXmlLanguageDefinition(Language.Custom)
    End Sub

    Private Sub languageLoadFromEncryptedXmlMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub languageNoneMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadXmlLanguageDefinition(Language.None)
    End Sub

    Private Sub languageReparseDocumentMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles languageReparseDocumentMenuItem.Click
        ' Forces the document to be parsed again with its current language, for example after the
        ' language definition has changed.
        editor.Document.Reparse()
    End Sub

    Private Sub outliningHideSelectionMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles outliningHideSelectionMenuItem.Click
        ExecuteAppAction(AppAction.OutliningHideSelection)
    End Sub

    ''' <summary>
    ''' Chooses which Outlining items to show from the current mode. In Manual mode all six are
    ''' visible; in Automatic mode Hide Selection, Stop Hiding Current and Start Automatic are
    ''' hidden; in None mode only Start Automatic and Stop Outlining remain.
    ''' </summary>
    Private Sub outliningMenuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles outliningMenuItem.Popup
        If editor Is Nothing Then
            Return
        End If
        ' The hide-selection and stop-hiding-current items only apply to manually created regions,
        ' so they appear only in Manual mode.
        outliningHideSelectionMenuItem.Visible = (editor.Document.Outlining.Mode = OutliningMode.Manual)
        outliningStartAutomaticOutliningMenuItem.Visible = Not (editor.Document.Outlining.Mode = OutliningMode.Automatic)
        outliningStopHidingCurrentMenuItem.Visible = (editor.Document.Outlining.Mode = OutliningMode.Manual)
        ' Stop Outlining is shown in every mode, including None.
        outliningStopOutliningMenuItem.Visible = True
        outliningToggleAllOutliningMenuItem.Visible = Not (editor.Document.Outlining.Mode = OutliningMode.None)
        outliningToggleOutliningExpansionMenuItem.Visible = Not (editor.Document.Outlining.Mode = OutliningMode.None)
    End Sub

    Private Sub outliningStartAutomaticOutliningMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles outliningStartAutomaticOutliningMenuItem.Click
        ExecuteAppAction(AppAction.OutliningStartAutomaticOutlining)
    End Sub

    Private Sub outliningStopHidingCurrentMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles outliningStopHidingCurrentMenuItem.Click
        ExecuteAppAction(AppAction.OutliningStopHidingCurrent)
    End Sub

    Private Sub outliningStopOutliningMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles outliningStopOutliningMenuItem.Click
        ExecuteAppAction(AppAction.OutliningStopOutlining)
    End Sub

    Private Sub outliningToggleAllOutliningMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles outliningToggleAllOutliningMenuItem.Click
        ExecuteAppAction(AppAction.OutliningToggleAllOutlining)
    End Sub

    Private Sub outliningToggleOutliningExpansionMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles outliningToggleOutliningExpansionMenuItem.Click
        ExecuteAppAction(AppAction.OutliningToggleOutliningExpansion)
    End Sub

    ''' <summary>
    ''' Fills up to five redo entries from the top of the redo stack. GetName(count - k) labels item
    ''' k, so the newest entry is at the highest index. With count = 3, items 1, 2 and 3 show
    ''' GetName(2), GetName(1) and GetName(0), and items 4 and 5 are hidden.
    ''' </summary>
    Private Sub redoNamesMenuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles redoNames.Popup
        If editor Is Nothing Then
            Return
        End If
        Dim count As Integer = editor.Document.UndoRedo.RedoStack.Count
        ' With nothing to redo, the first item stays visible but disabled as a placeholder, so the
        ' submenu is never empty.
        If count = 0 Then
            redoName1MenuItem.Visible = True
            redoName1MenuItem.Enabled = False
            redoName1MenuItem.Text = "(No Actions)"
            redoName2MenuItem.Visible = False
            redoName3MenuItem.Visible = False
            redoName4MenuItem.Visible = False
            redoName5MenuItem.Visible = False
        Else
            redoName1MenuItem.Visible = (count >= 1)
            ' Enabled must be set back to True here, because an earlier popup with an empty stack
            ' may have left item 1 disabled.
            redoName1MenuItem.Enabled = True
            redoName2MenuItem.Visible = (count >= 2)
            redoName3MenuItem.Visible = (count >= 3)
            redoName4MenuItem.Visible = (count >= 4)
            redoName5MenuItem.Visible = (count >= 5)
            If count >= 1 Then
                redoName1MenuItem.Text = editor.Document.UndoRedo.RedoStack.GetName(count - 1)
            End If
            If count >= 2 Then
                redoName2MenuItem.Text = editor.Document.UndoRedo.RedoStack.GetName(count - 2)
            End If
            If count >= 3 Then
                redoName3MenuItem.Text = editor.Document.UndoRedo.RedoStack.GetName(count - 3)
            End If
            If count >= 4 Then
                redoName4MenuItem.Text = editor.Document.UndoRedo.RedoStack.GetName(count - 4)
            End If
            If count >= 5 Then
                redoName5MenuItem.Text = editor.Document.UndoRedo.RedoStack.GetName(count - 5)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Item k calls Redo k times, so choosing an entry redoes every newer action down to and
    ''' including the one named on it; this loop runs once.
    ''' </summary>
    Private Sub redoName1MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles redoName1MenuItem.Click
        For i As Integer = 0 To 0
            editor.Document.UndoRedo.Redo()
        Next
    End Sub

    Private Sub redoName2MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles redoName2MenuItem.Click
        ' Runs twice, for the second entry in the redo list.
        For i As Integer = 0 To 1
            editor.Document.UndoRedo.Redo()
        Next
    End Sub

    Private Sub redoName3MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles redoName3MenuItem.Click
        ' Runs three times, for the third entry.
        For i As Integer = 0 To 2
            editor.Document.UndoRedo.Redo()
        Next
    End Sub

    Private Sub redoName4MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles redoName4MenuItem.Click
        ' Runs four times, for the fourth entry.
        For i As Integer = 0 To 3
            editor.Document.UndoRedo.Redo()
        Next
    End Sub

    Private Sub redoName5MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles redoName5MenuItem.Click
        ' Runs five times, for the fifth and deepest entry shown.
        For i As Integer = 0 To 4
            editor.Document.UndoRedo.Redo()
        Next
    End Sub

    Private Sub searchFindMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles searchFindMenuItem.Click
        ' Opened modeless and not disposed here; the form-level findReplaceOptions object is
        ' passed in each time, so search settings carry over between openings.
        Dim findForm As New FindReplaceForm(Me, editor, findReplaceOptions)
        findForm.Show()
    End Sub

    Private Sub searchGoToLineMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles searchGoToLineMenuItem.Click
        ' Modal with this form as owner, then disposed, because ShowDialog does not dispose the
        ' dialog on close.
        Dim goToForm As New GoToLineForm(editor)
        goToForm.ShowDialog(Me)
        goToForm.Dispose()
    End Sub

    Public Sub SetStatusMessage(ByVal text As String)
        ' Public so that other code can post text to the status bar's message panel.
        messagePanel.Text = text
    End Sub

    Private Sub searchIncrementalSearchMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles searchIncrementalSearchMenuItem.Click
        ' Direction is set before the search starts, so it applies both when activating and when
        ' searching again. The first press turns incremental search on; later presses while it is
        ' active jump to the next match downward.
        editor.SelectedView.FindReplace.IncrementalSearch.SearchUp = False
        If Not editor.SelectedView.FindReplace.IncrementalSearch.Active Then
            editor.SelectedView.FindReplace.IncrementalSearch.Active = True
        Else
            editor.SelectedView.FindReplace.IncrementalSearch.PerformSearch()
        End If
    End Sub

    Private Sub searchReverseIncrementalSearchMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles searchReverseIncrementalSearchMenuItem.Click
        ' Same sequence as the forward search but with SearchUp set to True, so repeated presses
        ' move to earlier matches.
        editor.SelectedView.FindReplace.IncrementalSearch.SearchUp = True
        If Not editor.SelectedView.FindReplace.IncrementalSearch.Active Then
            editor.SelectedView.FindReplace.IncrementalSearch.Active = True
        Else
            editor.SelectedView.FindReplace.IncrementalSearch.PerformSearch()
        End If
    End Sub

    Private Sub toolBar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles toolBar.ButtonClick
        ' Each toolbar button's Tag must hold the exact name of an AppAction member as text;
        ' Enum.Parse throws if the name does not match, and a button with no Tag fails on
        ' ToString.
        Dim action As AppAction = CType(System.Enum.Parse(GetType(AppAction), e.Button.Tag.ToString()), AppAction)
        ExecuteAppAction(action)
    End Sub

    Private Sub toolsHighlightingStyleEditorMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteAppAction(AppAction.ToolsHighlightingStyleEditor)
    End Sub

    Private Sub toolsSingleLineModeDemoMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteAppAction(AppAction.ToolsSingleLineModeDemo)
    End Sub

    ''' <summary>
    ''' Mirror of redoNamesMenuItem_Popup for the undo stack: item k is labelled with
    ''' UndoStack.GetName(count - k), so item 1 names the most recent action. With count = 7, only
    ''' five items are shown, labelled from indexes 6 down to 2.
    ''' </summary>
    Private Sub undoNamesMenuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles undoNames.Popup
        If editor Is Nothing Then
            Return
        End If
        Dim count As Integer = editor.Document.UndoRedo.UndoStack.Count
        ' With an empty undo stack, item 1 becomes a disabled "(No Actions)" placeholder and items
        ' 2 to 5 are hidden.
        If count = 0 Then
            undoName1MenuItem.Visible = True
            undoName1MenuItem.Enabled = False
            undoName1MenuItem.Text = "(No Actions)"
            undoName2MenuItem.Visible = False
            undoName3MenuItem.Visible = False
            undoName4MenuItem.Visible = False
            undoName5MenuItem.Visible = False
        Else
            undoName1MenuItem.Visible = (count >= 1)
            ' Re-enables item 1 in case a previous popup disabled it.
            undoName1MenuItem.Enabled = True
            undoName2MenuItem.Visible = (count >= 2)
            undoName3MenuItem.Visible = (count >= 3)
            undoName4MenuItem.Visible = (count >= 4)
            undoName5MenuItem.Visible = (count >= 5)
            If count >= 1 Then
                undoName1MenuItem.Text = editor.Document.UndoRedo.UndoStack.GetName(count - 1)
            End If
            If count >= 2 Then
                undoName2MenuItem.Text = editor.Document.UndoRedo.UndoStack.GetName(count - 2)
            End If
            If count >= 3 Then
                undoName3MenuItem.Text = editor.Document.UndoRedo.UndoStack.GetName(count - 3)
            End If
            If count >= 4 Then
                undoName4MenuItem.Text = editor.Document.UndoRedo.UndoStack.GetName(count - 4)
            End If
            If count >= 5 Then
                undoName5MenuItem.Text = editor.Document.UndoRedo.UndoStack.GetName(count - 5)
            End If
        End If
    End Sub

    Private Sub undoName1MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles undoName1MenuItem.Click
        ' Item k calls Undo k times, undoing every newer action along with the one named on the
        ' item; this loop runs once.
        For i As Integer = 0 To 0
            editor.Document.UndoRedo.Undo()
        Next
    End Sub

    Private Sub undoName2MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles undoName2MenuItem.Click
        ' Runs twice, for the second entry in the undo list.
        For i As Integer = 0 To 1
            editor.Document.UndoRedo.Undo()
        Next
    End Sub

    Private Sub undoName3MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles undoName3MenuItem.Click
        ' Runs three times, for the third entry.
        For i As Integer = 0 To 2
            editor.Document.UndoRedo.Undo()
        Next
    End Sub

    Private Sub undoName4MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles undoName4MenuItem.Click
        ' Runs four times, for the fourth entry.
        For i As Integer = 0 To 3
            editor.Document.UndoRedo.Undo()
        Next
    End Sub

    Private Sub undoName5MenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles undoName5MenuItem.Click
        ' Runs five times, for the fifth entry shown.
        For i As Integer = 0 To 4
            editor.Document.UndoRedo.Undo()
        Next
    End Sub

    ''' <summary>
    ''' Derives the check marks from the two split positions, treating zero as no split and a
    ''' positive value as a split. Horizontal 120 with vertical 0 checks only Split Horizontally;
    ''' both zero checks only No Splits.
    ''' </summary>
    Private Sub windowMenuItem_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles windowMenuItem.Popup
        If editor Is Nothing Then
            Return
        End If
        windowNoSplitsMenuItem.Checked = (editor.HorizontalSplitPosition = 0) And (editor.VerticalSplitPosition = 0)
        windowSplitFourWayMenuItem.Checked = (editor.HorizontalSplitPosition > 0) And (editor.VerticalSplitPosition > 0)
        windowSplitHorizontallyMenuItem.Checked = (editor.HorizontalSplitPosition > 0) And (editor.VerticalSplitPosition = 0)
        windowSplitVerticallyMenuItem.Checked = (editor.HorizontalSplitPosition = 0) And (editor.VerticalSplitPosition > 0)
    End Sub

    Private Sub windowNoSplitsMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles windowNoSplitsMenuItem.Click
        ExecuteAppAction(AppAction.WindowNoSplits)
    End Sub

    Private Sub windowSplitFourWayMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles windowSplitFourWayMenuItem.Click
        ExecuteAppAction(AppAction.WindowSplitFourWay)
    End Sub

    Private Sub windowSplitHorizontallyMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles windowSplitHorizontallyMenuItem.Click
        ExecuteAppAction(AppAction.WindowSplitHorizontally)
    End Sub

    Private Sub windowSplitVerticallyMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles windowSplitVerticallyMenuItem.Click
        ExecuteAppAction(AppAction.WindowSplitVertically)
    End Sub

    Private Sub toolConsoleMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolConsoleMenuItem.Click
        ' Tool windows are opened through twInitialize, with a twType value naming the window.
        twInitialize(twType.Console, True)
    End Sub

    Private Sub toolPendantMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles toolPendantMenuItem.Click
        twInitialize(twType.Pendant, True)
    End Sub

    Private Sub viewObjectbrowser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewObjectbrowser.Click
        twInitialize(twType.ObjectBrowser, True)
    End Sub

    Private Sub debugToolbarMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteDebugAction(debugAction.debugToolbar)
    End Sub

    Private Sub debugStartBreakMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles debugStartBreakMenuItem.Click
        ' Start-with-break goes through ExecuteAppAction, while the stepping commands below go
        ' through ExecuteDebugAction with a debugAction value.
        ExecuteAppAction(AppAction.debugStartBreak)
    End Sub

    Private Sub debugStartMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles debugStartMenuItem.Click
        ExecuteAppAction(AppAction.DebugStart)
    End Sub

    Private Sub debugStepIntoMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles debugStepIntoMenuItem.Click
        ExecuteDebugAction(debugAction.debugStepInto)
    End Sub

    Private Sub debugStepOverMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles debugStepOverMenuItem.Click
        ExecuteDebugAction(debugAction.debugStepOver)
    End Sub

    Private Sub cmDebugToolbarMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteDebugAction(debugAction.debugToolbar)
    End Sub

    Private Sub cmDebugStartBreakMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmDebugStartBreakMenuItem.Click
        ' The context-menu version also calls UpdateDebugToolBar after the action, which the
        ' main-menu version does not.
        ExecuteAppAction(AppAction.debugStartBreak)
        UpdateDebugToolBar()
    End Sub

    Private Sub cmDebugStartMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmDebugStartMenuItem.Click
        ' As with start-with-break, the toolbar is refreshed after the action has run.
        ExecuteAppAction(AppAction.DebugStart)
        UpdateDebugToolBar()
    End Sub
#End Region

#Region " Editor Events "
    Private Sub editor_AutoReplacePerformed(ByVal sender As Object, ByVal e As AutoReplaceEventArgs) Handles editor.AutoReplacePerformed

        ' Only logs the event to the console; no editor state is changed.
        Console.WriteLine("AutoReplacePerformed: " & e.ToString())

    End Sub

    ''' <summary>
    ''' Supplies the text for a data object: when it carries a file drop, the text becomes the first
    ''' file's path. Dropping three files yields only the first path. Data without a file drop, or
    ''' with an empty file list, leaves e.Text unchanged.
    ''' </summary>
    Private Sub editor_CustomDataObjectText(ByVal sender As Object, ByVal e As CustomDataObjectTextEventArgs) Handles editor.CustomDataObjectText

        Me.WriteLine("Custom DataObject query from " & e.Source.ToString())

        If e.DataObject.GetDataPresent(DataFormats.FileDrop) Then

            Dim o As Object = e.DataObject.GetData(DataFormats.FileDrop)
            ' The FileDrop data is only used when it is an array, so other payloads are ignored.
            If TypeOf (o) Is Array Then

                Dim filePaths As Array = CType(o, Array)
                If (filePaths.Length > 0) Then

                    e.Text = filePaths.GetValue(0).ToString

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs after every document change. The first edit sets IsModified and refreshes the status
    ''' bar once; later edits skip that because the flag is already set.
    ''' </summary>
    Private Sub editor_DocumentTextChanged(ByVal sender As Object, ByVal e As DocumentModificationEventArgs) Handles editor.DocumentTextChanged
        If Not (GPLTrackCurrent.IsModified) Then
            GPLTrackCurrent.IsModified = True
            UpdateStatusBar()
        End If

        ' NumOfLines holds the line count seen after the previous change. Any difference means
        ' lines were added or removed, so breakpoints tied to line numbers are removed. Example: a
        ' 40-line file gets a two-line paste, 42 differs from 40, and the breakpoints are cleared.
        If e.Document.Lines.Count <> GPLTrackCurrent.NumOfLines Then
            If editor.Document.Indicators.Count > 0 Then
                Dim Breaks() As String
                Dim bc As Integer
                bc = 0
                ' Indicator names containing "break" are collected first and cleared in a second
                ' loop, so the Indicators collection is not changed while For Each walks it.
                For Each indicator As Indicator In editor.Document.Indicators
                    If InStr(indicator.Name, "break") > 0 Then
                        ' Grows the array by one slot per match; Breaks stays Nothing when no
                        ' indicator name contains "break", which the check below handles.
                        ReDim Preserve Breaks(bc)
                        Breaks(bc) = indicator.Name
                        bc += 1
                    End If
                Next

                If Not Breaks Is Nothing Then
                    If (Breaks.Length > 0) Then
                        Dim MsgText As String = "Warning, the number of lines in the current file has changed." & ControlChars.NewLine
                        MsgText &= "Break points for this document have been removed."
                        ' The warning is shown before the indicators are removed, and only when at
                        ' least one breakpoint indicator was found.
                        MessageBox.Show(MsgText, "Break Points Removed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        For i As Integer = 0 To bc - 1
                            editor.Document.Indicators.Clear(Breaks(i))
                        Next

                    End If
                End If


                ' Runs whenever the line count changed and the document has any indicators, even
                ' if none of them was a breakpoint.
                BreakPointClear(GPLTrackCurrent.FileName, -1)
            End If
        End If
        ' Stored after every change, including ones that keep the line count, so the next
        ' comparison uses the current count. Typing within a line leaves 42 equal to 42, and
        ' nothing is removed.
        GPLTrackCurrent.NumOfLines = e.Document.Lines.Count

    End Sub
    Public Sub WriteLine(ByVal text As String)
        ' Sends the text to the console, the same output AutoReplacePerformed writes to.
        Console.WriteLine(text)
    End Sub
#End Region
End Class
