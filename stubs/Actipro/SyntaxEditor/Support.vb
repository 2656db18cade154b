' Stands in for Actipro SyntaxEditor (ActiproSoftware.SyntaxEditor): enums, positions and event arguments.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace ActiproSoftware.Drawing

    Public Class Range
        Public ReadOnly Min As Integer
        Public ReadOnly Max As Integer

        Public Sub New(ByVal startOffset As Integer, ByVal endOffset As Integer)
            Min = Math.Min(startOffset, endOffset)
            Max = Math.Max(startOffset, endOffset)
        End Sub
    End Class

End Namespace

Namespace ActiproSoftware.SyntaxEditor

    Public Enum LineEndStyle
        CarriageReturn
        CarriageReturnNewLine
        NewLine
    End Enum

    Public Enum HtmlExportType
        InlineStyles
    End Enum

    Public Enum OutliningMode
        None
        Manual
        Automatic
    End Enum

    Public Enum SyntaxEditorSplitType
        None
        DualHorizontal
        DualVertical
        FourWay
    End Enum

    Public Enum IncrementalSearchEventType
        Activated
        Search
        Deactivated
        CharacterIgnored
    End Enum

    Public Structure Position
        Public Line As Integer
        Public Character As Integer

        Friend Sub New(ByVal line As Integer, ByVal character As Integer)
            Me.Line = line
            Me.Character = character
        End Sub
    End Structure

    Public Class InvalidLanguageDefinitionException
        Inherits Exception

        Friend Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public Class AutoReplaceEntry
        Public Property FindText As String
        Public Property ReplaceText As String

        Public Sub New(ByVal findText As String, ByVal replaceText As String)
            Me.FindText = findText
            Me.ReplaceText = replaceText
        End Sub
    End Class

    Public Class Trigger
        Public Property Key As String
        Friend Character As Char
    End Class

    Public Class SemanticVBDotNetParser
    End Class

    Public Class DocumentModificationEventArgs
        Inherits EventArgs
        Public ReadOnly Property Document As Document

        Friend Sub New(ByVal document As Document)
            Me.Document = document
        End Sub
    End Class

    Public Class SyntaxLanguageEventArgs
        Inherits EventArgs
        Public ReadOnly Property Language As SyntaxLanguage

        Friend Sub New(ByVal language As SyntaxLanguage)
            Me.Language = language
        End Sub
    End Class

    Public Class AutoReplaceEventArgs
        Inherits EventArgs
        Friend ReadOnly Entry As AutoReplaceEntry

        Friend Sub New(ByVal entry As AutoReplaceEntry)
            Me.Entry = entry
        End Sub

        Public Overrides Function ToString() As String
            Return Entry.FindText & " -> " & Entry.ReplaceText
        End Function
    End Class

    Public Class CustomDataObjectTextEventArgs
        Inherits EventArgs
        Public ReadOnly Property DataObject As IDataObject
        Public ReadOnly Property Source As String
        Public Property Text As String

        Friend Sub New(ByVal dataObject As IDataObject, ByVal source As String, ByVal text As String)
            Me.DataObject = dataObject
            Me.Source = source
            Me.Text = text
        End Sub
    End Class

    Public Class SelectionEventArgs
        Inherits EventArgs
        Public ReadOnly Property DisplayPosition As Position
        Public ReadOnly Property DisplayCharacterColumn As Integer

        Friend Sub New(ByVal displayPosition As Position, ByVal displayCharacterColumn As Integer)
            Me.DisplayPosition = displayPosition
            Me.DisplayCharacterColumn = displayCharacterColumn
        End Sub
    End Class

    Public Class SmartIndentEventArgs
        Inherits EventArgs
        Friend IndentAmount As Integer

        Friend Sub New(ByVal indentAmount As Integer)
            Me.IndentAmount = indentAmount
        End Sub
    End Class

    Public Class TriggerEventArgs
        Inherits EventArgs
        Public ReadOnly Property Trigger As Trigger

        Friend Sub New(ByVal trigger As Trigger)
            Me.Trigger = trigger
        End Sub
    End Class

    Public Class IndicatorMarginClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property LineIndex As Integer

        Friend Sub New(ByVal lineIndex As Integer)
            Me.LineIndex = lineIndex
        End Sub
    End Class

    Public Class IntelliPromptQuickInfoEventArgs
        Inherits EventArgs
        Public ReadOnly Property Token As Token
        Public Property ToolTipText As String = ""

        Friend Sub New(ByVal token As Token)
            Me.Token = token
        End Sub
    End Class

    Public Class IncrementalSearchEventArgs
        Inherits EventArgs
        Public ReadOnly Property EventType As IncrementalSearchEventType
        Public ReadOnly Property ResultSet As FindReplaceResultSet

        Friend Sub New(ByVal eventType As IncrementalSearchEventType, ByVal resultSet As FindReplaceResultSet)
            Me.EventType = eventType
            Me.ResultSet = resultSet
        End Sub
    End Class

End Namespace
