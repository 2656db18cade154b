Imports TcpGplEdit


Partial Public Class GplOutput
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Sub GPLOutputSet(ByVal data As String)
        ' clear the output and add the data sent
        reOutput.Clear()
        reOutput.AppendText(data)
        reOutput.ScrollToCaret()
    End Sub

    Public Sub GPLOutputAppend(ByVal data As String)
        ' appends the data sent to the output
        reOutput.AppendText(data)
        ' Checked after each append, so the text can pass 20000 characters by one chunk. The trim
        ' then keeps half of the lines, not half of the characters.
        If reOutput.Text.Length > 20000 Then
            ' keep the length of the string low
            Dim drop() As String
            drop = reOutput.Text.Split(ControlChars.Lf)
            ' / gives a Double, which is rounded here and at the loop start; 5 lines keep indexes
            ' 2 to 4, and 4 lines keep 2 to 3.
            Dim keep(drop.Length - drop.Length / 2 - 1) As String
            Dim count1, count2 As Integer
            count1 = 0
            For count2 = drop.Length / 2 To drop.Length - 1
                If count2 < drop.Length - 1 Then
                    keep(count1) = drop(count2) & ControlChars.CrLf
                Else
                    ' The last piece gets no line break, so no extra empty line appears.
                    keep(count1) = drop(count2)
                End If
                count1 += 1
            Next
            reOutput.Clear()
            reOutput.AppendText(Join(keep, ""))
        End If
        reOutput.ScrollToCaret()
    End Sub

    Public Sub GPLActivate(ByVal GplComm As Communications, ByVal isCon As Boolean)
        ' activate the output portion of the GPL
    End Sub

    Public Sub GPLDeactivate()
        ' deactivate the output portion of the GPL
        reOutput.Clear()
    End Sub

    Private Sub cmClearMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmClearMenuItem.Click
        reOutput.Clear()
    End Sub

    Private Sub cmCopyMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmCopyMenuItem.Click
        reOutput.Copy()
    End Sub

End Class
