Partial Class Precise2dGraph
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
    Friend WithEvents pGraphics As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pGraphics = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'pGraphics
        '
        Me.pGraphics.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pGraphics.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pGraphics.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pGraphics.Location = New System.Drawing.Point(0, 0)
        Me.pGraphics.Name = "pGraphics"
        Me.pGraphics.Size = New System.Drawing.Size(280, 150)
        Me.pGraphics.TabIndex = 0
        '
        'Precise2dGraph
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.pGraphics)
        Me.Name = "Precise2dGraph"
        Me.Size = New System.Drawing.Size(280, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
