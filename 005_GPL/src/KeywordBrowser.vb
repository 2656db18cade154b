' Reads ClassDef.pcs from the current working directory, splits the text into <Def>...</Def>
' blocks and turns each block into a Keyword by pulling out the text between known tag pairs.
' GetKeywordList reads the whole file and passes it to GetObjectBlocks. GetObjectBlocks pairs tags
' by position and hands each block's inner text to DecodeObjectblock. Results collect in the
' ObjectBlocks field, which is cleared at the start of each non-empty parse and returned itself,
' so every call hands back the same list instance. Keyword is a plain property holder for one
' definition.
Imports System
Imports System.IO
Imports System.Collections
Imports System.Text.RegularExpressions

Public Class KeywordBrowser
	' Class KeywordBrowser

    Private GPLAppPath As String = System.IO.Directory.GetCurrentDirectory() & "\"
    Private GPLres As String = "ClassDef.pcs"
	Private ObjectBlocks As New ArrayList

	''' <summary>
	''' Returns Nothing if opening or reading the file throws, for example when it is missing;
	''' otherwise it returns the parsed list.
	''' </summary>
	Public Function GetKeywordList() As System.Collections.ArrayList
		Try
            Dim DataIn As String
            Dim ObjBlocStream As StreamReader
			ObjBlocStream = File.OpenText(GPLAppPath & GPLres)
            DataIn = ObjBlocStream.ReadToEnd
			ObjBlocStream.Close()
			Return Me.GetObjectBlocks(DataIn)
		Catch ex As Exception
            Return Nothing
		End Try
	End Function

	'  Takes the Configuration file and breaks it into Keywords and puts them in a structure
	Private Function GetObjectBlocks(ByVal DataIn As String) As ArrayList
		'  Parse file to break out objectblocks
		If DataIn IsNot Nothing AndAlso DataIn.Length <> 0 Then
			ObjectBlocks.Clear()
			Dim k As Integer
			' The k-th <Def> is paired with the k-th </Def>, so nested definitions are not
			' supported.
			Dim start As MatchCollection = Regex.Matches(DataIn, "<Def>")
			Dim finish As MatchCollection = Regex.Matches(DataIn, "</Def>")
			' Example: "<Def>A</Def><Def>B</Def>" has starts at 0 and 12 and ends at 6 and 18, so
			' strt=5, fin=6 gives "A" and strt=17, fin=18 gives "B".
			For k = 0 To start.Count - 1
				' A missing </Def> makes finish.Item(k) throw, and an end tag before its start
				' gives a negative length; the per-block Catch skips only that block.
				Try
					Dim temp As String
					Dim strt, fin As Integer
					strt = start.Item(k).Index + "<Def>".Length
					fin = finish.Item(k).Index
					temp = DataIn.Substring(strt, fin - strt)
					Dim block As New Keyword
					block = DecodeObjectblock(temp)
					' DecodeObjectblock returns Nothing only when an extraction throws, so such
					' definitions are dropped from the list.
					If Not block Is Nothing Then
						Me.ObjectBlocks.Add(block)
					End If
				Catch ex As Exception
				End Try
			Next
		End If
		Return Me.ObjectBlocks
	End Function

	'  Takes a keyword definition and place the data in the Ojbecttype structure
	Private Function DecodeObjectblock(ByVal dataIn As String) As Keyword
		' ptr is never assigned, so it stays 0 and every lookup uses the first match.
		Dim ptr, starting, ending As Integer
		Dim LowLimit, UpperLimit As MatchCollection
		Dim ObjBlock As New Keyword
		Try
			LowLimit = Regex.Matches(dataIn, "<Name>")
			UpperLimit = Regex.Matches(dataIn, "</Name>")
			' Both the opening and the closing tag must be present; a block with only one of them
			' leaves the field untouched.
			If LowLimit.Count > 0 And UpperLimit.Count > 0 Then
				starting = LowLimit.Item(ptr).Index + "<Name>".Length
				ending = UpperLimit.Item(ptr).Index
				' An empty element such as <Name></Name> gives ending = starting, so the field
				' keeps its default instead of becoming an empty string.
				If ending > starting Then
					ObjBlock.Name = dataIn.Substring(starting, ending - starting)
				End If
			End If
			LowLimit = Regex.Matches(dataIn, "<Description>")
			UpperLimit = Regex.Matches(dataIn, "</Description>")
			If LowLimit.Count > 0 And UpperLimit.Count > 0 Then
				starting = LowLimit.Item(ptr).Index + "<Description>".Length
				ending = UpperLimit.Item(ptr).Index
				If ending > starting Then
					ObjBlock.Description = dataIn.Substring(starting, ending - starting)
				End If
			End If
			LowLimit = Regex.Matches(dataIn, "<ImageIndex>")
			UpperLimit = Regex.Matches(dataIn, "</ImageIndex>")
			If LowLimit.Count > 0 And UpperLimit.Count > 0 Then
				starting = LowLimit.Item(ptr).Index + "<ImageIndex>".Length
				ending = UpperLimit.Item(ptr).Index
				If ending > starting Then
					' CInt rounds numeric text ("3.7" becomes 4) and throws on non-numeric text,
					' and the outer Catch then discards the whole Keyword.
					ObjBlock.ImageIndex = CInt(dataIn.Substring(starting, ending - starting))
				End If
			End If
			LowLimit = Regex.Matches(dataIn, "<MemberOf>")
			UpperLimit = Regex.Matches(dataIn, "</MemberOf>")
			If LowLimit.Count > 0 And UpperLimit.Count > 0 Then
				starting = LowLimit.Item(ptr).Index + "<MemberOf>".Length
				ending = UpperLimit.Item(ptr).Index
				If ending > starting Then
					ObjBlock.MemberOf = dataIn.Substring(starting, ending - starting)
				End If
			End If
			LowLimit = Regex.Matches(dataIn, "<Display>")
			UpperLimit = Regex.Matches(dataIn, "</Display>")
			If LowLimit.Count > 0 And UpperLimit.Count > 0 Then
				starting = LowLimit.Item(ptr).Index + "<Display>".Length
				ending = UpperLimit.Item(ptr).Index
				If ending > starting Then
					ObjBlock.Display = dataIn.Substring(starting, ending - starting)
				End If
			End If
			LowLimit = Regex.Matches(dataIn, "<Output>")
			UpperLimit = Regex.Matches(dataIn, "</Output>")
			If LowLimit.Count > 0 And UpperLimit.Count > 0 Then
				starting = LowLimit.Item(ptr).Index + "<Output>".Length
				ending = UpperLimit.Item(ptr).Index
				If ending > starting Then
					ObjBlock.Output = dataIn.Substring(starting, ending - starting)
				End If
			End If
			LowLimit = Regex.Matches(dataIn, "<HelpLink>")
			UpperLimit = Regex.Matches(dataIn, "</HelpLink>")
			If LowLimit.Count > 0 And UpperLimit.Count > 0 Then
				starting = LowLimit.Item(ptr).Index + "<HelpLink>".Length
				ending = UpperLimit.Item(ptr).Index
				If ending > starting Then
					ObjBlock.HelpLink = dataIn.Substring(starting, ending - starting)
				End If
			End If
			LowLimit = Regex.Matches(dataIn, "<Hide>")
			UpperLimit = Regex.Matches(dataIn, "</Hide>")
			If LowLimit.Count > 0 And UpperLimit.Count > 0 Then
				starting = LowLimit.Item(ptr).Index + "<Hide>".Length
				ending = UpperLimit.Item(ptr).Index
				If ending > starting Then
					' Same conversion rule as ImageIndex: bad text here drops the entire
					' definition.
					ObjBlock.Hidden = CInt(dataIn.Substring(starting, ending - starting))
				End If
			End If
			' Reached only when every present field was extracted and converted without error.
			Return ObjBlock
		Catch ex As Exception
		End Try
		Return Nothing
	End Function


	' End Class KeywordBrowser
