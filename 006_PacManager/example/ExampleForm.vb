' Example host of the configuration manager: connects to the controller at 127.0.0.1, hands the
' links to PrecisePacManager and shows the object it selects in a property grid.
Public Class ExampleForm
    Inherits Form

    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to the manager's PlObjectSelected and
    ''' PlDisconnect events.
    ''' </summary>
    Private WithEvents pac As New PacManager.PrecisePacManager
    Private WithEvents grid As New PropertyGrid
    Private comm As New TcpGplEdit.Communications
    Private ftp As New EnterpriseDT.Net.Ftp.FTPClient
    ''' <summary>
    ''' Records whether the links were opened, so that OnFormClosed shuts them only when they are
    ''' up.
    ''' </summary>
    Private connected As Boolean

    Public Sub New(ByVal pcPath As String)
        Text = "PacManager example"
        Size = New Size(720, 540)
        pac.Dock = DockStyle.Left
        pac.Width = 320
        grid.Dock = DockStyle.Fill
        Controls.Add(grid)
        Controls.Add(pac)
        Menu = New MainMenu(New MenuItem() {New MenuItem("New configuration", Sub() pac.GPLCreateNewProject()), _
            New MenuItem("Update definitions", Sub() pac.GPLUpdateDefinitions()), _
            New MenuItem("Motor library", AddressOf ShowMotors)})
        ' The FTP session is opened only after the command link on port 1402 succeeds, and it goes
        ' to the same host with empty credentials.
        connected = comm.Connect("127.0.0.1", "1402")
        If connected Then
            comm.KeepAlive = True
            ftp.RemoteHost = "127.0.0.1"
            ftp.Connect()
            ftp.Login("", "")
        End If
        ' The manager is activated even when the connection failed; the connected flag is passed
        ' so that it receives the link state.
        pac.GPLActivate(Application.StartupPath, pcPath, New String(5) {}, "127.0.0.1", comm, ftp, connected)
    End Sub

    Private Sub pac_PlObjectSelected(ByVal SelObject As Object) Handles pac.PlObjectSelected
        grid.SelectedObject = SelObject
    End Sub

    ''' <summary>
    ''' The grid edits the selected object in place; the manager is then told to update its selected
    ''' node.
    ''' </summary>
    Private Sub grid_PropertyValueChanged(ByVal s As Object, ByVal e As PropertyValueChangedEventArgs) Handles grid.PropertyValueChanged
        pac.GPLUpdateSelectedNode(True)
    End Sub

    ''' <summary>
    ''' Clearing connected keeps OnFormClosed from closing links that are already shut.
    ''' </summary>
    Private Sub pac_PlDisconnect() Handles pac.PlDisconnect
        comm.DisConnect()
        ftp.QuitImmediately()
        connected = False
        pac.GPLDeactivate()
    End Sub

    Private Sub ShowMotors(ByVal sender As Object, ByVal e As EventArgs)
        Dim motors(), paths(), descs() As String
        ' Fills three parallel arrays; names and descriptions are paired by index, for example
        ' motors(0) with descs(0).
        pac.GPLGetMotorList(motors, paths, descs)
        Dim s As String = ""
        For i As Integer = 0 To motors.Length - 1
            s &= motors(i) & ": " & descs(i) & vbCrLf
        Next
        MessageBox.Show(s, "Motor library")
    End Sub

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        ' In a single-line If, both statements after Then run only when connected is True.
        If connected Then comm.DisConnect() : ftp.QuitImmediately()
        MyBase.OnFormClosed(e)
    End Sub
End Class

Module Program
    ' The argument is the PC folder holding configurations; default is the current folder.
    Sub Main(ByVal args() As String)
        Application.Run(New ExampleForm(If(args.Length > 0, args(0), IO.Directory.GetCurrentDirectory)))
    End Sub
End Module
