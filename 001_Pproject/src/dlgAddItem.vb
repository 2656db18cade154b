''' <summary>
''' Lets the user pick one of the ComponentItems templates, listed as "description (extension)", and
''' type a name for it. Choosing an item shows its information and puts the template's FileName into
''' the name box. Add is enabled only while the name box is not empty and an item is selected. On
''' Add, the typed name plus the template's extension is compared case-insensitively with
''' FileListCompare, so "main" with ".gpl" clashes with "MAIN.GPL"; a clash shows a warning and
''' leaves the dialog open, otherwise it closes with OK. The caller then reads GetComponentObject,
''' which looks the template up by extension through ComponentLookup and sets FileName to the typed
''' name without the extension.
''' </summary>
Public Class dlgAddItem

    ' Names of the files already in the project; a new item may not take one of them.
    Public FileListCompare As String()

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        Dim compItem As Component
        For Each compItem In ComponentItems
            lbItems.Items.Add(compItem.ItemDescription & " (" & compItem.FileExtension & ")")
        Next
        If lbItems.Items.Count > 0 Then lbItems.SelectedIndex = 0
    End Sub

    ' A copy of the chosen template under the name the user typed.
    ReadOnly Property GetComponentObject() As Component
        Get
            Dim compObject As Component = Nothing
            ComponentLookup(ComponentItems(lbItems.SelectedIndex).FileExtension, ComponentItems, compObject)
            compObject.FileName = txtName.Text
            Return compObject
        End Get
    End Property

    Private Sub lbItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbItems.SelectedIndexChanged
        If lbItems.SelectedIndex < 0 Then Exit Sub
        Dim compItem As Component = ComponentItems(lbItems.SelectedIndex)
        lblInformation.Text = compItem.ItemInformation
        txtName.Text = compItem.FileName
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        btnAdd.Enabled = txtName.Text.Length > 0 And lbItems.SelectedIndex >= 0
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim newFile As String = txtName.Text & ComponentItems(lbItems.SelectedIndex).FileExtension
        If Not FileListCompare Is Nothing Then
            For Each fileName As String In FileListCompare
                If Not fileName Is Nothing AndAlso fileName.ToLower = newFile.ToLower Then
                    MessageBox.Show(newFile & " already exists in this project.", "Name Conflict", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Next
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
