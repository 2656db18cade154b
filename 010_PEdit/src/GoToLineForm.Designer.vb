Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Partial Class GoToLineForm
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As IContainer

    Friend WithEvents lineNumberTextBox As TextBox

    Friend WithEvents lineNumberLabel As Label

    Friend WithEvents okButton As Button

    Friend WithEvents closeButton As Button

    <DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lineNumberTextBox = New TextBox()
        Me.lineNumberLabel = New Label()
        Me.okButton = New Button()
        Me.closeButton = New Button()
        Me.SuspendLayout()
        '
        'lineNumberTextBox
        '
        Me.lineNumberTextBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        Me.lineNumberTextBox.Location = New Point(13, 29)
        Me.lineNumberTextBox.Name = "lineNumberTextBox"
        Me.lineNumberTextBox.Size = New Size(203, 20)
        Me.lineNumberTextBox.TabIndex = 0
        Me.lineNumberTextBox.Text = "1"
        '
        'lineNumberLabel
        '
        Me.lineNumberLabel.AutoSize = True
        Me.lineNumberLabel.Location = New Point(10, 11)
        Me.lineNumberLabel.Name = "lineNumberLabel"
        Me.lineNumberLabel.Size = New Size(106, 13)
        Me.lineNumberLabel.TabIndex = 6
        Me.lineNumberLabel.Text = "Line number  (1 - 1):"
        '
        'okButton
        '
        Me.okButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.okButton.Location = New Point(65, 63)
        Me.okButton.Name = "okButton"
        Me.okButton.TabIndex = 1
        Me.okButton.Text = "OK"
        '
        'closeButton
        '
        Me.closeButton.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
        Me.closeButton.DialogResult = DialogResult.Cancel
        Me.closeButton.Location = New Point(148, 63)
        Me.closeButton.Name = "closeButton"
        Me.closeButton.TabIndex = 2
        Me.closeButton.Text = "Cancel"
        '
        'GoToLineForm
        '
        Me.AcceptButton = Me.okButton
        Me.AutoScaleBaseSize = New Size(5, 13)
        Me.CancelButton = Me.closeButton
        Me.ClientSize = New Size(232, 96)
        Me.Controls.AddRange(New Control() {Me.lineNumberTextBox, Me.lineNumberLabel, Me.okButton, Me.closeButton})
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "GoToLineForm"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = "Go To Line"
        Me.ResumeLayout(False)

    End Sub

End Class
