Partial Class SingleLineModeForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents closeButton As System.Windows.Forms.Button
    Friend WithEvents label1 As System.Windows.Forms.Label
    Friend WithEvents editor2Label As System.Windows.Forms.Label
    Friend WithEvents editor2 As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents editorLabel As System.Windows.Forms.Label
    Friend WithEvents editor As ActiproSoftware.SyntaxEditor.SyntaxEditor

    Private components As System.ComponentModel.IContainer

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Nothing IsNot components Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.closeButton = New System.Windows.Forms.Button()
        Me.label1 = New System.Windows.Forms.Label()
        Me.editor2Label = New System.Windows.Forms.Label()
        Me.editor2 = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.editorLabel = New System.Windows.Forms.Label()
        Me.editor = New ActiproSoftware.SyntaxEditor.SyntaxEditor()
        Me.SuspendLayout()
        '
        'closeButton
        '
        Me.closeButton.Anchor = (CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.closeButton.Location = New System.Drawing.Point(488, 154)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.TabIndex = 2
        Me.closeButton.Text = "Close"
        '
        'label1
        '
        Me.label1.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.label1.Location = New System.Drawing.Point(16, 112)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(536, 45)
        Me.label1.TabIndex = 12
        Me.label1.Text = "Although this sample doesn't demo it, the single-line mode SyntaxEditor instances" & _
            " fully support IntelliPrompt member lists, info tips, and quick info.  Most other" & _
            " SyntaxEditor features are supported as well."
        '
        'editor2Label
        '
        Me.editor2Label.AutoSize = True
        Me.editor2Label.Location = New System.Drawing.Point(16, 64)
        Me.editor2Label.Name = "editor2Label"
        Me.editor2Label.Size = New System.Drawing.Size(279, 13)
        Me.editor2Label.TabIndex = 11
        Me.editor2Label.Text = "This is another SyntaxEditor with ReadOnly set to true:"
        '
        'editor2
        '
        Me.editor2.AcceptsTab = False
        Me.editor2.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.editor2.BracketHighlightingVisible = True
        Me.editor2.Caret.InsertWidth = CType(1, Byte)
        Me.editor2.Document.LineModificationMarkingEnabled = True
        Me.editor2.Document.Multiline = False
        Me.editor2.Document.ReadOnly = True
        Me.editor2.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.editor2.HideSelection = True
        Me.editor2.IndicatorMarginVisible = False
        Me.editor2.Location = New System.Drawing.Point(16, 80)
        Me.editor2.Name = "editor2"
        Me.editor2.SelectionMarginWidth = 6
        Me.editor2.Size = New System.Drawing.Size(538, 21)
        Me.editor2.TabIndex = 1
        '
        'editorLabel
        '
        Me.editorLabel.AutoSize = True
        Me.editorLabel.Location = New System.Drawing.Point(16, 16)
        Me.editorLabel.Name = "editorLabel"
        Me.editorLabel.Size = New System.Drawing.Size(425, 13)
        Me.editorLabel.TabIndex = 10
        Me.editorLabel.Text = "This is a SyntaxEditor control in single-line mode (set the Multiline property to" & _
            " false):"
        '
        'editor
        '
        Me.editor.AcceptsTab = False
        Me.editor.Anchor = (CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles))
        Me.editor.BracketHighlightingVisible = True
        Me.editor.Caret.InsertWidth = CType(1, Byte)
        Me.editor.Document.LineModificationMarkingEnabled = True
        Me.editor.Document.Multiline = False
        Me.editor.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.editor.HideSelection = True
        Me.editor.IndicatorMarginVisible = False
        Me.editor.Location = New System.Drawing.Point(16, 32)
        Me.editor.Name = "editor"
        Me.editor.SelectionMarginWidth = 6
        Me.editor.Size = New System.Drawing.Size(538, 21)
        Me.editor.TabIndex = 0
        '
        'SingleLineModeForm
        '
        Me.AcceptButton = Me.closeButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.closeButton
        Me.ClientSize = New System.Drawing.Size(570, 184)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.closeButton, Me.label1, Me.editor2Label, Me.editor2, Me.editorLabel, Me.editor})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SingleLineModeForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Single-Line Mode Demo"
        Me.ResumeLayout(False)

    End Sub

End Class
