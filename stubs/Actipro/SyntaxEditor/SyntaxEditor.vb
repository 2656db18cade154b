' Stands in for Actipro SyntaxEditor (ActiproSoftware.SyntaxEditor): the editor control, a RichTextBox coloured by token
' with a margin for indicators, line numbers and modification marks, and small popups for the member list and tips.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Linq
Imports System.Net
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace ActiproSoftware.SyntaxEditor

    Public Class SyntaxEditor
        Inherits Control

        Public Event AutoReplacePerformed(ByVal sender As Object, ByVal e As AutoReplaceEventArgs)
        Public Event CustomDataObjectText(ByVal sender As Object, ByVal e As CustomDataObjectTextEventArgs)
        Public Event DocumentTextChanged(ByVal sender As Object, ByVal e As DocumentModificationEventArgs)
        Public Event DocumentSyntaxLanguageLoading(ByVal sender As Object, ByVal e As SyntaxLanguageEventArgs)
        Public Event DocumentSyntaxLanguageLoaded(ByVal sender As Object, ByVal e As SyntaxLanguageEventArgs)
        Public Event DocumentUndoRedoStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        Public Event IncrementalSearch(ByVal sender As Object, ByVal e As IncrementalSearchEventArgs)
        Public Event IndicatorMarginClick(ByVal sender As Object, ByVal e As IndicatorMarginClickEventArgs)
        Public Event IntelliPromptQuickInfoRequested(ByVal sender As Object, ByVal e As IntelliPromptQuickInfoEventArgs)
        Public Event IntelliPromptMemberListClosing(ByVal sender As Object, ByVal e As CancelEventArgs)
        Public Event OverwriteModeChanged(ByVal sender As Object, ByVal e As EventArgs)
        Public Event SelectionChanged(ByVal sender As Object, ByVal e As SelectionEventArgs)
        Public Event SmartIndent(ByVal sender As Object, ByVal e As SmartIndentEventArgs)
        Public Event Trigger(ByVal sender As Object, ByVal e As TriggerEventArgs)

        Friend WithEvents Box As New RichTextBox
        Private WithEvents MarginBar As New MarginPanel
        Private WithEvents Doc As Document
        Private WithEvents MemberBox As New ListBox
        Private WithEvents HoverTimer As New Timer With {.Interval = 600}
        Private ReadOnly Tip As New Label
        Private busy As Boolean
        Private typedChar As Char
        Private listStart As Integer
        Private hoverPoint As Point
        Private quickInfoShown As Boolean
        Private m_OverwriteMode As Boolean
        Private m_LineNumberMarginVisible As Boolean
        Private m_IndicatorMarginVisible As Boolean = True
        Private m_SelectionMarginWidth As Integer = 6
        Private Shared m_ReflectionImageList As ImageList

        Public ReadOnly Property SelectedView As EditorView
        Public ReadOnly Property Caret As Caret
        Public ReadOnly Property IntelliPrompt As IntelliPrompt
        Public ReadOnly Property PrintSettings As PrintSettings
        ''' <summary>
        ''' In this stub the value is only stored, so the editor never splits. Actipro SyntaxEditor
        ''' splits its view into two or four panes by this value.
        ''' </summary>
        Public Property SplitType As SyntaxEditorSplitType
        Public Property HorizontalSplitPosition As Integer
        Public Property VerticalSplitPosition As Integer
        ''' <summary>
        ''' This property and the two after it are only stored here, and nothing draws them. Actipro
        ''' SyntaxEditor draws content divider lines in the text with this style and colour.
        ''' </summary>
        Public Property ContentDividersVisible As Boolean
        Public Property ContentDividerDashStyle As DashStyle
        Public Property ContentDividerColor As Color
        ''' <summary>
        ''' The value is only stored here, so no bracket is ever highlighted. Actipro SyntaxEditor
        ''' highlights the bracket that matches the one next to the caret.
        ''' </summary>
        Public Property BracketHighlightingVisible As Boolean
        Public Property UnicodeEnabled As Boolean

        Public Sub New()
            Box.Dock = DockStyle.Fill
            Box.BorderStyle = BorderStyle.None
            Box.WordWrap = False
            Box.AcceptsTab = True
            Box.HideSelection = False
            Box.DetectUrls = False
            Box.AllowDrop = True
            MarginBar.Dock = DockStyle.Left
            MemberBox.Visible = False
            MemberBox.TabStop = False
            MemberBox.Width = 260
            MemberBox.IntegralHeight = False
            MemberBox.BackColor = SystemColors.Window
            Tip.Visible = False
            Tip.AutoSize = True
            Tip.UseMnemonic = False
            Tip.MaximumSize = New Size(500, 0)
            Tip.BorderStyle = BorderStyle.FixedSingle
            Tip.BackColor = SystemColors.Info
            Controls.AddRange(New Control() {MemberBox, Tip, Box, MarginBar})
            SelectedView = New EditorView(Me)
            Caret = New Caret(Me)
            IntelliPrompt = New IntelliPrompt(Me)
            PrintSettings = New PrintSettings(Me)
            Font = New Font("Courier New", 10)
            Document = New Document
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then HoverTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Public Property Document As Document
            Get
                Return Doc
            End Get
            Set(ByVal value As Document)
                Doc = value
                Box.ReadOnly = Doc.ReadOnly
                ReloadBox()
            End Set
        End Property

        Public Overrides Property Text As String
            Get
                If Doc Is Nothing Then Return ""
                Return Doc.Text
            End Get
            Set(ByVal value As String)
                If Doc IsNot Nothing Then Doc.Text = value
            End Set
        End Property

        ''' <summary>A list of blank 16 by 16 member icons.</summary>
        Public Shared ReadOnly Property ReflectionImageList As ImageList
            Get
                ' Every image added here is an empty bitmap, whereas Actipro's shared list holds
                ' drawn icons for the kinds of code members.
                If m_ReflectionImageList Is Nothing Then
                    m_ReflectionImageList = New ImageList With {.ImageSize = New Size(16, 16)}
                    For i As Integer = 1 To 40
                        m_ReflectionImageList.Images.Add(New Bitmap(16, 16))
                    Next
                End If
                Return m_ReflectionImageList
            End Get
        End Property

        Public Property OverwriteMode As Boolean
            Get
                Return m_OverwriteMode
            End Get
            Set(ByVal value As Boolean)
                If value = m_OverwriteMode Then Return
                m_OverwriteMode = value
                RaiseEvent OverwriteModeChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property LineNumberMarginVisible As Boolean
            Get
                Return m_LineNumberMarginVisible
            End Get
            Set(ByVal value As Boolean)
                m_LineNumberMarginVisible = value
                UpdateMargin()
            End Set
        End Property

        Public Property IndicatorMarginVisible As Boolean
            Get
                Return m_IndicatorMarginVisible
            End Get
            Set(ByVal value As Boolean)
                m_IndicatorMarginVisible = value
                UpdateMargin()
            End Set
        End Property

        Public Property SelectionMarginWidth As Integer
            Get
                Return m_SelectionMarginWidth
            End Get
            Set(ByVal value As Integer)
                m_SelectionMarginWidth = value
                UpdateMargin()
            End Set
        End Property

        Public Property AcceptsTab As Boolean
            Get
                Return Box.AcceptsTab
            End Get
            Set(ByVal value As Boolean)
                Box.AcceptsTab = value
            End Set
        End Property

        Public Property HideSelection As Boolean
            Get
                Return Box.HideSelection
            End Get
            Set(ByVal value As Boolean)
                Box.HideSelection = value
            End Set
        End Property

        Public ReadOnly Property HasHorizontalSplit As Boolean
            Get
                Return HorizontalSplitPosition > 0
            End Get
        End Property

        Public ReadOnly Property HasVerticalSplit As Boolean
            Get
                Return VerticalSplitPosition > 0
            End Get
        End Property

        Public Sub RefreshOutlining()
            MarginBar.Invalidate()
        End Sub

        Public Sub RefreshOutlining(ByVal startOffset As Integer, ByVal endOffset As Integer)
            MarginBar.Invalidate()
        End Sub

        Public Sub Print(ByVal showDialog As Boolean)
            If showDialog Then
                Using dlg As New PrintDialog With {.Document = PrintSettings.PrintDocument, .UseEXDialog = True}
                    If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
                End Using
            End If
            ' A preview leaves its own controller on the document, so each print sets the printer's.
            PrintSettings.PrintDocument.PrintController = New StandardPrintController
            PrintSettings.PrintDocument.Print()
        End Sub

        Public Sub PrintPreview()
            ' With no controller on the document, each preview dialog hands it its own, fresh one.
            PrintSettings.PrintDocument.PrintController = Nothing
            Using dlg As New PrintPreviewDialog With {.Document = PrintSettings.PrintDocument}
                dlg.ShowDialog(Me)
            End Using
        End Sub

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            Box.Font = Font
            ReloadBox()
        End Sub

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            Box.BackColor = BackColor
        End Sub

        Protected Overrides Sub OnContextMenuChanged(ByVal e As EventArgs)
            MyBase.OnContextMenuChanged(e)
            Box.ContextMenu = ContextMenu
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            Box.Focus()
        End Sub

#Region " Keeping the box in step with the document "

        ''' <summary>Puts the whole document into the box, coloured once the box is shown.</summary>
        Private Sub ReloadBox()
            If Doc Is Nothing Then Return
            Dim start As Integer = Math.Min(Box.SelectionStart, Doc.Text.Length)
            busy = True
            Box.Multiline = Doc.Multiline
            ' Mono's box fails to replace its text while a selection spans it.
            Box.Select(0, 0)
            If Box.IsHandleCreated Then Box.Rtf = Doc.ToRtf(Box.Font, 0, Doc.Text.Length, "")
            If Box.Text <> Doc.Text Then Box.Text = Doc.Text
            Box.Select(start, 0)
            busy = False
            UpdateMargin()
        End Sub

        Private Sub ColourLines(ByVal first As Integer, ByVal last As Integer)
            If Not Box.IsHandleCreated Then Return
            Dim selStart As Integer = Box.SelectionStart
            Dim selLength As Integer = SelectionLength
            Dim startOffset As Integer = Doc.Lines(first).StartOffset
            Dim endOffset As Integer = Doc.Lines(last).EndOffset
            Box.Select(startOffset, endOffset - startOffset)
            Box.SelectionColor = Box.ForeColor
            Dim tokens As TokenCollection = Doc.Tokens
            For i As Integer = tokens.IndexOf(startOffset) To tokens.Count - 1
                Dim t As Token = tokens(i)
                If t.StartOffset >= endOffset Then Exit For
                Dim c As Color = Doc.Language.ColorOf(t.Key)
                If Not c.IsEmpty AndAlso t.Length > 0 Then
                    Box.Select(t.StartOffset, t.Length)
                    Box.SelectionColor = c
                End If
            Next
            Box.Select(selStart, selLength)
        End Sub

        Private Sub Box_HandleCreated(ByVal sender As Object, ByVal e As EventArgs) Handles Box.HandleCreated
            ReloadBox()
        End Sub

        Private Sub Doc_Reloaded() Handles Doc.Reloaded
            ReloadBox()
        End Sub

        Private Sub Doc_Modified(ByVal offset As Integer, ByVal removedLength As Integer, ByVal inserted As String, ByVal fromView As Boolean) Handles Doc.Modified
            Dim many As Boolean = inserted.Count(Function(c) c = ControlChars.Lf) > 40
            Dim wasBusy As Boolean = busy
            busy = True
            If many Then
                ReloadBox()
            ElseIf Not fromView Then
                Box.Select(offset, removedLength)
                Box.SelectedText = inserted
            End If
            If Not fromView Then Box.Select(offset + inserted.Length, 0)
            If Not many Then ColourLines(Doc.Lines.IndexOf(offset), Doc.Lines.IndexOf(offset + inserted.Length))
            busy = wasBusy
            UpdateMargin()
            If Not fromView Then Box_SelectionChanged(Box, EventArgs.Empty)
        End Sub

        ''' <summary>Records what the user typed into the box as a document change.</summary>
        Private Sub Box_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Box.TextChanged
            If busy OrElse Doc Is Nothing Then Return
            Dim now As String = Box.Text
            Dim old As String = Doc.Text
            If now = old Then Return
            ' The change ends at the caret, which keeps repeated letters at the place they were typed.
            Dim s As Integer = 0
            Dim maxS As Integer = Math.Min(Math.Min(old.Length, now.Length), now.Length - Box.SelectionStart)
            While s < maxS AndAlso old(old.Length - 1 - s) = now(now.Length - 1 - s)
                s += 1
            End While
            Dim p As Integer = 0
            While p < Math.Min(old.Length, now.Length) - s AndAlso old(p) = now(p)
                p += 1
            End While
            Dim inserted As String = now.Substring(p, now.Length - p - s)
            If inserted.Contains(ControlChars.Cr) Then
                busy = True
                Box.Select(p, inserted.Length)
                Box.SelectedText = Document.Normalize(inserted)
                busy = False
            End If
            Doc.Replace(p, old.Length - p - s, inserted, If(inserted.Length = 0, "Delete", "Typing"), True)
            AfterTyped()
        End Sub

        Private Sub Doc_TextChanged(ByVal sender As Object, ByVal e As DocumentModificationEventArgs) Handles Doc.TextChanged
            RaiseEvent DocumentTextChanged(Me, e)
        End Sub

        Private Sub Doc_UndoRedoStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Doc.UndoRedoStateChanged
            RaiseEvent DocumentUndoRedoStateChanged(Me, e)
        End Sub

        Private Sub Doc_SyntaxLanguageLoading(ByVal sender As Object, ByVal e As SyntaxLanguageEventArgs) Handles Doc.SyntaxLanguageLoading
            RaiseEvent DocumentSyntaxLanguageLoading(Me, e)
        End Sub

        Private Sub Doc_SyntaxLanguageLoaded(ByVal sender As Object, ByVal e As SyntaxLanguageEventArgs) Handles Doc.SyntaxLanguageLoaded
            RaiseEvent DocumentSyntaxLanguageLoaded(Me, e)
        End Sub

        Private Sub Doc_IndicatorsChanged() Handles Doc.IndicatorsChanged
            MarginBar.Invalidate()
        End Sub

        Private Sub Doc_ReadOnlyChanged() Handles Doc.ReadOnlyChanged
            Box.ReadOnly = Doc.ReadOnly
        End Sub

        ''' <summary>Mono's box counts two characters for each line end in SelectionLength; the selected text is right.</summary>
        Friend ReadOnly Property SelectionLength As Integer
            Get
                Return If(Box.SelectionLength = 0, 0, Box.SelectedText.Length)
            End Get
        End Property

        Friend Sub SetSelection(ByVal start As Integer, ByVal length As Integer)
            start = Math.Max(0, Math.Min(start, Doc.Text.Length))
            Box.Select(start, Math.Max(0, Math.Min(length, Doc.Text.Length - start)))
            Box.ScrollToCaret()
        End Sub

        ''' <summary>Replaces a range as one undoable action unless the document is read-only.</summary>
        Friend Sub ReplaceRange(ByVal start As Integer, ByVal length As Integer, ByVal text As String, ByVal name As String)
            If Doc.ReadOnly Then Return
            Doc.Replace(start, length, text, name)
        End Sub

        Friend Sub Paste()
            Dim data As IDataObject = Clipboard.GetDataObject()
            If data Is Nothing Then Return
            Dim e As New CustomDataObjectTextEventArgs(data, "Paste", CStr(If(data.GetData(DataFormats.UnicodeText), data.GetData(DataFormats.Text))))
            RaiseEvent CustomDataObjectText(Me, e)
            If Not String.IsNullOrEmpty(e.Text) Then ReplaceRange(SelectedView.Selection.FirstOffset, SelectedView.Selection.Length, e.Text, "Paste")
        End Sub

        Private Sub Box_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles Box.DragEnter
            If e.Data.GetDataPresent(DataFormats.Text) OrElse e.Data.GetDataPresent(DataFormats.FileDrop) Then e.Effect = DragDropEffects.Copy
        End Sub

        Private Sub Box_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles Box.DragDrop
            Dim args As New CustomDataObjectTextEventArgs(e.Data, "DragDrop", CStr(e.Data.GetData(DataFormats.Text)))
            RaiseEvent CustomDataObjectText(Me, args)
            If String.IsNullOrEmpty(args.Text) Then Return
            Dim offset As Integer = Box.GetCharIndexFromPosition(Box.PointToClient(New Point(e.X, e.Y)))
            ReplaceRange(offset, 0, args.Text, "Drag and Drop")
        End Sub

#End Region

#Region " Keys and typing "

        Private Shared Function IsWordChar(ByVal c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c
        End Function

        Private Sub Box_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Box.KeyDown
            Dim search As Global.ActiproSoftware.SyntaxEditor.IncrementalSearch = SelectedView.FindReplace.IncrementalSearch
            Dim handled As Boolean = True
            If search.Active AndAlso e.KeyCode = Keys.Back Then
                search.Type(ControlChars.Back)
            ElseIf search.Active AndAlso (e.KeyCode = Keys.Escape OrElse e.KeyCode = Keys.Enter) Then
                search.Active = False
            ElseIf MemberBox.Visible AndAlso (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.PageUp OrElse e.KeyCode = Keys.PageDown) Then
                Dim stepBy As Integer = If(e.KeyCode = Keys.Up, -1, If(e.KeyCode = Keys.Down, 1, If(e.KeyCode = Keys.PageUp, -8, 8)))
                MemberBox.SelectedIndex = Math.Max(0, Math.Min(MemberBox.Items.Count - 1, MemberBox.SelectedIndex + stepBy))
            ElseIf MemberBox.Visible AndAlso (e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Tab OrElse e.KeyCode = Keys.Escape) Then
                CloseMemberList(e.KeyCode <> Keys.Escape)
            ElseIf Tip.Visible AndAlso e.KeyCode = Keys.Escape Then
                HideTip()
            ElseIf e.Control AndAlso e.KeyCode = Keys.Z Then
                Doc.UndoRedo.Undo()
            ElseIf e.Control AndAlso e.KeyCode = Keys.Y Then
                Doc.UndoRedo.Redo()
            ElseIf (e.Control AndAlso e.KeyCode = Keys.V) OrElse (e.Shift AndAlso e.KeyCode = Keys.Insert) Then
                SelectedView.PasteFromClipboard()
            ElseIf (e.Control AndAlso e.KeyCode = Keys.X) OrElse (e.Shift AndAlso e.KeyCode = Keys.Delete) Then
                SelectedView.CutToClipboard()
            ElseIf e.Control AndAlso (e.KeyCode = Keys.C OrElse e.KeyCode = Keys.Insert) Then
                SelectedView.CopyToClipboard()
            ElseIf e.KeyCode = Keys.Insert AndAlso e.Modifiers = Keys.None Then
                OverwriteMode = Not OverwriteMode
            Else
                handled = False
                If search.Active AndAlso e.KeyValue >= Keys.PageUp AndAlso e.KeyValue <= Keys.Down Then search.Active = False
            End If
            If handled Then
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        End Sub

        Private Sub Box_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles Box.KeyPress
            OnKeyPress(e)
            If e.Handled Then Return
            If SelectedView.FindReplace.IncrementalSearch.Active Then
                SelectedView.FindReplace.IncrementalSearch.Type(e.KeyChar)
                e.Handled = True
                Return
            End If
            If Doc.ReadOnly Then Return
            If m_OverwriteMode AndAlso Box.SelectionLength = 0 AndAlso Not Char.IsControl(e.KeyChar) Then
                Dim at As Integer = Box.SelectionStart
                If at < Doc.Text.Length AndAlso Doc.Text(at) <> ControlChars.Lf Then
                    busy = True
                    Box.Select(at, 1)
                    busy = False
                End If
            End If
            typedChar = If(e.KeyChar = ControlChars.Cr OrElse Not Char.IsControl(e.KeyChar), e.KeyChar, ChrW(0))
        End Sub

        ''' <summary>
        ''' After a typed character is in the document: auto replace and case correction of the word it ends, smart
        ''' indent on Enter, triggers, and the member list and info tip that follow the caret.
        ''' </summary>
        Private Sub AfterTyped()
            Dim ch As Char = typedChar
            typedChar = ChrW(0)
            Dim caretAt As Integer = Caret.Offset
            If ch <> ChrW(0) AndAlso Not IsWordChar(ch) AndAlso caretAt > 0 Then caretAt += CompleteWord(caretAt - 1)
            If ch = ControlChars.Cr Then
                Dim line As Integer = Doc.Lines.IndexOf(caretAt)
                If line > 0 Then
                    Dim prev As String = Doc.Lines(line - 1).Text
                    Dim indent As Integer = prev.Length - prev.TrimStart(" "c, ControlChars.Tab).Length
                    Dim e As New SmartIndentEventArgs(indent)
                    RaiseEvent SmartIndent(Me, e)
                    If e.IndentAmount > 0 Then
                        Doc.Replace(caretAt, 0, If(e.IndentAmount <= indent, prev.Substring(0, e.IndentAmount), New String(" "c, e.IndentAmount)), "Typing")
                        caretAt += e.IndentAmount
                    End If
                End If
            End If
            SetSelection(caretAt, 0)
            If ch <> ChrW(0) Then
                For Each t As ActiproSoftware.SyntaxEditor.Trigger In Doc.Language.Triggers
                    If t.Character = ch AndAlso Not Doc.Language.IsTextKey(Doc.Tokens.GetTokenAtOffset(caretAt - 1).Key) Then
                        RaiseEvent Trigger(Me, New TriggerEventArgs(t))
                    End If
                Next
            End If
            If ch = ")"c Then HideTip()
            If MemberBox.Visible Then FilterMemberList()
        End Sub

        ''' <summary>Auto replace or case correction of the word ending at endOffset; returns the change in length.</summary>
        Private Function CompleteWord(ByVal endOffset As Integer) As Integer
            Dim start As Integer = endOffset
            While start > 0 AndAlso IsWordChar(Doc.Text(start - 1))
                start -= 1
            End While
            If start = endOffset OrElse Doc.Language.IsTextKey(Doc.Tokens.GetTokenAtOffset(start).Key) Then Return 0
            Dim word As String = Doc.GetSubstring(start, endOffset - start)
            Dim entry As AutoReplaceEntry = Doc.Language.AutoReplace.Find(Function(a) a.FindText = word)
            Dim spelling As String = Nothing
            If entry IsNot Nothing Then
                Doc.Replace(start, word.Length, entry.ReplaceText, "Auto Replace")
                RaiseEvent AutoReplacePerformed(Me, New AutoReplaceEventArgs(entry))
                Return entry.ReplaceText.Length - word.Length
            ElseIf Doc.AutoCaseCorrectEnabled AndAlso Doc.Language.Spellings.TryGetValue(word, spelling) AndAlso spelling <> word Then
                Doc.Replace(start, word.Length, spelling, "Auto Case Correct")
            End If
            Return 0
        End Function

