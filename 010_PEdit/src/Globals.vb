Module Globals

    'Vars needed for compiled GPL
    Public GplTitle As String = ""
    Public GplVersion As String = ""   '<-- string to hold version (needed because the TCP uses a different one
    Public GplDate As String = ""
    Public GplCopyright As String = ""
    Public GplDescription As String = ""
    Public GplCodeBase As String = ""

    Public GDE_Activated As Integer = 0          '<-- used to change one time only title properites of GDEForm   0 - not Activated, 1 - Activated
    Public GPLFormTitle As String = "Guidance Development Environment"  '<-- Define here the title for the MainEditForm titlebar
    Public GPLTrackList As New ArrayList   '<-- List of all active documents
    Public GPLTrackCurrent As GPLTrackItem '<-- current selected item from TabStripPanel
    Public StatusIsModified As Boolean = False

    ''' <summary>
    ''' Taken from the working directory at startup, not the program folder; the icon files below
    ''' are loaded from here.
    ''' </summary>
    Public GPLAppPath As String = System.IO.Directory.GetCurrentDirectory() & "\"   '<-- string to contain current path
    Public GPLlayoutFolder As String = "layouts\"   '<-- subfolder to all layoutfiles
    Public GPLlayoutDefault As String = "default.lyt"  '<-- default layout on startup
    Public GPLLayoutLast As String = "last.lyt"  '<-- default layout that is autosaved at exit
    Public GPLConnected As Boolean = False   '<-- set if GPL connected to something
    Public GPLControllerVersion As String = ""   '<-- string to hold controller version (needed because the TCP uses a different one
    Public GPLkeywords As New ArrayList

    'declarations for timer loop
    Public GPLheartbeatTime As Double = DateAndTime.Timer
    Public GPLtoggle As Integer = 0
    Public GPLDebugRefresh As Boolean = False

    'declarations needed for ThreadInfo
    Public ThreadInfo As New ArrayList  '<-- list of all the active threads
    Public ProjectInfo As New ArrayList

    'declaration for imagelist images
    Public iconFlash As Icon = New Icon(GPLAppPath & "di_flash.ico")
    Public iconMemory As Icon = New Icon(GPLAppPath & "di_memory.ico")
    Public iconLocal As Icon = New Icon(GPLAppPath & "di_local.ico")

    Public FilePreferences As String = "Preferences.gpr"
    'Declarations for PreferencesForm
    Public ShowStatusBar As Boolean = True  '<-- show or hide Statusbar
    Public ShowToolBar As Boolean = True   '<-- show or hide Toolbar
    Public AutoBrowserHelp As Boolean = True

    Public LayoutFileName As String = "gplLayouts.lst"
    Public LayoutList As New ArrayList
    Public LayoutDefault As String = ""

    Public MaximizeOnStart As Boolean = False   '<-- maximize Mainform on GDELoad
    Public IpAddress As String = "192.168.0.1"      '<-- Last known IP address
    Public AutoPrompt As Boolean = True         '<-- automatically ask usr for IP when connection is lost

    Public IsConnected As Boolean = False       '<-- Connected to MU01 or not
    Public AppDir As String = System.IO.Directory.GetCurrentDirectory()    '<-- the application directory
    Public projectFolder As String = AppDir & "\projects\"      '<-- main default projectfolder 
    ''' <summary>
    ''' New String(5) holds six slots, indexes 0 to 5, all Nothing until filled.
    ''' </summary>
    Public projectFolderHistory() As String = New String(5) {} 'List of last selected project folders 
    Public LastUserName As String = "Anonymous"     '<-- Last known username for FTP (LTTP)
    Public LastPassword As String = ""        '<-- Last known password for FTP (LTTP)
    Public LogComEnabled As Boolean = False             'Logging of COMM data is ON (TRUE) or OFF (FALSE)
    Public LogFileName As String = AppDir & "\GDElogFile.log"   'Default log file name for COMM log
    Public WinLastWidth As Integer = 0                  '<-- Last significant window width saved in GPLMainEditform during window resize
    Public WinLastHeight As Integer = 0                 '<-- Last significant window height saved in GPLMainEditform during window resize
    Public WinIgnoreSize As Boolean = False             '<-- Unblock or block saving current winsize to LastWinsize (used during RestLayout function 
    Public WinDefWidth As Integer = 1000                '<-- Default window width after GDE instantiation
    Public WinDefHeight As Integer = 700                '<-- Default window height after GDE instantiation
    Public SoftEstopActive As Boolean = True           '<-- Toggle between SET and CLEAR soft estop
    Public UseWebPrompts As Boolean = True 'false=classic TCP, true=new Web service promts
    Public WithEvents GPLCOMM As New TcpGplEdit.Communications


    'Declarations for dlgConnect
    Public GPLFTP As EnterpriseDT.Net.Ftp.FTPClient = New EnterpriseDT.Net.Ftp.FTPClient

    'Declaration for CompletionList
    Public LastTypeObject As String = ""
    ''' <summary>
    ''' Holds only CacheProjectList items; the Cache functions cast every entry to that type.
    ''' </summary>
    Public ProjectCache As New ArrayList
    Public EPrefix As String = "e"
    Public Ecounter As Integer = 0
    Public EToggle As Boolean = False

    'GPL resources declarations
    Enum Resource
        PClocal
        RemoteFlash
        RemoteMemory
        PFileLocal
        PFileFlash
        PFileMemory
        CFileLocal
        CFileFlash
        CFileMemory
        RemoteFTP
    End Enum

    ''' <summary>
    ''' Values must match image positions in the ImageLists; 9 to 14 have no name here.
    ''' </summary>
    Enum DocImageIndex
        'These indexes are for used by ImageList
        icnPrecise = 0
        icnPLdocument = 1
        icnNetworkDrive = 2
        icnProject = 3
        icnIE = 4
        'Image Indexes for ImageLIst "imgListMethod"
        FileLocal = 5
        FileFlash = 6
        FileMemory = 7
        Explorer = 8
        icnIE2 = 15
    End Enum

    Enum ControlType
        Editor          'MainEditForm             
        Debugger        'ComErrorForm.vb
        Transform       'TransformForm.vb
        WebBrowser      'WebHelpForm.vb 
    End Enum

    Public Enum chrMode
        none
        filter
        hex
        dec
        tooltip
    End Enum

    Public Enum EventType
        eventPowerState
        eventThread
        eventError
        eventOutput
    End Enum

    'Declaration of doc.Tag-objects for tracking GPL documents
    Public Class GPLTrackItem
        Private TName As String = ""
        Private FName As String = ""
        Private Pth As String = ""
        Private Modified As Boolean = False
        ''' <summary>
        ''' Starts as PClocal, the first Resource value, until OriginIs is set.
        ''' </summary>
        Dim Origin As Resource
        Dim Type As ControlType
        Dim NumberOfLines As Integer = 0
        Public Property NumOfLines() As Integer
            Get
                Return NumberOfLines
            End Get
            Set(ByVal Value As Integer)
                NumberOfLines = Value
            End Set
        End Property
        <System.ComponentModel.DefaultValue(0), System.ComponentModel.Description("The ID used to identify this document. It must be unique")> _
        Public Property TagName() As String
            Get
                Return TName
            End Get
            Set(ByVal Value As String)
                TName = Value
            End Set
        End Property
        Public Property FileName() As String
            Get
                Return FName
            End Get
            Set(ByVal Value As String)
                FName = Value
            End Set
        End Property

        Public Property Path() As String
            Get
                Return Pth
            End Get
            Set(ByVal Value As String)
                Pth = Value
            End Set
        End Property

        Public Property IsModified() As Boolean
            Get
                Return Modified
            End Get
            Set(ByVal Value As Boolean)
                Modified = Value
            End Set
        End Property

        Public Property OriginIs() As Resource
            Get
                Return Origin
            End Get
            Set(ByVal Value As Resource)
                Origin = Value
            End Set
        End Property
        Public Property ControlType() As ControlType
            Get
                Return Type
            End Get
            Set(ByVal Value As ControlType)
                Type = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One cached project, matched on name, path and type; ProjectComponents holds CacheObjectList
    ''' items.
    ''' </summary>
    Public Class CacheProjectList
        Public ProjectName As String = ""
        Public ProjectPath As String = ""
        Public ProjectType As Integer = 0
        Public ProjectComponents As New ArrayList()
    End Class
    Public Class CacheObjectList
        Inherits GPLTrackItem
        ''' <summary>
        ''' Starts as Nothing; it must be set before the list is cached, because the searches loop
        ''' over it.
        ''' </summary>
        Public GPLObject As ArrayList
    End Class
    Public Class CacheObjectDef
        Public ObjectName As String
        Public ObjectType As String
        Public ObjectOffset As Integer
        Public ObjectIsProcedure As Boolean
    End Class

    Public IEDoc As ActiproSoftware.DockableWindow.DWDocumentWindow

    ''' <summary>
    ''' Replaces an entry with the same name, compared with case, ignoring path and type. The new
    ''' entry goes last.
    ''' </summary>
    Public Sub CacheAddProject(ByVal ProjectObject As CacheProjectList)
        Dim entry As CacheProjectList
        For Each entry In ProjectCache
            If entry.ProjectName = ProjectObject.ProjectName Then
                ' Leaving the loop right after Remove is required; going on with a changed
                ' ArrayList throws InvalidOperationException.
                ProjectCache.Remove(entry)
                Exit For
            End If
        Next

        ProjectCache.Add(ProjectObject)
        ' Only a console warning; the object has already been added.
        If ProjectObject.ProjectName Is Nothing Then System.Console.WriteLine("Not Valid Cache object")
    End Sub
    Public Sub CacheClear()
        ProjectCache.Clear()
    End Sub
    ''' <summary>
    ''' Matches name and path ignoring case, plus the exact type. Returns Nothing if nothing
    ''' matches. Cached entries need a name and a path, since ToLower is called on both.
    ''' </summary>
    Public Function CacheGetReference(ByVal ProjectName As String, ByVal ProjectPath As String, ByVal ProjectType As Integer) As CacheProjectList
        Dim entry As CacheProjectList
        For Each entry In ProjectCache
            If entry.ProjectName.ToLower = ProjectName.ToLower AndAlso entry.ProjectPath.ToLower = ProjectPath.ToLower AndAlso entry.ProjectType = ProjectType Then
                Return entry
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Replaces a component whose path and file name match ignoring case; otherwise appends it.
    ''' </summary>
    Public Sub CacheAddObjectList(ByRef ProjectObject As CacheProjectList, ByVal ObjectList As CacheObjectList)
        Dim entry As CacheObjectList
        For Each entry In ProjectObject.ProjectComponents
            If entry.Path.ToLower = ObjectList.Path.ToLower AndAlso entry.FileName.ToLower = ObjectList.FileName.ToLower Then
                ProjectObject.ProjectComponents.Remove(entry)
                Exit For
            End If
        Next
        ProjectObject.ProjectComponents.Add(ObjectList)
    End Sub
    ''' <summary>
    ''' Returns the type of the first symbol named VariableName, ignoring case, scanning projects
    ''' and components in cache order. Returns "" when none matches.
    ''' </summary>
    Public Function CacheSearchProject(ByRef ProjectObject As CacheProjectList, ByVal VariableName As String) As String
        Dim entry As CacheProjectList
        Dim objentry As CacheObjectList
        Dim dictentry As CacheObjectDef
        For Each entry In ProjectCache
            If ProjectObject.ProjectName.ToLower = entry.ProjectName.ToLower AndAlso ProjectObject.ProjectPath.ToLower = entry.ProjectPath.ToLower AndAlso ProjectObject.ProjectType = entry.ProjectType Then
                For Each objentry In entry.ProjectComponents 'Search Projects
                    For Each dictentry In objentry.GPLObject ' Search Object Within and get type
                        ' Unnamed definitions are skipped instead of failing on ToLower.
                        If Not dictentry.ObjectName Is Nothing AndAlso dictentry.ObjectName.ToLower = VariableName.ToLower Then
                            Return dictentry.ObjectType
                        End If
                    Next
                Next
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Same search as CacheSearchProject, but it fills the ByRef outputs. ReturnFile gets the
    ''' component Path, not its FileName, and ReturnRes gets the project type.
    ''' </summary>
    Public Sub CacheSearchForLocation(ByRef ProjectObject As CacheProjectList, ByVal VariableName As String, ByRef ReturnFile As String, ByRef ReturnRes As Integer, ByRef ReturnType As String, ByRef ReturnOffset As Integer)
        Dim entry As CacheProjectList
        Dim objentry As CacheObjectList
        Dim dictentry As CacheObjectDef
        For Each entry In ProjectCache
            If ProjectObject.ProjectName.ToLower = entry.ProjectName.ToLower AndAlso ProjectObject.ProjectPath.ToLower = entry.ProjectPath.ToLower AndAlso ProjectObject.ProjectType = entry.ProjectType Then
                For Each objentry In entry.ProjectComponents 'Search Projects
                    For Each dictentry In objentry.GPLObject ' Search Object Within and get type
                        If Not dictentry.ObjectName Is Nothing AndAlso dictentry.ObjectName.ToLower = VariableName.ToLower Then
                            ReturnOffset = dictentry.ObjectOffset
                            ReturnType = dictentry.ObjectType
                            ReturnFile = objentry.Path
                            ReturnRes = entry.ProjectType
                            Return
                        End If
                    Next
                Next
            End If
        Next
        ' No match: every output is cleared, so values from an earlier call are not left behind.
        ReturnOffset = 0
        ReturnType = ""
        ReturnFile = ""
        ReturnRes = 0
    End Sub

End Module
