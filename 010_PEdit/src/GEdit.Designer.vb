Partial Public Class GEdit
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim Document2 As ActiproSoftware.SyntaxEditor.Document = New ActiproSoftware.SyntaxEditor.Document
        Me.pnlCombo = New System.Windows.Forms.Panel
        Me.cbMethods = New System.Windows.Forms.ComboBox
        Me.cbModule = New System.Windows.Forms.ComboBox
        Me.SyntaxEditor1 = New ActiproSoftware.SyntaxEditor.SyntaxEditor
        Me.cmEditor = New System.Windows.Forms.ContextMenu
        Me.EditorUndoMenuItem = New System.Windows.Forms.MenuItem
        Me.EditorRedoMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem19 = New System.Windows.Forms.MenuItem
        Me.EditorCutMenuItem = New System.Windows.Forms.MenuItem
        Me.EditorCopyMenuItem = New System.Windows.Forms.MenuItem
        Me.EditorPasteMenuItem = New System.Windows.Forms.MenuItem
        Me.EditorDeleteMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem24 = New System.Windows.Forms.MenuItem
        Me.EditorSelectAllMenuItem = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.EditorGotoDefinition = New System.Windows.Forms.MenuItem
        Me.EditorEvaluatorMenuItem = New System.Windows.Forms.MenuItem
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlCombo.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlCombo
        '
        Me.pnlCombo.Controls.Add(Me.cbMethods)
        Me.pnlCombo.Controls.Add(Me.cbModule)
        Me.pnlCombo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlCombo.Location = New System.Drawing.Point(0, 0)
        Me.pnlCombo.Name = "pnlCombo"
        Me.pnlCombo.Size = New System.Drawing.Size(512, 32)
        Me.pnlCombo.TabIndex = 0
        '
        'cbMethods
        '
        Me.cbMethods.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbMethods.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbMethods.Location = New System.Drawing.Point(276, 4)
        Me.cbMethods.Name = "cbMethods"
        Me.cbMethods.Size = New System.Drawing.Size(232, 21)
        Me.cbMethods.Sorted = True
        Me.cbMethods.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cbMethods, "Available Methods or Functions in selected Module.")
        '
        'cbModule
        '
        Me.cbModule.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbModule.Location = New System.Drawing.Point(4, 4)
        Me.cbModule.Name = "cbModule"
        Me.cbModule.Size = New System.Drawing.Size(232, 21)
        Me.cbModule.Sorted = True
        Me.cbModule.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.cbModule, "Available Modules in file.")
        '
        'SyntaxEditor1
        '
        Me.SyntaxEditor1.ContextMenu = Me.cmEditor
        Me.SyntaxEditor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SyntaxEditor1.Document = Document2
        Me.SyntaxEditor1.Location = New System.Drawing.Point(0, 32)
        Me.SyntaxEditor1.Name = "SyntaxEditor1"
        Me.SyntaxEditor1.Size = New System.Drawing.Size(512, 360)
        Me.SyntaxEditor1.TabIndex = 1
        Me.SyntaxEditor1.UnicodeEnabled = True
        '
        'cmEditor
        '
        Me.cmEditor.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.EditorUndoMenuItem, Me.EditorRedoMenuItem, Me.MenuItem19, Me.EditorCutMenuItem, Me.EditorCopyMenuItem, Me.EditorPasteMenuItem, Me.EditorDeleteMenuItem, Me.MenuItem24, Me.EditorSelectAllMenuItem, Me.MenuItem1, Me.EditorGotoDefinition, Me.EditorEvaluatorMenuItem})
        '
        'EditorUndoMenuItem
        '
        Me.EditorUndoMenuItem.Index = 0
        Me.EditorUndoMenuItem.Text = "Undo"
        '
        'EditorRedoMenuItem
        '
        Me.EditorRedoMenuItem.Index = 1
        Me.EditorRedoMenuItem.Text = "Redo"
        '
        'MenuItem19
        '
        Me.MenuItem19.Index = 2
        Me.MenuItem19.Text = "-"
        '
        'EditorCutMenuItem
        '
        Me.EditorCutMenuItem.Index = 3
        Me.EditorCutMenuItem.Text = "Cut"
        '
        'EditorCopyMenuItem
        '
        Me.EditorCopyMenuItem.Index = 4
        Me.EditorCopyMenuItem.Text = "Copy"
        '
        'EditorPasteMenuItem
        '
        Me.EditorPasteMenuItem.Index = 5
        Me.EditorPasteMenuItem.Text = "Paste"
        '
        'EditorDeleteMenuItem
        '
        Me.EditorDeleteMenuItem.Index = 6
        Me.EditorDeleteMenuItem.Text = "Delete"
        '
        'MenuItem24
        '
        Me.MenuItem24.Index = 7
        Me.MenuItem24.Text = "-"
        '
        'EditorSelectAllMenuItem
        '
        Me.EditorSelectAllMenuItem.Index = 8
        Me.EditorSelectAllMenuItem.Text = "Select All"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 9
        Me.MenuItem1.Text = "-"
        '
        'EditorGotoDefinition
        '
        Me.EditorGotoDefinition.Index = 10
        Me.EditorGotoDefinition.Text = "Goto Definition"
        '
        'EditorEvaluatorMenuItem
        '
        Me.EditorEvaluatorMenuItem.Index = 11
        Me.EditorEvaluatorMenuItem.Text = "Open Debug Show Variable"
        '
        'GEdit
        '
        Me.Controls.Add(Me.SyntaxEditor1)
        Me.Controls.Add(Me.pnlCombo)
        Me.Name = "GEdit"
        Me.Size = New System.Drawing.Size(512, 392)
        Me.pnlCombo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlCombo As System.Windows.Forms.Panel
    Public WithEvents SyntaxEditor1 As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents cbModule As System.Windows.Forms.ComboBox
    Friend WithEvents cbMethods As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmEditor As System.Windows.Forms.ContextMenu
    Friend WithEvents EditorUndoMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents EditorRedoMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem19 As System.Windows.Forms.MenuItem
    Friend WithEvents EditorCutMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents EditorCopyMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents EditorPasteMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents EditorDeleteMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem24 As System.Windows.Forms.MenuItem
    Friend WithEvents EditorSelectAllMenuItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents EditorGotoDefinition As System.Windows.Forms.MenuItem
    Friend WithEvents EditorEvaluatorMenuItem As System.Windows.Forms.MenuItem
End Class