End Class 'Keywordbrowser

''' <summary>
''' Holds one parsed definition. Output starts as "" and Hidden as 0, while the other strings start
''' as Nothing and ImageIndex as 0.
''' </summary>
Public Class Keyword
    Private kwName As String
    Private kwDescription As String
    Private kwMemberOf As String
    Private kwImageIndex As Integer
    Private kwHelpLink As String
    Private kwDisplay As String
    Private kwOutput As String = ""
    Private kwHide As Integer = 0


    Public Property [Name]() As String
        Get
            Return Me.kwName
        End Get
        Set(ByVal Value As String)
            kwName = Value
        End Set
    End Property


    Public Property [Description]() As String
        Get
            Return kwDescription
        End Get
        Set(ByVal Value As String)
            kwDescription = Value
        End Set
    End Property


    Public Property [MemberOf]() As String
        Get
            Return Me.kwMemberOf
        End Get
        Set(ByVal Value As String)
            kwMemberOf = Value
        End Set
    End Property


    Public Property [ImageIndex]() As Integer
        Get
            Return Me.kwImageIndex
        End Get
        Set(ByVal Value As Integer)
            kwImageIndex = Value
        End Set
    End Property


    Public Property [HelpLink]() As String
        Get
            Return Me.kwHelpLink
        End Get
        Set(ByVal Value As String)
            kwHelpLink = Value
        End Set
    End Property

    Public Property [Display]() As String
        Get
            Return Me.kwDisplay
        End Get
        Set(ByVal Value As String)
            kwDisplay = Value
        End Set
    End Property

    Public Property [Output]() As String
        Get
            Return Me.kwOutput
        End Get
        Set(ByVal Value As String)
            kwOutput = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled from the &lt;Hide&gt; tag, so the property name and the tag name differ.
    ''' </summary>
    Public Property [Hidden]() As Integer
        Get
            Return Me.kwHide
        End Get
        Set(ByVal Value As Integer)
            kwHide = Value
        End Set
    End Property


End Class 'Keyword
