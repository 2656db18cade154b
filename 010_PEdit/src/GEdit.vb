' The form pairs a syntax editor with two drop-down lists: one of modules, and one of the Sub and
' Function names inside the chosen module. Both lists are built by scanning the editor's token
' stream for keywords. Each name is stored as a CursorIndex with a character offset and a stream
' index, in ModuleList or MethodList. Picking a method then moves the caret to that offset.
' PEInitCombo must run the three scans in order, because getFirstModule sets cbModule.Text and
' setMethods reads that text and looks it up in ModuleList. Context-menu handlers pass editing
' commands to the editor, and two events hand a dotted name or the selected text to listeners.
Option Strict On
Option Explicit On 

Imports System.ComponentModel
Imports System.IO
Imports System.Web
Partial Public Class GEdit

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' getFirstModule must come first, since setMethods finds its module by the combo text.
    ''' setModules must come before setMethods, which exits quietly when the name is not yet in
    ''' ModuleList.
    ''' </summary>
    Public Sub PEInitCombo()
        getFirstModule()
        setModules()
        setMethods(True)
    End Sub

    ''' <summary>
    ''' These lists run parallel to the combo items and are cleared and rebuilt on every scan.
    ''' Duplicate names are kept, but lookups by name always return the first match.
    ''' </summary>
    Public ModuleList As New ArrayList()
    Public MethodList As New ArrayList()

    ''' <summary>
    ''' Walks the whole document and, for each Module keyword, records the first identifier-like
    ''' token after it. The entry stores the keyword's start offset as its jump target. It also
    ''' stores the stream position just past the keyword, so that setMethods can resume scanning
    ''' inside that module.
    ''' </summary>
    Private Sub setModules()
        Dim tokenString As String

        cbModule.Items.Clear()
        ModuleList.Clear()
        Dim stream As ActiproSoftware.SyntaxEditor.TokenStream
        ' The stream is opened at the token under the selection start, but its Position is reset
        ' to 1 right after, so the scan does not depend on where the selection is.
        stream = SyntaxEditor1.Document.GetTokenStream(SyntaxEditor1.Document.Tokens.IndexOf(SyntaxEditor1.SelectedView.Selection.FirstOffset))
        stream.Position = 1
        tokenString = String.Empty
        ' Position 0 serves as the stop signal; the end-of-document token sets it.
        While stream.Position > 0
            Dim temptoken As ActiproSoftware.SyntaxEditor.Token
            temptoken = stream.Read()
            Select Case temptoken.Key
                Case "EndOfDocumentToken"
                    stream.Position = 0
                Case "ModuleReservedWordToken"
                    Dim startoff As Integer
                    Dim nextindex As Integer
                    Dim done As Boolean
                    startoff = temptoken.StartOffset
                    ' Saved before the inner loop reads ahead to the name, so the stored index
                    ' still points just after the Module keyword.
                    nextindex = stream.Position
                    done = False
                    While done = False
                        temptoken = stream.Read()
                        Select Case temptoken.Key
                            Case "IdentifierToken", "NativeTypeToken", "ClassNameToken"
                                Dim tempCursorInfo As New CursorIndex
                                tempCursorInfo.Name = temptoken.Text
                                tempCursorInfo.Offset = startoff
                                tempCursorInfo.StreamIndex = nextindex
                                ModuleList.Add(tempCursorInfo)
                                cbModule.Items.Add(temptoken.Text)
                                done = True
                                Exit While
                            Case "EndOfDocumentToken"
                                done = True
                        End Select
                    End While

            End Select
        End While
    End Sub

    ''' <summary>
    ''' Resumes at the chosen module's saved stream index and collects every Sub or Function name
    ''' until the next Module or End Module keyword. With updateDefault True the method box is
    ''' cleared and then shows the first name found. With False, as on drop-down, the text the user
    ''' sees is kept.
    ''' </summary>
    Private Sub setMethods(ByVal updateDefault As Boolean)
        Dim tokenString As String
        Dim moduleName As String

        moduleName = CType(cbModule.Text, String)

        ' With no module selected or found, the method list is left as it was.
        If moduleName.Length = 0 Then Exit Sub

        Dim tempModIndex As CursorIndex
        tempModIndex = GetCursorInfo(moduleName, ModuleList)
        If tempModIndex Is Nothing Then Exit Sub

        Dim stream As ActiproSoftware.SyntaxEditor.TokenStream
        stream = SyntaxEditor1.Document.GetTokenStream(SyntaxEditor1.Document.Tokens.IndexOf(SyntaxEditor1.SelectedView.Selection.FirstOffset))
        stream.Position = tempModIndex.StreamIndex
        tokenString = String.Empty

        MethodList.Clear()
        cbMethods.Items.Clear()
        If updateDefault = True Then cbMethods.Text = ""

        ' Holds the start of a Public or Private keyword on the current line, so the jump target
        ' is the start of the whole declaration. For "Public Sub Foo" the offset of "Public" is
        ' stored rather than that of "Sub". It is reset at each line end so a modifier from an
        ' earlier line is never used.
        Dim pubOffset As Integer = 0

        While stream.Position > 0
            Dim temptoken As ActiproSoftware.SyntaxEditor.Token
            temptoken = stream.Read()
            Select Case temptoken.Key
                Case "EndOfDocumentToken"
                    stream.Position = 0
                Case "LineTerminatorToken"
                    pubOffset = 0
                Case "ReservedWordToken"
                    If temptoken.Text.ToLower = "public" Or temptoken.Text.ToLower = "private" Then
                        pubOffset = temptoken.StartOffset
                    End If
                ' Reaching another module's keyword or End Module ends this module's method scan.
                Case "ModuleReservedWordToken", "EndModuleReservedWordToken"
                    stream.Position = 0
                Case "SubReservedWordToken", "FunctionReservedWordToken"
                    Dim startoff As Integer
                    Dim nextindex As Integer
                    Dim done As Boolean
                    startoff = temptoken.StartOffset
                    nextindex = stream.Position
                    done = False
                    While done = False
                        temptoken = stream.Read()
                        Select Case temptoken.Key
                            Case "IdentifierToken", "ClassNameToken"
                                Dim tempCursorInfo As New CursorIndex
                                tempCursorInfo.Name = temptoken.Text
                                ' A value of 0 means no modifier was seen on this line, so the Sub
                                ' or Function keyword's own offset is used.
                                If pubOffset <> 0 Then
                                    tempCursorInfo.Offset = pubOffset
                                    pubOffset = 0
                                Else
                                    tempCursorInfo.Offset = startoff
                                End If
                                tempCursorInfo.StreamIndex = nextindex
                                MethodList.Add(tempCursorInfo)
                                cbMethods.Items.Add(temptoken.Text)
                                ' Only the first method found becomes the default, because later
                                ' names see a non-empty text.
                                If updateDefault = True Then If cbMethods.Text = "" Then cbMethods.Text = temptoken.Text
                                done = True
                                Exit While
                            ' A module boundary met before the method name ends the whole scan,
                            ' not just the inner loop.
                            Case "EndModuleReservedWordToken", "ModuleReservedWordToken"
                                Exit Sub
                            Case "EndOfDocumentToken"
                                done = True
                        End Select
                    End While

            End Select
        End While
    End Sub

    ''' <summary>
    ''' Finds the name after the first Module keyword and puts it in cbModule only when the box is
    ''' empty, so a module the user already chose survives. A Module keyword with no name before the
    ''' document end sets "none". With no Module keyword at all, the text is left unchanged.
    ''' </summary>
    Private Sub getFirstModule()
        Dim tokenString As String
        Dim stream As ActiproSoftware.SyntaxEditor.TokenStream
        stream = SyntaxEditor1.Document.GetTokenStream(SyntaxEditor1.Document.Tokens.IndexOf(SyntaxEditor1.SelectedView.Selection.FirstOffset))
        stream.Position = 1
        tokenString = String.Empty
        While stream.Position > 0
            Dim temptoken As ActiproSoftware.SyntaxEditor.Token
            temptoken = stream.Read()
            Select Case temptoken.Key
                Case "EndOfDocumentToken"
                    stream.Position = 0
                Case "ModuleReservedWordToken"
                    Dim startoff As Integer
                    startoff = temptoken.StartOffset
                    Dim done As Boolean
                    done = False
                    While done = False
                        temptoken = stream.Read()
                        Select Case temptoken.Key
                            Case "IdentifierToken", "NativeTypeToken", "ClassNameToken"
                                If cbModule.Text = "" Then
                                    cbModule.Text = temptoken.Text
                                Else
                                    Exit Sub
                                End If
                                Return
                            Case "EndOfDocumentToken"
                                cbModule.Text = "none"
                                Return
                        End Select
                    End While

            End Select
        End While
    End Sub

    ''' <summary>
    ''' Splits the panel between the two combos with a gap. For a width of 400, half is 190, so each
    ''' combo is 190 wide and cbMethods starts at 210, ending at the panel's edge.
    ''' </summary>
    Private Sub pnlCombo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlCombo.Resize
        Dim half As Integer

        half = CInt((pnlCombo.Size.Width / 2) - 10)
        cbModule.Width = half
        cbMethods.Width = half
        cbMethods.Left = half + 20

    End Sub

    ''' <summary>
    ''' Returns a character offset, not a line number, found by a case-insensitive name match. An
    ''' unknown name gives 0, which sends the caret to the start of the document.
    ''' </summary>
    Private Function GetLineNumber(ByVal Name As String, ByVal searchArray As ArrayList) As Integer
        For Each ObjClass As CursorIndex In searchArray
            If ObjClass.Name.ToLower = Name.ToLower Then
                Dim found As Integer

                found = ObjClass.Offset

                Return found
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Case-insensitive match; returns the first entry with that name, or Nothing when none
    ''' matches.
    ''' </summary>
    Private Function GetCursorInfo(ByVal Name As String, ByVal searchArray As ArrayList) As CursorIndex
        For Each ObjClass As CursorIndex In searchArray
            If ObjClass.Name.ToLower = Name.ToLower Then
                Dim found As CursorIndex

                found = ObjClass

                Return found
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A new module means new methods, and the first one becomes the default.
    ''' </summary>
    Private Sub cbModule_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbModule.SelectedIndexChanged
        setMethods(True)
    End Sub

    ''' <summary>
    ''' Rescanning on each drop-down lets the list reflect edits made since the last scan.
    ''' </summary>
    Private Sub cbModule_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbModule.DropDown
        setModules()
    End Sub

    Private Sub SyntaxEditor1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyntaxEditor1.Click

    End Sub

    ''' <summary>
    ''' Moves the caret to the stored offset of the chosen method, scrolls it into view and returns
    ''' focus to the editor.
    ''' </summary>
    Private Sub cbMethods_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMethods.SelectedIndexChanged
        Dim lineNumber As Integer
        lineNumber = GetLineNumber(CType(cbMethods.SelectedItem, String), MethodList)
        SyntaxEditor1.Caret.Offset = lineNumber
        SyntaxEditor1.SelectedView.ScrollToCaret()
        SyntaxEditor1.Focus()
    End Sub

    ''' <summary>
    ''' Rescans for current edits but keeps the shown method text, since updateDefault is False.
    ''' </summary>
    Private Sub cbMethods_DropDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbMethods.DropDown
        setMethods(False)
    End Sub

    ''' <summary>
    ''' Discarding key input for both combos means their text changes only by picking from the list.
    ''' </summary>
    Private Sub cbMethods_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbMethods.KeyPress, cbModule.KeyPress
        e.Handled = True
    End Sub

    Private Sub cbMethods_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbMethods.KeyDown, cbModule.KeyDown
        e.Handled = True
    End Sub

    Private Sub EditorUndoMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditorUndoMenuItem.Click
        SyntaxEditor1.Document.UndoRedo.Undo()
    End Sub

    Private Sub EditorRedoMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditorRedoMenuItem.Click
        SyntaxEditor1.Document.UndoRedo.Redo()
    End Sub

    Private Sub EditorCutMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditorCutMenuItem.Click
        SyntaxEditor1.SelectedView.CutToClipboard()
    End Sub

    Private Sub EditorCopyMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditorCopyMenuItem.Click
        SyntaxEditor1.SelectedView.CopyToClipboard()
    End Sub

    Private Sub EditorPasteMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditorPasteMenuItem.Click
        SyntaxEditor1.SelectedView.PasteFromClipboard()
    End Sub

    Private Sub EditorDeleteMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditorDeleteMenuItem.Click
        SyntaxEditor1.SelectedView.Delete()
    End Sub

    Private Sub EditorSelectAllMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditorSelectAllMenuItem.Click
        SyntaxEditor1.SelectedView.Selection.SelectAll()
    End Sub

    ''' <summary>
    ''' Undo and Redo are enabled each time the menu opens, matching the current undo history.
    ''' </summary>
    Private Sub cmEditor_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmEditor.Popup
        EditorUndoMenuItem.Enabled = SyntaxEditor1.Document.UndoRedo.CanUndo
        EditorRedoMenuItem.Enabled = SyntaxEditor1.Document.UndoRedo.CanRedo
    End Sub

    ''' <summary>
    ''' Walks backward from the token at the selection end to build a dotted name, skipping argument
    ''' lists. A close parenthesis lowers the parens depth and its matching open parenthesis raises
    ''' it again. An open parenthesis with no pending close, any punctuation other than a single
    ''' ".", or any other token at depth 0 stops the walk, and so does a line end. For text such as
    ''' foo(1).bar the argument is skipped and the name becomes foo.bar.
    ''' </summary>
    Private Sub EditorGotoDefinition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditorGotoDefinition.Click
        Dim Selection As String
        Dim parens As Integer
        Dim objects As Integer
        Dim stream As ActiproSoftware.SyntaxEditor.TokenStream

        Dim streamPos As Integer

        streamPos = 0

        stream = SyntaxEditor1.Document.GetTokenStream(SyntaxEditor1.Document.Tokens.IndexOf(SyntaxEditor1.SelectedView.Selection.EndOffset))
        ' The position at the selection end is captured before any reading, and it is what the
        ' event reports.
        streamPos = stream.Position

        Dim temptoken As ActiproSoftware.SyntaxEditor.Token
        temptoken = stream.Read()

        Selection = String.Empty

        objects = 0
        parens = 0
        While stream.Position > 0
            temptoken = stream.ReadReverse()
            Select Case temptoken.Key
                Case "IdentifierToken", "NativeTypeToken", "ClassNameToken"
                    If parens = 0 Then Selection = temptoken.Text + Selection
                Case "PunctuationToken"
                    If parens = 0 Then
                        If temptoken.Length = 1 And temptoken.Text = "." Then
                            Selection = temptoken.Text + Selection
                            objects = objects + 1
                        Else
                            stream.Position = 0
                        End If
                    End If
                Case "CloseParenthesisToken"
                    parens = parens - 1
                Case "OpenParenthesisToken"
                    If parens < 0 Then
                        parens = parens + 1
                    Else
                        stream.Position = 0
                    End If
                Case "LineTerminatorToken"
                    Exit While
                Case Else
                    If parens = 0 Then
                        stream.Position = 0
                    Else
                        ' Tokens inside an argument list are not added to the name; their keys are
                        ' only written to the console.
                        Console.WriteLine(temptoken.Key)
                    End If
            End Select
        End While

        ' The event is raised only when at least one name token was collected.
        If Selection.Length > 0 Then
            RaiseEvent GPLEditorGotoDef(Selection, streamPos)
        End If
    End Sub

    ''' <summary>
    ''' Listeners receive the dotted name built by EditorGotoDefinition_Click and the stream
    ''' position where its walk started.
    ''' </summary>
    Public Event GPLEditorGotoDef(ByVal FullName As String, ByVal StreamPos As Integer)
    Public Event GPLEditorEvaluator(ByVal Selection As String)
    ''' <summary>
    ''' The selected text is passed as it stands, so it may be empty when nothing is selected.
    ''' </summary>
    Private Sub EditorEvaluatorMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditorEvaluatorMenuItem.Click
        RaiseEvent GPLEditorEvaluator(SyntaxEditor1.SelectedView.SelectedText)
    End Sub
End Class
