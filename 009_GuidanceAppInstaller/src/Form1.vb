' Runs a wizard that installs a web application on a controller. A pipe-delimited .gwa instruction
' file describes the application, and the files go to the controller's flash over FTP; the
' controller's startup settings are then set over a TCP link. GPLBuildProcess parses a script into
' a GuidanceInstall kept in gProcess. GPLInstallApplication connects FTP and downloads any
' GWinstall.gwa already on the controller. It runs GPLUnInstallProcess on that old script's Remove
' commands, then GPLInstallProcess on the new script's Copy and Folder commands. The flags
' isConnected, isInstallCancel and isInstallOk link the button handlers, the transfer loops and
' UpdateConditionals, which decides when each page may be left.
Imports System.IO

Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Form Intializations "

    ''' <summary>
    ''' initForm must run after InitializeComponent because it writes to lblVersion, which the
    ''' designer code creates.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        initForm()


    End Sub

    ''' <summary>
    ''' Numbers the wizard pages in the order the user meets them, starting from 0 for the welcome
    ''' page.
    ''' </summary>
    Public Enum WizSteps
        Welcome = 0
        EnterINFfileName = 1
        EnterIPaddress = 2
        InstallApplication = 3

    End Enum


    Private Sub initForm()
        'Version Information
        lblVersion.Text = "GWI Version 1.4.1.0, April 13, 2007"

    End Sub

#End Region

#Region " Wizard Steps "

    ''' <summary>
    ''' Parses the chosen script right away, so gProcess and the description label always reflect
    ''' the last file picked through this dialog.
    ''' </summary>
    Private Sub btnBrowseInf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseInf.Click
        'Browse for installation information file
        With OpenFileDialog1
            .CheckFileExists = True
            .ShowReadOnly = False
            .Filter = "DataLogger Files (*.gwa)|*.gwa|All Files|*.*"
            .FilterIndex = 1
            .Title = "Open Guidance Application Information File."
            ' The current path text is used as the dialog's starting location, so a re-browse
            ' opens near the last file.
            If txtFileInfo.Text.Length > 0 Then .InitialDirectory = txtFileInfo.Text
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtFileInfo.Text = .FileName
                'Process the INF file
                gProcess = GPLBuildProcess(txtFileInfo.Text)
                'Report Status to the Information Label
                lblInformation.Text = gProcess.Description

            End If
        End With

        ' If the same path is picked again, the text does not change and TextChanged does not
        ' fire, so Next is enabled here too.
        If txtFileInfo.Text.Length > 0 Then WizSelectFile.NextButtonEnabled = ActiproSoftware.Wizard.WizardButtonEnabledDefault.[True]

    End Sub

    ''' <summary>
    ''' Next on the file page follows the text box alone; an empty box disables it, and any
    ''' non-empty text enables it whether or not the file parsed.
    ''' </summary>
    Private Sub txtFileInfo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileInfo.TextChanged
        If txtFileInfo.Text.Length > 0 Then
            WizSelectFile.NextButtonEnabled = ActiproSoftware.Wizard.WizardButtonEnabledDefault.[True]
        Else
            WizSelectFile.NextButtonEnabled = ActiproSoftware.Wizard.WizardButtonEnabledDefault.[False]
        End If
    End Sub

    ''' <summary>
    ''' Each page change re-evaluates that page's buttons; entering the startup page also opens the
    ''' controller link and loads its current settings.
    ''' </summary>
    Private Sub Wizard1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Wizard1.SelectionChanged
        'Current page has changed
        UpdateConditionals()

    End Sub

    Private Sub txtIP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIP.TextChanged
        'IP address value has changed
        UpdateConditionals()
    End Sub

    ''' <summary>
    ''' Only the branch for the page now selected runs, so each page's Next state is recomputed only
    ''' while that page is shown.
    ''' </summary>
    Private Sub UpdateConditionals()
        'Turn on/off the finish button at the correct time

        If Wizard1.SelectedPage Is WizSelectFile Then
            'Activate next button
            If txtFileInfo.Text.Length > 0 Then
                WizSelectFile.NextButtonEnabled = ActiproSoftware.Wizard.WizardButtonEnabledDefault.[True]
            Else
                WizSelectFile.NextButtonEnabled = ActiproSoftware.Wizard.WizardButtonEnabledDefault.[False]
            End If
        ElseIf Wizard1.SelectedPage Is WizSetIP Then

            If txtIP.Text.Length > 0 Then
                WizSetIP.NextButtonEnabled = ActiproSoftware.Wizard.WizardButtonEnabledDefault.[True]
            Else
                WizSetIP.NextButtonEnabled = ActiproSoftware.Wizard.WizardButtonEnabledDefault.[False]
            End If


        ElseIf Wizard1.SelectedPage Is WizInstall Then

            ' isInstallOk is set True only at the end of GPLInstallApplication when nothing
            ' cancelled, so the install page cannot be left until one install run has finished
            ' cleanly.
            If isInstallOk Then
                WizInstall.NextButtonEnabled = ActiproSoftware.Wizard.WizardButtonEnabledDefault.[True]
            Else
                WizInstall.NextButtonEnabled = ActiproSoftware.Wizard.WizardButtonEnabledDefault.[False]
            End If

        ElseIf Wizard1.SelectedPage Is WizStartup Then
            btnSetStartup.Enabled = True
            ' The TCP link object is created on first visit and reused afterwards; the close
            ' handler sets it to Nothing.
            If GPLComm Is Nothing Then GPLComm = New TcpGplEdit.Communications

            If Not GPLComm.IsActive Then
                Try
                    ' KeepAlive is set only when Connect returns True; a False return leaves
                    ' IsActive false, so the reads below are skipped and the radio buttons keep
                    ' their previous state.
                    If GPLComm.Connect(txtIP.Text, "1402") Then GPLComm.KeepAlive = True
                Catch ex As Exception
                    MessageBox.Show(ex.Message & vbCrLf & "Make sure GDE is not connected to this controller and try again.", _
                                    "Connection Failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' A failed connection sends the user back to the install page instead of
                    ' leaving them on a page that needs the link.
                    Wizard1.SelectedPage = WizInstall
                End Try

            End If

            If GPLComm.IsActive Then
                ' One DataIDObj is reused: the ID is set first, then DataIdGet fills objDataValue
                ' for that ID.
                Dim objDataID As New TcpGplEdit.Communications.DataIDObj
                objDataID.objDataID = 205
                GPLComm.DataIdGet(objDataID)
                ' Only the exact string "0" selects manual start; any other reply, including an
                ' empty one, selects automatic start.
                If objDataID.objDataValue = "0" Then
                    rbAutoStart.Checked = False
                    rbManualStart.Checked = True
                Else
                    rbAutoStart.Checked = True
                    rbManualStart.Checked = False
                End If

                objDataID.objDataID = 460
                GPLComm.DataIdGet(objDataID)
                ' The same rule as above: "0" selects the standard page, and anything else selects
                ' the web application.
                If objDataID.objDataValue = "0" Then
                    rbShowWebApplication.Checked = False
                    rbShowStandardPage.Checked = True
                Else
                    rbShowWebApplication.Checked = True
                    rbShowStandardPage.Checked = False
                End If

            End If
        End If

    End Sub

#End Region

#Region " Controller File Exchange "

    Private Sub btnInstall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInstall.Click
        ' The button's caption doubles as its mode: while an install runs it reads "Cancel
        ' Install", and a click then only sets the cancel flag.
        If btnInstall.Text <> "Cancel Install" Then
            Dim strMsg As String
            strMsg = "The operation will install the selected Guidance Web application " & vbCrLf
            strMsg &= "on the controller. " & vbCrLf
            strMsg &= "If you have not backed up the controller, please abort this  " & vbCrLf
            strMsg &= "operation and back up the contents of the flash using the " & vbCrLf
            strMsg &= "standard web interface." & vbCrLf & vbCrLf
            strMsg &= "Okay to continue with the installation?"

            Select Case MessageBox.Show(Me, strMsg, "Continue?", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)
                Case DialogResult.OK
                    ' GPLInstallApplication runs on the UI thread, but LogOperation calls
                    ' Application.DoEvents, so a second click reaches this handler and takes the
                    ' Else branch; the transfer loops poll isInstallCancel between files.
                    btnInstall.Text = "Cancel Install"
                    'Cycle through the commands in the INF file
                    GPLInstallApplication()
                    ' The caption is restored after the install returns, whether it finished,
                    ' failed or was cancelled.
                    btnInstall.Text = "Install Application"
                Case Else
                    'no
                    Exit Sub
            End Select
        Else
            'Cancel Install
            isInstallCancel = True
            btnInstall.Text = "Install Application"

        End If
    End Sub


    ''' <summary>
    ''' Returns 0 and sets isConnected on success; any exception while connecting returns -1 and
    ''' clears isConnected, and the caller then aborts.
    ''' </summary>
    Private Function FTPInitialize(ByVal ipAddr As String) As Integer

        Try
            Try
                ' Any earlier session is dropped first; the error raised when no session is open
                ' is swallowed on purpose.
                ftp.QuitImmediately()
            Catch ex As Exception

            End Try
            ftp.RemoteHost = txtIP.Text
            ftp.Connect()
            ' Passive, binary mode is set after Connect and applies to every later transfer in
            ' this session.
            ftp.ConnectMode = EnterpriseDT.Net.Ftp.FTPConnectMode.PASV
            ftp.TransferType = EnterpriseDT.Net.Ftp.FTPTransferType.BINARY
            isConnected = True

        Catch ex As Exception
            isConnected = False
            Return -1
        End Try

        Return 0

    End Function


    ''' <summary>
    ''' Turns a script into an ordered command list. Each line is split on '|', and the first field,
    ''' trimmed and lower-cased, is the keyword. copy, folder and remove append a ProcessItem in
    ''' file order; description and project set properties; blank lines and unknown keywords are
    ''' ignored. Example: "Copy | images" becomes a Copy item with pData "images".
    ''' </summary>
    Private Function GPLBuildProcess(ByVal FileName As String) As GuidanceInstall
        'Step 1 - read in the INF file and build the process order
        Dim strCatch As String
        Dim tmpObj As New GuidanceInstall
        ' The file is opened before the Try, so a missing or unreadable file raises to the caller
        ' instead of returning an invalid object.
        Dim oFile As StreamReader = File.OpenText(FileName)
        strCatch = oFile.ReadToEnd()
        oFile.Close()

        Try
            'Get the name of the INF file itself!
            tmpObj.PcFolder = GetPathFromName(FileName)
            tmpObj.InstallFile = GetNameFromPath(FileName)

            ' Splitting on line feed alone leaves a carriage return at the end of CRLF lines; the
            ' Trim calls below remove it.
            Dim strLine() As String = strCatch.Split(Chr(10))
            Dim strItem() As String
            Dim strCommand As String
            Dim npp As Integer

            Dim cp As ProcessItem
            Dim cf As ProcessItem
            Dim cr As ProcessItem

            For npp = 0 To strLine.Length - 1
                ' A recognised keyword with no '|' makes strItem(1) throw; the Catch below then
                ' marks the whole script invalid instead of skipping that line.
                strItem = strLine(npp).Split(Chr(124)) 'character '|'
                strCommand = strItem(0).Trim.ToLower
                Select Case strCommand
                    Case "copy" ' -------------------------------------------------------
                        cp = New ProcessItem
                        cp.pCmd = ProcessType.Copy
                        cp.pData = strItem(1).Trim
                        tmpObj.Commands.Add(cp)
                    Case "folder" '-----------------------------------------------------
                        cf = New ProcessItem
                        cf.pCmd = ProcessType.Folder
                        cf.pData = strItem(1).Trim
                        tmpObj.Commands.Add(cf)
                    Case "remove"
                        cr = New ProcessItem
                        cr.pCmd = ProcessType.Remove
                        cr.pData = strItem(1).Trim
                        tmpObj.Commands.Add(cr)
                    Case "description"
                        tmpObj.Description = strItem(1).Trim
                    Case "project"
                        tmpObj.StartupProject = strItem(1).Trim
                End Select
            Next

            tmpObj.isValid = True
            ProgressTotal.Minimum = 0
            ' The bar runs from 0 to N-1 for N commands, matching the tota counter that starts at
            ' 0 in both transfer loops; parsing the old script before an uninstall resets this
            ' range to that script's size.
            ProgressTotal.Maximum = tmpObj.Commands.Count - 1

        Catch ex As Exception
            'Can't open file, or bad data!
            tmpObj.isValid = False

        End Try

        Return tmpObj

    End Function


    ''' <summary>
    ''' Uploads the script itself, then runs its Copy and Folder commands in file order; Remove
    ''' commands are skipped here. It returns -1 on an invalid script or no connection; otherwise it
    ''' ends without Return, so the Integer default 0 reaches the caller as success.
    ''' </summary>
    Private Function GPLInstallProcess(ByVal WebProcess As GuidanceInstall) As Integer

        Dim iNp As Integer = 0
        Dim iDirCount As Integer = 0
        Dim strAction As String
        Dim rfAction As ProcessItem
        Dim strItem As String
        Dim tota As Integer = 0

        'Build a progress bar to monitor the
        'current install process


        ProgressCurrent.Minimum = 0

        '================================================================================================
        '   Enumerate the process, any invalid commands can cause problems for proper execution of the
        '   instruction set.
        '================================================================================================

        'Check for valid instruction set
        If WebProcess.isValid = False Then
            strAction = "Installation script not valid."
            MessageBox.Show(Me, strAction, "Invalid Operation", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (-1)
        End If

        'Check to see that there is one available 'ftp' connections
        If isConnected = False Then
            strAction = "Not connected to Guidnace Controller"
            MessageBox.Show(Me, strAction, "No Connection", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (-1)
        End If


        'Install the instruction file on the controller, recall that this will be the only
        '  gwa file on the controller after the process
        strItem = "Installing: " & WebProcess.Description
        LogOperation(strItem, False, False)
        ' The script is stored under one fixed name, so the next install run can download it and
        ' use its Remove commands to uninstall this application.
        FtpPutDirect(WebProcess.PcFolder & WebProcess.InstallFile, "\flash\GWinstall.gwa")
        LogOperation(" - Success", True, False)

        'At this point we are in file update process
        '-----------------------------------------------------------------------
        For Each rfAction In WebProcess.Commands

            '(1) Check for processes that are to be canceled
            If isInstallCancel Then
                Exit For
            End If

            '(2) Update the progress bar
            ProgressTotal.Value = tota
            tota += 1

            '(3) Look at the command and process
            Select Case rfAction.pCmd

                'File Transfer
                Case ProcessType.Copy '================================================================


                    Dim iDir() As String
                    ' Lists the files in the local folder named by the command, relative to the
                    ' script's folder; an empty folder gives no files, and the command is skipped.
                    iDir = GetFileDirectory(Resource.PClocal, WebProcess.PcFolder & rfAction.pData)

                    If iDir.Length > 0 Then
                        'enumerate the number of files to transfer
                        Dim fName As String
                        Dim ip As Integer
                        iDirCount = 0
                        ProgressCurrent.Maximum = iDir.Length - 1
                        'Report the current install process in the status bar
                        For ip = 0 To iDir.Length - 1
                            'At the file level check for activity termination
                            If isInstallCancel Then
                                Exit For
                            End If
                            ' Example: pData "web" and file "a.htm" log "web\a.htm" and send it
                            ' from PcFolder & "web\" to "\flash\web\".
                            fName = rfAction.pData & "\" & iDir(ip)
                            strItem = "Installing: " & fName
                            LogOperation(strItem, False, False)
                            FtpPutDirect(WebProcess.PcFolder & rfAction.pData & "\", "\flash\" & rfAction.pData & "\", iDir(ip))

                            LogOperation(" - Success", True, False)

                            ProgressCurrent.Value = iDirCount
                            iDirCount += 1
                        Next
                        ' Cancelling inside the file loop ends only that loop; this second check
                        ' also leaves the command loop.
                        If isInstallCancel Then
                            Exit For
                        End If
                    End If


                Case ProcessType.Folder '===============================================================
                    'Make the subfolder (fails if it exists)
                    strItem = "Creating: " & rfAction.pData
                    LogOperation(strItem, False, False)
                    Try
                        ' The folder is created relative to flash; a failure is only logged, and
                        ' the commands after it still run.
                        iNp = CInt(FtpAddFolder("flash\" & rfAction.pData))
                        LogOperation(" - Success ", True, False)
                    Catch ex As Exception
                        LogOperation(" - Failed (dir may exist)", True, False)
                    End Try

            End Select

        Next

        dlgStt.Hide()

    End Function

    ''' <summary>
    ''' Runs only the Remove commands of a previously installed script. For each one it lists the
    ''' remote folder under flash, deletes its files one by one, then removes the folder. An
    ''' exception in one Remove is logged as a failure, and the next command still runs.
    ''' </summary>
    Private Function GPLUnInstallProcess(ByVal WebProcess As GuidanceInstall) As Integer

        Dim iNp As Integer = 0
        Dim iDirCount As Integer = 0
        Dim strAction As String
        Dim rfAction As ProcessItem
        Dim strItem As String
        Dim tota As Integer = 0

        ProgressCurrent.Minimum = 0

        '================================================================================================
        '   Enumerate the process, any invalid commands can cause problems for proper execution of the
        '   instruction set.
        '================================================================================================

        'Check for valid instruction set
        If WebProcess.isValid = False Then
            strAction = "Installation script not valid."
            MessageBox.Show(Me, strAction, "Invalid Operation", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (-1)
        End If

        'Check to see that there is one available 'ftp' connections
        If isConnected = False Then
            strAction = "Not connected to Guidnace Controller"
            MessageBox.Show(Me, strAction, "No Connection", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return (-1)
        End If

        For Each rfAction In WebProcess.Commands

            '(1) Check for processes that are to be canceled
            If isInstallCancel Then
                Exit For
            End If

            '(2) Update the progress bar
            ProgressTotal.Value = tota
            tota += 1

            'File Transfer
            Select Case rfAction.pCmd
                Case ProcessType.Remove '===============================================================

                    strItem = "Removing: " & rfAction.pData
                    LogOperation(strItem, False, False)

                    Try
                        Dim iDir() As String
                        iDir = GetFileDirectory(Resource.RemoteFlash, "flash/" & rfAction.pData)

                        Dim rf As Integer
                        ProgressCurrent.Value = 0
                        ' Math.Max keeps the maximum at 0 for an empty remote folder, since
                        ' Length-1 would be -1.
                        ProgressCurrent.Maximum = Math.Max(iDir.Length - 1, 0)
                        iDirCount = 0
                        For rf = 0 To iDir.Length - 1
                            If isInstallCancel Then
                                Exit For
                            End If
                            FtpRemoveFile("flash\" & rfAction.pData & "\" & iDir(rf), False)
                            ProgressCurrent.Value = rf
                        Next
                        ' This repeats the cancel check so a cancel during file deletion also
                        ' stops the remaining Remove commands and leaves the folder in place.
                        If isInstallCancel Then
                            Exit For
                        End If

                        ' The folder is removed only after its listed files have been deleted in
                        ' the loop above.
                        FtpRemoveFolder("flash\" & rfAction.pData, False)
                        LogOperation(" - Success", True, False)
                    Catch ex As Exception
                        LogOperation(" - Failed (may not be present)", True, False)
                    End Try

            End Select

        Next

        dlgStt.Hide()

    End Function

#End Region

#Region "Window Status Byproducts and Mini Utilities"

    ''' <summary>
    ''' Every log line passes through here; the label shows only the latest fragment, while the text
    ''' box keeps the full history. The function never sets a return value, so it always returns 0.
    ''' </summary>
    Public Function LogOperation(ByVal information As String, ByVal NewLine As Boolean, ByVal Clear As Boolean) As Integer
        '----------------------------------------------------
        'Purpose:   Logs the information to textbox 'txtFileData' and to
        '           the label 'lblOperation'
        'Inputs:    information:    The information to be logged
        '           NewLine:        If true end the line after the information
        '           Clear:          If true clear whole output, false, append
        'Returns:   Zero:           Success
        '----------------------------------------------------------
        'This will be utilized to log activities from throughout the program
        If Clear = True Then txtFileData.Clear()
        txtFileData.AppendText(information)
        If NewLine Then txtFileData.AppendText(vbCrLf)
        lblOperation.Text = information
        ' Pumping messages here repaints the log during long transfers and lets the Cancel Install
        ' click be processed mid-run.
        Application.DoEvents()

    End Function

#End Region

#Region " Install Application "

    ''' <summary>
    ''' Runs the full install in this order: connect, fetch and optionally uninstall the application
    ''' already on the controller, then install the selected one and set isInstallOk from the
    ''' outcome.
    ''' </summary>
    Private Sub GPLInstallApplication()
        Dim strMsg As String
        Dim iRtn As Integer

        ' Both flags are reset first, so an earlier cancel or success does not carry into this
        ' run.
        isInstallOk = False
        isInstallCancel = False

        Try

            'Try to install the main gwa file first
            'Check to see if the file exists on the controller
            'If so, ask to remove it first!
            LogOperation("Connecting to " & txtIP.Text, False, True)

            iRtn = FTPInitialize(txtIP.Text)
            If iRtn <> 0 Then
                LogOperation(" Failed, operation Aborted", True, False)
                Exit Sub
            End If
            LogOperation(" , Success", True, False)

            ' A return of 0 means a script was already on the controller and has been downloaded
            ' to Gtmp.gwa; any other value skips the uninstall step.
            iRtn = FtpGetDirect(AppPath & "Gtmp.gwa", "flash/GWinstall.gwa")

            If iRtn = 0 Then
                'File does exist, get it and check it for validity

                Dim tmpProcess As GuidanceInstall
                tmpProcess = GPLBuildProcess(AppPath & "Gtmp.gwa")
                If tmpProcess.isValid Then
                    'If its valid can try to remove it!
                    LogOperation("Installed Application: " & tmpProcess.Description, True, True)

                    strMsg = tmpProcess.Description & vbCrLf
                    strMsg &= "Web application already installed. " & vbCrLf
                    strMsg &= "Okay to uninstall this application?"

                    Select Case MessageBox.Show(strMsg, "Uninstall Current?", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                        Case DialogResult.OK
                            'yes, Complete install
                            LogOperation("Uninstalling Application: " & tmpProcess.Description, True, True)
                            ' The uninstall result is not checked; iRtn is overwritten by the
                            ' install step below.
                            iRtn = GPLUnInstallProcess(tmpProcess)

                        Case Else
                            'no
                            MessageBox.Show("Installation Aborted")
                            ' Declining the uninstall marks the run as cancelled; the GoTo skips
                            ' both the temp-file delete and the install, and leads to the failure
                            ' report.
                            isInstallCancel = True
                            GoTo dumpFile
                    End Select

                End If

            End If

            'Check to make sure that no previous abort 
            Try
                ' The downloaded temp copy is removed before installing; an error, such as no file
                ' having been downloaded, is ignored.
                File.Delete(AppPath & "Gtmp.gwa")
            Catch ex As Exception

            End Try

            'Now initiate the process to install the web program
            'This information should be in the [txtFile.Text]
            gProcess = GPLBuildProcess(txtFileInfo.Text)
            ' The script is parsed again from the text box, so a path typed or changed after
            ' browsing is the one installed.
            iRtn = GPLInstallProcess(gProcess)
            ' Any non-zero result is folded into the cancel flag so that the single check below
            ' reports failure.
            If iRtn <> 0 Then isInstallCancel = True

dumpFile:

            If isInstallCancel = False Then
                'Install went OK!
                isInstallOk = True
                LogOperation("", True, False)
                LogOperation("Installation Completed", True, False)
            Else
                'Install was canceled!
                isInstallOk = False
                LogOperation("", True, False)
                LogOperation("Installation Failed", True, False)
                MessageBox.Show("The installation has failed or aborted.  Please try installating the application again before going to the next step.", "Installation Failed!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            LogOperation("", False, False)
            ProgressCurrent.Value = 0
            ' Called after the flags are final so the install page's Next button turns on only
            ' after a successful run.
            UpdateConditionals()

        Catch ex As EnterpriseDT.Net.Ftp.FTPException

            dlgStt.Hide()
            MessageBox.Show(ex.Message & ":" & ex.ReplyCode.ToString, "Remote Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Clearing isConnected after an FTP error stops the close handler from calling
            ' QuitImmediately on a broken session.
            isConnected = False

        Catch ex As Exception

            dlgStt.Hide()
            MessageBox.Show(ex.Message, "Connection Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isConnected = False

        End Try


    End Sub

#End Region

    '==============================================================================
    Private Sub Wizard1_CancelButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Wizard1.CancelButtonClick, Wizard1.FinishButtonClick
        'Free Up resources from the GPL Editor

        dlgStt.SetStatus = "Shutting Down ..."
        ' This handler serves both Cancel and Finish; the status dialog stays up while the links
        ' close.
        dlgStt.Show()
        Application.DoEvents()

        ' Errors while closing are swallowed so the form always closes.
        Try
            If Not GPLComm Is Nothing Then
                If GPLComm.IsActive Then
                    GPLComm.DisConnect()
                    GPLComm = Nothing

                End If
            End If

            If isConnected Then
                isConnected = False
                ' The flag is cleared before quitting, so a failure in QuitImmediately still
                ' leaves the state marked as disconnected.
                ftp.QuitImmediately()
            End If

        Catch ex As Exception

        End Try

        dlgStt.Hide()
        Me.Close()

    End Sub

    Private Sub btnSetStartup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSetStartup.Click
        'Check COMM Status
        If GPLComm.IsActive = False Then
            ' Settings are written only over an open TCP link, which entering the startup page
            ' establishes.
            MessageBox.Show(Me, "Controller connection required.", "Not Connected", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        'Otherwise make the change
        btnSetStartup.Enabled = False
        Dim objDataID As New TcpGplEdit.Communications.DataIDObj

        'Adjust me up!
        objDataID.objDataID = 200
        ' IDs 200, 202 and 203 are always set to 1, whichever options are chosen.
        objDataID.objDataValue = CStr(1)
        GPLComm.DataIdPut(objDataID)
        objDataID.objDataID = 202
        objDataID.objDataValue = CStr(1)
        GPLComm.DataIdPut(objDataID)
        objDataID.objDataID = 203
        objDataID.objDataValue = CStr(1)
        GPLComm.DataIdPut(objDataID)

        objDataID.objDataID = 206
        ' The value is sent wrapped in double quotes; with StartupProject "MyApp" it becomes
        ' "/flash/projects/MyApp" inside quote characters. It comes from gProcess, the last script
        ' parsed for installation.
        objDataID.objDataValue = Chr(34) & "/flash/projects/" & gProcess.StartupProject & Chr(34)
        GPLComm.DataIdPut(objDataID)

        objDataID.objDataID = 205
        ' This mirrors the read in UpdateConditionals: a checked option writes "1" and an
        ' unchecked one writes "0", so the next visit reads back the same choice.
        If rbAutoStart.Checked Then
            objDataID.objDataValue = CStr(1)
        Else
            objDataID.objDataValue = CStr(0)
        End If
        GPLComm.DataIdPut(objDataID)

        objDataID.objDataID = 460
        If rbShowWebApplication.Checked Then
            objDataID.objDataValue = CStr(1)
        Else
            objDataID.objDataValue = CStr(0)
        End If
        GPLComm.DataIdPut(objDataID)

        ' The writes above are already sent whatever the answer; only the ID 901 write depends on
        ' Yes.
        Select Case MessageBox.Show(Me, "Okay to update controller flash?", "Write Flash", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Case DialogResult.Yes

                LogOperation("Updating Flash", True, False)
                dlgStt.SetStatus = "Please Stand By ..."
                dlgStt.Show()
                Application.DoEvents()
                'Write to flash
                'Write the current configurations to controller FLA
                objDataID.objDataID = 901
                objDataID.objDataValue = CStr(1)
                GPLComm.DataIdPut(objDataID)
                ' A fixed two-second pause keeps the status dialog visible; no reply from the
                ' controller is read.
                Threading.Thread.Sleep(2000)
                dlgStt.Hide()

                Dim strMsg As String
                strMsg = "Installation Complete." & vbCrLf
                strMsg &= "It is required to re-boot the controller before the application " & vbCrLf
                strMsg &= "can be used."
                MessageBox.Show(Me, strMsg, "Installation Complete", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select

        ' The link is closed but the object is kept, so a later visit to the startup page
        ' reconnects through the IsActive check.
        GPLComm.DisConnect()
        WizStartup.FinishButtonEnabled = ActiproSoftware.Wizard.WizardButtonEnabledDefault.[True]

    End Sub

    '================================================================================
    'This routine will be utilized for batch operations
    Private Sub Form1_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Activated fires each time the window gains focus; the ReadCommand flag makes the
        ' command-line file load happen only on the first activation.
        If ReadCommand Then
            If Environment.GetCommandLineArgs().Length > 1 Then
                Dim cmds() As String
                cmds = Environment.GetCommandLineArgs()
                Dim strFile As String
                ' Element 0 is the program path, so element 1 is the first user argument; any
                ' further arguments are ignored.
                strFile = Environment.GetCommandLineArgs()(1)
                ' Setting the text raises TextChanged, which enables Next on the file page for a
                ' non-empty path.
                txtFileInfo.Text = strFile
                Try
                    ' The Try catches the exception GPLBuildProcess raises when the file cannot be
                    ' opened, and shows its message in place of a description.
                    gProcess = GPLBuildProcess(txtFileInfo.Text)
                    lblInformation.Text = gProcess.Description
                Catch ex As Exception
                    lblInformation.Text = ex.Message
                End Try
            Else
                txtFileInfo.Text = ""
            End If

            'Flag the shared process as already evaluated.
            ReadCommand = False
        End If
    End Sub

End Class
