Partial Public Class GplConsole
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents reConsole As System.Windows.Forms.RichTextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.reConsole = New System.Windows.Forms.RichTextBox
        Me.SuspendLayout()
        '
        'reConsole
        '
        Me.reConsole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.reConsole.Enabled = False
        Me.reConsole.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.reConsole.Location = New System.Drawing.Point(0, 0)
        Me.reConsole.Name = "reConsole"
        Me.reConsole.Size = New System.Drawing.Size(536, 216)
        Me.reConsole.TabIndex = 0
        Me.reConsole.Text = ""
        '
        'GplConsole
        '
        Me.Controls.Add(Me.reConsole)
        Me.Name = "GplConsole"
        Me.Size = New System.Drawing.Size(536, 216)
        Me.ResumeLayout(False)

    End Sub

End Class
