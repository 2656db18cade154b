Imports ActiproSoftware.SyntaxEditor

Imports System
Imports System.Windows.Forms

Public Class GoToLineForm

    ''' <summary>
    ''' Kept so the OK handler can check input against the document's line count at click time and
    ''' move the selected view.
    ''' </summary>
    Private editor As SyntaxEditor

    Public Sub New(ByVal editor As SyntaxEditor)
        Me.InitializeComponent()

        Me.editor = editor

        Me.lineNumberLabel.Text = "Line number (1 - " & editor.Document.Lines.Count.ToString() & "):"
        ' The caret's zero-based line index is shown one-based, matching the label's range.
        Me.lineNumberTextBox.Text = (editor.Document.Lines.IndexOf(editor.SelectedView.Selection.EndOffset) + 1).ToString()
        ' Selecting the prefilled number lets typing replace it outright.
        Me.lineNumberTextBox.SelectAll()
    End Sub

    Private Sub closeButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles closeButton.Click
        ' Closes without moving the caret.
        Me.Close()
    End Sub

    Private Sub okButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles okButton.Click
        Dim lineNumber As Integer
        Try
            ' Empty, non-numeric or overflowing input throws, and the dialog stays open.
            lineNumber = Int32.Parse(Me.lineNumberTextBox.Text.Trim())
        Catch
            MessageBox.Show(Me, "Please enter a valid number.", Application.ProductName)
            Return
        End Try

        ' Accepts only 1 through the line count; with 10 lines, entering 0 or 11 shows the message
        ' and keeps the dialog open.
        If lineNumber < 1 Or lineNumber > editor.Document.Lines.Count Then
            MessageBox.Show(Me, "Please enter a valid line number within the range.", Application.ProductName)
            Return
        End If

        ' The entry is one-based, so entering 1 goes to line index 0.
        Me.editor.SelectedView.GoToLine(lineNumber - 1)
        Me.Close()
    End Sub

End Class
