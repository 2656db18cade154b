' Stands in for Actipro SyntaxEditor (ActiproSoftware.SyntaxEditor): find, replace and incremental search, and the
' find and replace dialog.
Imports System.Drawing
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace ActiproSoftware.SyntaxEditor

    Public Class FindReplaceOptions
        Friend FindText As String = ""
        Friend ReplaceText As String = ""
        Friend MatchCase As Boolean
        Friend MatchWholeWord As Boolean
        Friend SearchUp As Boolean
    End Class

    Public Class FindReplaceResultSet
        Public ReadOnly Property Count As Integer

        Friend Sub New(ByVal count As Integer)
            Me.Count = count
        End Sub
    End Class

    Public Class FindReplace
        Private ReadOnly editor As SyntaxEditor
        Public ReadOnly Property IncrementalSearch As IncrementalSearch

        Friend Sub New(ByVal editor As SyntaxEditor)
            Me.editor = editor
            IncrementalSearch = New IncrementalSearch(editor)
        End Sub

        Private Shared Function Pattern(ByVal options As FindReplaceOptions) As Regex
            ' The find text is always escaped, so this stub only searches for literal text.
            ' Actipro's FindReplaceOptions also has a search type for regular expression and
            ' wildcard searches, which this stub lacks.
            Dim p As String = Regex.Escape(options.FindText)
            If options.MatchWholeWord Then p = "\b" & p & "\b"
            Dim flags As RegexOptions = If(options.MatchCase, RegexOptions.None, RegexOptions.IgnoreCase)
            If options.SearchUp Then flags = flags Or RegexOptions.RightToLeft
            Return New Regex(p, flags)
        End Function

        ''' <summary>Selects the next match after the selection (before it when searching up), wrapping around.</summary>
        Friend Function Find(ByVal options As FindReplaceOptions) As FindReplaceResultSet
            If options.FindText.Length = 0 Then Return New FindReplaceResultSet(0)
            Dim text As String = editor.Document.Text
            Dim sel As Selection = editor.SelectedView.Selection
            Dim r As Regex = Pattern(options)
            Dim m As Match = If(options.SearchUp, r.Match(text, 0, sel.FirstOffset), r.Match(text, sel.LastOffset))
            If Not m.Success Then m = r.Match(text)
            If Not m.Success Then Return New FindReplaceResultSet(0)
            editor.SetSelection(m.Index, m.Length)
            Return New FindReplaceResultSet(1)
        End Function

        ''' <summary>Replaces the selection when it is a match, then finds the next one.</summary>
        Friend Function Replace(ByVal options As FindReplaceOptions) As FindReplaceResultSet
            Dim sel As Selection = editor.SelectedView.Selection
            Dim m As Match = Pattern(options).Match(editor.SelectedView.SelectedText)
            If sel.Length > 0 AndAlso m.Success AndAlso m.Length = sel.Length Then
                editor.ReplaceRange(sel.FirstOffset, sel.Length, options.ReplaceText, "Replace")
            End If
            Return Find(options)
        End Function

        Friend Function ReplaceAll(ByVal options As FindReplaceOptions) As FindReplaceResultSet
            If options.FindText.Length = 0 Then Return New FindReplaceResultSet(0)
            Dim text As String = editor.Document.Text
            Dim matches As MatchCollection = Pattern(options).Matches(text)
            If matches.Count = 0 Then Return New FindReplaceResultSet(0)
            Dim first As Integer = matches.Cast(Of Match).Min(Function(m) m.Index)
            Dim last As Integer = matches.Cast(Of Match).Max(Function(m) m.Index + m.Length)
            Dim replaced As String = Pattern(options).Replace(text.Substring(first, last - first), options.ReplaceText.Replace("$", "$$"))
            editor.ReplaceRange(first, last - first, replaced, "Replace All")
            Return New FindReplaceResultSet(matches.Count)
        End Function
    End Class

    ''' <summary>While active, typed characters build FindText and the caret jumps to its next match.</summary>
    Public Class IncrementalSearch
        Private ReadOnly editor As SyntaxEditor
        Private m_Active As Boolean
        Public Property SearchUp As Boolean
        Public Property FindText As String = ""

        Friend Sub New(ByVal editor As SyntaxEditor)
            Me.editor = editor
        End Sub

        Public Property Active As Boolean
            Get
                Return m_Active
            End Get
            Set(ByVal value As Boolean)
                If value = m_Active Then Return
                m_Active = value
                If value Then FindText = ""
                editor.OnIncrementalSearch(If(value, IncrementalSearchEventType.Activated, IncrementalSearchEventType.Deactivated), Nothing)
            End Set
        End Property

        ''' <summary>Moves to the next match of FindText.</summary>
        Public Sub PerformSearch()
            Search()
        End Sub

        Private Sub Search()
            Dim options As New FindReplaceOptions With {.FindText = FindText, .SearchUp = SearchUp}
            editor.OnIncrementalSearch(IncrementalSearchEventType.Search, editor.SelectedView.FindReplace.Find(options))
        End Sub

        ''' <summary>A typed character extends the search text in place (Backspace shortens it).</summary>
        Friend Sub Type(ByVal ch As Char)
            If Char.IsControl(ch) AndAlso ch <> ControlChars.Back Then
                editor.OnIncrementalSearch(IncrementalSearchEventType.CharacterIgnored, Nothing)
                Return
            End If
            If ch = ControlChars.Back Then
                If FindText.Length > 0 Then FindText = FindText.Substring(0, FindText.Length - 1)
            Else
                FindText &= ch
            End If
            Dim sel As Selection = editor.SelectedView.Selection
            editor.SetSelection(If(SearchUp, sel.FirstOffset + FindText.Length, sel.FirstOffset), 0)
            Search()
        End Sub
    End Class

    Public Class FindReplaceForm
        Inherits Form
        Private ReadOnly editor As SyntaxEditor
        Private ReadOnly options As FindReplaceOptions
        Private ReadOnly findBox As New TextBox
        Private ReadOnly replaceBox As New TextBox
        Private ReadOnly matchCaseBox As New CheckBox With {.Text = "Match case"}
        Private ReadOnly wholeWordBox As New CheckBox With {.Text = "Match whole word"}
        Private ReadOnly searchUpBox As New CheckBox With {.Text = "Search up"}
        Private ReadOnly status As New Label With {.AutoSize = True}

        Public Sub New(ByVal owner As Form, ByVal editor As SyntaxEditor, ByVal options As FindReplaceOptions)
            Me.Owner = owner
            Me.editor = editor
            Me.options = options
            Text = "Find and Replace"
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(390, 170)
            Add(New Label With {.Text = "Find what:", .AutoSize = True}, 8, 11)
            Add(findBox, 96, 8).Width = 180
            Add(New Label With {.Text = "Replace with:", .AutoSize = True}, 8, 39)
            Add(replaceBox, 96, 36).Width = 180
            Add(matchCaseBox, 8, 66).Width = 180
            Add(wholeWordBox, 8, 88).Width = 180
            Add(searchUpBox, 8, 110).Width = 180
            Add(status, 8, 142)
            Dim findNext As Button = AddButton("Find Next", 8, Sub() Report(editor.SelectedView.FindReplace.Find(ReadOptions())))
            AddButton("Replace", 38, Sub() Report(editor.SelectedView.FindReplace.Replace(ReadOptions())))
            AddButton("Replace All", 68, Sub() status.Text = CStr(editor.SelectedView.FindReplace.ReplaceAll(ReadOptions()).Count) & " occurrence(s) replaced.")
            Dim closeButton As Button = AddButton("Close", 98, Sub() Me.Close())
            AcceptButton = findNext
            CancelButton = closeButton
            Dim selected As String = editor.SelectedView.SelectedText
            findBox.Text = If(selected.Length > 0 AndAlso Not selected.Contains(ControlChars.Lf), selected, options.FindText)
            replaceBox.Text = options.ReplaceText
            matchCaseBox.Checked = options.MatchCase
            wholeWordBox.Checked = options.MatchWholeWord
            searchUpBox.Checked = options.SearchUp
        End Sub

        Private Function Add(ByVal c As Control, ByVal x As Integer, ByVal y As Integer) As Control
            c.Location = New Point(x, y)
            Controls.Add(c)
            Return c
        End Function

        Private Function AddButton(ByVal text As String, ByVal y As Integer, ByVal click As Action) As Button
            Dim b As New Button With {.Text = text, .Location = New Point(292, y), .Width = 90}
            AddHandler b.Click, Sub() click()
            Controls.Add(b)
            Return b
        End Function

        Private Function ReadOptions() As FindReplaceOptions
            options.FindText = findBox.Text
            options.ReplaceText = replaceBox.Text
            options.MatchCase = matchCaseBox.Checked
            options.MatchWholeWord = wholeWordBox.Checked
            options.SearchUp = searchUpBox.Checked
            Return options
        End Function

        Private Sub Report(ByVal results As FindReplaceResultSet)
            status.Text = If(results.Count = 0, "The search text was not found.", "")
        End Sub
    End Class

End Namespace
