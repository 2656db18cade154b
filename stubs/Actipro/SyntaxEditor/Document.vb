' Stands in for Actipro SyntaxEditor (ActiproSoftware.SyntaxEditor): the document with its text, lines, tokens,
' indicators, undo/redo stacks, outlining state and file export.
Imports System.Drawing
Imports System.IO
Imports System.Linq
Imports System.Net
Imports System.Text

Namespace ActiproSoftware.SyntaxEditor

    Public Class Document
        Private m_Text As String = ""
        Private m_LineStarts As List(Of Integer)
        Private m_Tokens As TokenCollection
        Private m_Language As New SyntaxLanguage
        Private m_ReadOnly As Boolean
        ' Modification mark colour of each line (Color.Empty when unmodified).
        Friend Marks As New List(Of Color) From {Color.Empty}

        Public ReadOnly Property UndoRedo As UndoRedoManager
        Public ReadOnly Property Indicators As IndicatorCollection
        Public ReadOnly Property Outlining As New OutliningManager
        Public ReadOnly Property Lines As DocumentLineCollection
        Public Property Multiline As Boolean = True
        Public Property AutoCaseCorrectEnabled As Boolean
        Public Property LineModificationMarkingEnabled As Boolean
        Public Property LineModificationMarkingColor As Color = Color.Yellow

        Friend Event Modified(ByVal offset As Integer, ByVal removedLength As Integer, ByVal inserted As String, ByVal fromView As Boolean)
        Friend Event Reloaded()
        Friend Event IndicatorsChanged()
        Friend Event ReadOnlyChanged()
        Friend Event TextChanged(ByVal sender As Object, ByVal e As DocumentModificationEventArgs)
        Friend Event UndoRedoStateChanged(ByVal sender As Object, ByVal e As EventArgs)
        Friend Event SyntaxLanguageLoading(ByVal sender As Object, ByVal e As SyntaxLanguageEventArgs)
        Friend Event SyntaxLanguageLoaded(ByVal sender As Object, ByVal e As SyntaxLanguageEventArgs)

        Public Sub New()
            UndoRedo = New UndoRedoManager(Me)
            Indicators = New IndicatorCollection(Me, -1)
            Lines = New DocumentLineCollection(Me)
        End Sub

        Friend Shared Function Normalize(ByVal text As String) As String
            If text Is Nothing Then Return ""
            Return text.Replace(ControlChars.CrLf, ControlChars.Lf).Replace(ControlChars.Cr, ControlChars.Lf)
        End Function

        ''' <summary>Setting the text replaces the document like a load: the undo history and marks are cleared.</summary>
        Public Property Text As String
            Get
                Return m_Text
            End Get
            Set(ByVal value As String)
                m_Text = Normalize(value)
                If Not Multiline Then m_Text = m_Text.Replace(ControlChars.Lf, " ")
                m_LineStarts = Nothing
                m_Tokens = Nothing
                Marks = Enumerable.Repeat(Color.Empty, Lines.Count).ToList()
                UndoRedo.Clear()
                RaiseEvent Reloaded()
                RaiseEvent TextChanged(Me, New DocumentModificationEventArgs(Me))
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return m_ReadOnly
            End Get
            Set(ByVal value As Boolean)
                m_ReadOnly = value
                RaiseEvent ReadOnlyChanged()
            End Set
        End Property

        Public ReadOnly Property Language As SyntaxLanguage
            Get
                Return m_Language
            End Get
        End Property

        Public ReadOnly Property Tokens As TokenCollection
            Get
                If m_Tokens Is Nothing Then m_Tokens = New TokenCollection(m_Language.Tokenize(m_Text))
                Return m_Tokens
            End Get
        End Property

        Friend ReadOnly Property LineStarts As List(Of Integer)
            Get
                If m_LineStarts Is Nothing Then
                    m_LineStarts = New List(Of Integer) From {0}
                    Dim i As Integer = m_Text.IndexOf(ControlChars.Lf)
                    While i >= 0
                        m_LineStarts.Add(i + 1)
                        i = m_Text.IndexOf(ControlChars.Lf, i + 1)
                    End While
                End If
                Return m_LineStarts
            End Get
        End Property

        Public Function GetTokenStream(ByVal tokenIndex As Integer) As TokenStream
            Return New TokenStream(Tokens, tokenIndex)
        End Function

        Public Function GetTextStream(ByVal offset As Integer) As TextStream
            Return New TextStream(Me, offset)
        End Function

        Public Function GetSubstring(ByVal offset As Integer, ByVal length As Integer) As String
            Return m_Text.Substring(offset, length)
        End Function

        Public Function PositionToOffset(ByVal position As Position) As Integer
            Dim line As Integer = Math.Max(0, Math.Min(position.Line, Lines.Count - 1))
            Return Math.Min(Lines(line).StartOffset + Math.Max(0, position.Character), Lines(line).EndOffset)
        End Function

        Friend Function OffsetToPosition(ByVal offset As Integer) As Position
            Dim line As Integer = Lines.IndexOf(offset)
            Return New Position(line, offset - Lines(line).StartOffset)
        End Function

        ''' <summary>Replaces text as one undoable action.</summary>
        Friend Sub Replace(ByVal offset As Integer, ByVal length As Integer, ByVal text As String, ByVal name As String, Optional ByVal fromView As Boolean = False)
            Dim removed As String = m_Text.Substring(offset, length)
            text = Normalize(text)
            If removed = text Then Return
            Apply(offset, removed, text, fromView)
            UndoRedo.Record(New UndoableAction(offset, removed, text, name))
        End Sub

        Friend Sub Apply(ByVal offset As Integer, ByVal removed As String, ByVal inserted As String, ByVal fromView As Boolean)
            Dim line As Integer = Lines.IndexOf(offset)
            Dim removedLines As Integer = removed.Count(Function(c) c = ControlChars.Lf)
            Dim insertedLines As Integer = inserted.Count(Function(c) c = ControlChars.Lf)
            m_Text = m_Text.Remove(offset, removed.Length).Insert(offset, inserted)
            m_LineStarts = Nothing
            m_Tokens = Nothing
            Marks.RemoveRange(line, removedLines + 1)
            Marks.InsertRange(line, Enumerable.Repeat(LineModificationMarkingColor, insertedLines + 1))
            Indicators.Shift(line, removedLines, insertedLines)
            RaiseEvent Modified(offset, removed.Length, inserted, fromView)
            RaiseEvent TextChanged(Me, New DocumentModificationEventArgs(Me))
        End Sub

        Friend Sub OnIndicatorsChanged()
            RaiseEvent IndicatorsChanged()
        End Sub

        Friend Sub OnUndoRedoStateChanged()
            RaiseEvent UndoRedoStateChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub ChangeLineModificationMarkColor(ByVal oldColor As Color, ByVal newColor As Color)
            For i As Integer = 0 To Marks.Count - 1
                If Marks(i).ToArgb() = oldColor.ToArgb() AndAlso Not Marks(i).IsEmpty Then Marks(i) = newColor
            Next
            RaiseEvent IndicatorsChanged()
        End Sub

        Public Sub LoadLanguageFromXml(ByVal path As String, ByVal defaultInstance As Integer)
            Dim lang As SyntaxLanguage = SyntaxLanguage.Load(path)
            RaiseEvent SyntaxLanguageLoading(Me, New SyntaxLanguageEventArgs(lang))
            m_Language = lang
            Reparse()
            RaiseEvent SyntaxLanguageLoaded(Me, New SyntaxLanguageEventArgs(lang))
        End Sub

        Public Sub ResetLanguage()
            m_Language = New SyntaxLanguage
            Reparse()
        End Sub

        Public Sub Reparse()
            m_Tokens = Nothing
            RaiseEvent Reloaded()
        End Sub

        Public Sub LoadFile(ByVal path As String)
            Text = File.ReadAllText(path)
        End Sub

        Private Shared ReadOnly LineEnds() As String = {ControlChars.Cr, ControlChars.CrLf, ControlChars.Lf}

        Friend Function GetText(ByVal lineEnd As LineEndStyle) As String
            Return m_Text.Replace(ControlChars.Lf, LineEnds(CInt(lineEnd)))
        End Function

        Public Sub SaveFile(ByVal path As String, ByVal lineEnd As LineEndStyle)
            File.WriteAllText(path, GetText(lineEnd))
        End Sub

        Public Sub SaveFileAsHtml(ByVal path As String, ByVal exportType As HtmlExportType, ByVal lineEnd As LineEndStyle)
            Dim html As New StringBuilder("<html><head><title>Document</title></head><body><pre style=""font-family: Courier New"">")
            For Each t As Token In AllTokens(Tokens)
                Dim c As Color = m_Language.ColorOf(t.Key)
                If c.IsEmpty Then
                    html.Append(WebUtility.HtmlEncode(t.Text))
                Else
                    html.AppendFormat("<span style=""color: #{0:X6}"">{1}</span>", c.ToArgb() And &HFFFFFF, WebUtility.HtmlEncode(t.Text))
                End If
            Next
            html.Append("</pre></body></html>" & ControlChars.Lf)
            File.WriteAllText(path, html.ToString().Replace(ControlChars.Lf, LineEnds(CInt(lineEnd))))
        End Sub

        Public Sub SaveFileAsRtf(ByVal path As String, ByVal font As Font, ByVal lineEnd As LineEndStyle)
            File.WriteAllText(path, ToRtf(font, 0, m_Text.Length, LineEnds(CInt(lineEnd))))
        End Sub

        Private Shared Function AllTokens(ByVal tokens As TokenCollection) As IEnumerable(Of Token)
            Return Enumerable.Range(0, tokens.Count).Select(Function(i) tokens(i))
        End Function

        ''' <summary>RTF of the text between two offsets, one colour run per coloured token.</summary>
        Friend Function ToRtf(ByVal font As Font, ByVal startOffset As Integer, ByVal endOffset As Integer, ByVal lineEnd As String) As String
            Dim colors As List(Of Color) = m_Language.Colors.Values.Distinct().ToList()
            Dim rtf As New StringBuilder("{\rtf1\ansi\deff0{\fonttbl{\f0\fmodern " & font.Name & ";}}{\colortbl ;")
            For Each c As Color In colors
                rtf.AppendFormat("\red{0}\green{1}\blue{2};", c.R, c.G, c.B)
            Next
            rtf.AppendFormat("}}\f0\fs{0} ", CInt(font.SizeInPoints * 2))
            ' Spaces and line ends keep the colour of the run they are in, so runs stay long.
            Dim current As Integer = 0
            For Each t As Token In AllTokens(Tokens)
                If t.EndOffset < startOffset OrElse t.StartOffset >= endOffset Then Continue For
                Dim text As String = t.Text.Substring(Math.Max(0, startOffset - t.StartOffset))
                text = text.Substring(0, Math.Min(text.Length, endOffset - Math.Max(t.StartOffset, startOffset)))
                Dim index As Integer = colors.IndexOf(m_Language.ColorOf(t.Key)) + 1
                If t.Key = "WhitespaceToken" OrElse t.Key = "LineTerminatorToken" Then index = current
                If index <> current Then rtf.Append("\cf" & index & " ")
                current = index
                For Each ch As Char In text
                    Select Case ch
                        Case "\"c, "{"c, "}"c
                            rtf.Append("\" & ch)
                        Case ControlChars.Lf
                            rtf.Append("\par " & lineEnd)
                        Case ControlChars.Tab
                            rtf.Append("\tab ")
                        Case Else
                            If AscW(ch) > 127 Then rtf.Append("\u" & AscW(ch) & "?") Else rtf.Append(ch)
                    End Select
                Next
            Next
            rtf.Append("}")
            Return rtf.ToString()
        End Function
    End Class

    Public Class DocumentLine
        Private ReadOnly document As Document
        Friend ReadOnly Index As Integer

        Friend Sub New(ByVal document As Document, ByVal index As Integer)
            Me.document = document
            Me.Index = index
        End Sub

        Friend ReadOnly Property StartOffset As Integer
            Get
                Return document.LineStarts(Index)
            End Get
        End Property

        ''' <summary>Offset of the line end, before its terminator.</summary>
        Friend ReadOnly Property EndOffset As Integer
            Get
                If Index + 1 < document.LineStarts.Count Then Return document.LineStarts(Index + 1) - 1
                Return document.Text.Length
            End Get
        End Property

        Friend ReadOnly Property Length As Integer
            Get
                Return EndOffset - StartOffset
            End Get
        End Property

        Friend ReadOnly Property Text As String
            Get
                Return document.Text.Substring(StartOffset, Length)
            End Get
        End Property

        Public ReadOnly Property Indicators As IndicatorCollection
            Get
                Return New IndicatorCollection(document, Index)
            End Get
        End Property
    End Class

    Public Class DocumentLineCollection
        Private ReadOnly document As Document

        Friend Sub New(ByVal document As Document)
            Me.document = document
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return document.LineStarts.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As DocumentLine
            Get
                If index < 0 OrElse index >= Count Then Throw New ArgumentOutOfRangeException("index")
                Return New DocumentLine(document, index)
            End Get
        End Property

        ''' <summary>Index of the line holding offset.</summary>
        Public Function IndexOf(ByVal offset As Integer) As Integer
            Dim i As Integer = document.LineStarts.BinarySearch(offset)
            If i < 0 Then i = (Not i) - 1
            Return Math.Max(0, i)
        End Function
    End Class

    Public Class Indicator
        Public ReadOnly Property Name As String
        Friend ReadOnly Priority As Integer

        Public Sub New(ByVal name As String, ByVal priority As Integer)
            Me.Name = name
            Me.Priority = priority
        End Sub
    End Class

    Public Class LineIndicator
        Inherits Indicator
        Friend LineIndex As Integer

        Public Sub New(ByVal name As String, ByVal priority As Integer)
            MyBase.New(name, priority)
        End Sub

        ''' <summary>Draws the glyph in the indicator margin; bounds is the 16 by 16 square beside the line.</summary>
        Protected Overridable Sub DrawGlyph(ByVal g As Graphics, ByVal bounds As Rectangle)
        End Sub

        Friend Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle)
            DrawGlyph(g, bounds)
        End Sub
    End Class

    Public Class BookmarkIndicator
        Inherits LineIndicator
        Public Shared ReadOnly DefaultName As String = "Bookmark"

        Public Sub New()
            MyBase.New(DefaultName, 0)
        End Sub

        Protected Overrides Sub DrawGlyph(ByVal g As Graphics, ByVal bounds As Rectangle)
            Dim r As New Rectangle(bounds.X + 2, bounds.Y + 3, bounds.Width - 5, bounds.Height - 7)
            g.FillRectangle(Brushes.Cyan, r)
            g.DrawRectangle(Pens.DarkCyan, r)
        End Sub
    End Class

    ''' <summary>The document's line indicators, or those of one line when line is not -1.</summary>
    Public Class IndicatorCollection
        Implements IEnumerable
        Private ReadOnly document As Document
        Private ReadOnly line As Integer
        Friend Items As New List(Of LineIndicator)

        Friend Sub New(ByVal document As Document, ByVal line As Integer)
            Me.document = document
            Me.line = line
        End Sub

        Private ReadOnly Property All As List(Of LineIndicator)
            Get
                Return document.Indicators.Items
            End Get
        End Property

        Private Function Selected() As List(Of LineIndicator)
            Return All.FindAll(Function(i) line = -1 OrElse i.LineIndex = line)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Selected().Count
            End Get
        End Property

        Default Friend ReadOnly Property Item(ByVal index As Integer) As Indicator
            Get
                Return Selected()(index)
            End Get
        End Property

        Public Sub Add(ByVal indicator As LineIndicator, ByVal lineIndex As Integer)
            indicator.LineIndex = If(line = -1, lineIndex, line)
            All.Add(indicator)
            document.OnIndicatorsChanged()
        End Sub

        Public Sub Clear()
            All.RemoveAll(Function(i) line = -1 OrElse i.LineIndex = line)
            document.OnIndicatorsChanged()
        End Sub

        Public Sub Clear(ByVal name As String)
            All.RemoveAll(Function(i) (line = -1 OrElse i.LineIndex = line) AndAlso i.Name = name)
            document.OnIndicatorsChanged()
        End Sub

        Public Function Contains(ByVal name As String) As Boolean
            Return Selected().Exists(Function(i) i.Name = name)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Selected().GetEnumerator()
        End Function

        ''' <summary>Keeps indicators on their text when lines are removed or inserted after firstLine.</summary>
        Friend Sub Shift(ByVal firstLine As Integer, ByVal removedLines As Integer, ByVal insertedLines As Integer)
            If removedLines = insertedLines Then Return
            For Each i As LineIndicator In Items
                If i.LineIndex > firstLine + removedLines Then
                    i.LineIndex += insertedLines - removedLines
                ElseIf i.LineIndex > firstLine Then
                    i.LineIndex = firstLine
                End If
            Next
        End Sub
    End Class

    Friend Class UndoableAction
        Public Offset As Integer
        Public Removed As String
        Public Inserted As String
        Public Name As String

        Public Sub New(ByVal offset As Integer, ByVal removed As String, ByVal inserted As String, ByVal name As String)
            Me.Offset = offset
            Me.Removed = removed
            Me.Inserted = inserted
            Me.Name = name
        End Sub
    End Class

    Public Class UndoableActionStack
        Friend Items As New List(Of UndoableAction)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        ''' <summary>Name of the action at index; the most recent one is at Count - 1.</summary>
        Public Function GetName(ByVal index As Integer) As String
            Return Items(index).Name
        End Function

        Friend Function Pop() As UndoableAction
            Dim a As UndoableAction = Items(Items.Count - 1)
            Items.RemoveAt(Items.Count - 1)
            Return a
        End Function
    End Class

    Public Class UndoRedoManager
        Private ReadOnly document As Document
        Public ReadOnly Property UndoStack As New UndoableActionStack
        Public ReadOnly Property RedoStack As New UndoableActionStack

        Friend Sub New(ByVal document As Document)
            Me.document = document
        End Sub

        Public ReadOnly Property CanUndo As Boolean
            Get
                Return UndoStack.Count > 0
            End Get
        End Property

        Public ReadOnly Property CanRedo As Boolean
            Get
                Return RedoStack.Count > 0
            End Get
        End Property

        Public Sub Undo()
            If Not CanUndo OrElse document.ReadOnly Then Return
            Dim a As UndoableAction = UndoStack.Pop()
            document.Apply(a.Offset, a.Inserted, a.Removed, False)
            RedoStack.Items.Add(a)
            document.OnUndoRedoStateChanged()
        End Sub

        Public Sub Redo()
            If Not CanRedo OrElse document.ReadOnly Then Return
            Dim a As UndoableAction = RedoStack.Pop()
            document.Apply(a.Offset, a.Removed, a.Inserted, False)
            UndoStack.Items.Add(a)
            document.OnUndoRedoStateChanged()
        End Sub

        ''' <summary>Typing that continues the last typed text on the same line joins its action.</summary>
        Friend Sub Record(ByVal action As UndoableAction)
            Dim last As UndoableAction = If(CanUndo, UndoStack.Items(UndoStack.Count - 1), Nothing)
            If last IsNot Nothing AndAlso action.Name = "Typing" AndAlso last.Name = "Typing" AndAlso action.Removed.Length = 0 AndAlso
                last.Removed.Length = 0 AndAlso action.Offset = last.Offset + last.Inserted.Length AndAlso Not action.Inserted.Contains(ControlChars.Lf) Then
                last.Inserted &= action.Inserted
            Else
                UndoStack.Items.Add(action)
            End If
            RedoStack.Items.Clear()
            document.OnUndoRedoStateChanged()
        End Sub

        Friend Sub Clear()
            UndoStack.Items.Clear()
            RedoStack.Items.Clear()
            document.OnUndoRedoStateChanged()
        End Sub
    End Class

    Public Class OutliningNode
        Private ReadOnly children As New List(Of OutliningNode)
        Friend Parent As OutliningNode
        Public Property StartOffset As Integer
        Public Property EndOffset As Integer
        Public Property Expanded As Boolean = True

        Public ReadOnly Property Count As Integer
            Get
                Return children.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As OutliningNode
            Get
                Return children(index)
            End Get
        End Property

        Friend ReadOnly Property Nodes As List(Of OutliningNode)
            Get
                Return children
            End Get
        End Property

        Public Sub ToggleExpansion()
            Expanded = Not Expanded
        End Sub

        Public Sub CollapseDescendants()
            For Each n As OutliningNode In children
                n.Expanded = False
                n.CollapseDescendants()
            Next
        End Sub

        Public Sub ExpandDescendants()
            For Each n As OutliningNode In children
                n.Expanded = True
                n.ExpandDescendants()
            Next
        End Sub

        ''' <summary>The innermost node holding offset, or Nothing.</summary>
        Public Function FindNodeRecursive(ByVal offset As Integer) As OutliningNode
            For Each n As OutliningNode In children
                If offset >= n.StartOffset AndAlso offset < n.EndOffset Then
                    Return If(n.FindNodeRecursive(offset), n)
                End If
            Next
            Return Nothing
        End Function
    End Class

    Public Class OutliningManager
        Public Property Mode As OutliningMode = OutliningMode.Manual
        Public ReadOnly Property RootNode As New OutliningNode

        Public Sub Clear()
            RootNode.Nodes.Clear()
        End Sub

        Public Sub Remove(ByVal node As OutliningNode, ByVal removeChildren As Boolean)
            Dim parent As OutliningNode = node.Parent
            Dim at As Integer = parent.Nodes.IndexOf(node)
            parent.Nodes.RemoveAt(at)
            If Not removeChildren Then
                For Each child As OutliningNode In node.Nodes
                    child.Parent = parent
                Next
                parent.Nodes.InsertRange(at, node.Nodes)
            End If
        End Sub

        Friend Function Add(ByVal startOffset As Integer, ByVal endOffset As Integer) As OutliningNode
            Dim parent As OutliningNode = If(RootNode.FindNodeRecursive(startOffset), RootNode)
            Dim node As New OutliningNode With {.StartOffset = startOffset, .EndOffset = endOffset, .Parent = parent}
            parent.Nodes.Add(node)
            Return node
        End Function
    End Class

End Namespace
