Partial Public Class DataType
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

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
    Friend WithEvents pnlColor As System.Windows.Forms.Panel
    Friend WithEvents lblDataType As System.Windows.Forms.Label
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents chkState As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.pnlColor = New System.Windows.Forms.Panel
        Me.chkState = New System.Windows.Forms.CheckBox
        Me.lblDataType = New System.Windows.Forms.Label
        Me.lblValue = New System.Windows.Forms.Label
        Me.pnlColor.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlColor
        '
        Me.pnlColor.BackColor = System.Drawing.Color.Red
        Me.pnlColor.Controls.Add(Me.chkState)
        Me.pnlColor.Location = New System.Drawing.Point(5, 2)
        Me.pnlColor.Name = "pnlColor"
        Me.pnlColor.Size = New System.Drawing.Size(20, 20)
        Me.pnlColor.TabIndex = 0
        '
        'chkState
        '
        Me.chkState.Location = New System.Drawing.Point(3, -1)
        Me.chkState.Name = "chkState"
        Me.chkState.Size = New System.Drawing.Size(24, 24)
        Me.chkState.TabIndex = 3
        '
        'lblDataType
        '
        Me.lblDataType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDataType.Location = New System.Drawing.Point(26, 0)
        Me.lblDataType.Name = "lblDataType"
        Me.lblDataType.Size = New System.Drawing.Size(158, 32)
        Me.lblDataType.TabIndex = 1
        Me.lblDataType.Text = "Data Type"
        '
        'lblValue
        '
        Me.lblValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblValue.Location = New System.Drawing.Point(101, 14)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(80, 16)
        Me.lblValue.TabIndex = 2
        Me.lblValue.Text = "(0)"
        Me.lblValue.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'DataType
        '
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.lblDataType)
        Me.Controls.Add(Me.pnlColor)
        Me.Name = "DataType"
        Me.Size = New System.Drawing.Size(184, 32)
        Me.pnlColor.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
