Imports Microsoft.Win32


''' <summary>
''' Form-derived class whose methods keep two separate activation states, one for GDS and one for
''' PreciseVision. Each has its own 30-day trial clock and stored key, and both are kept as string
''' values under HKEY_CLASSES_ROOT.
''' </summary>
Public Class Key
    Inherits System.Windows.Forms.Form

#Region " GDS Methods "

    ''' <summary>
    ''' Returns whatever OptInfo.Key() yields, or an empty string if that call throws;
    ''' PV_GetSystemID behaves the same way.
    ''' </summary>
    Public Function GDS_GetSystemID() As String
        Try
            GDS_GetSystemID = OptInfo.Key()
        Catch ex As Exception
            GDS_GetSystemID = ""
        End Try
    End Function

    ''' <summary>
    ''' Validates Key through OptInfo.GetOptBit, where a return of 0 counts as success. On success
    ''' OptionNum is incremented, which is how GDS_RemainingTime recognises a valid key: it passes 0
    ''' and expects 1 back. Only a successful key is written to MelviNex\Options, so a rejected key
    ''' never replaces a stored one. Any exception, including a registry failure, reports Okay =
    ''' False.
    ''' </summary>
    Sub GDS_AuthenticateKey(ByVal Key As String, ByRef Okay As Boolean, ByRef OptionNum As Integer)

        Dim bitFlag As Integer
        Dim ret As Integer
        Dim tmpStr As String

        Try
            ret = OptInfo.GetOptBit(Key, OptionNum, bitFlag)
            If ret = 0 Then
                Okay = True
                OptionNum = OptionNum + 1
            Else
                Okay = False
            End If

            ' Save Authorization Key in registry
            GetStringInfo("MelviNex", "Options", tmpStr)
            If Okay = True Then
                If tmpStr Is Nothing Then
                    ' Save Key to registry
                    PutStringInfo("MelviNex", "Options", Key)
                Else
                    ' The empty Case Key branch skips the write when the stored value already
                    ' matches; any other stored value is overwritten.
                    Select Case tmpStr
                        Case Key

                        Case Else
                            PutStringInfo("MelviNex", "Options", Key)
                    End Select
                End If
            End If

        Catch ex As Exception
            Okay = False
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the user is sent to the activation help topic, either by choosing Yes or
    ''' because the trial has ended. DaysLeft comes back as -1 for a valid stored key, 0 for an
    ''' ended trial or a rejected key, and otherwise the trial days remaining. Nag suppresses the
    ''' reminder and expiry dialogs but not the first-run dialog.
    ''' </summary>
    Function GDS_RemainingTime(ByRef DaysLeft As Integer, ByVal Nag As Boolean) As Boolean

        Dim RedirectReq As Boolean = False
        Dim AuthorKey As String
        Dim tmpStr As String
        Dim hadKey As Boolean = False
        Dim createDate As Date

        Try

            GetStringInfo("MelviNex", "Options", AuthorKey)
            ' A stored key that is not Nothing, even an empty one, jumps to CheckKey; CheckKey
            ' sends an empty key back here, so an emptied key falls back to the trial clock.
            If AuthorKey IsNot Nothing Then GoTo CheckKey

FirstTime:
            ' The trial start is kept in System.Options\bios; when that value is absent this is
            ' the first run, and the current time starts the trial.
            GetStringInfo("System.Options", "bios", tmpStr)
            If tmpStr Is Nothing Then
                'Create new "bios" key for first time access
                Dim mNow As String = CStr(Now)
                Dim mStr As String = ""
                Dim tmpCtr As Integer
                For tmpCtr = 0 To mNow.Length - 1 Step 1
                    ' Each character is shifted up two code points, so a digit "1" (code 49) is
                    ' stored as "3" (code 51); the decode branch below shifts each one back by
                    ' two.
                    mStr &= Chr(Asc(mNow.Substring(tmpCtr, 1)) + 2)
                Next
                PutStringInfo("System.Options", "bios", mStr)
                createDate = Now
                hadKey = True
            Else
                'Decode bios string to a date for validity
                Dim mNow As String = CStr(tmpStr)
                Dim mStr As String = ""
                Dim tmpCtr As Integer
                For tmpCtr = 0 To mNow.Length - 1 Step 1
                    mStr &= Chr(Asc(mNow.Substring(tmpCtr, 1)) - 2)
                Next
                ' CDate parses the text that CStr(Now) wrote, so both depend on the current
                ' culture's date format. A string that fails to parse throws into the Catch, which
                ' reports an ended trial and requests redirection.
                createDate = CDate(mStr)
            End If

            'Key should expire after 30 days
            DaysLeft = 30 - Now.Subtract(createDate).TotalDays
            If DaysLeft < 0 Then DaysLeft = 0
            ' Jumps past CheckKey so the trial value of DaysLeft is not overwritten.
            GoTo ShowNag

