''' <summary>
''' Saves application settings to a plain text file in AppDir, reads them back, and appends
''' timestamped entries to a log. SavePreferences writes two header lines and then one "*key,value"
''' line per setting variable. LoadPreferences reads the same file and ignores any line that does
''' not start with "*". It assigns each recognised key back to the same module-level variables. Both
''' methods rely on the same key spellings, so a key renamed or added in one must be changed in the
''' other.
''' </summary>
Module ProjectModuleMain
    Public Sub SavePreferences(ByVal ResFile As String)
        'This procedure stores the preferences in the preference file
        Dim preffile As String = AppDir
        ' On any failure the error text is shown in a message box and nothing is rethrown, so
        ' callers cannot tell whether the save succeeded.
        Try
            Dim objWriter As System.IO.StreamWriter
            ' CreateText replaces any existing file of that name, so every save rewrites the whole
            ' file.
            objWriter = System.IO.File.CreateText(preffile & "\" & ResFile)
            Dim ResLine As String = ""

            ' Header lines start with an apostrophe instead of "*", so LoadPreferences skips them.
            objWriter.WriteLine("'Examplesoft Preference File")
            objWriter.WriteLine("'Created:" & Now())
            objWriter.WriteLine("*ipaddress," & IpAddress)
            objWriter.WriteLine("*projectfolder," & projectFolder)
            ' Exactly five history entries, indexes 0 to 4, are written, so projectFolderHistory
            ' must have at least five elements; LoadPreferences reads back the same five keys.
            For n As Integer = 0 To 4
                objWriter.WriteLine("*projectfolderhistory" & CStr(n) & "," & projectFolderHistory(n))
            Next
            ' Booleans are written as "True" or "False", which CBool in LoadPreferences converts
            ' back.
            objWriter.WriteLine("*showstatus," & ShowStatusBar)
            objWriter.WriteLine("*showtoolbar," & ShowToolBar.ToString())
            objWriter.WriteLine("*maximizeonstart," & MaximizeOnStart.ToString())
            objWriter.WriteLine("*autoprompt," & AutoPrompt.ToString())
            objWriter.WriteLine("*autohelp," & AutoBrowserHelp.ToString())
            objWriter.WriteLine("*logenable," & LogComEnabled.ToString())
            objWriter.WriteLine("*logfilename," & LogFileName)
            objWriter.WriteLine("*winheight," & WinLastHeight.ToString())
            objWriter.WriteLine("*winwidth," & WinLastWidth.ToString())
            objWriter.WriteLine("*softestop," & SoftEstopActive.ToString)
            objWriter.WriteLine("*usewebprompts," & UseWebPrompts.ToString)

            objWriter.Close()
        Catch
            MessageBox.Show(Err.Description, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub LoadPreferences(ByVal ResFile As String)
        'This procedure reads the preferences from the preferences file
        Dim preffile As String = AppDir
        Dim ReadLine As String = ""
        Dim words() As String
        ' Any error, such as a missing file or a value CBool or CInt cannot convert, ends the read
        ' silently. Settings assigned before the failing line keep their new values, and the rest
        ' keep their previous ones.
        Try
            Dim objReader As System.IO.StreamReader
            objReader = System.IO.File.OpenText(preffile & "\" & ResFile)
            Dim ResLine As String = ""
            Dim Comnt As String

            Do While objReader.Peek <> -1
                ReadLine = objReader.ReadLine()
                'process line from file
                If ReadLine.Length > 0 Then
                    If ReadLine.Substring(0, 1) = "*" Then
                        'this is a serial parameter line
                        Dim delimStr As String = "*"
                        Dim delimiter As Char() = delimStr.ToCharArray()
                        ' TrimStart removes every leading asterisk, so "**winwidth,800" is read as
                        ' winwidth.
                        ReadLine = ReadLine.TrimStart(delimiter)

                        delimStr = ","
                        delimiter = delimStr.ToCharArray()
                        ' Only the first comma splits, so words(1) holds the whole value, commas
                        ' included.
                        words = ReadLine.Split(delimiter, 2)
                        ' Keys match regardless of case and unknown keys are ignored. For example
                        ' "*WinWidth,800" gives Comnt "winwidth" and sets WinLastWidth to 800. A
                        ' line with no comma leaves words with one element, so reading words(1)
                        ' throws and ends the load.
                        Comnt = words(0).ToLower
                        If Comnt = "ipaddress" Then
                            IpAddress = words(1)
                        ElseIf Comnt = "projectfolder" Then
                            projectFolder = words(1)
                        ElseIf Comnt = "projectfolderhistory0" Then
                            projectFolderHistory(0) = words(1)
                        ElseIf Comnt = "projectfolderhistory1" Then
                            projectFolderHistory(1) = words(1)
                        ElseIf Comnt = "projectfolderhistory2" Then
                            projectFolderHistory(2) = words(1)
                        ElseIf Comnt = "projectfolderhistory3" Then
                            projectFolderHistory(3) = words(1)
                        ElseIf Comnt = "projectfolderhistory4" Then
                            projectFolderHistory(4) = words(1)
                        ElseIf Comnt = "showstatus" Then
                            ShowStatusBar = CBool(words(1))
                        ElseIf Comnt = "showtoolbar" Then
                            ShowToolBar = CBool(words(1))
                        ElseIf Comnt = "maximizeonstart" Then
                            MaximizeOnStart = CBool(words(1))
                        ElseIf Comnt = "autoprompt" Then
                            AutoPrompt = CBool(words(1))
                        ElseIf Comnt = "autohelp" Then
                            AutoBrowserHelp = CBool(words(1))
                        ElseIf Comnt = "logenable" Then
                            LogComEnabled = CBool(words(1))
                        ElseIf Comnt = "logfilename" Then
                            LogFileName = words(1)
                        ElseIf Comnt = "winheight" Then
                            WinLastHeight = CInt(words(1))
                        ElseIf Comnt = "winwidth" Then
                            WinLastWidth = CInt(words(1))
                        ElseIf Comnt = "softestop" Then
                            SoftEstopActive = CBool(words(1))
                        ElseIf Comnt = "usewebprompts" Then
                            UseWebPrompts = CBool(words(1))
                        End If
                    End If
                End If
            Loop

            objReader.Close()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens the file in append mode, creating it if absent, and writes "timestamp,message" with no
    ''' line ending. Errors are not caught here. Consecutive messages run together unless Message
    ''' ends with a newline.
    ''' </summary>
    Public Sub LogMessageToFile(ByVal FileName As String, ByVal Message As String)
        Dim objlogfile As System.IO.StreamWriter
        objlogfile = System.IO.File.AppendText(FileName)
        objlogfile.Write(Now() & "," & Message)
        objlogfile.Close()
    End Sub

End Module
