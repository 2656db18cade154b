' Product activation dialog: on construction it shows this machine's system ID and any stored user
' key, marks the title as activated or not, and may set the shared main.pvIsActivated flag.
' UpdateConditionals then locks the key box and Activate button whenever that flag is set.
' Activate checks the typed key through Key.PV_AuthenticateKey and, on success, reruns initDialog
' so the title and controls show the new state. Copy puts the system ID on the clipboard so it can
' be emailed.
Option Strict On
Option Explicit On

Public Class dlgRegisterPV
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        initDialog()

    End Sub

#End Region


    ''' <summary>
    ''' A Nothing user key leaves the title as not activated and skips the option bit check.
    ''' </summary>
    Public Sub initDialog()

        Dim actKey As Key
        Dim newKey As New Key
        lblSystemID.Text = newKey.PV_GetSystemID
        actKey = New Key
        Dim userKey As String

        userKey = actKey.PV_GetUserKey

        Me.Text = "Product Activation"
        If Not userKey Is Nothing Then
            txtActivateKey.Text = userKey
            ' A stored key counts as activated only when the option bit read with arguments 1 and
            ' 0 is zero; only this branch sets main.pvIsActivated, and nothing here clears it.
            If OptInfo.GetOptBit(userKey, 1, 0) = 0 Then
                Me.Text = Me.Text & " *Activated* "
                main.pvIsActivated = True
            Else
                Me.Text = Me.Text & " *Not Activated* "
            End If
        Else
            Me.Text = Me.Text & " *Not Activated* "
        End If
        UpdateConditionals()

    End Sub

    Private Sub UpdateConditionals()
        If main.pvIsActivated = True Then
            txtActivateKey.Enabled = False
            btnActivate.Enabled = False
        Else
            txtActivateKey.Enabled = True
            btnActivate.Enabled = True
        End If

    End Sub

    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click

        ' A throwaway TextBox is used so its Copy method places the system ID text on the
        ' clipboard.
        Dim t As New TextBox
        t.Text = lblSystemID.Text
        t.SelectAll()
        t.Copy()
        MessageBox.Show("Information stored in clipboard." & ControlChars.CrLf & _
                        "Please paste into e-mail and send to Sales@vendor.example.", _
                        "Copy to Clipboard", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click

        Dim actKey As New Key
        Dim bGood As Boolean = False
        Dim infoType As Integer = 1

        If txtActivateKey.Text.Length = 0 Then
            MessageBox.Show("No activation code entered")
            Return
        End If

        Try
            actKey.PV_AuthenticateKey(txtActivateKey.Text, bGood, infoType)
            ' Both values are read after the call; success needs bGood true and infoType equal to
            ' 2, so the starting value of 1 fails unless the call changes it.
            If bGood = True And infoType = 2 Then
                MessageBox.Show("Product has been succesfully activated.  " & _
                    "Please re-start the application.", _
                    "Activation Success", MessageBoxButtons.OK, _
                    MessageBoxIcon.Exclamation)

                'We changed the registration, so set everything back to default
                initDialog()
            Else
                MessageBox.Show("Product activation has failed.  Please be sure " & _
                    "you have entered the information exactly the way it was sent.", _
                    "Activation Failed", MessageBoxButtons.OK, _
                    MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            ' Errors from authentication are shown rather than rethrown, so the dialog state stays
            ' unchanged.
            MessageBox.Show(ex.Message, "Authentication Failed", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Dim h As New HelpNavigator
        h = HelpNavigator.Topic
        ' Opens the docActivatingGDS topic in the help file whose path joins GPLAppPath and
        ' GPLhelpFile.
        Help.ShowHelp(Me, GPLAppPath & GPLhelpFile, h, docActivatingGDS)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()

    End Sub
End Class
