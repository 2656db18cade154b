' Supplies IntelliPrompt popups for the editor when a GPL document fires a trigger. For a
' member-list trigger it reads tokens leftward from the caret to build a dotted expression. It
' then lists keywords whose MemberOf matches that expression's last segment. When nothing matches,
' it replaces the expression's first name with a declared type and retries. That type comes first
' from a Dim in the enclosing routine, then from a declaration before the first routine, and then
' from a project cache lookup. For an XML comment trigger it shows a fixed list of documentation
' tags, and errors from either path are printed to the console rather than raised.
Imports ActiproSoftware.SyntaxEditor

Partial Public Class pEdit
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs for every editor trigger. Documents whose language key is not GPL, and trigger keys
    ''' other than the two handled below, fall through without showing anything.
    ''' </summary>
    Private Sub editor_Trigger(ByVal sender As Object, ByVal e As TriggerEventArgs) Handles editor.Trigger
        Try

            If editor.Document.Language.Key = "GPL" Then

                Select Case e.Trigger.Key

                    Case "MemberListTrigger"

                        Dim vsCT As String
                        Dim varray As String()
                        Dim stream As TokenStream
                        Dim tok As Token
                        Dim i As Integer
                        Dim counter As Integer

                        ' The stream starts at the token covering the character just before the
                        ' selection end, so the scan begins with what was just typed.
                        stream = editor.Document.GetTokenStream(editor.Document.Tokens.IndexOf(editor.SelectedView.Selection.EndOffset - 1))
                        vsCT = String.Empty
                        i = 0
                        counter = 0

                        ' The backward scan prepends names and single dots only at depth zero.
                        ' counter drops by one for each ")" and climbs back for each matching "(",
                        ' so argument lists are skipped whole. Setting Position to 0 ends the
                        ' loop. Example: the tokens a . b ( 1 ) read right to left give counter -1
                        ' at ")", skip "1", return to 0 at "(", then prepend b, "." and a, leaving
                        ' vsCT as "a.b".
                        While stream.Position > 0
                            ' Finds the left most word. Stops when it reaches a non name character
                            tok = stream.ReadReverse
                            Select Case tok.Key
                                Case "IdentifierToken", "NativeTypeToken", "ClassNameToken"
                                    If counter = 0 Then
                                        vsCT = tok.Text & vsCT
                                    End If
                                Case "PunctuationToken"
                                    If counter = 0 Then
                                        ' Only a lone "." keeps the chain going; any other
                                        ' punctuation at depth zero ends the expression.
                                        If tok.Length = 1 And tok.Text = "." Then
                                            vsCT = tok.Text & vsCT
                                            i = i + 1
                                        Else
                                            stream.Position = 0
                                        End If
                                    End If
                                Case "CloseParenthesisToken"
                                    counter = counter - 1
                                ' An "(" with no pending ")" means the caret is inside an argument
                                ' list, so the expression ends there.
                                Case "OpenParenthesisToken"
                                    If counter < 0 Then
                                        counter = counter + 1
                                    Else
                                        stream.Position = 0
                                    End If
                                ' A line break always ends the scan, even inside an unclosed
                                ' parenthesis.
                                Case "LineTerminatorToken"
                                    stream.Position = 0
                                ' At depth zero any other token kind, such as whitespace, an
                                ' operator or a literal, ends the name; inside parentheses such
                                ' tokens are skipped.
                                Case Else
                                    If counter = 0 Then stream.Position = 0
                            End Select
                        End While

                        ' recalled allows a single jump back to RECALL from the declaration scans.
                        ' Once it is set, a later type match only stores the type in vsCT and
                        ' leaves the current scan.
                        Dim recalled As Boolean = False


