' Declares the user control's designer-managed fields, its public events and a few private
' helpers, and builds and disposes the control. The constructor runs InitializeComponent first to
' create the designer controls, then initControl. Dispose releases the components container only
' on an explicit dispose, then always defers to the base class. The events are raised only through
' RaiseEvent within this class.
Option Strict Off
Option Explicit On 

Imports tcpgpledit
Imports System.ComponentModel
Imports System.Resources
Imports Microsoft.Win32

Partial Public Class PreciseProject
    Inherits System.Windows.Forms.UserControl

#Region "Class Constructor"

    ''' <summary>
    ''' InitializeComponent must run before initControl so the designer fields are already populated
    ''' when initControl runs.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        initControl()

    End Sub

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' A False flag means the call comes from finalization, where other managed objects must
        ' not be touched, so the components container is released only on an explicit Dispose.
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' Runs for both True and False, so the base control always gets to release its own
        ' resources.
        MyBase.Dispose(disposing)
    End Sub

    ' Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

#End Region
    
#Region "Components"

    ''' <summary>
    ''' Declaring these WithEvents lets methods with Handles clauses bind to them, and reassigning a
    ''' field moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents cbView As System.Windows.Forms.ComboBox
    Friend WithEvents tvProjects As System.Windows.Forms.TreeView
    Friend WithEvents tbRefresh As System.Windows.Forms.ToolBarButton
    Friend WithEvents IlToolBar As System.Windows.Forms.ImageList
    Friend WithEvents tbEdit As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbNewItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbNewProject As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbRemoveItem As System.Windows.Forms.ToolBarButton
    Friend WithEvents cmToolbar As System.Windows.Forms.ContextMenu
    Friend WithEvents FileNewProject As System.Windows.Forms.MenuItem
    Friend WithEvents FileEdit As System.Windows.Forms.MenuItem
    Friend WithEvents FileNewItem As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents FileRemove As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents FileRefresh As System.Windows.Forms.MenuItem
    Friend WithEvents tbLoad As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbCompile As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents FileLoad As System.Windows.Forms.MenuItem
    Friend WithEvents FileCompile As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents tbProperties As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton4 As System.Windows.Forms.ToolBarButton
    Friend WithEvents FileProperties As System.Windows.Forms.MenuItem
    Friend WithEvents pbGplMemory As System.Windows.Forms.ProgressBar
    Friend WithEvents lblMemory As System.Windows.Forms.Label
#End Region

#Region "Project Attribute declaration"

    ''' <summary>
    ''' Code inside this class raises these with RaiseEvent, and hosts subscribe with AddHandler or
    ''' Handles; each delegate type fixes the arguments that subscribers receive.
    ''' </summary>
    Public Event PlFileEditRequest As PlFileEditRequestEventHandler
    Public Event PlOutputInfo As PlOutputInfoEventHandler
    Public Event PlNodeSelected As PlNodeSelectedEventHandler
    Public Event PlFileCloseRequest As PlFileCloseRequestEventHandler
    Public Event PlSelectProjectRequest As PlSelectProjectRequestEventHandler
    Public Event plProjectUnloaded As plProjectUnloadedEventHandler
    Public Event PlSaveAll As PlSaveAllEventHandler
    Public Event PlProjectHistory As PlProjectHistoryEventHandler
    Public Event PlComErr As PlComErrEventHandler
    Public Event PlLoadedProjects As PlLoadedProjectsEventHandler

#End Region

#Region "Others Variables"

    ''' <summary>
    ''' VB runs these initializers right after MyBase.New(), so the label and dialog already exist
    ''' when initControl is called.
    ''' </summary>
    Private StandBy As New System.Windows.Forms.Label
    Private StandByPopup As New dlgStatus
    ''' <summary>
    ''' Starts False for every new instance of the control.
    ''' </summary>
    Private isCopyActive As Boolean = False

#End Region

End Class
