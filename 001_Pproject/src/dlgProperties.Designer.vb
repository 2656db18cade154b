Partial Class dlgProperties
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

    Friend WithEvents lblProject As System.Windows.Forms.Label
    Friend WithEvents lblProjectName As System.Windows.Forms.Label
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents txtStartMethod As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblProject = New System.Windows.Forms.Label
        Me.lblProjectName = New System.Windows.Forms.Label
        Me.lblStart = New System.Windows.Forms.Label
        Me.txtStartMethod = New System.Windows.Forms.TextBox
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblProject
        '
        Me.lblProject.Location = New System.Drawing.Point(16, 16)
        Me.lblProject.Name = "lblProject"
        Me.lblProject.Size = New System.Drawing.Size(80, 16)
        Me.lblProject.TabIndex = 0
        Me.lblProject.Text = "Project:"
        '
        'lblProjectName
        '
        Me.lblProjectName.Location = New System.Drawing.Point(104, 16)
        Me.lblProjectName.Name = "lblProjectName"
        Me.lblProjectName.Size = New System.Drawing.Size(160, 16)
        Me.lblProjectName.TabIndex = 1
        '
        'lblStart
        '
        Me.lblStart.Location = New System.Drawing.Point(16, 44)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(80, 16)
        Me.lblStart.TabIndex = 2
        Me.lblStart.Text = "Start method:"
        '
        'txtStartMethod
        '
        Me.txtStartMethod.Location = New System.Drawing.Point(104, 40)
        Me.txtStartMethod.Name = "txtStartMethod"
        Me.txtStartMethod.Size = New System.Drawing.Size(160, 20)
        Me.txtStartMethod.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(112, 80)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(192, 80)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        '
        'dlgProperties
        '
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(280, 114)
        Me.Controls.Add(Me.lblProject)
        Me.Controls.Add(Me.lblProjectName)
        Me.Controls.Add(Me.lblStart)
        Me.Controls.Add(Me.txtStartMethod)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgProperties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Project Properties"
        Me.ResumeLayout(False)

    End Sub

End Class
