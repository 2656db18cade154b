' Handles the editor control's events for the pEdit form: it sets up the GPL language, keeps the
' undo/redo controls and status bar current, reports incremental search progress, and draws
' breakpoint and debug indicators. Hover tooltips have two paths, chosen by the document's
' ReadOnly flag. In a debug session the expression under the mouse is rebuilt from the token
' stream and its value is fetched through gComm.VariableShow. In edit mode the qualified name is
' passed to editor_GetDefinition. CheckForInvalidChar escapes returned values before they go into
' tooltip markup. Breakpoints are named per line and are only allowed when GPLTrackCurrent's
' origin is CFileMemory.
Imports Microsoft.VisualBasic 'Visual Basic Namespace
Imports System.ComponentModel
Imports System.IO 'File System I/O
Imports System.Text 'For encoding
Imports System.Net.Sockets
Imports ActiproSoftware.SyntaxEditor 'Editor control
Imports ActiproSoftware.Shared '.NET Framework Additions
Imports ActiproSoftware.UIStudio.Docking 'Docking window interface
Imports System.Web 'For tooltip encoding
' Extend the pEdit class
Partial Class pEdit
    Inherits System.Windows.Forms.Form

#Region "Members"
#Region " Component Designer generated Declarations "
#End Region
#Region "Data"
#End Region

#End Region