#End Region

#Region " Selection, mouse and margin "

        Private Sub Box_SelectionChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Box.SelectionChanged
            If busy OrElse Doc Is Nothing OrElse Box.TextLength <> Doc.Text.Length Then Return
            Dim pos As Position = Doc.OffsetToPosition(Caret.Offset)
            Dim lineText As String = Doc.Lines(pos.Line).Text
            Dim column As Integer = 0
            For i As Integer = 0 To Math.Min(pos.Character, lineText.Length) - 1
                ' Tab stops here are fixed at every four columns, whereas Actipro SyntaxEditor
                ' takes the tab width from the document's tab size setting.
                column = If(lineText(i) = ControlChars.Tab, (column \ 4 + 1) * 4, column + 1)
            Next
            RaiseEvent SelectionChanged(Me, New SelectionEventArgs(New Position(pos.Line + 1, pos.Character + 1), column + 1))
            If MemberBox.Visible AndAlso Caret.Offset < listStart Then CloseMemberList(False)
            MarginBar.Invalidate()
        End Sub

        Private Sub Box_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Box.Click
            OnClick(e)
        End Sub

        Private Sub Box_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Box.MouseDown
            HideTip()
            CloseMemberList(False)
            SelectedView.FindReplace.IncrementalSearch.Active = False
        End Sub

        Private Sub Box_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Box.MouseMove
            If e.Location = hoverPoint Then Return
            hoverPoint = e.Location
            HoverTimer.Stop()
            HoverTimer.Start()
            If quickInfoShown Then HideTip()
        End Sub

        Private Sub Box_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Box.MouseLeave
            HoverTimer.Stop()
        End Sub

        ''' <summary>Asks for quick info on the token under the resting mouse.</summary>
        Private Sub HoverTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles HoverTimer.Tick
            HoverTimer.Stop()
            If Doc.Text.Length = 0 OrElse MemberBox.Visible Then Return
            Dim offset As Integer = Box.GetCharIndexFromPosition(hoverPoint)
            Dim p As Point = Box.GetPositionFromCharIndex(offset)
            Dim h As Integer = Box.Font.Height
            If hoverPoint.Y < p.Y OrElse hoverPoint.Y > p.Y + h OrElse hoverPoint.X < p.X - 1 OrElse hoverPoint.X > p.X + h Then Return
            Dim args As New IntelliPromptQuickInfoEventArgs(Doc.Tokens.GetTokenAtOffset(offset))
            RaiseEvent IntelliPromptQuickInfoRequested(Me, args)
            If Not String.IsNullOrEmpty(args.ToolTipText) Then
                ShowTip(args.ToolTipText, New Point(Box.Left + hoverPoint.X, Box.Top + p.Y + h + 4))
                quickInfoShown = True
            End If
        End Sub

        Private Sub Box_VScroll(ByVal sender As Object, ByVal e As EventArgs) Handles Box.VScroll
            MarginBar.Invalidate()
        End Sub

        Private Sub UpdateMargin()
            If Doc Is Nothing Then Return
            Dim w As Integer = If(m_IndicatorMarginVisible, 20, 0) + 4 + m_SelectionMarginWidth
            If m_LineNumberMarginVisible Then w += TextRenderer.MeasureText(New String("9"c, Math.Max(3, CStr(Doc.Lines.Count).Length)), Font).Width
            MarginBar.Width = w
            MarginBar.Invalidate()
        End Sub

        Private Function LineAt(ByVal y As Integer) As Integer
            Return Box.GetLineFromCharIndex(Box.GetCharIndexFromPosition(New Point(1, y)))
        End Function

        ''' <summary>Indicators (by priority), line numbers and modification marks of the visible lines.</summary>
        Private Sub Margin_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles MarginBar.Paint
            Dim g As Graphics = e.Graphics
            Dim h As Integer = Box.Font.Height
            Dim indicatorWidth As Integer = If(m_IndicatorMarginVisible, 20, 0)
            g.Clear(Box.BackColor)
            If indicatorWidth > 0 Then g.FillRectangle(SystemBrushes.Control, 0, 0, indicatorWidth, MarginBar.Height)
            For line As Integer = LineAt(0) To Doc.Lines.Count - 1
                Dim y As Integer = Box.GetPositionFromCharIndex(Doc.Lines(line).StartOffset).Y
                If y > MarginBar.Height Then Exit For
                Dim lineIndex As Integer = line
                If indicatorWidth > 0 Then
                    For Each ind As LineIndicator In Doc.Indicators.Items.Where(Function(i) i.LineIndex = lineIndex).OrderBy(Function(i) i.Priority)
                        ind.Paint(g, New Rectangle(2, y + (h - 16) \ 2, 16, 16))
                    Next
                End If
                If m_LineNumberMarginVisible Then
                    TextRenderer.DrawText(g, CStr(line + 1), Font, New Rectangle(indicatorWidth, y, MarginBar.Width - indicatorWidth - 4 - m_SelectionMarginWidth, h), Color.Teal, TextFormatFlags.Right)
                End If
                If Doc.LineModificationMarkingEnabled AndAlso line < Doc.Marks.Count AndAlso Not Doc.Marks(line).IsEmpty Then
                    Using b As New SolidBrush(Doc.Marks(line))
                        g.FillRectangle(b, MarginBar.Width - 4 - m_SelectionMarginWidth, y, 3, h)
                    End Using
                End If
            Next
        End Sub

        ''' <summary>A click beside the indicators raises IndicatorMarginClick; beside the numbers it selects the line.</summary>
        Private Sub Margin_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MarginBar.MouseDown
            Dim line As Integer = LineAt(e.Y)
            If m_IndicatorMarginVisible AndAlso e.X < 20 Then
                RaiseEvent IndicatorMarginClick(Me, New IndicatorMarginClickEventArgs(line))
            Else
                SetSelection(Doc.Lines(line).StartOffset, Doc.Lines(line).Length + 1)
            End If
        End Sub

        Private Class MarginPanel
            Inherits Control

            Public Sub New()
                SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
            End Sub
        End Class

#End Region

#Region " Popups "

        Friend Function PopupPoint(ByVal offset As Integer) As Point
            Dim p As Point = Box.GetPositionFromCharIndex(offset)
            Return New Point(Box.Left + p.X, Box.Top + p.Y + Box.Font.Height + 2)
        End Function

        Private Sub Place(ByVal c As Control, ByVal p As Point)
            c.Location = New Point(Math.Max(0, Math.Min(p.X, ClientSize.Width - c.Width)), Math.Max(0, Math.Min(p.Y, ClientSize.Height - c.Height)))
            c.Visible = True
            c.BringToFront()
        End Sub

        Friend Sub ShowTip(ByVal text As String, ByVal p As Point)
            text = Regex.Replace(text, "<br\s*/?>", ControlChars.Lf, RegexOptions.IgnoreCase)
            Tip.Text = WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", ""))
            Place(Tip, p)
        End Sub

        Friend Sub HideTip()
            Tip.Visible = False
            quickInfoShown = False
        End Sub

        Friend Sub ShowMemberList(ByVal list As IntelliPromptMemberList)
            MemberBox.Items.Clear()
            MemberBox.Items.AddRange(list.Items.OrderBy(Function(i) i.Text, StringComparer.OrdinalIgnoreCase).ToArray())
            If MemberBox.Items.Count = 0 Then Return
            listStart = Caret.Offset
            MemberBox.Height = Math.Min(10, MemberBox.Items.Count) * MemberBox.ItemHeight + 4
            Place(MemberBox, PopupPoint(listStart))
            MemberBox.SelectedIndex = 0
            Box.Focus()
        End Sub

        Friend ReadOnly Property SelectedMember As IntelliPromptMemberListItem
            Get
                Return CType(MemberBox.SelectedItem, IntelliPromptMemberListItem)
            End Get
        End Property

        ''' <summary>Selects the first item that starts with the word typed since the list opened.</summary>
        Private Sub FilterMemberList()
            Dim caretAt As Integer = Caret.Offset
            Dim typed As String = If(caretAt >= listStart, Doc.GetSubstring(listStart, caretAt - listStart), ".")
            If Not typed.All(AddressOf IsWordChar) Then
                CloseMemberList(False)
                Return
            End If
            For i As Integer = 0 To MemberBox.Items.Count - 1
                If MemberBox.Items(i).ToString().StartsWith(typed, StringComparison.OrdinalIgnoreCase) Then
                    MemberBox.SelectedIndex = i
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>Closes the member list; on commit the selected item replaces the word typed since it opened.</summary>
        Friend Sub CloseMemberList(ByVal commit As Boolean)
            If Not MemberBox.Visible Then Return
            Dim e As New CancelEventArgs
            RaiseEvent IntelliPromptMemberListClosing(Me, e)
            If e.Cancel Then Return
            MemberBox.Visible = False
            HideTip()
            Dim item As IntelliPromptMemberListItem = SelectedMember
            If commit AndAlso item IsNot Nothing AndAlso Caret.Offset >= listStart Then
                Dim pre As String = If(String.IsNullOrEmpty(item.AutoCompletePreText), item.Text, item.AutoCompletePreText)
                ReplaceRange(listStart, Caret.Offset - listStart, pre & item.AutoCompletePostText, "IntelliPrompt")
                SetSelection(listStart + pre.Length, 0)
            End If
            Box.Focus()
        End Sub

        Private Sub MemberBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MemberBox.SelectedIndexChanged
            If SelectedMember IsNot Nothing AndAlso Not String.IsNullOrEmpty(SelectedMember.Description) Then
                ShowTip(SelectedMember.Description, New Point(MemberBox.Right + 2, MemberBox.Top))
            End If
        End Sub

        Private Sub MemberBox_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles MemberBox.DoubleClick
            CloseMemberList(True)
        End Sub

        Friend Sub OnIncrementalSearch(ByVal type As IncrementalSearchEventType, ByVal results As FindReplaceResultSet)
            RaiseEvent IncrementalSearch(Me, New IncrementalSearchEventArgs(type, If(results, New FindReplaceResultSet(0))))
        End Sub

