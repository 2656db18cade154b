''' <summary>
''' Status dialog whose SetStatus setter shows a message and repaints at once, and whose HandleClick
''' calls the stored handler repeatedly with a busy cursor, showing the form once it returns False.
''' </summary>
Public Class dlgStatus

    Public Delegate Function ActionHandler() As Boolean
    Private mHandler As ActionHandler

    Public Property SetStatus() As String
        Get
            Return lblMessage.Text
        End Get
        Set(ByVal Value As String)
            lblMessage.Text = Value
            ' Refresh and DoEvents make the new text visible while the caller keeps blocking the
            ' UI thread.
            Me.Refresh()
            System.Windows.Forms.Application.DoEvents()
        End Set
    End Property

    Public Property MsgToDisplay() As ActionHandler
        Get
            Return mHandler
        End Get
        Set(ByVal Value As ActionHandler)
            mHandler = Value
        End Set
    End Property

    Public Sub HandleClick()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' MsgToDisplay must be set first; the loop runs until the handler returns False.
        Do While (mHandler() = True)

        Loop
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Show()
    End Sub

    Private Sub lblMessage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMessage.Click

    End Sub
End Class
