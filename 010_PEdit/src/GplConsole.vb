' Turns a rich text box into a line-based controller console. GPLActivate enables it from the
' connection's state, GPLDeactivate clears and disables it, and pressing Enter sends the caret's
' current line through SendCmd and appends the reply.
Partial Public Class GplConsole
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub GPLActivate(ByVal GplComm As TcpGplEdit.Communications, ByVal isCon As Boolean)
        ' Enabling follows IsActive only at call time, so a later drop is caught by the key
        ' handler's own check.
        If GplComm.IsActive Then
            reConsole.Enabled = True
        Else
            reConsole.Enabled = False
        End If
    End Sub

    Public Sub GPLDeactivate()
        reConsole.Clear()
        reConsole.Enabled = False
    End Sub

    Private Sub reConsole_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles reConsole.KeyPress
        ' Checked on every key, so typing while disconnected sends nothing.
        If Not GPLCOMM.IsActive Then
            MessageBox.Show("Connection to controller is not active", "Connection Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If e.KeyChar = Chr(13) Then
            Dim CurrentLn As Integer
            ' A caret on the third line gives index 2, so that whole line is sent.
            CurrentLn = Me.reConsole.GetLineFromCharIndex(Me.reConsole.SelectionStart)
            Dim sSend As String = Me.reConsole.Lines(CurrentLn)
            Dim Msg As New TcpGplEdit.Communications.MessageObj
            Try
                Msg = GPLCOMM.SendCmd(sSend)
                ' Zero means success. Otherwise any data is shown, then "code:description" on its
                ' own line.
                If Msg.objStatusCode = 0 Then
                    Me.reConsole.AppendText(Msg.objData)
                Else
                    If Not Msg.objData Is Nothing Then Me.reConsole.AppendText(Msg.objData)
                    Me.reConsole.AppendText(Msg.objStatusCode.ToString & ":" & Msg.objStatusDesc & vbCrLf)
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Console Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If
    End Sub
End Class
