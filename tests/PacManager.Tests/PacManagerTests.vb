Imports System.IO
Imports System.Net.Sockets
Imports System.Reflection
Imports PacManager
Imports Xunit

' Each job of the configuration manager through the control as a host drives it, against PC folders
' and the stand-in controller (stubs/start-stand-ins.sh).
Public Class PacManagerTests
    Implements IDisposable

    ''' <summary>
    ''' Folder that the controller serves as its disk; flash/config holds its configuration set and
    ''' ROMDISK/config its definition files.
    ''' </summary>
    Private Shared ReadOnly Disk As String = If(Environment.GetEnvironmentVariable("CONTROLLER_DISK"), "/tmp/controller-disk")
    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets these folders rebuilt by the
    ''' constructor.
    ''' </summary>
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "pacmanager-tests")
    Private ReadOnly AppDir As String = Path.Combine(Work, "app")
    Private ReadOnly PcDir As String = Path.Combine(Work, "configs")
    ''' <summary>
    ''' Form that hosts the control, as the editor would.
    ''' </summary>
    Private ReadOnly Host As New Form
    ''' <summary>
    ''' WithEvents lets the handlers below record the selected object, the folder history and the
    ''' disconnect the control raises.
    ''' </summary>
    Private WithEvents Pac As New PrecisePacManager
    ''' <summary>
    ''' Set only by Connect; Dispose closes them only in that case.
    ''' </summary>
    Private Comm As TcpGplEdit.Communications
    Private Ftp As EnterpriseDT.Net.Ftp.FTPClient
    Private Selected As Object
    ''' <summary>
    ''' Six entries (upper bound 5); handed to GPLActivate and replaced by the array each PlHistory
    ''' event brings.
    ''' </summary>
    Private History(5) As String
    Private Disconnected As Boolean
    ' Every dialog is answered, so an unexpected error box fails the test instead of hanging it.
    Private ReadOnly Answers As New ModalAnswerer(DialogResult.No)

    ''' <summary>
    ''' Rebuilds the work folder, copies the Library tree into AppDir, makes Cfg1 as "PC cell" and
    ''' shows the control filling the host form.
    ''' </summary>
    Public Sub New()
        If Directory.Exists(Work) Then Directory.Delete(Work, True)
        Directory.CreateDirectory(Path.Combine(AppDir, "Library"))
        For Each f As String In Directory.GetFiles(Path.Combine(AppContext.BaseDirectory, "Library"), "*", SearchOption.AllDirectories)
            ' Keeps the part of the path from Library on: with base "/bin/" and f
            ' "/bin/Library/a.mdef", trimming gives "/bin" (4 characters), so the target is AppDir
            ' & "/Library/a.mdef".
            Dim target As String = AppDir & f.Substring(AppContext.BaseDirectory.TrimEnd("/"c).Length)
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        MakeConfig(Path.Combine(PcDir, "Cfg1"), "PC cell")
        Pac.Dock = DockStyle.Fill
        Host.Size = New Size(320, 500)
        Host.Controls.Add(Pac)
        ' Showing the form creates the controls and lays them out, so node bounds and drop points
        ' have real values.
        Host.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Pac.GPLDeactivate()
        Host.Dispose()
        Answers.Dispose()
        ' A single-line If covers both statements after Then, so QuitImmediately also runs only
        ' when Comm was set.
        If Comm IsNot Nothing Then Comm.DisConnect() : Ftp.QuitImmediately()
    End Sub

    Private Shared Function Repo() As String
        Dim root As String = AppContext.BaseDirectory
        Do Until File.Exists(Path.Combine(root, "GuidanceTools.slnx"))
            root = Path.GetDirectoryName(root.TrimEnd("/"c))
        Loop
        Return root
    End Function

    ' A configuration set from the templates: one robot "Arm" with three axes.
    Private Shared Sub MakeConfig(ByVal folder As String, ByVal name As String)
        ' Each template gets the set's name, one robot type instead of none, three axes and the
        ' robot name Arm; a template lacking one of these strings is written unchanged for it.
        Dim templates As String = Path.Combine(AppContext.BaseDirectory, "Library", "DefaultConfig")
        Directory.CreateDirectory(folder)
        For Each f As String In Directory.GetFiles(templates)
            Dim text As String = File.ReadAllText(f).Replace("= ""Controller""", "= """ & name & """").Replace("""Robot types"" = 0", """Robot types"" = 1")
            text = text.Replace("""Number of axes"" = 1", """Number of axes"" = 3").Replace("= ""Robot""", "= ""Arm""")
            File.WriteAllText(Path.Combine(folder, Path.GetFileName(f)), text)
        Next
    End Sub

    ''' <summary>
    ''' Copies the .pad definition files into AppDir, replacing any already there.
    ''' </summary>
    Private Sub CopyDefinitions(ByVal from As String)
        For Each f As String In Directory.GetFiles(from, "*.pad")
            File.Copy(f, Path.Combine(AppDir, Path.GetFileName(f)), True)
        Next
    End Sub

    ''' <summary>
    ''' Local mode: definitions from the repository's controller disk, no link or FTP client, and
    ''' False as the last argument.
    ''' </summary>
    Private Sub Activate()
        CopyDefinitions(Path.Combine(Repo(), "stubs", "disk", "ROMDISK", "config"))
        Pac.GPLActivate(AppDir, PcDir, History, "127.0.0.1", Nothing, Nothing, False)
    End Sub

    ' Connects as the host does, with the controller holding the set "Flash cell" in /flash/config.
    Private Sub Connect(Optional ByVal definitions As Boolean = True)
        ' Probe of port 1402; only a refused or failed connection (SocketException) starts the
        ' controller processes, and other errors fail the test.
        Try
            Using probe As New TcpClient("127.0.0.1", 1402)
            End Using
        Catch ex As SocketException
            Dim start As New ProcessStartInfo("bash", Path.Combine(Repo(), "stubs", "start-stand-ins.sh"))
            start.UseShellExecute = False
            Process.Start(start).WaitForExit()
        End Try
        ' Removes every .pac file first, so files an earlier test added (robot02.pac, calib02.pac)
        ' do not stay beside the new "Flash cell" set.
        Dim flash As String = Path.Combine(Disk, "flash", "config")
        For Each f As String In Directory.GetFiles(flash, "*.pac")
            File.Delete(f)
        Next
        MakeConfig(flash, "Flash cell")
        ' With definitions False, AppDir has no .pad files, so the definitions test sees only what
        ' the control fetches itself.
        If definitions Then CopyDefinitions(Path.Combine(Disk, "ROMDISK", "config"))
        Comm = New TcpGplEdit.Communications
        Assert.True(Comm.Connect("127.0.0.1", "1402"))
        Ftp = New EnterpriseDT.Net.Ftp.FTPClient
        Ftp.RemoteHost = "127.0.0.1"
        Ftp.Connect()
        ' Logs in with empty user and password before the client is handed to the control.
        Ftp.Login("", "")
        ' Same call as Activate, but with the link and FTP client and True, so the control also
        ' shows the controller's flash.
        Pac.GPLActivate(AppDir, PcDir, History, "127.0.0.1", Comm, Ftp, True)
    End Sub

    Private Sub Pac_PlObjectSelected(ByVal SelObject As Object) Handles Pac.PlObjectSelected
        Selected = SelObject
    End Sub

    Private Sub Pac_PlHistory(ByVal PrimaryFolder As String, ByVal FolderHistory() As String) Handles Pac.PlHistory
        History = FolderHistory
    End Sub

    Private Sub Pac_PlDisconnect() Handles Pac.PlDisconnect
        Disconnected = True
    End Sub

    ''' <summary>
    ''' Depth-first over all descendants of parent, each control listed before its own children;
    ''' parent itself is not included.
    ''' </summary>
    Private Function Find(Of T As Control)(ByVal parent As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each c As Control In parent.Controls
            If TypeOf c Is T Then found.Add(CType(c, T))
            found.AddRange(Find(Of T)(c))
        Next
        Return found
    End Function

    Private Function Tree(ByVal name As String) As TreeView
        Return Find(Of TreeView)(Pac).First(Function(t) t.Name = name)
    End Function

    ' Expands each node along the path of texts from the top node of the tree and returns the last.
    Private Function Expand(ByVal tv As TreeView, ByVal ParamArray texts() As String) As TreeNode
        ' Expands the top node, then the child with each text in turn; First throws when a text is
        ' absent, and with no texts the top node itself is returned.
        Dim node As TreeNode = tv.Nodes(0)
        node.Expand()
        For Each text As String In texts
            node = node.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = text)
            node.Expand()
        Next
        Return node
    End Function

    Private Sub Pick(ByVal node As TreeNode)
        ' Pumps pending messages after the selection changes, before the test reads Selected.
        node.TreeView.SelectedNode = node
        Application.DoEvents()
    End Sub

    Private Sub ClickTool(ByVal tag As String)
        Dim bar As ToolBar = Find(Of ToolBar)(Pac)(0)
        ' Buttons are matched by their Tag string; the protected OnButtonClick is invoked through
        ' reflection, as the toolbar does for a real click.
        Dim button As ToolBarButton = bar.Buttons.Cast(Of ToolBarButton).First(Function(b) CStr(b.Tag) = tag)
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bar, {New ToolBarButtonClickEventArgs(button)})
    End Sub

    Private Sub ClickMenu(ByVal text As String)
        ' Only the top-level items of the PC tree's context menu are searched.
        Tree("tvPcConfig").ContextMenu.MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = text).PerformClick()
    End Sub

    ' Drops a node at a point of the tree given in its client coordinates, as a mouse drag ends.
    Private Sub Drop(ByVal node As TreeNode, ByVal target As TreeView, ByVal at As Point)
        ' DragEventArgs carries screen coordinates, so the client point is converted before the
        ' drop, which offers the node as its data.
        Dim screen As Point = target.PointToScreen(at)
        Dim e As New DragEventArgs(New DataObject(node), 0, screen.X, screen.Y, DragDropEffects.Copy, DragDropEffects.Copy)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {e})
    End Sub

    ' Pumps messages for a second: a file dialog's folder view settles (closing Mono's file dialog while
    ' it still draws icons deadlocks), and the answerer sees a dialog closed before it opens again.
    Private Shared Sub Settle()
        Dim until As Date = Now.AddSeconds(1)
        Do While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Sub ChooseFile(ByVal dialog As Form, ByVal fileName As String, ByVal button As String)
        Settle()
        ' The editable drop-down combo box is the file name field; the button is chosen by its
        ' caption.
        Find(Of ComboBox)(dialog).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
        Find(Of Button)(dialog).First(Function(b) b.Text = button).PerformClick()
    End Sub

    ' Walks Mono's folder tree (Desktop, My Computer, the disk, ...) down to the folder and picks it.
    Private Sub ChooseFolder(ByVal dialog As Form, ByVal folder As String)
        Settle()
        Dim tv As TreeView = Find(Of TreeView)(dialog)(0)
        Dim node As TreeNode = tv.Nodes(0)
        ' At each level takes the My Computer node or the child whose tag is a parent folder of
        ' the target; the added "/" keeps "/tmp/pac" from matching "/tmp/pacmanager-tests", while
        ' "/tmp/" trimmed to "/tmp" plus "/" matches.
        Do Until CStr(node.Tag) = folder
            node.Expand()
            node = node.Nodes.Cast(Of TreeNode).First(Function(n) CStr(n.Tag) = "MyComputer://" OrElse (folder & "/").StartsWith(CStr(n.Tag).TrimEnd("/"c) & "/"))
        Loop
        tv.SelectedNode = node
        Find(Of Button)(dialog).First(Function(b) b.Text = "OK").PerformClick()
    End Sub

    <Fact>
    Public Sub BrowsesPcConfigurationsAndTheControllerFlash()
        Connect()
        Dim pcNames = Expand(Tree("tvPcConfig")).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text)
        Assert.Equal({"Cfg1: PC cell"}, pcNames)
        Assert.Equal("Flash cell", Tree("tvFlashConfig").Nodes(0).Text)
        Dim robot As TreeNode = Expand(Tree("tvFlashConfig"), "Robot1: Arm")
        Assert.Equal({"Chn:1 Mtr:1 Axis 1", "Chn:2 Mtr:2 Axis 2", "Chn:3 Mtr:3 Axis 3"}, robot.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
    End Sub

    <Fact>
    Public Sub SelectingANodeHandsItsObject()
        Activate()
        Dim cfg As TreeNode = Expand(Tree("tvPcConfig"), "Cfg1: PC cell")
        Pick(cfg)
        Assert.Equal("PC cell", CType(Selected, ControllerDef).ControllerName)
        Dim robot As TreeNode = Expand(Tree("tvPcConfig"), "Cfg1: PC cell", "Robot1: Arm")
        Pick(robot)
        Assert.Equal("3", CType(Selected, RobotDef).NumberOfAxes)
        Pick(robot.Nodes(1))
        Assert.Equal("Axis 2", CType(Selected, MotorDef).MotorName)
    End Sub

    <Fact>
    Public Sub SavesAChangedValueLocallyWithoutAControllerLink()
        Activate()
        Pick(Expand(Tree("tvPcConfig"), "Cfg1: PC cell"))
        ' The change is made on the selected object, and GPLUpdateSelectedNode(True) passes it
        ' back to the control before saving.
        CType(Selected, ControllerDef).ControllerName = "Renamed cell"
        Pac.GPLUpdateSelectedNode(True)
        Dim controller As String = Path.Combine(PcDir, "Cfg1", "controller.pac")
        ' A write that fails keeps the change to be saved again.
        File.Delete(controller)
        Directory.CreateDirectory(controller)
        ClickTool("FileSaveConfiguration")
        Assert.Contains(Answers.Seen, Function(m) m.StartsWith("File Error"))
        Directory.Delete(controller)
        ClickTool("FileSaveConfiguration")
        Assert.Contains("""Network system name"" = ""Renamed cell""", File.ReadAllText(controller))
    End Sub

    <Fact>
    Public Sub SavesAChangedValueToTheController()
        Connect()
        Pick(Expand(Tree("tvFlashConfig"), "Robot1: Arm"))
        CType(Selected, RobotDef).RobotName = "Picker"
        Pac.GPLUpdateSelectedNode(True)
        ClickTool("FileSaveConfiguration")
        Assert.Contains("""Robot name"" = ""Picker""", File.ReadAllText(Path.Combine(Disk, "flash", "config", "robot01.pac")))
    End Sub

    <Fact>
    Public Sub SavingAMotorKeepsFractionsWhereTheDecimalSeparatorIsAComma()
        Dim robot As String = Path.Combine(PcDir, "Cfg1", "robot01.pac")
        ' Gives the second motor a fractional value, 1.5, in its commutation entry.
        File.WriteAllText(robot, File.ReadAllText(robot).Replace("""Commutation method"" = 0, 0,", """Commutation method"" = 0, 1.5,"))
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' Under de-DE the decimal separator is a comma; the culture is restored in Finally so
        ' later tests on this thread keep their own.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Activate()
            Pick(Expand(Tree("tvPcConfig"), "Cfg1: PC cell", "Robot1: Arm").Nodes(1))
            Pac.GPLUpdateSelectedNode(True)
            ClickTool("FileSaveConfiguration")
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        ' The fraction must be written as 1.5, not 1,5, which would read as two values in the
        ' comma-separated line.
        Assert.Contains("""Commutation method"" = 0,1.5, 0, 0, 0", File.ReadAllText(robot))
    End Sub

    <Fact>
    Public Sub SavingMotorTwoQuotesItsNameOnce()
        Activate()
        Pick(Expand(Tree("tvPcConfig"), "Cfg1: PC cell", "Robot1: Arm").Nodes(1))
        Pac.GPLUpdateSelectedNode(True)
        ClickTool("FileSaveConfiguration")
        ' The edited motor's name appears quoted once, like its neighbours.
        Assert.Contains("""Axis name"" = ""Axis 1"",""Axis 2"", ""Axis 3""", File.ReadAllText(Path.Combine(PcDir, "Cfg1", "robot01.pac")))
    End Sub

    <Fact>
    Public Sub BuildsANewConfigurationOnTheControllerFromTheTemplates()
        Connect()
        ' Two robots: masks 31 (binary 11111) and 1 match five and one axes, and
        ' motorImportPath(0, 3) makes robot 1's fourth axis Servo400W.
        Dim config As New ConfigDef(2)
        config.ControllerName = "New cell"
        config.kMod = {1, 2}
        config.nAxes = {5, 1}
        config.AxisMask = {31, 1}
        config.robotName = {"Left", "Right"}
        config.motorImportPath(0, 3) = Path.Combine(AppDir, "Library", "MotorDefinitions", "Servo400W.mdef")
        Pac.GPLBuildConfiguration(config)
        Dim flash As String = Path.Combine(Disk, "flash", "config")
        Assert.Contains("""Robot types"" = 1,2, 0, 0", File.ReadAllText(Path.Combine(flash, "controller.pac")))
        Dim robot1 As String = File.ReadAllText(Path.Combine(flash, "robot01.pac"))
        Assert.Contains("""Axis name"" = ""ServoMotor 1"",""ServoMotor 2"",""ServoMotor 3"",""Servo400W"",""ServoMotor 5""", robot1)
        Assert.Contains("""Commutation method"" = 0, 0, 0,2, 0", robot1)
        ' Robot 2 is expected to start at amplifier channel 6, after robot 1's five axes on
        ' channels 1 to 5.
        Assert.Contains("""Amplifier channel number"" = 6,", File.ReadAllText(Path.Combine(flash, "robot02.pac")))
        Assert.True(File.Exists(Path.Combine(flash, "calib02.pac")))
        Assert.Equal("New cell", Tree("tvFlashConfig").Nodes(0).Text)
        ' No status dialog may stay visible once the build is over.
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is dlgStatus AndAlso f.Visible)
    End Sub

    <Fact>
    Public Sub ABrokenTemplateEndsTheBuildWithItsStatusDialogClosed()
        Connect()
        ' A controller template without its expected markers makes the build fail.
        File.WriteAllText(Path.Combine(AppDir, "Library", "DefaultConfig", "controller.pac"), "no markers")
        Pac.GPLBuildConfiguration(New ConfigDef(1))
        Assert.DoesNotContain(Application.OpenForms.Cast(Of Form), Function(f) TypeOf f Is dlgStatus AndAlso f.Visible)
    End Sub

    <Fact>
    Public Sub BacksUpTheControllerConfigurationToAPcFolder()
        Connect()
        ' Created beforehand so the folder dialog can walk down to it.
        Directory.CreateDirectory(Path.Combine(PcDir, "Backup"))
        Dim root As TreeNode = Tree("tvPcConfig").Nodes(0)
        Answers.Answer = DialogResult.Yes
        Answers.OnDialog = Sub(f) ChooseFolder(f, Path.Combine(PcDir, "Backup"))
        ' Dropping the flash set onto the PC root backs it up into the chosen folder, which is
        ' then listed under the root.
        Drop(Tree("tvFlashConfig").Nodes(0), Tree("tvPcConfig"), root.Bounds.Location)
        Assert.Contains("""Network system name"" = ""Flash cell""", File.ReadAllText(Path.Combine(PcDir, "Backup", "controller.pac")))
        Assert.Contains("Backup: Flash cell", root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
    End Sub

    <Fact>
    Public Sub RestoresAPcSetToTheController()
        Connect()
        Dim cfg As TreeNode = Expand(Tree("tvPcConfig"), "Cfg1: PC cell")
        Answers.Answer = DialogResult.Yes
        ' Dropped near the bottom of the flash tree, inside its client area; the answer Yes
        ' accepts the disconnect question.
        Drop(cfg, Tree("tvFlashConfig"), New Point(5, Tree("tvFlashConfig").Height - 5))
        Assert.Contains(Answers.Seen, Function(s) s.StartsWith("Disconnect?"))
        Assert.Contains("""Network system name"" = ""PC cell""", File.ReadAllText(Path.Combine(Disk, "flash", "config", "controller.pac")))
        ' Set by the control's PlDisconnect event through the handler above.
        Assert.True(Disconnected)
        Assert.Equal("PC cell", Tree("tvFlashConfig").Nodes(0).Text)
    End Sub

    <Fact>
    Public Sub UpdatesTheDefinitionsFromTheController()
        Connect(definitions:=False)
        Pac.GPLUpdateDefinitions()
        For Each pad As String In {"controller.pad", "robot.pad"}
            ' TrimEnd lets the files differ only in trailing whitespace or line ends.
            Assert.Equal(File.ReadAllText(Path.Combine(Disk, "ROMDISK", "config", pad)).TrimEnd(), File.ReadAllText(Path.Combine(AppDir, pad)).TrimEnd())
        Next
    End Sub

    <Fact>
    Public Sub ExportsAMotorThatTheLibraryThenLists()
        Activate()
        Pick(Expand(Tree("tvPcConfig"), "Cfg1: PC cell", "Robot1: Arm").Nodes(0))
        ' Export shows a description dialog first, then a save-file dialog where the new file is
        ' named.
        Answers.OnDialog = Sub(f)
                               If TypeOf f Is dlgInputDesc Then
                                   Find(Of TextBox)(f)(0).Text = "Bench motor"
                                   Find(Of Button)(f)(0).PerformClick()
                               Else
                                   ChooseFile(f, Path.Combine(AppDir, "Library", "MotorDefinitions", "Bench.mdef"), "Save")
                               End If
                           End Sub
        ClickMenu("Export Motor Definition")
        Dim motors(), paths(), descs() As String
        ' Fills the three arrays in step: names, paths and descriptions of the library motors,
        ' including the one just exported.
        Pac.GPLGetMotorList(motors, paths, descs)
        Assert.Equal({"Axis 1: Bench motor", "Servo200W: 200 W servo motor with incremental encoder", "Servo400W: 400 W servo motor with absolute encoder"},
                     motors.Select(Function(m, i) m & ": " & descs(i)).OrderBy(Function(s) s))
    End Sub

    <Fact>
    Public Sub ImportsALibraryMotorIntoARobot()
        Activate()
        Pick(Expand(Tree("tvPcConfig"), "Cfg1: PC cell", "Robot1: Arm").Nodes(1))
        ' The open dialog picks Servo200W for motor 2, which replaces its name and settings in the
        ' selected object.
        Answers.OnDialog = Sub(f) ChooseFile(f, Path.Combine(AppDir, "Library", "MotorDefinitions", "Servo200W.mdef"), "Open")
        ClickMenu("Import Motor Definition")
        Assert.Equal("Servo200W", CType(Selected, MotorDef).MotorName)
        ClickTool("FileSaveConfiguration")
        Dim robot As String = File.ReadAllText(Path.Combine(PcDir, "Cfg1", "robot01.pac"))
        Assert.Contains("""Axis name"" = ""Axis 1"",""Servo200W"", ""Axis 3""", robot)
        Assert.Contains("""Commutation method"" = 0,1, 0", robot)
    End Sub

    <Fact>
    Public Sub RemovesAPcConfiguration()
        Activate()
        Pick(Expand(Tree("tvPcConfig"), "Cfg1: PC cell"))
        Answers.Answer = DialogResult.Yes
        ' Yes confirms the removal, which deletes Cfg1 from disk and from the tree.
        ClickTool("FileRemove")
        Assert.False(Directory.Exists(Path.Combine(PcDir, "Cfg1")))
        Assert.Empty(Expand(Tree("tvPcConfig")).Nodes)
    End Sub

    <Fact>
    Public Sub SetsAndRecallsTheLibraryPath()
        Directory.CreateDirectory(Path.Combine(PcDir, "Other"))
        Activate()
        For Each folder As String In {PcDir, Path.Combine(PcDir, "Other")}
            ' Each chosen folder becomes the PC library path; Settle lets the dialog close before
            ' the next one opens.
            Answers.OnDialog = Sub(f) ChooseFolder(f, folder)
            ClickMenu("Set PC Library Path")
            Settle()
        Next
        ' History holds the newest folder first.
        Assert.Equal({Path.Combine(PcDir, "Other"), PcDir}, History.Take(2))
        Assert.Empty(Expand(Tree("tvPcConfig")).Nodes)
        ' The second entry of the second menu's submenu, which the asserts below show brings PcDir
        ' back as the library path.
        Tree("tvPcConfig").ContextMenu.MenuItems(1).MenuItems(1).PerformClick()
        Assert.Equal("Local Configs: " & PcDir, Tree("tvPcConfig").Nodes(0).Text)
        Assert.Equal("Cfg1: PC cell", Expand(Tree("tvPcConfig")).Nodes(0).Text)
    End Sub
End Class
