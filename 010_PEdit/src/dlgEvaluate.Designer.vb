<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgEvaluate
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtItem As System.Windows.Forms.TextBox
    Friend WithEvents cbMode As System.Windows.Forms.ComboBox
    Friend WithEvents btnEvaluate As System.Windows.Forms.Button
    Friend WithEvents txtResult As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtItem = New System.Windows.Forms.TextBox
        Me.cbMode = New System.Windows.Forms.ComboBox
        Me.btnEvaluate = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txtItem
        '
        Me.txtItem.Location = New System.Drawing.Point(8, 8)
        Me.txtItem.Name = "txtItem"
        Me.txtItem.Size = New System.Drawing.Size(200, 20)
        Me.txtItem.TabIndex = 0
        '
        'cbMode
        '
        Me.cbMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMode.Items.AddRange(New Object() {"Text", "Filtered", "Hex", "Decimal"})
        Me.cbMode.Location = New System.Drawing.Point(216, 8)
        Me.cbMode.Name = "cbMode"
        Me.cbMode.Size = New System.Drawing.Size(80, 21)
        Me.cbMode.TabIndex = 1
        '
        'btnEvaluate
        '
        Me.btnEvaluate.Location = New System.Drawing.Point(304, 7)
        Me.btnEvaluate.Name = "btnEvaluate"
        Me.btnEvaluate.Size = New System.Drawing.Size(72, 23)
        Me.btnEvaluate.TabIndex = 2
        Me.btnEvaluate.Text = "Evaluate"
        '
        'txtResult
        '
        Me.txtResult.Location = New System.Drawing.Point(8, 40)
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ReadOnly = True
        Me.txtResult.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtResult.Size = New System.Drawing.Size(368, 120)
        Me.txtResult.TabIndex = 3
        '
        'dlgEvaluate
        '
        Me.AcceptButton = Me.btnEvaluate
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 168)
        Me.Controls.Add(Me.txtResult)
        Me.Controls.Add(Me.btnEvaluate)
        Me.Controls.Add(Me.cbMode)
        Me.Controls.Add(Me.txtItem)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "dlgEvaluate"
        Me.ShowInTaskbar = False
        Me.Text = "Evaluate"
        Me.ResumeLayout(False)

    End Sub

End Class
