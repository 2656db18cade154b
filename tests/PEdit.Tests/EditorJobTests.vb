Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports ActiproSoftware.SyntaxEditor
Imports PEdit
Imports Xunit

' The editor's own jobs, each started from the main window's menu as a user starts it, with no controller.
Public Class EditorJobTests
    ''' <summary>
    ''' One fixed temp folder for every test; each test rewrites the file it opens, so files left
    ''' from earlier runs do not matter.
    ''' </summary>
    Private Shared ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "pedit-editor-jobs")
    ''' <summary>
    ''' Source uses LF endings, and its comment, keyword and string are the spans the colour test
    ''' checks.
    ''' </summary>
    Private Const Source As String = "' demo" & vbLf & "Module Demo" & vbLf & "    Public Sub Main()" & vbLf &
        "        Dim s As String = ""hi""" & vbLf & "    End Sub" & vbLf & "    Sub Other()" & vbLf & "    End Sub" & vbLf & "End Module" & vbLf

    Private Shared Function EditorOf(ByVal frm As pEdit) As SyntaxEditor
        ' The window keeps its active editor in a non-public property named editor, read by
        ' reflection.
        Return CType(GetType(pEdit).GetProperty("editor", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), SyntaxEditor)
    End Function

    Private Shared Function Box(ByVal frm As pEdit) As RichTextBox
        ' The editor's text surface is its first RichTextBox child; selections, colours and key
        ' events go through it.
        Return EditorOf(frm).Controls.OfType(Of RichTextBox)().First()
    End Function

    ' Types text into the editor as the keyboard does: each key press, then its character in the text box.
    Private Shared Sub Type(ByVal frm As pEdit, ByVal text As String)
        For Each c As Char In text
            Dim e As New KeyPressEventArgs(c)
            ControllerJobTests.Raise(Box(frm), "OnKeyPress", e)
            ' A key the editor handled itself is not inserted; any other character replaces the
            ' current selection, as typing does.
            If Not e.Handled Then Box(frm).SelectedText = c
        Next
    End Sub

    ' Rests the mouse on the character at offset and returns the quick info shown under it ("" for none).
    Friend Shared Function QuickInfo(ByVal ed As SyntaxEditor, ByVal offset As Integer) As String
        Dim b As RichTextBox = ed.Controls.OfType(Of RichTextBox)().First()
        ' The tip is the editor's single Label child; Single fails if there are none or several.
        Dim tip As Label = ed.Controls.OfType(Of Label)().Single()
        Dim p As Point = b.GetPositionFromCharIndex(offset)
        ' A window shown or hidden over the X pointer can send the box a late MouseLeave that stops the hover;
        ' the mouse then moves by a pixel and rests again, as a user's would.
        For x As Integer = 2 To 4
            ' Three tries at p.X + 2, 3 and 4, each waiting up to 2 seconds, so a missing tip
            ' costs about 6 seconds before the empty string is returned.
            ControllerJobTests.Raise(b, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, p.X + x, p.Y + 2, 0))
            ControllerJobTests.WaitFor(Function() tip.Visible, 2)
            If tip.Visible Then Return tip.Text
        Next
        Return ""
    End Function

    ' Opens a drop-down list of the toolbar as its button does.
    Private Shared Sub Popup(ByVal menu As ContextMenu)
        ' OnPopup raises the menu's Popup event, so the handlers fill its items without the menu
        ' being drawn.
        GetType(ContextMenu).GetMethod("OnPopup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(menu, {EventArgs.Empty})
    End Sub

    ' Types the file name into the open or save dialog and presses its Open or Save button.
    Private Shared Sub FileDialogAnswers(ByVal answers As ModalAnswerer, ByVal fileName As String)
        answers.OnDialog = Sub(f As Form)
                               ' The file name goes into the editable combo, skipping
                               ' drop-down-list combos, and the button is found by its caption.
                               f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle <> ComboBoxStyle.DropDownList).Text = fileName
                               f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
                           End Sub
    End Sub

    ' Starts the editor and opens a fresh copy of text with File > Open, then hands on the main window.
    Private Shared Sub WithOpenFile(ByVal use As Action(Of pEdit, ModalAnswerer, String), Optional ByVal name As String = "demo.gpl", Optional ByVal text As String = Source)
        ' The file is rewritten from text on every call, so each test starts from the same
        ' content.
        Directory.CreateDirectory(Folder)
        Dim file As String = Path.Combine(Folder, name)
        System.IO.File.WriteAllText(file, text)
        StoreTrialStart(Now.AddDays(-2))
        Dim ran As Boolean = False
        StartupTests.RunMain(DialogResult.No, Sub(frm, answers)
                                                  ' Set before the click because File > Open shows its
                                                  ' dialog modally; clearing OnDialog afterwards keeps
                                                  ' later dialogs from being filled with the file
                                                  ' name.
                                                  FileDialogAnswers(answers, file)
                                                  frm.fileOpenMenuItem.PerformClick()
                                                  answers.OnDialog = Nothing
                                                  ' Lets the opened document finish loading before the
                                                  ' job runs.
                                                  Application.DoEvents()
                                                  use(frm, answers, file)
                                                  ran = True
                                              End Sub)
        ' ran stays False if the window closed before the callback ran.
        Assert.True(ran)
    End Sub

    <Fact>
    Public Sub OpenEditAndSaveALocalFile()
        WithOpenFile(Sub(frm, answers, file)
                         Assert.StartsWith("demo.gpl", frm.DWM.ActiveDocument.Text)
                         Assert.Equal(Source, EditorOf(frm).Document.Text)
                         Box(frm).Select(0, 0)
                         ' Inserted at offset 0, ahead of the first line.
                         Box(frm).SelectedText = "' edited" & vbLf
                         frm.fileSaveMenuItem.PerformClick()
                         ' The file comes back with CR LF endings, the inserted LF included.
                         Assert.Equal("' edited" & vbCrLf & Source.Replace(vbLf, vbCrLf), System.IO.File.ReadAllText(file))
                     End Sub)
    End Sub

    <Fact>
    Public Sub GplIsColouredAndTheDropDownsListAndJumpToModulesAndMethods()
        WithOpenFile(Sub(frm, answers, file)
                         Dim b As RichTextBox = Box(frm)
                         ' Keywords are blue: the first Module is at the start of the second line.
                         b.Select(Source.IndexOf("Module"), 6)
                         Assert.Equal(Color.Blue.ToArgb(), b.SelectionColor.ToArgb())
                         ' The comment, ' demo, is the first six characters and is green.
                         b.Select(0, 6)
                         Assert.Equal(Color.Green.ToArgb(), b.SelectionColor.ToArgb())
                         ' The string with both quotes is four characters and is maroon.
                         b.Select(Source.IndexOf("""hi"""), 4)
                         Assert.Equal(Color.Maroon.ToArgb(), b.SelectionColor.ToArgb())
                         Dim g As GEdit = CType(frm.DWM.ActiveDocument.Child, GEdit)
                         ' Filled directly so the module and method lists can be read at once.
                         g.PEInitCombo()
                         Assert.Equal({"Demo"}, g.cbModule.Items.Cast(Of String)().ToArray())
                         Assert.Equal({"Main", "Other"}, g.cbMethods.Items.Cast(Of String)().ToArray())
                         ' Picking a method moves the caret to the start of its Sub declaration.
                         g.cbMethods.SelectedItem = "Other"
                         Assert.Equal(Source.IndexOf("Sub Other"), EditorOf(frm).Caret.Offset)
                     End Sub)
    End Sub

    <Fact>
    Public Sub SaveAsHtmlAndRtfPreviewSetupAndPrint()
        WithOpenFile(Sub(frm, answers, file)
                         ' Both exports are written beside the executable as export.html and
                         ' export.rtf.
                         Dim exe As String = Path.GetDirectoryName(Application.ExecutablePath)
                         ' Each export is then handed to a viewer; where none opens it (Mono 6.8 says "Access denied"),
                         ' the editor says so and goes on.
                         frm.fileSaveAsHtmlMenuItem.PerformClick()
                         ' The HTML keeps the keyword colour as an inline style, #0000FF for blue.
                         Assert.Contains("<span style=""color: #0000FF"">Module</span>", System.IO.File.ReadAllText(Path.Combine(exe, "export.html")))
                         frm.fileSaveAsRtfMenuItem.PerformClick()
                         Assert.StartsWith("{\rtf1", System.IO.File.ReadAllText(Path.Combine(exe, "export.rtf")))
                         ' Each preview shows the page (white on the preview's grey), before and after a print.
                         Dim previews As New List(Of Boolean)
                         ' Each preview is captured from the screen and its middle column searched
                         ' for a white pixel, which shows a page was drawn; OK closes every
                         ' dialog, preview, page setup and print alike.
                         answers.OnDialog = Sub(f)
                                                Dim preview As PrintPreviewControl = f.Controls.OfType(Of PrintPreviewControl)().FirstOrDefault()
                                                If preview IsNot Nothing Then
                                                    preview.Refresh()
                                                    Using shot As New Bitmap(preview.Width, preview.Height), g As Graphics = Graphics.FromImage(shot)
                                                        g.CopyFromScreen(preview.PointToScreen(Point.Empty), Point.Empty, preview.Size)
                                                        previews.Add(Enumerable.Range(0, preview.Height).Any(Function(y) shot.GetPixel(preview.Width \ 2, y).ToArgb() = Color.White.ToArgb()))
                                                    End Using
                                                End If
                                                f.DialogResult = DialogResult.OK
                                            End Sub
                         frm.filePrintPreviewMenuItem.PerformClick()
                         frm.filePageSetupMenuItem.PerformClick()
                         Dim pages As Integer = 0
                         ' Pages are counted through the editor's own print document.
                         AddHandler EditorOf(frm).PrintSettings.PrintDocument.PrintPage, Sub() pages += 1
                         ' The job count before printing, so one new job can be told apart from
                         ' any already in the queue.
                         Dim jobs As Integer = PrintJobs()
                         frm.filePrintMenuItem.PerformClick()
                         ' The last two dialogs answered are page setup and then print, in that
                         ' order.
                         Assert.Equal({"Page Setup", "Print"}, answers.Seen.Skip(answers.Seen.Count - 2))
                         Assert.Equal(1, pages)
                         Assert.Equal(jobs + 1, PrintJobs())
                         ' A preview after printing still draws its page and adds no job.
                         frm.filePrintPreviewMenuItem.PerformClick()
                         Assert.Equal({True, True}, previews)
                         Assert.Equal(jobs + 1, PrintJobs())
                     End Sub)
    End Sub

    ' The jobs the printer has had (lpstat of CUPS).
    Private Shared Function PrintJobs() As Integer
        Using lpstat As Process = Process.Start(New ProcessStartInfo("lpstat", "-W all -o") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' lpstat -W all -o lists completed and pending jobs alike, one per line, so the count
            ' only grows.
            Return lpstat.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
        End Using
    End Function

    <Fact>
    Public Sub EditingCommandsAndUndoRedoLists()
        WithOpenFile(Sub(frm, answers, file)
                         Dim ed As SyntaxEditor = EditorOf(frm)
                         Dim b As RichTextBox = Box(frm)
                         ' Dim is lowercased, and commenting the selection puts the mark at the
                         ' line start, before the indentation.
                         b.Select(Source.IndexOf("Dim"), 3)
                         frm.editMakeLowercaseMenuItem.PerformClick()
                         frm.editCommentSelectionMenuItem.PerformClick()
                         Assert.Contains("'        dim s", ed.Document.Text)
                         frm.editUncommentSelectionMenuItem.PerformClick()
                         ' Twenty characters from Public run past its line end into the next line,
                         ' so indent and outdent act on both lines, each gaining and then losing a
                         ' tab.
                         b.Select(Source.IndexOf("Public"), 20)
                         frm.editIndentMenuItem.PerformClick()
                         Assert.Contains(vbTab & "        dim s", ed.Document.Text)
                         frm.editOutdentMenuItem.PerformClick()
                         ' The undo list is newest first; undoing down to the fifth entry, Change
                         ' Casing, undoes all five and restores Source.
                         Popup(frm.undoNames)
                         Assert.Equal({"Outdent", "Indent", "Uncomment Lines", "Comment Lines", "Change Casing"},
                                      {frm.undoName1MenuItem.Text, frm.undoName2MenuItem.Text, frm.undoName3MenuItem.Text, frm.undoName4MenuItem.Text, frm.undoName5MenuItem.Text})
                         frm.undoName5MenuItem.PerformClick()
                         Assert.Equal(Source, ed.Document.Text)
                         ' Redo then offers and puts back only the casing change, leaving dim
                         ' lowercase.
                         Popup(frm.redoNames)
                         Assert.Equal("Change Casing", frm.redoName1MenuItem.Text)
                         frm.redoName1MenuItem.PerformClick()
                         ' Uppercased to DIM, cut from its line and pasted at offset 0, ahead of
                         ' the comment.
                         b.Select(Source.IndexOf("Dim"), 3)
                         frm.editMakeUppercaseMenuItem.PerformClick()
                         frm.editCutMenuItem.PerformClick()
                         b.Select(0, 0)
                         frm.editPasteMenuItem.PerformClick()
                         Assert.StartsWith("DIM' demo", ed.Document.Text)
                         ' Two characters before Sub Other is inside its indentation; deleting
                         ' horizontal whitespace there removes the whole run of spaces.
                         b.Select(ed.Document.Text.IndexOf("Sub Other") - 2, 0)
                         frm.editDeleteHorizontalWhitespaceMenuItem.PerformClick()
                         Assert.Contains(vbLf & "Sub Other()", ed.Document.Text)
                         ' The menu item toggles the line number margin, which reads hidden
                         ' afterwards.
                         frm.EditLineNumberMenuItem.PerformClick()
                         Assert.False(ed.LineNumberMarginVisible)
                     End Sub)
    End Sub

    <Fact>
    Public Sub BookmarksToggleNextPreviousAndClear()
        WithOpenFile(Sub(frm, answers, file)
                         Dim ed As SyntaxEditor = EditorOf(frm)
                         ' A selection over lines 2 and 3 marks the line its end is on, and the same toggle unmarks it.
                         Box(frm).Select(Source.IndexOf("Module"), Source.IndexOf("Public") - Source.IndexOf("Module"))
                         frm.editToggleBookmarkMenuItem.PerformClick()
                         Assert.True(ed.Document.Lines(2).Indicators.Contains(BookmarkIndicator.DefaultName))
                         frm.editToggleBookmarkMenuItem.PerformClick()
                         Assert.Equal(0, ed.Document.Indicators.Count)
                         For Each line As Integer In {1, 5}
                             ed.SelectedView.GoToLine(line)
                             frm.editToggleBookmarkMenuItem.PerformClick()
                         Next
                         frm.editNextBookmarkMenuItem.PerformClick()
                         Assert.Equal(1, ed.Caret.Position.Line)
                         frm.editPreviousBookmarkMenuItem.PerformClick()
                         Assert.Equal(5, ed.Caret.Position.Line)
                         frm.editClearBookmarksMenuItem.PerformClick()
                         Assert.Equal(0, ed.Document.Indicators.Count)
                     End Sub)
    End Sub

    <Fact>
    Public Sub FindReplaceAndGoToLineRefusingALinePastTheEnd()
        WithOpenFile(Sub(frm, answers, file)
                         Dim ed As SyntaxEditor = EditorOf(frm)
                         frm.searchFindMenuItem.PerformClick()
                         Dim find As Form = Application.OpenForms.Cast(Of Form)().Single(Function(f) f.Text = "Find and Replace")
                         ' The first text box is the find text and the second the replacement, in
                         ' the form's control order.
                         Dim boxes As TextBox() = find.Controls.OfType(Of TextBox)().ToArray()
                         boxes(0).Text = "Sub"
                         boxes(1).Text = "Function"
                         find.Controls.OfType(Of Button)().First(Function(b) b.Text = "Replace All").PerformClick()
                         find.Close()
                         ' Every Sub becomes Function, those in End Sub included.
                         Assert.Equal(Source.Replace("Sub", "Function"), ed.Document.Text)
                         Dim refused As Boolean = False
                         answers.OnDialog = Sub(f)
                                                Dim go As GoToLineForm = CType(f, GoToLineForm)
                                                ' 99 is past the end of the file, so the first OK is
                                                ' refused and the form stays visible.
                                                go.lineNumberTextBox.Text = "99"
                                                ' Pressed once the answers are back, so that they answer the refusal too.
                                                go.BeginInvoke(Sub()
                                                                   go.okButton.PerformClick()
                                                                   refused = go.Visible
                                                                   go.lineNumberTextBox.Text = "6"
                                                                   go.okButton.PerformClick()
                                                               End Sub)
                                            End Sub
                         frm.searchGoToLineMenuItem.PerformClick()
                         Assert.True(refused)
                         Assert.Contains(answers.Seen, Function(s) s.EndsWith("Please enter a valid line number within the range."))
                         Assert.Equal(5, ed.Caret.Position.Line)
                     End Sub)
    End Sub

    <Fact>
    Public Sub PreferencesAreSavedToTheFileAndReadBack()
        WithOpenFile(Sub(frm, answers, file)
                         answers.OnDialog = Sub(f)
                                                Dim d As dlgPreferences = CType(f, dlgPreferences)
                                                d.txtLogFile.Text = "/tmp/pedit-com.log"
                                                ' Flipped rather than set, so the file must record
                                                ' whatever the flag became, read back from
                                                ' Globals.SoftEstopActive.
                                                d.chkSoftEstop.Checked = Not d.chkSoftEstop.Checked
                                                d.chkShowTool.Checked = False
                                                d.chkShowStatus.Checked = False
                                                d.btnApply.PerformClick()
                                            End Sub
                         frm.PreferecnesMenuItem.PerformClick()
                         ' Both bars are hidden by the applied preferences.
                         Assert.False(frm.toolBar.Visible OrElse frm.statusBar.Visible)
                         ' The dialog's Apply wrote the preferences to this file.
                         Dim saved As String = System.IO.File.ReadAllText(Globals.FilePreferences)
                         Assert.Contains("*logfilename,/tmp/pedit-com.log", saved)
                         Assert.Contains("*softestop," & Globals.SoftEstopActive.ToString(), saved)
                         ' The next start reads the file as the window's constructor does.
                         System.IO.File.WriteAllText(Globals.FilePreferences, saved.Replace("/tmp/pedit-com.log", "/tmp/other.log"))
                         ' LoadPreferences reads the edited file into the settings the dialog
                         ' opens with, so the log name shows /tmp/other.log and both show flags
                         ' False.
                         ProjectModuleMain.LoadPreferences(Globals.FilePreferences)
                         Dim shown As String = Nothing
                         answers.OnDialog = Sub(f)
                                                Dim d As dlgPreferences = CType(f, dlgPreferences)
                                                shown = d.txtLogFile.Text & " " & d.chkShowTool.Checked & d.chkShowStatus.Checked
                                                ' Toolbar and status bar are switched back on, so
                                                ' the window ends as it began.
                                                d.chkShowTool.Checked = True
                                                d.chkShowStatus.Checked = True
                                                d.btnApply.PerformClick()
                                            End Sub
                         frm.PreferecnesMenuItem.PerformClick()
                         Assert.Equal("/tmp/other.log FalseFalse", shown)
                         Assert.True(frm.toolBar.Visible AndAlso frm.statusBar.Visible)
                     End Sub)
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersionAndActivationRefusesAKeyThatIsNotValid()
        WithOpenFile(Sub(frm, answers, file)
                         Dim shown As String() = Nothing
                         answers.OnDialog = Sub(f)
                                                Dim about As frmAbout = CType(f, frmAbout)
                                                shown = {about.Text, about.lblInfo.Text, about.lblBuildDate.Text}
                                                ' Closed once its three texts are read.
                                                f.Close()
                                            End Sub
                         frm.helpAboutMenuItem.PerformClick()
                         Dim v As Version = GetType(pEdit).Assembly.GetName().Version
                         Assert.Equal("About Guidance Development Environment", shown(0))
                         ' Only major and minor are compared; the label may carry more after them.
                         Assert.StartsWith("Version: " & v.Major & "." & v.Minor, shown(1))
                         Assert.Equal("Build Date: " & New AssemblyInfo().BuildDate, shown(2))
                         Dim opened As String = Nothing
                         answers.OnDialog = Sub(f)
                                                opened = f.GetType().Name
                                                f.Controls.Find("txtActivateKey", True)(0).Text = "ABCD-1234-EFGH"
                                                ' The Activate press and the close are posted to run
                                                ' once the dialog's modal loop has started, so the
                                                ' answerer also takes the failure message.
                                                f.BeginInvoke(Sub()
                                                                  CType(f.Controls.Find("btnActivate", True)(0), Button).PerformClick()
                                                                  f.Close()
                                                              End Sub)
                                            End Sub
                         frm.helpProductActivationMenuItem.PerformClick()
                         Assert.Equal("dlgRegister", opened)
                         ' Either failure message passes; the last message is shown if neither
                         ' does.
                         Assert.True(answers.Seen.Last().StartsWith("Activation Failed:") OrElse answers.Seen.Last().StartsWith("Authentication Failed:"), answers.Seen.Last())
                     End Sub)
    End Sub

    <Fact>
    Public Sub TheMotionObjectEditorAddsEditsShowsCodeSavesAndReopensItsObjects()
        WithOpenFile(Sub(frm, answers, gpl)
                         Dim file As String = Path.Combine(Folder, "motion.gpo")
                         ' An empty .gpo file opens as an object tree with only its roots.
                         System.IO.File.WriteAllText(file, "")
                         ' A .gpo file opens from the project manager, whose file edit event the window handles.
                         Dim edit As MethodInfo = GetType(pEdit).GetMethod("plFileEditEvent", BindingFlags.NonPublic Or BindingFlags.Instance)
                         ' Raised as the project manager's file edit event with an empty second
                         ' argument; the reopen below passes the saved text there.
                         edit.Invoke(frm, {file, "", CInt(Globals.Resource.PClocal), False, New String() {}})
                         Dim ed As GplMotionObjectEdit = CType(frm.DWM.ActiveDocument.Child, GplMotionObjectEdit)
                         For Each add As KeyValuePair(Of GplMotionObjectEdit.ObjectType, String) In {
                                 New KeyValuePair(Of GplMotionObjectEdit.ObjectType, String)(GplMotionObjectEdit.ObjectType.MotionLocationRoot, "pick"),
                                 New KeyValuePair(Of GplMotionObjectEdit.ObjectType, String)(GplMotionObjectEdit.ObjectType.MotionProfileRoot, "slow"),
                                 New KeyValuePair(Of GplMotionObjectEdit.ObjectType, String)(GplMotionObjectEdit.ObjectType.MotionFrameRoot, "tool")}
                             ' Each object type's root node is found by its Tag, and Add under it
                             ' takes the new object's name from the prompt dialog.
                             ed.tvObjects.SelectedNode = ed.tvObjects.Nodes.Cast(Of TreeNode)().First(Function(n) CType(n.Tag, GplMotionObjectEdit.ObjectType) = add.Key)
                             answers.OnDialog = Sub(f)
                                                    CType(f, dlgPrompt).txtPrompt.Text = add.Value
                                                    CType(f, dlgPrompt).btnOK.PerformClick()
                                                End Sub
                             ed.AddMenuItem.PerformClick()
                         Next
                         Assert.Contains("Enter Motion Block name:", answers.Seen)
                         ' The profile's name edited in the property grid, which renames its node.
                         ed.tvObjects.SelectedNode = ed.tvObjects.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).Single(Function(n) n.Text = "slow")
                         ' Objects sit one level below the roots; the grid shows the selected
                         ' profile.
                         Dim grid As PropertyGrid = ed.PropertyGrid1
                         Dim item As GridItem = grid.SelectedGridItem
                         ' Walks up to the grid's root item, then looks one category deep for
                         ' ProfileName, counting items without children as themselves.
                         Do Until item.Parent Is Nothing
                             item = item.Parent
                         Loop
                         Dim name As GridItem = item.GridItems.Cast(Of GridItem)().SelectMany(Function(g) If(g.GridItems.Count > 0, g.GridItems.Cast(Of GridItem)(), {g})).Single(Function(g) g.Label = "ProfileName")
                         ' Setting the value through the descriptor raises no grid event, so
                         ' OnPropertyValueChanged is invoked with the old value, slow, which
                         ' renames the node.
                         name.PropertyDescriptor.SetValue(grid.SelectedObject, "fast")
                         GetType(PropertyGrid).GetMethod("OnPropertyValueChanged", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(grid, {New PropertyValueChangedEventArgs(name, "slow")})
                         Assert.Equal("fast", ed.tvObjects.SelectedNode.Text)
                         Dim code As String = Nothing
                         answers.OnDialog = Sub(f)
                                                code = CType(f, dlgViewCode).rtData.Text
                                                CType(f, dlgViewCode).btnClose.PerformClick()
                                            End Sub
                         ' The editor's button shows the generated code in a dialog, read before
                         ' it is closed.
                         ed.Button1.PerformClick()
                         Assert.Contains("fast", code)
                         frm.fileSaveMenuItem.PerformClick()
                         Dim saved As String = System.IO.File.ReadAllText(file)
                         Assert.All({"pick", "fast", "tool"}, Sub(n) Assert.Contains(n, saved))
                         frm.DWM.ActiveDocument.Close()
                         ' Reopened from the saved text, the objects come back in the roots'
                         ' order: location, profile, frame.
                         edit.Invoke(frm, {file, saved, CInt(Globals.Resource.PClocal), False, New String() {}})
                         ed = CType(frm.DWM.ActiveDocument.Child, GplMotionObjectEdit)
                         Assert.Equal({"pick", "fast", "tool"}, ed.tvObjects.Nodes.Cast(Of TreeNode)().SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)()).Select(Function(n) n.Text))
                     End Sub)
    End Sub

    <Fact>
    Public Sub TheObjectBrowserFromTheViewMenuShowsClassesMembersAndDescriptions()
        WithOpenFile(Sub(frm, answers, file)
                         frm.viewObjectbrowser.PerformClick()
                         ' Exactly one tool window holds the object browser.
                         Dim w As ActiproSoftware.DockableWindow.DWToolWindow = frm.DWM.ToolWindows.Cast(Of ActiproSoftware.DockableWindow.DWToolWindow)().Single(Function(t) t.Child.GetType().Name = "ObjectBrowser")
                         Assert.True(w.Child.Visible)
                         Dim tree As TreeView = CType(w.Child.Controls.Find("tvObjects", True)(0), TreeView)
                         Dim location As TreeNode = tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "Location")
                         ' Member nodes begin with the member's name, so Type is matched by
                         ' prefix; selecting it fills the description label.
                         tree.SelectedNode = location.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text.StartsWith("Type"))
                         Assert.Equal("Description: 0 for Cartesian coordinates, 1 for joint angles.", w.Child.Controls.Find("lblDescription", True)(0).Text)
                         ' Each class's members stand under that class, not under a member of the same name.
                         Dim refFrame As TreeNode = tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "RefFrame")
                         ' Members of RefFrame, in this order, stand under the RefFrame class
                         ' node.
                         Assert.Equal({"PalletIndex", "PalletMaxIndex", "PalletOrder", "PalletPitch", "Type"}, refFrame.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
                         ' Location has a member named RefFrame, which has no children of its own.
                         Assert.Empty(location.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "RefFrame").Nodes)
                     End Sub)
    End Sub

    <Fact>
    Public Sub OutliningHidesTheSelectionAndTheWindowSplits()
        WithOpenFile(Sub(frm, answers, file)
                         Dim ed As SyntaxEditor = EditorOf(frm)
                         ' From Main's indented declaration to the indented Sub Other, the
                         ' selection covers all of Main.
                         Box(frm).Select(Source.IndexOf("    Public"), Source.IndexOf("    Sub Other") - Source.IndexOf("    Public"))
                         frm.outliningHideSelectionMenuItem.PerformClick()
                         ' The outlining node found at Dim's offset is the hidden one and reads
                         ' collapsed.
                         Dim node As OutliningNode = ed.Document.Outlining.RootNode.FindNodeRecursive(Source.IndexOf("Dim"))
                         Assert.False(node.Expanded)
                         ' Horizontal split alone, then both splits for four-way, then none, with
                         ' No Splits checked.
                         frm.windowSplitHorizontallyMenuItem.PerformClick()
                         Assert.True(ed.HasHorizontalSplit AndAlso Not ed.HasVerticalSplit)
                         frm.windowSplitFourWayMenuItem.PerformClick()
                         Assert.True(ed.HasHorizontalSplit AndAlso ed.HasVerticalSplit)
                         frm.windowNoSplitsMenuItem.PerformClick()
                         Assert.False(ed.HasHorizontalSplit OrElse ed.HasVerticalSplit)
                         Assert.True(frm.windowNoSplitsMenuItem.Checked)
                     End Sub)
    End Sub

    <Fact>
    Public Sub GoToDefinitionJumpsToAMethodOfTheOpenFile()
        ' Main's body now calls Other(), so there is a use to jump from; the file is opened as
        ' call.gpl with this text.
        Dim text As String = Source.Replace("Dim s As String = ""hi""", "Other()")
        WithOpenFile(Sub(frm, answers, file)
                         Dim ed As SyntaxEditor = EditorOf(frm)
                         ' The caret sits three characters into the call's name.
                         Box(frm).Select(text.IndexOf("Other()") + 3, 0)
                         CType(frm.DWM.ActiveDocument.Child, GEdit).EditorGotoDefinition.PerformClick()
                         ' The selection starts at the Sub keyword of Other's declaration.
                         Assert.Equal(text.IndexOf("Sub Other"), ed.SelectedView.Selection.StartOffset)
                     End Sub, "call.gpl", text)
    End Sub

    <Fact>
    Public Sub MemberListOnADotAndQuickInfoOnAMemberFromClassDef()
        Dim text As String = "Module Demo" & vbLf & "    Sub Main()" & vbLf & "        Dim loc As Location" & vbLf &
            "        loc.Type = 1" & vbLf & "        loc" & vbLf & "    End Sub" & vbLf & "End Module" & vbLf
        WithOpenFile(Sub(frm, answers, file)
                         Dim ed As SyntaxEditor = EditorOf(frm)
                         ' The Dim gives the variable its class, whose members ClassDef.pcs lists.
                         Box(frm).Select(text.IndexOf("loc" & vbLf) + 3, 0)
                         ' The caret is placed right after the bare loc on its own line, and
                         ' typing the dot opens the member list.
                         Type(frm, ".")
                         Dim list As ListBox = ed.Controls.OfType(Of ListBox)().Single()
                         Assert.True(list.Visible)
                         Assert.Contains("Type", list.Items.Cast(Of Object)().Select(Function(i) i.ToString()))
                         ' A letter picks the first member it starts, and Enter puts it in.
                         Type(frm, "T")
                         ' Enter is raised as a key down, closing the list and inserting the
                         ' picked member.
                         ControllerJobTests.Raise(Box(frm), "OnKeyDown", New KeyEventArgs(Keys.Enter))
                         Assert.False(list.Visible)
                         ' The line holds loc.Type followed only by the line end.
                         Assert.Contains("        loc.Type" & vbLf, ed.Document.Text)
                         ' The first Type in the text is in loc.Type = 1, and its tip names the
                         ' member together with its class.
                         Assert.Equal("Location.Type", QuickInfo(ed, text.IndexOf("Type") + 1))
                     End Sub, "members.gpl", text)
    End Sub

    <Fact>
    Public Sub TheLanguageMenuLoadsACustomDefinitionReloadsGplAndReparses()
        Dim custom As String = Path.Combine(Folder, "Custom.xml")
        Directory.CreateDirectory(Folder)
        ' A definition whose one rule colours the word Demo red.
        System.IO.File.WriteAllText(custom, "<Language Key=""Custom""><Words Key=""ReservedWordToken"" Color=""Red"">Demo</Words></Language>")
        WithOpenFile(Sub(frm, answers, file)
                         Dim ed As SyntaxEditor = EditorOf(frm)
                         Dim b As RichTextBox = Box(frm)
                         ' Selects the first occurrence of the word and reads the colour the box
                         ' shows for it.
                         Dim colourOf As Func(Of String, Integer) = Function(word)
                                                                       b.Select(Source.IndexOf(word), word.Length)
                                                                       Return b.SelectionColor.ToArgb()
                                                                   End Function
                         ' The open dialog answers with the custom definition's path.
                         FileDialogAnswers(answers, custom)
                         frm.languageCustomMenuItem.PerformClick()
                         Assert.Equal("Custom", ed.Document.Language.Key)
                         Assert.Equal(Color.Red.ToArgb(), colourOf("Demo"))
                         ' Under the custom language Module is no longer a keyword, so it loses
                         ' its blue.
                         Assert.NotEqual(Color.Blue.ToArgb(), colourOf("Module"))
                         frm.languageGPLMenuItem.PerformClick()
                         Assert.Equal("GPL", ed.Document.Language.Key)
                         Assert.Equal(Color.Blue.ToArgb(), colourOf("Module"))
                         ' Module is blackened by hand and the reparse restores blue, so the
                         ' colours come from the parse, not from the box.
                         b.Select(Source.IndexOf("Module"), 6)
                         b.SelectionColor = Color.Black
                         frm.languageReparseDocumentMenuItem.PerformClick()
                         Assert.Equal(Color.Blue.ToArgb(), colourOf("Module"))
                     End Sub)
    End Sub

    <Fact>
    Public Sub IncrementalSearchFindsAsItIsTyped()
        WithOpenFile(Sub(frm, answers, file)
                         ' The search starts from offset 0.
                         Box(frm).Select(0, 0)
                         frm.searchIncrementalSearchMenuItem.PerformClick()
                         ' Each letter goes through key presses so the search sees it; Oth first
                         ' matches inside Sub Other.
                         Type(frm, "Oth")
                         Assert.Equal(Source.IndexOf("Other"), EditorOf(frm).SelectedView.Selection.StartOffset)
                         Assert.Equal("Incremental Search: Oth", frm.messagePanel.Text)
                         ' Adding q leaves no match, and the status panel says so.
                         Type(frm, "q")
                         Assert.Equal("Incremental Search: Othq (not found)", frm.messagePanel.Text)
                     End Sub)
    End Sub

    <Fact>
    Public Sub TheViewMenuAndHelpContentsShowHiddenToolWindowsAndTheDefaultLayoutShowsThemAll()
        WithOpenFile(Sub(frm, answers, file)
                         Dim windows As ActiproSoftware.DockableWindow.DWToolWindow() = frm.DWM.ToolWindows.Cast(Of ActiproSoftware.DockableWindow.DWToolWindow)().ToArray()
                         ' A tool window counts as shown when its child has a grandparent control.
                         Dim shown As Func(Of ActiproSoftware.DockableWindow.DWToolWindow, Boolean) = Function(w) w.Child.Parent.Parent IsNot Nothing
                         Dim opened As New List(Of String)
                         ' Only visible leaf items, skipping separators and submenus.
                         For Each item As MenuItem In frm.viewMenu.MenuItems.Cast(Of MenuItem)().Where(Function(m) m.Visible AndAlso m.Text <> "-" AndAlso m.MenuItems.Count = 0)
                             ' Every window is hidden before each item, so Single finds just the
                             ' one the click showed.
                             For Each w In windows
                                 w.Hide()
                             Next
                             item.PerformClick()
                             Dim now As ActiproSoftware.DockableWindow.DWToolWindow = windows.Single(shown)
                             Assert.True(now.Active AndAlso now.Child.Visible)
                             opened.Add(now.Text)
                         Next
                         ' The designer hides the Virtual Pendant's item.
                         Assert.Equal(windows.Select(Function(w) w.Text).Where(Function(t) t <> "Virtual Pendant").OrderBy(Function(t) t), opened.OrderBy(Function(t) t))
                         ' Help contents opens the object browser beside the help (which Mono's Help.ShowHelp leaves undone).
                         windows.Single(shown).Hide()
                         ' With the shown window hidden first, Single finds only the window help
                         ' contents brought up.
                         frm.helpContentsMenuItem.PerformClick()
                         Assert.True(windows.Single(shown).Active AndAlso windows.Single(shown).Child.GetType().Name = "ObjectBrowser")
                         ' The default layout shows every tool window.
                         frm.toolLoadDefaultLayout.PerformClick()
                         Assert.All(windows, Sub(w) Assert.True(shown(w), w.Text))
                         ' Hiding the window on top of a panel shows the next one there.
                         windows.Single(Function(w) w.Text = "Robot Control").Hide()
                         ' The object browser becomes visible once Robot Control, above it in the
                         ' same panel, is hidden.
                         Assert.True(windows.Single(Function(w) w.Text = "GPL Object Browser").Child.Visible)
                     End Sub)
    End Sub
End Class
