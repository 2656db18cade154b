Imports System.Reflection

''' <summary>
''' Answers the modal dialogs that the code under test opens (MessageBox and ShowDialog forms), so a
''' test can drive a handler that asks the user something. Each dialog seen is recorded as
''' "caption: text"; MessageBoxes are closed with the answer given, other modal forms are handed to
''' OnDialog (which may fill them in and must close them) or closed with Cancel.
''' </summary>
Public Class ModalAnswerer
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Public Answer As DialogResult
    Public OnDialog As Action(Of Form)
    Private WithEvents Tick As New Timer With {.Interval = 50}
    ' The dialogs answered and still showing; Mono shows the same dialog form again on a later ShowDialog,
    ' at times before a tick has seen it hidden, so a form leaves the set as soon as it hides.
    Private ReadOnly Answered As New HashSet(Of Form)

    Public Sub New(Optional ByVal answer As DialogResult = DialogResult.OK)
        Me.Answer = answer
        Tick.Start()
    End Sub

    Private Sub Tick_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tick.Tick
        Answered.RemoveWhere(Function(f) Not f.Visible)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse Not f.Visible OrElse Not Answered.Add(f) Then Continue For
            Dim hidden As EventHandler = Nothing
            hidden = Sub()
                         If f.Visible Then Return
                         Answered.Remove(f)
                         RemoveHandler f.VisibleChanged, hidden
                     End Sub
            AddHandler f.VisibleChanged, hidden
            If f.GetType().Name = "MessageBoxForm" Then
                Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Seen.Add(f.Text & ": " & CStr(text?.GetValue(f)))
                f.DialogResult = Answer
            Else
                Seen.Add(f.Text)
                If OnDialog IsNot Nothing Then OnDialog(f) Else f.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Stop()
        Tick.Dispose()
    End Sub
End Class
