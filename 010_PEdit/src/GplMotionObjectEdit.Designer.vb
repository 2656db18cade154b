Partial Class GplMotionObjectEdit
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnRecord As System.Windows.Forms.Button
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents tvObjects As System.Windows.Forms.TreeView
    Friend WithEvents lblMotion As System.Windows.Forms.Label
    Friend WithEvents lblSelectedItem As System.Windows.Forms.Label
    Friend WithEvents cmActions As System.Windows.Forms.ContextMenu
    Friend WithEvents AddMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents RemoveMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents RecordMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents PropertyGrid1 As System.Windows.Forms.PropertyGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnToggle As System.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(GplMotionObjectEdit))
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnRecord = New System.Windows.Forms.Button
        Me.PropertyGrid1 = New System.Windows.Forms.PropertyGrid
        Me.tvObjects = New System.Windows.Forms.TreeView
        Me.cmActions = New System.Windows.Forms.ContextMenu
        Me.AddMenuItem = New System.Windows.Forms.MenuItem
        Me.RemoveMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem3 = New System.Windows.Forms.MenuItem
        Me.RecordMenuItem = New System.Windows.Forms.MenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblMotion = New System.Windows.Forms.Label
        Me.lblSelectedItem = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button1 = New System.Windows.Forms.Button
        Me.btnToggle = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(8, 136)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.TabIndex = 8
        Me.btnAdd.TabStop = False
        Me.btnAdd.Text = "Add"
        Me.ToolTip1.SetToolTip(Me.btnAdd, "Add an Motion Object item.")
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Location = New System.Drawing.Point(88, 136)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.TabIndex = 9
        Me.btnRemove.TabStop = False
        Me.btnRemove.Text = "Delete"
        Me.ToolTip1.SetToolTip(Me.btnRemove, "Delete the selected Motion Object item.")
        '
        'btnRecord
        '
        Me.btnRecord.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRecord.Location = New System.Drawing.Point(168, 136)
        Me.btnRecord.Name = "btnRecord"
        Me.btnRecord.TabIndex = 10
        Me.btnRecord.TabStop = False
        Me.btnRecord.Text = "Record"
        Me.ToolTip1.SetToolTip(Me.btnRecord, "Record the current robot position and store in the selected Motion Object (requir" & _
                "es active connection to controller).")
        '
        'PropertyGrid1
        '
        Me.PropertyGrid1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PropertyGrid1.CommandsVisibleIfAvailable = True
        Me.PropertyGrid1.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.PropertyGrid1.LargeButtons = False
        Me.PropertyGrid1.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PropertyGrid1.Location = New System.Drawing.Point(8, 36)
        Me.PropertyGrid1.Name = "PropertyGrid1"
        Me.PropertyGrid1.Size = New System.Drawing.Size(480, 236)
        Me.PropertyGrid1.TabIndex = 11
        Me.PropertyGrid1.TabStop = False
        Me.PropertyGrid1.Text = "PropertyGrid1"
        Me.ToolTip1.SetToolTip(Me.PropertyGrid1, "Selected object properties")
        Me.PropertyGrid1.ViewBackColor = System.Drawing.SystemColors.Window
        Me.PropertyGrid1.ViewForeColor = System.Drawing.SystemColors.WindowText
        '
        'tvObjects
        '
        Me.tvObjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvObjects.BackColor = System.Drawing.Color.White
        Me.tvObjects.ContextMenu = Me.cmActions
        Me.tvObjects.FullRowSelect = True
        Me.tvObjects.HideSelection = False
        Me.tvObjects.ImageList = Me.ImageList1
        Me.tvObjects.Indent = 19
        Me.tvObjects.ItemHeight = 18
        Me.tvObjects.Location = New System.Drawing.Point(8, 24)
        Me.tvObjects.Name = "tvObjects"
        Me.tvObjects.Size = New System.Drawing.Size(480, 104)
        Me.tvObjects.TabIndex = 13
        Me.tvObjects.TabStop = False
        '
        'cmActions
        '
        Me.cmActions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.AddMenuItem, Me.RemoveMenuItem, Me.MenuItem3, Me.RecordMenuItem})
        '
        'AddMenuItem
        '
        Me.AddMenuItem.Index = 0
        Me.AddMenuItem.Text = "Add Item"
        '
        'RemoveMenuItem
        '
        Me.RemoveMenuItem.Index = 1
        Me.RemoveMenuItem.Text = "Remove Item"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 2
        Me.MenuItem3.Text = "-"
        '
        'RecordMenuItem
        '
        Me.RecordMenuItem.Index = 3
        Me.RecordMenuItem.Text = "Record Transformation"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth16Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'lblMotion
        '
        Me.lblMotion.Location = New System.Drawing.Point(8, 8)
        Me.lblMotion.Name = "lblMotion"
        Me.lblMotion.Size = New System.Drawing.Size(100, 16)
        Me.lblMotion.TabIndex = 15
        Me.lblMotion.Text = "Motion Objects"
        Me.lblMotion.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'lblSelectedItem
        '
        Me.lblSelectedItem.Location = New System.Drawing.Point(8, 8)
        Me.lblSelectedItem.Name = "lblSelectedItem"
        Me.lblSelectedItem.Size = New System.Drawing.Size(232, 25)
        Me.lblSelectedItem.TabIndex = 16
        Me.lblSelectedItem.Text = "Not selected"
        Me.lblSelectedItem.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(416, 8)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 16)
        Me.Button1.TabIndex = 18
        Me.Button1.Text = "view source"
        Me.ToolTip1.SetToolTip(Me.Button1, "View code generated by the object editor.")
        '
        'btnToggle
        '
        Me.btnToggle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnToggle.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnToggle.Image = CType(resources.GetObject("btnToggle.Image"), System.Drawing.Image)
        Me.btnToggle.ImageAlign = System.Drawing.ContentAlignment.BottomRight
        Me.btnToggle.Location = New System.Drawing.Point(464, 6)
        Me.btnToggle.Name = "btnToggle"
        Me.btnToggle.Size = New System.Drawing.Size(24, 24)
        Me.btnToggle.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.btnToggle, "Switch layout mode (horizontal or vertical)")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.tvObjects)
        Me.Panel1.Controls.Add(Me.lblMotion)
        Me.Panel1.Controls.Add(Me.btnAdd)
        Me.Panel1.Controls.Add(Me.btnRemove)
        Me.Panel1.Controls.Add(Me.btnRecord)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(496, 168)
        Me.Panel1.TabIndex = 18
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.PropertyGrid1)
        Me.Panel2.Controls.Add(Me.lblSelectedItem)
        Me.Panel2.Controls.Add(Me.btnToggle)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 168)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(496, 280)
        Me.Panel2.TabIndex = 19
        '
        'Splitter1
        '
        Me.Splitter1.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Splitter1.Location = New System.Drawing.Point(0, 168)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(496, 3)
        Me.Splitter1.TabIndex = 20
        Me.Splitter1.TabStop = False
        '
        'GplMotionObjectEdit
        '
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "GplMotionObjectEdit"
        Me.Size = New System.Drawing.Size(496, 448)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
