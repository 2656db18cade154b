Imports System.IO
Imports System.Reflection
Imports Pproject
Imports TcpGplEdit
Imports EnterpriseDT.Net.Ftp
Imports Xunit

''' <summary>
''' PreciseProject docked in a form and activated the way 010 does (GPLActivate with the project
''' folder, its history, the address, Communications and a logged-in FTPClient), with the user's
''' clicks, menu picks and dialog answers played on it.
''' </summary>
Public Class ProjectPanel
    Implements IDisposable

    Public Shared ReadOnly Disk As String = If(Environment.GetEnvironmentVariable("CONTROLLER_DISK"), "/tmp/controller-disk")
    Public ReadOnly Host As New Form
    Public ReadOnly Pp As New PreciseProject With {.Dock = DockStyle.Fill}
    Public ReadOnly Comm As New Communications
    Public ReadOnly Ftp As New FTPClient
    Public ReadOnly Answers As New ModalAnswerer(DialogResult.Yes)
    Public ReadOnly Dialogs As New Queue(Of Action(Of Form))
    Public ReadOnly Output As New List(Of String)
    Public ReadOnly Edits As New List(Of String)
    Public ReadOnly PcPath As String = Path.Combine(Path.GetTempPath(), "pproject-" & Guid.NewGuid.ToString("N")) & "/"
    Public History(5) As String
    Private ReadOnly connected As Boolean
    Private ReadOnly cleanup As New List(Of String)

    Public Sub New(ByVal connect As Boolean)
        connected = connect
        Directory.CreateDirectory(PcPath)
        Host.Controls.Add(Pp)
        AddHandler Pp.PlOutputInfo, Sub(m, c) Output.Add(m)
        AddHandler Pp.PlFileEditRequest, Sub(f, d, o, dbg, l) Edits.Add(f & "|" & d)
        Answers.OnDialog = Sub(f) If Dialogs.Count > 0 Then Dialogs.Dequeue()(f) Else f.DialogResult = DialogResult.Cancel
        Host.Show()
        If connect Then
            StartStandIns()
            Assert.True(Comm.Connect("127.0.0.1", "1402"))
            Comm.KeepAlive = True
            Ftp.RemoteHost = "127.0.0.1"
            Ftp.Connect()
            Ftp.Login("", "")
        End If
    End Sub

    Public Sub Activate()
        Pp.GPLActivate(PcPath, History, "127.0.0.1", Comm, Ftp, connected)
        Pump()
    End Sub

    Private Shared Sub StartStandIns()
        Dim up As Boolean = True
        For Each port As Integer In {21, 1402, 1403}
            Try
                Using c As New Net.Sockets.TcpClient("127.0.0.1", port)
                End Using
            Catch
                up = False
            End Try
        Next
        If up Then Exit Sub
        Dim repo As String = AppDomain.CurrentDomain.BaseDirectory
        While Not File.Exists(Path.Combine(repo, "GuidanceTools.slnx"))
            repo = Path.GetDirectoryName(repo.TrimEnd("/"c))
        End While
        Process.Start("bash", Path.Combine(repo, "stubs/start-stand-ins.sh")).WaitForExit()
    End Sub

    ' A project folder as the editor writes it: Project.gpr naming Main.gpl, and Main.gpl.
    Public Function MakeProject(ByVal folder As String) As String
        Directory.CreateDirectory(folder)
        Dim name As String = Path.GetFileName(folder)
        File.WriteAllText(Path.Combine(folder, "Project.gpr"), "ProjectBegin" & vbCrLf & "ProjectName=""" & name & """" & vbCrLf &
                          "ProjectStart=""Main""" & vbCrLf & "ProjectSource=""Main.gpl""" & vbCrLf & "ProjectEnd" & vbCrLf)
        File.WriteAllText(Path.Combine(folder, "Main.gpl"), "Module Main" & vbCrLf & "End Module" & vbCrLf)
        Made(folder)
        Return folder
    End Function

    ' Controller folders the test creates or makes the panel create; removed at the end.
    Public Function Made(ByVal folder As String) As String
        cleanup.Add(folder)
        Return folder
    End Function

    Public Function Member(Of T)(ByVal name As String) As T
        Return CType(GetType(PreciseProject).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Pp), T)
    End Function

    Public Sub Menu(ByVal name As String)
        Member(Of MenuItem)(name).PerformClick()
        Pump()
    End Sub

    ' "PC Local/Demo/Main.gpl" in the project tree, each part matched by its start, expanding on the way.
    Public Function Node(ByVal treePath As String, Optional ByVal tree As String = "tvProjects") As TreeNode
        Dim nodes As TreeNodeCollection = Member(Of TreeView)(tree).Nodes
        Dim found As TreeNode = Nothing
        For Each part As String In treePath.Split("/"c)
            found = nodes.Cast(Of TreeNode).FirstOrDefault(Function(n) n.Text.StartsWith(part))
            If found Is Nothing Then Return Nothing
            found.Expand()
            nodes = found.Nodes
        Next
        Return found
    End Function

    ' Presses the mouse on the node and clicks, as the user selects it.
    Public Sub Click(ByVal treePath As String, Optional ByVal tree As String = "tvProjects")
        Dim tv As TreeView = Member(Of TreeView)(tree)
        Dim n As TreeNode = Node(treePath, tree)
        Dim r As Rectangle = n.Bounds
        Raise(tv, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, r.X + 2, r.Y + r.Height \ 2, 0))
        Raise(tv, "OnClick", EventArgs.Empty)
    End Sub

    ' Drags a project node and drops it on a node of a tree (Nothing: the empty part of the tree).
    Public Sub DragDrop(ByVal source As String, ByVal tree As String, ByVal target As String)
        Dim e As DragEventArgs = DragOver(source, tree, target)
        Assert.Equal(DragDropEffects.Copy, e.Effect)
        Raise(Member(Of TreeView)(tree), "OnDragDrop", e)
        Pump()
    End Sub

    ' Drags a project node over a node of a tree (Nothing: the empty part of the tree), and hands on
    ' the drag with the effect that the tree offers there.
    Public Function DragOver(ByVal source As String, ByVal tree As String, ByVal target As String) As DragEventArgs
        Click(source)
        Dim tv As TreeView = Member(Of TreeView)(tree)
        Dim p As Point = tv.PointToScreen(New Point(5, tv.Height - 5))
        If target IsNot Nothing Then
            Dim r As Rectangle = Node(target, tree).Bounds
            p = tv.PointToScreen(New Point(r.X + 2, r.Y + r.Height \ 2))
        End If
        Dim e As New DragEventArgs(New DataObject(Node(source)), 0, p.X, p.Y, DragDropEffects.Copy, DragDropEffects.Copy)
        Raise(tv, "OnDragOver", e)
        Return e
    End Function

    Private Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {e})
    End Sub

    ' What the user does in the next dialog: fill in text boxes ("name=text"), tick radio buttons
    ' or pick a list entry ("name"), then press the button named last.
    Public Sub NextDialog(ByVal ParamArray steps() As String)
        Dialogs.Enqueue(Sub(f)
                            For Each s As String In steps
                                Dim c As Control = f.Controls.Find(s.Split("="c)(0), True)(0)
                                If s.Contains("=") Then
                                    c.Text = s.Substring(s.IndexOf("=") + 1)
                                ElseIf TypeOf c Is RadioButton Then
                                    CType(c, RadioButton).Checked = True
                                Else
                                    CType(c, Button).PerformClick()
                                End If
                            Next
                        End Sub)
    End Sub

    ' The folder the user picks in the folder browser.
    Public Sub NextFolder(ByVal folder As String)
        Dialogs.Enqueue(Sub(f)
                            Member(Of FolderBrowserDialog)("FolderBrowserDialog1").SelectedPath = folder
                            f.DialogResult = DialogResult.OK
                        End Sub)
    End Sub

    Public Shared Sub Pump()
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(5)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Pp.GPLDeactivate()
        Answers.Dispose()
        Host.Dispose()
        If connected Then
            Try
                Comm.DisConnect()
            Catch
            End Try
            Ftp.QuitImmediately()
        End If
        For Each folder As String In cleanup.Append(PcPath)
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
    End Sub
End Class