#Region "Event Handlers"
#Region "Syntax Editor"
    ' Called before the document notifies all views that the syntax language as been loaded
    Private Sub editor_DocumentSyntaxLanguageLoaded(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.SyntaxLanguageEventArgs) Handles editor.DocumentSyntaxLanguageLoaded
        ' The typo corrections are added only to the GPL language, so other loaded languages keep
        ' their own auto-replace lists.
        If e.Language.Key = "GPL" Then
            e.Language.AutoReplace.AddRange(New AutoReplaceEntry() {New AutoReplaceEntry("itn", "int"), New AutoReplaceEntry("fro", "for"), New AutoReplaceEntry("stirng", "string")})
        End If
        ' The collection the loaded language belongs to is logged as a diagnostic line and does
        ' not affect the editor.
        Dim langCollection As SyntaxLanguageCollection = SyntaxLanguage.GetLanguageCollection(e.Language)
        WriteLine("DocumentSyntaxLanguageLoaded: " + langCollection.ToString())
    End Sub
    ' Called before the document notifies all views that the syntax language is being loaded
    Private Sub editor_DocumentSyntaxLanguageLoading(ByVal sender As Object, ByVal e As SyntaxLanguageEventArgs) Handles editor.DocumentSyntaxLanguageLoading
        ' The semantic parser has to be attached while the language is loading, before views are
        ' told about it. Languages other than GPL keep whatever parser they already had.
        Select Case e.Language.Key
            Case "GPL"
                e.Language.SemanticParser = New SemanticVBDotNetParser()
            Case Else
        End Select
    End Sub
    ' Called when the undo/redo state of the document has changed
    Private Sub editor_DocumentUndoRedoStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editor.DocumentUndoRedoStateChanged
        ' Each state is applied to both the menu item and the toolbar button, so the two stay in
        ' step after every edit, undo or redo.
        editUndoMenuItem.Enabled = editor.Document.UndoRedo.CanUndo
        editUndoButton.Enabled = editor.Document.UndoRedo.CanUndo
        editRedoMenuItem.Enabled = editor.Document.UndoRedo.CanRedo
        editRedoButton.Enabled = editor.Document.UndoRedo.CanRedo
    End Sub
    ' Called incremental search event occurs
    Private Sub editor_IncrementalSearch(ByVal sender As Object, ByVal e As IncrementalSearchEventArgs) Handles editor.IncrementalSearch
        Select Case e.EventType
            Case IncrementalSearchEventType.Activated
                Exit Select
            Case IncrementalSearchEventType.Search
                ' An empty search string is counted as found, so "(not found)" is added only when
                ' there is text and the result set is empty.
                If editor.SelectedView.FindReplace.IncrementalSearch.FindText.Length = 0 Or e.ResultSet.Count > 0 Then
                    Dim Msg As String = "Incremental Search: " + editor.SelectedView.FindReplace.IncrementalSearch.FindText
                    ' The direction is shown as a prefix, e.g. "Reverse Incremental Search: foo
                    ' (not found)" for an upward search with no match.
                    If editor.SelectedView.FindReplace.IncrementalSearch.SearchUp = True Then Msg = "Reverse " + Msg
                    SetStatusMessage(Msg)
                Else
                    Dim Msg As String = "Incremental Search: " + editor.SelectedView.FindReplace.IncrementalSearch.FindText + " (not found)"
                    If editor.SelectedView.FindReplace.IncrementalSearch.SearchUp = True Then Msg = "Reverse " + Msg
                    SetStatusMessage(Msg)
                End If
            Case IncrementalSearchEventType.Deactivated
                ' Ending the search returns the status bar to its idle text. Activation and
                ' ignored characters leave the message unchanged.
                SetStatusMessage("Ready")
            Case IncrementalSearchEventType.CharacterIgnored
                Exit Select
            Case Else
        End Select
    End Sub
    ' Display the debug cursor and scroll if needed to view it
    Private Sub EditorSetDebugCursor(ByVal Line As Integer)
        ' The line must be a valid zero-based index. With 5 lines, 0 to 4 are accepted and 5 goes
        ' to the error branch.
        If Line >= 0 And editor.Document.Lines.Count > Line Then
            ' The old "debug" indicator is cleared first, so at most one debug cursor is shown at
            ' a time.
            editor.Document.Indicators.Clear("debug")
            Dim debugPosition As New GPLDebugIndicator("debug", 10)
            editor.Document.Indicators.Add(debugPosition, Line)
            Dim tempPosition As Position
            ' Only the line is set and the character is left at its default, so the caret is
            ' placed at the start of the debug line before scrolling to it.
            tempPosition.Line = CInt(Line)
            Dim offset As Integer = editor.Document.PositionToOffset(tempPosition)
            editor.Caret.Offset = offset
            editor.SelectedView.ScrollToCaret()
        Else
            System.Console.WriteLine("Editor Set Debug Cursor Error Line index out of range ")
        End If
    End Sub
    Private Sub editor_IndicatorMarginClick(ByVal sender As Object, ByVal e As IndicatorMarginClickEventArgs) Handles editor.IndicatorMarginClick
        ' A margin click on a file of any other origin is ignored silently. A direct call to
        ' BreakPointToggle shows a warning instead.
        If GPLTrackCurrent.OriginIs = Globals.Resource.CFileMemory Then
            Dim lineNumber As Integer = e.LineIndex
            BreakPointToggle(lineNumber)
        End If
    End Sub
    ''' <summary>
    ''' Takes the line index as Object and converts it with CType, so callers may pass any value
    ''' convertible to Integer.
    ''' </summary>
    Private Sub BreakPointToggle(ByVal lineNumber As Object)
        If GPLTrackCurrent.OriginIs = Globals.Resource.CFileMemory Then
            Dim li As Integer = CType(lineNumber, Integer)
            Dim found As Boolean = False
            ' Breakpoint indicators are named "break" plus their line index, so a breakpoint on a
            ' line is found by name and not by position.
            For Each indicator As LineIndicator In editor.Document.Indicators
                If indicator.Name.ToLower = "break" + CStr(li) Then
                    found = True
                    Exit For
                End If
            Next
            If found = True Then
                ' The indicator is removed before BreakPointClear is called, and it is removed
                ' whatever BreakPointClear does.
                editor.Document.Indicators.Clear("break" + CStr(li))
                BreakPointClear(GPLTrackCurrent.FileName, CStr(li))
            Else
                ' The indicator is only added when BreakPointSet returns True, so the margin shows
                ' only breakpoints the set call accepted.
                If BreakPointSet(GPLTrackCurrent.FileName, CStr(li)) = True Then
                    Dim breakPosition As New GPLBreakPointIndicator("break" + CStr(li), 10)
                    editor.Document.Indicators.Add(breakPosition, li)
                End If
            End If
        Else
            MessageBox.Show("Break points can only be used on files that are resident on the controllers memory.", "Not allowed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub
    Private Sub editor_IntelliPromptQuickInfoRequested(ByVal sender As Object, ByVal e As IntelliPromptQuickInfoEventArgs) Handles editor.IntelliPromptQuickInfoRequested

        Try
            If editor.Document.ReadOnly = True Then 'Handle editor in Debug Session
                ' With no active communication session there is no value to show, so no tooltip
                ' text is set.
                If gComm.IsActive = False Then Exit Sub
                Dim lang As SyntaxLanguage = e.Token.Language
                Select Case lang.Key
                    Case "GPL"
                        If e.Token.Key = "IdentifierToken" Then
                            ' The token stream starts at the token index found for the hovered
                            ' token's end offset. That position is saved so the forward scan can
                            ' restart from it.
                            Dim t As TokenStream = editor.Document.GetTokenStream(editor.Document.Tokens.IndexOf(e.Token.EndOffset))
                            Dim s As String = e.Token.Text
                            Dim i As Integer = 0
                            Dim ParCnt As Integer = 0
                            Dim position As Integer = t.Position
                            Dim WkToken As Token
                            ' Walks backward to build the full expression. Setting t.Position to 0
                            ' ends the loop, and a line terminator also stops it. ParCnt goes
                            ' negative inside a bracketed part, and everything there is kept. For
                            ' example, walking back from y over x ( 1 ) . y gives "x(1).y".
                            Do While t.Position > 0
                                WkToken = t.ReadReverse
                                Select Case WkToken.Key
                                    Case "IdentifierToken", "NativeTypeToken"
                                        s = WkToken.Text + s
                                    Case "PunctuationToken"
                                        If ParCnt = 0 Then
                                            If (WkToken.Length = 1) And (WkToken.Text = ".") Then
                                                s = WkToken.Text + s
                                                i = i + 1
                                            Else
                                                ' Any punctuation other than a single "." outside
                                                ' brackets ends the expression.
                                                t.Position = 0
                                            End If
                                        Else
                                            s = WkToken.Text + s
                                        End If
                                    Case "CloseParenthesisToken"
                                        s = WkToken.Text + s
                                        ParCnt = ParCnt - 1
                                    Case "OpenParenthesisToken"
                                        If ParCnt < 0 Then
                                            s = WkToken.Text + s
                                            ParCnt = ParCnt + 1
                                        Else
                                            ' An opening parenthesis with no pending close belongs
                                            ' to an enclosing call, so the walk stops there.
                                            t.Position = 0
                                        End If
                                    Case "LineTerminatorToken"
                                        Exit Do
                                    Case Else
                                        If ParCnt < 0 Then
                                            s = WkToken.Text + s
                                        Else
                                            t.Position = 0
                                        End If
                                End Select
                            Loop
                            ' The forward scan restarts from the saved position. The second token
                            ' read is tested for "(" so that a following index or argument list is
                            ' appended.
                            ParCnt = 0
                            t.Position = position
                            WkToken = t.Read
                            WkToken = t.Read
                            If (WkToken.Key = "OpenParenthesisToken") Then
                                ParCnt = ParCnt + 1
                                s = s + WkToken.Text
                                ' Appends tokens until the parenthesis opened above is balanced:
                                ' ParCnt reaching 0 sets Position to 0 and ends the loop. Outside
                                ' brackets, any other token stops it.
                                Do While t.Position > 0
                                    WkToken = t.Read
                                    Select Case WkToken.Key
                                        Case "IdentifierToken", "NativeTypeToken"
                                            s = s + WkToken.Text
                                        Case "PunctuationToken"
                                            If ParCnt = 0 Then
                                                t.Position = 0
                                            Else
                                                s = s + WkToken.Text
                                            End If
                                        Case "CloseParenthesisToken"
                                            s = s + WkToken.Text
                                            ParCnt = ParCnt - 1
                                            If ParCnt = 0 Then
                                                t.Position = 0
                                            End If
                                        Case "OpenParenthesisToken"
                                            s = s + WkToken.Text
                                            ParCnt = ParCnt + 1
                                        Case "LineTerminatorToken"
                                            Exit Do
                                        Case Else
                                            If ParCnt > 0 Then
                                                s = s + WkToken.Text
                                            Else
                                                t.Position = 0
                                            End If
                                    End Select
                                Loop
                            End If
                            Dim sName As String = s
                            ' The selected cbThreads entry is run through GetSelectedName, and the
                            ' result is passed with the expression to VariableShow.
                            Dim sVariableValue As String = GetSelectedName(CType(cbThreads.SelectedItem, String))
                            Dim Message As New TcpGplEdit.Communications.VariableObj
                            Message = gComm.VariableShow(sVariableValue, sName, 0)
                            ' A non-negative status code means a value came back. Otherwise the
                            ' tooltip shows the status description instead.
                            If Message.objStatusCode >= 0 Then
                                Dim sTemp As String = ""
                                ' Elements that are Nothing are skipped. Each of the others is
                                ' escaped in tooltip mode, which turns carriage returns into <br/>
                                ' and control or special characters into brace codes.
                                For i = 0 To Message.objVariableValue.Length - 1
                                    If Message.objVariableValue(i) IsNot Nothing Then
                                        sTemp = sTemp + CheckForInvalidChar(Message.objVariableValue(i), chrMode.tooltip)
                                    End If
                                Next i
                                ' Tooltip text is read as markup, so the value is encoded
                                ' before it is displayed, keeping the inserted line breaks.
                                sTemp = HttpUtility.HtmlAttributeEncode(sTemp).Replace("&lt;br/>", "<br/>")
                                ' HtmlAttributeEncode turns "<" into "&lt;" but leaves ">", which
                                ' is why the Replace above matches "&lt;br/>".
                                e.ToolTipText = sTemp
                            Else
                                e.ToolTipText = Message.objStatusDesc
                            End If
                        End If
                        ' The debug path returns here, so it never falls into the edit-mode
                        ' lookup.
                        Exit Sub
                    Case Else

                End Select
            Else 'Handle editor in Edit mode
                Dim lang As SyntaxLanguage = e.Token.Language
                Dim savePosition As Integer = 0
                Select Case lang.Key 'Match on language first
                    Case "GPL"
                        'Only lookup definitions of Identifiers and ClassNames
                        Select Case e.Token.Key 'Now match on type of token
                            ' Only identifiers and class names get a definition tooltip. Other
                            ' token kinds leave the tooltip text unset.
                            Case "IdentifierToken", "ClassNameToken"
                                Dim t As TokenStream = editor.Document.GetTokenStream(editor.Document.Tokens.IndexOf(e.Token.EndOffset))
                                Dim s As String = String.Empty
                                Dim i As Integer = 0
                                Dim ParCnt As Integer = 0
                                savePosition = t.Position
                                Dim WkToken As Token
                                ' The backward walk here keeps only the names and dots outside
                                ' brackets and drops bracket contents. For x ( 1 ) . before y, the
                                ' prefix becomes "x." and the lookup name becomes "x.y".
                                Do While t.Position > 0
                                    WkToken = t.ReadReverse
                                    Select Case WkToken.Key
                                        Case "IdentifierToken", "NativeTypeToken", "ClassNameToken"
                                            If (ParCnt = 0) Then
                                                s = WkToken.Text + s
                                            End If
                                        Case "PunctuationToken"
                                            If ParCnt = 0 Then
                                                If (WkToken.Length = 1) And (WkToken.Text = ".") Then
                                                    s = WkToken.Text + s
                                                    i = i + 1
                                                Else
                                                    t.Position = 0
                                                End If
                                            End If
                                        Case "CloseParenthesisToken"
                                            ParCnt = ParCnt - 1
                                        Case "OpenParenthesisToken"
                                            If ParCnt < 0 Then
                                                ParCnt = ParCnt + 1
                                            Else
                                                t.Position = 0
                                            End If
                                        Case "LineTerminatorToken"
                                            Exit Do
                                        Case Else
                                            If ParCnt = 0 Then
                                                t.Position = 0
                                                ' Tokens of unhandled kinds are written to the
                                                ' console. Outside brackets they also stop the walk.
                                                System.Console.WriteLine(WkToken.Key)
                                            Else
                                                System.Console.WriteLine(WkToken.Key)
                                            End If
                                    End Select
                                Loop
                                Dim pos As Integer = savePosition
                                Dim varType As String
                                Dim varName As String
                                Dim varDesc As String
                                Dim varResource As Resource
                                Dim varSize As Integer
                                ' The prefix plus the hovered token's text is looked up from the
                                ' saved stream position. Only varName is used for the tooltip.
                                editor_GetDefinition(s + e.Token.Text, pos, varType, varName, varDesc, varResource, varSize)
                                Dim sTemp As String = varName
                                ' The name is encoded because the tooltip text is read as markup.
                                sTemp = HttpUtility.HtmlAttributeEncode(sTemp)
                                e.ToolTipText = sTemp
                        End Select
                End Select
                Exit Sub
            End If
        Catch ex As Exception
            ' Any failure while building either tooltip is shown in a message box and no tooltip
            ' text is set.
            MessageBox.Show(ex.Message, "Editor Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns a copy of the input with characters escaped by mode. Empty input returns "" in every
    ''' mode, and so does a mode that no case matches.
    ''' </summary>
    Private Function CheckForInvalidChar(ByVal inputString As String, ByVal mode As chrMode) As String
        CheckForInvalidChar = ""
        Select Case mode
            Case chrMode.none
                ' The none mode returns the input unchanged.
                CheckForInvalidChar = inputString
                Exit Function
            Case chrMode.tooltip
                For i As Integer = 0 To inputString.Length - 1 Step 1
                    Dim c As Integer = Asc(inputString.Substring(i, 1))
                    ' In tooltip mode a carriage return becomes a markup line break, and line
                    ' feeds are escaped like other control codes. For example, "A<B" becomes
                    ' "A{60}B".
                    If c = 13 Then
                        CheckForInvalidChar = CheckForInvalidChar + "<br/>"
                    ElseIf c = 60 Or c = 62 Then 'Only < and > change the way the line looks
                        CheckForInvalidChar = CheckForInvalidChar + "{" + CType(Asc(inputString.Substring(i, 1)), String) + "}"
                    ElseIf c <= 31 Then
                        CheckForInvalidChar = CheckForInvalidChar + "{" + CType(Asc(inputString.Substring(i, 1)), String) + "}"
                    ElseIf c >= 127 Then
                        CheckForInvalidChar = CheckForInvalidChar + "{" + CType(Asc(inputString.Substring(i, 1)), String) + "}"
                    Else
                        CheckForInvalidChar = CheckForInvalidChar + inputString.Substring(i, 1)
                    End If
                Next i
            Case chrMode.filter
                For i As Integer = 0 To inputString.Length - 1 Step 1
                    Dim c As Integer = Asc(inputString.Substring(i, 1))
                    ' Filter mode keeps line breaks as real text breaks and escapes the same
                    ' characters as tooltip mode in decimal braces.
                    If c = 13 Then
                        CheckForInvalidChar = CheckForInvalidChar + vbCrLf
                    ElseIf c = 10 Then
                        CheckForInvalidChar = CheckForInvalidChar + vbLf
                    ElseIf c = 60 Or c = 62 Then 'Only < and > change the way the line looks
                        CheckForInvalidChar = CheckForInvalidChar + "{" + CType(Asc(inputString.Substring(i, 1)), String) + "}"
                    ElseIf c <= 31 Then
                        CheckForInvalidChar = CheckForInvalidChar + "{" + CType(Asc(inputString.Substring(i, 1)), String) + "}"
                    ElseIf c >= 127 Then
                        CheckForInvalidChar = CheckForInvalidChar + "{" + CType(Asc(inputString.Substring(i, 1)), String) + "}"
                    Else
                        CheckForInvalidChar = CheckForInvalidChar + inputString.Substring(i, 1)
                    End If
                Next i
            Case chrMode.hex
                For i As Integer = 0 To inputString.Length - 1 Step 1
                    ' Every character is written as its hex code in braces, so "A" becomes "{41}".
                    CheckForInvalidChar = CheckForInvalidChar + "{" + Hex(Asc(inputString.Substring(i, 1))) + "}"
                Next i
            Case chrMode.dec
                For i As Integer = 0 To inputString.Length - 1 Step 1
                    ' Every character is written as its decimal code in braces, so "A" becomes
                    ' "{65}".
                    CheckForInvalidChar = CheckForInvalidChar + "{" + CType(Asc(inputString.Substring(i, 1)), String) + "}"
                Next i
        End Select
    End Function
    Private Sub editor_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles editor.KeyPress
        ' Show the info tip
        If e.KeyChar = "(" Then
            ' The end of the selection is used as the caret position, and the character typed is
            ' not yet in the document.
            Dim caretPosition As Integer = editor.SelectedView.Selection.EndOffset
            Dim stream As TextStream = editor.Document.GetTextStream(caretPosition)
            Dim lang As SyntaxLanguage = stream.CurrentToken.Language

            Select Case lang.Key
                Case "GPL"
                    ' &HA is the 10-character length of "Invalidate". The >= check keeps
                    ' GetSubstring from reading before the start of the document.
                    If (caretPosition >= &HA) AndAlso (editor.Document.GetSubstring(caretPosition - &HA, &HA) = "Invalidate") Then
                        editor.IntelliPrompt.InfoTip.Info.Clear()
                        editor.IntelliPrompt.InfoTip.Info.Add("void <b>Control.Invalidate</b>()<br/>Invalidates the entire surface of the control and causes the control to be redrawn.")
                        editor.IntelliPrompt.InfoTip.Info.Add("void Control.Invalidate(<b>System.Drawing.Rectangle rc</b>, bool invalidateChildren)<br/><b>rc:</b> A System.Drawing.Rectangle object that represents the region to invalidate.")
                        ' The info tip is anchored at the start of the word "Invalidate" and not
                        ' at the parenthesis.
                        editor.IntelliPrompt.InfoTip.Show(caretPosition - &HA)
                    End If
            End Select

        End If
    End Sub
    Private Sub editor_OverwriteModeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles editor.OverwriteModeChanged
        ' A mode change is only written to the log. No other state depends on it.
        WriteLine("OverwriteModeChanged: " & CStr((IIf(editor.OverwriteMode, "Overwrite", "Insert")) & " mode"))
    End Sub
    Private Sub editor_SelectionChanged(ByVal sender As Object, ByVal e As SelectionEventArgs) Handles editor.SelectionChanged
        ' Update the position sections of the status bar
        positionPanel.Text = "Ln " + e.DisplayPosition.Line.ToString + vbTab + "Col " + e.DisplayCharacterColumn.ToString + vbTab + _
                             "Ch " + e.DisplayPosition.Character.ToString
        ' The language panel shows the language of the token at the caret, which can differ from
        ' the document's base language.
        Dim token As Token = editor.Document.Tokens.GetTokenAtOffset(editor.Caret.Offset)
        languagePanel.Text = token.Language.Key
        ' The modified flag comes from GPLTrackCurrent and not from the editor document, so it
        ' shows that tracker's state.
        If GPLTrackCurrent.IsModified = True Then
            fileModified.Text = "Modified: YES"
        Else
            fileModified.Text = "Modified: No"
        End If

    End Sub
    Private Sub editor_SmartIndent(ByVal sender As Object, ByVal e As SmartIndentEventArgs) Handles editor.SmartIndent

    End Sub
#End Region 'Syntax Editor
#End Region 'Event Handlers


End Class 'pEdit
