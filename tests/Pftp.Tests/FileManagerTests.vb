Imports System.IO
Imports EnterpriseDT.Net.Ftp
Imports Pftp
Imports Xunit

' Drives fileManager as 010 joins it, against the local FTP server on the controller's disk folder.
Public Class FileManagerTests
    Implements IDisposable

    ''' <summary>
    ''' The controller disk folder comes from CONTROLLER_DISK when that variable is set, otherwise
    ''' /tmp/controller-disk. The same path is passed to the FTP server start script, so files
    ''' written here are the files the file manager sees over FTP.
    ''' </summary>
    Private ReadOnly disk As String = If(Environment.GetEnvironmentVariable("CONTROLLER_DISK"), "/tmp/controller-disk")
    Private ReadOnly host As New Form
    Private WithEvents fm As New fileManager
    ''' <summary>
    ''' Both stay Nothing until the matching event fires, which is what the negative tests assert.
    ''' </summary>
    Private edited, removed As String

    ''' <summary>
    ''' xUnit builds a new instance for each fact, so every test gets a freshly started server, a
    ''' new control and a folder holding only a.txt.
    ''' </summary>
    Public Sub New()
        Dim repo As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until File.Exists(Path.Combine(repo, "GuidanceTools.slnx"))
            ' Walks up from the test binary's folder until a folder containing GuidanceTools.slnx
            ' is reached. TrimEnd drops a trailing slash so GetDirectoryName removes a real level:
            ' "/a/b/" becomes "/a/b", then "/a".
            repo = Path.GetDirectoryName(repo.TrimEnd("/"c))
        Loop
        ' WaitForExit makes sure the start script has finished before Connect is called below.
        Process.Start("bash", Path.Combine(repo, "stubs/ftp-server/start.sh") & " " & disk).WaitForExit()
        ' Deleting and recreating flash/pftp undoes whatever an earlier test removed or overwrote,
        ' leaving a.txt with "first text".
        If Directory.Exists(Path.Combine(disk, "flash/pftp")) Then Directory.Delete(Path.Combine(disk, "flash/pftp"), True)
        Directory.CreateDirectory(Path.Combine(disk, "flash/pftp"))
        File.WriteAllText(Path.Combine(disk, "flash/pftp/a.txt"), "first text")
        ' As pEdit.AppActions.vb connects GPLFTP and pEdit.StatusAndBreakpoints.vb activates the file manager with it.
        Dim gplftp As New FTPClient
        gplftp.RemoteHost = "127.0.0.1"
        gplftp.Connect()
        gplftp.Login("", "")
        fm.Dock = DockStyle.Fill
        host.Controls.Add(fm)
        host.Show()
        ' The client is already connected and logged in when it is handed over, and it connects to
        ' the same host address.
        fm.PlActivate("127.0.0.1", "Anonymous", "", True, gplftp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' fm is a child control of host, so disposing the form disposes fm with it.
        host.Dispose()
    End Sub

    Private Sub OnEdit(ByVal fPath As String, ByVal fData As String, ByVal ftype As Integer, ByVal isReadOnly As Boolean, ByVal ProjectList() As String) Handles fm.PlFileEditRequest
        ' Path and text are joined with "=" so a single assert checks both, for example
        ' "flash\pftp\a.txt=first text".
        edited = fPath & "=" & fData
    End Sub

    Private Sub OnRemoved(ByVal fPath As Object) Handles fm.PlFileRemoved
        removed = fPath
    End Sub

    Private ReadOnly Property Tree As TreeView
        Get
            ' The tree is the first TreeView among fm's direct child controls.
            Return fm.Controls.OfType(Of TreeView)().First()
        End Get
    End Property

    ' Expands flash, then flash\pftp, and selects a.txt.
    Private Function SelectFile() As TreeNode
        ' First throws when no node matches, so a missing folder fails the test at this point.
        ' Each level is expanded before its Nodes are searched.
        Dim flash As TreeNode = Tree.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "flash")
        flash.Expand()
        Dim folder As TreeNode = flash.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "pftp")
        folder.Expand()
        ' FullPath joins node texts with the tree's separator, giving "flash\pftp\a.txt".
        Tree.SelectedNode = folder.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = "a.txt")
        Return Tree.SelectedNode
    End Function

    ' Runs answer on the first modal form of type T once the modal loop shows it.
    Private Sub WhenShown(Of T As Form)(ByVal answer As Action(Of T))
        ' A WinForms Timer ticks through the UI message loop, so it still fires while ShowDialog
        ' runs its modal loop. For that reason it must be started before the menu click that
        ' blocks until the dialog closes.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' Only modal forms match, so the modeless host form is never
                                   ' picked, even when T is Form.
                                   Dim f As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(m) m.Modal)
                                   If f Is Nothing Then Exit Sub
                                   ' The timer is stopped before answering, so answer runs exactly
                                   ' once.
                                   timer.Stop()
                                   answer(f)
                               End Sub
        timer.Start()
    End Sub

    Private Sub AnswerMessageBox(ByVal result As DialogResult)
        ' The button is found by text equal to the result's name, for example DialogResult.No
        ' matches "No".
        WhenShown(Of Form)(Sub(f) f.Controls.OfType(Of Button)().First(Function(b) b.Text = result.ToString()).PerformClick())
    End Sub

    Private Sub ClickMenu(ByVal text As String)
        ' PerformClick raises the menu item's Click synchronously, so the action has finished when
        ' this returns.
        Tree.ContextMenu.MenuItems.Cast(Of MenuItem)().First(Function(m) m.Text = text).PerformClick()
    End Sub

    <Fact>
    Public Sub BrowsesTheControllerFoldersFromTheRoot()
        Assert.Contains("flash", Tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        Assert.Equal("flash\pftp\a.txt", SelectFile().FullPath)
    End Sub

    <Fact>
    Public Sub EditRaisesTheRequestWithTheFileText()
        SelectFile()
        ClickMenu("Edit File")
        Assert.Equal("flash\pftp\a.txt=first text", edited)
    End Sub

    <Fact>
    Public Sub MenuAfterARightClickOnTheEmptyAreaDoesNothing()
        SelectFile()
        ' The right click lands at x=5, five pixels above the tree's bottom edge, below the
        ' expanded nodes. OnMouseDown is protected, so reflection is used to raise MouseDown as a
        ' real click would.
        Dim args As New MouseEventArgs(MouseButtons.Right, 1, 5, Tree.Height - 5, 0)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Tree, {args})
        ' After the click on the empty area, none of the three entries may act: no edit event is
        ' raised and the file stays on disk.
        For Each entry As String In {"Edit File", "Preview File", "Remove File"}
            ClickMenu(entry)
        Next
        Assert.Null(edited)
        Assert.True(File.Exists(Path.Combine(disk, "flash/pftp/a.txt")))
    End Sub

    <Fact>
    Public Sub PreviewShowsTheFileInQuickView()
        Dim shown As String = Nothing
        SelectFile()
        ' Registered before the click because Preview blocks until the modal QuickView closes.
        ' q.Close ends that loop so ClickMenu returns.
        WhenShown(Of QuickView)(Sub(q)
                                    shown = q.txtView.Text
                                    q.Close()
                                End Sub)
        ClickMenu("Preview File")
        Assert.Equal("first text", shown)
    End Sub

    <Fact>
    Public Sub RemoveDeletesTheFileAndItsNode()
        Dim node As TreeNode = SelectFile()
        ' The Yes answer is queued before the click that opens the confirmation.
        AnswerMessageBox(DialogResult.Yes)
        ClickMenu("Remove File")
        Assert.False(File.Exists(Path.Combine(disk, "flash/pftp/a.txt")))
        ' A TreeNode removed from its tree has TreeView set to Nothing.
        Assert.Null(node.TreeView)
        Assert.Equal("flash\pftp\a.txt", removed)
    End Sub

    <Fact>
    Public Sub RemoveAnsweredNoKeepsTheFileAndItsNode()
        Dim node As TreeNode = SelectFile()
        AnswerMessageBox(DialogResult.No)
        ClickMenu("Remove File")
        Assert.True(File.Exists(Path.Combine(disk, "flash/pftp/a.txt")))
        Assert.Same(Tree, node.TreeView)
        Assert.Null(removed)
    End Sub

    <Fact>
    Public Sub PutFileSavesTheTextOnTheController()
        ' The path uses the tree's backslash form, and the saved file is expected to end with
        ' Environment.NewLine after the text.
        fm.PlPutFile("flash\pftp\a.txt", "new text")
        Assert.Equal("new text" & Environment.NewLine, File.ReadAllText(Path.Combine(disk, "flash/pftp/a.txt")))
    End Sub
End Class
