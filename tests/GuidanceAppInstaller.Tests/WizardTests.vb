Imports System.IO
Imports GuidanceAppInstaller
Imports Xunit

' The wizard's jobs against the stand-in controller and FTP server on 127.0.0.1 (stubs/start-stand-ins.sh).
Public Class WizardTests
    Implements IDisposable

    ''' <summary>
    ''' This is the controller's disk as the test sees it. CONTROLLER_DISK overrides the default,
    ''' and Dispose clears the paths the tests create there.
    ''' </summary>
    Private ReadOnly Disk As String = If(Environment.GetEnvironmentVariable("CONTROLLER_DISK"), "/tmp/controller-disk")
    ''' <summary>
    ''' This folder is unique to the test, named from a GUID written as 32 hex digits. Every test
    ''' creates it through WritePackage, and Dispose deletes it; that delete would throw if the
    ''' folder were missing.
    ''' </summary>
    Private ReadOnly Pc As String = Path.Combine(Path.GetTempPath(), "gwa-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly User As New ModalAnswerer
    ''' <summary>
    ''' xUnit builds a new instance per test, so each test gets its own wizard, shown in the
    ''' constructor.
    ''' </summary>
    Private ReadOnly Wizard As New Form1

    Public Sub New()
        Wizard.Show()
        ' The DoEvents passes let the wizard finish showing its first page before a test presses
        ' any buttons.
        Pump()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Finish disposes the wizard, as the start-up page test checks. Otherwise Cancel closes it
        ' here.
        If Not Wizard.IsDisposed Then Press("Cancel")
        Pump()
        User.Dispose()
        ' Each leftover may be a folder or a file, so both are tried. The config file holds the
        ' start-up settings the last test writes.
        For Each leftover As String In {"flash/gwtestweb", "flash/gwoldweb", "flash/GWinstall.gwa", "flash/config/DataIds.txt"}
            Dim p As String = Path.Combine(Disk, leftover)
            If Directory.Exists(p) Then Directory.Delete(p, True)
            If File.Exists(p) Then File.Delete(p)
        Next
        Directory.Delete(Pc, True)
    End Sub

    <Fact>
    Public Sub BrowseShowsThePackageDescription()
        Dim package As String = WritePackage(1)
        PickPackage(package)
        ' Choosing the package in the open dialog fills in the path and shows the script's
        ' description line.
        Assert.Equal(package, Ctl(Of TextBox)("txtFileInfo").Text)
        Assert.Equal("Test web application", Ctl(Of Label)("lblInformation").Text)
        Assert.True(WizardButton("Next >").Enabled)
    End Sub

    <Fact>
    Public Sub NextNeedsAnAddress()
        ' The first Next leaves the opening page, and the path is then typed in rather than
        ' browsed for.
        Press("Next >")
        Ctl(Of TextBox)("txtFileInfo").Text = WritePackage(1)
        Press("Next >")
        Ctl(Of TextBox)("txtIP").Text = ""
        ' Next stays disabled while the address box is empty, and it follows the text as it
        ' changes.
        Assert.False(WizardButton("Next >").Enabled)
        Ctl(Of TextBox)("txtIP").Text = "127.0.0.1"
        Assert.True(WizardButton("Next >").Enabled)
    End Sub

    <Fact>
    Public Sub InstallRemovesTheOldPackageAndCopiesTheNewOne()
        Directory.CreateDirectory(Path.Combine(Disk, "flash/gwoldweb"))
        File.WriteAllText(Path.Combine(Disk, "flash/gwoldweb/old.htm"), "old")
        ' The installed script's remove line names gwoldweb, so the new install has to remove that
        ' folder on the controller first.
        File.WriteAllText(Path.Combine(Disk, "flash/GWinstall.gwa"), "description|Old application" & vbCrLf & "remove|gwoldweb" & vbCrLf)
        Dim package As String = WritePackage(2)
        Install(package)
        Assert.Contains(User.Seen, Function(s) s.StartsWith("Uninstall Current?"))
        Assert.False(Directory.Exists(Path.Combine(Disk, "flash/gwoldweb")))
        Assert.Equal("page 1", File.ReadAllText(Path.Combine(Disk, "flash/gwtestweb/page1.htm")))
        ' The package's script replaces the installed one, so the next install removes what this
        ' one copied.
        Assert.Equal(File.ReadAllText(package), File.ReadAllText(Path.Combine(Disk, "flash/GWinstall.gwa")))
        Dim log As String = Ctl(Of TextBox)("txtFileData").Text
        ' Logged paths use a backslash whatever the platform.
        Assert.Contains("Installing: gwtestweb\page1.htm - Success", log)
        Assert.Contains("Installation Completed", log)
        Assert.True(WizardButton("Next >").Enabled)
    End Sub

    <Fact>
    Public Sub CancelStopsTheInstall()
        ' A Windows Forms timer ticks on the UI thread, so it fires only while the install pumps
        ' messages. It clicks Cancel Install once the log shows a gwtestweb\ file, which means
        ' copying has begun.
        Dim cancel As New Timer With {.Interval = 20}
        AddHandler cancel.Tick, Sub()
                                    Dim btnInstall As Button = Ctl(Of Button)("btnInstall")
                                    If btnInstall.Text = "Cancel Install" AndAlso Ctl(Of TextBox)("txtFileData").Text.Contains("gwtestweb\") Then btnInstall.PerformClick()
                                End Sub
        cancel.Start()
        ' Forty pages give the copy time to be stopped part way, which leaves fewer than 40 files.
        Install(WritePackage(40))
        cancel.Dispose()
        Assert.Contains(User.Seen, Function(s) s.StartsWith("Installation Failed!"))
        Assert.Contains("Installation Failed", Ctl(Of TextBox)("txtFileData").Text)
        Assert.True(Directory.GetFiles(Path.Combine(Disk, "flash/gwtestweb")).Length < 40)
        ' A stopped install keeps the wizard from going on to the next page.
        Assert.False(WizardButton("Next >").Enabled)
    End Sub

    <Fact>
    Public Sub FailedCopyIsNotLoggedAsSuccess()
        Dim package As String = WritePackage(1)
        ' The script keeps the copy line but has no folder or project line. The copy must then
        ' fail with a connection error, and no page may be logged as a success.
        File.WriteAllText(package, "description|No folder made" & vbCrLf & "copy|gwtestweb" & vbCrLf)
        Install(package)
        Assert.Contains(User.Seen, Function(s) s.StartsWith("Remote Connection Error"))
        Assert.DoesNotContain("page1.htm - Success", Ctl(Of TextBox)("txtFileData").Text)
        Assert.False(WizardButton("Next >").Enabled)
    End Sub

    <Fact>
    Public Sub InvalidPackageIsNotReportedAsInstalled()
        Dim package As String = WritePackage(1)
        ' A script with only a description is refused as not valid, and the log ends in failure.
        File.WriteAllText(package, "description|Nothing to install" & vbCrLf)
        Install(package)
        Assert.Contains("Invalid Operation: Installation script not valid.", User.Seen)
        Assert.Contains("Installation Failed", Ctl(Of TextBox)("txtFileData").Text)
        Assert.False(WizardButton("Next >").Enabled)
    End Sub

    <Fact>
    Public Sub StartupPageReadsAndWritesTheStartupSettings()
        ' Sets data IDs on the controller over TCP port 1402 before the install, so the start-up
        ' page opens on known values: 205 = 1 shows as automatic start, and 460 = 0 shows as the
        ' standard page.
        Dim controller As New TcpGplEdit.Communications
        controller.Connect("127.0.0.1", "1402")
        Put(controller, 205, "1")
        Put(controller, 460, "0")
        controller.DisConnect()

        Install(WritePackage(1))
        Press("Next >")
        Assert.True(Ctl(Of RadioButton)("rbAutoStart").Checked)
        Assert.True(Ctl(Of RadioButton)("rbShowStandardPage").Checked)

        Ctl(Of RadioButton)("rbManualStart").Checked = True
        Ctl(Of RadioButton)("rbShowWebApplication").Checked = True
        ' Yes answers the confirmation that writes the settings to flash.
        User.Answer = DialogResult.Yes
        Ctl(Of Button)("btnSetStartup").PerformClick()
        Assert.Contains(User.Seen, Function(s) s.StartsWith("Write Flash"))
        Assert.True(WizardButton("Finish").Enabled)

        Dim saved() As String = File.ReadAllLines(Path.Combine(Disk, "flash/config/DataIds.txt"))
        ' The new choices write 205 = 0 and 460 = 1, the reverse of the values set above, and 206
        ' takes the project line TestApp under /flash/projects. Each setting must match a whole
        ' line of DataIds.txt.
        For Each setting As String In {"200=1", "202=1", "203=1", "205=0", "206=/flash/projects/TestApp", "460=1"}
            Assert.Contains(setting, saved)
        Next
        Press("Finish")
        Assert.True(Wizard.IsDisposed)
    End Sub

    ' A package folder on the PC: its .gwa file and n pages for the folder gwtestweb.
    Private Function WritePackage(ByVal n As Integer) As String
        ' CreateDirectory does nothing when the folder already exists, so a second call adds pages
        ' and rewrites test.gwa in place.
        Directory.CreateDirectory(Path.Combine(Pc, "gwtestweb"))
        For i As Integer = 1 To n
            File.WriteAllText(Path.Combine(Pc, "gwtestweb/page" & i & ".htm"), "page " & i)
        Next
        Dim package As String = Path.Combine(Pc, "test.gwa")
        ' The script has one key|value pair per CRLF line: a description, the project name, the
        ' folder to make, the folder to copy, and the folder a later install removes.
        File.WriteAllText(package, "description|Test web application" & vbCrLf & "project|TestApp" & vbCrLf &
                          "folder|gwtestweb" & vbCrLf & "copy|gwtestweb" & vbCrLf & "remove|gwtestweb" & vbCrLf)
        Return package
    End Function

    Private Sub PickPackage(ByVal package As String)
        Press("Next >")
        ' This is set before Browse is clicked because the open dialog is modal. Its file name box
        ' is the combo box that takes typed text.
        User.OnDialog = Sub(dialog As Form)
                            Dim name As ComboBox = dialog.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                            name.Text = package
                            dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                        End Sub
        Ctl(Of Button)("btnBrowseInf").PerformClick()
    End Sub

    Private Sub Install(ByVal package As String)
        Press("Next >")
        Ctl(Of TextBox)("txtFileInfo").Text = package
        Press("Next >")
        Ctl(Of TextBox)("txtIP").Text = "127.0.0.1"
        Press("Next >")
        Ctl(Of Button)("btnInstall").PerformClick()
    End Sub

    Private Sub Put(ByVal controller As TcpGplEdit.Communications, ByVal id As Integer, ByVal value As String)
        Dim item As New TcpGplEdit.Communications.DataIDObj
        item.objDataID = id
        item.objDataValue = value
        controller.DataIdPut(item)
    End Sub

    Private Function Ctl(Of T As Control)(ByVal name As String) As T
        ' Searches every nested control of the wizard and takes the first match by name.
        Return CType(Wizard.Controls.Find(name, True)(0), T)
    End Function

    Private Function WizardButton(ByVal caption As String) As Button
        ' The wizard's own buttons are found by caption inside Wizard1, so Next >, Finish and
        ' Cancel name whichever button the current page shows.
        Return Ctl(Of Control)("Wizard1").Controls.OfType(Of Button).First(Function(b) b.Text = caption)
    End Function

    Private Sub Press(ByVal caption As String)
        WizardButton(caption).PerformClick()
        Pump()
    End Sub

    Private Sub Pump()
        ' Makes a fixed five passes over the message queue, and any work queued beyond them is not
        ' waited for.
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub
End Class