CheckKey:
            Dim isOK As Boolean = False
            ' GDS keys are checked with option number 0, while PV uses 1, so the same key text is
            ' tested against a different option for each product.
            Dim optNum As Integer = 0
            Dim strflag As String

            strflag = AuthorKey

            If strflag.Length() = 0 Then GoTo FirstTime

            'need to validate the authorization key first
            GDS_AuthenticateKey(strflag, isOK, optNum)

            ' And evaluates both sides here, and both must hold. The value -1 marks activation and
            ' suppresses every dialog below, because it is neither positive nor zero.
            If isOK = True And optNum = 1 Then
                DaysLeft = -1
            Else
                DaysLeft = 0
            End If

ShowNag:
            ' hadKey is set only when the trial record was just created, so this first-run message
            ' appears once per trial whatever Nag is.
            If hadKey Then
                'this is the first nag message
                Dim msg As String = "This product requires that you activate it within 30 days of installation." & ControlChars.NewLine & ControlChars.NewLine
                msg &= "Would you like to activate the product now?" & ControlChars.NewLine
                If MessageBox.Show(msg, "Please Activate GDS", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    RedirectReq = True
                    ' The help file is looked up in GPLAppPath, which main sets from the working
                    ' directory when the module initialises.
                    Help.ShowHelp(Me, GPLAppPath & GPLhelpFile, HelpNavigator.Topic, docActivatingGDS)
                End If
            Else
                ' The reminder appears only while trial days remain and Nag is True; answering No
                ' leaves RedirectReq False.
                If DaysLeft > 0 And Nag Then
                    Dim msg As String = "You have not yet activated the Guidance Development Suite." & ControlChars.NewLine & ControlChars.NewLine
                    msg &= "There is only " & DaysLeft.ToString() & " days until this product will become disabled." & ControlChars.NewLine & ControlChars.NewLine
                    msg &= "Would you like to activate the product now?" & ControlChars.NewLine
                    If MessageBox.Show(msg, "Please Activate GDS", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                        RedirectReq = True
                        Help.ShowHelp(Me, GPLAppPath & GPLhelpFile, HelpNavigator.Topic, docActivatingGDS)
                    End If
                End If

                ' Reached both for an ended trial and for a stored key that failed validation. The
                ' OK-only dialog always sets RedirectReq, so callers must treat True as a required
                ' activation.
                If DaysLeft = 0 And Nag Then
                    Dim msg As String = "This product has not been activated within 30 days of installation." & ControlChars.NewLine & ControlChars.NewLine
                    msg &= "You must activate the product to continue using it." & ControlChars.NewLine
                    msg &= "Re-directing to activation menu." & ControlChars.NewLine
                    MessageBox.Show(msg, "Please Activate GDS", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    RedirectReq = True
                    Help.ShowHelp(Me, GPLAppPath & GPLhelpFile, HelpNavigator.Topic, docActivatingGDS)
                End If
            End If

            GDS_RemainingTime = RedirectReq

        Catch ex As Exception
            ' Any failure, such as refused registry access or an unparseable trial record, is
            ' reported as an ended trial with no dialog shown.
            DaysLeft = 0
            RedirectReq = True
            Return RedirectReq
        End Try

    End Function

    ''' <summary>
    ''' Returns the stored GDS key. When the Options value is missing, nothing is assigned and the
    ''' function returns Nothing; an empty string comes back only after an exception.
    ''' </summary>
    Function GDS_GetUserKey() As String
        Dim tmpStr As String
        Try
            GetStringInfo("MelviNex", "Options", tmpStr)
            If tmpStr IsNot Nothing Then
                GDS_GetUserKey = tmpStr
                Exit Function
            End If
        Catch ex As Exception
            GDS_GetUserKey = ""
        End Try
    End Function

#End Region

#Region "PV Methods"

    Public Function PV_GetSystemID() As String
        Try
            PV_GetSystemID = OptInfo.Key()
        Catch ex As Exception
            PV_GetSystemID = ""
        End Try
    End Function

    ''' <summary>
    ''' Same flow as GDS_AuthenticateKey, but the key is stored under MelviNex\PVoption, which keeps
    ''' the two products' keys independent.
    ''' </summary>
    Sub PV_AuthenticateKey(ByVal Key As String, ByRef Okay As Boolean, ByRef OptionNum As Integer)
        Dim bitFlag As Integer
        Dim ret As Integer
        Dim tmpStr As String

        Try
            ret = OptInfo.GetOptBit(Key, OptionNum, bitFlag)

            If ret = 0 Then
                Okay = True
                OptionNum = OptionNum + 1
            Else
                Okay = False
            End If

            ' Save Authorization Key in registry
            GetStringInfo("MelviNex", "PVoption", tmpStr)
            If Okay = True Then
                If tmpStr Is Nothing Then
                    ' Save Key to registry
                    PutStringInfo("MelviNex", "PVoption", Key)
                Else
                    Select Case tmpStr
                        Case Key

                        Case Else
                            PutStringInfo("MelviNex", "PVoption", Key)
                    End Select
                End If
            End If

        Catch ex As Exception
            Okay = False
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors GDS_RemainingTime but reads MelviNex\PVoption and System.Options\bios2, so
    ''' PreciseVision has its own key and trial clock.
    ''' </summary>
    Function PV_RemainingTime(ByRef DaysLeft As Integer, ByVal Nag As Boolean) As Boolean
        Dim RedirectReq As Boolean = False
        Dim AuthorKey As String
        Dim tmpStr As String
        Dim hadKey As Boolean = False
        Dim createDate As Date

        Try

            GetStringInfo("MelviNex", "PVoption", AuthorKey)
            If AuthorKey IsNot Nothing Then GoTo CheckKeyPV

FirstTimePV:
            ' bios2 holds the PreciseVision trial start separately from bios, using the same
            ' two-code-point shift encoding.
            GetStringInfo("System.Options", "bios2", tmpStr)
            If tmpStr Is Nothing Then
                'Create new "bios2" key for first time access
                Dim mNow As String = CStr(Now)
                Dim mStr As String = ""
                Dim tmpCtr As Integer
                For tmpCtr = 0 To mNow.Length - 1 Step 1
                    mStr &= Chr(Asc(mNow.Substring(tmpCtr, 1)) + 2)
                Next
                PutStringInfo("System.Options", "bios2", mStr)
                createDate = Now
                hadKey = True
            Else
                'Decode bios2 string to a date for validity
                Dim mNow As String = CStr(tmpStr)
                Dim mStr As String = ""
                Dim tmpCtr As Integer
                For tmpCtr = 0 To mNow.Length - 1 Step 1
                    mStr &= Chr(Asc(mNow.Substring(tmpCtr, 1)) - 2)
                Next
                createDate = CDate(mStr)
            End If

            'Key should expire after 30 days
            DaysLeft = 30 - Now.Subtract(createDate).TotalDays
            If DaysLeft < 0 Then DaysLeft = 0
            GoTo ShowNagPV

CheckKeyPV:
            Dim isOK As Boolean = False
            ' Starts at 1, so a successful PV_AuthenticateKey leaves 2, the value checked below.
            Dim optNum As Integer = 1
            Dim strflag As String

            strflag = AuthorKey

            If strflag.Length() = 0 Then GoTo FirstTimePV

            'need to validate the authorization key first
            PV_AuthenticateKey(strflag, isOK, optNum)

            If isOK = True And optNum = 2 Then
                DaysLeft = -1
            Else
                DaysLeft = 0
            End If

ShowNagPV:
            If hadKey Then
                'this is the first nag message
                Dim msg As String = "This product requires that you activate it within 30 days of installation." & ControlChars.NewLine & ControlChars.NewLine
                msg &= "Would you like to activate the product now?" & ControlChars.NewLine
                If MessageBox.Show(msg, "Please Activate PreciseVision", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                    RedirectReq = True
                    Help.ShowHelp(Me, GPLAppPath & GPLhelpFile, HelpNavigator.Topic, docActivatingPV)
                End If
            Else
                If DaysLeft > 0 And Nag Then
                    Dim msg As String = "You have not yet activated PreciseVision." & ControlChars.NewLine & ControlChars.NewLine
                    msg &= "There is only " & DaysLeft.ToString() & " days until this product will become disabled." & ControlChars.NewLine & ControlChars.NewLine
                    msg &= "Would you like to activate the product now?" & ControlChars.NewLine
                    If MessageBox.Show(msg, "Please Activate PreciseVision", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                        RedirectReq = True
                        Help.ShowHelp(Me, GPLAppPath & GPLhelpFile, HelpNavigator.Topic, docActivatingPV)
                    End If
                End If

                If DaysLeft = 0 And Nag Then
                    Dim msg As String = "This product has not been activated within 30 days of installation." & ControlChars.NewLine & ControlChars.NewLine
                    msg &= "You must activate the product to continue using it." & ControlChars.NewLine
                    msg &= "Re-directing to activation menu." & ControlChars.NewLine
                    MessageBox.Show(msg, "Please Activate PreciseVision", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    RedirectReq = True
                    Help.ShowHelp(Me, GPLAppPath & GPLhelpFile, HelpNavigator.Topic, docActivatingPV)
                End If
            End If

            PV_RemainingTime = RedirectReq

        Catch ex As Exception
            RedirectReq = True
            DaysLeft = 0
            Return RedirectReq
        End Try

    End Function

    ''' <summary>
    ''' Like GDS_GetUserKey: returns Nothing when PVoption is absent and an empty string only if an
    ''' exception occurs.
    ''' </summary>
    Function PV_GetUserKey() As String
        Dim tmpStr As String
        Try
            GetStringInfo("MelviNex", "PVoption", tmpStr)
            If tmpStr IsNot Nothing Then
                PV_GetUserKey = tmpStr
                Exit Function
            End If
        Catch ex As Exception
            PV_GetUserKey = ""
        End Try
    End Function

#End Region

#Region " Private Methods "

    ' User defined string type info into registry
    Private Sub PutStringInfo(ByVal Key1 As String, ByVal Key2 As String, ByVal Info As String)
        Dim key As RegistryKey

        ' CreateSubKey opens or creates Key1 under HKEY_CLASSES_ROOT for writing. If access is
        ' refused it throws, and the exception propagates to the calling method's Try block.
        key = Registry.ClassesRoot.CreateSubKey(Key1)
        key.SetValue(Key2, Info)
        key.Close()
    End Sub

    ' User defined string type info from registry
    Private Function GetStringInfo(ByVal Key1 As String, ByVal Key2 As String, ByRef Info As String) As Integer
        Dim key As RegistryKey

        ' Opens the key read-only. If Key1 does not exist, Info is left as it was, and callers
        ' detect that case by their locals still being Nothing.
        key = Registry.ClassesRoot.OpenSubKey(Key1, False)
        If key IsNot Nothing Then
            Info = CStr(key.GetValue(Key2))
            key.Close()
            ' Returns True converted to Integer (-1), or falls through to the default 0 when Key1
            ' is missing; callers ignore the result and test Info instead.
            Return (True)
        End If
    End Function

#End Region

End Class
