Partial Public Class dlgViewCode
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        rtData.ReadOnly = True

    End Sub

    Public Sub GplSetdata(ByVal Data As String)
        rtData.Text = Data
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        ' Hide keeps the dialog undisposed so it can be shown again after another GplSetdata.
        Me.Hide()
    End Sub

    Private Sub rtData_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtData.KeyPress
        If Char.IsControl(e.KeyChar) Then Return
        MessageBox.Show("This dialog is for viewing generated code and cannot be edited.", "Read Only", _
            MessageBoxButtons.OK, MessageBoxIcon.Warning)
        ' The box is read-only, so the text stays as generated; the Copy menu and shortcut still work.
        e.Handled = True
    End Sub
    Private Sub cmCopyMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmCopyMenuItem.Click
        rtData.Copy()
    End Sub

End Class
