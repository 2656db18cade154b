' Stands in for Actipro SyntaxEditor (ActiproSoftware.SyntaxEditor): a language read from a plain XML definition and
' the lexer it drives (whitespace, line ends, comments, strings, word lists, numbers, parentheses, punctuation).
Imports System.Drawing
Imports System.IO
Imports System.Xml

Namespace ActiproSoftware.SyntaxEditor

    Public Class SyntaxLanguageProperty
        Friend Key As String
        Public Property Value As String
    End Class

    Public Class SyntaxLanguageCollection
        Inherits List(Of SyntaxLanguage)

        Public Overrides Function ToString() As String
            Return String.Join(", ", ConvertAll(Function(l) l.Key).ToArray())
        End Function
    End Class

    Public Class SyntaxLanguage
        Public Property Key As String = "PlainText"
        Public Property SemanticParser As Object
        Public ReadOnly Property Properties As New Dictionary(Of String, SyntaxLanguageProperty)
        Public ReadOnly Property AutoReplace As New List(Of AutoReplaceEntry)
        Friend ReadOnly Triggers As New List(Of Trigger)

        Friend CommentStart As String = ""
        Friend CommentStartKey As String = "CommentStartToken"
        Friend CommentKey As String = "CommentDefaultToken"
        Friend StringDelimiter As String = ""
        Friend StringKey As String = "StringDefaultToken"
        Friend Colors As New Dictionary(Of String, Color)
        ' Word or two-word phrase (one space between) to its token key, and to its spelling in the definition.
        Friend Words As Dictionary(Of String, String)
        Friend Spellings As Dictionary(Of String, String)

        Public Sub New()
            SetCase(False)
        End Sub

        Private Sub SetCase(ByVal caseSensitive As Boolean)
            Dim cmp As StringComparer = If(caseSensitive, StringComparer.Ordinal, StringComparer.OrdinalIgnoreCase)
            Words = New Dictionary(Of String, String)(cmp)
            Spellings = New Dictionary(Of String, String)(cmp)
        End Sub

        Public Shared Function GetLanguageCollection(ByVal language As SyntaxLanguage) As SyntaxLanguageCollection
            Dim list As New SyntaxLanguageCollection
            list.Add(language)
            Return list
        End Function

        Friend Shared Function Load(ByVal path As String) As SyntaxLanguage
            Dim xml As New XmlDocument
            Dim lang As New SyntaxLanguage
            Try
                xml.Load(path)
                Dim root As XmlElement = xml.DocumentElement
                ' Only a root named Language with flat child elements (Property, Trigger, Comment,
                ' String, Words) is accepted here. Actipro's dynamic language definitions use a
                ' SyntaxLanguage root and describe lexing through lexical states and pattern
                ' groups.
                If root.Name <> "Language" Then Throw New XmlException("The root element must be <Language>.")
                lang.Key = root.GetAttribute("Key")
                lang.SetCase(root.GetAttribute("CaseSensitive").ToLower = "true")
                For Each el As XmlElement In root.SelectNodes("*")
                    Dim key As String = el.GetAttribute("Key")
                    If el.HasAttribute("Color") Then lang.Colors(key) = ColorTranslator.FromHtml(el.GetAttribute("Color"))
                    Select Case el.Name
                        Case "Property"
                            lang.Properties(key) = New SyntaxLanguageProperty With {.Key = key, .Value = el.GetAttribute("Value")}
                        Case "Trigger"
                            lang.Triggers.Add(New Trigger With {.Key = key, .Character = el.GetAttribute("Character")(0)})
                        Case "Comment"
                            lang.CommentStart = el.GetAttribute("Start")
                            lang.CommentStartKey = el.GetAttribute("StartKey")
                            lang.CommentKey = key
                            If el.HasAttribute("Color") Then lang.Colors(lang.CommentStartKey) = lang.Colors(key)
                        Case "String"
                            lang.StringDelimiter = el.GetAttribute("Delimiter")
                            lang.StringKey = key
                        Case "Words"
                            For Each w As String In el.InnerText.Split(","c)
                                Dim word As String = String.Join(" ", w.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries))
                                If word.Length > 0 Then
                                    lang.Words(word) = key
                                    lang.Spellings(word) = word
                                End If
                            Next
                        Case Else
                            Throw New XmlException("Unknown element <" & el.Name & ">.")
                    End Select
                Next
            Catch ex As Exception When TypeOf ex Is XmlException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is IndexOutOfRangeException
                Throw New InvalidLanguageDefinitionException("Invalid language definition " & path & ": " & ex.Message, ex)
            End Try
            Return lang
        End Function

        Friend Function ColorOf(ByVal key As String) As Color
            Dim c As Color
            If Colors.TryGetValue(key, c) Then Return c
            Return Color.Empty
        End Function

        Friend Function IsTextKey(ByVal key As String) As Boolean
            Return key = CommentKey OrElse key = CommentStartKey OrElse key = StringKey
        End Function

        Private Shared Function IsWordChar(ByVal c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c
        End Function

        ''' <summary>
        ''' Token 0 is an empty start token and the last one an empty end token, so a stream position of 0 means
        ''' the start of the document.
        ''' </summary>
        Friend Function Tokenize(ByVal text As String) As List(Of Token)
            Dim tokens As New List(Of Token)
            tokens.Add(New Token(Me, "DocumentStartToken", 0, ""))
            Dim n As Integer = text.Length
            Dim i As Integer = 0
            ' The token kinds and the order in which they are tried are fixed in code here.
            ' Actipro's dynamic lexer matches whatever patterns and states the language definition
            ' declares.
            While i < n
                Dim c As Char = text(i)
                Dim j As Integer = i + 1
                Dim key As String
                If c = ControlChars.Lf Then
                    key = "LineTerminatorToken"
                ElseIf c = " "c OrElse c = ControlChars.Tab OrElse c = ControlChars.Cr Then
                    While j < n AndAlso (text(j) = " "c OrElse text(j) = ControlChars.Tab OrElse text(j) = ControlChars.Cr)
                        j += 1
                    End While
                    key = "WhitespaceToken"
                ElseIf CommentStart.Length > 0 AndAlso String.Compare(text, i, CommentStart, 0, CommentStart.Length, StringComparison.OrdinalIgnoreCase) = 0 Then
                    j = i + CommentStart.Length
                    tokens.Add(New Token(Me, CommentStartKey, i, text.Substring(i, j - i)))
                    i = j
                    While j < n AndAlso text(j) <> ControlChars.Lf
                        j += 1
                    End While
                    If j = i Then Continue While
                    key = CommentKey
                ElseIf StringDelimiter.Length > 0 AndAlso c = StringDelimiter(0) Then
                    While j < n AndAlso text(j) <> ControlChars.Lf AndAlso text(j) <> c
                        j += 1
                    End While
                    If j < n AndAlso text(j) = c Then j += 1
                    key = StringKey
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    While j < n AndAlso IsWordChar(text(j))
                        j += 1
                    End While
                    Dim word As String = text.Substring(i, j - i)
                    ' A two-word phrase such as "End Sub" is one token.
                    Dim k As Integer = j
                    While k < n AndAlso (text(k) = " "c OrElse text(k) = ControlChars.Tab)
                        k += 1
                    End While
                    Dim m As Integer = k
                    While m < n AndAlso IsWordChar(text(m))
                        m += 1
                    End While
                    If k > j AndAlso m > k AndAlso Words.TryGetValue(word & " " & text.Substring(k, m - k), key) Then
                        j = m
                    ElseIf Not Words.TryGetValue(word, key) Then
                        key = "IdentifierToken"
                    End If
                ElseIf Char.IsDigit(c) Then
                    While j < n AndAlso (IsWordChar(text(j)) OrElse (text(j) = "."c AndAlso j + 1 < n AndAlso Char.IsDigit(text(j + 1))))
                        j += 1
                    End While
                    key = "NumberToken"
                ElseIf c = "("c Then
                    key = "OpenParenthesisToken"
                ElseIf c = ")"c Then
                    key = "CloseParenthesisToken"
                Else
                    key = "PunctuationToken"
                End If
                tokens.Add(New Token(Me, key, i, text.Substring(i, j - i)))
                i = j
            End While
            tokens.Add(New Token(Me, "EndOfDocumentToken", n, ""))
            Return tokens
        End Function
    End Class

    Public Class Token
        Public ReadOnly Property Language As SyntaxLanguage
        Public ReadOnly Property Key As String
        Public ReadOnly Property StartOffset As Integer
        Public ReadOnly Property Text As String

        Friend Sub New(ByVal language As SyntaxLanguage, ByVal key As String, ByVal startOffset As Integer, ByVal text As String)
            Me.Language = language
            Me.Key = key
            Me.StartOffset = startOffset
            Me.Text = text
        End Sub

        Public ReadOnly Property Length As Integer
            Get
                Return Text.Length
            End Get
        End Property

        ''' <summary>Offset of the token's last character, so Tokens.IndexOf(EndOffset) is the token itself.</summary>
        Public ReadOnly Property EndOffset As Integer
            Get
                Return StartOffset + Text.Length - 1
            End Get
        End Property
    End Class

    Public Class TokenCollection
        Private ReadOnly items As List(Of Token)

        Friend Sub New(ByVal items As List(Of Token))
            Me.items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        Default Friend ReadOnly Property Item(ByVal index As Integer) As Token
            Get
                Return items(index)
            End Get
        End Property

        ''' <summary>
        ''' Index of the token holding the character at offset; the start token before the text, the end token after it.
        ''' </summary>
        Public Function IndexOf(ByVal offset As Integer) As Integer
            If offset < 0 Then Return 0
            Dim lo As Integer = 1
            Dim hi As Integer = items.Count - 1
            While lo < hi
                Dim mid As Integer = (lo + hi + 1) \ 2
                If items(mid).StartOffset <= offset Then lo = mid Else hi = mid - 1
            End While
            Return lo
        End Function

        Public Function GetTokenAtOffset(ByVal offset As Integer) As Token
            Return items(IndexOf(offset))
        End Function
    End Class

    Public Class TokenStream
        Private ReadOnly tokens As TokenCollection

        ''' <summary>Index of the token the next Read returns.</summary>
        Public Property Position As Integer

        Friend Sub New(ByVal tokens As TokenCollection, ByVal index As Integer)
            Me.tokens = tokens
            Position = Math.Max(0, Math.Min(index, tokens.Count - 1))
        End Sub

        ''' <summary>Returns the token at Position and moves past it; past the end it keeps returning the end token.</summary>
        Public Function Read() As Token
            Dim t As Token = tokens(Math.Max(0, Math.Min(Position, tokens.Count - 1)))
            If Position < tokens.Count Then Position += 1
            Return t
        End Function

        ''' <summary>Moves back one token and returns it.</summary>
        Public Function ReadReverse() As Token
            If Position > 0 Then Position -= 1
            Return tokens(Math.Min(Position, tokens.Count - 1))
        End Function
    End Class

    Public Class TextStream
        Private ReadOnly document As Document

        Friend Offset As Integer

        Friend Sub New(ByVal document As Document, ByVal offset As Integer)
            Me.document = document
            Me.Offset = offset
        End Sub

        Public ReadOnly Property CurrentToken As Token
            Get
                Return document.Tokens.GetTokenAtOffset(Offset)
            End Get
        End Property
    End Class

End Namespace
