Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents pnlSelectData As System.Windows.Forms.Panel
    Friend WithEvents pnlLogo As System.Windows.Forms.Panel
    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents sbMain As System.Windows.Forms.StatusBar
    Friend WithEvents gbHeader As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents LanlaRex As System.Windows.Forms.PictureBox
    Friend WithEvents gbDataType As System.Windows.Forms.GroupBox
    Friend WithEvents mFile As System.Windows.Forms.MenuItem
    Friend WithEvents mLoad As System.Windows.Forms.MenuItem
    Friend WithEvents mSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents mPrint As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem5 As System.Windows.Forms.MenuItem
    Friend WithEvents mExit As System.Windows.Forms.MenuItem
    Friend WithEvents mHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mAbout As System.Windows.Forms.MenuItem
    Public WithEvents chkNormalize As System.Windows.Forms.CheckBox
    Public WithEvents Graph As AxOscilloChartProject.AxOscilloChartPro
    Public WithEvents lblSampleTime As System.Windows.Forms.Label
    Public WithEvents lblLeftClick As System.Windows.Forms.Label
    Public WithEvents lblXAxis_2 As System.Windows.Forms.Label
    Public WithEvents lblXAxis_1 As System.Windows.Forms.Label
    Public WithEvents lblXAxis_0 As System.Windows.Forms.Label
    Public WithEvents cmdAutoSize As System.Windows.Forms.Button
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents lblSamplingInterval As System.Windows.Forms.Label
    Public WithEvents lblNumberOfSamples As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents lblDateTime As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents lblComment As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents txtRange_3 As System.Windows.Forms.TextBox
    Public WithEvents txtRange_2 As System.Windows.Forms.TextBox
    Public WithEvents txtRange_1 As System.Windows.Forms.TextBox
    Public WithEvents txtRange_0 As System.Windows.Forms.TextBox
    Public WithEvents btnScaleShift_7 As System.Windows.Forms.Button
    Public WithEvents btnScaleShift_6 As System.Windows.Forms.Button
    Public WithEvents btnScaleShift_5 As System.Windows.Forms.Button
    Public WithEvents btnScaleShift_4 As System.Windows.Forms.Button
    Public WithEvents btnScaleShift_3 As System.Windows.Forms.Button
    Public WithEvents btnScaleShift_2 As System.Windows.Forms.Button
    Public WithEvents btnScaleShift_0 As System.Windows.Forms.Button
    Public WithEvents btnScaleShift_1 As System.Windows.Forms.Button
    Friend WithEvents TmrUpdateGraph As System.Windows.Forms.Timer
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ilButtons As System.Windows.Forms.ImageList
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents sbVersion As System.Windows.Forms.StatusBarPanel
    Friend WithEvents sbFile As System.Windows.Forms.StatusBarPanel
    Friend WithEvents mColor As System.Windows.Forms.MenuItem
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents helpProductActivationMenuItem As System.Windows.Forms.MenuItem
    Public WithEvents btnScaleShift_8 As System.Windows.Forms.Button
    Public WithEvents btnScaleShift_9 As System.Windows.Forms.Button
    Friend WithEvents sbBusy As System.Windows.Forms.StatusBarPanel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Main))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mFile = New System.Windows.Forms.MenuItem
        Me.mLoad = New System.Windows.Forms.MenuItem
        Me.mSaveAs = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.mColor = New System.Windows.Forms.MenuItem
        Me.mPrint = New System.Windows.Forms.MenuItem
        Me.MenuItem5 = New System.Windows.Forms.MenuItem
        Me.mExit = New System.Windows.Forms.MenuItem
        Me.mHelp = New System.Windows.Forms.MenuItem
        Me.mAbout = New System.Windows.Forms.MenuItem
        Me.helpProductActivationMenuItem = New System.Windows.Forms.MenuItem
        Me.pnlSelectData = New System.Windows.Forms.Panel
        Me.gbDataType = New System.Windows.Forms.GroupBox
        Me.pnlLogo = New System.Windows.Forms.Panel
        Me.LanlaRex = New System.Windows.Forms.PictureBox
        Me.pnlHeader = New System.Windows.Forms.Panel
        Me.gbHeader = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblSamplingInterval = New System.Windows.Forms.Label
        Me.lblNumberOfSamples = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblDateTime = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblComment = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.btnScaleShift_9 = New System.Windows.Forms.Button
        Me.ilButtons = New System.Windows.Forms.ImageList(Me.components)
        Me.btnScaleShift_8 = New System.Windows.Forms.Button
        Me.txtRange_3 = New System.Windows.Forms.TextBox
        Me.txtRange_2 = New System.Windows.Forms.TextBox
        Me.txtRange_1 = New System.Windows.Forms.TextBox
        Me.txtRange_0 = New System.Windows.Forms.TextBox
        Me.btnScaleShift_7 = New System.Windows.Forms.Button
        Me.btnScaleShift_6 = New System.Windows.Forms.Button
        Me.btnScaleShift_5 = New System.Windows.Forms.Button
        Me.btnScaleShift_4 = New System.Windows.Forms.Button
        Me.btnScaleShift_3 = New System.Windows.Forms.Button
        Me.btnScaleShift_2 = New System.Windows.Forms.Button
        Me.btnScaleShift_0 = New System.Windows.Forms.Button
        Me.btnScaleShift_1 = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmdAutoSize = New System.Windows.Forms.Button
        Me.chkNormalize = New System.Windows.Forms.CheckBox
        Me.sbMain = New System.Windows.Forms.StatusBar
        Me.sbVersion = New System.Windows.Forms.StatusBarPanel
        Me.sbBusy = New System.Windows.Forms.StatusBarPanel
        Me.sbFile = New System.Windows.Forms.StatusBarPanel
        Me.Graph = New AxOscilloChartProject.AxOscilloChartPro
        Me.lblSampleTime = New System.Windows.Forms.Label
        Me.lblXAxis_2 = New System.Windows.Forms.Label
        Me.lblXAxis_1 = New System.Windows.Forms.Label
        Me.lblXAxis_0 = New System.Windows.Forms.Label
        Me.lblLeftClick = New System.Windows.Forms.Label
        Me.TmrUpdateGraph = New System.Windows.Forms.Timer(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.pnlSelectData.SuspendLayout()
        Me.pnlLogo.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.gbHeader.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.sbVersion, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbBusy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbFile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Graph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Graph.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mFile, Me.mHelp})
        '
        'mFile
        '
        Me.mFile.Index = 0
        Me.mFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mLoad, Me.mSaveAs, Me.MenuItem3, Me.mColor, Me.mPrint, Me.MenuItem5, Me.mExit})
        Me.mFile.Text = "File"
        '
        'mLoad
        '
        Me.mLoad.Index = 0
        Me.mLoad.Text = "Load"
        '
        'mSaveAs
        '
        Me.mSaveAs.Enabled = False
        Me.mSaveAs.Index = 1
        Me.mSaveAs.Text = "Save As"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'mColor
        '
        Me.mColor.Index = 3
        Me.mColor.Text = "Background Color"
        Me.mColor.Visible = False
        '
        'mPrint
        '
        Me.mPrint.Enabled = False
        Me.mPrint.Index = 4
        Me.mPrint.Text = "Print"
        '
        'MenuItem5
        '
        Me.MenuItem5.Index = 5
        Me.MenuItem5.Text = "-"
        '
        'mExit
        '
        Me.mExit.Index = 6
        Me.mExit.Text = "E&xit"
        '
        'mHelp
        '
        Me.mHelp.Index = 1
        Me.mHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mAbout, Me.helpProductActivationMenuItem})
        Me.mHelp.Text = "Help"
        '
        'mAbout
        '
        Me.mAbout.Index = 0
        Me.mAbout.Text = "About"
        '
        'helpProductActivationMenuItem
        '
        Me.helpProductActivationMenuItem.Index = 1
        Me.helpProductActivationMenuItem.Text = "Product Activation"
        '
        'pnlSelectData
        '
        Me.pnlSelectData.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSelectData.Controls.Add(Me.gbDataType)
        Me.pnlSelectData.Controls.Add(Me.pnlLogo)
        Me.pnlSelectData.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSelectData.Location = New System.Drawing.Point(0, 0)
        Me.pnlSelectData.Name = "pnlSelectData"
        Me.pnlSelectData.Size = New System.Drawing.Size(216, 507)
        Me.pnlSelectData.TabIndex = 0
        '
        'gbDataType
        '
        Me.gbDataType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gbDataType.BackColor = System.Drawing.SystemColors.Control
        Me.gbDataType.Location = New System.Drawing.Point(8, 80)
        Me.gbDataType.Name = "gbDataType"
        Me.gbDataType.Size = New System.Drawing.Size(200, 424)
        Me.gbDataType.TabIndex = 1
        Me.gbDataType.TabStop = False
        Me.gbDataType.Text = " Select Data Types to Display "
        '
        'pnlLogo
        '
        Me.pnlLogo.BackColor = System.Drawing.Color.Transparent
        Me.pnlLogo.Controls.Add(Me.LanlaRex)
        Me.pnlLogo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLogo.Location = New System.Drawing.Point(0, 0)
        Me.pnlLogo.Name = "pnlLogo"
        Me.pnlLogo.Size = New System.Drawing.Size(216, 80)
        Me.pnlLogo.TabIndex = 0
        '
        'LanlaRex
        '
        Me.LanlaRex.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.LanlaRex.BackColor = System.Drawing.Color.White
        Me.LanlaRex.Cursor = System.Windows.Forms.Cursors.Default
        Me.LanlaRex.Image = CType(resources.GetObject("LanlaRex.Image"), System.Drawing.Image)
        Me.LanlaRex.Location = New System.Drawing.Point(24, 16)
        Me.LanlaRex.Name = "LanlaRex"
        Me.LanlaRex.Size = New System.Drawing.Size(168, 48)
        Me.LanlaRex.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.LanlaRex.TabIndex = 1
        Me.LanlaRex.TabStop = False
        '
        'pnlHeader
        '
        Me.pnlHeader.Controls.Add(Me.gbHeader)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(216, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(592, 80)
        Me.pnlHeader.TabIndex = 1
        '
        'gbHeader
        '
        Me.gbHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gbHeader.BackColor = System.Drawing.Color.Transparent
        Me.gbHeader.Controls.Add(Me.Label4)
        Me.gbHeader.Controls.Add(Me.lblSamplingInterval)
        Me.gbHeader.Controls.Add(Me.lblNumberOfSamples)
        Me.gbHeader.Controls.Add(Me.Label3)
        Me.gbHeader.Controls.Add(Me.lblDateTime)
        Me.gbHeader.Controls.Add(Me.Label2)
        Me.gbHeader.Controls.Add(Me.lblComment)
        Me.gbHeader.Controls.Add(Me.Label1)
        Me.gbHeader.Location = New System.Drawing.Point(0, 3)
        Me.gbHeader.Name = "gbHeader"
        Me.gbHeader.Size = New System.Drawing.Size(584, 72)
        Me.gbHeader.TabIndex = 0
        Me.gbHeader.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(384, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(96, 17)
        Me.Label4.TabIndex = 90
        Me.Label4.Text = "Sampling interval:"
        '
        'lblSamplingInterval
        '
        Me.lblSamplingInterval.BackColor = System.Drawing.Color.Transparent
        Me.lblSamplingInterval.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSamplingInterval.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSamplingInterval.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSamplingInterval.Location = New System.Drawing.Point(480, 40)
        Me.lblSamplingInterval.Name = "lblSamplingInterval"
        Me.lblSamplingInterval.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSamplingInterval.Size = New System.Drawing.Size(56, 17)
        Me.lblSamplingInterval.TabIndex = 89
        '
        'lblNumberOfSamples
        '
        Me.lblNumberOfSamples.BackColor = System.Drawing.Color.Transparent
        Me.lblNumberOfSamples.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNumberOfSamples.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumberOfSamples.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNumberOfSamples.Location = New System.Drawing.Point(318, 39)
        Me.lblNumberOfSamples.Name = "lblNumberOfSamples"
        Me.lblNumberOfSamples.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNumberOfSamples.Size = New System.Drawing.Size(58, 17)
        Me.lblNumberOfSamples.TabIndex = 88
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(246, 39)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(69, 14)
        Me.Label3.TabIndex = 87
        Me.Label3.Text = "# of Samples:"
        '
        'lblDateTime
        '
        Me.lblDateTime.BackColor = System.Drawing.Color.Transparent
        Me.lblDateTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDateTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDateTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDateTime.Location = New System.Drawing.Point(78, 39)
        Me.lblDateTime.Name = "lblDateTime"
        Me.lblDateTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDateTime.Size = New System.Drawing.Size(161, 17)
        Me.lblDateTime.TabIndex = 86
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(64, 17)
        Me.Label2.TabIndex = 85
        Me.Label2.Text = "Recorded:"
        '
        'lblComment
        '
        Me.lblComment.BackColor = System.Drawing.Color.Transparent
        Me.lblComment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblComment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblComment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblComment.Location = New System.Drawing.Point(78, 17)
        Me.lblComment.Name = "lblComment"
        Me.lblComment.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblComment.Size = New System.Drawing.Size(461, 17)
        Me.lblComment.TabIndex = 84
        Me.lblComment.Text = "No DataLogger file currently loaded"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(16, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(56, 15)
        Me.Label1.TabIndex = 83
        Me.Label1.Text = "Comment:"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(216, 80)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(592, 80)
        Me.Panel1.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.btnScaleShift_9)
        Me.GroupBox1.Controls.Add(Me.btnScaleShift_8)
        Me.GroupBox1.Controls.Add(Me.txtRange_3)
        Me.GroupBox1.Controls.Add(Me.txtRange_2)
        Me.GroupBox1.Controls.Add(Me.txtRange_1)
        Me.GroupBox1.Controls.Add(Me.txtRange_0)
        Me.GroupBox1.Controls.Add(Me.btnScaleShift_7)
        Me.GroupBox1.Controls.Add(Me.btnScaleShift_6)
        Me.GroupBox1.Controls.Add(Me.btnScaleShift_5)
        Me.GroupBox1.Controls.Add(Me.btnScaleShift_4)
        Me.GroupBox1.Controls.Add(Me.btnScaleShift_3)
        Me.GroupBox1.Controls.Add(Me.btnScaleShift_2)
        Me.GroupBox1.Controls.Add(Me.btnScaleShift_0)
        Me.GroupBox1.Controls.Add(Me.btnScaleShift_1)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cmdAutoSize)
        Me.GroupBox1.Controls.Add(Me.chkNormalize)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(584, 72)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Graphing Controls "
        '
        'btnScaleShift_9
        '
        Me.btnScaleShift_9.BackColor = System.Drawing.SystemColors.Control
        Me.btnScaleShift_9.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnScaleShift_9.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScaleShift_9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnScaleShift_9.ImageIndex = 9
        Me.btnScaleShift_9.ImageList = Me.ilButtons
        Me.btnScaleShift_9.Location = New System.Drawing.Point(352, 16)
        Me.btnScaleShift_9.Name = "btnScaleShift_9"
        Me.btnScaleShift_9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnScaleShift_9.Size = New System.Drawing.Size(32, 19)
        Me.btnScaleShift_9.TabIndex = 100
        Me.btnScaleShift_9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnScaleShift_9, "Coarse Pan right horizontal")
        '
        'ilButtons
        '
        Me.ilButtons.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.ilButtons.ImageSize = New System.Drawing.Size(16, 16)
        Me.ilButtons.ImageStream = CType(resources.GetObject("ilButtons.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilButtons.TransparentColor = System.Drawing.Color.Transparent
        '
        'btnScaleShift_8
        '
        Me.btnScaleShift_8.BackColor = System.Drawing.SystemColors.Control
        Me.btnScaleShift_8.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnScaleShift_8.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScaleShift_8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnScaleShift_8.ImageIndex = 8
        Me.btnScaleShift_8.ImageList = Me.ilButtons
        Me.btnScaleShift_8.Location = New System.Drawing.Point(248, 16)
        Me.btnScaleShift_8.Name = "btnScaleShift_8"
        Me.btnScaleShift_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnScaleShift_8.Size = New System.Drawing.Size(32, 19)
        Me.btnScaleShift_8.TabIndex = 99
        Me.btnScaleShift_8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnScaleShift_8, "Coarse Pan left horizontal")
        '
        'txtRange_3
        '
        Me.txtRange_3.AcceptsReturn = True
        Me.txtRange_3.AutoSize = False
        Me.txtRange_3.BackColor = System.Drawing.SystemColors.Window
        Me.txtRange_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRange_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRange_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRange_3.Location = New System.Drawing.Point(320, 39)
        Me.txtRange_3.MaxLength = 0
        Me.txtRange_3.Name = "txtRange_3"
        Me.txtRange_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRange_3.Size = New System.Drawing.Size(63, 19)
        Me.txtRange_3.TabIndex = 96
        Me.txtRange_3.Text = ""
        Me.txtRange_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRange_2
        '
        Me.txtRange_2.AcceptsReturn = True
        Me.txtRange_2.AutoSize = False
        Me.txtRange_2.BackColor = System.Drawing.SystemColors.Window
        Me.txtRange_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRange_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRange_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRange_2.Location = New System.Drawing.Point(248, 39)
        Me.txtRange_2.MaxLength = 0
        Me.txtRange_2.Name = "txtRange_2"
        Me.txtRange_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRange_2.Size = New System.Drawing.Size(63, 19)
        Me.txtRange_2.TabIndex = 95
        Me.txtRange_2.Text = ""
        Me.txtRange_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRange_1
        '
        Me.txtRange_1.AcceptsReturn = True
        Me.txtRange_1.AutoSize = False
        Me.txtRange_1.BackColor = System.Drawing.SystemColors.Window
        Me.txtRange_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRange_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRange_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRange_1.Location = New System.Drawing.Point(64, 39)
        Me.txtRange_1.MaxLength = 0
        Me.txtRange_1.Name = "txtRange_1"
        Me.txtRange_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRange_1.Size = New System.Drawing.Size(63, 19)
        Me.txtRange_1.TabIndex = 86
        Me.txtRange_1.Text = ""
        Me.txtRange_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRange_0
        '
        Me.txtRange_0.AcceptsReturn = True
        Me.txtRange_0.AutoSize = False
        Me.txtRange_0.BackColor = System.Drawing.SystemColors.Window
        Me.txtRange_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRange_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRange_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRange_0.Location = New System.Drawing.Point(64, 15)
        Me.txtRange_0.MaxLength = 0
        Me.txtRange_0.Name = "txtRange_0"
        Me.txtRange_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRange_0.Size = New System.Drawing.Size(63, 19)
        Me.txtRange_0.TabIndex = 85
        Me.txtRange_0.Text = ""
        Me.txtRange_0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnScaleShift_7
        '
        Me.btnScaleShift_7.BackColor = System.Drawing.SystemColors.Control
        Me.btnScaleShift_7.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnScaleShift_7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScaleShift_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnScaleShift_7.ImageIndex = 6
        Me.btnScaleShift_7.ImageList = Me.ilButtons
        Me.btnScaleShift_7.Location = New System.Drawing.Point(320, 16)
        Me.btnScaleShift_7.Name = "btnScaleShift_7"
        Me.btnScaleShift_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnScaleShift_7.Size = New System.Drawing.Size(32, 19)
        Me.btnScaleShift_7.TabIndex = 92
        Me.btnScaleShift_7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnScaleShift_7, "Fine Pan right horizontal")
        '
        'btnScaleShift_6
        '
        Me.btnScaleShift_6.BackColor = System.Drawing.SystemColors.Control
        Me.btnScaleShift_6.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnScaleShift_6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScaleShift_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnScaleShift_6.ImageIndex = 5
        Me.btnScaleShift_6.ImageList = Me.ilButtons
        Me.btnScaleShift_6.Location = New System.Drawing.Point(280, 16)
        Me.btnScaleShift_6.Name = "btnScaleShift_6"
        Me.btnScaleShift_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnScaleShift_6.Size = New System.Drawing.Size(32, 19)
        Me.btnScaleShift_6.TabIndex = 91
        Me.btnScaleShift_6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnScaleShift_6, "Fine Pan left horizontal")
        '
        'btnScaleShift_5
        '
        Me.btnScaleShift_5.BackColor = System.Drawing.SystemColors.Control
        Me.btnScaleShift_5.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnScaleShift_5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScaleShift_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnScaleShift_5.ImageIndex = 0
        Me.btnScaleShift_5.ImageList = Me.ilButtons
        Me.btnScaleShift_5.Location = New System.Drawing.Point(408, 40)
        Me.btnScaleShift_5.Name = "btnScaleShift_5"
        Me.btnScaleShift_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnScaleShift_5.Size = New System.Drawing.Size(23, 19)
        Me.btnScaleShift_5.TabIndex = 93
        Me.btnScaleShift_5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnScaleShift_5, "Decreate graph range")
        '
        'btnScaleShift_4
        '
        Me.btnScaleShift_4.BackColor = System.Drawing.SystemColors.Control
        Me.btnScaleShift_4.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnScaleShift_4.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScaleShift_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnScaleShift_4.ImageIndex = 1
        Me.btnScaleShift_4.ImageList = Me.ilButtons
        Me.btnScaleShift_4.Location = New System.Drawing.Point(408, 15)
        Me.btnScaleShift_4.Name = "btnScaleShift_4"
        Me.btnScaleShift_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnScaleShift_4.Size = New System.Drawing.Size(23, 19)
        Me.btnScaleShift_4.TabIndex = 94
        Me.btnScaleShift_4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnScaleShift_4, "Increate graph range")
        '
        'btnScaleShift_3
        '
        Me.btnScaleShift_3.BackColor = System.Drawing.SystemColors.Control
        Me.btnScaleShift_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnScaleShift_3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScaleShift_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnScaleShift_3.ImageIndex = 4
        Me.btnScaleShift_3.ImageList = Me.ilButtons
        Me.btnScaleShift_3.Location = New System.Drawing.Point(136, 39)
        Me.btnScaleShift_3.Name = "btnScaleShift_3"
        Me.btnScaleShift_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnScaleShift_3.Size = New System.Drawing.Size(23, 19)
        Me.btnScaleShift_3.TabIndex = 88
        Me.btnScaleShift_3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnScaleShift_3, "Decrease vertical offset")
        '
        'btnScaleShift_2
        '
        Me.btnScaleShift_2.BackColor = System.Drawing.SystemColors.Control
        Me.btnScaleShift_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnScaleShift_2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScaleShift_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnScaleShift_2.ImageIndex = 7
        Me.btnScaleShift_2.ImageList = Me.ilButtons
        Me.btnScaleShift_2.Location = New System.Drawing.Point(136, 15)
        Me.btnScaleShift_2.Name = "btnScaleShift_2"
        Me.btnScaleShift_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnScaleShift_2.Size = New System.Drawing.Size(23, 19)
        Me.btnScaleShift_2.TabIndex = 87
        Me.btnScaleShift_2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnScaleShift_2, "Increate vertical offset")
        '
        'btnScaleShift_0
        '
        Me.btnScaleShift_0.BackColor = System.Drawing.SystemColors.Control
        Me.btnScaleShift_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnScaleShift_0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScaleShift_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnScaleShift_0.ImageIndex = 3
        Me.btnScaleShift_0.ImageList = Me.ilButtons
        Me.btnScaleShift_0.Location = New System.Drawing.Point(160, 15)
        Me.btnScaleShift_0.Name = "btnScaleShift_0"
        Me.btnScaleShift_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnScaleShift_0.Size = New System.Drawing.Size(23, 19)
        Me.btnScaleShift_0.TabIndex = 89
        Me.btnScaleShift_0.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnScaleShift_0, "Increase amplitude sensitivity")
        '
        'btnScaleShift_1
        '
        Me.btnScaleShift_1.BackColor = System.Drawing.SystemColors.Control
        Me.btnScaleShift_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnScaleShift_1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnScaleShift_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnScaleShift_1.ImageIndex = 2
        Me.btnScaleShift_1.ImageList = Me.ilButtons
        Me.btnScaleShift_1.Location = New System.Drawing.Point(160, 39)
        Me.btnScaleShift_1.Name = "btnScaleShift_1"
        Me.btnScaleShift_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnScaleShift_1.Size = New System.Drawing.Size(23, 19)
        Me.btnScaleShift_1.TabIndex = 90
        Me.btnScaleShift_1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btnScaleShift_1, "Decreate amplitude sensitivity")
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(208, 23)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(32, 29)
        Me.Label6.TabIndex = 98
        Me.Label6.Text = "Time Range"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(16, 23)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(48, 33)
        Me.Label5.TabIndex = 97
        Me.Label5.Text = "Vertical Range"
        '
        'cmdAutoSize
        '
        Me.cmdAutoSize.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAutoSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAutoSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAutoSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAutoSize.Location = New System.Drawing.Point(440, 40)
        Me.cmdAutoSize.Name = "cmdAutoSize"
        Me.cmdAutoSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAutoSize.Size = New System.Drawing.Size(64, 19)
        Me.cmdAutoSize.TabIndex = 26
        Me.cmdAutoSize.Text = "Auto Size"
        Me.ToolTip1.SetToolTip(Me.cmdAutoSize, "Automatically scale the time range of the graph to fit all data")
        '
        'chkNormalize
        '
        Me.chkNormalize.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkNormalize.BackColor = System.Drawing.SystemColors.Control
        Me.chkNormalize.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkNormalize.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNormalize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkNormalize.Location = New System.Drawing.Point(440, 16)
        Me.chkNormalize.Name = "chkNormalize"
        Me.chkNormalize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkNormalize.Size = New System.Drawing.Size(64, 19)
        Me.chkNormalize.TabIndex = 25
        Me.chkNormalize.Text = "Normalize"
        Me.chkNormalize.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ToolTip1.SetToolTip(Me.chkNormalize, "If enabled will normalize all data items on the graph")
        '
        'sbMain
        '
        Me.sbMain.Location = New System.Drawing.Point(0, 507)
        Me.sbMain.Name = "sbMain"
        Me.sbMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbVersion, Me.sbBusy, Me.sbFile})
        Me.sbMain.ShowPanels = True
        Me.sbMain.Size = New System.Drawing.Size(808, 22)
        Me.sbMain.TabIndex = 4
        '
        'sbVersion
        '
        Me.sbVersion.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        '
        'sbBusy
        '
        Me.sbBusy.Width = 75
        '
        'sbFile
        '
        Me.sbFile.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.sbFile.Width = 617
        '
        'Graph
        '
        Me.Graph.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.Graph.Controls.Add(Me.lblSampleTime)
        Me.Graph.Controls.Add(Me.lblXAxis_2)
        Me.Graph.Controls.Add(Me.lblXAxis_1)
        Me.Graph.Controls.Add(Me.lblXAxis_0)
        Me.Graph.Controls.Add(Me.lblLeftClick)
        Me.Graph.Enabled = True
        Me.Graph.Location = New System.Drawing.Point(216, 160)
        Me.Graph.Name = "Graph"
        Me.Graph.OcxState = CType(resources.GetObject("Graph.OcxState"), System.Windows.Forms.AxHost.State)
        Me.Graph.Size = New System.Drawing.Size(582, 344)
        Me.Graph.TabIndex = 69
        '
        'lblSampleTime
        '
        Me.lblSampleTime.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSampleTime.BackColor = System.Drawing.SystemColors.Control
        Me.lblSampleTime.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblSampleTime.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSampleTime.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSampleTime.Location = New System.Drawing.Point(402, 4)
        Me.lblSampleTime.Name = "lblSampleTime"
        Me.lblSampleTime.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSampleTime.Size = New System.Drawing.Size(79, 15)
        Me.lblSampleTime.TabIndex = 81
        Me.lblSampleTime.Text = "(0)"
        Me.lblSampleTime.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblXAxis_2
        '
        Me.lblXAxis_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblXAxis_2.BackColor = System.Drawing.SystemColors.Control
        Me.lblXAxis_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXAxis_2.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXAxis_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXAxis_2.Location = New System.Drawing.Point(462, 327)
        Me.lblXAxis_2.Name = "lblXAxis_2"
        Me.lblXAxis_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXAxis_2.Size = New System.Drawing.Size(67, 12)
        Me.lblXAxis_2.TabIndex = 76
        Me.lblXAxis_2.Text = "0.000"
        Me.lblXAxis_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblXAxis_1
        '
        Me.lblXAxis_1.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.lblXAxis_1.BackColor = System.Drawing.SystemColors.Control
        Me.lblXAxis_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXAxis_1.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXAxis_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXAxis_1.Location = New System.Drawing.Point(227, 327)
        Me.lblXAxis_1.Name = "lblXAxis_1"
        Me.lblXAxis_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXAxis_1.Size = New System.Drawing.Size(67, 12)
        Me.lblXAxis_1.TabIndex = 75
        Me.lblXAxis_1.Text = "0.000"
        Me.lblXAxis_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblXAxis_0
        '
        Me.lblXAxis_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblXAxis_0.BackColor = System.Drawing.SystemColors.Control
        Me.lblXAxis_0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblXAxis_0.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblXAxis_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblXAxis_0.Location = New System.Drawing.Point(0, 327)
        Me.lblXAxis_0.Name = "lblXAxis_0"
        Me.lblXAxis_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblXAxis_0.Size = New System.Drawing.Size(67, 12)
        Me.lblXAxis_0.TabIndex = 74
        Me.lblXAxis_0.Text = "0.000"
        Me.lblXAxis_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLeftClick
        '
        Me.lblLeftClick.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblLeftClick.BackColor = System.Drawing.SystemColors.Control
        Me.lblLeftClick.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLeftClick.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLeftClick.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLeftClick.Location = New System.Drawing.Point(129, 2)
        Me.lblLeftClick.Name = "lblLeftClick"
        Me.lblLeftClick.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLeftClick.Size = New System.Drawing.Size(295, 18)
        Me.lblLeftClick.TabIndex = 73
        Me.lblLeftClick.Text = "Left click to display values, right click and drag to zoom in"
        '
        'Main
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(808, 529)
        Me.Controls.Add(Me.Graph)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.pnlSelectData)
        Me.Controls.Add(Me.sbMain)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Name = "Main"
        Me.Text = "Precise DataLogger"
        Me.pnlSelectData.ResumeLayout(False)
        Me.pnlLogo.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.gbHeader.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.sbVersion, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbBusy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbFile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Graph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Graph.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
