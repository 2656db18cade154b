''' <summary>
''' A preferences dialog that mirrors settings kept in Globals. The constructor builds the controls,
''' then copies each Globals value into its matching text box or check box. From then on, each
''' control's change handler writes its new value straight back to Globals as the user edits. The
''' noUpdate flag is raised during loading so that the change events fired by filling the controls
''' don't write values back.
''' </summary>
Public Class dlgPreferences

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        InitializeSettings()
    End Sub

    ''' <summary>
    ''' Has to run after InitializeComponent because it needs the controls to exist. Setting Text or
    ''' Checked here raises the change handlers, and noUpdate makes them return early.
    ''' </summary>
    Private Sub InitializeSettings()
        noUpdate = True
        txtIPAddress.Text = Globals.IpAddress
        txtProjectFolder.Text = Globals.projectFolder
        chkShowTool.Checked = Globals.ShowToolBar
        chkShowStatus.Checked = Globals.ShowStatusBar
        chkAutoPrompt.Checked = Globals.AutoPrompt
        chkAutoHelp.Checked = Globals.AutoBrowserHelp
        chkLogCom.Checked = Globals.LogComEnabled
        txtLogFile.Text = Globals.LogFileName
        chkSoftEstop.Checked = Globals.SoftEstopActive
        chkWebPrompt.Checked = Globals.UseWebPrompts
        noUpdate = False

    End Sub

    ''' <summary>
    ''' Any nonzero value makes every change handler skip its write to Globals.
    ''' </summary>
    Dim noUpdate As Integer = False

    Private Sub txtIPAddress_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtIPAddress.TextChanged
        ' True only while InitializeSettings is filling the controls.
        If noUpdate Then Exit Sub
        Globals.IpAddress = txtIPAddress.Text
    End Sub

    Private Sub txtProjectFolder_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProjectFolder.TextChanged
        If noUpdate Then Exit Sub
        Globals.projectFolder = txtProjectFolder.Text
    End Sub

    Private Sub chkShowTool_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTool.CheckedChanged
        If noUpdate Then Exit Sub
        Globals.ShowToolBar = chkShowTool.Checked
    End Sub

    Private Sub chkShowStatus_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowStatus.CheckedChanged
        If noUpdate Then Exit Sub
        Globals.ShowStatusBar = chkShowStatus.Checked
    End Sub

    Private Sub chkAutoPrompt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoPrompt.CheckedChanged
        If noUpdate Then Exit Sub
        Globals.AutoPrompt = chkAutoPrompt.Checked
    End Sub

    Private Sub chkAutoHelp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkAutoHelp.CheckedChanged
        If noUpdate Then Exit Sub
        Globals.AutoBrowserHelp = chkAutoHelp.Checked
    End Sub

    Private Sub btnProjectSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProjectSelect.Click
        FolderBrowserDialog1.Description = "Select Project Folder"
        ' Opens the folder browser at the current text. On OK, a trailing backslash is added, so
        ' choosing C:\Work gives "C:\Work\". Setting Text then fires txtProjectFolder_TextChanged,
        ' which stores the path in Globals.
        FolderBrowserDialog1.SelectedPath = txtProjectFolder.Text
        If FolderBrowserDialog1.ShowDialog = DialogResult.OK Then
            txtProjectFolder.Text = FolderBrowserDialog1.SelectedPath & "\"
        End If
    End Sub


    Private Sub txtProjectFolder_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProjectFolder.KeyPress
        If e.KeyChar = vbCr Then
            Dim Value As String = txtProjectFolder.Text
            ' Adds a backslash only if the text is not empty and doesn't already end in one, so
            ' "C:\Proj" becomes "C:\Proj\", while "C:\Proj\" and "" stay unchanged. The Length
            ' test also stops Substring from throwing on empty text.
            If Value.Length > 0 AndAlso (Value.Substring(Value.Length - 1, 1) <> "\") Then
                txtProjectFolder.Text = Value & "\"
            End If
            btnApply.Focus()
        End If

    End Sub

    Private Sub txtLogFile_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLogFile.KeyPress
        If e.KeyChar = vbCr Then
            ' Enter here only moves focus to Apply; the file name gets no suffix.
            btnApply.Focus()
        End If

    End Sub

    Private Sub chkLogCom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLogCom.CheckedChanged
        If noUpdate Then Exit Sub
        Globals.LogComEnabled = chkLogCom.Checked

    End Sub

    Private Sub txtLogFile_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLogFile.TextChanged
        ' Runs on every keystroke, so Globals.LogFileName follows each partial edit.
        If noUpdate Then Exit Sub
        Globals.LogFileName = txtLogFile.Text
    End Sub

    Private Sub chkSoftEstop_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSoftEstop.CheckedChanged
        If noUpdate Then Exit Sub
        Globals.SoftEstopActive = chkSoftEstop.Checked
    End Sub

    Private Sub chkWebPrompt_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkWebPrompt.CheckedChanged
        If noUpdate Then Exit Sub
        Globals.UseWebPrompts = chkWebPrompt.Checked
    End Sub
End Class
