''' <summary>
''' Asks the user for a single name-like word: callers set the title and the starting text through
''' the properties, show the form, and read GplAskUser once it returns DialogResult.OK. Keystroke
''' filtering turns spaces into underscores and drops listed punctuation, and OK stays disabled
''' while the box is empty.
''' </summary>
Public Class dlgPrompt
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

    Public Property GplAskUser() As String
        Get
            Return txtPrompt.Text
        End Get
        Set(ByVal Value As String)
            txtPrompt.Text = Value
        End Set
    End Property

    Public WriteOnly Property GplSetTitle() As String
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    Private Sub txtPrompt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrompt.KeyPress
        ' Enter submits only while OK is enabled, so an empty answer cannot be accepted this way.
        If e.KeyChar = Chr(13) AndAlso btnOK.Enabled Then btnOK_Click(sender, e)

        'Do not allow Spaces
        If e.KeyChar = Chr(32) Then
            ' The space is dropped and an underscore goes at the caret instead.
            txtPrompt.SelectedText = "_"
            ' Handled stops the TextBox from also inserting the space; the underscore still raises
            ' TextChanged, which enables OK.
            e.Handled = True
            Return
        End If

        'Do not allow non-alphanumeric characters
        If InStr("!@#$%^&*():;'|\=+-~`,.<>*-+{}[]/?", e.KeyChar.ToString) > 0 Then
            ' InStr gives 0 when the character is absent, so letters, digits and underscore pass
            ' through.
            e.Handled = True
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub txtPrompt_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrompt.TextChanged
        If txtPrompt.Text.Length = 0 Then
            btnOK.Enabled = False
        Else
            btnOK.Enabled = True
        End If
    End Sub
End Class
