' Collects a new project's name, a storage choice and two optional module checkboxes, which the
' caller reads through properties after the dialog closes with OK. Before showing it, the caller
' can set the title, a starting name and IsOnLine. Keystrokes in the name box are filtered, and
' spaces become underscores. The Add button is enabled only while the name is non-empty, and Enter
' acts as a click. The name comes back with only its first letter in upper case, and the storage
' choice comes back as an integer code.
Partial Public Class dlgAddProject

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Expects at least one character, since Substring(0, 1) needs it. It upper-cases the first
    ''' letter and lower-cases the rest, so "my_App" becomes "My_app".
    ''' </summary>
    Function GetFileName() As String
        Dim s As String = ""
        s = txtProjectName.Text.Substring(0, 1).ToUpper
        s += txtProjectName.Text.Substring(1, txtProjectName.Text.Length - 1).ToLower
        GetFileName = s
    End Function
    Property SetTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Reading returns the reformatted name from GetFileName, not the raw text that was set.
    ''' </summary>
    Property SetProjectName() As String
        Get
            Return GetFileName()
        End Get
        Set(ByVal Value As String)
            txtProjectName.Text = Value
        End Set
    End Property
    Property IsMemory() As Boolean
        Get
            Return rbMemory.Checked
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    Property IsFlash() As Boolean
        Get
            Return rbFlash.Checked
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    Property IsPC() As Boolean
        Get
            Return rbPC.Checked
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    Property IncludeCodeModule() As Boolean
        Get
            'return checkbox value
            Return chkCodeModule.Checked
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    Property IncludeObjectModule() As Boolean
        Get
            'return checkbox value
            Return chkObjectModule.Checked
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property
    ''' <summary>
    ''' Offline disables the memory and flash options, and PC is checked in either case.
    ''' </summary>
    Property IsOnLine() As Boolean
        Get
        End Get
        Set(ByVal Value As Boolean)
            rbFlash.Enabled = Value
            rbMemory.Enabled = Value
            If Value Then
                rbPC.Checked = True 'must always have available HD space
            Else
                rbPC.Checked = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Maps the checked option to a code: PC gives 3, flash gives 4 and memory gives 5. PC is
    ''' tested first.
    ''' </summary>
    ReadOnly Property GetResourceType() As Integer
        Get
            'code to recognize radio box selected
            If rbPC.Checked Then
                Return 3
            ElseIf rbMemory.Checked Then
                Return 5
            ElseIf rbFlash.Checked Then
                Return 4
            End If
        End Get
    End Property
    Dim StepNumber As Integer = 1
    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Because StepNumber is assigned 2 here, the Select always takes Case 2, so a click sets
        ' OK and closes the dialog.
        StepNumber = 2
        Select Case StepNumber
            Case 1
                'hide this group box
                gb1.Visible = False
                gb1.SendToBack()
                'display this group box
                gb2.Visible = True
                gb2.BringToFront()
                btnAdd.Text = "Finish"
                StepNumber += 1
            Case 2
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
        End Select

    End Sub

    Private Sub txtProjectName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProjectName.TextChanged
        ' Keeps Add disabled for an empty name, which also stops Enter from submitting one.
        If txtProjectName.Text.Length = 0 Then
            btnAdd.Enabled = False
        Else
            btnAdd.Enabled = True
        End If

    End Sub
    Private Sub txtProjectName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProjectName.KeyDown
        ' Enter reuses the Add click handler only when the button is enabled.
        If e.KeyCode = Keys.Enter AndAlso btnAdd.Enabled Then
            btnAdd_Click(sender, New System.EventArgs)
        End If
    End Sub

    Private Sub txtProjectName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProjectName.KeyPress
        Console.WriteLine(e.KeyChar)
        ' SelectedText puts the underscore at the caret, in place of any selected text.
        If e.KeyChar = " " Then
            txtProjectName.SelectedText = "_"
            e.Handled = True
        End If
        ' InStr is 1-based and returns 0 when the character is absent, so any positive result
        ' means a listed punctuation key, which is swallowed.
        If InStr("!@#$%^&*():;'|\=+-~`,.<>*-+{}[]", e.KeyChar.ToString) > 0 Then
            e.Handled = True
        End If
    End Sub


End Class
