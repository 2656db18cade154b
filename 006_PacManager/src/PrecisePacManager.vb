' Manages machine configuration sets stored as .pac files in two tree views. One tree shows
' folders under the local project path; the other shows the controller's /flash/config/ folder,
' reached through the connection objects kept in ProjectModuleMain. GPLActivate stores the host's
' paths, history and connections in that module's shared fields and rebuilds both trees; file
' contents are then read and written through ProjectModuleMain.GetFile and PutFile, with a
' Resource value choosing PC or controller. Trees fill lazily: unless isCopyActive is set, an
' expand clears a node's children and rebuilds them from the files. Controller, robot and motor
' nodes carry a TvTagID pointing to one shared ControllerDef, so edits through any node land in
' the same object. Those edits set isModified flags, which drive the modified icons and decide
' which files GPLSaveConfiguration writes back.
Imports TcpGplEdit.Communications
Imports System.Windows.Forms.MenuItem
Imports EnterpriseDT.Net.Ftp
Imports System.IO

Public Class PrecisePacManager
    ''' <summary>
    ''' ToolBar1_ButtonClick turns a button's Tag text into one of these values with Enum.Parse, so
    ''' a button tag must spell a member name exactly. Menu, keyboard and drag handlers pass values
    ''' straight to ExecuteAppAction.
    ''' </summary>
    Private Enum AppAction
        FileRefresh
        FileEdit                'Edit the selected File
        FileNewItem             'Create a new item (motor config) and add to selected configuration
        FileRemove              'Delete the selected node from PC or flash
        FileNewConfiguration    'Create a new Configuration
        FileLoadConfiguration   'Load configuration to memory
        FileCopyConfiguration   'Copy Selected configuration to flash/configs
        FileProperties          'Show properties of Controller/project configuration
        FileSetProjectPath      'Set the path for your PC project
        FileSetProjectPathHistory 'Open the project with the path in MenuItem.text
        FileImportMotor
        FileExportMotor
        FileSaveConfiguration
        FileUpdatePadDef
        FileSaveMemory
        MemorySaveFlash
        MemorySavePC
    End Enum

#Region "Events"
    Public Event PlFileCloseRequest(ByVal sFile As String, ByVal origin As Integer, ByVal isDebug As Boolean, ByRef Stt As Boolean)
    Public Event PlSelectProjectRequest(ByVal ProjectName As String)
    Public Event PlDisconnect()
    ''' <summary>
    ''' Carries the current project path and the whole history array after the history changes or a
    ''' history entry is opened.
    ''' </summary>
    Public Event PlHistory(ByVal PrimaryFolder As String, ByVal FolderHistory() As String)
    ''' <summary>
    ''' Raised with the ControllerDef, RobotDef or MotorDef behind a selected node. It is raised
    ''' with Nothing whenever there is no object to show, for example after the trees are rebuilt.
    ''' </summary>
    Public Event PlObjectSelected(ByVal SelObject As Object)
    Public Event PlFileEditRequest(ByVal sFile As String, ByVal fData As String, ByVal origin As Integer, ByVal isDebug As Boolean, ByVal projectList() As String)
    Public Event PlOutputInfo(ByVal Message As String, ByVal Clear As Boolean)
    Public Event PlNodeSelected(ByVal selNode As TreeNode)
    Public Event PlSaveAll(ByRef Cancel As Boolean)
    Public Event PlLoadedProjects(ByVal LoadedProjects() As String)
    Public Event plProjectUnloaded(ByVal ProjectName As String)
    ''' <summary>
    ''' Raised by BuildTreeView when a controller-side node is expanded while
    ''' ProjectModuleMain.isConnected is False.
    ''' </summary>
    Public Event PlComErr()
#End Region

    ''' <summary>
    ''' This variable is to attach a MessageLabel that can be called to display something on the treeview
    ''' during long load or initializing actions
    ''' </summary>
    Dim StandBy As New Label
    Dim StandByPopup As New dlgStatus
    ''' <summary>
    ''' While True, the expand, click, double-click and drag handlers return at once, and expands
    ''' are cancelled. GPLActivate and a failed toolbar action set it back to False.
    ''' </summary>
    Dim isCopyActive As Boolean = False

    ''' <summary>
    ''' initControl runs straight after the designer setup, so both trees are first built from
    ''' whatever ProjectModuleMain holds before GPLActivate is ever called.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        initControl()

    End Sub
    ''' <summary>
    ''' Stores the host's settings in ProjectModuleMain's shared fields, which all other methods
    ''' here read. It then rebuilds the trees and starts the keep-alive timer when connected. When
    ''' isConn is False the timer is left in whatever state it already had.
    ''' </summary>
    Public Sub GPLActivate(ByVal AppDir As String, _
                           ByVal pcPrPath As String, _
                           ByVal pcPrHistory() As String, _
                           ByVal ipAddr As String, _
                           ByRef gCom As TcpGplEdit.Communications, _
                           ByVal fCom As EnterpriseDT.Net.Ftp.FTPClient, _
                           ByVal isConn As Boolean)
        ' These assignments must come before initControl, because InitTreeview reads PCProjectPath
        ' and isConnected, and initControl writes into PcProjectHistory.
        ProjectModuleMain.PCProjectPath = pcPrPath
        ProjectModuleMain.PcProjectHistory = pcPrHistory
        ProjectModuleMain.PcAppDir = AppDir
        ProjectModuleMain.isConnected = isConn
        ProjectModuleMain.ipAddress = ipAddr
        ProjectModuleMain.GPLcomm = gCom
        ProjectModuleMain.ftp = fCom
        Me.initControl()
        If ProjectModuleMain.isConnected Then
            TimerKeepAlive.Enabled = True
        End If
        isCopyActive = False
    End Sub
    ''' <summary>
    ''' Marks the link as down and stops the keep-alive timer. The rebuild then hides the memory
    ''' panel and leaves the flash tree empty, and the host is told that nothing is selected.
    ''' </summary>
    Public Sub GPLDeactivate()
        ProjectModuleMain.isConnected = False
        TimerKeepAlive.Enabled = False
        Me.initControl()
        RaiseEvent PlObjectSelected(Nothing)
    End Sub
    ''' <summary>
    ''' GetFile fills pData through its ByRef argument; origin is passed on unchanged as the
    ''' Resource number.
    ''' </summary>
    Public Function GPLGetFile(ByVal origin As Integer, ByVal filePath As String) As String
        Dim pData As String
        ProjectModuleMain.GetFile(origin, filePath, pData)
        Return pData
    End Function

    ''' <summary>
    ''' Save the configuration of the node as .pac files
    ''' </summary>
    Public Sub GPLSaveConfiguration(ByVal TNode As TreeNode)
        ' TNode must be a controller, robot or motor node. Its tag must carry a ControllerDef,
        ' because the tag's Path and ResourceType pick the folder and the destination, so one
        ' routine saves to a PC folder or to flash. Only files whose objects are flagged as
        ' modified are written: first controller.pac, then robot0N.pac for each robot.
        Dim TvTag As TvTagID
        Dim RootPath As String
        If TNode Is Nothing Then Exit Sub
        Dim sFile As String, FileData As String, sExt As String

        TvTag = CType(TNode.Tag, TvTagID)
        RootPath = TvTag.Path
        ' Check Controller Data files
        FileData = TvTag.Controller.controllerPAC.EncodeData
        sFile = "controller.pac"
        Dim tvResourceType As Resource = TvTag.ResourceType

        ' CType between the two enums converts by numeric value, so Resource and ResourceDest must
        ' use the same numbers for PC and remote. GPLSaveFiles shows an error itself and returns
        ' False, and the flag then stays set.
        If TvTag.Controller.isModified Then
            ' CType between the two enums converts by numeric value, so Resource and ResourceDest
            ' must use the same numbers for PC and remote.
            ' GPLSaveFiles shows an error itself and returns False, and the flag then stays set.
            If GPLSaveFiles(CType(tvResourceType, ResourceDest), RootPath, sFile, FileData) Then TvTag.Controller.isModified = False
        End If

        'Check Robot Data files
        For Each RobDef As RobotDef In TvTag.Controller.RobotPacArray
            'Merge the Motordefinitions back into Robots
            For Each MotDef As MotorDef In RobDef.MotorPacArray
                ' Motor edits have no file of their own; each modified motor is merged into its
                ' robot, and that marks the robot as modified. For example, an edit to motor 3 of
                ' robot 2 runs MergeMotorDef(robot 2, 3) and makes the loop write robot02.pac. The
                ' motor flag is cleared before the write, so if the write fails, only the robot
                ' flag keeps the change pending.
                If MotDef.IsModified Then
                    MotDef.MergeMotorDef(RobDef, MotDef.MotorNumber)
                    MotDef.IsModified = False
                    RobDef.isModified = True
                End If
            Next
            ' Check if RobotDef is Modified
            If RobDef.isModified Then
                ' Follows the same robot0N pattern that BuildTreeView reads, e.g. RobotNum 2 gives
                ' "robot02.pac".
                sFile = "robot0" & RobDef.RobotNum.ToString & ".pac"
                FileData = RobDef.RobotPAC.EncodeData
                If GPLSaveFiles(CType(tvResourceType, ResourceDest), RootPath, sFile, FileData) Then RobDef.isModified = False
            End If
        Next
    End Sub
    ''' <summary>
    ''' Writes one file and reports success as a Boolean. A remote destination is refused up front
    ''' with a message when the communication link is not active, so no FTP write is attempted.
    ''' </summary>
    Public Function GPLSaveFiles(ByVal Mode As ResourceDest, ByVal sPath As String, ByVal sFile As String, ByVal fData As String) As Boolean
        If Mode = ResourceDest.RemoteConfig AndAlso Not (GPLcomm.IsActive) Then
            MessageBox.Show("GDE is not able to save this file because it is not connected to the controller.", "Connection not available", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End If
        ' Errors are shown here and not passed on; the result tells callers whether the file was
        ' written.
        Try
            ProjectModuleMain.PutFile(Mode, sPath, sFile, fData)
        Catch ex As Exception
            MessageBox.Show(ex.Message & ": " & ex.Source, "File Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Builds a new controller configuration on flash from the templates in the application's
    ''' Library\DefaultConfig folder. It first deletes every .pac file in /flash/config/. It then
    ''' writes controller.pac, robot0N.pac and calib0N.pac for each robot in config, and finally
    ''' diomotion01.pac and gpl_vars.pac. The status dialog is updated between steps, and the tree
    ''' is rebuilt at the end to show the new content.
    ''' </summary>
    Public Function GPLBuildConfiguration(ByVal config As ConfigDef) As Integer

        Dim dlg As New dlgStatus
        Dim aFile As String
        Dim fList() As String

        ' The dialog is shown modeless with the parent form as owner, so it stays above that form
        ' while the work runs on the UI thread.
        dlg.SetStatus = "Please Stand By ..."
        dlg.Owner = Me.ParentForm
        dlg.Show()

        Dim sPath As String, FileData As String, sExt() As String, j As Integer
        Dim kMod As Integer = 0
        Try
            sPath = "/flash/config/"
            fList = ProjectModuleMain.GetFldFileDirectory(sPath)
            For Each aFile In fList
                ' A Nothing entry ends the listing walk; entries after it are not looked at.
                If aFile Is Nothing Then
                    Exit For
                End If
                ' Only the part after the first dot is tested, e.g. "robot01.pac" splits into
                ' {"robot01","pac"} and is removed. A name with no dot has one part and is
                ' skipped.
                sExt = aFile.Split(".")
                If sExt.Length > 1 Then
                    If sExt(1).ToLower = "pac" Then
                        dlg.SetStatus = "Removing File: " & sPath & aFile
                        ' DoEvents lets the status dialog repaint between the remote deletes.
                        Application.DoEvents()
                        ProjectModuleMain.FtpRemoveFile(sPath & aFile, False)
                    End If
                End If
            Next
            ' Start processing
            Dim aCont As ControllerDef
            Dim aRobot As RobotDef
            ' Process Controller PAC file
            aCont = New ControllerDef
            ' sPath now points at the template folder and keeps that value for the robot, calib,
            ' diomotion and gpl_vars templates read below.
            sPath = ProjectModuleMain.PcAppDir & "\Library\DefaultConfig\"
            ProjectModuleMain.GetFile(Resource.PClocal, sPath & "controller.pac", FileData)
            ' When the template is empty, the file written below is the encoding of a new,
            ' undecoded ControllerDef.
            If FileData.Length > 0 Then
                Dim Result As Boolean = aCont.controllerPAC.DecodeData(FileData)
                ' A template that fails to decode ends the build with no message and no tree
                ' rebuild; the .pac files already removed from flash stay removed.
                If Result = False Then dlg.Close() : Exit Function
                aCont.ControllerName = config.ControllerName
                For kMod = 0 To config.numRob - 1
                    ' Data ID 116 is set once per robot index, from config.kMod.
                    aCont.controllerPAC.SetPdbNum(116, kMod, config.kMod(kMod))
                Next
            End If
            dlg.SetStatus = "Writing File: \flash\config\controller.pac"
            FileData = aCont.controllerPAC.EncodeData
            ProjectModuleMain.PutFile(Resource.RemoteConfig, "\flash\config\", "controller.pac", FileData)

            ' cntAx is the running axis number across robots. With robot 1 at 4 axes, its channels
            ' become 1..4 (j + 1 for j = 0..3); cntAx then rises to 5, so robot 2's first axis
            ' gets channel 5.
            Dim cntAx As Integer = 1
            For kMod = 0 To config.numRob - 1
                Dim aModel As RobotDef = New RobotDef
                ' Every robot starts from the same robot01.pac template, whatever its index.
                ProjectModuleMain.GetFile(Resource.PClocal, sPath & "robot01.pac", FileData)
                If FileData.Length > 0 Then
                    Dim Result As Boolean = aModel.RobotPAC.DecodeData(FileData)
                    If Result = False Then dlg.Close() : Exit Function
                    aModel.RobotName = config.robotName(kMod)
                    aModel.RobotPAC.SetPdbNum(2000, 0, config.nAxes(kMod))
                    aModel.RobotPAC.SetPdbNum(2003, 0, config.AxisMask(kMod))
                    aModel.RobotPAC.SetPdbNum(10008, 0, -1)
                    For j = 0 To config.nAxes(kMod) - 1
                        aModel.RobotPAC.SetPdbNum(10028, j, j + cntAx)
                        aModel.RobotPAC.SetPdbNum(10026, j, j + cntAx)
                        ' Chr(34) wraps the name in double quotes, e.g. "ServoMotor 1" with the
                        ' quotes stored. GPLGetMotorList trims these quotes when it reads data ID
                        ' 2012 back.
                        Dim aName As String = Chr(34) & "ServoMotor " & (j + 1) & Chr(34)
                        aModel.RobotPAC.SetPdbNumS(2012, j, aName)
                        ' Check if Motor config imported
                        If config.motorImportPath(kMod, j).Length > 0 Then
                            Dim mot As New PacFileObject
                            ProjectModuleMain.GetFile(Resource.PClocal, config.motorImportPath(kMod, j), FileData)
                            Result = mot.DecodeData(FileData)

                            For Each dID As DataID In mot.DataIDs
                                Select Case dID.DataID
                                    ' Filter out the following DataID's from imported Motor Definitions
                                    Case 2010, 2305, 2803, 2804, 2805, 2807
                                    Case 10021, 10025, 10026, 10028, 10029, 10031
                                    Case 10105, 10106, 10107, 10122, 10123, 10124
                                    Case 10211, 10212, 10213, 10216, 10610, 10625, 10675
                                    Case Else
                                        ' IDs of zero or below are never copied, so entries such
                                        ' as the -1000 description text stay out of the robot
                                        ' file.
                                        If dID.DataID > 0 Then
                                            If dID.DataType = DataIDDef.PType.Pstring Then
                                                aModel.RobotPAC.SetPdbNumS(dID.DataID, j, dID.IdData)
                                            Else
                                                ' Numbers are parsed with the invariant culture, so
                                                ' "1.5" is read the same on any PC locale. Text that
                                                ' is not a number throws, and the outer handler then
                                                ' closes the dialog and shows the error.
                                                aModel.RobotPAC.SetPdbNum(dID.DataID, j, Single.Parse(dID.IdData, Globalization.CultureInfo.InvariantCulture))
                                            End If
                                        End If
                                End Select
                            Next
                        End If
                    Next
                    cntAx += config.nAxes(kMod)
                    ' In VB, + binds tighter than &, so kMod = 0 gives "robot01.pac" and kMod = 1
                    ' gives "robot02.pac".
                    dlg.SetStatus = "Writing File: \flash\config\robot0" & kMod + 1 & ".pac"
                    FileData = aModel.RobotPAC.EncodeData
                    ' The robot file is written only inside the template check, so an empty
                    ' robot01.pac template means no robot files are written. The calib file below
                    ' is still written either way.
                    ProjectModuleMain.PutFile(Resource.RemoteConfig, "\flash\config\", "robot0" & kMod + 1 & ".pac", FileData)
                End If
                ' The calib template is copied unchanged for every robot and only renamed
                ' calib0N.pac.
                ProjectModuleMain.GetFile(Resource.PClocal, sPath & "calib01.pac", FileData)

                dlg.SetStatus = "Writing File: \flash\config\calib0" & kMod + 1 & ".pac"
                ProjectModuleMain.PutFile(Resource.RemoteConfig, "\flash\config\", "calib0" & kMod + 1 & ".pac", FileData)
            Next

            ' The diomotion and gpl_vars templates are copied once, unchanged, whatever the number
            ' of robots.
            ProjectModuleMain.GetFile(Resource.PClocal, sPath & "diomotion01.pac", FileData)

            dlg.SetStatus = "Writing File: \flash\config\diomotion01.pac"
            ProjectModuleMain.PutFile(Resource.RemoteConfig, "\flash\config\", "diomotion01.pac", FileData)

            ProjectModuleMain.GetFile(Resource.PClocal, sPath & "gpl_vars.pac", FileData)

            dlg.SetStatus = "Writing File: \flash\config\gpl_vars.pac"
            ProjectModuleMain.PutFile(Resource.RemoteConfig, "\flash\config\", "gpl_vars.pac", FileData)
            dlg.Close()
            InitTreeview()
        Catch Ex As Exception
            dlg.Close()
            MessageBox.Show(Ex.Message, "Error Creating Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function
    Public Function GPLGetLoadedProjects() As String()
        Return getLoadedProjects()
    End Function

    ''' <summary>
    ''' Paths are built from the node texts. For a PC node the result is PCProjectPath, the parent
    ''' node's text, a backslash and the node's text joined together.
    ''' </summary>
    Public Function xxxPlGetSelectedPath() As String
        Dim origin As Resource
        Dim TreeNode As TreeNode

        ' The PC tree's selection takes priority over the flash tree's.
        If Not (Me.tvPcConfig.SelectedNode Is Nothing) Then
            TreeNode = Me.tvPcConfig.SelectedNode
        Else
            TreeNode = Me.tvFlashConfig.SelectedNode
        End If

        If TreeNode Is Nothing Then Return ""
        origin = CType(TreeNode.Tag, Integer)

        Select Case origin
            Case Resource.PClocal
                Dim ProjectPath As String = TreeNode.Parent.Text
                Dim FilePath As String = PCProjectPath & ProjectPath & "\" & TreeNode.Text
                Return FilePath
            Case Resource.RemoteConfig
                Dim ProjectPath As String = TreeNode.Parent.Text
        End Select
    End Function
    ''' <summary>
    ''' Runs the same action as the toolbar, so the new configuration is based on whatever node is
    ''' currently selected.
    ''' </summary>
    Public Sub GPLCreateNewProject()
        ExecuteAppAction(AppAction.FileNewConfiguration)
    End Sub
    ''' <summary>
    ''' Copies every .pad file from the controller's /ROMDISK/config/ folder into the application
    ''' folder. It then rebuilds the lookup table so the new definitions are used right away. It
    ''' does nothing while disconnected.
    ''' </summary>
    Public Sub GPLUpdateDefinitions()
        If Not (ProjectModuleMain.isConnected) Then Exit Sub
        Dim aFile As String
        Dim fList() As String
        Dim sPath As String = "/ROMDISK/config/"
        Dim sExt() As String
        Dim FileData As String
        fList = ProjectModuleMain.GetFldFileDirectory(sPath)
        For Each aFile In fList
            If aFile Is Nothing Then
                Exit For
            End If
            sExt = aFile.Split(".")
            If sExt.Length > 1 Then
                If sExt(1).ToLower = "pad" Then
                    ProjectModuleMain.GetFile(ProjectModuleMain.Resource.RemoteConfig, sPath & aFile, FileData)
                    ProjectModuleMain.PutFile(ProjectModuleMain.Resource.PClocal, ProjectModuleMain.PcAppDir & "\", aFile, FileData)
                End If
            End If
        Next
        ' BuildDataIDLUT reads every *.pad in PcAppDir, so the files just copied take part in the
        ' rebuild.
        Me.BuildDataIDLUT()
    End Sub
    ''' <summary>
    ''' Returns three parallel arrays of equal length from the .mdef files in
    ''' Library\MotorDefinitions: index j of each describes the same file. The name comes from data
    ''' ID 2012 and the description from -1000, both with quotes trimmed. Paths holds full paths. An
    ''' empty folder gives zero-length arrays, since Dim x(-1) creates an empty array.
    ''' </summary>
    Public Sub GPLGetMotorList(ByRef Motors() As String, ByRef Paths() As String, ByRef Descs() As String)
        Dim FileData As String
        Dim cnt As Integer = 0
        Dim sPath As String = ProjectModuleMain.PcAppDir & "\Library\MotorDefinitions\"
        Dim FileList() As String = ProjectModuleMain.GetPcFileList("*.mdef", sPath)
        Dim motorList(FileList.Length - 1) As String
        Dim DescList(FileList.Length - 1) As String
        For j As Integer = 0 To FileList.Length - 1
            ProjectModuleMain.GetFile(Resource.PClocal, sPath & FileList(j), FileData)
            Dim pacFile As New PacFileObject
            pacFile.DecodeData(FileData)
            motorList(j) = pacFile.GetPdbNumS(2012, 0, 0).Trim(Chr(34))
            DescList(j) = pacFile.GetPdbNumS(-1000, 0, 0).Trim(Chr(34))
            ' Fallback texts keep the caller from getting empty entries when a definition has no
            ' description or no name.
            If DescList(j).Length = 0 Then
                DescList(j) = "No information available"
            End If
            If motorList(j).Length = 0 Then
                motorList(j) = "unknown"
            End If
            ' FileList is reused to hold full paths once its file name has been read.
            FileList(j) = sPath & FileList(j)
        Next
        Motors = motorList
        Paths = FileList
        Descs = DescList
    End Sub
    ''' <summary>
    ''' Downloads every .pac file in /flash/config/ into DestPath and asks before overwriting each
    ''' file that already exists. Answering No skips only that one file. It does nothing while
    ''' disconnected.
    ''' </summary>
    Public Sub GPLBackupConfig(ByVal DestPath As String)
        If Not (ProjectModuleMain.isConnected) Then Exit Sub
        Dim dlg As New dlgStatus
        Dim aFile As String
        Dim fList() As String
        dlg.SetStatus = "Please Stand By ..."
        dlg.Owner = Me.ParentForm
        Application.DoEvents()
        Try
            dlg.Show()
            Dim sPath As String = "/flash/config/"
            fList = ProjectModuleMain.GetFldFileDirectory(sPath)
            Dim FileData As String
            Dim sExt() As String
            For Each aFile In fList
                If aFile Is Nothing Then
                    Exit For
                End If
                sExt = aFile.Split(".")
                If sExt.Length > 1 Then
                    If sExt(1).ToLower = "pac" Then
                        dlg.SetStatus = "Retieve File: " & sPath & aFile
                        Application.DoEvents()
                        ProjectModuleMain.GetFile(Resource.RemoteConfig, sPath & aFile, FileData)
                        dlg.SetStatus = "Saving File: " & DestPath & "\" & aFile
                        Application.DoEvents()
                        If File.Exists(DestPath & "\" & aFile) Then
                            Dim msg As String = "The file: '" & aFile & "' already exist in the destination." & vbCrLf
                            msg &= "Do you want to continue and overwrite the file?"
                            If MessageBox.Show(msg, "Overwrite File?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                                ProjectModuleMain.PutFile(Resource.PClocal, DestPath & "\", aFile, FileData)
                            End If
                        Else
                            ProjectModuleMain.PutFile(Resource.PClocal, DestPath & "\", aFile, FileData)
                        End If
                    End If
                End If
            Next
            dlg.Close()
        Catch Ex As Exception
            dlg.Close()
            MessageBox.Show(Ex.Message, "Error Backing Up Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Removes a local configuration folder. It acts only on a controller node selected in the PC
    ''' tree; remote nodes and robot or motor nodes are ignored. It asks for confirmation, deletes
    ''' the folder's listed files and then the folder itself, and rebuilds the tree whether or not
    ''' the delete succeeded.
    ''' </summary>
    Private Sub GplRemoveConfiguration()
        If (Me.tvPcConfig.SelectedNode Is Nothing) Then Exit Sub
        Dim selTag As ProjectModuleMain.TvTagID = CType(Me.tvPcConfig.SelectedNode.Tag, ProjectModuleMain.TvTagID)
        If selTag.ResourceType = Resource.RemoteConfig Then Exit Sub

        If selTag.NodeType = NodeType.Controller Then
            Dim sMsg As String
            sMsg = "You are about to remove the configuration stored in" & ControlChars.CrLf
            sMsg &= selTag.Path & ControlChars.CrLf
            sMsg &= "Do you want to continue?"
            If MessageBox.Show(sMsg, "Remove Configuration?", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.No Then Exit Sub

            Dim dlg As New dlgStatus
            Dim aFile As String
            Dim fList() As String


            dlg.Owner = Me.ParentForm
            dlg.SetStatus = "Please Stand By ..."
            Try
                dlg.Show()
                ' Start processing
                fList = ProjectModuleMain.GetFileDirectory(Resource.PClocal, selTag.Path)
                For Each aFile In fList
                    If aFile Is Nothing Then
                        Exit For
                    End If
                    ' Controller node paths end in a backslash (BuildTreeView stores fldr & "\"),
                    ' so plain concatenation gives the full file path.
                    System.IO.File.Delete(selTag.Path & aFile)
                Next
                ' Directory.Delete without the recursive flag throws if anything is still in the
                ' folder; the handler below then shows that error.
                System.IO.Directory.Delete(selTag.Path)
                dlg.Close()
            Catch Ex As Exception
                dlg.Close()
                MessageBox.Show(Ex.Message, "Error Removing Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            InitTreeview()
        End If

    End Sub
    ''' <summary>
    ''' Uploads a PC configuration to the controller after a Yes from the user. It then asks whether
    ''' to disconnect, because the new files take effect only after a reboot. The disconnect itself
    ''' is left to whoever handles PlDisconnect.
    ''' </summary>
    Private Sub copyConfigFromPC(ByVal TagObject As ProjectModuleMain.TvTagID)
        Dim sMsg As String
        Dim rslt1 As DialogResult
        Dim rslt2 As DialogResult

        sMsg = "You are about to transfer the configuration from " & ControlChars.CrLf
        sMsg &= TagObject.Path & ControlChars.CrLf
        sMsg &= "to the Guidance Controller. This operation will overwrite the current configuration." & vbCrLf & vbCrLf
        sMsg &= "Do you want to continue?"
        rslt1 = MessageBox.Show(sMsg, "Copy configuration to Guidance Controller?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If rslt1 = DialogResult.Yes Then
            GPLRestoreConfig(TagObject.Path)
            sMsg = "It is required to reboot the Guidance Controller for the" & vbCrLf
            sMsg &= "changes to take affect." & vbCrLf & vbCrLf
            sMsg &= "Would you like to disconnect now?"
            rslt2 = MessageBox.Show(sMsg, "Disconnect?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If rslt2 = DialogResult.Yes Then
                RaiseEvent PlDisconnect()
                sMsg = "You can now reboot the controller."
                MessageBox.Show(sMsg, "Reboot Controller", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Downloads the controller configuration into a folder the user picks, starting from the
    ''' project path. Cancelling either dialog stops before anything is read.
    ''' </summary>
    Private Sub copyConfigFromFlash(ByVal TagObject As ProjectModuleMain.TvTagID)
        Dim sMsg As String
        Dim rslt1 As DialogResult
        sMsg = "You are about to transfer the configuration from " & vbCrLf
        sMsg &= "the Guidance Controller to the local PC hard drive." & vbCrLf
        sMsg &= "Do you want to continue?"
        rslt1 = MessageBox.Show(sMsg, "Copy configuration to PC", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If rslt1 = DialogResult.No Then Exit Sub

        ' Let GPL backup configuration
        FolderBrowserDialog1.Description = "Please browse or create new folder to store configuration in."
        FolderBrowserDialog1.SelectedPath = PCProjectPath
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            GPLBackupConfig(FolderBrowserDialog1.SelectedPath)
        End If

    End Sub
    ''' <summary>
    ''' Replaces the flash configuration: it deletes every .pac in /flash/config/, then uploads
    ''' every .pac in SrcPath. It returns at once when the communication link is not active. The
    ''' tree is rebuilt after success and after failure alike.
    ''' </summary>
    Public Sub GPLRestoreConfig(ByVal SrcPath As String)
        If Not (GPLcomm.IsActive) Then Exit Sub
        Dim dlg As New dlgStatus

        dlg.Owner = Me.ParentForm
        dlg.SetStatus = "Please Stand By ..."
        Try
            dlg.Show()
            ' Start processing
            Dim sExt() As String
            Dim aFile As String
            Dim fList() As String
            Dim sPath As String = "/flash/config/"
            fList = ProjectModuleMain.GetFldFileDirectory(sPath)

            ' The deletes finish before any upload starts, so a flash file with no counterpart in
            ' SrcPath does not survive the restore.
            For Each aFile In fList
                If aFile Is Nothing Then
                    Exit For
                End If
                sExt = aFile.Split(".")
                If sExt.Length > 1 Then
                    If sExt(1).ToLower = "pac" Then
                        dlg.SetStatus = "Removing File: " & sPath & aFile
                        Application.DoEvents()
                        ProjectModuleMain.FtpRemoveFile(sPath & aFile, False)
                    End If
                End If
            Next
            ' Upload file to flash
            Dim FileData As String
            fList = ProjectModuleMain.GetFileDirectory(Resource.PClocal, SrcPath)
            For Each aFile In fList
                If aFile Is Nothing Then
                    Exit For
                End If
                sExt = aFile.Split(".")
                If sExt.Length > 1 Then
                    If sExt(1).ToLower = "pac" Then
                        dlg.SetStatus = "Retieve File: " & SrcPath & aFile
                        ProjectModuleMain.GetFile(Resource.PClocal, SrcPath & "\" & aFile, FileData)
                        dlg.SetStatus = "Writting File: flash/config/" & aFile
                        ProjectModuleMain.PutFile(Resource.RemoteConfig, "flash/config/", aFile, FileData)
                    End If
                End If
            Next

            dlg.Close()
        Catch Ex As Exception
            dlg.Close()
            MessageBox.Show(Ex.Message, "Error Restoring Configuration", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        InitTreeview()
    End Sub
    ''' <summary>
    ''' Marks the model object behind the selected node as modified and refreshes that node's icon.
    ''' When both trees have a selection, the PC tree wins because it is checked last. With
    ''' IsModified False, only the icon is refreshed; no flag is cleared.
    ''' </summary>
    Public Sub GPLUpdateSelectedNode(ByVal IsModified As Boolean)
        Dim SelNode As TreeNode
        If Not (Me.tvFlashConfig.SelectedNode Is Nothing) Then
            SelNode = Me.tvFlashConfig.SelectedNode
        End If
        If Not (Me.tvPcConfig.SelectedNode Is Nothing) Then
            SelNode = Me.tvPcConfig.SelectedNode
        End If
        If SelNode Is Nothing Then Exit Sub

        ' Set Modified state
        If IsModified Then
            Dim tvTag As ProjectModuleMain.TvTagID = CType(SelNode.Tag, ProjectModuleMain.TvTagID)
            Select Case tvTag.NodeType
                Case NodeType.Controller
                    tvTag.Controller.isModified = True
                Case NodeType.Robot
                    ' Robots are matched by RobotNum, not by position in RobotPacArray.
                    For Each RobDef As RobotDef In tvTag.Controller.RobotPacArray
                        If RobDef.RobotNum = tvTag.RobNum Then
                            RobDef.isModified = True
                            Exit For
                        End If
                    Next
                Case NodeType.Motor
                    For Each RobDef As RobotDef In tvTag.Controller.RobotPacArray
                        If RobDef.RobotNum = tvTag.RobNum Then
                            For Each MotorDef As MotorDef In RobDef.MotorPacArray
                                If MotorDef.MotorNumber = tvTag.MotorNum Then
                                    MotorDef.IsModified = True
                                    Exit For
                                End If
                            Next
                            Exit For
                        End If
                    Next
            End Select
        End If

        UpdateTreenode(SelNode)
    End Sub

    ''' <summary>
    ''' Rebuilds the trees, then turns the first six history slots that are Nothing into empty
    ''' strings. Later calls to .Length and ToLower on those slots then never see Nothing.
    ''' PcProjectHistory must therefore have at least six elements.
    ''' </summary>
    Private Sub initControl()
        InitTreeview()
        For j As Integer = 0 To 5
            If PcProjectHistory(j) Is Nothing Then PcProjectHistory(j) = ""
        Next
        setConditionals(tvPcConfig.SelectedNode, True)
        BuildDataIDLUT()

    End Sub
    ''' <summary>
    ''' Clears PacDefLUT and refills it with one PacFileDefObject per .pad file in the application
    ''' folder, each tagged with its file name. A failure shows a message and stops the loop; the
    ''' entries loaded before it stay in the table.
    ''' </summary>
    Private Sub BuildDataIDLUT()
        ' Rebuild DataID Look Up table
        Try
            Dim aFile As String
            Dim fList() As String
            fList = ProjectModuleMain.GetPcFileList("*.pad", PcAppDir)
            Dim fData As String
            PacDefLUT.Clear()
            For Each aFile In fList
                ProjectModuleMain.GetFile(Resource.PClocal, PcAppDir & "\" & aFile, fData)
                Dim pacDef As New PacFileDefObject
                pacDef.DecodeData(fData)
                pacDef.FileName = aFile
                PacDefLUT.Add(pacDef)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Loading Table Definition", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds both trees from scratch. The PC tree gets one root node for the project path, with
    ''' a placeholder child so it can be expanded. When connected, the flash tree gets one
    ''' controller node read from /flash/config/controller.pac, added only if that file decodes. All
    ''' earlier nodes and their tags are dropped, so the host is told that nothing is selected.
    ''' </summary>
    Private Sub InitTreeview()
        tvPcConfig.BeginUpdate()
        tvPcConfig.Nodes.Clear()
        tvFlashConfig.Nodes.Clear()
        Dim pNode1 As New TreeNode
        ' The placeholder only gives the root an expand button; BuildTreeView removes it on the
        ' first expand, before any real children are read.
        pNode1.Tag = "dummy"
        Dim RootName As String
        Dim RootNode As New TreeNode
        RootNode.ImageIndex = 8
        RootNode.SelectedImageIndex = 8
        Dim pcTag As New ProjectModuleMain.TvTagID
        pcTag.NodeType = NodeType.PCRoot
        pcTag.ResourceType = Resource.PClocal
        pcTag.Path = PCProjectPath
        RootNode.Tag = pcTag
        If PCProjectPath.Length > 15 Then
            Dim aList() As String = PCProjectPath.Split("\")
            If aList.Length > 1 Then
                RootName = PCProjectPath
            Else
                RootName = PCProjectPath
            End If
        Else
            RootName = PCProjectPath
        End If

        RootNode.Text = "Local Configs: " & RootName
        tvPcConfig.Nodes.Add(RootNode)

        RootNode.Nodes.Add(pNode1)

        Dim fData As String
        ' The memory panel is shown only while connected.
        If Not (isConnected) Then
            Me.pnlMemory.Visible = False
        Else
            Me.pnlMemory.Visible = True
            Dim RNode As New TreeNode
            Dim aCont As New ControllerDef
            Dim Tag As New ProjectModuleMain.TvTagID
            Tag.NodeType = NodeType.Controller
            Tag.Path = "/flash/config/"
            Tag.ResourceType = Resource.RemoteConfig
            RNode.Tag = Tag
            RNode.Text = "Controller"
            Dim ok As Boolean
            ' The controller object is attached to the tag only when the file has content, so a
            ' node built from an empty file carries no ControllerDef.
            ProjectModuleMain.GetFile(Tag.ResourceType, Tag.Path & "controller.pac", fData)
            If fData.Length > 0 Then
                ok = aCont.controllerPAC.DecodeData(fData)
                Tag.Controller = aCont
            End If

            If ok Then
                RNode.Tag = Tag
                ' The node caption is taken from entry 109 of the decoded controller data.
                RNode.Text = aCont.controllerPAC(109)
                RNode.ImageIndex = 2
                RNode.SelectedImageIndex = 2
                RNode.Nodes.Add(New TreeNode)
                tvFlashConfig.Nodes.Add(RNode)
            End If
            RNode.Nodes.Add(New TreeNode)
            ' Removes the standby overlay from the PC tree in case an earlier long action left it
            ' there.
            PleaseStandBy(False, Me.tvPcConfig)
        End If
        tvPcConfig.EndUpdate()
        tvFlashConfig.EndUpdate()
        RaiseEvent PlObjectSelected(Nothing)
    End Sub
    ''' <summary>
    ''' Fills a node's children on expand, according to its NodeType. A PC root lists the subfolders
    ''' that hold a controller.pac. A controller loads its robot and calib files and builds a
    ''' MotorDef per axis. A robot lists the motors already loaded, without reading any file. A
    ''' motor has no children. The mode value is stored in every new tag, so children read from the
    ''' same side as their parent.
    ''' </summary>
    Private Sub BuildTreeView(ByVal tvNode As TreeNode, ByVal mode As Resource)
        Dim FromTag As ProjectModuleMain.TvTagID = CType(tvNode.Tag, ProjectModuleMain.TvTagID)
        Dim NType As NodeType
        Dim RootPath As String = FromTag.Path
        ' Old children and placeholders are cleared first, so each expand gives a fresh list
        ' rather than a duplicated one.
        RemoveChildOfNode(tvNode)

        Dim nTag As ProjectModuleMain.TvTagID = CType(tvNode.Tag, ProjectModuleMain.TvTagID)
        NType = nTag.NodeType
        Select Case NType
            Case NodeType.PCRoot
                Dim FolderList() As String = ProjectModuleMain.GetPcDirList(RootPath)
                If FolderList Is Nothing Then Exit Select
                For Each fldr As String In FolderList
                    ' Asking for "controller.pac" by name works as a presence test: folders
                    ' without that file are not shown.
                    Dim FileList() As String = ProjectModuleMain.GetPcFileList("controller.pac", fldr)
                    If FileList.Length > 0 Then
                        Dim fData As String
                        Dim aNode As New TreeNode
                        Dim aCont As New ControllerDef

                        Dim Tag As New ProjectModuleMain.TvTagID
                        Tag.NodeType = NodeType.Controller
                        Tag.Path = fldr & "\"
                        Tag.ResourceType = mode
                        ProjectModuleMain.GetFile(mode, Tag.Path & "controller.pac", fData)
                        Dim OK As Boolean
                        If fData.Length > 0 Then
                            OK = aCont.controllerPAC.DecodeData(fData)
                            Tag.Controller = aCont

                        End If
                        If OK Then
                            aNode.Tag = Tag
                            ' The caption joins the folder name and entry 109 of the controller
                            ' data, e.g. a folder named Cell1 shows as "Cell1: " followed by the
                            ' controller's name.
                            aNode.Text = ProjectModuleMain.GetNameFromPath(fldr) & ": " & aCont.controllerPAC(109)
                            aNode.ImageIndex = 2
                            aNode.SelectedImageIndex = 2
                            aNode.Nodes.Add(New TreeNode)
                            tvNode.Nodes.Add(aNode)
                        End If
                    End If
                Next
            Case NodeType.Controller
                ' Read all the robots and add them as branches to the tvNode
                ' Get the number of robots for the selected Controller
                Dim NumRobots As Integer = nTag.Controller.NumOfRobots
                Dim Rcnt As Integer
                Dim fData As String
                ' The robot list is rebuilt from the files on every expand of a controller, so
                ' unsaved robot or motor edits on that controller are replaced by the file
                ' contents.
                nTag.Controller.RobotPacArray.Clear()
                ' Robots are numbered from 1 and read from robot01.pac, robot02.pac and so on. The
                ' Robot case below indexes RobotPacArray with RobNum - 1, so list position has to
                ' match robot number. A robot whose files fail to load is not added to the list.
                For Rcnt = 1 To NumRobots
                    Try
                        ProjectModuleMain.GetFile(mode, RootPath & "robot0" & Rcnt & ".pac", fData)
                        Dim aRobot As New RobotDef
                        aRobot.RobotPAC.DecodeData(fData)

                        aRobot.RobotNum = Rcnt
                        'Extract the MotorConfigs from the RobotFile into MotorDef.

                        For rMot As Integer = 1 To CInt(aRobot.NumberOfAxes)
                            Dim aMot As New MotorDef(aRobot.RobotPAC)
                            aMot.SetMotorDef(aRobot, rMot)
                            aRobot.MotorPacArray.Add(aMot)
                            Console.WriteLine("Merge Data into Motor Def Table")
                        Next

                        ProjectModuleMain.GetFile(mode, RootPath & "calib0" & Rcnt & ".pac", fData)
                        aRobot.CalibPAC.DecodeData(fData)
                        nTag.Controller.RobotPacArray.Add(aRobot)

                        aRobot.RobotType = 1
                        Dim aNode As New TreeNode
                        Dim Tag As New ProjectModuleMain.TvTagID
                        Tag.NodeType = NodeType.Robot
                        Tag.Path = RootPath
                        Tag.ResourceType = mode
                        Tag.RobNum = Rcnt
                        Tag.Controller = nTag.Controller
                        aNode.Tag = Tag
                        aNode.Text = "Robot" & Rcnt & ": " & aRobot.RobotName
                        aNode.ImageIndex = 3
                        aNode.SelectedImageIndex = 3
                        ' The icon is set from the modified flags, which are clear on freshly
                        ' loaded robots.
                        UpdateTreenode(aNode)
                        tvNode.Nodes.Add(aNode)
                        aNode.Nodes.Add(New TreeNode)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, "Configuration Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                Next
            Case NodeType.Robot
                ' Read the motorConfig from the required Robot (tvNode.Tag)
                ' and add it to the TreeNode as Branches
                Dim RobIdx As Integer = nTag.RobNum
                ' A tag without a robot number of 1 or more produces no motor nodes.
                If RobIdx <= 0 Then Exit Select
                Dim aRobot As RobotDef = CType(nTag.Controller.RobotPacArray.Item(nTag.RobNum - 1), RobotDef)
                For Each aMotor As MotorDef In aRobot.MotorPacArray
                    Dim aNode As New TreeNode
                    Dim Tag As New ProjectModuleMain.TvTagID
                    Tag.NodeType = NodeType.Motor
                    Tag.Path = RootPath
                    Tag.ResourceType = mode
                    Tag.RobNum = RobIdx
                    Tag.MotorNum = aMotor.MotorNumber
                    Tag.Controller = nTag.Controller
                    aNode.Tag = Tag

                    Dim aChn As Integer
                    Dim ipt As Integer
                    ' The channel shown is data ID 10028 at index motor - 1, the same entry
                    ' GPLBuildConfiguration fills. For example, robot 2's first motor behind a
                    ' 4-axis robot 1 shows "Chn:5 Mtr:1".
                    aChn = CInt(aRobot.RobotPAC.GetPdbNum(10028, aMotor.MotorNumber - 1, ipt))

                    aNode.Text = "Chn:" & aChn & " Mtr:" & aMotor.MotorNumber & " " & aMotor.MotorName
                    aNode.ImageIndex = 4
                    aNode.SelectedImageIndex = 4
                    UpdateTreenode(aNode)
                    tvNode.Nodes.Add(aNode)
                Next
            Case NodeType.Motor

        End Select

        ' After a remote expand, a lost link is reported through PlComErr. The trees are then
        ' rebuilt, which leaves the flash tree empty.
        If Not (isConnected) Then
            Select Case mode
                Case Resource.RemoteConfig
                    RaiseEvent PlComErr()
                    InitTreeview()  ' Check if we are still connected
            End Select
        End If

    End Sub
    ''' <summary>
    ''' Removes the first child Count times, so the loop runs once per child however the indexes
    ''' shift; any exception is ignored.
    ''' </summary>
    Private Sub RemoveChildOfNode(ByRef cNode As TreeNode)
        If cNode Is Nothing Then Exit Sub
        Dim iCnt, idx As Integer
        Try
            iCnt = cNode.Nodes.Count - 1
            For idx = 0 To iCnt
                cNode.Nodes(0).Remove()
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Each expand of a PC node re-reads its children from disk.
    ''' </summary>
    Private Sub tvPcConfig_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvPcConfig.BeforeExpand
        If isCopyActive Then
            e.Cancel = True
            Exit Sub
        End If

        BuildTreeView(e.Node, Resource.PClocal)

    End Sub
    ''' <summary>
    ''' The button's Tag text selects the action. A Tag that names no AppAction member makes
    ''' Enum.Parse throw, which is shown here, and isCopyActive is cleared.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        Try
            Dim actID As AppAction = CType([Enum].Parse(GetType(AppAction), e.Button.Tag.ToString), AppAction)
            ExecuteAppAction(actID)
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Toolbar Button Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            isCopyActive = False
        End Try
    End Sub
    ''' <summary>
    ''' Runs one action against the current selection, taking the PC tree's selection first and the
    ''' flash tree's when the PC tree has none. selTag stays Nothing when neither tree has a
    ''' selection.
    ''' </summary>
    Private Sub ExecuteAppAction(ByVal Action As AppAction)
        Dim selNode As TreeNode = Me.tvPcConfig.SelectedNode
        If selNode Is Nothing Then selNode = Me.tvFlashConfig.SelectedNode
        Dim selTag As ProjectModuleMain.TvTagID
        If Not (selNode Is Nothing) Then selTag = CType(selNode.Tag, ProjectModuleMain.TvTagID)
        Select Case Action
            ' A history menu click has already set PCProjectPath before coming here, so only a
            ' rebuild is needed.
            Case AppAction.FileRefresh, AppAction.FileSetProjectPathHistory
                InitTreeview()
            Case AppAction.FileRemove
                GplRemoveConfiguration()
            ' Saving clears the controller, robot and motor flags, so the icons of the whole
            ' controller subtree are refreshed afterwards.
            Case AppAction.FileSaveConfiguration, AppAction.MemorySaveFlash
                GPLSaveConfiguration(selNode)
                UpdateAllFromRootOf(selNode)
            Case AppAction.FileUpdatePadDef
                GPLUpdateDefinitions()
            Case AppAction.FileCopyConfiguration, AppAction.MemorySavePC
                If selTag Is Nothing Then Exit Sub
                ' The direction follows the selected node's side: a PC node is uploaded to the
                ' controller, and a flash node is downloaded to the PC.
                If selTag.ResourceType = Resource.PClocal Then copyConfigFromPC(selTag) Else copyConfigFromFlash(selTag)
            Case AppAction.FileSetProjectPath
                FolderBrowserDialog1.Description = "Select new project path"
                FolderBrowserDialog1.SelectedPath = PCProjectPath
                If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
                    PCProjectPath = FolderBrowserDialog1.SelectedPath
                    ' The new path goes to the front of the history before the trees are rebuilt
                    ' from it.
                    UpdateHistoryIndex(PCProjectPath)
                    InitTreeview()
                End If
            Case AppAction.FileNewConfiguration
                ' The new set takes its name, robots and axes from the selected configuration.
                If selTag Is Nothing OrElse selTag.Controller.controllerPAC.DataIDs.Count = 0 Then Exit Sub
                ' Expanding runs BeforeExpand and so loads RobotPacArray when the node is not yet
                ' expanded; an already expanded node keeps its loaded robots.
                selNode.Expand()
                Dim config As New ConfigDef(selTag.Controller.RobotPacArray.Count)
                config.ControllerName = selTag.Controller.ControllerName
                For Each RobDef As RobotDef In selTag.Controller.RobotPacArray
                    ' Robot k goes into slot RobotNum - 1. Data ID 116 is copied per robot from
                    ' the controller, and 2003 from each robot; stt only receives the lookup
                    ' status.
                    Dim k As Integer = RobDef.RobotNum - 1, stt As Integer
                    config.kMod(k) = CInt(selTag.Controller.controllerPAC.GetPdbNum(116, k, stt))
                    config.nAxes(k) = RobDef.MotorPacArray.Count
                    config.AxisMask(k) = CInt(RobDef.RobotPAC.GetPdbNum(2003, 0, stt))
                    config.robotName(k) = RobDef.RobotName
                Next
                ' The result is always written to the controller's flash, whether the source node
                ' was on the PC or on flash.
                GPLBuildConfiguration(config)
            Case AppAction.FileImportMotor, AppAction.FileExportMotor
                ' Motor actions need a motor node. The MotorDef is found by motor number inside
                ' the robot at position RobNum - 1.
                If selTag Is Nothing OrElse selTag.NodeType <> NodeType.Motor Then Exit Sub
                Dim aMotor As MotorDef
                For Each MotDef As MotorDef In CType(selTag.Controller.RobotPacArray.Item(selTag.RobNum - 1), RobotDef).MotorPacArray
                    If MotDef.MotorNumber = selTag.MotorNum Then aMotor = MotDef
                Next
                If Action = AppAction.FileImportMotor Then
                    OpenFileDialog1.InitialDirectory = PcAppDir & "\Library\MotorDefinitions"
                    OpenFileDialog1.Filter = "Motor Definitions (*.mdef)|*.mdef"
                    If OpenFileDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub
                    ' The loaded definition is flagged as modified, so the next save merges it
                    ' into the robot file and rewrites that file.
                    aMotor.LoadMotorDef(OpenFileDialog1.FileName, ResourceDest.PClocal)
                    aMotor.IsModified = True
                    UpdateTreenode(selNode)
                    RaiseEvent PlObjectSelected(aMotor)
                Else
                    ' The description text (entry -1000) is edited first. It is stored on the
                    ' motor only when that dialog returns OK, and it stays changed even if the
                    ' save dialog is then cancelled.
                    Dim dlg As New dlgInputDesc
                    dlg.GplMotorInformation = aMotor.MotorPAC.pdbNumS(-1000)
                    If dlg.ShowDialog() <> DialogResult.OK Then Exit Sub
                    aMotor.MotorPAC.pdbNumS(-1000) = dlg.GplMotorInformation
                    SaveFileDialog1.InitialDirectory = PcAppDir & "\Library\MotorDefinitions"
                    SaveFileDialog1.Filter = "Motor Definitions (*.mdef)|*.mdef"
                    ' The suggested file name is the motor's name with the .mdef extension.
                    SaveFileDialog1.FileName = aMotor.MotorName & ".mdef"
                    If SaveFileDialog1.ShowDialog() = DialogResult.OK Then aMotor.StoreMotorDef(SaveFileDialog1.FileName, ResourceDest.PClocal)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Finds the controller node above tNode (itself, its parent or its grandparent, by node type).
    ''' It then refreshes icons on that node and on its children and grandchildren. Saving can clear
    ''' flags at every level, and this brings every icon up to date.
    ''' </summary>
    Private Sub UpdateAllFromRootOf(ByVal tNode As TreeNode)
        If tNode Is Nothing Then Exit Sub
        Dim Tag As ProjectModuleMain.TvTagID = CType(tNode.Tag, ProjectModuleMain.TvTagID)
        Dim RootNode As TreeNode
        Select Case Tag.NodeType
            Case NodeType.Controller
                RootNode = tNode
            Case NodeType.Robot
                RootNode = tNode.Parent
            Case NodeType.Motor
                RootNode = tNode.Parent.Parent
        End Select
        If RootNode Is Nothing Then Exit Sub
        Tag = CType(RootNode.Tag, ProjectModuleMain.TvTagID)
        ' Check if RootNode is of Controller Type
        If Tag.NodeType <> NodeType.Controller Then Exit Sub
        UpdateTreenode(RootNode)
        Dim fNode As TreeNode
        For Each fNode In RootNode.Nodes
            UpdateTreenode(fNode)
            Dim sNode As TreeNode
            For Each sNode In fNode.Nodes
                UpdateTreenode(sNode)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Sets a node's icon from its model flags: controllers use 2 normally and 5 when modified,
    ''' robots 3 and 6, motors 4 and 7. Placeholder nodes have no tag and are skipped.
    ''' </summary>
    Private Sub UpdateTreenode(ByVal tNode As TreeNode)
        If tNode Is Nothing Then Exit Sub
        Dim Tag As ProjectModuleMain.TvTagID = CType(tNode.Tag, ProjectModuleMain.TvTagID)
        If Tag Is Nothing Then Exit Sub

        Select Case Tag.NodeType
            Case NodeType.Controller
                If Tag.Controller.isModified Then
                    tNode.ImageIndex = 5
                    tNode.SelectedImageIndex = 5
                Else
                    tNode.ImageIndex = 2
                    tNode.SelectedImageIndex = 2
                End If
            Case NodeType.Robot
                tNode.ImageIndex = 3
                tNode.SelectedImageIndex = 3
                ' Check if Robot Modified
                For Each RobDef As RobotDef In Tag.Controller.RobotPacArray
                    If RobDef.RobotNum = Tag.RobNum Then
                        If RobDef.isModified Then
                            tNode.ImageIndex = 6
                            tNode.SelectedImageIndex = 6
                            Exit For
                        End If
                    End If
                Next
            Case NodeType.Motor
                tNode.ImageIndex = 4
                tNode.SelectedImageIndex = 4
                ' Check if Motor Modified
                For Each RobDef As RobotDef In Tag.Controller.RobotPacArray
                    If RobDef.RobotNum = Tag.RobNum Then
                        For Each MotorDef As MotorDef In RobDef.MotorPacArray
                            If MotorDef.MotorNumber = Tag.MotorNum Then
                                If MotorDef.IsModified Then
                                    tNode.ImageIndex = 7
                                    tNode.SelectedImageIndex = 7
                                    Exit For
                                End If
                            End If
                        Next
                        ' Only the first robot whose number matches is searched for the motor.
                        Exit Sub    ' for first robot found
                    End If
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Adds a path to the front of the five-slot history unless it is already there; the comparison
    ''' ignores case. Slots 0..3 move to 1..4 and slot 4 drops off. For example, A,B,C,D,E plus F
    ''' gives F,A,B,C,D. A path already in the list keeps its place, and no event is raised.
    ''' </summary>
    Private Sub UpdateHistoryIndex(ByVal PathSelect As String)
        Dim fPath As String, idx As Integer
        For Each fPath In PcProjectHistory
            If PathSelect.ToLower = fPath.ToLower Then Exit Sub
        Next
        For idx = 4 To 1 Step -1
            PcProjectHistory(idx) = PcProjectHistory(idx - 1)
        Next
        PcProjectHistory(0) = PathSelect
        RaiseEvent PlHistory(PathSelect, PcProjectHistory)
    End Sub
    ''' <summary>
    ''' Splits at the dots and keeps the first two parts, so "a.b.c" gives "a" and "b". When there
    ''' is no dot, ExtensionOut is left as the caller passed it.
    ''' </summary>
    Private Sub GetFileInfo(ByVal FileNameIn As String, ByRef FileNameOut As String, ByRef ExtensionOut As String)
        Dim tmp() As String = FileNameIn.Split(".")
        FileNameOut = tmp(0)
        If tmp.Length > 1 Then
            ExtensionOut = tmp(1)
        End If
    End Sub

#Region " Drag/Drop Event Handlers "

    ''' <summary>
    ''' Selects the node under the pointer on mouse-down, before any click or context menu, so later
    ''' actions apply to that node. It also tells the host and marks imports as coming from the PC
    ''' side.
    ''' </summary>
    Private Sub tvProjects_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvPcConfig.MouseDown
        Me.tvPcConfig.SelectedNode = Me.tvPcConfig.GetNodeAt(e.X, e.Y)
        RaiseEvent PlNodeSelected(Me.tvPcConfig.SelectedNode)
        ProjectModuleMain.ImportType = ProjectModuleMain.Resource.PClocal
        If Me.tvPcConfig.SelectedNode Is Nothing Then RaiseEvent PlObjectSelected(Nothing)
    End Sub
    Private Sub tvProjects_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvPcConfig.DoubleClick
        If isCopyActive Then Exit Sub
    End Sub

#End Region

    Private Sub setConditionals(ByVal cNode As TreeNode, ByVal CheckParent As Boolean)

    End Sub

    ''' <summary>
    ''' Menu handlers forward to ExecuteAppAction, so toolbar, menu and keyboard all share one
    ''' dispatch path.
    ''' </summary>
    Private Sub FileEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteAppAction(AppAction.FileEdit)
    End Sub
    Private Sub FileNewItem_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteAppAction(AppAction.FileNewItem)
    End Sub
    Private Sub FileRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteAppAction(AppAction.FileRemove)
    End Sub
    Private Sub FileRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileRefresh.Click
        ExecuteAppAction(AppAction.FileRefresh)
    End Sub

    ''' <summary>
    ''' Clearing the flash selection keeps only one tree with a selected node, which
    ''' ExecuteAppAction and GPLUpdateSelectedNode rely on to decide what to act on.
    ''' </summary>
    Private Sub tvProjects_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvPcConfig.Click
        If isCopyActive Then Exit Sub
        tvFlashConfig.SelectedNode = Nothing
        setConditionals(tvPcConfig.SelectedNode, True)
    End Sub

    ''' <summary>
    ''' With Active True, a single shared label is laid over the tree with a wait cursor; with
    ''' Active False it is taken away. Adding it to a second tree moves it there, because a control
    ''' has only one parent. The double DoEvents lets the overlay paint before the caller's long
    ''' work blocks the UI thread.
    ''' </summary>
    Private Sub PleaseStandBy(ByVal Active As Boolean, ByRef TV As TreeView)
        If Active Then

            With Me.StandBy
                .BorderStyle = BorderStyle.None
                .Dock = DockStyle.Fill
                .Text = "Please Stand By ..."
                .TextAlign = ContentAlignment.MiddleCenter
                .Font = New Font(TV.Font, FontStyle.Regular)
            End With
            TV.Controls.Add(Me.StandBy)
            Me.StandBy.BringToFront()
            Me.StandBy.Cursor = System.Windows.Forms.Cursors.WaitCursor
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Application.DoEvents()
            Application.DoEvents() ' makes sure the screen has been painted

        Else
            Me.StandBy.Cursor = System.Windows.Forms.Cursors.Default
            TV.Controls.Remove(Me.StandBy)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If

    End Sub
    ''' <summary>
    ''' Each expand of a flash node re-reads its children from the controller.
    ''' </summary>
    Private Sub tvConfig_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvFlashConfig.BeforeExpand
        If isCopyActive Then
            e.Cancel = True
            Exit Sub
        End If
        BuildTreeView(e.Node, Resource.RemoteConfig)

    End Sub
    ''' <summary>
    ''' Clearing the PC selection makes ExecuteAppAction fall back to the flash tree's selection.
    ''' </summary>
    Private Sub tvConfig_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvFlashConfig.Click
        If isCopyActive Then Exit Sub
        Me.tvPcConfig.SelectedNode = Nothing
        setConditionals(tvFlashConfig.SelectedNode, False)
    End Sub

    Private Sub tvConfig_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvFlashConfig.DoubleClick
        If isCopyActive Then Exit Sub
    End Sub

    ''' <summary>
    ''' Same as the PC tree's mouse-down handler, without setting the import type.
    ''' </summary>
    Private Sub tvConfig_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvFlashConfig.MouseDown
        Me.tvFlashConfig.SelectedNode = Me.tvFlashConfig.GetNodeAt(e.X, e.Y)
        RaiseEvent PlNodeSelected(Me.tvFlashConfig.SelectedNode)
        If Me.tvFlashConfig.SelectedNode Is Nothing Then RaiseEvent PlObjectSelected(Nothing)
    End Sub

    ''' <summary>
    ''' Returns the captions of the top-level flash nodes, growing the array by one per node. It
    ''' returns Nothing when disconnected or when the flash tree has no nodes.
    ''' </summary>
    Private Function getLoadedProjects() As String()
        Dim pList() As String
        If isConnected Then
            Dim cnt As Integer = 0
            Dim tNode As TreeNode
            For Each tNode In Me.tvFlashConfig.Nodes
                ReDim Preserve pList(cnt)
                pList(cnt) = tNode.Text
                cnt += 1
            Next
            Return pList
        Else
            Return pList
        End If
    End Function

    ''' <summary>
    ''' Expands and walks the tree to select a node by case-insensitive text. The Expand calls
    ''' trigger the lazy building, so children exist before they are searched. On the PC side, a
    ''' project name that is not found leaves the root node selected. On the controller side, only
    ''' top-level nodes and their direct children are searched.
    ''' </summary>
    Private Sub SelectFileNode(ByVal TV As TreeView, ByVal origin As Resource, ByVal ProjectName As String, ByVal ProjectFile As String)
        If origin <> Resource.RemoteConfig Then
            Dim rootNode As TreeNode, node As TreeNode, subNode As TreeNode, FileNode As TreeNode
            For Each node In TV.Nodes
                If node.Tag = origin Then
                    rootNode = node
                    Exit For
                End If
            Next
            If Not (rootNode Is Nothing) Then
                rootNode.Expand()
                For Each node In rootNode.Nodes
                    If node.Text.ToLower = ProjectName.ToLower Then
                        subNode = node
                        Exit For
                    End If
                Next
                If Not (subNode Is Nothing) Then
                    subNode.Expand()
                    For Each node In subNode.Nodes
                        If node.Text.ToLower = ProjectFile.ToLower Then
                            FileNode = node
                            Exit For
                        End If
                    Next
                    If Not (FileNode Is Nothing) Then
                        TV.SelectedNode = FileNode
                    End If
                Else
                    TV.SelectedNode = rootNode
                End If
            End If
        Else
            Dim rootNode As TreeNode, node2 As TreeNode, FileNode As TreeNode
            For Each node As TreeNode In TV.Nodes
                If node.Text.ToLower = ProjectName.ToLower Then
                    rootNode = node
                    Exit For
                End If
            Next
            If Not (rootNode Is Nothing) Then
                rootNode.Expand()
                For Each node As TreeNode In rootNode.Nodes
                    If node.Text.ToLower = ProjectFile.ToLower Then
                        FileNode = node
                        Exit For
                    End If
                Next
                If Not (FileNode Is Nothing) Then
                    TV.SelectedNode = FileNode
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Takes the last two parts of a path split at either slash. For example,
    ''' "C:\Proj\Cell1\controller.pac" gives ProjectName "Cell1" and FileName "controller.pac". The
    ''' path needs at least one separator, so that two parts exist.
    ''' </summary>
    Private Sub GetProjectFile(ByVal Path As String, ByVal origin As Resource, ByRef ProjectName As String, ByRef FileName As String)
        Dim defChar() As Char = {"\"c, "/"c}
        Dim sArr() As String = Path.Split(defChar)
        If sArr Is Nothing Then Exit Sub
        If sArr.Length = 0 Then Exit Sub
        ProjectName = sArr(sArr.Length - 2)
        FileName = sArr(sArr.Length - 1)
    End Sub

    ''' <summary>
    ''' Only nodes below the PC root can be dragged. The node comes from the selection set by
    ''' MouseDown.
    ''' </summary>
    Private Sub tvProjects_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvPcConfig.ItemDrag
        If isCopyActive Then Exit Sub
        If Me.tvPcConfig.SelectedNode.Parent Is Nothing Then Exit Sub
        DoDragDrop(e.Item, DragDropEffects.Copy)
    End Sub
    ''' <summary>
    ''' Builds and shows a message listing the data object's formats: first the native ones, then
    ''' those including conversions.
    ''' </summary>
    Private Sub GetFormats2(ByVal e As System.Windows.Forms.DragEventArgs)
        Dim tList() As String
        Dim dataObject As New DataObject(e)

        ' Lists all formats to represent the data in DataObject
        tList = dataObject.GetFormats(False)

        Dim s As String = "The original format associated with the data is:" & ControlChars.Cr
        Dim idx As Integer
        For idx = 0 To tList.Length - 1
            s = s & tList(idx) & ControlChars.Cr
        Next

        tList = dataObject.GetFormats(True)
        s = s & ControlChars.Cr & "The data format(s) and conversion format(s) " _
              & "associated with the data are:" & ControlChars.Cr
        For idx = 0 To tList.Length - 1
            s = s & tList(idx) & ControlChars.Cr
        Next

        MessageBox.Show(s)

    End Sub
    ''' <summary>
    ''' A drag over the PC tree is accepted only above the PC root node, and it is then shown as a
    ''' copy.
    ''' </summary>
    Private Sub tvProjects_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvPcConfig.DragOver
        ' Only let project nodes be dropped into the project folder node
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
            Dim tv As TreeView = CType(sender, TreeView)
            Dim point As Point = CType(New Point(e.X, e.Y), Point)
            Dim targetPoint As Point = CType(tv.PointToClient(point), Point)
            Dim targetNode As TreeNode = CType(CType(sender, TreeView).GetNodeAt(targetPoint), TreeNode)
            If targetNode Is Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If
            Dim targetTag As ProjectModuleMain.TvTagID = CType(targetNode.Tag, ProjectModuleMain.TvTagID)
            If targetTag.NodeType <> NodeType.PCRoot Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If

            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
                Dim nd As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
                Dim srcResource As Resource = Resource.PClocal
                Dim trgResource As Resource = Resource.RemoteConfig
                Dim srcPath As ProjectModuleMain.TvTagID = CType(nd.Tag, ProjectModuleMain.TvTagID)
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If

        End If
    End Sub
    ''' <summary>
    ''' A node dropped on the PC tree is handled as a controller-side configuration and downloaded
    ''' through copyConfigFromFlash. The drop-target node is then rebuilt from its own resource, so
    ''' the new folder shows up.
    ''' </summary>
    Private Sub tvProjects_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvPcConfig.DragDrop
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
            Dim tv As TreeView = CType(sender, TreeView)
            Dim p As Point = New Point(e.X, e.Y)
            Dim tp As Point = CType(tv.PointToClient(p), Point)

            Dim tn As TreeNode = CType(CType(sender, TreeView).GetNodeAt(tp), TreeNode)
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
                Dim nd As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
                Dim srcRes As Resource = Resource.PClocal
                Dim trgRes As Resource = Resource.RemoteConfig
                Dim tvTag As ProjectModuleMain.TvTagID = CType(nd.Tag, ProjectModuleMain.TvTagID)
                copyConfigFromFlash(tvTag)
                e.Effect = DragDropEffects.None
            End If
            Me.BuildTreeView(tn, CType(tn.Tag, ProjectModuleMain.TvTagID).ResourceType)
            setConditionals(Me.tvPcConfig.SelectedNode, True)
        End If

    End Sub
    ''' <summary>
    ''' A PC configuration dropped on an empty area of the flash tree is uploaded through
    ''' copyConfigFromPC, and the flash tree is rebuilt. Drops onto an existing node are refused.
    ''' </summary>
    Private Sub tvMemory_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvFlashConfig.DragDrop
        If isCopyActive Then Exit Sub
        ' Only let project nodes be dropped into the project folder node
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
            Dim fileName As String = ""
            Dim tv As TreeView = CType(sender, TreeView)
            Dim p As Point = New Point(e.X, e.Y)
            Dim tp As Point = tv.PointToClient(p)
            Dim tn As TreeNode = CType(CType(sender, TreeView).GetNodeAt(tp), TreeNode)
            If Not (tn Is Nothing) Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If

            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
                Dim nd As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
                Dim srcRes As Resource = Resource.RemoteConfig      ' Source is remote configuration 
                Dim trgRes As Resource = Resource.PClocal           ' Target is Local configuration
                Dim tvTag As ProjectModuleMain.TvTagID = CType(nd.Tag, ProjectModuleMain.TvTagID)
                copyConfigFromPC(tvTag)

            End If
            If e.Data.GetDataPresent(DataFormats.FileDrop, True) Then

            End If
            Me.tvFlashConfig.EndUpdate()
            If Not (tn Is Nothing) Then
                Me.BuildTreeView(tn, CType(tn.Tag, Resource))
            Else
                InitTreeview()
                RaiseEvent PlSelectProjectRequest(fileName)
            End If
            setConditionals(Me.tvPcConfig.SelectedNode, True)
            Me.tvFlashConfig.EndUpdate()
        End If
    End Sub
    ''' <summary>
    ''' A drag over the flash tree is accepted only over empty space, and only for a controller node
    ''' from the PC side.
    ''' </summary>
    Private Sub tvMemory_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvFlashConfig.DragOver
        If isCopyActive Then Exit Sub

        ' Only let project nodes be dropped into the project folder node
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
            Dim tv As TreeView = CType(sender, TreeView)
            Dim point As Point = CType(New Point(e.X, e.Y), Point)
            Dim targetPoint As Point = CType(tv.PointToClient(point), Point)
            Dim targetNode As TreeNode = CType(CType(sender, TreeView).GetNodeAt(targetPoint), TreeNode)
            If targetNode IsNot Nothing Then
                e.Effect = DragDropEffects.None
                Exit Sub
            End If

            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
                Dim nd As TreeNode = CType(e.Data.GetData("System.Windows.Forms.TreeNode"), TreeNode)
                Dim srcPath As ProjectModuleMain.TvTagID = CType(nd.Tag, ProjectModuleMain.TvTagID)
                If srcPath.NodeType <> NodeType.Controller Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
                If srcPath.ResourceType = Resource.RemoteConfig Then
                    e.Effect = DragDropEffects.None
                    Exit Sub
                End If
                e.Effect = DragDropEffects.Copy
            End If

        End If

    End Sub
    ''' <summary>
    ''' Only top-level flash nodes, which are controller nodes, can be dragged.
    ''' </summary>
    Private Sub tvMemory_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvFlashConfig.ItemDrag
        If isCopyActive Then Exit Sub
        If Me.tvFlashConfig.SelectedNode.Parent IsNot Nothing Then Exit Sub
        DoDragDrop(e.Item, DragDropEffects.Copy)
    End Sub

#Region "Save Memory Menu"
    Private Sub MemorySaveFlash_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteAppAction(AppAction.MemorySaveFlash)
    End Sub
    Private Sub MemorySavePC_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteAppAction(AppAction.MemorySavePC)
    End Sub

#End Region

    ''' <summary>
    ''' Each tick with an active link lists the FTP folder to keep the session open. A failed
    ''' listing deactivates the control and disconnects. An inactive link only deactivates, which
    ''' also stops this timer.
    ''' </summary>
    Private Sub TimerKeepAlive_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerKeepAlive.Tick
        If ProjectModuleMain.GPLcomm.IsActive Then
            Console.WriteLine("FTP KeepAlive")
            Try
                ProjectModuleMain.ftp.Dir()
            Catch ex As Exception
                Console.WriteLine("FTP KeepAlive Failed" & ex.Message)
                GPLDeactivate()
                ProjectModuleMain.GPLcomm.DisConnect()
            End Try
        Else
            GPLDeactivate()
        End If
    End Sub

    ''' <summary>
    ''' Delete runs the remove action only while the remove button is enabled; the remove itself
    ''' acts only on PC controller nodes.
    ''' </summary>
    Private Sub tvMemory_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvFlashConfig.KeyDown, tvPcConfig.KeyDown
        'handle keydown events generated
        If Me.tbRemoveItem.Enabled Then
            If e.KeyCode = Keys.Delete Then
                ExecuteAppAction(AppAction.FileRemove)
            End If
        End If
        If e.KeyCode = Keys.Insert Then
        End If
    End Sub

    Private Sub FileCopyProject_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ExecuteAppAction(AppAction.FileCopyConfiguration)
    End Sub

    ''' <summary>
    ''' Refreshes the context menu before it opens. Each non-empty history slot from 0 to 4 becomes
    ''' a visible entry. The recent-projects submenu is disabled when every slot is empty. The slots
    ''' must not be Nothing, which initControl ensures.
    ''' </summary>
    Private Sub cmToolbar_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmToolbar.Popup
        Dim selNode As TreeNode
        Dim pcTree As Boolean
        If Me.tvFlashConfig.SelectedNode Is Nothing Then
            selNode = Me.tvPcConfig.SelectedNode
            pcTree = True
        Else
            selNode = Me.tvFlashConfig.SelectedNode
            pcTree = False
        End If
        setConditionals(selNode, pcTree)

        ' See if there is History paths
        Dim cnt As Integer = 0
        If PcProjectHistory(0).Length > 0 Then
            Me.FileHistory1.Text = PcProjectHistory(0)
            FileHistory1.Visible = True
            cnt += 1
        Else
            FileHistory1.Visible = False
        End If
        If PcProjectHistory(1).Length > 0 Then
            Me.FileHistory2.Text = PcProjectHistory(1)
            FileHistory2.Visible = True
            cnt += 1
        Else
            FileHistory2.Visible = False
        End If
        If PcProjectHistory(1).Length > 0 Then
            Me.FileHistory2.Text = PcProjectHistory(1)
            FileHistory2.Visible = True
            cnt += 1
        Else
            FileHistory2.Visible = False
        End If
        If PcProjectHistory(2).Length > 0 Then
            Me.FileHistory3.Text = PcProjectHistory(2)
            FileHistory3.Visible = True
            cnt += 1
        Else
            FileHistory3.Visible = False
        End If
        If PcProjectHistory(3).Length > 0 Then
            Me.FileHistory4.Text = PcProjectHistory(3)
            FileHistory4.Visible = True
            cnt += 1
        Else
            FileHistory4.Visible = False
        End If
        If PcProjectHistory(4).Length > 0 Then
            Me.FileHistory5.Text = PcProjectHistory(4)
            FileHistory5.Visible = True
            cnt += 1
        Else
            FileHistory5.Visible = False
        End If
        If cnt = 0 Then
            FileRecentProjects.Enabled = False
        Else
            FileRecentProjects.Enabled = True
        End If
    End Sub
    Private Sub FileSetProjectPath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileSetProjectPath.Click
        ExecuteAppAction(AppAction.FileSetProjectPath)
    End Sub
    ''' <summary>
    ''' Opens a history path without moving it in the list, then reports the current path and
    ''' history to the host.
    ''' </summary>
    Private Sub FileHistory1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileHistory1.Click
        ProjectModuleMain.PCProjectPath = PcProjectHistory(0)
        ExecuteAppAction(AppAction.FileSetProjectPathHistory)
        RaiseEvent PlHistory(PCProjectPath, PcProjectHistory)
    End Sub
    Private Sub FileHistory2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileHistory2.Click
        ProjectModuleMain.PCProjectPath = PcProjectHistory(1)
        ExecuteAppAction(AppAction.FileSetProjectPathHistory)
        RaiseEvent PlHistory(PCProjectPath, PcProjectHistory)
    End Sub
    Private Sub FileHistory3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileHistory3.Click
        ProjectModuleMain.PCProjectPath = PcProjectHistory(2)
        ExecuteAppAction(AppAction.FileSetProjectPathHistory)
        RaiseEvent PlHistory(PCProjectPath, PcProjectHistory)
    End Sub

    Private Sub FileHistory4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileHistory4.Click
        ProjectModuleMain.PCProjectPath = PcProjectHistory(3)
        ExecuteAppAction(AppAction.FileSetProjectPathHistory)
        RaiseEvent PlHistory(PCProjectPath, PcProjectHistory)
    End Sub

    Private Sub FileHistory5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileHistory5.Click
        ProjectModuleMain.PCProjectPath = PcProjectHistory(4)
        ExecuteAppAction(AppAction.FileSetProjectPathHistory)
        RaiseEvent PlHistory(PCProjectPath, PcProjectHistory)
    End Sub

    ''' <summary>
    ''' Sends the model object behind the newly selected node to the host. A controller with no
    ''' decoded data, or a robot or motor not found by number, is sent as Nothing. Nodes of other
    ''' types send nothing.
    ''' </summary>
    Private Sub tv_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvPcConfig.AfterSelect, tvFlashConfig.AfterSelect
        ' Send Object to Property Grid
        Dim tagObj As ProjectModuleMain.TvTagID = CType(e.Node.Tag, ProjectModuleMain.TvTagID)
        Dim aCont As ControllerDef
        Select Case tagObj.NodeType
            Case NodeType.Controller
                aCont = tagObj.Controller
                If tagObj.Controller.controllerPAC.DataIDs.Count = 0 Then
                    RaiseEvent PlObjectSelected(Nothing)
                Else
                    RaiseEvent PlObjectSelected(aCont)
                End If
            Case NodeType.Robot
                aCont = tagObj.Controller
                Dim RobFound As Boolean = False
                For Each RobDef As RobotDef In aCont.RobotPacArray
                    If tagObj.RobNum = RobDef.RobotNum Then
                        RaiseEvent PlObjectSelected(RobDef)
                        RobFound = True
                        Exit For
                    End If
                Next
                If Not (RobFound) Then RaiseEvent PlObjectSelected(Nothing)
            Case NodeType.Motor

                aCont = tagObj.Controller
                Dim MotFound As Boolean = False
                For Each RobDef As RobotDef In aCont.RobotPacArray
                    If RobDef.RobotNum = tagObj.RobNum Then
                        For Each MotorDef As MotorDef In RobDef.MotorPacArray
                            If tagObj.MotorNum = MotorDef.MotorNumber Then
                                RaiseEvent PlObjectSelected(MotorDef)
                                MotFound = True
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
                If Not (MotFound) Then RaiseEvent PlObjectSelected(Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Before a PC node collapses, the first motor of the first loaded robot is merged back into
    ''' that robot as motor number 1. Nodes without a controller, or with no robots loaded, are
    ''' skipped.
    ''' </summary>
    Private Sub tvPcConfig_BeforeCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvPcConfig.BeforeCollapse
        Dim tagObj As ProjectModuleMain.TvTagID = CType(e.Node.Tag, ProjectModuleMain.TvTagID)
        If tagObj.Controller Is Nothing Then Exit Sub
        If tagObj.Controller.RobotPacArray.Count = 0 Then Exit Sub
        Dim RobDef As RobotDef = CType(tagObj.Controller.RobotPacArray.Item(0), RobotDef)
        Dim MotDef As MotorDef = CType(RobDef.MotorPacArray.Item(0), MotorDef)
        MotDef.MergeMotorDef(RobDef, 1)
    End Sub
    Private Sub FileImportMotor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileImportMotor.Click
        ExecuteAppAction(AppAction.FileImportMotor)
    End Sub
    Private Sub FileExportMotor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileExportMotor.Click
        ExecuteAppAction(AppAction.FileExportMotor)

    End Sub

End Class