#End Region

    End Class

    Public Class Selection
        Private ReadOnly editor As SyntaxEditor

        Friend Sub New(ByVal editor As SyntaxEditor)
            Me.editor = editor
        End Sub

        ''' <summary>Setting it moves the caret there and empties the selection.</summary>
        Public Property StartOffset As Integer
            Get
                Return editor.Box.SelectionStart
            End Get
            Set(ByVal value As Integer)
                editor.SetSelection(value, 0)
            End Set
        End Property

        Public ReadOnly Property EndOffset As Integer
            Get
                Return editor.Box.SelectionStart + editor.SelectionLength
            End Get
        End Property

        Public ReadOnly Property FirstOffset As Integer
            Get
                Return editor.Box.SelectionStart
            End Get
        End Property

        Friend ReadOnly Property LastOffset As Integer
            Get
                Return EndOffset
            End Get
        End Property

        Friend ReadOnly Property Length As Integer
            Get
                Return editor.SelectionLength
            End Get
        End Property

        Public ReadOnly Property FirstPosition As Position
            Get
                Return editor.Document.OffsetToPosition(FirstOffset)
            End Get
        End Property

        Public ReadOnly Property EndPosition As Position
            Get
                Return editor.Document.OffsetToPosition(EndOffset)
            End Get
        End Property

        Public Sub SelectAll()
            editor.SetSelection(0, editor.Document.Text.Length)
        End Sub
    End Class

    Public Class Caret
        Private ReadOnly editor As SyntaxEditor
        ''' <summary>
        ''' The value is only stored in this stub, and the caret is the RichTextBox's own. Actipro
        ''' SyntaxEditor draws the insert-mode caret at this width.
        ''' </summary>
        Public Property InsertWidth As Byte = 2

        Friend Sub New(ByVal editor As SyntaxEditor)
            Me.editor = editor
        End Sub

        Public Property Offset As Integer
            Get
                Return editor.SelectedView.Selection.EndOffset
            End Get
            Set(ByVal value As Integer)
                editor.SetSelection(value, 0)
            End Set
        End Property

        Public ReadOnly Property Position As Position
            Get
                Return editor.Document.OffsetToPosition(Offset)
            End Get
        End Property
    End Class

    Public Class EditorView
        Private ReadOnly editor As SyntaxEditor
        Public ReadOnly Property Selection As Selection
        Public ReadOnly Property FindReplace As FindReplace

        Friend Sub New(ByVal editor As SyntaxEditor)
            Me.editor = editor
            Selection = New Selection(editor)
            FindReplace = New FindReplace(editor)
        End Sub

        Public ReadOnly Property SelectedText As String
            Get
                Return editor.Document.GetSubstring(Selection.FirstOffset, Selection.Length)
            End Get
        End Property

        Public Sub ScrollToCaret()
            editor.Box.ScrollToCaret()
        End Sub

        Public Sub CopyToClipboard()
            If Selection.Length > 0 Then Clipboard.SetText(SelectedText.Replace(ControlChars.Lf, ControlChars.CrLf))
        End Sub

        Public Sub CutToClipboard()
            If editor.Document.ReadOnly Then Return
            CopyToClipboard()
            editor.ReplaceRange(Selection.FirstOffset, Selection.Length, "", "Cut")
        End Sub

        Public Sub PasteFromClipboard()
            editor.Paste()
        End Sub

        ''' <summary>Deletes the selection, or the character after the caret.</summary>
        Public Sub Delete()
            Dim length As Integer = Selection.Length
            If length = 0 AndAlso Selection.FirstOffset < editor.Document.Text.Length Then length = 1
            editor.ReplaceRange(Selection.FirstOffset, length, "", "Delete")
        End Sub

        ''' <summary>Rewrites each selected line (the caret line when nothing spans lines) and selects them.</summary>
        Private Sub EditLines(ByVal edit As Func(Of String, String), ByVal name As String)
            Dim doc As Document = editor.Document
            Dim first As Integer = doc.Lines.IndexOf(Selection.FirstOffset)
            Dim last As Integer = doc.Lines.IndexOf(Selection.LastOffset)
            If last > first AndAlso doc.Lines(last).StartOffset = Selection.LastOffset Then last -= 1
            Dim start As Integer = doc.Lines(first).StartOffset
            Dim block As String = doc.GetSubstring(start, doc.Lines(last).EndOffset - start)
            Dim result As String = String.Join(ControlChars.Lf, block.Split(ControlChars.Lf).Select(edit).ToArray())
            editor.ReplaceRange(start, block.Length, result, name)
            editor.SetSelection(start, result.Length)
        End Sub

        Public Sub CommentLines(ByVal delimiter As String)
            EditLines(Function(l) delimiter & l, "Comment Lines")
        End Sub

        Public Sub UncommentLines(ByVal delimiter As String)
            EditLines(Function(l)
                          Dim t As String = l.TrimStart(" "c, ControlChars.Tab)
                          If Not t.StartsWith(delimiter) Then Return l
                          Return l.Substring(0, l.Length - t.Length) & t.Substring(delimiter.Length)
                      End Function, "Uncomment Lines")
        End Sub

        Public Sub Indent()
            If editor.Document.Lines.IndexOf(Selection.FirstOffset) = editor.Document.Lines.IndexOf(Selection.LastOffset) Then
                editor.ReplaceRange(Selection.FirstOffset, Selection.Length, ControlChars.Tab, "Indent")
            Else
                EditLines(Function(l) ControlChars.Tab & l, "Indent")
            End If
        End Sub

        Public Sub Outdent()
            EditLines(Function(l)
                          If l.StartsWith(ControlChars.Tab) Then Return l.Substring(1)
                          Return l.Substring(Math.Min(4, l.Length - l.TrimStart(" "c).Length))
                      End Function, "Outdent")
        End Sub

        ''' <summary>Removes the spaces and tabs of the selection, or those around the caret.</summary>
        Public Sub DeleteHorizontalWhitespace()
            Dim text As String = editor.Document.Text
            Dim s As Integer = Selection.FirstOffset
            Dim e As Integer = Selection.LastOffset
            If s = e Then
                While s > 0 AndAlso (text(s - 1) = " "c OrElse text(s - 1) = ControlChars.Tab)
                    s -= 1
                End While
                While e < text.Length AndAlso (text(e) = " "c OrElse text(e) = ControlChars.Tab)
                    e += 1
                End While
            End If
            Dim kept As String = text.Substring(s, e - s).Replace(" ", "").Replace(ControlChars.Tab, "")
            editor.ReplaceRange(s, e - s, kept, "Delete Horizontal Whitespace")
        End Sub

        Public Sub ChangeCharacterCasing(ByVal casing As CharacterCasing)
            Dim start As Integer = Selection.FirstOffset
            Dim text As String = SelectedText
            If text.Length = 0 Then Return
            editor.ReplaceRange(start, text.Length, If(casing = CharacterCasing.Upper, text.ToUpper(), If(casing = CharacterCasing.Lower, text.ToLower(), text)), "Change Casing")
            editor.SetSelection(start, text.Length)
        End Sub

        Public Sub GoToLine(ByVal lineIndex As Integer)
            editor.SetSelection(editor.Document.Lines(lineIndex).StartOffset, 0)
        End Sub

        Public Sub GotoNextLineIndicator(ByVal name As String)
            GotoLineIndicator(name, 1)
        End Sub

        Public Sub GotoPreviousLineIndicator(ByVal name As String)
            GotoLineIndicator(name, -1)
        End Sub

        ''' <summary>Moves to the nearest line after (or before) the caret line with an indicator of that name, wrapping.</summary>
        Private Sub GotoLineIndicator(ByVal name As String, ByVal direction As Integer)
            Dim lines As List(Of Integer) = editor.Document.Indicators.Items.Where(Function(i) i.Name = name).Select(Function(i) i.LineIndex).Distinct().OrderBy(Function(l) l * direction).ToList()
            If lines.Count = 0 Then Return
            Dim current As Integer = Selection.EndPosition.Line
            Dim target As Integer = lines.Find(Function(l) (l - current) * direction > 0)
            If Not lines.Exists(Function(l) (l - current) * direction > 0) Then target = lines(0)
            GoToLine(target)
        End Sub

        ''' <summary>
        ''' The collapsedText argument is ignored here. Actipro SyntaxEditor shows that text in
        ''' place of the node's content while the node is collapsed.
        ''' </summary>
        Public Function CreateOutliningNodeFromSelection(ByVal collapsedText As Object) As OutliningNode
            If Selection.Length = 0 Then Return Nothing
            Return editor.Document.Outlining.Add(Selection.FirstOffset, Selection.LastOffset)
        End Function
    End Class

    Public Class IntelliPromptMemberListItem
        Public Property Text As String
        ''' <summary>
        ''' The index is stored but never drawn here, because the list box shows only each item's
        ''' text. Actipro's member list shows the image at this index from its ImageList beside the
        ''' item.
        ''' </summary>
        Friend ImageIndex As Integer
        Friend Description As String
        Friend AutoCompletePreText As String
        Friend AutoCompletePostText As String = ""

        Public Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal description As String)
            Me.Text = text
            Me.ImageIndex = imageIndex
            Me.Description = description
        End Sub

        Public Sub New(ByVal text As String, ByVal imageIndex As Integer, ByVal description As String, ByVal autoCompletePreText As String, ByVal autoCompletePostText As String)
            Me.New(text, imageIndex, description)
            Me.AutoCompletePreText = autoCompletePreText
            Me.AutoCompletePostText = autoCompletePostText
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class IntelliPromptMemberList
        Private ReadOnly editor As SyntaxEditor
        Friend ReadOnly Items As New List(Of IntelliPromptMemberListItem)
        Public Property ImageList As ImageList

        Friend Sub New(ByVal editor As SyntaxEditor)
            Me.editor = editor
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Sub Add(ByVal item As IntelliPromptMemberListItem)
            Items.Add(item)
        End Sub

        Public Sub Clear()
            Items.Clear()
        End Sub

        ''' <summary>Shows the items in a list at the caret; typing selects, Enter or Tab inserts, Escape closes.</summary>
        Public Sub Show()
            editor.ShowMemberList(Me)
        End Sub

        Public ReadOnly Property SelectedItem As IntelliPromptMemberListItem
            Get
                Return editor.SelectedMember
            End Get
        End Property
    End Class

    Public Class IntelliPromptInfoTip
        Private ReadOnly editor As SyntaxEditor
        Public ReadOnly Property Info As New List(Of String)

        Friend Sub New(ByVal editor As SyntaxEditor)
            Me.editor = editor
        End Sub

        Public Sub Show(ByVal offset As Integer)
            editor.ShowTip(String.Join("<br/>", Info), editor.PopupPoint(offset))
        End Sub

        Public Sub Hide()
            editor.HideTip()
        End Sub
    End Class

    Public Class IntelliPrompt
        Public ReadOnly Property MemberList As IntelliPromptMemberList
        Public ReadOnly Property InfoTip As IntelliPromptInfoTip

        Friend Sub New(ByVal editor As SyntaxEditor)
            MemberList = New IntelliPromptMemberList(editor)
            InfoTip = New IntelliPromptInfoTip(editor)
        End Sub
    End Class

    Public Class PrintSettings
        Private ReadOnly editor As SyntaxEditor
        Private nextLine As Integer
        Public Property DocumentTitle As String = ""
        Public ReadOnly Property PrintDocument As New PrintDocument

        Friend Sub New(ByVal editor As SyntaxEditor)
            Me.editor = editor
            AddHandler PrintDocument.BeginPrint, AddressOf BeginPrint
            AddHandler PrintDocument.PrintPage, AddressOf PrintPage
        End Sub

        Private Sub BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
            nextLine = 0
            PrintDocument.DocumentName = DocumentTitle
        End Sub

        ''' <summary>The title above the margin, then as many lines as fit.</summary>
        Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            Dim font As Font = editor.Font
            Dim h As Single = font.GetHeight(e.Graphics)
            Dim r As Rectangle = e.MarginBounds
            e.Graphics.DrawString(DocumentTitle, font, Brushes.Black, r.Left, r.Top - 2 * h)
            Dim y As Single = r.Top
            Dim lines As DocumentLineCollection = editor.Document.Lines
            While nextLine < lines.Count AndAlso y + h <= r.Bottom
                e.Graphics.DrawString(lines(nextLine).Text.Replace(ControlChars.Tab, "    "), font, Brushes.Black, r.Left, y)
                y += h
                nextLine += 1
            End While
            e.HasMorePages = nextLine < lines.Count
        End Sub
    End Class

End Namespace
