' A status panel for a controller reached through Globals.GPLCOMM: it polls power state, speed, a
' homing value and a prompt flag, lists controller error messages, and sends power, home, speed
' and clear commands. GPLActivate and GPLDeactivate set isActive and call initControl, which
' rebuilds the state tables, enables or disables every child control and starts or stops the poll
' timer. Each timer tick runs UpdateStatus, whose last power-state reading also decides what the
' Disable/Enable button sends. An exception in any handler clears isActive and calls initControl,
' so the panel goes inactive until GPLActivate is called again.
Imports PEdit.GPL

Public Class GplRobot

    ''' <summary>
    ''' The two tables are indexed together by the power-state value; 60 as the upper bound gives 61
    ''' slots, 0 to 60.
    ''' </summary>
    Dim pState(60) As String
    Dim pColor(60) As System.Drawing.Color
    Dim isActive As Boolean = False
    Dim tkIsBusy As Boolean = False
    Dim updateIsBusy As Boolean = False
    Dim robotIsHomed As Boolean = False
    ''' <summary>
    ''' Last power state read in UpdateStatus; btnDisable_Click uses it to pick the command, so it
    ''' can lag the controller by up to one poll.
    ''' </summary>
    Dim currentPowerState As Integer = 0
    ''' <summary>
    ''' Raised from UpdateStatus only when data ID 1700 returns a non-empty value and
    ''' Globals.UseWebPrompts is set.
    ''' </summary>
    Public Event GplPromptActive()

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#Region "Private subs"
    ''' <summary>
    ''' Both tables are refilled on every call, so calling this repeatedly is harmless.
    ''' </summary>
    Private Sub initControl()
        Dim idx As Integer

        ' Defaults come first so that slots never named below (13, 14, 16 to 19, 32 to 60) show
        ' "Unknown" on white.
        For idx = 0 To pState.Length - 1
            pState(idx) = "Unknown"
            pColor(idx) = Color.White
        Next

        pState(0) = "System initializing"
        pColor(0) = Color.White
        pState(1) = "Fatal error"
        pColor(1) = Color.Red
        pState(2) = "Restarting"
        pColor(2) = Color.White
        pState(3) = "Turning off power"
        pColor(3) = Color.Yellow
        pState(4) = "Turning off power"
        pColor(4) = Color.Yellow
        pState(5) = "Off: fault occurred"
        pColor(5) = Color.Red
        pState(6) = "Off: switch off wait"
        pColor(6) = Color.White
        pState(7) = "Off: switch on wait"
        pColor(7) = Color.White
        pState(8) = "Enabling power #1"
        pColor(8) = Color.Yellow
        pState(9) = "Commutating motors"
        pColor(9) = Color.Yellow
        pState(10) = "Enabling power #2"
        pColor(10) = Color.Yellow
        pState(11) = "On: auto mode wait"
        pColor(11) = Color.Aqua
        pState(12) = "On: auto mode run"
        pColor(12) = Color.LightGreen
        pState(15) = "E-stop asserted"
        pColor(15) = Color.Red
        pState(20) = "GPL ready"
        pColor(20) = Color.Aqua
        pState(21) = "GPL executing"
        pColor(21) = Color.LightGreen
        pState(22) = "MotionBlocks exec"
        pColor(22) = Color.LightGreen
        pState(23) = "AIO velocity exec "
        pColor(23) = Color.LightGreen
        pState(24) = "AIO torque exec   "
        pColor(24) = Color.LightGreen
        pState(25) = "Master/slave exec"
        pColor(25) = Color.LightGreen
        pState(26) = "CAN net executing"
        pColor(26) = Color.LightGreen
        pState(27) = "CAN serial exec"
        pColor(27) = Color.LightGreen
        pState(28) = "Robot Homing"
        pColor(28) = Color.Yellow
        pState(29) = "Jog Mode Active"
        pColor(29) = Color.Yellow
        pState(30) = "Ext traj exec"
        pColor(30) = Color.LightGreen
        pState(31) = "MCP Active"
        pColor(31) = Color.Yellow

        ' Child controls are enabled only when the connection and this panel are both active.
        Dim noEdit As Boolean = Globals.GPLCOMM.IsActive And isActive

        For Each Ctl As Control In Me.Controls
            Ctl.Enabled = noEdit
        Next

        ' The error list is forced (True) so it refreshes even while an UpdateStatus poll has
        ' updateIsBusy set.
        If (Globals.GPLCOMM.IsActive And isActive) Then
            Me.TimerUpdateStatus.Enabled = True
            lblStatus.BackColor = Color.Gray
            Call UpdateError(True)
        Else
            Me.TimerUpdateStatus.Enabled = False
            lblStatus.BackColor = Color.Gray
            lblStatus.Text = "Not Active"
            txtError.Clear()
        End If

    End Sub
#End Region

#Region "Friend subs"
    ''' <summary>
    ''' Polls once at once instead of waiting for the first timer tick; initControl itself tests
    ''' Globals.GPLCOMM, not the GplComm argument.
    ''' </summary>
    Public Sub GPLActivate(ByVal GplComm As TcpGplEdit.Communications, ByVal isCon As Boolean)
        isActive = True
        Call initControl()

        If (GplComm.IsActive) Then
            Call UpdateStatus()
        End If

    End Sub

    Public Sub GPLDeactivate()
        isActive = False
        Call initControl()
    End Sub

    ''' <summary>
    ''' Writes 0 to data ID 241, the same request btnDisable_Click sends while the robot is in a
    ''' powered state.
    ''' </summary>
    Public Sub GPLDisablePower()
        If isActive And Globals.GPLCOMM.IsActive Then
            Dim dataIdObj As New TcpGplEdit.Communications.DataIDObj

            dataIdObj.objDataID = 241
            dataIdObj.objDataUnit1 = -1
            dataIdObj.objDataUnit2 = 0
            dataIdObj.objArrayIdx = 0
            dataIdObj.objDataValue = 0

            Call Globals.GPLCOMM.DataIdPut(dataIdObj)
        End If
    End Sub

    Public Sub GPLRefresh()

        If isActive Then
            Call UpdateStatus()
        End If

    End Sub

    Public Sub GPLUpdateErrorList()
        If isActive Then
            Call UpdateError(False)
        End If
    End Sub
#End Region

#Region "Private functions"

    Private Sub UpdateStatus()
        Dim dataIdObj As TcpGplEdit.Communications.DataIDObj

        ' Re-entrancy guard; the timer handler also stops itself during a poll, and UpdateError
        ' skips non-forced refreshes while this is set.
        If updateIsBusy Then Exit Sub

        updateIsBusy = True

        Try
            dataIdObj = New TcpGplEdit.Communications.DataIDObj
            dataIdObj.objDataID = 234
            dataIdObj.objDataUnit1 = -1
            dataIdObj.objDataUnit2 = 0
            dataIdObj.objArrayIdx = 0
            Call Globals.GPLCOMM.DataIdGet(dataIdObj)

            ' The power-state value is used as the table index, e.g. 12 shows "On: auto mode run"
            ' on LightGreen and stores 12 in currentPowerState; a value above 60 throws and
            ' reaches the Catch below.
            If dataIdObj.objStatusCode >= 0 And dataIdObj.objDataValue.Length > 0 Then
                lblStatus.Text = pState(dataIdObj.objDataValue)
                lblStatus.BackColor = pColor(dataIdObj.objDataValue)
                currentPowerState = dataIdObj.objDataValue
            Else
                lblStatus.Text = dataIdObj.objStatusDesc
            End If

            ' tkIsBusy is set between MouseDown and MouseUp on the track bar, so a poll never
            ' moves the thumb while the user drags it.
            If Not tkIsBusy Then
                dataIdObj.objDataID = 601
                Call Globals.GPLCOMM.DataIdGet(dataIdObj)
                If Not dataIdObj.objStatusCode < 0 Then
                    tkSpeed.Value = dataIdObj.objDataValue
                Else
                    tkSpeed.Value = 0
                End If
            End If

            ' The one DataIDObj is reused for every read, so each read sets the fields it needs;
            ' here unit 1 replaces -1.
            dataIdObj.objDataID = 2800
            dataIdObj.objDataUnit1 = 1
            Call Globals.GPLCOMM.DataIdGet(dataIdObj)

            If Not dataIdObj.objStatusCode < 0 Then

                ' These states count as powered: the button offers Disable and homing is allowed;
                ' btnDisable_Click uses the same list and must stay in sync.
                Select Case currentPowerState
                    Case 11, 12, 20, 21, 22, 28, 29
                        btnDisable.Text = "Disable"
                        btnHome.Enabled = True
                    Case Else
                        btnDisable.Text = "Enable"
                        btnHome.Enabled = False
                End Select
            Else
                btnDisable.Text = "Enable"
                robotIsHomed = True
            End If

            dataIdObj.objDataID = 2800
            dataIdObj.objDataUnit1 = 1
            dataIdObj.objDataUnit2 = 0
            dataIdObj.objArrayIdx = 0

            Call Globals.GPLCOMM.DataIdGet(dataIdObj)

            ' A value of 1 colours the Home button green, any other value light yellow; an empty
            ' value leaves the colour as it was.
            If dataIdObj.objDataValue.Length > 0 Then
                If dataIdObj.objDataValue = 1 Then
                    btnHome.BackColor = Color.LightGreen
                Else
                    btnHome.BackColor = Color.LightYellow
                End If
            End If

            'Check if system if in GPL prompt mode
            dataIdObj.objDataID = 1700
            ' Reset to -1 because the two reads before this left it at 1.
            dataIdObj.objDataUnit1 = -1
            dataIdObj.objDataUnit2 = 0
            dataIdObj.objArrayIdx = 0
            Call Globals.GPLCOMM.DataIdGet(dataIdObj)

            If dataIdObj.objStatusCode >= 0 And dataIdObj.objDataValue.Length > 0 And Globals.UseWebPrompts Then
                RaiseEvent GplPromptActive()
            End If

        Catch ex As Exception
            ' A failed poll shows no message; initControl disables the controls and stops the
            ' timer.
            isActive = False
            Call initControl()
        End Try

        ' Reached after the Catch as well, since it does not rethrow, so the busy flag cannot stay
        ' set after a failed poll.
        updateIsBusy = False

    End Sub

    ''' <summary>
    ''' Rebuilds txtError from the messages GetErrorMessages returns for the arguments "" and 10;
    ''' with forceUpdate False it skips the refresh while a status poll is running.
    ''' </summary>
    Private Sub UpdateError(ByVal forceUpdate As Boolean)

        If Not forceUpdate Then
            If updateIsBusy Then Exit Sub
        End If

        Try
            Dim errObj As New TcpGplEdit.Communications.ErrorObj
            Dim idx As Integer

            errObj = Globals.GPLCOMM.GetErrorMessages("", 10)
            txtError.Clear()

            ' With no date array returned, or a negative status, the box stays empty after the
            ' Clear above.
            If Not errObj.objErrorDate Is Nothing Then
                If Not (errObj.objStatusCode < 0) Then
                    For idx = 0 To errObj.objErrorDate.Length - 1
                        ' Entries whose date text contains "GPL" print date then description with
                        ' no number; all others print number, description and date.
                        If InStr(errObj.objErrorDate(idx), "GPL") = 0 Then
                            txtError.AppendText(errObj.objErrorNumber(idx) & "," & errObj.objErrorDescription(idx) & " " & errObj.objErrorDate(idx))
                            txtError.AppendText(vbCrLf)
                        Else
                            txtError.AppendText(errObj.objErrorDate(idx) & errObj.objErrorDescription(idx) & vbCrLf)
                        End If
                    Next
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Updating Status", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isActive = False
            Call initControl()
        End Try

    End Sub

#End Region

#Region "Private subs"

    ''' <summary>
    ''' The timer is off during the poll so ticks cannot pile up; it is turned back on only if
    ''' isActive is still True, so a failed poll leaves it stopped.
    ''' </summary>
    Private Sub TimerUpdateStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerUpdateStatus.Tick
        If Globals.GPLCOMM.IsActive Then
            TimerUpdateStatus.Enabled = False
            Call UpdateStatus()
            TimerUpdateStatus.Enabled = isActive
        End If
    End Sub

    ''' <summary>
    ''' Sends the track-bar value to data ID 601, the same ID UpdateStatus reads back into the track
    ''' bar.
    ''' </summary>
    Private Sub tkSpeed_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tkSpeed.Scroll
        Try
            If isActive And Globals.GPLCOMM.IsActive Then
                Dim dataIdObj As New TcpGplEdit.Communications.DataIDObj

                dataIdObj.objDataID = 601
                dataIdObj.objDataUnit1 = -1
                dataIdObj.objDataUnit2 = 0
                dataIdObj.objArrayIdx = 0
                dataIdObj.objDataValue = tkSpeed.Value
                Call Globals.GPLCOMM.DataIdPut(dataIdObj)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error setting speed", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isActive = False
            Call initControl()
        End Try
    End Sub

    ''' <summary>
    ''' Marks a drag in progress so UpdateStatus stops overwriting the speed value.
    ''' </summary>
    Private Sub tkSpeed_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tkSpeed.MouseDown
        tkIsBusy = True
    End Sub

    Private Sub tkSpeed_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tkSpeed.MouseUp
        tkIsBusy = False
    End Sub


    ''' <summary>
    ''' Writes 1 to data ID 213; UpdateStatus enables this button only in the powered states.
    ''' </summary>
    Private Sub btnHome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHome.Click
        Try
            If isActive And Globals.GPLCOMM.IsActive Then
                Dim dataIdObj As New TcpGplEdit.Communications.DataIDObj

                dataIdObj.objDataID = 213
                dataIdObj.objDataUnit1 = -1
                dataIdObj.objDataUnit2 = 0
                dataIdObj.objArrayIdx = 0
                dataIdObj.objDataValue = 1
                Call Globals.GPLCOMM.DataIdPut(dataIdObj)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Enabling Power", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isActive = False
            Call initControl()
        End Try
    End Sub


    ''' <summary>
    ''' Acts as a toggle based on the last polled state, e.g. currentPowerState 7 is not in the
    ''' list, so 1 is written to data ID 241, while 12 writes 0.
    ''' </summary>
    Private Sub btnDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisable.Click
        Try
            If isActive And Globals.GPLCOMM.IsActive Then

                Dim dataIdObj As New TcpGplEdit.Communications.DataIDObj

                Select Case currentPowerState
                    Case 11, 12, 20, 21, 22, 28, 29
                        dataIdObj.objDataID = 241
                        dataIdObj.objDataUnit1 = -1
                        dataIdObj.objDataUnit2 = 0
                        dataIdObj.objArrayIdx = 0
                        dataIdObj.objDataValue = 0
                    Case Else
                        dataIdObj.objDataID = 241
                        dataIdObj.objDataUnit1 = -1
                        dataIdObj.objDataUnit2 = 0
                        dataIdObj.objArrayIdx = 0
                        dataIdObj.objDataValue = 1
                End Select

                Call Globals.GPLCOMM.DataIdPut(dataIdObj)

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Disabling Power", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isActive = False
            Call initControl()
        End Try
    End Sub


    ''' <summary>
    ''' Sends "-clear" with -1 and ignores the returned object; txtError is not cleared here and
    ''' changes only on a later UpdateError call.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click


        Try
            If isActive And Globals.GPLCOMM.IsActive Then
                Dim errObj As New TcpGplEdit.Communications.ErrorObj
                errObj = Globals.GPLCOMM.GetErrorMessages("-clear", -1)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Enabling Power", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isActive = False
            Call initControl()
        End Try

    End Sub

#End Region

End Class
