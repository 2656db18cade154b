''' <summary>
''' Evaluates a GPL expression through the owner: GPLDebugEvalItem hands over the item and the
''' display mode (a chrMode) and the handler returns the text shown in the result box.
''' </summary>
Public Class dlgEvaluate
    Inherits System.Windows.Forms.Form

    Public Event GPLDebugEvalItem(ByVal EvalItem As String, ByVal mode As Integer, ByRef EvalResults As String)

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        cbMode.SelectedIndex = chrMode.filter
    End Sub

    Public Sub GPLInitSelect(ByVal Selection As String)
        txtItem.Text = Selection
        btnEvaluate_Click(Nothing, Nothing)
    End Sub

    Private Sub btnEvaluate_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEvaluate.Click
        Dim results As String = ""
        RaiseEvent GPLDebugEvalItem(txtItem.Text, cbMode.SelectedIndex, results)
        txtResult.Text = results
    End Sub

    ' The owner shows this same dialog again for each selection, so closing only hides it.
    Private Sub dlgEvaluate_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
