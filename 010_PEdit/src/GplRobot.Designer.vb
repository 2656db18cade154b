Partial Class GplRobot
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
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents lblSpeed0 As System.Windows.Forms.Label
    Friend WithEvents lblSpeed100 As System.Windows.Forms.Label
    Friend WithEvents txtError As System.Windows.Forms.TextBox
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents TimerUpdateStatus As System.Windows.Forms.Timer
    Friend WithEvents tkSpeed As System.Windows.Forms.TrackBar
    Friend WithEvents pnlSpeed As System.Windows.Forms.Panel
    Friend WithEvents lblPowerStatus As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnDisable As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnHome As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tkSpeed = New System.Windows.Forms.TrackBar
        Me.lblSpeed = New System.Windows.Forms.Label
        Me.lblSpeed0 = New System.Windows.Forms.Label
        Me.lblSpeed100 = New System.Windows.Forms.Label
        Me.txtError = New System.Windows.Forms.TextBox
        Me.btnClear = New System.Windows.Forms.Button
        Me.lblError = New System.Windows.Forms.Label
        Me.TimerUpdateStatus = New System.Windows.Forms.Timer(Me.components)
        Me.pnlSpeed = New System.Windows.Forms.Panel
        Me.lblPowerStatus = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.btnDisable = New System.Windows.Forms.Button
        Me.btnHome = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        CType(Me.tkSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSpeed.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tkSpeed
        '
        Me.tkSpeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tkSpeed.Location = New System.Drawing.Point(0, 0)
        Me.tkSpeed.Maximum = 100
        Me.tkSpeed.Name = "tkSpeed"
        Me.tkSpeed.Size = New System.Drawing.Size(273, 45)
        Me.tkSpeed.TabIndex = 3
        Me.tkSpeed.TickFrequency = 10
        Me.tkSpeed.Value = 20
        '
        'lblSpeed
        '
        Me.lblSpeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSpeed.Location = New System.Drawing.Point(16, 40)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Size = New System.Drawing.Size(243, 16)
        Me.lblSpeed.TabIndex = 4
        Me.lblSpeed.Text = "Robot Speed"
        Me.lblSpeed.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblSpeed0
        '
        Me.lblSpeed0.Location = New System.Drawing.Point(0, 40)
        Me.lblSpeed0.Name = "lblSpeed0"
        Me.lblSpeed0.Size = New System.Drawing.Size(32, 23)
        Me.lblSpeed0.TabIndex = 5
        Me.lblSpeed0.Text = "0%"
        '
        'lblSpeed100
        '
        Me.lblSpeed100.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSpeed100.Location = New System.Drawing.Point(233, 40)
        Me.lblSpeed100.Name = "lblSpeed100"
        Me.lblSpeed100.Size = New System.Drawing.Size(40, 23)
        Me.lblSpeed100.TabIndex = 6
        Me.lblSpeed100.Text = "100%"
        Me.lblSpeed100.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtError
        '
        Me.txtError.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtError.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtError.Location = New System.Drawing.Point(2, 4)
        Me.txtError.Multiline = True
        Me.txtError.Name = "txtError"
        Me.txtError.ReadOnly = True
        Me.txtError.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtError.Size = New System.Drawing.Size(273, 92)
        Me.txtError.TabIndex = 7
        Me.txtError.Text = ""
        Me.txtError.WordWrap = False
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(6, 101)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(72, 22)
        Me.btnClear.TabIndex = 8
        Me.btnClear.Text = "Clear"
        '
        'lblError
        '
        Me.lblError.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblError.Location = New System.Drawing.Point(88, 102)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(184, 16)
        Me.lblError.TabIndex = 9
        Me.lblError.Text = "System Messages"
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'TimerUpdateStatus
        '
        Me.TimerUpdateStatus.Interval = 5000
        '
        'pnlSpeed
        '
        Me.pnlSpeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlSpeed.BackColor = System.Drawing.Color.LightGray
        Me.pnlSpeed.Controls.Add(Me.lblSpeed0)
        Me.pnlSpeed.Controls.Add(Me.lblSpeed100)
        Me.pnlSpeed.Controls.Add(Me.lblSpeed)
        Me.pnlSpeed.Controls.Add(Me.tkSpeed)
        Me.pnlSpeed.Location = New System.Drawing.Point(2, 192)
        Me.pnlSpeed.Name = "pnlSpeed"
        Me.pnlSpeed.Size = New System.Drawing.Size(273, 64)
        Me.pnlSpeed.TabIndex = 10
        '
        'lblPowerStatus
        '
        Me.lblPowerStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblPowerStatus.Location = New System.Drawing.Point(80, 32)
        Me.lblPowerStatus.Name = "lblPowerStatus"
        Me.lblPowerStatus.Size = New System.Drawing.Size(191, 16)
        Me.lblPowerStatus.TabIndex = 15
        Me.lblPowerStatus.Text = "System State:"
        Me.lblPowerStatus.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(81, 5)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(188, 21)
        Me.lblStatus.TabIndex = 14
        Me.lblStatus.Text = "Not Active"
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnDisable
        '
        Me.btnDisable.BackColor = System.Drawing.SystemColors.Control
        Me.btnDisable.Location = New System.Drawing.Point(4, 27)
        Me.btnDisable.Name = "btnDisable"
        Me.btnDisable.Size = New System.Drawing.Size(72, 22)
        Me.btnDisable.TabIndex = 13
        Me.btnDisable.Text = "Disable"
        '
        'btnHome
        '
        Me.btnHome.BackColor = System.Drawing.SystemColors.Control
        Me.btnHome.Location = New System.Drawing.Point(4, 5)
        Me.btnHome.Name = "btnHome"
        Me.btnHome.Size = New System.Drawing.Size(72, 22)
        Me.btnHome.TabIndex = 12
        Me.btnHome.Text = "Home"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.LightGray
        Me.Panel1.Controls.Add(Me.lblStatus)
        Me.Panel1.Controls.Add(Me.btnDisable)
        Me.Panel1.Controls.Add(Me.btnHome)
        Me.Panel1.Controls.Add(Me.lblPowerStatus)
        Me.Panel1.Location = New System.Drawing.Point(2, 130)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(273, 52)
        Me.Panel1.TabIndex = 16
        '
        'GplRobot
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.txtError)
        Me.Controls.Add(Me.pnlSpeed)
        Me.Controls.Add(Me.lblError)
        Me.Name = "GplRobot"
        Me.Size = New System.Drawing.Size(280, 264)
        CType(Me.tkSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSpeed.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
