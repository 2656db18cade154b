Public Class dlgRegister
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        initDialog()
    End Sub


#Region "Dialog Initalization"
    Public Sub initDialog()
        ' set information
        Dim gdsKey As New Key
        lblSystemID.Text = gdsKey.GDS_GetSystemID()

        ' set licensing information
        Dim activKey As Key = New Key
        Dim strActivateKey As String
        strActivateKey = activKey.GDS_GetUserKey()


        'set text
        Me.Text = "Product Activation"

        If Not (strActivateKey Is Nothing) Then
            ''' Get the Data to create the Key
            txtActivateKey.Text = strActivateKey
            Dim lKeytoValidate As Integer
            Dim bIsOptionValid As Integer
            lKeytoValidate = 0
            bIsOptionValid = 0
            ' A return of 0 is treated as activated; any other value, including from an empty
            ' stored key, shows the dialog as not activated.
            If OptInfo.GetOptBit(strActivateKey, lKeytoValidate, bIsOptionValid) = 0 Then
                Me.Text = Me.Text + " *Activated* "
                ' The flag is only ever set to True in this class, so once activated the key entry
                ' stays disabled for the rest of the run.
                gdsIsActivated = True
            Else
                Me.Text = Me.Text + " *Not Activated* "
            End If

        Else
            Me.Text = Me.Text + " *Not Activated* "

        End If

        ' This must run after the activation flag is set so the controls match the status in the
        ' title.
        UpdateConditionals()

    End Sub
    Private Sub UpdateConditionals()
        If gdsIsActivated = True Then
            txtActivateKey.Enabled = False
            btnActivate.Enabled = False
        Else
            txtActivateKey.Enabled = True
            btnActivate.Enabled = True
        End If

    End Sub
#End Region


#Region "Control Commands"
    Private Sub btnCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCopy.Click
        'create a temporary textbox to hold the ID to be copied
        Dim myBox As New TextBox()

        'copy to textbox
        myBox.Text = lblSystemID.Text

        'copy to clipboard
        myBox.SelectAll()
        myBox.Copy()

        MessageBox.Show("Information stored in clipboard." & Chr(13) _
            + Chr(10) _
            + "Please paste into e-mail and send to Sales@vendor.example.", "Copy to Clipboard", _
            MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

    Private Sub btnActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnActivate.Click

        'Create Key
        Dim gdsKey As New Key

        Dim blnAuthenticated As Boolean = False
        Dim intOptionID As Integer = 0

        'Check for blank entry
        If txtActivateKey.Text.Length = 0 Then
            'tell user they need to enter something
            MessageBox.Show("No activation code entered")
            ' Only a zero-length entry is rejected here; whitespace is passed on to
            ' authentication.
            Exit Sub 'kick them back out
        End If

        ' Try to authenticate.
        Try

            ' An exception here is shown to the user and leaves the activation state unchanged.
            gdsKey.GDS_AuthenticateKey(txtActivateKey.Text, blnAuthenticated, intOptionID)

            ' Both conditions are required; an authenticated key with any option ID other than 1
            ' is reported as a failure.
            If (blnAuthenticated = True) And (intOptionID = 1) Then
                ' Successful Authentication
                MessageBox.Show("Product has been succesfully activated.  Please re-start the application.", "Activation Success", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                ' initDialog resets the title before appending the status, so calling it again
                ' rereads the stored key without stacking suffixes.
                Me.initDialog()

            Else
                ' Authentication of Product Failed
                MessageBox.Show("Product activation has failed.  Please be sure you have entered the information exactly the way it was sent.", _
                    "Activation Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception

            ' Authentication of Product Failed with err msg    
            MessageBox.Show(ex.Message, "Authentication Failed", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try


    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        'open the help file
        Dim x As System.Windows.Forms.HelpNavigator
        x = &H80000001
        Help.ShowHelp(Me, GPLAppPath + GPLhelpFile, x, docActivatingGDS)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
#End Region

End Class 'class dlgRegister
