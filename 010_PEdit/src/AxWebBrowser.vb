''' <summary>
''' Subclasses the ActiveX web browser so a mouse-activation message first focuses the control if
''' unfocused; every message, including focus messages, then reaches the base handler.
''' </summary>
Public Class AxWebBrowser
    Inherits AxSHDocVw.AxWebBrowser

    Private Const WM_SETFOCUS As Integer = 7
    Private Const WM_MOUSEACTIVATE As Integer = 33

    Public Sub New()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_SETFOCUS
            Case WM_MOUSEACTIVATE
                If Not Me.Focused Then
                    Me.Focus()
                End If
        End Select
        MyBase.WndProc(m)
    End Sub
End Class
