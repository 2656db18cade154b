''' <summary>
''' Builds a form with two editors, loading an XML language into the first and a C# language into
''' the second from files under languagePath, which must end with a separator, then showing sample
''' text.
''' </summary>
Public Class SingleLineModeForm

    Public Sub New(ByVal languagePath As String)
        MyBase.New()

        '
        ' Required for Windows Form Designer support
        '
        Me.InitializeComponent()

        ' Load languages in
        Me.editor.Document.LoadLanguageFromXml(languagePath & "ActiproSoftware.XML.xml", 0)
        Me.editor.Text = "<text>This is an XML language test.</text> <!-- Comment -->"

        Me.editor2.Document.LoadLanguageFromXml(languagePath & "ActiproSoftware.CSharp.xml", 0)
        Me.editor2.Text = "int i = 50;  // Use ReadOnly mode for copyable code samples"

    End Sub

End Class
