Partial Class dlgPreferences
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents txtIPAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblIpAddress As System.Windows.Forms.Label
    Friend WithEvents btnScan As System.Windows.Forms.Button
    Friend WithEvents chkShowTool As System.Windows.Forms.CheckBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents txtProjectFolder As System.Windows.Forms.TextBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents lblProjectFolder As System.Windows.Forms.Label
    Friend WithEvents btnProjectSelect As System.Windows.Forms.Button
    Friend WithEvents chkShowStatus As System.Windows.Forms.CheckBox
    Friend WithEvents lblExampleIP As System.Windows.Forms.Label
    Friend WithEvents chkAutoPrompt As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoHelp As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents chkLogCom As System.Windows.Forms.CheckBox
    Friend WithEvents txtLogFile As System.Windows.Forms.TextBox
    Friend WithEvents lblFileLog As System.Windows.Forms.Label
    Friend WithEvents chkSoftEstop As System.Windows.Forms.CheckBox
    Friend WithEvents chkWebPrompt As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.chkAutoPrompt = New System.Windows.Forms.CheckBox
        Me.lblExampleIP = New System.Windows.Forms.Label
        Me.btnScan = New System.Windows.Forms.Button
        Me.lblIpAddress = New System.Windows.Forms.Label
        Me.txtIPAddress = New System.Windows.Forms.TextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.btnProjectSelect = New System.Windows.Forms.Button
        Me.lblProjectFolder = New System.Windows.Forms.Label
        Me.txtProjectFolder = New System.Windows.Forms.TextBox
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.chkSoftEstop = New System.Windows.Forms.CheckBox
        Me.chkAutoHelp = New System.Windows.Forms.CheckBox
        Me.chkShowTool = New System.Windows.Forms.CheckBox
        Me.chkShowStatus = New System.Windows.Forms.CheckBox
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.lblFileLog = New System.Windows.Forms.Label
        Me.txtLogFile = New System.Windows.Forms.TextBox
        Me.chkLogCom = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.chkWebPrompt = New System.Windows.Forms.CheckBox
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(464, 198)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkAutoPrompt)
        Me.TabPage1.Controls.Add(Me.lblExampleIP)
        Me.TabPage1.Controls.Add(Me.btnScan)
        Me.TabPage1.Controls.Add(Me.lblIpAddress)
        Me.TabPage1.Controls.Add(Me.txtIPAddress)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(456, 172)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Connection"
        '
        'chkAutoPrompt
        '
        Me.chkAutoPrompt.Location = New System.Drawing.Point(24, 80)
        Me.chkAutoPrompt.Name = "chkAutoPrompt"
        Me.chkAutoPrompt.Size = New System.Drawing.Size(224, 24)
        Me.chkAutoPrompt.TabIndex = 4
        Me.chkAutoPrompt.Text = "Automatically Prompt for Connection"
        '
        'lblExampleIP
        '
        Me.lblExampleIP.Location = New System.Drawing.Point(88, 56)
        Me.lblExampleIP.Name = "lblExampleIP"
        Me.lblExampleIP.Size = New System.Drawing.Size(112, 16)
        Me.lblExampleIP.TabIndex = 3
        Me.lblExampleIP.Text = "(192.168.0.200)"
        Me.lblExampleIP.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnScan
        '
        Me.btnScan.Enabled = False
        Me.btnScan.Location = New System.Drawing.Point(224, 32)
        Me.btnScan.Name = "btnScan"
        Me.btnScan.Size = New System.Drawing.Size(56, 23)
        Me.btnScan.TabIndex = 2
        Me.btnScan.Text = "Scan"
        '
        'lblIpAddress
        '
        Me.lblIpAddress.Location = New System.Drawing.Point(16, 32)
        Me.lblIpAddress.Name = "lblIpAddress"
        Me.lblIpAddress.Size = New System.Drawing.Size(64, 23)
        Me.lblIpAddress.TabIndex = 1
        Me.lblIpAddress.Text = "IP Address"
        Me.lblIpAddress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIPAddress
        '
        Me.txtIPAddress.Location = New System.Drawing.Point(88, 32)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(120, 20)
        Me.txtIPAddress.TabIndex = 0
        Me.txtIPAddress.Text = ""
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnProjectSelect)
        Me.TabPage2.Controls.Add(Me.lblProjectFolder)
        Me.TabPage2.Controls.Add(Me.txtProjectFolder)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(456, 172)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Project"
        '
        'btnProjectSelect
        '
        Me.btnProjectSelect.Location = New System.Drawing.Point(328, 32)
        Me.btnProjectSelect.Name = "btnProjectSelect"
        Me.btnProjectSelect.TabIndex = 2
        Me.btnProjectSelect.Text = "Select"
        '
        'lblProjectFolder
        '
        Me.lblProjectFolder.Location = New System.Drawing.Point(16, 32)
        Me.lblProjectFolder.Name = "lblProjectFolder"
        Me.lblProjectFolder.Size = New System.Drawing.Size(80, 23)
        Me.lblProjectFolder.TabIndex = 1
        Me.lblProjectFolder.Text = "Project Folder"
        Me.lblProjectFolder.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtProjectFolder
        '
        Me.txtProjectFolder.Location = New System.Drawing.Point(104, 32)
        Me.txtProjectFolder.Name = "txtProjectFolder"
        Me.txtProjectFolder.Size = New System.Drawing.Size(208, 20)
        Me.txtProjectFolder.TabIndex = 0
        Me.txtProjectFolder.Text = ""
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.chkWebPrompt)
        Me.TabPage3.Controls.Add(Me.chkSoftEstop)
        Me.TabPage3.Controls.Add(Me.chkAutoHelp)
        Me.TabPage3.Controls.Add(Me.chkShowTool)
        Me.TabPage3.Controls.Add(Me.chkShowStatus)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(456, 172)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Environment"
        '
        'chkSoftEstop
        '
        Me.chkSoftEstop.Location = New System.Drawing.Point(24, 96)
        Me.chkSoftEstop.Name = "chkSoftEstop"
        Me.chkSoftEstop.Size = New System.Drawing.Size(368, 24)
        Me.chkSoftEstop.TabIndex = 3
        Me.chkSoftEstop.Text = "Automatically perform Soft E-Stop when stopping threads."
        '
        'chkAutoHelp
        '
        Me.chkAutoHelp.Location = New System.Drawing.Point(24, 72)
        Me.chkAutoHelp.Name = "chkAutoHelp"
        Me.chkAutoHelp.Size = New System.Drawing.Size(280, 24)
        Me.chkAutoHelp.TabIndex = 2
        Me.chkAutoHelp.Text = "Automatically index object browser while editing"
        '
        'chkShowTool
        '
        Me.chkShowTool.Location = New System.Drawing.Point(24, 24)
        Me.chkShowTool.Name = "chkShowTool"
        Me.chkShowTool.Size = New System.Drawing.Size(136, 24)
        Me.chkShowTool.TabIndex = 1
        Me.chkShowTool.Text = "Show Tool Bar"
        '
        'chkShowStatus
        '
        Me.chkShowStatus.Location = New System.Drawing.Point(24, 48)
        Me.chkShowStatus.Name = "chkShowStatus"
        Me.chkShowStatus.Size = New System.Drawing.Size(136, 24)
        Me.chkShowStatus.TabIndex = 0
        Me.chkShowStatus.Text = "Show Status Bar"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.lblFileLog)
        Me.TabPage4.Controls.Add(Me.txtLogFile)
        Me.TabPage4.Controls.Add(Me.chkLogCom)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(456, 172)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Communications"
        '
        'lblFileLog
        '
        Me.lblFileLog.Location = New System.Drawing.Point(16, 48)
        Me.lblFileLog.Name = "lblFileLog"
        Me.lblFileLog.Size = New System.Drawing.Size(64, 16)
        Me.lblFileLog.TabIndex = 4
        Me.lblFileLog.Text = "Log File:"
        Me.lblFileLog.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLogFile
        '
        Me.txtLogFile.Location = New System.Drawing.Point(88, 48)
        Me.txtLogFile.Name = "txtLogFile"
        Me.txtLogFile.Size = New System.Drawing.Size(296, 20)
        Me.txtLogFile.TabIndex = 3
        Me.txtLogFile.Text = ""
        '
        'chkLogCom
        '
        Me.chkLogCom.Location = New System.Drawing.Point(16, 16)
        Me.chkLogCom.Name = "chkLogCom"
        Me.chkLogCom.Size = New System.Drawing.Size(208, 24)
        Me.chkLogCom.TabIndex = 2
        Me.chkLogCom.Text = "Log controller communications"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnApply)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 198)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(464, 48)
        Me.Panel1.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(288, 16)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        '
        'btnApply
        '
        Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnApply.Location = New System.Drawing.Point(376, 16)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.TabIndex = 0
        Me.btnApply.Text = "Update"
        '
        'chkWebPrompt
        '
        Me.chkWebPrompt.Location = New System.Drawing.Point(24, 120)
        Me.chkWebPrompt.Name = "chkWebPrompt"
        Me.chkWebPrompt.Size = New System.Drawing.Size(368, 24)
        Me.chkWebPrompt.TabIndex = 4
        Me.chkWebPrompt.Text = "Automatically detect and open operator panel on prompts."
        '
        'dlgPreferences
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(464, 246)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "dlgPreferences"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Preferences"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