' Each pass tries to fill the list from vsCT. If nothing matches, the steps below swap vsCT for a
' type name and the loop tries again. The loop ends when the list is shown, when no keyword table
' is loaded, or when the cache returns no type.
RECALL:
                        While vsCT.Length > 0
                            Dim memberList As IntelliPromptMemberList = editor.IntelliPrompt.MemberList
                            memberList.ImageList = SyntaxEditor.ReflectionImageList
                            memberList.Clear()

                            If GPLkeywords Is Nothing Then Exit While

                            ' A keyword qualifies when it is not hidden, its Name contains vsCT
                            ' ignoring case, and its MemberOf equals the last dot segment of vsCT
                            ' ignoring case. Example: vsCT "x.y" accepts a keyword named "x.y.z"
                            ' whose MemberOf is "y".
                            For Each key As GPL.Keyword In GPLkeywords
                                If key.Hidden <> 1 Then
                                    If InStr(key.Name.ToLower, vsCT.ToLower) > 0 Then
                                        varray = vsCT.Split("."c)
                                        If varray(varray.Length - 1).ToLower = key.MemberOf.ToLower Then
                                            memberList.Add(New IntelliPromptMemberListItem(key.Output, key.ImageIndex, key.Display + ": " + key.Description))
                                        End If
                                    End If
                                End If
                            Next

                            ' LastTypeObject records the expression that actually produced the
                            ' shown list, which may be a resolved type rather than what was typed.
                            If memberList.Count > 0 Then
                                LastTypeObject = vsCT
                                memberList.Show()
                                Exit While
                            End If

                            ' try dimension lookup
                            Dim position As Integer
                            Dim parts As String()
                            Dim part As String

                            ' A fresh stream from the caret is searched backward for a Dim that
                            ' declares the first segment of vsCT. Reaching Sub or Function stops
                            ' this search, which confines it to the current routine.
                            stream = editor.Document.GetTokenStream(editor.Document.Tokens.IndexOf(editor.SelectedView.Selection.EndOffset - 1))
                            While stream.Position > 0
                                ' Finds the left most word. Stops when it reaches a non name character
                                tok = stream.ReadReverse
                                Select Case tok.Key
                                    Case "IdentifierToken", "NativeTypeToken"
                                    Case "ReservedWordToken", "SubReservedWordToken"
                                        If tok.Text.ToLower = "sub" OrElse tok.Text.ToLower = "function" Then
                                            Exit While
                                        ElseIf tok.Text.ToLower = "dim" Then
                                            ' position saves the spot just after the Dim, so the
                                            ' backward search can resume there if this Dim
                                            ' declares another name.
                                            position = stream.Position
                                            parts = vsCT.Split("."c)
                                            part = parts(0)

                                            ' The stream reads forward from the Dim, looking first
                                            ' for a token equal to the first segment, then for As,
                                            ' and then for the first name-like token, which is
                                            ' taken as the declared type.
                                            Do While stream.Position > 0
                                                tok = stream.Read
                                                If tok.Key.ToLower = "endofdocumenttoken" Then Exit While
                                                If tok.Text.ToLower = part.ToLower Then

                                                    Do While stream.Position > 0
                                                        tok = stream.Read
                                                        If tok.Key = "EndOfDocumentToken" Then Exit While

                                                        If tok.Text.ToLower = "as" Then
                                                            '?varname as object(sometimes has left parenthesis if params
                                                            Do While stream.Position > 0
                                                                tok = stream.Read
                                                                Select Case tok.Key
                                                                    Case "IdentifierToken", "ClassNameToken", "NativeTypeToken"
                                                                        ' The declared type replaces vsCT. On a second
                                                                        ' resolution, Exit While leaves the backward scan
                                                                        ' with vsCT already holding the type, and the later
                                                                        ' scans then work from that value.
                                                                        vsCT = tok.Text
                                                                        If recalled = True Then Exit While
                                                                        recalled = True
                                                                        'new route
                                                                        If parts.Length > 1 Then
                                                                            Dim index As Integer
                                                                            For index = 1 To parts.Length - 1
                                                                                vsCT = vsCT & "." & parts(index)
                                                                            Next
                                                                            For Each key As GPL.Keyword In GPLkeywords
                                                                                If key.Name.ToLower = vsCT.ToLower Then
                                                                                    If key.Output.Length = 0 Then
                                                                                        vsCT = key.MemberOf
                                                                                        Exit For
                                                                                    End If
                                                                                End If
                                                                            Next
                                                                        End If
                                                                        ' Jumps back to rebuild the list using the resolved
                                                                        ' type; recalled stays True, so no later scan can
                                                                        ' jump again.
                                                                        GoTo RECALL
                                                                    Case "EndOfDocumentToken"
                                                                        Exit While
                                                                End Select
                                                            Loop
                                                        End If
                                                    Loop
                                                End If
                                                ' An As reached before the name means this Dim
                                                ' declared some other variable. The stream returns
                                                ' to the saved position, and the backward search
                                                ' carries on toward earlier lines.
                                                If tok.Text.ToLower = "as" Then
                                                    stream.Position = position
                                                    Exit Do
                                                End If
                                            Loop
                                        End If
                                End Select
                            End While

                            ' The second search reads forward from the start of the document and
                            ' checks Dim, Private and Public declarations. It stops at the first
                            ' Sub or Function, so it only covers declarations placed before any
                            ' routine.
                            stream.Position = 1
                            While stream.Position > 0
                                Dim token2 As Token
                                token2 = stream.Read
                                Select Case token2.Key
                                    Case "EndOfDocumentToken"
                                        Exit While
                                End Select

                                Select Case token2.Key
                                    Case "IdentifierToken", "NativeTypeToken"
                                    Case "ReservedWordToken", "SubReservedWordToken"
                                        If token2.Text.ToLower = "sub" OrElse token2.Text.ToLower = "function" Then
                                            Exit While
                                        ElseIf token2.Text.ToLower = "dim" Or token2.Text.ToLower = "private" Or token2.Text.ToLower = "public" Then
                                            position = stream.Position
                                            parts = vsCT.Split("."c)
                                            part = parts(0)

                                            Do While stream.Position > 0
                                                token2 = stream.Read
                                                ' Here a Sub or Function keyword also ends the
                                                ' search while the name is still being looked for,
                                                ' which keeps the lookup out of routine bodies.
                                                If token2.Key.ToLower = "endofdocumenttoken" OrElse token2.Text.ToLower = "sub" OrElse token2.Text.ToLower = "function" Then Exit While
                                                If token2.Text.ToLower = part.ToLower Then

                                                    Do While stream.Position > 0
                                                        token2 = stream.Read
                                                        If token2.Key = "EndOfDocumentToken" Then Exit While

                                                        If token2.Text.ToLower = "as" Then
                                                            '?varname as object(sometimes has left parenthesis if params
                                                            Do While stream.Position > 0
                                                                token2 = stream.Read
                                                                Select Case token2.Key
                                                                    Case "IdentifierToken", "ClassNameToken", "NativeTypeToken"
                                                                        vsCT = token2.Text
                                                                        If recalled = True Then Exit While
                                                                        recalled = True
                                                                        'new route
                                                                        If parts.Length > 1 Then
                                                                            Dim index As Integer
                                                                            For index = 1 To parts.Length - 1
                                                                                vsCT = vsCT & "." & parts(index)
                                                                            Next
                                                                            For Each key As GPL.Keyword In GPLkeywords
                                                                                If key.Name.ToLower = vsCT.ToLower Then
                                                                                    If key.Output.Length = 0 Then
                                                                                        vsCT = key.MemberOf
                                                                                        Exit For
                                                                                    End If
                                                                                End If
                                                                            Next
                                                                        End If
                                                                        GoTo RECALL
                                                                    Case "EndOfDocumentToken"
                                                                        Exit While
                                                                End Select
                                                            Loop
                                                        End If
                                                    Loop
                                                End If
                                                ' As in the routine-level search, reaching As first
                                                ' returns the stream to the declaration keyword so
                                                ' the forward scan can look for the next
                                                ' declaration.
                                                If token2.Text.ToLower = "as" Then
                                                    stream.Position = position
                                                    Exit Do
                                                End If
                                            Loop
                                        End If
                                End Select
                            End While

                            ' As a last resort, the project behind GPLTrackCurrent is described by
                            ' name, path and origin type, and CacheSearchProject is asked for a
                            ' type for the first segment.
                            Dim pcl As New Globals.CacheProjectList
                            Dim s1 As String

                            pcl.ProjectName = GetProjectName(GPLTrackCurrent.Path)
                            pcl.ProjectPath = GetProjectPath(GPLTrackCurrent.Path)
                            pcl.ProjectType = CInt(GPLTrackCurrent.OriginIs)
                            parts = vsCT.Split("."c)
                            part = parts(0)
                            ' cache searcch
                            s1 = CacheSearchProject(pcl, part)
                            ' A non-empty answer is joined with the remaining segments and
                            ' resolved through the keywords, in the same way as the declaration
                            ' branches. The outer While then tries the list again. Nothing or an
                            ' empty string ends the member-list attempt without a popup.
                            If s1 IsNot Nothing AndAlso s1.Length > 0 Then
                                vsCT = s1
                                If parts.Length > 1 Then
                                    Dim c As Integer
                                    For c = 1 To parts.Length - 1
                                        vsCT = vsCT & "." & parts(c)
                                    Next
                                    For Each key As GPL.Keyword In GPLkeywords
                                        If key.Name.ToLower = vsCT.ToLower Then
                                            If key.Output.Length = 0 Then
                                                vsCT = key.MemberOf
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            Else
                                ' Leaving here means no source could give a type, so no popup
                                ' appears for this trigger.
                                Exit While
                            End If
                        End While
                    Case "XMLCommentTagListTrigger"
                        Dim memberList As IntelliPromptMemberList = editor.IntelliPrompt.MemberList
                        memberList.ImageList = SyntaxEditor.ReflectionImageList
                        ' Every tag item in this list shares one image index from the reflection
                        ' image list.
                        Dim imageIndex As Integer = 33
                        memberList.Clear()
                        ' Descriptions write angle brackets as &lt; and &gt; entities instead of
                        ' raw characters.
                        memberList.Add(New IntelliPromptMemberListItem("c", imageIndex, "Indicates that text within the tag should be marked as code.  Use &lt;code&gt; to indicate multiple lines as code."))
                        memberList.Add(New IntelliPromptMemberListItem("code", imageIndex, "Indicates multiple lines as code. Use &lt;c&gt; to indicate that text within a description should be marked as code."))
                        memberList.Add(New IntelliPromptMemberListItem("example", imageIndex, "Specifies an example of how to use a method or other library member."))
                        ' Items given two extra strings carry text placed before and after the
                        ' caret on completion. For example, exception inserts exception cref=" and
                        ' puts the closing quote after the caret.
                        memberList.Add(New IntelliPromptMemberListItem("exception", imageIndex, "Specifies which exceptions a class can throw.", "exception cref=""", """"))
                        ' The include item's closing text holds the whole path attribute, so only
                        ' the file name is left to type between the quotes.
                        memberList.Add(New IntelliPromptMemberListItem("include", imageIndex, "Refers to comments in another file that describe the types and members in your source code.", "include file='", "' path='[@name=""""]'/>"))
                        memberList.Add(New IntelliPromptMemberListItem("list", imageIndex, "Provides a container for list items.", "list type=""", """"))
                        memberList.Add(New IntelliPromptMemberListItem("listheader", imageIndex, "Defines the heading row of either a table or definition list."))
                        memberList.Add(New IntelliPromptMemberListItem("item", imageIndex, "Defines an item in a table or definition list."))
                        memberList.Add(New IntelliPromptMemberListItem("term", imageIndex, "A term to define, which will be defined in text."))
                        memberList.Add(New IntelliPromptMemberListItem("description", imageIndex, "Either an item in a bullet or numbered list or the definition of a term."))
                        memberList.Add(New IntelliPromptMemberListItem("para", imageIndex, "Provides a paragraph container."))
                        memberList.Add(New IntelliPromptMemberListItem("param", imageIndex, "Describes one of the parameters for the method.", "param name=""", """/>"))
                        memberList.Add(New IntelliPromptMemberListItem("paramref", imageIndex, "Indicates that a word is a parameter.", "paramref name=""", """/>"))
                        memberList.Add(New IntelliPromptMemberListItem("permission", imageIndex, "Documents the access of a member.", "permission cref=""", """"))
                        memberList.Add(New IntelliPromptMemberListItem("remarks", imageIndex, "Specifies overview information about a class or other type."))
                        memberList.Add(New IntelliPromptMemberListItem("returns", imageIndex, "Describes the return value for a method declaration."))
                        memberList.Add(New IntelliPromptMemberListItem("see", imageIndex, "Specifies a link from within text.", "see cref=""", """/>"))
                        memberList.Add(New IntelliPromptMemberListItem("seealso", imageIndex, "Specifies the text that you might want to appear in a See Also section.", "seealso cref=""", """/>"))
                        memberList.Add(New IntelliPromptMemberListItem("summary", imageIndex, "Describes a member for a type."))
                        memberList.Add(New IntelliPromptMemberListItem("value", imageIndex, "Describes the value for a property declaration."))
                        If memberList.Count > 0 Then
                            memberList.Show()
                        End If
                End Select

            End If

        Catch ex As Exception
            ' Any exception from token, keyword or cache lookups is printed and swallowed, so a
            ' failed lookup leaves the editor running with no popup.
            Console.WriteLine("Trigger Error: " & ex.Message)
        End Try
    End Sub

End Class
